<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSetPartNumber
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetPartNumber))
        Me.btnSetNumbering = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboSerial = New System.Windows.Forms.ComboBox()
        Me.ComboProject = New System.Windows.Forms.ComboBox()
        Me.txtFileNumber = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnReserveNumbers = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSetNewValue = New System.Windows.Forms.Button()
        Me.btnSetCategory = New System.Windows.Forms.Button()
        Me.lblcategory = New System.Windows.Forms.Label()
        Me.ComboCategory = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'btnSetNumbering
        '
        resources.ApplyResources(Me.btnSetNumbering, "btnSetNumbering")
        Me.btnSetNumbering.FlatAppearance.BorderSize = 0
        Me.btnSetNumbering.Image = My.Resources.Resources.NumConfig
        Me.btnSetNumbering.Name = "btnSetNumbering"
        Me.ToolTip.SetToolTip(Me.btnSetNumbering, resources.GetString("btnSetNumbering.ToolTip"))
        Me.btnSetNumbering.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'ComboSerial
        '
        resources.ApplyResources(Me.ComboSerial, "ComboSerial")
        Me.ComboSerial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSerial.DropDownWidth = 150
        Me.ComboSerial.FormattingEnabled = True
        Me.ComboSerial.Name = "ComboSerial"
        Me.ToolTip.SetToolTip(Me.ComboSerial, resources.GetString("ComboSerial.ToolTip"))
        '
        'ComboProject
        '
        resources.ApplyResources(Me.ComboProject, "ComboProject")
        Me.ComboProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboProject.DropDownWidth = 150
        Me.ComboProject.FormattingEnabled = True
        Me.ComboProject.Name = "ComboProject"
        Me.ToolTip.SetToolTip(Me.ComboProject, resources.GetString("ComboProject.ToolTip"))
        '
        'txtFileNumber
        '
        resources.ApplyResources(Me.txtFileNumber, "txtFileNumber")
        Me.txtFileNumber.Name = "txtFileNumber"
        Me.txtFileNumber.ReadOnly = True
        Me.ToolTip.SetToolTip(Me.txtFileNumber, resources.GetString("txtFileNumber.ToolTip"))
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.ToolTip.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnReserveNumbers
        '
        resources.ApplyResources(Me.btnReserveNumbers, "btnReserveNumbers")
        Me.btnReserveNumbers.FlatAppearance.BorderSize = 0
        Me.btnReserveNumbers.Image = My.Resources.Resources.NumReserve
        Me.btnReserveNumbers.Name = "btnReserveNumbers"
        Me.ToolTip.SetToolTip(Me.btnReserveNumbers, resources.GetString("btnReserveNumbers.ToolTip"))
        Me.btnReserveNumbers.UseVisualStyleBackColor = True
        '
        'btnSetNewValue
        '
        resources.ApplyResources(Me.btnSetNewValue, "btnSetNewValue")
        Me.btnSetNewValue.FlatAppearance.BorderSize = 0
        Me.btnSetNewValue.Image = My.Resources.Resources.NumSet
        Me.btnSetNewValue.Name = "btnSetNewValue"
        Me.ToolTip.SetToolTip(Me.btnSetNewValue, resources.GetString("btnSetNewValue.ToolTip"))
        Me.btnSetNewValue.UseVisualStyleBackColor = True
        '
        'btnSetCategory
        '
        resources.ApplyResources(Me.btnSetCategory, "btnSetCategory")
        Me.btnSetCategory.FlatAppearance.BorderSize = 0
        Me.btnSetCategory.Image = My.Resources.Resources.Catagory24
        Me.btnSetCategory.Name = "btnSetCategory"
        Me.ToolTip.SetToolTip(Me.btnSetCategory, resources.GetString("btnSetCategory.ToolTip"))
        Me.btnSetCategory.UseVisualStyleBackColor = True
        '
        'lblcategory
        '
        resources.ApplyResources(Me.lblcategory, "lblcategory")
        Me.lblcategory.Name = "lblcategory"
        Me.ToolTip.SetToolTip(Me.lblcategory, resources.GetString("lblcategory.ToolTip"))
        '
        'ComboCategory
        '
        resources.ApplyResources(Me.ComboCategory, "ComboCategory")
        Me.ComboCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCategory.DropDownWidth = 150
        Me.ComboCategory.FormattingEnabled = True
        Me.ComboCategory.Name = "ComboCategory"
        Me.ToolTip.SetToolTip(Me.ComboCategory, resources.GetString("ComboCategory.ToolTip"))
        '
        'dlgSetPartNumber
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblcategory)
        Me.Controls.Add(Me.ComboCategory)
        Me.Controls.Add(Me.btnSetCategory)
        Me.Controls.Add(Me.btnSetNewValue)
        Me.Controls.Add(Me.btnReserveNumbers)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtFileNumber)
        Me.Controls.Add(Me.btnSetNumbering)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboSerial)
        Me.Controls.Add(Me.ComboProject)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSetPartNumber"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSetNumbering As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboSerial As System.Windows.Forms.ComboBox
    Friend WithEvents ComboProject As System.Windows.Forms.ComboBox
    Friend WithEvents txtFileNumber As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnReserveNumbers As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnSetNewValue As System.Windows.Forms.Button
    Friend WithEvents btnSetCategory As System.Windows.Forms.Button
    Friend WithEvents lblcategory As System.Windows.Forms.Label
    Friend WithEvents ComboCategory As System.Windows.Forms.ComboBox
End Class
