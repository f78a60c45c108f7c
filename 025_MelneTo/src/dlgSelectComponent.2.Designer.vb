Partial Class dlgSelectComponent

    'The label of the standard list. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblNorma Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectComponent))
            Me.lblNorma = New System.Windows.Forms.Label()
            '
            'lblNorma
            '
            resources.ApplyResources(Me.lblNorma, "lblNorma")
            Me.lblNorma.Name = "lblNorma"
            '
            'dlgSelectComponent
            '
            Me.Controls.Add(Me.lblNorma)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblNorma As Label
End Class
