Imports Jalmetro.Builder

''' <summary>
''' Show returns only once the dialog closes, so each test queues its answers with
''' DialogDriver.Answer before calling Show. The queued answer's timer finds the open dialog, runs
''' the Before action on its form, then clicks the named button.
''' </summary>
Public Class TaskDialogTests

    <Fact>
    Public Sub ShowReturnsTheClickedButtonAndTheCheckValue()
        Dim dialog As New TaskDialog With {.Title = "T", .Instruction = "I", .Message = "M"}
        dialog.Buttons = New String() {"First", "Second"}
        dialog.CheckboxText = "Remember"
        ' The check box is clicked inside the Before action while the dialog is still open, so the
        ' CheckValue read after Show reflects that click.
        Answer("Second", Sub(f) Click(FindControl(Of CheckBox)(f, Function(c) c.Text = "Remember")))
        Assert.Equal("Second", dialog.Show())
        Assert.True(dialog.CheckValue)
    End Sub

    <Fact>
    Public Sub SharedShowReturnsTheClickedButton()
        Answer("No")
        ' The shared overload takes the icon as a MessageBoxIcon and the button texts as the
        ' trailing arguments, and returns the text of the button clicked.
        Assert.Equal("No", TaskDialog.Show("T", "I", "M", MessageBoxIcon.None, "Yes", "No"))
    End Sub

    <Theory>
    <InlineData(TaskDialog.TaskIcon.Error)>
    <InlineData(TaskDialog.TaskIcon.Warning)>
    <InlineData(TaskDialog.TaskIcon.Information)>
    <InlineData(TaskDialog.TaskIcon.Question)>
    <InlineData(TaskDialog.TaskIcon.None)>
    <InlineData(TaskDialog.TaskIcon.Custom)>
    <InlineData(TaskDialog.TaskIcon.SecurityWarningBar)>
    <InlineData(TaskDialog.TaskIcon.ShieldError)>
    <InlineData(TaskDialog.TaskIcon.PSPBrowse)>
    Public Sub ADialogWithEachIconOpensAndPaints(ByVal Icon As TaskDialog.TaskIcon)
        Dim dialog As New TaskDialog With {.Title = "T", .Instruction = "I", .Message = "M", .Icon = Icon}
        dialog.Buttons = New String() {"OK"}
        ' A custom image is set for every icon, so the Custom case has something to draw. A blank
        ' 32 by 32 bitmap is enough, since only painting without an exception is checked.
        dialog.SetCustomIcon(New Bitmap(32, 32))
        LastError = Nothing
        ' Paint runs the form's Paint handlers through DrawToBitmap inside the Before action.
        ' DialogDriver catches anything thrown there into LastError instead of failing, hence the
        ' reset before Answer and the Null check after Show.
        Answer("OK", AddressOf DialogDriver.Paint)
        Assert.Equal("OK", dialog.Show())
        Assert.Null(LastError)
    End Sub

    <Fact>
    Public Sub SharedShowWithAMessageBoxIconPaints()
        LastError = Nothing
        Answer("OK", AddressOf DialogDriver.Paint)
        Assert.Equal("OK", TaskDialog.Show("T", "I", "M", MessageBoxIcon.Warning, "OK"))
        Assert.Null(LastError)
    End Sub

    ' The footer's anchors become links, and its icon, given as a MessageBoxIcon, paints.
    <Fact>
    Public Sub AFooterShowsItsLinksAndIcon()
        Dim dialog As New TaskDialog With {.Title = "T", .Instruction = "I", .Message = "M", .Footer = "See <a href=""https://x.example"">help</a> now", .FooterIcon = MessageBoxIcon.Information}
        dialog.Buttons = New String() {"OK"}
        Dim Footer As String = Nothing
        LastError = Nothing
        Answer("OK", Sub(f)
                         DialogDriver.Paint(f)
                         Dim Label As LinkLabel = FindControl(Of LinkLabel)(f, Function(l) True)
                         ' The anchor tags are removed, leaving "See help now". The link starts at
                         ' character 4, just after "See ", and its LinkData is the href, which
                         ' gives the expected joined string.
                         Footer = Label.Text & "|" & Label.Links(0).Start & "|" & CStr(Label.Links(0).LinkData)
                     End Sub)
        Assert.Equal("OK", dialog.Show())
        Assert.Null(LastError)
        Assert.Equal("See help now|4|https://x.example", Footer)
        Assert.Equal(MessageBoxIcon.Information, dialog.FooterIcon)
    End Sub

    <Fact>
    Public Sub MoreInformationShowsAndHidesTheDetails()
        ' CheckboxText is set so the test can check that the toggle does not overlap the check
        ' box.
        Dim dialog As New TaskDialog With {.Title = "T", .Instruction = "I", .Message = "M", .MoreInformation = "The details", .CheckboxText = "Remember"}
        dialog.Buttons = New String() {"OK"}
        Dim Seen As New List(Of Boolean)
        Answer("OK", Sub(f)
                         Dim Details As TextBox = FindControl(Of TextBox)(f, Function(t) t.Text = "The details")
                         Dim Toggle As MoreInfoButton = FindControl(Of MoreInfoButton)(f, Function(b) True)
                         Dim Height As Integer = f.Height
                         Seen.Add(FindControl(Of CheckBox)(f, Function(c) True).Bounds.IntersectsWith(Toggle.Bounds))
                         Seen.Add(Details.Visible)
                         Toggle.PerformClick()
                         Seen.Add(Details.Visible AndAlso f.Height > Height AndAlso Toggle.State = MoreInfoButton.ButtonState.Less)
                         Toggle.PerformClick()
                         Seen.Add(Details.Visible OrElse f.Height <> Height)
                     End Sub)
        dialog.Show()
        ' The expected values, traced in order: the check box and toggle do not overlap; the
        ' details start hidden; one click shows them, makes the form taller and sets the state to
        ' Less; a second click hides them and restores the height.
        Assert.Equal(New Boolean() {False, False, True, False}, Seen.ToArray())
    End Sub

    <Fact>
    Public Sub CtrlCCopiesTheTextsAndEscapeCloses()
        Dim dialog As New TaskDialog With {.Title = "T", .Instruction = "I", .Message = "M"}
        dialog.Buttons = New String() {"OK"}
        Dim Copied As String = Nothing
        Answer("OK", Sub(f)
                         ' OnKeyDown is invoked on the form through reflection, so no focus or
                         ' real keyboard input is needed.
                         Dim Press As Reflection.MethodInfo = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                         Press.Invoke(f, New Object() {New KeyEventArgs(Keys.C Or Keys.Control)})
                         Copied = Clipboard.GetText()
                         Press.Invoke(f, New Object() {New KeyEventArgs(Keys.Escape)})
                     End Sub)
        ' Escape closes the dialog without a button, which Show reports as an empty string.
        Assert.Equal(String.Empty, dialog.Show())
        ' Ctrl+C copies the title, the instruction, a blank line and the message, each line ending
        ' in CRLF.
        Assert.Equal("T" & vbCrLf & "I" & vbCrLf & vbCrLf & "M" & vbCrLf, Copied)
    End Sub

End Class
