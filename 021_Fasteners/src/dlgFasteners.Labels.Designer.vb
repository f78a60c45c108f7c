Partial Class dlgFasteners
    Inherits System.Windows.Forms.Form

    ' The labels of the fields that have none in InitializeComponent (dlgFasteners.Designer.vb), made as the
    ' designer makes its controls, their text and place in dlgFasteners.resx.
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgFasteners))
        Me.lblNorma = New System.Windows.Forms.Label()
        Me.lblSettings = New System.Windows.Forms.Label()
        Me.lblPNMode = New System.Windows.Forms.Label()
        Me.lblPitch1 = New System.Windows.Forms.Label()
        Me.lblPitch2 = New System.Windows.Forms.Label()
        Me.lblPitch3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblNorma
        '
        resources.ApplyResources(Me.lblNorma, "lblNorma")
        Me.lblNorma.Name = "lblNorma"
        '
        'lblSettings
        '
        resources.ApplyResources(Me.lblSettings, "lblSettings")
        Me.lblSettings.Name = "lblSettings"
        '
        'lblPNMode
        '
        resources.ApplyResources(Me.lblPNMode, "lblPNMode")
        Me.lblPNMode.Name = "lblPNMode"
        '
        'lblPitch1
        '
        resources.ApplyResources(Me.lblPitch1, "lblPitch1")
        Me.lblPitch1.Name = "lblPitch1"
        '
        'lblPitch2
        '
        resources.ApplyResources(Me.lblPitch2, "lblPitch2")
        Me.lblPitch2.Name = "lblPitch2"
        '
        'lblPitch3
        '
        resources.ApplyResources(Me.lblPitch3, "lblPitch3")
        Me.lblPitch3.Name = "lblPitch3"
        '
        'GroupSettings
        '
        Me.GroupSettings.Controls.Add(Me.lblSettings)
        '
        'TabPageBOM
        '
        Me.TabPageBOM.Controls.Add(Me.lblPNMode)
        '
        'GroupBoxHoles1
        '
        Me.GroupBoxHoles1.Controls.Add(Me.lblPitch1)
        Me.GroupBoxHoles1.Controls.Add(Me.lblPitch2)
        Me.GroupBoxHoles1.Controls.Add(Me.lblPitch3)
        '
        'ComboPitch1, ComboPitch2, ComboPitch3
        '
        AddHandler Me.ComboPitch1.VisibleChanged, AddressOf Me.ComboPitch_VisibleChanged
        AddHandler Me.ComboPitch2.VisibleChanged, AddressOf Me.ComboPitch_VisibleChanged
        AddHandler Me.ComboPitch3.VisibleChanged, AddressOf Me.ComboPitch_VisibleChanged
        '
        'dlgFasteners
        '
        Me.Controls.Add(Me.lblNorma)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ' Each Thread pitch label shows and hides with its pitch list, which the code shows or hides
    ' after the hole type (both start hidden, dlgFasteners.resx).
    Private Sub ComboPitch_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.lblPitch1.Visible = Me.ComboPitch1.Visible
        Me.lblPitch2.Visible = Me.ComboPitch2.Visible
        Me.lblPitch3.Visible = Me.ComboPitch3.Visible
    End Sub

    Friend WithEvents lblNorma As System.Windows.Forms.Label
    Friend WithEvents lblSettings As System.Windows.Forms.Label
    Friend WithEvents lblPNMode As System.Windows.Forms.Label
    Friend WithEvents lblPitch1 As System.Windows.Forms.Label
    Friend WithEvents lblPitch2 As System.Windows.Forms.Label
    Friend WithEvents lblPitch3 As System.Windows.Forms.Label
End Class
