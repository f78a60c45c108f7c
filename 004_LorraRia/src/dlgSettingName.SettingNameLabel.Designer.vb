Partial Class dlgSettingName
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblSettingName As System.Windows.Forms.Label

    'The label of txtSettingName, added once before the first Load.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblSettingName Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSettingName))
            Me.lblSettingName = New System.Windows.Forms.Label()
            '
            'lblSettingName
            '
            resources.ApplyResources(Me.lblSettingName, "lblSettingName")
            Me.lblSettingName.Name = "lblSettingName"
            Me.Controls.Add(Me.lblSettingName)
        End If
        MyBase.OnLoad(e)
    End Sub
End Class
