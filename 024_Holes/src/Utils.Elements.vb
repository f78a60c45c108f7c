' Maps a tree shape to its scene element by its TSID, and builds the Norme library database folder
' under GetNormeFolder.
Imports interop.ICApiIronCAD
Imports ICAOCommon
Imports IronCADCOMInterop

''' <summary>A tree shape as its element, and the library database folder; 021 links them.</summary>
Partial Module Utils
    '*************************************************************
    'Name : XFormTShapeToIZElement
    'Description : Find the ZElement of a specific shape
    '  Input : a shape
    'output : an IZElement object
    '*************************************************************
    Function XFormTShapeToIZElement(ByVal TreeShape As Object) As interop.ICApiIronCAD.IZElement

        XFormTShapeToIZElement = Nothing

        If Not TreeShape Is Nothing Then
            Dim objApp As Object
            Dim l_pID As Long

            l_pID = TreeShape.TSID
            ' A failing property read leaves objApp Nothing, so the second application object is
            ' tried, then the function returns Nothing.
            On Error Resume Next
            objApp = TreeShape.Application.ZIronCADApp
            If objApp Is Nothing Then
                objApp = TreeShape.Application.ZInovateApp
            End If
            If objApp Is Nothing Then
                Exit Function
            End If
            Dim l_pIApp As interop.ICApiIronCAD.IZBaseApp = objApp
            Dim l_pSceneDoc As interop.ICApiIronCAD.IZSceneDoc = l_pIApp.ActiveDoc
            Dim l_pSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility = l_pSceneDoc
            ' A TSID of zero or less is not looked up, and the result stays Nothing.
            If l_pID > 0 Then
                XFormTShapeToIZElement = l_pSceneDocUtility.GetElementById(l_pID)
            End If
        End If

    End Function

    Function GetLibraryDBFolder() As String
        Dim sz As String = GetNormeFolder()
        ' The separator is added only when missing, so a result with or without a trailing
        ' backslash gives the same folder.
        If sz.EndsWith("\") = False Then
            sz = sz & "\"
        End If
        GetLibraryDBFolder = sz & "Norme"
    End Function
End Module
