Partial Class dlgSetNumber

    'The label of the counter spin. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblQuantity Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetNumber))
            Me.lblQuantity = New System.Windows.Forms.Label()
            '
            'lblQuantity
            '
            resources.ApplyResources(Me.lblQuantity, "lblQuantity")
            Me.lblQuantity.Name = "lblQuantity"
            '
            'dlgSetNumber
            '
            Me.Controls.Add(Me.lblQuantity)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
End Class
