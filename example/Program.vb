Imports System.IO
Imports CylaTia
Imports Microsoft.Win32

Module Program
    Sub Main()
        ' The installer's part: create the product's root key that CylaTiaRegistry.OpenRootKey opens.
        Registry.LocalMachine.CreateSubKey("Software\" & IIf(CylaTiaConfiguration.PlatformIs64Bit, "Wow6432Node\", "") & "CylaTia\CylaTia").Close()

        ' Each folder lies under one temporary root. The assignments store the paths in the
        ' registry, so they come after the root key is created above.
        Dim Root As String = Path.Combine(Path.GetTempPath(), "cylatia-example")
        CylaTiaConfiguration.PostofficesDirectory = New DirectoryInfo(Path.Combine(Root, "Mail"))
        CylaTiaConfiguration.ApplicationDirectory = New DirectoryInfo(Path.Combine(Root, "App"))
        CylaTiaConfiguration.ProgramDirectory = New DirectoryInfo(Path.Combine(Root, "Program"))
        ' Edition rounds this code to the nearest hundred. So 251 goes up to 300 and prints
        ' Enterprise, while 250 would print Professional.
        CylaTiaRegistry.SetValue("Registration", "Product Code", 251)
        CylaTiaRegistry.SetValue("Registration", "Product Version String", "5.1 (example)")

        Console.WriteLine("PlatformBitDepth:     {0}", CylaTiaConfiguration.PlatformBitDepth)
        Console.WriteLine("VersionDisplay:       {0}", CylaTiaEnvironment.VersionDisplay)
        Console.WriteLine("Edition:              {0}", CylaTiaEnvironment.Edition)
        Console.WriteLine("ApplicationDirectory: {0}", CylaTiaConfiguration.ApplicationDirectory.FullName)
        ' The path is built as the mail root, then the postoffice, then MAILROOT, then the user:
        ' Mail\po1\MAILROOT\bob.
        Console.WriteLine("Mailbox directory:    {0}", CylaTiaConfiguration.GetMailboxDirectory("po1", "bob").FullName)
        Console.WriteLine("Extensions directory: {0}", CylaTiaConfiguration.GetExtensionsDirectory("Relay").FullName)
        ' The arguments are user, then postoffice, and the identifier prints as bob@po1.
        Console.WriteLine("User account:         {0}", New UserAccountIdentifier("bob", "po1"))
    End Sub
End Module
