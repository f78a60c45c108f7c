' Progress of the hole update over the selected fasteners (Placement.OnDragDropCreateFastenerHoles);
' Stop sets StoppedByUser, which the loop reads after each fastener.
Public Class dlgUpdateHoleProgress
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblInfo As New Label
    Friend WithEvents lblCount As New Label
    ''' <summary>
    ''' The form itself gives the bar no range or value, and the two labels no text.
    ''' </summary>
    Friend WithEvents UltraProgressBar As New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents btnStop As New Button
    ''' <summary>
    ''' Starts False, and nothing in the form sets it back, so once Stop is clicked this instance
    ''' stays stopped.
    ''' </summary>
    Public StoppedByUser As Boolean

    Public Sub New()
        Me.Text = "Update holes"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(320, 120)
        lblInfo.SetBounds(12, 10, 296, 20)
        lblCount.SetBounds(12, 34, 296, 20)
        UltraProgressBar.SetBounds(12, 58, 296, 20)
        btnStop.SetBounds(220, 86, 88, 26)
        ' Stop has no DialogResult, so a click leaves the form open and only raises the flag.
        btnStop.Text = "Stop"
        Me.Controls.AddRange(New Control() {lblInfo, lblCount, UltraProgressBar, btnStop})
    End Sub

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        StoppedByUser = True
    End Sub
End Class
