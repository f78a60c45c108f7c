Imports Infragistics.Win
Imports VB = Microsoft.VisualBasic
Imports GARSAVIK.UM
Imports GARSAVIK.FA
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinListView
Imports System.Drawing.Drawing2D
Imports GARSAVIK.IL
Imports Infragistics.Win.UltraWinToolTip

Partial Public Class dlgFasteners
    Inherits System.Windows.Forms.Form

#Region "InitializeComponent Section"

    'Richiesto da Progettazione Windows Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgFasteners))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo12 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Automatic Holes Setting", Infragistics.Win.ToolTipImage.Info, "Hole Creation", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo6 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("bbbbbbbb", Infragistics.Win.ToolTipImage.[Default], "Ranella Sottotesta", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo7 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("aaaaaaa", Infragistics.Win.ToolTipImage.[Default], "Foratura Automatica", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo13 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Toggle UnderHead Washer placement", Infragistics.Win.ToolTipImage.Info, "UnderHead Washer", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Automatic Holes Setting", Infragistics.Win.ToolTipImage.Info, "Hole Creation", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Toggle UnderHead Washer placement", Infragistics.Win.ToolTipImage.Info, "UnderHead Washer", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Automatic Holes Setting", Infragistics.Win.ToolTipImage.Info, "Hole Creation", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo8 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Apply", Infragistics.Win.ToolTipImage.[Default], "Podkładka pod łbem", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo9 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Apply and Exit", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo10 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Exit", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo11 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Info about this Tool...", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Enable/Disable Triball at the closing of the dialog", Infragistics.Win.ToolTipImage.[Default], "TriBall State", Infragistics.Win.DefaultableBoolean.[True])
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(" Toggle TriBall Status", Infragistics.Win.ToolTipImage.[Default], "Podkładka pod łbem", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ToggleHoleAuto1 = New System.Windows.Forms.CheckBox()
        Me.dropBtnHoleComp0 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerHoles1 = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupBoxHoles1 = New System.Windows.Forms.GroupBox()
        Me.ComboPitch1 = New System.Windows.Forms.ComboBox()
        Me.ComboPitch3 = New System.Windows.Forms.ComboBox()
        Me.ComboPitch2 = New System.Windows.Forms.ComboBox()
        Me.ComboToll3 = New System.Windows.Forms.ComboBox()
        Me.ToggleToll3 = New System.Windows.Forms.CheckBox()
        Me.ComboToll2 = New System.Windows.Forms.ComboBox()
        Me.ToggleToll2 = New System.Windows.Forms.CheckBox()
        Me.ToggleHole1ScrewLen = New System.Windows.Forms.CheckBox()
        Me.ComboToll1 = New System.Windows.Forms.ComboBox()
        Me.ToggleToll1 = New System.Windows.Forms.CheckBox()
        Me.lblLastHole = New System.Windows.Forms.Label()
        Me.lblInterHole = New System.Windows.Forms.Label()
        Me.dropBtnHole3 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.ImageListHoles = New System.Windows.Forms.ImageList(Me.components)
        Me.PopupLastHole = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupBoxLastHole = New System.Windows.Forms.GroupBox()
        Me.OptLastHole3 = New System.Windows.Forms.RadioButton()
        Me.OptLastHole2 = New System.Windows.Forms.RadioButton()
        Me.OptLastHole1 = New System.Windows.Forms.RadioButton()
        Me.OptLastHole0 = New System.Windows.Forms.RadioButton()
        Me.dropBtnHole2 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupInterHole = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupBoxInterHole = New System.Windows.Forms.GroupBox()
        Me.OptInterHole2 = New System.Windows.Forms.RadioButton()
        Me.OptInterHole1 = New System.Windows.Forms.RadioButton()
        Me.OptInterHole0 = New System.Windows.Forms.RadioButton()
        Me.lblFirstHole = New System.Windows.Forms.Label()
        Me.dropBtnHole1 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupFirstHole = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupBoxFirstHole = New System.Windows.Forms.GroupBox()
        Me.OptFirstHole3 = New System.Windows.Forms.RadioButton()
        Me.OptFirstHole2 = New System.Windows.Forms.RadioButton()
        Me.OptFirstHole1 = New System.Windows.Forms.RadioButton()
        Me.OptFirstHole0 = New System.Windows.Forms.RadioButton()
        Me.dropBtnScrew1 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopUpContainerComp1 = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupComp1 = New System.Windows.Forms.GroupBox()
        Me.OptBolt9 = New System.Windows.Forms.RadioButton()
        Me.OptBolt4 = New System.Windows.Forms.RadioButton()
        Me.OptBolt8 = New System.Windows.Forms.RadioButton()
        Me.OptBolt3 = New System.Windows.Forms.RadioButton()
        Me.OptBolt7 = New System.Windows.Forms.RadioButton()
        Me.OptBolt6 = New System.Windows.Forms.RadioButton()
        Me.OptBolt2 = New System.Windows.Forms.RadioButton()
        Me.OptBolt5 = New System.Windows.Forms.RadioButton()
        Me.OptBolt1 = New System.Windows.Forms.RadioButton()
        Me.OptBolt0 = New System.Windows.Forms.RadioButton()
        Me.ToggleWasher0 = New System.Windows.Forms.CheckBox()
        Me.TogglePlaceOnAllHoles = New System.Windows.Forms.CheckBox()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ToggleHoleAuto2 = New System.Windows.Forms.CheckBox()
        Me.dropBtnHoleComp1 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.dropBtnScrew2 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerComp2 = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupComp2 = New System.Windows.Forms.GroupBox()
        Me.OptScrew16 = New System.Windows.Forms.RadioButton()
        Me.OptScrew15 = New System.Windows.Forms.RadioButton()
        Me.OptScrew11 = New System.Windows.Forms.RadioButton()
        Me.OptScrew5 = New System.Windows.Forms.RadioButton()
        Me.OptScrew10 = New System.Windows.Forms.RadioButton()
        Me.OptScrew4 = New System.Windows.Forms.RadioButton()
        Me.OptScrew9 = New System.Windows.Forms.RadioButton()
        Me.OptScrew3 = New System.Windows.Forms.RadioButton()
        Me.OptScrew14 = New System.Windows.Forms.RadioButton()
        Me.OptScrew8 = New System.Windows.Forms.RadioButton()
        Me.OptScrew2 = New System.Windows.Forms.RadioButton()
        Me.OptScrew13 = New System.Windows.Forms.RadioButton()
        Me.OptScrew7 = New System.Windows.Forms.RadioButton()
        Me.OptScrew12 = New System.Windows.Forms.RadioButton()
        Me.OptScrew1 = New System.Windows.Forms.RadioButton()
        Me.OptScrew6 = New System.Windows.Forms.RadioButton()
        Me.OptScrew0 = New System.Windows.Forms.RadioButton()
        Me.ToggleWasher1 = New System.Windows.Forms.CheckBox()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ToggleHoleAuto3 = New System.Windows.Forms.CheckBox()
        Me.dropBtnHoleComp2 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerHoles2 = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupBoxHoles2 = New System.Windows.Forms.GroupBox()
        Me.txtHoleLength = New System.Windows.Forms.TextBox()
        Me.lblLenHole = New System.Windows.Forms.Label()
        Me.dropBtnHoleScrewND = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerHolesScrewND = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupBoxHoleThread = New System.Windows.Forms.GroupBox()
        Me.OptHoleScrewND2 = New System.Windows.Forms.RadioButton()
        Me.OptHoleScrewND1 = New System.Windows.Forms.RadioButton()
        Me.OptHoleScrewND0 = New System.Windows.Forms.RadioButton()
        Me.dropBtnScrewND = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerComp3 = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupComp3 = New System.Windows.Forms.GroupBox()
        Me.OptScrewND8 = New System.Windows.Forms.RadioButton()
        Me.OptScrewND7 = New System.Windows.Forms.RadioButton()
        Me.OptScrewND3 = New System.Windows.Forms.RadioButton()
        Me.OptScrewND6 = New System.Windows.Forms.RadioButton()
        Me.OptScrewND5 = New System.Windows.Forms.RadioButton()
        Me.OptScrewND2 = New System.Windows.Forms.RadioButton()
        Me.OptScrewND4 = New System.Windows.Forms.RadioButton()
        Me.OptScrewND1 = New System.Windows.Forms.RadioButton()
        Me.OptScrewND0 = New System.Windows.Forms.RadioButton()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.dropBtnWasher = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerComp4 = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupComp4 = New System.Windows.Forms.GroupBox()
        Me.OptWasher7 = New System.Windows.Forms.RadioButton()
        Me.OptWasher6 = New System.Windows.Forms.RadioButton()
        Me.OptWasher3 = New System.Windows.Forms.RadioButton()
        Me.OptWasher5 = New System.Windows.Forms.RadioButton()
        Me.OptWasher2 = New System.Windows.Forms.RadioButton()
        Me.OptWasher4 = New System.Windows.Forms.RadioButton()
        Me.OptWasher1 = New System.Windows.Forms.RadioButton()
        Me.OptWasher0 = New System.Windows.Forms.RadioButton()
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.dropBtnNuts = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopUpContainerNuts = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.UltraListViewNuts = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.GroupNuts = New System.Windows.Forms.GroupBox()
        Me.OptNut9 = New System.Windows.Forms.RadioButton()
        Me.OptNut5 = New System.Windows.Forms.RadioButton()
        Me.OptNut7 = New System.Windows.Forms.RadioButton()
        Me.OptNut1 = New System.Windows.Forms.RadioButton()
        Me.OptNut6 = New System.Windows.Forms.RadioButton()
        Me.OptNut8 = New System.Windows.Forms.RadioButton()
        Me.OptNut3 = New System.Windows.Forms.RadioButton()
        Me.OptNut4 = New System.Windows.Forms.RadioButton()
        Me.OptNut2 = New System.Windows.Forms.RadioButton()
        Me.OptNut0 = New System.Windows.Forms.RadioButton()
        Me.ComboNorma = New System.Windows.Forms.ComboBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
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
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.ToggleAssembly = New System.Windows.Forms.CheckBox()
        Me.ToggleAuto = New System.Windows.Forms.CheckBox()
        Me.ComboMaterial = New System.Windows.Forms.ComboBox()
        Me.ComboLength = New System.Windows.Forms.ComboBox()
        Me.ComboMeasure = New System.Windows.Forms.ComboBox()
        Me.ComboNormative = New System.Windows.Forms.ComboBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.lblMeasure = New System.Windows.Forms.Label()
        Me.lblNorme = New System.Windows.Forms.Label()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.UltraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.PanelLicExpired = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblLicExpired = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabTypes = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.GroupSettings = New System.Windows.Forms.GroupBox()
        Me.btnDeleteSetting = New System.Windows.Forms.Button()
        Me.btnApplySetting = New System.Windows.Forms.Button()
        Me.BtnSaveSettings = New System.Windows.Forms.Button()
        Me.ComboSettings = New System.Windows.Forms.ComboBox()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupBoxHoles1.SuspendLayout()
        Me.GroupBoxLastHole.SuspendLayout()
        Me.GroupBoxInterHole.SuspendLayout()
        Me.GroupBoxFirstHole.SuspendLayout()
        Me.GroupComp1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.GroupComp2.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.GroupBoxHoles2.SuspendLayout()
        Me.GroupBoxHoleThread.SuspendLayout()
        Me.GroupComp3.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.GroupComp4.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        CType(Me.UltraListViewNuts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupNuts.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.GroupData.SuspendLayout()
        Me.PanelLicExpired.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTypes.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        Me.GroupSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.ToggleHoleAuto1)
        Me.UltraTabPageControl1.Controls.Add(Me.dropBtnHoleComp0)
        Me.UltraTabPageControl1.Controls.Add(Me.dropBtnScrew1)
        Me.UltraTabPageControl1.Controls.Add(Me.ToggleWasher0)
        Me.UltraTabPageControl1.Controls.Add(Me.TogglePlaceOnAllHoles)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'ToggleHoleAuto1
        '
        resources.ApplyResources(Me.ToggleHoleAuto1, "ToggleHoleAuto1")
        Me.ToggleHoleAuto1.Name = "ToggleHoleAuto1"
        Me.ToggleHoleAuto1.UseVisualStyleBackColor = True
        '
        'dropBtnHoleComp0
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.BackColor2 = System.Drawing.Color.Transparent
        Appearance1.Image = My.Resources.Resources.iconafori
        Me.dropBtnHoleComp0.Appearance = Appearance1
        Me.dropBtnHoleComp0.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnHoleComp0.ImageSize = New System.Drawing.Size(32, 32)
        resources.ApplyResources(Me.dropBtnHoleComp0, "dropBtnHoleComp0")
        Me.dropBtnHoleComp0.Name = "dropBtnHoleComp0"
        Me.dropBtnHoleComp0.PopupItemKey = "GroupBoxHoles1"
        Me.dropBtnHoleComp0.PopupItemProvider = Me.PopupContainerHoles1
        Me.dropBtnHoleComp0.ShowOutline = False
        Me.dropBtnHoleComp0.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnHoleComp0.Tag = "1"
        UltraToolTipInfo12.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo12, "UltraToolTipInfo12")
        Me.UltraToolTipManager.SetUltraToolTip(Me.dropBtnHoleComp0, UltraToolTipInfo12)
        Me.dropBtnHoleComp0.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerHoles1
        '
        Me.PopupContainerHoles1.PopupControl = Me.GroupBoxHoles1
        '
        'GroupBoxHoles1
        '
        Me.GroupBoxHoles1.Controls.Add(Me.ComboPitch1)
        Me.GroupBoxHoles1.Controls.Add(Me.ComboPitch3)
        Me.GroupBoxHoles1.Controls.Add(Me.ComboPitch2)
        Me.GroupBoxHoles1.Controls.Add(Me.ComboToll3)
        Me.GroupBoxHoles1.Controls.Add(Me.ToggleToll3)
        Me.GroupBoxHoles1.Controls.Add(Me.ComboToll2)
        Me.GroupBoxHoles1.Controls.Add(Me.ToggleToll2)
        Me.GroupBoxHoles1.Controls.Add(Me.ToggleHole1ScrewLen)
        Me.GroupBoxHoles1.Controls.Add(Me.ComboToll1)
        Me.GroupBoxHoles1.Controls.Add(Me.ToggleToll1)
        Me.GroupBoxHoles1.Controls.Add(Me.lblLastHole)
        Me.GroupBoxHoles1.Controls.Add(Me.lblInterHole)
        Me.GroupBoxHoles1.Controls.Add(Me.dropBtnHole3)
        Me.GroupBoxHoles1.Controls.Add(Me.dropBtnHole2)
        Me.GroupBoxHoles1.Controls.Add(Me.lblFirstHole)
        Me.GroupBoxHoles1.Controls.Add(Me.dropBtnHole1)
        resources.ApplyResources(Me.GroupBoxHoles1, "GroupBoxHoles1")
        Me.GroupBoxHoles1.Name = "GroupBoxHoles1"
        Me.GroupBoxHoles1.TabStop = False
        '
        'ComboPitch1
        '
        Me.ComboPitch1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPitch1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPitch1, "ComboPitch1")
        Me.ComboPitch1.Name = "ComboPitch1"
        '
        'ComboPitch3
        '
        Me.ComboPitch3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPitch3.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPitch3, "ComboPitch3")
        Me.ComboPitch3.Name = "ComboPitch3"
        '
        'ComboPitch2
        '
        Me.ComboPitch2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPitch2.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPitch2, "ComboPitch2")
        Me.ComboPitch2.Name = "ComboPitch2"
        '
        'ComboToll3
        '
        Me.ComboToll3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboToll3.FormattingEnabled = True
        Me.ComboToll3.Items.AddRange(New Object() {resources.GetString("ComboToll3.Items"), resources.GetString("ComboToll3.Items1"), resources.GetString("ComboToll3.Items2")})
        resources.ApplyResources(Me.ComboToll3, "ComboToll3")
        Me.ComboToll3.Name = "ComboToll3"
        '
        'ToggleToll3
        '
        resources.ApplyResources(Me.ToggleToll3, "ToggleToll3")
        Me.ToggleToll3.Name = "ToggleToll3"
        Me.ToggleToll3.UseVisualStyleBackColor = True
        '
        'ComboToll2
        '
        Me.ComboToll2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboToll2.FormattingEnabled = True
        Me.ComboToll2.Items.AddRange(New Object() {resources.GetString("ComboToll2.Items"), resources.GetString("ComboToll2.Items1"), resources.GetString("ComboToll2.Items2")})
        resources.ApplyResources(Me.ComboToll2, "ComboToll2")
        Me.ComboToll2.Name = "ComboToll2"
        '
        'ToggleToll2
        '
        resources.ApplyResources(Me.ToggleToll2, "ToggleToll2")
        Me.ToggleToll2.Name = "ToggleToll2"
        Me.ToggleToll2.UseVisualStyleBackColor = True
        '
        'ToggleHole1ScrewLen
        '
        resources.ApplyResources(Me.ToggleHole1ScrewLen, "ToggleHole1ScrewLen")
        Me.ToggleHole1ScrewLen.Name = "ToggleHole1ScrewLen"
        Me.ToggleHole1ScrewLen.UseVisualStyleBackColor = True
        '
        'ComboToll1
        '
        Me.ComboToll1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboToll1.FormattingEnabled = True
        Me.ComboToll1.Items.AddRange(New Object() {resources.GetString("ComboToll1.Items"), resources.GetString("ComboToll1.Items1"), resources.GetString("ComboToll1.Items2")})
        resources.ApplyResources(Me.ComboToll1, "ComboToll1")
        Me.ComboToll1.Name = "ComboToll1"
        '
        'ToggleToll1
        '
        resources.ApplyResources(Me.ToggleToll1, "ToggleToll1")
        Me.ToggleToll1.Name = "ToggleToll1"
        Me.ToggleToll1.UseVisualStyleBackColor = True
        '
        'lblLastHole
        '
        resources.ApplyResources(Me.lblLastHole, "lblLastHole")
        Me.lblLastHole.Name = "lblLastHole"
        '
        'lblInterHole
        '
        resources.ApplyResources(Me.lblInterHole, "lblInterHole")
        Me.lblInterHole.Name = "lblInterHole"
        '
        'dropBtnHole3
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.BackColor2 = System.Drawing.Color.Transparent
        Appearance2.Image = "NoHole.ico"
        Me.dropBtnHole3.Appearance = Appearance2
        Me.dropBtnHole3.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnHole3.ImageList = Me.ImageListHoles
        Me.dropBtnHole3.ImageSize = New System.Drawing.Size(32, 32)
        resources.ApplyResources(Me.dropBtnHole3, "dropBtnHole3")
        Me.dropBtnHole3.Name = "dropBtnHole3"
        Me.dropBtnHole3.PopupItemKey = "GroupBoxLastHole"
        Me.dropBtnHole3.PopupItemProvider = Me.PopupLastHole
        Me.dropBtnHole3.ShowOutline = False
        Me.dropBtnHole3.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnHole3.Tag = "1"
        Me.dropBtnHole3.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ImageListHoles
        '
        Me.ImageListHoles.ImageStream = CType(resources.GetObject("ImageListHoles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListHoles.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListHoles.Images.SetKeyName(0, "NoHole.ico")
        Me.ImageListHoles.Images.SetKeyName(1, "foro pass.ico")
        Me.ImageListHoles.Images.SetKeyName(2, "foro incas pass.ico")
        Me.ImageListHoles.Images.SetKeyName(3, "foro svas pass.ico")
        Me.ImageListHoles.Images.SetKeyName(4, "foro fil pass.ico")
        Me.ImageListHoles.Images.SetKeyName(5, "foro fil punta.ico")
        '
        'PopupLastHole
        '
        Me.PopupLastHole.PopupControl = Me.GroupBoxLastHole
        '
        'GroupBoxLastHole
        '
        Me.GroupBoxLastHole.Controls.Add(Me.OptLastHole3)
        Me.GroupBoxLastHole.Controls.Add(Me.OptLastHole2)
        Me.GroupBoxLastHole.Controls.Add(Me.OptLastHole1)
        Me.GroupBoxLastHole.Controls.Add(Me.OptLastHole0)
        resources.ApplyResources(Me.GroupBoxLastHole, "GroupBoxLastHole")
        Me.GroupBoxLastHole.Name = "GroupBoxLastHole"
        Me.GroupBoxLastHole.TabStop = False
        '
        'OptLastHole3
        '
        resources.ApplyResources(Me.OptLastHole3, "OptLastHole3")
        Me.OptLastHole3.FlatAppearance.BorderSize = 0
        Me.OptLastHole3.ImageList = Me.ImageListHoles
        Me.OptLastHole3.Name = "OptLastHole3"
        Me.OptLastHole3.Tag = "5"
        Me.OptLastHole3.UseVisualStyleBackColor = True
        '
        'OptLastHole2
        '
        resources.ApplyResources(Me.OptLastHole2, "OptLastHole2")
        Me.OptLastHole2.FlatAppearance.BorderSize = 0
        Me.OptLastHole2.ImageList = Me.ImageListHoles
        Me.OptLastHole2.Name = "OptLastHole2"
        Me.OptLastHole2.Tag = "4"
        Me.OptLastHole2.UseVisualStyleBackColor = True
        '
        'OptLastHole1
        '
        resources.ApplyResources(Me.OptLastHole1, "OptLastHole1")
        Me.OptLastHole1.FlatAppearance.BorderSize = 0
        Me.OptLastHole1.ImageList = Me.ImageListHoles
        Me.OptLastHole1.Name = "OptLastHole1"
        Me.OptLastHole1.Tag = "1"
        Me.OptLastHole1.UseVisualStyleBackColor = True
        '
        'OptLastHole0
        '
        resources.ApplyResources(Me.OptLastHole0, "OptLastHole0")
        Me.OptLastHole0.FlatAppearance.BorderSize = 0
        Me.OptLastHole0.ImageList = Me.ImageListHoles
        Me.OptLastHole0.Name = "OptLastHole0"
        Me.OptLastHole0.Tag = "0"
        Me.OptLastHole0.UseVisualStyleBackColor = True
        '
        'dropBtnHole2
        '
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Appearance3.BackColor2 = System.Drawing.Color.Transparent
        Appearance3.Image = "NoHole.ico"
        Me.dropBtnHole2.Appearance = Appearance3
        Me.dropBtnHole2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnHole2.ImageList = Me.ImageListHoles
        Me.dropBtnHole2.ImageSize = New System.Drawing.Size(32, 32)
        resources.ApplyResources(Me.dropBtnHole2, "dropBtnHole2")
        Me.dropBtnHole2.Name = "dropBtnHole2"
        Me.dropBtnHole2.PopupItemKey = "GroupBoxInterHole"
        Me.dropBtnHole2.PopupItemProvider = Me.PopupInterHole
        Me.dropBtnHole2.ShowOutline = False
        Me.dropBtnHole2.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnHole2.Tag = "1"
        Me.dropBtnHole2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupInterHole
        '
        Me.PopupInterHole.PopupControl = Me.GroupBoxInterHole
        '
        'GroupBoxInterHole
        '
        Me.GroupBoxInterHole.Controls.Add(Me.OptInterHole2)
        Me.GroupBoxInterHole.Controls.Add(Me.OptInterHole1)
        Me.GroupBoxInterHole.Controls.Add(Me.OptInterHole0)
        resources.ApplyResources(Me.GroupBoxInterHole, "GroupBoxInterHole")
        Me.GroupBoxInterHole.Name = "GroupBoxInterHole"
        Me.GroupBoxInterHole.TabStop = False
        '
        'OptInterHole2
        '
        resources.ApplyResources(Me.OptInterHole2, "OptInterHole2")
        Me.OptInterHole2.FlatAppearance.BorderSize = 0
        Me.OptInterHole2.ImageList = Me.ImageListHoles
        Me.OptInterHole2.Name = "OptInterHole2"
        Me.OptInterHole2.Tag = "4"
        Me.OptInterHole2.UseVisualStyleBackColor = True
        '
        'OptInterHole1
        '
        resources.ApplyResources(Me.OptInterHole1, "OptInterHole1")
        Me.OptInterHole1.FlatAppearance.BorderSize = 0
        Me.OptInterHole1.ImageList = Me.ImageListHoles
        Me.OptInterHole1.Name = "OptInterHole1"
        Me.OptInterHole1.Tag = "1"
        Me.OptInterHole1.UseVisualStyleBackColor = True
        '
        'OptInterHole0
        '
        resources.ApplyResources(Me.OptInterHole0, "OptInterHole0")
        Me.OptInterHole0.FlatAppearance.BorderSize = 0
        Me.OptInterHole0.ImageList = Me.ImageListHoles
        Me.OptInterHole0.Name = "OptInterHole0"
        Me.OptInterHole0.Tag = "0"
        Me.OptInterHole0.UseVisualStyleBackColor = True
        '
        'lblFirstHole
        '
        resources.ApplyResources(Me.lblFirstHole, "lblFirstHole")
        Me.lblFirstHole.Name = "lblFirstHole"
        '
        'dropBtnHole1
        '
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Appearance4.BackColor2 = System.Drawing.Color.Transparent
        Appearance4.Image = "NoHole.ico"
        Me.dropBtnHole1.Appearance = Appearance4
        Me.dropBtnHole1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnHole1.ImageList = Me.ImageListHoles
        Me.dropBtnHole1.ImageSize = New System.Drawing.Size(32, 32)
        resources.ApplyResources(Me.dropBtnHole1, "dropBtnHole1")
        Me.dropBtnHole1.Name = "dropBtnHole1"
        Me.dropBtnHole1.PopupItemKey = "GroupBoxFirstHole"
        Me.dropBtnHole1.PopupItemProvider = Me.PopupFirstHole
        Me.dropBtnHole1.ShowOutline = False
        Me.dropBtnHole1.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnHole1.Tag = "1"
        Me.dropBtnHole1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupFirstHole
        '
        Me.PopupFirstHole.PopupControl = Me.GroupBoxFirstHole
        '
        'GroupBoxFirstHole
        '
        Me.GroupBoxFirstHole.Controls.Add(Me.OptFirstHole3)
        Me.GroupBoxFirstHole.Controls.Add(Me.OptFirstHole2)
        Me.GroupBoxFirstHole.Controls.Add(Me.OptFirstHole1)
        Me.GroupBoxFirstHole.Controls.Add(Me.OptFirstHole0)
        resources.ApplyResources(Me.GroupBoxFirstHole, "GroupBoxFirstHole")
        Me.GroupBoxFirstHole.Name = "GroupBoxFirstHole"
        Me.GroupBoxFirstHole.TabStop = False
        '
        'OptFirstHole3
        '
        resources.ApplyResources(Me.OptFirstHole3, "OptFirstHole3")
        Me.OptFirstHole3.FlatAppearance.BorderSize = 0
        Me.OptFirstHole3.ImageList = Me.ImageListHoles
        Me.OptFirstHole3.Name = "OptFirstHole3"
        Me.OptFirstHole3.Tag = "4"
        Me.OptFirstHole3.UseVisualStyleBackColor = True
        '
        'OptFirstHole2
        '
        resources.ApplyResources(Me.OptFirstHole2, "OptFirstHole2")
        Me.OptFirstHole2.FlatAppearance.BorderSize = 0
        Me.OptFirstHole2.ImageList = Me.ImageListHoles
        Me.OptFirstHole2.Name = "OptFirstHole2"
        Me.OptFirstHole2.Tag = "2"
        Me.OptFirstHole2.UseVisualStyleBackColor = True
        '
        'OptFirstHole1
        '
        resources.ApplyResources(Me.OptFirstHole1, "OptFirstHole1")
        Me.OptFirstHole1.FlatAppearance.BorderSize = 0
        Me.OptFirstHole1.ImageList = Me.ImageListHoles
        Me.OptFirstHole1.Name = "OptFirstHole1"
        Me.OptFirstHole1.Tag = "1"
        Me.OptFirstHole1.UseVisualStyleBackColor = True
        '
        'OptFirstHole0
        '
        resources.ApplyResources(Me.OptFirstHole0, "OptFirstHole0")
        Me.OptFirstHole0.FlatAppearance.BorderSize = 0
        Me.OptFirstHole0.ImageList = Me.ImageListHoles
        Me.OptFirstHole0.Name = "OptFirstHole0"
        Me.OptFirstHole0.Tag = "0"
        Me.OptFirstHole0.UseVisualStyleBackColor = True
        '
        'dropBtnScrew1
        '
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Appearance5.BackColor2 = System.Drawing.Color.Transparent
        Appearance5.Image = My.Resources.Resources.viti
        Me.dropBtnScrew1.Appearance = Appearance5
        Me.dropBtnScrew1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnScrew1.ImageSize = New System.Drawing.Size(43, 43)
        resources.ApplyResources(Me.dropBtnScrew1, "dropBtnScrew1")
        Me.dropBtnScrew1.Name = "dropBtnScrew1"
        Me.dropBtnScrew1.PopupItemKey = "GrpScreew1"
        Me.dropBtnScrew1.PopupItemProvider = Me.PopUpContainerComp1
        Me.dropBtnScrew1.ShowOutline = False
        Me.dropBtnScrew1.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnScrew1.Tag = "1"
        Me.dropBtnScrew1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopUpContainerComp1
        '
        Me.PopUpContainerComp1.PopupControl = Me.GroupComp1
        '
        'GroupComp1
        '
        Me.GroupComp1.Controls.Add(Me.OptBolt9)
        Me.GroupComp1.Controls.Add(Me.OptBolt4)
        Me.GroupComp1.Controls.Add(Me.OptBolt8)
        Me.GroupComp1.Controls.Add(Me.OptBolt3)
        Me.GroupComp1.Controls.Add(Me.OptBolt7)
        Me.GroupComp1.Controls.Add(Me.OptBolt6)
        Me.GroupComp1.Controls.Add(Me.OptBolt2)
        Me.GroupComp1.Controls.Add(Me.OptBolt5)
        Me.GroupComp1.Controls.Add(Me.OptBolt1)
        Me.GroupComp1.Controls.Add(Me.OptBolt0)
        resources.ApplyResources(Me.GroupComp1, "GroupComp1")
        Me.GroupComp1.Name = "GroupComp1"
        Me.GroupComp1.TabStop = False
        '
        'OptBolt9
        '
        resources.ApplyResources(Me.OptBolt9, "OptBolt9")
        Me.OptBolt9.FlatAppearance.BorderSize = 0
        Me.OptBolt9.Image = My.Resources.Resources.viti_010
        Me.OptBolt9.Name = "OptBolt9"
        Me.OptBolt9.Tag = "10"
        Me.OptBolt9.UseVisualStyleBackColor = True
        '
        'OptBolt4
        '
        resources.ApplyResources(Me.OptBolt4, "OptBolt4")
        Me.OptBolt4.FlatAppearance.BorderSize = 0
        Me.OptBolt4.Image = My.Resources.Resources.viti_05
        Me.OptBolt4.Name = "OptBolt4"
        Me.OptBolt4.Tag = "5"
        Me.OptBolt4.UseVisualStyleBackColor = True
        '
        'OptBolt8
        '
        resources.ApplyResources(Me.OptBolt8, "OptBolt8")
        Me.OptBolt8.FlatAppearance.BorderSize = 0
        Me.OptBolt8.Image = My.Resources.Resources.viti_09
        Me.OptBolt8.Name = "OptBolt8"
        Me.OptBolt8.Tag = "9"
        Me.OptBolt8.UseVisualStyleBackColor = True
        '
        'OptBolt3
        '
        resources.ApplyResources(Me.OptBolt3, "OptBolt3")
        Me.OptBolt3.FlatAppearance.BorderSize = 0
        Me.OptBolt3.Image = My.Resources.Resources.viti_04
        Me.OptBolt3.Name = "OptBolt3"
        Me.OptBolt3.Tag = "4"
        Me.OptBolt3.UseVisualStyleBackColor = True
        '
        'OptBolt7
        '
        resources.ApplyResources(Me.OptBolt7, "OptBolt7")
        Me.OptBolt7.FlatAppearance.BorderSize = 0
        Me.OptBolt7.Image = My.Resources.Resources.viti_08
        Me.OptBolt7.Name = "OptBolt7"
        Me.OptBolt7.Tag = "8"
        Me.OptBolt7.UseVisualStyleBackColor = True
        '
        'OptBolt6
        '
        resources.ApplyResources(Me.OptBolt6, "OptBolt6")
        Me.OptBolt6.FlatAppearance.BorderSize = 0
        Me.OptBolt6.Image = My.Resources.Resources.viti_07
        Me.OptBolt6.Name = "OptBolt6"
        Me.OptBolt6.Tag = "7"
        Me.OptBolt6.UseVisualStyleBackColor = True
        '
        'OptBolt2
        '
        resources.ApplyResources(Me.OptBolt2, "OptBolt2")
        Me.OptBolt2.FlatAppearance.BorderSize = 0
        Me.OptBolt2.Image = My.Resources.Resources.viti_03
        Me.OptBolt2.Name = "OptBolt2"
        Me.OptBolt2.Tag = "3"
        Me.OptBolt2.UseVisualStyleBackColor = True
        '
        'OptBolt5
        '
        resources.ApplyResources(Me.OptBolt5, "OptBolt5")
        Me.OptBolt5.FlatAppearance.BorderSize = 0
        Me.OptBolt5.Image = My.Resources.Resources.viti_06
        Me.OptBolt5.Name = "OptBolt5"
        Me.OptBolt5.Tag = "6"
        Me.OptBolt5.UseVisualStyleBackColor = True
        '
        'OptBolt1
        '
        resources.ApplyResources(Me.OptBolt1, "OptBolt1")
        Me.OptBolt1.FlatAppearance.BorderSize = 0
        Me.OptBolt1.Image = My.Resources.Resources.viti_02
        Me.OptBolt1.Name = "OptBolt1"
        Me.OptBolt1.Tag = "2"
        resources.ApplyResources(UltraToolTipInfo6, "UltraToolTipInfo6")
        Me.UltraToolTipManager.SetUltraToolTip(Me.OptBolt1, UltraToolTipInfo6)
        Me.OptBolt1.UseVisualStyleBackColor = True
        '
        'OptBolt0
        '
        resources.ApplyResources(Me.OptBolt0, "OptBolt0")
        Me.OptBolt0.FlatAppearance.BorderSize = 0
        Me.OptBolt0.Image = My.Resources.Resources.viti_01
        Me.OptBolt0.Name = "OptBolt0"
        Me.OptBolt0.Tag = "1"
        resources.ApplyResources(UltraToolTipInfo7, "UltraToolTipInfo7")
        Me.UltraToolTipManager.SetUltraToolTip(Me.OptBolt0, UltraToolTipInfo7)
        Me.OptBolt0.UseVisualStyleBackColor = True
        '
        'ToggleWasher0
        '
        resources.ApplyResources(Me.ToggleWasher0, "ToggleWasher0")
        Me.ToggleWasher0.FlatAppearance.BorderSize = 0
        Me.ToggleWasher0.Image = My.Resources.Resources.bullonerosetta
        Me.ToggleWasher0.Name = "ToggleWasher0"
        UltraToolTipInfo13.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo13, "UltraToolTipInfo13")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleWasher0, UltraToolTipInfo13)
        Me.ToggleWasher0.UseVisualStyleBackColor = True
        '
        'TogglePlaceOnAllHoles
        '
        resources.ApplyResources(Me.TogglePlaceOnAllHoles, "TogglePlaceOnAllHoles")
        Me.TogglePlaceOnAllHoles.Name = "TogglePlaceOnAllHoles"
        Me.TogglePlaceOnAllHoles.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleHoleAuto2)
        Me.UltraTabPageControl2.Controls.Add(Me.dropBtnHoleComp1)
        Me.UltraTabPageControl2.Controls.Add(Me.dropBtnScrew2)
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleWasher1)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'ToggleHoleAuto2
        '
        resources.ApplyResources(Me.ToggleHoleAuto2, "ToggleHoleAuto2")
        Me.ToggleHoleAuto2.Name = "ToggleHoleAuto2"
        Me.ToggleHoleAuto2.UseVisualStyleBackColor = True
        '
        'dropBtnHoleComp1
        '
        Appearance6.BackColor = System.Drawing.Color.Transparent
        Appearance6.BackColor2 = System.Drawing.Color.Transparent
        Appearance6.Image = My.Resources.Resources.iconafori
        Me.dropBtnHoleComp1.Appearance = Appearance6
        Me.dropBtnHoleComp1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnHoleComp1.ImageSize = New System.Drawing.Size(32, 32)
        resources.ApplyResources(Me.dropBtnHoleComp1, "dropBtnHoleComp1")
        Me.dropBtnHoleComp1.Name = "dropBtnHoleComp1"
        Me.dropBtnHoleComp1.PopupItemKey = "GroupBoxHoles1"
        Me.dropBtnHoleComp1.PopupItemProvider = Me.PopupContainerHoles1
        Me.dropBtnHoleComp1.ShowOutline = False
        Me.dropBtnHoleComp1.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnHoleComp1.Tag = "1"
        UltraToolTipInfo2.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo2, "UltraToolTipInfo2")
        Me.UltraToolTipManager.SetUltraToolTip(Me.dropBtnHoleComp1, UltraToolTipInfo2)
        Me.dropBtnHoleComp1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'dropBtnScrew2
        '
        Appearance7.Image = My.Resources.Resources.viti_011
        Me.dropBtnScrew2.Appearance = Appearance7
        Me.dropBtnScrew2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnScrew2.ImageSize = New System.Drawing.Size(43, 43)
        resources.ApplyResources(Me.dropBtnScrew2, "dropBtnScrew2")
        Me.dropBtnScrew2.Name = "dropBtnScrew2"
        Me.dropBtnScrew2.PopupItemKey = "GroupComp2"
        Me.dropBtnScrew2.PopupItemProvider = Me.PopupContainerComp2
        Me.dropBtnScrew2.ShowOutline = False
        Me.dropBtnScrew2.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnScrew2.Tag = "1"
        Me.dropBtnScrew2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerComp2
        '
        Me.PopupContainerComp2.PopupControl = Me.GroupComp2
        '
        'GroupComp2
        '
        Me.GroupComp2.Controls.Add(Me.OptScrew16)
        Me.GroupComp2.Controls.Add(Me.OptScrew15)
        Me.GroupComp2.Controls.Add(Me.OptScrew11)
        Me.GroupComp2.Controls.Add(Me.OptScrew5)
        Me.GroupComp2.Controls.Add(Me.OptScrew10)
        Me.GroupComp2.Controls.Add(Me.OptScrew4)
        Me.GroupComp2.Controls.Add(Me.OptScrew9)
        Me.GroupComp2.Controls.Add(Me.OptScrew3)
        Me.GroupComp2.Controls.Add(Me.OptScrew14)
        Me.GroupComp2.Controls.Add(Me.OptScrew8)
        Me.GroupComp2.Controls.Add(Me.OptScrew2)
        Me.GroupComp2.Controls.Add(Me.OptScrew13)
        Me.GroupComp2.Controls.Add(Me.OptScrew7)
        Me.GroupComp2.Controls.Add(Me.OptScrew12)
        Me.GroupComp2.Controls.Add(Me.OptScrew1)
        Me.GroupComp2.Controls.Add(Me.OptScrew6)
        Me.GroupComp2.Controls.Add(Me.OptScrew0)
        resources.ApplyResources(Me.GroupComp2, "GroupComp2")
        Me.GroupComp2.Name = "GroupComp2"
        Me.GroupComp2.TabStop = False
        '
        'OptScrew16
        '
        resources.ApplyResources(Me.OptScrew16, "OptScrew16")
        Me.OptScrew16.FlatAppearance.BorderSize = 0
        Me.OptScrew16.Image = My.Resources.Resources.viti_17
        Me.OptScrew16.Name = "OptScrew16"
        Me.OptScrew16.Tag = "17"
        Me.OptScrew16.UseVisualStyleBackColor = True
        '
        'OptScrew15
        '
        resources.ApplyResources(Me.OptScrew15, "OptScrew15")
        Me.OptScrew15.FlatAppearance.BorderSize = 0
        Me.OptScrew15.Image = My.Resources.Resources.viti_016
        Me.OptScrew15.Name = "OptScrew15"
        Me.OptScrew15.Tag = "16"
        Me.OptScrew15.UseVisualStyleBackColor = True
        '
        'OptScrew11
        '
        resources.ApplyResources(Me.OptScrew11, "OptScrew11")
        Me.OptScrew11.FlatAppearance.BorderSize = 0
        Me.OptScrew11.Image = My.Resources.Resources.viti_012
        Me.OptScrew11.Name = "OptScrew11"
        Me.OptScrew11.Tag = "12"
        Me.OptScrew11.UseVisualStyleBackColor = True
        '
        'OptScrew5
        '
        resources.ApplyResources(Me.OptScrew5, "OptScrew5")
        Me.OptScrew5.FlatAppearance.BorderSize = 0
        Me.OptScrew5.Image = My.Resources.Resources.viti_061
        Me.OptScrew5.Name = "OptScrew5"
        Me.OptScrew5.Tag = "6"
        Me.OptScrew5.UseVisualStyleBackColor = True
        '
        'OptScrew10
        '
        resources.ApplyResources(Me.OptScrew10, "OptScrew10")
        Me.OptScrew10.FlatAppearance.BorderSize = 0
        Me.OptScrew10.Image = My.Resources.Resources.viti_0111
        Me.OptScrew10.Name = "OptScrew10"
        Me.OptScrew10.Tag = "11"
        Me.OptScrew10.UseVisualStyleBackColor = True
        '
        'OptScrew4
        '
        resources.ApplyResources(Me.OptScrew4, "OptScrew4")
        Me.OptScrew4.FlatAppearance.BorderSize = 0
        Me.OptScrew4.Image = My.Resources.Resources.viti_051
        Me.OptScrew4.Name = "OptScrew4"
        Me.OptScrew4.Tag = "5"
        Me.OptScrew4.UseVisualStyleBackColor = True
        '
        'OptScrew9
        '
        resources.ApplyResources(Me.OptScrew9, "OptScrew9")
        Me.OptScrew9.FlatAppearance.BorderSize = 0
        Me.OptScrew9.Image = My.Resources.Resources.viti_0101
        Me.OptScrew9.Name = "OptScrew9"
        Me.OptScrew9.Tag = "10"
        Me.OptScrew9.UseVisualStyleBackColor = True
        '
        'OptScrew3
        '
        resources.ApplyResources(Me.OptScrew3, "OptScrew3")
        Me.OptScrew3.FlatAppearance.BorderSize = 0
        Me.OptScrew3.Image = My.Resources.Resources.viti_041
        Me.OptScrew3.Name = "OptScrew3"
        Me.OptScrew3.Tag = "4"
        Me.OptScrew3.UseVisualStyleBackColor = True
        '
        'OptScrew14
        '
        resources.ApplyResources(Me.OptScrew14, "OptScrew14")
        Me.OptScrew14.FlatAppearance.BorderSize = 0
        Me.OptScrew14.Image = My.Resources.Resources.viti_015
        Me.OptScrew14.Name = "OptScrew14"
        Me.OptScrew14.Tag = "15"
        Me.OptScrew14.UseVisualStyleBackColor = True
        '
        'OptScrew8
        '
        resources.ApplyResources(Me.OptScrew8, "OptScrew8")
        Me.OptScrew8.FlatAppearance.BorderSize = 0
        Me.OptScrew8.Image = My.Resources.Resources.viti_091
        Me.OptScrew8.Name = "OptScrew8"
        Me.OptScrew8.Tag = "9"
        Me.OptScrew8.UseVisualStyleBackColor = True
        '
        'OptScrew2
        '
        resources.ApplyResources(Me.OptScrew2, "OptScrew2")
        Me.OptScrew2.FlatAppearance.BorderSize = 0
        Me.OptScrew2.Image = My.Resources.Resources.viti_031
        Me.OptScrew2.Name = "OptScrew2"
        Me.OptScrew2.Tag = "3"
        Me.OptScrew2.UseVisualStyleBackColor = True
        '
        'OptScrew13
        '
        resources.ApplyResources(Me.OptScrew13, "OptScrew13")
        Me.OptScrew13.FlatAppearance.BorderSize = 0
        Me.OptScrew13.Image = My.Resources.Resources.viti_014
        Me.OptScrew13.Name = "OptScrew13"
        Me.OptScrew13.Tag = "14"
        Me.OptScrew13.UseVisualStyleBackColor = True
        '
        'OptScrew7
        '
        resources.ApplyResources(Me.OptScrew7, "OptScrew7")
        Me.OptScrew7.FlatAppearance.BorderSize = 0
        Me.OptScrew7.Image = My.Resources.Resources.viti_081
        Me.OptScrew7.Name = "OptScrew7"
        Me.OptScrew7.Tag = "8"
        Me.OptScrew7.UseVisualStyleBackColor = True
        '
        'OptScrew12
        '
        resources.ApplyResources(Me.OptScrew12, "OptScrew12")
        Me.OptScrew12.FlatAppearance.BorderSize = 0
        Me.OptScrew12.Image = My.Resources.Resources.viti_013
        Me.OptScrew12.Name = "OptScrew12"
        Me.OptScrew12.Tag = "13"
        Me.OptScrew12.UseVisualStyleBackColor = True
        '
        'OptScrew1
        '
        resources.ApplyResources(Me.OptScrew1, "OptScrew1")
        Me.OptScrew1.FlatAppearance.BorderSize = 0
        Me.OptScrew1.Image = My.Resources.Resources.viti_021
        Me.OptScrew1.Name = "OptScrew1"
        Me.OptScrew1.Tag = "2"
        Me.OptScrew1.UseVisualStyleBackColor = True
        '
        'OptScrew6
        '
        resources.ApplyResources(Me.OptScrew6, "OptScrew6")
        Me.OptScrew6.FlatAppearance.BorderSize = 0
        Me.OptScrew6.Image = My.Resources.Resources.viti_071
        Me.OptScrew6.Name = "OptScrew6"
        Me.OptScrew6.Tag = "7"
        Me.OptScrew6.UseVisualStyleBackColor = True
        '
        'OptScrew0
        '
        resources.ApplyResources(Me.OptScrew0, "OptScrew0")
        Me.OptScrew0.FlatAppearance.BorderSize = 0
        Me.OptScrew0.Image = My.Resources.Resources.viti_011
        Me.OptScrew0.Name = "OptScrew0"
        Me.OptScrew0.Tag = "1"
        Me.OptScrew0.UseVisualStyleBackColor = True
        '
        'ToggleWasher1
        '
        resources.ApplyResources(Me.ToggleWasher1, "ToggleWasher1")
        Me.ToggleWasher1.FlatAppearance.BorderSize = 0
        Me.ToggleWasher1.Image = My.Resources.Resources.bullonerosetta
        Me.ToggleWasher1.Name = "ToggleWasher1"
        UltraToolTipInfo3.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo3, "UltraToolTipInfo3")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleWasher1, UltraToolTipInfo3)
        Me.ToggleWasher1.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.ToggleHoleAuto3)
        Me.UltraTabPageControl3.Controls.Add(Me.dropBtnHoleComp2)
        Me.UltraTabPageControl3.Controls.Add(Me.dropBtnScrewND)
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        '
        'ToggleHoleAuto3
        '
        resources.ApplyResources(Me.ToggleHoleAuto3, "ToggleHoleAuto3")
        Me.ToggleHoleAuto3.Name = "ToggleHoleAuto3"
        Me.ToggleHoleAuto3.UseVisualStyleBackColor = True
        '
        'dropBtnHoleComp2
        '
        Appearance8.BackColor = System.Drawing.Color.Transparent
        Appearance8.BackColor2 = System.Drawing.Color.Transparent
        Appearance8.Image = My.Resources.Resources.iconafori
        Me.dropBtnHoleComp2.Appearance = Appearance8
        Me.dropBtnHoleComp2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnHoleComp2.ImageSize = New System.Drawing.Size(32, 32)
        resources.ApplyResources(Me.dropBtnHoleComp2, "dropBtnHoleComp2")
        Me.dropBtnHoleComp2.Name = "dropBtnHoleComp2"
        Me.dropBtnHoleComp2.PopupItemKey = "GroupBoxHoles2"
        Me.dropBtnHoleComp2.PopupItemProvider = Me.PopupContainerHoles2
        Me.dropBtnHoleComp2.ShowOutline = False
        Me.dropBtnHoleComp2.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnHoleComp2.Tag = "1"
        UltraToolTipInfo4.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo4, "UltraToolTipInfo4")
        Me.UltraToolTipManager.SetUltraToolTip(Me.dropBtnHoleComp2, UltraToolTipInfo4)
        Me.dropBtnHoleComp2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerHoles2
        '
        Me.PopupContainerHoles2.PopupControl = Me.GroupBoxHoles2
        '
        'GroupBoxHoles2
        '
        Me.GroupBoxHoles2.Controls.Add(Me.txtHoleLength)
        Me.GroupBoxHoles2.Controls.Add(Me.lblLenHole)
        Me.GroupBoxHoles2.Controls.Add(Me.dropBtnHoleScrewND)
        resources.ApplyResources(Me.GroupBoxHoles2, "GroupBoxHoles2")
        Me.GroupBoxHoles2.Name = "GroupBoxHoles2"
        Me.GroupBoxHoles2.TabStop = False
        '
        'txtHoleLength
        '
        resources.ApplyResources(Me.txtHoleLength, "txtHoleLength")
        Me.txtHoleLength.Name = "txtHoleLength"
        '
        'lblLenHole
        '
        resources.ApplyResources(Me.lblLenHole, "lblLenHole")
        Me.lblLenHole.Name = "lblLenHole"
        '
        'dropBtnHoleScrewND
        '
        Appearance9.BackColor = System.Drawing.Color.Transparent
        Appearance9.BackColor2 = System.Drawing.Color.Transparent
        Appearance9.Image = "NoHole.ico"
        Me.dropBtnHoleScrewND.Appearance = Appearance9
        Me.dropBtnHoleScrewND.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnHoleScrewND.ImageList = Me.ImageListHoles
        Me.dropBtnHoleScrewND.ImageSize = New System.Drawing.Size(32, 32)
        resources.ApplyResources(Me.dropBtnHoleScrewND, "dropBtnHoleScrewND")
        Me.dropBtnHoleScrewND.Name = "dropBtnHoleScrewND"
        Me.dropBtnHoleScrewND.PopupItemKey = "GroupBoxHoleThread"
        Me.dropBtnHoleScrewND.PopupItemProvider = Me.PopupContainerHolesScrewND
        Me.dropBtnHoleScrewND.ShowOutline = False
        Me.dropBtnHoleScrewND.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnHoleScrewND.Tag = "1"
        Me.dropBtnHoleScrewND.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerHolesScrewND
        '
        Me.PopupContainerHolesScrewND.PopupControl = Me.GroupBoxHoleThread
        '
        'GroupBoxHoleThread
        '
        Me.GroupBoxHoleThread.Controls.Add(Me.OptHoleScrewND2)
        Me.GroupBoxHoleThread.Controls.Add(Me.OptHoleScrewND1)
        Me.GroupBoxHoleThread.Controls.Add(Me.OptHoleScrewND0)
        resources.ApplyResources(Me.GroupBoxHoleThread, "GroupBoxHoleThread")
        Me.GroupBoxHoleThread.Name = "GroupBoxHoleThread"
        Me.GroupBoxHoleThread.TabStop = False
        '
        'OptHoleScrewND2
        '
        resources.ApplyResources(Me.OptHoleScrewND2, "OptHoleScrewND2")
        Me.OptHoleScrewND2.FlatAppearance.BorderSize = 0
        Me.OptHoleScrewND2.ImageList = Me.ImageListHoles
        Me.OptHoleScrewND2.Name = "OptHoleScrewND2"
        Me.OptHoleScrewND2.Tag = "5"
        Me.OptHoleScrewND2.UseVisualStyleBackColor = True
        '
        'OptHoleScrewND1
        '
        resources.ApplyResources(Me.OptHoleScrewND1, "OptHoleScrewND1")
        Me.OptHoleScrewND1.FlatAppearance.BorderSize = 0
        Me.OptHoleScrewND1.ImageList = Me.ImageListHoles
        Me.OptHoleScrewND1.Name = "OptHoleScrewND1"
        Me.OptHoleScrewND1.Tag = "4"
        Me.OptHoleScrewND1.UseVisualStyleBackColor = True
        '
        'OptHoleScrewND0
        '
        resources.ApplyResources(Me.OptHoleScrewND0, "OptHoleScrewND0")
        Me.OptHoleScrewND0.FlatAppearance.BorderSize = 0
        Me.OptHoleScrewND0.ImageList = Me.ImageListHoles
        Me.OptHoleScrewND0.Name = "OptHoleScrewND0"
        Me.OptHoleScrewND0.Tag = "0"
        Me.OptHoleScrewND0.UseVisualStyleBackColor = True
        '
        'dropBtnScrewND
        '
        Appearance10.Image = My.Resources.Resources.viti_03
        Me.dropBtnScrewND.Appearance = Appearance10
        Me.dropBtnScrewND.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnScrewND.ImageSize = New System.Drawing.Size(43, 43)
        resources.ApplyResources(Me.dropBtnScrewND, "dropBtnScrewND")
        Me.dropBtnScrewND.Name = "dropBtnScrewND"
        Me.dropBtnScrewND.PopupItemKey = "GroupComp3"
        Me.dropBtnScrewND.PopupItemProvider = Me.PopupContainerComp3
        Me.dropBtnScrewND.ShowOutline = False
        Me.dropBtnScrewND.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnScrewND.Tag = "1"
        Me.dropBtnScrewND.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerComp3
        '
        Me.PopupContainerComp3.PopupControl = Me.GroupComp3
        '
        'GroupComp3
        '
        Me.GroupComp3.Controls.Add(Me.OptScrewND8)
        Me.GroupComp3.Controls.Add(Me.OptScrewND7)
        Me.GroupComp3.Controls.Add(Me.OptScrewND3)
        Me.GroupComp3.Controls.Add(Me.OptScrewND6)
        Me.GroupComp3.Controls.Add(Me.OptScrewND5)
        Me.GroupComp3.Controls.Add(Me.OptScrewND2)
        Me.GroupComp3.Controls.Add(Me.OptScrewND4)
        Me.GroupComp3.Controls.Add(Me.OptScrewND1)
        Me.GroupComp3.Controls.Add(Me.OptScrewND0)
        resources.ApplyResources(Me.GroupComp3, "GroupComp3")
        Me.GroupComp3.Name = "GroupComp3"
        Me.GroupComp3.TabStop = False
        '
        'OptScrewND8
        '
        resources.ApplyResources(Me.OptScrewND8, "OptScrewND8")
        Me.OptScrewND8.FlatAppearance.BorderSize = 0
        Me.OptScrewND8.Image = My.Resources.Resources.vitiND05
        Me.OptScrewND8.Name = "OptScrewND8"
        Me.OptScrewND8.Tag = "9"
        Me.OptScrewND8.UseVisualStyleBackColor = True
        '
        'OptScrewND7
        '
        resources.ApplyResources(Me.OptScrewND7, "OptScrewND7")
        Me.OptScrewND7.FlatAppearance.BorderSize = 0
        Me.OptScrewND7.Image = My.Resources.Resources.vitiND09
        Me.OptScrewND7.Name = "OptScrewND7"
        Me.OptScrewND7.Tag = "8"
        Me.OptScrewND7.UseVisualStyleBackColor = True
        '
        'OptScrewND3
        '
        resources.ApplyResources(Me.OptScrewND3, "OptScrewND3")
        Me.OptScrewND3.FlatAppearance.BorderSize = 0
        Me.OptScrewND3.Image = My.Resources.Resources.vitiND04
        Me.OptScrewND3.Name = "OptScrewND3"
        Me.OptScrewND3.Tag = "4"
        Me.OptScrewND3.UseVisualStyleBackColor = True
        '
        'OptScrewND6
        '
        resources.ApplyResources(Me.OptScrewND6, "OptScrewND6")
        Me.OptScrewND6.FlatAppearance.BorderSize = 0
        Me.OptScrewND6.Image = My.Resources.Resources.vitiND08
        Me.OptScrewND6.Name = "OptScrewND6"
        Me.OptScrewND6.Tag = "7"
        Me.OptScrewND6.UseVisualStyleBackColor = True
        '
        'OptScrewND5
        '
        resources.ApplyResources(Me.OptScrewND5, "OptScrewND5")
        Me.OptScrewND5.FlatAppearance.BorderSize = 0
        Me.OptScrewND5.Image = My.Resources.Resources.vitiND07
        Me.OptScrewND5.Name = "OptScrewND5"
        Me.OptScrewND5.Tag = "6"
        Me.OptScrewND5.UseVisualStyleBackColor = True
        '
        'OptScrewND2
        '
        resources.ApplyResources(Me.OptScrewND2, "OptScrewND2")
        Me.OptScrewND2.FlatAppearance.BorderSize = 0
        Me.OptScrewND2.Image = My.Resources.Resources.vitiND03
        Me.OptScrewND2.Name = "OptScrewND2"
        Me.OptScrewND2.Tag = "3"
        Me.OptScrewND2.UseVisualStyleBackColor = True
        '
        'OptScrewND4
        '
        resources.ApplyResources(Me.OptScrewND4, "OptScrewND4")
        Me.OptScrewND4.FlatAppearance.BorderSize = 0
        Me.OptScrewND4.Image = My.Resources.Resources.vitiND06
        Me.OptScrewND4.Name = "OptScrewND4"
        Me.OptScrewND4.Tag = "5"
        Me.OptScrewND4.UseVisualStyleBackColor = True
        '
        'OptScrewND1
        '
        resources.ApplyResources(Me.OptScrewND1, "OptScrewND1")
        Me.OptScrewND1.FlatAppearance.BorderSize = 0
        Me.OptScrewND1.Image = My.Resources.Resources.vitiND02
        Me.OptScrewND1.Name = "OptScrewND1"
        Me.OptScrewND1.Tag = "2"
        Me.OptScrewND1.UseVisualStyleBackColor = True
        '
        'OptScrewND0
        '
        resources.ApplyResources(Me.OptScrewND0, "OptScrewND0")
        Me.OptScrewND0.FlatAppearance.BorderSize = 0
        Me.OptScrewND0.Image = My.Resources.Resources.vitiND01
        Me.OptScrewND0.Name = "OptScrewND0"
        Me.OptScrewND0.Tag = "1"
        Me.OptScrewND0.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.dropBtnWasher)
        resources.ApplyResources(Me.UltraTabPageControl4, "UltraTabPageControl4")
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        '
        'dropBtnWasher
        '
        Appearance11.Image = My.Resources.Resources.ranella01
        Me.dropBtnWasher.Appearance = Appearance11
        Me.dropBtnWasher.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnWasher.ImageSize = New System.Drawing.Size(43, 43)
        resources.ApplyResources(Me.dropBtnWasher, "dropBtnWasher")
        Me.dropBtnWasher.Name = "dropBtnWasher"
        Me.dropBtnWasher.PopupItemKey = "GroupComp4"
        Me.dropBtnWasher.PopupItemProvider = Me.PopupContainerComp4
        Me.dropBtnWasher.ShowOutline = False
        Me.dropBtnWasher.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnWasher.Tag = "1"
        Me.dropBtnWasher.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerComp4
        '
        Me.PopupContainerComp4.PopupControl = Me.GroupComp4
        '
        'GroupComp4
        '
        Me.GroupComp4.Controls.Add(Me.OptWasher7)
        Me.GroupComp4.Controls.Add(Me.OptWasher6)
        Me.GroupComp4.Controls.Add(Me.OptWasher3)
        Me.GroupComp4.Controls.Add(Me.OptWasher5)
        Me.GroupComp4.Controls.Add(Me.OptWasher2)
        Me.GroupComp4.Controls.Add(Me.OptWasher4)
        Me.GroupComp4.Controls.Add(Me.OptWasher1)
        Me.GroupComp4.Controls.Add(Me.OptWasher0)
        resources.ApplyResources(Me.GroupComp4, "GroupComp4")
        Me.GroupComp4.Name = "GroupComp4"
        Me.GroupComp4.TabStop = False
        '
        'OptWasher7
        '
        resources.ApplyResources(Me.OptWasher7, "OptWasher7")
        Me.OptWasher7.FlatAppearance.BorderSize = 0
        Me.OptWasher7.Image = My.Resources.Resources.ranella08
        Me.OptWasher7.Name = "OptWasher7"
        Me.OptWasher7.Tag = "8"
        Me.OptWasher7.UseVisualStyleBackColor = True
        '
        'OptWasher6
        '
        resources.ApplyResources(Me.OptWasher6, "OptWasher6")
        Me.OptWasher6.FlatAppearance.BorderSize = 0
        Me.OptWasher6.Image = My.Resources.Resources.ranella07
        Me.OptWasher6.Name = "OptWasher6"
        Me.OptWasher6.Tag = "7"
        Me.OptWasher6.UseVisualStyleBackColor = True
        '
        'OptWasher3
        '
        resources.ApplyResources(Me.OptWasher3, "OptWasher3")
        Me.OptWasher3.FlatAppearance.BorderSize = 0
        Me.OptWasher3.Image = My.Resources.Resources.ranella04
        Me.OptWasher3.Name = "OptWasher3"
        Me.OptWasher3.Tag = "4"
        Me.OptWasher3.UseVisualStyleBackColor = True
        '
        'OptWasher5
        '
        resources.ApplyResources(Me.OptWasher5, "OptWasher5")
        Me.OptWasher5.FlatAppearance.BorderSize = 0
        Me.OptWasher5.Image = My.Resources.Resources.ranella06
        Me.OptWasher5.Name = "OptWasher5"
        Me.OptWasher5.Tag = "6"
        Me.OptWasher5.UseVisualStyleBackColor = True
        '
        'OptWasher2
        '
        resources.ApplyResources(Me.OptWasher2, "OptWasher2")
        Me.OptWasher2.FlatAppearance.BorderSize = 0
        Me.OptWasher2.Image = My.Resources.Resources.ranella03
        Me.OptWasher2.Name = "OptWasher2"
        Me.OptWasher2.Tag = "3"
        Me.OptWasher2.UseVisualStyleBackColor = True
        '
        'OptWasher4
        '
        resources.ApplyResources(Me.OptWasher4, "OptWasher4")
        Me.OptWasher4.FlatAppearance.BorderSize = 0
        Me.OptWasher4.Image = My.Resources.Resources.ranella05
        Me.OptWasher4.Name = "OptWasher4"
        Me.OptWasher4.Tag = "5"
        Me.OptWasher4.UseVisualStyleBackColor = True
        '
        'OptWasher1
        '
        resources.ApplyResources(Me.OptWasher1, "OptWasher1")
        Me.OptWasher1.FlatAppearance.BorderSize = 0
        Me.OptWasher1.Image = My.Resources.Resources.ranella02
        Me.OptWasher1.Name = "OptWasher1"
        Me.OptWasher1.Tag = "2"
        Me.OptWasher1.UseVisualStyleBackColor = True
        '
        'OptWasher0
        '
        resources.ApplyResources(Me.OptWasher0, "OptWasher0")
        Me.OptWasher0.FlatAppearance.BorderSize = 0
        Me.OptWasher0.Image = My.Resources.Resources.ranella01
        Me.OptWasher0.Name = "OptWasher0"
        Me.OptWasher0.Tag = "1"
        Me.OptWasher0.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.dropBtnNuts)
        resources.ApplyResources(Me.UltraTabPageControl5, "UltraTabPageControl5")
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        '
        'dropBtnNuts
        '
        Appearance12.Image = My.Resources.Resources.dado01
        Me.dropBtnNuts.Appearance = Appearance12
        Me.dropBtnNuts.ButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton
        Me.dropBtnNuts.ImageSize = New System.Drawing.Size(43, 43)
        resources.ApplyResources(Me.dropBtnNuts, "dropBtnNuts")
        Me.dropBtnNuts.Name = "dropBtnNuts"
        Me.dropBtnNuts.PopupItemKey = "GroupComp5"
        Me.dropBtnNuts.PopupItemProvider = Me.PopUpContainerNuts
        Me.dropBtnNuts.ShowOutline = False
        Me.dropBtnNuts.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnNuts.Tag = "1"
        Me.dropBtnNuts.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopUpContainerNuts
        '
        Me.PopUpContainerNuts.DropDownResizeHandleStyle = Infragistics.Win.DropDownResizeHandleStyle.DiagonalResize
        Me.PopUpContainerNuts.PopupControl = Me.UltraListViewNuts
        '
        'UltraListViewNuts
        '
        Appearance13.BackColorAlpha = Infragistics.Win.Alpha.Transparent
        Appearance13.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Me.UltraListViewNuts.Appearance = Appearance13
        Me.UltraListViewNuts.ItemSettings.HideSelection = False
        Me.UltraListViewNuts.ItemSettings.HotTracking = True
        Appearance14.ForeColor = System.Drawing.Color.Black
        Me.UltraListViewNuts.ItemSettings.SelectedAppearance = Appearance14
        Me.UltraListViewNuts.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.[Single]
        resources.ApplyResources(Me.UltraListViewNuts, "UltraListViewNuts")
        Me.UltraListViewNuts.Name = "UltraListViewNuts"
        Me.UltraListViewNuts.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Thumbnails
        Me.UltraListViewNuts.ViewSettingsIcons.ImageSize = New System.Drawing.Size(0, 0)
        Me.UltraListViewNuts.ViewSettingsIcons.Spacing = New System.Drawing.Size(1, 1)
        Me.UltraListViewNuts.ViewSettingsThumbnails.ImageSize = New System.Drawing.Size(0, 0)
        Me.UltraListViewNuts.ViewSettingsThumbnails.Spacing = New System.Drawing.Size(1, 1)
        '
        'GroupNuts
        '
        Me.GroupNuts.Controls.Add(Me.OptNut9)
        Me.GroupNuts.Controls.Add(Me.OptNut5)
        Me.GroupNuts.Controls.Add(Me.OptNut7)
        Me.GroupNuts.Controls.Add(Me.OptNut1)
        Me.GroupNuts.Controls.Add(Me.OptNut6)
        Me.GroupNuts.Controls.Add(Me.OptNut8)
        Me.GroupNuts.Controls.Add(Me.OptNut3)
        Me.GroupNuts.Controls.Add(Me.OptNut4)
        Me.GroupNuts.Controls.Add(Me.OptNut2)
        Me.GroupNuts.Controls.Add(Me.OptNut0)
        resources.ApplyResources(Me.GroupNuts, "GroupNuts")
        Me.GroupNuts.Name = "GroupNuts"
        Me.GroupNuts.TabStop = False
        '
        'OptNut9
        '
        resources.ApplyResources(Me.OptNut9, "OptNut9")
        Me.OptNut9.FlatAppearance.BorderSize = 0
        Me.OptNut9.Image = My.Resources.Resources.dado10
        Me.OptNut9.Name = "OptNut9"
        Me.OptNut9.Tag = "10"
        Me.OptNut9.UseVisualStyleBackColor = True
        '
        'OptNut5
        '
        resources.ApplyResources(Me.OptNut5, "OptNut5")
        Me.OptNut5.FlatAppearance.BorderSize = 0
        Me.OptNut5.Image = My.Resources.Resources.dado07
        Me.OptNut5.Name = "OptNut5"
        Me.OptNut5.Tag = "6"
        Me.OptNut5.UseVisualStyleBackColor = True
        '
        'OptNut7
        '
        resources.ApplyResources(Me.OptNut7, "OptNut7")
        Me.OptNut7.FlatAppearance.BorderSize = 0
        Me.OptNut7.Image = My.Resources.Resources.dado09
        Me.OptNut7.Name = "OptNut7"
        Me.OptNut7.Tag = "8"
        Me.OptNut7.UseVisualStyleBackColor = True
        '
        'OptNut1
        '
        resources.ApplyResources(Me.OptNut1, "OptNut1")
        Me.OptNut1.FlatAppearance.BorderSize = 0
        Me.OptNut1.Image = My.Resources.Resources.dado02
        Me.OptNut1.Name = "OptNut1"
        Me.OptNut1.Tag = "2"
        Me.OptNut1.UseVisualStyleBackColor = True
        '
        'OptNut6
        '
        resources.ApplyResources(Me.OptNut6, "OptNut6")
        Me.OptNut6.FlatAppearance.BorderSize = 0
        Me.OptNut6.Image = My.Resources.Resources.dado08
        Me.OptNut6.Name = "OptNut6"
        Me.OptNut6.Tag = "7"
        Me.OptNut6.UseVisualStyleBackColor = True
        '
        'OptNut8
        '
        resources.ApplyResources(Me.OptNut8, "OptNut8")
        Me.OptNut8.FlatAppearance.BorderSize = 0
        Me.OptNut8.Image = My.Resources.Resources.dado05
        Me.OptNut8.Name = "OptNut8"
        Me.OptNut8.Tag = "9"
        Me.OptNut8.UseVisualStyleBackColor = True
        '
        'OptNut3
        '
        resources.ApplyResources(Me.OptNut3, "OptNut3")
        Me.OptNut3.FlatAppearance.BorderSize = 0
        Me.OptNut3.Image = My.Resources.Resources.dado04
        Me.OptNut3.Name = "OptNut3"
        Me.OptNut3.Tag = "4"
        Me.OptNut3.UseVisualStyleBackColor = True
        '
        'OptNut4
        '
        resources.ApplyResources(Me.OptNut4, "OptNut4")
        Me.OptNut4.FlatAppearance.BorderSize = 0
        Me.OptNut4.Image = My.Resources.Resources.dado06
        Me.OptNut4.Name = "OptNut4"
        Me.OptNut4.Tag = "5"
        Me.OptNut4.UseVisualStyleBackColor = True
        '
        'OptNut2
        '
        resources.ApplyResources(Me.OptNut2, "OptNut2")
        Me.OptNut2.FlatAppearance.BorderSize = 0
        Me.OptNut2.Image = My.Resources.Resources.dado03
        Me.OptNut2.Name = "OptNut2"
        Me.OptNut2.Tag = "3"
        Me.OptNut2.UseVisualStyleBackColor = True
        '
        'OptNut0
        '
        resources.ApplyResources(Me.OptNut0, "OptNut0")
        Me.OptNut0.FlatAppearance.BorderSize = 0
        Me.OptNut0.Image = My.Resources.Resources.dado01
        Me.OptNut0.Name = "OptNut0"
        Me.OptNut0.Tag = "1"
        Me.OptNut0.UseVisualStyleBackColor = False
        '
        'ComboNorma
        '
        Me.ComboNorma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNorma.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNorma, "ComboNorma")
        Me.ComboNorma.Name = "ComboNorma"
        '
        'btnApply
        '
        Me.btnApply.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        resources.ApplyResources(UltraToolTipInfo8, "UltraToolTipInfo8")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnApply, UltraToolTipInfo8)
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        resources.ApplyResources(UltraToolTipInfo9, "UltraToolTipInfo9")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnOk, UltraToolTipInfo9)
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        resources.ApplyResources(UltraToolTipInfo10, "UltraToolTipInfo10")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnCancel, UltraToolTipInfo10)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        resources.ApplyResources(UltraToolTipInfo11, "UltraToolTipInfo11")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnInfo, UltraToolTipInfo11)
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'TabData
        '
        Me.TabData.Controls.Add(Me.TabPageBOM)
        Me.TabData.Controls.Add(Me.TabPageCustom)
        resources.ApplyResources(Me.TabData, "TabData")
        Me.TabData.Name = "TabData"
        Me.TabData.SelectedIndex = 0
        '
        'TabPageBOM
        '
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
        resources.ApplyResources(Me.TabPageBOM, "TabPageBOM")
        Me.TabPageBOM.Name = "TabPageBOM"
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Name = "Label35"
        '
        'ComboPartName
        '
        Me.ComboPartName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPartName.DropDownWidth = 160
        Me.ComboPartName.FormattingEnabled = True
        Me.ComboPartName.Items.AddRange(New Object() {resources.GetString("ComboPartName.Items"), resources.GetString("ComboPartName.Items1"), resources.GetString("ComboPartName.Items2")})
        resources.ApplyResources(Me.ComboPartName, "ComboPartName")
        Me.ComboPartName.Name = "ComboPartName"
        '
        'txtDescr
        '
        Me.txtDescr.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtDescr, "txtDescr")
        Me.txtDescr.Name = "txtDescr"
        '
        'txtBOMPrefix
        '
        resources.ApplyResources(Me.txtBOMPrefix, "txtBOMPrefix")
        Me.txtBOMPrefix.Name = "txtBOMPrefix"
        '
        'txtPN
        '
        Me.txtPN.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtPN, "txtPN")
        Me.txtPN.Name = "txtPN"
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Name = "lblDescription"
        '
        'lblPN
        '
        resources.ApplyResources(Me.lblPN, "lblPN")
        Me.lblPN.BackColor = System.Drawing.Color.Transparent
        Me.lblPN.Name = "lblPN"
        '
        'ComboPNMode
        '
        Me.ComboPNMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNMode.DropDownWidth = 250
        Me.ComboPNMode.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPNMode, "ComboPNMode")
        Me.ComboPNMode.Name = "ComboPNMode"
        '
        'ToggleBOM
        '
        resources.ApplyResources(Me.ToggleBOM, "ToggleBOM")
        Me.ToggleBOM.BackColor = System.Drawing.Color.Transparent
        Me.ToggleBOM.Name = "ToggleBOM"
        Me.ToggleBOM.UseVisualStyleBackColor = False
        '
        'TogglePNPrefix
        '
        resources.ApplyResources(Me.TogglePNPrefix, "TogglePNPrefix")
        Me.TogglePNPrefix.BackColor = System.Drawing.Color.Transparent
        Me.TogglePNPrefix.Name = "TogglePNPrefix"
        Me.TogglePNPrefix.UseVisualStyleBackColor = False
        '
        'TabPageCustom
        '
        Me.TabPageCustom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageCustom.Controls.Add(Me.ComboCustomTitles)
        Me.TabPageCustom.Controls.Add(Me.ComboCustomValues)
        Me.TabPageCustom.Controls.Add(Me.GridCustom)
        resources.ApplyResources(Me.TabPageCustom, "TabPageCustom")
        Me.TabPageCustom.Name = "TabPageCustom"
        Me.TabPageCustom.UseVisualStyleBackColor = True
        '
        'ComboCustomTitles
        '
        Me.ComboCustomTitles.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomTitles, "ComboCustomTitles")
        Me.ComboCustomTitles.Name = "ComboCustomTitles"
        '
        'ComboCustomValues
        '
        Me.ComboCustomValues.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomValues, "ComboCustomValues")
        Me.ComboCustomValues.Name = "ComboCustomValues"
        '
        'GridCustom
        '
        Me.GridCustom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.GridCustom, "GridCustom")
        Me.GridCustom.Name = "GridCustom"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.StatusLabelDatFile})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.ShowItemToolTips = True
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.AutoToolTip = True
        Me.StatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabel.Image = My.Resources.Resources.EditTable
        Me.StatusLabel.Name = "StatusLabel"
        '
        'StatusLabelDatFile
        '
        Me.StatusLabelDatFile.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusLabelDatFile.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedInner
        Me.StatusLabelDatFile.Image = My.Resources.Resources.EditTable
        Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
        resources.ApplyResources(Me.StatusLabelDatFile, "StatusLabelDatFile")
        Me.StatusLabelDatFile.Spring = True
        '
        'GroupData
        '
        Me.GroupData.Controls.Add(Me.ToggleAssembly)
        Me.GroupData.Controls.Add(Me.ToggleAuto)
        Me.GroupData.Controls.Add(Me.ComboMaterial)
        Me.GroupData.Controls.Add(Me.ComboLength)
        Me.GroupData.Controls.Add(Me.ComboMeasure)
        Me.GroupData.Controls.Add(Me.ComboNormative)
        Me.GroupData.Controls.Add(Me.lblMaterial)
        Me.GroupData.Controls.Add(Me.lblLength)
        Me.GroupData.Controls.Add(Me.lblMeasure)
        Me.GroupData.Controls.Add(Me.lblNorme)
        Me.GroupData.Controls.Add(Me.txtLength)
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        '
        'ToggleAssembly
        '
        resources.ApplyResources(Me.ToggleAssembly, "ToggleAssembly")
        Me.ToggleAssembly.Name = "ToggleAssembly"
        Me.ToggleAssembly.UseVisualStyleBackColor = True
        '
        'ToggleAuto
        '
        resources.ApplyResources(Me.ToggleAuto, "ToggleAuto")
        Me.ToggleAuto.Name = "ToggleAuto"
        Me.ToggleAuto.UseVisualStyleBackColor = True
        '
        'ComboMaterial
        '
        Me.ComboMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterial.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterial, "ComboMaterial")
        Me.ComboMaterial.Name = "ComboMaterial"
        '
        'ComboLength
        '
        Me.ComboLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLength.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLength, "ComboLength")
        Me.ComboLength.Name = "ComboLength"
        '
        'ComboMeasure
        '
        Me.ComboMeasure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMeasure.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMeasure, "ComboMeasure")
        Me.ComboMeasure.Name = "ComboMeasure"
        '
        'ComboNormative
        '
        Me.ComboNormative.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormative.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNormative, "ComboNormative")
        Me.ComboNormative.Name = "ComboNormative"
        '
        'lblMaterial
        '
        resources.ApplyResources(Me.lblMaterial, "lblMaterial")
        Me.lblMaterial.Name = "lblMaterial"
        '
        'lblLength
        '
        resources.ApplyResources(Me.lblLength, "lblLength")
        Me.lblLength.Name = "lblLength"
        '
        'lblMeasure
        '
        resources.ApplyResources(Me.lblMeasure, "lblMeasure")
        Me.lblMeasure.Name = "lblMeasure"
        '
        'lblNorme
        '
        resources.ApplyResources(Me.lblNorme, "lblNorme")
        Me.lblNorme.Name = "lblNorme"
        '
        'txtLength
        '
        resources.ApplyResources(Me.txtLength, "txtLength")
        Me.txtLength.Name = "txtLength"
        '
        'UltraToolTipManager
        '
        Me.UltraToolTipManager.ContainingControl = Me
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        UltraToolTipInfo1.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        resources.ApplyResources(UltraToolTipInfo1, "UltraToolTipInfo1")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleTriBall, UltraToolTipInfo1)
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'btnTriBall
        '
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        resources.ApplyResources(UltraToolTipInfo5, "UltraToolTipInfo5")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnTriBall, UltraToolTipInfo5)
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'PanelLicExpired
        '
        Me.PanelLicExpired.Controls.Add(Me.Label2)
        Me.PanelLicExpired.Controls.Add(Me.lblLicExpired)
        Me.PanelLicExpired.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.PanelLicExpired, "PanelLicExpired")
        Me.PanelLicExpired.Name = "PanelLicExpired"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblLicExpired
        '
        resources.ApplyResources(Me.lblLicExpired, "lblLicExpired")
        Me.lblLicExpired.Name = "lblLicExpired"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = My.Resources.Resources.Warning48
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'TabTypes
        '
        Appearance15.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.TabTypes.ClientAreaAppearance = Appearance15
        Me.TabTypes.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl1)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl2)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl3)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl4)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl5)
        resources.ApplyResources(Me.TabTypes, "TabTypes")
        Me.TabTypes.Name = "TabTypes"
        Me.TabTypes.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.TogglePlaceOnAllHoles})
        Me.TabTypes.SharedControlsPage = Me.UltraTabSharedControlsPage1
        UltraTab1.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        UltraTab2.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        UltraTab3.TabPage = Me.UltraTabPageControl3
        resources.ApplyResources(UltraTab3, "UltraTab3")
        UltraTab3.ForceApplyResources = ""
        UltraTab4.TabPage = Me.UltraTabPageControl4
        resources.ApplyResources(UltraTab4, "UltraTab4")
        UltraTab4.ForceApplyResources = ""
        UltraTab5.TabPage = Me.UltraTabPageControl5
        resources.ApplyResources(UltraTab5, "UltraTab5")
        UltraTab5.ForceApplyResources = ""
        Me.TabTypes.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.TogglePlaceOnAllHoles)
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'GroupSettings
        '
        Me.GroupSettings.Controls.Add(Me.btnDeleteSetting)
        Me.GroupSettings.Controls.Add(Me.btnApplySetting)
        Me.GroupSettings.Controls.Add(Me.BtnSaveSettings)
        Me.GroupSettings.Controls.Add(Me.ComboSettings)
        resources.ApplyResources(Me.GroupSettings, "GroupSettings")
        Me.GroupSettings.Name = "GroupSettings"
        Me.GroupSettings.TabStop = False
        '
        'btnDeleteSetting
        '
        resources.ApplyResources(Me.btnDeleteSetting, "btnDeleteSetting")
        Me.btnDeleteSetting.FlatAppearance.BorderSize = 0
        Me.btnDeleteSetting.Image = My.Resources.Resources._02_del_imp
        Me.btnDeleteSetting.Name = "btnDeleteSetting"
        Me.btnDeleteSetting.UseVisualStyleBackColor = True
        '
        'btnApplySetting
        '
        resources.ApplyResources(Me.btnApplySetting, "btnApplySetting")
        Me.btnApplySetting.FlatAppearance.BorderSize = 0
        Me.btnApplySetting.Image = My.Resources.Resources._03_appl_imp
        Me.btnApplySetting.Name = "btnApplySetting"
        Me.btnApplySetting.UseVisualStyleBackColor = True
        '
        'BtnSaveSettings
        '
        Me.BtnSaveSettings.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.BtnSaveSettings, "BtnSaveSettings")
        Me.BtnSaveSettings.Image = My.Resources.Resources._01_add_imp
        Me.BtnSaveSettings.Name = "BtnSaveSettings"
        Me.BtnSaveSettings.UseVisualStyleBackColor = True
        '
        'ComboSettings
        '
        Me.ComboSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSettings.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSettings, "ComboSettings")
        Me.ComboSettings.Name = "ComboSettings"
        '
        'dlgFasteners
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UltraListViewNuts)
        Me.Controls.Add(Me.GroupSettings)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.TabTypes)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.PanelLicExpired)
        Me.Controls.Add(Me.GroupBoxLastHole)
        Me.Controls.Add(Me.GroupBoxInterHole)
        Me.Controls.Add(Me.GroupBoxFirstHole)
        Me.Controls.Add(Me.GroupBoxHoleThread)
        Me.Controls.Add(Me.GroupBoxHoles1)
        Me.Controls.Add(Me.GroupBoxHoles2)
        Me.Controls.Add(Me.GroupData)
        Me.Controls.Add(Me.GroupNuts)
        Me.Controls.Add(Me.GroupComp4)
        Me.Controls.Add(Me.GroupComp3)
        Me.Controls.Add(Me.GroupComp2)
        Me.Controls.Add(Me.GroupComp1)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.ComboNorma)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgFasteners"
        Me.ShowInTaskbar = False
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.GroupBoxHoles1.ResumeLayout(False)
        Me.GroupBoxHoles1.PerformLayout()
        Me.GroupBoxLastHole.ResumeLayout(False)
        Me.GroupBoxInterHole.ResumeLayout(False)
        Me.GroupBoxFirstHole.ResumeLayout(False)
        Me.GroupComp1.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.GroupComp2.ResumeLayout(False)
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        Me.GroupBoxHoles2.ResumeLayout(False)
        Me.GroupBoxHoles2.PerformLayout()
        Me.GroupBoxHoleThread.ResumeLayout(False)
        Me.GroupComp3.ResumeLayout(False)
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.GroupComp4.ResumeLayout(False)
        Me.UltraTabPageControl5.ResumeLayout(False)
        CType(Me.UltraListViewNuts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupNuts.ResumeLayout(False)
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        Me.PanelLicExpired.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTypes.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.PerformLayout()
        Me.GroupSettings.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
