Partial Class dlgSetPartNumber

    'The label of the file number box. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblFileNumber Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetPartNumber))
            Me.lblFileNumber = New System.Windows.Forms.Label()
            '
            'lblFileNumber
            '
            resources.ApplyResources(Me.lblFileNumber, "lblFileNumber")
            Me.lblFileNumber.Name = "lblFileNumber"
            '
            'dlgSetPartNumber
            '
            Me.Controls.Add(Me.lblFileNumber)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblFileNumber As System.Windows.Forms.Label
End Class
