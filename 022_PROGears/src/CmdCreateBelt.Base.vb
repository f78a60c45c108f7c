''' <summary>The toolbar command base of the belt button: a named command the toolbar calls.</summary>
Partial Public Class CmdCreateBelt
    Inherits ToolbarCommand
End Class

''' <summary>A toolbar command known by its name; Call runs it.</summary>
Public MustInherit Class ToolbarCommand
    Public ReadOnly Name As String

    Protected Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Public Overridable Sub [Call]()
    End Sub
End Class
