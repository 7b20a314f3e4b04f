''' <summary>
''' Models Windows sound events kept under HKEY_CURRENT_USER, plus a few WinForms controls that
''' display them. A SoundPackage holds descriptive metadata and a SoundGroupCollection; each
''' SystemSoundGroup holds a SoundCollection of SystemSound objects, and every sound keeps a
''' reference back to its parent group. A group's LoadSounds creates one sound per registry subkey,
''' and each sound reads its .Current, .Default and scheme values. Apply goes the other way, from
''' group to each sound, writing values back. The parent group's SystemSchemeName decides which
''' subkey holds the scheme value, so it must be set before sounds are loaded or applied.
''' </summary>
Public Class SoundCollection
    Inherits List(Of SystemSound)

    Public Function Contains(ByVal Name As String) As Boolean
        ' An empty list returns False at once; otherwise the loop compares names exactly and is
        ' case-sensitive.
        If (Me.Count = 0) Then Return False

        For lp As Integer = 0 To Me.Count - 1
            ' The first sound whose Name matches ends the search, so a duplicate later in the list
            ' is never looked at.
            If Me(lp).Name.Equals(Name) Then Return True
        Next
        Return False
    End Function
End Class

Public Class SoundGroupCollection
    Inherits List(Of SystemSoundGroup)

#Region "Searching"
    ''' <summary>
    ''' Searches in list order and returns the first group whose SystemName matches, or Nothing when
    ''' none does. By default the comparison ignores case.
    ''' </summary>
    Public Function FindGroup(ByVal SystemName As String, Optional ByVal CaseSensitive As Boolean = False) As SystemSoundGroup
        Dim Result As SystemSoundGroup = Nothing

        For lp As Integer = 0 To Me.Count - 1
            ' Both strings are copied on each pass, so lower-casing them changes neither the
            ' argument nor the stored SystemName.
            Dim S1 As String = SystemName
            Dim S2 As String = Me(lp).SystemName

            If Not (CaseSensitive) Then
                ' Lower-casing both sides makes "Beep" and "BEEP" compare equal; String.ToLower
                ' uses the current culture.
                S1 = S1.ToLower
                S2 = S2.ToLower
            End If

            If S2.Equals(S1) Then
                Result = Me(lp)
                Exit For
            End If
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Two-step lookup: finds the group by SystemName, then finds the sound by Name inside it,
    ''' using the same case rule for both. An unknown group name gives Nothing, because FindGroup
    ''' returns Nothing and the shared overload then returns Nothing.
    ''' </summary>
    Public Function FindSound(ByVal GroupName As String, ByVal Name As String, Optional ByVal CaseSensitive As Boolean = False) As SystemSound
        Dim Grp As SystemSoundGroup = FindGroup(GroupName, CaseSensitive)

        Return FindSound(Grp, Name, CaseSensitive)
    End Function

    ''' <summary>
    ''' Shared so that callers who already hold a group can search it without a collection. Returns
    ''' the first sound in the group's list whose Name matches, or Nothing.
    ''' </summary>
    Public Shared Function FindSound(ByVal [Group] As SystemSoundGroup, ByVal Name As String, Optional ByVal CaseSensitive As Boolean = False) As SystemSound
        Dim Result As SystemSound = Nothing

        ' A missing group or an empty sound list gives Nothing rather than an error, which is what
        ' lets the instance overload pass an unfound group straight through.
        If ([Group] Is Nothing) Then Return Result
        If [Group].Sounds.Count = 0 Then Return Result

        For lp As Integer = 0 To [Group].Sounds.Count - 1
            Dim S1 As String = Name
            Dim S2 As String = [Group].Sounds(lp).Name

            If Not (CaseSensitive) Then
                S1 = S1.ToLower()
                S2 = S2.ToLower()
            End If

            If S2.Equals(S1) Then
                Result = [Group].Sounds(lp)
                Exit For
            End If
        Next

        Return Result
    End Function
#End Region

#Region "Contains"
    ''' <summary>
    ''' Unlike FindGroup, this compares SystemName exactly and is case-sensitive. A name that
    ''' FindGroup would match ignoring case can therefore still return False here.
    ''' </summary>
    Public Function Contains(ByVal SystemName As String) As Boolean
        If (Me.Count = 0) Then Return False
        For lp As Integer = 0 To Me.Count - 1
            If Me(lp).SystemName.Equals(SystemName) Then Return True
        Next
        Return False
    End Function
