' Provides a dialog that collects the details for a new sound package, checks the name, and
' creates the package on disk. Add rejects an empty or invalid name, fills a SoundPackage, and
' creates its unpacked folder. It refuses if that folder already exists, then writes an encrypted
' copy of the package template into the folder as SoundPackage.data. Only after all of this does
' it set DialogResult to OK. The caller reads the result through Package. The header panel and a
' divider are painted by hand, using brushes and fonts built once in the constructor.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles
Imports Jalmetro.Builder
Imports Jalmetro.Encryption
Imports Jalmetro.Shell

Namespace Forms
Public Class NewPackage

#Region "Fields"

    Private _NewPackage As SoundPackage

    Dim _HeaderIcon As Bitmap
    Dim _HeaderTitle As String
    Dim _HeaderText As String
    Dim _HeaderBrush As LinearGradientBrush
    Dim _HeaderTitleFont As Font
    Dim _HeaderTextFont As Font
    Const _HeaderIconPadding As Integer = 4
    Const _HeaderTitlePaddingTop As Integer = 2
    Const _HeaderTextPaddingLeft As Integer = 6
    Const _HeaderTextPadding As Integer = 6

#End Region

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
        ' Painting is double-buffered and the whole form is repainted on resize, so the hand-drawn
        ' divider is redrawn at the new width.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)

        _HeaderIcon = My.Resources.package
        _HeaderTitle = My.Resources.CreateNewSoundPackageText
        _HeaderText = My.Resources.NewPackageText

        _HeaderTitleFont = New Font("Trebuchet MS", 16, FontStyle.Bold, GraphicsUnit.Pixel)
        _HeaderTextFont = New Font("Trebuchet MS", 11, FontStyle.Regular, GraphicsUnit.Pixel)

        ' The gradient rectangle is fixed to the panel's size at construction. It fades from grey
        ' at the top to white at the bottom.
        _HeaderBrush = New LinearGradientBrush(_PanelHeader.ClientRectangle, Color.FromArgb(255, 185, 185, 185), Color.White, LinearGradientMode.Vertical)

        If Config.SystemOs <> AppConfig.Os.Vista Then SetSystemFont(Me)
    End Sub

    Private Sub NewPackage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

#End Region

#Region "Overrides"

    Private Sub NewPackage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Two lines are drawn 12 pixels below the notes box with a 12 pixel margin on each side.
        ' The dark line has a light line one pixel beneath it, giving an etched divider.
        Dim top As New Point(12, _TextNotes.Bottom + 12)
        Dim topRight As New Point(Me.ClientSize.Width - 12, _TextNotes.Bottom + 12)
        e.Graphics.DrawLine(SystemPens.ControlDark, top, topRight)
        top.Offset(0, 1)
        topRight.Offset(0, 1)
        e.Graphics.DrawLine(SystemPens.ControlLightLight, top, topRight)
    End Sub

#End Region

