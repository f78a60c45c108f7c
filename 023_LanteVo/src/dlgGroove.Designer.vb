<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgGroove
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgGroove))
        Me.ComboType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboNormative = New System.Windows.Forms.ComboBox()
        Me.lblNorme = New System.Windows.Forms.Label()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.PanelParams = New System.Windows.Forms.Panel()
        Me.lblPitch = New System.Windows.Forms.Label()
        Me.txtPitch = New System.Windows.Forms.TextBox()
        Me.txtB = New System.Windows.Forms.TextBox()
        Me.txtR = New System.Windows.Forms.TextBox()
        Me.lblTh = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtT = New System.Windows.Forms.TextBox()
        Me.txtC = New System.Windows.Forms.TextBox()
        Me.lblT1 = New System.Windows.Forms.Label()
        Me.lblC = New System.Windows.Forms.Label()
        Me.txtT1 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtD1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelNotValidParam = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.picWarning = New System.Windows.Forms.PictureBox()
        Me.PanelA = New System.Windows.Forms.Panel()
        Me.txtA = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupData.SuspendLayout()
        Me.PanelParams.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.PanelNotValidParam.SuspendLayout()
        CType(Me.picWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelA.SuspendLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboType
        '
        resources.ApplyResources(Me.ComboType, "ComboType")
        Me.ComboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboType.FormattingEnabled = True
        Me.ComboType.Name = "ComboType"
        Me.ToolTip.SetToolTip(Me.ComboType, resources.GetString("ComboType.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'ComboNormative
        '
        resources.ApplyResources(Me.ComboNormative, "ComboNormative")
        Me.ComboNormative.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormative.FormattingEnabled = True
        Me.ComboNormative.Name = "ComboNormative"
        Me.ToolTip.SetToolTip(Me.ComboNormative, resources.GetString("ComboNormative.ToolTip"))
        '
        'lblNorme
        '
        resources.ApplyResources(Me.lblNorme, "lblNorme")
        Me.lblNorme.Name = "lblNorme"
        Me.ToolTip.SetToolTip(Me.lblNorme, resources.GetString("lblNorme.ToolTip"))
        '
        'GroupData
        '
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Controls.Add(Me.PanelParams)
        Me.GroupData.Controls.Add(Me.txtD1)
        Me.GroupData.Controls.Add(Me.Label3)
        Me.GroupData.Controls.Add(Me.Label2)
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        Me.ToolTip.SetToolTip(Me.GroupData, resources.GetString("GroupData.ToolTip"))
        '
        'PanelParams
        '
        resources.ApplyResources(Me.PanelParams, "PanelParams")
        Me.PanelParams.Controls.Add(Me.lblPitch)
        Me.PanelParams.Controls.Add(Me.txtPitch)
        Me.PanelParams.Controls.Add(Me.txtB)
        Me.PanelParams.Controls.Add(Me.txtR)
        Me.PanelParams.Controls.Add(Me.lblTh)
        Me.PanelParams.Controls.Add(Me.Label4)
        Me.PanelParams.Controls.Add(Me.txtT)
        Me.PanelParams.Controls.Add(Me.txtC)
        Me.PanelParams.Controls.Add(Me.lblT1)
        Me.PanelParams.Controls.Add(Me.lblC)
        Me.PanelParams.Controls.Add(Me.txtT1)
        Me.PanelParams.Controls.Add(Me.Label7)
        Me.PanelParams.Name = "PanelParams"
        Me.ToolTip.SetToolTip(Me.PanelParams, resources.GetString("PanelParams.ToolTip"))
        '
        'lblPitch
        '
        resources.ApplyResources(Me.lblPitch, "lblPitch")
        Me.lblPitch.Name = "lblPitch"
        Me.ToolTip.SetToolTip(Me.lblPitch, resources.GetString("lblPitch.ToolTip"))
        '
        'txtPitch
        '
        resources.ApplyResources(Me.txtPitch, "txtPitch")
        Me.txtPitch.Name = "txtPitch"
        Me.ToolTip.SetToolTip(Me.txtPitch, resources.GetString("txtPitch.ToolTip"))
        '
        'txtB
        '
        resources.ApplyResources(Me.txtB, "txtB")
        Me.txtB.Name = "txtB"
        Me.ToolTip.SetToolTip(Me.txtB, resources.GetString("txtB.ToolTip"))
        '
        'txtR
        '
        resources.ApplyResources(Me.txtR, "txtR")
        Me.txtR.Name = "txtR"
        Me.ToolTip.SetToolTip(Me.txtR, resources.GetString("txtR.ToolTip"))
        '
        'lblTh
        '
        resources.ApplyResources(Me.lblTh, "lblTh")
        Me.lblTh.Name = "lblTh"
        Me.ToolTip.SetToolTip(Me.lblTh, resources.GetString("lblTh.ToolTip"))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.ToolTip.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'txtT
        '
        resources.ApplyResources(Me.txtT, "txtT")
        Me.txtT.Name = "txtT"
        Me.ToolTip.SetToolTip(Me.txtT, resources.GetString("txtT.ToolTip"))
        '
        'txtC
        '
        resources.ApplyResources(Me.txtC, "txtC")
        Me.txtC.Name = "txtC"
        Me.ToolTip.SetToolTip(Me.txtC, resources.GetString("txtC.ToolTip"))
        '
        'lblT1
        '
        resources.ApplyResources(Me.lblT1, "lblT1")
        Me.lblT1.Name = "lblT1"
        Me.ToolTip.SetToolTip(Me.lblT1, resources.GetString("lblT1.ToolTip"))
        '
        'lblC
        '
        resources.ApplyResources(Me.lblC, "lblC")
        Me.lblC.Name = "lblC"
        Me.ToolTip.SetToolTip(Me.lblC, resources.GetString("lblC.ToolTip"))
        '
        'txtT1
        '
        resources.ApplyResources(Me.txtT1, "txtT1")
        Me.txtT1.Name = "txtT1"
        Me.ToolTip.SetToolTip(Me.txtT1, resources.GetString("txtT1.ToolTip"))
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        Me.ToolTip.SetToolTip(Me.Label7, resources.GetString("Label7.ToolTip"))
        '
        'txtD1
        '
        resources.ApplyResources(Me.txtD1, "txtD1")
        Me.txtD1.Name = "txtD1"
        Me.txtD1.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.txtD1, resources.GetString("txtD1.ToolTip"))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.ToolTip.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip.Name = "StatusStrip"
        Me.ToolTip.SetToolTip(Me.StatusStrip, resources.GetString("StatusStrip.ToolTip"))
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'PanelNotValidParam
        '
        resources.ApplyResources(Me.PanelNotValidParam, "PanelNotValidParam")
        Me.PanelNotValidParam.Controls.Add(Me.Label8)
        Me.PanelNotValidParam.Controls.Add(Me.picWarning)
        Me.PanelNotValidParam.Name = "PanelNotValidParam"
        Me.ToolTip.SetToolTip(Me.PanelNotValidParam, resources.GetString("PanelNotValidParam.ToolTip"))
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        Me.ToolTip.SetToolTip(Me.Label8, resources.GetString("Label8.ToolTip"))
        '
        'picWarning
        '
        resources.ApplyResources(Me.picWarning, "picWarning")
        Me.picWarning.Image = Global.LanteVo.My.Resources.Resources.Warning48
        Me.picWarning.Name = "picWarning"
        Me.picWarning.TabStop = False
        Me.ToolTip.SetToolTip(Me.picWarning, resources.GetString("picWarning.ToolTip"))
        '
        'PanelA
        '
        resources.ApplyResources(Me.PanelA, "PanelA")
        Me.PanelA.Controls.Add(Me.txtA)
        Me.PanelA.Controls.Add(Me.Label9)
        Me.PanelA.Name = "PanelA"
        Me.ToolTip.SetToolTip(Me.PanelA, resources.GetString("PanelA.ToolTip"))
        '
        'txtA
        '
        resources.ApplyResources(Me.txtA, "txtA")
        Me.txtA.Name = "txtA"
        Me.ToolTip.SetToolTip(Me.txtA, resources.GetString("txtA.ToolTip"))
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        Me.ToolTip.SetToolTip(Me.Label9, resources.GetString("Label9.ToolTip"))
        '
        'PicPreview
        '
        resources.ApplyResources(Me.PicPreview, "PicPreview")
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.TabStop = False
        Me.ToolTip.SetToolTip(Me.PicPreview, resources.GetString("PicPreview.ToolTip"))
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = Global.LanteVo.My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnApply, resources.GetString("btnApply.ToolTip"))
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = Global.LanteVo.My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = Global.LanteVo.My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = Global.LanteVo.My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnInfo, resources.GetString("btnInfo.ToolTip"))
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'dlgGroove
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelA)
        Me.Controls.Add(Me.PanelNotValidParam)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.GroupData)
        Me.Controls.Add(Me.ComboType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboNormative)
        Me.Controls.Add(Me.lblNorme)
        Me.Controls.Add(Me.PicPreview)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgGroove"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        Me.PanelParams.ResumeLayout(False)
        Me.PanelParams.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.PanelNotValidParam.ResumeLayout(False)
        CType(Me.picWarning, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelA.ResumeLayout(False)
        Me.PanelA.PerformLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ComboType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents lblNorme As System.Windows.Forms.Label
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents txtC As System.Windows.Forms.TextBox
    Friend WithEvents lblC As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtT1 As System.Windows.Forms.TextBox
    Friend WithEvents lblT1 As System.Windows.Forms.Label
    Friend WithEvents txtT As System.Windows.Forms.TextBox
    Friend WithEvents txtD1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTh As System.Windows.Forms.Label
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents txtR As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtB As System.Windows.Forms.TextBox
    Friend WithEvents PanelNotValidParam As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents picWarning As System.Windows.Forms.PictureBox
    Friend WithEvents PanelA As System.Windows.Forms.Panel
    Friend WithEvents txtA As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents PanelParams As System.Windows.Forms.Panel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblPitch As System.Windows.Forms.Label
    Friend WithEvents txtPitch As System.Windows.Forms.TextBox
End Class
