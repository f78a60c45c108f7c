''' <summary>
''' The progress of a drill run, shown modeless while IPRODrill works; its button stops the run,
''' and closes the dialog once the run is over.
''' </summary>
Public Class dlgDrillStatus

    Public Property IPRODrill As IPRODrill

    ''' <summary>The drill containers found, as IPRODrill writes them into lblDrillingElms.</summary>
    Public ReadOnly Property NumberOfDrillingElements As Integer
        Get
            Return CInt(Val(lblDrillingElms.Text))
        End Get
    End Property

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If IPRODrill IsNot Nothing AndAlso IPRODrill.PRODrillIsWorking Then
            IPRODrill.StopElaboration = True
        Else
            Close()
        End If
    End Sub

End Class
