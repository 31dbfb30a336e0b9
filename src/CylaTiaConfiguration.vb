' Exposes the product's directory locations as shared properties backed by values in its registry
' key, read and written through CylaTiaRegistry so repeated reads come from that class's cache.
' Getters return Nothing when a value is missing or empty. GetMailboxDirectory and
' GetExtensionsDirectory dereference those getters, so Mail Root and Program Directory must be set
' before either is called. The process bit depth picks between the stored application folder and
' its 64-suffixed sibling.
Imports System.IO
Public Class CylaTiaConfiguration
#Region "System Paths"

    Public Shared ReadOnly Property PlatformBitDepth As PlatformBitDepth
        Get
            Return CylaTiaEnvironment.PlatformBitDepth
        End Get
    End Property

    Public Shared ReadOnly Property PlatformIs64Bit As Boolean
        Get
            Return CylaTiaEnvironment.PlatformIs64Bit
        End Get
    End Property

    ''' <summary>
    ''' Reads through GetApplicationDirectory for the current process, so on a 64-bit process the
    ''' getter can return a different path than the one the setter stored.
    ''' </summary>
    Public Shared Property ApplicationDirectory As DirectoryInfo
        Get
            Return GetApplicationDirectory(PlatformBitDepth)
        End Get
        Set(value As DirectoryInfo)
            CylaTiaRegistry.SetValue(String.Empty, "Application Directory", value)
        End Set
    End Property

    Public Shared Property ConfigurationDirectory As DirectoryInfo
        Get
            Return CylaTiaRegistry.GetDirectoryValue(String.Empty, "Configuration Directory")
        End Get
        Set(value As DirectoryInfo)
            CylaTiaRegistry.SetValue(String.Empty, "Configuration Directory", value)
        End Set
    End Property

    Public Shared Property PostofficesDirectory As DirectoryInfo
        Get
            Return CylaTiaRegistry.GetDirectoryValue(String.Empty, "Mail Root")
        End Get
        Set(value As DirectoryInfo)
            ' The setter writes the same path to two values, one under the Connectors\SF subkey
            ' and one at the root; the getter reads back the root Mail Root value.
            CylaTiaRegistry.SetValue("Connectors\SF", "Mail Root Directory", value)
            CylaTiaRegistry.SetValue("", "Mail Root", value)
        End Set
    End Property

    Public Shared Function GetMailboxDirectory(PostofficeName As String, MailboxName As String) As DirectoryInfo
        ' Example: with Mail Root D:\Mail, postoffice PO1 and mailbox box1 this gives
        ' D:\Mail\PO1\MAILROOT\box1; the folder is not checked for existence.
        Return New DirectoryInfo(String.Format("{0}\{1}\MAILROOT\{2}", PostofficesDirectory.FullName, PostofficeName, MailboxName))
    End Function

    ''' <summary>
    ''' Returns Nothing when "Application Directory" is missing or empty, as GetDirectoryValue does.
    ''' The stored directory is treated as the 32-bit one. A trailing "64" is removed or added to
    ''' match BitDepth, so C:\App64 gives C:\App for 32-bit and C:\App gives C:\App64 for 64-bit.
    ''' </summary>
    Public Shared Function GetApplicationDirectory(BitDepth As PlatformBitDepth) As DirectoryInfo
        Dim AppRootDirName As String = CStr(CylaTiaRegistry.GetValue(String.Empty, "Application Directory"))
        If String.IsNullOrEmpty(AppRootDirName) Then Return Nothing

        Select Case BitDepth
            Case PlatformBitDepth.Platform32Bit
                If AppRootDirName.EndsWith("64") Then
                    AppRootDirName = AppRootDirName.Substring(0, AppRootDirName.Length - 2)
                End If
            Case PlatformBitDepth.Platform64Bit
                If Not AppRootDirName.EndsWith("64") Then
                    AppRootDirName &= "64"
                End If
        End Select

        Return New DirectoryInfo(AppRootDirName)
    End Function

    Public Shared Property LoggingDirectory As DirectoryInfo
        Get
            Return CylaTiaRegistry.GetDirectoryValue(String.Empty, "Activity Log Directory")
        End Get
        Set(value As DirectoryInfo)
            CylaTiaRegistry.SetValue(String.Empty, "Activity Log Directory", value)
        End Set
    End Property

    Public Shared Property ProgramDirectory As DirectoryInfo
        Get
            Return CylaTiaRegistry.GetDirectoryValue(String.Empty, "Program Directory")
        End Get
        Set(value As DirectoryInfo)
            CylaTiaRegistry.SetValue(String.Empty, "Program Directory", value)
        End Set
    End Property

    Public Shared Function GetExtensionsDirectory(ComponentName As String) As DirectoryInfo
        Dim Location As DirectoryInfo = New DirectoryInfo(String.Format("{0}\{1}\Extensions", ProgramDirectory.FullName, ComponentName))
        ' The component-first layout wins; the Extensions-first layout is used only when the first
        ' is absent and it exists, so when neither exists the first path is returned.
        If Not Location.Exists Then
            Dim AlternateLocation As DirectoryInfo = New DirectoryInfo(String.Format("{0}\Extensions\{1}", ProgramDirectory.FullName, ComponentName))
            If AlternateLocation.Exists Then
                Location = AlternateLocation
            End If
        End If
        Return Location
    End Function


#End Region


End Class
