' Reads plain-text data and preference files, plus the current user's registry, to fill combo
' boxes and return looked-up values for a component. The file readers each open their own
' StreamReader with the system default encoding and read line by line. They skip lines starting
' with "#", split on a fixed delimiter ("|", ";", "=" or tab) and match fields by position. No
' state is shared between calls. The "|" data files are used in sequence: shaft diameters, then
' torus diameters for a chosen shaft, then the code for a shaft and torus pair. A Boolean function
' whose result is never assigned returns False.
Imports System.IO

Module DataUtils
    ''' <summary>
    ''' Fills the combo from numbered registry values "Norme#0", "Norme#1" and so on, stopping at
    ''' the first index that has no value. When the registry key is absent, the combo gets the
    ''' single item "DIN". Returns True after either path and False only if an exception occurs.
    ''' </summary>
    Public Function populateComboNorme(ByVal cCombo As ComboBox) As Boolean
        Dim strPrefsNorma As String
        Dim keyCU As Microsoft.Win32.RegistryKey
        Dim i As Integer

        cCombo.Items.Clear()

        Try
            'lettura da registro
            keyCU = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\ANTenuta\\")
            If Not keyCU Is Nothing Then
                i = 0
                ' While (1) loops until Exit While. With values at indexes 0 and 1 only, the read
                ' of "Norme#2" returns Nothing, which VB compares equal to "", so the loop ends
                ' after two items.
                While (1)
                    strPrefsNorma = ""
                    strPrefsNorma = keyCU.GetValue("Norme#" & i)
                    If (strPrefsNorma <> "") Then
                        cCombo.Items.Add(strPrefsNorma)
                    Else
                        Exit While
                    End If
                    i += 1
                End While
            Else
                cCombo.Items.Add("DIN")
            End If
            Return True
        Catch e As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills the combo with NormativeData items from the section whose header begins with "[" plus
    ''' the component ID. For example, ID 12 matches "[12]" but not "[123]" because the closing
    ''' bracket is part of the test. Returns True only if at least one item was added; a missing
    ''' file or an unmatched section leaves the combo empty and returns False.
    ''' </summary>
    Public Function populateComboNormative(ByVal strPathFileINI As String, ByVal iIDComp As Integer, ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strPathFileINI) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {"|"}
                Dim arrText As String()
                Dim bFound As Boolean = False
                ' First pass: advance the reader to the section header. The second loop continues
                ' from the same reader position, so only lines after the header are read.
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        If (strRead.StartsWith("[" & CStr(iIDComp) & "]")) Then
                            bFound = True
                            Exit Do
                        End If
                    End If
                Loop Until strRead Is Nothing
                If bFound Then
                    Do
                        strRead = srFile.ReadLine
                        If (strRead IsNot Nothing) Then
                            ' The trim happens before the "#" and "[" tests, so indented comments
                            ' and headers are still recognised.
                            strRead = strRead.Trim()
                            If Not (strRead.StartsWith("#")) Then
                                ' The next line starting with "[" is the next section header and
                                ' ends the read.
                                If Not (strRead.StartsWith("[")) Then
                                    strRead = strRead.Replace(vbTab, "")
                                    arrText = strRead.Split(strToken, System.StringSplitOptions.None)
                                    ' Only lines with exactly three "|" fields are used. Blank
                                    ' lines split into one field and are skipped. The second field
                                    ' is passed first to the NormativeData constructor, ahead of
                                    ' the first field.
                                    If arrText.Length = 3 Then
                                        cCombo.Items.Add(New NormativeData(arrText(1), arrText(0), arrText(2), ""))
                                        populateComboNormative = True
                                    End If
                                Else
                                    Exit Do
                                End If
                            End If
                        End If
                    Loop Until strRead Is Nothing
                End If
                srFile.Close()
            Catch e As Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Looks up a part number and description in IPRO_BOM.INI in the folder strPathINIFile. The
    ''' folder string is joined directly to the file name, so it must end with a separator. The row
    ''' must have at least four ";" fields, field 0 must equal strINIFile ignoring case, and field 3
    ''' must equal the component ID; fields 1 and 2 then give strPN and strDescr. The ByRef outputs
    ''' are untouched when no row matches.
    ''' </summary>
    Public Function GetPartNumberAndDescription(ByVal strPathINIFile As String, ByVal strINIFile As String, ByVal iIDComp As Integer, _
                                        ByRef strPN As String, ByRef strDescr As String) As Boolean
        If My.Computer.FileSystem.FileExists(strPathINIFile & "IPRO_BOM.INI") Then
            Try
                Dim srFile As StreamReader = New StreamReader(strPathINIFile & "IPRO_BOM.INI", System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {";"}
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        strRead = strRead.Replace(vbTab, "")
                        If Not strRead.StartsWith("#") Then
                            ' RemoveEmptyEntries collapses empty fields, so "a;;b;c;5" yields four
                            ' fields and shifts every later value one position left.
                            Dim arrText As String() = strRead.Split(strToken, System.StringSplitOptions.RemoveEmptyEntries)
                            If arrText.Length > 3 Then
                                ' Val reads the leading number of the field, so " 7 " matches 7,
                                ' while non-numeric text gives 0 and can match component ID 0.
                                If arrText(0).Trim().ToUpper() = strINIFile.ToUpper() And Val(arrText(3)) = iIDComp Then
                                    strDescr = arrText(2).Trim
                                    strPN = arrText(1).Trim
                                    GetPartNumberAndDescription = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
                ' Errors are shown to the user rather than returned; the function then returns
                ' False unless a match was already recorded.
                MessageBox.Show(e.ToString, "IPROHolderRings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function
    '----------------- recupera se presenti
    Public Function GetCustomDefined(ByVal strPathINIFile As String, ByVal strINIFile As String, ByVal iIDComp As Integer, ByRef tCustoms() As tCustomData, ByVal iStartIndex As Integer) As Boolean
        If My.Computer.FileSystem.FileExists(strPathINIFile & "IPRO_BOM.INI") Then
            Dim strCustomFileName As String = ""
            Try
                Dim srFile As StreamReader = New StreamReader(strPathINIFile & "IPRO_BOM.INI", System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {";"}
                Dim arrText As String()
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        strRead = strRead.Replace(vbTab, "")
                        If Not strRead.StartsWith("#") Then
                            arrText = strRead.Split(strToken, System.StringSplitOptions.RemoveEmptyEntries)
                            If arrText.Length > 3 Then
                                If arrText(0).Trim().ToUpper() = strINIFile.ToUpper() And Val(arrText(3)) = iIDComp Then
                                    If (arrText.Length > 4) Then
                                        strCustomFileName = arrText(4).Trim
                                    End If
                                    ' The first matching row ends the search even when it has no
                                    ' fifth field; strCustomFileName then stays empty and no
                                    ' custom file is read.
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
                If strCustomFileName <> "" Then
                    If My.Computer.FileSystem.FileExists(strPathINIFile & strCustomFileName) Then
                        srFile = New StreamReader(strPathINIFile & strCustomFileName, System.Text.Encoding.Default)
                        Dim strToken2 As Char() = New Char() {"="}
                        Do
                            strRead = srFile.ReadLine
                            If (strRead IsNot Nothing) Then
                                strRead = strRead.Replace(vbTab, "")
                                If Not strRead.StartsWith("#") Then
                                    ' Lines without "=" or with an empty value give fewer than two
                                    ' parts and are skipped. For "a=b=c", only "a" and "b" are
                                    ' used.
                                    arrText = strRead.Split(strToken2, System.StringSplitOptions.RemoveEmptyEntries)
                                    If arrText.Length > 1 Then
                                        ' The array grows by nine slots when the index reaches its
                                        ' last element. For example, with Length 10 and
                                        ' iStartIndex 9, ReDim Preserve to upper bound 18 gives 19
                                        ' elements before slot 9 is written.
                                        If (iStartIndex = tCustoms.Length - 1) Then
                                            ReDim Preserve tCustoms(iStartIndex + 9)
                                        End If
                                        ' A slot whose title already equals the key keeps its
                                        ' existing value; only a differing title causes both title
                                        ' and value to be written. The index advances in both
                                        ' cases.
                                        If (tCustoms(iStartIndex).strTitle <> arrText(0).Trim()) Then
                                            tCustoms(iStartIndex).strTitle = arrText(0).Trim
                                            tCustoms(iStartIndex).strValue = arrText(1).Trim
                                        End If
                                        iStartIndex += 1
                                        GetCustomDefined = True
                                    End If
                                End If
                            End If
                        Loop Until strRead Is Nothing
                        srFile.Close()
                    End If
                End If
            Catch e As Exception
                MessageBox.Show(e.ToString, "IPROHolderRings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function


    ''' <summary>
    ''' Finds the row of a ";" material file whose first field equals strMaterial exactly:
    ''' case-sensitive and untrimmed. Returns its part number (field 1) and description (field 2).
    ''' Rows must have exactly three fields. Errors are swallowed and give False.
    ''' </summary>
    Public Function GetMaterialInfo(ByVal strPathMatFile As String, ByVal strMaterial As String, ByRef strPN As String, ByRef strDescr As String) As Boolean
        If My.Computer.FileSystem.FileExists(strPathMatFile) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strPathMatFile, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {";"}
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        If Not strRead.StartsWith("#") Then
                            Dim arrText As String() = strRead.Split(strToken, System.StringSplitOptions.None)
                            If arrText.Length = 3 Then
                                If arrText(0) = strMaterial Then
                                    strDescr = arrText(2).Trim
                                    strPN = arrText(1).Trim
                                    GetMaterialInfo = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' Fills the combo with the first "|" field of each data line, adding a name only when it
    ''' differs from the previous added name. Repeated names collapse only when their rows are
    ''' adjacent: A, A, B, A yields A, B, A. Returns True if anything was added.
    ''' </summary>
    Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {"|"}
                Dim arrText As String()
                Dim strMaterial As String = ""
                Do
                    strRead = srFile.ReadLine
                    If (Not strRead Is Nothing) Then
                        strRead = strRead.Replace(vbTab, "")
                        If Not (strRead Is Nothing) Then
                            If Not strRead.StartsWith("#") Then
                                arrText = strRead.Split(strToken, System.StringSplitOptions.None)
                                ' The emptiness test uses the untrimmed field, but the comparison
                                ' and the added item use the trimmed one.
                                If arrText(0) <> "" Then
                                    If arrText(0).Trim <> strMaterial Then
                                        cCombo.Items.Add(arrText(0).Trim)
                                        strMaterial = arrText(0).Trim
                                        populateComboMaterial = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
                Return False
            End Try
        End If
    End Function


    ''' <summary>
    ''' Works like populateComboMaterial, but takes the second "|" field and also skips lines
    ''' starting with "&lt;", such as the "&lt;UNIT&gt;" header. The combo therefore lists each run
    ''' of equal shaft diameters once, in file order.
    ''' </summary>
    Public Function populateComboShaftDiameter(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {"|"}
                Dim arrText As String()
                Dim strMaterial As String = ""
                Do
                    strRead = srFile.ReadLine
                    If (Not strRead Is Nothing) Then
                        strRead = strRead.Replace(vbTab, "")
                        If Not (strRead Is Nothing) Then
                            If Not strRead.StartsWith("#") And Not strRead.StartsWith("<") Then
                                arrText = strRead.Split(strToken, System.StringSplitOptions.None)
                                If (arrText.Length > 1) Then
                                    If (arrText(1).Trim() <> "") Then
                                        If arrText(1).Trim <> strMaterial Then
                                            cCombo.Items.Add(arrText(1).Trim)
                                            strMaterial = arrText(1).Trim
                                            populateComboShaftDiameter = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Adds the third field of every row whose trimmed second field equals strShaftDiam. The match
    ''' is an exact string comparison, so "20" does not match "20.0". There is no de-duplication. A
    ''' data line with fewer than three fields throws, which ends the scan and returns False with
    ''' only the items added up to that point.
    ''' </summary>
    Public Function populateComboTorusDiameter(ByVal strFileData As String, ByVal strShaftDiam As String, ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {"|"}
                Dim arrText As String()
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        strRead = strRead.Replace(vbTab, "")
                        If strRead IsNot Nothing Then
                            If strRead <> "" Then
                                If Not strRead.StartsWith("#") And Not strRead.StartsWith("<") Then
                                    arrText = strRead.Split(strToken, System.StringSplitOptions.None)
                                    If arrText(1).Trim = strShaftDiam Then
                                        cCombo.Items.Add(arrText(2).Trim)
                                        populateComboTorusDiameter = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns the code (field 0) of the match at zero-based position iIdx among rows matching both
    ''' diameters. For matches with codes A, B, C and iIdx 1, the count reaches 2 at B, which is
    ''' greater than 1, so B is returned. With iIdx 5, the loop runs out and the last match, C, is
    ''' returned. No match or any read error gives "".
    ''' </summary>
    Public Function FindCodeUsingDiameters(ByVal strFileData As String, ByVal strShaftDiam As String, ByVal strTorusDiam As String, ByVal iIdx As Integer) As String
        Dim iCount As Integer = 0
        FindCodeUsingDiameters = ""
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {"|"}
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        strRead = strRead.Replace(vbTab, "")
                        If strRead IsNot Nothing Then
                            If strRead <> "" Then
                                If Not strRead.StartsWith("#") And Not strRead.StartsWith("<") Then
                                    Dim arrText As String() = strRead.Split(strToken, System.StringSplitOptions.None)
                                    If arrText(1).Trim = strShaftDiam And arrText(2).Trim = strTorusDiam Then
                                        iCount += 1
                                        FindCodeUsingDiameters = arrText(0).Trim
                                        If iCount > iIdx Then
                                            Exit Do
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
                FindCodeUsingDiameters = ""
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns the second field of a shaft-diameter row as text. With bEqual, it takes the first
    ''' row whose numeric value equals dDiam rounded to two decimals. Otherwise it takes the largest
    ''' value not above dDiam. Tabs are not removed here, but Val skips blanks and tabs.
    ''' </summary>
    Public Function FindShaftDiameter(ByVal strFileData As String, ByVal dDiam As Double, ByVal bEqual As Boolean) As String
        FindShaftDiameter = ""
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {"|"}
                Dim arrText As String()
                Dim dSmallestDiff As Double = 1.0E+18
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        ' A row whose first field is not empty but has no second field throws; the
                        ' Catch then returns "" even if a value had already been found.
                        If Not strRead.StartsWith("#") And Not strRead.StartsWith("<") Then
                            arrText = strRead.Split(strToken, System.StringSplitOptions.None)
                            If arrText(0) <> "" Then
                                If bEqual = True Then
                                    Debug.Print(arrText(1))
                                    If (Val(arrText(1)) = Math.Round(dDiam, 2)) Then
                                        FindShaftDiameter = arrText(1).Trim
                                        Exit Do
                                    End If
                                Else
                                    ' The scan stops at the first value above dDiam, so the result
                                    ' is the nearest smaller value only when rows are in ascending
                                    ' order. With rows 10, 12, 15 and dDiam 13: 10 gives a
                                    ' difference of 3, 12 gives 1, and 15 exits, returning "12". A
                                    ' value above dDiam always passes the difference test because
                                    ' its difference is negative.
                                    If dDiam - Val(arrText(1)) < dSmallestDiff Then
                                        If (Val(arrText(1)) <= dDiam) Then
                                            dSmallestDiff = dDiam - Val(arrText(1))
                                            FindShaftDiameter = arrText(1).Trim
                                        Else
                                            Exit Do
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
                FindShaftDiameter = ""
            End Try
        End If
    End Function
    '--------------- recupera i dati da file per lista valori e tolleranze iin funzione del nome preso dal file
    Public Function GetComponentData(ByVal strPathFile As String, ByVal strCode As String, ByRef iUnit As ICAOCommon.UnitUtils.ICUnit, ByRef strValues() As String) As Boolean
        iUnit = ICAOCommon.UnitUtils.ICUnit.icMillimeters
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {"|"}
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        ' The "#" test runs before tabs are removed, so a comment line that starts
                        ' with a tab is parsed as data.
                        If Not strRead.StartsWith("#") Then
                            If Not strRead.StartsWith("<UNIT>") Then
                                strRead = strRead.Replace(vbTab, "")
                                Dim arrText As String() = strRead.Split(strToken, System.StringSplitOptions.None)
                                If arrText(0).Trim = strCode Then
                                    strValues = arrText
                                    GetComponentData = True
                                    Exit Do
                                End If
                            Else
                                Dim strPartialRead As String = strRead.Replace("<UNIT>", "")
                                If (strPartialRead.Trim = "INCHES") Then iUnit = ICAOCommon.UnitUtils.ICUnit.icInches
                                If (strPartialRead.Trim = "MILLIMETERS" Or strPartialRead.Trim() = "MM") Then iUnit = ICAOCommon.UnitUtils.ICUnit.icMillimeters
                                If (strPartialRead.Trim = "FEET") Then iUnit = ICAOCommon.UnitUtils.ICUnit.icFeet
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
                MessageBox.Show(e.ToString, "IPROHolderRings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function
    '--------------- legge da file prefs l'unita di misura del file schematic.dat
    Public Function GetUnitOfMeasure(ByVal strPathFile As String) As ICAOCommon.UnitUtils.ICUnit
        GetUnitOfMeasure = ICAOCommon.UnitUtils.ICUnit.icMillimeters
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {"|"}
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        If Not strRead.StartsWith("#") Then
                            If strRead.StartsWith("<UNIT>") Then
                                Dim strPartialRead As String = strRead.Replace("<UNIT>", "")
                                If (strPartialRead.Trim = "INCHES") Then GetUnitOfMeasure = ICAOCommon.UnitUtils.ICUnit.icInches
                                If (strPartialRead.Trim = "MILLIMETERS" Or strPartialRead.Trim() = "MM") Then GetUnitOfMeasure = ICAOCommon.UnitUtils.ICUnit.icMillimeters
                                If (strPartialRead.Trim = "FEET") Then GetUnitOfMeasure = ICAOCommon.UnitUtils.ICUnit.icFeet
                                Exit Do
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
                MessageBox.Show(e.ToString, "IPROBearing - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function
    '---------------------------------------------------------------------------
    '--------------------------------------------------------------------------------------------
    'Ritorno il path della cartella lettura valori comp in libreria
    '--------------------------------------------------------------------------------------------
    Private Function GetLibraryHoleFolder() As String
        Dim strFolderPath As String
        strFolderPath = GetNormeFolder()
        If Not strFolderPath.EndsWith("\") Then
            strFolderPath &= "\"
        End If
        strFolderPath &= "Norme"
        GetLibraryHoleFolder = strFolderPath
    End Function
    '--------------------------------------------------------------------------------------------
    'Popolamento combobox nei titoli custom
    '--------------------------------------------------------------------------------------------
    Public Function populateGridComboWithCustomNames(ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        Dim strPath As String = GetPrefsFolder()
        If Not strPath.EndsWith("\") Then
            strPath &= "\"
        End If
        Dim strDataTitleFilename As String = strPath & "Customs\Titles.dat"
        If My.Computer.FileSystem.FileExists(strDataTitleFilename) Then
            Dim srFile As StreamReader = Nothing
            Try
                srFile = New StreamReader(strDataTitleFilename, System.Text.Encoding.Default)
                Dim strRead As String
                Dim strToken As Char() = New Char() {vbTab}
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        If Not strRead.StartsWith("#") Then
                            Dim arrText As String() = strRead.Split(strToken, System.StringSplitOptions.None)
                            cCombo.Items.Add(arrText(0).Trim)
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
                populateGridComboWithCustomNames = True
            Catch e As Exception
                MessageBox.Show(e.ToString, "IPROHolderRings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Runs after the Close in the Try as well; closing a StreamReader a second time
                ' has no effect, so the reader is released on both the success and error paths.
                If srFile IsNot Nothing Then srFile.Close()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Lists every non-comment line of Customs\&lt;strTitle&gt;.dat, trimmed, as a combo item. The
    ''' combo is cleared only after the file is found and opened, so a missing file leaves the
    ''' previous items in place. Read errors are ignored, which keeps whatever lines were added
    ''' before the failure.
    ''' </summary>
    Public Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As ComboBox)
        Dim strPath As String = GetPrefsFolder()

        If Not strPath.EndsWith("\") Then
            strPath &= "\"
        End If
        Dim strDataTitle As String = strPath & "Customs\" & strTitle & ".dat"
        If My.Computer.FileSystem.FileExists(strDataTitle) Then
            Try
                Dim srFile As StreamReader = New StreamReader(strDataTitle, System.Text.Encoding.Default)
                cCombo.Items.Clear()
                Dim strRead As String
                Do
                    strRead = srFile.ReadLine
                    If (strRead IsNot Nothing) Then
                        If Not strRead.StartsWith("#") Then
                            cCombo.Items.Add(strRead.Trim)
                        End If
                    End If
                Loop Until strRead Is Nothing
                srFile.Close()
            Catch e As Exception
            End Try
        End If
    End Sub

End Module
