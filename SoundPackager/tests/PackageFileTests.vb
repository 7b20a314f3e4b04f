Public Class PackageFileTests
    Inherits ProgramTest

    ''' <summary>Makes a package and takes its file out of the packages folder.</summary>
    Private Function PackageElsewhere(ByVal Name As String) As String
        CreatePackage(Name)
        Dim Outside As String = Home & "/" & Name & ".soundpack"
        File.Move(Config.MyPackagesPath & Name & ".soundpack", Outside)
        Start()
        OpenMain()
        Return Outside
    End Function

    ' Open imports a package into the packages folder and the list.
    <Fact>
    Public Sub OpenImportsAPackage()
        OpenMain()
        Dim Outside As String = PackageElsewhere("Bells")
        AnswerFile(Outside)
        Main._ButtonOpen.PerformClick()

        Assert.Contains("Bells", ListedNames())
        Assert.True(File.Exists(Config.MyPackagesPath & "Bells.soundpack"))
        Assert.False(File.Exists(Outside))
    End Sub

    ' A double-click on empty list space opens the import dialog; a dropped .soundpack is imported,
    ' and one whose name is taken is refused.
    <Fact>
    Public Sub ADoubleClickOnEmptySpaceOpensImportAndADroppedPackageIsImported()
        OpenMain()
        Dim Outside As String = PackageElsewhere("Bells")
        Dim Asked As Boolean
        Answer("Cancel", Sub(f) Asked = f.Text = Sound_Packager.My.Resources.ImportSoundPackageText)
        Cursor.Position = Main.ListPackages.PointToScreen(New Point(20, Main.ListPackages.Height - 10))
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.ListPackages, New Object() {EventArgs.Empty})
        Assert.True(Asked)

        Dim Drop As New DataObject(DataFormats.FileDrop, New String() {Outside})
        GetType(Form).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, New Object() {New DragEventArgs(Drop, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
        Assert.Equal("Bells", Config.CurrentSelectedPackage.Name)
        Assert.True(File.Exists(Config.MyPackagesPath & "Bells.soundpack"))

        File.Copy(Config.MyPackagesPath & "Bells.soundpack", Outside)
        Dim Refused As String = Nothing
        Answer("OK", Sub(f) Refused = Texts(f))
        GetType(Form).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, New Object() {New DragEventArgs(Drop, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
        Assert.Contains(Sound_Packager.My.Resources.ImportPackageError, Refused)
        Assert.True(File.Exists(Outside))
    End Sub

    ' Copy adds "Copy of" the package, and a package whose author allows no copies keeps
    ' its Copy button disabled, after a restart too.
    <Fact>
    Public Sub CopyAddsACopyUnlessTheAuthorForbidsIt()
        OpenMain()
        CreatePackage("Bells")
        Main._ButtonCopy.PerformClick()
        Assert.Equal("Copy of Bells", Config.CurrentSelectedPackage.Name)
        Assert.True(File.Exists(Config.MyPackagesPath & "Copy of Bells.soundpack"))

        CreatePackage("Locked", Sub(Editor) Editor._CheckAllowCopy.Checked = False)
        Start()
        OpenMain()
        Main.ListPackages.SelectedIndex = IndexOf("Locked")
        Assert.False(Main._ButtonCopy.Enabled)
        Assert.False(Config.CurrentSelectedPackage.AllowCopy)
    End Sub

    ' Remove takes the package from the list only (its file moves to Removed), with its
    ' file, or not at all.
    <Theory>
    <InlineData("Remove from List", "Removed/Bells.soundpack")>
    <InlineData("Remove and Delete", Nothing)>
    <InlineData("Don't Remove", "Bells.soundpack")>
    Public Sub RemoveTakesThePackageAwayAsChosen(ByVal Choice As String, ByVal FileLeft As String)
        OpenMain()
        CreatePackage("Bells")
        Answer(Choice)
        Main._ButtonRemove.PerformClick()

        Assert.Equal(Choice = "Don't Remove", ListedNames().Contains("Bells"))
        Assert.Equal(Choice = "Don't Remove", Config.Packages.Any(Function(p) p.Name = "Bells"))
        Assert.Equal(If(FileLeft Is Nothing, 0, 1), Directory.GetFiles(Config.MyPackagesPath, "*.soundpack", SearchOption.AllDirectories).Length)
        If FileLeft IsNot Nothing Then Assert.True(File.Exists(Config.MyPackagesPath & FileLeft))
    End Sub

    ' A package saved in this run and then removed leaves the program able to import another.
    <Fact>
    Public Sub AnotherPackageImportsAfterOneSavedInThisRunIsRemoved()
        OpenMain()
        Dim Outside As String = PackageElsewhere("Bells")
        CreatePackage("Chimes")
        Answer("Remove from List")
        Main._ButtonRemove.PerformClick()
        AnswerFile(Outside)
        Main._ButtonOpen.PerformClick()

        Assert.Contains("Bells", ListedNames())
    End Sub

End Class
