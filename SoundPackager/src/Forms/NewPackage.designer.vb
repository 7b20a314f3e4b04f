Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewPackage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewPackage))
        Me._ButtonAdd = New System.Windows.Forms.Button()
        Me._ButtonCancel = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me._TextNotes = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me._TextWebsite = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me._TextEmail = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me._TextVersion = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me._TextAuthor = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me._TextName = New System.Windows.Forms.TextBox()
        Me._PanelHeader = New Jalmetro.Builder.BufferedPanel()
        Me.SuspendLayout()
        '
        '_ButtonAdd
        '
        resources.ApplyResources(Me._ButtonAdd, "_ButtonAdd")
        Me._ButtonAdd.Name = "_ButtonAdd"
        Me._ButtonAdd.UseVisualStyleBackColor = True
        '
        '_ButtonCancel
        '
        resources.ApplyResources(Me._ButtonCancel, "_ButtonCancel")
        Me._ButtonCancel.Name = "_ButtonCancel"
        Me._ButtonCancel.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        '_TextNotes
        '
        resources.ApplyResources(Me._TextNotes, "_TextNotes")
        Me._TextNotes.Name = "_TextNotes"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        '_TextWebsite
        '
        resources.ApplyResources(Me._TextWebsite, "_TextWebsite")
        Me._TextWebsite.Name = "_TextWebsite"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        '_TextEmail
        '
        resources.ApplyResources(Me._TextEmail, "_TextEmail")
        Me._TextEmail.Name = "_TextEmail"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        '_TextVersion
        '
        resources.ApplyResources(Me._TextVersion, "_TextVersion")
        Me._TextVersion.Name = "_TextVersion"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        '_TextAuthor
        '
        resources.ApplyResources(Me._TextAuthor, "_TextAuthor")
        Me._TextAuthor.Name = "_TextAuthor"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        '_TextName
        '
        resources.ApplyResources(Me._TextName, "_TextName")
        Me._TextName.Name = "_TextName"
        '
        '_PanelHeader
        '
        resources.ApplyResources(Me._PanelHeader, "_PanelHeader")
        Me._PanelHeader.Name = "_PanelHeader"
        '
        'NewPackage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me._PanelHeader)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me._TextNotes)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me._TextWebsite)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me._TextEmail)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me._TextVersion)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me._TextAuthor)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me._TextName)
        Me.Controls.Add(Me._ButtonCancel)
        Me.Controls.Add(Me._ButtonAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewPackage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents _ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents _TextNotes As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents _TextWebsite As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents _TextEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents _TextVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents _TextAuthor As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents _TextName As System.Windows.Forms.TextBox
    Friend WithEvents _PanelHeader As Jalmetro.Builder.BufferedPanel
End Class
End Namespace
