Imports IronCADCOMInterop
Imports interop.ICApiIronCAD

''' <summary>The helpers 014 calls that the linked UTILS (017's and 003's) does not hold.</summary>
Partial Module UTILS

    Public Function XFormTShapeToIZElement(ByVal cIZDoc As IZDoc, ByVal objTShape As Object) As IZElement
        Try
            Return CType(cIZDoc, IZSceneDocUtility).GetElementById(objTShape.tsid)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>The user's library of parts to insert: the suite's library folder.</summary>
    Public Function GetUserLibraryFolder() As String
        Return GetLibraryFolder()
    End Function

End Module
