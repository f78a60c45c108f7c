<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgIxtavan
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgIxtavan))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.dropBtnIxtaVanhaft = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerShaft = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupShaft = New System.Windows.Forms.GroupBox()
        Me.OptSeeger1 = New System.Windows.Forms.RadioButton()
        Me.OptSeeger5 = New System.Windows.Forms.RadioButton()
        Me.OptSeeger3 = New System.Windows.Forms.RadioButton()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.dropBtnSeegerHole = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerHole = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupHole = New System.Windows.Forms.GroupBox()
        Me.OptSeeger6 = New System.Windows.Forms.RadioButton()
        Me.OptSeeger2 = New System.Windows.Forms.RadioButton()
        Me.OptSeeger4 = New System.Windows.Forms.RadioButton()
        Me.ComboNorma = New System.Windows.Forms.ComboBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.ToggleChamfer = New System.Windows.Forms.CheckBox()
        Me.ToggleAuto = New System.Windows.Forms.CheckBox()
        Me.ComboMaterial = New System.Windows.Forms.ComboBox()
        Me.ComboHollowMode = New System.Windows.Forms.ComboBox()
        Me.ComboMeasure = New System.Windows.Forms.ComboBox()
        Me.ComboNormative = New System.Windows.Forms.ComboBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.lblHollowMode = New System.Windows.Forms.Label()
        Me.lblMeasure = New System.Windows.Forms.Label()
        Me.lblNorme = New System.Windows.Forms.Label()
        Me.TabData = New System.Windows.Forms.TabControl()
        Me.TabPageBOM = New System.Windows.Forms.TabPage()
        Me.Label32 = New System.Windows.Forms.Label()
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
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelLicExpired = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblLicExpired = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.TabTypes = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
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
        Me.UltraTabPageControl1.Controls.Add(Me.dropBtnIxtaVanhaft)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.ToolTip.SetToolTip(Me.UltraTabPageControl1, resources.GetString("UltraTabPageControl1.ToolTip"))
        '
        'dropBtnIxtaVanhaft
        '
        resources.ApplyResources(Me.dropBtnIxtaVanhaft, "dropBtnIxtaVanhaft")
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.BackColor2 = System.Drawing.Color.Transparent
        Appearance1.Image = My.Resources.seeger01
        resources.ApplyResources(Appearance1, "Appearance1")
        Me.dropBtnIxtaVanhaft.Appearance = Appearance1
        Me.dropBtnIxtaVanhaft.ButtonStyle = CType(9, Infragistics.Win.UIElementButtonStyle)
        Me.dropBtnIxtaVanhaft.ImageSize = New System.Drawing.Size(45, 45)
        Me.dropBtnIxtaVanhaft.Name = "dropBtnIxtaVanhaft"
        Me.dropBtnIxtaVanhaft.PopupItemKey = "GroupComp"
        Me.dropBtnIxtaVanhaft.PopupItemProvider = Me.PopupContainerShaft
        Me.dropBtnIxtaVanhaft.ShowOutline = False
        Me.dropBtnIxtaVanhaft.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnIxtaVanhaft.Tag = "1"
        Me.ToolTip.SetToolTip(Me.dropBtnIxtaVanhaft, resources.GetString("dropBtnIxtaVanhaft.ToolTip"))
        Me.dropBtnIxtaVanhaft.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerShaft
        '
        Me.PopupContainerShaft.PopupControl = Me.GroupShaft
        '
        'GroupShaft
        '
        resources.ApplyResources(Me.GroupShaft, "GroupShaft")
        Me.GroupShaft.Controls.Add(Me.OptSeeger1)
        Me.GroupShaft.Controls.Add(Me.OptSeeger5)
        Me.GroupShaft.Controls.Add(Me.OptSeeger3)
        Me.GroupShaft.Name = "GroupShaft"
        Me.GroupShaft.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupShaft, resources.GetString("GroupShaft.ToolTip"))
        '
        'OptSeeger1
        '
        resources.ApplyResources(Me.OptSeeger1, "OptSeeger1")
        Me.OptSeeger1.FlatAppearance.BorderSize = 0
        Me.OptSeeger1.Image = My.Resources.seeger01
        Me.OptSeeger1.Name = "OptSeeger1"
        Me.OptSeeger1.Tag = "1"
        Me.ToolTip.SetToolTip(Me.OptSeeger1, resources.GetString("OptSeeger1.ToolTip"))
        Me.OptSeeger1.UseVisualStyleBackColor = True
        '
        'OptSeeger5
        '
        resources.ApplyResources(Me.OptSeeger5, "OptSeeger5")
        Me.OptSeeger5.FlatAppearance.BorderSize = 0
        Me.OptSeeger5.Image = My.Resources.seeger05
        Me.OptSeeger5.Name = "OptSeeger5"
        Me.OptSeeger5.Tag = "5"
        Me.ToolTip.SetToolTip(Me.OptSeeger5, resources.GetString("OptSeeger5.ToolTip"))
        Me.OptSeeger5.UseVisualStyleBackColor = True
        '
        'OptSeeger3
        '
        resources.ApplyResources(Me.OptSeeger3, "OptSeeger3")
        Me.OptSeeger3.FlatAppearance.BorderSize = 0
        Me.OptSeeger3.Image = My.Resources.seeger03
        Me.OptSeeger3.Name = "OptSeeger3"
        Me.OptSeeger3.Tag = "3"
        Me.ToolTip.SetToolTip(Me.OptSeeger3, resources.GetString("OptSeeger3.ToolTip"))
        Me.OptSeeger3.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl2
        '
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Controls.Add(Me.dropBtnSeegerHole)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.ToolTip.SetToolTip(Me.UltraTabPageControl2, resources.GetString("UltraTabPageControl2.ToolTip"))
        '
        'dropBtnSeegerHole
        '
        resources.ApplyResources(Me.dropBtnSeegerHole, "dropBtnSeegerHole")
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.BackColor2 = System.Drawing.Color.Transparent
        Appearance2.Image = My.Resources.seeger02
        resources.ApplyResources(Appearance2, "Appearance2")
        Me.dropBtnSeegerHole.Appearance = Appearance2
        Me.dropBtnSeegerHole.ButtonStyle = CType(9, Infragistics.Win.UIElementButtonStyle)
        Me.dropBtnSeegerHole.ImageSize = New System.Drawing.Size(45, 45)
        Me.dropBtnSeegerHole.Name = "dropBtnSeegerHole"
        Me.dropBtnSeegerHole.PopupItemKey = "GroupHole"
        Me.dropBtnSeegerHole.PopupItemProvider = Me.PopupContainerHole
        Me.dropBtnSeegerHole.ShowOutline = False
        Me.dropBtnSeegerHole.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnSeegerHole.Tag = "1"
        Me.ToolTip.SetToolTip(Me.dropBtnSeegerHole, resources.GetString("dropBtnSeegerHole.ToolTip"))
        Me.dropBtnSeegerHole.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerHole
        '
        Me.PopupContainerHole.PopupControl = Me.GroupHole
        '
        'GroupHole
        '
        resources.ApplyResources(Me.GroupHole, "GroupHole")
        Me.GroupHole.Controls.Add(Me.OptSeeger6)
        Me.GroupHole.Controls.Add(Me.OptSeeger2)
        Me.GroupHole.Controls.Add(Me.OptSeeger4)
        Me.GroupHole.Name = "GroupHole"
        Me.GroupHole.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupHole, resources.GetString("GroupHole.ToolTip"))
        '
        'OptSeeger6
        '
        resources.ApplyResources(Me.OptSeeger6, "OptSeeger6")
        Me.OptSeeger6.FlatAppearance.BorderSize = 0
        Me.OptSeeger6.Image = My.Resources.seeger06
        Me.OptSeeger6.Name = "OptSeeger6"
        Me.OptSeeger6.Tag = "6"
        Me.ToolTip.SetToolTip(Me.OptSeeger6, resources.GetString("OptSeeger6.ToolTip"))
        Me.OptSeeger6.UseVisualStyleBackColor = True
        '
        'OptSeeger2
        '
        resources.ApplyResources(Me.OptSeeger2, "OptSeeger2")
        Me.OptSeeger2.FlatAppearance.BorderSize = 0
        Me.OptSeeger2.Image = My.Resources.seeger02
        Me.OptSeeger2.Name = "OptSeeger2"
        Me.OptSeeger2.Tag = "2"
        Me.ToolTip.SetToolTip(Me.OptSeeger2, resources.GetString("OptSeeger2.ToolTip"))
        Me.OptSeeger2.UseVisualStyleBackColor = True
        '
        'OptSeeger4
        '
        resources.ApplyResources(Me.OptSeeger4, "OptSeeger4")
        Me.OptSeeger4.FlatAppearance.BorderSize = 0
        Me.OptSeeger4.Image = My.Resources.seeger04
        Me.OptSeeger4.Name = "OptSeeger4"
        Me.OptSeeger4.Tag = "4"
        Me.ToolTip.SetToolTip(Me.OptSeeger4, resources.GetString("OptSeeger4.ToolTip"))
        Me.OptSeeger4.UseVisualStyleBackColor = True
        '
        'ComboNorma
        '
        resources.ApplyResources(Me.ComboNorma, "ComboNorma")
        Me.ComboNorma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNorma.FormattingEnabled = True
        Me.ComboNorma.Name = "ComboNorma"
        Me.ToolTip.SetToolTip(Me.ComboNorma, resources.GetString("ComboNorma.ToolTip"))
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
        'GroupData
        '
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Controls.Add(Me.ToggleChamfer)
        Me.GroupData.Controls.Add(Me.ToggleAuto)
        Me.GroupData.Controls.Add(Me.ComboMaterial)
        Me.GroupData.Controls.Add(Me.ComboHollowMode)
        Me.GroupData.Controls.Add(Me.ComboMeasure)
        Me.GroupData.Controls.Add(Me.ComboNormative)
        Me.GroupData.Controls.Add(Me.lblMaterial)
        Me.GroupData.Controls.Add(Me.lblHollowMode)
        Me.GroupData.Controls.Add(Me.lblMeasure)
        Me.GroupData.Controls.Add(Me.lblNorme)
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupData, resources.GetString("GroupData.ToolTip"))
        '
        'ToggleChamfer
        '
        resources.ApplyResources(Me.ToggleChamfer, "ToggleChamfer")
        Me.ToggleChamfer.Name = "ToggleChamfer"
        Me.ToolTip.SetToolTip(Me.ToggleChamfer, resources.GetString("ToggleChamfer.ToolTip"))
        Me.ToggleChamfer.UseVisualStyleBackColor = True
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
        'ComboMeasure
        '
        resources.ApplyResources(Me.ComboMeasure, "ComboMeasure")
        Me.ComboMeasure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMeasure.FormattingEnabled = True
        Me.ComboMeasure.Name = "ComboMeasure"
        Me.ToolTip.SetToolTip(Me.ComboMeasure, resources.GetString("ComboMeasure.ToolTip"))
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
        'lblMeasure
        '
        resources.ApplyResources(Me.lblMeasure, "lblMeasure")
        Me.lblMeasure.Name = "lblMeasure"
        Me.ToolTip.SetToolTip(Me.lblMeasure, resources.GetString("lblMeasure.ToolTip"))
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
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab2.TabPage = Me.UltraTabPageControl2
        Me.TabTypes.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        Me.ToolTip.SetToolTip(Me.TabTypes, resources.GetString("TabTypes.ToolTip"))
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.ToolTip.SetToolTip(Me.UltraTabSharedControlsPage1, resources.GetString("UltraTabSharedControlsPage1.ToolTip"))
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToolTip.SetToolTip(Me.ToggleTriBall, resources.GetString("ToggleTriBall.ToolTip"))
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'dlgIxtavan
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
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
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgIxtavan"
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
    Friend WithEvents OptSeeger1 As System.Windows.Forms.RadioButton
    Friend WithEvents PopupContainerShaft As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents dropBtnIxtaVanhaft As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents ToggleChamfer As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents ComboMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents ComboHollowMode As System.Windows.Forms.ComboBox
    Friend WithEvents ComboMeasure As System.Windows.Forms.ComboBox
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents lblHollowMode As System.Windows.Forms.Label
    Friend WithEvents lblMeasure As System.Windows.Forms.Label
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
    Friend WithEvents OptSeeger5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptSeeger4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptSeeger3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptSeeger2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptSeeger6 As System.Windows.Forms.RadioButton
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PanelLicExpired As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblLicExpired As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents TabTypes As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents dropBtnSeegerHole As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents GroupShaft As System.Windows.Forms.GroupBox
    Friend WithEvents PopupContainerHole As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents GroupHole As System.Windows.Forms.GroupBox
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents ComboPartName As System.Windows.Forms.ComboBox
End Class
