Imports System.Drawing.Drawing2D

Public Class About
    'VARIABLES'
    Private _JalmetroTag As Bitmap = My.Resources.jalmetro_tag
    ''' <summary>
    ''' Built once from the panel's bounds and never rebuilt if the panel changes.
    ''' </summary>
    Private _HeaderBrush As LinearGradientBrush

    'METHODS'
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Get the current version.
        Me._LabelVersion.Text = String.Concat(Me._LabelVersion.Text, " ", My.Application.Info.Version)

        'Create the brush used for drawing the header.
        Me._HeaderBrush = New LinearGradientBrush(Me._PanelHeader.ClientRectangle, Color.FromArgb(255, 185, 185, 185), Color.White, LinearGradientMode.Vertical)
    End Sub

    ''' <summary>
    ''' Painted on the form itself, since the header panel stays hidden; the gradient goes first so
    ''' the tag draws over it.
    ''' </summary>
    Private Sub _About_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        'Draw a gradient on the header section.
        e.Graphics.FillRectangle(Me._HeaderBrush, Me._PanelHeader.ClientRectangle)

        'Draw the Jalmetro tag in the top-right corner.
        e.Graphics.DrawImage(Me._JalmetroTag, Me.Width - Me._JalmetroTag.Width - 10, 0, Me._JalmetroTag.Width, Me._JalmetroTag.Height)
    End Sub
End Class
