Partial Class dlgIxtavan
    Inherits System.Windows.Forms.Form

    'The label of the standards library list (ComboNorma). The form's Sub New and InitializeComponent are the
    'first designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblNorma Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgIxtavan))
            Me.lblNorma = New System.Windows.Forms.Label()
            '
            'lblNorma
            '
            resources.ApplyResources(Me.lblNorma, "lblNorma")
            Me.lblNorma.Name = "lblNorma"
            Me.ComboNorma.Parent.Controls.Add(Me.lblNorma)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblNorma As System.Windows.Forms.Label
End Class
