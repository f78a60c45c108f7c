' Loads pipe-separated text data files (one tab-separated) into WinForms combo boxes and a grid,
' or fetches a single row by its position. Most file names are joined to the folder from
' GetLibraryFolder, with a backslash added when needed; the material functions use the path
' exactly as given. Each function reads line by line until end of file, skips lines starting with
' "#", splits each line and acts only on lines of the expected shape. The index lookups repeat the
' line filter of the matching populate function, so a combo's SelectedIndex can be passed back in
' to find the same file line. Read errors are caught and mostly reported only as a False or empty
' result.
Imports System.IO
Imports System.Windows.Forms
Module DataUtils
    ''' <summary>
    ''' Returns True once at least one line is added. It returns False if the file is missing, no
    ''' line qualifies, or an exception occurs; rows added before the exception stay in the combo.
    ''' </summary>
    Public Function populateComboNormative(ByVal strFileINI As String, ByVal cCombo As System.Windows.Forms.ComboBox) As Boolean
        cCombo.Items.Clear()
        Dim strFDN As String
        'Leggi elenco soggetto a norme
        Dim strFileName As String = GetLibraryFolder()
        If Not strFileName.EndsWith("\") Then
            strFileName = strFileName & "\"
        End If
        strFDN = strFileName & strFileINI

        If My.Computer.FileSystem.FileExists(strFDN) Then

            Try
                ' Reads with the system's default ANSI encoding, so data files are expected in
                ' that code page rather than UTF-8 without BOM.
                Dim blFile As New StreamReader(strFDN, System.Text.Encoding.Default)
                Dim sLineFromFile As String
                Dim aSplit() As String
                Dim Separator() As Char = {"|"}

                Do
                    sLineFromFile = blFile.ReadLine()
                    If sLineFromFile Is Nothing Then Exit Do
                    If Not sLineFromFile.StartsWith("#") Then
                        aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                        ' Only lines with exactly five fields are used. "A|a.dat|X|Y|Z" qualifies,
                        ' while a blank line (one field) or a six-field line is ignored.
                        ' GetDataFileName and GetCompINIFields count lines with this same rule, so
                        ' their iIndex matches this combo's item order.
                        If aSplit.Length = 5 Then
                            ' The fields are passed in file order and untrimmed; the lookup
                            ' functions below trim them instead.
                            cCombo.Items.Add(New LibraryData(aSplit(0), aSplit(1), aSplit(2), aSplit(3), aSplit(4)))
                            populateComboNormative = True
                        End If
                    End If
                Loop Until sLineFromFile Is Nothing
                blFile.Close()
            Catch Ex As Exception
                populateComboNormative = False
            End Try


        End If
    End Function
    ''' <summary>
    ''' strFileData is used as a full path and is not combined with the library folder.
    ''' </summary>
    Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As System.Windows.Forms.ComboBox) As Boolean
        cCombo.Items.Clear()
        Dim strFDN As String
        'Leggi elenco materiali possibili
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Using blFile As New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim sLineFromFile As String
                Dim aSplit() As String
                Dim Separator() As Char = {"|"}
                Dim strPrevMaterial As String = ""
                Do
                    sLineFromFile = blFile.ReadLine()
                    If sLineFromFile Is Nothing Then Exit Do
                    ' Tabs are removed anywhere in the line before the prefix checks, so a
                    ' tab-indented "#" or "@" line is still skipped.
                    sLineFromFile = sLineFromFile.Replace(vbTab, "")
                    If sLineFromFile Is Nothing Then Exit Do
                    ' Lines starting with "#", "@" or "<UNIT>" are skipped; "@" and "<UNIT>" lines
                    ' are header and unit lines in the shared data file format that
                    ' populateGridData reads.
                    If Not sLineFromFile.StartsWith("#") And Not sLineFromFile.StartsWith("@") And Not sLineFromFile.StartsWith("<UNIT>") Then
                        aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                        ' Tests the untrimmed first field, so a line whose first field is only
                        ' spaces passes this check and is trimmed to an empty name.
                        If aSplit(0) <> "" Then
                            ' Only consecutive repeats are merged: names Steel, Steel, Alu, Steel
                            ' add Steel, Alu, Steel. GetMaterialInfo does not merge them, so its
                            ' index matches this combo only when no name repeats on adjacent
                            ' lines.
                            If aSplit(0).Trim <> strPrevMaterial Then
                                ' Needs at least three fields. A shorter line throws, the catch
                                ' returns False and loading stops. Val parses the leading number
                                ' with a dot decimal, so "7.85 kg" gives 7.85 and "abc" gives 0.
                                cCombo.Items.Add(New MaterialData(aSplit(0).Trim, Val(aSplit(1)), aSplit(2).Trim))
                                strPrevMaterial = aSplit(0).Trim
                                populateComboMaterial = True
                            End If
                        End If
                    End If
                Loop Until sLineFromFile Is Nothing
                End Using
            Catch Ex As Exception
                populateComboMaterial = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' iUnit is always set, to Mm by default, and changes only if a recognised "&lt;UNIT&gt;" line
    ''' is found. The grid is set up read-only in layout even when the file is missing.
    ''' </summary>
    Public Function populateGridData(ByVal strFileData As String, ByVal cGrid As DataGridView, ByRef iUnit As ICAOCommon.UnitUtils.ICUnit) As Boolean
        iUnit = ICAOCommon.UnitUtils.ICUnit.Mm
        With cGrid
            ' Starts the grid with two columns; a header line below replaces this with the
            ' header's field count.
            .ColumnCount = 2
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
        End With

        'Leggi elenco materiali possibili
        Dim strFileName As String = GetLibraryFolder()
        If Not strFileName.EndsWith("\") Then
            strFileName = strFileName & "\"
        End If
        Dim strFDN As String
        strFDN = strFileName & strFileData
        If My.Computer.FileSystem.FileExists(strFDN) Then
            Try
                Using blFile As New StreamReader(strFDN, System.Text.Encoding.Default)
                Dim sLineFromFile As String
                Dim aSplit() As String
                Dim Separator() As Char = {"|"}
                Dim iRow As Integer = 0
                Do
                    sLineFromFile = blFile.ReadLine()
                    If sLineFromFile Is Nothing Then Exit Do
                    If Not sLineFromFile.StartsWith("#") Then
                        ' Lines starting with "<" are metadata: either the unit line or the column
                        ' header. Neither creates a row.
                        If sLineFromFile.StartsWith("<") Then
                            If sLineFromFile.StartsWith("<UNIT>") Then
                                Dim str As String = sLineFromFile.Replace("<UNIT>", "")
                                ' Values are trimmed but compared case-sensitively. "<UNIT> feet"
                                ' matches nothing and leaves the previous unit.
                                If str.Trim = "INCHES" Then
                                    iUnit = ICAOCommon.UnitUtils.ICUnit.Inches
                                ElseIf str.Trim = "MILLIMETERS" Or str.Trim = "MM" Then
                                    iUnit = ICAOCommon.UnitUtils.ICUnit.Mm
                                ElseIf str.Trim = "FEET" Then
                                    iUnit = ICAOCommon.UnitUtils.ICUnit.Feet
                                End If
                            Else
                                ' A header such as "<Name|@Code|RGB>" loses its brackets and
                                ' produces columns Name, Code and RGB. The "@" prefix is removed
                                ' from the name and kept as the column Tag so other code can find
                                ' marked columns.
                                sLineFromFile = sLineFromFile.Replace(">", "")
                                sLineFromFile = sLineFromFile.Replace("<", "")
                                aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                                cGrid.ColumnCount = aSplit.Length
                                For iCol As Integer = 0 To aSplit.Length - 1
                                    If aSplit(iCol).Trim.StartsWith("@") Then
                                        cGrid.Columns.Item(iCol).Name = aSplit(iCol).Trim.Replace("@", "")
                                        cGrid.Columns.Item(iCol).Tag = "@"
                                    Else
                                        cGrid.Columns.Item(iCol).Name = aSplit(iCol).Trim
                                    End If
                                Next
                            End If
                        Else
                            ' Lines starting with "[" are section lines and produce no grid row.
                            If Not sLineFromFile.StartsWith("[") Then
                                aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)

                                aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                                ' Adds one empty row and fills it below through Rows.Count - 1. A
                                ' data line with more fields than there are columns throws in
                                ' Cells(iCol), so the catch returns False and stops reading.
                                cGrid.Rows.Add(1)

                                aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                                For iCol As Integer = 0 To aSplit.Length - 1
                                    cGrid.Rows.Item(cGrid.Rows.Count - 1).Cells(iCol).Value = aSplit(iCol).Trim
                                    ' Columns named exactly "RGB" become colour swatches.
                                    ' "300,10,20" is clamped to 255, 10, 20, shown as "255 , 10 ,
                                    ' 20" and used as the cell BackColor. With fewer than three
                                    ' parts, the cell keeps its trimmed text and gets no colour.
                                    If cGrid.Columns.Item(iCol).Name = "RGB" Then
                                        Dim strColors() As Object = aSplit(iCol).Trim.Split(",")
                                        If strColors.Length > 2 Then
                                            Try
                                                ' Val returns a Double, and assigning it to Integer
                                                ' rounds it, so "12.7" gives 13.
                                                Dim red As Integer = Val(strColors(0))
                                                Dim Green As Integer = Val(strColors(1))
                                                Dim Blue As Integer = Val(strColors(2))
                                                If red > 255 Then red = 255
                                                If Green > 255 Then Green = 255
                                                If Blue > 255 Then Blue = 255
                                                ' The text is written before the colour is built. A
                                                ' negative part makes Color.FromArgb throw, and the
                                                ' inner catch then leaves the reformatted text
                                                ' without a background colour.
                                                cGrid.Rows.Item(cGrid.Rows.Count - 1).Cells(iCol).Value = red & " , " & Green & " , " & Blue
                                                cGrid.Rows.Item(cGrid.Rows.Count - 1).Cells(iCol).Style.BackColor = Color.FromArgb(red, Green, Blue)
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    End If
                                Next
                                ' Set per data row, so True means at least one row was loaded
                                ' before any failure.
                                populateGridData = True
                            End If
                        End If
                    End If
                Loop Until sLineFromFile Is Nothing
                End Using
            Catch Ex As Exception
                populateGridData = False
            End Try
        End If
        ' Runs whether or not the file was found, so the grid always shows its reconfigured
        ' columns.
        cGrid.Refresh()
    End Function
    Public Function populateComboWithCustomNames(ByVal cCombo As System.Windows.Forms.ComboBox) As Boolean
        cCombo.Items.Clear()

        ' Path comes from the preferences folder, not the library folder, and lines are
        ' tab-separated.
        Dim strFDN As String = GetPrefsFolder() & "\Customs\Titles.dat"
        'Lettura file predefinito
        If My.Computer.FileSystem.FileExists(strFDN) Then
            Try
                Dim blFile As New StreamReader(strFDN, System.Text.Encoding.Default)
                Dim sLineFromFile As String
                Dim aSplit() As String
                Dim Separator() As Char = {vbTab}

                Do
                    sLineFromFile = blFile.ReadLine()
                    If sLineFromFile Is Nothing Then Exit Do
                    If Not sLineFromFile.StartsWith("#") Then
                        aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                        ' Adds the first trimmed field of every non-comment line, so a blank line
                        ' adds an empty item.
                        cCombo.Items.Add(aSplit(0).Trim)
                    End If
                Loop Until sLineFromFile Is Nothing
                blFile.Close()
            Catch Ex As Exception
                ' Unlike the other loaders, a read error is shown to the user in a message box.
                MessageBox.Show(Ex.ToString, "MelneTo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If
    End Function
    ''' <summary>
    ''' Returns the trimmed second field of the iIndex-th (zero-based) five-field line. With "#hdr",
    ''' "A|a.dat|x|y|z", "junk", "B|b.dat|x|y|z", index 1 returns "b.dat". Returns "" for a missing
    ''' file, an index past the end, or a read error.
    ''' </summary>
    Public Function GetDataFileName(ByVal strFileINI As String, ByVal iIndex As Integer) As String
        GetDataFileName = ""
        Dim strFileName As String = GetLibraryFolder()
        If Not strFileName.EndsWith("\") Then
            strFileName = strFileName & "\"
        End If
        Dim strFDN As String = strFileName & strFileINI
        Dim iCount As Integer = 0
        If My.Computer.FileSystem.FileExists(strFDN) Then
            Try
                Dim blFile As New StreamReader(strFDN, System.Text.Encoding.Default)
                Dim sLineFromFile As String
                Dim aSplit() As String
                Dim Separator() As Char = {"|"}

                Do
                    sLineFromFile = blFile.ReadLine()
                    If sLineFromFile Is Nothing Then Exit Do
                    If Not sLineFromFile.StartsWith("#") Then
                        aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                        If aSplit.Length = 5 Then
                            ' iCount advances only on qualifying lines, so comments and malformed
                            ' lines do not shift the index.
                            If iCount = iIndex Then
                                GetDataFileName = aSplit(1).Trim
                                Exit Do
                            Else
                                iCount = iCount + 1
                            End If
                        End If
                    End If
                Loop Until sLineFromFile Is Nothing
                blFile.Close()
            Catch Ex As Exception
            End Try


        End If
    End Function
    ''' <summary>
    ''' Fetches the same row that GetDataFileName selects. Fields 0, 2, 3 and 4 go to the ByRef
    ''' outputs; field 1 is the one GetDataFileName returns. The outputs are left unchanged unless
    ''' True is returned.
    ''' </summary>
    Public Function GetCompINIFields(ByVal strFileINI As String, ByVal iIndex As Integer, ByRef strNormaDescr As String, ByRef strPNSchema As String, ByRef strPNDescr As String, ByRef strFileMat As String) As Boolean
        GetCompINIFields = False
        Dim strFileName As String = GetLibraryFolder()
        If Not strFileName.EndsWith("\") Then
            strFileName = strFileName & "\"
        End If
        Dim strFDN As String = strFileName & strFileINI
        Dim iCount As Integer = 0
        If My.Computer.FileSystem.FileExists(strFDN) Then

            Try
                Dim blFile As New StreamReader(strFDN, System.Text.Encoding.Default)
                Dim sLineFromFile As String
                Dim aSplit() As String
                Dim Separator() As Char = {"|"}

                Do
                    sLineFromFile = blFile.ReadLine()
                    If sLineFromFile Is Nothing Then Exit Do
                    If Not sLineFromFile.StartsWith("#") Then
                        aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                        If aSplit.Length = 5 Then
                            If iCount = iIndex Then
                                strNormaDescr = aSplit(0).Trim
                                strPNSchema = aSplit(2).Trim
                                strPNDescr = aSplit(3).Trim
                                strFileMat = aSplit(4).Trim
                                GetCompINIFields = True
                                Exit Do
                            Else
                                iCount = iCount + 1
                            End If
                        End If
                    End If
                Loop Until sLineFromFile Is Nothing
                blFile.Close()
            Catch Ex As Exception
            End Try


        End If
    End Function
    ''' <summary>
    ''' Uses the same skip rules as populateComboMaterial but counts every line with a non-empty
    ''' first field, adjacent duplicates included. Returns True only when index iIdx is found;
    ''' otherwise the ByRef outputs keep their incoming values.
    ''' </summary>
    Public Function GetMaterialInfo(ByVal strFileData As String, ByVal iIdx As Integer, ByRef strMatName As String, ByRef dblDensity As Double, ByRef strTexture As String) As Boolean
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Using blFile As New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim sLineFromFile As String
                Dim aSplit() As String
                Dim Separator() As Char = {"|"}
                Dim iCount As Integer = 0
                Do
                    sLineFromFile = blFile.ReadLine()
                    If sLineFromFile Is Nothing Then Exit Do
                    sLineFromFile = sLineFromFile.Replace(vbTab, "")
                    If sLineFromFile Is Nothing Then Exit Do
                    If Not sLineFromFile.StartsWith("#") And Not sLineFromFile.StartsWith("@") And Not sLineFromFile.StartsWith("<UNIT>") Then
                        aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                        If aSplit(0) <> "" Then
                            If iCount = iIdx Then
                                strMatName = aSplit(0).Trim
                                ' A line with fewer than three fields throws here; the catch
                                ' returns False, and the outputs may already be partly assigned.
                                dblDensity = Val(aSplit(1))
                                strTexture = aSplit(2).Trim
                                GetMaterialInfo = True
                                Exit Do
                            Else
                                iCount = iCount + 1
                            End If
                        End If
                    End If
                Loop Until sLineFromFile Is Nothing
                End Using
            Catch Ex As Exception
                GetMaterialInfo = False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Every line starting with "&lt;" is treated as a header, and its first field, without
    ''' brackets, becomes strKeyName, so the last such line wins. Each other line, except "#" and
    ''' "[" lines, adds its trimmed first field as an item. strKeyName is left unchanged if no
    ''' header exists.
    ''' </summary>
    Public Function populateComboKey(ByVal strFileData As String, ByVal cCombo As System.Windows.Forms.ComboBox, ByRef strKeyName As String) As Boolean
        cCombo.Items.Clear()
        Dim strFileName As String = GetLibraryFolder()
        If Not strFileName.EndsWith("\") Then
            strFileName = strFileName & "\"
        End If
        Dim strFDN As String = strFileName & strFileData
        If My.Computer.FileSystem.FileExists(strFDN) Then

            Try
                Dim blFile As New StreamReader(strFDN, System.Text.Encoding.Default)
                Dim sLineFromFile As String
                Dim aSplit() As String
                Dim Separator() As Char = {"|"}
                Dim iRow As Integer = 0
                Dim strCurKey As String = ""

                Do
                    sLineFromFile = blFile.ReadLine()
                    If sLineFromFile Is Nothing Then Exit Do
                    If Not sLineFromFile.StartsWith("#") Then
                        If sLineFromFile.StartsWith("<") Then
                            sLineFromFile = sLineFromFile.Replace(">", "")
                            sLineFromFile = sLineFromFile.Replace("<", "")
                            aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                            strKeyName = aSplit(0).Trim
                        Else
                            If Not sLineFromFile.StartsWith("[") Then
                                aSplit = sLineFromFile.Split(Separator, StringSplitOptions.None)
                                cCombo.Items.Add(aSplit(0).Trim)
                                populateComboKey = True
                            End If
                        End If
                    End If
                Loop Until sLineFromFile Is Nothing
                blFile.Close()
            Catch Ex As Exception
                populateComboKey = False
            End Try


        End If
    End Function
    ''' <summary>
    ''' Uses only the first line that starts with "[SubKey_" followed by iIndex and contains "="
    ''' after the first character. For "[SubKey_2]=Size|S|M|L", strKeyName becomes "Size" and the
    ''' items are S, M and L.
    ''' </summary>
    Public Function populateComboSubKey(ByVal strFileData As String, ByVal cCombo As System.Windows.Forms.ComboBox, ByVal iIndex As Integer, ByRef strKeyName As String) As Boolean

        cCombo.Items.Clear()
        Dim strFileName As String = GetLibraryFolder()
        If Not strFileName.EndsWith("\") Then
            strFileName = strFileName & "\"
        End If
        Dim strFDN As String = strFileName & strFileData
        If My.Computer.FileSystem.FileExists(strFDN) Then

            Try
                Dim blFile As New StreamReader(strFDN, System.Text.Encoding.Default)
                Dim sLineFromFile As String
                Dim aSplit() As String
                Dim Separator() As Char = {"|"}
                Dim iRow As Integer = 0
                Dim strCurKey As String = ""

                Do
                    sLineFromFile = blFile.ReadLine()
                    If sLineFromFile Is Nothing Then Exit Do
                    If Not sLineFromFile.StartsWith("#") Then
                        If sLineFromFile.StartsWith("[SubKey_" & iIndex) Then
                            Dim iPos As Integer = sLineFromFile.IndexOf("=")
                            If iPos > 0 Then
                                ' Text after the first "=" is trimmed and split. Its first field
                                ' is the key name, and every later field becomes a combo item.
                                aSplit = sLineFromFile.Substring(iPos + 1).Trim.Split(Separator, StringSplitOptions.None)
                                If aSplit.Length > 0 Then

                                    strKeyName = aSplit(0).Trim
                                    For i As Integer = 1 To aSplit.Length - 1
                                        cCombo.Items.Add(aSplit(i).Trim)
                                    Next
                                    populateComboSubKey = True
                                    ' Stops at the first matching line, so later lines with the
                                    ' same prefix are ignored. If no line matches, the combo stays
                                    ' empty and the function returns False.
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop Until sLineFromFile Is Nothing
                blFile.Close()
            Catch Ex As Exception
                populateComboSubKey = False
            End Try


        End If
    End Function
End Module
