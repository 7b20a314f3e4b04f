''' <summary>
''' A double-buffered ListBox that reports mouse actions per item, with the item's bounds and the
''' mouse position in the list's client coordinates, and shows TooltipText as a tooltip.
''' </summary>
Public Class BufferedListbox
    Inherits ListBox

    ''' <summary>
    ''' Carries the item under the mouse when a button is released: its index, its rectangle from
    ''' GetItemRectangle, and the release point. All of them are in the list's client coordinates,
    ''' so a handler can compare ClickLocation with Bounds to tell where inside the row the click
    ''' fell.
    ''' </summary>
    Public Class ItemMouseUpEventArgs
        Inherits EventArgs
        Public ReadOnly ItemIndex As Integer
        Public ReadOnly Bounds As Rectangle
        Public ReadOnly ClickLocation As Point

        Public Sub New(ByVal ItemIndex As Integer, ByVal Bounds As Rectangle, ByVal ClickLocation As Point)
            Me.ItemIndex = ItemIndex
            Me.Bounds = Bounds
            Me.ClickLocation = ClickLocation
        End Sub
    End Class

    ''' <summary>
    ''' Raised on every mouse move over an item. It carries no index, only the row's rectangle and
    ''' the pointer position, both in client coordinates.
    ''' </summary>
    Public Class ItemMouseMoveEventArgs
        Inherits EventArgs
        Public ReadOnly Bounds As Rectangle
        Public ReadOnly MouseLocation As Point

        Public Sub New(ByVal Bounds As Rectangle, ByVal MouseLocation As Point)
            Me.Bounds = Bounds
            Me.MouseLocation = MouseLocation
        End Sub
    End Class

    ''' <summary>
    ''' Carries only the index. OnMouseHover has to find it from the current cursor position,
    ''' because the base hover event has no location.
    ''' </summary>
    Public Class ItemMouseHoverEventArgs
        Inherits EventArgs
        Public ReadOnly ItemIndex As Integer

        Public Sub New(ByVal ItemIndex As Integer)
            Me.ItemIndex = ItemIndex
        End Sub
    End Class

    ''' <summary>
    ''' Draws a tooltip: an info-coloured box with a border and the text inside.
    ''' </summary>
    Public Class ToolTipDrawer
        Private _Font As Font
        Private _Text As String

        Public Sub New(ByVal Font As Font, ByVal Text As String)
            _Font = Font
            _Text = Text
        End Sub

        ''' <summary>
        ''' The border rectangle is one pixel short of Size on each axis because DrawRectangle
        ''' covers width plus one pixels. For a 100 by 20 tooltip, the box runs over 0..99 and
        ''' 0..19. The text is inset by 3 pixels on every side, so its area is Size minus 6.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Size As Size)
            Dim r As New Rectangle(0, 0, Size.Width - 1, Size.Height - 1)
            g.FillRectangle(SystemBrushes.Info, r)
            g.DrawRectangle(SystemPens.InfoText, r)
            g.DrawString(_Text, _Font, SystemBrushes.InfoText, New RectangleF(3, 3, Size.Width - 6, Size.Height - 6))
        End Sub
    End Class

    Public Event ItemMouseUp As EventHandler(Of ItemMouseUpEventArgs)
    Public Event ItemMouseMove As EventHandler(Of ItemMouseMoveEventArgs)
    Public Event ItemMouseHover As EventHandler(Of ItemMouseHoverEventArgs)

    ''' <summary>
    ''' One ToolTip per list, drawn by ToolTip_Draw and disposed with the list in Dispose.
    ''' </summary>
    Private _ToolTip As New ToolTip
    Private _TooltipText As String = String.Empty

    Public Sub New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        ' OwnerDraw must be on for the Draw event to fire; without it the tooltip would paint in
        ' the system style and ToolTipDrawer would never run.
        _ToolTip.OwnerDraw = True
        AddHandler _ToolTip.Draw, AddressOf ToolTip_Draw
    End Sub

    ''' <summary>
    ''' Setting a text shows it as a tooltip beside the mouse; an empty text hides it.
    ''' </summary>
    Public Property TooltipText() As String
        Get
            Return _TooltipText
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as an empty string, so the getter never returns Nothing and the
            ' Length test below cannot fail.
            _TooltipText = If(value, String.Empty)
            If _TooltipText.Length = 0 Then
                _ToolTip.Hide(Me)
            Else
                ' The screen position of the mouse is converted to client coordinates and offset
                ' by 12 pixels. A pointer at client (40, 10) shows the tooltip at (52, 22).
                Dim p As Point = Me.PointToClient(Control.MousePosition)
                _ToolTip.Show(_TooltipText, Me, p.X + 12, p.Y + 12)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Draws with the font and text the ToolTip hands over, into the bounds it measured for them.
    ''' </summary>
    Private Sub ToolTip_Draw(ByVal sender As Object, ByVal e As DrawToolTipEventArgs)
        Dim drawer As New ToolTipDrawer(e.Font, e.ToolTipText)
        drawer.Draw(e.Graphics, e.Bounds.Size)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' IndexFromPoint gives -1 where no item lies, such as the empty area below the last row,
        ' so no item event is raised there.
        Dim index As Integer = Me.IndexFromPoint(e.Location)
        If index >= 0 Then RaiseEvent ItemMouseUp(Me, New ItemMouseUpEventArgs(index, Me.GetItemRectangle(index), e.Location))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim index As Integer = Me.IndexFromPoint(e.Location)
        If index >= 0 Then RaiseEvent ItemMouseMove(Me, New ItemMouseMoveEventArgs(Me.GetItemRectangle(index), e.Location))
    End Sub

    Protected Overrides Sub OnMouseHover(ByVal e As EventArgs)
        MyBase.OnMouseHover(e)
        ' The hover event carries no location, so the cursor's screen position is converted to
        ' client coordinates before looking up the item.
        Dim index As Integer = Me.IndexFromPoint(Me.PointToClient(Control.MousePosition))
        If index >= 0 Then RaiseEvent ItemMouseHover(Me, New ItemMouseHoverEventArgs(index))
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The tooltip is a field, not part of a components container, so it is released here on an
        ' explicit Dispose only.
        If disposing Then _ToolTip.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
