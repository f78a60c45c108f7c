Partial Class dlgSetData

    'The label of the material box. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads. Load restores the size saved
    'under the keys dlgSetExcelParams shares; the form keeps at least its MinimumSize (the resx),
    'which Mono does not hold a set size to.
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
        Me.Size = New System.Drawing.Size(Math.Max(Me.Width, Me.MinimumSize.Width), Math.Max(Me.Height, Me.MinimumSize.Height))
    End Sub
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
End Class
