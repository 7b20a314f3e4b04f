Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Password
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Password))
        Me._ButtonContinue = New System.Windows.Forms.Button
        Me._ButtonCancel = New System.Windows.Forms.Button
        Me._LabelPassword = New System.Windows.Forms.Label
        Me._TextPassword = New System.Windows.Forms.TextBox
        Me._LabelPasswordCase = New System.Windows.Forms.Label
        Me._LabelInstruction = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        '_ButtonContinue
        '
        Me._ButtonContinue.DialogResult = System.Windows.Forms.DialogResult.None
        resources.ApplyResources(Me._ButtonContinue, "_ButtonContinue")
        Me._ButtonContinue.Name = "_ButtonContinue"
        Me._ButtonContinue.UseVisualStyleBackColor = True
        '
        '_ButtonCancel
        '
        Me._ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me._ButtonCancel, "_ButtonCancel")
        Me._ButtonCancel.Name = "_ButtonCancel"
        Me._ButtonCancel.UseVisualStyleBackColor = True
        '
        '_LabelPassword
        '
        resources.ApplyResources(Me._LabelPassword, "_LabelPassword")
        Me._LabelPassword.Name = "_LabelPassword"
        '
        '_TextPassword
        '
        resources.ApplyResources(Me._TextPassword, "_TextPassword")
        Me._TextPassword.Name = "_TextPassword"
        Me._TextPassword.UseSystemPasswordChar = True
        '
        '_LabelPasswordCase
        '
        resources.ApplyResources(Me._LabelPasswordCase, "_LabelPasswordCase")
        Me._LabelPasswordCase.Name = "_LabelPasswordCase"
        '
        '_LabelInstruction
        '
        resources.ApplyResources(Me._LabelInstruction, "_LabelInstruction")
        Me._LabelInstruction.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me._LabelInstruction.Name = "_LabelInstruction"
        '
        'Password
        '
        Me.AcceptButton = Me._ButtonContinue
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me._ButtonCancel
        Me.Controls.Add(Me._LabelInstruction)
        Me.Controls.Add(Me._LabelPasswordCase)
        Me.Controls.Add(Me._LabelPassword)
        Me.Controls.Add(Me._TextPassword)
        Me.Controls.Add(Me._ButtonCancel)
        Me.Controls.Add(Me._ButtonContinue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Password"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _ButtonContinue As System.Windows.Forms.Button
    Friend WithEvents _ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents _LabelPassword As System.Windows.Forms.Label
    Friend WithEvents _TextPassword As System.Windows.Forms.TextBox
    Friend WithEvents _LabelPasswordCase As System.Windows.Forms.Label
    Friend WithEvents _LabelInstruction As System.Windows.Forms.Label
End Class
End Namespace