#End Region

End Class

''' <summary>
''' List item that carries the sound group it stands for, so a selection can be mapped back to the
''' group without another lookup.
''' </summary>
Public Class SoundListItem
    Inherits Jalmetro.Builder.ExpandListItem
    Private _Group As SystemSoundGroup
    Public Property SoundGroup() As SystemSoundGroup
        Get
            Return _Group
        End Get
        Set(ByVal value As SystemSoundGroup)
            _Group = value
        End Set
    End Property
End Class

''' <summary>
''' Child list item that carries a single SystemSound, so the item for one event leads straight back
''' to the sound object it stands for.
''' </summary>
Public Class SoundListChildItem
    Inherits Jalmetro.Builder.ExpandListItem
    Private _Sound As SystemSound
    Public Property Sound() As SystemSound
        Get
            Return _Sound
        End Get
        Set(ByVal value As SystemSound)
            _Sound = value
        End Set
    End Property
End Class

''' <summary>
''' Metadata and sound groups of one package, with file locations for its packed and unpacked forms.
''' Every string field starts as String.Empty rather than Nothing, so the getters return an empty
''' string until they are set.
''' </summary>
Public Class SoundPackage
    Implements ICloneable
    Private _Name As String = String.Empty
    Private _SystemName As String = String.Empty
    Private _Author As String = String.Empty
    Private _Copyright As String = String.Empty
    Private _Version As String = String.Empty
    Private _Email As String = String.Empty
    Private _Website As String = String.Empty
    Private _PreviewSound As String = String.Empty
    Private _PreviewIconFilename As String = String.Empty
    ''' <summary>
    ''' Fixed 48 by 48 size for the preview icon, exposed as public constants so other code can size
    ''' or scale images to match.
    ''' </summary>
    Public Const PreviewIconWidth As Integer = 48
    Public Const PreviewIconHeight As Integer = 48
    Private _PreviewIcon As Bitmap
    Private _Notes As String = String.Empty
    Private _AllowCopy As Boolean = True
    Private _Password As String = String.Empty
    Private _FileName As String = String.Empty
    Private _FilePath As String = String.Empty
    Private _UnPackedPath As String = String.Empty
    ''' <summary>
    ''' False by default, because a Boolean field needs no initialiser.
    ''' </summary>
    Private _SystemPackage As Boolean

    Private _SoundGroups As New SoundGroupCollection

    ''' <summary>
    ''' Returns the package's display name; before Name is set this is an empty string.
    ''' </summary>
    Public ReadOnly Property ToString() As String
        Get
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' Setting Name also rebuilds SystemName through PackageManager.FormatSystemName, so the two
    ''' always change together.
    ''' </summary>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
            _SystemName = PackageManager.FormatSystemName(_Name)
        End Set
    End Property

    Public Property Notes() As String
        Get
            Return _Notes
        End Get
        Set(ByVal value As String)
            _Notes = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so the only way to change SystemName is through the Name setter.
    ''' </summary>
    Public ReadOnly Property SystemName() As String
        Get
            Return _SystemName
        End Get
    End Property

    Public Property Author() As String
        Get
            Return _Author
        End Get
        Set(ByVal value As String)
            _Author = value
        End Set
    End Property

    Public Property Copyright() As String
        Get
            Return _Copyright
        End Get
        Set(ByVal value As String)
            _Copyright = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Public Property Website() As String
        Get
            Return _Website
        End Get
        Set(ByVal value As String)
            _Website = value
        End Set
    End Property

    Public Property PreviewSound() As String
        Get
            Return _PreviewSound
        End Get
        Set(ByVal value As String)
            _PreviewSound = value
        End Set
    End Property

    ''' <summary>
    ''' The package owns the bitmap it holds. Assigning a new one disposes the old one first, so a
    ''' caller must not go on using a bitmap once it has been replaced.
    ''' </summary>
    Public Property PreviewIcon() As Bitmap
        Get
            Return _PreviewIcon
        End Get
        Set(ByVal value As Bitmap)
            If (_PreviewIcon IsNot Nothing) Then _PreviewIcon.Dispose()
            _PreviewIcon = value
        End Set
    End Property

    Public Property PreviewIconFilename() As String
        Get
            Return _PreviewIconFilename
        End Get
        Set(ByVal value As String)
            _PreviewIconFilename = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _FilePath
        End Get
        Set(ByVal value As String)
            _FilePath = value
        End Set
    End Property

    Public Property UnpackedPath() As String
        Get
            Return _UnPackedPath
        End Get
        Set(ByVal value As String)
            _UnPackedPath = value
        End Set
    End Property

    Public Property SystemPackage() As Boolean
        Get
            Return Me._SystemPackage
        End Get
        Set(ByVal value As Boolean)
            Me._SystemPackage = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only reference: callers add and remove groups in the collection itself and cannot swap
    ''' in a new collection.
    ''' </summary>
    Public ReadOnly Property SoundGroups() As SoundGroupCollection
        Get
            Return Me._SoundGroups
        End Get
    End Property

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy. The clone shares the same SoundGroupCollection and the
    ''' same PreviewIcon bitmap as the original, while its strings and Booleans are independent
    ''' values.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' True by default.
    ''' </summary>
    Public Property AllowCopy() As Boolean
        Get
            Return _AllowCopy
        End Get
        Set(ByVal value As Boolean)
            _AllowCopy = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property
End Class

''' <summary>
''' Tab control that sets double buffering, paints everything during WM_PAINT and redraws on every
''' resize, which reduces flicker.
''' </summary>
Public Class SPTabs
    Inherits TabControl

    Public Sub New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

End Class

''' <summary>
''' One sound event under HKEY_CURRENT_USER: its registry path, the file values read from its
''' .Current and .Default subkeys, and the value held in its parent group's scheme subkey.
''' </summary>
Public Class SystemSound
    Private _Name As String = String.Empty
    Private _RegistryPath As String = String.Empty
    Private _Current As String = String.Empty
    Private _Default As String = String.Empty
    Private _SchemeSound As String = String.Empty
    Private _ParentGroup As SystemSoundGroup

    ''' <summary>
    ''' Adds a trailing backslash only when one is missing, so "Root\Grp" and "Root\Grp\" both lead
    ''' to "Root\Grp\Ding" for the key name "Ding". The key name also becomes the sound's Name.
    ''' </summary>
    Public Sub New(ByVal RegistryPath As String, ByVal KeyName As String, ByVal ParentGroup As SystemSoundGroup)
        _ParentGroup = ParentGroup
        If Not RegistryPath.EndsWith("\") Then
            RegistryPath &= "\"
        End If

        _RegistryPath = RegistryPath & KeyName
        Me._Name = KeyName
    End Sub

    ''' <summary>
    ''' Rebuilds the parent path by cutting Name's length off the end of RegistryPath. For example,
    ''' "Root\Grp\Ding" minus the 4 characters of "Ding" gives "Root\Grp\". This only works while
    ''' Name still equals the key name used at construction, because the Name setter does not change
    ''' RegistryPath.
    ''' </summary>
    Public Function Clone(Optional ByVal CloneDetails As Boolean = False) As SystemSound
        Dim Path As String = Me._RegistryPath.Remove(Me._RegistryPath.Length - Me._Name.Length, Me._Name.Length)
        Dim Result As New SystemSound(Path, Me._Name, Me._ParentGroup)

        ' Without CloneDetails, the copy has only its path, name and parent; the loaded file
        ' values stay empty until LoadSounds is called on it.
        If (CloneDetails) Then
            Result.ParentGroup = Me.ParentGroup
            Result.Current = Me.Current
            Result.Default = Me.Default
            Result.SchemeSound = Me.SchemeSound
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Reads the default (unnamed) value of the .Current and .Default subkeys, then the scheme
    ''' value. Each missing subkey leaves its field unchanged. A null or empty path returns before
    ''' the registry is touched.
    ''' </summary>
    Public Sub LoadSounds()
        If (Me._RegistryPath Is Nothing) Then Exit Sub
        If (Me._RegistryPath.Equals(String.Empty)) Then Exit Sub

        Dim RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Me._RegistryPath)
        Dim RegKeyCurrent As Microsoft.Win32.RegistryKey
        Dim RegKeyDefault As Microsoft.Win32.RegistryKey

        ' Both subkeys are opened read-only, because this method never writes.
        RegKeyCurrent = RegKey.OpenSubKey(".Current")
        RegKeyDefault = RegKey.OpenSubKey(".Default")

        If (RegKeyCurrent IsNot Nothing) Then
            Me._Current = CType(RegKeyCurrent.GetValue(""), String)
            RegKeyCurrent.Close()
            RegKeyCurrent = Nothing
        End If

        If (RegKeyDefault IsNot Nothing) Then
            Me._Default = CType(RegKeyDefault.GetValue(""), String)
            RegKeyDefault.Close()
            RegKeyDefault = Nothing
        End If

        ' When the parent group names a scheme, the value comes from that subkey. With no scheme
        ' name, SchemeSound simply mirrors Current, so a scheme-less group still reports the file
        ' that is currently in use.
        If (Me._ParentGroup.SystemSchemeName IsNot Nothing) AndAlso (Not Me._ParentGroup.SystemSchemeName.Equals(String.Empty)) Then
            Dim RegKeySchemeSound As Microsoft.Win32.RegistryKey = RegKey.OpenSubKey(Me._ParentGroup.SystemSchemeName)

            If (RegKeySchemeSound IsNot Nothing) Then
                Me._SchemeSound = CType(RegKeySchemeSound.GetValue(""), String)
                RegKeySchemeSound.Close()
                RegKeySchemeSound = Nothing
            End If
        Else
            Me._SchemeSound = Me._Current
        End If

        RegKey.Close()
        RegKey = Nothing
    End Sub

    ''' <summary>
    ''' Writes this sound back to the registry and creates any missing keys on the way. The same
    ''' value goes to the scheme subkey and to .Current, except for a Normal apply of an enhanced
    ''' sound, where .Current is cleared instead.
    ''' </summary>
    Public Sub Apply(ByVal applyType As PackageManager.ApplyPackageType)
        Dim RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Me._RegistryPath, True)

        ' OpenSubKey returns Nothing for a missing key, so the key is created instead, which lets
        ' a package add events the user does not yet have.
        If (RegKey Is Nothing) Then RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Me._RegistryPath)

        If (RegKey IsNot Nothing) AndAlso (Me._ParentGroup.SystemSchemeName IsNot Nothing) AndAlso (Not Me._ParentGroup.SystemSchemeName.Equals(String.Empty)) Then
            Dim RegKeySchemeSound As Microsoft.Win32.RegistryKey = RegKey.OpenSubKey(Me._ParentGroup.SystemSchemeName, True)

            If (RegKeySchemeSound Is Nothing) Then RegKeySchemeSound = RegKey.CreateSubKey(Me._ParentGroup.SystemSchemeName)

            ' The value starts empty, so a blank SchemeSound ends up clearing both the scheme
            ' entry and .Current.
            Dim SchemeSoundToSet As String = String.Empty

            ' A SchemeSound equal to the configured Windows-default label means "use this event's
            ' own .Default file". That value is copied, and it becomes empty when the .Default
            ' subkey or its value is missing.
            If (ModMain.Config.WindowsDefaultLabel.Equals(Me._SchemeSound)) Then
                Dim RegKeyDefaultSound As Microsoft.Win32.RegistryKey = RegKey.OpenSubKey(".Default")

                If (RegKeyDefaultSound Is Nothing) Then
                    SchemeSoundToSet = String.Empty
                Else
                    Dim DefaultValue As String = (CType(RegKeyDefaultSound.GetValue(String.Empty), String))

                    If (DefaultValue Is Nothing) Then DefaultValue = String.Empty
                    SchemeSoundToSet = DefaultValue
                    RegKeyDefaultSound.Close()
                End If
            ElseIf Not String.IsNullOrEmpty(Me._SchemeSound) Then
                ' Any other non-empty name is resolved to a file in the live data folder. For
                ' example, a live path of "C:\Live\", scheme "Pack1" and sound "ding.wav" give
                ' "C:\Live\Pack1\ding.wav". The live path is concatenated as it is, so it must end
                ' with a separator.
                SchemeSoundToSet = ModMain.Config.PackageLiveDataPath & Me._ParentGroup.SystemSchemeName & "\" & Me._SchemeSound
            End If

            If (RegKeySchemeSound IsNot Nothing) Then
                RegKeySchemeSound.SetValue(String.Empty, SchemeSoundToSet)
                RegKeySchemeSound.Close()
                RegKeySchemeSound = Nothing
            End If

            Dim RegKeyCurrentSound As Microsoft.Win32.RegistryKey = RegKey.OpenSubKey(".Current", True)

            If (RegKeyCurrentSound Is Nothing) Then RegKeyCurrentSound = RegKey.CreateSubKey(".Current")

            If (RegKeyCurrentSound IsNot Nothing) Then
                ' Only a Normal apply of a sound that PackageManager.IsEnhancedSound reports as
                ' enhanced writes an empty .Current. Every other combination copies the scheme
                ' value into .Current as well.
                If (applyType = PackageManager.ApplyPackageType.Normal) AndAlso (CBool(PackageManager.IsEnhancedSound(Me._ParentGroup, Me.Name))) Then
                    SchemeSoundToSet = String.Empty
                End If

                RegKeyCurrentSound.SetValue(String.Empty, SchemeSoundToSet)
                RegKeyCurrentSound.Close()
                RegKeyCurrentSound = Nothing
            End If
        Else
            ' With no scheme name, nothing is written to either subkey and only the in-memory
            ' SchemeSound is reset to Current, as LoadSounds does.
            Me._SchemeSound = Me._Current
        End If

        RegKey.Close()
        RegKey = Nothing
    End Sub

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Current() As String
        Get
            Return _Current
        End Get
        Set(ByVal value As String)
            _Current = value
        End Set
    End Property

    Public Property [Default]() As String
        Get
            Return _Default
        End Get
        Set(ByVal value As String)
            _Default = value
        End Set
    End Property

    Public Property SchemeSound() As String
        Get
            Return _SchemeSound
        End Get
        Set(ByVal value As String)
            _SchemeSound = value
        End Set
    End Property

    Public Property ParentGroup() As SystemSoundGroup
        Get
            Return _ParentGroup
        End Get
        Set(ByVal value As SystemSoundGroup)
            _ParentGroup = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, because the full path is fixed by the constructor and Clone derives the parent
    ''' path from it.
    ''' </summary>
    Public ReadOnly Property RegistryPath() As String
        Get
            Return _RegistryPath
        End Get
    End Property
End Class

''' <summary>
''' Group of sound events under a single registry key, plus the name of the scheme subkey that each
''' event of the group reads and writes.
''' </summary>
Public Class SystemSoundGroup
#Region "Properties"
    Private _Name As String = String.Empty
    Private _SystemSchemeName As String = String.Empty
    Private _RegistryPath As String = String.Empty
    ''' <summary>
    ''' Filled by LoadSounds and exposed through the read-only Sounds property.
    ''' </summary>
    Private _Sounds As New SoundCollection
    Private _SystemGroup As Boolean
    Private _SystemName As String = String.Empty
