''' <summary>
''' Wraps one SoundPackage as an entry in a package list. It carries an optional flag for adding the
''' entry as selected, plus rectangles for the email, note, website and preview icons. The
''' rectangles start empty and are only stored here; the code that draws the item sets them so
''' clicks can be tested against them later. A read-only property named ToString returns the package
''' Name, so the package passed in must not be Nothing.
''' </summary>
Friend Class ListPackagesItem

    Private _SoundPack As SoundPackage
    Private _EmailIconRect As New Rectangle
    Private _NoteIconRect As New Rectangle
    Private _WebsiteIconRect As New Rectangle
    Private _PreviewIconRect As New Rectangle
    Private _AddAsSelected As Boolean

    Sub New(ByVal SoundPack As SoundPackage)
        _SoundPack = SoundPack
    End Sub

    Sub New(ByVal SoundPack As SoundPackage, ByVal AddAsSelected As Boolean)
        _SoundPack = SoundPack
        _AddAsSelected = AddAsSelected
    End Sub

    Public ReadOnly Property ToString() As String
        Get
            Return _SoundPack.Name
        End Get
    End Property

    Public Property EmailIconRect() As Rectangle
        Get
            Return _EmailIconRect
        End Get
        Set(ByVal value As Rectangle)
            _EmailIconRect = value
        End Set
    End Property

    Public Property NoteIconRect() As Rectangle
        Get
            Return _NoteIconRect
        End Get
        Set(ByVal value As Rectangle)
            _NoteIconRect = value
        End Set

    End Property

    Public Property PreviewIconRect() As Rectangle
        Get
            Return _PreviewIconRect
        End Get
        Set(ByVal value As Rectangle)
            _PreviewIconRect = value
        End Set
    End Property

    Public Property WebsiteIconRect() As Rectangle
        Get
            Return _WebsiteIconRect
        End Get
        Set(ByVal value As Rectangle)
            _WebsiteIconRect = value
        End Set
    End Property

    Public ReadOnly Property SoundPack() As SoundPackage
        Get
            Return _SoundPack
        End Get
    End Property

    Public Property AddAsSelected() As Boolean
        Get
            Return _AddAsSelected
        End Get
        Set(ByVal value As Boolean)
            _AddAsSelected = value
        End Set
    End Property

End Class
