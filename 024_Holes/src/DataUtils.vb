''' <summary>
''' Reads tab-separated data files under the library folder's Holes subfolder to fill combo boxes
''' and to look up hole dimensions, and it reads, appends and removes rows of saved hole settings in
''' a preferences file. The readers share one pattern: open the file with the system default
''' encoding, skip lines starting with "#", split each line, and then either collect one column or
''' stop at the first matching row. iUOM selects the "_ENG" file variant: for the populate functions
''' this happens on any nonzero value, and for the lookups and settings functions only on 1.
''' SaveHoleSettings and getHoleSettings share a fixed order of 27 columns. A new row's ID comes
''' from the last item in the dialog's settings combo, so populateComboSettings should fill that
''' combo first. Most functions catch exceptions and show them in a message box instead of raising
''' them.
''' </summary>
Module DataUtils

#Region "Combo population"

    ''' <summary>
    ''' Shows column 0 of the thread diameter file, using the metric file when iUOM is 0 and the
    ''' "_ENG" file for any other value; the result is always True because populateCombo does not
    ''' report a missing or unreadable file.
    ''' </summary>
    Public Function populateThreadDiameterCombo(cCombo As ComboBox, iUOM As Integer) As Boolean
        If iUOM = 0 Then
            Return populateCombo(cCombo, "ThreadDiameters.dat", 0)
        Else
            Return populateCombo(cCombo, "ThreadDiameters_ENG.dat", 0)
        End If
    End Function

    ''' <summary>
    ''' Shows column 1 of the GAS thread file; these are the names that getDiametroFilettatoGasValue
    ''' and getPassoFilettoGasValue later match exactly against column 1.
    ''' </summary>
    Public Function populateThreadDiameterGas(cCombo As ComboBox, iUOM As Integer) As Boolean
        If iUOM = 0 Then
            Return populateCombo(cCombo, "GASThreadDiameters.dat", 1)
        Else
            Return populateCombo(cCombo, "GASThreadDiameters_ENG.dat", 1)
        End If
    End Function

    ''' <summary>
    ''' Column 0 of the same file that getTollLabels and getTollValue read; populateCombo skips its
    ''' "&lt;Toll&gt;" header line, so only diameter rows reach the combo.
    ''' </summary>
    Public Function populateDiameterCombo(cCombo As ComboBox, iUOM As Integer) As Boolean
        If iUOM = 0 Then
            Return populateCombo(cCombo, "Diameters.dat", 0)
        Else
            Return populateCombo(cCombo, "Diameters_ENG.dat", 0)
        End If
    End Function

    ''' <summary>
    ''' Column 0 of the length table, metric when iUOM is 0 and "_ENG" otherwise.
    ''' </summary>
    Public Function populateLenghtCombo(cCombo As ComboBox, iUOM As Integer) As Boolean
        If iUOM = 0 Then
            Return populateCombo(cCombo, "Length.dat", 0)
        Else
            Return populateCombo(cCombo, "Length_ENG.dat", 0)
        End If
    End Function

    ''' <summary>
    ''' Has no unit parameter because the NPT length table exists in a single variant.
    ''' </summary>
    Public Function populateLenghtNPTCombo(cCombo As ComboBox) As Boolean
        Return populateCombo(cCombo, "NPTLength.dat", 0)
    End Function

    ''' <summary>
    ''' Column 1 of the GAS diameter file; getDiametroGasValue maps a selected entry back to the
    ''' numeric column 0 of the same row.
    ''' </summary>
    Public Function populateDiameterGas(cCombo As ComboBox, iUOM As Integer) As Boolean
        If iUOM = 0 Then
            Return populateCombo(cCombo, "GASDiameters.dat", 1)
        Else
            Return populateCombo(cCombo, "GASDiameters_ENG.dat", 1)
        End If

    End Function

    ''' <summary>
    ''' bCSink picks the countersink table over the counterbore table and iUOM picks the variant;
    ''' column 1 is listed, which is the value getIncassoValue returns as dblDInc for a matched row.
    ''' </summary>
    Public Function populateCBoreDiam(cCombo As ComboBox, bCSink As Boolean, iUOM As Integer) As Boolean
        If bCSink = False Then
            If iUOM = 0 Then
                Return populateCombo(cCombo, "CDiameters.dat", 1)
            Else
                Return populateCombo(cCombo, "CDiameters_ENG.dat", 1)
            End If
        Else
            If iUOM = 0 Then
                Return populateCombo(cCombo, "CSDiameters.dat", 1)
            Else
                Return populateCombo(cCombo, "CSDiameters_ENG.dat", 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Lists column 2 of the counterbore table, the column getIncassoValue returns as depth; it
    ''' always reads the CDiameters files, whatever the hole type.
    ''' </summary>
    Public Function populateCBoreLen(cCombo As ComboBox, iUOM As Integer) As Boolean
        If iUOM = 0 Then
            Return populateCombo(cCombo, "CDiameters.dat", 2)
        Else
            Return populateCombo(cCombo, "CDiameters_ENG.dat", 2)
        End If
    End Function

    ''' <summary>
    ''' Single file with no unit variant; column 0 only.
    ''' </summary>
    Public Function populateCounterAngle(cCombo As ComboBox) As Boolean
        Return populateCombo(cCombo, "CounterAngle.dat", 0)
    End Function

    ''' <summary>
    ''' Fills the combo with ThreadNormative objects built from the pipe-separated NPTRules.ini.
    ''' Returns True only if at least one line had four or more fields, and False if the file is
    ''' missing, has no such line, or raises an exception.
    ''' </summary>
    Public Function populateComboNorme(cCombo As ComboBox) As Boolean
        Dim bRes As Boolean
        cCombo.Items.Clear()
        Dim strFileName As String = Utils.GetLibraryDBFolder + "\Holes\NPTRules.ini"
        If My.Computer.FileSystem.FileExists(strFileName) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
                Dim strLine As String
                ' StringSplitOptions.None keeps empty fields in place, so "A||B|True" still gives
                ' four items, with items(1) empty.
                Dim chSepar() As Char = "|".ToCharArray()
                Dim ThreadNorm As ThreadNormative
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.None)
                            If items.Length > 3 Then
                                ' CBool accepts "True"/"False" or numeric text; any other fourth
                                ' field throws, the Catch shows it and returns False, and objects
                                ' added from earlier lines remain in the combo.
                                ThreadNorm = New ThreadNormative(items(0).Trim(), items(1).Trim(), items(2).Trim(), CBool(items(3).Trim()))
                                cCombo.Items.Add(ThreadNorm)
                                bRes = True
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
                If cCombo.Items.Count > 0 Then
                    ' Selecting the first entry means the combo shows a value as soon as any row
                    ' was loaded.
                    cCombo.SelectedIndex = 0
                End If
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                bRes = False
            End Try
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Loads ThreadInfo objects from the caller-named tab-separated file in the Holes folder.
    ''' Returns True once a line has loaded, and False when the file is missing, no line qualifies,
    ''' or an exception occurs.
    ''' </summary>
    Public Function populateComboNPT(cCombo As ComboBox, strFileName As String) As Boolean
        Dim bRes As Boolean
        cCombo.Items.Clear()
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\" + strFileName
        If My.Computer.FileSystem.FileExists(strFN) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = vbTab.ToCharArray()
                Dim thInfo As ThreadInfo
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            ' HOLES   Diameter
                            '         NomeFilettatura
                            '         PassoFilettatura
                            '         DiamPerForoCieco
                            '         FiletPerForoCieco
                            '         TollThroughHole
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                            ' The test needs at least six fields, indexes 0 to 5; shorter lines
                            ' are skipped silently.
                            If items.Length > 5 Then  '5 colonne letta 
                                ' The thread name (column 1) is passed before the diameter (column
                                ' 0). Val reads the leading number, always with "." as the decimal
                                ' mark and whatever the culture, and gives 0 for text with no
                                ' leading number; e.g. "6.35x" becomes 6.35.
                                thInfo = New ThreadInfo(items(1).Trim(), Val(items(0).Trim()), Val(items(2).Trim()), Val(items(3).Trim()), Val(items(4).Trim()), Val(items(5).Trim()))
                                cCombo.Items.Add(thInfo)
                                bRes = True
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
                If cCombo.Items.Count > 0 Then
                    cCombo.SelectedIndex = 0
                End If
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                bRes = False
            End Try
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Shared loader behind the populate functions: it clears the combo and adds the text of column
    ''' idxField from each data line as a plain string. It returns True in every case, so a missing
    ''' file just leaves the combo empty.
    ''' </summary>
    Private Function populateCombo(cCombo As ComboBox, strFileName As String, idxField As Integer) As Boolean
        cCombo.Items.Clear()
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\" + strFileName
        If My.Computer.FileSystem.FileExists(strFN) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = vbTab.ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        ' "<Toll>" lines carry tolerance labels, not data rows, so they are
                        ' excluded along with "#" comments.
                        If Not strLine.StartsWith("#") And Not strLine.StartsWith("<Toll>") Then
                            ' RemoveEmptyEntries collapses runs of tabs, so idxField counts
                            ' non-empty fields; e.g. "10<tab><tab>12" gives "10","12", and
                            ' idxField 1 picks "12".
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                            ' Blank lines and rows with too few fields fail this bound check and
                            ' are skipped instead of raising an index error.
                            If idxField < items.Length Then
                                cCombo.Items.Add(items(idxField))
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                ' Unlike populateComboNorme and populateComboNPT, no item is selected here;
                ' callers choose the selection.
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Return True
    End Function

#End Region

#Region "Data Reading"
    ''' <summary>
    ''' Returns columns 1 and 2 of the first row whose column 0 is at least dblDiam, through the
    ''' ByRef arguments. Rows must be in ascending diameter order for that row to be the nearest
    ''' larger size; e.g. with rows 5, 8 and 10 and dblDiam 6.5, the row for 8 is used. With no
    ''' match or no file, the result is False and the ByRef values are left unchanged.
    ''' </summary>
    Public Function getIncassoValue(dblDiam As Double, ByRef dblDInc As Double, ByRef dblDepth As Double, bCSink As Boolean, iUOM As Integer) As Boolean
        Dim bRes As Boolean
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\CDiameters.dat"
        If iUOM = 1 Then
            strFN = Utils.GetLibraryDBFolder + "\Holes\CDiameters_ENG.dat"
        End If
        ' bCSink overrides the counterbore choice made above, and iUOM 1 still selects the "_ENG"
        ' variant of the countersink table.
        If bCSink = True Then
            strFN = Utils.GetLibraryDBFolder + "\Holes\CSDiameters.dat"
            If iUOM = 1 Then
                strFN = Utils.GetLibraryDBFolder + "\Holes\CSDiameters_ENG.dat"
            End If
        End If
        If My.Computer.FileSystem.FileExists(strFN) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = vbTab.ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                            ' Comparing with >= makes an exact size match its own row.
                            If Val(items(0)) >= dblDiam Then
                                dblDInc = Val(items(1))     'cBoreDiam
                                dblDepth = Val(items(2))    'cBoreLen
                                bRes = True
                                Exit Do
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Returning from the Catch skips the Close call above, so the reader is not closed
                ' on this path.
                Return False
            End Try
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Returns the pitch in column iIdxPasso+1 of the first metric thread row whose diameter is at
    ''' least dblDiam; iIdxPasso 0 means the first pitch column. There is no unit parameter, and
    ''' exceptions, including a missing column, are ignored silently.
    ''' </summary>
    Public Function getPassoFilettoValue(dblDiam As Double, iIdxPasso As Integer) As Double
        Dim dblRes As Double = 0.0
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\ThreadDiameters.dat"
        If My.Computer.FileSystem.FileExists(strFN) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = vbTab.ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                            If Val(items(0)) >= dblDiam Then
                                dblRes = Val(items(iIdxPasso + 1))
                                Exit Do
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
            Catch ex As Exception

            End Try
            ' The fallback runs only when the file exists; then no match, a zero column or an
            ' exception gives dblDiam * 0.1111, e.g. 9 gives 0.9999. A missing file returns 0.
            If dblRes = 0.0 Then
                dblRes = dblDiam * 0.1111
            End If
        End If
        Return dblRes
    End Function

    ''' <summary>
    ''' Looks for the first row whose trimmed column 1 equals strItem exactly, case included
    ''' (strItem itself is not trimmed), and returns column 0; returns 0 when no row matches or the
    ''' file is missing.
    ''' </summary>
    Public Function getDiametroGasValue(strItem As String, iUOM As Integer) As Double
        Dim dblRes As Double
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\GASDiameters.dat"
        If iUOM = 1 Then
            strFN = Utils.GetLibraryDBFolder + "\Holes\GASDiameters_ENG.dat"
        End If

        If My.Computer.FileSystem.FileExists(strFN) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = vbTab.ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                            If items(1).Trim() = strItem Then
                                dblRes = Val(items(0))    'Diametro vero e proprio
                                Exit Do
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Return dblRes
    End Function

    ''' <summary>
    ''' Same exact-name lookup as getDiametroGasValue, but on the GAS thread table, returning the
    ''' numeric column 0 for the name shown by populateThreadDiameterGas.
    ''' </summary>
    Public Function getDiametroFilettatoGasValue(strItem As String, iUOM As Integer) As Double

        Dim dblRes As Double
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\GASThreadDiameters.dat"
        If iUOM = 1 Then
            strFN = Utils.GetLibraryDBFolder + "\Holes\GASThreadDiameters_ENG.dat"
        End If
        If My.Computer.FileSystem.FileExists(strFN) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = vbTab.ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                            If items(1).Trim() = strItem Then
                                dblRes = Val(items(0))    'Diametro vero e proprio
                                Exit Do
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Return dblRes
    End Function

    ''' <summary>
    ''' Returns column iIdxPasso+2 of the metric GAS thread row whose name matches strItem, because
    ''' columns 0 and 1 hold the diameter and the name.
    ''' </summary>
    Public Function getPassoFilettoGasValue(strItem As String, iIdxPasso As Integer) As Double
        Dim dblRes As Double = 0.0
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\GASThreadDiameters.dat"
        If My.Computer.FileSystem.FileExists(strFN) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = vbTab.ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                            If items(1).Trim() = strItem Then
                                dblRes = Val(items(iIdxPasso + 2))    'comincia da campo 2
                                Exit Do
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' This fallback sits outside the FileExists test and is a fixed 0.1111, not scaled by
        ' diameter as in getPassoFilettoValue; a missing file or an unmatched name both give
        ' 0.1111.
        If dblRes = 0.0 Then
            dblRes = 0.1111
        End If
        Return dblRes
    End Function

    ''' <summary>
    ''' Fills the combo with the words after "&lt;Toll&gt;" on the first such line and stops there.
    ''' Returns True once at least one label is added. Label n on that line lands at combo index
    ''' n-1, and getTollValue reads column iIdxToll+1 = n, so a combo index maps straight to the
    ''' matching tolerance column.
    ''' </summary>
    Public Function getTollLabels(cCombo As ComboBox, iUOM As Integer) As Boolean
        Dim bRes As Boolean = False
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\Diameters.dat"
        If iUOM = 1 Then
            strFN = Utils.GetLibraryDBFolder + "\Holes\Diameters_ENG.dat"
        End If
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFN) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = " ".ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        ' Trimming first lets a "<Toll>" line with leading whitespace still be
                        ' found; "#" lines need no separate check because they cannot start with
                        ' "<Toll>".
                        strLine = strLine.Trim()
                        If strLine <> "" Then
                            ' Tabs become spaces so one space separator handles mixed tab and
                            ' space layouts, and RemoveEmptyEntries collapses the runs.
                            strLine = strLine.Replace(vbTab, " ")
                            'Sono qui perchè mi trovo al primo campo della linea
                            If strLine.StartsWith("<Toll>") Then
                                Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                                For n = 1 To items.Length - 1
                                    cCombo.Items.Add(items(n))
                                    bRes = True
                                Next
                                Exit Do
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Returns the tolerance in column iIdxToll+1 of the first diameter row whose value is at least
    ''' dblDiam; e.g. for row "10 0.015 0.022" and iIdxToll 1 the result is 0.022. A negative index,
    ''' such as SelectedIndex -1 from a combo with no selection, returns 0 without reading the file.
    ''' </summary>
    Public Function getTollValue(dblDiam As Double, iIdxToll As Integer, iUOM As Integer) As Double
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\Diameters.dat"
        Dim dblRes As Double
        If iIdxToll >= 0 Then
            If iUOM = 1 Then
                strFN = Utils.GetLibraryDBFolder + "\Holes\Diameters_ENG.dat"
            End If
            If My.Computer.FileSystem.FileExists(strFN) = True Then
                Try
                    Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                    Dim strLine As String
                    Dim chSepar() As Char = " ".ToCharArray()
                    Do
                        strLine = objReader.ReadLine()
                        If Not strLine Is Nothing Then
                            strLine = strLine.Trim()
                            If strLine <> "" Then
                                If Not strLine.StartsWith("#") And Not strLine.StartsWith("<Toll>") Then
                                    strLine = strLine.Replace(vbTab, " ")
                                    Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                                    If Val(items(0)) >= dblDiam Then
                                        ' If the matched row lacks that column, the result stays 0
                                        ' and the search still stops, so later rows are not
                                        ' consulted.
                                        If iIdxToll + 1 < items.Length Then
                                            dblRes = Val(items(iIdxToll + 1))
                                        End If
                                        Exit Do
                                    End If
                                End If
                            End If
                        End If
                    Loop While strLine IsNot Nothing
                    objReader.Close()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
        Return dblRes
    End Function
