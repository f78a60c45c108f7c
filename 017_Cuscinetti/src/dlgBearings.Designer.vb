<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgBearings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgBearings))
        Dim UltraToolTipInfo9 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Ausführen", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo6 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Ausführen und Schließen", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo7 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Abbrechen", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo8 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Info…", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Rollen im Lager ein-/ausschalten", Infragistics.Win.ToolTipImage.Custom, "Rollen", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Kugeln im Lager ein-/ausschalten", Infragistics.Win.ToolTipImage.Custom, "Axial", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Toggle the Balls in the Bearing", Infragistics.Win.ToolTipImage.Custom, "Thrust", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Kugeln im Lager ein/aus", Infragistics.Win.ToolTipImage.Default, "Kugel", Infragistics.Win.DefaultableBoolean.[True])
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Triball Ein-/Ausschalten", Infragistics.Win.ToolTipImage.Default, "Kogel", Infragistics.Win.DefaultableBoolean.[Default])
        Me.ComboNorma = New System.Windows.Forms.ComboBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.TabTypes = New System.Windows.Forms.TabControl()
        Me.TabPageBall = New System.Windows.Forms.TabPage()
        Me.ToggleDetailed1 = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.dropBtnBall = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.ImageListBall = New System.Windows.Forms.ImageList(Me.components)
        Me.PopupContainerBall = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupBall = New System.Windows.Forms.GroupBox()
        Me.OptBall6 = New System.Windows.Forms.RadioButton()
        Me.OptBall5 = New System.Windows.Forms.RadioButton()
        Me.OptBall4 = New System.Windows.Forms.RadioButton()
        Me.OptBall3 = New System.Windows.Forms.RadioButton()
        Me.OptBall2 = New System.Windows.Forms.RadioButton()
        Me.OptBall1 = New System.Windows.Forms.RadioButton()
        Me.TabPageRoller = New System.Windows.Forms.TabPage()
        Me.ToggleDetailed2 = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.dropBtnRoller = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.ImageListRoller = New System.Windows.Forms.ImageList(Me.components)
        Me.PopupContainerRoller = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupRoller = New System.Windows.Forms.GroupBox()
        Me.OptRoller6 = New System.Windows.Forms.RadioButton()
        Me.OptRoller5 = New System.Windows.Forms.RadioButton()
        Me.OptRoller4 = New System.Windows.Forms.RadioButton()
        Me.OptRoller3 = New System.Windows.Forms.RadioButton()
        Me.OptRoller2 = New System.Windows.Forms.RadioButton()
        Me.OptRoller1 = New System.Windows.Forms.RadioButton()
        Me.TabPageThrust = New System.Windows.Forms.TabPage()
        Me.ToggleDetailed3 = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.dropBtnThrust = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.ImageListThrust = New System.Windows.Forms.ImageList(Me.components)
        Me.PopupContainerThrust = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupThrust = New System.Windows.Forms.GroupBox()
        Me.OptThrust4 = New System.Windows.Forms.RadioButton()
        Me.OptThrust3 = New System.Windows.Forms.RadioButton()
        Me.OptThrust2 = New System.Windows.Forms.RadioButton()
        Me.OptThrust1 = New System.Windows.Forms.RadioButton()
        Me.TabData = New System.Windows.Forms.TabControl()
        Me.TabPageBOM = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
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
        Me.TabTechInfo = New System.Windows.Forms.TabPage()
        Me.GridTech = New System.Windows.Forms.DataGridView()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboShapeType = New System.Windows.Forms.ComboBox()
        Me.ToggleAuthored = New System.Windows.Forms.CheckBox()
        Me.lblUOM = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.ToggleAuto = New System.Windows.Forms.CheckBox()
        Me.ComboDiamExt = New System.Windows.Forms.ComboBox()
        Me.ComboDiamInt = New System.Windows.Forms.ComboBox()
        Me.ComboNormative = New System.Windows.Forms.ComboBox()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.lblDiamExt = New System.Windows.Forms.Label()
        Me.lblDiamInt = New System.Windows.Forms.Label()
        Me.lblNorme = New System.Windows.Forms.Label()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.UltraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.PanelLicExpired = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblLicExpired = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabTypes.SuspendLayout()
        Me.TabPageBall.SuspendLayout()
        CType(Me.ToggleDetailed1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBall.SuspendLayout()
        Me.TabPageRoller.SuspendLayout()
        CType(Me.ToggleDetailed2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupRoller.SuspendLayout()
        Me.TabPageThrust.SuspendLayout()
        CType(Me.ToggleDetailed3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupThrust.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTechInfo.SuspendLayout()
        CType(Me.GridTech, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupData.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.PanelLicExpired.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboNorma
        '
        resources.ApplyResources(Me.ComboNorma, "ComboNorma")
        Me.ComboNorma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNorma.FormattingEnabled = True
        Me.ComboNorma.Name = "ComboNorma"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        resources.ApplyResources(UltraToolTipInfo9, "UltraToolTipInfo9")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnApply, UltraToolTipInfo9)
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        resources.ApplyResources(UltraToolTipInfo6, "UltraToolTipInfo6")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnOk, UltraToolTipInfo6)
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        resources.ApplyResources(UltraToolTipInfo7, "UltraToolTipInfo7")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnCancel, UltraToolTipInfo7)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        resources.ApplyResources(UltraToolTipInfo8, "UltraToolTipInfo8")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnInfo, UltraToolTipInfo8)
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'TabTypes
        '
        resources.ApplyResources(Me.TabTypes, "TabTypes")
        Me.TabTypes.Controls.Add(Me.TabPageBall)
        Me.TabTypes.Controls.Add(Me.TabPageRoller)
        Me.TabTypes.Controls.Add(Me.TabPageThrust)
        Me.TabTypes.Name = "TabTypes"
        Me.TabTypes.SelectedIndex = 0
        '
        'TabPageBall
        '
        resources.ApplyResources(Me.TabPageBall, "TabPageBall")
        Me.TabPageBall.BackColor = System.Drawing.Color.Transparent
        Me.TabPageBall.Controls.Add(Me.ToggleDetailed1)
        Me.TabPageBall.Controls.Add(Me.dropBtnBall)
        Me.TabPageBall.Name = "TabPageBall"
        Me.TabPageBall.Tag = "0"
        '
        'ToggleDetailed1
        '
        resources.ApplyResources(Me.ToggleDetailed1, "ToggleDetailed1")
        Appearance1.Image = My.Resources.Resources.NoBalls
        Appearance1.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance1.ImageVAlign = Infragistics.Win.VAlign.Middle
        resources.ApplyResources(Appearance1, "Appearance1")
        Me.ToggleDetailed1.Appearance = Appearance1
        Me.ToggleDetailed1.BackColor = System.Drawing.Color.Transparent
        Me.ToggleDetailed1.BackColorInternal = System.Drawing.Color.Transparent
        Me.ToggleDetailed1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.ToggleDetailed1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Appearance2.Image = My.Resources.Resources.iconacatalogo
        Appearance2.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance2.ImageVAlign = Infragistics.Win.VAlign.Middle
        resources.ApplyResources(Appearance2, "Appearance2")
        Me.ToggleDetailed1.CheckedAppearance = Appearance2
        Me.ToggleDetailed1.Name = "ToggleDetailed1"
        Me.ToggleDetailed1.Style = Infragistics.Win.EditCheckStyle.Toggle
        UltraToolTipInfo3.ToolTipImage = Infragistics.Win.ToolTipImage.Custom
        resources.ApplyResources(UltraToolTipInfo3, "UltraToolTipInfo3")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleDetailed1, UltraToolTipInfo3)
        '
        'dropBtnBall
        '
        resources.ApplyResources(Me.dropBtnBall, "dropBtnBall")
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Appearance3.BackColor2 = System.Drawing.Color.Transparent
        Appearance3.Image = "s01.ico"
        resources.ApplyResources(Appearance3, "Appearance3")
        Me.dropBtnBall.Appearance = Appearance3
        Me.dropBtnBall.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.dropBtnBall.ImageList = Me.ImageListBall
        Me.dropBtnBall.ImageSize = New System.Drawing.Size(48, 48)
        Me.dropBtnBall.Name = "dropBtnBall"
        Me.dropBtnBall.PopupItemKey = "GroupBall"
        Me.dropBtnBall.PopupItemProvider = Me.PopupContainerBall
        Me.dropBtnBall.ShowOutline = False
        Me.dropBtnBall.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnBall.Tag = "1"
        Me.dropBtnBall.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ImageListBall
        '
        Me.ImageListBall.ImageStream = CType(resources.GetObject("ImageListBall.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBall.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBall.Images.SetKeyName(0, "s01.ico")
        Me.ImageListBall.Images.SetKeyName(1, "s02.ico")
        Me.ImageListBall.Images.SetKeyName(2, "s03.ico")
        Me.ImageListBall.Images.SetKeyName(3, "s04.ico")
        Me.ImageListBall.Images.SetKeyName(4, "s05.ico")
        Me.ImageListBall.Images.SetKeyName(5, "s06.ico")
        '
        'PopupContainerBall
        '
        Me.PopupContainerBall.PopupControl = Me.GroupBall
        '
        'GroupBall
        '
        resources.ApplyResources(Me.GroupBall, "GroupBall")
        Me.GroupBall.Controls.Add(Me.OptBall6)
        Me.GroupBall.Controls.Add(Me.OptBall5)
        Me.GroupBall.Controls.Add(Me.OptBall4)
        Me.GroupBall.Controls.Add(Me.OptBall3)
        Me.GroupBall.Controls.Add(Me.OptBall2)
        Me.GroupBall.Controls.Add(Me.OptBall1)
        Me.GroupBall.Name = "GroupBall"
        Me.GroupBall.TabStop = False
        '
        'OptBall6
        '
        resources.ApplyResources(Me.OptBall6, "OptBall6")
        Me.OptBall6.FlatAppearance.BorderSize = 0
        Me.OptBall6.ImageList = Me.ImageListBall
        Me.OptBall6.Name = "OptBall6"
        Me.OptBall6.Tag = "6"
        Me.OptBall6.UseVisualStyleBackColor = True
        '
        'OptBall5
        '
        resources.ApplyResources(Me.OptBall5, "OptBall5")
        Me.OptBall5.FlatAppearance.BorderSize = 0
        Me.OptBall5.ImageList = Me.ImageListBall
        Me.OptBall5.Name = "OptBall5"
        Me.OptBall5.Tag = "5"
        Me.OptBall5.UseVisualStyleBackColor = True
        '
        'OptBall4
        '
        resources.ApplyResources(Me.OptBall4, "OptBall4")
        Me.OptBall4.FlatAppearance.BorderSize = 0
        Me.OptBall4.ImageList = Me.ImageListBall
        Me.OptBall4.Name = "OptBall4"
        Me.OptBall4.Tag = "4"
        Me.OptBall4.UseVisualStyleBackColor = True
        '
        'OptBall3
        '
        resources.ApplyResources(Me.OptBall3, "OptBall3")
        Me.OptBall3.FlatAppearance.BorderSize = 0
        Me.OptBall3.ImageList = Me.ImageListBall
        Me.OptBall3.Name = "OptBall3"
        Me.OptBall3.Tag = "3"
        Me.OptBall3.UseVisualStyleBackColor = True
        '
        'OptBall2
        '
        resources.ApplyResources(Me.OptBall2, "OptBall2")
        Me.OptBall2.FlatAppearance.BorderSize = 0
        Me.OptBall2.ImageList = Me.ImageListBall
        Me.OptBall2.Name = "OptBall2"
        Me.OptBall2.Tag = "2"
        Me.OptBall2.UseVisualStyleBackColor = True
        '
        'OptBall1
        '
        resources.ApplyResources(Me.OptBall1, "OptBall1")
        Me.OptBall1.FlatAppearance.BorderSize = 0
        Me.OptBall1.ImageList = Me.ImageListBall
        Me.OptBall1.Name = "OptBall1"
        Me.OptBall1.Tag = "1"
        Me.OptBall1.UseVisualStyleBackColor = True
        '
        'TabPageRoller
        '
        resources.ApplyResources(Me.TabPageRoller, "TabPageRoller")
        Me.TabPageRoller.BackColor = System.Drawing.Color.Transparent
        Me.TabPageRoller.Controls.Add(Me.ToggleDetailed2)
        Me.TabPageRoller.Controls.Add(Me.dropBtnRoller)
        Me.TabPageRoller.Name = "TabPageRoller"
        Me.TabPageRoller.Tag = "1"
        '
        'ToggleDetailed2
        '
        resources.ApplyResources(Me.ToggleDetailed2, "ToggleDetailed2")
        Appearance4.Image = My.Resources.Resources.NoBalls
        Appearance4.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance4.ImageVAlign = Infragistics.Win.VAlign.Middle
        resources.ApplyResources(Appearance4, "Appearance4")
        Me.ToggleDetailed2.Appearance = Appearance4
        Me.ToggleDetailed2.BackColor = System.Drawing.Color.Transparent
        Me.ToggleDetailed2.BackColorInternal = System.Drawing.Color.Transparent
        Me.ToggleDetailed2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.ToggleDetailed2.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Appearance5.Image = My.Resources.Resources.iconacatalogo
        Appearance5.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance5.ImageVAlign = Infragistics.Win.VAlign.Middle
        resources.ApplyResources(Appearance5, "Appearance5")
        Me.ToggleDetailed2.CheckedAppearance = Appearance5
        Me.ToggleDetailed2.Name = "ToggleDetailed2"
        Me.ToggleDetailed2.Style = Infragistics.Win.EditCheckStyle.Toggle
        UltraToolTipInfo4.ToolTipImage = Infragistics.Win.ToolTipImage.Custom
        resources.ApplyResources(UltraToolTipInfo4, "UltraToolTipInfo4")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleDetailed2, UltraToolTipInfo4)
        '
        'dropBtnRoller
        '
        resources.ApplyResources(Me.dropBtnRoller, "dropBtnRoller")
        Appearance6.BackColor = System.Drawing.Color.Transparent
        Appearance6.BackColor2 = System.Drawing.Color.Transparent
        Appearance6.Image = "r01.ico"
        resources.ApplyResources(Appearance6, "Appearance6")
        Me.dropBtnRoller.Appearance = Appearance6
        Me.dropBtnRoller.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.dropBtnRoller.ImageList = Me.ImageListRoller
        Me.dropBtnRoller.ImageSize = New System.Drawing.Size(48, 48)
        Me.dropBtnRoller.Name = "dropBtnRoller"
        Me.dropBtnRoller.PopupItemKey = "GroupRoller"
        Me.dropBtnRoller.PopupItemProvider = Me.PopupContainerRoller
        Me.dropBtnRoller.ShowOutline = False
        Me.dropBtnRoller.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnRoller.Tag = "1"
        Me.dropBtnRoller.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ImageListRoller
        '
        Me.ImageListRoller.ImageStream = CType(resources.GetObject("ImageListRoller.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListRoller.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListRoller.Images.SetKeyName(0, "r01.ico")
        Me.ImageListRoller.Images.SetKeyName(1, "r02.ico")
        Me.ImageListRoller.Images.SetKeyName(2, "r03.ico")
        Me.ImageListRoller.Images.SetKeyName(3, "r04.ico")
        Me.ImageListRoller.Images.SetKeyName(4, "r05.ico")
        Me.ImageListRoller.Images.SetKeyName(5, "r06.ico")
        '
        'PopupContainerRoller
        '
        Me.PopupContainerRoller.PopupControl = Me.GroupRoller
        '
        'GroupRoller
        '
        resources.ApplyResources(Me.GroupRoller, "GroupRoller")
        Me.GroupRoller.Controls.Add(Me.OptRoller6)
        Me.GroupRoller.Controls.Add(Me.OptRoller5)
        Me.GroupRoller.Controls.Add(Me.OptRoller4)
        Me.GroupRoller.Controls.Add(Me.OptRoller3)
        Me.GroupRoller.Controls.Add(Me.OptRoller2)
        Me.GroupRoller.Controls.Add(Me.OptRoller1)
        Me.GroupRoller.Name = "GroupRoller"
        Me.GroupRoller.TabStop = False
        '
        'OptRoller6
        '
        resources.ApplyResources(Me.OptRoller6, "OptRoller6")
        Me.OptRoller6.FlatAppearance.BorderSize = 0
        Me.OptRoller6.ImageList = Me.ImageListRoller
        Me.OptRoller6.Name = "OptRoller6"
        Me.OptRoller6.Tag = "6"
        Me.OptRoller6.UseVisualStyleBackColor = True
        '
        'OptRoller5
        '
        resources.ApplyResources(Me.OptRoller5, "OptRoller5")
        Me.OptRoller5.FlatAppearance.BorderSize = 0
        Me.OptRoller5.ImageList = Me.ImageListRoller
        Me.OptRoller5.Name = "OptRoller5"
        Me.OptRoller5.Tag = "5"
        Me.OptRoller5.UseVisualStyleBackColor = True
        '
        'OptRoller4
        '
        resources.ApplyResources(Me.OptRoller4, "OptRoller4")
        Me.OptRoller4.FlatAppearance.BorderSize = 0
        Me.OptRoller4.ImageList = Me.ImageListRoller
        Me.OptRoller4.Name = "OptRoller4"
        Me.OptRoller4.Tag = "4"
        Me.OptRoller4.UseVisualStyleBackColor = True
        '
        'OptRoller3
        '
        resources.ApplyResources(Me.OptRoller3, "OptRoller3")
        Me.OptRoller3.FlatAppearance.BorderSize = 0
        Me.OptRoller3.ImageList = Me.ImageListRoller
        Me.OptRoller3.Name = "OptRoller3"
        Me.OptRoller3.Tag = "3"
        Me.OptRoller3.UseVisualStyleBackColor = True
        '
        'OptRoller2
        '
        resources.ApplyResources(Me.OptRoller2, "OptRoller2")
        Me.OptRoller2.FlatAppearance.BorderSize = 0
        Me.OptRoller2.ImageList = Me.ImageListRoller
        Me.OptRoller2.Name = "OptRoller2"
        Me.OptRoller2.Tag = "2"
        Me.OptRoller2.UseVisualStyleBackColor = True
        '
        'OptRoller1
        '
        resources.ApplyResources(Me.OptRoller1, "OptRoller1")
        Me.OptRoller1.FlatAppearance.BorderSize = 0
        Me.OptRoller1.ImageList = Me.ImageListRoller
        Me.OptRoller1.Name = "OptRoller1"
        Me.OptRoller1.Tag = "1"
        Me.OptRoller1.UseVisualStyleBackColor = True
        '
        'TabPageThrust
        '
        resources.ApplyResources(Me.TabPageThrust, "TabPageThrust")
        Me.TabPageThrust.BackColor = System.Drawing.Color.Transparent
        Me.TabPageThrust.Controls.Add(Me.ToggleDetailed3)
        Me.TabPageThrust.Controls.Add(Me.dropBtnThrust)
        Me.TabPageThrust.Name = "TabPageThrust"
        Me.TabPageThrust.Tag = "2"
        '
        'ToggleDetailed3
        '
        resources.ApplyResources(Me.ToggleDetailed3, "ToggleDetailed3")
        Appearance7.Image = My.Resources.Resources.NoBalls
        Appearance7.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance7.ImageVAlign = Infragistics.Win.VAlign.Middle
        resources.ApplyResources(Appearance7, "Appearance7")
        Me.ToggleDetailed3.Appearance = Appearance7
        Me.ToggleDetailed3.BackColor = System.Drawing.Color.Transparent
        Me.ToggleDetailed3.BackColorInternal = System.Drawing.Color.Transparent
        Me.ToggleDetailed3.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.ToggleDetailed3.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Appearance8.Image = My.Resources.Resources.iconacatalogo
        Appearance8.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance8.ImageVAlign = Infragistics.Win.VAlign.Middle
        resources.ApplyResources(Appearance8, "Appearance8")
        Me.ToggleDetailed3.CheckedAppearance = Appearance8
        Me.ToggleDetailed3.Name = "ToggleDetailed3"
        Me.ToggleDetailed3.Style = Infragistics.Win.EditCheckStyle.Toggle
        UltraToolTipInfo5.ToolTipImage = Infragistics.Win.ToolTipImage.Custom
        resources.ApplyResources(UltraToolTipInfo5, "UltraToolTipInfo5")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleDetailed3, UltraToolTipInfo5)
        '
        'dropBtnThrust
        '
        resources.ApplyResources(Me.dropBtnThrust, "dropBtnThrust")
        Appearance9.BackColor = System.Drawing.Color.Transparent
        Appearance9.BackColor2 = System.Drawing.Color.Transparent
        Appearance9.Image = "a01.ico"
        resources.ApplyResources(Appearance9, "Appearance9")
        Me.dropBtnThrust.Appearance = Appearance9
        Me.dropBtnThrust.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.dropBtnThrust.ImageList = Me.ImageListThrust
        Me.dropBtnThrust.ImageSize = New System.Drawing.Size(48, 48)
        Me.dropBtnThrust.Name = "dropBtnThrust"
        Me.dropBtnThrust.PopupItemKey = "GroupThrust"
        Me.dropBtnThrust.PopupItemProvider = Me.PopupContainerThrust
        Me.dropBtnThrust.ShowOutline = False
        Me.dropBtnThrust.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnThrust.Tag = "1"
        Me.dropBtnThrust.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ImageListThrust
        '
        Me.ImageListThrust.ImageStream = CType(resources.GetObject("ImageListThrust.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListThrust.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListThrust.Images.SetKeyName(0, "a01.ico")
        Me.ImageListThrust.Images.SetKeyName(1, "a02.ico")
        Me.ImageListThrust.Images.SetKeyName(2, "a03.ico")
        Me.ImageListThrust.Images.SetKeyName(3, "a04.ico")
        '
        'PopupContainerThrust
        '
        Me.PopupContainerThrust.PopupControl = Me.GroupThrust
        '
        'GroupThrust
        '
        resources.ApplyResources(Me.GroupThrust, "GroupThrust")
        Me.GroupThrust.Controls.Add(Me.OptThrust4)
        Me.GroupThrust.Controls.Add(Me.OptThrust3)
        Me.GroupThrust.Controls.Add(Me.OptThrust2)
        Me.GroupThrust.Controls.Add(Me.OptThrust1)
        Me.GroupThrust.Name = "GroupThrust"
        Me.GroupThrust.TabStop = False
        '
        'OptThrust4
        '
        resources.ApplyResources(Me.OptThrust4, "OptThrust4")
        Me.OptThrust4.FlatAppearance.BorderSize = 0
        Me.OptThrust4.ImageList = Me.ImageListThrust
        Me.OptThrust4.Name = "OptThrust4"
        Me.OptThrust4.Tag = "4"
        Me.OptThrust4.UseVisualStyleBackColor = True
        '
        'OptThrust3
        '
        resources.ApplyResources(Me.OptThrust3, "OptThrust3")
        Me.OptThrust3.FlatAppearance.BorderSize = 0
        Me.OptThrust3.ImageList = Me.ImageListThrust
        Me.OptThrust3.Name = "OptThrust3"
        Me.OptThrust3.Tag = "3"
        Me.OptThrust3.UseVisualStyleBackColor = True
        '
        'OptThrust2
        '
        resources.ApplyResources(Me.OptThrust2, "OptThrust2")
        Me.OptThrust2.FlatAppearance.BorderSize = 0
        Me.OptThrust2.ImageList = Me.ImageListThrust
        Me.OptThrust2.Name = "OptThrust2"
        Me.OptThrust2.Tag = "2"
        Me.OptThrust2.UseVisualStyleBackColor = True
        '
        'OptThrust1
        '
        resources.ApplyResources(Me.OptThrust1, "OptThrust1")
        Me.OptThrust1.FlatAppearance.BorderSize = 0
        Me.OptThrust1.ImageList = Me.ImageListThrust
        Me.OptThrust1.Name = "OptThrust1"
        Me.OptThrust1.Tag = "1"
        Me.OptThrust1.UseVisualStyleBackColor = True
        '
        'TabData
        '
        resources.ApplyResources(Me.TabData, "TabData")
        Me.TabData.Controls.Add(Me.TabPageBOM)
        Me.TabData.Controls.Add(Me.TabPageCustom)
        Me.TabData.Controls.Add(Me.TabTechInfo)
        Me.TabData.Name = "TabData"
        Me.TabData.SelectedIndex = 0
        '
        'TabPageBOM
        '
        resources.ApplyResources(Me.TabPageBOM, "TabPageBOM")
        Me.TabPageBOM.BackColor = System.Drawing.Color.Transparent
        Me.TabPageBOM.Controls.Add(Me.Label3)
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
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        '
        'ComboPartName
        '
        resources.ApplyResources(Me.ComboPartName, "ComboPartName")
        Me.ComboPartName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPartName.DropDownWidth = 160
        Me.ComboPartName.FormattingEnabled = True
        Me.ComboPartName.Items.AddRange(New Object() {resources.GetString("ComboPartName.Items"), resources.GetString("ComboPartName.Items1"), resources.GetString("ComboPartName.Items2")})
        Me.ComboPartName.Name = "ComboPartName"
        '
        'txtDescr
        '
        resources.ApplyResources(Me.txtDescr, "txtDescr")
        Me.txtDescr.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtDescr.Name = "txtDescr"
        '
        'txtBOMPrefix
        '
        resources.ApplyResources(Me.txtBOMPrefix, "txtBOMPrefix")
        Me.txtBOMPrefix.Name = "txtBOMPrefix"
        '
        'txtPN
        '
        resources.ApplyResources(Me.txtPN, "txtPN")
        Me.txtPN.BackColor = System.Drawing.Color.WhiteSmoke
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
        resources.ApplyResources(Me.ComboPNMode, "ComboPNMode")
        Me.ComboPNMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNMode.DropDownWidth = 250
        Me.ComboPNMode.FormattingEnabled = True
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
        resources.ApplyResources(Me.TabPageCustom, "TabPageCustom")
        Me.TabPageCustom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageCustom.Controls.Add(Me.ComboCustomTitles)
        Me.TabPageCustom.Controls.Add(Me.ComboCustomValues)
        Me.TabPageCustom.Controls.Add(Me.GridCustom)
        Me.TabPageCustom.Name = "TabPageCustom"
        Me.TabPageCustom.UseVisualStyleBackColor = True
        '
        'ComboCustomTitles
        '
        resources.ApplyResources(Me.ComboCustomTitles, "ComboCustomTitles")
        Me.ComboCustomTitles.FormattingEnabled = True
        Me.ComboCustomTitles.Name = "ComboCustomTitles"
        '
        'ComboCustomValues
        '
        resources.ApplyResources(Me.ComboCustomValues, "ComboCustomValues")
        Me.ComboCustomValues.FormattingEnabled = True
        Me.ComboCustomValues.Name = "ComboCustomValues"
        '
        'GridCustom
        '
        resources.ApplyResources(Me.GridCustom, "GridCustom")
        Me.GridCustom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridCustom.Name = "GridCustom"
        '
        'TabTechInfo
        '
        resources.ApplyResources(Me.TabTechInfo, "TabTechInfo")
        Me.TabTechInfo.Controls.Add(Me.GridTech)
        Me.TabTechInfo.Name = "TabTechInfo"
        Me.TabTechInfo.UseVisualStyleBackColor = True
        '
        'GridTech
        '
        resources.ApplyResources(Me.GridTech, "GridTech")
        Me.GridTech.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridTech.Name = "GridTech"
        '
        'GroupData
        '
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Controls.Add(Me.Label1)
        Me.GroupData.Controls.Add(Me.ComboShapeType)
        Me.GroupData.Controls.Add(Me.ToggleAuthored)
        Me.GroupData.Controls.Add(Me.lblUOM)
        Me.GroupData.Controls.Add(Me.txtCode)
        Me.GroupData.Controls.Add(Me.ToggleAuto)
        Me.GroupData.Controls.Add(Me.ComboDiamExt)
        Me.GroupData.Controls.Add(Me.ComboDiamInt)
        Me.GroupData.Controls.Add(Me.ComboNormative)
        Me.GroupData.Controls.Add(Me.lblCode)
        Me.GroupData.Controls.Add(Me.lblDiamExt)
        Me.GroupData.Controls.Add(Me.lblDiamInt)
        Me.GroupData.Controls.Add(Me.lblNorme)
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'ComboShapeType
        '
        resources.ApplyResources(Me.ComboShapeType, "ComboShapeType")
        Me.ComboShapeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboShapeType.FormattingEnabled = True
        Me.ComboShapeType.Items.AddRange(New Object() {resources.GetString("ComboShapeType.Items"), resources.GetString("ComboShapeType.Items1")})
        Me.ComboShapeType.Name = "ComboShapeType"
        '
        'ToggleAuthored
        '
        resources.ApplyResources(Me.ToggleAuthored, "ToggleAuthored")
        Me.ToggleAuthored.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthored.Checked = True
        Me.ToggleAuthored.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleAuthored.Name = "ToggleAuthored"
        Me.ToggleAuthored.UseVisualStyleBackColor = False
        '
        'lblUOM
        '
        resources.ApplyResources(Me.lblUOM, "lblUOM")
        Me.lblUOM.BackColor = System.Drawing.Color.Transparent
        Me.lblUOM.Name = "lblUOM"
        '
        'txtCode
        '
        resources.ApplyResources(Me.txtCode, "txtCode")
        Me.txtCode.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtCode.Name = "txtCode"
        Me.txtCode.ReadOnly = True
        '
        'ToggleAuto
        '
        resources.ApplyResources(Me.ToggleAuto, "ToggleAuto")
        Me.ToggleAuto.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuto.Name = "ToggleAuto"
        Me.ToggleAuto.UseVisualStyleBackColor = False
        '
        'ComboDiamExt
        '
        resources.ApplyResources(Me.ComboDiamExt, "ComboDiamExt")
        Me.ComboDiamExt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDiamExt.FormattingEnabled = True
        Me.ComboDiamExt.Name = "ComboDiamExt"
        '
        'ComboDiamInt
        '
        resources.ApplyResources(Me.ComboDiamInt, "ComboDiamInt")
        Me.ComboDiamInt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDiamInt.FormattingEnabled = True
        Me.ComboDiamInt.Name = "ComboDiamInt"
        '
        'ComboNormative
        '
        resources.ApplyResources(Me.ComboNormative, "ComboNormative")
        Me.ComboNormative.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormative.FormattingEnabled = True
        Me.ComboNormative.Name = "ComboNormative"
        '
        'lblCode
        '
        resources.ApplyResources(Me.lblCode, "lblCode")
        Me.lblCode.BackColor = System.Drawing.Color.Transparent
        Me.lblCode.Name = "lblCode"
        '
        'lblDiamExt
        '
        resources.ApplyResources(Me.lblDiamExt, "lblDiamExt")
        Me.lblDiamExt.BackColor = System.Drawing.Color.Transparent
        Me.lblDiamExt.Name = "lblDiamExt"
        '
        'lblDiamInt
        '
        resources.ApplyResources(Me.lblDiamInt, "lblDiamInt")
        Me.lblDiamInt.BackColor = System.Drawing.Color.Transparent
        Me.lblDiamInt.Name = "lblDiamInt"
        '
        'lblNorme
        '
        resources.ApplyResources(Me.lblNorme, "lblNorme")
        Me.lblNorme.BackColor = System.Drawing.Color.Transparent
        Me.lblNorme.Name = "lblNorme"
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.StatusLabelDatFile})
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.ShowItemToolTips = True
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabel.Image = My.Resources.Resources.EditTable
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
        Me.StatusLabelDatFile.Image = My.Resources.Resources.EditTable
        Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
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
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        resources.ApplyResources(UltraToolTipInfo2, "UltraToolTipInfo2")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnTriBall, UltraToolTipInfo2)
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'PanelLicExpired
        '
        resources.ApplyResources(Me.PanelLicExpired, "PanelLicExpired")
        Me.PanelLicExpired.Controls.Add(Me.Label2)
        Me.PanelLicExpired.Controls.Add(Me.lblLicExpired)
        Me.PanelLicExpired.Controls.Add(Me.PictureBox1)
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
        Me.PictureBox1.ErrorImage = My.Resources.Resources.Warning48
        Me.PictureBox1.Image = My.Resources.Resources.Warning48
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'dlgBearings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.PanelLicExpired)
        Me.Controls.Add(Me.GroupThrust)
        Me.Controls.Add(Me.GroupRoller)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.GroupData)
        Me.Controls.Add(Me.GroupBall)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.TabTypes)
        Me.Controls.Add(Me.ComboNorma)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgBearings"
        Me.ShowInTaskbar = False
        Me.TabTypes.ResumeLayout(False)
        Me.TabPageBall.ResumeLayout(False)
        CType(Me.ToggleDetailed1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBall.ResumeLayout(False)
        Me.TabPageRoller.ResumeLayout(False)
        CType(Me.ToggleDetailed2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupRoller.ResumeLayout(False)
        Me.TabPageThrust.ResumeLayout(False)
        CType(Me.ToggleDetailed3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupThrust.ResumeLayout(False)
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTechInfo.ResumeLayout(False)
        CType(Me.GridTech, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.PanelLicExpired.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComboNorma As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents TabTypes As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBall As System.Windows.Forms.TabPage
    Friend WithEvents dropBtnBall As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents TabPageRoller As System.Windows.Forms.TabPage
    Friend WithEvents dropBtnRoller As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents TabPageThrust As System.Windows.Forms.TabPage
    Friend WithEvents dropBtnThrust As Infragistics.Win.Misc.UltraDropDownButton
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
    Friend WithEvents GroupBall As System.Windows.Forms.GroupBox
    Friend WithEvents OptBall6 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBall5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBall4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBall3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBall2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBall1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents ToggleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents ComboDiamExt As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDiamInt As System.Windows.Forms.ComboBox
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents lblDiamExt As System.Windows.Forms.Label
    Friend WithEvents lblDiamInt As System.Windows.Forms.Label
    Friend WithEvents lblNorme As System.Windows.Forms.Label
    Friend WithEvents TabTechInfo As System.Windows.Forms.TabPage
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PopupContainerBall As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents ImageListBall As System.Windows.Forms.ImageList
    Friend WithEvents ImageListRoller As System.Windows.Forms.ImageList
    Friend WithEvents GroupRoller As System.Windows.Forms.GroupBox
    Friend WithEvents OptRoller6 As System.Windows.Forms.RadioButton
    Friend WithEvents OptRoller5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptRoller4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptRoller3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptRoller2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptRoller1 As System.Windows.Forms.RadioButton
    Friend WithEvents PopupContainerRoller As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents ImageListThrust As System.Windows.Forms.ImageList
    Friend WithEvents GroupThrust As System.Windows.Forms.GroupBox
    Friend WithEvents OptThrust4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptThrust3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptThrust2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptThrust1 As System.Windows.Forms.RadioButton
    Friend WithEvents PopupContainerThrust As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents PanelLicExpired As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblLicExpired As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents ToggleDetailed1 As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents ToggleDetailed2 As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents ToggleDetailed3 As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents GridTech As System.Windows.Forms.DataGridView
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents lblUOM As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboShapeType As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleAuthored As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboPartName As System.Windows.Forms.ComboBox
End Class
