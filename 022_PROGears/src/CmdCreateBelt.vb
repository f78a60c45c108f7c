' Runs the belt command by creating a BeltPulley and calling its BeltCommand. Any exception's
' message is shown in a message box, and a garbage collection is forced afterwards.
Imports infx = Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class CmdCreateBelt
    Public Sub New()
        MyBase.New("CmdCreateBelt")
    End Sub
    
    Public Overrides Sub [Call]()
        Try
            Dim MyBelt As New BeltPulley
            MyBelt.BeltCommand()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub
End Class
