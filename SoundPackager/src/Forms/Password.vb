' A modal password prompt. Continue compares the typed text with the Password of
' ModMain.Config.CurrentSelectedPackage. It closes with DialogResult OK only on an exact,
' case-sensitive match; on a mismatch it shows an error and leaves the form open. The constructor
' enlarges the instruction font, and the Paint handler draws an etched line above the buttons.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.ComponentModel

Namespace Forms
Public Class Password

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.ResizeRedraw, True)


        ' Uses the menu font's family and unit at six units larger, for example 9 becomes 15.
        _LabelInstruction.Font = New Font(SystemInformation.MenuFont.FontFamily, SystemInformation.MenuFont.Size + 6, FontStyle.Regular, SystemInformation.MenuFont.Unit)

        If ModMain.Config.SystemOs <> AppConfig.Os.Vista Then SetSystemFont(Me)

    End Sub

    Private Sub Password_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub Password_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Draws a dark line with a light line one pixel below it, six pixels above Cancel and 12
        ' pixels in from each side.
        Dim p1 As Point = New Point(12, _ButtonCancel.Top - 6)
        Dim p2 As Point = New Point(Me.ClientSize.Width - 12, _ButtonCancel.Top - 6)

        e.Graphics.DrawLine(SystemPens.ControlDark, p1, p2)

        p1.Offset(0, 1)
        p2.Offset(0, 1)
        e.Graphics.DrawLine(SystemPens.ControlLightLight, p1, p2)
    End Sub

    Private Sub _ButtonContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonContinue.Click
        If Not ModMain.Config.CurrentSelectedPackage.Password.Equals(_TextPassword.Text) Then
            Dim Message As String = My.Resources.PasswordMismatchMessageText & ControlChars.NewLine & ControlChars.NewLine & My.Resources.ClickCancelTryAgainText
            ModMain.ErrorMessage(My.Resources.InvalidPasswordText, Message)
            Return
        End If

        ' Continue carries no DialogResult of its own, so OK is reported only from here, after a
        ' match.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closing without setting DialogResult makes ShowDialog report Cancel.
    ''' </summary>
    Private Sub _ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonCancel.Click
        Me.Close()
    End Sub

 End Class

End Namespace
