' Loads pipe-separated norm and preference text files and turns them into ComboBox items or
' dimension lookups for gear, rack, bevel, sprocket and pulley parts. Each reader follows the same
' steps: it reads line by line until ReadLine returns Nothing, skips lines starting with "#",
' strips tab characters, splits on "|", and then either checks the field count or compares leading
' key fields parsed with Val. Fill routines clear the combo first and return True once at least
' one item has been added. Getters copy the fields of the first matching row into ByRef arguments
' and return True when a row matched. populateComboPulleyFamily lists the folder names that
' populateComboPulleyType later takes as its family argument.
Imports System.IO
Imports ICAOCommon

Friend Module DataUtils

    ''' <summary>
    ''' Fills the combo with one NormativeDataSpur per valid row of Main_Spurs.ini under the norms
    ''' folder. It returns False when the file is missing, when no row has exactly five fields, or
    ''' when reading throws.
    ''' </summary>
    Public Function populateComboSpurType(ByVal cCombo As ComboBox) As Boolean
        ' The combo is cleared before the file is checked, so a missing file leaves it empty
        ' instead of keeping stale entries.
        cCombo.Items.Clear()

        Dim strPathDirectory As String
        strPathDirectory = GetNormeFolder()
        ' Makes sure exactly one backslash joins the folder and the relative path. For example,
        ' "C:\Data" becomes "C:\Data\" and then "C:\Data\Norme\Gears\Spurs\Main_Spurs.ini".
        If Not strPathDirectory.EndsWith("\") Then strPathDirectory = strPathDirectory & "\"

        Dim strPath As String = strPathDirectory & "Norme\Gears\Spurs\Main_Spurs.ini"

        If My.Computer.FileSystem.FileExists(strPath) Then
            Try
                ' The file is decoded with the system default encoding and not as UTF-8, so the
                ' data files must be saved in that encoding for accented text to survive.
                Dim cReader As New StreamReader(strPath, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                ' ReadLine returns Nothing only at end of file, so the loop also processes the
                ' last line and stops after it; empty lines come back as "" and are handled like
                ' any other line.
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        ' Comments are detected after trimming, so an indented "#" line is still
                        ' skipped. An empty line splits into a single field and fails the
                        ' field-count test below.
                        If Not sLine.StartsWith("#") Then
                            ' All tabs are removed, including those inside a field, so "ABC\t|x"
                            ' yields "ABC". The individual fields are not trimmed after the split.
                            sLine = sLine.Replace(vbTab, "")
                            ' StringSplitOptions.None keeps empty fields, so positions stay fixed:
                            ' "a||c" gives three fields with "" in the middle. A trailing "|" adds
                            ' one more empty field and changes the count.
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            ' Only rows with exactly five fields are used; a row with a trailing
                            ' separator (six fields) or a missing column is silently ignored.
                            If strValues.Length = 5 Then
                                ' Field 1 is passed as the first constructor argument and field 0
                                ' as the second. Field 4 goes through Val, so "12.5mm" gives 12.5
                                ' and a non-numeric value gives 0.
                                cCombo.Items.Add(New NormativeDataSpur(strValues(1), strValues(0), strValues(2), strValues(3), Val(strValues(4))))
                                ' Once set, the result stays True for the rest of the loop; it
                                ' only reverts if an exception reaches the outer Catch.
                                populateComboSpurType = True
                            End If
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                ' On an exception, items already added remain in the combo even though the
                ' function reports False.
                populateComboSpurType = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Same format and rules as the spur reader: five pipe-separated fields per row, taken from
    ''' Main_Racks.ini, producing NormativeDataRack items.
    ''' </summary>
    Public Function populateComboRackType(ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()

        Dim strPathDirectory As String
        strPathDirectory = GetNormeFolder()
        If Not strPathDirectory.EndsWith("\") Then strPathDirectory = strPathDirectory & "\"

        Dim strPath As String = strPathDirectory & "Norme\Gears\Racks\Main_Racks.ini"

        If My.Computer.FileSystem.FileExists(strPath) Then
            Try
                Dim cReader As New StreamReader(strPath, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            If strValues.Length = 5 Then
                                cCombo.Items.Add(New NormativeDataRack(strValues(1), strValues(0), strValues(2), strValues(3), Val(strValues(4))))
                                populateComboRackType = True
                            End If
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                populateComboRackType = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Bevel rows need six fields; the extra sixth field is converted to an Integer for
    ''' NormativeDataBevel.
    ''' </summary>
    Public Function populateComboBevelType(ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()

        Dim strPathDirectory As String
        strPathDirectory = GetNormeFolder()
        If Not strPathDirectory.EndsWith("\") Then strPathDirectory = strPathDirectory & "\"

        Dim strPath As String = strPathDirectory & "Norme\Gears\Bevels\Main_Bevels.ini"

        If My.Computer.FileSystem.FileExists(strPath) Then
            Try
                Dim cReader As New StreamReader(strPath, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            If strValues.Length = 6 Then
                                ' CInt rounds the Val result to the nearest integer, with halves
                                ' going to the even neighbour: "2.5" gives 2 and "3.5" gives 4.
                                cCombo.Items.Add(New NormativeDataBevel(strValues(1), strValues(0), strValues(2), strValues(3), Val(strValues(4)), CInt(Val(strValues(5)))))
                                populateComboBevelType = True
                            End If
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                populateComboBevelType = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Unlike the spur, rack and bevel readers, the file path comes from the caller. Rows need
    ''' eleven fields and are kept only when field 10 equals iNumCorone.
    ''' </summary>
    Public Function populateComboSprocketType(ByVal cCombo As ComboBox, ByVal strPathFile As String, iNumCorone As Integer) As Boolean
        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            If strValues.Length = 11 Then
                                ' The comparison is numeric, so iNumCorone = 2 accepts "2" and
                                ' "2.0" in field 10 but not "2.5". Rows for other counts are
                                ' skipped without affecting the result.
                                If iNumCorone = Val(strValues(10)) Then
                                    ' Fields 4 to 10 are all passed through Val, so blank numeric
                                    ' cells arrive as 0.
                                    cCombo.Items.Add(New NormativeDataSprocket(strValues(1), strValues(0), strValues(2), strValues(3), Val(strValues(4)), Val(strValues(5)), Val(strValues(6)), Val(strValues(7)), Val(strValues(8)), Val(strValues(9)), Val(strValues(10))))
                                    populateComboSprocketType = True
                                End If
                            End If
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                populateComboSprocketType = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Lists the names of the immediate subfolders of the Pulleys norms folder; each name is a
    ''' family that can be passed to populateComboPulleyType. It returns False when the folder is
    ''' missing or has no subfolders.
    ''' </summary>
    Public Function populateComboPulleyFamily(ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()

        Dim strPathDirectory As String
        strPathDirectory = GetNormeFolder()
        If Not strPathDirectory.EndsWith("\") Then strPathDirectory = strPathDirectory & "\"

        Dim strPath As String = strPathDirectory & "Norme\Gears\Pulleys\"

        If My.Computer.FileSystem.DirectoryExists(strPath) Then
            Dim dInfo As New DirectoryInfo(strPath)
            If dInfo IsNot Nothing Then
                Try
                    ' GetDirectories returns only the direct children, not nested folders. The
                    ' order is whatever the file system reports, as no sorting is done.
                    Dim cDirs As DirectoryInfo() = dInfo.GetDirectories
                    For i As Integer = 0 To cDirs.Length - 1
                        Dim cDir As DirectoryInfo = cDirs(i)
                        Dim strDirName As String = cDir.Name
                        cCombo.Items.Add(strDirName)
                        populateComboPulleyFamily = True
                    Next
                Catch ex As Exception
                    populateComboPulleyFamily = False
                End Try
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads Main_Pulleys.ini inside the chosen family folder and adds one NormativeDataPulley per
    ''' five-field row.
    ''' </summary>
    Public Function populateComboPulleyType(ByVal cCombo As ComboBox, ByVal strFamily As String) As Boolean
        cCombo.Items.Clear()

        Dim strPathDirectory As String
        strPathDirectory = GetNormeFolder()
        If Not strPathDirectory.EndsWith("\") Then strPathDirectory = strPathDirectory & "\"

        ' strFamily is inserted unchanged: family "HTD" gives
        ' "...\Norme\Gears\Pulleys\HTD\Main_Pulleys.ini". An empty family points at
        ' "Pulleys\\Main_Pulleys.ini".
        Dim strPath As String = strPathDirectory & "Norme\Gears\Pulleys\" & strFamily & "\Main_Pulleys.ini"

        If My.Computer.FileSystem.FileExists(strPath) Then
            Try
                Dim cReader As New StreamReader(strPath, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            If strValues.Length = 5 Then
                                cCombo.Items.Add(New NormativeDataPulley(strValues(1), strValues(0), strValues(2), strValues(3), Val(strValues(4))))
                                populateComboPulleyType = True
                            End If
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                populateComboPulleyType = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Rows must have exactly three fields. Field 1, field 0 and the numeric value of field 2 are
    ''' passed, in that order, to DimRatioBevel.
    ''' </summary>
    Public Function populateComboBevelRate(ByVal cCombo As ComboBox, ByVal strPathFile As String) As Boolean
        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            If strValues.Length = 3 Then
                                cCombo.Items.Add(New DimRatioBevel(strValues(1), strValues(0), Val(strValues(2))))
                                populateComboBevelRate = True
                            End If
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                populateComboBevelRate = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Collects the distinct, non-empty values of one column (iFieldIndex, zero-based) as plain
    ''' strings. It also reports through iUnit the unit declared in the file.
    ''' </summary>
    Public Function populateCombo(ByVal cCombo As ComboBox, ByVal strPathFile As String, ByVal iFieldIndex As Integer, ByRef iUnit As ICAOCommon.UnitUtils.ICUnit) As Boolean
        ' The unit defaults to millimetres, so a file with no "<UNIT>" line reports MM. It is
        ' reset even when the file does not exist.
        iUnit = ICAOCommon.UnitUtils.ICUnit.MM
        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        ' A "<UNIT>" line names the unit after the tag. Several such lines are
                        ' allowed and the last recognised one wins; an unrecognised name keeps the
                        ' previous unit.
                        If sLine.StartsWith("<UNIT>") Then
                            Dim sLine_unit As String = sLine.Replace("<UNIT>", "")
                            ' Example: "<UNIT>  INCHES" becomes "  INCHES" after the tag is
                            ' removed, and "INCHES" after trimming, which selects Inch. The match
                            ' is case-sensitive, so "inches" is ignored.
                            If sLine_unit.Trim = "INCHES" Then
                                iUnit = ICAOCommon.UnitUtils.ICUnit.Inch
                            ElseIf sLine_unit.Trim = "MILLIMETERS" Or sLine_unit.Trim = "MM" Then
                                iUnit = ICAOCommon.UnitUtils.ICUnit.MM
                            ElseIf sLine_unit.Trim = "FEET" Then
                                iUnit = ICAOCommon.UnitUtils.ICUnit.Feet
                            End If
                        ElseIf Not sLine.StartsWith("#") And Not sLine.StartsWith("<") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Dim strValueToAdd As String = ""
                            Try
                                ' A row with fewer columns than iFieldIndex + 1 raises
                                ' IndexOutOfRangeException. The inner Catch swallows it, so that
                                ' row is skipped without aborting the file.
                                strValueToAdd = strValues(iFieldIndex).Trim
                                If strValueToAdd <> "" Then
                                    ' FindStringExact ignores case, so "Steel" and "STEEL" become
                                    ' a single item, and only the spelling met first is kept.
                                    If cCombo.FindStringExact(strValueToAdd) < 0 Then
                                        cCombo.Items.Add(strValueToAdd)
                                        populateCombo = True
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                populateCombo = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Adds the trimmed field 1 of every row whose field 0 equals dblM numerically, for example all
    ''' tooth counts listed for module 2.
    ''' </summary>
    Public Function populateComboZ(ByVal cCombo As ComboBox, ByVal strPathFile As String, dblM As Double) As Boolean
        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Try
                                ' The comparison is exact double equality after Val, so "2" and
                                ' "2.00" both match dblM = 2, but a value computed with rounding
                                ' error will not. A matching row without field 1 throws and is
                                ' skipped by the inner Catch.
                                If Val(strValues(0)) = dblM Then
                                    cCombo.Items.Add(strValues(1).Trim)
                                    populateComboZ = True
                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                populateComboZ = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Rows are keyed on field 0 like populateComboZ. Fields 1 and 2 are converted with Val and
    ''' wrapped in a DimDataRack item.
    ''' </summary>
    Public Function populateComboRackDim(ByVal cCombo As ComboBox, ByVal strPathFile As String, dblM As Double) As Boolean
        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Try
                                If Val(strValues(0)) = dblM Then
                                    cCombo.Items.Add(New DimDataRack(Val(strValues(1)), Val(strValues(2))))
                                    populateComboRackDim = True
                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                populateComboRackDim = False
            End Try
        End If
    End Function

#Region "Getters"

    ''' <summary>
    ''' Looks up the first row whose module and tooth count match dM and dZ and copies fields 2 to 5
    ''' into the four ByRef outputs. The outputs are untouched when no row matches.
    ''' </summary>
    Public Function GetSpurDimensions(ByVal strPathFile As String, dM As Double, dZ As Double, ByRef dblD1 As Double, ByRef dblDM As Double, ByRef dblB As Double, ByRef dblA As Double) As Boolean
        GetSpurDimensions = Nothing      'Return false by default
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Try
                                ' Both keys must match exactly after Val. A matching row with
                                ' fewer than six fields throws midway; fields assigned before the
                                ' missing one keep their new values while the search continues and
                                ' may return False.
                                If Val(strValues(0)) = dM And Val(strValues(1)) = dZ Then
                                    dblD1 = Val(strValues(2))
                                    dblDM = Val(strValues(3))
                                    dblB = Val(strValues(4))
                                    dblA = Val(strValues(5))
                                    GetSpurDimensions = True
                                    ' Leaving the loop at the first match means later duplicate
                                    ' rows for the same keys are never read.
                                    Exit Do
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                GetSpurDimensions = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Matches on three keys (fields 0, 1 and 2 against dM, dB and dH) and returns field 3 through
    ''' dHo; only the first matching row counts.
    ''' </summary>
    Public Function GetRackDimensions(ByVal strPathFile As String, dM As Double, dB As Double, dH As Double, ByRef dHo As Double) As Boolean
        GetRackDimensions = Nothing      'Return false by default
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Try
                                If Val(strValues(0)) = dM And Val(strValues(1)) = dB And Val(strValues(2)) = dH Then
                                    dHo = Val(strValues(3))
                                    GetRackDimensions = True
                                    Exit Do
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                GetRackDimensions = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Matches module and tooth count in fields 0 and 1, then maps fields 2 to 10 onto d1 to d9 in
    ''' order. Eleven fields are needed for a full match.
    ''' </summary>
    Public Function GetBevelDimensions(ByVal strPathFile As String, dblM As Double, dblZ As Double, ByRef d1 As Double, ByRef d2 As Double, ByRef d3 As Double, ByRef d4 As Double, ByRef d5 As Double, ByRef d6 As Double, ByRef d7 As Double, ByRef d8 As Double, ByRef d9 As Double) As Boolean
        GetBevelDimensions = Nothing  'Return false by default
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Try
                                ' A matching row that is too short throws partway, leaving d1 to
                                ' d9 partly overwritten. The inner Catch swallows it and the
                                ' search moves on to later rows.
                                If Val(strValues(0)) = dblM And Val(strValues(1)) = dblZ Then
                                    d1 = Val(strValues(2))
                                    d2 = Val(strValues(3))
                                    d3 = Val(strValues(4))
                                    d4 = Val(strValues(5))
                                    d5 = Val(strValues(6))
                                    d6 = Val(strValues(7))
                                    d7 = Val(strValues(8))
                                    d8 = Val(strValues(9))
                                    d9 = Val(strValues(10))
                                    GetBevelDimensions = True
                                    Exit Do
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                GetBevelDimensions = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Matches only on field 0 (dblZ). Fields 1 to 3 are required and fields 4 to 8 are optional.
    ''' </summary>
    Public Function GetSprocketDimensions(ByVal strPathFile As String, dblZ As Double, ByRef dblDe As Double, ByRef dblDP As Double, ByRef dblD1 As Double, ByRef dblDm As Double, ByRef dblA As Double, ByRef dblLCava As Double, ByRef dblPCava As Double, ByRef dblDVite As Double) As Boolean
        GetSprocketDimensions = Nothing  'Return false by default
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Try
                                If Val(strValues(0)) = dblZ Then
                                    dblDe = Val(strValues(1))
                                    dblDP = Val(strValues(2))
                                    dblD1 = Val(strValues(3))
                                    ' The nested Try makes fields 4 to 8 optional. With a
                                    ' six-field row, dblDm and dblA are set, dblLCava, dblPCava
                                    ' and dblDVite keep the values the caller passed in, and the
                                    ' function still returns True.
                                    Try
                                        dblDm = Val(strValues(4))
                                        dblA = Val(strValues(5))
                                        dblLCava = Val(strValues(6))
                                        dblPCava = Val(strValues(7))
                                        dblDVite = Val(strValues(8))
                                    Catch ex As Exception

                                    End Try
                                    ' This line is reached as soon as fields 1 to 3 exist,
                                    ' whatever happened to the optional fields.
                                    GetSprocketDimensions = True
                                    Exit Do
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                GetSprocketDimensions = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Keyed on field 0 (dblZ). A full match needs eleven fields, mapped in order to the ten
    ''' outputs. Field 9 is the only one converted to an Integer.
    ''' </summary>
    Public Function GetPulleyDimensions(ByVal strPathFile As String, dblZ As Double, ByRef dDP As Double, ByRef dDe As Double, ByRef dDf As Double, ByRef dDm As Double, ByRef dDi As Double, ByRef dF As Double, ByRef dL As Double, ByRef dD As Double, ByRef iFln As Integer, ByRef dDens As Double) As Boolean
        GetPulleyDimensions = Nothing  'Return false by default
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Try
                                If Val(strValues(0)) = dblZ Then
                                    dDP = Val(strValues(1))
                                    dDe = Val(strValues(2))
                                    dDf = Val(strValues(3))
                                    dDm = Val(strValues(4))
                                    dDi = Val(strValues(5))
                                    dF = Val(strValues(6))
                                    dL = Val(strValues(7))
                                    dD = Val(strValues(8))
                                    ' CInt rounds to the nearest integer, with halves going to the
                                    ' even neighbour: "1.5" gives 2 and "2.5" gives 2.
                                    iFln = CInt(Val(strValues(9)))
                                    dDens = Val(strValues(10))
                                    GetPulleyDimensions = True
                                    Exit Do
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                GetPulleyDimensions = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Reads the fixed FlangesPulleys.uni file under the Pulleys norms folder and returns fields 1
    ''' to 4 of the first row whose field 0 equals iNumFlangia.
    ''' </summary>
    Public Function getFlangesDimensions(iNumFlangia As Integer, ByRef dE As Double, ByRef dI As Double, ByRef dM As Double, ByRef dTh As Double) As Boolean
        getFlangesDimensions = Nothing  'Return false by default

        Dim strPathDirectory As String
        strPathDirectory = GetNormeFolder()
        If Not strPathDirectory.EndsWith("\") Then strPathDirectory = strPathDirectory & "\"

        Dim strPathFile As String = strPathDirectory & "Norme\Gears\Pulleys\FlangesPulleys.uni"

        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Try
                                ' The integer argument is compared with a double, so "3" and "3.0"
                                ' both match flange 3.
                                If Val(strValues(0)) = iNumFlangia Then
                                    dE = Val(strValues(1))
                                    dI = Val(strValues(2))
                                    dM = Val(strValues(3))
                                    dTh = Val(strValues(4))
                                    getFlangesDimensions = True
                                    Exit Do
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                getFlangesDimensions = False
            End Try
        End If
    End Function

#End Region


#Region "CustomComboBases"
    ''' <summary>
    ''' Only the first column is used, and a name is added only when it differs from the name on the
    ''' previous data line.
    ''' </summary>
    Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
        'Populates combo with data from Data_Materials.dat.
        'If you want besides also to read the other data in the separated field, value, value, value, ... , change the datafile and parsing logic accordingly...
        'Return true if ok, else return false
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim cReader As New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Dim sArray() As String
                Dim sLastMaterial As String = ""
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then       'If EOF is not reached
                        sLine = sLine.Replace(vbTab, "")
                        If sLine IsNot Nothing Then
                            ' Tabs are removed but spaces are not trimmed here, so a line such as
                            ' "  # note" is not recognised as a comment and its first field is
                            ' read as a material name.
                            If Not sLine.StartsWith("#") Then
                                sArray = sLine.Split(cSeparatorList, StringSplitOptions.None)
                                If sArray(0) <> "" Then
                                    ' The check only looks at the previous row, so rows for one
                                    ' material must be consecutive. The sequence A, A, B, A
                                    ' produces the items A, B, A.
                                    If sArray(0).Trim <> sLastMaterial Then
                                        cCombo.Items.Add(sArray(0).Trim)
                                        sLastMaterial = sArray(0).Trim
                                        populateComboMaterial = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                populateComboMaterial = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Fills the combo with the first tab-separated column of Customs\Titles.dat in the preferences
    ''' folder. Each name can be passed to populateComboItems to load that title's values.
    ''' </summary>
    Public Function populateGridComboWithCustomNames(ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        Dim sData_Titles As String = GetPrefsFolder() & "\Customs\Titles.dat"

        If My.Computer.FileSystem.FileExists(sData_Titles) Then
            Dim cReader As StreamReader = Nothing
            Try
                cReader = New StreamReader(sData_Titles, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                ' This file is tab-separated, unlike the norm files, so tabs are kept and used as
                ' the column separator.
                cSeparatorList(0) = vbTab
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        If Not sLine.StartsWith("#") Then
                            Dim sArray() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            ' Every non-comment line adds an item, with no de-duplication.
                            cCombo.Items.Add(sArray(0).Trim)
                        End If
                    End If
                Loop Until sLine Is Nothing
                ' True is returned once the whole file has been read without error, even if it
                ' held only comments and added nothing.
                populateGridComboWithCustomNames = True
            Catch ex As Exception
                ' Unlike the other readers, a read error here is shown to the user, and the
                ' function then returns its default False.
                MessageBox.Show(ex.ToString, "IPROGears - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The Finally block closes the reader whether reading succeeded or threw.
                If cReader IsNot Nothing Then cReader.Close()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Loads Customs\&lt;strTitle&gt;.dat from the preferences folder and adds each non-comment
    ''' line, trimmed, as one item. No splitting is done.
    ''' </summary>
    Public Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As ComboBox)
        Dim strPrefsPath As String = GetPrefsFolder()
        'Compose file path
        Dim strFilePath As String = strPrefsPath & "\Customs\" & strTitle & ".dat"
        If My.Computer.FileSystem.FileExists(strFilePath) Then
            Try
                Dim cReader As New StreamReader(strFilePath, System.Text.Encoding.Default)
                ' The combo is cleared only after the file has opened, so a missing or unopenable
                ' file leaves the current items unchanged. Errors are swallowed silently.
                cCombo.Items.Clear()
                Dim sLine As String
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        If Not sLine.StartsWith("#") Then
                            cCombo.Items.Add(sLine.Trim)
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the density in column 1 of the first row whose trimmed column 0 equals strMaterial.
    ''' When the file is missing or no row matches, the Double result keeps its default of 0.
    ''' </summary>
    Public Function GetMaterialDensity(ByVal strPathMatFile As String, ByVal strMaterial As String) As Double
        'Get Material density from data file
        'Return density if material is found in file, else return 0
        If My.Computer.FileSystem.FileExists(strPathMatFile) Then
            Try
                Dim cReader As New StreamReader(strPathMatFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then       'If EOF is not reached
                        If Not sLine.StartsWith("#") Then
                            Dim sArray() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            ' Rows with no "|" have a single field and are skipped.
                            If sArray.Length > 1 Then
                                ' The match is exact and case-sensitive; only the file side is
                                ' trimmed, so the caller must pass a trimmed name.
                                If sArray(0).Trim = strMaterial Then
                                    ' Val only accepts "." as the decimal point, so "7,85" is
                                    ' rewritten as "7.85"; without this it would yield 7.
                                    GetMaterialDensity = Val(sArray(1).Trim.Replace(",", "."))
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Function
#End Region

#Region "Specific Pulleys"
    ''' <summary>
    ''' Finds the belt row for a pulley's pitch and belt width in a belt file chosen from the pulley
    ''' type. Its thickness, code, description and configuration code are returned through the ByRef
    ''' arguments.
    ''' </summary>
    Public Function GetPulleyBeltDimensions(ByVal cPulley As Pulley, ByRef dblThickness As Double, ByRef strCode As String, ByRef strDescr As String, ByRef strcodeconf As String) As Boolean
        GetPulleyBeltDimensions = Nothing  'Return false by default

        Dim strPathDirectory As String
        strPathDirectory = GetNormeFolder
        If Not strPathDirectory.EndsWith("\") Then strPathDirectory = strPathDirectory & "\"

        ' The file name uses only the type's first word: a Type of " T5 pulley " trims to "T5
        ' pulley", is cut at the space to "T5", and opens "Belts_T5.dat".
        Dim strType As String = cPulley.Type.Trim
        Dim index As Integer = strType.IndexOf(" ")
        If index > 0 Then strType = strType.Substring(0, index)

        Dim strPathFile As String = strPathDirectory & "Norme\Gears\Belts\Pulleys\" & "Belts_" & strType & ".dat"

        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim cReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sLine As String
                Dim cSeparatorList(0) As Char
                cSeparatorList(0) = "|"
                Do
                    sLine = cReader.ReadLine
                    If sLine IsNot Nothing Then
                        sLine = sLine.Trim
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(vbTab, "")
                            Dim strValues() As String = sLine.Split(cSeparatorList, StringSplitOptions.None)
                            Try
                                ' Passo is compared after Val on both sides, while
                                ' LarghezzaCinghia is compared directly with the parsed width;
                                ' both keys must match exactly.
                                If Val(strValues(0)) = Val(cPulley.Passo) And Val(strValues(1)) = cPulley.LarghezzaCinghia Then
                                    dblThickness = Val(strValues(2))
                                    ' The text fields are trimmed, unlike the numeric ones, which
                                    ' go through Val. A matching row with fewer than six fields
                                    ' throws here after dblThickness has already been set.
                                    strCode = strValues(3).Trim
                                    strDescr = strValues(4).Trim
                                    strcodeconf = strValues(5).Trim
                                    GetPulleyBeltDimensions = True
                                    Exit Do
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Loop Until sLine Is Nothing
                cReader.Close()
            Catch ex As Exception
                GetPulleyBeltDimensions = False
            End Try
        End If
    End Function
#End Region

End Module
