Partial Class dlgInsert

    'The labels of the model and folder lists. The form's Sub New and InitializeComponent are the
    'first designer's, so they are built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblModel Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgInsert))
            Me.lblModel = New System.Windows.Forms.Label()
            Me.lblFolder = New System.Windows.Forms.Label()
            '
            'lblModel
            '
            resources.ApplyResources(Me.lblModel, "lblModel")
            Me.lblModel.Name = "lblModel"
            '
            'lblFolder
            '
            resources.ApplyResources(Me.lblFolder, "lblFolder")
            Me.lblFolder.Name = "lblFolder"
            '
            'dlgInsert
            '
            Me.Controls.Add(Me.lblModel)
            Me.Controls.Add(Me.lblFolder)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents lblFolder As System.Windows.Forms.Label
End Class
