' Lists the backup files of the currently selected package, puts the original backup first, and
' lets the user delete one or all non-original backups or choose one to restore. Loading fills the
' list from PackageManager. Selecting an item stores its file in _SelectedBackup and turns the
' Remove button on or off. Revert restores nothing itself: after confirmation it closes the form
' with DialogResult.OK, and the caller then reads SelectedBackup. Neither removal handler deletes
' the file of an original backup.
Namespace Forms
Public Class Backups

    ''' <summary>
    ''' File of the currently selected list item, or Nothing when no item is selected.
    ''' </summary>
    Private _SelectedBackup As IO.FileInfo

    Public Sub New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' The separator line drawn in Backups_Paint depends on ClientSize, so ResizeRedraw
        ' repaints it on resize, and double buffering keeps it from flickering.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)

        'Set _LABELINSTRUCTION's Font to the title font
        _LabelInstruction.Font = New Font(SystemInformation.MenuFont.FontFamily, SystemInformation.MenuFont.Size + 6, FontStyle.Regular, SystemInformation.MenuFont.Unit)
        ' The system font is applied to the form's controls on every OS except Vista.
        If Config.SystemOs <> AppConfig.Os.Vista Then _
            SetSystemFont(Me)
    End Sub

    Private Sub Backups_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'Get package's backup files
        Dim FileNames As IO.FileInfo() = PackageManager.GetBackupFiles(Config.CurrentSelectedPackage)

        'Load Backups into _LISTBACKUPS
        For Each File As IO.FileInfo In FileNames
            'Create backup item
            Dim NewBackupItem As New BackupListItem(File)
            'Add backup
            If NewBackupItem.Original Then
                ' Inserting at index 0 keeps the original at the top, whatever order
                ' GetBackupFiles returns. If several items are original, the last one read ends up
                ' first.
                _ListBackups.Items.Insert(0, NewBackupItem)
            Else
                _ListBackups.Items.Add(NewBackupItem)
            End If
        Next
    End Sub

    Private Sub Backups_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'Paint line
        Dim LineLeft As New Point(12, _ButtonCancel.Top - 6)
        ' Two 1-pixel lines sit 6 px above Cancel, with 12 px side margins, giving an etched look.
        ' For example, with Cancel.Top = 300 and a width of 400, the dark line runs from (12,294)
        ' to (388,294) and the light one from (12,295) to (388,295).
        Dim LineRight As New Point(ClientSize.Width - 12, _ButtonCancel.Top - 6)
        e.Graphics.DrawLine(SystemPens.ControlDark, LineLeft, LineRight)
        LineLeft.Offset(0, 1)
        LineRight.Offset(0, 1)
        e.Graphics.DrawLine(SystemPens.ControlLightLight, LineLeft, LineRight)
    End Sub

    Private Sub _ButtonRevert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ButtonRevert.Click
        'Check package status
        If _ListBackups.SelectedItems.Count = 0 Then
            ' Shown only when no backup is selected, so Revert never closes with OK and nothing
            ' selected.
            ErrorMessage(My.Resources.NoPackageSelectedText, My.Resources.SelectReversionFileText)
            Return
        End If

        Dim ContinueText As String = My.Resources.RestoreBackupText
        Dim NoContinueText As String = My.Resources.DontRestoreBackupText
        Dim Dialog As New Jalmetro.Builder.TaskDialog
        With Dialog
            .Title = "SoundPackager"
            .Instruction = My.Resources.RestoreSelectedBackupText
            .Message = My.Resources.RestoreWarningText & ControlChars.CrLf & ControlChars.CrLf & My.Resources.AskContinueText
            .Icon = Jalmetro.Builder.TaskDialog.TaskIcon.PSPBrowse
            .Buttons = New String() {ContinueText, NoContinueText}
            .CloseButton = True
            .MinimizeButton = False

            'Set icon
            .SetCustomIcon(My.Resources.package)
        End With
        Dim Result As String = Dialog.Show
        ' Dialog.Show returns the text of the chosen button. Any other result counts as declining.
        If Result.Equals(ContinueText) = False Then Return

        ' OK tells the caller to restore SelectedBackup. Cancel closes without setting OK.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub _ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ButtonCancel.Click
        Close()
    End Sub

    Private Sub _ButtonRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ButtonRemove.Click
        'Check package status
        If _ListBackups.SelectedItems.Count = 0 Then Return

        Dim ContinueText As String = My.Resources.RemoveBackupText
        Dim NoContinueText As String = My.Resources.DontRemoveBackupText
        Dim Dialog As New Jalmetro.Builder.TaskDialog
        With Dialog
            .Title = "SoundPackager"
            .Instruction = My.Resources.RemoveSelectedBackupText
            .Message = My.Resources.RemoveBackupWarningText & ControlChars.CrLf & ControlChars.CrLf & My.Resources.AskRemoveBackupText
            .Icon = Jalmetro.Builder.TaskDialog.TaskIcon.PSPBrowse
            .Buttons = New String() {ContinueText, NoContinueText}
            .CloseButton = True
            .MinimizeButton = False

            'Set icon
            .SetCustomIcon(My.Resources.package)
        End With
        Dim Result As String = Dialog.Show
        If Result.Equals(ContinueText) = False Then Return

        ' Only the first selected item is handled.
        Dim Backup As BackupListItem = CType(_ListBackups.SelectedItems(0), BackupListItem)
        ' If Delete throws, the empty Catch skips the Remove, so the item stays listed. For an
        ' original backup, the file is kept but the item is still taken off the list.
        Try
            'Delete backup
            If Backup.Original = False Then Backup.File.Delete()
            'Remove backup from list
            _ListBackups.Items.Remove(Backup)
        Catch
        End Try
    End Sub

    Private Sub _ButtonRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ButtonRemoveAll.Click
        Dim ContinueText As String = My.Resources.RemoveAllText
        Dim NoContinueText As String = My.Resources.DontRemoveAllText
        Dim Dialog As New Jalmetro.Builder.TaskDialog
        With Dialog
            .Title = "SoundPackager"
            .Instruction = My.Resources.RemoveAllBackupsText
            .Message = My.Resources.RemoveAllBackupsWarningText & ControlChars.CrLf & ControlChars.CrLf & My.Resources.AskRemoveAllBackupsText
            .Icon = Jalmetro.Builder.TaskDialog.TaskIcon.PSPBrowse
            .Buttons = New String() {ContinueText, NoContinueText}
            .CloseButton = True
            .MinimizeButton = False

            'Set icon
            .SetCustomIcon(My.Resources.package)
        End With
        Dim Result As String = Dialog.Show
        If Result.Equals(ContinueText) = False Then Return

        ' The items are copied first, because removing entries from _ListBackups.Items while
        ' enumerating it would break the For Each.
        Dim Backups As New List(Of BackupListItem)
        For Each Backup As BackupListItem In _ListBackups.Items
            Backups.Add(Backup)
        Next
        For i As Integer = 0 To Backups.Count - 1
            Dim Backup As BackupListItem = Backups(i)
            Try
                'Delete backup
                If Backup.Original = False Then
                    ' An item is removed only after its file is deleted. Original backups and
                    ' failed deletions stay in the list.
                    Backup.File.Delete()
                    'Remove backup from list
                    _ListBackups.Items.Remove(Backup)
                End If
            Catch
            End Try
        Next
    End Sub

    Private Sub _ListBackups_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ListBackups.SelectedIndexChanged
        If _ListBackups.SelectedItems.Count = 0 Then
            _SelectedBackup = Nothing
            Return
        End If
        Dim Backup As BackupListItem = CType(_ListBackups.SelectedItems(0), BackupListItem)
        ' Clearing the selection leaves this Enabled state unchanged. The Remove handler still
        ' returns early when nothing is selected.
        _ButtonRemove.Enabled = (Backup.Original = False)
        _SelectedBackup = Backup.File
    End Sub


    ''' <summary>
    ''' Read by the caller after the form returns OK, to find the file to restore.
    ''' </summary>
    Public Property SelectedBackup() As IO.FileInfo
        Get
            Return _SelectedBackup
        End Get
        Set(ByVal value As IO.FileInfo)
            _SelectedBackup = value
        End Set
    End Property
End Class
End Namespace