#End Region

#Region "Constructors"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The overloads differ only in which names they set. Fields that are not passed, such as
    ''' SystemName, stay as empty strings.
    ''' </summary>
    Public Sub New(ByVal RegistryPath As String, ByVal Name As String, ByVal SystemName As String, ByVal SystemSchemeName As String)
        Me._Name = Name
        Me._SystemName = SystemName
        Me._RegistryPath = RegistryPath
        Me._SystemSchemeName = SystemSchemeName
    End Sub

    Public Sub New(ByVal RegistryPath As String, ByVal Name As String, ByVal SystemSchemeName As String)
        Me._Name = Name
        Me._RegistryPath = RegistryPath
        Me._SystemSchemeName = SystemSchemeName
    End Sub

    Public Sub New(ByVal RegistryPath As String, ByVal SystemSchemeName As String)
        Me._RegistryPath = RegistryPath
        Me._SystemSchemeName = SystemSchemeName
    End Sub
#End Region

    ''' <summary>
    ''' Reads the group's display name from its key's default value and adds one SystemSound for
    ''' each event subkey. A trailing backslash is added to the path so the sound constructor does
    ''' not add a second one. When LoadValues is False, only names and paths are built and each
    ''' sound's file values stay empty.
    ''' </summary>
    Public Sub LoadSounds(ByVal LoadValues As Boolean)
        Dim GroupKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegistryPath)
        Dim EventNames() As String = GroupKey.GetSubKeyNames()

        Me._Name = CType(GroupKey.GetValue(""), String)

        For lp As Integer = 0 To EventNames.Length - 1
            ' Each sound receives Me as its parent, which its own LoadSounds and Apply need in
            ' order to find the scheme name.
            Dim NewSound As New SystemSound(RegistryPath & "\", EventNames(lp), Me)

            ' Calling LoadSounds on each sound before adding it means the collection is fully
            ' populated once the loop ends.
            If (LoadValues) Then NewSound.LoadSounds()
            ' Sounds are appended without clearing first, so any sounds already in the collection
            ' are kept.
            Me._Sounds.Add(NewSound)
        Next

        GroupKey.Close()
        GroupKey = Nothing
    End Sub

#Region "Loading and Applying"
    ''' <summary>
    ''' Makes sure the group key exists, creating it if needed, then applies each sound in list
    ''' order. Each sound opens or creates its own key beneath this one.
    ''' </summary>
    Public Sub Apply(ByVal applyType As PackageManager.ApplyPackageType)
        Dim ThisKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Me._RegistryPath, True)

        If (ThisKey Is Nothing) Then ThisKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Me._RegistryPath)

        For lp As Integer = 0 To Me._Sounds.Count - 1
            Me._Sounds(lp).Apply(applyType)
        Next

        ThisKey.Close()
    End Sub

    ''' <summary>
    ''' Deletes this group's scheme subtree from every event subkey and leaves the .Current and
    ''' .Default values untouched.
    ''' </summary>
    Public Sub Remove()
        Dim ThisKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Me._RegistryPath, True)

        If (ThisKey Is Nothing) Then Exit Sub

        Dim SubKeyNames() As String = ThisKey.GetSubKeyNames()

        If (SubKeyNames IsNot Nothing) Then
            ' A key with no event subkeys is closed and left as it is.
            If (SubKeyNames.Length = 0) Then ThisKey.Close() : Exit Sub

            For lp As Integer = 0 To SubKeyNames.Length - 1
                Dim SubKey As Microsoft.Win32.RegistryKey
                Dim ThisSubKey As Microsoft.Win32.RegistryKey

                SubKey = ThisKey.OpenSubKey(SubKeyNames(lp), True)

                If (SubKey IsNot Nothing) Then
                    ' The scheme subkey is opened only to test that it exists; it is closed before
                    ' the delete, so no handle stays open on the tree being removed.
                    ThisSubKey = SubKey.OpenSubKey(Me._SystemSchemeName, True)

                    If (ThisSubKey IsNot Nothing) Then
                        ThisSubKey.Close()
                        Try
                            ' A failed delete is ignored, so one locked or protected event does
                            ' not stop the others from being processed.
                            SubKey.DeleteSubKeyTree(Me._SystemSchemeName)
                        Catch
                        End Try
                    End If
                    SubKey.Close()
                End If
            Next

            ThisKey.Close()
            ThisKey = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Blanks the default value of .Current for each event in the group, so that no event has a
    ''' current file. Events without a .Current subkey are skipped rather than created.
    ''' </summary>
    Public Sub ClearCurrent()
        Dim ThisKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Me._RegistryPath, True)

        If (ThisKey Is Nothing) Then Exit Sub

        Dim SubKeyNames() As String = ThisKey.GetSubKeyNames()

        If (SubKeyNames IsNot Nothing) Then
            If (SubKeyNames.Length = 0) Then ThisKey.Close() : Exit Sub

            For lp As Integer = 0 To SubKeyNames.Length - 1
                Dim SubKey As Microsoft.Win32.RegistryKey = Nothing
                Dim ThisSubKey As Microsoft.Win32.RegistryKey = Nothing

                SubKey = ThisKey.OpenSubKey(SubKeyNames(lp), True)

                If (SubKey IsNot Nothing) Then
                    ThisSubKey = SubKey.OpenSubKey(".Current", True)

                    If (ThisSubKey IsNot Nothing) Then
                        ThisSubKey.SetValue(String.Empty, String.Empty)
                        ThisSubKey.Close()
                    End If
                    SubKey.Close()
                End If
            Next

            ThisKey.Close()
            ThisKey = Nothing
        End If

    End Sub
