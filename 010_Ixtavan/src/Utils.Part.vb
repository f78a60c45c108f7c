''' <summary>What makes the shared Utils (also linked by 026) the retaining rings': their registry key, data folder, INI file and tag.</summary>
Partial Module Utils

    Friend Const PartKey As String = "Seeger"
    Friend Const PartFolder As String = PartKey

    Public Function isAnIronPROSeeger(ByVal objShape As Object) As Boolean
        Return IsPartShape(objShape)
    End Function

End Module
