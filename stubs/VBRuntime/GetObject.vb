' Stands in for Microsoft.VisualBasic's GetObject(, class) under Mono. Mono's GetObject refuses a
' missing path (error 429) before it looks for the class, while GetObject("", class) finds the class
' by its ProgId as CreateObject does; the IronCAD stand-in's "IronCAD.Application" answers for the
' host running in the process. A part that calls GetObject(, class) links this file
' (<Compile Include=... Link=...>): as a member of the part's own namespace it is found before the
' imported runtime function.
Friend Module MonoGetObject

    Friend Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        Return Microsoft.VisualBasic.Interaction.GetObject(If(PathName, ""), [Class])
    End Function

End Module
