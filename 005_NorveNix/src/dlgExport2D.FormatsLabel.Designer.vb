Partial Class dlgExport2D

    'The label of the format list. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblFormats Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgExport2D))
            Me.lblFormats = New System.Windows.Forms.Label()
            '
            'lblFormats
            '
            resources.ApplyResources(Me.lblFormats, "lblFormats")
            Me.lblFormats.Name = "lblFormats"
            '
            'dlgExport2D
            '
            Me.Controls.Add(Me.lblFormats)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblFormats As System.Windows.Forms.Label
End Class
