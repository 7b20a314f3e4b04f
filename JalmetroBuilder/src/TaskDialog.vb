' Builds and shows a modal Windows Forms message dialog with a title, a large instruction line, a
' message, an icon, a row of buttons, and optional check box, collapsible "more information" text
' box and footer with clickable links. Properties only store settings; ShowForm creates the
' remaining controls and lays them out top to bottom, and then shows the form. Layout runs in this
' order: icon and beep, text, buttons, form width, message size, footer, button positions, then
' the check box and more-info rows. _ButtonsBottom is shared by ShowForm, PaintForm and
' MoreInfoClick to place the separator, the more-info box and the footer. ShowForm returns the
' caption of the clicked button and then disposes the form.
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports System.Text

Public Class TaskDialog
    ''' <summary>
    ''' The icon drawn at the top left. Custom draws the bitmap from SetCustomIcon, None draws
    ''' nothing, and SetIconAndBeep loads an Icon for every other member.
    ''' </summary>
    Public Enum TaskIcon
        Application
        [Question]
        Information
        Warning
        [Error]
        Shield
        ShieldQuestion
        ShieldCheck
        ShieldWarning
        ShieldCritical
        None
        Custom
        SecurityWarningBar
        ShieldError
        PSPBrowse
    End Enum
    ''' <summary>
    ''' Passed to user32 MessageBeep as its uType argument. Only the four standard message icons
    ''' have a sound here.
    ''' </summary>
    Private Enum MessageBeepType
        Asterisk = 64 '(&H40)
        Exclamation = 48 '(&H30)
        Hand = 16  '(&H10)
        Question = 32 '(&H20)
    End Enum
    ''' <summary>
    ''' Layout distances in pixels used by ShowForm and the sizing helpers. _TextLeft is the text
    ''' column used when a standard icon sits at (_Padding, _Padding).
    ''' </summary>
    Private Const _SpaceBetweenButtons As Integer = 6
    Private Const _SpaceBetweenTextAndButtons As Integer = 15
    Private Const _InstructionPadding As Integer = 6
    Private Const _Padding As Integer = 12
    Private Const _MinTextHeight As Integer = 32
    Private Const _ButtonHeight As Integer = 23
    Private Const _TextLeft As Integer = 52
    Private Const _MoreInfoTextHeight As Integer = 180

    ''' <summary>
    ''' Y position just below the button row plus _SpaceBetweenTextAndButtons. It grows when the
    ''' more-info toggle takes its own row and when the text box expands. PaintForm draws the footer
    ''' separator here, and the more-info box and footer are placed from it.
    ''' </summary>
    Private _ButtonsBottom As Integer

    <DllImport("user32.dll", EntryPoint:="LoadIconA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function LoadIcon(ByVal hInstance As Integer, _
    ByVal lpIconName As Integer) As Integer
    End Function
    ''' <summary>
    ''' Returns the large icon handle as an Integer. It is used for the main shield icons.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="ExtractIconA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function ExtractIcon(ByVal hInst As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszExeFileName As String, _
    ByVal nIconIndex As Integer) As Integer
    End Function
    ''' <summary>
    ''' Fills the large and small handles for nIcons icons starting at nIconIndex. Only the small
    ''' handle is used, for footer icons.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="ExtractIconExA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function ExtractIconEx(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszFile As String, _
    ByVal nIconIndex As Integer, _
    ByRef phiconLarge As Integer, _
    ByRef phiconSmall As Integer, _
    ByVal nIcons As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="MessageBeep")> _
    Private Shared Function MessageBeep(ByVal uType As Integer) As Integer
    End Function

    ''' <summary>
    ''' Read by SetControlBox, so their setters reapply the form's caption buttons at once.
    ''' </summary>
    Private _MinButton, _MaxButton As Boolean
    Private _CloseButton As Boolean = True
    Private _ShowFooter As Boolean
    Private _ShowMoreInfo As Boolean
    Private _ShowCheckbox As Boolean
    Private _MoreInfoVisible As Boolean
    Private _ShowCopyMessage As Boolean
    ''' <summary>
    ''' Shared settings that apply to every dialog. _Font is read when an instance is constructed,
    ''' while _AutoSizeButton and _ButtonWidth are read when it is shown.
    ''' </summary>
    Private Shared _AutoSizeButton As Boolean = True
    Private Shared _ButtonWidth As Integer = 76
    Private Shared _Font As Font = SystemInformation.MenuFont

    ''' <summary>
    ''' Stays empty unless a button is clicked, so closing with Escape or the caption close box
    ''' makes ShowForm return an empty string.
    ''' </summary>
    Private _ClickedButton As String = String.Empty
    ''' <summary>
    ''' Updated by CheckClick and read through CheckValue after Show returns.
    ''' </summary>
    Private _CheckValue As Boolean
    Private _DialogTitle As String = String.Empty
    Private _DialogInstruction As String = String.Empty
    Private _DialogMessage As String = String.Empty
    ''' <summary>
    ''' Left unset, this holds the enum's first member, Application, so the dialog shows the
    ''' application icon and makes no beep.
    ''' </summary>
    Private _DialogIcon As TaskIcon
    Private _DialogFooter As String = String.Empty
    Private _DialogFooterIcon As TaskIcon
    Private _DialogMoreInfo As String = String.Empty
    Private _DialogCheckText As String = String.Empty
    ''' <summary>
    ''' ShowForm needs at least one entry, because it reads the first and the last button by index.
    ''' </summary>
    Private _Buttons() As String
    ''' <summary>
    ''' Replaced by the CloseButton setter, and set to Nothing at the end of ShowForm, so each
    ''' instance can be shown once.
    ''' </summary>
    Private _Form As New Form
    Private _Instruction As Label
    Private _Message As Label
    Private _Icon As System.Drawing.Icon
    Private _CustomIcon As System.Drawing.Bitmap
    Private _Footer As LinkLabel
    Private _FooterIcon As System.Drawing.Icon
    Private _Check As CheckBox
    Private _MoreInfo As TextBox
    Private _MoreInfoButton As MoreInfoButton
    Private _MoreInfoLabel As Label

    ''' <summary>
    ''' Applied in InitForm, so it affects only dialogs constructed after it is set. The area down
    ''' to the message is painted in the Window colour regardless.
    ''' </summary>
    Public Shared DialogBackground As Color = SystemColors.Control

    Public Sub New()
        MyClass.InitForm()
    End Sub

    ''' <summary>
    ''' Creates the base form settings and the instruction and message labels. The CloseButton
    ''' setter calls this again on a fresh form, so everything else is built later in ShowForm from
    ''' the stored fields.
    ''' </summary>
    Private Sub InitForm()
        ' Initialize the form
        _Form.StartPosition = FormStartPosition.CenterScreen
        _Form.FormBorderStyle = FormBorderStyle.FixedDialog
        _Form.ShowInTaskbar = True
        ' Lets Form_KeyDown see Alt+F4, Ctrl+C and Escape even while a button has focus.
        _Form.KeyPreview = True
        SetControlBox()
        AddHandler _Form.KeyDown, AddressOf Form_KeyDown
        AddHandler _Form.Paint, AddressOf PaintForm
        _Form.Font = _Font


        'Setup the instruction
        _Instruction = New Label
        _Instruction.Top = _Padding
        _Instruction.Left = _TextLeft
        _Instruction.TextAlign = ContentAlignment.MiddleLeft
        _Instruction.AutoSize = True
        _Instruction.BackColor = Color.Transparent
        ' The instruction uses the dialog font enlarged by 6 units of the font's own unit.
        _Instruction.Font = New Font(_Font.FontFamily, _Font.Size + 6, FontStyle.Regular, _Font.Unit)
        _Instruction.ForeColor = System.Drawing.SystemColors.ActiveCaption
        _Form.Controls.Add(_Instruction)

        'Setup the message
        _Message = New Label
        ' Uses the instruction height measured before any text is set.
        _Message.Top = _Instruction.Top + _Instruction.Height + _InstructionPadding
        _Message.Left = _TextLeft
        _Message.TextAlign = ContentAlignment.TopLeft
        _Message.Height = _MinTextHeight
        ' A provisional width taken from the form's default width; SetMessageSize replaces it with
        ' the measured size.
        _Message.Width = _Form.Width - _Padding - _TextLeft
        _Message.BackColor = Color.Transparent
        _Form.Controls.Add(_Message)

        _Form.BackColor = DialogBackground
    End Sub

    ''' <summary>
    ''' With neither minimize nor maximize on, the CloseButton flag alone decides whether the
    ''' control box shows. With either on, the control box has to be shown to hold them, so
    ''' CloseButton has no effect.
    ''' </summary>
    Private Sub SetControlBox()
        If (_MinButton = False And _MaxButton = False) Then
            _Form.ControlBox = _CloseButton
            _Form.MinimizeBox = False
            _Form.MaximizeBox = False
        Else
            _Form.ControlBox = True
            _Form.MinimizeBox = _MinButton
            _Form.MaximizeBox = _MaxButton
        End If
    End Sub

    Public Function Show() As String
        Return ShowForm()
    End Function

    ''' <summary>
    ''' Convenience entry point that maps the MessageBoxIcon through ToTaskIcon, so only None,
    ''' Error, Question, Warning and Information can appear. Pass at least one button text.
    ''' </summary>
    Public Shared Function Show( _
    ByVal DialogTitle As String, _
    ByVal Instruction As String, _
    ByVal Message As String, _
    ByVal Icon As MessageBoxIcon, _
    ByVal ParamArray Buttons() As String) As String

        Dim dialog As New TaskDialog()
        dialog.Title = DialogTitle
        dialog.Instruction = Instruction
        dialog.Message = Message
        dialog.Icon = ToTaskIcon(Icon)
        dialog.Buttons = Buttons
        Return dialog.ShowForm()
    End Function

    ''' <summary>
    ''' Lays out and shows the dialog, then returns the caption of the clicked button. Each step
    ''' depends on sizes set by the one before it, so the order of the calls matters.
    ''' </summary>
    Private Function ShowForm() As String

        ' Make sure the footer is on...
        _ShowFooter = Not _DialogFooter.Equals(String.Empty)

        ' Runs after _ShowFooter is set, because it loads a footer icon only when the footer is
        ' shown.
        SetIconAndBeep()

        'Set basic text items
        _Form.Text = _DialogTitle
        _Instruction.Text = _DialogInstruction
        _Message.Text = _DialogMessage

        'Setup checkbox
        If _ShowCheckbox = True Then
            InitCheckbox()
        End If

        'Setup more info
        If _ShowMoreInfo = True Then
            InitMoreInfo()
        End If

        ' Adjust the instruction "left" position
        Select Case (_DialogIcon)
            Case TaskIcon.Custom
                If _CustomIcon IsNot Nothing Then
                    _Instruction.Left = _Padding + _CustomIcon.Width + _Padding
                    _Message.Left = _Padding + _CustomIcon.Width + _Padding
                Else
                    _Instruction.Left = 20
                End If
            Case TaskIcon.None
                _Instruction.Left = 20
        End Select

        ' Let's setup the buttons
        Dim aggregateButtonWidth As Integer = 0
        Dim buttonList As New ArrayList
        Dim screenWidth As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
        Dim maxWidth As Int32 = System.Convert.ToInt32(System.Convert.ToDouble(screenWidth.Width) * 0.6)
        For Each ButtonText As String In _Buttons
            Dim button As New Button
            AddHandler button.Click, AddressOf ButtonClick
            button.FlatStyle = FlatStyle.System
            button.Height = _ButtonHeight
            button.Width = _ButtonWidth
            ' GrowOnly with AutoSize keeps every button at least _ButtonWidth wide and widens
            ' it only for longer text; without AutoSizeButtons each stays _ButtonWidth wide.
            button.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
            button.AutoSize = _AutoSizeButton

            button.Text = ButtonText
            buttonList.Add(button)
            _Form.Controls.Add(button)
            aggregateButtonWidth = aggregateButtonWidth + button.Width
        Next
        ' Total row width is the button widths plus the gaps between them. Three 76-pixel buttons
        ' give 228 + 2 * 6 = 240.
        aggregateButtonWidth = aggregateButtonWidth + ((buttonList.Count - 1) * _SpaceBetweenButtons)
        SetFormClientSize(aggregateButtonWidth, maxWidth)

        'Set the message size
        SetMessageSize()

        ' SetFooterSize measures against the form width set above. It then grows the form by the
        ' footer height plus top and bottom padding.
        If Me._ShowFooter = True Then
            ' Add the footer, with a separator line
            _Footer = New LinkLabel
            _Footer.Top = _Padding
            _Footer.Left = 44
            _Footer.TextAlign = ContentAlignment.TopLeft
            _Footer.AutoSize = False
            _Footer.BackColor = Color.Transparent
            _Footer.Font = _Font
            _Footer.ForeColor = SystemColors.GrayText
            _Footer.Height = _MinTextHeight
            _Footer.Width = _Form.Width - _Padding - _TextLeft
            _Footer.LinkColor = SystemColors.ActiveCaption
            _Footer.VisitedLinkColor = SystemColors.InactiveCaption
            _Footer.LinkBehavior = LinkBehavior.NeverUnderline
            SetFooterContent()

            _Form.Controls.Add(_Footer)
            SetFooterSize()
        End If

        ' Need position for first button and message
        Dim buttonLeft As Integer = _Form.ClientSize.Width - _Padding - aggregateButtonWidth
        Dim buttonTop As Integer = _Message.Location.Y + _Message.ClientSize.Height + _SpaceBetweenTextAndButtons

        ' now lets set locations for buttons
        For Each button As Button In buttonList
            button.Left = buttonLeft
            button.Top = buttonTop
            ' Each following button starts one gap after the previous button's right edge.
            buttonLeft = buttonLeft + button.Width + _SpaceBetweenButtons
        Next

        ' Need the button top so we can measure the height for check and more info buttons
        Dim lastButton As Button = CType(buttonList(buttonList.Count - 1), Button)
        ' For example, buttons at top 100 and height 23 end at 123, giving _ButtonsBottom 138.
        _ButtonsBottom = lastButton.Bottom + _SpaceBetweenTextAndButtons

        If _ShowCheckbox = True Then
            Dim firstButton As Button = CType(buttonList(0), Button)

            ' This band runs from the message bottom to _ButtonsBottom, which is normally 15 + 23
            ' + 15 = 53 pixels. The check box is centred in it and moved 2 pixels lower. A
            ' 17-pixel check box lands at message bottom + 18 + 2.
            Dim checkSectionHeight As Integer = _ButtonsBottom - (_Message.Location.Y + _Message.ClientSize.Height)
            Dim checkboxTop As Integer = CInt(buttonTop - _SpaceBetweenTextAndButtons + Math.Ceiling((checkSectionHeight - _Check.Height) / 2) + 2)
            _Check.Top = checkboxTop

            'Need to compare the checkbox to the first button
            If _Check.Left + _Check.Width > firstButton.Left - _Padding Then
                Dim checkboxRight As Integer = _Check.Right + 24
                Dim widthChange As Integer = checkboxRight - firstButton.Left
                ' Need to extend the width of the form and move all buttons over
                _Form.Width = _Form.Width + widthChange
                For index As Integer = 0 To buttonList.Count - 1
                    Dim button As Button = CType(buttonList(index), Button)
                    button.Left = button.Left + widthChange
                Next
            End If
        End If

        If _ShowMoreInfo = True Then
            Dim firstButton As Button = CType(buttonList(0), Button)

            ' A check box holds the place left of the buttons, so the toggle then takes its own row
            ' below them; else it moves there only when it would reach the first button.
            If _ShowCheckbox OrElse _MoreInfoLabel.Left + _MoreInfoLabel.Width > firstButton.Left - _Padding Then
                ' The toggle and its label go below the buttons. The form and _ButtonsBottom then
                ' grow by one label row plus spacing.
                _MoreInfoButton.Top = _ButtonsBottom
                _MoreInfoLabel.Top = _ButtonsBottom
                _ButtonsBottom += _MoreInfoLabel.Height + _SpaceBetweenTextAndButtons
                _Form.Height += _MoreInfoLabel.Height + _SpaceBetweenTextAndButtons
            Else
                _MoreInfoButton.Top = buttonTop
                _MoreInfoLabel.Top = buttonTop
            End If
        End If


        ' The text box always sits at _ButtonsBottom while hidden. MoreInfoClick moves
        ' _ButtonsBottom past it when it opens.
        If _ShowMoreInfo Then _MoreInfo.Top = _ButtonsBottom

        ' Position the footer top, regardless of whether MoreInfo is shown
        If _ShowFooter Then _Footer.Top = _ButtonsBottom + _Padding

        ' Show the dialog
        _Form.ShowDialog()

        ' Clean up
        _Form.Dispose()
        ' Icons and the custom bitmap are released too, so SetCustomIcon has to be called again
        ' for any further dialog.
        _Form = Nothing
        If _Icon IsNot Nothing Then
            _Icon.Dispose()
            _Icon = Nothing
        End If
        If _CustomIcon IsNot Nothing Then
            _CustomIcon.Dispose()
            _CustomIcon = Nothing
        End If

        ' return the clicked button
        Return _ClickedButton
    End Function


    ''' <summary>
    ''' Stores a clone, so the caller keeps ownership of its own bitmap. A previous clone is
    ''' disposed first. It is drawn only when Icon is Custom.
    ''' </summary>
    Public Sub SetCustomIcon(ByVal Icon As Bitmap)
        If _CustomIcon IsNot Nothing Then
            _CustomIcon.Dispose()
            _CustomIcon = Nothing
        End If
        _CustomIcon = CType(Icon.Clone(), Bitmap)
    End Sub

    ''' <summary>
    ''' Placed at the left margin, in the row with the buttons. ShowForm sets its top and may widen
    ''' the form once the buttons are placed.
    ''' </summary>
    Private Sub InitCheckbox()
        _Check = New CheckBox
        _Check.BackColor = Color.Transparent
        _Check.AutoSize = True
        _Check.Text = _DialogCheckText
        _Check.Left = _Padding
        _Check.Font = _Form.Font
        _Check.CheckAlign = ContentAlignment.TopLeft
        _Check.TextAlign = ContentAlignment.TopLeft

        AddHandler _Check.Click, AddressOf CheckClick

        _Form.Controls.Add(_Check)
    End Sub

    ''' <summary>
    ''' Builds the hidden read-only text box, the toggle button and its label. ShowForm sets their
    ''' tops, and SetFormClientSize refreshes the text box width when the form width changes.
    ''' </summary>
    Private Sub InitMoreInfo()
        ' Init the text box that will hold the info
        _MoreInfo = New TextBox
        _MoreInfo.Font = _Form.Font
        _MoreInfo.Width = _Form.ClientSize.Width - (_Padding * 2)
        _MoreInfo.Height = _MoreInfoTextHeight
        _MoreInfo.Left = _Padding
        _MoreInfo.Multiline = True
        _MoreInfo.Text = _DialogMoreInfo
        _MoreInfo.ReadOnly = True
        _MoreInfo.Visible = False
        _MoreInfo.ScrollBars = ScrollBars.Both

        _Form.Controls.Add(_MoreInfo)

        ' Init the more info button
        _MoreInfoButton = New MoreInfoButton
        _MoreInfoButton.Left = _Padding
        _MoreInfoButton.Font = New Font("Webdings", _Form.Font.Size + 2, FontStyle.Regular, _Form.Font.Unit)
        ' The zero width means no width limit; only the height is capped at the button height.
        _MoreInfoButton.MaximumSize = New Size(0, _ButtonHeight)

        AddHandler _MoreInfoButton.Click, AddressOf MoreInfoClick

        _Form.Controls.Add(_MoreInfoButton)

        'Init the more info label
        _MoreInfoLabel = New Label
        _MoreInfoLabel.AutoSize = True
        _MoreInfoLabel.BackColor = _Form.BackColor
        _MoreInfoLabel.Text = "More &Information"
        _MoreInfoLabel.TextAlign = ContentAlignment.MiddleCenter
        ' Keeps the label at least as tall as the toggle so their text lines up. Clicking either
        ' control toggles the box.
        _MoreInfoLabel.MinimumSize = New Size(0, _MoreInfoButton.Height)
        _MoreInfoLabel.Left = _MoreInfoButton.Left + _MoreInfoButton.Width + 2

        AddHandler _MoreInfoLabel.Click, AddressOf MoreInfoClick

        _Form.Controls.Add(_MoreInfoLabel)
    End Sub

    ''' <summary>
    ''' The result is the button caption, so two buttons with the same text return the same value.
    ''' </summary>
    Private Sub ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        _ClickedButton = CType(sender, Button).Text
        _Form.Close()
    End Sub

    Private Sub CheckClick(ByVal sender As Object, ByVal e As EventArgs)
        _CheckValue = _Check.Checked
    End Sub

    ''' <summary>
    ''' Each click flips the state. Opening moves _ButtonsBottom down by the box height plus 15 (180
    ''' + 15 = 195) and grows the form by 180 + 30 = 210. Closing subtracts the same amounts, so
    ''' repeated toggles return to the starting layout.
    ''' </summary>
    Private Sub MoreInfoClick(ByVal sender As Object, ByVal e As EventArgs)
        _MoreInfoVisible = Not _MoreInfoVisible

        Dim rowHeight As Integer = _MoreInfo.Height + 30
        Dim totalChange As Integer = _MoreInfo.Height + _SpaceBetweenTextAndButtons

        If _MoreInfoVisible = True Then
            _ButtonsBottom = _ButtonsBottom + totalChange
            _Form.Height += rowHeight

            ' Only move the footer if it is shown
            If _ShowFooter Then _Footer.Top = _MoreInfo.Bottom + 30

            _MoreInfoButton.State = MoreInfoButton.ButtonState.Less
            _MoreInfoLabel.Text = "Less &Information"
            _MoreInfo.Visible = _MoreInfoVisible
            ' Repaints a 10-pixel strip at the old separator position so the lines drawn there are
            ' redrawn.
            _Form.Invalidate(New Rectangle(0, _ButtonsBottom - totalChange, _Form.ClientSize.Width, 10))
        Else
            _MoreInfo.Visible = _MoreInfoVisible
            _ButtonsBottom = _ButtonsBottom - totalChange
            _Form.Height -= rowHeight

            ' Only move the footer if it is shown
            If _ShowFooter Then _Footer.Top = _ButtonsBottom + _Padding

            _MoreInfoButton.State = MoreInfoButton.ButtonState.More
            _MoreInfoLabel.Text = "More &Information"
            _Form.Invalidate(New Rectangle(0, _ButtonsBottom, _Form.ClientSize.Width, 10))
        End If
    End Sub

    ''' <summary>
    ''' Starts the href captured by SetFooterContent. Any exception from the launch is swallowed, so
    ''' the dialog stays open.
    ''' </summary>
    Private Sub Footer_LinkClicked(ByVal sender As Object, _
        ByVal e As LinkLabelLinkClickedEventArgs)
        Try
            Process.Start(e.Link.LinkData.ToString())
        Catch
        End Try
    End Sub


    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyData = (Keys.F4 Or Keys.Alt) Then
            ' Don't let the user close using alt+F4
            e.Handled = True
        ElseIf e.KeyData = (Keys.C Or Keys.Control) Then
            ' Ctrl+C copies the title (with the copy hint if it is on), the instruction, a blank
            ' line and the message, plus the more-information text when present, as CRLF-separated
            ' lines.
            Dim text As New StringBuilder()
            text.Append(Title)
            text.Append(ControlChars.CrLf)
            text.Append(Instruction)
            text.Append(ControlChars.CrLf)
            text.Append(ControlChars.CrLf)
            text.Append(Message)
            text.Append(ControlChars.CrLf)

            If Not String.IsNullOrEmpty(MoreInformation) Then
                text.Append(ControlChars.CrLf)
                text.Append(MoreInformation)
                text.Append(ControlChars.CrLf)
            End If

            Clipboard.SetDataObject(text.ToString())
            text = Nothing
        ElseIf e.KeyData = Keys.Escape Then
            _Form.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills the area from the top down to the message bottom and draws a light line just below it.
    ''' It then draws the icon at (12, 12) and, when a footer is shown, a double separator at
    ''' _ButtonsBottom and the 16 by 16 footer icon at x 20.
    ''' </summary>
    Private Sub PaintForm(ByVal sender As Object, ByVal e As PaintEventArgs)
        With e.Graphics

            ' Paint the whole upper area, reducing the "flickering" effect
            ' on plain control-box resizing.
            .FillRectangle(SystemBrushes.Window, New RectangleF(0, 0, _Form.ClientSize.Width, _Message.Bottom))
            .DrawLine(SystemPens.ControlLightLight, 0, _Message.Bottom + 1, _
                _Form.ClientSize.Width, _Message.Bottom + 1)


            Select Case _DialogIcon
                Case TaskIcon.Custom
                    If _CustomIcon IsNot Nothing Then
                        .DrawImage(_CustomIcon, _Padding, _Padding, _CustomIcon.Width, _CustomIcon.Height)
                    End If
                Case TaskIcon.None
                Case Else
                    .DrawIcon(_Icon, _Padding, _Padding)
            End Select

            If _ShowFooter = True Then
                ' Draw separator line and icon for footer
                .DrawLine(SystemPens.ControlLight, 0, _ButtonsBottom, _Form.ClientSize.Width, _ButtonsBottom)
                .DrawLine(SystemPens.ControlLightLight, 0, _ButtonsBottom + 2, _Form.ClientSize.Width, _ButtonsBottom + 2)
                ' With FooterIcon never set, this field holds Application, so a footer shows the
                ' application icon.
                If _DialogFooterIcon <> TaskIcon.None Then
                    .DrawIcon(_FooterIcon, New Rectangle(20, _Footer.Top, 16, 16))
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Measures the footer with its tags stripped, wrapped to the space from the footer's left edge
    ''' to the right padding. The form grows by the footer's top + height + padding.
    ''' </summary>
    Private Sub SetFooterSize()
        Dim labelHeight As Integer
        Dim maxWidth As Integer

        Using g As Graphics = _Footer.CreateGraphics()

            maxWidth = _Form.ClientSize.Width - _Padding - _Footer.Left

            Dim size As SizeF = g.MeasureString(RemoveHtml(_DialogFooter), _
                _Footer.Font, maxWidth)

            labelHeight = CType(size.Height, Integer)

        End Using

        _Footer.ClientSize = New Size(maxWidth, labelHeight)
        _Form.Height += _Footer.Top + _Footer.Height + _Padding
    End Sub

    ''' <summary>
    ''' Removes every span from "&lt;" to the next "&gt;", even across lines; "a
    ''' &lt;b&gt;c&lt;/b&gt;" becomes "a c". In Visual Basic, Nothing compares equal to
    ''' String.Empty, so Nothing also returns empty.
    ''' </summary>
    Public Shared Function RemoveHtml(ByVal Text As String) As String
        If Text = String.Empty Then Return String.Empty
        Dim regex As New Regex("<[^>]*>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Return regex.Replace(Text, "")
    End Function

    ''' <summary>
    ''' Sets only the client width, to at least 458; the height is set later by SetMessageSize.
    ''' </summary>
    Private Sub SetFormClientSize( _
    ByVal aggregateButtonWidth As Integer, _
    ByVal width As Integer)
        ' Make sure we are wide enough to match at least the minimum width of the
        ' more info window, and the add of 24 is for the left/right edge 12 on each side
        Dim formWidth As Integer = Math.Max(aggregateButtonWidth + 24, 458)
        Dim formHeight As Integer = _
            _Padding + _
            _Instruction.Height + _InstructionPadding + _
            _Message.Height + _
            _SpaceBetweenTextAndButtons + _
            _ButtonHeight + _
            _Padding

        _Form.ClientSize = New Size(formWidth, _Form.ClientSize.Height)
        ' Check to see if the more info splitter needs to change
        If _ShowMoreInfo Then
            _MoreInfo.Width = _Form.ClientSize.Width - (_Padding * 2)
        End If

    End Sub
    ''' <summary>
    ''' Measures the message wrapped at the full client width and adds 5 pixels of slack. The height
    ''' never shrinks below the current label height, 32 at first. If the label then ends past the
    ''' client width, the form widens to its right edge plus _Padding. For example, width 458, left
    ''' 52 and measured 440 give label right 497, so the width becomes 509.
    ''' </summary>
    Private Sub SetMessageSize()
        Dim maxHeight As Integer
        Dim maxWidth As Integer
        Dim size As SizeF
        Using graphics As Graphics = _Form.CreateGraphics()
            size = graphics.MeasureString(Me.Message, _Form.Font, _Form.ClientSize.Width)
        End Using
        maxWidth = Convert.ToInt32(size.Width) + 5
        maxHeight = Convert.ToInt32(Math.Max(size.Height + 5, _Message.Height))
        _Message.ClientSize = New Size(maxWidth, maxHeight)
        ' The same vertical stack is used for the form height: padding, instruction, gap, message,
        ' gap, button row, padding.
        Dim formHeight As Integer = _
            _Padding + _
            _Instruction.Height + _InstructionPadding + _
            _Message.Height + _
            _SpaceBetweenTextAndButtons + _
            _ButtonHeight + _
            _Padding
        Dim formWidth As Integer = _Form.ClientSize.Width

        If (_Message.Right > formWidth) Then
            formWidth = formWidth + (_Message.Right - formWidth) + _Padding
        End If
        _Form.ClientSize = New Size(formWidth, formHeight)
    End Sub

    ''' <summary>
    ''' Loads the main icon and plays the matching beep for the four standard message icons. Shield
    ''' variants are read from a shell resource library by index. It then exits unless a footer is
    ''' shown, and otherwise loads the small footer icon the same way.
    ''' </summary>
    Private Sub SetIconAndBeep()
        Const IDI_SHIELD = 65
        Const IDI_SHIELDCHECK = 68
        Const IDI_SHIELDCRITICAL = 66
        Const IDI_SHIELDQUESTION = 69
        Const IDI_SHIELDWARNING = 67

        Select Case _DialogIcon
            Case TaskIcon.Application
                _Icon = SystemIcons.Application

            Case TaskIcon.Information
                _Icon = SystemIcons.Information
                MessageBeep(MessageBeepType.Asterisk)

            Case TaskIcon.Warning
                _Icon = SystemIcons.Warning
                MessageBeep(MessageBeepType.Exclamation)

            Case TaskIcon.Error
                _Icon = SystemIcons.[Error]
                MessageBeep(MessageBeepType.Hand)

            Case TaskIcon.Question
                _Icon = SystemIcons.Question
                MessageBeep(MessageBeepType.Question)

            Case TaskIcon.SecurityWarningBar
                _Icon = SystemIcons.Warning

            Case TaskIcon.ShieldError
                _Icon = SystemIcons.Error

            Case TaskIcon.PSPBrowse
                _Icon = SystemIcons.Application

            Case TaskIcon.Shield
                Dim hIcon As Integer = ExtractIcon(0, "XPSP2RES.DLL", IDI_SHIELD)
                _Icon = System.Drawing.Icon.FromHandle(New IntPtr(hIcon))

            Case TaskIcon.ShieldCheck
                Dim hIcon As Integer = ExtractIcon(0, "XPSP2RES.DLL", IDI_SHIELDCHECK)
                _Icon = System.Drawing.Icon.FromHandle(New IntPtr(hIcon))

            Case TaskIcon.ShieldCritical
                Dim hIcon As Integer = ExtractIcon(0, "XPSP2RES.DLL", IDI_SHIELDCRITICAL)
                _Icon = System.Drawing.Icon.FromHandle(New IntPtr(hIcon))

            Case TaskIcon.ShieldQuestion
                Dim hIcon As Integer = ExtractIcon(0, "XPSP2RES.DLL", IDI_SHIELDQUESTION)
                _Icon = System.Drawing.Icon.FromHandle(New IntPtr(hIcon))

            Case TaskIcon.ShieldWarning
                Dim hIcon As Integer = ExtractIcon(0, "XPSP2RES.DLL", IDI_SHIELDWARNING)
                _Icon = System.Drawing.Icon.FromHandle(New IntPtr(hIcon))

                ' Custom icon is handled separately
        End Select

        If _ShowFooter = False Then Exit Sub

        ' FooterIcon can only store values produced by ToTaskIcon, plus the default Application.
        ' The shield cases here are reachable only through that field.
        Select Case _DialogFooterIcon
            Case TaskIcon.Application
                _FooterIcon = SystemIcons.Application

            Case TaskIcon.Information
                _FooterIcon = SystemIcons.Information

            Case TaskIcon.Warning
                _FooterIcon = SystemIcons.Warning

            Case TaskIcon.Error
                _FooterIcon = SystemIcons.Error

            Case TaskIcon.Question
                _FooterIcon = SystemIcons.Question

            Case TaskIcon.Shield
                Dim hIconLarge As Integer, hIconSmall As Integer
                ExtractIconEx("XPSP2RES.DLL", IDI_SHIELD, hIconLarge, hIconSmall, 1)
                _FooterIcon = System.Drawing.Icon.FromHandle(New IntPtr(hIconSmall))

            Case TaskIcon.ShieldCheck
                Dim hIconLarge As Integer, hIconSmall As Integer
                ExtractIconEx("XPSP2RES.DLL", IDI_SHIELDCHECK, hIconLarge, hIconSmall, 1)
                _FooterIcon = System.Drawing.Icon.FromHandle(New IntPtr(hIconSmall))

            Case TaskIcon.ShieldCritical
                Dim hIconLarge As Integer, hIconSmall As Integer
                ExtractIconEx("XPSP2RES.DLL", IDI_SHIELDCRITICAL, hIconLarge, hIconSmall, 1)
                _FooterIcon = System.Drawing.Icon.FromHandle(New IntPtr(hIconSmall))

            Case TaskIcon.ShieldQuestion
                Dim hIconLarge As Integer, hIconSmall As Integer
                ExtractIconEx("XPSP2RES.DLL", IDI_SHIELDQUESTION, hIconLarge, hIconSmall, 1)
                _FooterIcon = System.Drawing.Icon.FromHandle(New IntPtr(hIconSmall))

            Case TaskIcon.ShieldWarning
                Dim hIconLarge As Integer, hIconSmall As Integer
                ExtractIconEx("XPSP2RES.DLL", IDI_SHIELDWARNING, hIconLarge, hIconSmall, 1)
                _FooterIcon = System.Drawing.Icon.FromHandle(New IntPtr(hIconSmall))

                ' Custom icon is not supported in the footer
        End Select
    End Sub
    ''' <summary>
    ''' Turns each anchor of the form &lt;a href="..."&gt;text&lt;/a&gt; into plain text and adds a
    ''' link for it. The link's start comes from the match index and its length from the text's
    ''' length. For example, See &lt;a href="x"&gt;help&lt;/a&gt; becomes "See help", with a link at
    ''' 4 of length 4 carrying "x". Other tags stay in the text.
    ''' </summary>
    Private Sub SetFooterContent()
        Dim footerText As String = _DialogFooter
        Dim r As Regex
        r = New Regex("<a href\s*=\s*""([^""]*)"">([^<]*)</a>", RegexOptions.IgnoreCase)
        _Footer.Links.Clear()

        Dim m As Match
        m = r.Match(footerText)
        While m.Success
            ' The anchor is replaced before the next search, so that match starts at its final
            ' position in the shown text.
            footerText = footerText.Replace(m.ToString, m.Result("$2"))
            Dim link As LinkLabel.Link = New LinkLabel.Link(m.Index, m.Result("$2").Length)
            link.Description = m.Result("$1")
            link.LinkData = m.Result("$1")
            link.Tag = m.Result("$1")
            _Footer.Links.Add(link)
            m = r.Match(footerText)
        End While
        _Footer.Text = footerText
        'Let the link be clickable
        AddHandler _Footer.LinkClicked, AddressOf Footer_LinkClicked
    End Sub
    ''' <summary>
    ''' Gets or sets the dialog title.
    ''' </summary>
    Public Property Title() As String
        Get
            Return _DialogTitle
        End Get
        Set(ByVal Value As String)
            ' While ShowCopyMessage is on, a new title gets the hint after ten spaces. The getter
            ' returns the title with that suffix.
            If ShowCopyMessage Then
                _DialogTitle = Value & Space(10) & "(Control + C to copy)"
            Else
                _DialogTitle = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the dialog instruction.
    ''' </summary>
    Public Property Instruction() As String
        Get
            Return _DialogInstruction
        End Get
        Set(ByVal Value As String)
            _DialogInstruction = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets dialog message.
    ''' </summary>
    Public Property Message() As String
        Get
            Return _DialogMessage
        End Get
        Set(ByVal Value As String)
            _DialogMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the dialog icon.
    ''' </summary>
    Public Property Icon() As TaskIcon
        Get
            Return _DialogIcon
        End Get
        Set(ByVal Value As TaskIcon)
            _DialogIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the buttons displayed within the dialog.
    ''' </summary>
    Public Property Buttons() As String()
        Get
            Return _Buttons
        End Get
        Set(ByVal Value As String())
            _Buttons = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the footer which is displayed to the left of the dialog.
    ''' </summary>
    ''' <remarks>HTML formatting is supported and uri is clickable.</remarks>
    Public Property Footer() As String
        Get
            Return _DialogFooter
        End Get
        Set(ByVal Value As String)
            _DialogFooter = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the footer icon.
    ''' </summary>
    Public Property FooterIcon() As MessageBoxIcon
        Get
            ' Returns the first MessageBoxIcon that ToTaskIcon maps to the stored value. Values
            ' that nothing maps to, such as the default Application, come back as
            ' MessageBoxIcon.None.
            Return [Enum].GetValues(GetType(MessageBoxIcon)).Cast(Of MessageBoxIcon)().FirstOrDefault(Function(i) ToTaskIcon(i) = _DialogFooterIcon)
        End Get
        Set(ByVal Value As MessageBoxIcon)
            _DialogFooterIcon = ToTaskIcon(Value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the text displayed with the dialogs additional information 
    ''' </summary>
    Public Property MoreInformation() As String
        Get
            Return _DialogMoreInfo
        End Get
        Set(ByVal Value As String)
            _DialogMoreInfo = Value

            ' A non-empty value turns the section on. Setting empty or Nothing later does not turn
            ' it off again.
            If Value IsNot Nothing AndAlso Not Value.Equals(String.Empty) Then
                _ShowMoreInfo = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the check box text.
    ''' </summary>
    Public Property CheckboxText() As String
        Get
            Return _DialogCheckText
        End Get
        Set(ByVal Value As String)
            _DialogCheckText = Value
            ' As with MoreInformation, the check box stays enabled once any non-empty text has
            ' been set.
            If Value IsNot Nothing AndAlso Not Value.Equals(String.Empty) Then
                _ShowCheckbox = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read when an instance is constructed, so set it before creating the dialog.
    ''' </summary>
    Public Shared Property Font() As System.Drawing.Font
        Get
            Return _Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            _Font = Value
        End Set
    End Property
    Public Shared Property AutoSizeButtons() As Boolean
        Get
            Return _AutoSizeButton
        End Get
        Set(ByVal Value As Boolean)
            _AutoSizeButton = Value
        End Set
    End Property
    Public Shared Property ButtonWidth() As Integer
        Get
            Return _ButtonWidth
        End Get
        Set(ByVal Value As Integer)
            _ButtonWidth = Value
        End Set
    End Property

    Public Property MaximizeButton() As Boolean
        Get
            Return _MaxButton
        End Get
        Set(ByVal Value As Boolean)
            _MaxButton = Value
            SetControlBox()
        End Set
    End Property

    Public Property MinimizeButton() As Boolean
        Get
            Return _MinButton
        End Get
        Set(ByVal Value As Boolean)
            _MinButton = Value
            SetControlBox()
        End Set
    End Property

    ''' <summary>
    ''' Allow the user to put the close button on/off 
    ''' </summary>
    Public Property CloseButton() As Boolean
        Get
            Return _CloseButton
        End Get
        Set(ByVal Value As Boolean)
            _CloseButton = Value
            ' The existing form and any controls on it are disposed, and InitForm rebuilds the
            ' base controls on the new form, reapplying the minimize and maximize settings.
            ' Setting True only stores the flag and keeps the current form.
            If Value = False Then
                ' We need to kill the dialog and assign a new form
                _Form.Dispose()
                _Form = New NoCloseForm
                InitForm()
            End If
        End Set
    End Property

    Public ReadOnly Property CheckValue() As Boolean
        Get
            Return _CheckValue
        End Get
    End Property

    Public Property ShowCopyMessage() As Boolean
        Get
            Return _ShowCopyMessage
        End Get
        Set(ByVal Value As Boolean)
            _ShowCopyMessage = Value
            'make sure that we don't add more than one of these messages
            If Value Then
                ' Any existing hint is removed before appending, so the title carries it once,
                ' whichever of Title and ShowCopyMessage is set first.
                _DialogTitle = _DialogTitle.Replace(Space(10) & "(Control + C to copy)", String.Empty) & Space(10) & "(Control + C to copy)"
            Else
                _DialogTitle = _DialogTitle.Replace(Space(10) & "(Control + C to copy)", String.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The TaskIcon that shows a MessageBoxIcon; the two enums' values differ.
    ''' </summary>
    Private Shared Function ToTaskIcon(ByVal Icon As MessageBoxIcon) As TaskIcon
        Select Case Icon
            Case MessageBoxIcon.None : Return TaskIcon.None
            Case MessageBoxIcon.Error : Return TaskIcon.Error
            Case MessageBoxIcon.Question : Return TaskIcon.Question
            Case MessageBoxIcon.Warning : Return TaskIcon.Warning
            ' Aliases share values, so Hand and Stop match Error and Exclamation matches Warning.
            ' Asterisk, Information and any undefined value fall to Information.
            Case Else : Return TaskIcon.Information
        End Select
    End Function

    ''' <summary>
    ''' Converts the enum to its integer so the call resolves to the user32 declaration rather than
    ''' back to this method.
    ''' </summary>
    Private Sub MessageBeep(ByVal beepType As MessageBeepType)
        MessageBeep(Convert.ToInt32(beepType))
    End Sub
End Class
