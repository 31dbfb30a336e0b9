Imports Xunit

Public Class CylaTiaEnvironmentTests
    Inherits RegistryTest

    <Fact>
    Public Sub BitnessFollowsThePointerSize()
        ' An 8-byte pointer means a 64-bit process.
        Dim Expected As PlatformBitDepth = If(IntPtr.Size = 8, PlatformBitDepth.Platform64Bit, PlatformBitDepth.Platform32Bit)

        Assert.Equal(Expected, CylaTiaEnvironment.PlatformBitDepth)
        Assert.Equal(Expected, CylaTiaConfiguration.PlatformBitDepth)
        Assert.Equal(IntPtr.Size = 8, CylaTiaConfiguration.PlatformIs64Bit)
    End Sub

    ' The only test that reads VersionDisplay or its values: the result is kept for the process.
    <Fact>
    Public Sub VersionDisplayTakesTheFirstNonEmptySourceAndKeepsIt()
        ' No version value is set yet, so the first read is empty. An empty result is not kept,
        ' because the later read below still finds a value.
        Assert.True(String.IsNullOrEmpty(CylaTiaEnvironment.VersionDisplay))

        CylaTiaRegistry.SetValue("Registration", "Product Version String", String.Empty)
        CylaTiaRegistry.SetValue(String.Empty, "Enterprise Version", "enterprise")
        CylaTiaRegistry.SetValue(String.Empty, "Professional Version", "professional")
        CylaTiaRegistry.SetValue(String.Empty, "Version", "plain")
        ' With Product Version String empty, Enterprise Version is taken ahead of Professional
        ' Version and Version.
        Assert.Equal("enterprise", CylaTiaEnvironment.VersionDisplay)

        CylaTiaRegistry.SetValue("Registration", "Product Version String", "product")
        ' The value found above is kept, so writing a product string now changes nothing.
        Assert.Equal("enterprise", CylaTiaEnvironment.VersionDisplay)
    End Sub

    <Fact>
    Public Sub EditionRoundsTheProductCodeToTheNearestHundred()
        ' 250 rounds to the lower hundred and gives Professional. 251 rounds up and gives
        ' Enterprise.
        CylaTiaRegistry.SetValue("Registration", "Product Code", 250)
        Assert.Equal(CylaTiaEdition.Professional, CylaTiaEnvironment.Edition)

        CylaTiaRegistry.SetValue("Registration", "Product Code", 251)
        Assert.Equal(CylaTiaEdition.Enterprise, CylaTiaEnvironment.Edition)

        ' A code that is not a number falls back to Standard.
        CylaTiaRegistry.SetValue("Registration", "Product Code", "none")
        Assert.Equal(CylaTiaEdition.Standard, CylaTiaEnvironment.Edition)
    End Sub
End Class
