' Reads plain-text data files and one registry key to fill WinForms combo boxes and a grid, and to
' look up part numbers, descriptions, custom override values and the unit of measure for bearing
' components. Each file reader opens a StreamReader with the system default encoding, skips lines
' beginning with "#", splits the remaining lines on a delimiter ("|", ";", "=" or tab) and
' compares one field with a key. The IPRO_BOM.INI lookups and the INI section headers build that
' key from the family ID and the component ID joined by one space. GetCustomDefined follows a
' matching IPRO_BOM.INI record to a second file of name=value pairs. When the file they read is
' absent, the Boolean functions that read files return False, and read errors either return
' quietly or are shown in a message box.
Imports System.IO
Imports System.Text
Imports ICAOCommon.UnitUtils

Module DataUtils

    '' return the norms stored in the registry (DIN by default)
    Public Function populateComboNorme(ByVal cCombo As ComboBox) As Boolean
        Dim rk As Microsoft.Win32.RegistryKey
        cCombo.Items.Clear()
        Try
            rk = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\Bearings\\")
            If Not rk Is Nothing Then 'key found
                Dim idx As Integer = 0
                While True
                    Dim strValue As String = ""
                    strValue = rk.GetValue("Norme#" & idx)
                    ' A missing registry value comes back as Nothing, and in VB a Nothing string
                    ' compares equal to "", so a missing value ends the loop exactly as an empty
                    ' one does.
                    If Not strValue = "" Then
                        cCombo.Items.Add(strValue)
                    Else
                        Exit While
                    End If
                    idx = idx + 1
                End While
            Else 'write default
                cCombo.Items.Add("DIN")
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    '' retrive all the tables for the components with specified code and populate the combo
    Public Function populateComboNormative(ByVal strPathFileINI As String, ByVal iIDFamily As Integer, ByVal iIDComp As Integer, ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strPathFileINI) Then
            Try
                Dim sr As New StreamReader(strPathFileINI, Encoding.Default)
                Dim line As String
                Dim str_Separator As Char() = New Char() {"|"c} 'cell separator
                Dim strCells As String()
                Dim bFound As Boolean = False

                '' find start of component section
                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        ' The match includes the closing bracket, so family 1, component 2 matches
                        ' "[1 2]" but not "[1 20]".
                        If line.StartsWith("[" & iIDFamily & " " & iIDComp & "]") Then
                            bFound = True
                            Exit Do
                        End If
                    End If
                Loop While (line IsNot Nothing)

                '' get normative of the coponent
                If bFound Then
                    Do
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            ' Trimming first lets indented comments and headers be recognised.
                            ' Tabs inside the line are then removed so that the cells do not carry
                            ' them.
                            line = line.Trim
                            If Not line.StartsWith("#") Then
                                If Not line.StartsWith("[") Then
                                    line = line.Replace(Chr(Keys.Tab), "")
                                    strCells = line.Split(str_Separator, StringSplitOptions.None)
                                    ' Only lines with exactly three "|" cells count, so blank
                                    ' lines (one cell) are ignored. The constructor receives the
                                    ' second cell first, then the first cell, then the third, plus
                                    ' an empty fourth argument.
                                    If strCells.Length = 3 Then
                                        'populate combo
                                        cCombo.Items.Add(New NormativeData(strCells(1), strCells(0), strCells(2), ""))
                                        populateComboNormative = True
                                    End If
                                Else
                                    ' The next section header closes this component's block, so
                                    ' entries of later components are never added.
                                    Exit Do
                                End If
                            End If
                        End If
                    Loop While (line IsNot Nothing)
                End If


                sr.Close()
            Catch ex As Exception
                ' On an exception the function returns False, but items added before the failure
                ' stay in the combo.
                populateComboNormative = False
            End Try
        End If
    End Function

    '' using the ID family and ID componet look in the file the part number and description for the selected component
    Public Function GetPartNumberAndDescription(ByVal strPathINIFile As String, ByVal strINIFile As String, _
                                                    ByVal iIFamily As Integer, ByVal iIDComp As Integer, _
                                                    ByRef strPN As String, ByRef strDescr As String) As Boolean

        ' The folder path is joined directly to "IPRO_BOM.INI", so it must end with a separator.
        ' Records are "file;part number;description;family component", and the first matching
        ' record fills strPN and strDescr and sets the return value to True. If nothing matches,
        ' the ByRef outputs keep their incoming values.
        If My.Computer.FileSystem.FileExists(strPathINIFile & "IPRO_BOM.INI") Then
            Try
                Dim sr As New StreamReader(strPathINIFile & "IPRO_BOM.INI", Encoding.Default)
                Dim line As String
                Dim str_Separator As Char() = New Char() {";"}
                Dim strCells As String()

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        line = line.Replace(Chr(Keys.Tab), "")
                        If Not line.StartsWith("#") Then
                            ' With RemoveEmptyEntries, an empty field between two semicolons is
                            ' dropped and the later fields shift left. A record with an empty
                            ' description therefore has its key in cell 2 and can never match.
                            strCells = line.Split(str_Separator, StringSplitOptions.RemoveEmptyEntries)
                            If strCells.Length > 3 Then
                                ' The file name is compared without regard to case and the key
                                ' must match exactly after trimming. For example, strINIFile
                                ' "a.ini" with family 3 and component 12 matches "A.INI;P1;Desc;3
                                ' 12".
                                If strCells(0).Trim.ToUpper = strINIFile.ToUpper And strCells(3).Trim = iIFamily.ToString & " " & iIDComp.ToString Then
                                    strDescr = strCells(2).Trim
                                    strPN = strCells(1).Trim
                                    GetPartNumberAndDescription = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
                ' After the message the function returns False and the ByRef outputs are left as
                ' they were.
                MessageBox.Show(ex.ToString, "IPROBearing - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Works in two passes. First it finds the same IPRO_BOM.INI record that
    ''' GetPartNumberAndDescription finds and takes its optional fifth field as the name of an
    ''' overrides file in the same folder. Then it copies that file's name=value lines into tCustoms
    ''' from iStartIndex onward. It returns True only if some slot's title changed. Because
    ''' iStartIndex is passed ByVal, the caller is not told how many slots were used. tCustoms must
    ''' already be allocated, since its Length is read.
    ''' </summary>
    Public Function GetCustomDefined(ByVal strPathINIFile As String, ByVal strINIFile As String, _
                                                    ByVal iIFamily As Integer, ByVal iIDComp As Integer, ByRef tCustoms As tCustomData(), ByVal iStartIndex As Integer) As Boolean
        Dim line As String
        GetCustomDefined = False

        If My.Computer.FileSystem.FileExists(strPathINIFile & "IPRO_BOM.INI") Then
            Dim strFileWithOverrides As String = ""
            Try
                Dim sr As New StreamReader(strPathINIFile & "IPRO_BOM.INI", Encoding.Default)
                Dim strCells As String()
                Dim str_Separator As Char() = New Char() {";"c}

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        line = line.Replace(vbTab, "")
                        If Not line.StartsWith("#") Then
                            strCells = line.Split(str_Separator, StringSplitOptions.RemoveEmptyEntries)
                            If strCells.Length > 3 Then
                                '' file name, part number, description, family ID + componentID
                                If strCells(0).Trim.ToUpper = strINIFile.ToUpper And strCells(3).Trim = iIFamily.ToString & " " & iIDComp.ToString Then
                                    If strCells.Length > 4 Then
                                        strFileWithOverrides = strCells(4).Trim
                                    End If
                                    ' The search stops at the first matching record, even if that
                                    ' record has no fifth field.
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)
                sr.Close()

                ' With no overrides file named, the function returns False without touching
                ' tCustoms.
                If strFileWithOverrides = "" Then
                    Exit Function
                End If
                If My.Computer.FileSystem.FileExists(strPathINIFile & strFileWithOverrides) Then
                    sr = New StreamReader(strPathINIFile & strFileWithOverrides, Encoding.Default)
                    str_Separator = New Char() {"="c}

                    Do
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            line = line.Replace(vbTab, "")
                            If Not line.StartsWith("#") Then
                                ' Splitting on "=" with RemoveEmptyEntries makes a line such as
                                ' "Load=" produce one cell, so it is skipped. For "Load=10=x",
                                ' only "10" becomes the value.
                                strCells = line.Split(str_Separator, StringSplitOptions.RemoveEmptyEntries)
                                If strCells.Length > 1 Then
                                    '' need to increase the array size if after the first available spot is all ready used
                                    If iStartIndex = (tCustoms.Length - 1) Then ' need to resize array
                                        ReDim Preserve tCustoms(iStartIndex + 9)
                                    End If
                                    ' A slot that already has the same title keeps its old value
                                    ' and does not count as a change, but the position still moves
                                    ' on, so later pairs stay aligned with their slots.
                                    If tCustoms(iStartIndex).strTitle <> strCells(0).Trim Then
                                        tCustoms(iStartIndex).strTitle = strCells(0).Trim
                                        tCustoms(iStartIndex).strValue = strCells(1).Trim
                                        GetCustomDefined = True
                                    End If
                                    iStartIndex = iStartIndex + 1
                                End If
                            End If
                        End If
                    Loop While (line IsNot Nothing)
                    sr.Close()
                End If

            Catch ex As Exception
                ' After an error the array may be partly updated, and the return value reflects
                ' only the changes made before the error.
                MessageBox.Show(ex.ToString, "IPROBearing - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function

    '' using the ID material look in the file that contains the common material the part number and description
    Public Function GetMaterialInfo(ByVal strPathMatFile As String, ByVal strMaterial As String, ByRef strPN As String, ByRef strDescr As String) As Boolean
        ' Reads lines that have exactly three ";" fields. The first field is compared with
        ' strMaterial exactly: it is not trimmed and the comparison is case-sensitive. Every error
        ' is swallowed, and the function then returns False.
        Dim line As String
        If My.Computer.FileSystem.FileExists(strPathMatFile) Then
            Try
                Dim sr As New StreamReader(strPathMatFile, Encoding.Default)
                Dim str_Separator As Char() = New Char() {";"}
                Dim strCells As String()

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not line.StartsWith("#") Then
                            strCells = line.Split(str_Separator, StringSplitOptions.None)
                            If strCells.Length = 3 Then
                                '' return description and part number
                                If strCells(0) = strMaterial Then
                                    strDescr = strCells(2).Trim
                                    strPN = strCells(1).Trim
                                    GetMaterialInfo = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' Writes fields 4 to 7 of each "|" line whose trimmed first field equals strCode into column 2
    ''' of the grid's first four rows. The loop does not stop at a match, so the last matching line
    ''' wins. Lines starting with "&lt;", such as the &lt;UNIT&gt; tag, are skipped. A grid with
    ''' fewer than four rows or three columns, or a matching line with fewer than eight cells,
    ''' raises an exception that is swallowed, and the remaining lines are left unread.
    ''' </summary>
    Public Sub PopulateGridTech(ByVal strFileData As String, ByVal strCode As String, ByRef cGrid As DataGridView)
        Dim line As String
        Dim iCounter As Integer = 0

        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim sr As New StreamReader(strFileData, Encoding.Default)
                Dim str_Separator As Char() = New Char() {"|"c} 'cell separator
                Dim strCells As String()

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        line = line.Replace(vbTab, "")
                        If line IsNot Nothing Then
                            If line <> "" Then
                                If Not line.StartsWith("#") And Not line.StartsWith("<") Then
                                    strCells = line.Split(str_Separator, StringSplitOptions.None)
                                    If strCells IsNot Nothing Then
                                        If strCells(0) <> "" Then
                                            If strCells(0).Trim = strCode Then
                                                cGrid.Rows(0).Cells(2).Value = strCells(4).Trim
                                                cGrid.Rows(1).Cells(2).Value = strCells(5).Trim
                                                cGrid.Rows(2).Cells(2).Value = strCells(6).Trim
                                                cGrid.Rows(3).Cells(2).Value = strCells(7).Trim
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub

    '' read the unit of measure of the data file
    Public Function GetUnitOfMeasure(ByVal strPathFile As String) As ICUnit
        Dim line As String
        ' Millimetres is the result when the file is missing, has no <UNIT> line, or names a unit
        ' that is not recognised.
        GetUnitOfMeasure = ICUnit.iMILLIMETERS
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            ''get the unit of measure
            Try
                Dim sr As New StreamReader(strPathFile, Encoding.Default)
                Dim str_Separator As Char() = New Char() {"|"c}

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not line.StartsWith("#") Then
                            ' The first <UNIT> line decides the result even when its text is not
                            ' recognised. For example, "<UNIT> INCHES" becomes " INCHES", which
                            ' gives INCHES after trimming. The comparisons are case-sensitive, so
                            ' "inches" leaves the result as millimetres.
                            If line.StartsWith("<UNIT>") Then
                                Dim ustr As String = line.Replace("<UNIT>", "")
                                If ustr.Trim = "INCHES" Then
                                    GetUnitOfMeasure = ICUnit.iINCHES
                                ElseIf ustr.Trim = "MILLIMETERS" Or ustr.Trim = "MM" Then
                                    GetUnitOfMeasure = ICUnit.iMILLIMETERS
                                ElseIf ustr.Trim = "FEET" Then
                                    GetUnitOfMeasure = ICUnit.iFEET
                                End If
                                Exit Do
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "IPROBearing - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Function

    Private Function GetLibraryHoleFolder() As String
        ' Appends "\Norme" to the folder returned by Utils.GetNormeFolder.
        GetLibraryHoleFolder = Utils.GetNormeFolder() & "\Norme"
    End Function

    ''' CUSTOM BEARINGS '''
    Public Function populateGridComboWithCustomNames(ByVal cCombo As ComboBox) As Boolean
        ' Adds the first tab-separated field of each non-comment line of Customs\Titles.dat to the
        ' combo, so a blank line adds an empty item. populateComboItems opens a file named after
        ' such a title in the same Customs folder.
        Dim line As String
        cCombo.Items.Clear()

        Dim strPathFile As String = Utils.GetPrefsFolder() & "\Customs\Titles.dat"

        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Dim sr As StreamReader = Nothing
            Try
                sr = New StreamReader(strPathFile, Encoding.Default)
                Dim str_Separator As Char() = New Char() {ControlChars.Tab} 'cell separator
                Dim strCells As String()

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not line.StartsWith("#") Then
                            strCells = line.Split(str_Separator, StringSplitOptions.None)
                            cCombo.Items.Add(strCells(0).Trim) 'populate combo
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
                populateGridComboWithCustomNames = True
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "IPROBearing - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Closing in Finally releases the file also when reading fails part way. Closing
                ' an already closed StreamReader again does no harm.
                If sr IsNot Nothing Then sr.Close()
            End Try
        End If
    End Function


    ''' <summary>
    ''' An empty title returns at once and leaves the combo untouched. The combo is cleared only
    ''' once the file has been opened, so a missing file keeps the previous items. Every non-comment
    ''' line, blank ones included, is trimmed and added, and read errors are swallowed.
    ''' </summary>
    Public Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As ComboBox)
        Dim line As String

        If strTitle = "" Then Exit Sub

        Dim strPathFile As String = Utils.GetPrefsFolder() & "\Customs\" & strTitle & ".dat"

        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim sr As New StreamReader(strPathFile, Encoding.Default)
                cCombo.Items.Clear()

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not line.StartsWith("#") Then
                            cCombo.Items.Add(line.Trim) 'populate combo
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
            End Try
        End If

    End Sub

End Module
