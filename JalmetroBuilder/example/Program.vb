Imports Jalmetro.Builder

Module Program
    ' Shows a TaskDialog with two buttons and a check box, then prints what was chosen.
    <STAThread>
    Sub Main()
        Dim dialog As New TaskDialog()
        dialog.Title = "TaskDialog example"
        dialog.Instruction = "Save the changes?"
        dialog.Message = "Your changes are lost if you don't save them."
        dialog.Icon = TaskDialog.TaskIcon.Question
        dialog.Buttons = New String() {"Save", "Don't Save"}
        dialog.CheckboxText = "Always do this"
        Dim clicked As String = dialog.Show()
        Console.WriteLine("Clicked: " & clicked)
        Console.WriteLine("Checked: " & dialog.CheckValue)
    End Sub
End Module
