Partial Class dlgHoles

    'The label of the unit list. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblUOM Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHoles))
            Me.lblUOM = New System.Windows.Forms.Label()
            '
            'lblUOM
            '
            resources.ApplyResources(Me.lblUOM, "lblUOM")
            Me.lblUOM.Name = "lblUOM"
            '
            'PanelHole
            '
            Me.PanelHole.Controls.Add(Me.lblUOM)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblUOM As System.Windows.Forms.Label
End Class
