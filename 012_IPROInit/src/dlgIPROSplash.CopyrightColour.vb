Partial Class dlgIPROSplash

    'The copyright text takes its colour from the form's resources (readable on the white art).
    'InitializeComponent is the first designer's and sets the colour after the resources, so they
    'are applied again here, when the form loads; the other values they give are the same.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgIPROSplash))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        MyBase.OnLoad(e)
    End Sub
End Class
