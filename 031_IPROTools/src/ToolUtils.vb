Imports Microsoft.Win32
Imports interop

Namespace IPROTools

    ''' <summary>Folders, selection and scene walking shared by the tools.</summary>
    Friend Module ToolUtils

        ''' <summary>
        ''' A folder value of the suite's HKCU key, ending with "\"; the fallback (under ApplDir)
        ''' when it is missing or empty.
        ''' </summary>
        Friend Function GetSuiteFolder(ByVal strValueName As String, ByVal strFallback As String) As String
            Dim strFolder As String = ""
            Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT")
            If regKey IsNot Nothing Then strFolder = CStr(regKey.GetValue(strValueName, ""))
            If strFolder = "" Then strFolder = GetAppFolder() & strFallback
            If Not strFolder.EndsWith("\") Then strFolder &= "\"
            Return strFolder
        End Function

        ''' <summary>ApplDir, ending with "\"; C:\IronPROXT\ when missing.</summary>
        Friend Function GetAppFolder() As String
            Dim strFolder As String = ""
            Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT")
            If regKey IsNot Nothing Then strFolder = CStr(regKey.GetValue("ApplDir", ""))
            If strFolder = "" Then strFolder = "C:\IronPROXT\"
            If Not strFolder.EndsWith("\") Then strFolder &= "\"
            Return strFolder
        End Function

        ''' <summary>The active scene document, or Nothing (no document, or a drawing).</summary>
        Friend Function GetActiveScene(ByVal cApp As ICApiIronCAD.IZBaseApp) As ICApiIronCAD.IZSceneDoc
            If cApp Is Nothing Then Return Nothing
            Dim cDoc As ICApiIronCAD.IZDoc = cApp.ActiveDoc
            If cDoc Is Nothing OrElse cDoc.Type <> ICApiIronCAD.eZDocType.Z_SCENE Then Return Nothing
            Return CType(cDoc, ICApiIronCAD.IZSceneDoc)
        End Function

        ''' <summary>The elements of a selection array, in order.</summary>
        Friend Function ToList(ByVal zArray As ICApiIronCAD.IZArray) As List(Of ICApiIronCAD.IZElement)
            Dim cList As New List(Of ICApiIronCAD.IZElement)
            If zArray Is Nothing Then Return cList
            Dim lCount As Integer
            zArray.Count(lCount)
            For i As Integer = 0 To lCount - 1
                Dim obj As Object = Nothing
                zArray.Get(i, obj)
                If obj IsNot Nothing Then cList.Add(CType(obj, ICApiIronCAD.IZElement))
            Next
            Return cList
        End Function

        ''' <summary>The selected elements of the active scene.</summary>
        Friend Function GetSelection(ByVal cApp As ICApiIronCAD.IZBaseApp) As List(Of ICApiIronCAD.IZElement)
            Dim cScene As ICApiIronCAD.IZSceneDoc = GetActiveScene(cApp)
            If cScene Is Nothing Then Return New List(Of ICApiIronCAD.IZElement)
            Return ToList(cScene.SelectionMgr.GetSelectedElementsZArray)
        End Function

        Friend Function IsPartOrAssembly(ByVal cElement As ICApiIronCAD.IZElement) As Boolean
            Select Case cElement.Type
                Case ICApiIronCAD.eZElementType.Z_ELEMENT_PART, ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART, _
                     ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>
        ''' The parts and assemblies below an element (the element itself when it is one), depth
        ''' first; features and shapes inside parts are not entered.
        ''' </summary>
        Friend Sub CollectParts(ByVal cElement As ICApiIronCAD.IZElement, ByVal cList As List(Of ICApiIronCAD.IZElement))
            If cElement Is Nothing Then Exit Sub
            If IsPartOrAssembly(cElement) Then cList.Add(cElement)
            If cElement.Type <> ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then Exit Sub
            Dim cChild As ICApiIronCAD.IZElement = cElement.GetFirstChild
            Do While cChild IsNot Nothing
                CollectParts(cChild, cList)
                cChild = cElement.GetNextChild
            Loop
        End Sub

        ''' <summary>The parts and assemblies of a scene (below its top element), top down.</summary>
        Friend Function GetSceneParts(ByVal cScene As ICApiIronCAD.IZSceneDoc) As List(Of ICApiIronCAD.IZElement)
            Dim cList As New List(Of ICApiIronCAD.IZElement)
            If cScene Is Nothing Then Return cList
            CollectParts(cScene.GetTopElement, cList)
            If cList.Count > 0 Then cList.RemoveAt(0)
            Return cList
        End Function

        ''' <summary>
        ''' The attributes of a set in their order, whether ByIndex counts from 0 or from 1 (the
        ''' index out of range gives Nothing).
        ''' </summary>
        Friend Function Attributes(ByVal cSet As ICApiIronCAD.IZAttributeSet) As List(Of ICApiIronCAD.IZAttribute)
            Dim cList As New List(Of ICApiIronCAD.IZAttribute)
            For i As Integer = 0 To cSet.Count
                Dim cAtt As ICApiIronCAD.IZAttribute = cSet.ByIndex(i)
                If cAtt IsNot Nothing Then cList.Add(cAtt)
            Next
            Return cList
        End Function

    End Module

End Namespace
