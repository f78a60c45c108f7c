Partial Class dlgSettingName
    Inherits System.Windows.Forms.Form

    'The label of the name box (txtSettingName). The form's Sub New and InitializeComponent are the
    'first designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblSettingName Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSettingName))
            Me.lblSettingName = New System.Windows.Forms.Label()
            '
            'lblSettingName
            '
            resources.ApplyResources(Me.lblSettingName, "lblSettingName")
            Me.lblSettingName.Name = "lblSettingName"
            Me.txtSettingName.Parent.Controls.Add(Me.lblSettingName)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblSettingName As System.Windows.Forms.Label
End Class
