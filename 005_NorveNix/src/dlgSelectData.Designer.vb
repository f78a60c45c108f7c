<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectData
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Puö essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectData))
        Dim DropDownEditorButton1 As Infragistics.Win.UltraWinEditors.DropDownEditorButton = New Infragistics.Win.UltraWinEditors.DropDownEditorButton()
        Me.TreeMaterial = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.ComboCode = New System.Windows.Forms.ComboBox()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.ultraGridData = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.ToggleAuthored = New System.Windows.Forms.CheckBox()
        Me.TabData = New System.Windows.Forms.TabControl()
        ' The tab pages set an ImageKey; Mono looks the key up in the tab control's image list, which must exist.
        Me.TabData.ImageList = New System.Windows.Forms.ImageList()
        Me.TabPageBOM = New System.Windows.Forms.TabPage()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.ComboPartName = New System.Windows.Forms.ComboBox()
        Me.txtDescr = New System.Windows.Forms.TextBox()
        Me.txtPN = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblPN = New System.Windows.Forms.Label()
        Me.ComboPNMode = New System.Windows.Forms.ComboBox()
        Me.ToggleBOM = New System.Windows.Forms.CheckBox()
        Me.TabPageCustom = New System.Windows.Forms.TabPage()
        Me.GridCustom = New System.Windows.Forms.DataGridView()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ImageListMaterial = New System.Windows.Forms.ImageList(Me.components)
        Me.txtMaterial = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.GridParams = New System.Windows.Forms.DataGridView()
        Me.ToggleGridData = New System.Windows.Forms.CheckBox()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.TimerUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.ComboParamOption = New System.Windows.Forms.ComboBox()
        Me.btnUpdateByExcel = New System.Windows.Forms.Button()
        Me.btnOpenExcel = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.TreeMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ultraGridData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        CType(Me.txtMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TreeMaterial
        '
        resources.ApplyResources(Me.TreeMaterial, "TreeMaterial")
        Me.TreeMaterial.BorderStyle = CType(13, Infragistics.Win.UIElementBorderStyle)
        Me.TreeMaterial.Name = "TreeMaterial"
        Me.ToolTip.SetToolTip(Me.TreeMaterial, My.Resources.Resources.MSG_RECORDNOTFOUND)
        Me.TreeMaterial.ViewStyle = CType(4, Infragistics.Win.UltraWinTree.ViewStyle)
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToolTip.SetToolTip(Me.ToggleTriBall, resources.GetString("ToggleTriBall.ToolTip"))
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'btnTriBall
        '
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        Me.btnTriBall.Image = My.Resources.Resources.TriBall
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnTriBall, resources.GetString("btnTriBall.ToolTip"))
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = My.Resources.Resources.Apply
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnApply, resources.GetString("btnApply.ToolTip"))
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'ComboCode
        '
        resources.ApplyResources(Me.ComboCode, "ComboCode")
        Me.ComboCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCode.DropDownWidth = 250
        Me.ComboCode.FormattingEnabled = True
        Me.ComboCode.Name = "ComboCode"
        Me.ToolTip.SetToolTip(Me.ComboCode, resources.GetString("ComboCode.ToolTip"))
        '
        'lblCode
        '
        resources.ApplyResources(Me.lblCode, "lblCode")
        Me.lblCode.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.lblCode.Name = "lblCode"
        Me.ToolTip.SetToolTip(Me.lblCode, resources.GetString("lblCode.ToolTip"))
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.Image = My.Resources.Resources.Conferma
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOK, resources.GetString("btnOK.ToolTip"))
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.Resources.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = My.Resources.Resources.info
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnInfo, resources.GetString("btnInfo.ToolTip"))
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'ultraGridData
        '
        resources.ApplyResources(Me.ultraGridData, "ultraGridData")
        Me.ultraGridData.Name = "ultraGridData"
        Me.ToolTip.SetToolTip(Me.ultraGridData, resources.GetString("ultraGridData.ToolTip"))
        '
        'PicPreview
        '
        resources.ApplyResources(Me.PicPreview, "PicPreview")
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.TabStop = False
        Me.ToolTip.SetToolTip(Me.PicPreview, resources.GetString("PicPreview.ToolTip"))
        '
        'ToggleAuthored
        '
        resources.ApplyResources(Me.ToggleAuthored, "ToggleAuthored")
        Me.ToggleAuthored.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthored.Checked = True
        Me.ToggleAuthored.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleAuthored.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.ToggleAuthored.Name = "ToggleAuthored"
        Me.ToolTip.SetToolTip(Me.ToggleAuthored, resources.GetString("ToggleAuthored.ToolTip"))
        Me.ToggleAuthored.UseVisualStyleBackColor = False
        '
        'TabData
        '
        resources.ApplyResources(Me.TabData, "TabData")
        Me.TabData.Controls.Add(Me.TabPageBOM)
        Me.TabData.Controls.Add(Me.TabPageCustom)
        Me.TabData.Name = "TabData"
        Me.TabData.SelectedIndex = 0
        Me.ToolTip.SetToolTip(Me.TabData, resources.GetString("TabData.ToolTip"))
        '
        'TabPageBOM
        '
        resources.ApplyResources(Me.TabPageBOM, "TabPageBOM")
        Me.TabPageBOM.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageBOM.Controls.Add(Me.Label35)
        Me.TabPageBOM.Controls.Add(Me.ComboPartName)
        Me.TabPageBOM.Controls.Add(Me.txtDescr)
        Me.TabPageBOM.Controls.Add(Me.txtPN)
        Me.TabPageBOM.Controls.Add(Me.lblDescription)
        Me.TabPageBOM.Controls.Add(Me.lblPN)
        Me.TabPageBOM.Controls.Add(Me.ComboPNMode)
        Me.TabPageBOM.Controls.Add(Me.ToggleBOM)
        Me.TabPageBOM.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.TabPageBOM.Name = "TabPageBOM"
        Me.ToolTip.SetToolTip(Me.TabPageBOM, My.Resources.Resources.MSG_RECORDNOTFOUND)
        Me.TabPageBOM.ToolTipText = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.TabPageBOM.UseVisualStyleBackColor = True
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Name = "Label35"
        Me.ToolTip.SetToolTip(Me.Label35, resources.GetString("Label35.ToolTip"))
        '
        'ComboPartName
        '
        resources.ApplyResources(Me.ComboPartName, "ComboPartName")
        Me.ComboPartName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPartName.DropDownWidth = 250
        Me.ComboPartName.FormattingEnabled = True
        Me.ComboPartName.Items.AddRange(New Object() {resources.GetString("ComboPartName.Items"), resources.GetString("ComboPartName.Items1"), resources.GetString("ComboPartName.Items2")})
        Me.ComboPartName.Name = "ComboPartName"
        Me.ToolTip.SetToolTip(Me.ComboPartName, resources.GetString("ComboPartName.ToolTip"))
        '
        'txtDescr
        '
        resources.ApplyResources(Me.txtDescr, "txtDescr")
        Me.txtDescr.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtDescr.Name = "txtDescr"
        Me.ToolTip.SetToolTip(Me.txtDescr, resources.GetString("txtDescr.ToolTip"))
        '
        'txtPN
        '
        resources.ApplyResources(Me.txtPN, "txtPN")
        Me.txtPN.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtPN.Name = "txtPN"
        Me.ToolTip.SetToolTip(Me.txtPN, resources.GetString("txtPN.ToolTip"))
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.lblDescription.Name = "lblDescription"
        Me.ToolTip.SetToolTip(Me.lblDescription, resources.GetString("lblDescription.ToolTip"))
        '
        'lblPN
        '
        resources.ApplyResources(Me.lblPN, "lblPN")
        Me.lblPN.BackColor = System.Drawing.Color.Transparent
        Me.lblPN.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.lblPN.Name = "lblPN"
        Me.ToolTip.SetToolTip(Me.lblPN, resources.GetString("lblPN.ToolTip"))
        '
        'ComboPNMode
        '
        resources.ApplyResources(Me.ComboPNMode, "ComboPNMode")
        Me.ComboPNMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNMode.DropDownWidth = 220
        Me.ComboPNMode.FormattingEnabled = True
        Me.ComboPNMode.Name = "ComboPNMode"
        Me.ToolTip.SetToolTip(Me.ComboPNMode, resources.GetString("ComboPNMode.ToolTip"))
        '
        'ToggleBOM
        '
        resources.ApplyResources(Me.ToggleBOM, "ToggleBOM")
        Me.ToggleBOM.BackColor = System.Drawing.Color.Transparent
        Me.ToggleBOM.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.ToggleBOM.Name = "ToggleBOM"
        Me.ToolTip.SetToolTip(Me.ToggleBOM, resources.GetString("ToggleBOM.ToolTip"))
        Me.ToggleBOM.UseVisualStyleBackColor = False
        '
        'TabPageCustom
        '
        resources.ApplyResources(Me.TabPageCustom, "TabPageCustom")
        Me.TabPageCustom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageCustom.Controls.Add(Me.GridCustom)
        Me.TabPageCustom.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.TabPageCustom.Name = "TabPageCustom"
        Me.ToolTip.SetToolTip(Me.TabPageCustom, My.Resources.Resources.MSG_RECORDNOTFOUND)
        Me.TabPageCustom.ToolTipText = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.TabPageCustom.UseVisualStyleBackColor = True
        '
        'GridCustom
        '
        resources.ApplyResources(Me.GridCustom, "GridCustom")
        Me.GridCustom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridCustom.Name = "GridCustom"
        Me.ToolTip.SetToolTip(Me.GridCustom, resources.GetString("GridCustom.ToolTip"))
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip.Name = "StatusStrip"
        Me.ToolTip.SetToolTip(Me.StatusStrip, My.Resources.Resources.MSG_RECORDNOTFOUND)
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        Me.StatusLabel.Text = My.Resources.Resources.MSG_RECORDNOTFOUND
        '
        'ImageListMaterial
        '
        Me.ImageListMaterial.ImageStream = CType(resources.GetObject("ImageListMaterial.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMaterial.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMaterial.Images.SetKeyName(0, "Database.ico")
        Me.ImageListMaterial.Images.SetKeyName(1, "Set1.ico")
        '
        'txtMaterial
        '
        resources.ApplyResources(Me.txtMaterial, "txtMaterial")
        resources.ApplyResources(DropDownEditorButton1, "DropDownEditorButton1")
        DropDownEditorButton1.Control = Me.TreeMaterial
        Me.txtMaterial.ButtonsRight.Add(DropDownEditorButton1)
        Me.txtMaterial.Name = "txtMaterial"
        Me.txtMaterial.ReadOnly = True
        Me.txtMaterial.TabStop = False
        Me.ToolTip.SetToolTip(Me.txtMaterial, resources.GetString("txtMaterial.ToolTip"))
        Me.txtMaterial.WordWrap = False
        '
        'lblMaterial
        '
        resources.ApplyResources(Me.lblMaterial, "lblMaterial")
        Me.lblMaterial.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.lblMaterial.Name = "lblMaterial"
        Me.ToolTip.SetToolTip(Me.lblMaterial, resources.GetString("lblMaterial.ToolTip"))
        '
        'GridParams
        '
        resources.ApplyResources(Me.GridParams, "GridParams")
        Me.GridParams.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridParams.Name = "GridParams"
        Me.ToolTip.SetToolTip(Me.GridParams, My.Resources.Resources.MSG_RECORDNOTFOUND)
        '
        'ToggleGridData
        '
        resources.ApplyResources(Me.ToggleGridData, "ToggleGridData")
        Me.ToggleGridData.FlatAppearance.BorderSize = 0
        Me.ToggleGridData.Image = My.Resources.Resources.expand_side_DX
        Me.ToggleGridData.Name = "ToggleGridData"
        Me.ToolTip.SetToolTip(Me.ToggleGridData, resources.GetString("ToggleGridData.ToolTip"))
        Me.ToggleGridData.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.FlatAppearance.BorderSize = 0
        Me.btnEdit.Image = My.Resources.Resources.Param
        Me.btnEdit.Name = "btnEdit"
        Me.ToolTip.SetToolTip(Me.btnEdit, resources.GetString("btnEdit.ToolTip"))
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'Timer
        '
        Me.Timer.Interval = 20
        '
        'TimerUpdate
        '
        Me.TimerUpdate.Interval = 150
        '
        'btnSettings
        '
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.FlatAppearance.BorderSize = 0
        Me.btnSettings.Image = My.Resources.Resources.Settings
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnSettings, resources.GetString("btnSettings.ToolTip"))
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'ComboParamOption
        '
        resources.ApplyResources(Me.ComboParamOption, "ComboParamOption")
        Me.ComboParamOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboParamOption.FormattingEnabled = True
        Me.ComboParamOption.Name = "ComboParamOption"
        Me.ToolTip.SetToolTip(Me.ComboParamOption, resources.GetString("ComboParamOption.ToolTip"))
        '
        'btnUpdateByExcel
        '
        resources.ApplyResources(Me.btnUpdateByExcel, "btnUpdateByExcel")
        Me.btnUpdateByExcel.FlatAppearance.BorderSize = 0
        Me.btnUpdateByExcel.Image = My.Resources.Resources.table_excel
        Me.btnUpdateByExcel.Name = "btnUpdateByExcel"
        Me.btnUpdateByExcel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnUpdateByExcel, resources.GetString("btnUpdateByExcel.ToolTip"))
        Me.btnUpdateByExcel.UseVisualStyleBackColor = True
        '
        'btnOpenExcel
        '
        resources.ApplyResources(Me.btnOpenExcel, "btnOpenExcel")
        Me.btnOpenExcel.FlatAppearance.BorderSize = 0
        Me.btnOpenExcel.ImageKey = My.Resources.Resources.MSG_RECORDNOTFOUND
        Me.btnOpenExcel.Name = "btnOpenExcel"
        Me.btnOpenExcel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOpenExcel, resources.GetString("btnOpenExcel.ToolTip"))
        Me.btnOpenExcel.UseVisualStyleBackColor = True
        '
        'dlgSelectData
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnUpdateByExcel)
        Me.Controls.Add(Me.ComboParamOption)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.ToggleGridData)
        Me.Controls.Add(Me.GridParams)
        Me.Controls.Add(Me.lblMaterial)
        Me.Controls.Add(Me.txtMaterial)
        Me.Controls.Add(Me.TreeMaterial)
        Me.Controls.Add(Me.PicPreview)
        Me.Controls.Add(Me.ToggleAuthored)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ultraGridData)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.ComboCode)
        Me.Controls.Add(Me.lblCode)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.btnOpenExcel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectData"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.TreeMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ultraGridData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        CType(Me.txtMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents ComboCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Private WithEvents ultraGridData As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ToggleAuthored As System.Windows.Forms.CheckBox
    Friend WithEvents TabData As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBOM As System.Windows.Forms.TabPage
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents txtPN As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPN As System.Windows.Forms.Label
    Friend WithEvents ComboPNMode As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOM As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageCustom As System.Windows.Forms.TabPage
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageListMaterial As System.Windows.Forms.ImageList
    Friend WithEvents txtMaterial As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents TreeMaterial As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents GridParams As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleGridData As System.Windows.Forms.CheckBox
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents TimerUpdate As System.Windows.Forms.Timer
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents ComboParamOption As System.Windows.Forms.ComboBox
    Friend WithEvents btnUpdateByExcel As System.Windows.Forms.Button
    Friend WithEvents btnOpenExcel As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents ComboPartName As System.Windows.Forms.ComboBox

End Class
