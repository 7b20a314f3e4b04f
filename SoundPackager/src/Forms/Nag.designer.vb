Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Nag
    Inherits Jalmetro.Builder.BufferedForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Nag))
        Me._ButtonContinue = New System.Windows.Forms.Button()
        Me._ButtonActivate = New System.Windows.Forms.Button()
        Me._ButtonPurchase = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_ButtonContinue
        '
        resources.ApplyResources(Me._ButtonContinue, "_ButtonContinue")
        Me._ButtonContinue.Name = "_ButtonContinue"
        Me._ButtonContinue.UseVisualStyleBackColor = True
        '
        '_ButtonActivate
        '
        resources.ApplyResources(Me._ButtonActivate, "_ButtonActivate")
        Me._ButtonActivate.Name = "_ButtonActivate"
        Me._ButtonActivate.UseVisualStyleBackColor = True
        '
        '_ButtonPurchase
        '
        resources.ApplyResources(Me._ButtonPurchase, "_ButtonPurchase")
        Me._ButtonPurchase.Name = "_ButtonPurchase"
        Me._ButtonPurchase.UseVisualStyleBackColor = True
        '
        'Nag
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me._ButtonPurchase)
        Me.Controls.Add(Me._ButtonActivate)
        Me.Controls.Add(Me._ButtonContinue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Nag"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _ButtonContinue As System.Windows.Forms.Button
    Friend WithEvents _ButtonActivate As System.Windows.Forms.Button
    Friend WithEvents _ButtonPurchase As System.Windows.Forms.Button
End Class
End Namespace
