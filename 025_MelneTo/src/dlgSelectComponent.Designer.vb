Imports System.Windows.Forms
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinEditors


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectComponent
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectComponent))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblKey = New System.Windows.Forms.Label()
        Me.ComboKey = New System.Windows.Forms.ComboBox()
        Me.ComboSubKey1 = New System.Windows.Forms.ComboBox()
        Me.lblSubKey1 = New System.Windows.Forms.Label()
        Me.ComboType = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.ComboSubKey2 = New System.Windows.Forms.ComboBox()
        Me.lblSubKey2 = New System.Windows.Forms.Label()
        Me.ComboSubKey3 = New System.Windows.Forms.ComboBox()
        Me.lblSubKey3 = New System.Windows.Forms.Label()
        Me.ComboMaterial = New System.Windows.Forms.ComboBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.TabData = New System.Windows.Forms.TabControl()
        Me.TabPageBOM = New System.Windows.Forms.TabPage()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtDescr = New System.Windows.Forms.TextBox()
        Me.txtPN = New System.Windows.Forms.TextBox()
        Me.ComboPartName = New System.Windows.Forms.ComboBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblPN = New System.Windows.Forms.Label()
        Me.ComboPNMode = New System.Windows.Forms.ComboBox()
        Me.ToggleBOM = New System.Windows.Forms.CheckBox()
        Me.TabPageCustom = New System.Windows.Forms.TabPage()
        Me.GridCustom = New System.Windows.Forms.DataGridView()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.ToggleAuthored = New System.Windows.Forms.CheckBox()
        Me.ComboNorma = New System.Windows.Forms.ComboBox()
        Me.TogglePreview = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.GridParams = New System.Windows.Forms.DataGridView()
        Me.GridData = New System.Windows.Forms.DataGridView()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.lblUOM = New System.Windows.Forms.Label()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnSetParamsAndAttachment = New System.Windows.Forms.Button()
        Me.lblDec = New System.Windows.Forms.Label()
        Me.ComboRound = New System.Windows.Forms.ComboBox()
        Me.ToggleUseAssembly = New System.Windows.Forms.CheckBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TogglePreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.Image = My.Resources.IpMech_04
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOK, resources.GetString("btnOK.ToolTip"))
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.FlatAppearance.BorderSize = 0
        Me.btnSettings.Image = My.Resources.Settings
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnSettings, resources.GetString("btnSettings.ToolTip"))
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.StatusLabelDatFile})
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.ShowItemToolTips = True
        Me.ToolTip.SetToolTip(Me.StatusStrip, resources.GetString("StatusStrip.ToolTip"))
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'StatusLabelDatFile
        '
        resources.ApplyResources(Me.StatusLabelDatFile, "StatusLabelDatFile")
        Me.StatusLabelDatFile.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabelDatFile.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabelDatFile.Image = My.Resources.EditTable
        Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
        Me.StatusLabelDatFile.Spring = True
        '
        'lblKey
        '
        resources.ApplyResources(Me.lblKey, "lblKey")
        Me.lblKey.Name = "lblKey"
        Me.ToolTip.SetToolTip(Me.lblKey, resources.GetString("lblKey.ToolTip"))
        '
        'ComboKey
        '
        resources.ApplyResources(Me.ComboKey, "ComboKey")
        Me.ComboKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboKey.FormattingEnabled = True
        Me.ComboKey.Name = "ComboKey"
        Me.ToolTip.SetToolTip(Me.ComboKey, resources.GetString("ComboKey.ToolTip"))
        '
        'ComboSubKey1
        '
        resources.ApplyResources(Me.ComboSubKey1, "ComboSubKey1")
        Me.ComboSubKey1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSubKey1.FormattingEnabled = True
        Me.ComboSubKey1.Name = "ComboSubKey1"
        Me.ToolTip.SetToolTip(Me.ComboSubKey1, resources.GetString("ComboSubKey1.ToolTip"))
        '
        'lblSubKey1
        '
        resources.ApplyResources(Me.lblSubKey1, "lblSubKey1")
        Me.lblSubKey1.Name = "lblSubKey1"
        Me.ToolTip.SetToolTip(Me.lblSubKey1, resources.GetString("lblSubKey1.ToolTip"))
        '
        'ComboType
        '
        resources.ApplyResources(Me.ComboType, "ComboType")
        Me.ComboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboType.FormattingEnabled = True
        Me.ComboType.Name = "ComboType"
        Me.ToolTip.SetToolTip(Me.ComboType, resources.GetString("ComboType.ToolTip"))
        '
        'lblType
        '
        resources.ApplyResources(Me.lblType, "lblType")
        Me.lblType.Name = "lblType"
        Me.ToolTip.SetToolTip(Me.lblType, resources.GetString("lblType.ToolTip"))
        '
        'btnTriBall
        '
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        Me.btnTriBall.Image = My.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnTriBall, resources.GetString("btnTriBall.ToolTip"))
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = My.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnApply, resources.GetString("btnApply.ToolTip"))
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'ComboSubKey2
        '
        resources.ApplyResources(Me.ComboSubKey2, "ComboSubKey2")
        Me.ComboSubKey2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSubKey2.FormattingEnabled = True
        Me.ComboSubKey2.Name = "ComboSubKey2"
        Me.ToolTip.SetToolTip(Me.ComboSubKey2, resources.GetString("ComboSubKey2.ToolTip"))
        '
        'lblSubKey2
        '
        resources.ApplyResources(Me.lblSubKey2, "lblSubKey2")
        Me.lblSubKey2.Name = "lblSubKey2"
        Me.ToolTip.SetToolTip(Me.lblSubKey2, resources.GetString("lblSubKey2.ToolTip"))
        '
        'ComboSubKey3
        '
        resources.ApplyResources(Me.ComboSubKey3, "ComboSubKey3")
        Me.ComboSubKey3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSubKey3.FormattingEnabled = True
        Me.ComboSubKey3.Name = "ComboSubKey3"
        Me.ToolTip.SetToolTip(Me.ComboSubKey3, resources.GetString("ComboSubKey3.ToolTip"))
        '
        'lblSubKey3
        '
        resources.ApplyResources(Me.lblSubKey3, "lblSubKey3")
        Me.lblSubKey3.Name = "lblSubKey3"
        Me.ToolTip.SetToolTip(Me.lblSubKey3, resources.GetString("lblSubKey3.ToolTip"))
        '
        'ComboMaterial
        '
        resources.ApplyResources(Me.ComboMaterial, "ComboMaterial")
        Me.ComboMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterial.FormattingEnabled = True
        Me.ComboMaterial.Name = "ComboMaterial"
        Me.ToolTip.SetToolTip(Me.ComboMaterial, resources.GetString("ComboMaterial.ToolTip"))
        '
        'lblMaterial
        '
        resources.ApplyResources(Me.lblMaterial, "lblMaterial")
        Me.lblMaterial.Name = "lblMaterial"
        Me.ToolTip.SetToolTip(Me.lblMaterial, resources.GetString("lblMaterial.ToolTip"))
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
        Me.TabPageBOM.Controls.Add(Me.txtDescr)
        Me.TabPageBOM.Controls.Add(Me.txtPN)
        Me.TabPageBOM.Controls.Add(Me.ComboPartName)
        Me.TabPageBOM.Controls.Add(Me.lblDescription)
        Me.TabPageBOM.Controls.Add(Me.lblPN)
        Me.TabPageBOM.Controls.Add(Me.ComboPNMode)
        Me.TabPageBOM.Controls.Add(Me.ToggleBOM)
        Me.TabPageBOM.Name = "TabPageBOM"
        Me.ToolTip.SetToolTip(Me.TabPageBOM, resources.GetString("TabPageBOM.ToolTip"))
        Me.TabPageBOM.UseVisualStyleBackColor = True
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Name = "Label35"
        Me.ToolTip.SetToolTip(Me.Label35, resources.GetString("Label35.ToolTip"))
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
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Name = "lblDescription"
        Me.ToolTip.SetToolTip(Me.lblDescription, resources.GetString("lblDescription.ToolTip"))
        '
        'lblPN
        '
        resources.ApplyResources(Me.lblPN, "lblPN")
        Me.lblPN.BackColor = System.Drawing.Color.Transparent
        Me.lblPN.Name = "lblPN"
        Me.ToolTip.SetToolTip(Me.lblPN, resources.GetString("lblPN.ToolTip"))
        '
        'ComboPNMode
        '
        resources.ApplyResources(Me.ComboPNMode, "ComboPNMode")
        Me.ComboPNMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNMode.DropDownWidth = 180
        Me.ComboPNMode.FormattingEnabled = True
        Me.ComboPNMode.Name = "ComboPNMode"
        Me.ToolTip.SetToolTip(Me.ComboPNMode, resources.GetString("ComboPNMode.ToolTip"))
        '
        'ToggleBOM
        '
        resources.ApplyResources(Me.ToggleBOM, "ToggleBOM")
        Me.ToggleBOM.BackColor = System.Drawing.Color.Transparent
        Me.ToggleBOM.Name = "ToggleBOM"
        Me.ToolTip.SetToolTip(Me.ToggleBOM, resources.GetString("ToggleBOM.ToolTip"))
        Me.ToggleBOM.UseVisualStyleBackColor = False
        '
        'TabPageCustom
        '
        resources.ApplyResources(Me.TabPageCustom, "TabPageCustom")
        Me.TabPageCustom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageCustom.Controls.Add(Me.GridCustom)
        Me.TabPageCustom.Name = "TabPageCustom"
        Me.ToolTip.SetToolTip(Me.TabPageCustom, resources.GetString("TabPageCustom.ToolTip"))
        Me.TabPageCustom.UseVisualStyleBackColor = True
        '
        'GridCustom
        '
        resources.ApplyResources(Me.GridCustom, "GridCustom")
        Me.GridCustom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridCustom.Name = "GridCustom"
        Me.ToolTip.SetToolTip(Me.GridCustom, resources.GetString("GridCustom.ToolTip"))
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
        Me.ToggleAuthored.Name = "ToggleAuthored"
        Me.ToolTip.SetToolTip(Me.ToggleAuthored, resources.GetString("ToggleAuthored.ToolTip"))
        Me.ToggleAuthored.UseVisualStyleBackColor = False
        '
        'ComboNorma
        '
        resources.ApplyResources(Me.ComboNorma, "ComboNorma")
        Me.ComboNorma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNorma.FormattingEnabled = True
        Me.ComboNorma.Name = "ComboNorma"
        Me.ToolTip.SetToolTip(Me.ComboNorma, resources.GetString("ComboNorma.ToolTip"))
        '
        'TogglePreview
        '
        resources.ApplyResources(Me.TogglePreview, "TogglePreview")
        Me.TogglePreview.Checked = True
        Me.TogglePreview.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogglePreview.Name = "TogglePreview"
        Me.ToolTip.SetToolTip(Me.TogglePreview, resources.GetString("TogglePreview.ToolTip"))
        '
        'GridParams
        '
        resources.ApplyResources(Me.GridParams, "GridParams")
        Me.GridParams.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridParams.Name = "GridParams"
        Me.ToolTip.SetToolTip(Me.GridParams, resources.GetString("GridParams.ToolTip"))
        '
        'GridData
        '
        resources.ApplyResources(Me.GridData, "GridData")
        Me.GridData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridData.Name = "GridData"
        Me.ToolTip.SetToolTip(Me.GridData, resources.GetString("GridData.ToolTip"))
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToolTip.SetToolTip(Me.ToggleTriBall, resources.GetString("ToggleTriBall.ToolTip"))
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'lblUOM
        '
        resources.ApplyResources(Me.lblUOM, "lblUOM")
        Me.lblUOM.Name = "lblUOM"
        Me.ToolTip.SetToolTip(Me.lblUOM, resources.GetString("lblUOM.ToolTip"))
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = My.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnInfo, resources.GetString("btnInfo.ToolTip"))
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'btnSetParamsAndAttachment
        '
        resources.ApplyResources(Me.btnSetParamsAndAttachment, "btnSetParamsAndAttachment")
        Me.btnSetParamsAndAttachment.FlatAppearance.BorderSize = 0
        Me.btnSetParamsAndAttachment.Image = My.Resources.injection
        Me.btnSetParamsAndAttachment.Name = "btnSetParamsAndAttachment"
        Me.btnSetParamsAndAttachment.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnSetParamsAndAttachment, resources.GetString("btnSetParamsAndAttachment.ToolTip"))
        Me.btnSetParamsAndAttachment.UseVisualStyleBackColor = True
        '
        'lblDec
        '
        resources.ApplyResources(Me.lblDec, "lblDec")
        Me.lblDec.Name = "lblDec"
        Me.ToolTip.SetToolTip(Me.lblDec, resources.GetString("lblDec.ToolTip"))
        '
        'ComboRound
        '
        resources.ApplyResources(Me.ComboRound, "ComboRound")
        Me.ComboRound.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRound.FormattingEnabled = True
        Me.ComboRound.Items.AddRange(New Object() {resources.GetString("ComboRound.Items"), resources.GetString("ComboRound.Items1"), resources.GetString("ComboRound.Items2"), resources.GetString("ComboRound.Items3"), resources.GetString("ComboRound.Items4"), resources.GetString("ComboRound.Items5"), resources.GetString("ComboRound.Items6"), resources.GetString("ComboRound.Items7")})
        Me.ComboRound.Name = "ComboRound"
        Me.ToolTip.SetToolTip(Me.ComboRound, resources.GetString("ComboRound.ToolTip"))
        '
        'ToggleUseAssembly
        '
        resources.ApplyResources(Me.ToggleUseAssembly, "ToggleUseAssembly")
        Me.ToggleUseAssembly.BackColor = System.Drawing.Color.Transparent
        Me.ToggleUseAssembly.Name = "ToggleUseAssembly"
        Me.ToolTip.SetToolTip(Me.ToggleUseAssembly, resources.GetString("ToggleUseAssembly.ToolTip"))
        Me.ToggleUseAssembly.UseVisualStyleBackColor = False
        '
        'dlgSelectComponent
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.ToggleUseAssembly)
        Me.Controls.Add(Me.lblDec)
        Me.Controls.Add(Me.ComboRound)
        Me.Controls.Add(Me.btnSetParamsAndAttachment)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.lblUOM)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.GridData)
        Me.Controls.Add(Me.GridParams)
        Me.Controls.Add(Me.TogglePreview)
        Me.Controls.Add(Me.PicPreview)
        Me.Controls.Add(Me.ComboNorma)
        Me.Controls.Add(Me.ToggleAuthored)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.ComboMaterial)
        Me.Controls.Add(Me.lblMaterial)
        Me.Controls.Add(Me.ComboSubKey3)
        Me.Controls.Add(Me.lblSubKey3)
        Me.Controls.Add(Me.ComboSubKey2)
        Me.Controls.Add(Me.lblSubKey2)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.ComboType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.ComboSubKey1)
        Me.Controls.Add(Me.lblSubKey1)
        Me.Controls.Add(Me.ComboKey)
        Me.Controls.Add(Me.lblKey)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnSettings)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectComponent"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TogglePreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSettings As Button
    Friend WithEvents StatusStrip As StatusStrip
    Friend WithEvents StatusLabel As ToolStripStatusLabel
    Friend WithEvents lblKey As Label
    Friend WithEvents ComboKey As ComboBox
    Friend WithEvents ComboSubKey1 As ComboBox
    Friend WithEvents lblSubKey1 As Label
    Friend WithEvents ComboType As ComboBox
    Friend WithEvents lblType As Label
    Friend WithEvents btnTriBall As Button
    Friend WithEvents btnApply As Button
    Friend WithEvents ComboSubKey2 As ComboBox
    Friend WithEvents lblSubKey2 As Label
    Friend WithEvents ComboSubKey3 As ComboBox
    Friend WithEvents lblSubKey3 As Label
    Friend WithEvents ComboMaterial As ComboBox
    Friend WithEvents lblMaterial As Label
    Friend WithEvents TabData As TabControl
    Friend WithEvents TabPageBOM As TabPage
    Friend WithEvents txtDescr As TextBox
    Friend WithEvents txtPN As TextBox
    Friend WithEvents lblDescription As Label
    Friend WithEvents lblPN As Label
    Friend WithEvents ComboPNMode As ComboBox
    Friend WithEvents ToggleBOM As CheckBox
    Friend WithEvents TabPageCustom As TabPage
    Friend WithEvents PicPreview As PictureBox
    Friend WithEvents ToggleAuthored As CheckBox
    Friend WithEvents ComboNorma As ComboBox
    Friend WithEvents TogglePreview As UltraCheckEditor
    Friend WithEvents GridCustom As DataGridView
    Friend WithEvents GridParams As DataGridView
    Friend WithEvents GridData As DataGridView
    Friend WithEvents ToggleTriBall As CheckBox
    Friend WithEvents StatusLabelDatFile As ToolStripStatusLabel
    Friend WithEvents lblUOM As Label
    Friend WithEvents btnInfo As Button
    Friend WithEvents btnSetParamsAndAttachment As Button
    Friend WithEvents lblDec As Label
    Friend WithEvents ComboRound As ComboBox
    Friend WithEvents ToggleUseAssembly As CheckBox
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents Label35 As Label
    Friend WithEvents ComboPartName As ComboBox
End Class
