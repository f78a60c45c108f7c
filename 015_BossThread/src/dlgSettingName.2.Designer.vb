Partial Class dlgSettingName
    Inherits System.Windows.Forms.Form

    'The label of the name box (txtSettingName), which the designer code leaves without one.
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If Not Me.txtSettingName.Parent.Controls.ContainsKey("lblSettingName") Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSettingName))
            Dim lblSettingName As System.Windows.Forms.Label = New System.Windows.Forms.Label()
            resources.ApplyResources(lblSettingName, "lblSettingName")
            lblSettingName.Name = "lblSettingName"
            Me.txtSettingName.Parent.Controls.Add(lblSettingName)
        End If
        MyBase.OnLoad(e)
    End Sub

End Class