#Region "Button Event Handlers"

    Private Sub _ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonAdd.Click
        ' The trimmed text is written back to the box, so a name made only of spaces fails the
        ' empty check. The stored name also carries no surrounding spaces.
        _TextName.Text = _TextName.Text.Trim
        If _TextName.Text.Equals(String.Empty) Then
            ' Warn about empty name
            Dim t As New TaskDialog
            t.Title = "SoundPackager"
            t.Instruction = My.Resources.AddSoundPackageText
            t.Message = My.Resources.EnterPackageNameText
            t.Icon = TaskDialog.TaskIcon.SecurityWarningBar
            t.Buttons = New String() {My.Resources.OkText}
            t.CloseButton = True
            t.MinimizeButton = False
            t.Show()
            Return
        End If
        ' The name becomes part of a file name below, so it must pass the shell's file-name check.
        If Not Jalmetro.Shell.File.IsValidName(_TextName.Text) Then
            Dim message As String = My.Resources.PackageNameCannotContainText & ControlChars.NewLine & _
                ControlChars.Tab & My.Resources.InvalidPackageNameCharactersText & ControlChars.NewLine & ControlChars.NewLine & _
                My.Resources.PleaseCorrectText
            ErrorMessage(My.Resources.InvalidPackageNameText, message)
            Return
        End If
        _NewPackage = New SoundPackage
        _NewPackage.Name = Me._TextName.Text
        _NewPackage.Version = Me._TextVersion.Text
        _NewPackage.Author = Me._TextAuthor.Text
        _NewPackage.Email = Me._TextEmail.Text
        _NewPackage.Website = Me._TextWebsite.Text
        _NewPackage.Notes = Me._TextNotes.Text
        ' The path is joined by plain concatenation. For example, a name of "Drums" gives
        ' "Drums.soundpack" appended to MyPackagesPath, so that path must already end in a
        ' separator.
        _NewPackage.FileName = _NewPackage.Name & ".soundpack"
        _NewPackage.FilePath = Config.MyPackagesPath & _NewPackage.FileName

        ' Get path to the package
        Dim packagePath As String = CStr(PackageManager.GetPackagePath(_NewPackage))
        _NewPackage.UnpackedPath = packagePath

        ' Create the folder
        Dim folder As New DirectoryInfo(packagePath)
        ' An existing folder is treated as a duplicate package name. Nothing is created and the
        ' dialog stays open for another try.
        If Not folder.Exists Then
            folder.Create()
        Else
            ' Warn about existing name
            Dim t As New TaskDialog
            t.Title = "SoundPackager"
            t.Instruction = My.Resources.AddSoundPackageText
            t.Message = My.Resources.PackageNameAlreadyExistsText
            t.Icon = TaskDialog.TaskIcon.SecurityWarningBar
            t.Buttons = New String() {My.Resources.OkText}
            t.CloseButton = True
            t.MinimizeButton = False
            t.Show()
            Return
        End If

        ' Encrypt the package data template, save it to SoundPackage.data in the package directory
        Dim entries As String = TripleDESEncrypt.EncryptString(My.Resources.PackageTemplate, "<TRIPLEDES_KEY>", "<TRIPLEDES_IV>")
        ' Create SoundPackage.data, write the package template
        Using enFile As New FileStream(packagePath & "SoundPackage.data", FileMode.Create, FileAccess.Write)
            ' The file is opened with FileMode.Create, so any earlier SoundPackage.data is
            ' overwritten. The file path is packagePath plus the file name joined directly, so
            ' packagePath must end in a separator.
            Using stream As New StreamWriter(enFile)
                stream.Write(entries)
            End Using
        End Using

        ' OK is set only on the success path, so callers can rely on Package being filled when the
        ' dialog returns OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns Nothing until Add has passed validation.
    ''' </summary>
    Friend ReadOnly Property Package() As SoundPackage
        Get
            Return Me._NewPackage
        End Get
    End Property

    Private Sub _ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonCancel.Click
        Me.Close()
    End Sub

#End Region

    Private Sub _PanelHeader_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _PanelHeader.Paint
        e.Graphics.FillRectangle(_HeaderBrush, e.ClipRectangle)
        e.Graphics.DrawImage(_HeaderIcon, _HeaderIconPadding, _HeaderIconPadding, _HeaderIcon.Width, _HeaderIcon.Height)
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        e.Graphics.PixelOffsetMode = PixelOffsetMode.HighQuality
        Dim sf As New StringFormat
        ' The title's measured height is used below as the top of the body text area.
        Dim textSize As SizeF = e.Graphics.MeasureString(_HeaderTitle, _HeaderTitleFont)
        sf.Trimming = StringTrimming.EllipsisWord
        e.Graphics.DrawString(_HeaderTitle, _HeaderTitleFont, Brushes.Black, 10 + _HeaderIcon.Width, _HeaderTitlePaddingTop)
        ' The body text starts 16 pixels right of the icon's width, just under the title. Its
        ' width is the panel width minus 4, the icon width and 24 more. For example, a 400 pixel
        ' panel with a 48 pixel icon gives 400 - 4 - 48 - 24 = 324.
        Dim rect As New Rectangle(16 + _HeaderIcon.Width, CInt(textSize.Height), _PanelHeader.Width - _HeaderIconPadding - _HeaderIcon.Width - (_HeaderTextPadding * 4), CInt(_PanelHeader.Height - textSize.Height))
        e.Graphics.DrawString(_HeaderText, _HeaderTextFont, Brushes.Black, rect, sf)
    End Sub
End Class
End Namespace
