''' <summary>
''' The report of an update from Excel: the messages of every element that could not be updated,
''' one a line.
''' </summary>
Public Class dlgMessages

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

End Class
