Imports System.IO
Imports interop
Imports IPROTools

Namespace PROActive

    ''' <summary>
    ''' Creates the drawing of the active scene: a new drawing document saved beside the scene
    ''' under the scene's name with the .icd extension, its title block filled.
    ''' </summary>
    Public Class TMCCreate2D

        Public Sub StartCreate2D(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim cScene As ICApiIronCAD.IZSceneDoc = GetActiveScene(cApp)
            If cScene Is Nothing Then Exit Sub
            Dim strScene As String = CType(cScene, ICApiIronCAD.IZDoc).Name
            If Not File.Exists(strScene) Then
                MessageBox.Show("Save the scene before creating its drawing.", "Create 2D", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim cDrawing As ICApiIronCAD.IZDoc = CType(cApp.OpenNewDoc(ICApiIronCAD.eZDocType.Z_DRAWING, False, True, ""), ICApiIronCAD.IZDoc)
            cDrawing.SaveAs(Path.ChangeExtension(strScene, ".icd"))
            Dim cTitleBlock As New IPROTitleBlock.TitleBlockEditor
            cTitleBlock.FillPropertyFields(cApp, cDrawing)
            cDrawing.Save()
        End Sub

    End Class

End Namespace
