' Tells the user that without a licence the resize changes the graphics only (Bolt/Screw PreUpdate).
Public Class dlgToolInBasicMode
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblInfo As New Label
    Friend WithEvents btnOK As New Button

    Public Sub New()
        Me.Text = "Fasteners"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(300, 90)
        lblInfo.SetBounds(12, 12, 276, 40)
        lblInfo.Text = "The tool runs in basic mode: only the graphics were changed."
        btnOK.SetBounds(200, 56, 88, 26)
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        Me.AcceptButton = btnOK
        Me.Controls.AddRange(New Control() {lblInfo, btnOK})
    End Sub
End Class
