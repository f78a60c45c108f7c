Partial Class dlgReserveNumbers

    'The labels of the file number and next number boxes. The form's Sub New and
    'InitializeComponent are the first designer's, so they are built here, once, when the form
    'first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblFileNumber Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgReserveNumbers))
            Me.lblFileNumber = New System.Windows.Forms.Label()
            Me.lblNumberNext = New System.Windows.Forms.Label()
            '
            'lblFileNumber
            '
            resources.ApplyResources(Me.lblFileNumber, "lblFileNumber")
            Me.lblFileNumber.Name = "lblFileNumber"
            '
            'lblNumberNext
            '
            resources.ApplyResources(Me.lblNumberNext, "lblNumberNext")
            Me.lblNumberNext.Name = "lblNumberNext"
            '
            'dlgReserveNumbers
            '
            Me.Controls.Add(Me.lblFileNumber)
            Me.Controls.Add(Me.lblNumberNext)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblFileNumber As System.Windows.Forms.Label
    Friend WithEvents lblNumberNext As System.Windows.Forms.Label
End Class
