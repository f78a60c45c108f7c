Partial Class dlgSetData

    'The label of the material box. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblMaterial Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetData))
            Me.lblMaterial = New System.Windows.Forms.Label()
            '
            'lblMaterial
            '
            resources.ApplyResources(Me.lblMaterial, "lblMaterial")
            Me.lblMaterial.Name = "lblMaterial"
            '
            'dlgSetData
            '
            Me.Controls.Add(Me.lblMaterial)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
End Class
