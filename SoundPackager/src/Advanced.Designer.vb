<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Advanced
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing Then _HeaderBrush.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Advanced))
        Me._CheckDisableDirectSkin = New System.Windows.Forms.CheckBox
        Me._CheckEditApply = New System.Windows.Forms.CheckBox
        Me._ButtonPackageDir = New System.Windows.Forms.Button
        Me._TextPackageDir = New System.Windows.Forms.TextBox
        Me._LabelPackagesDir = New System.Windows.Forms.Label
        Me._PanelHeader = New System.Windows.Forms.Panel
        Me._MoreTextLabel = New System.Windows.Forms.Label
        Me._LabelAdvancedTitle = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me._CheckBackupOnApply = New System.Windows.Forms.CheckBox
        Me._ButtonOk = New System.Windows.Forms.Button
        Me._ButtonCancel = New System.Windows.Forms.Button
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_CheckDisableDirectSkin
        '
        Me._CheckDisableDirectSkin.AutoSize = True
        Me._CheckDisableDirectSkin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._CheckDisableDirectSkin.ForeColor = System.Drawing.Color.Black
        Me._CheckDisableDirectSkin.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._CheckDisableDirectSkin.Location = New System.Drawing.Point(12, 228)
        Me._CheckDisableDirectSkin.Name = "_CheckDisableDirectSkin"
        Me._CheckDisableDirectSkin.Size = New System.Drawing.Size(197, 18)
        Me._CheckDisableDirectSkin.TabIndex = 30
        Me._CheckDisableDirectSkin.Text = "Disable DirectSkin (requires restart)"
        Me._CheckDisableDirectSkin.UseVisualStyleBackColor = True
        '
        '_CheckEditApply
        '
        Me._CheckEditApply.AutoSize = True
        Me._CheckEditApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._CheckEditApply.ForeColor = System.Drawing.Color.Black
        Me._CheckEditApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._CheckEditApply.Location = New System.Drawing.Point(12, 181)
        Me._CheckEditApply.Name = "_CheckEditApply"
        Me._CheckEditApply.Size = New System.Drawing.Size(194, 18)
        Me._CheckEditApply.TabIndex = 29
        Me._CheckEditApply.Text = "Apply SoundPackage after Editing"
        Me._CheckEditApply.UseVisualStyleBackColor = True
        '
        '_ButtonPackageDir
        '
        Me._ButtonPackageDir.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._ButtonPackageDir.Location = New System.Drawing.Point(462, 134)
        Me._ButtonPackageDir.Name = "_ButtonPackageDir"
        Me._ButtonPackageDir.Size = New System.Drawing.Size(78, 25)
        Me._ButtonPackageDir.TabIndex = 28
        Me._ButtonPackageDir.Text = "Browse"
        Me._ButtonPackageDir.UseVisualStyleBackColor = True
        '
        '_TextPackageDir
        '
        Me._TextPackageDir.Location = New System.Drawing.Point(128, 136)
        Me._TextPackageDir.Name = "_TextPackageDir"
        Me._TextPackageDir.ReadOnly = True
        Me._TextPackageDir.Size = New System.Drawing.Size(328, 20)
        Me._TextPackageDir.TabIndex = 26
        '
        '_LabelPackagesDir
        '
        Me._LabelPackagesDir.AutoSize = True
        Me._LabelPackagesDir.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._LabelPackagesDir.Location = New System.Drawing.Point(9, 136)
        Me._LabelPackagesDir.Name = "_LabelPackagesDir"
        Me._LabelPackagesDir.Size = New System.Drawing.Size(112, 13)
        Me._LabelPackagesDir.TabIndex = 27
        Me._LabelPackagesDir.Text = "My Package Directory"
        '
        '_PanelHeader
        '
        Me._PanelHeader.Location = New System.Drawing.Point(0, 0)
        Me._PanelHeader.Name = "_PanelHeader"
        Me._PanelHeader.Size = New System.Drawing.Size(557, 121)
        Me._PanelHeader.TabIndex = 31
        Me._PanelHeader.Visible = False
        '
        '_MoreTextLabel
        '
        Me._MoreTextLabel.AutoSize = True
        Me._MoreTextLabel.BackColor = System.Drawing.Color.Transparent
        Me._MoreTextLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MoreTextLabel.Location = New System.Drawing.Point(128, 48)
        Me._MoreTextLabel.Name = "_MoreTextLabel"
        Me._MoreTextLabel.Size = New System.Drawing.Size(49, 16)
        Me._MoreTextLabel.TabIndex = 0
        Me._MoreTextLabel.Text = "Label1"
        '
        '_LabelAdvancedTitle
        '
        Me._LabelAdvancedTitle.AutoSize = True
        Me._LabelAdvancedTitle.BackColor = System.Drawing.Color.Transparent
        Me._LabelAdvancedTitle.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold)
        Me._LabelAdvancedTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(44, Byte), Integer))
        Me._LabelAdvancedTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._LabelAdvancedTitle.Location = New System.Drawing.Point(126, 12)
        Me._LabelAdvancedTitle.Name = "_LabelAdvancedTitle"
        Me._LabelAdvancedTitle.Size = New System.Drawing.Size(100, 25)
        Me._LabelAdvancedTitle.TabIndex = 32
        Me._LabelAdvancedTitle.Text = "Advanced"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = My.Resources.Resources.advancedbox96
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(96, 96)
        Me.PictureBox1.TabIndex = 33
        Me.PictureBox1.TabStop = False
        '
        '_CheckBackupOnApply
        '
        Me._CheckBackupOnApply.AutoSize = True
        Me._CheckBackupOnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._CheckBackupOnApply.ForeColor = System.Drawing.Color.Black
        Me._CheckBackupOnApply.Location = New System.Drawing.Point(12, 205)
        Me._CheckBackupOnApply.Name = "_CheckBackupOnApply"
        Me._CheckBackupOnApply.Size = New System.Drawing.Size(274, 18)
        Me._CheckBackupOnApply.TabIndex = 34
        Me._CheckBackupOnApply.Text = "Prompt to Backup current SoundPackage on Apply"
        Me._CheckBackupOnApply.UseVisualStyleBackColor = True
        '
        '_ButtonOk
        '
        Me._ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._ButtonOk.Location = New System.Drawing.Point(381, 236)
        Me._ButtonOk.Name = "_ButtonOk"
        Me._ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me._ButtonOk.TabIndex = 35
        Me._ButtonOk.Text = "&OK"
        Me._ButtonOk.UseVisualStyleBackColor = True
        '
        '_ButtonCancel
        '
        Me._ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._ButtonCancel.Location = New System.Drawing.Point(464, 236)
        Me._ButtonCancel.Name = "_ButtonCancel"
        Me._ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me._ButtonCancel.TabIndex = 36
        Me._ButtonCancel.Text = "&Cancel"
        Me._ButtonCancel.UseVisualStyleBackColor = True
        '
        'Advanced
        '
        Me.AcceptButton = Me._ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me._ButtonCancel
        Me.ClientSize = New System.Drawing.Size(557, 271)
        Me.Controls.Add(Me._ButtonCancel)
        Me.Controls.Add(Me._ButtonOk)
        Me.Controls.Add(Me._CheckBackupOnApply)
        Me.Controls.Add(Me._MoreTextLabel)
        Me.Controls.Add(Me._LabelAdvancedTitle)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me._CheckDisableDirectSkin)
        Me.Controls.Add(Me._CheckEditApply)
        Me.Controls.Add(Me._ButtonPackageDir)
        Me.Controls.Add(Me._TextPackageDir)
        Me.Controls.Add(Me._LabelPackagesDir)
        Me.Controls.Add(Me._PanelHeader)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Advanced"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Advanced Options"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _CheckDisableDirectSkin As System.Windows.Forms.CheckBox
    Friend WithEvents _CheckEditApply As System.Windows.Forms.CheckBox
    Friend WithEvents _ButtonPackageDir As System.Windows.Forms.Button
    Friend WithEvents _TextPackageDir As System.Windows.Forms.TextBox
    Friend WithEvents _LabelPackagesDir As System.Windows.Forms.Label
    Friend WithEvents _PanelHeader As System.Windows.Forms.Panel
    Friend WithEvents _LabelAdvancedTitle As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents _MoreTextLabel As System.Windows.Forms.Label
    Friend WithEvents _CheckBackupOnApply As System.Windows.Forms.CheckBox
    Friend WithEvents _ButtonOk As System.Windows.Forms.Button
    Friend WithEvents _ButtonCancel As System.Windows.Forms.Button
End Class
