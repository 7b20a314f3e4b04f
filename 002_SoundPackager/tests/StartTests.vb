Public Class StartTests
    Inherits ProgramTest

    ' Job 1: the list shows Windows Default and the packages folder's packages, the All Users
    ' packages are copied in once, and a package named on the command line is selected.
    <Fact>
    Public Sub TheListShowsEveryPackageAndSelectsTheOneOnTheCommandLine()
        OpenMain()
        CreatePackage("Shared")
        CreatePackage("Chimes")
        Directory.CreateDirectory(AllUsersPackages)
        File.Move(Config.MyPackagesPath & "Shared.soundpack", AllUsersPackages & "Shared.soundpack")
        File.Move(Config.MyPackagesPath & "Chimes.soundpack", Home & "/Chimes.soundpack")

        Start()
        ProcessCommandLine(App, New String() {Home & "/Chimes.soundpack"})
        OpenMain()

        Assert.Equal(New String() {"Windows Default", "Chimes", "Shared"}, ListedNames().OrderBy(Function(n) n <> "Windows Default").ThenBy(Function(n) n).ToArray())
        Assert.Equal("Chimes", Config.CurrentSelectedPackage.Name)
        Assert.Contains("Shared.soundpack", Config.InstalledPackages)
    End Sub

    ' A package file that does not decrypt is left out of the list; the others still load.
    <Fact>
    Public Sub APackageThatDoesNotDecryptIsLeftOut()
        OpenMain()
        CreatePackage("Chimes")
        File.WriteAllBytes(Config.MyPackagesPath & "Broken.soundpack", Enumerable.Range(0, 256).Select(Function(i) CByte(i)).ToArray())
        Start()
        OpenMain()

        Assert.Equal(New String() {"Windows Default", "Chimes"}, ListedNames())
    End Sub

End Class