#End Region

#Region "Properties"
    Public Property SystemName() As String
        Get
            Return Me._SystemName
        End Get
        Set(ByVal value As String)
            Me._SystemName = value
        End Set
    End Property

    Public Property SystemGroup() As Boolean
        Get
            Return Me._SystemGroup
        End Get
        Set(ByVal value As Boolean)
            Me._SystemGroup = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property RegistryPath() As String
        Get
            Return Me._RegistryPath
        End Get
        Set(ByVal value As String)
            Me._RegistryPath = value
        End Set
    End Property

    Public ReadOnly Property Sounds() As SoundCollection
        Get
            Return Me._Sounds
        End Get
    End Property

    Public ReadOnly Property SystemSchemeName() As String
        Get
            Return Me._SystemSchemeName
        End Get
    End Property
#End Region
End Class

''' <summary>
''' List row for a backup file. It shows the file name without its extension, and in the second
''' column a date taken from the extension.
''' </summary>
Public Class BackupListItem
    Inherits System.Windows.Forms.ListViewItem
    Private _File As IO.FileInfo
    Private _Original As Boolean
    Private _Package As SoundPackage

    Public Sub New(ByVal File As IO.FileInfo)
        Me._File = File

        ' For example, "backup.5000000000" gives Ext "5000000000". Replace removes every dot in
        ' the extension, not only the leading one.
        Dim Ext As String = File.Extension.Replace(".", String.Empty)
        ' The default DateTime is what the date column shows when the extension is neither
        ' "original" nor numeric.
        Dim D As New DateTime
        ' Replace removes every occurrence of the extension text in the name, not only the one at
        ' the end.
        Dim FileName As String = File.Name.Replace(File.Extension, String.Empty)

        ' An "original" extension, in any case, marks the first backup: its date comes from the
        ' file's creation time and a resource suffix is added to the shown name.
        If Ext.ToLower().Equals("original") Then
            D = File.CreationTime
            FileName &= My.Resources.OriginalText
            Me._Original = True
        ElseIf IsNumeric(Ext) Then
            ' A numeric extension is read as DateTime ticks, which are 100-nanosecond units. For
            ' example, 5000000000 ticks is 500 seconds after 0001-01-01. A value too large for
            ' Int64 or outside the DateTime range throws.
            D = New DateTime(Convert.ToInt64(Ext))
        End If

        Me.Text = FileName
        Me.SubItems.Add(D)
    End Sub

    Public Property File() As IO.FileInfo
        Get
            Return Me._File
        End Get
        Set(ByVal value As IO.FileInfo)
            Me._File = value
        End Set
    End Property

    Public Property Original() As Boolean
        Get
            Return Me._Original
        End Get
        Set(ByVal value As Boolean)
            Me._Original = value
        End Set
    End Property
