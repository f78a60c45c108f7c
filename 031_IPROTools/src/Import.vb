Imports interop
Imports IPROTools

Namespace IPROImport

    ''' <summary>Imports a model file of another format into the active scene.</summary>
    Public Class IPROImport

        ''' <summary>
        ''' Does nothing unless a scene document is active, since GetActiveScene gives Nothing for a
        ''' drawing or when no document is open.
        ''' </summary>
        Public Sub StartImportManager(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim cScene As ICApiIronCAD.IZSceneDoc = GetActiveScene(cApp)
            If cScene Is Nothing Then Exit Sub
            ' The filter lists the model types first, so they are offered by default, and all
            ' files second.
            Dim strFile As String = IPROExplorer.IPROExplorer.AskFile("Import", "Model to import:", False, "", _
                "Models (*.sat;*.x_t;*.stp;*.step;*.igs;*.iges;*.stl)|*.sat;*.x_t;*.stp;*.step;*.igs;*.iges;*.stl|All files (*.*)|*.*")
            ' An empty path from AskFile skips the import.
            If strFile <> "" Then cScene.ImportModel(strFile, False)
        End Sub

    End Class

End Namespace
