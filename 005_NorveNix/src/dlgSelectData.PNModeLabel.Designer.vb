Partial Class dlgSelectData

    'The label of the part number mode list. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblPNMode Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectData))
            Me.lblPNMode = New System.Windows.Forms.Label()
            '
            'lblPNMode
            '
            resources.ApplyResources(Me.lblPNMode, "lblPNMode")
            Me.lblPNMode.Name = "lblPNMode"
            '
            'TabPageBOM
            '
            Me.TabPageBOM.Controls.Add(Me.lblPNMode)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblPNMode As System.Windows.Forms.Label
End Class
