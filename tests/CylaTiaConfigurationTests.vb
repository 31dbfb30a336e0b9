Imports System.IO
Imports Xunit

' The tests of one class run one after another, so these may share the fixed value names.
Public Class CylaTiaConfigurationTests
    Inherits RegistryTest

    <Fact>
    Public Sub ApplicationDirectoryMatchesTheBitness()
        Dim Folder As String = NewTempPath()

        ' The 64-bit folder is the 32-bit one with "64" appended. Storing Folder & "64" and asking
        ' for the 32-bit form strips that suffix again, so "/tmp/x64" gives "/tmp/x".
        CylaTiaConfiguration.ApplicationDirectory = New DirectoryInfo(Folder & "64")
        Assert.Equal(Folder, CylaTiaConfiguration.GetApplicationDirectory(PlatformBitDepth.Platform32Bit).FullName)

        CylaTiaConfiguration.ApplicationDirectory = New DirectoryInfo(Folder)
        Assert.Equal(Folder & "64", CylaTiaConfiguration.GetApplicationDirectory(PlatformBitDepth.Platform64Bit).FullName)
        ' The property itself returns the form for the running process. On an 8-byte pointer it
        ' reads Folder & "64" even though plain Folder was assigned.
        Assert.Equal(If(IntPtr.Size = 8, Folder & "64", Folder), CylaTiaConfiguration.ApplicationDirectory.FullName)
    End Sub

    <Fact>
    Public Sub FolderSettingsUseTheirOwnValueNames()
        Dim Folder As String = NewTempPath()
        Dim Config As String = Path.Combine(Folder, "Config")
        Dim Logs As String = Path.Combine(Folder, "Logs")
        Dim Program As String = Path.Combine(Folder, "Program")

        CylaTiaConfiguration.ConfigurationDirectory = New DirectoryInfo(Config)
        CylaTiaConfiguration.LoggingDirectory = New DirectoryInfo(Logs)
        CylaTiaConfiguration.ProgramDirectory = New DirectoryInfo(Program)

        ' Each folder property writes its own value on the root key, which is the empty key path.
        Assert.Equal(Config, ReadRaw(String.Empty, "Configuration Directory"))
        Assert.Equal(Logs, ReadRaw(String.Empty, "Activity Log Directory"))
        Assert.Equal(Program, ReadRaw(String.Empty, "Program Directory"))
        Assert.Equal(Config, CylaTiaConfiguration.ConfigurationDirectory.FullName)
        Assert.Equal(Logs, CylaTiaConfiguration.LoggingDirectory.FullName)
        Assert.Equal(Program, CylaTiaConfiguration.ProgramDirectory.FullName)
    End Sub

    <Fact>
    Public Sub MailboxesLieUnderTheMailRoot()
        Dim Folder As String = NewTempPath()

        CylaTiaConfiguration.PostofficesDirectory = New DirectoryInfo(Folder)

        ' One assignment writes the same path to two values: "Mail Root Directory" under
        ' Connectors\SF and "Mail Root" on the root key.
        Assert.Equal(Folder, ReadRaw("Connectors\SF", "Mail Root Directory"))
        Assert.Equal(Folder, ReadRaw(String.Empty, "Mail Root"))
        Assert.Equal(Path.Combine(Folder, "po1", "MAILROOT", "bob"), CylaTiaConfiguration.GetMailboxDirectory("po1", "bob").FullName)
    End Sub

    <Fact>
    Public Sub ExtensionsPreferTheComponentFolder()
        Dim Folder As String = NewTempPath()
        Dim First As String = Path.Combine(Folder, "Relay", "Extensions")
        Dim Alternate As String = Path.Combine(Folder, "Extensions", "Relay")
        CylaTiaConfiguration.ProgramDirectory = New DirectoryInfo(Folder)

        ' When neither folder exists, the component-first path Relay\Extensions is returned.
        Assert.Equal(First, CylaTiaConfiguration.GetExtensionsDirectory("Relay").FullName)

        Directory.CreateDirectory(Alternate)
        ' Once only the alternate Extensions\Relay exists on disk, it is chosen instead.
        Assert.Equal(Alternate, CylaTiaConfiguration.GetExtensionsDirectory("Relay").FullName)

        Directory.CreateDirectory(First)
        ' When both exist, the component-first folder wins again. The delete afterwards removes
        ' the whole temporary tree.
        Assert.Equal(First, CylaTiaConfiguration.GetExtensionsDirectory("Relay").FullName)
        Directory.Delete(Folder, True)
    End Sub
End Class
