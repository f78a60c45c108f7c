' Own code of the suite that the first commit lacks: the drawing selection that dlgPrintMgr's
' Select button starts. The chosen drawings are added to %TEMP%\PrintList.log, the list that
' dlgPrintMgr reads back (one path a line, '#' lines are comments).
Imports System.IO
Imports System.Text

Namespace Global.IPROPrintMgr

    Public Class IPROPrintMgr

        ''' <summary>
        ''' Asks for the drawings to print; tests put their own chooser here.
        ''' </summary>
        Friend Shared ChooseFiles As Func(Of String()) = AddressOf AskForFiles

        ''' <summary>
        ''' Selects drawings and adds them to the print list. objICApp is the IronCAD application
        ''' when a host calls it; the print manager passes Nothing.
        ''' </summary>
        Public Sub StartPrintManager(ByVal objICApp As Object)
            Dim strFiles() As String = ChooseFiles()
            If strFiles IsNot Nothing AndAlso strFiles.Length > 0 Then
                AddFilesToPrintList(strFiles)
            End If
        End Sub

        Private Shared Function AskForFiles() As String()
            Using dlgOpen As New OpenFileDialog
                dlgOpen.Title = "IPROPrint - Select drawings"
                dlgOpen.Filter = "Drawings (*.icd;*.dxf;*.dwg)|*.icd;*.dxf;*.dwg|IronCAD drawings (*.icd)|*.icd|DXF/DWG drawings (*.dxf;*.dwg)|*.dxf;*.dwg"
                dlgOpen.Multiselect = True
                If dlgOpen.ShowDialog() = DialogResult.OK Then
                    Return dlgOpen.FileNames
                End If
            End Using
            Return Nothing
        End Function

        ''' <summary>
        ''' Appends the files to PrintList.log; a file already in the list is not added again.
        ''' </summary>
        Friend Shared Sub AddFilesToPrintList(ByVal strFiles() As String)
            Dim strPrintList As String = Environ("TEMP") & "\PrintList.log"
            Dim lstListed As New List(Of String)
            If File.Exists(strPrintList) Then
                For Each strLine As String In File.ReadAllLines(strPrintList, Encoding.Default)
                    lstListed.Add(strLine.Trim.ToLower)
                Next
            End If
            Using sW As New StreamWriter(strPrintList, True, Encoding.Default)
                If lstListed.Count = 0 Then sW.WriteLine("# IronPRO XT print list: one drawing a line")
                For Each strFile As String In strFiles
                    If Not lstListed.Contains(strFile.ToLower) Then
                        sW.WriteLine(strFile)
                        lstListed.Add(strFile.ToLower)
                    End If
                Next
            End Using
        End Sub

    End Class

End Namespace
