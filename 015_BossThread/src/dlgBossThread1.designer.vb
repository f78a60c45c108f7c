Imports BossThread.DataUtils
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgBossThread1
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgBossThread1))
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Apply Settings", Infragistics.Win.ToolTipImage.Info, "Custom Settings", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo6 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Delete Settings", Infragistics.Win.ToolTipImage.Info, "Custom Settings", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo7 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Save Settings", Infragistics.Win.ToolTipImage.Info, "Custom Settings", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Apply", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Apply and Exit", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Exit", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Info about this Tool...", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboCylDiam = New System.Windows.Forms.ComboBox()
        Me.ComboCylLength = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboThreadMode = New System.Windows.Forms.ComboBox()
        Me.ToggleEditPitch = New System.Windows.Forms.CheckBox()
        Me.GroupRunOut = New System.Windows.Forms.GroupBox()
        Me.PicRunOut = New System.Windows.Forms.PictureBox()
        Me.lblRunOutDiam = New System.Windows.Forms.Label()
        Me.lblRunOutLength = New System.Windows.Forms.Label()
        Me.ComboRunOutDiam = New System.Windows.Forms.ComboBox()
        Me.ComboRunOutLength = New System.Windows.Forms.ComboBox()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.ToggleCalloutH = New System.Windows.Forms.CheckBox()
        Me.toggleCalloutP = New System.Windows.Forms.CheckBox()
        Me.txtCallout = New System.Windows.Forms.TextBox()
        Me.ToggleCallout = New System.Windows.Forms.CheckBox()
        Me.lblChamfer = New System.Windows.Forms.Label()
        Me.ComboChamfer = New System.Windows.Forms.ComboBox()
        Me.lblPitch = New System.Windows.Forms.Label()
        Me.ComboPitch = New System.Windows.Forms.ComboBox()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.ComboLength = New System.Windows.Forms.ComboBox()
        Me.txtDiameter = New System.Windows.Forms.TextBox()
        Me.lblDiameter = New System.Windows.Forms.Label()
        Me.lblRule = New System.Windows.Forms.Label()
        Me.ComboNormative = New System.Windows.Forms.ComboBox()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ImageListPreview = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupSettings = New System.Windows.Forms.GroupBox()
        Me.btnApplySetting = New System.Windows.Forms.Button()
        Me.btnDeleteSetting = New System.Windows.Forms.Button()
        Me.BtnSaveSettings = New System.Windows.Forms.Button()
        Me.ComboSettings = New System.Windows.Forms.ComboBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.UltraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupData.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupRunOut.SuspendLayout()
        CType(Me.PicRunOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupSettings.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupData
        '
        Me.GroupData.Controls.Add(Me.PictureBox2)
        Me.GroupData.Controls.Add(Me.GroupBox1)
        Me.GroupData.Controls.Add(Me.Label2)
        Me.GroupData.Controls.Add(Me.ComboThreadMode)
        Me.GroupData.Controls.Add(Me.ToggleEditPitch)
        Me.GroupData.Controls.Add(Me.GroupRunOut)
        Me.GroupData.Controls.Add(Me.picPreview)
        Me.GroupData.Controls.Add(Me.ToggleCalloutH)
        Me.GroupData.Controls.Add(Me.toggleCalloutP)
        Me.GroupData.Controls.Add(Me.txtCallout)
        Me.GroupData.Controls.Add(Me.ToggleCallout)
        Me.GroupData.Controls.Add(Me.lblChamfer)
        Me.GroupData.Controls.Add(Me.ComboChamfer)
        Me.GroupData.Controls.Add(Me.lblPitch)
        Me.GroupData.Controls.Add(Me.ComboPitch)
        Me.GroupData.Controls.Add(Me.lblLength)
        Me.GroupData.Controls.Add(Me.ComboLength)
        Me.GroupData.Controls.Add(Me.txtDiameter)
        Me.GroupData.Controls.Add(Me.lblDiameter)
        Me.GroupData.Controls.Add(Me.lblRule)
        Me.GroupData.Controls.Add(Me.ComboNormative)
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Run_Out_3
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ComboCylDiam)
        Me.GroupBox1.Controls.Add(Me.ComboCylLength)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Run_Out_1
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ComboCylDiam
        '
        Me.ComboCylDiam.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCylDiam, "ComboCylDiam")
        Me.ComboCylDiam.Name = "ComboCylDiam"
        '
        'ComboCylLength
        '
        Me.ComboCylLength.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCylLength, "ComboCylLength")
        Me.ComboCylLength.Name = "ComboCylLength"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ComboThreadMode
        '
        Me.ComboThreadMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboThreadMode.FormattingEnabled = True
        resources.ApplyResources(Me.ComboThreadMode, "ComboThreadMode")
        Me.ComboThreadMode.Name = "ComboThreadMode"
        '
        'ToggleEditPitch
        '
        resources.ApplyResources(Me.ToggleEditPitch, "ToggleEditPitch")
        Me.ToggleEditPitch.Name = "ToggleEditPitch"
        Me.ToggleEditPitch.UseVisualStyleBackColor = True
        '
        'GroupRunOut
        '
        Me.GroupRunOut.Controls.Add(Me.PicRunOut)
        Me.GroupRunOut.Controls.Add(Me.lblRunOutDiam)
        Me.GroupRunOut.Controls.Add(Me.lblRunOutLength)
        Me.GroupRunOut.Controls.Add(Me.ComboRunOutDiam)
        Me.GroupRunOut.Controls.Add(Me.ComboRunOutLength)
        resources.ApplyResources(Me.GroupRunOut, "GroupRunOut")
        Me.GroupRunOut.Name = "GroupRunOut"
        Me.GroupRunOut.TabStop = False
        '
        'PicRunOut
        '
        Me.PicRunOut.Image = My.Resources.Resources.Run_Ou_ON2
        resources.ApplyResources(Me.PicRunOut, "PicRunOut")
        Me.PicRunOut.Name = "PicRunOut"
        Me.PicRunOut.TabStop = False
        '
        'lblRunOutDiam
        '
        resources.ApplyResources(Me.lblRunOutDiam, "lblRunOutDiam")
        Me.lblRunOutDiam.Name = "lblRunOutDiam"
        '
        'lblRunOutLength
        '
        resources.ApplyResources(Me.lblRunOutLength, "lblRunOutLength")
        Me.lblRunOutLength.Name = "lblRunOutLength"
        '
        'ComboRunOutDiam
        '
        Me.ComboRunOutDiam.FormattingEnabled = True
        resources.ApplyResources(Me.ComboRunOutDiam, "ComboRunOutDiam")
        Me.ComboRunOutDiam.Name = "ComboRunOutDiam"
        '
        'ComboRunOutLength
        '
        Me.ComboRunOutLength.FormattingEnabled = True
        resources.ApplyResources(Me.ComboRunOutLength, "ComboRunOutLength")
        Me.ComboRunOutLength.Name = "ComboRunOutLength"
        '
        'picPreview
        '
        resources.ApplyResources(Me.picPreview, "picPreview")
        Me.picPreview.Name = "picPreview"
        Me.picPreview.TabStop = False
        '
        'ToggleCalloutH
        '
        resources.ApplyResources(Me.ToggleCalloutH, "ToggleCalloutH")
        Me.ToggleCalloutH.Name = "ToggleCalloutH"
        Me.ToggleCalloutH.UseVisualStyleBackColor = True
        '
        'toggleCalloutP
        '
        resources.ApplyResources(Me.toggleCalloutP, "toggleCalloutP")
        Me.toggleCalloutP.Name = "toggleCalloutP"
        Me.toggleCalloutP.UseVisualStyleBackColor = True
        '
        'txtCallout
        '
        resources.ApplyResources(Me.txtCallout, "txtCallout")
        Me.txtCallout.Name = "txtCallout"
        '
        'ToggleCallout
        '
        resources.ApplyResources(Me.ToggleCallout, "ToggleCallout")
        Me.ToggleCallout.Name = "ToggleCallout"
        Me.ToggleCallout.UseVisualStyleBackColor = True
        '
        'lblChamfer
        '
        resources.ApplyResources(Me.lblChamfer, "lblChamfer")
        Me.lblChamfer.Name = "lblChamfer"
        '
        'ComboChamfer
        '
        Me.ComboChamfer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboChamfer.FormattingEnabled = True
        resources.ApplyResources(Me.ComboChamfer, "ComboChamfer")
        Me.ComboChamfer.Name = "ComboChamfer"
        '
        'lblPitch
        '
        resources.ApplyResources(Me.lblPitch, "lblPitch")
        Me.lblPitch.Name = "lblPitch"
        '
        'ComboPitch
        '
        resources.ApplyResources(Me.ComboPitch, "ComboPitch")
        Me.ComboPitch.FormattingEnabled = True
        Me.ComboPitch.Name = "ComboPitch"
        '
        'lblLength
        '
        resources.ApplyResources(Me.lblLength, "lblLength")
        Me.lblLength.Name = "lblLength"
        '
        'ComboLength
        '
        Me.ComboLength.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLength, "ComboLength")
        Me.ComboLength.Name = "ComboLength"
        '
        'txtDiameter
        '
        resources.ApplyResources(Me.txtDiameter, "txtDiameter")
        Me.txtDiameter.Name = "txtDiameter"
        '
        'lblDiameter
        '
        resources.ApplyResources(Me.lblDiameter, "lblDiameter")
        Me.lblDiameter.Name = "lblDiameter"
        '
        'lblRule
        '
        resources.ApplyResources(Me.lblRule, "lblRule")
        Me.lblRule.Name = "lblRule"
        '
        'ComboNormative
        '
        Me.ComboNormative.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormative.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNormative, "ComboNormative")
        Me.ComboNormative.Name = "ComboNormative"
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'ImageListPreview
        '
        Me.ImageListPreview.ImageStream = CType(resources.GetObject("ImageListPreview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListPreview.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListPreview.Images.SetKeyName(0, "ADD filetto No SMUSSO.ico")
        Me.ImageListPreview.Images.SetKeyName(1, "ADD filetto SMUSSO.ico")
        Me.ImageListPreview.Images.SetKeyName(2, "ChamferBottom.ico")
        Me.ImageListPreview.Images.SetKeyName(3, "ChamferBoth.ico")
        '
        'GroupSettings
        '
        Me.GroupSettings.Controls.Add(Me.btnApplySetting)
        Me.GroupSettings.Controls.Add(Me.btnDeleteSetting)
        Me.GroupSettings.Controls.Add(Me.BtnSaveSettings)
        Me.GroupSettings.Controls.Add(Me.ComboSettings)
        resources.ApplyResources(Me.GroupSettings, "GroupSettings")
        Me.GroupSettings.Name = "GroupSettings"
        Me.GroupSettings.TabStop = False
        '
        'btnApplySetting
        '
        resources.ApplyResources(Me.btnApplySetting, "btnApplySetting")
        Me.btnApplySetting.FlatAppearance.BorderSize = 0
        Me.btnApplySetting.Image = My.Resources.Resources._03_appl_imp
        Me.btnApplySetting.Name = "btnApplySetting"
        UltraToolTipInfo5.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo5, "UltraToolTipInfo5")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnApplySetting, UltraToolTipInfo5)
        Me.btnApplySetting.UseVisualStyleBackColor = True
        '
        'btnDeleteSetting
        '
        resources.ApplyResources(Me.btnDeleteSetting, "btnDeleteSetting")
        Me.btnDeleteSetting.FlatAppearance.BorderSize = 0
        Me.btnDeleteSetting.Image = My.Resources.Resources._02_del_imp
        Me.btnDeleteSetting.Name = "btnDeleteSetting"
        UltraToolTipInfo6.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo6, "UltraToolTipInfo6")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnDeleteSetting, UltraToolTipInfo6)
        Me.btnDeleteSetting.UseVisualStyleBackColor = True
        '
        'BtnSaveSettings
        '
        Me.BtnSaveSettings.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.BtnSaveSettings, "BtnSaveSettings")
        Me.BtnSaveSettings.Image = My.Resources.Resources._01_add_imp
        Me.BtnSaveSettings.Name = "BtnSaveSettings"
        UltraToolTipInfo7.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo7, "UltraToolTipInfo7")
        Me.UltraToolTipManager.SetUltraToolTip(Me.BtnSaveSettings, UltraToolTipInfo7)
        Me.BtnSaveSettings.UseVisualStyleBackColor = True
        '
        'ComboSettings
        '
        Me.ComboSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSettings.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSettings, "ComboSettings")
        Me.ComboSettings.Name = "ComboSettings"
        '
        'btnApply
        '
        Me.btnApply.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        resources.ApplyResources(UltraToolTipInfo1, "UltraToolTipInfo1")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnApply, UltraToolTipInfo1)
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        resources.ApplyResources(UltraToolTipInfo2, "UltraToolTipInfo2")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnOk, UltraToolTipInfo2)
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        resources.ApplyResources(UltraToolTipInfo3, "UltraToolTipInfo3")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnCancel, UltraToolTipInfo3)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        resources.ApplyResources(UltraToolTipInfo4, "UltraToolTipInfo4")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnInfo, UltraToolTipInfo4)
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'UltraToolTipManager
        '
        Me.UltraToolTipManager.ContainingControl = Me
        '
        'ErrorProvider
        '
        Me.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.AlwaysBlink
        Me.ErrorProvider.ContainerControl = Me
        '
        'dlgBossThread1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupSettings)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.GroupData)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgBossThread1"
        Me.ShowInTaskbar = False
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupRunOut.ResumeLayout(False)
        Me.GroupRunOut.PerformLayout()
        CType(Me.PicRunOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupSettings.ResumeLayout(False)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents lblRule As System.Windows.Forms.Label
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents lblDiameter As System.Windows.Forms.Label
    Friend WithEvents txtDiameter As System.Windows.Forms.TextBox
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents ComboLength As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleCallout As System.Windows.Forms.CheckBox
    Friend WithEvents lblChamfer As System.Windows.Forms.Label
    Friend WithEvents ComboChamfer As System.Windows.Forms.ComboBox
    Friend WithEvents lblPitch As System.Windows.Forms.Label
    Friend WithEvents ComboPitch As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleCalloutH As System.Windows.Forms.CheckBox
    Friend WithEvents toggleCalloutP As System.Windows.Forms.CheckBox
    Friend WithEvents txtCallout As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ImageListPreview As System.Windows.Forms.ImageList
    Friend WithEvents GroupSettings As System.Windows.Forms.GroupBox
    Friend WithEvents ComboSettings As System.Windows.Forms.ComboBox
    Friend WithEvents btnDeleteSetting As System.Windows.Forms.Button
    Friend WithEvents BtnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents btnApplySetting As System.Windows.Forms.Button
    Friend WithEvents UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents GroupRunOut As System.Windows.Forms.GroupBox
    Friend WithEvents lblRunOutDiam As System.Windows.Forms.Label
    Friend WithEvents lblRunOutLength As System.Windows.Forms.Label
    Friend WithEvents ComboRunOutDiam As System.Windows.Forms.ComboBox
    Friend WithEvents ComboRunOutLength As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents PicRunOut As System.Windows.Forms.PictureBox
    Friend WithEvents ToggleEditPitch As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboThreadMode As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboCylDiam As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCylLength As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
End Class
