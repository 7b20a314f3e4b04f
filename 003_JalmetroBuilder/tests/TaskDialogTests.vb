Imports Jalmetro.Builder

Public Class TaskDialogTests

    <Fact>
    Public Sub ShowReturnsTheClickedButtonAndTheCheckValue()
        Dim dialog As New TaskDialog With {.Title = "T", .Instruction = "I", .Message = "M"}
        dialog.Buttons = New String() {"First", "Second"}
        dialog.CheckboxText = "Remember"
        Answer("Second", Sub(f) Click(FindControl(Of CheckBox)(f, Function(c) c.Text = "Remember")))
        Assert.Equal("Second", dialog.Show())
        Assert.True(dialog.CheckValue)
    End Sub

    <Fact>
    Public Sub SharedShowReturnsTheClickedButton()
        Answer("No")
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
        dialog.SetCustomIcon(New Bitmap(32, 32))
        LastError = Nothing
        Answer("OK", AddressOf DialogDriver.Paint)
        Assert.Equal("OK", dialog.Show())
        Assert.Null(LastError)
    End Sub

End Class
