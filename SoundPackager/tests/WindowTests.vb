''' <summary>
''' Drives the real main window through tests built on ProgramTest helpers. Each test opens the main
''' form, queues dialog answers with Answer before the click that raises the dialog, and then acts
''' on a package item or a left-bar button. It then checks the list, the saved settings, the
''' addresses passed to WaitForOpened and the text of reported dialogs.
''' </summary>
Public Class WindowTests
    Inherits ProgramTest

    ' The item's small icons show the notes as a tooltip, open the e-mail and the website,
    ' and play the preview sound (a missing one is reported, and not played).
    <Fact>
    Public Sub TheSmallIconsShowNotesOpenMailAndWebsiteAndPlayThePreview()
        OpenMain()
        CreatePackage("Bells", Sub(Editor)
                                   Editor._TextNotes.Text = "Soft bells"
                                   Editor._TextEmail.Text = "ann@bells.example"
                                   Editor._TextWebsite.Text = "https://bells.example"
                                   AnswerFile(Media & "Asterisk.wav")
                                   Editor._ButtonPreviewSound.PerformClick()
                               End Sub)
        ' Refresh repaints the list before the item's icon rectangles are read.
        Main.ListPackages.Refresh()
        Dim Item As ListPackagesItem = CType(Main.ListPackages.Items(IndexOf("Bells")), ListPackagesItem)
        ' Inside takes an icon rectangle and returns a click-position function that ignores its
        ' own argument and gives a point 2 px inside the top-left corner. For example, a rectangle
        ' at (100, 10) gives (102, 12).
        Dim Inside = Function(r As Rectangle) Function(b As Rectangle) New Point(r.X + 2, r.Y + 2)

        ClickItem(IndexOf("Bells"), Inside(Item.NoteIconRect))
        Assert.Equal("Soft bells", Main.ListPackages.TooltipText)
        ClickItem(IndexOf("Bells"), Inside(Item.EmailIconRect))
        WaitForOpened("mailto:ann@bells.example")
        ClickItem(IndexOf("Bells"), Inside(Item.WebsiteIconRect))
        WaitForOpened("https://bells.example")

        ClickItem(IndexOf("Bells"), Inside(Item.PreviewIconRect))
        ' The first preview click plays the copied file. Deleting it from the current package
        ' folder makes the next click take the missing-file path.
        File.Delete(PackageManager.GetCurrentPackagePath() & "Asterisk.wav")
        Dim Reported As String = Nothing
        Dim ReportedAgain As Boolean
        Answer("OK", Sub(f) Reported = Texts(f))
        ' The second OK handler only records that a second dialog appeared. Asserting it stayed
        ' False checks that the missing file is reported by a single dialog.
        Answer("OK", Sub(f) ReportedAgain = True)
        ClickItem(IndexOf("Bells"), Inside(Item.PreviewIconRect))
        Assert.Contains(String.Format(Sound_Packager.My.Resources.FileDoesNotExistFormatText, "Asterisk.wav"), Reported)
        Assert.False(ReportedAgain)
    End Sub

    ' Advanced saves its options; a new packages folder reloads the list from it, and a
    ' folder that does not exist is refused.
    <Fact>
    Public Sub AdvancedSavesItsOptionsAndReloadsTheListFromANewFolder()
        OpenMain()
        CreatePackage("Bells")
        Dim Other As String = Home & "/Other"
        Directory.CreateDirectory(Other)
        Dim Refused As String = Nothing
        Answer("&OK", Sub(f)
                          Dim Dialog As Advanced = CType(f, Advanced)
                          ' The missing folder is entered before Other, so the refusal answered by
                          ' the OK handler below is expected along the way.
                          Dialog._TextPackageDir.Text = Home & "/Missing"
                          Dialog._TextPackageDir.Text = Other
                          Dialog._CheckBackupOnApply.Checked = False
                          Dialog._CheckEditApply.Checked = False
                      End Sub)
        Answer("OK", Sub(f) Refused = Texts(f))
        ClickLeftbar("Advanced")
        WaitFor(Function() Not Main._PanelProgress.Visible)

        Assert.Contains(Sound_Packager.My.Resources.InvalidDirectoryPathText, Refused)
        ' The stored packages path gains a trailing backslash.
        Assert.Equal(Other & "\", Config.MyPackagesPath)
        ' Other is empty, so the reloaded list holds only "Windows Default" and Bells from the old
        ' folder is gone.
        Assert.Equal(New String() {"Windows Default"}, ListedNames())
        Assert.False(Sound_Packager.My.MySettings.Default.BackupOnApply)
        ' Starting again reloads the configuration, which shows the options were persisted rather
        ' than only held in memory.
        Start()
        Assert.Equal(Other & "\", Config.MyPackagesPath)
        Assert.False(Config.ApplyOnEdit)
    End Sub

    ' About shows the version, and Get More opens the gallery page.
    <Fact>
    Public Sub AboutShowsTheVersionAndGetMoreOpensTheGallery()
        OpenMain()
        Dim Version As String = Nothing
        Answer("&OK", Sub(f) Version = CType(f, About)._LabelVersion.Text)
        ClickLeftbar("About")
        Assert.Equal("Version " & GetType(About).Assembly.GetName().Version.ToString(), Version)

        ClickLeftbar("Get More")
        WaitForOpened(Sound_Packager.My.Resources.SoundPackagerGalleryUrl)
    End Sub

    ' A second launch hands its .soundpack to the running window, which selects it.
    <Fact>
    Public Sub ASecondLaunchsPackageIsSelectedInTheRunningWindow()
        OpenMain()
        CreatePackage("Bells")
        ' Bells is moved out of the packages folder and index 0 is selected. Waiting for an index
        ' above 0 then detects that the handed-over file was selected.
        File.Move(Config.MyPackagesPath & "Bells.soundpack", Home & "/Bells.soundpack")
        Main.ListPackages.SelectedIndex = 0

        ProcessCommandLine(App, New String() {Home & "/Bells.soundpack"})
        WaitFor(Function() Not Main._PanelProgress.Visible AndAlso Main.ListPackages.SelectedIndex > 0)
        Assert.Equal("Bells", Config.CurrentSelectedPackage.Name)
    End Sub

    ' An unhandled error is written to the debug file and shown in a dialog.
    <Fact>
    Public Sub AnUnhandledErrorIsWrittenToTheDebugFileAndShown()
        OpenMain()
        Dim Shown As String = Nothing
        Answer("OK", Sub(f) Shown = Texts(f))
        ' OnUnhandledException is a non-public instance method of WindowsFormsApplicationBase, so
        ' reflection raises it directly with a made-up exception.
        Dim Raise As Reflection.MethodInfo = GetType(Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase).GetMethod("OnUnhandledException", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Raise.Invoke(App, New Object() {New Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs(False, New InvalidOperationException("broken on purpose"))})

        Assert.Contains("Exception Message: broken on purpose", File.ReadAllText(Config.DebugOutputPath))
        Assert.Contains(Sound_Packager.My.Resources.UnhandledExceptionText, Shown)
        ' The dialog also names the debug file path, so the written report can be found.
        Assert.Contains(Config.DebugOutputPath, Shown)
    End Sub

End Class
