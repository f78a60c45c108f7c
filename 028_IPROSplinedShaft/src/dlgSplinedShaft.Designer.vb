<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSplinedShaft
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
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSplinedShaft))
    Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
    Me.btnTriBall = New System.Windows.Forms.Button()
    Me.btnApply = New System.Windows.Forms.Button()
    Me.btnOk = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.btnInfo = New System.Windows.Forms.Button()
    Me.TabData = New System.Windows.Forms.TabControl()
    Me.TabPageBOM = New System.Windows.Forms.TabPage()
    Me.Label32 = New System.Windows.Forms.Label()
    Me.txtDescr = New System.Windows.Forms.TextBox()
    Me.ComboPartName = New System.Windows.Forms.ComboBox()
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
    Me.ComboNormative = New System.Windows.Forms.ComboBox()
    Me.lblNorme = New System.Windows.Forms.Label()
    Me.ComboDiam = New System.Windows.Forms.ComboBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.StatusStrip = New System.Windows.Forms.StatusStrip()
    Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
    Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
    Me.Label45 = New System.Windows.Forms.Label()
    Me.ComboMaterial = New System.Windows.Forms.ComboBox()
    Me.lblDiamExt = New System.Windows.Forms.Label()
    Me.txtExtDiam = New System.Windows.Forms.TextBox()
    Me.txtLength = New System.Windows.Forms.TextBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
    Me.TabData.SuspendLayout()
    Me.TabPageBOM.SuspendLayout()
    Me.TabPageCustom.SuspendLayout()
    CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.StatusStrip.SuspendLayout()
    Me.SuspendLayout()
    '
    'ToggleTriBall
    '
    resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
    Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
    Me.ToggleTriBall.Name = "ToggleTriBall"
    Me.ToolTip.SetToolTip(Me.ToggleTriBall, resources.GetString("ToggleTriBall.ToolTip"))
    Me.ToggleTriBall.UseVisualStyleBackColor = False
    '
    'btnTriBall
    '
    resources.ApplyResources(Me.btnTriBall, "btnTriBall")
    Me.btnTriBall.FlatAppearance.BorderSize = 0
    Me.btnTriBall.Image = Global.IPROSplinedShaft.My.Resources.Resources.IpMech_02
    Me.btnTriBall.Name = "btnTriBall"
    Me.btnTriBall.TabStop = false
    Me.ToolTip.SetToolTip(Me.btnTriBall, resources.GetString("btnTriBall.ToolTip"))
    Me.btnTriBall.UseVisualStyleBackColor = true
    '
    'btnApply
    '
    resources.ApplyResources(Me.btnApply, "btnApply")
    Me.btnApply.FlatAppearance.BorderSize = 0
    Me.btnApply.Image = Global.IPROSplinedShaft.My.Resources.Resources.IpMech_03
    Me.btnApply.Name = "btnApply"
    Me.btnApply.TabStop = false
    Me.ToolTip.SetToolTip(Me.btnApply, resources.GetString("btnApply.ToolTip"))
    Me.btnApply.UseVisualStyleBackColor = true
    '
    'btnOk
    '
    resources.ApplyResources(Me.btnOk, "btnOk")
    Me.btnOk.FlatAppearance.BorderSize = 0
    Me.btnOk.Image = Global.IPROSplinedShaft.My.Resources.Resources.IpMech_04
    Me.btnOk.Name = "btnOk"
    Me.btnOk.TabStop = false
    Me.ToolTip.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
    Me.btnOk.UseVisualStyleBackColor = true
    '
    'btnCancel
    '
    resources.ApplyResources(Me.btnCancel, "btnCancel")
    Me.btnCancel.FlatAppearance.BorderSize = 0
    Me.btnCancel.Image = Global.IPROSplinedShaft.My.Resources.Resources.IpMech_05
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.TabStop = false
    Me.ToolTip.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
    Me.btnCancel.UseVisualStyleBackColor = true
    '
    'btnInfo
    '
    resources.ApplyResources(Me.btnInfo, "btnInfo")
    Me.btnInfo.FlatAppearance.BorderSize = 0
    Me.btnInfo.Image = Global.IPROSplinedShaft.My.Resources.Resources.IpMech_06
    Me.btnInfo.Name = "btnInfo"
    Me.btnInfo.TabStop = false
    Me.ToolTip.SetToolTip(Me.btnInfo, resources.GetString("btnInfo.ToolTip"))
    Me.btnInfo.UseVisualStyleBackColor = true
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
    Me.TabPageBOM.Controls.Add(Me.txtDescr)
    Me.TabPageBOM.Controls.Add(Me.ComboPartName)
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
    'txtDescr
    '
    resources.ApplyResources(Me.txtDescr, "txtDescr")
    Me.txtDescr.BackColor = System.Drawing.Color.WhiteSmoke
    Me.txtDescr.Name = "txtDescr"
    Me.ToolTip.SetToolTip(Me.txtDescr, resources.GetString("txtDescr.ToolTip"))
    '
    'ComboPartName
    '
    resources.ApplyResources(Me.ComboPartName, "ComboPartName")
    Me.ComboPartName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboPartName.DropDownWidth = 130
    Me.ComboPartName.FormattingEnabled = true
    Me.ComboPartName.Items.AddRange(New Object() {resources.GetString("ComboPartName.Items"), resources.GetString("ComboPartName.Items1"), resources.GetString("ComboPartName.Items2")})
    Me.ComboPartName.Name = "ComboPartName"
    Me.ToolTip.SetToolTip(Me.ComboPartName, resources.GetString("ComboPartName.ToolTip"))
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
    Me.ComboPNMode.FormattingEnabled = true
    Me.ComboPNMode.Name = "ComboPNMode"
    Me.ToolTip.SetToolTip(Me.ComboPNMode, resources.GetString("ComboPNMode.ToolTip"))
    '
    'ToggleBOM
    '
    resources.ApplyResources(Me.ToggleBOM, "ToggleBOM")
    Me.ToggleBOM.BackColor = System.Drawing.Color.Transparent
    Me.ToggleBOM.Name = "ToggleBOM"
    Me.ToolTip.SetToolTip(Me.ToggleBOM, resources.GetString("ToggleBOM.ToolTip"))
    Me.ToggleBOM.UseVisualStyleBackColor = false
    '
    'TogglePNPrefix
    '
    resources.ApplyResources(Me.TogglePNPrefix, "TogglePNPrefix")
    Me.TogglePNPrefix.BackColor = System.Drawing.Color.Transparent
    Me.TogglePNPrefix.Name = "TogglePNPrefix"
    Me.ToolTip.SetToolTip(Me.TogglePNPrefix, resources.GetString("TogglePNPrefix.ToolTip"))
    Me.TogglePNPrefix.UseVisualStyleBackColor = false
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
    Me.TabPageCustom.UseVisualStyleBackColor = true
    '
    'ComboCustomTitles
    '
    resources.ApplyResources(Me.ComboCustomTitles, "ComboCustomTitles")
    Me.ComboCustomTitles.FormattingEnabled = true
    Me.ComboCustomTitles.Name = "ComboCustomTitles"
    Me.ToolTip.SetToolTip(Me.ComboCustomTitles, resources.GetString("ComboCustomTitles.ToolTip"))
    '
    'ComboCustomValues
    '
    resources.ApplyResources(Me.ComboCustomValues, "ComboCustomValues")
    Me.ComboCustomValues.FormattingEnabled = true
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
    'ComboNormative
    '
    resources.ApplyResources(Me.ComboNormative, "ComboNormative")
    Me.ComboNormative.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboNormative.FormattingEnabled = true
    Me.ComboNormative.Name = "ComboNormative"
    Me.ToolTip.SetToolTip(Me.ComboNormative, resources.GetString("ComboNormative.ToolTip"))
    '
    'lblNorme
    '
    resources.ApplyResources(Me.lblNorme, "lblNorme")
    Me.lblNorme.Name = "lblNorme"
    Me.ToolTip.SetToolTip(Me.lblNorme, resources.GetString("lblNorme.ToolTip"))
    '
    'ComboDiam
    '
    resources.ApplyResources(Me.ComboDiam, "ComboDiam")
    Me.ComboDiam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboDiam.FormattingEnabled = true
    Me.ComboDiam.Name = "ComboDiam"
    Me.ToolTip.SetToolTip(Me.ComboDiam, resources.GetString("ComboDiam.ToolTip"))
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
    Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.StatusLabelDatFile})
    Me.StatusStrip.Name = "StatusStrip"
    Me.StatusStrip.ShowItemToolTips = true
    Me.ToolTip.SetToolTip(Me.StatusStrip, resources.GetString("StatusStrip.ToolTip"))
    '
    'StatusLabel
    '
    resources.ApplyResources(Me.StatusLabel, "StatusLabel")
    Me.StatusLabel.BorderSides = CType(((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom)  _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.None), System.Windows.Forms.ToolStripStatusLabelBorderSides)
    Me.StatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
    Me.StatusLabel.Image = Global.IPROSplinedShaft.My.Resources.Resources.EditTable
    Me.StatusLabel.Name = "StatusLabel"
    Me.StatusLabel.Spring = true
    '
    'StatusLabelDatFile
    '
    resources.ApplyResources(Me.StatusLabelDatFile, "StatusLabelDatFile")
    Me.StatusLabelDatFile.BorderSides = CType(((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom)  _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.None), System.Windows.Forms.ToolStripStatusLabelBorderSides)
    Me.StatusLabelDatFile.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
    Me.StatusLabelDatFile.Image = Global.IPROSplinedShaft.My.Resources.Resources.EditTable
    Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
    '
    'Label45
    '
    resources.ApplyResources(Me.Label45, "Label45")
    Me.Label45.BackColor = System.Drawing.Color.Transparent
    Me.Label45.Name = "Label45"
    Me.ToolTip.SetToolTip(Me.Label45, resources.GetString("Label45.ToolTip"))
    '
    'ComboMaterial
    '
    resources.ApplyResources(Me.ComboMaterial, "ComboMaterial")
    Me.ComboMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboMaterial.FormattingEnabled = true
    Me.ComboMaterial.Name = "ComboMaterial"
    Me.ToolTip.SetToolTip(Me.ComboMaterial, resources.GetString("ComboMaterial.ToolTip"))
    '
    'lblDiamExt
    '
    resources.ApplyResources(Me.lblDiamExt, "lblDiamExt")
    Me.lblDiamExt.Name = "lblDiamExt"
    Me.ToolTip.SetToolTip(Me.lblDiamExt, resources.GetString("lblDiamExt.ToolTip"))
    '
    'txtExtDiam
    '
    resources.ApplyResources(Me.txtExtDiam, "txtExtDiam")
    Me.txtExtDiam.Name = "txtExtDiam"
    Me.ToolTip.SetToolTip(Me.txtExtDiam, resources.GetString("txtExtDiam.ToolTip"))
    '
    'txtLength
    '
    resources.ApplyResources(Me.txtLength, "txtLength")
    Me.txtLength.Name = "txtLength"
    Me.ToolTip.SetToolTip(Me.txtLength, resources.GetString("txtLength.ToolTip"))
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    Me.ToolTip.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
    '
    'dlgSplinedShaft
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.txtLength)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.txtExtDiam)
    Me.Controls.Add(Me.lblDiamExt)
    Me.Controls.Add(Me.Label45)
    Me.Controls.Add(Me.ComboMaterial)
    Me.Controls.Add(Me.StatusStrip)
    Me.Controls.Add(Me.ComboDiam)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.ComboNormative)
    Me.Controls.Add(Me.lblNorme)
    Me.Controls.Add(Me.TabData)
    Me.Controls.Add(Me.ToggleTriBall)
    Me.Controls.Add(Me.btnTriBall)
    Me.Controls.Add(Me.btnApply)
    Me.Controls.Add(Me.btnOk)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnInfo)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = false
    Me.MinimizeBox = false
    Me.Name = "dlgSplinedShaft"
    Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
    Me.TabData.ResumeLayout(false)
    Me.TabPageBOM.ResumeLayout(false)
    Me.TabPageBOM.PerformLayout
    Me.TabPageCustom.ResumeLayout(false)
    CType(Me.GridCustom,System.ComponentModel.ISupportInitialize).EndInit
    Me.StatusStrip.ResumeLayout(false)
    Me.StatusStrip.PerformLayout
    Me.ResumeLayout(false)
    Me.PerformLayout

End Sub
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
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
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents lblNorme As System.Windows.Forms.Label
    Friend WithEvents ComboDiam As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents ComboMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents lblDiamExt As System.Windows.Forms.Label
    Friend WithEvents txtExtDiam As System.Windows.Forms.TextBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents ComboPartName As ComboBox
End Class
