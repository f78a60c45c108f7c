Partial Class dlgSelectComponent

    'The labels of the standard list and of the part number mode list. The form's Sub New and
    'InitializeComponent are the first designer's, so they are built here, once, when the form
    'first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblNorma Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectComponent))
            Me.lblNorma = New System.Windows.Forms.Label()
            Me.lblPNMode = New System.Windows.Forms.Label()
            '
            'lblNorma
            '
            resources.ApplyResources(Me.lblNorma, "lblNorma")
            Me.lblNorma.Name = "lblNorma"
            '
            'lblPNMode
            '
            resources.ApplyResources(Me.lblPNMode, "lblPNMode")
            Me.lblPNMode.Name = "lblPNMode"
            '
            'TabPageBOM
            '
            Me.TabPageBOM.Controls.Add(Me.lblPNMode)
            '
            'dlgSelectComponent
            '
            Me.Controls.Add(Me.lblNorma)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblNorma As Label
    Friend WithEvents lblPNMode As Label
End Class
