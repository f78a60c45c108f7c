Partial Class dlgICVellavik

    'The colours of the product name, licence type, version and web address labels (readable on
    'the white art), the place and width of the web address (its text was cut) and the layout of
    'the background image (Tile; the image is the window's size, so it looks the same as None, and
    'the transparent labels are painted over it) from the form's resources. InitializeComponent is
    'the first designer's, so the resources are applied here, when the form loads; applied again
    'they give the same.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgICVellavik))
        '
        'lblProductName
        '
        resources.ApplyResources(Me.lblProductName, "lblProductName")
        '
        'lblVersionInstalled
        '
        resources.ApplyResources(Me.lblVersionInstalled, "lblVersionInstalled")
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        '
        'lblLicType
        '
        resources.ApplyResources(Me.lblLicType, "lblLicType")
        '
        'dlgICVellavik
        '
        resources.ApplyResources(Me, "$this")
        MyBase.OnLoad(e)
    End Sub
End Class
