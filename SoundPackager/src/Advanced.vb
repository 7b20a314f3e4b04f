' Edits the package directory and three option flags (apply on edit, disable direct skin, backup
' on apply). The constructor copies current values from Config and My.Settings into the controls.
' The browse button and text box validation keep the path pointing at an existing directory. OK
' writes the values back and saves both stores, reloading the owner's package list only when the
' directory changed.
Imports System.Windows.Forms

''' <summary>
''' Class Advanced
''' Form: Advanced Options
''' To change the location of your Sound Packages
''' </summary>
Public Class Advanced
    ''' <summary>
    ''' Built once in the constructor and reused on every paint.
    ''' </summary>
    Private _HeaderBrush As System.Drawing.Drawing2D.LinearGradientBrush

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _TextPackageDir.Text = Config.MyPackagesPath
        _CheckEditApply.Checked = Config.ApplyOnEdit
        _CheckDisableDirectSkin.Checked = My.Settings.DisableDirectSkin
        _CheckBackupOnApply.Checked = My.Settings.BackupOnApply
        _MoreTextLabel.Text = My.Resources.AdvancedText

        ' Fades from grey at the top to white at the bottom; the rectangle is captured here, so
        ' later header resizes are not reflected.
        _HeaderBrush = New System.Drawing.Drawing2D.LinearGradientBrush(_PanelHeader.ClientRectangle, Color.FromArgb(255, 185, 185, 185), Color.White, _
            Drawing2D.LinearGradientMode.Vertical)
    End Sub
#Region "Advanced Options"
    ''' <summary>
    ''' Browse to a new Directory for your Packages
    ''' </summary>
    Private Sub _ButtonPackageDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonPackageDir.Click
        ' Define new FolderBrowser dialog
        Dim FolderDialog As New FolderBrowserDialog
        FolderDialog.SelectedPath = Config.MyPackagesPath
        FolderDialog.ShowNewFolderButton = True
        FolderDialog.Description = My.Resources.SelectSoundPackageDirectoryText

        If FolderDialog.ShowDialog = DialogResult.OK Then
            ' An empty selection leaves the text box unchanged.
            If String.IsNullOrEmpty(FolderDialog.SelectedPath) Then Exit Sub
            _TextPackageDir.Text = FolderDialog.SelectedPath
        End If
    End Sub


    ''' <summary>
    ''' Check if packages directory is valid
    ''' </summary>
    Private Sub _TextPackageDir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _TextPackageDir.TextChanged
        ' Runs on every edit, so a partly typed path that does not exist yet is reverted at once.
        ' Setting Text below raises this event again.
        If System.IO.Directory.Exists(_TextPackageDir.Text) = False Then
            _TextPackageDir.Text = Config.MyPackagesPath
            ErrorMessage(My.Resources.UnableChangePackagesDirectoryText, My.Resources.InvalidDirectoryPathText)
        End If
    End Sub

#End Region

#Region "Form Stuff"

    Private Sub _Advanced_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.FillRectangle(_HeaderBrush, _PanelHeader.ClientRectangle)
    End Sub

    Private Sub _ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonOk.Click
        ' Equals is case-sensitive, so a path differing only in case also triggers a reload. Both
        ' the list and Config.Packages are cleared first so old entries are not kept; the owner
        ' must be a Forms.Main.
        If Not Config.MyPackagesPath.Equals(_TextPackageDir.Text) Then
            Config.MyPackagesPath = _TextPackageDir.Text
            Dim mainform As Forms.Main = CType(Me.Owner, Forms.Main)
            mainform._ListPackages.Items.Clear()
            Config.Packages.Clear()
            mainform.LoadThemes()
        End If

        My.Settings.DisableDirectSkin = _CheckDisableDirectSkin.Checked
        My.Settings.BackupOnApply = _CheckBackupOnApply.Checked
        Config.ApplyOnEdit = _CheckEditApply.Checked
        ' Settings and Config are saved separately because the values live in both.
        My.Settings.Save()
        Config.Save()
    End Sub
#End Region
End Class
