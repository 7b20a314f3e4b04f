' Runs the main window of a sound-package manager. A background thread loads packages and hands
' each one to an owner-drawn list through Control.Invoke; buttons and in-row icons then apply,
' edit, copy, remove, import, back up and restore packages. The list's selected index is copied
' into Config.CurrentSelectedPackage, and most actions read that shared value rather than the
' list. Drawing and selection also read Config.Packages at the list index, so the list items and
' Config.Packages must stay in the same order. On the first idle moment the form runs an
' activation check. That check has WinVerifyTrust test an external helper executable, runs the
' helper, and compares its output with the machine's SID. If the check finds no activation, the
' Activate button is shown, and an expired trial disables the package controls.
Imports System.IO
Imports System.Text
Imports System.Environment
Imports System.Runtime.InteropServices
Imports Jalmetro.Builder

Namespace Forms
Public Class Main
    ''' <summary>
    ''' Checked by the loader thread before each call back into the UI; while it is True the thread
    ''' stops at its next check, and an exception from Invoke is swallowed by the filtered Catch.
    ''' </summary>
    Private _Disposing As Boolean
    ''' <summary>
    ''' Delegate types that let the loader thread marshal its calls onto the UI thread through
    ''' Control.Invoke.
    ''' </summary>
    Public Delegate Sub ProgressHideDelegate()
    Public Delegate Sub ListAddItemDelegate(ByVal Item As Object)
    Public Delegate Sub UpdateLoadProgress(ByVal Percent As Integer)
    ''' <summary>
    ''' The edit dialog last opened by EditPackage. It is replaced on each edit, so only one
    ''' instance is tracked at a time.
    ''' </summary>
    Private _PackageForm As Package
    Private _PackageIcon As Bitmap
    ''' <summary>
    ''' Faded copy of the package icon, rendered once in Main_Load with
    ''' ControlPaint.DrawImageDisabled.
    ''' </summary>
    Private _PackageIconGreyscale As Bitmap
    Private _SystemSchemeIcon As Bitmap
    Private _ListEmailIcon As Bitmap
    Private _ListEditIcon As Bitmap
    Private _ListWebsiteIcon As Bitmap
    Private _ListNotesIcon As Bitmap
    Private _ListApplyIcon As Bitmap
    Private _ListPreviewSoundIcon As Bitmap
    Private _LeftBarBackground As Bitmap
    Private _LeftBarButton As Bitmap
    Private _Activity As Bitmap
    Private _SpLogoTextImage As Bitmap
    Private _LockedImage As Bitmap
    Private _CurrentLeftbarButton As LeftbarButton
    ''' <summary>
    ''' The panel that PanelButton_Click docks and shows after every left-bar click. Drag-drop
    ''' compares against it to decide whether to switch panels before importing.
    ''' </summary>
    Private _CurrentPanel As BufferedPanel
    Private _AboutButton As LeftbarButton
    Private _NewPackageButton As LeftbarButton
    Private _GetMoreButton As LeftbarButton
    Private _AdvancedButton As LeftbarButton
    Private _ActivateButton As LeftbarButton

    Private _HeaderIcon As Bitmap
    Private _HeaderText As String
    ''' <summary>
    ''' When this equals "SoundPackager", the header paints the logo image in place of the title
    ''' text.
    ''' </summary>
    Private _HeaderTitle As String
    Private _HeaderTitleFont As Font
    Private _HeaderTextFont As Font
    Private _HeaderBrush As Drawing.Drawing2D.LinearGradientBrush

    ''' <summary>
    ''' Drawing objects for an applied-package heading. The gradient brush spans 404 pixels,
    ''' starting at _AppliedPackageHeadingPoint.X, and fades from the heading colour to white.
    ''' </summary>
    Private _AppliedPackageLinBrush As Drawing2D.LinearGradientBrush
    Private _AppliedPackageFont As Font
    Private _AppliedPackageFontBrush As SolidBrush
    Private _AppliedPackageHeadingFont As Font
    Private _AppliedPackageHeadingBrush As SolidBrush
    Private _AppliedPackageHeadingPoint As Point
    Private _AppliedPackageHeadingText As String

    Private _ListTitleFont As Font
    Private _ListSmallFont As Font
    ''' <summary>
    ''' Hover flags recomputed on every ItemMouseMove for the selected row. Besides Apply, at most
    ''' one of them is True after each move, and here they decide the cursor shape.
    ''' </summary>
    Private _ListEditOver As Boolean
    Private _ListApplyOver As Boolean
    Private _ListNoteOver As Boolean
    Private _ListEmailOver As Boolean
    Private _ListWebsiteOver As Boolean
    Private _ListPreviewOver As Boolean
    ''' <summary>
    ''' Header layout offsets in pixels. The icon sits at 4,4. Title, logo and description start at
    ''' 4 + 6 + icon width, so a 48-pixel icon puts them at x 58.
    ''' </summary>
    Private Const _HeaderIconPadding As Integer = 4
    Private Const _HeaderTitlePaddingTop As Integer = 0
    Private Const _HeaderTextPaddingLeft As Integer = 6
    Private Const _HeaderTextPadding As Integer = 6
    Private _WebsiteTextSize As SizeF
    Private _EmailTextSize As SizeF
    Private _EmailIconPos As Point
    Private _EmailTextPos As Point
    Private _WebsiteIconPos As Point
    Private _WebsiteTextPos As Point
    Private _UnderlineFont As Font
    Private _EmailLinkHover As Boolean
    Private _WebsiteLinkHover As Boolean
    Private _Wb As AxWBOCXLib.AxWbocx
    ''' <summary>
    ''' Drawn centred just above the progress bar by _PanelProgress_Paint while packages load.
    ''' </summary>
    Private _ProgressText As String
    Private _ProgressBrush As SolidBrush
    ''' <summary>
    ''' One-shot timer created by Restore to open the editor 100 ms later; its own Tick handler
    ''' stops and disposes it.
    ''' </summary>
    Private _RestoreTimer As Timer
    Private tooltip As ToolTip

    Private Declare Function LoadLibraryEx Lib "kernel32.dll" Alias "LoadLibraryExA" ( _
    ByVal lpLibFileName As String, _
    ByVal hFile As Int32, _
    ByVal dwFlags As Int32) As Int32

    ''' <summary>
    ''' GetComputerName gets a buffer of this length plus one for the terminating null, so the size
    ''' passed in starts at 32.
    ''' </summary>
    Friend Const MAX_COMPUTERNAME_LENGTH As Integer = 31

    ''' <summary>
    ''' lpnSize goes in as the buffer capacity and comes back as the number of characters written,
    ''' without the null.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetComputerName", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetComputerName(ByVal lpBuffer As StringBuilder, ByRef lpnSize As Int32) As Boolean
    End Function

    ''' <summary>
    ''' GetMachineSID first calls this with null buffers and zero sizes, so that it reports the
    ''' needed SID size in cbSid and the domain name length in characters in
    ''' cchReferencedDomainName. It then calls it again with buffers of those sizes.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="LookupAccountName", CharSet:=CharSet.Unicode)> _
    Private Shared Function LookupAccountName(ByVal lpSystemName As IntPtr, ByVal lpAccountName As String, ByVal Sid As IntPtr, ByRef cbSid As Int32, ByVal ReferencedDomainName As IntPtr, ByRef cchReferencedDomainName As Int32, ByRef peUse As Int32) As Boolean
    End Function
    ''' <summary>
    ''' This and the two helpers below return pointers into the SID buffer, so their results are
    ''' read before that buffer is freed.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="GetSidIdentifierAuthority", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetSidIdentifierAuthority(ByVal pSid As IntPtr) As IntPtr
    End Function
    <DllImport("advapi32.dll", EntryPoint:="GetSidSubAuthorityCount", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetSidSubAuthorityCount(ByVal pSid As IntPtr) As IntPtr
    End Function
    <DllImport("advapi32.dll", EntryPoint:="GetSidSubAuthority", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetSidSubAuthority(ByVal pSid As IntPtr, ByVal nSubAuthority As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Values for WINTRUST_DATA as filled in by PerformActivation: no user interface, no revocation
    ''' checking, and a single file as the subject.
    ''' </summary>
    Private Const WTD_UI_NONE As Integer = 2
    Private Const WTD_REVOKE_NONE As Integer = 0
    Private Const WTD_CHOICE_FILE As Integer = 1
    Private Const WTD_REVOCATION_CHECK_NONE As Integer = 16
    Private Const WTD_SAFER_FLAG As Integer = 256

    ''' <summary>
    ''' PerformActivation treats a return value of 0 as success and any other value as failure.
    ''' </summary>
    <DllImport("wintrust.dll", EntryPoint:="WinVerifyTrust", CharSet:=CharSet.Unicode)> _
    Private Shared Function WinVerifyTrust(ByVal hwnd As IntPtr, ByRef pgActionID As Guid, ByRef pWinTrustData As WINTRUST_DATA) As Int32
    End Function

    ''' <summary>
    ''' Mirrors the native structure field by field in declaration order. cbStruct must hold the
    ''' marshalled size before the call, and pFile must point to unmanaged memory that holds a
    ''' WINTRUST_FILE_INFO.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure WINTRUST_DATA
        Friend cbStruct As Int32
        Friend pPolicyCallbackData As IntPtr
        Friend pSIPClientData As IntPtr
        Friend dwUIChoice As Int32
        Friend fdwRevocationChecks As Int32
        Friend dwUnionChoice As Int32
        Friend pFile As IntPtr
        Friend dwStateAction As Int32
        Friend hWVTStateData As IntPtr
        Friend pwszURLRefrence As IntPtr
        Friend dwProvFlags As Int32
        Friend dwUIContext As Int32
    End Structure

    ''' <summary>
    ''' When StructureToPtr copies this structure, pcwszFilePath is marshalled as a pointer to a
    ''' Unicode string.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure WINTRUST_FILE_INFO
        Friend cbStruct As Int32
        Friend pcwszFilePath As String
        Friend hFile As IntPtr
        Friend pgKnownSubject As IntPtr
    End Structure

    ''' <summary>
    ''' Builds the left bar in code once InitializeComponent has created _PanelLeftbar and the other
    ''' designer controls. It then sets the header texts and images and queues the start-up check.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' The left bar's buttons, top to bottom. Activate stays hidden until the start-up
        ' activation check finds no activation.
        _NewPackageButton = AddLeftbarButton("New Package", 60, AddressOf PanelButton_Click)
        ' Each button sits 44 pixels below the previous one, from 60 down to 236.
        _GetMoreButton = AddLeftbarButton("Get More", 104, AddressOf PanelButton_Click)
        _AdvancedButton = AddLeftbarButton("Advanced", 148, AddressOf PanelButton_Click)
        _AboutButton = AddLeftbarButton("About", 192, AddressOf PanelButton_Click)
        ' Activate gets its own handler, which runs activation with the helper's dialog shown.
        _ActivateButton = AddLeftbarButton("Activate", 236, AddressOf _ActivateButton_Click)
        _ActivateButton.Visible = False
        ' Starts on the packages panel; PanelButton_Click docks and shows whatever panel this
        ' field holds.
        _CurrentPanel = _PanelPackages

        _HeaderIcon = My.Resources.package
        _HeaderTitle = "SoundPackager"
        _HeaderText = "Apply, edit, copy or remove your SoundPackages, or create a new one."
        _SpLogoTextImage = My.Resources.sp_logo_text
        _LockedImage = My.Resources.locked
        _ProgressText = "Loading SoundPackages..."
        ' The brush takes the panel's ForeColor once, here; a later colour change does not reach
        ' the progress text.
        _ProgressBrush = New SolidBrush(_PanelProgress.ForeColor)

        ' The first idle moment runs the start-up activation check.
        AddHandler System.Windows.Forms.Application.Idle, AddressOf Application_Idle
    End Sub

    ''' <summary>
    ''' Creates a left-bar button at the given Top, attaches the given Click handler and adds the
    ''' button to the left bar. Callers keep the returned reference so PanelButton_Click can tell
    ''' the buttons apart by identity.
    ''' </summary>
    Private Function AddLeftbarButton(ByVal Text As String, ByVal Top As Integer, ByVal Click As EventHandler) As LeftbarButton
        Dim Button As New LeftbarButton
        Button.Text = Text
        Button.Top = Top
        AddHandler Button.Click, Click
        _PanelLeftbar.Controls.Add(Button)
        Return Button
    End Function

    ''' <summary>
    ''' Saves the configuration before the form closes, then hides the window at once while closing
    ''' carries on.
    ''' </summary>
    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Config.Save()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Package loading starts first so its thread runs while fonts, icons and brushes are prepared.
    ''' The loader's Invoke calls wait until the UI thread pumps messages, which happens only after
    ''' this handler returns, so the list fonts exist before any item is drawn.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadThemes()
        ' Fixed starting size of 750 by 542 pixels.
        Me.Size = New Size(750, 542)
        ' Moves the Restore button onto the same row as the Remove button, keeping its X.
        _ButtonRestore.Location = New Point(_ButtonRestore.Location.X, _ButtonRemove.Location.Y)
        _ListTitleFont = New Font(_ListPackages.Font, FontStyle.Bold)
        ' Same family, style and unit as the list font, one size unit smaller; version and author
        ' text use it.
        _ListSmallFont = New Font(_ListPackages.Font.FontFamily, _ListPackages.Font.Size - 1, _ListPackages.Font.Style, _ListPackages.Font.Unit)
        _PackageIcon = My.Resources.package

        _ListEmailIcon = My.Resources.email24
        _ListEditIcon = My.Resources.edit
        _ListWebsiteIcon = My.Resources.web24
        _ListNotesIcon = My.Resources.note24
        _ListApplyIcon = My.Resources.play
        _ListPreviewSoundIcon = My.Resources.speaker
        _SystemSchemeIcon = My.Resources.windowsflag
        _LeftBarBackground = My.Resources.leftbar
        _LeftBarButton = My.Resources.leftbar_button

        _HeaderTitleFont = New Font("Trebuchet MS", 20, FontStyle.Bold)
        _HeaderTextFont = New Font("Trebuchet MS", 13, FontStyle.Regular, GraphicsUnit.Pixel)
        ' Vertical gradient from grey 185 at the top to white at the bottom, sized to the header's
        ' client rectangle as it is at load time.
        _HeaderBrush = New Drawing2D.LinearGradientBrush(_PanelHeader.ClientRectangle, Color.FromArgb(255, 185, 185, 185), Color.White, Drawing2D.LinearGradientMode.Vertical)
        _AppliedPackageFont = New Font(Config.SystemFontName, 14, FontStyle.Regular, GraphicsUnit.Pixel)
        _AppliedPackageFontBrush = New SolidBrush(Color.FromArgb(51, 51, 51))
        _AppliedPackageHeadingFont = New Font(Config.SystemFontName, 16, FontStyle.Regular, GraphicsUnit.Pixel)
        _AppliedPackageLinBrush = New Drawing2D.LinearGradientBrush(New RectangleF(_AppliedPackageHeadingPoint.X, 0, 404, 1), Color.FromArgb(154, 99, 44), Color.White, Drawing2D.LinearGradientMode.Horizontal)
        _AppliedPackageHeadingBrush = New SolidBrush(Color.FromArgb(154, 99, 44))

        ' A new 32-bit ARGB bitmap the size of the package icon, so the faded copy keeps
        ' transparency.
        _PackageIconGreyscale = New Bitmap(_PackageIcon.Width, _PackageIcon.Height, Imaging.PixelFormat.Format32bppArgb)
        Using GreyGraphics As Graphics = Graphics.FromImage(_PackageIconGreyscale)
            ControlPaint.DrawImageDisabled(GreyGraphics, _PackageIcon, 0, 0, Color.Transparent)
        End Using
        ' On every OS other than Vista, the left bar and header fonts switch family but keep the
        ' left bar font's size, style, unit and character set.
        If Config.SystemOs <> AppConfig.Os.Vista Then
            _PanelLeftbar.Font = New Font("Trebuchet MS", _PanelLeftbar.Font.Size, _
                                                _PanelLeftbar.Font.Style, _PanelLeftbar.Font.Unit, _PanelLeftbar.Font.GdiCharSet)
            _PanelHeader.Font = New Font("Trebuchet MS", _PanelLeftbar.Font.Size, _
                                                _PanelLeftbar.Font.Style, _PanelLeftbar.Font.Unit, _PanelLeftbar.Font.GdiCharSet)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke from LoadPackageCallback. Selecting the item flagged as
    ''' the start-up package raises SelectedIndexChanged, which sets Config.CurrentSelectedPackage.
    ''' </summary>
    Public Sub ListAddItemMethod(ByVal Item As Object)
        _ListPackages.Items.Add(Item)
        If TypeOf Item Is ListPackagesItem AndAlso CType(Item, ListPackagesItem).AddAsSelected Then
            _ListPackages.SelectedIndex = _ListPackages.Items.Count - 1
        End If
    End Sub

    Public ReadOnly Property ListPackages() As BufferedListbox
        Get
            Return _ListPackages
        End Get
    End Property

    ''' <summary>
    ''' Invoked once, after loading finishes: removes the loading overlay and makes the list usable
    ''' again.
    ''' </summary>
    Public Sub ProgressHideMethod()
        _PanelProgress.Visible = False
        _ListPackages.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the progress overlay and loads packages on a new thread, returning at once so the
    ''' window stays responsive.
    ''' </summary>
    Friend Sub LoadThemes()
        _PanelProgress.Visible = True
        Dim LoadThread As New System.Threading.Thread(AddressOf LoadThemes_Thread)
        LoadThread.Start()
    End Sub
    ''' <summary>
    ''' Worker-thread body. It copies the default packages, then loads all packages, and
    ''' PackageManager calls LoadPackageCallback once per package. Afterwards it hides the overlay
    ''' on the UI thread. The Catch filter swallows exceptions only while _Disposing is True; any
    ''' other exception escapes the thread.
    ''' </summary>
    Private Sub LoadThemes_Thread()
        Try
            PackageManager.CopyDefaultPackages()
            PackageManager.LoadPackages(AddressOf LoadPackageCallback)
            If _Disposing = True Then
                Exit Sub
            End If
            Dim ProgressHide As ProgressHideDelegate = AddressOf ProgressHideMethod
            _PanelProgress.Invoke(ProgressHide)
            ' Runs on the worker thread after the overlay is already hidden, so the list can be
            ' usable for a moment while no applied package is known yet.
            If Config.CurrentAppliedPackage Is Nothing Then Config.CurrentAppliedPackage = PackageManager.GetAppliedPackage()
        Catch When _Disposing
            ' The window was closed between a check above and its Invoke; the loading just stops.
        End Try
    End Sub

    ''' <summary>
    ''' Called on the worker thread for each loaded package, with the total count. It builds the
    ''' list item, flags it if its path matches the start-up package, adds it to the list through
    ''' Invoke, and updates the progress bar the same way.
    ''' </summary>
    Private Sub LoadPackageCallback(ByVal Package As SoundPackage, ByVal PackageCount As Integer)
        If _Disposing = True Then
            Exit Sub
        End If
        Dim ListItem As New ListPackagesItem(Package)
        ' Case-insensitive path comparison, so "C:\A.soundpack" matches "c:\a.SOUNDPACK".
        If Package.FilePath.ToLower.Equals(Config.StartupFocusedPackage.ToLower) Then
            ListItem.AddAsSelected = True
        End If
        ' Checked again just before Invoke, which narrows the gap in which the form can be closed
        ' between the check and the call.
        If _Disposing = True Then
            Exit Sub
        End If
        Dim ListDelegate As ListAddItemDelegate = AddressOf ListAddItemMethod
        _ListPackages.Invoke(ListDelegate, ListItem)
        Dim UpdateProgressDel As New UpdateLoadProgress(AddressOf UpdateLoadingProgress)
        ' Percent is Config.Packages.Count divided by PackageCount, times 100, rounded by
        ' Convert.ToInt32. For example, 3 of 12 gives 25 and 1 of 3 gives 33.
        _ProgressLoading.Invoke(UpdateProgressDel, Convert.ToInt32((Config.Packages.Count / PackageCount) * 100))
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread; Invalidate repaints the bar with the new value at once.
    ''' </summary>
    Private Sub UpdateLoadingProgress(ByVal Percent As Integer)
        _ProgressLoading.Value = Percent
        _ProgressLoading.Invalidate()
    End Sub

    ''' <summary>
    ''' Imports only the first dropped file, and only when it exists and has a .soundpack extension
    ''' compared case-insensitively; any other drop does nothing. The file is moved into
    ''' MyPackagesPath, loaded, added to Config.Packages and the list, and the last row is selected.
    ''' </summary>
    Private Sub Main_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim Files As Array = e.Data.GetData(DataFormats.FileDrop)
            If Files.Length > 0 Then
                Dim NewPackage As FileInfo = New FileInfo(Files(0))
                If NewPackage.Exists Then
                    If Not NewPackage.Extension.ToLower.Equals(".soundpack") Then
                        Exit Sub
                    End If
                    ' The path is joined by plain concatenation, so MyPackagesPath has to end with
                    ' a directory separator.
                    Dim NewPackagePath As String = Config.MyPackagesPath & NewPackage.Name
                    ' MoveTo removes the file from where it was dropped. If a file with the same
                    ' name already exists in MyPackagesPath, the move throws and nothing is added.
                    Try
                        NewPackage.MoveTo(NewPackagePath)
                    Catch ex As Exception
                        ErrorMessage(My.Resources.ImportSoundPackageText, My.Resources.ImportPackageError & vbCrLf & vbCrLf & NewPackage.FullName & vbCrLf & vbCrLf & My.Resources.ImportPermissionCheckText)
                        Exit Sub
                    End Try
                    NewPackage = New FileInfo(NewPackagePath)
                    ' When another panel is current, a click on the New Package button is
                    ' simulated first, and that click also runs its handler.
                    If _CurrentPanel IsNot _PanelPackages Then
                        PanelButton_Click(_NewPackageButton, Nothing)
                    End If
                    ' Lets pending paint messages run before the package loads.
                    System.Windows.Forms.Application.DoEvents()
                    ' When LoadPackage returns Nothing, the moved file stays in MyPackagesPath but
                    ' is added neither to Config.Packages nor to the list.
                    Dim LoadedPackage As SoundPackage = PackageManager.LoadPackage(NewPackage)
                    If LoadedPackage IsNot Nothing Then
                        ' Config.Packages and the list get the package in the same step, because
                        ' DrawItem and SelectedIndexChanged read Config.Packages at the list
                        ' index.
                        Config.Packages.Add(LoadedPackage)
                        _ListPackages.Items.Add(New ListPackagesItem(LoadedPackage))
                    End If
                    _ListPackages.SelectedIndex = _ListPackages.Items.Count - 1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the Copy cursor only when the first dragged file exists and has a .soundpack
    ''' extension, the same test DragDrop repeats. In every other case the drop is refused.
    ''' </summary>
    Private Sub Main_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim Files As Array = e.Data.GetData(DataFormats.FileDrop)
            If Files.Length > 0 Then
                Dim DroppedFile As FileInfo = New FileInfo(Files(0))
                If DroppedFile.Exists AndAlso DroppedFile.Extension.ToLower.Equals(".soundpack") Then
                    e.Effect = DragDropEffects.Copy
                    Exit Sub
                End If
            End If
        End If
        e.Effect = DragDropEffects.None
    End Sub

    ''' <summary>
    ''' IndexFromPoint returns -1 for empty space below the rows, so double-clicking there opens the
    ''' import dialog, while double-clicking a row applies the selected package.
    ''' </summary>
    Private Sub _ListPackages_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ListPackages.DoubleClick
        Dim MouseLocation As Point = _ListPackages.PointToClient(MousePosition)
        Dim SelectedItem As Integer = _ListPackages.IndexFromPoint(MouseLocation)
        If SelectedItem < 0 OrElse _ListPackages.Items.Count = 0 Then
            _ButtonOpen_Click(Nothing, Nothing)
        Else
            _ButtonApply_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Owner-draws one 58-pixel row. It draws the icon with optional system and lock badges, the
    ''' bold name, the small version and author, and the Apply and Edit icons at the right. Optional
    ''' notes, email, website and preview icons follow the version text. Package data comes from
    ''' Config.Packages at the row's index. Each optional icon's rectangle is stored on the list
    ''' item so ItemMouseUp and ItemMouseMove can hit-test against what was drawn.
    ''' </summary>
    Private Sub _ListPackages_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles _ListPackages.DrawItem
        ' The list raises DrawItem with index -1 when it has no rows; there is nothing to draw
        ' then.
        If e.Index < 0 Then
            Exit Sub
        End If
        Dim ListPackagesItem As ListPackagesItem = _ListPackages.Items(e.Index)
        Dim CurrentPackage As SoundPackage = Config.Packages(e.Index)
        ' e.ForeColor already reflects selection, so selected rows get the selection text colour.
        Dim ItemBrush As SolidBrush = New SolidBrush(e.ForeColor)

        ' The icon sits 3 pixels right of and 4 pixels below the row's top-left corner.
        Dim IconPadding As Point = New Point(e.Bounds.X + 3, e.Bounds.Y + 4)
        Dim IconImage As Bitmap
        If CurrentPackage.PreviewIcon Is Nothing Then
            IconImage = _PackageIcon
        Else
            IconImage = CurrentPackage.PreviewIcon
        End If

        Dim TitleText As String = CurrentPackage.Name
        ' The title starts 6 pixels right of the icon's drawn width.
        Dim TitlePosition As Point = New Point(IconPadding.X + 6 + SoundPackage.PreviewIconWidth, IconPadding.Y)
        Dim TitleSize As SizeF = e.Graphics.MeasureString(TitleText, _ListTitleFont, e.Bounds.Width)
        e.DrawBackground()
        ' Keeps the caller's interpolation mode so it can be restored once the icons and badges
        ' are drawn.
        Dim InterpolationMode As Drawing2D.InterpolationMode = e.Graphics.InterpolationMode
        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        e.Graphics.DrawImage(IconImage, IconPadding.X, IconPadding.Y, SoundPackage.PreviewIconWidth, SoundPackage.PreviewIconHeight)
        If CurrentPackage.SystemPackage = True Then
            ' The badge is aligned to the icon bitmap's own width and height, not to the preview
            ' draw size. For a 48-pixel icon and a 16-pixel badge it lands at offset 32,32 from
            ' the icon corner.
            e.Graphics.DrawImage(_SystemSchemeIcon, IconPadding.X + IconImage.Width - _SystemSchemeIcon.Width, IconPadding.Y + IconImage.Height - _SystemSchemeIcon.Height, _SystemSchemeIcon.Width, _SystemSchemeIcon.Height)
        End If
        If Not String.IsNullOrEmpty(CurrentPackage.Password) Then
            ' Uses the same corner as the system badge, so when both apply the lock is drawn on
            ' top.
            e.Graphics.DrawImage(_LockedImage, IconPadding.X + IconImage.Width - _LockedImage.Width, IconPadding.Y + IconImage.Height - _LockedImage.Height, _LockedImage.Width, _LockedImage.Height)
        End If
        e.Graphics.InterpolationMode = InterpolationMode
        e.Graphics.DrawString(TitleText, _ListTitleFont, ItemBrush, TitlePosition)
        Dim VerSize As SizeF = e.Graphics.MeasureString("v" & CurrentPackage.Version, _ListSmallFont, e.Bounds.Width)
        ' Bottom-aligns the version with the title. X is 4 pixels past the title's measured width,
        ' and Y is the title font height minus the version text height. With a 15-pixel title font
        ' and 12-pixel version text, the version is drawn 3 pixels lower than the title.
        Dim VerPosition As Point = New Point(TitlePosition.X + TitleSize.Width + 4, TitlePosition.Y + _ListTitleFont.Height - VerSize.Height)
        If Not String.IsNullOrEmpty(CurrentPackage.Version) Then
            e.Graphics.DrawString("v" & CurrentPackage.Version, _ListSmallFont, ItemBrush, VerPosition)
        End If
        Dim AuthorText As String = CurrentPackage.Author
        Dim AuthorSize As SizeF = e.Graphics.MeasureString(AuthorText, _ListTitleFont, e.Bounds.Width)
        ' Author text goes 20 pixels below the title's top.
        Dim AuthorPosition As Point = New Point(TitlePosition.X, TitlePosition.Y + 20)
        e.Graphics.DrawString(CurrentPackage.Author, _ListSmallFont, ItemBrush, AuthorPosition)

        Dim IconSize As Integer = 16
        Dim IconSpacing As Integer = 4

        ' Edit sits 8 pixels from the row width's right edge and Apply 4 pixels left of Edit.
        ' ItemMouseUp and ItemMouseMove rebuild these rectangles with the same formulas, so all
        ' three places must change together.
        Dim EditButtonPosition As Point = New Point(e.Bounds.Width - 8 - _ListEditIcon.Width, e.Bounds.Y + 4)
        Dim ApplyButtonPosition As Point = New Point(EditButtonPosition.X - 4 - _ListApplyIcon.Width, e.Bounds.Y + 4)
        e.Graphics.DrawImage(_ListApplyIcon, ApplyButtonPosition.X, ApplyButtonPosition.Y, _ListApplyIcon.Width, _ListApplyIcon.Height)
        ' The package named "Windows Default" gets no Edit icon.
        If Not CurrentPackage.Name.Equals("Windows Default") Then
            e.Graphics.DrawImage(_ListEditIcon, EditButtonPosition.X, EditButtonPosition.Y, _ListEditIcon.Width, _ListEditIcon.Height)
        End If

        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

        ' Optional icons start 14 pixels after the version text and advance 20 pixels each (16
        ' wide plus 4 gap). If the version ends at x 200, the icons go to 214, 234, 254 and 274,
        ' skipping any whose field is empty.
        Dim XPos As Integer = VerPosition.X + VerSize.Width + 14
        If Not String.IsNullOrEmpty(CurrentPackage.Notes) Then
            Dim NotesIconPosition As Point = New Point(XPos, e.Bounds.Y + 4)
            ' A rectangle is stored only when its icon is drawn; the click and hover handlers
            ' hit-test against these stored values.
            ListPackagesItem.NoteIconRect = New Rectangle(NotesIconPosition.X, NotesIconPosition.Y, IconSize, IconSize)
            e.Graphics.DrawImage(_ListNotesIcon, NotesIconPosition.X, NotesIconPosition.Y, IconSize, IconSize)
            XPos += IconSize + IconSpacing
        End If
        If Not String.IsNullOrEmpty(CurrentPackage.Email) Then
            Dim EmailIconPosition As Point = New Point(XPos, e.Bounds.Y + 4)
            ListPackagesItem.EmailIconRect = New Rectangle(EmailIconPosition.X, EmailIconPosition.Y, IconSize, IconSize)
            e.Graphics.DrawImage(_ListEmailIcon, EmailIconPosition.X, EmailIconPosition.Y, IconSize, IconSize)
            XPos += IconSize + IconSpacing
        End If
        If Not String.IsNullOrEmpty(CurrentPackage.Website) Then
            Dim WebsiteIconPosition As Point = New Point(XPos, e.Bounds.Y + 4)
            ListPackagesItem.WebsiteIconRect = New Rectangle(WebsiteIconPosition.X, WebsiteIconPosition.Y, IconSize, IconSize)
            e.Graphics.DrawImage(_ListWebsiteIcon, WebsiteIconPosition.X, WebsiteIconPosition.Y, IconSize, IconSize)
            XPos += IconSize + IconSpacing
        End If
        If Not String.IsNullOrEmpty(CurrentPackage.PreviewSound) Then
            ' The preview icon is placed one pixel higher than the others.
            Dim PreviewIconPosition As Point = New Point(XPos, e.Bounds.Y + 3)
            ListPackagesItem.PreviewIconRect = New Rectangle(PreviewIconPosition.X, PreviewIconPosition.Y, IconSize, IconSize)
            e.Graphics.DrawImage(_ListPreviewSoundIcon, PreviewIconPosition.X, PreviewIconPosition.Y, IconSize, IconSize)
        End If
    End Sub

    Private Sub _ListPackages_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles _ListPackages.MeasureItem
        ' Every row has the same height, matching the layout DrawItem assumes.
        e.ItemHeight = 58
    End Sub

    ''' <summary>
    ''' Acts only when the released row is the selected one. The click location is tested against
    ''' Edit, then Apply, then the stored optional icon rectangles, and the first match wins.
    ''' </summary>
    Private Sub _ListPackages_ItemClicked(ByVal sender As Object, ByVal e As Jalmetro.Builder.BufferedListbox.ItemMouseUpEventArgs) Handles _ListPackages.ItemMouseUp
        If _ListPackages.SelectedIndex < 0 Or Not _ListPackages.SelectedIndex = e.ItemIndex Then
            Exit Sub
        End If
        Dim CurrentPackage As ListPackagesItem = CType(_ListPackages.Items(_ListPackages.SelectedIndex), ListPackagesItem)
        Dim EditButtonRect As Rectangle = New Rectangle(e.Bounds.Width - 8 - _ListEditIcon.Width, e.Bounds.Y + 4, _ListEditIcon.Width, _ListEditIcon.Height)
        Dim ApplyButtonRect As Rectangle = New Rectangle(EditButtonRect.X - 4 - _ListApplyIcon.Width, e.Bounds.Y + 4, _ListApplyIcon.Width, _ListApplyIcon.Height)
        If EditButtonRect.Contains(e.ClickLocation) Then
            ' For a password-protected package, editing continues only when the Password dialog
            ' returns OK.
            If Not String.IsNullOrEmpty(Config.CurrentSelectedPackage.Password) Then
                Dim PasswordForm As New Password
                If Not PasswordForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
            End If
            EditPackage()
        ElseIf ApplyButtonRect.Contains(e.ClickLocation) Then
            _ButtonApply_Click(Me, EventArgs.Empty)
        ElseIf CurrentPackage.NoteIconRect.Contains(e.ClickLocation) Then
            ' The note icon shows the package notes by setting the list's tooltip text.
            _ListPackages.TooltipText = CurrentPackage.SoundPack.Notes
        ElseIf CurrentPackage.EmailIconRect.Contains(e.ClickLocation) Then
            LaunchPackageEmail()
        ElseIf CurrentPackage.WebsiteIconRect.Contains(e.ClickLocation) Then
            LaunchPackageWebsite()
        ElseIf CurrentPackage.PreviewIconRect.Contains(e.ClickLocation) Then
            PlayPackagePreviewSound()
        End If
    End Sub

    ''' <summary>
    ''' Closes any earlier editor, then opens a new modal Package dialog whose title has the
    ''' selected package's name appended. On OK it applies the package when ApplyOnEdit is set.
    ''' AllowCopy is read again afterwards to refresh the Copy button.
    ''' </summary>
    Private Sub EditPackage()
        If _PackageForm IsNot Nothing Then
            If Not _PackageForm.Disposing Then
                _PackageForm.Close()
            End If
            _PackageForm = Nothing
        End If
        _PackageForm = New Package
        _PackageForm.Text = _PackageForm.Text & Config.CurrentSelectedPackage.Name
        If _PackageForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Config.ApplyOnEdit Then
                _ButtonApply_Click(Nothing, Nothing)
            End If
        End If
        _ButtonCopy.Enabled = Config.CurrentSelectedPackage.AllowCopy
    End Sub

    ''' <summary>
    ''' Copies the list selection into Config.CurrentSelectedPackage by index and sets the buttons.
    ''' An index of -1 with rows still present leaves every button as it was. Restore is enabled
    ''' only for packages other than "Windows Default" that have more than one backup file: one
    ''' backup leaves it off, two turn it on.
    ''' </summary>
    Private Sub _ListPackages_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ListPackages.SelectedIndexChanged
        If _ListPackages.SelectedIndex < 0 Then
            If _ListPackages.Items.Count = 0 Then
                _ButtonApply.Enabled = False
                _ButtonCopy.Enabled = False
                _ButtonRemove.Enabled = False
            End If
            Exit Sub
        End If
        Config.CurrentSelectedPackage = Config.Packages.Item(_ListPackages.SelectedIndex)
        _ButtonApply.Enabled = True
        _ButtonCopy.Enabled = Config.CurrentSelectedPackage.AllowCopy
        ' The If yields 0 or 1, which converts to False or True for Enabled.
        _ButtonRestore.Enabled = If(Config.CurrentSelectedPackage.Name.Equals("Windows Default") OrElse PackageManager.GetBackupFiles(Config.CurrentSelectedPackage).Length <= 1, 0, 1)
        _ButtonRemove.Enabled = Not Config.CurrentSelectedPackage.Name.Equals("Windows Default")
    End Sub

    ''' <summary>
    ''' Clears every hover flag so each mouse move starts from a clean state.
    ''' </summary>
    Private Sub ResetListOverFlags()
        _ListApplyOver = False
        _ListEditOver = False
        _ListNoteOver = False
        _ListEmailOver = False
        _ListWebsiteOver = False
        _ListPreviewOver = False
    End Sub

    ''' <summary>
    ''' Hit-tests the pointer against the selected row's icons and shows the hand cursor over any of
    ''' them. For "Windows Default" only the Apply icon counts, and the fallback cursor there is
    ''' Default instead of Arrow.
    ''' </summary>
    Private Sub _ListPackages_ItemMouseMove(ByVal sender As Object, ByVal e As Jalmetro.Builder.BufferedListbox.ItemMouseMoveEventArgs) Handles _ListPackages.ItemMouseMove
        If _ListPackages.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim CurrentPackage As ListPackagesItem = CType(_ListPackages.Items(_ListPackages.SelectedIndex), ListPackagesItem)
        Dim EditButtonRect As Rectangle = New Rectangle(e.Bounds.Width - 8 - _ListEditIcon.Width, e.Bounds.Y + 4, _ListEditIcon.Width, _ListEditIcon.Height)
        Dim ApplyButtonRect As Rectangle = New Rectangle(EditButtonRect.X - 4 - _ListApplyIcon.Width, e.Bounds.Y + 4, _ListApplyIcon.Width, _ListApplyIcon.Height)
        ResetListOverFlags()
        _ListApplyOver = ApplyButtonRect.Contains(e.MouseLocation)
        If Not CurrentPackage.SoundPack.Name.Equals("Windows Default") Then
            If EditButtonRect.Contains(e.MouseLocation) Then
                _ListEditOver = True
            ElseIf CurrentPackage.NoteIconRect.Contains(e.MouseLocation) Then
                _ListNoteOver = True
            ElseIf CurrentPackage.EmailIconRect.Contains(e.MouseLocation) Then
                _ListEmailOver = True
            ElseIf CurrentPackage.WebsiteIconRect.Contains(e.MouseLocation) Then
                _ListWebsiteOver = True
            ElseIf CurrentPackage.PreviewIconRect.Contains(e.MouseLocation) Then
                _ListPreviewOver = True
            End If
            If _ListApplyOver Or _ListEditOver Or _ListNoteOver Or _ListEmailOver Or _ListWebsiteOver Or _ListPreviewOver Then
                ' The cursor is assigned only when it differs, so repeated moves over the same
                ' area do not reset it every time.
                If Not _ListPackages.Cursor = Cursors.Hand Then
                    _ListPackages.Cursor = Cursors.Hand
                End If
            Else
                If Not _ListPackages.Cursor = Cursors.Arrow Then
                    _ListPackages.Cursor = Cursors.Arrow
                End If
            End If
        Else
            If _ListApplyOver Then
                If Not _ListPackages.Cursor = Cursors.Hand Then
                    _ListPackages.Cursor = Cursors.Hand
                End If
            Else
                If Not _ListPackages.Cursor = Cursors.Default Then
                    _ListPackages.Cursor = Cursors.Default
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the clicked left-bar button's action, repaints the header, then docks _CurrentPanel to
    ''' fill and shows it. New Package runs the new-package flow, About and Advanced open modal
    ''' dialogs, and Get More opens the gallery page. A button whose Selected is True is ignored.
    ''' </summary>
    Private Sub PanelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ClickedButton As LeftbarButton = CType(sender, LeftbarButton)
        If ClickedButton.Selected Then
            Exit Sub
        End If
        If ClickedButton Is _NewPackageButton Then
            _ButtonNew_Click(Me, EventArgs.Empty)
        ElseIf ClickedButton Is _AboutButton Then
            Dim AboutDlg As New About
            AboutDlg.ShowDialog(Me)
        ElseIf ClickedButton Is _NewPackageButton Then

        ElseIf ClickedButton Is _GetMoreButton Then
            _ButtonGetMore_Click(sender, e)
        ElseIf ClickedButton Is _AdvancedButton Then
            Dim AdvancedDlg As New Advanced
            AdvancedDlg.ShowDialog(Me)
        End If
        _PanelHeader.Invalidate()

        _CurrentPanel.Dock = DockStyle.Fill
        _CurrentPanel.Visible = True
    End Sub

    ''' <summary>
    ''' Paints the background image and a centred title, plus a faint flipped copy at alpha 16.
    ''' ScaleTransform(1, -1) negates y, so the negative rectangle top lands below the title. With a
    ''' text height of 20, the title spans y 10 to 30 and the mirrored copy spans y 19 to 39.
    ''' </summary>
    Private Sub _PanelLeftbar_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _PanelLeftbar.Paint
        Dim DisplayText As String = "SoundPackager"
        e.Graphics.DrawImage(Me._LeftBarBackground, 0, 0, Me._LeftBarBackground.Width, Me._LeftBarBackground.Height)
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        Dim CenteredFormat As New StringFormat
        CenteredFormat.Alignment = StringAlignment.Center
        CenteredFormat.LineAlignment = StringAlignment.Center
        Dim TextSize As SizeF = e.Graphics.MeasureString(DisplayText, _PanelLeftbar.Font, _PanelLeftbar.Width, StringFormat.GenericTypographic)
        e.Graphics.ScaleTransform(1, -1)
        Using ShadowBrush As New Drawing.SolidBrush(Color.FromArgb(16, 255, 255, 255))
            e.Graphics.DrawString(DisplayText, Me._PanelLeftbar.Font, ShadowBrush, New RectangleF(0.0, 10 - TextSize.Height - (TextSize.Height * 1.65F) + 4, _PanelLeftbar.Width, TextSize.Height), CenteredFormat)
        End Using
        ' Drops the flip so the real title is drawn upright.
        e.Graphics.ResetTransform()
        e.Graphics.DrawString(DisplayText, _PanelLeftbar.Font, Brushes.White, New Drawing.RectangleF(0.0, 10, _PanelLeftbar.Width, TextSize.Height), CenteredFormat)
    End Sub

    ''' <summary>
    ''' Fills the repaint area with the gradient and draws the icon, then either the title text or
    ''' the logo image. The description wraps in the space below the title's height. Its width is
    ''' panel width minus 4, minus the icon width, minus 18: a 600-pixel panel with a 48-pixel icon
    ''' gives 530.
    ''' </summary>
    Private Sub _PanelHeader_Paint(sender As Object, e As PaintEventArgs) Handles _PanelHeader.Paint
        ' The brush is defined over the whole client area, so filling only the clip rectangle
        ' keeps the gradient continuous across partial repaints.
        e.Graphics.FillRectangle(_HeaderBrush, e.ClipRectangle)
        e.Graphics.DrawImage(_HeaderIcon, _HeaderIconPadding, _HeaderIconPadding, _HeaderIcon.Width, _HeaderIcon.Height)

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        Dim TextFormat As New StringFormat
        Dim TitleSize As SizeF = e.Graphics.MeasureString(_HeaderTitle, _HeaderTitleFont)
        TextFormat.Trimming = StringTrimming.EllipsisWord
        If Not _HeaderTitle.Equals("SoundPackager") Then
            e.Graphics.DrawString(_HeaderTitle, _HeaderTitleFont, Brushes.Black, _
                                CType(_HeaderIconPadding + _HeaderTextPadding + _HeaderIcon.Width, Single), _HeaderTitlePaddingTop)
        Else
            ' The logo's size stands in for the title size, so the description starts below the
            ' logo.
            TitleSize = New SizeF(_SpLogoTextImage.Width, _SpLogoTextImage.Height)
            e.Graphics.DrawImage(_SpLogoTextImage, _HeaderIconPadding + _HeaderTextPadding + _HeaderIcon.Width, _HeaderIconPadding, _SpLogoTextImage.Width, _SpLogoTextImage.Height)
        End If
        Dim HeaderTextRect As New Rectangle(_HeaderIconPadding + _HeaderTextPadding + _HeaderIcon.Width, CType(TitleSize.Height, Integer), _
                            _PanelHeader.Width - _HeaderIconPadding - _HeaderIcon.Width - (_HeaderTextPadding * 3), _
                            CType(_PanelHeader.Height - TitleSize.Height, Integer))
        e.Graphics.DrawString(_HeaderText, _HeaderTextFont, Brushes.Black, HeaderTextRect, TextFormat)
    End Sub

    ''' <summary>
    ''' When the package names a preview sound, that file is played from the package path. Otherwise
    ''' groups and sounds are scanned in order, and the first non-empty scheme sound is played. For
    ''' the Windows default label, that is the default value of the sound's .Default registry subkey
    ''' under the current user; for any other sound, it is the file name joined to the package path.
    ''' Nothing plays when nothing is found.
    ''' </summary>
    Private Sub PlayPackagePreviewSound()
        Dim PackagePath As String = PackageManager.GetCurrentPackagePath
        If Config.CurrentSelectedPackage.PreviewSound.Equals(String.Empty) Then
            Dim FirstSound As String = String.Empty
            For GroupIndex As Integer = 0 To Config.CurrentSelectedPackage.SoundGroups.Count - 1
                Dim SGroup As SystemSoundGroup = Config.CurrentSelectedPackage.SoundGroups(GroupIndex)
                For SoundIndex As Integer = 0 To SGroup.Sounds.Count - 1
                    Dim SSound As SystemSound = SGroup.Sounds(SoundIndex)
                    If SSound.SchemeSound IsNot Nothing AndAlso Not SSound.SchemeSound.Equals(String.Empty) Then
                        FirstSound = SSound.SchemeSound
                        If FirstSound.Equals(Config.WindowsDefaultLabel) Then
                            Dim WinKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SSound.RegistryPath, True)
                            Dim WinKeyDefault As Microsoft.Win32.RegistryKey = Nothing
                            If WinKey IsNot Nothing Then
                                WinKeyDefault = WinKey.OpenSubKey(".Default")
                            End If
                            FirstSound = String.Empty
                            If WinKeyDefault IsNot Nothing Then
                                ' An empty value name reads the key's default, unnamed value; a
                                ' missing value becomes an empty string.
                                Dim WinDefault As String = WinKeyDefault.GetValue(String.Empty)
                                If WinDefault Is Nothing Then WinDefault = String.Empty
                                FirstSound = WinDefault
                            End If
                            If WinKey IsNot Nothing Then
                                WinKey.Close()
                            End If
                            If WinKeyDefault IsNot Nothing Then
                                WinKeyDefault.Close()
                            End If
                        Else
                            FirstSound = PackagePath & FirstSound
                        End If
                        ' Leaves the sound loop after the first non-empty scheme sound of a group,
                        ' even when the registry lookup produced nothing; the group loop then
                        ' moves on to the next group.
                        Exit For
                    End If
                Next
                If Not FirstSound.Equals(String.Empty) Then
                    Exit For
                End If
            Next
            If Not FirstSound.Equals(String.Empty) Then
                PackageManager.PlaySound(FirstSound)
            End If
            Exit Sub
        Else
            PackageManager.PlaySound(PackagePath & Config.CurrentSelectedPackage.PreviewSound)
        End If
    End Sub

    ''' <summary>
    ''' Builds a mailto: address from the package's email and opens it through OpenWebsite. The
    ''' Process object only carries the string; any exception shows the email error message.
    ''' </summary>
    Private Sub LaunchPackageEmail()
        Dim EmailProcess As New Process
        EmailProcess.StartInfo.RedirectStandardOutput = False
        EmailProcess.StartInfo.FileName = "mailto:" & Config.CurrentSelectedPackage.Email
        EmailProcess.StartInfo.UseShellExecute = True
        Try
            OpenWebsite(EmailProcess.StartInfo.FileName)
        Catch ex As Exception
            ErrorMessage(My.Resources.EmailPackageAuthorText, My.Resources.UnableStartEmailClientText)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the stored website string to OpenWebsite unchanged.
    ''' </summary>
    Private Sub LaunchPackageWebsite()
        OpenWebsite(Config.CurrentSelectedPackage.Website)
    End Sub

    ''' <summary>
    ''' Copies the selected package's file to the path picked in a save dialog; the original file
    ''' stays where it is.
    ''' </summary>
    Private Sub _MenuItemDeploy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim DeploySpDlg As New SaveFileDialog()
        DeploySpDlg.Filter = My.Resources.SoundPackagesFileFilter
        DeploySpDlg.RestoreDirectory = True
        DeploySpDlg.Title = My.Resources.DeploySoundPackageText
        DeploySpDlg.CheckFileExists = False
        DeploySpDlg.CheckPathExists = True
        If DeploySpDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim CurrentSp As New FileInfo(Config.CurrentSelectedPackage.FilePath)
            ' The dialog has asked before an existing file is replaced.
            CurrentSp.CopyTo(DeploySpDlg.FileName, True)
        End If
    End Sub

    Private Sub _MenuItemExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Windows.Forms.Application.Exit()
    End Sub

    ''' <summary>
    ''' Widens the overlay to the text width plus 10 when it is too narrow, then draws the text
    ''' centred in a band ending 2 pixels above the progress bar.
    ''' </summary>
    Private Sub _PanelProgress_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _PanelProgress.Paint
        Dim TextFormat As New StringFormat
        TextFormat.Alignment = StringAlignment.Center
        Dim TextSize As SizeF = e.Graphics.MeasureString(_ProgressText, _PanelProgress.Font)
        If _PanelProgress.Width < TextSize.Width Then
            _PanelProgress.Width = TextSize.Width + 10
        End If
        e.Graphics.DrawString(_ProgressText, _PanelProgress.Font, _ProgressBrush, New Rectangle(0, _ProgressLoading.Top - TextSize.Height - 2, _PanelProgress.Width, TextSize.Height), TextFormat)
    End Sub

    ''' <summary>
    ''' Creates a package through the NewPackage dialog, adds it to Config.Packages and the list,
    ''' selects it, and opens the editor in new-package mode. Cancelling the editor takes the
    ''' package back out of both collections and deletes its unpacked folder with its contents.
    ''' </summary>
    Private Sub _ButtonNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim NewPackageDlg As New NewPackage()
        If NewPackageDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim NewSp As SoundPackage = NewPackageDlg.Package
            If NewSp IsNot Nothing Then Config.Packages.Add(NewSp)
            If NewSp IsNot Nothing Then _ListPackages.Items.Add(New ListPackagesItem(NewSp))
            ' Selecting the new last row raises SelectedIndexChanged, so
            ' Config.CurrentSelectedPackage points at the new package while the editor is open.
            _ListPackages.SelectedIndex = _ListPackages.Items.Count - 1
            Dim EditForm As New Package
            EditForm.NewPackage = True
            EditForm.Text = EditForm.Text & NewSp.Name
            Dim DlgResult As DialogResult = EditForm.ShowDialog
            If DlgResult = Windows.Forms.DialogResult.Cancel Then
                ' The selected index is still the new row, so this removes exactly the row added
                ' above.
                _ListPackages.Items.RemoveAt(_ListPackages.SelectedIndex)
                Config.Packages.Remove(NewSp)
                If IO.Directory.Exists(NewSp.UnpackedPath) Then
                    IO.Directory.Delete(NewSp.UnpackedPath, True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Imports a .soundpack chosen in a dialog that starts on the Desktop. The file is moved into
    ''' MyPackagesPath, or copied there when the move throws; then it is loaded and listed. When a
    ''' file of that name already exists there, both MoveTo and CopyTo throw and the import error
    ''' message is shown.
    ''' </summary>
    Private Sub _ButtonOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonOpen.Click
        Dim OpenSpDlg As New OpenFileDialog()
        OpenSpDlg.Filter = My.Resources.SoundPackagesFileFilter
        OpenSpDlg.InitialDirectory = GetFolderPath(Environment.SpecialFolder.Desktop)
        OpenSpDlg.RestoreDirectory = True
        OpenSpDlg.Title = My.Resources.ImportSoundPackageText
        OpenSpDlg.CheckFileExists = True
        OpenSpDlg.CheckPathExists = True
        If OpenSpDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim NewPackage As FileInfo = New FileInfo(OpenSpDlg.FileName)
            If NewPackage.Exists Then
                If Not NewPackage.Extension.ToLower.Equals(".soundpack") Then
                    Exit Sub
                End If
                Dim NewPackagePath As String = Config.MyPackagesPath & NewPackage.Name
                Try
                    NewPackage.MoveTo(NewPackagePath)
                Catch ex As Exception
                    Try
                        NewPackage.CopyTo(NewPackagePath)
                    Catch ex1 As Exception
                        ErrorMessage(My.Resources.ImportSoundPackageText, My.Resources.ImportPackageError & vbCrLf & vbCrLf & NewPackage.FullName & vbCrLf & vbCrLf & My.Resources.ImportPermissionCheckText)
                        Exit Sub
                    End Try
                End Try
                NewPackage = New FileInfo(NewPackagePath)
                Dim LoadedPackage As SoundPackage = PackageManager.LoadPackage(NewPackage)
                If LoadedPackage IsNot Nothing Then
                    Config.Packages.Add(LoadedPackage)
                    _ListPackages.Items.Add(New ListPackagesItem(LoadedPackage))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Optionally backs up the applied package first. For any package but "Windows Default", a
    ''' dialog offers Enhanced, Normal or Don't Apply. Either apply choice calls
    ''' SetWindowsDefault(False), applies with the matching type under a wait cursor, and plays the
    ''' preview sound. "Windows Default" goes to the restore-defaults dialog instead.
    ''' </summary>
    Private Sub _ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonApply.Click
        If Me._ListPackages.SelectedIndex < 0 Then Exit Sub

        ' The backup prompt appears only while the BackupOnApply setting is on and an applied
        ' package is known.
        If My.Settings.BackupOnApply AndAlso Config.CurrentAppliedPackage IsNot Nothing Then
            Dim BackupTask As New TaskDialog

            Dim SpBackup As String = "Backup Current SoundPackage"
            Dim DontBackup As String = "Don't Backup"

            BackupTask.Title = "SoundPackager"
            BackupTask.Instruction = "Backup Package"
            BackupTask.Message = "Would you like to backup your currently applied SoundPackage before applying another one?"
            BackupTask.Icon = TaskDialog.TaskIcon.Warning
            BackupTask.Buttons = New String() {SpBackup, DontBackup}
            BackupTask.CloseButton = True
            BackupTask.MinimizeButton = False
            BackupTask.CheckboxText = "Disable Prompt to Backup current SoundPackage on Apply"
            ' Show returns the chosen button's caption, so results are compared with the same
            ' strings passed in Buttons; any other result skips the backup.
            Dim BackupResult As String = BackupTask.Show
            If BackupResult.Equals(SpBackup) Then
                ' Saves the package PackageManager reports as applied, passing True as the second
                ' argument. Restore is then enabled when the selected package has more than one
                ' backup file.
                PackageManager.SavePackage(PackageManager.GetAppliedPackage(), True)
                If PackageManager.GetBackupFiles(Config.CurrentSelectedPackage).Length > 1 Then
                    _ButtonRestore.Enabled = True
                End If
            End If
            ' Ticking the checkbox turns the prompt off for good, and the setting is saved at
            ' once.
            If BackupTask.CheckValue Then
                My.Settings.BackupOnApply = False
                My.Settings.Save()
            End If
        End If

        If Not Config.CurrentSelectedPackage.Name.Equals("Windows Default") Then
            Dim ApplyDlg As New TaskDialog

            Dim Enhanced As String = My.Resources.ApplyEnhancedPackageText
            Dim Normal As String = My.Resources.ApplyNormalPackageText
            Dim DontApply As String = My.Resources.DontApplyPackageText

            ApplyDlg.Title = "SoundPackager"
            ApplyDlg.Instruction = My.Resources.ApplyPackageText
            ApplyDlg.Message = My.Resources.ApplyDialogText.Replace("%SOUNDPACKAGE%", Config.CurrentSelectedPackage.Name) & vbCrLf & vbCrLf
            ApplyDlg.Icon = TaskDialog.TaskIcon.None
            ApplyDlg.Buttons = New String() {Enhanced, Normal, DontApply}
            ApplyDlg.CloseButton = True
            ApplyDlg.MinimizeButton = False
            ApplyDlg.SetCustomIcon(My.Resources.package)
            Dim ApplyResult As String = ApplyDlg.Show
            ' A result matching neither apply caption, such as Don't Apply, leaves the system
            ' sounds unchanged.
            If ApplyResult.Equals(Enhanced) Then
                PackageManager.SetWindowsDefault(False)
                Me.Cursor = Cursors.WaitCursor
                PackageManager.ApplyPackage(Config.CurrentSelectedPackage, PackageManager.ApplyPackageType.Enhanced)
                Me.Cursor = Cursors.Default
                PlayPackagePreviewSound()
            ElseIf ApplyResult.Equals(Normal) Then
                PackageManager.SetWindowsDefault(False)
                Me.Cursor = Cursors.WaitCursor
                PackageManager.ApplyPackage(Config.CurrentSelectedPackage, PackageManager.ApplyPackageType.Normal)
                Me.Cursor = Cursors.Default
                PlayPackagePreviewSound()
            End If
        Else
            _ButtonRestoreDefaults_Click(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Refuses with a message when the package does not allow copying. Otherwise it copies the
    ''' package under a wait cursor, adds the copy to the list and selects it.
    ''' </summary>
    Private Sub _ButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonCopy.Click
        If Me._ListPackages.SelectedIndex < 0 Then Exit Sub
        If Not Config.CurrentSelectedPackage.AllowCopy Then
            ErrorMessage(My.Resources.SoundPackageCantBeCopiedText, My.Resources.AuthorDoesntAllowCopyingText)
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim NewPackage As SoundPackage = PackageManager.CopyPackage(Config.CurrentSelectedPackage)
        ' DrawItem and SelectedIndexChanged read Config.Packages at the list index, so the copy
        ' must already sit at this same position in Config.Packages when the row is drawn.
        _ListPackages.Items.Add(New ListPackagesItem(NewPackage))
        _ListPackages.SelectedIndex = _ListPackages.Items.Count - 1
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Offers three choices: delete the file, remove the package from the list only, or keep it.
    ''' The list row is removed only when RemovePackage returns True, and then the first remaining
    ''' row is selected.
    ''' </summary>
    Private Sub _ButtonRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonRemove.Click
        Dim OrigIndex As Integer
        If Me._ListPackages.SelectedIndex < 0 Then Exit Sub
        Dim DeleteFile As Boolean
        Dim DoRemove As Boolean
        Dim RemoveDlg As New TaskDialog
        Dim RemoveAndDelete As String = My.Resources.DeletePackageText
        Dim DontRemove As String = My.Resources.DontRemovePackageText
        Dim RemoveFromList As String = My.Resources.RemovePackageFromListText
        RemoveDlg.Title = "SoundPackager"
        RemoveDlg.Instruction = My.Resources.RemovePackageText
        RemoveDlg.Message = String.Format(My.Resources.AskRemovePackageFormat, Config.CurrentSelectedPackage.Name) & vbCrLf & vbCrLf & My.Resources.RemovePackageWarningText & vbCrLf & vbCrLf & My.Resources.CantUndoWarningText
        RemoveDlg.Icon = TaskDialog.TaskIcon.None
        RemoveDlg.Buttons = New String() {RemoveAndDelete, RemoveFromList, DontRemove}
        RemoveDlg.CloseButton = True
        RemoveDlg.MinimizeButton = False
        RemoveDlg.SetCustomIcon(My.Resources.package)
        Dim RemoveResult As String = RemoveDlg.Show
        If RemoveResult.Equals(RemoveFromList) OrElse RemoveResult.Equals(RemoveAndDelete) Then
            DoRemove = True
            If RemoveResult.Equals(RemoveAndDelete) Then
                DeleteFile = True
            End If
        End If
        If DoRemove Then
            ' The index is taken before RemovePackage runs, so the row to remove is known even if
            ' the selection changes.
            OrigIndex = Me._ListPackages.SelectedIndex
            If PackageManager.RemovePackage(Config.CurrentSelectedPackage, DeleteFile) Then
                ' Only the list row goes here; the matching Config.Packages entry must be gone as
                ' well for the two to stay aligned.
                Me._ListPackages.Items.RemoveAt(OrigIndex)
                If Me._ListPackages.Items.Count > 0 Then
                    Me._ListPackages.SelectedIndex = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the backup file, passing True, and puts it into the Config.Packages slot whose name
    ''' and file path both match the selected package, making it the selection. It then saves the
    ''' selected package. If no slot matches, the selected package stays unchanged and is saved as
    ''' it is.
    ''' </summary>
    Public Sub Restore(ByVal RestorePackageFile As FileInfo)
        Me.Cursor = Cursors.WaitCursor
        Dim LoadedBackupPackage As SoundPackage = PackageManager.LoadPackage(RestorePackageFile, True)
        For CurrentPIndex As Integer = 0 To Config.Packages.Count - 1
            Dim AvailablePackage As SoundPackage = Config.Packages.Item(CurrentPIndex)
            If AvailablePackage.Name.Equals(Config.CurrentSelectedPackage.Name) AndAlso _
                                            AvailablePackage.FilePath.Equals(Config.CurrentSelectedPackage.FilePath) Then
                Config.Packages(CurrentPIndex) = LoadedBackupPackage
                Config.CurrentSelectedPackage = Config.Packages(CurrentPIndex)
                Exit For
            End If
        Next
        PackageManager.SavePackage(Config.CurrentSelectedPackage)
        ' Running EditPackage from a timer tick lets the current handler and the closed Backups
        ' dialog unwind before another modal dialog opens. The wait cursor stays on until that
        ' tick.
        _RestoreTimer = New Timer
        _RestoreTimer.Interval = 100
        AddHandler _RestoreTimer.Tick, AddressOf _RestoreTimer_Tick
        _RestoreTimer.Start()
    End Sub
    ''' <summary>
    ''' Stops and disposes the timer before editing, so the editor opens only once.
    ''' </summary>
    Private Sub _RestoreTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        _RestoreTimer.Stop()
        _RestoreTimer.Dispose()
        EditPackage()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Offers three choices. "Use Windows defaults" disables all sounds and then sets the defaults.
    ''' "Disable all sounds" only disables them. "Do nothing" changes nothing. Either action clears
    ''' Config.CurrentAppliedPackage.
    ''' </summary>
    Private Sub _ButtonRestoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim RestoreDlg As New TaskDialog

        Dim WinDefault As String = My.Resources.UseWindowsDefaultsText
        Dim DontWinDefault As String = My.Resources.DisableAllSoundsText
        Dim DoNothing As String = My.Resources.DoNothingText

        RestoreDlg.Title = "SoundPackager"
        RestoreDlg.Instruction = My.Resources.RestoreSystemSoundDefaultsText 'Instruction
        RestoreDlg.Message = My.Resources.ChooseAnActionText
        RestoreDlg.Icon = TaskDialog.TaskIcon.None
        RestoreDlg.Buttons = New String() {WinDefault, DontWinDefault, DoNothing} 'Buttons
        RestoreDlg.CloseButton = True
        RestoreDlg.MinimizeButton = False
        RestoreDlg.SetCustomIcon(My.Resources.soundgroup)

        Dim RestoreDefaultsResult As String = RestoreDlg.Show
        If RestoreDefaultsResult.Equals(WinDefault) Then
            Me.Cursor = Cursors.WaitCursor
            PackageManager.DisableAllSounds()
            PackageManager.SetWindowsDefault()
            Config.CurrentAppliedPackage = Nothing
            Me.Cursor = Cursors.Arrow

        ElseIf RestoreDefaultsResult.Equals(DontWinDefault) Then
            Me.Cursor = Cursors.WaitCursor
            PackageManager.DisableAllSounds()
            Config.CurrentAppliedPackage = Nothing
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    ''' <summary>
    ''' The list fills the panel above the button row, the buttons go 8 pixels below it, and the
    ''' overlay is centred over the list. With a 400-pixel panel, list top 10 and 23-pixel buttons,
    ''' the list is 351 high and the buttons sit at y 369.
    ''' </summary>
    Private Sub _PanelPackages_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _PanelPackages.Resize
        _ListPackages.Height = _PanelPackages.Height - _ListPackages.Top - _ButtonOpen.Height - 16
        _ButtonOpen.Top = _ListPackages.Bottom + 8
        _ButtonCopy.Top = _ButtonOpen.Top
        _ButtonRemove.Top = _ButtonOpen.Top
        _PanelProgress.Left = _ListPackages.Left + ((_ListPackages.Width - _PanelProgress.Width) / 2)
        _PanelProgress.Top = _ListPackages.Top + ((_ListPackages.Height - _PanelProgress.Height) / 2)
    End Sub

    ''' <summary>
    ''' Opens the gallery address stored in the resources.
    ''' </summary>
    Private Sub _ButtonGetMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenWebsite(My.Resources.SoundPackagerGalleryUrl)
    End Sub

    ''' <summary>
    ''' Returns the machine account's SID as text, or an empty string when the computer name cannot
    ''' be read. It looks up the computer name as an account and, when the first size query reports
    ''' 0, retries with "$" appended. It then formats the authority and each sub-authority in S-1-
    ''' form.
    ''' </summary>
    Private Function GetMachineSID() As String
        Dim cbSid As Int32 = 0, cchd As Int32 = 0, snu As Int32
        Dim pSid As IntPtr = Nothing
        Dim pdn As IntPtr = Nothing
        Dim cdnsid As String
        Dim sb As New StringBuilder(MAX_COMPUTERNAME_LENGTH + 1)
        Dim sz As Int32 = sb.Capacity

        Dim sidString As String = String.Empty
        If Not GetComputerName(sb, sz) Then Return String.Empty
        cdnsid = sb.ToString()

        ' Sizing call only: its return value is ignored, and what matters is the size it writes
        ' into cbSid.
        LookupAccountName(IntPtr.Zero, cdnsid, pSid, cbSid, pdn, cchd, snu)
        If cbSid = 0 Then
            cdnsid &= "$"
            LookupAccountName(IntPtr.Zero, cdnsid, pSid, cbSid, pdn, cchd, snu)
        End If

        If cbSid > 0 Then
            Try
                pSid = Marshal.AllocHGlobal(cbSid)
                Try
                    ' cchd counts characters; two bytes each for the Unicode domain name.
                    pdn = Marshal.AllocHGlobal(cchd * 2)
                    If LookupAccountName(IntPtr.Zero, cdnsid, pSid, cbSid, pdn, cchd, snu) Then

                        Dim ByteSid(5) As Byte
                        Dim NumSubAuths As Integer

                        Marshal.Copy(GetSidIdentifierAuthority(pSid), ByteSid, 0, 6)
                        NumSubAuths = Marshal.ReadInt32(GetSidSubAuthorityCount(pSid), 0)

                        sidString = "S-1-"

                        ' When either of the two high authority bytes is non-zero, all six bytes
                        ' are written as 12 hex digits. Otherwise the low four bytes are read
                        ' big-endian as a decimal number, so bytes 0,0,0,0,1,2 give 258.
                        If (ByteSid(0) > 0) OrElse (ByteSid(1) > 0) Then
                            sidString &= ByteSid(0).ToString("x2") & ByteSid(1).ToString("x2") & _
                               ByteSid(2).ToString("x2") & ByteSid(3).ToString("x2") & _
                               ByteSid(4).ToString("x2") & ByteSid(5).ToString("x2")
                        Else
                            Dim nTempSum As UInt32
                            nTempSum = ByteSid(5)
                            nTempSum += ByteSid(4) * 256UI
                            nTempSum += ByteSid(3) * 65536UI
                            nTempSum += ByteSid(2) * 16777216UI
                            sidString &= nTempSum.ToString
                        End If

                        ' Each sub-authority is appended as an unsigned decimal, joined by
                        ' hyphens.
                        For counter As Integer = 0 To CInt(NumSubAuths) - 1
                            sidString &= "-" & CType(Marshal.ReadInt32(GetSidSubAuthority(pSid, counter)), UInt32).ToString
                        Next
                    End If

                    Marshal.FreeHGlobal(pdn)
                Catch

                Finally
                    Marshal.FreeHGlobal(pSid)
                End Try

            Catch

            End Try
        End If
        Return sidString
    End Function

    ''' <summary>
    ''' After a successful interactive activation, the Open and New buttons and the list are enabled
    ''' again.
    ''' </summary>
    Private Sub _ActivateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If PerformActivation(True) Then
            EnableEnhanced()
        End If
    End Sub
    ''' <summary>
    ''' Has WinVerifyTrust check the helper executable and closes the application if that check
    ''' fails. It then loops. A missing signature file either runs the helper interactively
    ''' (ShowDialog True) or shows the Activate button and the Nag dialog and returns False. Next
    ''' the helper runs with -verifysig; the result passes only on exit code 1 with text that
    ''' matches the machine SID and program id. Declined retries return False; accepted ones delete
    ''' the signature file and repeat.
    ''' </summary>
    Friend Function PerformActivation(ByVal ShowDialog As Boolean) As Boolean

        Const PROGRAM_ID As Integer = 125
        Dim ErrorText As String
        Dim cSID As String
        Dim ResultMessage As String
        Dim ResultCode As Integer

        Dim DialogPath As String = Config.ApplicationPath & "\Activate.exe"

        Dim FileInfo As WINTRUST_FILE_INFO = New WINTRUST_FILE_INFO
        ' WinVerifyTrust needs each structure's marshalled size in its cbStruct field.
        FileInfo.cbStruct = System.Runtime.InteropServices.Marshal.SizeOf(FileInfo)
        FileInfo.pcwszFilePath = DialogPath

        Dim TrustData As WINTRUST_DATA = New WINTRUST_DATA
        TrustData.cbStruct = System.Runtime.InteropServices.Marshal.SizeOf(TrustData)
        TrustData.dwUIChoice = WTD_UI_NONE
        TrustData.dwProvFlags = WTD_REVOCATION_CHECK_NONE Or WTD_SAFER_FLAG
        TrustData.dwUnionChoice = WTD_CHOICE_FILE
        TrustData.fdwRevocationChecks = WTD_REVOKE_NONE
        ' The file info is copied into unmanaged memory that WinVerifyTrust reads through pFile;
        ' it is freed right after the call.
        TrustData.pFile = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(FileInfo.cbStruct)
        System.Runtime.InteropServices.Marshal.StructureToPtr(FileInfo, TrustData.pFile, False)

        Dim ActionGuid As New System.Guid("{00AAC56B-CD44-11d0-8CC2-00C04FC295EE}")
        ResultCode = WinVerifyTrust(Me.Handle, ActionGuid, TrustData)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(TrustData.pFile)

        ' A non-zero result shows an error, asks the application to exit and reports failure.
        If Not 0 = ResultCode Then
            ErrorMessage(My.Resources.ActivationError1Text, My.Resources.ActivationErrorOccurredText & vbCrLf & vbCrLf & My.Resources.SoundPackagerWillNowCloseText)
            System.Windows.Forms.Application.Exit()
            Return False
        End If

        Dim SigFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Jalmetro\SoundPackager\sig.bin"
        Dim ActivateInfo As New ProcessStartInfo
        Dim ActivateProc As Process = Nothing

        ActivateInfo.FileName = DialogPath

        ' The loop repeats only through Continue While; every other path returns or leaves through
        ' Exit While.
        While True
            ' Rebuilt on every pass so the -verifysig argument appended later does not pile up
            ' across retries.
            ActivateInfo.Arguments = "-prodname=""SoundPackager"" -prodver=""1.0""" & _
            " -appid=" & PROGRAM_ID & " -sigpath=""" & SigFile & """"
            If Not File.Exists(SigFile) Then
                If ShowDialog Then
                    ActivateInfo.ErrorDialog = True
                    ActivateInfo.ErrorDialogParentHandle = Me.Handle
                    ActivateInfo.UseShellExecute = False
                    Try
                        ' When Start throws Win32Exception, ActivateProc stays Nothing, and the
                        ' check below treats that as failure.
                        ActivateProc = Process.Start(ActivateInfo)
                        ActivateProc.WaitForExit()

                    Catch ex As System.ComponentModel.Win32Exception
                    End Try

                    ' The helper signals success with exit code 1; any other code or a process
                    ' that never started shows the error and fails.
                    If ActivateProc Is Nothing OrElse Not (ActivateProc.ExitCode = 1) Then
                        ErrorText = String.Empty
                        If ActivateProc IsNot Nothing Then ErrorText = vbCrLf & My.Resources.ErrorCodeWasText & ActivateProc.ExitCode
                        ErrorMessage(My.Resources.ActivationError2Text, My.Resources.ActivationErrorOccurredPlusErrMessageText & ErrorText & vbCrLf & vbCrLf & My.Resources.ActivateSoundPackagerText)
                        Return False
                    End If
                Else
                    ' Non-interactive path: the idle hook is detached, the Activate button appears
                    ' and the modal Nag dialog is shown before returning False.
                    RemoveHandler System.Windows.Forms.Application.Idle, AddressOf Application_Idle
                    _ActivateButton.Visible = True
                    Dim Dlg As New Nag
                    Dlg.ShowDialog()
                    Return False
                End If
            End If

            ' GetTempFileName creates an empty temporary file and returns its path; the helper
            ' writes its result text there.
            Dim resultsfile As String = Path.GetTempFileName()
            ActivateInfo.Arguments = ActivateInfo.Arguments & " -verifysig=""" & resultsfile & """"

            ' Cleared so a process from the interactive run above cannot be mistaken for this one
            ' if Start throws.
            ActivateProc = Nothing
            Try
                ActivateProc = Process.Start(ActivateInfo)
                ActivateProc.WaitForExit()
            Catch ex As System.ComponentModel.Win32Exception
            End Try

            If ActivateProc Is Nothing OrElse Not (ActivateProc.ExitCode = 1) Then
                ErrorText = String.Empty
                If ActivateProc IsNot Nothing Then ErrorText = vbCrLf & My.Resources.ErrorCodeWasText & ActivateProc.ExitCode

                ' Yes deletes the signature file and loops. On the next pass a non-interactive
                ' call then takes the Nag path, while an interactive call runs the helper again.
                ' No returns False.
                If System.Windows.Forms.DialogResult.Yes = MessageBox.Show(My.Resources.ActivationErrorOccurredText & ErrorText & vbCrLf & My.Resources.AskReactivateCloseText, My.Resources.ActivationError3Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) Then
                    Try
                        File.Delete(SigFile)
                    Catch ex As Exception
                    End Try
                    Continue While
                End If

                Return False
            End If

            ' If reading the result fails, ResultMessage stays empty, which fails the check below;
            ' the temporary file is deleted only after a successful read.
            ResultMessage = String.Empty
            Try
                ResultMessage = File.ReadAllText(resultsfile)
                File.Delete(resultsfile)
            Catch ex As Exception
            End Try

            cSID = GetMachineSID()
            ' The text must start with the machine SID and "|" and end with "|" and 125. For SID
            ' S-1-2-3 that means "S-1-2-3|...|125". When GetMachineSID returns empty, the start
            ' check only needs a leading "|".
            If ResultMessage.Length = 0 OrElse Not ResultMessage.EndsWith("|" & PROGRAM_ID) OrElse Not ResultMessage.StartsWith(cSID & "|") Then
                ErrorText = String.Empty
                ' Any answer other than Yes leaves the loop and the function returns False; Yes
                ' deletes the signature file and tries again.
                If System.Windows.Forms.DialogResult.Yes <> MessageBox.Show(ResultMessage & My.Resources.ActivationErrorOccurredText & vbCrLf & cSID & vbCrLf & vbCrLf & My.Resources.WindowsApplicationIDMismatchText & vbCrLf & vbCrLf & My.Resources.AskReactiveText, My.Resources.ActivationError4Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) Then
                    Exit While
                End If

                Try
                    File.Delete(SigFile)
                Catch ex As Exception
                End Try

                Continue While
            End If

            ' Verified: the Activate button is hidden again.
            _ActivateButton.Visible = False
            Return True

        End While

        ' Reached only when the user declines a retry after a mismatch.
        Return False
    End Function

    ''' <summary>
    ''' Detaches itself before doing anything, because the modal dialogs inside PerformActivation
    ''' raise Idle again and would re-enter. It then runs the silent check and disables the package
    ''' controls if the trial has expired.
    ''' </summary>
    Private Sub Application_Idle(ByVal sender As Object, ByVal e As EventArgs)

        RemoveHandler System.Windows.Forms.Application.Idle, AddressOf Application_Idle
        PerformActivation(False)

        If Config.TrialExpired Then
            DisableEnhanced()
        End If
    End Sub

    ''' <summary>
    ''' Turns off every package action and the list itself.
    ''' </summary>
    Public Sub DisableEnhanced()
        _ButtonApply.Enabled = False
        _ButtonRemove.Enabled = False
        _ButtonCopy.Enabled = False
        _ButtonOpen.Enabled = False
        _NewPackageButton.Enabled = False
        _ListPackages.Enabled = False
    End Sub

    ''' <summary>
    ''' Apply, Remove and Copy are not turned back on here; SelectedIndexChanged sets them at the
    ''' next selection change.
    ''' </summary>
    Public Sub EnableEnhanced()
        _ButtonOpen.Enabled = True
        _NewPackageButton.Enabled = True
        _ListPackages.Enabled = True
    End Sub

    ''' <summary>
    ''' Draws the list tooltip with the shared ToolTipDrawer, using the tooltip's font and text and
    ''' the size of its bounds.
    ''' </summary>
    Private Sub _ListItemTooltip_Draw(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawToolTipEventArgs) Handles _ListItemTooltip.Draw
        Dim ToolTipDrawer As New BufferedListbox.ToolTipDrawer(e.Font, e.ToolTipText)
        ToolTipDrawer.Draw(e.Graphics, New Size(e.Bounds.Width, e.Bounds.Height))
    End Sub

    Private Sub _ListPackages_ItemMouseHover(ByVal sender As Object, ByVal e As Jalmetro.Builder.BufferedListbox.ItemMouseHoverEventArgs) Handles _ListPackages.ItemMouseHover

    End Sub

    ''' <summary>
    ''' Shows the Backups dialog and restores the chosen backup only when the dialog returns OK with
    ''' a file selected.
    ''' </summary>
    Private Sub _ButtonRestore_Click(sender As Object, e As EventArgs) Handles _ButtonRestore.Click
        Dim BackupsList As New Backups
        If BackupsList.ShowDialog = DialogResult.OK Then
            If BackupsList.SelectedBackup IsNot Nothing Then
                Restore(BackupsList.SelectedBackup)
            End If
        End If
    End Sub
End Class
End Namespace
