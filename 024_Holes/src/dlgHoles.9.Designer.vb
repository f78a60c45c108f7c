Partial Class dlgHoles

    'The labels of the unit, pitch and inch size lists. The form's Sub New and InitializeComponent
    'are the first designer's, so they are built here, once, when the form first loads.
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
            Me.lblPitch = New System.Windows.Forms.Label()
            '
            'lblPitch
            '
            resources.ApplyResources(Me.lblPitch, "lblPitch")
            Me.lblPitch.Name = "lblPitch"
            '
            'GroupData
            '
            Me.GroupData.Controls.Add(Me.lblPitch)
            Me.lblSTDDim = New System.Windows.Forms.Label()
            '
            'lblSTDDim
            '
            resources.ApplyResources(Me.lblSTDDim, "lblSTDDim")
            Me.lblSTDDim.Name = "lblSTDDim"
            '
            'GroupData
            '
            Me.GroupData.Controls.Add(Me.lblSTDDim)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblUOM As System.Windows.Forms.Label
    Friend WithEvents lblPitch As System.Windows.Forms.Label
    Friend WithEvents lblSTDDim As System.Windows.Forms.Label

    'Pitch names the pitch list while it shows without Thread Per Inch (in mm).
    Private Sub ShowPitchLabel(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPitch.VisibleChanged, lblThreadPerInch.VisibleChanged
        If Me.lblPitch IsNot Nothing Then Me.lblPitch.Visible = Me.ComboPitch.Visible AndAlso Not Me.lblThreadPerInch.Visible
    End Sub

    'd names the size list while the code hides lblDiam (in inches, on both tabs).
    Private Sub ShowSTDDimLabel(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSTDDim.VisibleChanged, lblDiam.VisibleChanged
        If Me.lblSTDDim IsNot Nothing Then Me.lblSTDDim.Visible = Me.ComboSTDDim.Visible AndAlso Not Me.lblDiam.Visible
    End Sub
End Class
