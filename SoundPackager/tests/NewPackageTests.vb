Public Class NewPackageTests
    Inherits ProgramTest

    ' Add creates the package and opens the editor; Cancel there takes it away again.
    <Fact>
    Public Sub AddOpensTheEditorAndCancelTakesThePackageAway()
        OpenMain()
        Dim Editing As String = Nothing
        Answer("&Add", Sub(f) CType(f, Forms.NewPackage)._TextName.Text = "Bells")
        Answer("&Cancel", Sub(f) Editing = f.Text & "|" & String.Join(",", ListedNames()))
        ClickLeftbar("New Package")

        Assert.Equal("Edit SoundPackage - Bells|Windows Default,Bells", Editing)
        Assert.Equal(New String() {"Windows Default"}, ListedNames())
        Assert.False(Directory.Exists(Config.PackageTempDataPath & "Bells"))
        Assert.False(File.Exists(Config.MyPackagesPath & "Bells.soundpack"))
    End Sub

    ' The name rules: empty, holding a character Windows refuses, or taken, and the dialog
    ' stays open with nothing made.
    <Theory>
    <InlineData("  ")>
    <InlineData("Bells: Loud")>
    <InlineData("Taken")>
    Public Sub ARefusedNameMakesNothing(ByVal Name As String)
        OpenMain()
        CreatePackage("Taken")
        Dim StillOpen As Boolean
        Using Dialog As New Forms.NewPackage
            Answer("&Add", Sub(f) CType(f, Forms.NewPackage)._TextName.Text = Name)
            Answer("OK")
            Answer("Cancel", Sub(f) StillOpen = f Is Dialog)
            Assert.Equal(DialogResult.Cancel, Dialog.ShowDialog())
            Assert.True(StillOpen)
        End Using
        Assert.Equal(New String() {"Hash", "Taken"}, Directory.GetDirectories(Config.PackageTempDataPath).Select(AddressOf Path.GetFileName).OrderBy(Function(d) d).ToArray())
    End Sub

End Class
