Imports interop
Imports IPROTools

Namespace IPROExplorer

    ''' <summary>Opens, inserts and saves IronCAD documents picked by the user.</summary>
    Public Class IPROExplorer

        ''' <summary>
        ''' Filter pairs of description and patterns; AskFile uses it unless a caller passes its
        ''' own, as the attachment command does.
        ''' </summary>
        Friend Const ICFilter As String = "IronCAD files (*.ics;*.icd;*.exb)|*.ics;*.icd;*.exb|All files (*.*)|*.*"

        Public Sub StartIPROExplorerToOpen(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim strFile As String = AskFile("Open", "Document to open:", False)
            ' An empty path means the user cancelled, so nothing is opened.
            If strFile <> "" Then cApp.OpenFile(strFile, False)
        End Sub

        ''' <summary>The picked file goes into the active scene as a new element.</summary>
        Public Sub StartIPROExplorerToInsert(ByVal cApp As ICApiIronCAD.IZBaseApp)
            ' Without an active scene the user is not even asked for a file.
            Dim cScene As ICApiIronCAD.IZSceneDoc = GetActiveScene(cApp)
            If cScene Is Nothing Then Exit Sub
            Dim strFile As String = AskFile("Insert", "Document to insert into the scene:", False)
            If strFile <> "" Then cScene.ImportModel(strFile, False)
        End Sub

        Public Sub StartIPROExplorerToSave(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim cDoc As ICApiIronCAD.IZDoc = cApp.ActiveDoc
            If cDoc Is Nothing Then Exit Sub
            ' The document's current name fills the box, so OK alone saves under it.
            Dim strFile As String = AskFile("Save As", "Save the document as:", True, cDoc.Name)
            If strFile <> "" Then cDoc.SaveAs(strFile)
        End Sub

        ''' <summary>
        ''' Returns the trimmed path on OK and "" otherwise; OK with a blank box also gives "",
        ''' which every caller treats as cancel. bSave switches the dialog to saving.
        ''' </summary>
        Friend Shared Function AskFile(ByVal strTitle As String, ByVal strPrompt As String, ByVal bSave As Boolean, Optional ByVal strDefault As String = "", Optional ByVal strFilter As String = ICFilter) As String
            Using dlg As New dlgToolFile(strTitle, strPrompt)
                dlg.ForSave = bSave
                dlg.Filter = strFilter
                dlg.txtPath.Text = strDefault
                If dlg.ShowDialog() = DialogResult.OK Then Return dlg.txtPath.Text.Trim
            End Using
            Return ""
        End Function

    End Class

End Namespace
