Partial Class dlgICMechSplash

    'The layout of the background image from the form's resources (Tile; the image is the
    'window's size, so it looks the same as None, and the transparent labels are painted over it).
    'InitializeComponent is the first designer's, so the resources are applied here, when the
    'form loads; applied again they give the same.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgICMechSplash))
        '
        'dlgICMechSplash
        '
        resources.ApplyResources(Me, "$this")
        MyBase.OnLoad(e)
    End Sub
End Class
