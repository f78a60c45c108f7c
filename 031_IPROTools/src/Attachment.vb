Imports System.IO
Imports interop
Imports IPROTools

Namespace IPROAttachment

    ''' <summary>
    ''' Files attached to an element: their paths are kept in the element's attribute set
    ''' IPRO_Attachments, one attribute each.
    ''' </summary>
    Public Class IPROAttachment

        ''' <summary>
        ''' Shared by the add, list and check methods: they find the attachments only under this set
        ''' name.
        ''' </summary>
        Friend Const SET_NAME As String = "IPRO_Attachments"

        ''' <summary>
        ''' The set is reused when it exists and made on first use.
        ''' </summary>
        Public Sub CmdAddAttachmentToElement(ByVal cElement As ICApiIronCAD.IZElement)
            Dim strFile As String = IPROExplorer.IPROExplorer.AskFile("Add Attachment", "File to attach to """ & cElement.Name & """:", False, "", "All files (*.*)|*.*")
            If strFile = "" Then Exit Sub
            Dim cSet As ICApiIronCAD.IZAttributeSet = cElement.AttributeMgr.GetAttributeSet(SET_NAME)
            If cSet Is Nothing Then cSet = cElement.AttributeMgr.CreateAttributeSet(SET_NAME)
            ' A path already attached is skipped (exact, case-sensitive match). The attribute name
            ' counts from the set's size: with two attachments the new one is Attachment_3.
            If Not GetAttachments(cElement).Contains(strFile) Then cSet.Add("Attachment_" & (cSet.Count + 1), strFile, False)
        End Sub

        ''' <summary>Lists the element's attachments; the one picked is opened with its program.</summary>
        Public Sub CmdOpenAttachmentDialog(ByVal cElement As ICApiIronCAD.IZElement)
            ' Without attachments no dialog appears.
            Dim cFiles As List(Of String) = GetAttachments(cElement)
            If cFiles.Count = 0 Then Exit Sub
            Using dlg As New dlgToolList("Attachments", "Attachments of """ & cElement.Name & """:")
                dlg.lstItems.Items.AddRange(cFiles.ToArray)
                ' The first file is preselected, so OK alone opens it.
                dlg.lstItems.SelectedIndex = 0
                If dlg.ShowDialog() = DialogResult.OK AndAlso dlg.lstItems.SelectedIndex >= 0 Then
                    ' The list items were added in cFiles order, so the selected index maps
                    ' straight back to the path.
                    Dim strFile As String = cFiles(dlg.lstItems.SelectedIndex)
                    ' A file deleted since it was attached only gets a warning; its path stays in
                    ' the attribute set.
                    If File.Exists(strFile) Then
                        Try
                            Process.Start(New ProcessStartInfo(strFile) With {.UseShellExecute = True})
                        Catch ex As System.ComponentModel.Win32Exception
                            ' Mono's shell open starts programs only: a data file goes to the desktop's opener.
                            Try
                                ' The path is quoted so one with spaces reaches xdg-open as a
                                ' single argument; any failure here ends in the warning below.
                                Process.Start("xdg-open", """" & strFile & """")
                            Catch
                                MessageBox.Show("No program opens " & strFile & ".", "Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End Try
                        End Try
                    Else
                        MessageBox.Show("The file " & strFile & " no longer exists.", "Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End Using
        End Sub

        ''' <summary>
        ''' The object must be an IZElement, or the cast throws.
        ''' </summary>
        Public Shared Function AreThereAttachements(ByVal objElement As Object) As Boolean
            Return GetAttachments(CType(objElement, ICApiIronCAD.IZElement)).Count > 0
        End Function

        ''' <summary>
        ''' Reads each attribute's value as text, in the order Attributes returns them; with no set
        ''' the list is empty, never Nothing.
        ''' </summary>
        Friend Shared Function GetAttachments(ByVal cElement As ICApiIronCAD.IZElement) As List(Of String)
            Dim cFiles As New List(Of String)
            Dim cSet As ICApiIronCAD.IZAttributeSet = cElement.AttributeMgr.GetAttributeSet(SET_NAME)
            If cSet Is Nothing Then Return cFiles
            For Each cAtt As ICApiIronCAD.IZAttribute In Attributes(cSet)
                cFiles.Add(CStr(cAtt.AttributeValue))
            Next
            Return cFiles
        End Function

    End Class

End Namespace