End Class

''' <summary>
''' Fixed-size sidebar button of 158 by 42 pixels. It draws white text, an optional 32-pixel icon
''' and a hover overlay image, and tracks hover and press state unless it is selected.
''' </summary>
Public Class LeftbarButton
    Inherits Jalmetro.Builder.BufferedPanel

    Private _GradBrush As Drawing2D.LinearGradientBrush
    Private _GradBrushMouseDown As Drawing2D.LinearGradientBrush
    Private _Bubble As Bitmap
    Private _Icon As Bitmap
    Private Const _PaddingRight As Integer = 8
    Private Const _PaddingLeft As Integer = 4
    Private Const _PaddingTop As Integer = 1
    Private Const _TextPadding As Integer = 0
    Private _MouseOver As Boolean
    Private _MouseDown As Boolean
    Private _Selected As Boolean
    ''' <summary>
    ''' Both DrawIcon and DrawText rely on this size: the icon is drawn at this square size, and the
    ''' text box leaves room for it.
    ''' </summary>
    Private Const IconDim As Integer = 32 ' DO NOT CHANGE

    Public Sub New()
        MyBase.New()
        Me.BackColor = Color.Transparent

        Me._GradBrush = New Drawing2D.LinearGradientBrush(New RectangleF(0, 0, Me.Width, Me.Height), _
                                                                Color.FromArgb(10, 255, 255, 255), Color.FromArgb(50, 255, 255, 255), _
                                                                Drawing2D.LinearGradientMode.Horizontal)
        Me._GradBrushMouseDown = New Drawing2D.LinearGradientBrush(New RectangleF(0, 0, Me.Width, Me.Height), _
                                                                Color.FromArgb(30, 255, 255, 255), Color.FromArgb(70, 255, 255, 255), _
                                                                Drawing2D.LinearGradientMode.Horizontal)
        Me._Bubble = My.Resources.leftbar_button
        Me.Size = New Size(158, 42)
        Me.Left = 2
        Me.Font = New Drawing.Font(ModMain.Config.SystemFontName, 15, FontStyle.Regular, GraphicsUnit.Pixel)
    End Sub

