<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgNewRevision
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
        Me.lblRevision = New System.Windows.Forms.Label()
        Me.txtRevision = New System.Windows.Forms.TextBox()
        Me.lblValidity = New System.Windows.Forms.Label()
        Me.DateValidity = New System.Windows.Forms.DateTimePicker()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.lblDescr = New System.Windows.Forms.Label()
        Me.txtDescr = New System.Windows.Forms.TextBox()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.txtNote = New System.Windows.Forms.TextBox()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblRevision.AutoSize = True
        Me.lblRevision.Location = New System.Drawing.Point(12, 15)
        Me.lblRevision.Text = "Revision"
        Me.txtRevision.Location = New System.Drawing.Point(100, 12)
        Me.txtRevision.ReadOnly = True
        Me.txtRevision.Size = New System.Drawing.Size(80, 20)
        Me.lblValidity.AutoSize = True
        Me.lblValidity.Location = New System.Drawing.Point(12, 41)
        Me.lblValidity.Text = "Valid from"
        Me.DateValidity.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateValidity.Location = New System.Drawing.Point(100, 38)
        Me.DateValidity.Size = New System.Drawing.Size(120, 20)
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(12, 67)
        Me.lblUser.Text = "User"
        Me.txtUser.Location = New System.Drawing.Point(100, 64)
        Me.txtUser.Size = New System.Drawing.Size(160, 20)
        Me.lblDescr.AutoSize = True
        Me.lblDescr.Location = New System.Drawing.Point(12, 93)
        Me.lblDescr.Text = "Description"
        Me.txtDescr.Location = New System.Drawing.Point(100, 90)
        Me.txtDescr.Size = New System.Drawing.Size(260, 20)
        Me.lblNote.AutoSize = True
        Me.lblNote.Location = New System.Drawing.Point(12, 119)
        Me.lblNote.Text = "Note"
        Me.txtNote.Location = New System.Drawing.Point(100, 116)
        Me.txtNote.Multiline = True
        Me.txtNote.Size = New System.Drawing.Size(260, 60)
        Me.PicPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicPreview.Location = New System.Drawing.Point(370, 12)
        Me.PicPreview.Size = New System.Drawing.Size(164, 164)
        Me.PicPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(378, 190)
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(459, 190)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(546, 225)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRevision, Me.txtRevision, Me.lblValidity, Me.DateValidity, Me.lblUser, Me.txtUser,
            Me.lblDescr, Me.txtDescr, Me.lblNote, Me.txtNote, Me.PicPreview, Me.btnOk, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Revision"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblRevision As System.Windows.Forms.Label
    Friend WithEvents txtRevision As System.Windows.Forms.TextBox
    Friend WithEvents lblValidity As System.Windows.Forms.Label
    Friend WithEvents DateValidity As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents lblDescr As System.Windows.Forms.Label
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents txtNote As System.Windows.Forms.TextBox
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
