<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgShapeAlongWire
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgShapeAlongWire))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.ToggleDistribution = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNumber = New System.Windows.Forms.TextBox()
        Me.txtDistance = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToggleTangent = New System.Windows.Forms.CheckBox()
        Me.ToggleLinkElms = New System.Windows.Forms.CheckBox()
        Me.ToggleAssembly = New System.Windows.Forms.CheckBox()
        Me.btnRotateX = New System.Windows.Forms.Button()
        Me.btnRotateZ = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'ToggleDistribution
        '
        resources.ApplyResources(Me.ToggleDistribution, "ToggleDistribution")
        Me.ToggleDistribution.Checked = True
        Me.ToggleDistribution.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleDistribution.Name = "ToggleDistribution"
        Me.ToggleDistribution.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtNumber
        '
        resources.ApplyResources(Me.txtNumber, "txtNumber")
        Me.txtNumber.Name = "txtNumber"
        '
        'txtDistance
        '
        resources.ApplyResources(Me.txtDistance, "txtDistance")
        Me.txtDistance.Name = "txtDistance"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ToggleTangent
        '
        resources.ApplyResources(Me.ToggleTangent, "ToggleTangent")
        Me.ToggleTangent.Name = "ToggleTangent"
        Me.ToggleTangent.UseVisualStyleBackColor = True
        '
        'ToggleLinkElms
        '
        resources.ApplyResources(Me.ToggleLinkElms, "ToggleLinkElms")
        Me.ToggleLinkElms.Name = "ToggleLinkElms"
        Me.ToggleLinkElms.UseVisualStyleBackColor = True
        '
        'ToggleAssembly
        '
        resources.ApplyResources(Me.ToggleAssembly, "ToggleAssembly")
        Me.ToggleAssembly.Name = "ToggleAssembly"
        Me.ToggleAssembly.UseVisualStyleBackColor = True
        '
        'btnRotateX
        '
        resources.ApplyResources(Me.btnRotateX, "btnRotateX")
        Me.btnRotateX.Image = My.Resources.Resources.rotationX
        Me.btnRotateX.Name = "btnRotateX"
        Me.btnRotateX.UseVisualStyleBackColor = True
        '
        'btnRotateZ
        '
        resources.ApplyResources(Me.btnRotateZ, "btnRotateZ")
        Me.btnRotateZ.Image = My.Resources.Resources.rotationZ
        Me.btnRotateZ.Name = "btnRotateZ"
        Me.btnRotateZ.UseVisualStyleBackColor = True
        '
        'dlgShapeAlongWire
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnRotateZ)
        Me.Controls.Add(Me.btnRotateX)
        Me.Controls.Add(Me.ToggleAssembly)
        Me.Controls.Add(Me.ToggleLinkElms)
        Me.Controls.Add(Me.ToggleTangent)
        Me.Controls.Add(Me.txtDistance)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtNumber)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToggleDistribution)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgShapeAlongWire"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents ToggleDistribution As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToggleTangent As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleLinkElms As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleAssembly As System.Windows.Forms.CheckBox
    Friend WithEvents btnRotateX As System.Windows.Forms.Button
    Friend WithEvents btnRotateZ As System.Windows.Forms.Button
End Class
