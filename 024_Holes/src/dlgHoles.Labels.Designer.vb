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
        'Added after the Load, so it runs after ClickOnTypeTab on each tab switch.
        AddHandler Me.TabType.SelectedIndexChanged, AddressOf FindSTDDim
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

    'The tab switch writes the kept size back as Str gives it (".375") where the inch lists hold "0.375": the
    'listed size of that value is selected, as a size written as listed is (8 in mm), so its threads per inch follow.
    Private Sub FindSTDDim(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ComboSTDDim.SelectedIndex >= 0 Then Exit Sub
        For Each strItem As String In Me.ComboSTDDim.Items
            If Val(strItem) = Val(Me.ComboSTDDim.Text) Then Me.ComboSTDDim.SelectedItem = strItem : Exit For
        Next
    End Sub
End Class
