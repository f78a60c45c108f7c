Partial Class dlgCustomSteels

    'The labels of the group, profile, section and part number mode lists. The form's Sub New and
    'InitializeComponent are the first designer's, so they are built here, once, when the form
    'first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblGroup Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCustomSteels))
            Me.lblGroup = New System.Windows.Forms.Label()
            Me.lblProfile = New System.Windows.Forms.Label()
            Me.lblSection = New System.Windows.Forms.Label()
            Me.lblPNMode = New System.Windows.Forms.Label()
            '
            'lblGroup
            '
            resources.ApplyResources(Me.lblGroup, "lblGroup")
            Me.lblGroup.Name = "lblGroup"
            '
            'lblProfile
            '
            resources.ApplyResources(Me.lblProfile, "lblProfile")
            Me.lblProfile.Name = "lblProfile"
            '
            'lblSection
            '
            resources.ApplyResources(Me.lblSection, "lblSection")
            Me.lblSection.Name = "lblSection"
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
            'dlgCustomSteels
            '
            Me.Controls.Add(Me.lblGroup)
            Me.Controls.Add(Me.lblProfile)
            Me.Controls.Add(Me.lblSection)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents lblSection As System.Windows.Forms.Label
    Friend WithEvents lblPNMode As System.Windows.Forms.Label
End Class
