Partial Class dlgAssembly
    Inherits System.Windows.Forms.Form

    ' The labels of the fields that have none in InitializeComponent (dlgAssembly.Designer.vb), made
    ' as the designer makes its controls, their text and place in dlgAssembly.resx. The form's Sub New
    ' (dlgAssembly.Constructor.vb) stays as it is: the labels are made when the form loads, before its Load
    ' handlers run, once.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblNorma Is Nothing Then InitializeLabels()
        MyBase.OnLoad(e)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeLabels()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgAssembly))
        Me.lblNorma = New System.Windows.Forms.Label()
        Me.lblSettings = New System.Windows.Forms.Label()
        Me.lblAssExpansion = New System.Windows.Forms.Label()
        Me.lblPNMode = New System.Windows.Forms.Label()
        Me.lblPNModeW1 = New System.Windows.Forms.Label()
        Me.lblPNModeW2 = New System.Windows.Forms.Label()
        Me.lblPNModeN = New System.Windows.Forms.Label()
        Me.lblPNModeW1A = New System.Windows.Forms.Label()
        Me.lblPNModeW2A = New System.Windows.Forms.Label()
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
        'lblAssExpansion
        '
        resources.ApplyResources(Me.lblAssExpansion, "lblAssExpansion")
        Me.lblAssExpansion.Name = "lblAssExpansion"
        '
        'lblPNMode
        '
        resources.ApplyResources(Me.lblPNMode, "lblPNMode")
        Me.lblPNMode.Name = "lblPNMode"
        '
        'lblPNModeW1
        '
        resources.ApplyResources(Me.lblPNModeW1, "lblPNModeW1")
        Me.lblPNModeW1.Name = "lblPNModeW1"
        '
        'lblPNModeW2
        '
        resources.ApplyResources(Me.lblPNModeW2, "lblPNModeW2")
        Me.lblPNModeW2.Name = "lblPNModeW2"
        '
        'lblPNModeN
        '
        resources.ApplyResources(Me.lblPNModeN, "lblPNModeN")
        Me.lblPNModeN.Name = "lblPNModeN"
        '
        'lblPNModeW1A
        '
        resources.ApplyResources(Me.lblPNModeW1A, "lblPNModeW1A")
        Me.lblPNModeW1A.Name = "lblPNModeW1A"
        '
        'lblPNModeW2A
        '
        resources.ApplyResources(Me.lblPNModeW2A, "lblPNModeW2A")
        Me.lblPNModeW2A.Name = "lblPNModeW2A"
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
        'TabPageBOMAss
        '
        Me.TabPageBOMAss.Controls.Add(Me.lblAssExpansion)
        '
        'TabPageBOM
        '
        Me.TabPageBOM.Controls.Add(Me.lblPNMode)
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblPNModeW1)
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.lblPNModeW2)
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lblPNModeN)
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.lblPNModeW1A)
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.lblPNModeW2A)
        '
        'GroupBoxHoles1
        '
        Me.GroupBoxHoles1.Controls.Add(Me.lblPitch2)
        Me.GroupBoxHoles1.Controls.Add(Me.lblPitch3)
        '
        'ComboPitch2, ComboPitch3
        '
        AddHandler Me.ComboPitch2.VisibleChanged, AddressOf Me.ComboPitch_VisibleChanged
        AddHandler Me.ComboPitch3.VisibleChanged, AddressOf Me.ComboPitch_VisibleChanged
        '
        'dlgAssembly
        '
        Me.Controls.Add(Me.lblNorma)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ' Each Thread pitch label shows and hides with its pitch list, which the code shows or hides
    ' after the hole type (both start hidden, dlgAssembly.resx).
    Private Sub ComboPitch_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.lblPitch2.Visible = Me.ComboPitch2.Visible
        Me.lblPitch3.Visible = Me.ComboPitch3.Visible
    End Sub

    Friend WithEvents lblNorma As System.Windows.Forms.Label
    Friend WithEvents lblSettings As System.Windows.Forms.Label
    Friend WithEvents lblAssExpansion As System.Windows.Forms.Label
    Friend WithEvents lblPNMode As System.Windows.Forms.Label
    Friend WithEvents lblPNModeW1 As System.Windows.Forms.Label
    Friend WithEvents lblPNModeW2 As System.Windows.Forms.Label
    Friend WithEvents lblPNModeN As System.Windows.Forms.Label
    Friend WithEvents lblPNModeW1A As System.Windows.Forms.Label
    Friend WithEvents lblPNModeW2A As System.Windows.Forms.Label
    Friend WithEvents lblPitch2 As System.Windows.Forms.Label
    Friend WithEvents lblPitch3 As System.Windows.Forms.Label
End Class
