Partial Class dlgBearings
    Inherits System.Windows.Forms.Form

    'The labels of the standards library list (ComboNorma) and of the part number mode list (ComboPNMode).
    'The form's Sub New and InitializeComponent are the first designer's, so they are built here, once,
    'when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblNorma Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgBearings))
            Me.lblNorma = New System.Windows.Forms.Label()
            Me.lblPNMode = New System.Windows.Forms.Label()
            '
            'lblNorma
            '
            resources.ApplyResources(Me.lblNorma, "lblNorma")
            Me.lblNorma.Name = "lblNorma"
            '
            'lblPNMode
            '
            resources.ApplyResources(Me.lblPNMode, "lblPNMode")
            Me.lblPNMode.Name = "lblPNMode"
            Me.TabPageBOM.Controls.Add(Me.lblPNMode)
            Me.Controls.Add(Me.lblNorma)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblNorma As System.Windows.Forms.Label
    Friend WithEvents lblPNMode As System.Windows.Forms.Label
End Class
