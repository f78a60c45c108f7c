<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgTransparencyList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgTransparencyList))
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToggleRestoreCamera = New System.Windows.Forms.CheckBox()
        Me.LVStatusVisibility = New System.Windows.Forms.ListView()
        Me.btnSaveState = New System.Windows.Forms.Button()
        Me.btnSaveNewState = New System.Windows.Forms.Button()
        Me.btnSetSolid = New System.Windows.Forms.Button()
        Me.btnSetTransparent = New System.Windows.Forms.Button()
        Me.BtnDeleteAll = New System.Windows.Forms.Button()
        Me.btnDeleteStatus = New System.Windows.Forms.Button()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLabel})
        Me.StatusStrip.Name = "StatusStrip"
        Me.ToolTip.SetToolTip(Me.StatusStrip, resources.GetString("StatusStrip.ToolTip"))
        '
        'tsLabel
        '
        resources.ApplyResources(Me.tsLabel, "tsLabel")
        Me.tsLabel.Name = "tsLabel"
        '
        'ToggleRestoreCamera
        '
        resources.ApplyResources(Me.ToggleRestoreCamera, "ToggleRestoreCamera")
        Me.ToggleRestoreCamera.Name = "ToggleRestoreCamera"
        Me.ToolTip.SetToolTip(Me.ToggleRestoreCamera, resources.GetString("ToggleRestoreCamera.ToolTip"))
        Me.ToggleRestoreCamera.UseVisualStyleBackColor = True
        '
        'LVStatusVisibility
        '
        resources.ApplyResources(Me.LVStatusVisibility, "LVStatusVisibility")
        Me.LVStatusVisibility.HideSelection = False
        Me.LVStatusVisibility.LabelEdit = True
        Me.LVStatusVisibility.MultiSelect = False
        Me.LVStatusVisibility.Name = "LVStatusVisibility"
        Me.LVStatusVisibility.ShowGroups = False
        Me.ToolTip.SetToolTip(Me.LVStatusVisibility, resources.GetString("LVStatusVisibility.ToolTip"))
        Me.LVStatusVisibility.UseCompatibleStateImageBehavior = False
        Me.LVStatusVisibility.View = System.Windows.Forms.View.Details
        '
        'btnSaveState
        '
        resources.ApplyResources(Me.btnSaveState, "btnSaveState")
        Me.btnSaveState.Image = My.Resources.UpdateVisibiity
        Me.btnSaveState.Name = "btnSaveState"
        Me.ToolTip.SetToolTip(Me.btnSaveState, resources.GetString("btnSaveState.ToolTip"))
        Me.btnSaveState.UseVisualStyleBackColor = True
        '
        'btnSaveNewState
        '
        resources.ApplyResources(Me.btnSaveNewState, "btnSaveNewState")
        Me.btnSaveNewState.Image = My.Resources.SaveVisibility
        Me.btnSaveNewState.Name = "btnSaveNewState"
        Me.ToolTip.SetToolTip(Me.btnSaveNewState, resources.GetString("btnSaveNewState.ToolTip"))
        Me.btnSaveNewState.UseVisualStyleBackColor = True
        '
        'btnSetSolid
        '
        resources.ApplyResources(Me.btnSetSolid, "btnSetSolid")
        Me.btnSetSolid.Image = My.Resources.Show
        Me.btnSetSolid.Name = "btnSetSolid"
        Me.ToolTip.SetToolTip(Me.btnSetSolid, resources.GetString("btnSetSolid.ToolTip"))
        Me.btnSetSolid.UseVisualStyleBackColor = True
        '
        'btnSetTransparent
        '
        resources.ApplyResources(Me.btnSetTransparent, "btnSetTransparent")
        Me.btnSetTransparent.Image = My.Resources.HideSel
        Me.btnSetTransparent.Name = "btnSetTransparent"
        Me.ToolTip.SetToolTip(Me.btnSetTransparent, resources.GetString("btnSetTransparent.ToolTip"))
        Me.btnSetTransparent.UseVisualStyleBackColor = True
        '
        'BtnDeleteAll
        '
        resources.ApplyResources(Me.BtnDeleteAll, "BtnDeleteAll")
        Me.BtnDeleteAll.Image = My.Resources.DeleteAllState
        Me.BtnDeleteAll.Name = "BtnDeleteAll"
        Me.ToolTip.SetToolTip(Me.BtnDeleteAll, resources.GetString("BtnDeleteAll.ToolTip"))
        Me.BtnDeleteAll.UseVisualStyleBackColor = True
        '
        'btnDeleteStatus
        '
        resources.ApplyResources(Me.btnDeleteStatus, "btnDeleteStatus")
        Me.btnDeleteStatus.Image = My.Resources.DeleteState
        Me.btnDeleteStatus.Name = "btnDeleteStatus"
        Me.ToolTip.SetToolTip(Me.btnDeleteStatus, resources.GetString("btnDeleteStatus.ToolTip"))
        Me.btnDeleteStatus.UseVisualStyleBackColor = True
        '
        'ImageList
        '
        Me.ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageList, "ImageList")
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'dlgTransparencyList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnSaveState)
        Me.Controls.Add(Me.btnSaveNewState)
        Me.Controls.Add(Me.btnSetSolid)
        Me.Controls.Add(Me.btnSetTransparent)
        Me.Controls.Add(Me.BtnDeleteAll)
        Me.Controls.Add(Me.btnDeleteStatus)
        Me.Controls.Add(Me.ToggleRestoreCamera)
        Me.Controls.Add(Me.LVStatusVisibility)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgTransparencyList"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents tsLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToggleRestoreCamera As System.Windows.Forms.CheckBox
    Friend WithEvents LVStatusVisibility As System.Windows.Forms.ListView
    Friend WithEvents btnSaveState As System.Windows.Forms.Button
    Friend WithEvents btnSaveNewState As System.Windows.Forms.Button
    Friend WithEvents btnSetSolid As System.Windows.Forms.Button
    Friend WithEvents btnSetTransparent As System.Windows.Forms.Button
    Friend WithEvents BtnDeleteAll As System.Windows.Forms.Button
    Friend WithEvents btnDeleteStatus As System.Windows.Forms.Button
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
