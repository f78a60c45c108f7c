<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgVisibilityList
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer
    Friend WithEvents LVStatusVisibility As System.Windows.Forms.ListView
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents btnDeleteStatus As System.Windows.Forms.Button
    Friend WithEvents BtnDeleteAll As System.Windows.Forms.Button
    Friend WithEvents BtnHideSel As System.Windows.Forms.Button
    Friend WithEvents btnShowSel As System.Windows.Forms.Button
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents btnSaveNewState As System.Windows.Forms.Button
    Friend WithEvents btnSaveState As System.Windows.Forms.Button
    Friend WithEvents btnCurrentState As System.Windows.Forms.Button

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgVisibilityList))
        Me.LVStatusVisibility = New System.Windows.Forms.ListView()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnDeleteStatus = New System.Windows.Forms.Button()
        Me.BtnDeleteAll = New System.Windows.Forms.Button()
        Me.BtnHideSel = New System.Windows.Forms.Button()
        Me.btnShowSel = New System.Windows.Forms.Button()
        Me.btnSaveNewState = New System.Windows.Forms.Button()
        Me.btnSaveState = New System.Windows.Forms.Button()
        Me.btnCurrentState = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToggleRestoreCamera = New System.Windows.Forms.CheckBox()
        Me.BtnHideUnselected = New System.Windows.Forms.Button()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'LVStatusVisibility
        '
        resources.ApplyResources(Me.LVStatusVisibility, "LVStatusVisibility")
        Me.LVStatusVisibility.HideSelection = False
        Me.LVStatusVisibility.LabelEdit = True
        Me.LVStatusVisibility.MultiSelect = False
        Me.LVStatusVisibility.Name = "LVStatusVisibility"
        Me.LVStatusVisibility.ShowGroups = False
        Me.LVStatusVisibility.SmallImageList = Me.ImageList
        Me.LVStatusVisibility.UseCompatibleStateImageBehavior = False
        Me.LVStatusVisibility.View = System.Windows.Forms.View.Details
        '
        'ImageList
        '
        Me.ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageList, "ImageList")
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLabel})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'tsLabel
        '
        Me.tsLabel.Name = "tsLabel"
        resources.ApplyResources(Me.tsLabel, "tsLabel")
        '
        'btnDeleteStatus
        '
        resources.ApplyResources(Me.btnDeleteStatus, "btnDeleteStatus")
        Me.btnDeleteStatus.Image = My.Resources.Resources.DeleteState
        Me.btnDeleteStatus.Name = "btnDeleteStatus"
        Me.ToolTip.SetToolTip(Me.btnDeleteStatus, resources.GetString("btnDeleteStatus.ToolTip"))
        Me.btnDeleteStatus.UseVisualStyleBackColor = True
        '
        'BtnDeleteAll
        '
        Me.BtnDeleteAll.Image = My.Resources.Resources.DeleteAllState
        resources.ApplyResources(Me.BtnDeleteAll, "BtnDeleteAll")
        Me.BtnDeleteAll.Name = "BtnDeleteAll"
        Me.ToolTip.SetToolTip(Me.BtnDeleteAll, resources.GetString("BtnDeleteAll.ToolTip"))
        Me.BtnDeleteAll.UseVisualStyleBackColor = True
        '
        'BtnHideSel
        '
        resources.ApplyResources(Me.BtnHideSel, "BtnHideSel")
        Me.BtnHideSel.Image = My.Resources.Resources.HideSel
        Me.BtnHideSel.Name = "BtnHideSel"
        Me.ToolTip.SetToolTip(Me.BtnHideSel, resources.GetString("BtnHideSel.ToolTip"))
        Me.BtnHideSel.UseVisualStyleBackColor = True
        '
        'btnShowSel
        '
        resources.ApplyResources(Me.btnShowSel, "btnShowSel")
        Me.btnShowSel.Image = My.Resources.Resources.Show
        Me.btnShowSel.Name = "btnShowSel"
        Me.ToolTip.SetToolTip(Me.btnShowSel, resources.GetString("btnShowSel.ToolTip"))
        Me.btnShowSel.UseVisualStyleBackColor = True
        '
        'btnSaveNewState
        '
        Me.btnSaveNewState.Image = My.Resources.Resources.SaveVisibility
        resources.ApplyResources(Me.btnSaveNewState, "btnSaveNewState")
        Me.btnSaveNewState.Name = "btnSaveNewState"
        Me.ToolTip.SetToolTip(Me.btnSaveNewState, resources.GetString("btnSaveNewState.ToolTip"))
        Me.btnSaveNewState.UseVisualStyleBackColor = True
        '
        'btnSaveState
        '
        Me.btnSaveState.Image = My.Resources.Resources.UpdateVisibiity
        resources.ApplyResources(Me.btnSaveState, "btnSaveState")
        Me.btnSaveState.Name = "btnSaveState"
        Me.ToolTip.SetToolTip(Me.btnSaveState, resources.GetString("btnSaveState.ToolTip"))
        Me.btnSaveState.UseVisualStyleBackColor = True
        '
        'btnCurrentState
        '
        resources.ApplyResources(Me.btnCurrentState, "btnCurrentState")
        Me.btnCurrentState.Name = "btnCurrentState"
        Me.ToolTip.SetToolTip(Me.btnCurrentState, resources.GetString("btnCurrentState.ToolTip"))
        Me.btnCurrentState.UseVisualStyleBackColor = True
        '
        'ToggleRestoreCamera
        '
        resources.ApplyResources(Me.ToggleRestoreCamera, "ToggleRestoreCamera")
        Me.ToggleRestoreCamera.Name = "ToggleRestoreCamera"
        Me.ToggleRestoreCamera.UseVisualStyleBackColor = True
        '
        'BtnHideUnselected
        '
        resources.ApplyResources(Me.BtnHideUnselected, "BtnHideUnselected")
        Me.BtnHideUnselected.Image = My.Resources.Resources.Hide
        Me.BtnHideUnselected.Name = "BtnHideUnselected"
        Me.ToolTip.SetToolTip(Me.BtnHideUnselected, resources.GetString("BtnHideUnselected.ToolTip"))
        Me.BtnHideUnselected.UseVisualStyleBackColor = True
        '
        'dlgVisibilityList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BtnHideUnselected)
        Me.Controls.Add(Me.ToggleRestoreCamera)
        Me.Controls.Add(Me.btnCurrentState)
        Me.Controls.Add(Me.btnSaveState)
        Me.Controls.Add(Me.btnSaveNewState)
        Me.Controls.Add(Me.btnShowSel)
        Me.Controls.Add(Me.BtnHideSel)
        Me.Controls.Add(Me.BtnDeleteAll)
        Me.Controls.Add(Me.btnDeleteStatus)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.LVStatusVisibility)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgVisibilityList"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents tsLabel As ToolStripStatusLabel
    Friend WithEvents ToggleRestoreCamera As CheckBox
    Friend WithEvents BtnHideUnselected As System.Windows.Forms.Button
End Class
