Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Package
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._Tabs = New Global.Sound_Packager.SPTabs()
        Me._TabDetails = New System.Windows.Forms.TabPage()
        Me._TabSounds = New System.Windows.Forms.TabPage()
        Me._LabelAuthor = New System.Windows.Forms.Label()
        Me._TextAuthor = New System.Windows.Forms.TextBox()
        Me._LabelVersion = New System.Windows.Forms.Label()
        Me._TextVersion = New System.Windows.Forms.TextBox()
        Me._LabelCopyright = New System.Windows.Forms.Label()
        Me._TextCopyright = New System.Windows.Forms.TextBox()
        Me._LabelEmail = New System.Windows.Forms.Label()
        Me._TextEmail = New System.Windows.Forms.TextBox()
        Me._LabelWebsite = New System.Windows.Forms.Label()
        Me._TextWebsite = New System.Windows.Forms.TextBox()
        Me._LabelNotes = New System.Windows.Forms.Label()
        Me._TextNotes = New System.Windows.Forms.TextBox()
        Me._LabelPassword = New System.Windows.Forms.Label()
        Me._TextPassword = New System.Windows.Forms.TextBox()
        Me._CheckAllowCopy = New System.Windows.Forms.CheckBox()
        Me._LabelIcon = New System.Windows.Forms.Label()
        Me._PictureIcon = New System.Windows.Forms.PictureBox()
        Me._ButtonIcon = New System.Windows.Forms.Button()
        Me._LabelPreviewSound = New System.Windows.Forms.Label()
        Me._TextPreviewSound = New System.Windows.Forms.TextBox()
        Me._ButtonPreviewSound = New System.Windows.Forms.Button()
        Me._TreeSounds = New System.Windows.Forms.TreeView()
        Me._ButtonSoundFile = New System.Windows.Forms.Button()
        Me._ButtonSoundDefault = New System.Windows.Forms.Button()
        Me._ButtonSoundNone = New System.Windows.Forms.Button()
        Me._ButtonPlay = New System.Windows.Forms.Button()
        Me._ButtonOk = New System.Windows.Forms.Button()
        Me._ButtonCancel = New System.Windows.Forms.Button()
        Me._Tabs.SuspendLayout()
        Me._TabDetails.SuspendLayout()
        Me._TabSounds.SuspendLayout()
        CType(Me._PictureIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_Tabs
        '
        Me._Tabs.Controls.Add(Me._TabDetails)
        Me._Tabs.Controls.Add(Me._TabSounds)
        Me._Tabs.Location = New System.Drawing.Point(12, 12)
        Me._Tabs.Name = "_Tabs"
        Me._Tabs.SelectedIndex = 0
        Me._Tabs.Size = New System.Drawing.Size(536, 380)
        Me._Tabs.TabIndex = 0
        '
        '_TabDetails
        '
        Me._TabDetails.Controls.Add(Me._LabelAuthor)
        Me._TabDetails.Controls.Add(Me._TextAuthor)
        Me._TabDetails.Controls.Add(Me._LabelVersion)
        Me._TabDetails.Controls.Add(Me._TextVersion)
        Me._TabDetails.Controls.Add(Me._LabelCopyright)
        Me._TabDetails.Controls.Add(Me._TextCopyright)
        Me._TabDetails.Controls.Add(Me._LabelEmail)
        Me._TabDetails.Controls.Add(Me._TextEmail)
        Me._TabDetails.Controls.Add(Me._LabelWebsite)
        Me._TabDetails.Controls.Add(Me._TextWebsite)
        Me._TabDetails.Controls.Add(Me._LabelNotes)
        Me._TabDetails.Controls.Add(Me._TextNotes)
        Me._TabDetails.Controls.Add(Me._LabelPassword)
        Me._TabDetails.Controls.Add(Me._TextPassword)
        Me._TabDetails.Controls.Add(Me._CheckAllowCopy)
        Me._TabDetails.Controls.Add(Me._LabelIcon)
        Me._TabDetails.Controls.Add(Me._PictureIcon)
        Me._TabDetails.Controls.Add(Me._ButtonIcon)
        Me._TabDetails.Controls.Add(Me._LabelPreviewSound)
        Me._TabDetails.Controls.Add(Me._TextPreviewSound)
        Me._TabDetails.Controls.Add(Me._ButtonPreviewSound)
        Me._TabDetails.Location = New System.Drawing.Point(4, 22)
        Me._TabDetails.Name = "_TabDetails"
        Me._TabDetails.Padding = New System.Windows.Forms.Padding(3)
        Me._TabDetails.Size = New System.Drawing.Size(528, 354)
        Me._TabDetails.TabIndex = 0
        Me._TabDetails.Text = "Details"
        Me._TabDetails.UseVisualStyleBackColor = True
        '
        '_LabelAuthor
        '
        Me._LabelAuthor.AutoSize = True
        Me._LabelAuthor.Location = New System.Drawing.Point(9, 12)
        Me._LabelAuthor.Name = "_LabelAuthor"
        Me._LabelAuthor.Text = "Author:"
        '
        '_TextAuthor
        '
        Me._TextAuthor.Location = New System.Drawing.Point(90, 9)
        Me._TextAuthor.Name = "_TextAuthor"
        Me._TextAuthor.Size = New System.Drawing.Size(260, 20)
        Me._TextAuthor.TabIndex = 1
        '
        '_LabelVersion
        '
        Me._LabelVersion.AutoSize = True
        Me._LabelVersion.Location = New System.Drawing.Point(9, 38)
        Me._LabelVersion.Name = "_LabelVersion"
        Me._LabelVersion.Text = "Version:"
        '
        '_TextVersion
        '
        Me._TextVersion.Location = New System.Drawing.Point(90, 35)
        Me._TextVersion.Name = "_TextVersion"
        Me._TextVersion.Size = New System.Drawing.Size(260, 20)
        Me._TextVersion.TabIndex = 2
        '
        '_LabelCopyright
        '
        Me._LabelCopyright.AutoSize = True
        Me._LabelCopyright.Location = New System.Drawing.Point(9, 64)
        Me._LabelCopyright.Name = "_LabelCopyright"
        Me._LabelCopyright.Text = "Copyright:"
        '
        '_TextCopyright
        '
        Me._TextCopyright.Location = New System.Drawing.Point(90, 61)
        Me._TextCopyright.Name = "_TextCopyright"
        Me._TextCopyright.Size = New System.Drawing.Size(260, 20)
        Me._TextCopyright.TabIndex = 3
        '
        '_LabelEmail
        '
        Me._LabelEmail.AutoSize = True
        Me._LabelEmail.Location = New System.Drawing.Point(9, 90)
        Me._LabelEmail.Name = "_LabelEmail"
        Me._LabelEmail.Text = "E-mail:"
        '
        '_TextEmail
        '
        Me._TextEmail.Location = New System.Drawing.Point(90, 87)
        Me._TextEmail.Name = "_TextEmail"
        Me._TextEmail.Size = New System.Drawing.Size(260, 20)
        Me._TextEmail.TabIndex = 4
        '
        '_LabelWebsite
        '
        Me._LabelWebsite.AutoSize = True
        Me._LabelWebsite.Location = New System.Drawing.Point(9, 116)
        Me._LabelWebsite.Name = "_LabelWebsite"
        Me._LabelWebsite.Text = "Website:"
        '
        '_TextWebsite
        '
        Me._TextWebsite.Location = New System.Drawing.Point(90, 113)
        Me._TextWebsite.Name = "_TextWebsite"
        Me._TextWebsite.Size = New System.Drawing.Size(260, 20)
        Me._TextWebsite.TabIndex = 5
        '
        '_LabelNotes
        '
        Me._LabelNotes.AutoSize = True
        Me._LabelNotes.Location = New System.Drawing.Point(9, 142)
        Me._LabelNotes.Name = "_LabelNotes"
        Me._LabelNotes.Text = "Notes:"
        '
        '_TextNotes
        '
        Me._TextNotes.Location = New System.Drawing.Point(90, 139)
        Me._TextNotes.Multiline = True
        Me._TextNotes.Name = "_TextNotes"
        Me._TextNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._TextNotes.Size = New System.Drawing.Size(426, 80)
        Me._TextNotes.TabIndex = 6
        '
        '_LabelPassword
        '
        Me._LabelPassword.AutoSize = True
        Me._LabelPassword.Location = New System.Drawing.Point(9, 232)
        Me._LabelPassword.Name = "_LabelPassword"
        Me._LabelPassword.Text = "Password:"
        '
        '_TextPassword
        '
        Me._TextPassword.Location = New System.Drawing.Point(90, 229)
        Me._TextPassword.Name = "_TextPassword"
        Me._TextPassword.Size = New System.Drawing.Size(160, 20)
        Me._TextPassword.TabIndex = 7
        Me._TextPassword.UseSystemPasswordChar = True
        '
        '_CheckAllowCopy
        '
        Me._CheckAllowCopy.AutoSize = True
        Me._CheckAllowCopy.Location = New System.Drawing.Point(270, 231)
        Me._CheckAllowCopy.Name = "_CheckAllowCopy"
        Me._CheckAllowCopy.TabIndex = 8
        Me._CheckAllowCopy.Text = "Allow copies of this SoundPackage"
        Me._CheckAllowCopy.UseVisualStyleBackColor = True
        '
        '_LabelIcon
        '
        Me._LabelIcon.AutoSize = True
        Me._LabelIcon.Location = New System.Drawing.Point(9, 264)
        Me._LabelIcon.Name = "_LabelIcon"
        Me._LabelIcon.Text = "Preview icon:"
        '
        '_PictureIcon
        '
        Me._PictureIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._PictureIcon.Location = New System.Drawing.Point(90, 260)
        Me._PictureIcon.Name = "_PictureIcon"
        Me._PictureIcon.Size = New System.Drawing.Size(50, 50)
        Me._PictureIcon.TabStop = False
        '
        '_ButtonIcon
        '
        Me._ButtonIcon.Location = New System.Drawing.Point(150, 260)
        Me._ButtonIcon.Name = "_ButtonIcon"
        Me._ButtonIcon.Size = New System.Drawing.Size(90, 23)
        Me._ButtonIcon.TabIndex = 9
        Me._ButtonIcon.Text = "Choose Icon..."
        Me._ButtonIcon.UseVisualStyleBackColor = True
        '
        '_LabelPreviewSound
        '
        Me._LabelPreviewSound.AutoSize = True
        Me._LabelPreviewSound.Location = New System.Drawing.Point(9, 324)
        Me._LabelPreviewSound.Name = "_LabelPreviewSound"
        Me._LabelPreviewSound.Text = "Preview sound:"
        '
        '_TextPreviewSound
        '
        Me._TextPreviewSound.Location = New System.Drawing.Point(90, 321)
        Me._TextPreviewSound.Name = "_TextPreviewSound"
        Me._TextPreviewSound.ReadOnly = True
        Me._TextPreviewSound.Size = New System.Drawing.Size(260, 20)
        Me._TextPreviewSound.TabStop = False
        '
        '_ButtonPreviewSound
        '
        Me._ButtonPreviewSound.Location = New System.Drawing.Point(356, 319)
        Me._ButtonPreviewSound.Name = "_ButtonPreviewSound"
        Me._ButtonPreviewSound.Size = New System.Drawing.Size(100, 23)
        Me._ButtonPreviewSound.TabIndex = 10
        Me._ButtonPreviewSound.Text = "Choose Sound..."
        Me._ButtonPreviewSound.UseVisualStyleBackColor = True
        '
        '_TabSounds
        '
        Me._TabSounds.Controls.Add(Me._TreeSounds)
        Me._TabSounds.Controls.Add(Me._ButtonSoundFile)
        Me._TabSounds.Controls.Add(Me._ButtonSoundDefault)
        Me._TabSounds.Controls.Add(Me._ButtonSoundNone)
        Me._TabSounds.Controls.Add(Me._ButtonPlay)
        Me._TabSounds.Location = New System.Drawing.Point(4, 22)
        Me._TabSounds.Name = "_TabSounds"
        Me._TabSounds.Padding = New System.Windows.Forms.Padding(3)
        Me._TabSounds.Size = New System.Drawing.Size(528, 354)
        Me._TabSounds.TabIndex = 1
        Me._TabSounds.Text = "Sounds"
        Me._TabSounds.UseVisualStyleBackColor = True
        '
        '_TreeSounds
        '
        Me._TreeSounds.HideSelection = False
        Me._TreeSounds.Location = New System.Drawing.Point(9, 9)
        Me._TreeSounds.Name = "_TreeSounds"
        Me._TreeSounds.Size = New System.Drawing.Size(392, 336)
        Me._TreeSounds.TabIndex = 0
        '
        '_ButtonSoundFile
        '
        Me._ButtonSoundFile.Location = New System.Drawing.Point(409, 9)
        Me._ButtonSoundFile.Name = "_ButtonSoundFile"
        Me._ButtonSoundFile.Size = New System.Drawing.Size(110, 23)
        Me._ButtonSoundFile.TabIndex = 1
        Me._ButtonSoundFile.Text = "Choose Sound..."
        Me._ButtonSoundFile.UseVisualStyleBackColor = True
        '
        '_ButtonSoundDefault
        '
        Me._ButtonSoundDefault.Location = New System.Drawing.Point(409, 38)
        Me._ButtonSoundDefault.Name = "_ButtonSoundDefault"
        Me._ButtonSoundDefault.Size = New System.Drawing.Size(110, 23)
        Me._ButtonSoundDefault.TabIndex = 2
        Me._ButtonSoundDefault.Text = "Windows Default"
        Me._ButtonSoundDefault.UseVisualStyleBackColor = True
        '
        '_ButtonSoundNone
        '
        Me._ButtonSoundNone.Location = New System.Drawing.Point(409, 67)
        Me._ButtonSoundNone.Name = "_ButtonSoundNone"
        Me._ButtonSoundNone.Size = New System.Drawing.Size(110, 23)
        Me._ButtonSoundNone.TabIndex = 3
        Me._ButtonSoundNone.Text = "No Sound"
        Me._ButtonSoundNone.UseVisualStyleBackColor = True
        '
        '_ButtonPlay
        '
        Me._ButtonPlay.Location = New System.Drawing.Point(409, 106)
        Me._ButtonPlay.Name = "_ButtonPlay"
        Me._ButtonPlay.Size = New System.Drawing.Size(110, 23)
        Me._ButtonPlay.TabIndex = 4
        Me._ButtonPlay.Text = "Play"
        Me._ButtonPlay.UseVisualStyleBackColor = True
        '
        '_ButtonOk
        '
        Me._ButtonOk.Location = New System.Drawing.Point(392, 402)
        Me._ButtonOk.Name = "_ButtonOk"
        Me._ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me._ButtonOk.TabIndex = 1
        Me._ButtonOk.Text = "&OK"
        Me._ButtonOk.UseVisualStyleBackColor = True
        '
        '_ButtonCancel
        '
        Me._ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._ButtonCancel.Location = New System.Drawing.Point(473, 402)
        Me._ButtonCancel.Name = "_ButtonCancel"
        Me._ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me._ButtonCancel.TabIndex = 2
        Me._ButtonCancel.Text = "&Cancel"
        Me._ButtonCancel.UseVisualStyleBackColor = True
        '
        'Package
        '
        Me.AcceptButton = Me._ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._ButtonCancel
        Me.ClientSize = New System.Drawing.Size(560, 437)
        Me.Controls.Add(Me._Tabs)
        Me.Controls.Add(Me._ButtonOk)
        Me.Controls.Add(Me._ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Package"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit SoundPackage - "
        Me._Tabs.ResumeLayout(False)
        Me._TabDetails.ResumeLayout(False)
        Me._TabDetails.PerformLayout()
        Me._TabSounds.ResumeLayout(False)
        CType(Me._PictureIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _Tabs As Global.Sound_Packager.SPTabs
    Friend WithEvents _TabDetails As System.Windows.Forms.TabPage
    Friend WithEvents _TabSounds As System.Windows.Forms.TabPage
    Friend WithEvents _LabelAuthor As System.Windows.Forms.Label
    Friend WithEvents _TextAuthor As System.Windows.Forms.TextBox
    Friend WithEvents _LabelVersion As System.Windows.Forms.Label
    Friend WithEvents _TextVersion As System.Windows.Forms.TextBox
    Friend WithEvents _LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents _TextCopyright As System.Windows.Forms.TextBox
    Friend WithEvents _LabelEmail As System.Windows.Forms.Label
    Friend WithEvents _TextEmail As System.Windows.Forms.TextBox
    Friend WithEvents _LabelWebsite As System.Windows.Forms.Label
    Friend WithEvents _TextWebsite As System.Windows.Forms.TextBox
    Friend WithEvents _LabelNotes As System.Windows.Forms.Label
    Friend WithEvents _TextNotes As System.Windows.Forms.TextBox
    Friend WithEvents _LabelPassword As System.Windows.Forms.Label
    Friend WithEvents _TextPassword As System.Windows.Forms.TextBox
    Friend WithEvents _CheckAllowCopy As System.Windows.Forms.CheckBox
    Friend WithEvents _LabelIcon As System.Windows.Forms.Label
    Friend WithEvents _PictureIcon As System.Windows.Forms.PictureBox
    Friend WithEvents _ButtonIcon As System.Windows.Forms.Button
    Friend WithEvents _LabelPreviewSound As System.Windows.Forms.Label
    Friend WithEvents _TextPreviewSound As System.Windows.Forms.TextBox
    Friend WithEvents _ButtonPreviewSound As System.Windows.Forms.Button
    Friend WithEvents _TreeSounds As System.Windows.Forms.TreeView
    Friend WithEvents _ButtonSoundFile As System.Windows.Forms.Button
    Friend WithEvents _ButtonSoundDefault As System.Windows.Forms.Button
    Friend WithEvents _ButtonSoundNone As System.Windows.Forms.Button
    Friend WithEvents _ButtonPlay As System.Windows.Forms.Button
    Friend WithEvents _ButtonOk As System.Windows.Forms.Button
    Friend WithEvents _ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
