<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgParams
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgParams))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSetParams = New System.Windows.Forms.Button
        Me.GridParams = New System.Windows.Forms.DataGridView
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.btnGetParams = New System.Windows.Forms.Button
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = Global.LorraRia.My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSetParams
        '
        resources.ApplyResources(Me.btnSetParams, "btnSetParams")
        Me.btnSetParams.FlatAppearance.BorderSize = 0
        Me.btnSetParams.Image = Global.LorraRia.My.Resources.Resources.layer_export
        Me.btnSetParams.Name = "btnSetParams"
        Me.btnSetParams.TabStop = False
        Me.btnSetParams.UseVisualStyleBackColor = True
        '
        'GridParams
        '
        resources.ApplyResources(Me.GridParams, "GridParams")
        Me.GridParams.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridParams.Name = "GridParams"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'btnGetParams
        '
        Me.btnGetParams.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnGetParams, "btnGetParams")
        Me.btnGetParams.Image = Global.LorraRia.My.Resources.Resources.layer_import
        Me.btnGetParams.Name = "btnGetParams"
        Me.btnGetParams.TabStop = False
        Me.btnGetParams.UseVisualStyleBackColor = True
        '
        'dlgParams
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnGetParams)
        Me.Controls.Add(Me.GridParams)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSetParams)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgParams"
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSetParams As System.Windows.Forms.Button
    Friend WithEvents GridParams As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnGetParams As System.Windows.Forms.Button
End Class
