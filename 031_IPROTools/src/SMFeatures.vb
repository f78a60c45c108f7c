Imports System.IO
Imports interop
Imports IPROTools

Namespace IPROSMFeatures

    ''' <summary>
    ''' Edits the sheet metal table (PrefsDir\SheetMetal.dat: "material|thickness|bend radius|K
    ''' factor" lines, '#' comments) in a grid; OK writes it back, comments first.
    ''' </summary>
    Public Class SMEditFileTable

        ''' <summary>
        ''' The grid has one column per entry, and each line of the file is padded or cut to this
        ''' many fields.
        ''' </summary>
        Friend Shared ReadOnly Columns() As String = {"Material", "Thickness", "Bend radius", "K factor"}

        Public Sub StartEditSMFileTable(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim strFile As String = GetTableFile()
            Dim cComments As New List(Of String)
            Using dlg As New dlgToolTable("Sheet Metal Table", Columns, True)
                If File.Exists(strFile) Then
                    For Each strLine As String In File.ReadAllLines(strFile, System.Text.Encoding.Default)
                        ' Comment lines are kept verbatim and written back above all rows, so
                        ' their position among data lines is not kept.
                        If strLine.TrimStart.StartsWith("#") Then
                            cComments.Add(strLine)
                        ElseIf strLine.Trim <> "" Then
                            Dim strFields() As String = strLine.Split("|"c)
                            ' Short lines are padded with Nothing and extra fields dropped; e.g.
                            ' "Steel|2" becomes {"Steel", "2", Nothing, Nothing}, and the next
                            ' line turns Nothing into "".
                            ReDim Preserve strFields(Columns.Length - 1)
                            dlg.grid.Rows.Add(Array.ConvertAll(strFields, Function(s) If(s, "").Trim))
                        End If
                    Next
                End If
                ' Cancel leaves the file untouched; leaving inside Using still disposes the
                ' dialog.
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim cLines As New List(Of String)(cComments)
                For Each strRow As String() In dlg.Rows
                    ' Rows with a blank material are dropped, and values are joined unchanged, so
                    ' a "|" typed into a cell splits that field on the next read.
                    If strRow(0).Trim <> "" Then cLines.Add(String.Join("|", strRow))
                Next
                File.WriteAllLines(strFile, cLines, System.Text.Encoding.Default)
            End Using
        End Sub

        Friend Shared Function GetTableFile() As String
            Dim strFolder As String = GetSuiteFolder("PrefsDir", "Prefs")
            ' Only a literal %APPDATA% in PrefsDir is expanded; other environment variables stay
            ' as written.
            strFolder = strFolder.Replace("%APPDATA%", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
            ' GetSuiteFolder always returns a folder ending in "\", so plain concatenation gives a
            ' valid path.
            Return strFolder & "SheetMetal.dat"
        End Function

    End Class

End Namespace
