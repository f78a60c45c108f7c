<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgIPROSplash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgIPROSplash))
        Me.UltraProgressBar = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.lblInit = New System.Windows.Forms.Label()
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblVersionInstalled = New System.Windows.Forms.Label()
        Me.lblLicType = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'UltraProgressBar
        '
        resources.ApplyResources(Me.UltraProgressBar, "UltraProgressBar")
        Me.UltraProgressBar.Name = "UltraProgressBar"
        Me.UltraProgressBar.TextVisible = False
        '
        'lblInit
        '
        resources.ApplyResources(Me.lblInit, "lblInit")
        Me.lblInit.BackColor = System.Drawing.Color.Transparent
        Me.lblInit.Name = "lblInit"
        '
        'lblProductName
        '
        Me.lblProductName.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblProductName, "lblProductName")
        Me.lblProductName.ForeColor = System.Drawing.Color.Navy
        Me.lblProductName.Name = "lblProductName"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.LightCyan
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Name = "Label4"
        '
        'lblVersionInstalled
        '
        Me.lblVersionInstalled.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblVersionInstalled, "lblVersionInstalled")
        Me.lblVersionInstalled.ForeColor = System.Drawing.Color.Navy
        Me.lblVersionInstalled.Name = "lblVersionInstalled"
        '
        'lblLicType
        '
        resources.ApplyResources(Me.lblLicType, "lblLicType")
        Me.lblLicType.BackColor = System.Drawing.Color.Transparent
        Me.lblLicType.ForeColor = System.Drawing.Color.Navy
        Me.lblLicType.Name = "lblLicType"
        '
        'dlgIPROSplash
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.SplashIPRO2018
        Me.ControlBox = False
        Me.Controls.Add(Me.lblLicType)
        Me.Controls.Add(Me.lblProductName)
        Me.Controls.Add(Me.lblVersionInstalled)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblInit)
        Me.Controls.Add(Me.UltraProgressBar)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "dlgIPROSplash"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Gray
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UltraProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents lblInit As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblVersionInstalled As System.Windows.Forms.Label
    Friend WithEvents lblLicType As System.Windows.Forms.Label
End Class
