<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgORings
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
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgORings))
		Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
		Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
		Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.dropBtnOringShaft = New Infragistics.Win.Misc.UltraDropDownButton
		Me.ImgListOrings = New System.Windows.Forms.ImageList(Me.components)
		Me.PopupContainerShaft = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
		Me.GroupShaft = New System.Windows.Forms.GroupBox
		Me.OptOring1 = New System.Windows.Forms.RadioButton
		Me.OptOring2 = New System.Windows.Forms.RadioButton
		Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.dropBtnOringHole = New Infragistics.Win.Misc.UltraDropDownButton
		Me.PopupContainerHole = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
		Me.GroupHole = New System.Windows.Forms.GroupBox
		Me.OptOring3 = New System.Windows.Forms.RadioButton
		Me.OptOring4 = New System.Windows.Forms.RadioButton
		Me.OptOring6 = New System.Windows.Forms.RadioButton
		Me.OptOring5 = New System.Windows.Forms.RadioButton
		Me.ComboNorma = New System.Windows.Forms.ComboBox
		Me.GroupData = New System.Windows.Forms.GroupBox
		Me.ComboCode = New System.Windows.Forms.ComboBox
		Me.ToggleAuto = New System.Windows.Forms.CheckBox
		Me.ComboMaterial = New System.Windows.Forms.ComboBox
		Me.ComboHollowMode = New System.Windows.Forms.ComboBox
		Me.ComboDiamTorus = New System.Windows.Forms.ComboBox
		Me.ComboDiamShaft = New System.Windows.Forms.ComboBox
		Me.ComboNormative = New System.Windows.Forms.ComboBox
		Me.lblMaterial = New System.Windows.Forms.Label
		Me.lblHollowMode = New System.Windows.Forms.Label
		Me.lblCode = New System.Windows.Forms.Label
		Me.lblTorus = New System.Windows.Forms.Label
		Me.lblDiamShaft = New System.Windows.Forms.Label
		Me.lblNorme = New System.Windows.Forms.Label
		Me.TabData = New System.Windows.Forms.TabControl
		Me.TabPageBOM = New System.Windows.Forms.TabPage
		Me.Label32 = New System.Windows.Forms.Label
		Me.ComboPartName = New System.Windows.Forms.ComboBox
		Me.txtDescr = New System.Windows.Forms.TextBox
		Me.txtBOMPrefix = New System.Windows.Forms.TextBox
		Me.txtPN = New System.Windows.Forms.TextBox
		Me.lblDescription = New System.Windows.Forms.Label
		Me.lblPN = New System.Windows.Forms.Label
		Me.ComboPNMode = New System.Windows.Forms.ComboBox
		Me.ToggleBOM = New System.Windows.Forms.CheckBox
		Me.TogglePNPrefix = New System.Windows.Forms.CheckBox
		Me.TabPageCustom = New System.Windows.Forms.TabPage
		Me.ComboCustomTitles = New System.Windows.Forms.ComboBox
		Me.ComboCustomValues = New System.Windows.Forms.ComboBox
		Me.GridCustom = New System.Windows.Forms.DataGridView
		Me.StatusStrip = New System.Windows.Forms.StatusStrip
		Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
		Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel
		Me.btnApply = New System.Windows.Forms.Button
		Me.btnOk = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnInfo = New System.Windows.Forms.Button
		Me.PanelLicExpired = New System.Windows.Forms.Panel
		Me.Label2 = New System.Windows.Forms.Label
		Me.lblLicExpired = New System.Windows.Forms.Label
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.btnTriBall = New System.Windows.Forms.Button
		Me.TabTypes = New Infragistics.Win.UltraWinTabControl.UltraTabControl
		Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
		Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.ToggleTriBall = New System.Windows.Forms.CheckBox
		Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
		Me.UltraTabPageControl1.SuspendLayout()
		Me.GroupShaft.SuspendLayout()
		Me.UltraTabPageControl2.SuspendLayout()
		Me.GroupHole.SuspendLayout()
		Me.GroupData.SuspendLayout()
		Me.TabData.SuspendLayout()
		Me.TabPageBOM.SuspendLayout()
		Me.TabPageCustom.SuspendLayout()
		CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.StatusStrip.SuspendLayout()
		Me.PanelLicExpired.SuspendLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabTypes.SuspendLayout()
		Me.SuspendLayout()
		'
		'UltraTabPageControl1
		'
		resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
		Me.UltraTabPageControl1.Controls.Add(Me.dropBtnOringShaft)
		Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
		Me.ToolTip.SetToolTip(Me.UltraTabPageControl1, resources.GetString("UltraTabPageControl1.ToolTip"))
		'
		'dropBtnOringShaft
		'
		resources.ApplyResources(Me.dropBtnOringShaft, "dropBtnOringShaft")
		Appearance1.BackColor = System.Drawing.Color.Transparent
		Appearance1.BackColor2 = System.Drawing.Color.Transparent
		Appearance1.Image = "oring1.ico"
		resources.ApplyResources(Appearance1, "Appearance1")
		Me.dropBtnOringShaft.Appearance = Appearance1
		Me.dropBtnOringShaft.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007Button
		Me.dropBtnOringShaft.ImageList = Me.ImgListOrings
		Me.dropBtnOringShaft.ImageSize = New System.Drawing.Size(43, 43)
		Me.dropBtnOringShaft.Name = "dropBtnOringShaft"
		Me.dropBtnOringShaft.PopupItemKey = "GroupComp"
		Me.dropBtnOringShaft.PopupItemProvider = Me.PopupContainerShaft
		Me.dropBtnOringShaft.ShowOutline = False
		Me.dropBtnOringShaft.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.WithoutDropDown
		Me.dropBtnOringShaft.Tag = "1"
		Me.ToolTip.SetToolTip(Me.dropBtnOringShaft, resources.GetString("dropBtnOringShaft.ToolTip"))
		Me.dropBtnOringShaft.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
		'
		'ImgListOrings
		'
		Me.ImgListOrings.ImageStream = CType(resources.GetObject("ImgListOrings.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImgListOrings.TransparentColor = System.Drawing.Color.Transparent
		Me.ImgListOrings.Images.SetKeyName(0, "oring2.ico")
		Me.ImgListOrings.Images.SetKeyName(1, "oring4.ico")
		Me.ImgListOrings.Images.SetKeyName(2, "oring6.ico")
		Me.ImgListOrings.Images.SetKeyName(3, "oring1.ico")
		Me.ImgListOrings.Images.SetKeyName(4, "oring3.ico")
		Me.ImgListOrings.Images.SetKeyName(5, "oring5.ico")
		'
		'PopupContainerShaft
		'
		Me.PopupContainerShaft.PopupControl = Me.GroupShaft
		'
		'GroupShaft
		'
		resources.ApplyResources(Me.GroupShaft, "GroupShaft")
		Me.GroupShaft.Controls.Add(Me.OptOring1)
		Me.GroupShaft.Controls.Add(Me.OptOring2)
		Me.GroupShaft.Name = "GroupShaft"
		Me.GroupShaft.TabStop = False
		Me.ToolTip.SetToolTip(Me.GroupShaft, resources.GetString("GroupShaft.ToolTip"))
		'
		'OptOring1
		'
		resources.ApplyResources(Me.OptOring1, "OptOring1")
		Me.OptOring1.FlatAppearance.BorderSize = 0
		Me.OptOring1.ImageList = Me.ImgListOrings
		Me.OptOring1.Name = "OptOring1"
		Me.OptOring1.Tag = "1"
		Me.ToolTip.SetToolTip(Me.OptOring1, resources.GetString("OptOring1.ToolTip"))
		Me.OptOring1.UseVisualStyleBackColor = True
		'
		'OptOring2
		'
		resources.ApplyResources(Me.OptOring2, "OptOring2")
		Me.OptOring2.FlatAppearance.BorderSize = 0
		Me.OptOring2.ImageList = Me.ImgListOrings
		Me.OptOring2.Name = "OptOring2"
		Me.OptOring2.Tag = "2"
		Me.ToolTip.SetToolTip(Me.OptOring2, resources.GetString("OptOring2.ToolTip"))
		Me.OptOring2.UseVisualStyleBackColor = True
		'
		'UltraTabPageControl2
		'
		resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
		Me.UltraTabPageControl2.Controls.Add(Me.dropBtnOringHole)
		Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
		Me.ToolTip.SetToolTip(Me.UltraTabPageControl2, resources.GetString("UltraTabPageControl2.ToolTip"))
		'
		'dropBtnOringHole
		'
		resources.ApplyResources(Me.dropBtnOringHole, "dropBtnOringHole")
		Appearance2.BackColor = System.Drawing.Color.Transparent
		Appearance2.BackColor2 = System.Drawing.Color.Transparent
		Appearance2.Image = "oring1.ico"
		resources.ApplyResources(Appearance2, "Appearance2")
		Me.dropBtnOringHole.Appearance = Appearance2
		Me.dropBtnOringHole.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007Button
		Me.dropBtnOringHole.ImageList = Me.ImgListOrings
		Me.dropBtnOringHole.ImageSize = New System.Drawing.Size(43, 43)
		Me.dropBtnOringHole.Name = "dropBtnOringHole"
		Me.dropBtnOringHole.PopupItemKey = "GroupHole"
		Me.dropBtnOringHole.PopupItemProvider = Me.PopupContainerHole
		Me.dropBtnOringHole.ShowOutline = False
		Me.dropBtnOringHole.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.WithoutDropDown
		Me.dropBtnOringHole.Tag = "1"
		Me.ToolTip.SetToolTip(Me.dropBtnOringHole, resources.GetString("dropBtnOringHole.ToolTip"))
		Me.dropBtnOringHole.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
		'
		'PopupContainerHole
		'
		Me.PopupContainerHole.PopupControl = Me.GroupHole
		'
		'GroupHole
		'
		resources.ApplyResources(Me.GroupHole, "GroupHole")
		Me.GroupHole.Controls.Add(Me.OptOring3)
		Me.GroupHole.Controls.Add(Me.OptOring4)
		Me.GroupHole.Name = "GroupHole"
		Me.GroupHole.TabStop = False
		Me.ToolTip.SetToolTip(Me.GroupHole, resources.GetString("GroupHole.ToolTip"))
		'
		'OptOring3
		'
		resources.ApplyResources(Me.OptOring3, "OptOring3")
		Me.OptOring3.FlatAppearance.BorderSize = 0
		Me.OptOring3.ImageList = Me.ImgListOrings
		Me.OptOring3.Name = "OptOring3"
		Me.OptOring3.Tag = "3"
		Me.ToolTip.SetToolTip(Me.OptOring3, resources.GetString("OptOring3.ToolTip"))
		Me.OptOring3.UseVisualStyleBackColor = True
		'
		'OptOring4
		'
		resources.ApplyResources(Me.OptOring4, "OptOring4")
		Me.OptOring4.FlatAppearance.BorderSize = 0
		Me.OptOring4.ImageList = Me.ImgListOrings
		Me.OptOring4.Name = "OptOring4"
		Me.OptOring4.Tag = "4"
		Me.ToolTip.SetToolTip(Me.OptOring4, resources.GetString("OptOring4.ToolTip"))
		Me.OptOring4.UseVisualStyleBackColor = True
		'
		'OptOring6
		'
		resources.ApplyResources(Me.OptOring6, "OptOring6")
		Me.OptOring6.FlatAppearance.BorderSize = 0
		Me.OptOring6.ImageList = Me.ImgListOrings
		Me.OptOring6.Name = "OptOring6"
		Me.OptOring6.Tag = "6"
		Me.ToolTip.SetToolTip(Me.OptOring6, resources.GetString("OptOring6.ToolTip"))
		Me.OptOring6.UseVisualStyleBackColor = True
		'
		'OptOring5
		'
		resources.ApplyResources(Me.OptOring5, "OptOring5")
		Me.OptOring5.FlatAppearance.BorderSize = 0
		Me.OptOring5.ImageList = Me.ImgListOrings
		Me.OptOring5.Name = "OptOring5"
		Me.OptOring5.Tag = "5"
		Me.ToolTip.SetToolTip(Me.OptOring5, resources.GetString("OptOring5.ToolTip"))
		Me.OptOring5.UseVisualStyleBackColor = True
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
		Me.GroupData.Controls.Add(Me.ComboCode)
		Me.GroupData.Controls.Add(Me.ToggleAuto)
		Me.GroupData.Controls.Add(Me.ComboMaterial)
		Me.GroupData.Controls.Add(Me.ComboHollowMode)
		Me.GroupData.Controls.Add(Me.ComboDiamTorus)
		Me.GroupData.Controls.Add(Me.ComboDiamShaft)
		Me.GroupData.Controls.Add(Me.ComboNormative)
		Me.GroupData.Controls.Add(Me.lblMaterial)
		Me.GroupData.Controls.Add(Me.lblHollowMode)
		Me.GroupData.Controls.Add(Me.lblCode)
		Me.GroupData.Controls.Add(Me.lblTorus)
		Me.GroupData.Controls.Add(Me.lblDiamShaft)
		Me.GroupData.Controls.Add(Me.lblNorme)
		Me.GroupData.Name = "GroupData"
		Me.GroupData.TabStop = False
		Me.ToolTip.SetToolTip(Me.GroupData, resources.GetString("GroupData.ToolTip"))
		'
		'ComboCode
		'
		resources.ApplyResources(Me.ComboCode, "ComboCode")
		Me.ComboCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboCode.FormattingEnabled = True
		Me.ComboCode.Name = "ComboCode"
		Me.ToolTip.SetToolTip(Me.ComboCode, resources.GetString("ComboCode.ToolTip"))
		'
		'ToggleAuto
		'
		resources.ApplyResources(Me.ToggleAuto, "ToggleAuto")
		Me.ToggleAuto.Name = "ToggleAuto"
		Me.ToolTip.SetToolTip(Me.ToggleAuto, resources.GetString("ToggleAuto.ToolTip"))
		Me.ToggleAuto.UseVisualStyleBackColor = True
		'
		'ComboMaterial
		'
		resources.ApplyResources(Me.ComboMaterial, "ComboMaterial")
		Me.ComboMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboMaterial.FormattingEnabled = True
		Me.ComboMaterial.Name = "ComboMaterial"
		Me.ToolTip.SetToolTip(Me.ComboMaterial, resources.GetString("ComboMaterial.ToolTip"))
		'
		'ComboHollowMode
		'
		resources.ApplyResources(Me.ComboHollowMode, "ComboHollowMode")
		Me.ComboHollowMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboHollowMode.FormattingEnabled = True
		Me.ComboHollowMode.Name = "ComboHollowMode"
		Me.ToolTip.SetToolTip(Me.ComboHollowMode, resources.GetString("ComboHollowMode.ToolTip"))
		'
		'ComboDiamTorus
		'
		resources.ApplyResources(Me.ComboDiamTorus, "ComboDiamTorus")
		Me.ComboDiamTorus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboDiamTorus.FormattingEnabled = True
		Me.ComboDiamTorus.Name = "ComboDiamTorus"
		Me.ToolTip.SetToolTip(Me.ComboDiamTorus, resources.GetString("ComboDiamTorus.ToolTip"))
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
		'lblMaterial
		'
		resources.ApplyResources(Me.lblMaterial, "lblMaterial")
		Me.lblMaterial.Name = "lblMaterial"
		Me.ToolTip.SetToolTip(Me.lblMaterial, resources.GetString("lblMaterial.ToolTip"))
		'
		'lblHollowMode
		'
		resources.ApplyResources(Me.lblHollowMode, "lblHollowMode")
		Me.lblHollowMode.Name = "lblHollowMode"
		Me.ToolTip.SetToolTip(Me.lblHollowMode, resources.GetString("lblHollowMode.ToolTip"))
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
		Me.TabPageBOM.Controls.Add(Me.Label32)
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
		'Label32
		'
		resources.ApplyResources(Me.Label32, "Label32")
		Me.Label32.BackColor = System.Drawing.Color.Transparent
		Me.Label32.Name = "Label32"
		Me.ToolTip.SetToolTip(Me.Label32, resources.GetString("Label32.ToolTip"))
		'
		'ComboPartName
		'
		resources.ApplyResources(Me.ComboPartName, "ComboPartName")
		Me.ComboPartName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboPartName.DropDownWidth = 170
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
		Me.StatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
		Me.StatusLabel.Image = My.Resources.EditTable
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
		'btnOk
		'
		resources.ApplyResources(Me.btnOk, "btnOk")
		Me.btnOk.FlatAppearance.BorderSize = 0
		Me.btnOk.Image = My.Resources.IpMech_04
		Me.btnOk.Name = "btnOk"
		Me.btnOk.TabStop = False
		Me.ToolTip.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
		Me.btnOk.UseVisualStyleBackColor = True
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
		Me.PictureBox1.Image = My.Resources.Warning48
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.TabStop = False
		Me.ToolTip.SetToolTip(Me.PictureBox1, resources.GetString("PictureBox1.ToolTip"))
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
		'TabTypes
		'
		resources.ApplyResources(Me.TabTypes, "TabTypes")
		resources.ApplyResources(Appearance3, "Appearance3")
		Appearance3.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
		Me.TabTypes.ClientAreaAppearance = Appearance3
		Me.TabTypes.Controls.Add(Me.UltraTabSharedControlsPage1)
		Me.TabTypes.Controls.Add(Me.UltraTabPageControl1)
		Me.TabTypes.Controls.Add(Me.UltraTabPageControl2)
		Me.TabTypes.Name = "TabTypes"
		Me.TabTypes.SharedControlsPage = Me.UltraTabSharedControlsPage1
		UltraTab3.TabPage = Me.UltraTabPageControl1
		UltraTab4.TabPage = Me.UltraTabPageControl2
		Me.TabTypes.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab3, UltraTab4})
		Me.ToolTip.SetToolTip(Me.TabTypes, resources.GetString("TabTypes.ToolTip"))
		'
		'UltraTabSharedControlsPage1
		'
		resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
		Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
		Me.ToolTip.SetToolTip(Me.UltraTabSharedControlsPage1, resources.GetString("UltraTabSharedControlsPage1.ToolTip"))
		'
		'UltraTabPageControl3
		'
		resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
		Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
		Me.ToolTip.SetToolTip(Me.UltraTabPageControl3, resources.GetString("UltraTabPageControl3.ToolTip"))
		'
		'UltraTabPageControl4
		'
		resources.ApplyResources(Me.UltraTabPageControl4, "UltraTabPageControl4")
		Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
		Me.ToolTip.SetToolTip(Me.UltraTabPageControl4, resources.GetString("UltraTabPageControl4.ToolTip"))
		'
		'UltraTabPageControl5
		'
		resources.ApplyResources(Me.UltraTabPageControl5, "UltraTabPageControl5")
		Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
		Me.ToolTip.SetToolTip(Me.UltraTabPageControl5, resources.GetString("UltraTabPageControl5.ToolTip"))
		'
		'ToggleTriBall
		'
		resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
		Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
		Me.ToggleTriBall.Name = "ToggleTriBall"
		Me.ToolTip.SetToolTip(Me.ToggleTriBall, resources.GetString("ToggleTriBall.ToolTip"))
		Me.ToggleTriBall.UseVisualStyleBackColor = False
		'
		'dlgORings
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.OptOring5)
		Me.Controls.Add(Me.OptOring6)
		Me.Controls.Add(Me.ToggleTriBall)
		Me.Controls.Add(Me.GroupHole)
		Me.Controls.Add(Me.GroupShaft)
		Me.Controls.Add(Me.TabTypes)
		Me.Controls.Add(Me.btnTriBall)
		Me.Controls.Add(Me.PanelLicExpired)
		Me.Controls.Add(Me.StatusStrip)
		Me.Controls.Add(Me.TabData)
		Me.Controls.Add(Me.GroupData)
		Me.Controls.Add(Me.ComboNorma)
		Me.Controls.Add(Me.btnApply)
		Me.Controls.Add(Me.btnOk)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnInfo)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgORings"
		Me.ShowInTaskbar = False
		Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
		Me.UltraTabPageControl1.ResumeLayout(False)
		Me.GroupShaft.ResumeLayout(False)
		Me.UltraTabPageControl2.ResumeLayout(False)
		Me.GroupHole.ResumeLayout(False)
		Me.GroupData.ResumeLayout(False)
		Me.GroupData.PerformLayout()
		Me.TabData.ResumeLayout(False)
		Me.TabPageBOM.ResumeLayout(False)
		Me.TabPageBOM.PerformLayout()
		Me.TabPageCustom.ResumeLayout(False)
		CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
		Me.StatusStrip.ResumeLayout(False)
		Me.StatusStrip.PerformLayout()
		Me.PanelLicExpired.ResumeLayout(False)
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TabTypes.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents ComboNorma As System.Windows.Forms.ComboBox
  Friend WithEvents btnApply As System.Windows.Forms.Button
  Friend WithEvents btnOk As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents btnInfo As System.Windows.Forms.Button
  Friend WithEvents OptOring6 As System.Windows.Forms.RadioButton
  Friend WithEvents OptOring5 As System.Windows.Forms.RadioButton
  Friend WithEvents OptOring4 As System.Windows.Forms.RadioButton
  Friend WithEvents OptOring3 As System.Windows.Forms.RadioButton
  Friend WithEvents OptOring2 As System.Windows.Forms.RadioButton
  Friend WithEvents OptOring1 As System.Windows.Forms.RadioButton
  Friend WithEvents dropBtnOringShaft As Infragistics.Win.Misc.UltraDropDownButton
  Friend WithEvents GroupData As System.Windows.Forms.GroupBox
  Friend WithEvents ToggleAuto As System.Windows.Forms.CheckBox
  Friend WithEvents ComboMaterial As System.Windows.Forms.ComboBox
  Friend WithEvents ComboHollowMode As System.Windows.Forms.ComboBox
  Friend WithEvents ComboDiamShaft As System.Windows.Forms.ComboBox
  Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
  Friend WithEvents lblMaterial As System.Windows.Forms.Label
  Friend WithEvents lblHollowMode As System.Windows.Forms.Label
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
  Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
  Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents PopupContainerShaft As Infragistics.Win.Misc.UltraPopupControlContainer
  Friend WithEvents lblCode As System.Windows.Forms.Label
  Friend WithEvents ComboDiamTorus As System.Windows.Forms.ComboBox
  Friend WithEvents lblTorus As System.Windows.Forms.Label
  Friend WithEvents PanelLicExpired As System.Windows.Forms.Panel
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents lblLicExpired As System.Windows.Forms.Label
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents btnTriBall As System.Windows.Forms.Button
  Friend WithEvents TabTypes As Infragistics.Win.UltraWinTabControl.UltraTabControl
	Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
  Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
  Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
  Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
  Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
  Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
  Friend WithEvents dropBtnOringHole As Infragistics.Win.Misc.UltraDropDownButton
  Friend WithEvents GroupShaft As System.Windows.Forms.GroupBox
  Friend WithEvents GroupHole As System.Windows.Forms.GroupBox
  Friend WithEvents PopupContainerHole As Infragistics.Win.Misc.UltraPopupControlContainer
  Friend WithEvents ImgListOrings As System.Windows.Forms.ImageList
  Friend WithEvents ComboCode As System.Windows.Forms.ComboBox
  Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
  Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
  Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
  Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
  Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
  Friend WithEvents Label32 As System.Windows.Forms.Label
  Friend WithEvents ComboPartName As System.Windows.Forms.ComboBox

End Class
