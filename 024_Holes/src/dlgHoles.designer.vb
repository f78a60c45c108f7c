Partial Class dlgHoles
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHoles))
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Einstellungen löschen", Infragistics.Win.ToolTipImage.Default, "Anwendereinstellungen", Infragistics.Win.DefaultableBoolean.[True])
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Einstellungen anwenden", Infragistics.Win.ToolTipImage.Info, "Anwendereinstellungen", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Einstellungen speichern", Infragistics.Win.ToolTipImage.Info, "Anwendereinstellungen", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Einstellungen speichern", Infragistics.Win.ToolTipImage.Info, "Anwendereinstellungen", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Standardwerte laden", Infragistics.Win.ToolTipImage.Info, "Senkung/Stufenbohrung", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo6 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Show List of Holes in the Part", Infragistics.Win.ToolTipImage.Info, "IronPRO Holes", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo7 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Triball Ein-/Ausschalten", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo8 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Ausführen", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo9 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Ausführen und Schließen", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo10 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Abbrechen", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo11 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Info...", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelTreeView = New System.Windows.Forms.Panel()
        Me.btnReduceDialog = New System.Windows.Forms.Button()
        Me.TreeViewHoles = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelHole = New System.Windows.Forms.Panel()
        Me.ComboUOM = New System.Windows.Forms.ComboBox()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.GroupSettings = New System.Windows.Forms.GroupBox()
        Me.btnDeleteSetting = New System.Windows.Forms.Button()
        Me.btnApplySetting = New System.Windows.Forms.Button()
        Me.BtnSaveSettings = New System.Windows.Forms.Button()
        Me.ComboSettings = New System.Windows.Forms.ComboBox()
        Me.GroupThread = New System.Windows.Forms.GroupBox()
        Me.ToggleCalloutC = New System.Windows.Forms.CheckBox()
        Me.ToggleCalloutD1 = New System.Windows.Forms.CheckBox()
        Me.ToggleCalloutH = New System.Windows.Forms.CheckBox()
        Me.ToggleCalloutTD = New System.Windows.Forms.CheckBox()
        Me.toggleCalloutP = New System.Windows.Forms.CheckBox()
        Me.txtCallout = New System.Windows.Forms.TextBox()
        Me.ToggleCallout = New System.Windows.Forms.CheckBox()
        Me.PicThreadPreview = New System.Windows.Forms.PictureBox()
        Me.txtPitch = New System.Windows.Forms.TextBox()
        Me.lblP = New System.Windows.Forms.Label()
        Me.lblThreadPitch = New System.Windows.Forms.Label()
        Me.txtThreadDepth = New System.Windows.Forms.TextBox()
        Me.lblTD = New System.Windows.Forms.Label()
        Me.lblThreadDepth = New System.Windows.Forms.Label()
        Me.GroupCounter = New System.Windows.Forms.GroupBox()
        Me.ToggleLoadStandardAuto = New System.Windows.Forms.CheckBox()
        Me.btnLoadSettings = New System.Windows.Forms.Button()
        Me.ToggleSetC = New System.Windows.Forms.CheckBox()
        Me.PicCountertPreview = New System.Windows.Forms.PictureBox()
        Me.lblB = New System.Windows.Forms.Label()
        Me.ComboCounterAngle = New System.Windows.Forms.ComboBox()
        Me.lblCounterAngle = New System.Windows.Forms.Label()
        Me.lblC = New System.Windows.Forms.Label()
        Me.ComboCounterDepth = New System.Windows.Forms.ComboBox()
        Me.lblD1 = New System.Windows.Forms.Label()
        Me.lblCounterDepth = New System.Windows.Forms.Label()
        Me.ComboCounterDiameter = New System.Windows.Forms.ComboBox()
        Me.lblCouterDiam = New System.Windows.Forms.Label()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.lblHoleColor = New System.Windows.Forms.Label()
        Me.ToggleApplyColor = New System.Windows.Forms.CheckBox()
        Me.ComboHoleColor = New Infragistics.Win.UltraWinEditors.UltraColorPicker()
        Me.lblThreadPerInch = New System.Windows.Forms.Label()
        Me.ComboPitch = New System.Windows.Forms.ComboBox()
        Me.lblDReal = New System.Windows.Forms.Label()
        Me.ToggleDrillParts = New System.Windows.Forms.CheckBox()
        Me.ComboDrillParts = New System.Windows.Forms.ComboBox()
        Me.lblDrillParts = New System.Windows.Forms.Label()
        Me.lblG = New System.Windows.Forms.Label()
        Me.ToggleApplyTaper = New System.Windows.Forms.CheckBox()
        Me.ToggleBottomFlat = New System.Windows.Forms.CheckBox()
        Me.ToggleThrough = New System.Windows.Forms.CheckBox()
        Me.lblTaperAngle = New System.Windows.Forms.Label()
        Me.lblBottom = New System.Windows.Forms.Label()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.ComboTaperAngle = New System.Windows.Forms.ComboBox()
        Me.ComboBottomAngle = New System.Windows.Forms.ComboBox()
        Me.ComboLength = New System.Windows.Forms.ComboBox()
        Me.ComboSTDDim = New System.Windows.Forms.ComboBox()
        Me.ComboToll = New System.Windows.Forms.ComboBox()
        Me.comboGasDim = New System.Windows.Forms.ComboBox()
        Me.lblA = New System.Windows.Forms.Label()
        Me.lblL = New System.Windows.Forms.Label()
        Me.lblDiam = New System.Windows.Forms.Label()
        Me.ToggleGas = New System.Windows.Forms.CheckBox()
        Me.ToggleToll = New System.Windows.Forms.CheckBox()
        Me.lblActualD = New System.Windows.Forms.Label()
        Me.OptHoleCDrill = New System.Windows.Forms.RadioButton()
        Me.ImageListCBoreSinkHoles = New System.Windows.Forms.ImageList(Me.components)
        Me.OptHoleCSink = New System.Windows.Forms.RadioButton()
        Me.ImageListCSinkHoles = New System.Windows.Forms.ImageList(Me.components)
        Me.OptHoleCBore = New System.Windows.Forms.RadioButton()
        Me.ImageListCBoreHoles = New System.Windows.Forms.ImageList(Me.components)
        Me.OptHoleSimple = New System.Windows.Forms.RadioButton()
        Me.ImageListSimpleHoles = New System.Windows.Forms.ImageList(Me.components)
        Me.btnBigDialog = New System.Windows.Forms.Button()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.TabType = New System.Windows.Forms.TabControl()
        Me.TabSimple = New System.Windows.Forms.TabPage()
        Me.TabThread = New System.Windows.Forms.TabPage()
        Me.ImageListHead = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.PanelLicExpired = New System.Windows.Forms.Panel()
        Me.lblLicExpired = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ErrCBore = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.StatusStrip.SuspendLayout()
        Me.PanelTreeView.SuspendLayout()
        CType(Me.TreeViewHoles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelHole.SuspendLayout()
        Me.GroupSettings.SuspendLayout()
        Me.GroupThread.SuspendLayout()
        CType(Me.PicThreadPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupCounter.SuspendLayout()
        CType(Me.PicCountertPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupData.SuspendLayout()
        CType(Me.ComboHoleColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabType.SuspendLayout()
        Me.PanelLicExpired.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrCBore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.ErrCBore.SetError(Me.StatusStrip, resources.GetString("StatusStrip.Error"))
        Me.ErrorProvider.SetError(Me.StatusStrip, resources.GetString("StatusStrip.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.StatusStrip, CType(resources.GetObject("StatusStrip.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.StatusStrip, CType(resources.GetObject("StatusStrip.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.StatusStrip, CType(resources.GetObject("StatusStrip.IconPadding"), Integer))
        Me.ErrCBore.SetIconPadding(Me.StatusStrip, CType(resources.GetObject("StatusStrip.IconPadding1"), Integer))
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip.Name = "StatusStrip"
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'PanelTreeView
        '
        resources.ApplyResources(Me.PanelTreeView, "PanelTreeView")
        Me.PanelTreeView.Controls.Add(Me.btnReduceDialog)
        Me.PanelTreeView.Controls.Add(Me.TreeViewHoles)
        Me.ErrorProvider.SetError(Me.PanelTreeView, resources.GetString("PanelTreeView.Error"))
        Me.ErrCBore.SetError(Me.PanelTreeView, resources.GetString("PanelTreeView.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.PanelTreeView, CType(resources.GetObject("PanelTreeView.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.PanelTreeView, CType(resources.GetObject("PanelTreeView.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.PanelTreeView, CType(resources.GetObject("PanelTreeView.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.PanelTreeView, CType(resources.GetObject("PanelTreeView.IconPadding1"), Integer))
        Me.PanelTreeView.Name = "PanelTreeView"
        '
        'btnReduceDialog
        '
        resources.ApplyResources(Me.btnReduceDialog, "btnReduceDialog")
        Me.ErrorProvider.SetError(Me.btnReduceDialog, resources.GetString("btnReduceDialog.Error"))
        Me.ErrCBore.SetError(Me.btnReduceDialog, resources.GetString("btnReduceDialog.Error1"))
        Me.btnReduceDialog.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnReduceDialog, CType(resources.GetObject("btnReduceDialog.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnReduceDialog, CType(resources.GetObject("btnReduceDialog.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnReduceDialog, CType(resources.GetObject("btnReduceDialog.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnReduceDialog, CType(resources.GetObject("btnReduceDialog.IconPadding1"), Integer))
        Me.btnReduceDialog.Image = My.Resources.Resources.cancel_16
        Me.btnReduceDialog.Name = "btnReduceDialog"
        Me.btnReduceDialog.UseVisualStyleBackColor = True
        '
        'TreeViewHoles
        '
        resources.ApplyResources(Me.TreeViewHoles, "TreeViewHoles")
        Me.ErrCBore.SetError(Me.TreeViewHoles, resources.GetString("TreeViewHoles.Error"))
        Me.ErrorProvider.SetError(Me.TreeViewHoles, resources.GetString("TreeViewHoles.Error1"))
        Me.TreeViewHoles.HideSelection = False
        Me.ErrCBore.SetIconAlignment(Me.TreeViewHoles, CType(resources.GetObject("TreeViewHoles.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.TreeViewHoles, CType(resources.GetObject("TreeViewHoles.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.TreeViewHoles, CType(resources.GetObject("TreeViewHoles.IconPadding"), Integer))
        Me.ErrCBore.SetIconPadding(Me.TreeViewHoles, CType(resources.GetObject("TreeViewHoles.IconPadding1"), Integer))
        Me.TreeViewHoles.ImageList = Me.ImageListTreeView
        Me.TreeViewHoles.Name = "TreeViewHoles"
        Override1.LabelEdit = Infragistics.Win.DefaultableBoolean.[False]
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.[Single]
        Me.TreeViewHoles.Override = Override1
        '
        'ImageListTreeView
        '
        Me.ImageListTreeView.ImageStream = CType(resources.GetObject("ImageListTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTreeView.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTreeView.Images.SetKeyName(0, "holeA.ico")
        Me.ImageListTreeView.Images.SetKeyName(1, "holeB.ico")
        Me.ImageListTreeView.Images.SetKeyName(2, "holeC.ico")
        Me.ImageListTreeView.Images.SetKeyName(3, "holeD.ico")
        Me.ImageListTreeView.Images.SetKeyName(4, "holeAF.ico")
        Me.ImageListTreeView.Images.SetKeyName(5, "holeBF.ico")
        Me.ImageListTreeView.Images.SetKeyName(6, "holeCF.ico")
        Me.ImageListTreeView.Images.SetKeyName(7, "holeDF.ico")
        '
        'PanelHole
        '
        resources.ApplyResources(Me.PanelHole, "PanelHole")
        Me.PanelHole.Controls.Add(Me.ComboUOM)
        Me.PanelHole.Controls.Add(Me.ToggleTriBall)
        Me.PanelHole.Controls.Add(Me.GroupSettings)
        Me.PanelHole.Controls.Add(Me.GroupThread)
        Me.PanelHole.Controls.Add(Me.GroupCounter)
        Me.PanelHole.Controls.Add(Me.GroupData)
        Me.PanelHole.Controls.Add(Me.OptHoleCDrill)
        Me.PanelHole.Controls.Add(Me.OptHoleCSink)
        Me.PanelHole.Controls.Add(Me.OptHoleCBore)
        Me.PanelHole.Controls.Add(Me.OptHoleSimple)
        Me.PanelHole.Controls.Add(Me.btnBigDialog)
        Me.PanelHole.Controls.Add(Me.btnTriBall)
        Me.PanelHole.Controls.Add(Me.btnApply)
        Me.PanelHole.Controls.Add(Me.btnOk)
        Me.PanelHole.Controls.Add(Me.btnCancel)
        Me.PanelHole.Controls.Add(Me.btnInfo)
        Me.PanelHole.Controls.Add(Me.TabType)
        Me.ErrorProvider.SetError(Me.PanelHole, resources.GetString("PanelHole.Error"))
        Me.ErrCBore.SetError(Me.PanelHole, resources.GetString("PanelHole.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.PanelHole, CType(resources.GetObject("PanelHole.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.PanelHole, CType(resources.GetObject("PanelHole.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.PanelHole, CType(resources.GetObject("PanelHole.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.PanelHole, CType(resources.GetObject("PanelHole.IconPadding1"), Integer))
        Me.PanelHole.Name = "PanelHole"
        '
        'ComboUOM
        '
        resources.ApplyResources(Me.ComboUOM, "ComboUOM")
        Me.ComboUOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboUOM, resources.GetString("ComboUOM.Error"))
        Me.ErrCBore.SetError(Me.ComboUOM, resources.GetString("ComboUOM.Error1"))
        Me.ComboUOM.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboUOM, CType(resources.GetObject("ComboUOM.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboUOM, CType(resources.GetObject("ComboUOM.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboUOM, CType(resources.GetObject("ComboUOM.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboUOM, CType(resources.GetObject("ComboUOM.IconPadding1"), Integer))
        Me.ComboUOM.Items.AddRange(New Object() {resources.GetString("ComboUOM.Items"), resources.GetString("ComboUOM.Items1")})
        Me.ComboUOM.Name = "ComboUOM"
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ErrorProvider.SetError(Me.ToggleTriBall, resources.GetString("ToggleTriBall.Error"))
        Me.ErrCBore.SetError(Me.ToggleTriBall, resources.GetString("ToggleTriBall.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleTriBall, CType(resources.GetObject("ToggleTriBall.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleTriBall, CType(resources.GetObject("ToggleTriBall.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleTriBall, CType(resources.GetObject("ToggleTriBall.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleTriBall, CType(resources.GetObject("ToggleTriBall.IconPadding1"), Integer))
        Me.ToggleTriBall.Name = "ToggleTriBall"
        UltraToolTipInfo1.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        resources.ApplyResources(UltraToolTipInfo1, "UltraToolTipInfo1")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleTriBall, UltraToolTipInfo1)
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'GroupSettings
        '
        resources.ApplyResources(Me.GroupSettings, "GroupSettings")
        Me.GroupSettings.Controls.Add(Me.btnDeleteSetting)
        Me.GroupSettings.Controls.Add(Me.btnApplySetting)
        Me.GroupSettings.Controls.Add(Me.BtnSaveSettings)
        Me.GroupSettings.Controls.Add(Me.ComboSettings)
        Me.ErrCBore.SetError(Me.GroupSettings, resources.GetString("GroupSettings.Error"))
        Me.ErrorProvider.SetError(Me.GroupSettings, resources.GetString("GroupSettings.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupSettings, CType(resources.GetObject("GroupSettings.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.GroupSettings, CType(resources.GetObject("GroupSettings.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupSettings, CType(resources.GetObject("GroupSettings.IconPadding"), Integer))
        Me.ErrCBore.SetIconPadding(Me.GroupSettings, CType(resources.GetObject("GroupSettings.IconPadding1"), Integer))
        Me.GroupSettings.Name = "GroupSettings"
        Me.GroupSettings.TabStop = False
        '
        'btnDeleteSetting
        '
        resources.ApplyResources(Me.btnDeleteSetting, "btnDeleteSetting")
        Me.ErrorProvider.SetError(Me.btnDeleteSetting, resources.GetString("btnDeleteSetting.Error"))
        Me.ErrCBore.SetError(Me.btnDeleteSetting, resources.GetString("btnDeleteSetting.Error1"))
        Me.btnDeleteSetting.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnDeleteSetting, CType(resources.GetObject("btnDeleteSetting.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnDeleteSetting, CType(resources.GetObject("btnDeleteSetting.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnDeleteSetting, CType(resources.GetObject("btnDeleteSetting.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnDeleteSetting, CType(resources.GetObject("btnDeleteSetting.IconPadding1"), Integer))
        Me.btnDeleteSetting.Image = My.Resources.Resources._02_del_imp
        Me.btnDeleteSetting.Name = "btnDeleteSetting"
        UltraToolTipInfo2.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo2, "UltraToolTipInfo2")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnDeleteSetting, UltraToolTipInfo2)
        Me.btnDeleteSetting.UseVisualStyleBackColor = True
        '
        'btnApplySetting
        '
        resources.ApplyResources(Me.btnApplySetting, "btnApplySetting")
        Me.ErrorProvider.SetError(Me.btnApplySetting, resources.GetString("btnApplySetting.Error"))
        Me.ErrCBore.SetError(Me.btnApplySetting, resources.GetString("btnApplySetting.Error1"))
        Me.btnApplySetting.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnApplySetting, CType(resources.GetObject("btnApplySetting.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnApplySetting, CType(resources.GetObject("btnApplySetting.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnApplySetting, CType(resources.GetObject("btnApplySetting.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnApplySetting, CType(resources.GetObject("btnApplySetting.IconPadding1"), Integer))
        Me.btnApplySetting.Image = My.Resources.Resources._03_appl_imp
        Me.btnApplySetting.Name = "btnApplySetting"
        UltraToolTipInfo3.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo3, "UltraToolTipInfo3")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnApplySetting, UltraToolTipInfo3)
        Me.btnApplySetting.UseVisualStyleBackColor = True
        '
        'BtnSaveSettings
        '
        resources.ApplyResources(Me.BtnSaveSettings, "BtnSaveSettings")
        Me.ErrorProvider.SetError(Me.BtnSaveSettings, resources.GetString("BtnSaveSettings.Error"))
        Me.ErrCBore.SetError(Me.BtnSaveSettings, resources.GetString("BtnSaveSettings.Error1"))
        Me.BtnSaveSettings.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.BtnSaveSettings, CType(resources.GetObject("BtnSaveSettings.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.BtnSaveSettings, CType(resources.GetObject("BtnSaveSettings.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.BtnSaveSettings, CType(resources.GetObject("BtnSaveSettings.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.BtnSaveSettings, CType(resources.GetObject("BtnSaveSettings.IconPadding1"), Integer))
        Me.BtnSaveSettings.Image = My.Resources.Resources._01_add_imp
        Me.BtnSaveSettings.Name = "BtnSaveSettings"
        UltraToolTipInfo4.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo4, "UltraToolTipInfo4")
        Me.UltraToolTipManager.SetUltraToolTip(Me.BtnSaveSettings, UltraToolTipInfo4)
        Me.BtnSaveSettings.UseVisualStyleBackColor = True
        '
        'ComboSettings
        '
        resources.ApplyResources(Me.ComboSettings, "ComboSettings")
        Me.ComboSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboSettings, resources.GetString("ComboSettings.Error"))
        Me.ErrCBore.SetError(Me.ComboSettings, resources.GetString("ComboSettings.Error1"))
        Me.ComboSettings.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboSettings, CType(resources.GetObject("ComboSettings.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboSettings, CType(resources.GetObject("ComboSettings.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboSettings, CType(resources.GetObject("ComboSettings.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboSettings, CType(resources.GetObject("ComboSettings.IconPadding1"), Integer))
        Me.ComboSettings.Name = "ComboSettings"
        '
        'GroupThread
        '
        resources.ApplyResources(Me.GroupThread, "GroupThread")
        Me.GroupThread.Controls.Add(Me.ToggleCalloutC)
        Me.GroupThread.Controls.Add(Me.ToggleCalloutD1)
        Me.GroupThread.Controls.Add(Me.ToggleCalloutH)
        Me.GroupThread.Controls.Add(Me.ToggleCalloutTD)
        Me.GroupThread.Controls.Add(Me.toggleCalloutP)
        Me.GroupThread.Controls.Add(Me.txtCallout)
        Me.GroupThread.Controls.Add(Me.ToggleCallout)
        Me.GroupThread.Controls.Add(Me.PicThreadPreview)
        Me.GroupThread.Controls.Add(Me.txtPitch)
        Me.GroupThread.Controls.Add(Me.lblP)
        Me.GroupThread.Controls.Add(Me.lblThreadPitch)
        Me.GroupThread.Controls.Add(Me.txtThreadDepth)
        Me.GroupThread.Controls.Add(Me.lblTD)
        Me.GroupThread.Controls.Add(Me.lblThreadDepth)
        Me.ErrCBore.SetError(Me.GroupThread, resources.GetString("GroupThread.Error"))
        Me.ErrorProvider.SetError(Me.GroupThread, resources.GetString("GroupThread.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupThread, CType(resources.GetObject("GroupThread.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.GroupThread, CType(resources.GetObject("GroupThread.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupThread, CType(resources.GetObject("GroupThread.IconPadding"), Integer))
        Me.ErrCBore.SetIconPadding(Me.GroupThread, CType(resources.GetObject("GroupThread.IconPadding1"), Integer))
        Me.GroupThread.Name = "GroupThread"
        Me.GroupThread.TabStop = False
        '
        'ToggleCalloutC
        '
        resources.ApplyResources(Me.ToggleCalloutC, "ToggleCalloutC")
        Me.ErrorProvider.SetError(Me.ToggleCalloutC, resources.GetString("ToggleCalloutC.Error"))
        Me.ErrCBore.SetError(Me.ToggleCalloutC, resources.GetString("ToggleCalloutC.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleCalloutC, CType(resources.GetObject("ToggleCalloutC.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleCalloutC, CType(resources.GetObject("ToggleCalloutC.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleCalloutC, CType(resources.GetObject("ToggleCalloutC.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleCalloutC, CType(resources.GetObject("ToggleCalloutC.IconPadding1"), Integer))
        Me.ToggleCalloutC.Name = "ToggleCalloutC"
        Me.ToggleCalloutC.UseVisualStyleBackColor = True
        '
        'ToggleCalloutD1
        '
        resources.ApplyResources(Me.ToggleCalloutD1, "ToggleCalloutD1")
        Me.ErrorProvider.SetError(Me.ToggleCalloutD1, resources.GetString("ToggleCalloutD1.Error"))
        Me.ErrCBore.SetError(Me.ToggleCalloutD1, resources.GetString("ToggleCalloutD1.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleCalloutD1, CType(resources.GetObject("ToggleCalloutD1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleCalloutD1, CType(resources.GetObject("ToggleCalloutD1.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleCalloutD1, CType(resources.GetObject("ToggleCalloutD1.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleCalloutD1, CType(resources.GetObject("ToggleCalloutD1.IconPadding1"), Integer))
        Me.ToggleCalloutD1.Name = "ToggleCalloutD1"
        Me.ToggleCalloutD1.UseVisualStyleBackColor = True
        '
        'ToggleCalloutH
        '
        resources.ApplyResources(Me.ToggleCalloutH, "ToggleCalloutH")
        Me.ErrorProvider.SetError(Me.ToggleCalloutH, resources.GetString("ToggleCalloutH.Error"))
        Me.ErrCBore.SetError(Me.ToggleCalloutH, resources.GetString("ToggleCalloutH.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleCalloutH, CType(resources.GetObject("ToggleCalloutH.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleCalloutH, CType(resources.GetObject("ToggleCalloutH.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleCalloutH, CType(resources.GetObject("ToggleCalloutH.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleCalloutH, CType(resources.GetObject("ToggleCalloutH.IconPadding1"), Integer))
        Me.ToggleCalloutH.Name = "ToggleCalloutH"
        Me.ToggleCalloutH.UseVisualStyleBackColor = True
        '
        'ToggleCalloutTD
        '
        resources.ApplyResources(Me.ToggleCalloutTD, "ToggleCalloutTD")
        Me.ErrorProvider.SetError(Me.ToggleCalloutTD, resources.GetString("ToggleCalloutTD.Error"))
        Me.ErrCBore.SetError(Me.ToggleCalloutTD, resources.GetString("ToggleCalloutTD.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleCalloutTD, CType(resources.GetObject("ToggleCalloutTD.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleCalloutTD, CType(resources.GetObject("ToggleCalloutTD.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleCalloutTD, CType(resources.GetObject("ToggleCalloutTD.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleCalloutTD, CType(resources.GetObject("ToggleCalloutTD.IconPadding1"), Integer))
        Me.ToggleCalloutTD.Name = "ToggleCalloutTD"
        Me.ToggleCalloutTD.UseVisualStyleBackColor = True
        '
        'toggleCalloutP
        '
        resources.ApplyResources(Me.toggleCalloutP, "toggleCalloutP")
        Me.ErrorProvider.SetError(Me.toggleCalloutP, resources.GetString("toggleCalloutP.Error"))
        Me.ErrCBore.SetError(Me.toggleCalloutP, resources.GetString("toggleCalloutP.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.toggleCalloutP, CType(resources.GetObject("toggleCalloutP.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.toggleCalloutP, CType(resources.GetObject("toggleCalloutP.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.toggleCalloutP, CType(resources.GetObject("toggleCalloutP.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.toggleCalloutP, CType(resources.GetObject("toggleCalloutP.IconPadding1"), Integer))
        Me.toggleCalloutP.Name = "toggleCalloutP"
        Me.toggleCalloutP.UseVisualStyleBackColor = True
        '
        'txtCallout
        '
        resources.ApplyResources(Me.txtCallout, "txtCallout")
        Me.ErrorProvider.SetError(Me.txtCallout, resources.GetString("txtCallout.Error"))
        Me.ErrCBore.SetError(Me.txtCallout, resources.GetString("txtCallout.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.txtCallout, CType(resources.GetObject("txtCallout.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.txtCallout, CType(resources.GetObject("txtCallout.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.txtCallout, CType(resources.GetObject("txtCallout.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.txtCallout, CType(resources.GetObject("txtCallout.IconPadding1"), Integer))
        Me.txtCallout.Name = "txtCallout"
        '
        'ToggleCallout
        '
        resources.ApplyResources(Me.ToggleCallout, "ToggleCallout")
        Me.ErrorProvider.SetError(Me.ToggleCallout, resources.GetString("ToggleCallout.Error"))
        Me.ErrCBore.SetError(Me.ToggleCallout, resources.GetString("ToggleCallout.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleCallout, CType(resources.GetObject("ToggleCallout.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleCallout, CType(resources.GetObject("ToggleCallout.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleCallout, CType(resources.GetObject("ToggleCallout.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleCallout, CType(resources.GetObject("ToggleCallout.IconPadding1"), Integer))
        Me.ToggleCallout.Name = "ToggleCallout"
        Me.ToggleCallout.UseVisualStyleBackColor = True
        '
        'PicThreadPreview
        '
        resources.ApplyResources(Me.PicThreadPreview, "PicThreadPreview")
        Me.ErrorProvider.SetError(Me.PicThreadPreview, resources.GetString("PicThreadPreview.Error"))
        Me.ErrCBore.SetError(Me.PicThreadPreview, resources.GetString("PicThreadPreview.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.PicThreadPreview, CType(resources.GetObject("PicThreadPreview.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.PicThreadPreview, CType(resources.GetObject("PicThreadPreview.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.PicThreadPreview, CType(resources.GetObject("PicThreadPreview.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.PicThreadPreview, CType(resources.GetObject("PicThreadPreview.IconPadding1"), Integer))
        Me.PicThreadPreview.Image = My.Resources.Resources.Filetto
        Me.PicThreadPreview.Name = "PicThreadPreview"
        Me.PicThreadPreview.TabStop = False
        '
        'txtPitch
        '
        resources.ApplyResources(Me.txtPitch, "txtPitch")
        Me.ErrorProvider.SetError(Me.txtPitch, resources.GetString("txtPitch.Error"))
        Me.ErrCBore.SetError(Me.txtPitch, resources.GetString("txtPitch.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.txtPitch, CType(resources.GetObject("txtPitch.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.txtPitch, CType(resources.GetObject("txtPitch.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.txtPitch, CType(resources.GetObject("txtPitch.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.txtPitch, CType(resources.GetObject("txtPitch.IconPadding1"), Integer))
        Me.txtPitch.Name = "txtPitch"
        '
        'lblP
        '
        resources.ApplyResources(Me.lblP, "lblP")
        Me.ErrorProvider.SetError(Me.lblP, resources.GetString("lblP.Error"))
        Me.ErrCBore.SetError(Me.lblP, resources.GetString("lblP.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblP, CType(resources.GetObject("lblP.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblP, CType(resources.GetObject("lblP.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblP, CType(resources.GetObject("lblP.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblP, CType(resources.GetObject("lblP.IconPadding1"), Integer))
        Me.lblP.Name = "lblP"
        '
        'lblThreadPitch
        '
        resources.ApplyResources(Me.lblThreadPitch, "lblThreadPitch")
        Me.ErrorProvider.SetError(Me.lblThreadPitch, resources.GetString("lblThreadPitch.Error"))
        Me.ErrCBore.SetError(Me.lblThreadPitch, resources.GetString("lblThreadPitch.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblThreadPitch, CType(resources.GetObject("lblThreadPitch.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblThreadPitch, CType(resources.GetObject("lblThreadPitch.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblThreadPitch, CType(resources.GetObject("lblThreadPitch.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblThreadPitch, CType(resources.GetObject("lblThreadPitch.IconPadding1"), Integer))
        Me.lblThreadPitch.Name = "lblThreadPitch"
        '
        'txtThreadDepth
        '
        resources.ApplyResources(Me.txtThreadDepth, "txtThreadDepth")
        Me.ErrorProvider.SetError(Me.txtThreadDepth, resources.GetString("txtThreadDepth.Error"))
        Me.ErrCBore.SetError(Me.txtThreadDepth, resources.GetString("txtThreadDepth.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.txtThreadDepth, CType(resources.GetObject("txtThreadDepth.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.txtThreadDepth, CType(resources.GetObject("txtThreadDepth.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.txtThreadDepth, CType(resources.GetObject("txtThreadDepth.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.txtThreadDepth, CType(resources.GetObject("txtThreadDepth.IconPadding1"), Integer))
        Me.txtThreadDepth.Name = "txtThreadDepth"
        '
        'lblTD
        '
        resources.ApplyResources(Me.lblTD, "lblTD")
        Me.ErrorProvider.SetError(Me.lblTD, resources.GetString("lblTD.Error"))
        Me.ErrCBore.SetError(Me.lblTD, resources.GetString("lblTD.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblTD, CType(resources.GetObject("lblTD.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblTD, CType(resources.GetObject("lblTD.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblTD, CType(resources.GetObject("lblTD.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblTD, CType(resources.GetObject("lblTD.IconPadding1"), Integer))
        Me.lblTD.Name = "lblTD"
        '
        'lblThreadDepth
        '
        resources.ApplyResources(Me.lblThreadDepth, "lblThreadDepth")
        Me.ErrorProvider.SetError(Me.lblThreadDepth, resources.GetString("lblThreadDepth.Error"))
        Me.ErrCBore.SetError(Me.lblThreadDepth, resources.GetString("lblThreadDepth.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblThreadDepth, CType(resources.GetObject("lblThreadDepth.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblThreadDepth, CType(resources.GetObject("lblThreadDepth.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblThreadDepth, CType(resources.GetObject("lblThreadDepth.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblThreadDepth, CType(resources.GetObject("lblThreadDepth.IconPadding1"), Integer))
        Me.lblThreadDepth.Name = "lblThreadDepth"
        '
        'GroupCounter
        '
        resources.ApplyResources(Me.GroupCounter, "GroupCounter")
        Me.GroupCounter.Controls.Add(Me.ToggleLoadStandardAuto)
        Me.GroupCounter.Controls.Add(Me.btnLoadSettings)
        Me.GroupCounter.Controls.Add(Me.ToggleSetC)
        Me.GroupCounter.Controls.Add(Me.PicCountertPreview)
        Me.GroupCounter.Controls.Add(Me.lblB)
        Me.GroupCounter.Controls.Add(Me.ComboCounterAngle)
        Me.GroupCounter.Controls.Add(Me.lblCounterAngle)
        Me.GroupCounter.Controls.Add(Me.lblC)
        Me.GroupCounter.Controls.Add(Me.ComboCounterDepth)
        Me.GroupCounter.Controls.Add(Me.lblD1)
        Me.GroupCounter.Controls.Add(Me.lblCounterDepth)
        Me.GroupCounter.Controls.Add(Me.ComboCounterDiameter)
        Me.GroupCounter.Controls.Add(Me.lblCouterDiam)
        Me.ErrCBore.SetError(Me.GroupCounter, resources.GetString("GroupCounter.Error"))
        Me.ErrorProvider.SetError(Me.GroupCounter, resources.GetString("GroupCounter.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupCounter, CType(resources.GetObject("GroupCounter.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.GroupCounter, CType(resources.GetObject("GroupCounter.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupCounter, CType(resources.GetObject("GroupCounter.IconPadding"), Integer))
        Me.ErrCBore.SetIconPadding(Me.GroupCounter, CType(resources.GetObject("GroupCounter.IconPadding1"), Integer))
        Me.GroupCounter.Name = "GroupCounter"
        Me.GroupCounter.TabStop = False
        '
        'ToggleLoadStandardAuto
        '
        resources.ApplyResources(Me.ToggleLoadStandardAuto, "ToggleLoadStandardAuto")
        Me.ErrorProvider.SetError(Me.ToggleLoadStandardAuto, resources.GetString("ToggleLoadStandardAuto.Error"))
        Me.ErrCBore.SetError(Me.ToggleLoadStandardAuto, resources.GetString("ToggleLoadStandardAuto.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleLoadStandardAuto, CType(resources.GetObject("ToggleLoadStandardAuto.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleLoadStandardAuto, CType(resources.GetObject("ToggleLoadStandardAuto.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleLoadStandardAuto, CType(resources.GetObject("ToggleLoadStandardAuto.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleLoadStandardAuto, CType(resources.GetObject("ToggleLoadStandardAuto.IconPadding1"), Integer))
        Me.ToggleLoadStandardAuto.Name = "ToggleLoadStandardAuto"
        Me.ToggleLoadStandardAuto.UseVisualStyleBackColor = True
        '
        'btnLoadSettings
        '
        resources.ApplyResources(Me.btnLoadSettings, "btnLoadSettings")
        Me.ErrorProvider.SetError(Me.btnLoadSettings, resources.GetString("btnLoadSettings.Error"))
        Me.ErrCBore.SetError(Me.btnLoadSettings, resources.GetString("btnLoadSettings.Error1"))
        Me.btnLoadSettings.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnLoadSettings, CType(resources.GetObject("btnLoadSettings.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnLoadSettings, CType(resources.GetObject("btnLoadSettings.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnLoadSettings, CType(resources.GetObject("btnLoadSettings.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnLoadSettings, CType(resources.GetObject("btnLoadSettings.IconPadding1"), Integer))
        Me.btnLoadSettings.Image = My.Resources.Resources._01_add_imp
        Me.btnLoadSettings.Name = "btnLoadSettings"
        UltraToolTipInfo5.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo5, "UltraToolTipInfo5")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnLoadSettings, UltraToolTipInfo5)
        Me.btnLoadSettings.UseVisualStyleBackColor = True
        '
        'ToggleSetC
        '
        resources.ApplyResources(Me.ToggleSetC, "ToggleSetC")
        Me.ErrorProvider.SetError(Me.ToggleSetC, resources.GetString("ToggleSetC.Error"))
        Me.ErrCBore.SetError(Me.ToggleSetC, resources.GetString("ToggleSetC.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleSetC, CType(resources.GetObject("ToggleSetC.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleSetC, CType(resources.GetObject("ToggleSetC.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleSetC, CType(resources.GetObject("ToggleSetC.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleSetC, CType(resources.GetObject("ToggleSetC.IconPadding1"), Integer))
        Me.ToggleSetC.Name = "ToggleSetC"
        Me.ToggleSetC.UseVisualStyleBackColor = True
        '
        'PicCountertPreview
        '
        resources.ApplyResources(Me.PicCountertPreview, "PicCountertPreview")
        Me.ErrorProvider.SetError(Me.PicCountertPreview, resources.GetString("PicCountertPreview.Error"))
        Me.ErrCBore.SetError(Me.PicCountertPreview, resources.GetString("PicCountertPreview.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.PicCountertPreview, CType(resources.GetObject("PicCountertPreview.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.PicCountertPreview, CType(resources.GetObject("PicCountertPreview.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.PicCountertPreview, CType(resources.GetObject("PicCountertPreview.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.PicCountertPreview, CType(resources.GetObject("PicCountertPreview.IconPadding1"), Integer))
        Me.PicCountertPreview.Image = My.Resources.Resources.TestaIncassSva
        Me.PicCountertPreview.Name = "PicCountertPreview"
        Me.PicCountertPreview.TabStop = False
        '
        'lblB
        '
        resources.ApplyResources(Me.lblB, "lblB")
        Me.ErrorProvider.SetError(Me.lblB, resources.GetString("lblB.Error"))
        Me.ErrCBore.SetError(Me.lblB, resources.GetString("lblB.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblB, CType(resources.GetObject("lblB.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblB, CType(resources.GetObject("lblB.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblB, CType(resources.GetObject("lblB.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblB, CType(resources.GetObject("lblB.IconPadding1"), Integer))
        Me.lblB.Name = "lblB"
        '
        'ComboCounterAngle
        '
        resources.ApplyResources(Me.ComboCounterAngle, "ComboCounterAngle")
        Me.ErrorProvider.SetError(Me.ComboCounterAngle, resources.GetString("ComboCounterAngle.Error"))
        Me.ErrCBore.SetError(Me.ComboCounterAngle, resources.GetString("ComboCounterAngle.Error1"))
        Me.ComboCounterAngle.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboCounterAngle, CType(resources.GetObject("ComboCounterAngle.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboCounterAngle, CType(resources.GetObject("ComboCounterAngle.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboCounterAngle, CType(resources.GetObject("ComboCounterAngle.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboCounterAngle, CType(resources.GetObject("ComboCounterAngle.IconPadding1"), Integer))
        Me.ComboCounterAngle.Name = "ComboCounterAngle"
        '
        'lblCounterAngle
        '
        resources.ApplyResources(Me.lblCounterAngle, "lblCounterAngle")
        Me.ErrorProvider.SetError(Me.lblCounterAngle, resources.GetString("lblCounterAngle.Error"))
        Me.ErrCBore.SetError(Me.lblCounterAngle, resources.GetString("lblCounterAngle.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblCounterAngle, CType(resources.GetObject("lblCounterAngle.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblCounterAngle, CType(resources.GetObject("lblCounterAngle.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblCounterAngle, CType(resources.GetObject("lblCounterAngle.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblCounterAngle, CType(resources.GetObject("lblCounterAngle.IconPadding1"), Integer))
        Me.lblCounterAngle.Name = "lblCounterAngle"
        '
        'lblC
        '
        resources.ApplyResources(Me.lblC, "lblC")
        Me.ErrorProvider.SetError(Me.lblC, resources.GetString("lblC.Error"))
        Me.ErrCBore.SetError(Me.lblC, resources.GetString("lblC.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblC, CType(resources.GetObject("lblC.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblC, CType(resources.GetObject("lblC.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblC, CType(resources.GetObject("lblC.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblC, CType(resources.GetObject("lblC.IconPadding1"), Integer))
        Me.lblC.Name = "lblC"
        '
        'ComboCounterDepth
        '
        resources.ApplyResources(Me.ComboCounterDepth, "ComboCounterDepth")
        Me.ErrorProvider.SetError(Me.ComboCounterDepth, resources.GetString("ComboCounterDepth.Error"))
        Me.ErrCBore.SetError(Me.ComboCounterDepth, resources.GetString("ComboCounterDepth.Error1"))
        Me.ComboCounterDepth.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboCounterDepth, CType(resources.GetObject("ComboCounterDepth.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboCounterDepth, CType(resources.GetObject("ComboCounterDepth.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboCounterDepth, CType(resources.GetObject("ComboCounterDepth.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboCounterDepth, CType(resources.GetObject("ComboCounterDepth.IconPadding1"), Integer))
        Me.ComboCounterDepth.Name = "ComboCounterDepth"
        '
        'lblD1
        '
        resources.ApplyResources(Me.lblD1, "lblD1")
        Me.ErrorProvider.SetError(Me.lblD1, resources.GetString("lblD1.Error"))
        Me.ErrCBore.SetError(Me.lblD1, resources.GetString("lblD1.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblD1, CType(resources.GetObject("lblD1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblD1, CType(resources.GetObject("lblD1.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblD1, CType(resources.GetObject("lblD1.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblD1, CType(resources.GetObject("lblD1.IconPadding1"), Integer))
        Me.lblD1.Name = "lblD1"
        '
        'lblCounterDepth
        '
        resources.ApplyResources(Me.lblCounterDepth, "lblCounterDepth")
        Me.ErrorProvider.SetError(Me.lblCounterDepth, resources.GetString("lblCounterDepth.Error"))
        Me.ErrCBore.SetError(Me.lblCounterDepth, resources.GetString("lblCounterDepth.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblCounterDepth, CType(resources.GetObject("lblCounterDepth.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblCounterDepth, CType(resources.GetObject("lblCounterDepth.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblCounterDepth, CType(resources.GetObject("lblCounterDepth.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblCounterDepth, CType(resources.GetObject("lblCounterDepth.IconPadding1"), Integer))
        Me.lblCounterDepth.Name = "lblCounterDepth"
        '
        'ComboCounterDiameter
        '
        resources.ApplyResources(Me.ComboCounterDiameter, "ComboCounterDiameter")
        Me.ErrorProvider.SetError(Me.ComboCounterDiameter, resources.GetString("ComboCounterDiameter.Error"))
        Me.ErrCBore.SetError(Me.ComboCounterDiameter, resources.GetString("ComboCounterDiameter.Error1"))
        Me.ComboCounterDiameter.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboCounterDiameter, CType(resources.GetObject("ComboCounterDiameter.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboCounterDiameter, CType(resources.GetObject("ComboCounterDiameter.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboCounterDiameter, CType(resources.GetObject("ComboCounterDiameter.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboCounterDiameter, CType(resources.GetObject("ComboCounterDiameter.IconPadding1"), Integer))
        Me.ComboCounterDiameter.Name = "ComboCounterDiameter"
        '
        'lblCouterDiam
        '
        resources.ApplyResources(Me.lblCouterDiam, "lblCouterDiam")
        Me.ErrorProvider.SetError(Me.lblCouterDiam, resources.GetString("lblCouterDiam.Error"))
        Me.ErrCBore.SetError(Me.lblCouterDiam, resources.GetString("lblCouterDiam.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblCouterDiam, CType(resources.GetObject("lblCouterDiam.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblCouterDiam, CType(resources.GetObject("lblCouterDiam.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblCouterDiam, CType(resources.GetObject("lblCouterDiam.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblCouterDiam, CType(resources.GetObject("lblCouterDiam.IconPadding1"), Integer))
        Me.lblCouterDiam.Name = "lblCouterDiam"
        '
        'GroupData
        '
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Controls.Add(Me.lblHoleColor)
        Me.GroupData.Controls.Add(Me.ToggleApplyColor)
        Me.GroupData.Controls.Add(Me.ComboHoleColor)
        Me.GroupData.Controls.Add(Me.lblThreadPerInch)
        Me.GroupData.Controls.Add(Me.ComboPitch)
        Me.GroupData.Controls.Add(Me.lblDReal)
        Me.GroupData.Controls.Add(Me.ToggleDrillParts)
        Me.GroupData.Controls.Add(Me.ComboDrillParts)
        Me.GroupData.Controls.Add(Me.lblDrillParts)
        Me.GroupData.Controls.Add(Me.lblG)
        Me.GroupData.Controls.Add(Me.ToggleApplyTaper)
        Me.GroupData.Controls.Add(Me.ToggleBottomFlat)
        Me.GroupData.Controls.Add(Me.ToggleThrough)
        Me.GroupData.Controls.Add(Me.lblTaperAngle)
        Me.GroupData.Controls.Add(Me.lblBottom)
        Me.GroupData.Controls.Add(Me.lblLength)
        Me.GroupData.Controls.Add(Me.ComboTaperAngle)
        Me.GroupData.Controls.Add(Me.ComboBottomAngle)
        Me.GroupData.Controls.Add(Me.ComboLength)
        Me.GroupData.Controls.Add(Me.ComboSTDDim)
        Me.GroupData.Controls.Add(Me.ComboToll)
        Me.GroupData.Controls.Add(Me.comboGasDim)
        Me.GroupData.Controls.Add(Me.lblA)
        Me.GroupData.Controls.Add(Me.lblL)
        Me.GroupData.Controls.Add(Me.lblDiam)
        Me.GroupData.Controls.Add(Me.ToggleGas)
        Me.GroupData.Controls.Add(Me.ToggleToll)
        Me.GroupData.Controls.Add(Me.lblActualD)
        Me.ErrCBore.SetError(Me.GroupData, resources.GetString("GroupData.Error"))
        Me.ErrorProvider.SetError(Me.GroupData, resources.GetString("GroupData.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.GroupData, CType(resources.GetObject("GroupData.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.GroupData, CType(resources.GetObject("GroupData.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconPadding(Me.GroupData, CType(resources.GetObject("GroupData.IconPadding"), Integer))
        Me.ErrCBore.SetIconPadding(Me.GroupData, CType(resources.GetObject("GroupData.IconPadding1"), Integer))
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        '
        'lblHoleColor
        '
        resources.ApplyResources(Me.lblHoleColor, "lblHoleColor")
        Me.ErrorProvider.SetError(Me.lblHoleColor, resources.GetString("lblHoleColor.Error"))
        Me.ErrCBore.SetError(Me.lblHoleColor, resources.GetString("lblHoleColor.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblHoleColor, CType(resources.GetObject("lblHoleColor.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblHoleColor, CType(resources.GetObject("lblHoleColor.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblHoleColor, CType(resources.GetObject("lblHoleColor.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblHoleColor, CType(resources.GetObject("lblHoleColor.IconPadding1"), Integer))
        Me.lblHoleColor.Name = "lblHoleColor"
        '
        'ToggleApplyColor
        '
        resources.ApplyResources(Me.ToggleApplyColor, "ToggleApplyColor")
        Me.ErrorProvider.SetError(Me.ToggleApplyColor, resources.GetString("ToggleApplyColor.Error"))
        Me.ErrCBore.SetError(Me.ToggleApplyColor, resources.GetString("ToggleApplyColor.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleApplyColor, CType(resources.GetObject("ToggleApplyColor.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleApplyColor, CType(resources.GetObject("ToggleApplyColor.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleApplyColor, CType(resources.GetObject("ToggleApplyColor.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleApplyColor, CType(resources.GetObject("ToggleApplyColor.IconPadding1"), Integer))
        Me.ToggleApplyColor.Name = "ToggleApplyColor"
        Me.ToggleApplyColor.UseVisualStyleBackColor = True
        '
        'ComboHoleColor
        '
        resources.ApplyResources(Me.ComboHoleColor, "ComboHoleColor")
        Me.ComboHoleColor.Color = System.Drawing.Color.Blue
        Me.ErrCBore.SetError(Me.ComboHoleColor, resources.GetString("ComboHoleColor.Error"))
        Me.ErrorProvider.SetError(Me.ComboHoleColor, resources.GetString("ComboHoleColor.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ComboHoleColor, CType(resources.GetObject("ComboHoleColor.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ComboHoleColor, CType(resources.GetObject("ComboHoleColor.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboHoleColor, CType(resources.GetObject("ComboHoleColor.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboHoleColor, CType(resources.GetObject("ComboHoleColor.IconPadding1"), Integer))
        Me.ComboHoleColor.Name = "ComboHoleColor"
        '
        'lblThreadPerInch
        '
        resources.ApplyResources(Me.lblThreadPerInch, "lblThreadPerInch")
        Me.ErrorProvider.SetError(Me.lblThreadPerInch, resources.GetString("lblThreadPerInch.Error"))
        Me.ErrCBore.SetError(Me.lblThreadPerInch, resources.GetString("lblThreadPerInch.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblThreadPerInch, CType(resources.GetObject("lblThreadPerInch.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblThreadPerInch, CType(resources.GetObject("lblThreadPerInch.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblThreadPerInch, CType(resources.GetObject("lblThreadPerInch.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblThreadPerInch, CType(resources.GetObject("lblThreadPerInch.IconPadding1"), Integer))
        Me.lblThreadPerInch.Name = "lblThreadPerInch"
        '
        'ComboPitch
        '
        resources.ApplyResources(Me.ComboPitch, "ComboPitch")
        Me.ComboPitch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboPitch, resources.GetString("ComboPitch.Error"))
        Me.ErrCBore.SetError(Me.ComboPitch, resources.GetString("ComboPitch.Error1"))
        Me.ComboPitch.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboPitch, CType(resources.GetObject("ComboPitch.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboPitch, CType(resources.GetObject("ComboPitch.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboPitch, CType(resources.GetObject("ComboPitch.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboPitch, CType(resources.GetObject("ComboPitch.IconPadding1"), Integer))
        Me.ComboPitch.Name = "ComboPitch"
        '
        'lblDReal
        '
        resources.ApplyResources(Me.lblDReal, "lblDReal")
        Me.ErrorProvider.SetError(Me.lblDReal, resources.GetString("lblDReal.Error"))
        Me.ErrCBore.SetError(Me.lblDReal, resources.GetString("lblDReal.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblDReal, CType(resources.GetObject("lblDReal.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblDReal, CType(resources.GetObject("lblDReal.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblDReal, CType(resources.GetObject("lblDReal.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblDReal, CType(resources.GetObject("lblDReal.IconPadding1"), Integer))
        Me.lblDReal.Name = "lblDReal"
        '
        'ToggleDrillParts
        '
        resources.ApplyResources(Me.ToggleDrillParts, "ToggleDrillParts")
        Me.ErrorProvider.SetError(Me.ToggleDrillParts, resources.GetString("ToggleDrillParts.Error"))
        Me.ErrCBore.SetError(Me.ToggleDrillParts, resources.GetString("ToggleDrillParts.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleDrillParts, CType(resources.GetObject("ToggleDrillParts.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleDrillParts, CType(resources.GetObject("ToggleDrillParts.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleDrillParts, CType(resources.GetObject("ToggleDrillParts.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleDrillParts, CType(resources.GetObject("ToggleDrillParts.IconPadding1"), Integer))
        Me.ToggleDrillParts.Name = "ToggleDrillParts"
        Me.ToggleDrillParts.UseVisualStyleBackColor = True
        '
        'ComboDrillParts
        '
        resources.ApplyResources(Me.ComboDrillParts, "ComboDrillParts")
        Me.ComboDrillParts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboDrillParts, resources.GetString("ComboDrillParts.Error"))
        Me.ErrCBore.SetError(Me.ComboDrillParts, resources.GetString("ComboDrillParts.Error1"))
        Me.ComboDrillParts.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboDrillParts, CType(resources.GetObject("ComboDrillParts.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboDrillParts, CType(resources.GetObject("ComboDrillParts.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboDrillParts, CType(resources.GetObject("ComboDrillParts.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboDrillParts, CType(resources.GetObject("ComboDrillParts.IconPadding1"), Integer))
        Me.ComboDrillParts.Name = "ComboDrillParts"
        '
        'lblDrillParts
        '
        resources.ApplyResources(Me.lblDrillParts, "lblDrillParts")
        Me.ErrorProvider.SetError(Me.lblDrillParts, resources.GetString("lblDrillParts.Error"))
        Me.ErrCBore.SetError(Me.lblDrillParts, resources.GetString("lblDrillParts.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblDrillParts, CType(resources.GetObject("lblDrillParts.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblDrillParts, CType(resources.GetObject("lblDrillParts.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblDrillParts, CType(resources.GetObject("lblDrillParts.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblDrillParts, CType(resources.GetObject("lblDrillParts.IconPadding1"), Integer))
        Me.lblDrillParts.Name = "lblDrillParts"
        '
        'lblG
        '
        resources.ApplyResources(Me.lblG, "lblG")
        Me.ErrorProvider.SetError(Me.lblG, resources.GetString("lblG.Error"))
        Me.ErrCBore.SetError(Me.lblG, resources.GetString("lblG.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblG, CType(resources.GetObject("lblG.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblG, CType(resources.GetObject("lblG.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblG, CType(resources.GetObject("lblG.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblG, CType(resources.GetObject("lblG.IconPadding1"), Integer))
        Me.lblG.Name = "lblG"
        '
        'ToggleApplyTaper
        '
        resources.ApplyResources(Me.ToggleApplyTaper, "ToggleApplyTaper")
        Me.ErrorProvider.SetError(Me.ToggleApplyTaper, resources.GetString("ToggleApplyTaper.Error"))
        Me.ErrCBore.SetError(Me.ToggleApplyTaper, resources.GetString("ToggleApplyTaper.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleApplyTaper, CType(resources.GetObject("ToggleApplyTaper.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleApplyTaper, CType(resources.GetObject("ToggleApplyTaper.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleApplyTaper, CType(resources.GetObject("ToggleApplyTaper.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleApplyTaper, CType(resources.GetObject("ToggleApplyTaper.IconPadding1"), Integer))
        Me.ToggleApplyTaper.Name = "ToggleApplyTaper"
        Me.ToggleApplyTaper.UseVisualStyleBackColor = True
        '
        'ToggleBottomFlat
        '
        resources.ApplyResources(Me.ToggleBottomFlat, "ToggleBottomFlat")
        Me.ErrorProvider.SetError(Me.ToggleBottomFlat, resources.GetString("ToggleBottomFlat.Error"))
        Me.ErrCBore.SetError(Me.ToggleBottomFlat, resources.GetString("ToggleBottomFlat.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleBottomFlat, CType(resources.GetObject("ToggleBottomFlat.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleBottomFlat, CType(resources.GetObject("ToggleBottomFlat.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleBottomFlat, CType(resources.GetObject("ToggleBottomFlat.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleBottomFlat, CType(resources.GetObject("ToggleBottomFlat.IconPadding1"), Integer))
        Me.ToggleBottomFlat.Name = "ToggleBottomFlat"
        Me.ToggleBottomFlat.UseVisualStyleBackColor = True
        '
        'ToggleThrough
        '
        resources.ApplyResources(Me.ToggleThrough, "ToggleThrough")
        Me.ErrorProvider.SetError(Me.ToggleThrough, resources.GetString("ToggleThrough.Error"))
        Me.ErrCBore.SetError(Me.ToggleThrough, resources.GetString("ToggleThrough.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleThrough, CType(resources.GetObject("ToggleThrough.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleThrough, CType(resources.GetObject("ToggleThrough.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleThrough, CType(resources.GetObject("ToggleThrough.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleThrough, CType(resources.GetObject("ToggleThrough.IconPadding1"), Integer))
        Me.ToggleThrough.Name = "ToggleThrough"
        Me.ToggleThrough.UseVisualStyleBackColor = True
        '
        'lblTaperAngle
        '
        resources.ApplyResources(Me.lblTaperAngle, "lblTaperAngle")
        Me.ErrorProvider.SetError(Me.lblTaperAngle, resources.GetString("lblTaperAngle.Error"))
        Me.ErrCBore.SetError(Me.lblTaperAngle, resources.GetString("lblTaperAngle.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblTaperAngle, CType(resources.GetObject("lblTaperAngle.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblTaperAngle, CType(resources.GetObject("lblTaperAngle.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblTaperAngle, CType(resources.GetObject("lblTaperAngle.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblTaperAngle, CType(resources.GetObject("lblTaperAngle.IconPadding1"), Integer))
        Me.lblTaperAngle.Name = "lblTaperAngle"
        '
        'lblBottom
        '
        resources.ApplyResources(Me.lblBottom, "lblBottom")
        Me.ErrorProvider.SetError(Me.lblBottom, resources.GetString("lblBottom.Error"))
        Me.ErrCBore.SetError(Me.lblBottom, resources.GetString("lblBottom.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblBottom, CType(resources.GetObject("lblBottom.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblBottom, CType(resources.GetObject("lblBottom.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblBottom, CType(resources.GetObject("lblBottom.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblBottom, CType(resources.GetObject("lblBottom.IconPadding1"), Integer))
        Me.lblBottom.Name = "lblBottom"
        '
        'lblLength
        '
        resources.ApplyResources(Me.lblLength, "lblLength")
        Me.ErrorProvider.SetError(Me.lblLength, resources.GetString("lblLength.Error"))
        Me.ErrCBore.SetError(Me.lblLength, resources.GetString("lblLength.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblLength, CType(resources.GetObject("lblLength.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblLength, CType(resources.GetObject("lblLength.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblLength, CType(resources.GetObject("lblLength.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblLength, CType(resources.GetObject("lblLength.IconPadding1"), Integer))
        Me.lblLength.Name = "lblLength"
        '
        'ComboTaperAngle
        '
        resources.ApplyResources(Me.ComboTaperAngle, "ComboTaperAngle")
        Me.ComboTaperAngle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboTaperAngle, resources.GetString("ComboTaperAngle.Error"))
        Me.ErrCBore.SetError(Me.ComboTaperAngle, resources.GetString("ComboTaperAngle.Error1"))
        Me.ComboTaperAngle.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboTaperAngle, CType(resources.GetObject("ComboTaperAngle.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboTaperAngle, CType(resources.GetObject("ComboTaperAngle.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboTaperAngle, CType(resources.GetObject("ComboTaperAngle.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboTaperAngle, CType(resources.GetObject("ComboTaperAngle.IconPadding1"), Integer))
        Me.ComboTaperAngle.Items.AddRange(New Object() {resources.GetString("ComboTaperAngle.Items"), resources.GetString("ComboTaperAngle.Items1"), resources.GetString("ComboTaperAngle.Items2"), resources.GetString("ComboTaperAngle.Items3"), resources.GetString("ComboTaperAngle.Items4"), resources.GetString("ComboTaperAngle.Items5"), resources.GetString("ComboTaperAngle.Items6")})
        Me.ComboTaperAngle.Name = "ComboTaperAngle"
        '
        'ComboBottomAngle
        '
        resources.ApplyResources(Me.ComboBottomAngle, "ComboBottomAngle")
        Me.ErrorProvider.SetError(Me.ComboBottomAngle, resources.GetString("ComboBottomAngle.Error"))
        Me.ErrCBore.SetError(Me.ComboBottomAngle, resources.GetString("ComboBottomAngle.Error1"))
        Me.ComboBottomAngle.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboBottomAngle, CType(resources.GetObject("ComboBottomAngle.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboBottomAngle, CType(resources.GetObject("ComboBottomAngle.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboBottomAngle, CType(resources.GetObject("ComboBottomAngle.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboBottomAngle, CType(resources.GetObject("ComboBottomAngle.IconPadding1"), Integer))
        Me.ComboBottomAngle.Items.AddRange(New Object() {resources.GetString("ComboBottomAngle.Items"), resources.GetString("ComboBottomAngle.Items1"), resources.GetString("ComboBottomAngle.Items2"), resources.GetString("ComboBottomAngle.Items3"), resources.GetString("ComboBottomAngle.Items4"), resources.GetString("ComboBottomAngle.Items5")})
        Me.ComboBottomAngle.Name = "ComboBottomAngle"
        '
        'ComboLength
        '
        resources.ApplyResources(Me.ComboLength, "ComboLength")
        Me.ErrorProvider.SetError(Me.ComboLength, resources.GetString("ComboLength.Error"))
        Me.ErrCBore.SetError(Me.ComboLength, resources.GetString("ComboLength.Error1"))
        Me.ComboLength.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboLength, CType(resources.GetObject("ComboLength.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboLength, CType(resources.GetObject("ComboLength.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboLength, CType(resources.GetObject("ComboLength.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboLength, CType(resources.GetObject("ComboLength.IconPadding1"), Integer))
        Me.ComboLength.Name = "ComboLength"
        '
        'ComboSTDDim
        '
        resources.ApplyResources(Me.ComboSTDDim, "ComboSTDDim")
        Me.ComboSTDDim.DropDownWidth = 76
        Me.ErrorProvider.SetError(Me.ComboSTDDim, resources.GetString("ComboSTDDim.Error"))
        Me.ErrCBore.SetError(Me.ComboSTDDim, resources.GetString("ComboSTDDim.Error1"))
        Me.ComboSTDDim.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboSTDDim, CType(resources.GetObject("ComboSTDDim.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboSTDDim, CType(resources.GetObject("ComboSTDDim.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboSTDDim, CType(resources.GetObject("ComboSTDDim.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboSTDDim, CType(resources.GetObject("ComboSTDDim.IconPadding1"), Integer))
        Me.ComboSTDDim.Name = "ComboSTDDim"
        '
        'ComboToll
        '
        resources.ApplyResources(Me.ComboToll, "ComboToll")
        Me.ComboToll.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.ComboToll, resources.GetString("ComboToll.Error"))
        Me.ErrCBore.SetError(Me.ComboToll, resources.GetString("ComboToll.Error1"))
        Me.ComboToll.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.ComboToll, CType(resources.GetObject("ComboToll.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.ComboToll, CType(resources.GetObject("ComboToll.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ComboToll, CType(resources.GetObject("ComboToll.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ComboToll, CType(resources.GetObject("ComboToll.IconPadding1"), Integer))
        Me.ComboToll.Items.AddRange(New Object() {resources.GetString("ComboToll.Items"), resources.GetString("ComboToll.Items1"), resources.GetString("ComboToll.Items2")})
        Me.ComboToll.Name = "ComboToll"
        '
        'comboGasDim
        '
        resources.ApplyResources(Me.comboGasDim, "comboGasDim")
        Me.comboGasDim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider.SetError(Me.comboGasDim, resources.GetString("comboGasDim.Error"))
        Me.ErrCBore.SetError(Me.comboGasDim, resources.GetString("comboGasDim.Error1"))
        Me.comboGasDim.FormattingEnabled = True
        Me.ErrCBore.SetIconAlignment(Me.comboGasDim, CType(resources.GetObject("comboGasDim.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.comboGasDim, CType(resources.GetObject("comboGasDim.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.comboGasDim, CType(resources.GetObject("comboGasDim.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.comboGasDim, CType(resources.GetObject("comboGasDim.IconPadding1"), Integer))
        Me.comboGasDim.Name = "comboGasDim"
        '
        'lblA
        '
        resources.ApplyResources(Me.lblA, "lblA")
        Me.ErrorProvider.SetError(Me.lblA, resources.GetString("lblA.Error"))
        Me.ErrCBore.SetError(Me.lblA, resources.GetString("lblA.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblA, CType(resources.GetObject("lblA.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblA, CType(resources.GetObject("lblA.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblA, CType(resources.GetObject("lblA.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblA, CType(resources.GetObject("lblA.IconPadding1"), Integer))
        Me.lblA.Name = "lblA"
        '
        'lblL
        '
        resources.ApplyResources(Me.lblL, "lblL")
        Me.ErrorProvider.SetError(Me.lblL, resources.GetString("lblL.Error"))
        Me.ErrCBore.SetError(Me.lblL, resources.GetString("lblL.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblL, CType(resources.GetObject("lblL.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblL, CType(resources.GetObject("lblL.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblL, CType(resources.GetObject("lblL.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblL, CType(resources.GetObject("lblL.IconPadding1"), Integer))
        Me.lblL.Name = "lblL"
        '
        'lblDiam
        '
        resources.ApplyResources(Me.lblDiam, "lblDiam")
        Me.ErrorProvider.SetError(Me.lblDiam, resources.GetString("lblDiam.Error"))
        Me.ErrCBore.SetError(Me.lblDiam, resources.GetString("lblDiam.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblDiam, CType(resources.GetObject("lblDiam.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblDiam, CType(resources.GetObject("lblDiam.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblDiam, CType(resources.GetObject("lblDiam.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblDiam, CType(resources.GetObject("lblDiam.IconPadding1"), Integer))
        Me.lblDiam.Name = "lblDiam"
        '
        'ToggleGas
        '
        resources.ApplyResources(Me.ToggleGas, "ToggleGas")
        Me.ErrorProvider.SetError(Me.ToggleGas, resources.GetString("ToggleGas.Error"))
        Me.ErrCBore.SetError(Me.ToggleGas, resources.GetString("ToggleGas.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleGas, CType(resources.GetObject("ToggleGas.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleGas, CType(resources.GetObject("ToggleGas.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleGas, CType(resources.GetObject("ToggleGas.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleGas, CType(resources.GetObject("ToggleGas.IconPadding1"), Integer))
        Me.ToggleGas.Name = "ToggleGas"
        Me.ToggleGas.UseVisualStyleBackColor = True
        '
        'ToggleToll
        '
        resources.ApplyResources(Me.ToggleToll, "ToggleToll")
        Me.ErrorProvider.SetError(Me.ToggleToll, resources.GetString("ToggleToll.Error"))
        Me.ErrCBore.SetError(Me.ToggleToll, resources.GetString("ToggleToll.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.ToggleToll, CType(resources.GetObject("ToggleToll.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.ToggleToll, CType(resources.GetObject("ToggleToll.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.ToggleToll, CType(resources.GetObject("ToggleToll.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.ToggleToll, CType(resources.GetObject("ToggleToll.IconPadding1"), Integer))
        Me.ToggleToll.Name = "ToggleToll"
        Me.ToggleToll.UseVisualStyleBackColor = True
        '
        'lblActualD
        '
        resources.ApplyResources(Me.lblActualD, "lblActualD")
        Me.ErrorProvider.SetError(Me.lblActualD, resources.GetString("lblActualD.Error"))
        Me.ErrCBore.SetError(Me.lblActualD, resources.GetString("lblActualD.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblActualD, CType(resources.GetObject("lblActualD.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblActualD, CType(resources.GetObject("lblActualD.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblActualD, CType(resources.GetObject("lblActualD.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblActualD, CType(resources.GetObject("lblActualD.IconPadding1"), Integer))
        Me.lblActualD.Name = "lblActualD"
        '
        'OptHoleCDrill
        '
        resources.ApplyResources(Me.OptHoleCDrill, "OptHoleCDrill")
        Me.ErrorProvider.SetError(Me.OptHoleCDrill, resources.GetString("OptHoleCDrill.Error"))
        Me.ErrCBore.SetError(Me.OptHoleCDrill, resources.GetString("OptHoleCDrill.Error1"))
        Me.OptHoleCDrill.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.OptHoleCDrill, CType(resources.GetObject("OptHoleCDrill.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.OptHoleCDrill, CType(resources.GetObject("OptHoleCDrill.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.OptHoleCDrill, CType(resources.GetObject("OptHoleCDrill.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.OptHoleCDrill, CType(resources.GetObject("OptHoleCDrill.IconPadding1"), Integer))
        Me.OptHoleCDrill.ImageList = Me.ImageListCBoreSinkHoles
        Me.OptHoleCDrill.Name = "OptHoleCDrill"
        Me.OptHoleCDrill.UseVisualStyleBackColor = True
        '
        'ImageListCBoreSinkHoles
        '
        Me.ImageListCBoreSinkHoles.ImageStream = CType(resources.GetObject("ImageListCBoreSinkHoles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListCBoreSinkHoles.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(0, "A foro incas svas.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(1, "B foro incas svas pass.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(2, "C foro incas svas punta.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(3, "D foro incas svas fil.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(4, "E foro incas svas fil pass.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(5, "F foro incas svas fil punta.ico")
        '
        'OptHoleCSink
        '
        resources.ApplyResources(Me.OptHoleCSink, "OptHoleCSink")
        Me.ErrorProvider.SetError(Me.OptHoleCSink, resources.GetString("OptHoleCSink.Error"))
        Me.ErrCBore.SetError(Me.OptHoleCSink, resources.GetString("OptHoleCSink.Error1"))
        Me.OptHoleCSink.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.OptHoleCSink, CType(resources.GetObject("OptHoleCSink.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.OptHoleCSink, CType(resources.GetObject("OptHoleCSink.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.OptHoleCSink, CType(resources.GetObject("OptHoleCSink.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.OptHoleCSink, CType(resources.GetObject("OptHoleCSink.IconPadding1"), Integer))
        Me.OptHoleCSink.ImageList = Me.ImageListCSinkHoles
        Me.OptHoleCSink.Name = "OptHoleCSink"
        Me.OptHoleCSink.UseVisualStyleBackColor = True
        '
        'ImageListCSinkHoles
        '
        Me.ImageListCSinkHoles.ImageStream = CType(resources.GetObject("ImageListCSinkHoles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListCSinkHoles.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListCSinkHoles.Images.SetKeyName(0, "A foro svas.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(1, "B foro svas pass.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(2, "C foro svas punta.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(3, "D foro svas fil.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(4, "E foro svas fil pass.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(5, "F foro svas fil punta.ico")
        '
        'OptHoleCBore
        '
        resources.ApplyResources(Me.OptHoleCBore, "OptHoleCBore")
        Me.ErrorProvider.SetError(Me.OptHoleCBore, resources.GetString("OptHoleCBore.Error"))
        Me.ErrCBore.SetError(Me.OptHoleCBore, resources.GetString("OptHoleCBore.Error1"))
        Me.OptHoleCBore.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.OptHoleCBore, CType(resources.GetObject("OptHoleCBore.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.OptHoleCBore, CType(resources.GetObject("OptHoleCBore.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.OptHoleCBore, CType(resources.GetObject("OptHoleCBore.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.OptHoleCBore, CType(resources.GetObject("OptHoleCBore.IconPadding1"), Integer))
        Me.OptHoleCBore.ImageList = Me.ImageListCBoreHoles
        Me.OptHoleCBore.Name = "OptHoleCBore"
        Me.OptHoleCBore.UseVisualStyleBackColor = True
        '
        'ImageListCBoreHoles
        '
        Me.ImageListCBoreHoles.ImageStream = CType(resources.GetObject("ImageListCBoreHoles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListCBoreHoles.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListCBoreHoles.Images.SetKeyName(0, "A foro incas.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(1, "B foro incas pass.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(2, "C foro incas punta.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(3, "D foro incas fil.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(4, "E foro incas fil pass.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(5, "F foro incas fil punta.ico")
        '
        'OptHoleSimple
        '
        resources.ApplyResources(Me.OptHoleSimple, "OptHoleSimple")
        Me.OptHoleSimple.Checked = True
        Me.ErrorProvider.SetError(Me.OptHoleSimple, resources.GetString("OptHoleSimple.Error"))
        Me.ErrCBore.SetError(Me.OptHoleSimple, resources.GetString("OptHoleSimple.Error1"))
        Me.OptHoleSimple.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.OptHoleSimple, CType(resources.GetObject("OptHoleSimple.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.OptHoleSimple, CType(resources.GetObject("OptHoleSimple.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.OptHoleSimple, CType(resources.GetObject("OptHoleSimple.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.OptHoleSimple, CType(resources.GetObject("OptHoleSimple.IconPadding1"), Integer))
        Me.OptHoleSimple.ImageList = Me.ImageListSimpleHoles
        Me.OptHoleSimple.Name = "OptHoleSimple"
        Me.OptHoleSimple.TabStop = True
        Me.OptHoleSimple.UseVisualStyleBackColor = True
        '
        'ImageListSimpleHoles
        '
        Me.ImageListSimpleHoles.ImageStream = CType(resources.GetObject("ImageListSimpleHoles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSimpleHoles.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSimpleHoles.Images.SetKeyName(0, "A foro simple.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(1, "B foro pass.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(2, "C foro punta.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(3, "D foro fil.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(4, "E foro fil pass.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(5, "F foro fil punta.ico")
        '
        'btnBigDialog
        '
        resources.ApplyResources(Me.btnBigDialog, "btnBigDialog")
        Me.ErrorProvider.SetError(Me.btnBigDialog, resources.GetString("btnBigDialog.Error"))
        Me.ErrCBore.SetError(Me.btnBigDialog, resources.GetString("btnBigDialog.Error1"))
        Me.btnBigDialog.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnBigDialog, CType(resources.GetObject("btnBigDialog.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnBigDialog, CType(resources.GetObject("btnBigDialog.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnBigDialog, CType(resources.GetObject("btnBigDialog.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnBigDialog, CType(resources.GetObject("btnBigDialog.IconPadding1"), Integer))
        Me.btnBigDialog.Name = "btnBigDialog"
        UltraToolTipInfo6.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo6, "UltraToolTipInfo6")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnBigDialog, UltraToolTipInfo6)
        Me.btnBigDialog.UseVisualStyleBackColor = True
        '
        'btnTriBall
        '
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.ErrorProvider.SetError(Me.btnTriBall, resources.GetString("btnTriBall.Error"))
        Me.ErrCBore.SetError(Me.btnTriBall, resources.GetString("btnTriBall.Error1"))
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnTriBall, CType(resources.GetObject("btnTriBall.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnTriBall, CType(resources.GetObject("btnTriBall.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnTriBall, CType(resources.GetObject("btnTriBall.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnTriBall, CType(resources.GetObject("btnTriBall.IconPadding1"), Integer))
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        resources.ApplyResources(UltraToolTipInfo7, "UltraToolTipInfo7")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnTriBall, UltraToolTipInfo7)
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.ErrorProvider.SetError(Me.btnApply, resources.GetString("btnApply.Error"))
        Me.ErrCBore.SetError(Me.btnApply, resources.GetString("btnApply.Error1"))
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnApply, CType(resources.GetObject("btnApply.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnApply, CType(resources.GetObject("btnApply.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnApply, CType(resources.GetObject("btnApply.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnApply, CType(resources.GetObject("btnApply.IconPadding1"), Integer))
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        resources.ApplyResources(UltraToolTipInfo8, "UltraToolTipInfo8")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnApply, UltraToolTipInfo8)
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.ErrorProvider.SetError(Me.btnOk, resources.GetString("btnOk.Error"))
        Me.ErrCBore.SetError(Me.btnOk, resources.GetString("btnOk.Error1"))
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnOk, CType(resources.GetObject("btnOk.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnOk, CType(resources.GetObject("btnOk.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnOk, CType(resources.GetObject("btnOk.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnOk, CType(resources.GetObject("btnOk.IconPadding1"), Integer))
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        resources.ApplyResources(UltraToolTipInfo9, "UltraToolTipInfo9")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnOk, UltraToolTipInfo9)
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.ErrorProvider.SetError(Me.btnCancel, resources.GetString("btnCancel.Error"))
        Me.ErrCBore.SetError(Me.btnCancel, resources.GetString("btnCancel.Error1"))
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnCancel, CType(resources.GetObject("btnCancel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnCancel, CType(resources.GetObject("btnCancel.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnCancel, CType(resources.GetObject("btnCancel.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnCancel, CType(resources.GetObject("btnCancel.IconPadding1"), Integer))
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        resources.ApplyResources(UltraToolTipInfo10, "UltraToolTipInfo10")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnCancel, UltraToolTipInfo10)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.ErrorProvider.SetError(Me.btnInfo, resources.GetString("btnInfo.Error"))
        Me.ErrCBore.SetError(Me.btnInfo, resources.GetString("btnInfo.Error1"))
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.ErrorProvider.SetIconAlignment(Me.btnInfo, CType(resources.GetObject("btnInfo.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.btnInfo, CType(resources.GetObject("btnInfo.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.btnInfo, CType(resources.GetObject("btnInfo.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.btnInfo, CType(resources.GetObject("btnInfo.IconPadding1"), Integer))
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        resources.ApplyResources(UltraToolTipInfo11, "UltraToolTipInfo11")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnInfo, UltraToolTipInfo11)
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'TabType
        '
        resources.ApplyResources(Me.TabType, "TabType")
        Me.TabType.Controls.Add(Me.TabSimple)
        Me.TabType.Controls.Add(Me.TabThread)
        Me.ErrorProvider.SetError(Me.TabType, resources.GetString("TabType.Error"))
        Me.ErrCBore.SetError(Me.TabType, resources.GetString("TabType.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.TabType, CType(resources.GetObject("TabType.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.TabType, CType(resources.GetObject("TabType.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.TabType, CType(resources.GetObject("TabType.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.TabType, CType(resources.GetObject("TabType.IconPadding1"), Integer))
        Me.TabType.Name = "TabType"
        Me.TabType.SelectedIndex = 0
        '
        'TabSimple
        '
        resources.ApplyResources(Me.TabSimple, "TabSimple")
        ' (No error provider settings for this tab page: Mono puts a provider's icon window beside the control, in its parent, and a TabControl takes tab pages only.)
        Me.TabSimple.Name = "TabSimple"
        Me.TabSimple.UseVisualStyleBackColor = True
        '
        'TabThread
        '
        resources.ApplyResources(Me.TabThread, "TabThread")
        ' (No error provider settings for this tab page: Mono puts a provider's icon window beside the control, in its parent, and a TabControl takes tab pages only.)
        Me.TabThread.Name = "TabThread"
        Me.TabThread.UseVisualStyleBackColor = True
        '
        'ImageListHead
        '
        Me.ImageListHead.ImageStream = CType(resources.GetObject("ImageListHead.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListHead.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListHead.Images.SetKeyName(0, "TestaIncass.ico")
        Me.ImageListHead.Images.SetKeyName(1, "TestaIncassSva.ico")
        Me.ImageListHead.Images.SetKeyName(2, "TestaSvasata.ico")
        Me.ImageListHead.Images.SetKeyName(3, "TestaSvasata1.ico")
        '
        'UltraToolTipManager
        '
        Me.UltraToolTipManager.ContainingControl = Me
        '
        'PanelLicExpired
        '
        resources.ApplyResources(Me.PanelLicExpired, "PanelLicExpired")
        Me.PanelLicExpired.Controls.Add(Me.lblLicExpired)
        Me.PanelLicExpired.Controls.Add(Me.PictureBox1)
        Me.ErrorProvider.SetError(Me.PanelLicExpired, resources.GetString("PanelLicExpired.Error"))
        Me.ErrCBore.SetError(Me.PanelLicExpired, resources.GetString("PanelLicExpired.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.PanelLicExpired, CType(resources.GetObject("PanelLicExpired.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.PanelLicExpired, CType(resources.GetObject("PanelLicExpired.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.PanelLicExpired, CType(resources.GetObject("PanelLicExpired.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.PanelLicExpired, CType(resources.GetObject("PanelLicExpired.IconPadding1"), Integer))
        Me.PanelLicExpired.Name = "PanelLicExpired"
        '
        'lblLicExpired
        '
        resources.ApplyResources(Me.lblLicExpired, "lblLicExpired")
        Me.ErrorProvider.SetError(Me.lblLicExpired, resources.GetString("lblLicExpired.Error"))
        Me.ErrCBore.SetError(Me.lblLicExpired, resources.GetString("lblLicExpired.Error1"))
        Me.ErrCBore.SetIconAlignment(Me.lblLicExpired, CType(resources.GetObject("lblLicExpired.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider.SetIconAlignment(Me.lblLicExpired, CType(resources.GetObject("lblLicExpired.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.lblLicExpired, CType(resources.GetObject("lblLicExpired.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.lblLicExpired, CType(resources.GetObject("lblLicExpired.IconPadding1"), Integer))
        Me.lblLicExpired.Name = "lblLicExpired"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.ErrorProvider.SetError(Me.PictureBox1, resources.GetString("PictureBox1.Error"))
        Me.ErrCBore.SetError(Me.PictureBox1, resources.GetString("PictureBox1.Error1"))
        Me.ErrorProvider.SetIconAlignment(Me.PictureBox1, CType(resources.GetObject("PictureBox1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconAlignment(Me.PictureBox1, CType(resources.GetObject("PictureBox1.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrCBore.SetIconPadding(Me.PictureBox1, CType(resources.GetObject("PictureBox1.IconPadding"), Integer))
        Me.ErrorProvider.SetIconPadding(Me.PictureBox1, CType(resources.GetObject("PictureBox1.IconPadding1"), Integer))
        Me.PictureBox1.Image = My.Resources.Resources.Warning16
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.AlwaysBlink
        Me.ErrorProvider.ContainerControl = Me
        resources.ApplyResources(Me.ErrorProvider, "ErrorProvider")
        '
        'ErrCBore
        '
        Me.ErrCBore.ContainerControl = Me
        resources.ApplyResources(Me.ErrCBore, "ErrCBore")
        '
        'dlgHoles
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelLicExpired)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.PanelHole)
        Me.Controls.Add(Me.PanelTreeView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHoles"
        Me.ShowInTaskbar = False
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.PanelTreeView.ResumeLayout(False)
        CType(Me.TreeViewHoles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelHole.ResumeLayout(False)
        Me.PanelHole.PerformLayout()
        Me.GroupSettings.ResumeLayout(False)
        Me.GroupThread.ResumeLayout(False)
        Me.GroupThread.PerformLayout()
        CType(Me.PicThreadPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupCounter.ResumeLayout(False)
        Me.GroupCounter.PerformLayout()
        CType(Me.PicCountertPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        CType(Me.ComboHoleColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabType.ResumeLayout(False)
        Me.PanelLicExpired.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrCBore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
