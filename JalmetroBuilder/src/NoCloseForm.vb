''' <summary>
''' A form whose window has no close box, for a TaskDialog with CloseButton set to False.
''' </summary>
Public Class NoCloseForm
    Inherits Form

    Private Const CS_NOCLOSE As Integer = &H200

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or CS_NOCLOSE
            Return cp
        End Get
    End Property
End Class
