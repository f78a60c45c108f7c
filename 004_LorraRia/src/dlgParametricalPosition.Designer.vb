<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgParametricalPosition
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgParametricalPosition))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ToggleLockPosZ = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtParPosZ = New System.Windows.Forms.TextBox()
        Me.txtPosZ = New System.Windows.Forms.TextBox()
        Me.ToggleLockPosY = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtParPosY = New System.Windows.Forms.TextBox()
        Me.txtPosY = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToggleLockPosX = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtParPosX = New System.Windows.Forms.TextBox()
        Me.txtPosX = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ToggleLockRotAngle = New System.Windows.Forms.CheckBox()
        Me.txtParRotAngle = New System.Windows.Forms.TextBox()
        Me.txtRotAngle = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ToggleLockRotZ = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtParRotZ = New System.Windows.Forms.TextBox()
        Me.txtRotZ = New System.Windows.Forms.TextBox()
        Me.ToggleLockRotY = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtParRotY = New System.Windows.Forms.TextBox()
        Me.txtRotY = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ToggleLockRotX = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtParRotX = New System.Windows.Forms.TextBox()
        Me.txtRotX = New System.Windows.Forms.TextBox()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TabItems = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabItems.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.ToggleLockPosZ)
        Me.UltraTabPageControl1.Controls.Add(Me.Label6)
        Me.UltraTabPageControl1.Controls.Add(Me.txtParPosZ)
        Me.UltraTabPageControl1.Controls.Add(Me.txtPosZ)
        Me.UltraTabPageControl1.Controls.Add(Me.ToggleLockPosY)
        Me.UltraTabPageControl1.Controls.Add(Me.Label5)
        Me.UltraTabPageControl1.Controls.Add(Me.txtParPosY)
        Me.UltraTabPageControl1.Controls.Add(Me.txtPosY)
        Me.UltraTabPageControl1.Controls.Add(Me.Label4)
        Me.UltraTabPageControl1.Controls.Add(Me.Label3)
        Me.UltraTabPageControl1.Controls.Add(Me.Label2)
        Me.UltraTabPageControl1.Controls.Add(Me.ToggleLockPosX)
        Me.UltraTabPageControl1.Controls.Add(Me.Label1)
        Me.UltraTabPageControl1.Controls.Add(Me.txtParPosX)
        Me.UltraTabPageControl1.Controls.Add(Me.txtPosX)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'ToggleLockPosZ
        '
        resources.ApplyResources(Me.ToggleLockPosZ, "ToggleLockPosZ")
        Me.ToggleLockPosZ.Name = "ToggleLockPosZ"
        Me.ToggleLockPosZ.UseVisualStyleBackColor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Name = "Label6"
        '
        'txtParPosZ
        '
        resources.ApplyResources(Me.txtParPosZ, "txtParPosZ")
        Me.txtParPosZ.Name = "txtParPosZ"
        '
        'txtPosZ
        '
        resources.ApplyResources(Me.txtPosZ, "txtPosZ")
        Me.txtPosZ.Name = "txtPosZ"
        '
        'ToggleLockPosY
        '
        resources.ApplyResources(Me.ToggleLockPosY, "ToggleLockPosY")
        Me.ToggleLockPosY.Name = "ToggleLockPosY"
        Me.ToggleLockPosY.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Name = "Label5"
        '
        'txtParPosY
        '
        resources.ApplyResources(Me.txtParPosY, "txtParPosY")
        Me.txtParPosY.Name = "txtParPosY"
        '
        'txtPosY
        '
        resources.ApplyResources(Me.txtPosY, "txtPosY")
        Me.txtPosY.Name = "txtPosY"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        '
        'ToggleLockPosX
        '
        resources.ApplyResources(Me.ToggleLockPosX, "ToggleLockPosX")
        Me.ToggleLockPosX.Name = "ToggleLockPosX"
        Me.ToggleLockPosX.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'txtParPosX
        '
        resources.ApplyResources(Me.txtParPosX, "txtParPosX")
        Me.txtParPosX.Name = "txtParPosX"
        '
        'txtPosX
        '
        resources.ApplyResources(Me.txtPosX, "txtPosX")
        Me.txtPosX.Name = "txtPosX"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleLockRotAngle)
        Me.UltraTabPageControl2.Controls.Add(Me.txtParRotAngle)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRotAngle)
        Me.UltraTabPageControl2.Controls.Add(Me.Label13)
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleLockRotZ)
        Me.UltraTabPageControl2.Controls.Add(Me.Label7)
        Me.UltraTabPageControl2.Controls.Add(Me.txtParRotZ)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRotZ)
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleLockRotY)
        Me.UltraTabPageControl2.Controls.Add(Me.Label8)
        Me.UltraTabPageControl2.Controls.Add(Me.txtParRotY)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRotY)
        Me.UltraTabPageControl2.Controls.Add(Me.Label9)
        Me.UltraTabPageControl2.Controls.Add(Me.Label10)
        Me.UltraTabPageControl2.Controls.Add(Me.Label11)
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleLockRotX)
        Me.UltraTabPageControl2.Controls.Add(Me.Label12)
        Me.UltraTabPageControl2.Controls.Add(Me.txtParRotX)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRotX)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'ToggleLockRotAngle
        '
        resources.ApplyResources(Me.ToggleLockRotAngle, "ToggleLockRotAngle")
        Me.ToggleLockRotAngle.Name = "ToggleLockRotAngle"
        Me.ToggleLockRotAngle.UseVisualStyleBackColor = True
        '
        'txtParRotAngle
        '
        resources.ApplyResources(Me.txtParRotAngle, "txtParRotAngle")
        Me.txtParRotAngle.Name = "txtParRotAngle"
        '
        'txtRotAngle
        '
        resources.ApplyResources(Me.txtRotAngle, "txtRotAngle")
        Me.txtRotAngle.Name = "txtRotAngle"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Name = "Label13"
        '
        'ToggleLockRotZ
        '
        resources.ApplyResources(Me.ToggleLockRotZ, "ToggleLockRotZ")
        Me.ToggleLockRotZ.Name = "ToggleLockRotZ"
        Me.ToggleLockRotZ.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Name = "Label7"
        '
        'txtParRotZ
        '
        resources.ApplyResources(Me.txtParRotZ, "txtParRotZ")
        Me.txtParRotZ.Name = "txtParRotZ"
        '
        'txtRotZ
        '
        resources.ApplyResources(Me.txtRotZ, "txtRotZ")
        Me.txtRotZ.Name = "txtRotZ"
        '
        'ToggleLockRotY
        '
        resources.ApplyResources(Me.ToggleLockRotY, "ToggleLockRotY")
        Me.ToggleLockRotY.Name = "ToggleLockRotY"
        Me.ToggleLockRotY.UseVisualStyleBackColor = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Name = "Label8"
        '
        'txtParRotY
        '
        resources.ApplyResources(Me.txtParRotY, "txtParRotY")
        Me.txtParRotY.Name = "txtParRotY"
        '
        'txtRotY
        '
        resources.ApplyResources(Me.txtRotY, "txtRotY")
        Me.txtRotY.Name = "txtRotY"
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
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Name = "Label11"
        '
        'ToggleLockRotX
        '
        resources.ApplyResources(Me.ToggleLockRotX, "ToggleLockRotX")
        Me.ToggleLockRotX.Name = "ToggleLockRotX"
        Me.ToggleLockRotX.UseVisualStyleBackColor = True
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Name = "Label12"
        '
        'txtParRotX
        '
        resources.ApplyResources(Me.txtParRotX, "txtParRotX")
        Me.txtParRotX.Name = "txtParRotX"
        '
        'txtRotX
        '
        resources.ApplyResources(Me.txtRotX, "txtRotX")
        Me.txtRotX.Name = "txtRotX"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Spring = True
        '
        'ErrorProvider
        '
        Me.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.AlwaysBlink
        Me.ErrorProvider.ContainerControl = Me
        '
        'TabItems
        '
        resources.ApplyResources(Me.TabItems, "TabItems")
        Me.TabItems.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabItems.Controls.Add(Me.UltraTabPageControl1)
        Me.TabItems.Controls.Add(Me.UltraTabPageControl2)
        Me.TabItems.Name = "TabItems"
        Me.TabItems.SharedControlsPage = Me.UltraTabSharedControlsPage1
        UltraTab1.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        UltraTab2.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        Me.TabItems.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'dlgParametricalPosition
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.TabItems)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgParametricalPosition"
        Me.ShowInTaskbar = False
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabItems.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents TabItems As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ToggleLockPosZ As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtParPosZ As System.Windows.Forms.TextBox
    Friend WithEvents txtPosZ As System.Windows.Forms.TextBox
    Friend WithEvents ToggleLockPosY As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtParPosY As System.Windows.Forms.TextBox
    Friend WithEvents txtPosY As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToggleLockPosX As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtParPosX As System.Windows.Forms.TextBox
    Friend WithEvents txtPosX As System.Windows.Forms.TextBox
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ToggleLockRotZ As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtParRotZ As System.Windows.Forms.TextBox
    Friend WithEvents txtRotZ As System.Windows.Forms.TextBox
    Friend WithEvents ToggleLockRotY As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtParRotY As System.Windows.Forms.TextBox
    Friend WithEvents txtRotY As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ToggleLockRotX As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtParRotX As System.Windows.Forms.TextBox
    Friend WithEvents txtRotX As System.Windows.Forms.TextBox
    Friend WithEvents ToggleLockRotAngle As System.Windows.Forms.CheckBox
    Friend WithEvents txtParRotAngle As System.Windows.Forms.TextBox
    Friend WithEvents txtRotAngle As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
End Class
