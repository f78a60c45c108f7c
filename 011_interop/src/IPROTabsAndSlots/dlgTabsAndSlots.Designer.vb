Namespace IPROTabsAndSlots
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgTabsAndSlots
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvTabs = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.cmbMode = New System.Windows.Forms.ComboBox()
        Me.txtCopies = New System.Windows.Forms.NumericUpDown()
        Me.txtDistance = New System.Windows.Forms.TextBox()
        Me.txtStartOffset = New System.Windows.Forms.TextBox()
        Me.txtEndOffset = New System.Windows.Forms.TextBox()
        Me.txtTabLength = New System.Windows.Forms.TextBox()
        Me.txtTabHeight = New System.Windows.Forms.TextBox()
        Me.txtHeightReduction = New System.Windows.Forms.TextBox()
        Me.cmbCustomStart = New System.Windows.Forms.ComboBox()
        Me.txtCustomDistances = New System.Windows.Forms.TextBox()
        Me.chkInvert = New System.Windows.Forms.CheckBox()
        Me.chkApplySlots = New System.Windows.Forms.CheckBox()
        Me.lblEdgeLength = New System.Windows.Forms.Label()
        Me.lblCalc = New System.Windows.Forms.Label()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnThickness = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblTabs = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.lblCopies = New System.Windows.Forms.Label()
        Me.lblDistance = New System.Windows.Forms.Label()
        Me.lblStartOffset = New System.Windows.Forms.Label()
        Me.lblEndOffset = New System.Windows.Forms.Label()
        Me.lblTabLength = New System.Windows.Forms.Label()
        Me.lblTabHeight = New System.Windows.Forms.Label()
        Me.lblHeightReduction = New System.Windows.Forms.Label()
        Me.lblCustomStart = New System.Windows.Forms.Label()
        Me.lblCustomDistances = New System.Windows.Forms.Label()
        CType(Me.txtCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTabs
        '
        Me.lblTabs.Location = New System.Drawing.Point(12, 12)
        Me.lblTabs.Name = "lblTabs"
        Me.lblTabs.Size = New System.Drawing.Size(200, 15)
        Me.lblTabs.Text = "Tab model"
        '
        'lvTabs
        '
        Me.lvTabs.Location = New System.Drawing.Point(12, 30)
        Me.lvTabs.Name = "lvTabs"
        Me.lvTabs.Size = New System.Drawing.Size(200, 364)
        Me.lvTabs.MultiSelect = False
        '
        'lblMode
        '
        Me.lblMode.Location = New System.Drawing.Point(230, 12)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(230, 15)
        Me.lblMode.Text = "Placement mode"
        '
        'cmbMode
        '
        Me.cmbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMode.Items.AddRange(New Object() {"Fixed number", "Fixed distance", "Distance with fixed number", "Centred", "Centred and stretched", "Custom positions"})
        Me.cmbMode.Location = New System.Drawing.Point(230, 30)
        Me.cmbMode.Name = "cmbMode"
        Me.cmbMode.Size = New System.Drawing.Size(230, 21)
        '
        'txtCopies
        '
        Me.txtCopies.Location = New System.Drawing.Point(230, 74)
        Me.txtCopies.Minimum = 1
        Me.txtCopies.Maximum = 1000
        Me.txtCopies.Value = 2
        Me.txtCopies.Name = "txtCopies"
        Me.txtCopies.Size = New System.Drawing.Size(110, 20)
        '
        'labels of the boxes
        '
        Me.lblCopies.Location = New System.Drawing.Point(230, 58)
        Me.lblCopies.Name = "lblCopies"
        Me.lblCopies.Size = New System.Drawing.Size(110, 15)
        Me.lblCopies.Text = "Copies"
        Me.lblDistance.Location = New System.Drawing.Point(350, 58)
        Me.lblDistance.Name = "lblDistance"
        Me.lblDistance.Size = New System.Drawing.Size(110, 15)
        Me.lblDistance.Text = "Distance"
        Me.lblStartOffset.Location = New System.Drawing.Point(230, 102)
        Me.lblStartOffset.Name = "lblStartOffset"
        Me.lblStartOffset.Size = New System.Drawing.Size(110, 15)
        Me.lblStartOffset.Text = "Start offset"
        Me.lblEndOffset.Location = New System.Drawing.Point(350, 102)
        Me.lblEndOffset.Name = "lblEndOffset"
        Me.lblEndOffset.Size = New System.Drawing.Size(110, 15)
        Me.lblEndOffset.Text = "End offset"
        Me.lblTabLength.Location = New System.Drawing.Point(230, 146)
        Me.lblTabLength.Name = "lblTabLength"
        Me.lblTabLength.Size = New System.Drawing.Size(110, 15)
        Me.lblTabLength.Text = "Tab length"
        Me.lblTabHeight.Location = New System.Drawing.Point(350, 146)
        Me.lblTabHeight.Name = "lblTabHeight"
        Me.lblTabHeight.Size = New System.Drawing.Size(110, 15)
        Me.lblTabHeight.Text = "Tab height"
        Me.lblHeightReduction.Location = New System.Drawing.Point(230, 190)
        Me.lblHeightReduction.Name = "lblHeightReduction"
        Me.lblHeightReduction.Size = New System.Drawing.Size(110, 15)
        Me.lblHeightReduction.Text = "Height reduction"
        Me.lblCustomStart.Location = New System.Drawing.Point(230, 234)
        Me.lblCustomStart.Name = "lblCustomStart"
        Me.lblCustomStart.Size = New System.Drawing.Size(110, 15)
        Me.lblCustomStart.Text = "Custom start"
        Me.lblCustomDistances.Location = New System.Drawing.Point(350, 234)
        Me.lblCustomDistances.Name = "lblCustomDistances"
        Me.lblCustomDistances.Size = New System.Drawing.Size(110, 15)
        Me.lblCustomDistances.Text = "Custom distances"
        '
        'text boxes
        '
        Me.txtDistance.Location = New System.Drawing.Point(350, 74)
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(110, 20)
        Me.txtStartOffset.Location = New System.Drawing.Point(230, 118)
        Me.txtStartOffset.Name = "txtStartOffset"
        Me.txtStartOffset.Size = New System.Drawing.Size(110, 20)
        Me.txtEndOffset.Location = New System.Drawing.Point(350, 118)
        Me.txtEndOffset.Name = "txtEndOffset"
        Me.txtEndOffset.Size = New System.Drawing.Size(110, 20)
        Me.txtTabLength.Location = New System.Drawing.Point(230, 162)
        Me.txtTabLength.Name = "txtTabLength"
        Me.txtTabLength.Size = New System.Drawing.Size(110, 20)
        Me.txtTabHeight.Location = New System.Drawing.Point(350, 162)
        Me.txtTabHeight.Name = "txtTabHeight"
        Me.txtTabHeight.Size = New System.Drawing.Size(110, 20)
        Me.txtHeightReduction.Location = New System.Drawing.Point(230, 206)
        Me.txtHeightReduction.Name = "txtHeightReduction"
        Me.txtHeightReduction.Size = New System.Drawing.Size(110, 20)
        Me.cmbCustomStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCustomStart.Items.AddRange(New Object() {"From start", "From centre", "From end"})
        Me.cmbCustomStart.Location = New System.Drawing.Point(230, 250)
        Me.cmbCustomStart.Name = "cmbCustomStart"
        Me.cmbCustomStart.Size = New System.Drawing.Size(110, 21)
        Me.txtCustomDistances.Location = New System.Drawing.Point(350, 250)
        Me.txtCustomDistances.Name = "txtCustomDistances"
        Me.txtCustomDistances.Size = New System.Drawing.Size(110, 20)
        Me.chkInvert.Location = New System.Drawing.Point(230, 280)
        Me.chkInvert.Name = "chkInvert"
        Me.chkInvert.Size = New System.Drawing.Size(230, 20)
        Me.chkInvert.Text = "Invert direction"
        Me.chkApplySlots.Location = New System.Drawing.Point(230, 304)
        Me.chkApplySlots.Name = "chkApplySlots"
        Me.chkApplySlots.Size = New System.Drawing.Size(230, 20)
        Me.chkApplySlots.Text = "Apply slots"
        Me.chkApplySlots.Checked = True
        Me.lblEdgeLength.Location = New System.Drawing.Point(230, 330)
        Me.lblEdgeLength.Name = "lblEdgeLength"
        Me.lblEdgeLength.Size = New System.Drawing.Size(230, 20)
        Me.lblCalc.Location = New System.Drawing.Point(230, 354)
        Me.lblCalc.Name = "lblCalc"
        Me.lblCalc.Size = New System.Drawing.Size(230, 40)
        '
        'buttons
        '
        Me.btnThickness.Location = New System.Drawing.Point(350, 204)
        Me.btnThickness.Name = "btnThickness"
        Me.btnThickness.Size = New System.Drawing.Size(110, 23)
        Me.btnThickness.Text = "H = thickness"
        Me.btnApply.Location = New System.Drawing.Point(215, 406)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.Text = "Apply"
        Me.btnOK.Location = New System.Drawing.Point(300, 406)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "OK"
        Me.btnCancel.Location = New System.Drawing.Point(385, 406)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        '
        'dlgTabsAndSlots
        '
        Me.ClientSize = New System.Drawing.Size(475, 441)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblTabs, Me.lvTabs, Me.lblMode, Me.cmbMode, Me.lblCopies, Me.lblDistance, Me.lblStartOffset, Me.lblEndOffset, Me.lblTabLength, Me.lblTabHeight, Me.lblHeightReduction, Me.lblCustomStart, Me.lblCustomDistances, Me.txtCopies, Me.txtDistance, Me.txtStartOffset, Me.txtEndOffset, Me.txtTabLength, Me.txtTabHeight, Me.txtHeightReduction, Me.cmbCustomStart, Me.txtCustomDistances, Me.chkInvert, Me.chkApplySlots, Me.lblEdgeLength, Me.lblCalc, Me.btnThickness, Me.btnApply, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgTabsAndSlots"
        Me.ShowInTaskbar = False
        Me.Text = "Tabs and Slots"
        CType(Me.txtCopies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lvTabs As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents cmbMode As System.Windows.Forms.ComboBox
    Friend WithEvents txtCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents txtStartOffset As System.Windows.Forms.TextBox
    Friend WithEvents txtEndOffset As System.Windows.Forms.TextBox
    Friend WithEvents txtTabLength As System.Windows.Forms.TextBox
    Friend WithEvents txtTabHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtHeightReduction As System.Windows.Forms.TextBox
    Friend WithEvents cmbCustomStart As System.Windows.Forms.ComboBox
    Friend WithEvents txtCustomDistances As System.Windows.Forms.TextBox
    Friend WithEvents chkInvert As System.Windows.Forms.CheckBox
    Friend WithEvents chkApplySlots As System.Windows.Forms.CheckBox
    Friend WithEvents lblEdgeLength As System.Windows.Forms.Label
    Friend WithEvents lblCalc As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnThickness As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblTabs As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents lblCopies As System.Windows.Forms.Label
    Friend WithEvents lblDistance As System.Windows.Forms.Label
    Friend WithEvents lblStartOffset As System.Windows.Forms.Label
    Friend WithEvents lblEndOffset As System.Windows.Forms.Label
    Friend WithEvents lblTabLength As System.Windows.Forms.Label
    Friend WithEvents lblTabHeight As System.Windows.Forms.Label
    Friend WithEvents lblHeightReduction As System.Windows.Forms.Label
    Friend WithEvents lblCustomStart As System.Windows.Forms.Label
    Friend WithEvents lblCustomDistances As System.Windows.Forms.Label

End Class
End Namespace
