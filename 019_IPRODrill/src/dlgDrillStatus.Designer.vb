<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgDrillStatus
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblDrillingCaption = New System.Windows.Forms.Label()
        Me.lblDrillingElms = New System.Windows.Forms.Label()
        Me.lblHolesCaption = New System.Windows.Forms.Label()
        Me.lblHoles = New System.Windows.Forms.Label()
        Me.lblAcisPart = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsLblStatus = New System.Windows.Forms.ToolStripLabel()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.SuspendLayout()
        Me.lblDrillingCaption.AutoSize = True
        Me.lblDrillingCaption.Location = New System.Drawing.Point(12, 12)
        Me.lblDrillingCaption.Text = "Drilling elements:"
        Me.lblDrillingElms.AutoSize = True
        Me.lblDrillingElms.Location = New System.Drawing.Point(150, 12)
        Me.lblDrillingElms.Text = "0"
        Me.lblHolesCaption.AutoSize = True
        Me.lblHolesCaption.Location = New System.Drawing.Point(12, 34)
        Me.lblHolesCaption.Text = "Holes:"
        Me.lblHoles.AutoSize = True
        Me.lblHoles.Location = New System.Drawing.Point(150, 34)
        Me.lblHoles.Text = "0"
        Me.lblAcisPart.AutoSize = True
        Me.lblAcisPart.Location = New System.Drawing.Point(12, 56)
        Me.lblAcisPart.Text = "ACIS part found"
        Me.lblAcisPart.Visible = False
        Me.ProgressBar.Location = New System.Drawing.Point(12, 80)
        Me.ProgressBar.Size = New System.Drawing.Size(300, 20)
        Me.btnCancel.Location = New System.Drawing.Point(237, 110)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Stop"
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLblStatus})
        Me.ClientSize = New System.Drawing.Size(324, 165)
        Me.Controls.Add(Me.lblDrillingCaption)
        Me.Controls.Add(Me.lblDrillingElms)
        Me.Controls.Add(Me.lblHolesCaption)
        Me.Controls.Add(Me.lblHoles)
        Me.Controls.Add(Me.lblAcisPart)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.StatusStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "IPRODrill"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblDrillingCaption As System.Windows.Forms.Label
    Friend WithEvents lblDrillingElms As System.Windows.Forms.Label
    Friend WithEvents lblHolesCaption As System.Windows.Forms.Label
    Friend WithEvents lblHoles As System.Windows.Forms.Label
    Friend WithEvents lblAcisPart As System.Windows.Forms.Label
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents tsLblStatus As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
