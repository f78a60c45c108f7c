<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgReserveNumbers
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgReserveNumbers))
        Me.btnOk = New System.Windows.Forms.Button()
        Me.txtFileNumber = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboSerial = New System.Windows.Forms.ComboBox()
        Me.ComboProject = New System.Windows.Forms.ComboBox()
        Me.txtNumberNext = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumQuantity = New System.Windows.Forms.NumericUpDown()
        CType(Me.NumQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'txtFileNumber
        '
        resources.ApplyResources(Me.txtFileNumber, "txtFileNumber")
        Me.txtFileNumber.Name = "txtFileNumber"
        Me.txtFileNumber.ReadOnly = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ComboSerial
        '
        resources.ApplyResources(Me.ComboSerial, "ComboSerial")
        Me.ComboSerial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSerial.DropDownWidth = 150
        Me.ComboSerial.FormattingEnabled = True
        Me.ComboSerial.Name = "ComboSerial"
        '
        'ComboProject
        '
        resources.ApplyResources(Me.ComboProject, "ComboProject")
        Me.ComboProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboProject.DropDownWidth = 150
        Me.ComboProject.FormattingEnabled = True
        Me.ComboProject.Name = "ComboProject"
        '
        'txtNumberNext
        '
        resources.ApplyResources(Me.txtNumberNext, "txtNumberNext")
        Me.txtNumberNext.Name = "txtNumberNext"
        Me.txtNumberNext.ReadOnly = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'NumQuantity
        '
        resources.ApplyResources(Me.NumQuantity, "NumQuantity")
        Me.NumQuantity.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumQuantity.Name = "NumQuantity"
        '
        'dlgReserveNumbers
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NumQuantity)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtNumberNext)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtFileNumber)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboSerial)
        Me.Controls.Add(Me.ComboProject)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgReserveNumbers"
        CType(Me.NumQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents txtFileNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboSerial As System.Windows.Forms.ComboBox
    Friend WithEvents ComboProject As System.Windows.Forms.ComboBox
    Friend WithEvents txtNumberNext As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumQuantity As System.Windows.Forms.NumericUpDown
End Class
