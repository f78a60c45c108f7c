Imports System.IO
Imports System.Text

''' <summary>
''' The O-ring table readers by code (rows code | shaft diameter | torus diameter | ... | PN data, cells
''' split by "|"); those by diameter are linked from 017_Cuscinetti, the rest of the module from 010_Ixtavan.
''' </summary>
Partial Module DataUtils

    ''' <summary>
    ''' Each data row adds its trimmed first cell as a code; the result becomes True once one code
    ''' is added, stays False when the file is missing or yields no code, and is set back to False
    ''' on an exception even though codes added before it stay in the combo.
    ''' </summary>
    Public Function populateComboCode(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
        Dim line As String
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim sr As New StreamReader(strFileData, Encoding.Default)
                Dim strCells As String()
                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        ' Tabs are removed anywhere in the line, so a tab-indented "#" line is
                        ' still skipped below.
                        line = line.Replace(vbTab, "")
                        ' Blank lines and lines starting with "#" or "<" are passed over.
                        If line <> "" And Not line.StartsWith("#") And Not line.StartsWith("<") Then
                            strCells = line.Split(New Char() {"|"c}, StringSplitOptions.None)
                            ' A row with an empty first cell, such as "|10|2", adds nothing.
                            If strCells(0).Trim <> "" Then
                                cCombo.Items.Add(strCells(0).Trim) ' add code
                                populateComboCode = True
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)
                sr.Close()
            Catch ex As Exception
                populateComboCode = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' The ByRef diameters are written only on a match, so without one they keep the caller's
    ''' values and False is returned.
    ''' </summary>
    Public Function FindDiametersUsingCode(ByVal strFileData As String, ByVal strCode As String, ByRef strShaftDiam As String, ByRef strTorusDiam As String) As Boolean
        Dim line As String
        FindDiametersUsingCode = False
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim sr As New StreamReader(strFileData, Encoding.Default)
                Dim strCells As String()
                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        line = line.Replace(vbTab, "")
                        If line <> "" And Not line.StartsWith("#") And Not line.StartsWith("<") Then
                            strCells = line.Split(New Char() {"|"c}, StringSplitOptions.None)
                            ' The row needs at least three cells, and AndAlso keeps short rows
                            ' from being indexed; "OR1|10" never matches, and strCode itself is
                            ' not trimmed.
                            If strCells.Length > 2 AndAlso strCells(0).Trim = strCode Then
                                strShaftDiam = strCells(1).Trim
                                strTorusDiam = strCells(2).Trim
                                FindDiametersUsingCode = True
                                ' Only the first matching row counts.
                                Exit Do
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)
                sr.Close()
            Catch ex As Exception
                FindDiametersUsingCode = False
            End Try
        End If
    End Function

End Module
