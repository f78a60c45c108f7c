<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgHolesNPT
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
    'Non modificarla oll'interno dell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHolesNPT))
        Dim UltraToolTipInfo6 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Triball Ein-/Ausschalten", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Ausführen", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Ausführen und Schließen", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Abbrechen", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Info...", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Enable/Disable Triball at the closing of the dialog", Infragistics.Win.ToolTipImage.Default, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.GroupSettings = New System.Windows.Forms.GroupBox()
        Me.btnDeleteSetting = New System.Windows.Forms.Button()
        Me.btnApplySetting = New System.Windows.Forms.Button()
        Me.BtnSaveSettings = New System.Windows.Forms.Button()
        Me.ComboSettings = New System.Windows.Forms.ComboBox()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.ComboUnit = New System.Windows.Forms.ComboBox()
        Me.lblRule = New System.Windows.Forms.Label()
        Me.ComboNormative = New System.Windows.Forms.ComboBox()
        Me.ToggleEditPitch = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblG = New System.Windows.Forms.Label()
        Me.ComboPitch = New System.Windows.Forms.ComboBox()
        Me.lblTaperAngle = New System.Windows.Forms.Label()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.ComboTaperAngle = New System.Windows.Forms.ComboBox()
        Me.txtCallout = New System.Windows.Forms.TextBox()
        Me.ComboLength = New System.Windows.Forms.ComboBox()
        Me.ToggleCallout = New System.Windows.Forms.CheckBox()
        Me.lblP = New System.Windows.Forms.Label()
        Me.txtPitch = New System.Windows.Forms.TextBox()
        Me.comboNPTDim = New System.Windows.Forms.ComboBox()
        Me.lblL = New System.Windows.Forms.Label()
        Me.lblThreadPitch = New System.Windows.Forms.Label()
        Me.lblDiam = New System.Windows.Forms.Label()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.UltraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.GroupSettings.SuspendLayout()
        Me.GroupData.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnTriBall
        '
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        resources.ApplyResources(UltraToolTipInfo6, "UltraToolTipInfo6")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnTriBall, UltraToolTipInfo6)
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        resources.ApplyResources(UltraToolTipInfo2, "UltraToolTipInfo2")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnApply, UltraToolTipInfo2)
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        resources.ApplyResources(UltraToolTipInfo3, "UltraToolTipInfo3")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnOk, UltraToolTipInfo3)
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        resources.ApplyResources(UltraToolTipInfo4, "UltraToolTipInfo4")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnCancel, UltraToolTipInfo4)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        resources.ApplyResources(UltraToolTipInfo5, "UltraToolTipInfo5")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnInfo, UltraToolTipInfo5)
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'GroupSettings
        '
        resources.ApplyResources(Me.GroupSettings, "GroupSettings")
        Me.GroupSettings.Controls.Add(Me.btnDeleteSetting)
        Me.GroupSettings.Controls.Add(Me.btnApplySetting)
        Me.GroupSettings.Controls.Add(Me.BtnSaveSettings)
        Me.GroupSettings.Controls.Add(Me.ComboSettings)
        Me.GroupSettings.Name = "GroupSettings"
        Me.GroupSettings.TabStop = False
        '
        'btnDeleteSetting
        '
        resources.ApplyResources(Me.btnDeleteSetting, "btnDeleteSetting")
        Me.btnDeleteSetting.FlatAppearance.BorderSize = 0
        Me.btnDeleteSetting.Image = My.Resources.Resources._02_del_imp1
        Me.btnDeleteSetting.Name = "btnDeleteSetting"
        Me.btnDeleteSetting.UseVisualStyleBackColor = True
        '
        'btnApplySetting
        '
        resources.ApplyResources(Me.btnApplySetting, "btnApplySetting")
        Me.btnApplySetting.FlatAppearance.BorderSize = 0
        Me.btnApplySetting.Image = My.Resources.Resources._03_appl_imp1
        Me.btnApplySetting.Name = "btnApplySetting"
        Me.btnApplySetting.UseVisualStyleBackColor = True
        '
        'BtnSaveSettings
        '
        resources.ApplyResources(Me.BtnSaveSettings, "BtnSaveSettings")
        Me.BtnSaveSettings.FlatAppearance.BorderSize = 0
        Me.BtnSaveSettings.Image = My.Resources.Resources._01_add_imp1
        Me.BtnSaveSettings.Name = "BtnSaveSettings"
        Me.BtnSaveSettings.UseVisualStyleBackColor = True
        '
        'ComboSettings
        '
        resources.ApplyResources(Me.ComboSettings, "ComboSettings")
        Me.ComboSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSettings.FormattingEnabled = True
        Me.ComboSettings.Name = "ComboSettings"
        '
        'GroupData
        '
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Controls.Add(Me.ComboUnit)
        Me.GroupData.Controls.Add(Me.lblRule)
        Me.GroupData.Controls.Add(Me.ComboNormative)
        Me.GroupData.Controls.Add(Me.ToggleEditPitch)
        Me.GroupData.Controls.Add(Me.Label1)
        Me.GroupData.Controls.Add(Me.lblG)
        Me.GroupData.Controls.Add(Me.ComboPitch)
        Me.GroupData.Controls.Add(Me.lblTaperAngle)
        Me.GroupData.Controls.Add(Me.lblLength)
        Me.GroupData.Controls.Add(Me.ComboTaperAngle)
        Me.GroupData.Controls.Add(Me.txtCallout)
        Me.GroupData.Controls.Add(Me.ComboLength)
        Me.GroupData.Controls.Add(Me.ToggleCallout)
        Me.GroupData.Controls.Add(Me.lblP)
        Me.GroupData.Controls.Add(Me.txtPitch)
        Me.GroupData.Controls.Add(Me.comboNPTDim)
        Me.GroupData.Controls.Add(Me.lblL)
        Me.GroupData.Controls.Add(Me.lblThreadPitch)
        Me.GroupData.Controls.Add(Me.lblDiam)
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        '
        'ComboUnit
        '
        resources.ApplyResources(Me.ComboUnit, "ComboUnit")
        Me.ComboUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboUnit.FormattingEnabled = True
        Me.ComboUnit.Items.AddRange(New Object() {resources.GetString("ComboUnit.Items"), resources.GetString("ComboUnit.Items1")})
        Me.ComboUnit.Name = "ComboUnit"
        '
        'lblRule
        '
        resources.ApplyResources(Me.lblRule, "lblRule")
        Me.lblRule.Name = "lblRule"
        '
        'ComboNormative
        '
        resources.ApplyResources(Me.ComboNormative, "ComboNormative")
        Me.ComboNormative.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormative.FormattingEnabled = True
        Me.ComboNormative.Name = "ComboNormative"
        '
        'ToggleEditPitch
        '
        resources.ApplyResources(Me.ToggleEditPitch, "ToggleEditPitch")
        Me.ToggleEditPitch.Name = "ToggleEditPitch"
        Me.ToggleEditPitch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblG
        '
        resources.ApplyResources(Me.lblG, "lblG")
        Me.lblG.Name = "lblG"
        '
        'ComboPitch
        '
        resources.ApplyResources(Me.ComboPitch, "ComboPitch")
        Me.ComboPitch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPitch.FormattingEnabled = True
        Me.ComboPitch.Name = "ComboPitch"
        '
        'lblTaperAngle
        '
        resources.ApplyResources(Me.lblTaperAngle, "lblTaperAngle")
        Me.lblTaperAngle.Name = "lblTaperAngle"
        '
        'lblLength
        '
        resources.ApplyResources(Me.lblLength, "lblLength")
        Me.lblLength.Name = "lblLength"
        '
        'ComboTaperAngle
        '
        resources.ApplyResources(Me.ComboTaperAngle, "ComboTaperAngle")
        Me.ComboTaperAngle.FormattingEnabled = True
        Me.ComboTaperAngle.Items.AddRange(New Object() {resources.GetString("ComboTaperAngle.Items"), resources.GetString("ComboTaperAngle.Items1"), resources.GetString("ComboTaperAngle.Items2"), resources.GetString("ComboTaperAngle.Items3"), resources.GetString("ComboTaperAngle.Items4"), resources.GetString("ComboTaperAngle.Items5"), resources.GetString("ComboTaperAngle.Items6")})
        Me.ComboTaperAngle.Name = "ComboTaperAngle"
        '
        'txtCallout
        '
        resources.ApplyResources(Me.txtCallout, "txtCallout")
        Me.txtCallout.Name = "txtCallout"
        '
        'ComboLength
        '
        resources.ApplyResources(Me.ComboLength, "ComboLength")
        Me.ComboLength.FormattingEnabled = True
        Me.ComboLength.Name = "ComboLength"
        '
        'ToggleCallout
        '
        resources.ApplyResources(Me.ToggleCallout, "ToggleCallout")
        Me.ToggleCallout.Name = "ToggleCallout"
        Me.ToggleCallout.UseVisualStyleBackColor = True
        '
        'lblP
        '
        resources.ApplyResources(Me.lblP, "lblP")
        Me.lblP.Name = "lblP"
        '
        'txtPitch
        '
        resources.ApplyResources(Me.txtPitch, "txtPitch")
        Me.txtPitch.Name = "txtPitch"
        '
        'comboNPTDim
        '
        resources.ApplyResources(Me.comboNPTDim, "comboNPTDim")
        Me.comboNPTDim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboNPTDim.FormattingEnabled = True
        Me.comboNPTDim.Name = "comboNPTDim"
        '
        'lblL
        '
        resources.ApplyResources(Me.lblL, "lblL")
        Me.lblL.Name = "lblL"
        '
        'lblThreadPitch
        '
        resources.ApplyResources(Me.lblThreadPitch, "lblThreadPitch")
        Me.lblThreadPitch.Name = "lblThreadPitch"
        '
        'lblDiam
        '
        resources.ApplyResources(Me.lblDiam, "lblDiam")
        Me.lblDiam.Name = "lblDiam"
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip.Name = "StatusStrip"
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        resources.ApplyResources(UltraToolTipInfo1, "UltraToolTipInfo1")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleTriBall, UltraToolTipInfo1)
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'UltraToolTipManager
        '
        Me.UltraToolTipManager.ContainingControl = Me
        '
        'dlgHolesNPT
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.GroupData)
        Me.Controls.Add(Me.GroupSettings)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHolesNPT"
        Me.GroupSettings.ResumeLayout(False)
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents GroupSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnDeleteSetting As System.Windows.Forms.Button
    Friend WithEvents btnApplySetting As System.Windows.Forms.Button
    Friend WithEvents BtnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents ComboSettings As System.Windows.Forms.ComboBox
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents lblG As System.Windows.Forms.Label
    Friend WithEvents lblTaperAngle As System.Windows.Forms.Label
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents ComboTaperAngle As System.Windows.Forms.ComboBox
    Friend WithEvents ComboLength As System.Windows.Forms.ComboBox
    Friend WithEvents ComboPitch As System.Windows.Forms.ComboBox
    Friend WithEvents comboNPTDim As System.Windows.Forms.ComboBox
    Friend WithEvents lblL As System.Windows.Forms.Label
    Friend WithEvents lblDiam As System.Windows.Forms.Label
    Friend WithEvents txtCallout As System.Windows.Forms.TextBox
    Friend WithEvents ToggleCallout As System.Windows.Forms.CheckBox
    Friend WithEvents lblP As System.Windows.Forms.Label
    Friend WithEvents txtPitch As System.Windows.Forms.TextBox
    Friend WithEvents lblThreadPitch As System.Windows.Forms.Label
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToggleEditPitch As System.Windows.Forms.CheckBox
    Friend WithEvents lblRule As System.Windows.Forms.Label
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents ComboUnit As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
End Class
