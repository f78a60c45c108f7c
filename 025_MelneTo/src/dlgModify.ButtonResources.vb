Partial Class dlgModify

    'Apply, OK and Cancel take their texts, places and the standard button look (their images are
    'blank) from the form's resources. The form's Sub New and InitializeComponent are the first
    'designer's, so the resources are applied here, when the form loads; applied again they give
    'the same.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgModify))
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        MyBase.OnLoad(e)
    End Sub
End Class