#Region "Events"
    Private Sub LeftbarButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' A selected button ignores mouse state, so it keeps its selected look.
        If Not Me._Selected Then
            Me._MouseDown = True
            Me.Invalidate()
        End If
    End Sub

    Private Sub LeftbarButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
        If Not Me._Selected Then
            Me._MouseOver = True
            Me.Invalidate()
        End If
    End Sub

    Private Sub LeftbarButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        If Not Me._Selected Then
            Me._MouseOver = False
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Draws in a fixed order: text, then icon, then the hover bubble. The bubble is scaled to the
    ''' whole button and is drawn last, so it sits over the text and icon.
    ''' </summary>
    Private Sub LeftbarButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Me.DrawText(e.Graphics)
        Me.DrawIcon(e.Graphics)
        If Me._MouseOver Then
            e.Graphics.DrawImage(Me._Bubble, 0, 0, Me.Width, Me.Height)
        End If
    End Sub
#End Region

#Region "Drawing"
    Private Sub DrawIcon(ByVal g As Drawing.Graphics)
        If Me._Icon Is Nothing Then Exit Sub

        ' The current interpolation mode is saved and restored at the end, so high-quality scaling
        ' of the icon does not change anything drawn later with this Graphics object.
        Dim mode As Drawing2D.InterpolationMode = g.InterpolationMode

        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' Centers the icon vertically and moves it down one pixel. At the default height of 42
        ' this gives (42 - 32) / 2 + 1 = 6. Convert.ToInt32 rounds a half to the nearest even
        ' number, so a height of 43 gives 5.5, which rounds to 6, and 7 once the extra pixel is
        ' added.
        g.DrawImage(Me._Icon, LeftbarButton._PaddingLeft, Convert.ToInt32((Me.Height - LeftbarButton.IconDim) / 2) + 1, LeftbarButton.IconDim, _
                    LeftbarButton.IconDim)

        g.InterpolationMode = mode
    End Sub

    Private Sub DrawText(ByVal g As Drawing.Graphics)
        If (Me.Text Is Nothing) Then Exit Sub
        If (Me.Text.Equals(String.Empty)) Then Exit Sub

        Dim rWidth As Integer
        Dim SF As StringFormat
        Dim SF_Rec As Rectangle

        ' The width starts from the client width less 1 and less the right padding. At the default
        ' width of 158 that is 149, and 117 when an icon takes away another 32.
        rWidth = Me.ClientRectangle.Width - 1 - _PaddingRight
        If (Me.Icon IsNot Nothing) Then rWidth -= LeftbarButton.IconDim

        ' The text always starts at x = 37, just past the 4-pixel left padding and the 32-pixel
        ' icon, whether or not an icon is set. It fills the client height so that vertical
        ' centering works.
        SF_Rec = New Rectangle(37, 0, rWidth, _
                               Me.ClientRectangle.Height - 1)

        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality

        SF = New StringFormat
        SF.Alignment = StringAlignment.Near
        ' LineAlignment Center centers the text vertically within the rectangle, and Near
        ' alignment keeps it against the left edge, beside the icon.
        SF.LineAlignment = StringAlignment.Center
        g.DrawString(Me.Text, Me.Font, Brushes.White, SF_Rec, SF)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The button owns its icon. Setting a new one disposes the previous bitmap, so the old one
    ''' must not be used afterwards, and assigning the bitmap that is already held disposes it.
    ''' </summary>
    Public Property Icon() As Bitmap
        Get
            Return _Icon
        End Get
        Set(ByVal value As Bitmap)
            If (Me._Icon IsNot Nothing) Then
                Me._Icon.Dispose()
                Me._Icon = Nothing
            End If

            Me._Icon = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return Me._Selected
        End Get
        Set(ByVal value As Boolean)
            ' Selecting the button clears hover and press state, because the mouse handlers ignore
            ' events while it is selected and would otherwise never reset them. It then repaints,
            ' so the change shows at once.
            Me._Selected = value

            If Me._Selected Then
                Me._MouseOver = False
                Me._MouseDown = False
            End If

            Me.Invalidate()
        End Set
    End Property
#End Region

End Class
