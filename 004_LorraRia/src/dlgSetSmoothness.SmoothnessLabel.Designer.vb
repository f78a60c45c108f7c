Partial Class dlgSetSmoothness
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblSmoothness As System.Windows.Forms.Label

    'The label of txtSmoothness, added once before the first Load.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblSmoothness Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetSmoothness))
            Me.lblSmoothness = New System.Windows.Forms.Label()
            '
            'lblSmoothness
            '
            resources.ApplyResources(Me.lblSmoothness, "lblSmoothness")
            Me.lblSmoothness.Name = "lblSmoothness"
            Me.Controls.Add(Me.lblSmoothness)
        End If
        MyBase.OnLoad(e)
    End Sub
End Class
