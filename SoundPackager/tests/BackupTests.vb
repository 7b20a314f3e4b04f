Public Class BackupTests
    Inherits ProgramTest

    ''' <summary>A package saved twice more after it was made: the original and two backups.</summary>
    Private Function EditedTwice() As SoundPackage
        CreatePackage("Bells")
        For Each Author As String In New String() {"Ann", "Bob"}
            Answer("&OK", Sub(f) CType(f, Forms.Package)._TextAuthor.Text = Author)
            Answer(Sound_Packager.My.Resources.DontApplyPackageText)
            ClickItem(IndexOf("Bells"), AddressOf EditIcon)
        Next
        ' The Restore button follows the selection.
        Main.ListPackages.SelectedIndex = 0
        Main.ListPackages.SelectedIndex = IndexOf("Bells")
        Return Config.CurrentSelectedPackage
    End Function

    ' Restore lists the backups, the original first; reverting to one reloads the package
    ' and opens the editor on it.
    <Fact>
    Public Sub RestoreListsTheOriginalFirstAndRevertsToIt()
        OpenMain()
        EditedTwice()
        Dim Listed As String() = Nothing
        Dim Editing As String = Nothing
        Answer("&Restore", Sub(f)
                               Dim List As ListView = CType(f, Forms.Backups)._ListBackups
                               Listed = List.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                               List.Items(0).Selected = True
                           End Sub)
        Answer(Sound_Packager.My.Resources.RestoreBackupText)
        Answer("&OK", Sub(f) Editing = CType(f, Forms.Package)._TextAuthor.Text)
        Answer(Sound_Packager.My.Resources.DontApplyPackageText)
        LastError = Nothing
        Main._ButtonRestore.PerformClick()
        WaitFor(Function() Editing IsNot Nothing OrElse LastError IsNot Nothing)
        Assert.Null(LastError)

        Assert.Equal(3, Listed.Length)
        Assert.Equal("Bells" & Sound_Packager.My.Resources.OriginalText, Listed(0))
        Assert.Equal(String.Empty, Editing)
        Assert.Equal(String.Empty, Config.CurrentSelectedPackage.Author)
    End Sub

    ' Restore needs more than one backup; Remove takes one backup, Remove All every one but the
    ' original.
    <Fact>
    Public Sub RemoveTakesOneBackupAndRemoveAllKeepsTheOriginal()
        OpenMain()
        CreatePackage("Solo")
        Assert.False(Main._ButtonRestore.Enabled)
        Dim Bells As SoundPackage = EditedTwice()
        Assert.True(Main._ButtonRestore.Enabled)

        Answer("Re&move", Sub(f) CType(f, Forms.Backups)._ListBackups.Items(1).Selected = True)
        Answer(Sound_Packager.My.Resources.RemoveBackupText)
        Answer("Cancel")
        Main._ButtonRestore.PerformClick()
        Assert.Equal(2, PackageManager.GetBackupFiles(Bells).Length)

        Answer("Remove &All")
        Answer(Sound_Packager.My.Resources.RemoveAllText)
        Answer("Cancel")
        Main._ButtonRestore.PerformClick()
        Assert.Equal(New String() {"Bells.original"}, PackageManager.GetBackupFiles(Bells).Select(Function(f) f.Name).ToArray())
    End Sub

End Class
