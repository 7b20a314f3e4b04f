' Shows the trial reminder window: it works out how many trial days remain, marks the trial
' expired when none are left, and lays out its buttons under a banner image. The constructor
' computes the days and places the buttons, the Load handler then sizes the window to fit them,
' and Paint draws the banner with a dividing line under it. Activate closes the window only after
' activation succeeds, while Continue always closes it.
Option Strict On
Imports System.Drawing.Drawing2D
Imports Jalmetro.Builder

Namespace Forms
Public Class Nag
    Inherits BufferedForm
#Region "Fields"

    Private _NagImage As Bitmap

#End Region

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
        _NagImage = My.Resources.nag
        ' Trial days left
        Dim Days, Hours, Minutes As Integer
        Minutes = CInt(DateDiff(DateInterval.Minute, DateTime.Now, Config.TrialEndDate))
        Hours = CInt(DateDiff(DateInterval.Hour, DateTime.Now, Config.TrialEndDate))
        ' DateDiff counts whole intervals, so any time under a day gives Days = 0. The checks
        ' below then count a partial day as one day. For example, 5 hours left gives Hours = 5 and
        ' Days = 0, so Days becomes 1. With 30 minutes left, Hours = 0 and Minutes = 30, so Days
        ' also becomes 1. Once the end date has passed, the negative values are clamped to 0 and
        ' the trial is flagged as expired.
        Days = CInt(DateDiff(DateInterval.Day, DateTime.Now, Config.TrialEndDate))


        'If Hours < 24 and >0 (check if Days=0) then add 1 day
        If (Hours > 0 AndAlso Days = 0) Then Days += 1
        'If minutes <60 and >0 then add 1 day
        If (Hours = 0 And Minutes > 0 AndAlso Days = 0) Then Days += 1
        'If 24 hours has passed + expire days
        If (Days < 0) Then Days = 0
        'Expired days left check
        If (Days = 0) Then Config.TrialExpired = True

        ' All three buttons share one row, 12 pixels below the banner image.
        _ButtonActivate.Top = _NagImage.Height + 12
        _ButtonContinue.Top = _ButtonActivate.Top
        _ButtonPurchase.Top = _ButtonActivate.Top
        If Config.SystemOs <> AppConfig.Os.Vista Then SetSystemFont(Me)
    End Sub

    Private Sub Nag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This runs after the constructor has set the button tops, so the height ends 8 pixels
        ' below the button row.
        Me.ClientSize = New Size(Me.ClientSize.Width, _ButtonActivate.Bottom + 8)
    End Sub

#End Region

#Region "Overrides"

    Private Sub Nag_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.DrawImage(_NagImage, 0, 0, _NagImage.Width, _NagImage.Height)
        ' The divider sits on the first pixel row under the image and spans the full client width.
        Dim topLeft As New Point(0, _NagImage.Height)
        Dim topRight As New Point(Me.ClientSize.Width, _NagImage.Height)
        e.Graphics.DrawLine(SystemPens.ControlDark, topLeft, topRight)
    End Sub

#End Region

#Region "Button Event Handlers"

    Private Sub _ButtonPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonPurchase.Click
        OpenWebsite(My.Resources.SoundPackagerProductPageUrl)
    End Sub

    Private Sub _ButtonActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonActivate.Click
        Dim mainForm As Main = CType(App.MainForm, Main)
        ' Expired is cleared and the enhanced features are enabled only when activation reports
        ' success. Otherwise the reminder stays open.
        If mainForm.PerformActivation(True) Then
            Config.TrialExpired = False
            mainForm.EnableEnhanced()
            Me.Close()
        End If
    End Sub

    Private Sub _ButtonContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ButtonContinue.Click
        Me.Close()
    End Sub

#End Region
End Class
End Namespace
