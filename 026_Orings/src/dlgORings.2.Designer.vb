Partial Class dlgORings
  Inherits System.Windows.Forms.Form

  'The label of the standards library list (ComboNorma), which the designer code leaves without one.
  Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		If Not Me.ComboNorma.Parent.Controls.ContainsKey("lblNorma") Then
			Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgORings))
			Dim lblNorma As System.Windows.Forms.Label = New System.Windows.Forms.Label
			resources.ApplyResources(lblNorma, "lblNorma")
			lblNorma.Name = "lblNorma"
			Me.ComboNorma.Parent.Controls.Add(lblNorma)
		End If
		MyBase.OnLoad(e)
  End Sub

End Class
