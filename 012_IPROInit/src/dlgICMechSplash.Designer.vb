<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgICMechSplash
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgICMechSplash))
        Me.lblVersionInstalled = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UltraProgressBar = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.SuspendLayout()
        '
        'lblVersionInstalled
        '
        Me.lblVersionInstalled.BackColor = System.Drawing.Color.Transparent
        Me.lblVersionInstalled.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblVersionInstalled.ForeColor = System.Drawing.Color.Navy
        Me.lblVersionInstalled.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVersionInstalled.Location = New System.Drawing.Point(33, 298)
        Me.lblVersionInstalled.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVersionInstalled.Name = "lblVersionInstalled"
        Me.lblVersionInstalled.Size = New System.Drawing.Size(152, 18)
        Me.lblVersionInstalled.TabIndex = 34
        Me.lblVersionInstalled.Text = "15.01.01"
        Me.lblVersionInstalled.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.25!)
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(32, 274)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(208, 24)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Installed Version :"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 6.75!)
        Me.Label2.ForeColor = System.Drawing.Color.DarkCyan
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(243, 227)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(344, 44)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'UltraProgressBar
        '
        Me.UltraProgressBar.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.UltraProgressBar.Location = New System.Drawing.Point(245, 274)
        Me.UltraProgressBar.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraProgressBar.Name = "UltraProgressBar"
        Me.UltraProgressBar.Size = New System.Drawing.Size(342, 22)
        Me.UltraProgressBar.TabIndex = 35
        Me.UltraProgressBar.Text = "[Percent]"
        Me.UltraProgressBar.TextVisible = False
        '
        'dlgICMechSplash
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.Splash_ICMech_2018
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(600, 333)
        Me.ControlBox = False
        Me.Controls.Add(Me.UltraProgressBar)
        Me.Controls.Add(Me.lblVersionInstalled)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "dlgICMechSplash"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Gray
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblVersionInstalled As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UltraProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
End Class
