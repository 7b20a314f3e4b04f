Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        _Disposing = disposing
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me._PanelPackages = New Jalmetro.Builder.BufferedPanel()
        Me._ButtonRestore = New System.Windows.Forms.Button()
        Me._ButtonRemove = New System.Windows.Forms.Button()
        Me._ButtonCopy = New System.Windows.Forms.Button()
        Me._PanelProgress = New Jalmetro.Builder.BufferedPanel()
        Me._ProgressLoading = New System.Windows.Forms.ProgressBar()
        Me._ButtonApply = New System.Windows.Forms.Button()
        Me._ButtonOpen = New System.Windows.Forms.Button()
        Me._LabelPackagesTitle = New System.Windows.Forms.Label()
        Me._ListPackages = New Jalmetro.Builder.BufferedListbox()
        Me._PanelHeader = New Jalmetro.Builder.BufferedPanel()
        Me._PanelLeftbar = New Jalmetro.Builder.BufferedPanel()
        Me._PanelPackages.SuspendLayout()
        Me._PanelProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        '_PanelPackages
        '
        Me._PanelPackages.BackColor = System.Drawing.Color.White
        Me._PanelPackages.Controls.Add(Me._ButtonRestore)
        Me._PanelPackages.Controls.Add(Me._ButtonRemove)
        Me._PanelPackages.Controls.Add(Me._ButtonCopy)
        Me._PanelPackages.Controls.Add(Me._PanelProgress)
        Me._PanelPackages.Controls.Add(Me._ButtonApply)
        Me._PanelPackages.Controls.Add(Me._ButtonOpen)
        Me._PanelPackages.Controls.Add(Me._LabelPackagesTitle)
        Me._PanelPackages.Controls.Add(Me._ListPackages)
        resources.ApplyResources(Me._PanelPackages, "_PanelPackages")
        Me._PanelPackages.Name = "_PanelPackages"
        '
        '_ButtonRestore
        '
        resources.ApplyResources(Me._ButtonRestore, "_ButtonRestore")
        Me._ButtonRestore.Name = "_ButtonRestore"
        Me._ButtonRestore.UseVisualStyleBackColor = True
        '
        '_ButtonRemove
        '
        resources.ApplyResources(Me._ButtonRemove, "_ButtonRemove")
        Me._ButtonRemove.Name = "_ButtonRemove"
        Me._ButtonRemove.UseVisualStyleBackColor = True
        '
        '_ButtonCopy
        '
        resources.ApplyResources(Me._ButtonCopy, "_ButtonCopy")
        Me._ButtonCopy.Name = "_ButtonCopy"
        Me._ButtonCopy.UseVisualStyleBackColor = True
        '
        '_PanelProgress
        '
        Me._PanelProgress.Controls.Add(Me._ProgressLoading)
        resources.ApplyResources(Me._PanelProgress, "_PanelProgress")
        Me._PanelProgress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(44, Byte), Integer))
        Me._PanelProgress.Name = "_PanelProgress"
        '
        '_ProgressLoading
        '
        resources.ApplyResources(Me._ProgressLoading, "_ProgressLoading")
        Me._ProgressLoading.Name = "_ProgressLoading"
        '
        '_ButtonApply
        '
        resources.ApplyResources(Me._ButtonApply, "_ButtonApply")
        Me._ButtonApply.Name = "_ButtonApply"
        Me._ButtonApply.UseVisualStyleBackColor = True
        '
        '_ButtonOpen
        '
        resources.ApplyResources(Me._ButtonOpen, "_ButtonOpen")
        Me._ButtonOpen.Name = "_ButtonOpen"
        Me._ButtonOpen.UseVisualStyleBackColor = True
        '
        '_LabelPackagesTitle
        '
        resources.ApplyResources(Me._LabelPackagesTitle, "_LabelPackagesTitle")
        Me._LabelPackagesTitle.BackColor = System.Drawing.Color.Transparent
        Me._LabelPackagesTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(154, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(44, Byte), Integer))
        Me._LabelPackagesTitle.Name = "_LabelPackagesTitle"
        '
        '_ListPackages
        '
        Me._ListPackages.AllowDrop = True
        Me._ListPackages.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        resources.ApplyResources(Me._ListPackages, "_ListPackages")
        Me._ListPackages.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ListPackages.FormattingEnabled = True
        Me._ListPackages.Name = "_ListPackages"
        Me._ListPackages.TooltipText = ""
        '
        '_PanelHeader
        '
        resources.ApplyResources(Me._PanelHeader, "_PanelHeader")
        Me._PanelHeader.Name = "_PanelHeader"
        '
        '_PanelLeftbar
        '
        resources.ApplyResources(Me._PanelLeftbar, "_PanelLeftbar")
        Me._PanelLeftbar.Name = "_PanelLeftbar"
        '
        'Main
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me._PanelPackages)
        Me.Controls.Add(Me._PanelHeader)
        Me.Controls.Add(Me._PanelLeftbar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Main"
        Me._PanelPackages.ResumeLayout(False)
        Me._PanelPackages.PerformLayout()
        Me._PanelProgress.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _PanelLeftbar As Jalmetro.Builder.BufferedPanel
    Friend WithEvents _PanelHeader As Jalmetro.Builder.BufferedPanel
    Friend WithEvents _PanelPackages As Jalmetro.Builder.BufferedPanel
    Friend WithEvents _ListPackages As Jalmetro.Builder.BufferedListbox
    Friend WithEvents _LabelPackagesTitle As System.Windows.Forms.Label
    Friend WithEvents _ButtonOpen As System.Windows.Forms.Button
    Friend WithEvents _ButtonApply As System.Windows.Forms.Button
    Friend WithEvents _PanelProgress As Jalmetro.Builder.BufferedPanel
    Friend WithEvents _ButtonCopy As System.Windows.Forms.Button
    Friend WithEvents _ButtonRemove As System.Windows.Forms.Button
    Friend WithEvents _ProgressLoading As System.Windows.Forms.ProgressBar
    Friend WithEvents _ButtonRestore As System.Windows.Forms.Button
    Private WithEvents _ListItemTooltip As System.Windows.Forms.ToolTip
End Class
End Namespace
