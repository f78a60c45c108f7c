Imports System.IO
Imports interop
Imports IPROTools

Namespace IPROExtLinkMgr

    ''' <summary>
    ''' External links of a scene: lists them (a changed file replaces the element), packs the
    ''' scene with its linked files into one folder, and replaces an element by another file.
    ''' </summary>
    Public Class ExtLinkMgr

        Public Sub StartExternalLinkMgr(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim cLinked As New List(Of ICApiIronCAD.IZElement)
            Dim cFiles As New List(Of String)
            For Each cElement As ICApiIronCAD.IZElement In GetSceneParts(GetActiveScene(cApp))
                Dim strFile As String = GetLinkedFile(cElement)
                If strFile <> "" Then cLinked.Add(cElement) : cFiles.Add(strFile)
            Next
            If cLinked.Count = 0 Then
                MessageBox.Show("The active scene has no external links.", "External Links", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Using dlg As New dlgToolTable("External Links", New String() {"Element", "Linked file"}, False)
                dlg.grid.Columns(0).ReadOnly = True
                For i As Integer = 0 To cLinked.Count - 1
                    dlg.grid.Rows.Add(cLinked(i).Name, cFiles(i))
                Next
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim cRows As List(Of String()) = dlg.Rows
                For i As Integer = 0 To cLinked.Count - 1
                    If cRows(i)(1) <> "" AndAlso cRows(i)(1) <> cFiles(i) Then ReplaceElement(cLinked(i), cRows(i)(1))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Copies the active scene and every file it links into the folder the user picks.
        ''' </summary>
        Public Sub SaveFileToPackage(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim cScene As ICApiIronCAD.IZSceneDoc = GetActiveScene(cApp)
            If cScene Is Nothing Then Exit Sub
            Dim strFolder As String
            Using dlg As New dlgToolFile("Save with Links", "Folder of the package:")
                dlg.ForFolder = True
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                strFolder = dlg.txtPath.Text.Trim
            End Using
            PackScene(cScene, strFolder)
        End Sub

        Friend Shared Sub PackScene(ByVal cScene As ICApiIronCAD.IZSceneDoc, ByVal strFolder As String)
            Directory.CreateDirectory(strFolder)
            Dim aLinks As Object = cScene.GetDirectLinksInfo
            If aLinks IsNot Nothing Then
                For Each objLink As Object In aLinks
                    Dim strLink As String = CStr(objLink)
                    If File.Exists(strLink) Then File.Copy(strLink, Path.Combine(strFolder, Path.GetFileName(strLink)), True)
                Next
            End If
            ' A scene with a file is saved in place and copied; a new one is saved into the package.
            Dim cDoc As ICApiIronCAD.IZDoc = CType(cScene, ICApiIronCAD.IZDoc)
            If File.Exists(cDoc.Name) Then
                cDoc.Save()
                File.Copy(cDoc.Name, Path.Combine(strFolder, Path.GetFileName(cDoc.Name)), True)
            Else
                cDoc.SaveAs(Path.Combine(strFolder, Path.GetFileNameWithoutExtension(cDoc.Name) & ".ics"))
            End If
        End Sub

        ''' <summary>Asks for a file and puts it in the element's place.</summary>
        Public Sub ReplaceSelectedElementCMD(ByVal cElement As ICApiIronCAD.IZElement)
            Dim strFile As String = IPROExplorer.IPROExplorer.AskFile("Replace", "Replace """ & cElement.Name & """ with:", False)
            If strFile <> "" Then ReplaceElement(cElement, strFile)
        End Sub

        ''' <summary>
        ''' Inserts the file under the element's parent, at the element's position (linked when the
        ''' element was), and removes the element. Returns the new element.
        ''' </summary>
        Friend Shared Function ReplaceElement(ByVal cElement As ICApiIronCAD.IZElement, ByVal strFile As String) As ICApiIronCAD.IZElement
            If Not File.Exists(strFile) Then Throw New FileNotFoundException("File not found.", strFile)
            Dim cTransform As ICApiIronCAD.IZMathMatrix = CType(cElement, ICApiIronCAD.IZSceneElement).GetTransformToParent
            Dim cParent As ICApiIronCAD.IZElement = cElement.GetParent
            Dim cNew As ICApiIronCAD.IZElement
            Dim bLinked As Boolean = GetLinkedFile(cElement) <> ""
            If cParent IsNot Nothing AndAlso cParent.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                cNew = CType(cParent, ICApiIronCAD.IZAssembly).AddChildFromExternalFile(strFile, bLinked)
            Else
                cNew = cElement.OwningDoc.ImportModel(strFile, bLinked)
            End If
            CType(cNew, ICApiIronCAD.IZSceneElement).SetTransformToParent(cTransform)
            cElement.Remove()
            Return cNew
        End Function

        ''' <summary>The file an element links to, or "".</summary>
        Friend Shared Function GetLinkedFile(ByVal cElement As ICApiIronCAD.IZElement) As String
            Dim bIsLinked As Boolean = False
            Dim strFile As String
            If cElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                strFile = CType(cElement, ICApiIronCAD.IZAssembly).GetExternallyLinkedInfo(bIsLinked)
            Else
                strFile = CType(cElement, ICApiIronCAD.IZPart).GetExternallyLinkedInfo(bIsLinked)
            End If
            If bIsLinked AndAlso strFile IsNot Nothing Then Return strFile
            Return ""
        End Function

    End Class

End Namespace