#End Region

#Region "Combo Settings"
    ''' <summary>
    ''' Lists saved hole settings as SettingInfo items (name in column 1, ID in column 0), keeping
    ''' the order of the file; SaveHoleSettings takes the last item's ID to number the next row.
    ''' </summary>
    Public Function populateComboSettings(cCombo As ComboBox, iUOM As Integer) As Boolean
        Dim bRes As Boolean
        Dim strPrefs As String
        Dim strFileName As String
        Dim setInfo As SettingInfo
        cCombo.Items.Clear()
        strPrefs = Utils.GetPrefsFolder()
        ' The prefs path may come with or without a trailing backslash, so one is added before the
        ' file name is appended.
        If Not strPrefs.EndsWith("\") Then
            strPrefs = strPrefs & "\"
        End If
        strFileName = strPrefs & "HoleSettings.dat"
        If iUOM = 1 Then
            strFileName = strPrefs & "HoleSettings_ENG.dat"
        End If

        If My.Computer.FileSystem.FileExists(strFileName) = True Then
            Dim objReader As System.IO.StreamReader = Nothing
            Try
                objReader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = vbTab.ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            ' StringSplitOptions.None keeps empty fields, so index 1 stays the
                            ' name column that SaveHoleSettings wrote even when earlier text is
                            ' empty.
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.None)
                            ' SaveHoleSettings writes the ID with Str, which puts a leading space
                            ' before positive numbers (" 8"); Val ignores that space.
                            setInfo = New SettingInfo(items(1), CInt(Val(items(0))))
                            cCombo.Items.Add(setInfo)
                            bRes = True
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Closes the reader on the error path, because Close above is skipped when an
                ' exception occurs.
                If Not objReader Is Nothing Then
                    objReader.Close()
                End If
            End Try
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Appends one tab-separated row holding the dialog's current state, creating the file if
    ''' absent, and returns True on success. The new ID is the ID of the last item in ComboSettings
    ''' plus 1 (e.g. last 7 gives 8, an empty combo gives 1); the combo is not refreshed here.
    ''' </summary>
    Public Function SaveHoleSettings(strName As String, cDlg As dlgHoles, iUOM As Integer) As Boolean
        'Possono esserci problemi lettura scrittura di stringhe con . o ,
        'SALVA SE PRESENTE O CREA
        Dim strFileName As String
        Dim strPrefs As String

        strPrefs = Utils.GetPrefsFolder()
        If Not strPrefs.EndsWith("\") Then
            strPrefs = strPrefs & "\"
        End If
        strFileName = strPrefs & "HoleSettings.dat"
        If iUOM = 1 Then
            strFileName = strPrefs & "HoleSettings_ENG.dat"
        End If
        Dim writer As System.IO.StreamWriter = Nothing
        Dim bExist As Boolean
        If My.Computer.FileSystem.FileExists(strFileName) = True Then
            bExist = True
        Else
            bExist = False
        End If
        Dim setInfo As SettingInfo
        Dim iMaxID As Integer
        Try
            ' The existence flag is the append argument: an existing file gets a new last line,
            ' and otherwise a new file is created.
            writer = New System.IO.StreamWriter(strFileName, bExist, System.Text.Encoding.Default)
            If cDlg.ComboSettings.Items.Count > 0 Then
                ' The combo must hold SettingInfo items; any other item makes CType throw, which
                ' ends in the Catch with False.
                setInfo = CType(cDlg.ComboSettings.Items(cDlg.ComboSettings.Items.Count - 1), SettingInfo)
                iMaxID = setInfo.ID
                iMaxID += 1
            Else
                iMaxID = 1
            End If

            Dim nro As Integer
            ' Hole type code 1 to 4; getHoleSettings maps 1 to 3 back to the matching option and
            ' any other value to CDrill.
            If cDlg.OptHoleSimple.Checked = True Then
                nro = 1
            ElseIf cDlg.OptHoleCBore.Checked = True Then
                nro = 2
            ElseIf cDlg.OptHoleCSink.Checked = True Then
                nro = 3
            Else
                nro = 4 'CDrill
            End If

            ' The order of columns is the contract with getHoleSettings: 0 ID, 1 name, 2 type
            ' code, then the dialog fields up to ToggleSetC at 26. strName must not contain a tab,
            ' or every later column shifts by one.
            Dim strOut As String = Str(iMaxID) & vbTab & strName & vbTab & nro & vbTab
            strOut = strOut & cDlg.TabType.SelectedIndex & vbTab
            ' In VB, True converts to -1, so Checked * 1 writes -1 or 0; the reader treats any
            ' nonzero value as checked, so the flag round-trips.
            strOut = strOut & (cDlg.ToggleGas.Checked * 1) & vbTab
            ' Commas become dots so numbers are stored with "." as the decimal mark, e.g. "6,5" is
            ' saved as "6.5"; getHoleSettings puts this text back into the control as is.
            strOut = strOut & cDlg.ComboSTDDim.Text.Replace(",", ".") & vbTab
            strOut = strOut & cDlg.comboGasDim.Text.Replace(",", ".") & vbTab
            strOut = strOut & (cDlg.ToggleToll.Checked * 1) & vbTab
            ' SelectedIndex can be -1 when nothing is selected, and it is written that way.
            strOut = strOut & cDlg.ComboToll.SelectedIndex & vbTab
            strOut = strOut & cDlg.ComboLength.Text.Replace(",", ".") & vbTab
            strOut = strOut & (cDlg.ToggleThrough.Checked * 1) & vbTab
            strOut = strOut & (cDlg.ToggleBottomFlat.Checked * 1) & vbTab
            strOut = strOut & cDlg.ComboCounterDiameter.Text.Replace(",", ".") & vbTab
            strOut = strOut & cDlg.ComboCounterDepth.Text.Replace(",", ".") & vbTab
            strOut = strOut & cDlg.ComboCounterAngle.Text.Replace(",", ".") & vbTab
            strOut = strOut & cDlg.txtThreadDepth.Text.Replace(",", ".") & vbTab
            strOut = strOut & (cDlg.ComboPitch.SelectedIndex) & vbTab
            strOut = strOut & cDlg.txtPitch.Text.Replace(",", ".") & vbTab
            strOut = strOut & (cDlg.ToggleCallout.Checked * 1) & vbTab
            strOut = strOut & cDlg.txtCallout.Text.Replace(",", ".") & vbTab
            strOut = strOut & (cDlg.ToggleCalloutH.Checked * 1) & vbTab
            strOut = strOut & (cDlg.ToggleCalloutTD.Checked * 1) & vbTab
            strOut = strOut & (cDlg.toggleCalloutP.Checked * 1) & vbTab
            strOut = strOut & (cDlg.ToggleCalloutD1.Checked * 1) & vbTab
            strOut = strOut & (cDlg.ToggleApplyTaper.Checked * 1) & vbTab
            strOut = strOut & cDlg.ComboTaperAngle.Text.Replace(",", ".") & vbTab
            strOut = strOut & (cDlg.ToggleSetC.Checked * 1)

            ' Flush before Close pushes the line to disk before the method reports True.
            writer.WriteLine(strOut)
            writer.Flush()
            writer.Close()
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "AlvaVia - WritingSetting", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not writer Is Nothing Then
                writer.Close()
            End If
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Finds the first row whose column 0 equals iID and loads its 27 fields back into the dialog
    ''' in the order SaveHoleSettings wrote them. Returns True when found. ComboToll and ComboPitch
    ''' must already be filled, because restoring an index outside their range throws; the Catch
    ''' then leaves the fields set so far in place and returns False.
    ''' </summary>
    Public Function getHoleSettings(iID As Integer, cDlg As dlgHoles, iUOM As Integer) As Boolean
        Dim bRes As Boolean
        Dim strPrefs As String
        Dim strFileName As String
        strPrefs = Utils.GetPrefsFolder()
        If Not strPrefs.EndsWith("\") Then
            strPrefs = strPrefs & "\"
        End If
        strFileName = strPrefs & "HoleSettings.dat"
        If iUOM = 1 Then
            strFileName = strPrefs & "HoleSettings_ENG.dat"
        End If

        If My.Computer.FileSystem.FileExists(strFileName) = True Then
            Dim objReader As System.IO.StreamReader = Nothing
            Try
                objReader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
                Dim strLine As String
                Dim chSepar() As Char = vbTab.ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.None)
                            ' Val(" 8") is 8, so the leading space from Str does not prevent the
                            ' match.
                            If Val(items(0)) = iID Then
                                Dim iNro As Integer = CInt(Val(items(2)))
                                If iNro = 1 Then
                                    cDlg.OptHoleSimple.Checked = True
                                ElseIf iNro = 2 Then
                                    cDlg.OptHoleCBore.Checked = True
                                ElseIf iNro = 3 Then
                                    cDlg.OptHoleCSink.Checked = True
                                Else
                                    cDlg.OptHoleCDrill.Checked = True
                                End If
                                cDlg.TabType.SelectedIndex = CInt(Val(items(3)))
                                ' Not binds looser than =, so this reads Not (Val = 0): both -1
                                ' and 1 give a checked box.
                                cDlg.ToggleGas.Checked = (Not Val(items(4)) = 0)
                                cDlg.ComboSTDDim.Text = items(5)
                                cDlg.comboGasDim.Text = items(6)
                                cDlg.ToggleToll.Checked = (Not Val(items(7)) = 0)
                                ' A saved -1 clears the selection; any other index must exist in
                                ' the combo's current items.
                                cDlg.ComboToll.SelectedIndex = CInt(Val(items(8)))
                                cDlg.ComboLength.Text = items(9)
                                cDlg.ToggleThrough.Checked = (Not Val(items(10)) = 0)
                                cDlg.ToggleBottomFlat.Checked = (Not Val(items(11)) = 0)
                                cDlg.ComboCounterDiameter.Text = items(12)
                                cDlg.ComboCounterDepth.Text = items(13)
                                cDlg.ComboCounterAngle.Text = items(14)
                                cDlg.txtThreadDepth.Text = items(15)
                                cDlg.ComboPitch.SelectedIndex = CInt(Val(items(16)))
                                cDlg.txtPitch.Text = items(17)
                                cDlg.ToggleCallout.Checked = (Not Val(items(18)) = 0)
                                cDlg.txtCallout.Text = items(19)
                                cDlg.ToggleCalloutH.Checked = (Not Val(items(20)) = 0)
                                cDlg.ToggleCalloutTD.Checked = (Not Val(items(21)) = 0)
                                cDlg.toggleCalloutP.Checked = (Not Val(items(22)) = 0)
                                cDlg.ToggleCalloutD1.Checked = (Not Val(items(23)) = 0)
                                cDlg.ToggleApplyTaper.Checked = (Not Val(items(24)) = 0)
                                cDlg.ComboTaperAngle.Text = items(25)
                                cDlg.ToggleSetC.Checked = (Not Val(items(26)) = 0)
                                bRes = True
                                Exit Do
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not objReader Is Nothing Then
                    objReader.Close()
                End If
            End Try
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Rewrites the settings file without the rows whose ID equals iID. The steps are: remove a
    ''' stale .new and .bak, write the kept lines to .new, rename the original to .bak, then rename
    ''' .new to the original name. Returns True even when no row had that ID.
    ''' </summary>
    Public Function deleteHoleSettings(iID As Integer, iUOM As Integer) As Boolean
        Dim strPrefs As String
        Dim strFileName As String
        Dim strFNnew As String
        Dim strFNOld As String

        strPrefs = Utils.GetPrefsFolder()
        If Not strPrefs.EndsWith("\") Then
            strPrefs = strPrefs & "\"
        End If
        strFileName = "HoleSettings.dat"
        strFNnew = strPrefs & "HoleSettings.new"
        ' RenameFile takes a bare new name, not a path, so strFileName and strFNOld hold names
        ' only and the folder is added where a full path is needed.
        strFNOld = "HoleSettings.bak"
        If iUOM = 1 Then
            strFileName = "HoleSettings_ENG.dat"
            strFNnew = strPrefs & "HoleSettings_ENG.new"
            strFNOld = "HoleSettings_ENG.bak"
        End If


        Dim objReader As System.IO.StreamReader
        Dim objWriter As System.IO.StreamWriter = Nothing
        ' RenameFile throws if a file with the target name exists, so old .new and .bak files are
        ' removed first.
        If My.Computer.FileSystem.FileExists(strFNnew) = True Then
            My.Computer.FileSystem.DeleteFile(strFNnew)
        End If
        If My.Computer.FileSystem.FileExists(strPrefs & strFNOld) = True Then
            My.Computer.FileSystem.DeleteFile(strPrefs & strFNOld)
        End If
        ' The writer is created outside the Try, so a failure to open the .new file is not caught
        ' here.
        objWriter = New System.IO.StreamWriter(strFNnew, False, System.Text.Encoding.Default)
        Try
            objReader = New System.IO.StreamReader(strPrefs & strFileName, System.Text.Encoding.Default)
            Dim strLine As String
            Dim chSepar() As Char = vbTab.ToCharArray()
            Do
                strLine = objReader.ReadLine()
                If Not strLine Is Nothing Then
                    ' Comment lines are not skipped here; Val of a "#" line is 0, so they are
                    ' copied unchanged unless iID is 0.
                    Dim items() As String = strLine.Split(chSepar, StringSplitOptions.None)
                    If Val(items(0)) <> iID Then
                        objWriter.WriteLine(strLine)
                    End If
                End If
            Loop While strLine IsNot Nothing
            objReader.Close()
            objWriter.Close()
            'Ora rinomino i file
            My.Computer.FileSystem.RenameFile(strPrefs & strFileName, strFNOld)
            My.Computer.FileSystem.RenameFile(strFNnew, strFileName)
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On failure the writer is closed so the .new file is not held open; the original file
            ' has not been renamed yet unless the error came from the second rename.
            If Not objWriter Is Nothing Then
                objWriter.Close()
            End If
            Return False
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Fills the combo with the threads-per-inch columns of ThreadDiameters_ENG.dat for dDiam and
    ''' always returns True. A row whose column 0 equals dDiam adds all its later columns.
    ''' strPrecLine holds the most recent row whose diameter exceeds dDiam, and each later row with
    ''' a smaller diameter adds that stored row's columns; e.g. rows 0.375, 0.3125, 0.25 with dDiam
    ''' 0.3 store 0.375, then 0.3125, and at 0.25 add the columns of 0.3125.
    ''' </summary>
    Public Function populateComboTreadPerInches(cCombo As ComboBox, dDiam As Double) As Boolean
        cCombo.Items.Clear()
        Dim strFN As String = Utils.GetLibraryDBFolder + "\Holes\ThreadDiameters_ENG.dat"
        'Leggo la label successiva
        If My.Computer.FileSystem.FileExists(strFN) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFN, System.Text.Encoding.Default)
                Dim strLine As String
                Dim strPrecLine() As String = Nothing
                Dim chSepar() As Char = vbTab.ToCharArray()
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim items() As String = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                            ' Val on column 0 compares as Double, so an exact match needs the same
                            ' value as written in the file, e.g. "0.25" against 0.25.
                            If dDiam = Val(items(0)) Then
                                For n = 1 To items.Length - 1
                                    cCombo.Items.Add(items(n))
                                Next
                            Else
                                If dDiam > Val(items(0)) Then
                                    ' Until a larger row has been stored, strPrecLine is Nothing
                                    ' and a smaller row adds nothing.
                                    If Not strPrecLine Is Nothing Then
                                        For n = 1 To strPrecLine.Length - 1
                                            cCombo.Items.Add(strPrecLine(n))
                                        Next
                                    End If
                                Else
                                    strPrecLine = strLine.Split(chSepar, StringSplitOptions.RemoveEmptyEntries)
                                End If
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Return True
    End Function
End Module
