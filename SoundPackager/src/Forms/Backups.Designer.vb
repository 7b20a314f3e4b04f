Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Backups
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Backups))
        Me._ButtonRevert = New System.Windows.Forms.Button
        Me._ButtonCancel = New System.Windows.Forms.Button
        Me._LabelInstruction = New System.Windows.Forms.Label
        Me._LabelList = New System.Windows.Forms.Label
        Me._ListBackups = New System.Windows.Forms.ListView
        Me._ColumnName = New System.Windows.Forms.ColumnHeader
        Me._ColumnDate = New System.Windows.Forms.ColumnHeader
        Me._ButtonRemove = New System.Windows.Forms.Button
        Me._ButtonRemoveAll = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        '_ButtonRevert
        '
        resources.ApplyResources(Me._ButtonRevert, "_ButtonRevert")
        Me._ButtonRevert.Name = "_ButtonRevert"
        Me._ButtonRevert.UseVisualStyleBackColor = True
        '
        '_ButtonCancel
        '
        resources.ApplyResources(Me._ButtonCancel, "_ButtonCancel")
        Me._ButtonCancel.Name = "_ButtonCancel"
        Me._ButtonCancel.UseVisualStyleBackColor = True
        '
        '_LabelInstruction
        '
        resources.ApplyResources(Me._LabelInstruction, "_LabelInstruction")
        Me._LabelInstruction.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me._LabelInstruction.Name = "_LabelInstruction"
        '
        '_LabelList
        '
        resources.ApplyResources(Me._LabelList, "_LabelList")
        Me._LabelList.Name = "_LabelList"
        '
        '_ListBackups
        '
        Me._ListBackups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._ColumnName, Me._ColumnDate})
        Me._ListBackups.FullRowSelect = True
        resources.ApplyResources(Me._ListBackups, "_ListBackups")
        Me._ListBackups.MultiSelect = False
        Me._ListBackups.Name = "_ListBackups"
        Me._ListBackups.UseCompatibleStateImageBehavior = False
        Me._ListBackups.View = System.Windows.Forms.View.Details
        '
        '_ColumnName
        '
        resources.ApplyResources(Me._ColumnName, "_ColumnName")
        '
        '_ColumnDate
        '
        resources.ApplyResources(Me._ColumnDate, "_ColumnDate")
        '
        '_ButtonRemove
        '
        resources.ApplyResources(Me._ButtonRemove, "_ButtonRemove")
        Me._ButtonRemove.Name = "_ButtonRemove"
        Me._ButtonRemove.UseVisualStyleBackColor = True
        '
        '_ButtonRemoveAll
        '
        resources.ApplyResources(Me._ButtonRemoveAll, "_ButtonRemoveAll")
        Me._ButtonRemoveAll.Name = "_ButtonRemoveAll"
        Me._ButtonRemoveAll.UseVisualStyleBackColor = True
        '
        'Backups
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me._ButtonRemoveAll)
        Me.Controls.Add(Me._ButtonRemove)
        Me.Controls.Add(Me._ListBackups)
        Me.Controls.Add(Me._LabelInstruction)
        Me.Controls.Add(Me._LabelList)
        Me.Controls.Add(Me._ButtonCancel)
        Me.Controls.Add(Me._ButtonRevert)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Backups"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _ButtonRevert As System.Windows.Forms.Button
    Friend WithEvents _ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents _LabelInstruction As System.Windows.Forms.Label
    Friend WithEvents _LabelList As System.Windows.Forms.Label
    Friend WithEvents _ListBackups As System.Windows.Forms.ListView
    Friend WithEvents _ColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents _ColumnDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents _ButtonRemove As System.Windows.Forms.Button
    Friend WithEvents _ButtonRemoveAll As System.Windows.Forms.Button
End Class
End Namespace
