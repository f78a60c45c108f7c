Partial Class dlgViewCameras

    'The label of the camera list, and the texts and places the form's resources give the height
    'and look-at labels and boxes (the boxes wide enough for a height in inches). The form's
    'Sub New and InitializeComponent are the first designer's, so this is done here, once, when
    'the form first loads. The resources are in the designer's units (6 x 13) and the form has
    'already been scaled to its font, so the controls placed here are scaled the same way.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblCameraList Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgViewCameras))
            Dim factor As System.Drawing.SizeF = New System.Drawing.SizeF(Me.CurrentAutoScaleDimensions.Width / 6.0!, Me.CurrentAutoScaleDimensions.Height / 13.0!)
            Me.lblCameraList = New System.Windows.Forms.Label()
            '
            'lblCameraList
            '
            resources.ApplyResources(Me.lblCameraList, "lblCameraList")
            Me.lblCameraList.Name = "lblCameraList"
            Me.lblCameraList.Scale(factor)
            '
            'ComboCameraList
            '
            resources.ApplyResources(Me.ComboCameraList, "ComboCameraList")
            Me.ComboCameraList.Scale(factor)
            '
            'lblHeigth
            '
            resources.ApplyResources(Me.lblHeigth, "lblHeigth")
            '
            'Label1
            '
            resources.ApplyResources(Me.Label1, "Label1")
            Me.Label1.Scale(factor)
            '
            'ComboCameraHeight
            '
            resources.ApplyResources(Me.ComboCameraHeight, "ComboCameraHeight")
            Me.ComboCameraHeight.Scale(factor)
            '
            'lblLookAtZ
            '
            resources.ApplyResources(Me.lblLookAtZ, "lblLookAtZ")
            Me.lblLookAtZ.Scale(factor)
            '
            'ComboCameraLookAt
            '
            resources.ApplyResources(Me.ComboCameraLookAt, "ComboCameraLookAt")
            Me.ComboCameraLookAt.Scale(factor)
            '
            'PanelActiveCamera.ClientArea
            '
            Me.PanelActiveCamera.ClientArea.Controls.Add(Me.lblCameraList)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblCameraList As System.Windows.Forms.Label
End Class
