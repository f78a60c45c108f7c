''' <summary>Drives a modal dialog from a test: the action runs once the dialog of that type (and test) is up.</summary>
Friend Module Dialogs

    Friend Sub WhenShown(Of T As Form)(act As Action(Of T), Optional which As Func(Of T, Boolean) = Nothing)
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If TypeOf f Is T AndAlso f.Visible AndAlso (which Is Nothing OrElse which(CType(f, T))) Then
                                        tm.Stop()
                                        tm.Dispose()
                                        act(CType(f, T))
                                        Return
                                    End If
                                Next
                            End Sub
        tm.Start()
    End Sub

End Module
