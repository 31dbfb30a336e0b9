Imports System.IO
Imports Microsoft.Win32

' Mono's registry loses open keys when several threads open and close them at once, so the test
' classes run one after another.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Does the installer's part once for the whole run: creates the product's root key in the
''' registry that MONO_REGISTRY_PATH points at. Tests read the registry straight through it.
''' </summary>
Public MustInherit Class RegistryTest
    Protected Shared ReadOnly RootPath As String = "Software\" & If(IntPtr.Size = 8, "Wow6432Node\", "") & "CylaTia\CylaTia"

    Shared Sub New()
        Registry.LocalMachine.CreateSubKey(RootPath).Close()
    End Sub

    Protected Shared Function ReadRaw(KeyPath As String, ValueName As String) As Object
        Using Key As RegistryKey = Registry.LocalMachine.OpenSubKey(RootPath & "\" & KeyPath)
            Return Key.GetValue(ValueName)
        End Using
    End Function

    Protected Shared Function NewTempPath() As String
        Return Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    End Function
End Class
