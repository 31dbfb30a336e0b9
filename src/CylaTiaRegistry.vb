' Reads and writes values under the product's key in HKEY_LOCAL_MACHINE, resolving relative subkey
' paths against that root and caching each value read or written in a shared dictionary guarded by
' a reader-writer lock. GetValue and the typed getters go through the cache first; each SetValue
' overload writes the registry and then updates the cache, so later reads see the new value
' without reopening the key. Booleans are stored as 1 or 0 and directories as their full path
' strings.
Imports Microsoft.Win32
Imports System.Threading
Imports System.IO

Public Class CylaTiaRegistry

    Public Shared Function OpenRootKey(Optional Writable As Boolean = False) As RegistryKey
        ' A 64-bit process opens the Wow6432Node path, the same location a 32-bit process sees, so
        ' both builds share one set of values; OpenSubKey gives Nothing when the key does not
        ' exist.
        Return Registry.LocalMachine.OpenSubKey("Software\" & IIf(CylaTiaConfiguration.PlatformIs64Bit, "Wow6432Node\", "") & "CylaTia\CylaTia", Writable)
    End Function

    Public Shared Function OpenKey(RelativePath As String, Optional Writable As Boolean = False) As RegistryKey
        Dim KeyForReturn As RegistryKey = Nothing
        If String.IsNullOrEmpty(RelativePath) Then
            KeyForReturn = OpenRootKey(Writable)
        Else
            ' The root is opened read-only and only the subkey gets the requested access; forward
            ' slashes in the path are accepted as separators.
            Using RootKey As RegistryKey = OpenRootKey()
                If RootKey IsNot Nothing Then
                    KeyForReturn = RootKey.OpenSubKey(RelativePath.Replace("/", "\"), Writable)
                    RootKey.Close()
                End If
            End Using
        End If

        Return KeyForReturn
    End Function

    Public Shared Function CreateKey(RelativePath As String) As RegistryKey
        Dim KeyForReturn As RegistryKey = Nothing
        If String.IsNullOrEmpty(RelativePath) Then
            KeyForReturn = OpenRootKey(True)
        Else
            Using RootKey As RegistryKey = OpenRootKey(True)
                KeyForReturn = RootKey.CreateSubKey(RelativePath.Replace("/", "\"))
                RootKey.Close()
            End Using
        End If

        Return KeyForReturn
    End Function

    Private Shared _ValueCache As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    Private Shared CacheLock As ReaderWriterLock = New ReaderWriterLock

    Private Shared Function GetValueCacheKey(KeyRelativePath As String, ValueName As String) As String
        ' Example: a root value gives :Mail Root and a subkey value gives Registration:Product
        ' Code; a Nothing path formats like an empty one.
        Return String.Format("{0}:{1}", KeyRelativePath, ValueName)
    End Function

    Private Shared ReadOnly Property ValueCache As Dictionary(Of String, Object)
        Get
            Return _ValueCache
        End Get
    End Property

    Public Shared Function GetValue(KeyRelativePath As String, ValueName As String, Optional DefaultValue As Object = Nothing) As Object
        Dim ValueData As Object = Nothing
        Dim CacheKey As String = GetValueCacheKey(KeyRelativePath, ValueName)
        Dim inCache As Boolean = False

        CacheLock.AcquireReaderLock(Timeout.Infinite)
        Try
            inCache = ValueCache.TryGetValue(CacheKey, ValueData)
        Finally
            CacheLock.ReleaseReaderLock()
        End Try

        ' A miss, including a missing key or value, stores the result, default included, so later
        ' calls for the same path and name get that first result regardless of their own default.
        If Not inCache Then
            Using KeyObject As RegistryKey = OpenKey(KeyRelativePath, False)
                If KeyObject IsNot Nothing Then
                    'Find the Value in the Key
                    ValueData = KeyObject.GetValue(ValueName, DefaultValue)
                    KeyObject.Close()
                Else
                    ValueData = DefaultValue
                End If
            End Using

            CacheLock.AcquireWriterLock(Timeout.Infinite)
            Try
                ValueCache(CacheKey) = ValueData
            Finally
                CacheLock.ReleaseWriterLock()
            End Try
        End If


        Return ValueData
    End Function

    Public Shared Sub SetValue(KeyRelativePath As String, ValueName As String, Value As Object)
        Using KeyObject As RegistryKey = CreateKey(KeyRelativePath)
            KeyObject.SetValue(ValueName, Value)
            KeyObject.Close()
        End Using
        Dim CacheKey As String = GetValueCacheKey(KeyRelativePath, ValueName)

        CacheLock.AcquireWriterLock(Timeout.Infinite)
        Try
            ValueCache(CacheKey) = Value
        Finally
            CacheLock.ReleaseWriterLock()
        End Try
    End Sub

    Public Shared Function GetBooleanValue(KeyRelativePath As String, ValueName As String, Optional DefaultValue As Boolean = False) As Boolean
        ' Example: a value written by the Boolean SetValue is the Integer 1 or 0, so only 1 reads
        ' as True.
        Return GetValue(KeyRelativePath, ValueName, IIf(DefaultValue, 1, 0)) = 1
    End Function

    Public Shared Sub SetValue(KeyRelativePath As String, ValueName As String, Value As Boolean)
        SetValue(KeyRelativePath, ValueName, IIf(Value, 1, 0))
    End Sub

    Public Shared Function GetDirectoryValue(KeyRelativePath As String, ValueName As String) As DirectoryInfo
        Dim DirValue As DirectoryInfo = Nothing
        Dim DirName As String = CStr(GetValue(KeyRelativePath, ValueName))
        If Not String.IsNullOrEmpty(DirName) Then
            DirValue = New DirectoryInfo(DirName)
        End If

        Return DirValue
    End Function

    Public Shared Sub SetValue(KeyRelativePath As String, ValueName As String, Value As DirectoryInfo)
        SetValue(KeyRelativePath, ValueName, Value.FullName)
    End Sub
End Class
