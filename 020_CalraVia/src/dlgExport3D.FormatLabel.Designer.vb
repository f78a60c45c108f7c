Partial Class dlgExport3D

    'The label of the format list. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblFormat Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgExport3D))
            Me.lblFormat = New System.Windows.Forms.Label()
            '
            'lblFormat
            '
            resources.ApplyResources(Me.lblFormat, "lblFormat")
            Me.lblFormat.Name = "lblFormat"
            '
            'dlgExport3D
            '
            Me.Controls.Add(Me.lblFormat)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblFormat As System.Windows.Forms.Label
End Class
