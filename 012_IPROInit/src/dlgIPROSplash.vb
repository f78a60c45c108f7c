''' <summary>
''' Declares a public class whose only member handles its base type's Load event and runs nothing.
''' </summary>
Public Class dlgIPROSplash

    
    ''' <summary>
    ''' Because the body is empty, loading does exactly what the base type does by default.
    ''' </summary>
    Private Sub dlgIPROSplash_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
