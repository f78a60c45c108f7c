Partial Class dlgPulleyBelt
    Inherits System.Windows.Forms.Form

    ' The label of the part-number mode list (ComboPNMode), which has none in InitializeComponent
    ' (dlgPulleyBelt.Designer.vb), made as the designer makes its controls, its text and place in
    ' dlgPulleyBelt.resx. The form's Sub New (dlgPulleyBelt.vb) is the first designer's, so it is made
    ' when the form first loads, before its Load handler, once.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblPNMode Is Nothing Then InitializeLabels()
        MyBase.OnLoad(e)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeLabels()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPulleyBelt))
        Me.lblPNMode = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblPNMode
        '
        resources.ApplyResources(Me.lblPNMode, "lblPNMode")
        Me.lblPNMode.Name = "lblPNMode"
        '
        'TabPageBOM
        '
        Me.TabPageBOM.Controls.Add(Me.lblPNMode)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblPNMode As System.Windows.Forms.Label
End Class
