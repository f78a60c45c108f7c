' Tells the user the length the bolt or screw took from the table after a resize (Bolt/Screw PreUpdate).
Public Class dlgInfoLen
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblInfo As New Label
    Friend WithEvents lblLenValue As New Label
    Friend WithEvents btnOK As New Button

    Public Sub New()
        Me.Text = "Fasteners"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(300, 110)
        lblInfo.SetBounds(12, 12, 276, 20)
        lblInfo.Text = "The length was set to the nearest length of the table:"
        lblLenValue.SetBounds(12, 36, 276, 20)
        btnOK.SetBounds(200, 72, 88, 26)
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        Me.AcceptButton = btnOK
        Me.Controls.AddRange(New Control() {lblInfo, lblLenValue, btnOK})
    End Sub
End Class
