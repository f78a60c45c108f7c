''' <summary>Drives a modal dialog from a test: the action runs once the dialog of that type (and test) is up.</summary>
Friend Module Dialogs

    ''' <summary>
    ''' Polls every 50 ms with a Windows Forms timer, whose ticks run on the UI thread, so call this
    ''' before the code that shows the modal dialog; the dialog's own message loop keeps the ticks
    ''' coming until a matching form is visible.
    ''' </summary>
    Friend Sub WhenShown(Of T As Form)(act As Action(Of T), Optional which As Func(Of T, Boolean) = Nothing)
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If TypeOf f Is T AndAlso f.Visible AndAlso (which Is Nothing OrElse which(CType(f, T))) Then
                                        ' The timer is stopped and disposed before act runs, so a
                                        ' later tick cannot run the action a second time while act
                                        ' shows or closes forms.
                                        tm.Stop()
                                        tm.Dispose()
                                        act(CType(f, T))
                                        Return
                                    End If
                                Next
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>Closes each message box the action shows and gives back their texts.</summary>
    Friend Function Messages(ByVal act As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    ' Matches the message box by its type name, then reads its
                                    ' text from a private field by reflection, falling back to the
                                    ' window caption when that field is not there.
                                    If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                        Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                        texts.Add(If(fld Is Nothing, f.Text, CStr(fld.GetValue(f))))
                                        f.Close()
                                        ' Only one box is closed per tick; any box shown after it
                                        ' is handled by a later tick.
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try
            act()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Return texts
    End Function

End Module
