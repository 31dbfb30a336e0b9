Imports System.IO
Imports Microsoft.Win32
Imports Xunit

Public Class CylaTiaRegistryTests
    Inherits RegistryTest

    <Fact>
    Public Sub KeysLieUnderTheRootForThisBitness()
        ' Forward slashes act as separators, and CreateKey makes every missing level, as the
        ' backslash path read below shows.
        CylaTiaRegistry.CreateKey("Keys/Made/Deep").Close()

        Assert.NotNull(Registry.LocalMachine.OpenSubKey(RootPath & "\Keys\Made\Deep"))
        Assert.NotNull(CylaTiaRegistry.OpenKey("Keys/Made/Deep"))
        ' A missing subkey reads as Nothing instead of throwing.
        Assert.Null(CylaTiaRegistry.OpenKey("Keys\Absent"))

        ' Without the root key (no installer yet) a subkey reads as absent too.
        Registry.LocalMachine.DeleteSubKeyTree(RootPath)
        ' RegistryTest creates the root key only once per run, so the Finally block has to restore
        ' it or later tests would find no root.
        Try
            Assert.Null(CylaTiaRegistry.OpenKey("Keys/Made/Deep"))
        Finally
            Registry.LocalMachine.CreateSubKey(RootPath).Close()
        End Try
    End Sub

    <Fact>
    Public Sub ValuesAreWrittenAndMissesAreCached()
        ' SetValue writes through to the registry, as the raw read below confirms.
        CylaTiaRegistry.SetValue("Values", "Set", "written")

        Assert.Equal("written", CylaTiaRegistry.GetValue("Values", "Set"))
        Assert.Equal("written", ReadRaw("Values", "Set"))
        Assert.Equal("first", CylaTiaRegistry.GetValue("Values", "Missing", "first"))
        ' The default given at the first miss is remembered, so a different default on the next
        ' call is ignored.
        Assert.Equal("first", CylaTiaRegistry.GetValue("Values", "Missing", "second"))
        ' A missing key also yields the default.
        Assert.Equal("default", CylaTiaRegistry.GetValue("Values/Absent", "Missing", "default"))
    End Sub

    <Fact>
    Public Sub BooleansAreStoredAsOneOrZero()
        ' True and False are stored as the numbers 1 and 0.
        CylaTiaRegistry.SetValue("Flags", "On", True)
        CylaTiaRegistry.SetValue("Flags", "Off", False)
        CylaTiaRegistry.SetValue("Flags", "Two", 2)

        Assert.Equal(1, ReadRaw("Flags", "On"))
        Assert.Equal(0, ReadRaw("Flags", "Off"))
        Assert.True(CylaTiaRegistry.GetBooleanValue("Flags", "On"))
        Assert.False(CylaTiaRegistry.GetBooleanValue("Flags", "Off", True))
        ' A stored 2 reads as False, not as true and not as the default.
        Assert.False(CylaTiaRegistry.GetBooleanValue("Flags", "Two", True))
        ' Only a missing value yields the default.
        Assert.True(CylaTiaRegistry.GetBooleanValue("Flags", "Missing", True))
    End Sub

    <Fact>
    Public Sub DirectoriesComeBackAsDirectoryInfo()
        Dim Folder As String = NewTempPath()
        ' A DirectoryInfo is stored as its full path.
        CylaTiaRegistry.SetValue("Dirs", "Set", New DirectoryInfo(Folder))
        CylaTiaRegistry.SetValue("Dirs", "Empty", String.Empty)

        Assert.Equal(Folder, CylaTiaRegistry.GetDirectoryValue("Dirs", "Set").FullName)
        ' An empty stored path reads as Nothing, the same as a missing value.
        Assert.Null(CylaTiaRegistry.GetDirectoryValue("Dirs", "Empty"))
        Assert.Null(CylaTiaRegistry.GetDirectoryValue("Dirs", "Missing"))
    End Sub
End Class
