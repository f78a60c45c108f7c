Partial Class dlgGears
    Inherits System.Windows.Forms.Form

    ' The labels of the fields that have none in InitializeComponent (dlgGears.designer.vb), made as
    ' the designer makes its controls, their text and place in dlgGears.resx: PN mode beside the
    ' part-number mode list, Type beside each tab's type list. The form's Sub New (dlgGears.LoadAndButtons.vb) is
    ' the first designer's, so they are made when the form first loads, before its Load handler, once.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblPNMode Is Nothing Then InitializeLabels()
        MyBase.OnLoad(e)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeLabels()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgGears))
        Me.lblPNMode = New System.Windows.Forms.Label()
        Me.lblSpurType = New System.Windows.Forms.Label()
        Me.lblRackType = New System.Windows.Forms.Label()
        Me.lblBevelType = New System.Windows.Forms.Label()
        Me.lblSprocketType = New System.Windows.Forms.Label()
        Me.lblPulleyType = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblPNMode
        '
        resources.ApplyResources(Me.lblPNMode, "lblPNMode")
        Me.lblPNMode.Name = "lblPNMode"
        '
        'lblSpurType
        '
        resources.ApplyResources(Me.lblSpurType, "lblSpurType")
        Me.lblSpurType.BackColor = System.Drawing.Color.Transparent
        Me.lblSpurType.Name = "lblSpurType"
        '
        'lblRackType
        '
        resources.ApplyResources(Me.lblRackType, "lblRackType")
        Me.lblRackType.BackColor = System.Drawing.Color.Transparent
        Me.lblRackType.Name = "lblRackType"
        '
        'lblBevelType
        '
        resources.ApplyResources(Me.lblBevelType, "lblBevelType")
        Me.lblBevelType.BackColor = System.Drawing.Color.Transparent
        Me.lblBevelType.Name = "lblBevelType"
        '
        'lblSprocketType
        '
        resources.ApplyResources(Me.lblSprocketType, "lblSprocketType")
        Me.lblSprocketType.BackColor = System.Drawing.Color.Transparent
        Me.lblSprocketType.Name = "lblSprocketType"
        '
        'lblPulleyType
        '
        resources.ApplyResources(Me.lblPulleyType, "lblPulleyType")
        Me.lblPulleyType.BackColor = System.Drawing.Color.Transparent
        Me.lblPulleyType.Name = "lblPulleyType"
        '
        'TabPageBOM
        '
        Me.TabPageBOM.Controls.Add(Me.lblPNMode)
        '
        'PageSpur
        '
        Me.PageSpur.Controls.Add(Me.lblSpurType)
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.lblRackType)
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.lblBevelType)
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.lblSprocketType)
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.lblPulleyType)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblPNMode As System.Windows.Forms.Label
    Friend WithEvents lblSpurType As System.Windows.Forms.Label
    Friend WithEvents lblRackType As System.Windows.Forms.Label
    Friend WithEvents lblBevelType As System.Windows.Forms.Label
    Friend WithEvents lblSprocketType As System.Windows.Forms.Label
    Friend WithEvents lblPulleyType As System.Windows.Forms.Label
End Class
