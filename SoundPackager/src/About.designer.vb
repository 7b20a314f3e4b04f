<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing Then _HeaderBrush.Dispose() : _JalmetroTag.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(About))
        Me._LabelTM = New System.Windows.Forms.Label
        Me._LabelVersion = New System.Windows.Forms.Label
        Me._LabelTitle4 = New System.Windows.Forms.Label
        Me._LabelTitle3 = New System.Windows.Forms.Label
        Me._LabelTitle2 = New System.Windows.Forms.Label
        Me._LabelCopyright = New System.Windows.Forms.Label
        Me._PanelHeader = New System.Windows.Forms.Panel
        Me._ButtonOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        '_LabelTM
        '
        Me._LabelTM.AutoSize = True
        Me._LabelTM.BackColor = System.Drawing.Color.Transparent
        Me._LabelTM.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me._LabelTM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(44, Byte), Integer))
        Me._LabelTM.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me._LabelTM.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._LabelTM.Location = New System.Drawing.Point(266, 22)
        Me._LabelTM.Name = "_LabelTM"
        Me._LabelTM.Size = New System.Drawing.Size(27, 25)
        Me._LabelTM.TabIndex = 9
        Me._LabelTM.Text = "™"
        '
        '_LabelVersion
        '
        Me._LabelVersion.AutoSize = True
        Me._LabelVersion.BackColor = System.Drawing.Color.Transparent
        Me._LabelVersion.Enabled = False
        Me._LabelVersion.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me._LabelVersion.ForeColor = System.Drawing.Color.DarkGray
        Me._LabelVersion.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._LabelVersion.Location = New System.Drawing.Point(12, 114)
        Me._LabelVersion.Name = "_LabelVersion"
        Me._LabelVersion.Size = New System.Drawing.Size(52, 17)
        Me._LabelVersion.TabIndex = 8
        Me._LabelVersion.Text = "Version"
        '
        '_LabelTitle4
        '
        Me._LabelTitle4.AutoSize = True
        Me._LabelTitle4.BackColor = System.Drawing.Color.Transparent
        Me._LabelTitle4.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Italic)
        Me._LabelTitle4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(44, Byte), Integer))
        Me._LabelTitle4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._LabelTitle4.Location = New System.Drawing.Point(187, 78)
        Me._LabelTitle4.Name = "_LabelTitle4"
        Me._LabelTitle4.Size = New System.Drawing.Size(203, 21)
        Me._LabelTitle4.TabIndex = 7
        Me._LabelTitle4.Text = "Ear Candy for Your Desktop"
        '
        '_LabelTitle3
        '
        Me._LabelTitle3.BackColor = System.Drawing.Color.Transparent
        Me._LabelTitle3.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Italic)
        Me._LabelTitle3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(44, Byte), Integer))
        Me._LabelTitle3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._LabelTitle3.Location = New System.Drawing.Point(12, 9)
        Me._LabelTitle3.Name = "_LabelTitle3"
        Me._LabelTitle3.Size = New System.Drawing.Size(78, 18)
        Me._LabelTitle3.TabIndex = 5
        Me._LabelTitle3.Text = "Welcome to"
        '
        '_LabelTitle2
        '
        Me._LabelTitle2.AutoSize = True
        Me._LabelTitle2.BackColor = System.Drawing.Color.Transparent
        Me._LabelTitle2.Font = New System.Drawing.Font("Segoe UI", 26.25!)
        Me._LabelTitle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(44, Byte), Integer))
        Me._LabelTitle2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._LabelTitle2.Location = New System.Drawing.Point(17, 22)
        Me._LabelTitle2.Name = "_LabelTitle2"
        Me._LabelTitle2.Size = New System.Drawing.Size(261, 47)
        Me._LabelTitle2.TabIndex = 6
        Me._LabelTitle2.Text = "SoundPackager"
        '
        '_LabelCopyright
        '
        Me._LabelCopyright.AutoSize = True
        Me._LabelCopyright.Enabled = False
        Me._LabelCopyright.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me._LabelCopyright.ForeColor = System.Drawing.Color.DarkGray
        Me._LabelCopyright.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._LabelCopyright.Location = New System.Drawing.Point(12, 148)
        Me._LabelCopyright.Name = "_LabelCopyright"
        Me._LabelCopyright.Size = New System.Drawing.Size(341, 13)
        Me._LabelCopyright.TabIndex = 19
        Me._LabelCopyright.Text = "Copyright © 2005-2012 Jalmetro Corporation. All rights reserved."
        '
        '_PanelHeader
        '
        Me._PanelHeader.Location = New System.Drawing.Point(0, 0)
        Me._PanelHeader.Name = "_PanelHeader"
        Me._PanelHeader.Size = New System.Drawing.Size(499, 111)
        Me._PanelHeader.TabIndex = 20
        Me._PanelHeader.Visible = False
        '
        '_ButtonOk
        '
        Me._ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._ButtonOk.Location = New System.Drawing.Point(411, 148)
        Me._ButtonOk.Name = "_ButtonOk"
        Me._ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me._ButtonOk.TabIndex = 21
        Me._ButtonOk.Text = "&OK"
        Me._ButtonOk.UseVisualStyleBackColor = True
        '
        'About
        '
        Me.AcceptButton = Me._ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(498, 180)
        Me.Controls.Add(Me._ButtonOk)
        Me.Controls.Add(Me._LabelTM)
        Me.Controls.Add(Me._LabelCopyright)
        Me.Controls.Add(Me._LabelVersion)
        Me.Controls.Add(Me._LabelTitle4)
        Me.Controls.Add(Me._LabelTitle3)
        Me.Controls.Add(Me._LabelTitle2)
        Me.Controls.Add(Me._PanelHeader)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About SoundPackager"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _LabelTM As System.Windows.Forms.Label
    Friend WithEvents _LabelVersion As System.Windows.Forms.Label
    Friend WithEvents _LabelTitle4 As System.Windows.Forms.Label
    Friend WithEvents _LabelTitle3 As System.Windows.Forms.Label
    Friend WithEvents _LabelTitle2 As System.Windows.Forms.Label
    Friend WithEvents _LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents _PanelHeader As System.Windows.Forms.Panel
    Friend WithEvents _ButtonOk As System.Windows.Forms.Button
End Class
