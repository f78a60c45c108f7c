<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgHolderRings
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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHolderRings))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.dropBtnHRing = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainer = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupComp = New System.Windows.Forms.GroupBox()
        Me.OptHRing3 = New System.Windows.Forms.RadioButton()
        Me.OptHRing2 = New System.Windows.Forms.RadioButton()
        Me.OptHRing1 = New System.Windows.Forms.RadioButton()
        Me.ComboNorma = New System.Windows.Forms.ComboBox()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.ToggleAuto = New System.Windows.Forms.CheckBox()
        Me.ComboDiamRing = New System.Windows.Forms.ComboBox()
        Me.ComboDiamShaft = New System.Windows.Forms.ComboBox()
        Me.ComboNormative = New System.Windows.Forms.ComboBox()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.lblTorus = New System.Windows.Forms.Label()
        Me.lblDiamShaft = New System.Windows.Forms.Label()
        Me.lblNorme = New System.Windows.Forms.Label()
        Me.TabData = New System.Windows.Forms.TabControl()
        Me.TabPageBOM = New System.Windows.Forms.TabPage()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.ComboPartName = New System.Windows.Forms.ComboBox()
        Me.txtDescr = New System.Windows.Forms.TextBox()
        Me.txtBOMPrefix = New System.Windows.Forms.TextBox()
        Me.txtPN = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblPN = New System.Windows.Forms.Label()
        Me.ComboPNMode = New System.Windows.Forms.ComboBox()
        Me.ToggleBOM = New System.Windows.Forms.CheckBox()
        Me.TogglePNPrefix = New System.Windows.Forms.CheckBox()
        Me.TabPageCustom = New System.Windows.Forms.TabPage()
        Me.ComboCustomTitles = New System.Windows.Forms.ComboBox()
        Me.ComboCustomValues = New System.Windows.Forms.ComboBox()
        Me.GridCustom = New System.Windows.Forms.DataGridView()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.PanelLicExpired = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblLicExpired = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip.SuspendLayout()
        Me.GroupComp.SuspendLayout()
        Me.GroupData.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelLicExpired.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.StatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabel.Image = My.Resources.Resources.EditTable
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'StatusLabelDatFile
        '
        resources.ApplyResources(Me.StatusLabelDatFile, "StatusLabelDatFile")
        Me.StatusLabelDatFile.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusLabelDatFile.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabelDatFile.Image = My.Resources.Resources.EditTable
        Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
        '
        'dropBtnHRing
        '
        resources.ApplyResources(Me.dropBtnHRing, "dropBtnHRing")
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.BackColor2 = System.Drawing.Color.Transparent
        Appearance1.Image = My.Resources.Resources.anello01
        resources.ApplyResources(Appearance1, "Appearance1")
        Me.dropBtnHRing.Appearance = Appearance1
        Me.dropBtnHRing.ButtonStyle = CType(9, Infragistics.Win.UIElementButtonStyle)
        Me.dropBtnHRing.ImageSize = New System.Drawing.Size(85, 49)
        Me.dropBtnHRing.Name = "dropBtnHRing"
        Me.dropBtnHRing.PopupItemKey = "GroupComp"
        Me.dropBtnHRing.PopupItemProvider = Me.PopupContainer
        Me.dropBtnHRing.ShowOutline = False
        Me.dropBtnHRing.Style = CType(1, Infragistics.Win.Misc.SplitButtonDisplayStyle)
        Me.dropBtnHRing.Tag = "1"
        Me.ToolTip.SetToolTip(Me.dropBtnHRing, resources.GetString("dropBtnHRing.ToolTip"))
        Me.dropBtnHRing.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainer
        '
        Me.PopupContainer.PopupControl = Me.GroupComp
        '
        'GroupComp
        '
        resources.ApplyResources(Me.GroupComp, "GroupComp")
        Me.GroupComp.Controls.Add(Me.OptHRing3)
        Me.GroupComp.Controls.Add(Me.OptHRing2)
        Me.GroupComp.Controls.Add(Me.OptHRing1)
        Me.GroupComp.Name = "GroupComp"
        Me.GroupComp.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupComp, resources.GetString("GroupComp.ToolTip"))
        '
        'OptHRing3
        '
        resources.ApplyResources(Me.OptHRing3, "OptHRing3")
        Me.OptHRing3.FlatAppearance.BorderSize = 0
        Me.OptHRing3.Image = My.Resources.Resources.anello03
        Me.OptHRing3.Name = "OptHRing3"
        Me.OptHRing3.Tag = "3"
        Me.ToolTip.SetToolTip(Me.OptHRing3, resources.GetString("OptHRing3.ToolTip"))
        Me.OptHRing3.UseVisualStyleBackColor = True
        '
        'OptHRing2
        '
        resources.ApplyResources(Me.OptHRing2, "OptHRing2")
        Me.OptHRing2.FlatAppearance.BorderSize = 0
        Me.OptHRing2.Image = My.Resources.Resources.anello02
        Me.OptHRing2.Name = "OptHRing2"
        Me.OptHRing2.Tag = "2"
        Me.ToolTip.SetToolTip(Me.OptHRing2, resources.GetString("OptHRing2.ToolTip"))
        Me.OptHRing2.UseVisualStyleBackColor = True
        '
        'OptHRing1
        '
        resources.ApplyResources(Me.OptHRing1, "OptHRing1")
        Me.OptHRing1.FlatAppearance.BorderSize = 0
        Me.OptHRing1.Image = My.Resources.Resources.anello01
        Me.OptHRing1.Name = "OptHRing1"
        Me.OptHRing1.Tag = "1"
        Me.ToolTip.SetToolTip(Me.OptHRing1, resources.GetString("OptHRing1.ToolTip"))
        Me.OptHRing1.UseVisualStyleBackColor = True
        '
        'ComboNorma
        '
        resources.ApplyResources(Me.ComboNorma, "ComboNorma")
        Me.ComboNorma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNorma.FormattingEnabled = True
        Me.ComboNorma.Name = "ComboNorma"
        Me.ToolTip.SetToolTip(Me.ComboNorma, resources.GetString("ComboNorma.ToolTip"))
        '
        'GroupData
        '
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Controls.Add(Me.txtCode)
        Me.GroupData.Controls.Add(Me.ToggleAuto)
        Me.GroupData.Controls.Add(Me.ComboDiamRing)
        Me.GroupData.Controls.Add(Me.ComboDiamShaft)
        Me.GroupData.Controls.Add(Me.ComboNormative)
        Me.GroupData.Controls.Add(Me.lblCode)
        Me.GroupData.Controls.Add(Me.lblTorus)
        Me.GroupData.Controls.Add(Me.lblDiamShaft)
        Me.GroupData.Controls.Add(Me.lblNorme)
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupData, resources.GetString("GroupData.ToolTip"))
        '
        'txtCode
        '
        resources.ApplyResources(Me.txtCode, "txtCode")
        Me.txtCode.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtCode.Name = "txtCode"
        Me.txtCode.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.txtCode, resources.GetString("txtCode.ToolTip"))
        '
        'ToggleAuto
        '
        resources.ApplyResources(Me.ToggleAuto, "ToggleAuto")
        Me.ToggleAuto.Name = "ToggleAuto"
        Me.ToolTip.SetToolTip(Me.ToggleAuto, resources.GetString("ToggleAuto.ToolTip"))
        Me.ToggleAuto.UseVisualStyleBackColor = True
        '
        'ComboDiamRing
        '
        resources.ApplyResources(Me.ComboDiamRing, "ComboDiamRing")
        Me.ComboDiamRing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDiamRing.FormattingEnabled = True
        Me.ComboDiamRing.Name = "ComboDiamRing"
        Me.ToolTip.SetToolTip(Me.ComboDiamRing, resources.GetString("ComboDiamRing.ToolTip"))
        '
        'ComboDiamShaft
        '
        resources.ApplyResources(Me.ComboDiamShaft, "ComboDiamShaft")
        Me.ComboDiamShaft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDiamShaft.FormattingEnabled = True
        Me.ComboDiamShaft.Name = "ComboDiamShaft"
        Me.ToolTip.SetToolTip(Me.ComboDiamShaft, resources.GetString("ComboDiamShaft.ToolTip"))
        '
        'ComboNormative
        '
        resources.ApplyResources(Me.ComboNormative, "ComboNormative")
        Me.ComboNormative.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormative.FormattingEnabled = True
        Me.ComboNormative.Name = "ComboNormative"
        Me.ToolTip.SetToolTip(Me.ComboNormative, resources.GetString("ComboNormative.ToolTip"))
        '
        'lblCode
        '
        resources.ApplyResources(Me.lblCode, "lblCode")
        Me.lblCode.Name = "lblCode"
        Me.ToolTip.SetToolTip(Me.lblCode, resources.GetString("lblCode.ToolTip"))
        '
        'lblTorus
        '
        resources.ApplyResources(Me.lblTorus, "lblTorus")
        Me.lblTorus.Name = "lblTorus"
        Me.ToolTip.SetToolTip(Me.lblTorus, resources.GetString("lblTorus.ToolTip"))
        '
        'lblDiamShaft
        '
        resources.ApplyResources(Me.lblDiamShaft, "lblDiamShaft")
        Me.lblDiamShaft.Name = "lblDiamShaft"
        Me.ToolTip.SetToolTip(Me.lblDiamShaft, resources.GetString("lblDiamShaft.ToolTip"))
        '
        'lblNorme
        '
        resources.ApplyResources(Me.lblNorme, "lblNorme")
        Me.lblNorme.Name = "lblNorme"
        Me.ToolTip.SetToolTip(Me.lblNorme, resources.GetString("lblNorme.ToolTip"))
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
        Me.TabPageBOM.Controls.Add(Me.txtBOMPrefix)
        Me.TabPageBOM.Controls.Add(Me.txtPN)
        Me.TabPageBOM.Controls.Add(Me.lblDescription)
        Me.TabPageBOM.Controls.Add(Me.lblPN)
        Me.TabPageBOM.Controls.Add(Me.ComboPNMode)
        Me.TabPageBOM.Controls.Add(Me.ToggleBOM)
        Me.TabPageBOM.Controls.Add(Me.TogglePNPrefix)
        Me.TabPageBOM.Name = "TabPageBOM"
        Me.ToolTip.SetToolTip(Me.TabPageBOM, resources.GetString("TabPageBOM.ToolTip"))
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
        Me.ComboPartName.DropDownWidth = 160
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
        'txtBOMPrefix
        '
        resources.ApplyResources(Me.txtBOMPrefix, "txtBOMPrefix")
        Me.txtBOMPrefix.Name = "txtBOMPrefix"
        Me.ToolTip.SetToolTip(Me.txtBOMPrefix, resources.GetString("txtBOMPrefix.ToolTip"))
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
        Me.ComboPNMode.DropDownWidth = 220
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
        'TogglePNPrefix
        '
        resources.ApplyResources(Me.TogglePNPrefix, "TogglePNPrefix")
        Me.TogglePNPrefix.BackColor = System.Drawing.Color.Transparent
        Me.TogglePNPrefix.Name = "TogglePNPrefix"
        Me.ToolTip.SetToolTip(Me.TogglePNPrefix, resources.GetString("TogglePNPrefix.ToolTip"))
        Me.TogglePNPrefix.UseVisualStyleBackColor = False
        '
        'TabPageCustom
        '
        resources.ApplyResources(Me.TabPageCustom, "TabPageCustom")
        Me.TabPageCustom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageCustom.Controls.Add(Me.ComboCustomTitles)
        Me.TabPageCustom.Controls.Add(Me.ComboCustomValues)
        Me.TabPageCustom.Controls.Add(Me.GridCustom)
        Me.TabPageCustom.Name = "TabPageCustom"
        Me.ToolTip.SetToolTip(Me.TabPageCustom, resources.GetString("TabPageCustom.ToolTip"))
        Me.TabPageCustom.UseVisualStyleBackColor = True
        '
        'ComboCustomTitles
        '
        resources.ApplyResources(Me.ComboCustomTitles, "ComboCustomTitles")
        Me.ComboCustomTitles.FormattingEnabled = True
        Me.ComboCustomTitles.Name = "ComboCustomTitles"
        Me.ToolTip.SetToolTip(Me.ComboCustomTitles, resources.GetString("ComboCustomTitles.ToolTip"))
        '
        'ComboCustomValues
        '
        resources.ApplyResources(Me.ComboCustomValues, "ComboCustomValues")
        Me.ComboCustomValues.FormattingEnabled = True
        Me.ComboCustomValues.Name = "ComboCustomValues"
        Me.ToolTip.SetToolTip(Me.ComboCustomValues, resources.GetString("ComboCustomValues.ToolTip"))
        '
        'GridCustom
        '
        resources.ApplyResources(Me.GridCustom, "GridCustom")
        Me.GridCustom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridCustom.Name = "GridCustom"
        Me.ToolTip.SetToolTip(Me.GridCustom, resources.GetString("GridCustom.ToolTip"))
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnApply, resources.GetString("btnApply.ToolTip"))
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnInfo, resources.GetString("btnInfo.ToolTip"))
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'PanelLicExpired
        '
        resources.ApplyResources(Me.PanelLicExpired, "PanelLicExpired")
        Me.PanelLicExpired.Controls.Add(Me.Label2)
        Me.PanelLicExpired.Controls.Add(Me.lblLicExpired)
        Me.PanelLicExpired.Controls.Add(Me.PictureBox1)
        Me.PanelLicExpired.Name = "PanelLicExpired"
        Me.ToolTip.SetToolTip(Me.PanelLicExpired, resources.GetString("PanelLicExpired.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'lblLicExpired
        '
        resources.ApplyResources(Me.lblLicExpired, "lblLicExpired")
        Me.lblLicExpired.Name = "lblLicExpired"
        Me.ToolTip.SetToolTip(Me.lblLicExpired, resources.GetString("lblLicExpired.ToolTip"))
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = My.Resources.Resources.Warning48
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        Me.ToolTip.SetToolTip(Me.PictureBox1, resources.GetString("PictureBox1.ToolTip"))
        '
        'btnTriBall
        '
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnTriBall, resources.GetString("btnTriBall.ToolTip"))
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToolTip.SetToolTip(Me.ToggleTriBall, resources.GetString("ToggleTriBall.ToolTip"))
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'dlgHolderRings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.PanelLicExpired)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.GroupData)
        Me.Controls.Add(Me.GroupComp)
        Me.Controls.Add(Me.dropBtnHRing)
        Me.Controls.Add(Me.ComboNorma)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.StatusStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHolderRings"
        Me.ShowInTaskbar = False
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.GroupComp.ResumeLayout(False)
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelLicExpired.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dropBtnHRing As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents ComboNorma As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents GroupComp As System.Windows.Forms.GroupBox
    Friend WithEvents OptHRing3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptHRing2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptHRing1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents ToggleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents ComboDiamRing As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDiamShaft As System.Windows.Forms.ComboBox
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents lblTorus As System.Windows.Forms.Label
    Friend WithEvents lblDiamShaft As System.Windows.Forms.Label
    Friend WithEvents lblNorme As System.Windows.Forms.Label
    Friend WithEvents TabData As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBOM As System.Windows.Forms.TabPage
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents txtBOMPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtPN As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPN As System.Windows.Forms.Label
    Friend WithEvents ComboPNMode As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOM As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePNPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageCustom As System.Windows.Forms.TabPage
    Friend WithEvents PopupContainer As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PanelLicExpired As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblLicExpired As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents ComboPartName As System.Windows.Forms.ComboBox

End Class
