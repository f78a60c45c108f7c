<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMgrSuppressed
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgMgrSuppressed))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnSuppress = New System.Windows.Forms.Button()
        Me.btnUnSuppress = New System.Windows.Forms.Button()
        Me.ToggleSelect = New System.Windows.Forms.CheckBox()
        Me.TreeSuppressed = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.StatusStrip.SuspendLayout()
        CType(Me.TreeSuppressed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageListTree
        '
        Me.ImageListTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListTree, "ImageListTree")
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip.Name = "StatusStrip"
        Me.ToolTip.SetToolTip(Me.StatusStrip, resources.GetString("StatusStrip.ToolTip"))
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'btnSuppress
        '
        resources.ApplyResources(Me.btnSuppress, "btnSuppress")
        Me.btnSuppress.FlatAppearance.BorderSize = 0
        Me.btnSuppress.Image = Global.LorraRia.My.Resources.Resources.Supp
        Me.btnSuppress.Name = "btnSuppress"
        Me.ToolTip.SetToolTip(Me.btnSuppress, resources.GetString("btnSuppress.ToolTip"))
        Me.btnSuppress.UseVisualStyleBackColor = True
        '
        'btnUnSuppress
        '
        resources.ApplyResources(Me.btnUnSuppress, "btnUnSuppress")
        Me.btnUnSuppress.FlatAppearance.BorderSize = 0
        Me.btnUnSuppress.Image = Global.LorraRia.My.Resources.Resources.UnSupp
        Me.btnUnSuppress.Name = "btnUnSuppress"
        Me.ToolTip.SetToolTip(Me.btnUnSuppress, resources.GetString("btnUnSuppress.ToolTip"))
        Me.btnUnSuppress.UseVisualStyleBackColor = True
        '
        'ToggleSelect
        '
        resources.ApplyResources(Me.ToggleSelect, "ToggleSelect")
        Me.ToggleSelect.FlatAppearance.BorderSize = 0
        Me.ToggleSelect.FlatAppearance.CheckedBackColor = System.Drawing.Color.LightGray
        Me.ToggleSelect.Image = Global.LorraRia.My.Resources.Resources.Selecy
        Me.ToggleSelect.Name = "ToggleSelect"
        Me.ToolTip.SetToolTip(Me.ToggleSelect, resources.GetString("ToggleSelect.ToolTip"))
        Me.ToggleSelect.UseVisualStyleBackColor = True
        '
        'TreeSuppressed
        '
        resources.ApplyResources(Me.TreeSuppressed, "TreeSuppressed")
        Me.TreeSuppressed.AllowDrop = True
        Appearance1.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        resources.ApplyResources(Appearance1, "Appearance1")
        Me.TreeSuppressed.Appearance = Appearance1
        Me.TreeSuppressed.HideSelection = False
        Me.TreeSuppressed.ImageList = Me.ImageListTree
        Me.TreeSuppressed.Name = "TreeSuppressed"
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Extended
        Me.TreeSuppressed.Override = Override1
        Me.ToolTip.SetToolTip(Me.TreeSuppressed, resources.GetString("TreeSuppressed.ToolTip"))
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.Image = Global.LorraRia.My.Resources.Resources.DeleteSupp
        Me.btnDelete.Name = "btnDelete"
        Me.ToolTip.SetToolTip(Me.btnDelete, resources.GetString("btnDelete.ToolTip"))
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'dlgMgrSuppressed
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.TreeSuppressed)
        Me.Controls.Add(Me.ToggleSelect)
        Me.Controls.Add(Me.btnSuppress)
        Me.Controls.Add(Me.btnUnSuppress)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgMgrSuppressed"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        CType(Me.TreeSuppressed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnSuppress As System.Windows.Forms.Button
    Friend WithEvents btnUnSuppress As System.Windows.Forms.Button
    Friend WithEvents ToggleSelect As System.Windows.Forms.CheckBox
    Friend WithEvents TreeSuppressed As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnDelete As System.Windows.Forms.Button
End Class
