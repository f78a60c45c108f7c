Partial Class dlgAssembly
    Inherits System.Windows.Forms.Form

    'ATTENZIONE: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgAssembly))
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Set the Selected Material for All the Components", Infragistics.Win.ToolTipImage.Default, "TriBall State", Infragistics.Win.DefaultableBoolean.[True])
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Calculate Length", Infragistics.Win.ToolTipImage.Info, "Settings", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Calculate Length", Infragistics.Win.ToolTipImage.Default, "Impostazioni", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Toggle TriBall Status", Infragistics.Win.ToolTipImage.Default, "Impostazioni", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Apply", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo6 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Apply and Exit", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo7 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Exit", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo8 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Info about this Tool...", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo9 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Enable/Disable Triball at the closing of the dialog", Infragistics.Win.ToolTipImage.Default, "TriBall State", Infragistics.Win.DefaultableBoolean.[True])
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ToggleHoleAuto = New System.Windows.Forms.CheckBox()
        Me.ToggleAllMaterial = New System.Windows.Forms.CheckBox()
        Me.ToggleAuto = New System.Windows.Forms.CheckBox()
        Me.dropBtnHoleComp = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerHoles = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupBoxHoles1 = New System.Windows.Forms.GroupBox()
        Me.ComboPitch3 = New System.Windows.Forms.ComboBox()
        Me.ComboToll3 = New System.Windows.Forms.ComboBox()
        Me.ToggleToll3 = New System.Windows.Forms.CheckBox()
        Me.ComboPitch2 = New System.Windows.Forms.ComboBox()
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
        Me.OptFirstHole2 = New System.Windows.Forms.RadioButton()
        Me.OptFirstHole1 = New System.Windows.Forms.RadioButton()
        Me.OptFirstHole0 = New System.Windows.Forms.RadioButton()
        Me.TabData = New System.Windows.Forms.TabControl()
        Me.TabPageBOMAss = New System.Windows.Forms.TabPage()
        Me.PicAss = New System.Windows.Forms.PictureBox()
        Me.txtAssUserName = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtAssDescr = New System.Windows.Forms.TextBox()
        Me.txtAssPN = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboAssExpansion = New System.Windows.Forms.ComboBox()
        Me.ToggleAssBOM = New System.Windows.Forms.CheckBox()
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
        Me.ComboMaterialScrew = New System.Windows.Forms.ComboBox()
        Me.ComboLength = New System.Windows.Forms.ComboBox()
        Me.ComboMeasure = New System.Windows.Forms.ComboBox()
        Me.ComboNormativeScrew = New System.Windows.Forms.ComboBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.lblMeasure = New System.Windows.Forms.Label()
        Me.lblNorme = New System.Windows.Forms.Label()
        Me.dropBtnScrew = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.ImageListScrewLat = New System.Windows.Forms.ImageList(Me.components)
        Me.PopUpContainerScrew = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupScrew = New System.Windows.Forms.GroupBox()
        Me.OptScrew16 = New System.Windows.Forms.RadioButton()
        Me.OptScrew14 = New System.Windows.Forms.RadioButton()
        Me.OptScrew13 = New System.Windows.Forms.RadioButton()
        Me.OptScrew12 = New System.Windows.Forms.RadioButton()
        Me.OptScrew11 = New System.Windows.Forms.RadioButton()
        Me.OptScrew10 = New System.Windows.Forms.RadioButton()
        Me.OptScrew9 = New System.Windows.Forms.RadioButton()
        Me.OptScrew8 = New System.Windows.Forms.RadioButton()
        Me.OptScrew7 = New System.Windows.Forms.RadioButton()
        Me.OptScrew6 = New System.Windows.Forms.RadioButton()
        Me.OptScrew5 = New System.Windows.Forms.RadioButton()
        Me.OptScrew4 = New System.Windows.Forms.RadioButton()
        Me.OptScrew3 = New System.Windows.Forms.RadioButton()
        Me.OptScrew2 = New System.Windows.Forms.RadioButton()
        Me.OptScrew1 = New System.Windows.Forms.RadioButton()
        Me.OptScrew0 = New System.Windows.Forms.RadioButton()
        Me.OptBolt3 = New System.Windows.Forms.RadioButton()
        Me.OptBolt1 = New System.Windows.Forms.RadioButton()
        Me.OptBolt0 = New System.Windows.Forms.RadioButton()
        Me.btnCalcLen = New System.Windows.Forms.Button()
        Me.dropPartIntersection = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerIntersections = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.UltraListViewIntersection = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.PicWasher2A = New System.Windows.Forms.PictureBox()
        Me.PicWasher1A = New System.Windows.Forms.PictureBox()
        Me.PicWasher1 = New System.Windows.Forms.PictureBox()
        Me.PicNut = New System.Windows.Forms.PictureBox()
        Me.txtDist = New System.Windows.Forms.TextBox()
        Me.PicWasher2 = New System.Windows.Forms.PictureBox()
        Me.PicScrew = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.TabDataW1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ComboPartNameW1 = New System.Windows.Forms.ComboBox()
        Me.txtDescrW1 = New System.Windows.Forms.TextBox()
        Me.txtBOMPrefixW1 = New System.Windows.Forms.TextBox()
        Me.txtPNW1 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ComboPNModeW1 = New System.Windows.Forms.ComboBox()
        Me.ToggleBOMW1 = New System.Windows.Forms.CheckBox()
        Me.TogglePNPrefixW1 = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GridCustomW1 = New System.Windows.Forms.DataGridView()
        Me.ToggleWasher1Active = New System.Windows.Forms.CheckBox()
        Me.ComboMaterialWasher1 = New System.Windows.Forms.ComboBox()
        Me.lblMeasureNotFound1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboNormativeWasher1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dropBtnWasher1 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.ImageWasherLat = New System.Windows.Forms.ImageList(Me.components)
        Me.PopupContainerWasher1 = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupWasher1 = New System.Windows.Forms.GroupBox()
        Me.OptWasher1_7 = New System.Windows.Forms.RadioButton()
        Me.OptWasher1_2 = New System.Windows.Forms.RadioButton()
        Me.OptWasher1_1 = New System.Windows.Forms.RadioButton()
        Me.OptWasher1_0 = New System.Windows.Forms.RadioButton()
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.TabDataW1A = New System.Windows.Forms.TabControl()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ComboPartNameW1A = New System.Windows.Forms.ComboBox()
        Me.txtDescrW1A = New System.Windows.Forms.TextBox()
        Me.txtBOMPrefixW1A = New System.Windows.Forms.TextBox()
        Me.txtPNW1A = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboPNModeW1A = New System.Windows.Forms.ComboBox()
        Me.ToggleBOMW1A = New System.Windows.Forms.CheckBox()
        Me.TogglePNPrefixW1A = New System.Windows.Forms.CheckBox()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.GridCustomW1A = New System.Windows.Forms.DataGridView()
        Me.ToggleWasher1AActive = New System.Windows.Forms.CheckBox()
        Me.ComboMaterialWasher1A = New System.Windows.Forms.ComboBox()
        Me.lblMeasureNotFound1A = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ComboNormativeWasher1A = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.dropBtnWasher1A = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerWasher1A = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupWasher1A = New System.Windows.Forms.GroupBox()
        Me.OptWasher1A_7 = New System.Windows.Forms.RadioButton()
        Me.OptWasher1A_2 = New System.Windows.Forms.RadioButton()
        Me.OptWasher1A_1 = New System.Windows.Forms.RadioButton()
        Me.OptWasher1A_0 = New System.Windows.Forms.RadioButton()
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.TabDataW2A = New System.Windows.Forms.TabControl()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.ComboPartNameW2A = New System.Windows.Forms.ComboBox()
        Me.txtDescrW2A = New System.Windows.Forms.TextBox()
        Me.txtBOMPrefixW2A = New System.Windows.Forms.TextBox()
        Me.txtPNW2A = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ComboPNModeW2A = New System.Windows.Forms.ComboBox()
        Me.ToggleBOMW2A = New System.Windows.Forms.CheckBox()
        Me.TogglePNPrefixW2A = New System.Windows.Forms.CheckBox()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.GridCustomW2A = New System.Windows.Forms.DataGridView()
        Me.ToggleWasher2AActive = New System.Windows.Forms.CheckBox()
        Me.ComboMaterialWasher2A = New System.Windows.Forms.ComboBox()
        Me.lblMeasureNotFound2A = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ComboNormativeWasher2A = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.dropBtnWasher2A = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerWasher2A = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupWasher2A = New System.Windows.Forms.GroupBox()
        Me.OptWasher2A_7 = New System.Windows.Forms.RadioButton()
        Me.OptWasher2A_2 = New System.Windows.Forms.RadioButton()
        Me.OptWasher2A_1 = New System.Windows.Forms.RadioButton()
        Me.OptWasher2A_0 = New System.Windows.Forms.RadioButton()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.TabDataW2 = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.ComboPartNameW2 = New System.Windows.Forms.ComboBox()
        Me.txtDescrW2 = New System.Windows.Forms.TextBox()
        Me.txtBOMPrefixW2 = New System.Windows.Forms.TextBox()
        Me.txtPNW2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ComboPNModeW2 = New System.Windows.Forms.ComboBox()
        Me.ToggleBOMW2 = New System.Windows.Forms.CheckBox()
        Me.TogglePNPrefixW2 = New System.Windows.Forms.CheckBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GridCustomW2 = New System.Windows.Forms.DataGridView()
        Me.lblMeasureNotFound2 = New System.Windows.Forms.Label()
        Me.ToggleWasher2Active = New System.Windows.Forms.CheckBox()
        Me.ComboMaterialWasher2 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboNormativeWasher2 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dropBtnWasher2 = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerWasher2 = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupWasher2 = New System.Windows.Forms.GroupBox()
        Me.OptWasher2_7 = New System.Windows.Forms.RadioButton()
        Me.OptWasher2_2 = New System.Windows.Forms.RadioButton()
        Me.OptWasher2_1 = New System.Windows.Forms.RadioButton()
        Me.OptWasher2_0 = New System.Windows.Forms.RadioButton()
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.TabDataN = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.ComboPartNameN = New System.Windows.Forms.ComboBox()
        Me.txtDescrN = New System.Windows.Forms.TextBox()
        Me.txtBOMPrefixN = New System.Windows.Forms.TextBox()
        Me.txtPNN = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComboPNModeN = New System.Windows.Forms.ComboBox()
        Me.ToggleBOMN = New System.Windows.Forms.CheckBox()
        Me.TogglePNPrefixN = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GridCustomN = New System.Windows.Forms.DataGridView()
        Me.lblMeasureNotFound3 = New System.Windows.Forms.Label()
        Me.ToggleNutActive = New System.Windows.Forms.CheckBox()
        Me.ComboMaterialNut = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboNormativeNut = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dropBtnNut = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.ImageListNutLat = New System.Windows.Forms.ImageList(Me.components)
        Me.PopuplContainerNut = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupNut = New System.Windows.Forms.GroupBox()
        Me.OptNut9 = New System.Windows.Forms.RadioButton()
        Me.OptNut5 = New System.Windows.Forms.RadioButton()
        Me.OptNut7 = New System.Windows.Forms.RadioButton()
        Me.OptNut1 = New System.Windows.Forms.RadioButton()
        Me.OptNut6 = New System.Windows.Forms.RadioButton()
        Me.OptNut8 = New System.Windows.Forms.RadioButton()
        Me.OptNut4 = New System.Windows.Forms.RadioButton()
        Me.OptNut2 = New System.Windows.Forms.RadioButton()
        Me.OptNut0 = New System.Windows.Forms.RadioButton()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.TabTypes = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.ComboNorma = New System.Windows.Forms.ComboBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupSettings = New System.Windows.Forms.GroupBox()
        Me.btnDeleteSetting = New System.Windows.Forms.Button()
        Me.btnApplySetting = New System.Windows.Forms.Button()
        Me.BtnSaveSettings = New System.Windows.Forms.Button()
        Me.ComboSettings = New System.Windows.Forms.ComboBox()
        Me.UltraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.TogglePlaceOnAllHoles = New System.Windows.Forms.CheckBox()
        Me.ComboCustomTitlesW1 = New System.Windows.Forms.ComboBox()
        Me.ComboCustomValuesW1 = New System.Windows.Forms.ComboBox()
        Me.ComboCustomTitlesW1A = New System.Windows.Forms.ComboBox()
        Me.ComboCustomValuesW1A = New System.Windows.Forms.ComboBox()
        Me.ComboCustomTitlesW2A = New System.Windows.Forms.ComboBox()
        Me.ComboCustomValuesW2A = New System.Windows.Forms.ComboBox()
        Me.ComboCustomTitlesW2 = New System.Windows.Forms.ComboBox()
        Me.ComboCustomValuesW2 = New System.Windows.Forms.ComboBox()
        Me.ComboCustomTitlesN = New System.Windows.Forms.ComboBox()
        Me.ComboCustomValuesN = New System.Windows.Forms.ComboBox()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.GroupBoxHoles1.SuspendLayout()
        Me.GroupBoxLastHole.SuspendLayout()
        Me.GroupBoxInterHole.SuspendLayout()
        Me.GroupBoxFirstHole.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.TabPageBOMAss.SuspendLayout()
        CType(Me.PicAss, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupScrew.SuspendLayout()
        CType(Me.UltraListViewIntersection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWasher2A, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWasher1A, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWasher1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicNut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWasher2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicScrew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.TabDataW1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.GridCustomW1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupWasher1.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        Me.TabDataW1A.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        CType(Me.GridCustomW1A, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupWasher1A.SuspendLayout()
        Me.UltraTabPageControl7.SuspendLayout()
        Me.TabDataW2A.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        CType(Me.GridCustomW2A, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupWasher2A.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.TabDataW2.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        CType(Me.GridCustomW2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupWasher2.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.TabDataN.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.GridCustomN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupNut.SuspendLayout()
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTypes.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        Me.GroupSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleHoleAuto)
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleAllMaterial)
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleAuto)
        Me.UltraTabPageControl2.Controls.Add(Me.dropBtnHoleComp)
        Me.UltraTabPageControl2.Controls.Add(Me.TabData)
        Me.UltraTabPageControl2.Controls.Add(Me.ComboMaterialScrew)
        Me.UltraTabPageControl2.Controls.Add(Me.ComboLength)
        Me.UltraTabPageControl2.Controls.Add(Me.ComboMeasure)
        Me.UltraTabPageControl2.Controls.Add(Me.ComboNormativeScrew)
        Me.UltraTabPageControl2.Controls.Add(Me.lblMaterial)
        Me.UltraTabPageControl2.Controls.Add(Me.lblLength)
        Me.UltraTabPageControl2.Controls.Add(Me.lblMeasure)
        Me.UltraTabPageControl2.Controls.Add(Me.lblNorme)
        Me.UltraTabPageControl2.Controls.Add(Me.dropBtnScrew)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'ToggleHoleAuto
        '
        resources.ApplyResources(Me.ToggleHoleAuto, "ToggleHoleAuto")
        Me.ToggleHoleAuto.Name = "ToggleHoleAuto"
        Me.ToggleHoleAuto.UseVisualStyleBackColor = True
        '
        'ToggleAllMaterial
        '
        resources.ApplyResources(Me.ToggleAllMaterial, "ToggleAllMaterial")
        Me.ToggleAllMaterial.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAllMaterial.Name = "ToggleAllMaterial"
        UltraToolTipInfo1.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        resources.ApplyResources(UltraToolTipInfo1, "UltraToolTipInfo9")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleAllMaterial, UltraToolTipInfo1)
        Me.ToggleAllMaterial.UseVisualStyleBackColor = False
        '
        'ToggleAuto
        '
        resources.ApplyResources(Me.ToggleAuto, "ToggleAuto")
        Me.ToggleAuto.Name = "ToggleAuto"
        Me.ToggleAuto.UseVisualStyleBackColor = True
        '
        'dropBtnHoleComp
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.BackColor2 = System.Drawing.Color.Transparent
        Appearance1.Image = My.Resources.Resources.iconafori
        Me.dropBtnHoleComp.Appearance = Appearance1
        Me.dropBtnHoleComp.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button
        Me.dropBtnHoleComp.ImageSize = New System.Drawing.Size(32, 32)
        resources.ApplyResources(Me.dropBtnHoleComp, "dropBtnHoleComp")
        Me.dropBtnHoleComp.Name = "dropBtnHoleComp"
        Me.dropBtnHoleComp.PopupItemKey = "GroupBoxHoles1"
        Me.dropBtnHoleComp.PopupItemProvider = Me.PopupContainerHoles
        Me.dropBtnHoleComp.ShowOutline = False
        Me.dropBtnHoleComp.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnHoleComp.Tag = "1"
        Me.dropBtnHoleComp.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerHoles
        '
        Me.PopupContainerHoles.PopupControl = Me.GroupBoxHoles1
        '
        'GroupBoxHoles1
        '
        Me.GroupBoxHoles1.Controls.Add(Me.ComboPitch3)
        Me.GroupBoxHoles1.Controls.Add(Me.ComboToll3)
        Me.GroupBoxHoles1.Controls.Add(Me.ToggleToll3)
        Me.GroupBoxHoles1.Controls.Add(Me.ComboPitch2)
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
        'ComboPitch3
        '
        Me.ComboPitch3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPitch3.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPitch3, "ComboPitch3")
        Me.ComboPitch3.Name = "ComboPitch3"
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
        'ComboPitch2
        '
        Me.ComboPitch2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPitch2.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPitch2, "ComboPitch2")
        Me.ComboPitch2.Name = "ComboPitch2"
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
        Me.dropBtnHole3.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button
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
        Me.dropBtnHole2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button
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
        Me.dropBtnHole1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button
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
        Me.GroupBoxFirstHole.Controls.Add(Me.OptFirstHole2)
        Me.GroupBoxFirstHole.Controls.Add(Me.OptFirstHole1)
        Me.GroupBoxFirstHole.Controls.Add(Me.OptFirstHole0)
        resources.ApplyResources(Me.GroupBoxFirstHole, "GroupBoxFirstHole")
        Me.GroupBoxFirstHole.Name = "GroupBoxFirstHole"
        Me.GroupBoxFirstHole.TabStop = False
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
        'TabData
        '
        Me.TabData.Controls.Add(Me.TabPageBOMAss)
        Me.TabData.Controls.Add(Me.TabPageBOM)
        Me.TabData.Controls.Add(Me.TabPageCustom)
        resources.ApplyResources(Me.TabData, "TabData")
        Me.TabData.Name = "TabData"
        Me.TabData.SelectedIndex = 0
        '
        'TabPageBOMAss
        '
        Me.TabPageBOMAss.BackColor = System.Drawing.Color.LightYellow
        Me.TabPageBOMAss.Controls.Add(Me.PicAss)
        Me.TabPageBOMAss.Controls.Add(Me.txtAssUserName)
        Me.TabPageBOMAss.Controls.Add(Me.Label15)
        Me.TabPageBOMAss.Controls.Add(Me.txtAssDescr)
        Me.TabPageBOMAss.Controls.Add(Me.txtAssPN)
        Me.TabPageBOMAss.Controls.Add(Me.Label13)
        Me.TabPageBOMAss.Controls.Add(Me.Label14)
        Me.TabPageBOMAss.Controls.Add(Me.ComboAssExpansion)
        Me.TabPageBOMAss.Controls.Add(Me.ToggleAssBOM)
        resources.ApplyResources(Me.TabPageBOMAss, "TabPageBOMAss")
        Me.TabPageBOMAss.Name = "TabPageBOMAss"
        '
        'PicAss
        '
        Me.PicAss.BackColor = System.Drawing.Color.Transparent
        Me.PicAss.Image = My.Resources.Resources.TreeAss
        resources.ApplyResources(Me.PicAss, "PicAss")
        Me.PicAss.Name = "PicAss"
        Me.PicAss.TabStop = False
        '
        'txtAssUserName
        '
        Me.txtAssUserName.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtAssUserName, "txtAssUserName")
        Me.txtAssUserName.Name = "txtAssUserName"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Name = "Label15"
        '
        'txtAssDescr
        '
        Me.txtAssDescr.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtAssDescr, "txtAssDescr")
        Me.txtAssDescr.Name = "txtAssDescr"
        '
        'txtAssPN
        '
        Me.txtAssPN.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtAssPN, "txtAssPN")
        Me.txtAssPN.Name = "txtAssPN"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Name = "Label13"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Name = "Label14"
        '
        'ComboAssExpansion
        '
        Me.ComboAssExpansion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboAssExpansion.DropDownWidth = 250
        Me.ComboAssExpansion.FormattingEnabled = True
        Me.ComboAssExpansion.Items.AddRange(New Object() {resources.GetString("ComboAssExpansion.Items"), resources.GetString("ComboAssExpansion.Items1")})
        resources.ApplyResources(Me.ComboAssExpansion, "ComboAssExpansion")
        Me.ComboAssExpansion.Name = "ComboAssExpansion"
        '
        'ToggleAssBOM
        '
        resources.ApplyResources(Me.ToggleAssBOM, "ToggleAssBOM")
        Me.ToggleAssBOM.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAssBOM.Name = "ToggleAssBOM"
        Me.ToggleAssBOM.UseVisualStyleBackColor = False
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
        'ComboMaterialScrew
        '
        Me.ComboMaterialScrew.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialScrew.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterialScrew, "ComboMaterialScrew")
        Me.ComboMaterialScrew.Name = "ComboMaterialScrew"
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
        'ComboNormativeScrew
        '
        Me.ComboNormativeScrew.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormativeScrew.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNormativeScrew, "ComboNormativeScrew")
        Me.ComboNormativeScrew.Name = "ComboNormativeScrew"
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
        'dropBtnScrew
        '
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Appearance5.BackColor2 = System.Drawing.Color.Transparent
        Appearance5.Image = "testa001.png"
        Me.dropBtnScrew.Appearance = Appearance5
        Me.dropBtnScrew.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.dropBtnScrew.ImageList = Me.ImageListScrewLat
        Me.dropBtnScrew.ImageSize = New System.Drawing.Size(58, 113)
        resources.ApplyResources(Me.dropBtnScrew, "dropBtnScrew")
        Me.dropBtnScrew.Name = "dropBtnScrew"
        Me.dropBtnScrew.PopupItemKey = "GroupScrew"
        Me.dropBtnScrew.PopupItemProvider = Me.PopUpContainerScrew
        Me.dropBtnScrew.Tag = "1"
        Me.dropBtnScrew.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ImageListScrewLat
        '
        Me.ImageListScrewLat.ImageStream = CType(resources.GetObject("ImageListScrewLat.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListScrewLat.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListScrewLat.Images.SetKeyName(0, "testa001.png")
        Me.ImageListScrewLat.Images.SetKeyName(1, "testa002.png")
        Me.ImageListScrewLat.Images.SetKeyName(2, "CancelSetting.ico")
        Me.ImageListScrewLat.Images.SetKeyName(3, "testa003.png")
        Me.ImageListScrewLat.Images.SetKeyName(4, "testa004.png")
        Me.ImageListScrewLat.Images.SetKeyName(5, "testa005.png")
        Me.ImageListScrewLat.Images.SetKeyName(6, "testa006.png")
        Me.ImageListScrewLat.Images.SetKeyName(7, "testa007.png")
        Me.ImageListScrewLat.Images.SetKeyName(8, "testa008.png")
        Me.ImageListScrewLat.Images.SetKeyName(9, "testa009.png")
        Me.ImageListScrewLat.Images.SetKeyName(10, "testa010.png")
        Me.ImageListScrewLat.Images.SetKeyName(11, "testa011.png")
        Me.ImageListScrewLat.Images.SetKeyName(12, "testa012.png")
        Me.ImageListScrewLat.Images.SetKeyName(13, "testa013.png")
        Me.ImageListScrewLat.Images.SetKeyName(14, "testa014.png")
        Me.ImageListScrewLat.Images.SetKeyName(15, "testa015.png")
        Me.ImageListScrewLat.Images.SetKeyName(16, "testa016.png")
        Me.ImageListScrewLat.Images.SetKeyName(17, "testa017.png")
        Me.ImageListScrewLat.Images.SetKeyName(18, "testa018.png")
        Me.ImageListScrewLat.Images.SetKeyName(19, "testa020.png")
        Me.ImageListScrewLat.Images.SetKeyName(20, "testa020.png")
        '
        'PopUpContainerScrew
        '
        Me.PopUpContainerScrew.PopupControl = Me.GroupScrew
        '
        'GroupScrew
        '
        Me.GroupScrew.Controls.Add(Me.OptScrew16)
        Me.GroupScrew.Controls.Add(Me.OptScrew14)
        Me.GroupScrew.Controls.Add(Me.OptScrew13)
        Me.GroupScrew.Controls.Add(Me.OptScrew12)
        Me.GroupScrew.Controls.Add(Me.OptScrew11)
        Me.GroupScrew.Controls.Add(Me.OptScrew10)
        Me.GroupScrew.Controls.Add(Me.OptScrew9)
        Me.GroupScrew.Controls.Add(Me.OptScrew8)
        Me.GroupScrew.Controls.Add(Me.OptScrew7)
        Me.GroupScrew.Controls.Add(Me.OptScrew6)
        Me.GroupScrew.Controls.Add(Me.OptScrew5)
        Me.GroupScrew.Controls.Add(Me.OptScrew4)
        Me.GroupScrew.Controls.Add(Me.OptScrew3)
        Me.GroupScrew.Controls.Add(Me.OptScrew2)
        Me.GroupScrew.Controls.Add(Me.OptScrew1)
        Me.GroupScrew.Controls.Add(Me.OptScrew0)
        Me.GroupScrew.Controls.Add(Me.OptBolt3)
        Me.GroupScrew.Controls.Add(Me.OptBolt1)
        Me.GroupScrew.Controls.Add(Me.OptBolt0)
        resources.ApplyResources(Me.GroupScrew, "GroupScrew")
        Me.GroupScrew.Name = "GroupScrew"
        Me.GroupScrew.TabStop = False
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
        'OptScrew14
        '
        resources.ApplyResources(Me.OptScrew14, "OptScrew14")
        Me.OptScrew14.FlatAppearance.BorderSize = 0
        Me.OptScrew14.Image = My.Resources.Resources.viti_015
        Me.OptScrew14.Name = "OptScrew14"
        Me.OptScrew14.Tag = "15"
        Me.OptScrew14.UseVisualStyleBackColor = True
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
        'OptScrew12
        '
        resources.ApplyResources(Me.OptScrew12, "OptScrew12")
        Me.OptScrew12.FlatAppearance.BorderSize = 0
        Me.OptScrew12.Image = My.Resources.Resources.viti_013
        Me.OptScrew12.Name = "OptScrew12"
        Me.OptScrew12.Tag = "13"
        Me.OptScrew12.UseVisualStyleBackColor = True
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
        'OptScrew10
        '
        resources.ApplyResources(Me.OptScrew10, "OptScrew10")
        Me.OptScrew10.FlatAppearance.BorderSize = 0
        Me.OptScrew10.Image = My.Resources.Resources.viti_0111
        Me.OptScrew10.Name = "OptScrew10"
        Me.OptScrew10.Tag = "11"
        Me.OptScrew10.UseVisualStyleBackColor = True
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
        'OptScrew8
        '
        resources.ApplyResources(Me.OptScrew8, "OptScrew8")
        Me.OptScrew8.FlatAppearance.BorderSize = 0
        Me.OptScrew8.Image = My.Resources.Resources.viti_091
        Me.OptScrew8.Name = "OptScrew8"
        Me.OptScrew8.Tag = "9"
        Me.OptScrew8.UseVisualStyleBackColor = True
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
        'OptScrew6
        '
        resources.ApplyResources(Me.OptScrew6, "OptScrew6")
        Me.OptScrew6.FlatAppearance.BorderSize = 0
        Me.OptScrew6.Image = My.Resources.Resources.viti_071
        Me.OptScrew6.Name = "OptScrew6"
        Me.OptScrew6.Tag = "7"
        Me.OptScrew6.UseVisualStyleBackColor = True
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
        'OptScrew4
        '
        resources.ApplyResources(Me.OptScrew4, "OptScrew4")
        Me.OptScrew4.FlatAppearance.BorderSize = 0
        Me.OptScrew4.Image = My.Resources.Resources.viti_051
        Me.OptScrew4.Name = "OptScrew4"
        Me.OptScrew4.Tag = "5"
        Me.OptScrew4.UseVisualStyleBackColor = True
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
        'OptScrew2
        '
        resources.ApplyResources(Me.OptScrew2, "OptScrew2")
        Me.OptScrew2.FlatAppearance.BorderSize = 0
        Me.OptScrew2.Image = My.Resources.Resources.viti_031
        Me.OptScrew2.Name = "OptScrew2"
        Me.OptScrew2.Tag = "3"
        Me.OptScrew2.UseVisualStyleBackColor = True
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
        'OptScrew0
        '
        resources.ApplyResources(Me.OptScrew0, "OptScrew0")
        Me.OptScrew0.FlatAppearance.BorderSize = 0
        Me.OptScrew0.Image = My.Resources.Resources.viti_011
        Me.OptScrew0.Name = "OptScrew0"
        Me.OptScrew0.Tag = "1"
        Me.OptScrew0.UseVisualStyleBackColor = True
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
        'OptBolt1
        '
        resources.ApplyResources(Me.OptBolt1, "OptBolt1")
        Me.OptBolt1.FlatAppearance.BorderSize = 0
        Me.OptBolt1.Image = My.Resources.Resources.viti_02
        Me.OptBolt1.Name = "OptBolt1"
        Me.OptBolt1.Tag = "2"
        Me.OptBolt1.UseVisualStyleBackColor = True
        '
        'OptBolt0
        '
        resources.ApplyResources(Me.OptBolt0, "OptBolt0")
        Me.OptBolt0.FlatAppearance.BorderSize = 0
        Me.OptBolt0.Image = My.Resources.Resources.viti_01
        Me.OptBolt0.Name = "OptBolt0"
        Me.OptBolt0.Tag = "1"
        Me.OptBolt0.UseVisualStyleBackColor = True
        '
        'btnCalcLen
        '
        Me.btnCalcLen.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnCalcLen, "btnCalcLen")
        Me.btnCalcLen.Image = My.Resources.Resources.tb04b_wizard
        Me.btnCalcLen.Name = "btnCalcLen"
        UltraToolTipInfo2.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo2, "UltraToolTipInfo7")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnCalcLen, UltraToolTipInfo2)
        Me.btnCalcLen.UseVisualStyleBackColor = True
        '
        'dropPartIntersection
        '
        Appearance6.Image = My.Resources.Resources.tb04b_wizard
        Me.dropPartIntersection.Appearance = Appearance6
        Me.dropPartIntersection.ImageSize = New System.Drawing.Size(0, 0)
        resources.ApplyResources(Me.dropPartIntersection, "dropPartIntersection")
        Me.dropPartIntersection.Name = "dropPartIntersection"
        Me.dropPartIntersection.PopupItemKey = "UltraListViewIntersection"
        Me.dropPartIntersection.PopupItemProvider = Me.PopupContainerIntersections
        Me.dropPartIntersection.RightAlignPopup = Infragistics.Win.DefaultableBoolean.[False]
        Me.dropPartIntersection.Tag = "1"
        resources.ApplyResources(UltraToolTipInfo3, "UltraToolTipInfo8")
        Me.UltraToolTipManager.SetUltraToolTip(Me.dropPartIntersection, UltraToolTipInfo3)
        '
        'PopupContainerIntersections
        '
        Me.PopupContainerIntersections.DropDownResizeHandleStyle = Infragistics.Win.DropDownResizeHandleStyle.DiagonalResize
        Me.PopupContainerIntersections.PopupControl = Me.UltraListViewIntersection
        '
        'UltraListViewIntersection
        '
        Appearance7.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Appearance7.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Me.UltraListViewIntersection.Appearance = Appearance7
        Me.UltraListViewIntersection.ItemSettings.HideSelection = False
        Me.UltraListViewIntersection.ItemSettings.HotTracking = True
        Appearance8.ForeColor = System.Drawing.Color.Black
        Me.UltraListViewIntersection.ItemSettings.SelectedAppearance = Appearance8
        Me.UltraListViewIntersection.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.[Single]
        resources.ApplyResources(Me.UltraListViewIntersection, "UltraListViewIntersection")
        Me.UltraListViewIntersection.Name = "UltraListViewIntersection"
        Me.UltraListViewIntersection.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.UltraListViewIntersection.ViewSettingsDetails.FullRowSelect = True
        Me.UltraListViewIntersection.ViewSettingsIcons.ImageSize = New System.Drawing.Size(0, 0)
        Me.UltraListViewIntersection.ViewSettingsIcons.Spacing = New System.Drawing.Size(1, 1)
        Me.UltraListViewIntersection.ViewSettingsThumbnails.ImageSize = New System.Drawing.Size(65, 43)
        Me.UltraListViewIntersection.ViewSettingsThumbnails.Spacing = New System.Drawing.Size(1, 1)
        '
        'PicWasher2A
        '
        Me.PicWasher2A.Image = My.Resources.Resources.ranella001
        resources.ApplyResources(Me.PicWasher2A, "PicWasher2A")
        Me.PicWasher2A.Name = "PicWasher2A"
        Me.PicWasher2A.TabStop = False
        '
        'PicWasher1A
        '
        Me.PicWasher1A.Image = My.Resources.Resources.ranella001
        resources.ApplyResources(Me.PicWasher1A, "PicWasher1A")
        Me.PicWasher1A.Name = "PicWasher1A"
        Me.PicWasher1A.TabStop = False
        '
        'PicWasher1
        '
        Me.PicWasher1.Image = My.Resources.Resources.ranella001
        resources.ApplyResources(Me.PicWasher1, "PicWasher1")
        Me.PicWasher1.Name = "PicWasher1"
        Me.PicWasher1.TabStop = False
        '
        'PicNut
        '
        resources.ApplyResources(Me.PicNut, "PicNut")
        Me.PicNut.Name = "PicNut"
        Me.PicNut.TabStop = False
        '
        'txtDist
        '
        resources.ApplyResources(Me.txtDist, "txtDist")
        Me.txtDist.Name = "txtDist"
        '
        'PicWasher2
        '
        Me.PicWasher2.Image = My.Resources.Resources.ranella001
        resources.ApplyResources(Me.PicWasher2, "PicWasher2")
        Me.PicWasher2.Name = "PicWasher2"
        Me.PicWasher2.TabStop = False
        '
        'PicScrew
        '
        Me.PicScrew.Image = My.Resources.Resources.testa003
        resources.ApplyResources(Me.PicScrew, "PicScrew")
        Me.PicScrew.Name = "PicScrew"
        Me.PicScrew.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.TabDataW1)
        Me.UltraTabPageControl3.Controls.Add(Me.ToggleWasher1Active)
        Me.UltraTabPageControl3.Controls.Add(Me.ComboMaterialWasher1)
        Me.UltraTabPageControl3.Controls.Add(Me.lblMeasureNotFound1)
        Me.UltraTabPageControl3.Controls.Add(Me.Label2)
        Me.UltraTabPageControl3.Controls.Add(Me.ComboNormativeWasher1)
        Me.UltraTabPageControl3.Controls.Add(Me.Label1)
        Me.UltraTabPageControl3.Controls.Add(Me.dropBtnWasher1)
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        '
        'TabDataW1
        '
        Me.TabDataW1.Controls.Add(Me.TabPage1)
        Me.TabDataW1.Controls.Add(Me.TabPage2)
        resources.ApplyResources(Me.TabDataW1, "TabDataW1")
        Me.TabDataW1.Name = "TabDataW1"
        Me.TabDataW1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage1.Controls.Add(Me.Label22)
        Me.TabPage1.Controls.Add(Me.ComboPartNameW1)
        Me.TabPage1.Controls.Add(Me.txtDescrW1)
        Me.TabPage1.Controls.Add(Me.txtBOMPrefixW1)
        Me.TabPage1.Controls.Add(Me.txtPNW1)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.ComboPNModeW1)
        Me.TabPage1.Controls.Add(Me.ToggleBOMW1)
        Me.TabPage1.Controls.Add(Me.TogglePNPrefixW1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Name = "Label22"
        '
        'ComboPartNameW1
        '
        Me.ComboPartNameW1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPartNameW1.DropDownWidth = 160
        Me.ComboPartNameW1.FormattingEnabled = True
        Me.ComboPartNameW1.Items.AddRange(New Object() {resources.GetString("ComboPartNameW1.Items"), resources.GetString("ComboPartNameW1.Items1"), resources.GetString("ComboPartNameW1.Items2")})
        resources.ApplyResources(Me.ComboPartNameW1, "ComboPartNameW1")
        Me.ComboPartNameW1.Name = "ComboPartNameW1"
        '
        'txtDescrW1
        '
        Me.txtDescrW1.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtDescrW1, "txtDescrW1")
        Me.txtDescrW1.Name = "txtDescrW1"
        '
        'txtBOMPrefixW1
        '
        resources.ApplyResources(Me.txtBOMPrefixW1, "txtBOMPrefixW1")
        Me.txtBOMPrefixW1.Name = "txtBOMPrefixW1"
        '
        'txtPNW1
        '
        Me.txtPNW1.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtPNW1, "txtPNW1")
        Me.txtPNW1.Name = "txtPNW1"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Name = "Label7"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Name = "Label8"
        '
        'ComboPNModeW1
        '
        Me.ComboPNModeW1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNModeW1.DropDownWidth = 250
        Me.ComboPNModeW1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPNModeW1, "ComboPNModeW1")
        Me.ComboPNModeW1.Name = "ComboPNModeW1"
        '
        'ToggleBOMW1
        '
        resources.ApplyResources(Me.ToggleBOMW1, "ToggleBOMW1")
        Me.ToggleBOMW1.BackColor = System.Drawing.Color.Transparent
        Me.ToggleBOMW1.Name = "ToggleBOMW1"
        Me.ToggleBOMW1.UseVisualStyleBackColor = False
        '
        'TogglePNPrefixW1
        '
        resources.ApplyResources(Me.TogglePNPrefixW1, "TogglePNPrefixW1")
        Me.TogglePNPrefixW1.BackColor = System.Drawing.Color.Transparent
        Me.TogglePNPrefixW1.Name = "TogglePNPrefixW1"
        Me.TogglePNPrefixW1.UseVisualStyleBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage2.Controls.Add(Me.ComboCustomTitlesW1)
        Me.TabPage2.Controls.Add(Me.ComboCustomValuesW1)
        Me.TabPage2.Controls.Add(Me.GridCustomW1)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GridCustomW1
        '
        Me.GridCustomW1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.GridCustomW1, "GridCustomW1")
        Me.GridCustomW1.Name = "GridCustomW1"
        '
        'ToggleWasher1Active
        '
        resources.ApplyResources(Me.ToggleWasher1Active, "ToggleWasher1Active")
        Me.ToggleWasher1Active.Checked = True
        Me.ToggleWasher1Active.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleWasher1Active.Name = "ToggleWasher1Active"
        Me.ToggleWasher1Active.UseVisualStyleBackColor = True
        '
        'ComboMaterialWasher1
        '
        Me.ComboMaterialWasher1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialWasher1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterialWasher1, "ComboMaterialWasher1")
        Me.ComboMaterialWasher1.Name = "ComboMaterialWasher1"
        '
        'lblMeasureNotFound1
        '
        resources.ApplyResources(Me.lblMeasureNotFound1, "lblMeasureNotFound1")
        Me.lblMeasureNotFound1.Name = "lblMeasureNotFound1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ComboNormativeWasher1
        '
        Me.ComboNormativeWasher1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormativeWasher1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNormativeWasher1, "ComboNormativeWasher1")
        Me.ComboNormativeWasher1.Name = "ComboNormativeWasher1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'dropBtnWasher1
        '
        Appearance9.Image = "ranella001.png"
        Appearance9.ImageHAlign = Infragistics.Win.HAlign.Right
        Me.dropBtnWasher1.Appearance = Appearance9
        Me.dropBtnWasher1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.dropBtnWasher1.ImageList = Me.ImageWasherLat
        Me.dropBtnWasher1.ImageSize = New System.Drawing.Size(20, 115)
        resources.ApplyResources(Me.dropBtnWasher1, "dropBtnWasher1")
        Me.dropBtnWasher1.Name = "dropBtnWasher1"
        Me.dropBtnWasher1.PopupItemKey = "GroupWasher"
        Me.dropBtnWasher1.PopupItemProvider = Me.PopupContainerWasher1
        Me.dropBtnWasher1.ShowOutline = False
        Me.dropBtnWasher1.Tag = "1"
        Me.dropBtnWasher1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ImageWasherLat
        '
        Me.ImageWasherLat.ImageStream = CType(resources.GetObject("ImageWasherLat.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageWasherLat.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageWasherLat.Images.SetKeyName(0, "ranella001.png")
        Me.ImageWasherLat.Images.SetKeyName(1, "ranella002.png")
        Me.ImageWasherLat.Images.SetKeyName(2, "ranella003.png")
        Me.ImageWasherLat.Images.SetKeyName(3, "CancelSetting.ico")
        Me.ImageWasherLat.Images.SetKeyName(4, "CancelSetting.ico")
        Me.ImageWasherLat.Images.SetKeyName(5, "CancelSetting.ico")
        Me.ImageWasherLat.Images.SetKeyName(6, "CancelSetting.ico")
        Me.ImageWasherLat.Images.SetKeyName(7, "ranella004.png")
        '
        'PopupContainerWasher1
        '
        Me.PopupContainerWasher1.PopupControl = Me.GroupWasher1
        '
        'GroupWasher1
        '
        Me.GroupWasher1.Controls.Add(Me.OptWasher1_7)
        Me.GroupWasher1.Controls.Add(Me.OptWasher1_2)
        Me.GroupWasher1.Controls.Add(Me.OptWasher1_1)
        Me.GroupWasher1.Controls.Add(Me.OptWasher1_0)
        resources.ApplyResources(Me.GroupWasher1, "GroupWasher1")
        Me.GroupWasher1.Name = "GroupWasher1"
        Me.GroupWasher1.TabStop = False
        '
        'OptWasher1_7
        '
        resources.ApplyResources(Me.OptWasher1_7, "OptWasher1_7")
        Me.OptWasher1_7.FlatAppearance.BorderSize = 0
        Me.OptWasher1_7.Image = My.Resources.Resources.ranella08
        Me.OptWasher1_7.Name = "OptWasher1_7"
        Me.OptWasher1_7.Tag = "8"
        Me.OptWasher1_7.UseVisualStyleBackColor = True
        '
        'OptWasher1_2
        '
        resources.ApplyResources(Me.OptWasher1_2, "OptWasher1_2")
        Me.OptWasher1_2.FlatAppearance.BorderSize = 0
        Me.OptWasher1_2.Image = My.Resources.Resources.ranella03
        Me.OptWasher1_2.Name = "OptWasher1_2"
        Me.OptWasher1_2.Tag = "3"
        Me.OptWasher1_2.UseVisualStyleBackColor = True
        '
        'OptWasher1_1
        '
        resources.ApplyResources(Me.OptWasher1_1, "OptWasher1_1")
        Me.OptWasher1_1.FlatAppearance.BorderSize = 0
        Me.OptWasher1_1.Image = My.Resources.Resources.ranella02
        Me.OptWasher1_1.Name = "OptWasher1_1"
        Me.OptWasher1_1.Tag = "2"
        Me.OptWasher1_1.UseVisualStyleBackColor = True
        '
        'OptWasher1_0
        '
        resources.ApplyResources(Me.OptWasher1_0, "OptWasher1_0")
        Me.OptWasher1_0.FlatAppearance.BorderSize = 0
        Me.OptWasher1_0.Image = My.Resources.Resources.ranella01
        Me.OptWasher1_0.Name = "OptWasher1_0"
        Me.OptWasher1_0.Tag = "1"
        Me.OptWasher1_0.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.TabDataW1A)
        Me.UltraTabPageControl6.Controls.Add(Me.ToggleWasher1AActive)
        Me.UltraTabPageControl6.Controls.Add(Me.ComboMaterialWasher1A)
        Me.UltraTabPageControl6.Controls.Add(Me.lblMeasureNotFound1A)
        Me.UltraTabPageControl6.Controls.Add(Me.Label19)
        Me.UltraTabPageControl6.Controls.Add(Me.ComboNormativeWasher1A)
        Me.UltraTabPageControl6.Controls.Add(Me.Label20)
        Me.UltraTabPageControl6.Controls.Add(Me.dropBtnWasher1A)
        resources.ApplyResources(Me.UltraTabPageControl6, "UltraTabPageControl6")
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        '
        'TabDataW1A
        '
        Me.TabDataW1A.Controls.Add(Me.TabPage7)
        Me.TabDataW1A.Controls.Add(Me.TabPage8)
        resources.ApplyResources(Me.TabDataW1A, "TabDataW1A")
        Me.TabDataW1A.Name = "TabDataW1A"
        Me.TabDataW1A.SelectedIndex = 0
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage7.Controls.Add(Me.Label25)
        Me.TabPage7.Controls.Add(Me.ComboPartNameW1A)
        Me.TabPage7.Controls.Add(Me.txtDescrW1A)
        Me.TabPage7.Controls.Add(Me.txtBOMPrefixW1A)
        Me.TabPage7.Controls.Add(Me.txtPNW1A)
        Me.TabPage7.Controls.Add(Me.Label16)
        Me.TabPage7.Controls.Add(Me.Label17)
        Me.TabPage7.Controls.Add(Me.ComboPNModeW1A)
        Me.TabPage7.Controls.Add(Me.ToggleBOMW1A)
        Me.TabPage7.Controls.Add(Me.TogglePNPrefixW1A)
        resources.ApplyResources(Me.TabPage7, "TabPage7")
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Name = "Label25"
        '
        'ComboPartNameW1A
        '
        Me.ComboPartNameW1A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPartNameW1A.DropDownWidth = 160
        Me.ComboPartNameW1A.FormattingEnabled = True
        Me.ComboPartNameW1A.Items.AddRange(New Object() {resources.GetString("ComboPartNameW1A.Items"), resources.GetString("ComboPartNameW1A.Items1"), resources.GetString("ComboPartNameW1A.Items2")})
        resources.ApplyResources(Me.ComboPartNameW1A, "ComboPartNameW1A")
        Me.ComboPartNameW1A.Name = "ComboPartNameW1A"
        '
        'txtDescrW1A
        '
        Me.txtDescrW1A.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtDescrW1A, "txtDescrW1A")
        Me.txtDescrW1A.Name = "txtDescrW1A"
        '
        'txtBOMPrefixW1A
        '
        resources.ApplyResources(Me.txtBOMPrefixW1A, "txtBOMPrefixW1A")
        Me.txtBOMPrefixW1A.Name = "txtBOMPrefixW1A"
        '
        'txtPNW1A
        '
        Me.txtPNW1A.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtPNW1A, "txtPNW1A")
        Me.txtPNW1A.Name = "txtPNW1A"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Name = "Label16"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Name = "Label17"
        '
        'ComboPNModeW1A
        '
        Me.ComboPNModeW1A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNModeW1A.DropDownWidth = 250
        Me.ComboPNModeW1A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPNModeW1A, "ComboPNModeW1A")
        Me.ComboPNModeW1A.Name = "ComboPNModeW1A"
        '
        'ToggleBOMW1A
        '
        resources.ApplyResources(Me.ToggleBOMW1A, "ToggleBOMW1A")
        Me.ToggleBOMW1A.BackColor = System.Drawing.Color.Transparent
        Me.ToggleBOMW1A.Name = "ToggleBOMW1A"
        Me.ToggleBOMW1A.UseVisualStyleBackColor = False
        '
        'TogglePNPrefixW1A
        '
        resources.ApplyResources(Me.TogglePNPrefixW1A, "TogglePNPrefixW1A")
        Me.TogglePNPrefixW1A.BackColor = System.Drawing.Color.Transparent
        Me.TogglePNPrefixW1A.Name = "TogglePNPrefixW1A"
        Me.TogglePNPrefixW1A.UseVisualStyleBackColor = False
        '
        'TabPage8
        '
        Me.TabPage8.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage8.Controls.Add(Me.ComboCustomTitlesW1A)
        Me.TabPage8.Controls.Add(Me.ComboCustomValuesW1A)
        Me.TabPage8.Controls.Add(Me.GridCustomW1A)
        resources.ApplyResources(Me.TabPage8, "TabPage8")
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GridCustomW1A
        '
        Me.GridCustomW1A.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.GridCustomW1A, "GridCustomW1A")
        Me.GridCustomW1A.Name = "GridCustomW1A"
        '
        'ToggleWasher1AActive
        '
        resources.ApplyResources(Me.ToggleWasher1AActive, "ToggleWasher1AActive")
        Me.ToggleWasher1AActive.Checked = True
        Me.ToggleWasher1AActive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleWasher1AActive.Name = "ToggleWasher1AActive"
        Me.ToggleWasher1AActive.UseVisualStyleBackColor = True
        '
        'ComboMaterialWasher1A
        '
        Me.ComboMaterialWasher1A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialWasher1A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterialWasher1A, "ComboMaterialWasher1A")
        Me.ComboMaterialWasher1A.Name = "ComboMaterialWasher1A"
        '
        'lblMeasureNotFound1A
        '
        resources.ApplyResources(Me.lblMeasureNotFound1A, "lblMeasureNotFound1A")
        Me.lblMeasureNotFound1A.Name = "lblMeasureNotFound1A"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'ComboNormativeWasher1A
        '
        Me.ComboNormativeWasher1A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormativeWasher1A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNormativeWasher1A, "ComboNormativeWasher1A")
        Me.ComboNormativeWasher1A.Name = "ComboNormativeWasher1A"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'dropBtnWasher1A
        '
        Appearance10.Image = "ranella001.png"
        Me.dropBtnWasher1A.Appearance = Appearance10
        Me.dropBtnWasher1A.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.dropBtnWasher1A.ImageList = Me.ImageWasherLat
        Me.dropBtnWasher1A.ImageSize = New System.Drawing.Size(20, 115)
        resources.ApplyResources(Me.dropBtnWasher1A, "dropBtnWasher1A")
        Me.dropBtnWasher1A.Name = "dropBtnWasher1A"
        Me.dropBtnWasher1A.PopupItemKey = "GroupWasher1A"
        Me.dropBtnWasher1A.PopupItemProvider = Me.PopupContainerWasher1A
        Me.dropBtnWasher1A.Tag = "1"
        Me.dropBtnWasher1A.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerWasher1A
        '
        Me.PopupContainerWasher1A.PopupControl = Me.GroupWasher1A
        '
        'GroupWasher1A
        '
        Me.GroupWasher1A.Controls.Add(Me.OptWasher1A_7)
        Me.GroupWasher1A.Controls.Add(Me.OptWasher1A_2)
        Me.GroupWasher1A.Controls.Add(Me.OptWasher1A_1)
        Me.GroupWasher1A.Controls.Add(Me.OptWasher1A_0)
        resources.ApplyResources(Me.GroupWasher1A, "GroupWasher1A")
        Me.GroupWasher1A.Name = "GroupWasher1A"
        Me.GroupWasher1A.TabStop = False
        '
        'OptWasher1A_7
        '
        resources.ApplyResources(Me.OptWasher1A_7, "OptWasher1A_7")
        Me.OptWasher1A_7.FlatAppearance.BorderSize = 0
        Me.OptWasher1A_7.Image = My.Resources.Resources.ranella08
        Me.OptWasher1A_7.Name = "OptWasher1A_7"
        Me.OptWasher1A_7.Tag = "8"
        Me.OptWasher1A_7.UseVisualStyleBackColor = True
        '
        'OptWasher1A_2
        '
        resources.ApplyResources(Me.OptWasher1A_2, "OptWasher1A_2")
        Me.OptWasher1A_2.FlatAppearance.BorderSize = 0
        Me.OptWasher1A_2.Image = My.Resources.Resources.ranella03
        Me.OptWasher1A_2.Name = "OptWasher1A_2"
        Me.OptWasher1A_2.Tag = "3"
        Me.OptWasher1A_2.UseVisualStyleBackColor = True
        '
        'OptWasher1A_1
        '
        resources.ApplyResources(Me.OptWasher1A_1, "OptWasher1A_1")
        Me.OptWasher1A_1.FlatAppearance.BorderSize = 0
        Me.OptWasher1A_1.Image = My.Resources.Resources.ranella02
        Me.OptWasher1A_1.Name = "OptWasher1A_1"
        Me.OptWasher1A_1.Tag = "2"
        Me.OptWasher1A_1.UseVisualStyleBackColor = True
        '
        'OptWasher1A_0
        '
        resources.ApplyResources(Me.OptWasher1A_0, "OptWasher1A_0")
        Me.OptWasher1A_0.FlatAppearance.BorderSize = 0
        Me.OptWasher1A_0.Image = My.Resources.Resources.ranella01
        Me.OptWasher1A_0.Name = "OptWasher1A_0"
        Me.OptWasher1A_0.Tag = "1"
        Me.OptWasher1A_0.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl7
        '
        Me.UltraTabPageControl7.Controls.Add(Me.TabDataW2A)
        Me.UltraTabPageControl7.Controls.Add(Me.ToggleWasher2AActive)
        Me.UltraTabPageControl7.Controls.Add(Me.ComboMaterialWasher2A)
        Me.UltraTabPageControl7.Controls.Add(Me.lblMeasureNotFound2A)
        Me.UltraTabPageControl7.Controls.Add(Me.Label23)
        Me.UltraTabPageControl7.Controls.Add(Me.ComboNormativeWasher2A)
        Me.UltraTabPageControl7.Controls.Add(Me.Label24)
        Me.UltraTabPageControl7.Controls.Add(Me.dropBtnWasher2A)
        resources.ApplyResources(Me.UltraTabPageControl7, "UltraTabPageControl7")
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        '
        'TabDataW2A
        '
        Me.TabDataW2A.Controls.Add(Me.TabPage9)
        Me.TabDataW2A.Controls.Add(Me.TabPage10)
        resources.ApplyResources(Me.TabDataW2A, "TabDataW2A")
        Me.TabDataW2A.Name = "TabDataW2A"
        Me.TabDataW2A.SelectedIndex = 0
        '
        'TabPage9
        '
        Me.TabPage9.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage9.Controls.Add(Me.Label26)
        Me.TabPage9.Controls.Add(Me.ComboPartNameW2A)
        Me.TabPage9.Controls.Add(Me.txtDescrW2A)
        Me.TabPage9.Controls.Add(Me.txtBOMPrefixW2A)
        Me.TabPage9.Controls.Add(Me.txtPNW2A)
        Me.TabPage9.Controls.Add(Me.Label18)
        Me.TabPage9.Controls.Add(Me.Label21)
        Me.TabPage9.Controls.Add(Me.ComboPNModeW2A)
        Me.TabPage9.Controls.Add(Me.ToggleBOMW2A)
        Me.TabPage9.Controls.Add(Me.TogglePNPrefixW2A)
        resources.ApplyResources(Me.TabPage9, "TabPage9")
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Name = "Label26"
        '
        'ComboPartNameW2A
        '
        Me.ComboPartNameW2A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPartNameW2A.DropDownWidth = 160
        Me.ComboPartNameW2A.FormattingEnabled = True
        Me.ComboPartNameW2A.Items.AddRange(New Object() {resources.GetString("ComboPartNameW2A.Items"), resources.GetString("ComboPartNameW2A.Items1"), resources.GetString("ComboPartNameW2A.Items2")})
        resources.ApplyResources(Me.ComboPartNameW2A, "ComboPartNameW2A")
        Me.ComboPartNameW2A.Name = "ComboPartNameW2A"
        '
        'txtDescrW2A
        '
        Me.txtDescrW2A.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtDescrW2A, "txtDescrW2A")
        Me.txtDescrW2A.Name = "txtDescrW2A"
        '
        'txtBOMPrefixW2A
        '
        resources.ApplyResources(Me.txtBOMPrefixW2A, "txtBOMPrefixW2A")
        Me.txtBOMPrefixW2A.Name = "txtBOMPrefixW2A"
        '
        'txtPNW2A
        '
        Me.txtPNW2A.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtPNW2A, "txtPNW2A")
        Me.txtPNW2A.Name = "txtPNW2A"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Name = "Label18"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Name = "Label21"
        '
        'ComboPNModeW2A
        '
        Me.ComboPNModeW2A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNModeW2A.DropDownWidth = 250
        Me.ComboPNModeW2A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPNModeW2A, "ComboPNModeW2A")
        Me.ComboPNModeW2A.Name = "ComboPNModeW2A"
        '
        'ToggleBOMW2A
        '
        resources.ApplyResources(Me.ToggleBOMW2A, "ToggleBOMW2A")
        Me.ToggleBOMW2A.BackColor = System.Drawing.Color.Transparent
        Me.ToggleBOMW2A.Name = "ToggleBOMW2A"
        Me.ToggleBOMW2A.UseVisualStyleBackColor = False
        '
        'TogglePNPrefixW2A
        '
        resources.ApplyResources(Me.TogglePNPrefixW2A, "TogglePNPrefixW2A")
        Me.TogglePNPrefixW2A.BackColor = System.Drawing.Color.Transparent
        Me.TogglePNPrefixW2A.Name = "TogglePNPrefixW2A"
        Me.TogglePNPrefixW2A.UseVisualStyleBackColor = False
        '
        'TabPage10
        '
        Me.TabPage10.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage10.Controls.Add(Me.ComboCustomTitlesW2A)
        Me.TabPage10.Controls.Add(Me.ComboCustomValuesW2A)
        Me.TabPage10.Controls.Add(Me.GridCustomW2A)
        resources.ApplyResources(Me.TabPage10, "TabPage10")
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'GridCustomW2A
        '
        Me.GridCustomW2A.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.GridCustomW2A, "GridCustomW2A")
        Me.GridCustomW2A.Name = "GridCustomW2A"
        '
        'ToggleWasher2AActive
        '
        resources.ApplyResources(Me.ToggleWasher2AActive, "ToggleWasher2AActive")
        Me.ToggleWasher2AActive.Checked = True
        Me.ToggleWasher2AActive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleWasher2AActive.Name = "ToggleWasher2AActive"
        Me.ToggleWasher2AActive.UseVisualStyleBackColor = True
        '
        'ComboMaterialWasher2A
        '
        Me.ComboMaterialWasher2A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialWasher2A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterialWasher2A, "ComboMaterialWasher2A")
        Me.ComboMaterialWasher2A.Name = "ComboMaterialWasher2A"
        '
        'lblMeasureNotFound2A
        '
        resources.ApplyResources(Me.lblMeasureNotFound2A, "lblMeasureNotFound2A")
        Me.lblMeasureNotFound2A.Name = "lblMeasureNotFound2A"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'ComboNormativeWasher2A
        '
        Me.ComboNormativeWasher2A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormativeWasher2A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNormativeWasher2A, "ComboNormativeWasher2A")
        Me.ComboNormativeWasher2A.Name = "ComboNormativeWasher2A"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'dropBtnWasher2A
        '
        Appearance11.Image = "ranella001.png"
        Me.dropBtnWasher2A.Appearance = Appearance11
        Me.dropBtnWasher2A.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.dropBtnWasher2A.ImageList = Me.ImageWasherLat
        Me.dropBtnWasher2A.ImageSize = New System.Drawing.Size(20, 128)
        resources.ApplyResources(Me.dropBtnWasher2A, "dropBtnWasher2A")
        Me.dropBtnWasher2A.Name = "dropBtnWasher2A"
        Me.dropBtnWasher2A.PopupItemKey = "GroupWasher2A"
        Me.dropBtnWasher2A.PopupItemProvider = Me.PopupContainerWasher2A
        Me.dropBtnWasher2A.Tag = "1"
        Me.dropBtnWasher2A.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerWasher2A
        '
        Me.PopupContainerWasher2A.PopupControl = Me.GroupWasher2A
        '
        'GroupWasher2A
        '
        Me.GroupWasher2A.Controls.Add(Me.OptWasher2A_7)
        Me.GroupWasher2A.Controls.Add(Me.OptWasher2A_2)
        Me.GroupWasher2A.Controls.Add(Me.OptWasher2A_1)
        Me.GroupWasher2A.Controls.Add(Me.OptWasher2A_0)
        resources.ApplyResources(Me.GroupWasher2A, "GroupWasher2A")
        Me.GroupWasher2A.Name = "GroupWasher2A"
        Me.GroupWasher2A.TabStop = False
        '
        'OptWasher2A_7
        '
        resources.ApplyResources(Me.OptWasher2A_7, "OptWasher2A_7")
        Me.OptWasher2A_7.FlatAppearance.BorderSize = 0
        Me.OptWasher2A_7.Image = My.Resources.Resources.ranella08
        Me.OptWasher2A_7.Name = "OptWasher2A_7"
        Me.OptWasher2A_7.Tag = "8"
        Me.OptWasher2A_7.UseVisualStyleBackColor = True
        '
        'OptWasher2A_2
        '
        resources.ApplyResources(Me.OptWasher2A_2, "OptWasher2A_2")
        Me.OptWasher2A_2.FlatAppearance.BorderSize = 0
        Me.OptWasher2A_2.Image = My.Resources.Resources.ranella03
        Me.OptWasher2A_2.Name = "OptWasher2A_2"
        Me.OptWasher2A_2.Tag = "3"
        Me.OptWasher2A_2.UseVisualStyleBackColor = True
        '
        'OptWasher2A_1
        '
        resources.ApplyResources(Me.OptWasher2A_1, "OptWasher2A_1")
        Me.OptWasher2A_1.FlatAppearance.BorderSize = 0
        Me.OptWasher2A_1.Image = My.Resources.Resources.ranella02
        Me.OptWasher2A_1.Name = "OptWasher2A_1"
        Me.OptWasher2A_1.Tag = "2"
        Me.OptWasher2A_1.UseVisualStyleBackColor = True
        '
        'OptWasher2A_0
        '
        resources.ApplyResources(Me.OptWasher2A_0, "OptWasher2A_0")
        Me.OptWasher2A_0.FlatAppearance.BorderSize = 0
        Me.OptWasher2A_0.Image = My.Resources.Resources.ranella01
        Me.OptWasher2A_0.Name = "OptWasher2A_0"
        Me.OptWasher2A_0.Tag = "1"
        Me.OptWasher2A_0.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.TabDataW2)
        Me.UltraTabPageControl4.Controls.Add(Me.lblMeasureNotFound2)
        Me.UltraTabPageControl4.Controls.Add(Me.ToggleWasher2Active)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboMaterialWasher2)
        Me.UltraTabPageControl4.Controls.Add(Me.Label3)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboNormativeWasher2)
        Me.UltraTabPageControl4.Controls.Add(Me.Label4)
        Me.UltraTabPageControl4.Controls.Add(Me.dropBtnWasher2)
        resources.ApplyResources(Me.UltraTabPageControl4, "UltraTabPageControl4")
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        '
        'TabDataW2
        '
        Me.TabDataW2.Controls.Add(Me.TabPage5)
        Me.TabDataW2.Controls.Add(Me.TabPage6)
        resources.ApplyResources(Me.TabDataW2, "TabDataW2")
        Me.TabDataW2.Name = "TabDataW2"
        Me.TabDataW2.SelectedIndex = 0
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage5.Controls.Add(Me.Label27)
        Me.TabPage5.Controls.Add(Me.ComboPartNameW2)
        Me.TabPage5.Controls.Add(Me.txtDescrW2)
        Me.TabPage5.Controls.Add(Me.txtBOMPrefixW2)
        Me.TabPage5.Controls.Add(Me.txtPNW2)
        Me.TabPage5.Controls.Add(Me.Label11)
        Me.TabPage5.Controls.Add(Me.Label12)
        Me.TabPage5.Controls.Add(Me.ComboPNModeW2)
        Me.TabPage5.Controls.Add(Me.ToggleBOMW2)
        Me.TabPage5.Controls.Add(Me.TogglePNPrefixW2)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Name = "Label27"
        '
        'ComboPartNameW2
        '
        Me.ComboPartNameW2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPartNameW2.DropDownWidth = 160
        Me.ComboPartNameW2.FormattingEnabled = True
        Me.ComboPartNameW2.Items.AddRange(New Object() {resources.GetString("ComboPartNameW2.Items"), resources.GetString("ComboPartNameW2.Items1"), resources.GetString("ComboPartNameW2.Items2")})
        resources.ApplyResources(Me.ComboPartNameW2, "ComboPartNameW2")
        Me.ComboPartNameW2.Name = "ComboPartNameW2"
        '
        'txtDescrW2
        '
        Me.txtDescrW2.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtDescrW2, "txtDescrW2")
        Me.txtDescrW2.Name = "txtDescrW2"
        '
        'txtBOMPrefixW2
        '
        resources.ApplyResources(Me.txtBOMPrefixW2, "txtBOMPrefixW2")
        Me.txtBOMPrefixW2.Name = "txtBOMPrefixW2"
        '
        'txtPNW2
        '
        Me.txtPNW2.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtPNW2, "txtPNW2")
        Me.txtPNW2.Name = "txtPNW2"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Name = "Label12"
        '
        'ComboPNModeW2
        '
        Me.ComboPNModeW2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNModeW2.DropDownWidth = 220
        Me.ComboPNModeW2.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPNModeW2, "ComboPNModeW2")
        Me.ComboPNModeW2.Name = "ComboPNModeW2"
        '
        'ToggleBOMW2
        '
        resources.ApplyResources(Me.ToggleBOMW2, "ToggleBOMW2")
        Me.ToggleBOMW2.BackColor = System.Drawing.Color.Transparent
        Me.ToggleBOMW2.Name = "ToggleBOMW2"
        Me.ToggleBOMW2.UseVisualStyleBackColor = False
        '
        'TogglePNPrefixW2
        '
        resources.ApplyResources(Me.TogglePNPrefixW2, "TogglePNPrefixW2")
        Me.TogglePNPrefixW2.BackColor = System.Drawing.Color.Transparent
        Me.TogglePNPrefixW2.Name = "TogglePNPrefixW2"
        Me.TogglePNPrefixW2.UseVisualStyleBackColor = False
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage6.Controls.Add(Me.ComboCustomTitlesW2)
        Me.TabPage6.Controls.Add(Me.ComboCustomValuesW2)
        Me.TabPage6.Controls.Add(Me.GridCustomW2)
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GridCustomW2
        '
        Me.GridCustomW2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.GridCustomW2, "GridCustomW2")
        Me.GridCustomW2.Name = "GridCustomW2"
        '
        'lblMeasureNotFound2
        '
        resources.ApplyResources(Me.lblMeasureNotFound2, "lblMeasureNotFound2")
        Me.lblMeasureNotFound2.Name = "lblMeasureNotFound2"
        '
        'ToggleWasher2Active
        '
        resources.ApplyResources(Me.ToggleWasher2Active, "ToggleWasher2Active")
        Me.ToggleWasher2Active.Checked = True
        Me.ToggleWasher2Active.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleWasher2Active.Name = "ToggleWasher2Active"
        Me.ToggleWasher2Active.UseVisualStyleBackColor = True
        '
        'ComboMaterialWasher2
        '
        Me.ComboMaterialWasher2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialWasher2.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterialWasher2, "ComboMaterialWasher2")
        Me.ComboMaterialWasher2.Name = "ComboMaterialWasher2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ComboNormativeWasher2
        '
        Me.ComboNormativeWasher2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormativeWasher2.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNormativeWasher2, "ComboNormativeWasher2")
        Me.ComboNormativeWasher2.Name = "ComboNormativeWasher2"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'dropBtnWasher2
        '
        Appearance12.Image = "ranella001.png"
        Me.dropBtnWasher2.Appearance = Appearance12
        Me.dropBtnWasher2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.dropBtnWasher2.ImageList = Me.ImageWasherLat
        Me.dropBtnWasher2.ImageSize = New System.Drawing.Size(20, 128)
        resources.ApplyResources(Me.dropBtnWasher2, "dropBtnWasher2")
        Me.dropBtnWasher2.Name = "dropBtnWasher2"
        Me.dropBtnWasher2.PopupItemKey = "GroupWasher2"
        Me.dropBtnWasher2.PopupItemProvider = Me.PopupContainerWasher2
        Me.dropBtnWasher2.Tag = "1"
        Me.dropBtnWasher2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerWasher2
        '
        Me.PopupContainerWasher2.PopupControl = Me.GroupWasher2
        '
        'GroupWasher2
        '
        Me.GroupWasher2.Controls.Add(Me.OptWasher2_7)
        Me.GroupWasher2.Controls.Add(Me.OptWasher2_2)
        Me.GroupWasher2.Controls.Add(Me.OptWasher2_1)
        Me.GroupWasher2.Controls.Add(Me.OptWasher2_0)
        resources.ApplyResources(Me.GroupWasher2, "GroupWasher2")
        Me.GroupWasher2.Name = "GroupWasher2"
        Me.GroupWasher2.TabStop = False
        '
        'OptWasher2_7
        '
        resources.ApplyResources(Me.OptWasher2_7, "OptWasher2_7")
        Me.OptWasher2_7.FlatAppearance.BorderSize = 0
        Me.OptWasher2_7.Image = My.Resources.Resources.ranella08
        Me.OptWasher2_7.Name = "OptWasher2_7"
        Me.OptWasher2_7.Tag = "8"
        Me.OptWasher2_7.UseVisualStyleBackColor = True
        '
        'OptWasher2_2
        '
        resources.ApplyResources(Me.OptWasher2_2, "OptWasher2_2")
        Me.OptWasher2_2.FlatAppearance.BorderSize = 0
        Me.OptWasher2_2.Image = My.Resources.Resources.ranella03
        Me.OptWasher2_2.Name = "OptWasher2_2"
        Me.OptWasher2_2.Tag = "3"
        Me.OptWasher2_2.UseVisualStyleBackColor = True
        '
        'OptWasher2_1
        '
        resources.ApplyResources(Me.OptWasher2_1, "OptWasher2_1")
        Me.OptWasher2_1.FlatAppearance.BorderSize = 0
        Me.OptWasher2_1.Image = My.Resources.Resources.ranella02
        Me.OptWasher2_1.Name = "OptWasher2_1"
        Me.OptWasher2_1.Tag = "2"
        Me.OptWasher2_1.UseVisualStyleBackColor = True
        '
        'OptWasher2_0
        '
        resources.ApplyResources(Me.OptWasher2_0, "OptWasher2_0")
        Me.OptWasher2_0.FlatAppearance.BorderSize = 0
        Me.OptWasher2_0.Image = My.Resources.Resources.ranella01
        Me.OptWasher2_0.Name = "OptWasher2_0"
        Me.OptWasher2_0.Tag = "1"
        Me.OptWasher2_0.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.TabDataN)
        Me.UltraTabPageControl5.Controls.Add(Me.lblMeasureNotFound3)
        Me.UltraTabPageControl5.Controls.Add(Me.ToggleNutActive)
        Me.UltraTabPageControl5.Controls.Add(Me.ComboMaterialNut)
        Me.UltraTabPageControl5.Controls.Add(Me.Label5)
        Me.UltraTabPageControl5.Controls.Add(Me.ComboNormativeNut)
        Me.UltraTabPageControl5.Controls.Add(Me.Label6)
        Me.UltraTabPageControl5.Controls.Add(Me.dropBtnNut)
        resources.ApplyResources(Me.UltraTabPageControl5, "UltraTabPageControl5")
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        '
        'TabDataN
        '
        Me.TabDataN.Controls.Add(Me.TabPage3)
        Me.TabDataN.Controls.Add(Me.TabPage4)
        resources.ApplyResources(Me.TabDataN, "TabDataN")
        Me.TabDataN.Name = "TabDataN"
        Me.TabDataN.SelectedIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage3.Controls.Add(Me.Label28)
        Me.TabPage3.Controls.Add(Me.ComboPartNameN)
        Me.TabPage3.Controls.Add(Me.txtDescrN)
        Me.TabPage3.Controls.Add(Me.txtBOMPrefixN)
        Me.TabPage3.Controls.Add(Me.txtPNN)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.ComboPNModeN)
        Me.TabPage3.Controls.Add(Me.ToggleBOMN)
        Me.TabPage3.Controls.Add(Me.TogglePNPrefixN)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Name = "Label28"
        '
        'ComboPartNameN
        '
        Me.ComboPartNameN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPartNameN.DropDownWidth = 160
        Me.ComboPartNameN.FormattingEnabled = True
        Me.ComboPartNameN.Items.AddRange(New Object() {resources.GetString("ComboPartNameN.Items"), resources.GetString("ComboPartNameN.Items1"), resources.GetString("ComboPartNameN.Items2")})
        resources.ApplyResources(Me.ComboPartNameN, "ComboPartNameN")
        Me.ComboPartNameN.Name = "ComboPartNameN"
        '
        'txtDescrN
        '
        Me.txtDescrN.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtDescrN, "txtDescrN")
        Me.txtDescrN.Name = "txtDescrN"
        '
        'txtBOMPrefixN
        '
        resources.ApplyResources(Me.txtBOMPrefixN, "txtBOMPrefixN")
        Me.txtBOMPrefixN.Name = "txtBOMPrefixN"
        '
        'txtPNN
        '
        Me.txtPNN.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtPNN, "txtPNN")
        Me.txtPNN.Name = "txtPNN"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Name = "Label9"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Name = "Label10"
        '
        'ComboPNModeN
        '
        Me.ComboPNModeN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNModeN.DropDownWidth = 250
        Me.ComboPNModeN.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPNModeN, "ComboPNModeN")
        Me.ComboPNModeN.Name = "ComboPNModeN"
        '
        'ToggleBOMN
        '
        resources.ApplyResources(Me.ToggleBOMN, "ToggleBOMN")
        Me.ToggleBOMN.BackColor = System.Drawing.Color.Transparent
        Me.ToggleBOMN.Name = "ToggleBOMN"
        Me.ToggleBOMN.UseVisualStyleBackColor = False
        '
        'TogglePNPrefixN
        '
        resources.ApplyResources(Me.TogglePNPrefixN, "TogglePNPrefixN")
        Me.TogglePNPrefixN.BackColor = System.Drawing.Color.Transparent
        Me.TogglePNPrefixN.Name = "TogglePNPrefixN"
        Me.TogglePNPrefixN.UseVisualStyleBackColor = False
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage4.Controls.Add(Me.ComboCustomTitlesN)
        Me.TabPage4.Controls.Add(Me.ComboCustomValuesN)
        Me.TabPage4.Controls.Add(Me.GridCustomN)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GridCustomN
        '
        Me.GridCustomN.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.GridCustomN, "GridCustomN")
        Me.GridCustomN.Name = "GridCustomN"
        '
        'lblMeasureNotFound3
        '
        resources.ApplyResources(Me.lblMeasureNotFound3, "lblMeasureNotFound3")
        Me.lblMeasureNotFound3.Name = "lblMeasureNotFound3"
        '
        'ToggleNutActive
        '
        resources.ApplyResources(Me.ToggleNutActive, "ToggleNutActive")
        Me.ToggleNutActive.Checked = True
        Me.ToggleNutActive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleNutActive.Name = "ToggleNutActive"
        Me.ToggleNutActive.UseVisualStyleBackColor = True
        '
        'ComboMaterialNut
        '
        Me.ComboMaterialNut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialNut.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterialNut, "ComboMaterialNut")
        Me.ComboMaterialNut.Name = "ComboMaterialNut"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'ComboNormativeNut
        '
        Me.ComboNormativeNut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormativeNut.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNormativeNut, "ComboNormativeNut")
        Me.ComboNormativeNut.Name = "ComboNormativeNut"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'dropBtnNut
        '
        Appearance13.Image = "nut7.png"
        Me.dropBtnNut.Appearance = Appearance13
        Me.dropBtnNut.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.dropBtnNut.ImageList = Me.ImageListNutLat
        Me.dropBtnNut.ImageSize = New System.Drawing.Size(80, 115)
        resources.ApplyResources(Me.dropBtnNut, "dropBtnNut")
        Me.dropBtnNut.Name = "dropBtnNut"
        Me.dropBtnNut.PopupItemKey = "GroupNut"
        Me.dropBtnNut.PopupItemProvider = Me.PopuplContainerNut
        Me.dropBtnNut.Tag = "1"
        Me.dropBtnNut.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ImageListNutLat
        '
        Me.ImageListNutLat.ImageStream = CType(resources.GetObject("ImageListNutLat.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListNutLat.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListNutLat.Images.SetKeyName(0, "nut0.png")
        Me.ImageListNutLat.Images.SetKeyName(1, "nut1.png")
        Me.ImageListNutLat.Images.SetKeyName(2, "nut2.png")
        Me.ImageListNutLat.Images.SetKeyName(3, "CancelSetting.ico")
        Me.ImageListNutLat.Images.SetKeyName(4, "nut4.png")
        Me.ImageListNutLat.Images.SetKeyName(5, "nut5.png")
        Me.ImageListNutLat.Images.SetKeyName(6, "nut6.png")
        Me.ImageListNutLat.Images.SetKeyName(7, "nut7.png")
        Me.ImageListNutLat.Images.SetKeyName(8, "nut3.png")
        Me.ImageListNutLat.Images.SetKeyName(9, "nut8.png")
        '
        'PopuplContainerNut
        '
        Me.PopuplContainerNut.PopupControl = Me.GroupNut
        '
        'GroupNut
        '
        Me.GroupNut.Controls.Add(Me.OptNut9)
        Me.GroupNut.Controls.Add(Me.OptNut5)
        Me.GroupNut.Controls.Add(Me.OptNut7)
        Me.GroupNut.Controls.Add(Me.OptNut1)
        Me.GroupNut.Controls.Add(Me.OptNut6)
        Me.GroupNut.Controls.Add(Me.OptNut8)
        Me.GroupNut.Controls.Add(Me.OptNut4)
        Me.GroupNut.Controls.Add(Me.OptNut2)
        Me.GroupNut.Controls.Add(Me.OptNut0)
        resources.ApplyResources(Me.GroupNut, "GroupNut")
        Me.GroupNut.Name = "GroupNut"
        Me.GroupNut.TabStop = False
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
        'OptNut4
        '
        resources.ApplyResources(Me.OptNut4, "OptNut4")
        Me.OptNut4.FlatAppearance.BorderSize = 0
        Me.OptNut4.Image = My.Resources.Resources.dado04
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
        Me.OptNut0.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl1
        '
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'TabTypes
        '
        Appearance14.ThemedElementAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Me.TabTypes.ClientAreaAppearance = Appearance14
        Me.TabTypes.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl2)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl3)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl4)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl5)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl6)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl7)
        resources.ApplyResources(Me.TabTypes, "TabTypes")
        Me.TabTypes.Name = "TabTypes"
        Me.TabTypes.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.btnCalcLen, Me.dropPartIntersection, Me.PicWasher2A, Me.PicWasher1A, Me.PicWasher1, Me.PicNut, Me.txtDist, Me.PicWasher2, Me.PicScrew, Me.PictureBox1})
        Me.TabTypes.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Appearance15.Image = My.Resources.Resources.AssScreew
        UltraTab1.Appearance = Appearance15
        UltraTab1.TabPage = Me.UltraTabPageControl2
        Appearance16.Image = My.Resources.Resources.AssW1
        UltraTab2.Appearance = Appearance16
        UltraTab2.TabPage = Me.UltraTabPageControl3
        Appearance17.Image = My.Resources.Resources.AssW2
        UltraTab3.Appearance = Appearance17
        UltraTab3.TabPage = Me.UltraTabPageControl6
        resources.ApplyResources(UltraTab3, "UltraTab5")
        UltraTab3.ForceApplyResources = ""
        Appearance18.Image = My.Resources.Resources.AssW3
        UltraTab4.Appearance = Appearance18
        UltraTab4.TabPage = Me.UltraTabPageControl7
        resources.ApplyResources(UltraTab4, "UltraTab6")
        UltraTab4.ForceApplyResources = ""
        Appearance19.Image = My.Resources.Resources.AssW4
        UltraTab5.Appearance = Appearance19
        UltraTab5.TabPage = Me.UltraTabPageControl4
        Appearance20.Image = My.Resources.Resources.AssNut
        UltraTab6.Appearance = Appearance20
        UltraTab6.TabPage = Me.UltraTabPageControl5
        Me.TabTypes.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.btnCalcLen)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.dropPartIntersection)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.PicWasher2A)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.PicWasher1A)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.PicWasher1)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.PicNut)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.txtDist)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.PicWasher2)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.PicScrew)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'btnTriBall
        '
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        resources.ApplyResources(UltraToolTipInfo4, "UltraToolTipInfo2")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnTriBall, UltraToolTipInfo4)
        Me.btnTriBall.UseVisualStyleBackColor = True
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
        resources.ApplyResources(UltraToolTipInfo5, "UltraToolTipInfo3")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnApply, UltraToolTipInfo5)
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        resources.ApplyResources(UltraToolTipInfo6, "UltraToolTipInfo4")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnOk, UltraToolTipInfo6)
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Image = My.Resources.Resources.IpMech_051
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        resources.ApplyResources(UltraToolTipInfo7, "UltraToolTipInfo5")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnCancel, UltraToolTipInfo7)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        resources.ApplyResources(UltraToolTipInfo8, "UltraToolTipInfo6")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnInfo, UltraToolTipInfo8)
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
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
        'UltraToolTipManager
        '
        Me.UltraToolTipManager.ContainingControl = Me
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        UltraToolTipInfo9.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        resources.ApplyResources(UltraToolTipInfo9, "UltraToolTipInfo1")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleTriBall, UltraToolTipInfo9)
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'TogglePlaceOnAllHoles
        '
        resources.ApplyResources(Me.TogglePlaceOnAllHoles, "TogglePlaceOnAllHoles")
        Me.TogglePlaceOnAllHoles.Name = "TogglePlaceOnAllHoles"
        Me.TogglePlaceOnAllHoles.UseVisualStyleBackColor = True
        '
        'ComboCustomTitlesW1
        '
        Me.ComboCustomTitlesW1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomTitlesW1, "ComboCustomTitlesW1")
        Me.ComboCustomTitlesW1.Name = "ComboCustomTitlesW1"
        '
        'ComboCustomValuesW1
        '
        Me.ComboCustomValuesW1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomValuesW1, "ComboCustomValuesW1")
        Me.ComboCustomValuesW1.Name = "ComboCustomValuesW1"
        '
        'ComboCustomTitlesW1A
        '
        Me.ComboCustomTitlesW1A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomTitlesW1A, "ComboCustomTitlesW1A")
        Me.ComboCustomTitlesW1A.Name = "ComboCustomTitlesW1A"
        '
        'ComboCustomValuesW1A
        '
        Me.ComboCustomValuesW1A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomValuesW1A, "ComboCustomValuesW1A")
        Me.ComboCustomValuesW1A.Name = "ComboCustomValuesW1A"
        '
        'ComboCustomTitlesW2A
        '
        Me.ComboCustomTitlesW2A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomTitlesW2A, "ComboCustomTitlesW2A")
        Me.ComboCustomTitlesW2A.Name = "ComboCustomTitlesW2A"
        '
        'ComboCustomValuesW2A
        '
        Me.ComboCustomValuesW2A.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomValuesW2A, "ComboCustomValuesW2A")
        Me.ComboCustomValuesW2A.Name = "ComboCustomValuesW2A"
        '
        'ComboCustomTitlesW2
        '
        Me.ComboCustomTitlesW2.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomTitlesW2, "ComboCustomTitlesW2")
        Me.ComboCustomTitlesW2.Name = "ComboCustomTitlesW2"
        '
        'ComboCustomValuesW2
        '
        Me.ComboCustomValuesW2.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomValuesW2, "ComboCustomValuesW2")
        Me.ComboCustomValuesW2.Name = "ComboCustomValuesW2"
        '
        'ComboCustomTitlesN
        '
        Me.ComboCustomTitlesN.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomTitlesN, "ComboCustomTitlesN")
        Me.ComboCustomTitlesN.Name = "ComboCustomTitlesN"
        '
        'ComboCustomValuesN
        '
        Me.ComboCustomValuesN.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomValuesN, "ComboCustomValuesN")
        Me.ComboCustomValuesN.Name = "ComboCustomValuesN"
        '
        'dlgAssembly
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TogglePlaceOnAllHoles)
        Me.Controls.Add(Me.GroupWasher2A)
        Me.Controls.Add(Me.GroupWasher1A)
        Me.Controls.Add(Me.UltraListViewIntersection)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.GroupSettings)
        Me.Controls.Add(Me.GroupBoxLastHole)
        Me.Controls.Add(Me.GroupBoxInterHole)
        Me.Controls.Add(Me.GroupBoxFirstHole)
        Me.Controls.Add(Me.GroupBoxHoles1)
        Me.Controls.Add(Me.GroupNut)
        Me.Controls.Add(Me.GroupWasher2)
        Me.Controls.Add(Me.GroupWasher1)
        Me.Controls.Add(Me.GroupScrew)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.ComboNorma)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.TabTypes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgAssembly"
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.GroupBoxHoles1.ResumeLayout(False)
        Me.GroupBoxHoles1.PerformLayout()
        Me.GroupBoxLastHole.ResumeLayout(False)
        Me.GroupBoxInterHole.ResumeLayout(False)
        Me.GroupBoxFirstHole.ResumeLayout(False)
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOMAss.ResumeLayout(False)
        Me.TabPageBOMAss.PerformLayout()
        CType(Me.PicAss, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupScrew.ResumeLayout(False)
        CType(Me.UltraListViewIntersection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWasher2A, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWasher1A, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWasher1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicNut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWasher2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicScrew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        Me.TabDataW1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.GridCustomW1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupWasher1.ResumeLayout(False)
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.UltraTabPageControl6.PerformLayout()
        Me.TabDataW1A.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        CType(Me.GridCustomW1A, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupWasher1A.ResumeLayout(False)
        Me.UltraTabPageControl7.ResumeLayout(False)
        Me.UltraTabPageControl7.PerformLayout()
        Me.TabDataW2A.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        Me.TabPage10.ResumeLayout(False)
        CType(Me.GridCustomW2A, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupWasher2A.ResumeLayout(False)
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.UltraTabPageControl4.PerformLayout()
        Me.TabDataW2.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        CType(Me.GridCustomW2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupWasher2.ResumeLayout(False)
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl5.PerformLayout()
        Me.TabDataN.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.GridCustomN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupNut.ResumeLayout(False)
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTypes.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.PerformLayout()
        Me.GroupSettings.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
