Imports System.IO

Namespace Forms
''' <summary>
''' Edits Config.CurrentSelectedPackage: its details on the first tab, and on the second what it
''' gives each system sound event. Nothing reaches the package before OK.
''' </summary>
Public Class Package

    ''' <summary>
    ''' Set from Config.CurrentSelectedPackage in the constructor. Its details and sounds are
    ''' written only in _ButtonOk_Click.
    ''' </summary>
    Private _Package As SoundPackage
    Private _NewPackage As Boolean
    ' Files chosen in this dialog; they are copied into the package's folder on OK.
    Private _PreviewIconSource As String = String.Empty
    ''' <summary>
    ''' Empty means nothing was chosen, and OK then leaves the package's icon or preview sound as it
    ''' is.
    ''' </summary>
    Private _PreviewSoundSource As String = String.Empty

    Public Sub New()
        InitializeComponent()
        If Config.SystemOs <> AppConfig.Os.Vista Then SetSystemFont(Me)

        _Package = Config.CurrentSelectedPackage
        _TextAuthor.Text = _Package.Author
        _TextVersion.Text = _Package.Version
        _TextCopyright.Text = _Package.Copyright
        _TextEmail.Text = _Package.Email
        _TextWebsite.Text = _Package.Website
        _TextNotes.Text = _Package.Notes
        _TextPassword.Text = _Package.Password
        _CheckAllowCopy.Checked = _Package.AllowCopy
        ' A copy, since the package disposes its own bitmap when the icon changes.
        If _Package.PreviewIcon IsNot Nothing Then _PictureIcon.Image = New Bitmap(_Package.PreviewIcon)
        _TextPreviewSound.Text = _Package.PreviewSound

        ' Every system group, each of its events showing what the package gives it. The child
        ' items hold copies of the system sounds, whose SchemeSound is the value being edited.
        For Each SystemGroup As SystemSoundGroup In Config.SystemSoundGroups
            Dim GroupItem As New SoundListItem
            GroupItem.SoundGroup = SystemGroup
            GroupItem.Text = SystemGroup.Name
            For Each SystemSound As SystemSound In SystemGroup.Sounds
                Dim Item As New SoundListChildItem
                Item.Sound = SystemSound.Clone(True)
                ' The lookup uses the group's SystemName and the sound's Name. An event the
                ' package lacks shows an empty value, which ShowSound labels with
                ' Config.NoSoundLabel.
                Dim PackageSound As SystemSound = _Package.SoundGroups.FindSound(SystemGroup.SystemName, SystemSound.Name)
                Item.Sound.SchemeSound = If(PackageSound Is Nothing, String.Empty, PackageSound.SchemeSound)
                ShowSound(Item)
                GroupItem.Nodes.Add(Item)
            Next
            _TreeSounds.Nodes.Add(GroupItem)
        Next
    End Sub

    ''' <summary>
    ''' Set for a package just made with New Package, whose first save also keeps the original.
    ''' </summary>
    Public Property NewPackage() As Boolean
        Get
            Return _NewPackage
        End Get
        Set(ByVal value As Boolean)
            _NewPackage = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the row text as "Name - value": an event named Ding holding chime.wav shows "Ding -
    ''' chime.wav".
    ''' </summary>
    Private Sub ShowSound(ByVal Item As SoundListChildItem)
        Dim Value As String = Item.Sound.SchemeSound
        If String.IsNullOrEmpty(Value) Then Value = Config.NoSoundLabel
        Item.Text = Item.Sound.Name & " - " & Value
    End Sub

    Private Function SelectedSound() As SoundListChildItem
        ' Group rows are SoundListItem, so TryCast gives Nothing when a group or no row is
        ' selected; every caller returns early then.
        Return TryCast(_TreeSounds.SelectedNode, SoundListChildItem)
    End Function

    Private Function ChooseFile(ByVal Filter As String) As String
        Using Dialog As New OpenFileDialog
            Dialog.Filter = Filter
            Dialog.CheckFileExists = True
            ' Cancel yields an empty string, which every caller takes as nothing chosen.
            If Dialog.ShowDialog(Me) <> DialogResult.OK Then Return String.Empty
            Return Dialog.FileName
        End Using
    End Function

#Region "Details"

    Private Sub _ButtonIcon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _ButtonIcon.Click
        Dim FileName As String = ChooseFile("Images (*.png;*.bmp;*.gif;*.jpg)|*.png;*.bmp;*.gif;*.jpg;*.jpeg")
        If FileName.Length = 0 Then Return
        ' Only the source path is kept here; the file is copied into the package folder on OK.
        ' CreateThumbnail reads the file whole, so it is not held open meanwhile.
        _PreviewIconSource = FileName
        _PictureIcon.Image = Jalmetro.Drawing.Graphics.CreateThumbnail(FileName, SoundPackage.PreviewIconWidth, SoundPackage.PreviewIconHeight)
    End Sub

    Private Sub _ButtonPreviewSound_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _ButtonPreviewSound.Click
        Dim FileName As String = ChooseFile("Wave Sounds (*.wav)|*.wav")
        If FileName.Length = 0 Then Return
        _PreviewSoundSource = FileName
        ' Only the file name is shown; OK copies the file into the package folder under that same
        ' name.
        _TextPreviewSound.Text = Path.GetFileName(FileName)
    End Sub

#End Region

#Region "Sounds"

    Private Sub _ButtonSoundFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _ButtonSoundFile.Click
        Dim Item As SoundListChildItem = SelectedSound()
        If Item Is Nothing Then Return
        Dim FileName As String = ChooseFile("Wave Sounds (*.wav)|*.wav")
        If FileName.Length = 0 Then Return
        ' Tag holds the full source path of a file picked in this session, while SchemeSound holds
        ' only the name the file will have in the package folder. StoreSound copies Tag there on
        ' OK, and Play uses Tag until then.
        Item.Tag = FileName
        Item.Sound.SchemeSound = Path.GetFileName(FileName)
        ShowSound(Item)
    End Sub

    Private Sub _ButtonSoundDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _ButtonSoundDefault.Click
        ' The label itself is stored as the value, and Play recognises it to play the event's
        ' Default path.
        SetSound(Config.WindowsDefaultLabel)
    End Sub

    Private Sub _ButtonSoundNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _ButtonSoundNone.Click
        SetSound(String.Empty)
    End Sub

    Private Sub SetSound(ByVal Value As String)
        Dim Item As SoundListChildItem = SelectedSound()
        If Item Is Nothing Then Return
        ' Clearing Tag drops any file picked earlier for this event, so OK copies nothing for it.
        Item.Tag = Nothing
        Item.Sound.SchemeSound = Value
        ShowSound(Item)
    End Sub

    ''' <summary>
    ''' Plays the file just chosen, the event's Windows default, or the package's file.
    ''' </summary>
    Private Sub _ButtonPlay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _ButtonPlay.Click
        Dim Item As SoundListChildItem = SelectedSound()
        If Item Is Nothing OrElse String.IsNullOrEmpty(Item.Sound.SchemeSound) Then Return
        Dim FilePath As String
        If Item.Tag IsNot Nothing Then
            FilePath = CStr(Item.Tag)
        ElseIf Item.Sound.SchemeSound.Equals(Config.WindowsDefaultLabel) Then
            FilePath = Item.Sound.Default
        Else
            ' Any other value names a file already in the package folder, so its path is the
            ' package path with the file name appended.
            FilePath = PackageManager.GetPackagePath(_Package) & Item.Sound.SchemeSound
        End If
        ' An empty path, as from an empty Default, plays nothing.
        If Not String.IsNullOrEmpty(FilePath) Then PackageManager.PlaySound(FilePath)
    End Sub

    ''' <summary>
    ''' Writes an event's value into the package. A sound the package did not have gets its group
    ''' and its SystemSound, as LoadPackage builds them; an event left without a sound it never
    ''' had is not added.
    ''' </summary>
    Private Sub StoreSound(ByVal SystemGroup As SystemSoundGroup, ByVal Item As SoundListChildItem, ByVal PackagePath As String)
        ' The copy overwrites a file of the same name in the package folder. It runs before the
        ' lookup, so the file is in place whichever branch follows.
        If Item.Tag IsNot Nothing Then File.Copy(CStr(Item.Tag), PackagePath & Item.Sound.SchemeSound, True)
        Dim PackageSound As SystemSound = _Package.SoundGroups.FindSound(SystemGroup.SystemName, Item.Sound.Name)
        If PackageSound Is Nothing Then
            If String.IsNullOrEmpty(Item.Sound.SchemeSound) Then Return
            Dim PackageGroup As SystemSoundGroup = _Package.SoundGroups.FindGroup(SystemGroup.SystemName)
            If PackageGroup Is Nothing Then
                ' Made by the first new event of this system group; later events of the same group
                ' find it with FindGroup.
                PackageGroup = New SystemSoundGroup(SystemGroup.RegistryPath, SystemGroup.Name, SystemGroup.SystemName, _Package.SystemName)
                _Package.SoundGroups.Add(PackageGroup)
            End If
            PackageSound = Item.Sound.Clone()
            ' The clone is reattached to the package's group, not left on the system group it was
            ' copied from.
            PackageSound.ParentGroup = PackageGroup
            PackageGroup.Sounds.Add(PackageSound)
        End If
        ' Runs for existing and new sounds alike. An existing event set to None keeps its entry
        ' with an empty SchemeSound rather than being removed.
        PackageSound.SchemeSound = Item.Sound.SchemeSound
    End Sub

#End Region

    Private Sub _ButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _ButtonOk.Click
        ' Computed once; every copy below goes under this folder.
        Dim PackagePath As String = CStr(PackageManager.GetPackagePath(_Package))

        _Package.Author = _TextAuthor.Text
        _Package.Version = _TextVersion.Text
        _Package.Copyright = _TextCopyright.Text
        _Package.Email = _TextEmail.Text
        _Package.Website = _TextWebsite.Text
        _Package.Notes = _TextNotes.Text
        _Package.Password = _TextPassword.Text
        _Package.AllowCopy = _CheckAllowCopy.Checked
        If _PreviewIconSource.Length > 0 Then
            _Package.PreviewIconFilename = Path.GetFileName(_PreviewIconSource)
            ' The file is copied before the thumbnail is made, and the thumbnail is made from the
            ' copy, so PreviewIcon matches the file the package stores.
            File.Copy(_PreviewIconSource, PackagePath & _Package.PreviewIconFilename, True)
            _Package.PreviewIcon = Jalmetro.Drawing.Graphics.CreateThumbnail(PackagePath & _Package.PreviewIconFilename, SoundPackage.PreviewIconWidth, SoundPackage.PreviewIconHeight)
        End If
        If _PreviewSoundSource.Length > 0 Then
            _Package.PreviewSound = Path.GetFileName(_PreviewSoundSource)
            File.Copy(_PreviewSoundSource, PackagePath & _Package.PreviewSound, True)
        End If
        ' Every event row passes through StoreSound, unchanged ones included. An unchanged row
        ' writes back the value the package already had.
        For Each GroupItem As SoundListItem In _TreeSounds.Nodes
            For Each Item As SoundListChildItem In GroupItem.Nodes
                StoreSound(GroupItem.SoundGroup, Item, PackagePath)
            Next
        Next

        ' Must come before the original is made, because the .original is copied from the file
        ' this save writes at FilePath.
        PackageManager.SavePackage(_Package)
        ' A new package's first file is its original, as LoadPackages and CopyPackage keep it.
        If _NewPackage Then
            Dim Original As String = Config.PackageBackupPath & Path.GetFileNameWithoutExtension(_Package.FileName) & ".original"
            ' An existing original is never overwritten, so only the first save of a new package
            ' creates it.
            If Not File.Exists(Original) Then File.Copy(_Package.FilePath, Original)
        End If

        ' Cancel leaves the package untouched, since nothing is written to it before this point.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub _ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
