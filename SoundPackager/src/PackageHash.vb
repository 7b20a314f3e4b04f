''' <summary>
''' For 1.1 change in storing custom hash values for packages
''' </summary>
Public Class PackageHash

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Both values start as empty strings and are only stored; the setters accept any value without
    ''' checks.
    ''' </summary>
    Private _Hash As String = String.Empty
    Private _DataPath As String = String.Empty

    Public Property Hash() As String
        Get
            Return _Hash
        End Get
        Set(ByVal value As String)
            _Hash = value
        End Set
    End Property

    Public Property DataPath() As String
        Get
            Return _DataPath
        End Get
        Set(ByVal value As String)
            _DataPath = value
        End Set
    End Property

End Class
