''' <summary>
''' A Panel painted through a double buffer, so owner-drawn content does not flicker.
''' </summary>
Public Class BufferedPanel
    Inherits Panel

    Public Sub New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub
End Class

''' <summary>
''' A Form painted through a double buffer.
''' </summary>
Public Class BufferedForm
    Inherits Form

    Public Sub New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub
End Class

''' <summary>
''' An item of an expandable list: a row whose child items show while it is expanded.
''' </summary>
Public Class ExpandListItem
    Inherits TreeNode
End Class
