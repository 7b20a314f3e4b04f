Public Class StartTests
    Inherits ProgramTest

    ' The list shows Windows Default and the packages folder's packages, the All Users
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

    ' A settings file that does not load is reported and the program ends, leaving the file as it
    ' was. The program's end would end this run too, so the start runs in a second one.
    <Fact>
    Public Sub ASettingsFileThatDoesNotLoadEndsTheProgramAndStaysAsItWas()
        Dim Settings As String = Home & "/.config/Jalmetro/SoundPackager/SoundPackager.xml"
        If Environment.GetEnvironmentVariable("SOUNDPACKAGER_SECOND_RUN") IsNot Nothing Then
            File.WriteAllText(Settings, "<SoundPackager><settings>")
            Answer("OK")
            Start()
            Return
        End If
        Dim Tests As String = GetType(StartTests).Assembly.Location
        Dim Second As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -noshadow -method {2}.{3}", Path.Combine(Path.GetDirectoryName(Tests), "xunit.console.exe"), Tests, GetType(StartTests).FullName, NameOf(ASettingsFileThatDoesNotLoadEndsTheProgramAndStaysAsItWas))) With {.UseShellExecute = False}
        Second.EnvironmentVariables("SOUNDPACKAGER_SECOND_RUN") = "1"
        Using Run As Process = Process.Start(Second)
            Assert.True(Run.WaitForExit(120000))
        End Using

        Assert.Equal("<SoundPackager><settings>", File.ReadAllText(Settings))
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
