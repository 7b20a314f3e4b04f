''' <summary>
''' The small toggle beside "More Information" in a TaskDialog. Its text is a Webdings arrow
''' (the dialog sets the font): down while the details are hidden, up while they show.
''' </summary>
Public Class MoreInfoButton
    Inherits Button

    Public Enum ButtonState
        More
        Less
    End Enum

    Private _State As ButtonState

    Public Sub New()
        Me.Size = New Size(23, 23)
        Me.State = ButtonState.More
    End Sub

    Public Property State() As ButtonState
        Get
            Return _State
        End Get
        Set(ByVal value As ButtonState)
            _State = value
            ' Webdings "6" is a down arrow and "5" an up arrow.
            If value = ButtonState.More Then Me.Text = "6" Else Me.Text = "5"
        End Set
    End Property
End Class
