''' <summary>What makes 010's Utils (linked) the O-rings': their registry key, data folder, INI file and tag.</summary>
Partial Module Utils

    Friend Const PartKey As String = "ORings"
    Friend Const PartFolder As String = PartKey

    Public Function isAnIronPROOring(ByVal objShape As Object) As Boolean
        Return IsPartShape(objShape)
    End Function

End Module
