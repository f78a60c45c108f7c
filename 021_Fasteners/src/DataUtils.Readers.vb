' Reads the registry and plain-text catalogue files that feed the fastener dialogs. It fills
' combos with norm names, size codes, norm sections and custom titles. It also looks up part
' number, description, custom fields, material data and a data file's unit. Each file reader opens
' its file with the system default encoding and reads line by line until ReadLine returns Nothing,
' and most of them skip lines that begin with "#". The readers share no state: each depends only
' on its arguments, PartKey or Utils.GetPrefsFolder. On failure some return False or an empty
' result quietly and others show the exception in a message box.
Imports System.IO
Imports ICAOCommon.UnitUtils

''' <summary>
''' The catalogue readers the fasteners share with the retaining rings (010, 026 link this file):
''' the norm list (under the part's key, PartKey), size codes, custom data, materials, BOM
''' templates, units and the combos they fill.
''' </summary>
Partial Module DataUtils
    ''' <summary>
    ''' Lists the norms stored under the PartKey registry key as the values Norme#0, Norme#1 and so
    ''' on. It returns True whenever no exception occurs, even if the key holds no norms, and False
    ''' only when an exception is caught.
    ''' </summary>
    Public Function populateComboNorme(ByVal cCombo As ComboBox) As Boolean

        cCombo.Items.Clear()

        Try
            Dim regEtr As Microsoft.Win32.RegistryKey
            regEtr = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\" & PartKey & "\\")

            If regEtr IsNot Nothing Then
                Dim ik As Integer = 0
                Dim strNorm As String

                ' The index counts up from 0 and the first missing or empty value ends the list,
                ' so Norme#0 and Norme#2 without Norme#1 give a single entry.
                While 1 = 1
                    strNorm = ""
                    ' GetValue yields Nothing for a missing value, and in VB a Nothing string
                    ' compares equal to "", so the Else branch ends the loop.
                    strNorm = regEtr.GetValue("Norme#" & ik)
                    If strNorm <> "" Then
                        cCombo.Items.Add(strNorm)
                    Else
                        Exit While
                    End If
                    ik += 1
                End While
            Else

                ' Without the registry key the combo still offers these two fixed norms.
                cCombo.Items.Add("UNI")
                cCombo.Items.Add("DIN")

            End If

            Return True

        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Data lines have the form "code|diameter|...". With bEqual it returns the first code whose
    ''' diameter equals dDiam. Otherwise it returns the code of the largest diameter not above
    ''' dDiam, which relies on rows sorted by ascending diameter. The result is "" when nothing
    ''' matches, the file is missing or reading fails.
    ''' </summary>
    Public Function FindCodeUsingDiameter(ByVal strFileData As String, ByVal dDiam As Double, ByVal bEqual As Boolean) As String

        FindCodeUsingDiameter = ""

        If My.Computer.FileSystem.FileExists(strFileData) Then

            Try
                Dim sr As New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType("|", Char)}
                Dim tokens() As String
                Dim dDelta As Double = 1.0E+18

                While 1 = 1

                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            If Not (line.StartsWith("<UNIT>")) Then
                                ' A non-empty line without a "|" has no tokens(1), so the lookup
                                ' throws and the catch returns "".
                                tokens = line.Split(del, StringSplitOptions.None)
                                If Not tokens(0) = "" Then

                                    If bEqual Then
                                        If Val(tokens(1)) = dDiam Then
                                            FindCodeUsingDiameter = tokens(0).Trim
                                            Exit While
                                        End If
                                    Else
                                        ' A row larger than dDiam gives a negative difference that
                                        ' always passes this test, so the inner check is what
                                        ' stops the scan. For rows M6|6, M8|8, M10|10 and dDiam 9,
                                        ' M6 leaves delta 3, M8 leaves delta 1, and M10 ends the
                                        ' loop, so the result is "M8". A repeated diameter gives
                                        ' an equal delta, so the earlier row is kept.
                                        If (dDiam - Val(tokens(1))) < dDelta Then
                                            If Val(tokens(1)) <= dDiam Then
                                                dDelta = dDiam - Val(tokens(1))
                                                FindCodeUsingDiameter = tokens(0).Trim
                                            Else
                                                Exit While
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    Else
                        Exit While
                    End If
                End While

                sr.Close()

            Catch Excp As Exception
                FindCodeUsingDiameter = ""

            End Try

        End If

    End Function

    ''' <summary>
    ''' Finds the first IPRO_BOM.INI line whose field 0 matches strINIFile, ignoring case, and whose
    ''' field 3 equals iIDComp. Field 4 of that line names a second file in the same folder, and
    ''' that file's "title=value" lines are copied into tCustoms from iStartIndex on. It returns
    ''' True if at least one pair was read. strPathINIFile is joined to file names directly, so it
    ''' must end with a path separator.
    ''' </summary>
    Public Function GetCustomDefined(ByVal strPathINIFile As String, ByVal strINIFile As String, ByVal iIDComp As Integer, ByRef tCustoms() As tCustomData, ByVal iStartIndex As Integer) As Boolean

        GetCustomDefined = False

        If My.Computer.FileSystem.FileExists(strPathINIFile + "IPRO_BOM.INI") Then
            Dim strSubFile As String = ""

            ' get from the IPRO_BOM.INI the INI file for custom defines
            Try
                Dim sr As New StreamReader(strPathINIFile & "IPRO_BOM.INI", System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {";"}
                Dim tokens() As String

                While 1 = 1
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        line = line.Replace(vbTab, "")
                        If Not (line.StartsWith("#")) Then
                            ' RemoveEmptyEntries drops empty fields, so an empty field between two
                            ' semicolons shifts every later field one position left.
                            tokens = line.Split(del, StringSplitOptions.RemoveEmptyEntries)
                            If tokens.Length > 3 Then
                                ' Val gives 0 for a non-numeric field 3, so such a line only
                                ' matches iIDComp = 0.
                                If tokens(0).Trim.ToUpper = strINIFile.ToUpper And Val(tokens(3)) = iIDComp Then
                                    If tokens.Length > 4 Then
                                        strSubFile = tokens(4).Trim
                                        ' custom data in tokens(4)
                                    End If
                                    Exit While
                                End If
                            End If
                        End If
                    Else
                        Exit While
                    End If

                End While

                sr.Close()

                If Not strSubFile = "" Then
                    ' check if this file exist
                    If My.Computer.FileSystem.FileExists(strPathINIFile + strSubFile) Then
                        ' manage each lines 
                        sr = New StreamReader(strPathINIFile & strSubFile, System.Text.Encoding.Default)

                        ' A value that itself contains "=" is cut short: "A=B=C" gives title "A"
                        ' and value "B".
                        del = New Char() {"="}

                        While 1 = 1

                            line = sr.ReadLine
                            If line IsNot Nothing Then
                                line = line.Replace(vbTab, "")
                                If Not (line.StartsWith("#")) Then
                                    tokens = line.Split(del, StringSplitOptions.RemoveEmptyEntries)
                                    If tokens.Length > 1 Then

                                        Dim iMyIndex As Integer = iStartIndex

                                        ' The array grows only when the write index reaches its
                                        ' last slot. For example, length 5 and index 4 resize it
                                        ' to 4 + 10 = 14 slots. The caller's array must already
                                        ' reach iStartIndex.
                                        If iMyIndex = (tCustoms.Length - 1) Then
                                            Array.Resize(Of tCustomData)(tCustoms, iStartIndex + 10)
                                        End If

                                        ' An entry whose title already equals the new one keeps
                                        ' its old value. A different title is replaced together
                                        ' with its value.
                                        If Not tCustoms(iMyIndex).strTitle = tokens(0).Trim Then
                                            tCustoms(iMyIndex).strTitle = tokens(0).Trim
                                            tCustoms(iMyIndex).strValue = tokens(1).Trim
                                        End If

                                        ' iStartIndex is passed ByVal, so the caller does not see
                                        ' how far the writes advanced.
                                        iStartIndex = iStartIndex + 1

                                        GetCustomDefined = True

                                    End If
                                End If
                            Else
                                Exit While
                            End If

                        End While

                        sr.Close()

                    End If
                End If

            Catch Excp As Exception
                MessageBox.Show(Excp.ToString, "IPROFasteners - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


        End If


    End Function

    ''' <summary>
    ''' Material lines have exactly three fields, "material;part number;description". The first line
    ''' whose field 0 equals strMaterial exactly (case-sensitive and untrimmed) fills strPN and
    ''' strDescr and returns True. Otherwise it returns False with the outputs unchanged, and read
    ''' errors are ignored.
    ''' </summary>
    Public Function GetMaterialInfo(ByVal strPathMatFile As String, ByVal strMaterial As String, ByRef strPN As String, _
                                ByRef strDescr As String) As Boolean

        If My.Computer.FileSystem.FileExists(strPathMatFile) Then
            Try
                Dim sr As New StreamReader(strPathMatFile, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType(";", Char)}
                Dim tokens() As String

                While 1 = 1
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            tokens = line.Split(del, StringSplitOptions.None)
                            If tokens.Length = 3 Then

                                If tokens(0) = strMaterial Then
                                    ' data found
                                    strDescr = tokens(2).Trim
                                    strPN = tokens(1).Trim
                                    GetMaterialInfo = True
                                    Exit While
                                End If

                            End If
                        End If
                    Else
                        Exit While
                    End If
                End While

                sr.Close()

            Catch Excp As Exception

            End Try
        End If

    End Function

    ''' <summary>
    ''' Uses the same line match as GetCustomDefined (field 0 against strINIFile ignoring case,
    ''' field 3 against iIDComp). Field 1 is returned as the part number and field 2 as the
    ''' description. It returns False when no line matches or the file is missing.
    ''' </summary>
    Public Function GetPartNumberAndDescription(ByVal strPathINIFile As String, ByVal strINIFile As String, ByVal iIDComp As Integer, ByRef strPN As String, ByRef strDescr As String) As Boolean
        If My.Computer.FileSystem.FileExists(strPathINIFile & "IPRO_BOM.INI") Then

            Try
                Dim sr As New StreamReader(strPathINIFile & "IPRO_BOM.INI", System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {";"}
                Dim tokens() As String

                While 1 = 1

                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        line = line.Replace(vbTab, "")
                        If Not (line.StartsWith("#")) Then
                            tokens = line.Split(del, StringSplitOptions.RemoveEmptyEntries)
                            If tokens.Length > 3 Then
                                If tokens(0).Trim.ToUpper = strINIFile.ToUpper And Val(tokens(3)) = iIDComp Then
                                    strDescr = tokens(2).Trim
                                    strPN = tokens(1).Trim
                                    If tokens.Length > 4 Then
                                        ' custom data in tokens(4)
                                    End If

                                    GetPartNumberAndDescription = True
                                    Exit While

                                End If
                            End If
                        End If
                    Else
                        Exit While
                    End If

                End While

                sr.Close()

            Catch Excp As Exception
                MessageBox.Show(Excp.ToString, "IPROFasteners - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function

    ' Verifico unit misura del file
    Public Function GetUnitOfMeasure(ByVal strPathFile As String) As ICUnit

        ' Millimetres is the result when the file is missing, has no <UNIT> line or names an
        ' unknown unit.
        GetUnitOfMeasure = ICUnit.ic_mm

        If My.Computer.FileSystem.FileExists(strPathFile) Then

            Try
                Dim sr As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType("|", Char)}
                Dim strUnit As String

                While 1 = 1
                    line = sr.ReadLine

                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            ' Only the first <UNIT> line counts, and its text is compared
                            ' case-sensitively after trimming. "<UNIT> INCHES" gives inches, while
                            ' "<UNIT>inch" leaves millimetres.
                            If (line.StartsWith("<UNIT>")) Then

                                strUnit = line.Replace("<UNIT>", "")

                                If strUnit.Trim = "INCHES" Then
                                    GetUnitOfMeasure = ICUnit.ic_inches
                                ElseIf strUnit.Trim = "MILLIMETERS" Or strUnit.Trim = "MM" Then
                                    GetUnitOfMeasure = ICUnit.ic_mm
                                ElseIf strUnit.Trim = "FEET" Then
                                    GetUnitOfMeasure = ICUnit.ic_feet
                                End If
                                Exit While
                            End If
                        End If
                    Else
                        Exit While
                    End If

                End While
                sr.Close()
            Catch Excp As Exception
                MessageBox.Show(Excp.ToString, "IPROFasteners - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Adds field 0 of each data line, skipping "#" lines and "&lt;" lines such as &lt;UNIT&gt;.
    ''' Only consecutive repeats are dropped, so codes M8, M8, M10, M8 give M8, M10, M8. It returns
    ''' True if anything was added, and False when the file is missing, nothing was added or reading
    ''' fails.
    ''' </summary>
    Public Function populateComboMisure(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean

        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strFileData) Then

            Try
                Dim sr As New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType("|", Char)}
                Dim tokens() As String
                Dim strOldMisura As String = ""

                While 1 = 1

                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        ' Tabs are removed before splitting, so a tab-padded code compares equal
                        ' to the previous one.
                        line = line.Replace(vbTab, "")
                        If Not line Is Nothing Then
                            If Not (line.StartsWith("#")) And Not (line.StartsWith("<")) Then
                                tokens = line.Split(del, StringSplitOptions.None)
                                If Not tokens(0) = "" Then
                                    If Not (tokens(0).Trim = strOldMisura) Then
                                        cCombo.Items.Add(tokens(0).Trim)
                                        strOldMisura = tokens(0).Trim
                                        populateComboMisure = True
                                    End If
                                End If
                            End If
                        End If
                    Else
                        Exit While
                    End If
                End While

                sr.Close()

            Catch Excp As Exception
                populateComboMisure = False
            End Try


        End If


    End Function

    ''' <summary>
    ''' The INI holds sections headed "[id]". It reads from the first line that starts with
    ''' "[iIDComp]" up to the next "[" line or the end of the file. Each line with exactly four "|"
    ''' fields becomes a NormativeData item, with fields 0 and 1 passed in swapped order. Lines with
    ''' other field counts are skipped.
    ''' </summary>
    Public Function populateComboNormative(ByVal strPathFileINI As String, ByVal iIDComp As Integer, ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                Dim bFind As Boolean = False

                While 1 = 1
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        ' The closing bracket is part of the match, so id 1 finds "[1]" but not
                        ' "[12]".
                        If line.StartsWith("[" & iIDComp & "]") Then
                            bFind = True
                            Exit While
                        End If
                    Else
                        Exit While
                    End If
                End While

                If bFind Then
                    While 1 = 1

                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            ' Trimming lets indented headers and comment lines be recognised by
                            ' the StartsWith checks below.
                            line = line.Trim
                            If Not (line.StartsWith("#")) Then
                                If Not (line.StartsWith("[")) Then
                                    line.Replace(vbTab, "")
                                    tokens = line.Split(del, StringSplitOptions.None)

                                    If tokens.Length = 4 Then
                                        cCombo.Items.Add(New NormativeData(tokens(1), tokens(0), tokens(2), tokens(3)))
                                        populateComboNormative = True
                                    End If
                                Else
                                    Exit While
                                End If
                            End If
                        Else
                            Exit While
                        End If

                    End While
                End If

                sr.Close()

            Catch Excp As Exception
                populateComboNormative = False
            End Try
        End If

    End Function

    ''' <summary>
    ''' Fills the combo with field 0 of each tab-separated line of Customs\Titles.dat under the
    ''' preferences folder, and an empty line adds an empty entry. It returns True once the whole
    ''' file has been read.
    ''' </summary>
    Public Function populateGridComboWithCustomNames(ByVal cCombo As ComboBox) As Boolean

        cCombo.Items.Clear()

        Dim strDir As String = Utils.GetPrefsFolder

        ' The separator is added because the folder is joined to the file name directly.
        If Not strDir.EndsWith("\") Then strDir = strDir & "\"

        Dim strFile As String = strDir & "Customs\Titles.dat"

        If My.Computer.FileSystem.FileExists(strFile) Then

            Dim sr As StreamReader = Nothing
            Try
                sr = New StreamReader(strFile, System.Text.Encoding.Default)

                Dim line As String
                Dim del As Char() = New Char() {CType(vbTab, Char)}
                Dim tokens() As String

                While 1 = 1

                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            tokens = line.Split(del, StringSplitOptions.None)
                            cCombo.Items.Add(tokens(0).Trim)
                        End If
                    Else
                        Exit While
                    End If

                End While

                populateGridComboWithCustomNames = True

            Catch Excp As Exception
                MessageBox.Show(Excp.ToString, "IPROFasteners - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The Finally block closes the reader after a failure as well as after a normal
                ' read.
                If sr IsNot Nothing Then sr.Close()
            End Try

        End If


    End Function
End Module
