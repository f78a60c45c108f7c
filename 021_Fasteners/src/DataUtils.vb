' Reads the fastener library's plain-text data files and turns them into dialog state and numeric
' lookups. Norm INI files use "[n]" section headers, each followed by a pipe-separated data row.
' The UpdateUIIcons family walks those sections in ascending order to show or hide the option
' buttons of dlgFasteners or dlgAssembly and to fill the nut list. Tabular .dat files are scanned
' for the first row whose leading diameter reaches a requested value, giving a thread pitch, a
' tolerance or a countersink. Other readers match component rows by code, materials by name and
' custom elements by id. Each function opens and scans its own reader, and none of the functions
' shown keeps state between calls.
Imports Infragistics
Imports Infragistics.Win.UltraWinListView
Imports System.IO
Imports ICAOCommon.UnitUtils

Partial Module DataUtils


    ''' <summary>
    ''' Looks for the row whose first pipe field equals strDataFile and returns its second and third
    ''' fields through strNorma and strDescr. A row counts only when it splits into exactly four
    ''' fields. The return value is True on a match and False when an exception is caught. The ByRef
    ''' outputs are written only on a match, so callers keep their previous values otherwise.
    ''' </summary>
    Public Function GetNormeInfoFromIni(ByVal strPathFileINI As String, ByVal strDataFile As String, ByRef strNorma As String, ByRef strDescr As String) As Boolean

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                ' Encoding.Default is the machine's ANSI code page, so accented text in the INI is
                ' decoded with the local system code page rather than UTF-8.
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String

                While 1 = 1
                    ' The line is trimmed before the prefix test, so an indented row still matches
                    ' strDataFile.
                    line = sr.ReadLine.Trim

                    If line IsNot Nothing Then
                        ' StartsWith is only a cheap pre-filter. The exact comparison below
                        ' rejects rows whose key merely begins with strDataFile, e.g. key "A1"
                        ' against the row "A10|…".
                        If line.StartsWith(strDataFile) Then
                            line.Replace(vbTab, "")
                            tokens = line.Split(del, StringSplitOptions.None)

                            ' Four fields means three pipes, e.g. "key|norm|description|extra".
                            ' Only fields 1 and 2 are returned; the fourth is required but not
                            ' read.
                            If tokens.Length = 4 Then
                                ' Token 0 is trimmed, so spaces around the key before the first
                                ' pipe do not prevent a match.
                                If strDataFile = tokens(0).Trim Then
                                    GetNormeInfoFromIni = True
                                    strNorma = tokens(1).Trim
                                    strDescr = tokens(2).Trim
                                    ' Only the first matching row is used; later duplicates of the
                                    ' same key are never read.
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
                ' A caught exception forces False, even if a match had already been stored in the
                ' ByRef outputs before the failure.
                GetNormeInfoFromIni = False
            End Try
        End If

    End Function


    ''' <summary>
    ''' Dispatches on the family index of dlgFasteners: 0 bolts, 1 screws, 2 the ND screws, 3
    ''' washers, 4 nuts. Any other index runs no branch and returns False, the Boolean default. The
    ''' dlgAssembly overload further down is chosen by VB overload resolution from the dialog's
    ''' type.
    ''' </summary>
    Public Function UpdateUIIcons(ByVal strPathFileINI As String, ByVal iIDFamily As Integer, ByVal cDialog As dlgFasteners) As Boolean

        Select Case iIDFamily
            Case 0
                UpdateUIIcons = UpdateUIIconsBolt(strPathFileINI, cDialog)
            Case 1
                UpdateUIIcons = UpdateUIIconsScrew(strPathFileINI, cDialog)
            Case 2
                UpdateUIIcons = UpdateUIIconsScrewND(strPathFileINI, cDialog)
            Case 3
                UpdateUIIcons = UpdateUIIconsWasher(strPathFileINI, cDialog)
            Case 4
                ' Nuts go through the shared Friend routine, which also fills the list view. The
                ' array order matters: section [n] of the INI drives element n-1, so OptNut0
                ' answers section [1] and OptNut9 answers section [10].
                UpdateUIIcons = UpdateUIIconsNut(strPathFileINI, cDialog.UltraListViewNuts, {cDialog.OptNut0, cDialog.OptNut1, cDialog.OptNut2, cDialog.OptNut3, cDialog.OptNut4, cDialog.OptNut5, cDialog.OptNut6, cDialog.OptNut7, cDialog.OptNut8, cDialog.OptNut9})
        End Select

    End Function

    ''' <summary>
    ''' Shows or hides OptBolt0..OptBolt9 according to sections [1]..[10] of the norm INI. Each
    ''' section is sought forward from the reader's current position, so sections must appear in
    ''' ascending order. The scan ends at the first section number that cannot be found, which
    ''' leaves that button and all later ones unchanged. The result is False when any found
    ''' section's data row does not split into four fields.
    ''' </summary>
    Private Function UpdateUIIconsBolt(ByVal strPathFileINI As String, ByVal cDialog As dlgFasteners) As Boolean

        UpdateUIIconsBolt = True

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                ' A single reader is shared by all sections, so each search for "[n]" resumes just
                ' after the previous section's data row.
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                ' The section number starts at 1, while the buttons are numbered from 0; the
                ' Select below maps section n to OptBolt(n-1).
                Dim iNum As Integer = 1

                While 1 = 1
                    ' The flag is reset for every section, so the outer loop can tell a found
                    ' header apart from reaching end of file.
                    Dim bFind As Boolean = False

                    While 1 = 1
                        ' This line is not trimmed, so a header must begin in column 0 to be
                        ' recognised.
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            ' The closing bracket keeps section numbers apart: "[10]" does not
                            ' start with "[1]" because the character after the 1 is "0", not "]".
                            If line.StartsWith("[" & iNum & "]") Then
                                bFind = True
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    If bFind Then
                        Dim bVisOpt As Boolean = False
                        ' Only the line immediately after the header is examined. A blank line or
                        ' a note placed between them makes the section fail the four-field test.
                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            ' A data row starting with "#" leaves bVisOpt False, which hides the
                            ' button, but it does not clear the return value. Commenting out a row
                            ' therefore hides the item without reporting a format problem.
                            If Not (line.StartsWith("#")) Then
                                line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)
                                ' Exactly four pipe fields make the item available; any other
                                ' count hides it.
                                If tokens.Length = 4 Then

                                    bVisOpt = True

                                Else
                                    bVisOpt = False
                                    ' A malformed row hides its button and marks the result False,
                                    ' but scanning goes on with the next section.
                                    UpdateUIIconsBolt = False
                                End If
                            End If
                        End If

                        ' The button is chosen by section number, so section [3] controls OptBolt2
                        ' no matter where that section sits in the file.
                        Select Case iNum
                            Case 1
                                cDialog.OptBolt0.Visible = bVisOpt
                            Case 2
                                cDialog.OptBolt1.Visible = bVisOpt
                            Case 3
                                cDialog.OptBolt2.Visible = bVisOpt
                            Case 4
                                cDialog.OptBolt3.Visible = bVisOpt
                            Case 5
                                cDialog.OptBolt4.Visible = bVisOpt
                            Case 6
                                cDialog.OptBolt5.Visible = bVisOpt
                            Case 7
                                cDialog.OptBolt6.Visible = bVisOpt
                            Case 8
                                cDialog.OptBolt7.Visible = bVisOpt
                            Case 9
                                cDialog.OptBolt8.Visible = bVisOpt
                            Case 10
                                cDialog.OptBolt9.Visible = bVisOpt
                        End Select

                        iNum += 1
                        ' Ten sections match the ten bolt buttons; anything past [10] is never
                        ' read.
                        If iNum > 10 Then Exit While
                    Else
                        ' A missing section number ends the scan. For example, with [1], [2] and
                        ' [4] present, [3] is searched to end of file, the loop stops, and [4] is
                        ' never applied.
                        Exit While
                    End If

                End While

                sr.Close()

            Catch Excp As Exception

            End Try

        End If

    End Function

    ''' <summary>
    ''' Applies the same section-by-section scan as the bolt routine to the screw option buttons,
    ''' for up to 17 sections. The scan reads forward only, stops at the first missing section
    ''' number, and returns False when a found section's data row lacks exactly four fields.
    ''' </summary>
    Private Function UpdateUIIconsScrew(ByVal strPathFileINI As String, ByVal cDialog As dlgFasteners) As Boolean

        UpdateUIIconsScrew = True

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                ' The section counter again starts at 1; the Select maps section n onto the button
                ' whose suffix is n-1 for sections 1 to 16.
                Dim iNum As Integer = 1

                While 1 = 1
                    Dim bFind As Boolean = False

                    While 1 = 1
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            ' The header is matched at the start of the raw, untrimmed line, so
                            ' "[n]" must begin in the first column.
                            If line.StartsWith("[" & iNum & "]") Then
                                bFind = True
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    If bFind Then
                        Dim bVisOpt As Boolean = False
                        ' As with bolts, visibility depends solely on the row immediately after
                        ' the header.
                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            If Not (line.StartsWith("#")) Then
                                line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)
                                If tokens.Length = 4 Then

                                    bVisOpt = True

                                Else
                                    bVisOpt = False
                                    ' A wrong field count both hides the button and makes the
                                    ' whole call report False.
                                    UpdateUIIconsScrew = False
                                End If
                            End If
                        End If

                        Select Case iNum
                            Case 1
                                cDialog.OptScrew0.Visible = bVisOpt
                            Case 2
                                cDialog.OptScrew1.Visible = bVisOpt
                            Case 3
                                cDialog.OptScrew2.Visible = bVisOpt
                            Case 4
                                cDialog.OptScrew3.Visible = bVisOpt
                            Case 5
                                cDialog.OptScrew4.Visible = bVisOpt
                            Case 6
                                cDialog.OptScrew5.Visible = bVisOpt
                            Case 7
                                cDialog.OptScrew6.Visible = bVisOpt
                            Case 8
                                cDialog.OptScrew7.Visible = bVisOpt
                            Case 9
                                cDialog.OptScrew8.Visible = bVisOpt
                            Case 10
                                cDialog.OptScrew9.Visible = bVisOpt
                            Case 11
                                cDialog.OptScrew10.Visible = bVisOpt
                            Case 12
                                cDialog.OptScrew11.Visible = bVisOpt
                            Case 13
                                cDialog.OptScrew12.Visible = bVisOpt
                            Case 14
                                cDialog.OptScrew13.Visible = bVisOpt
                            Case 15
                                cDialog.OptScrew14.Visible = bVisOpt
                            Case 16
                                cDialog.OptScrew15.Visible = bVisOpt
                            Case 17
                                cDialog.OptScrew15.Visible = bVisOpt

                        End Select

                        iNum += 1
                        ' The scan is capped at seventeen sections.
                        If iNum > 17 Then Exit While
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
    ''' Runs the same forward section scan for the ND screw buttons OptScrewND0..OptScrewND8,
    ''' sections [1]..[9]. Buttons for sections that are never reached keep their current
    ''' visibility.
    ''' </summary>
    Private Function UpdateUIIconsScrewND(ByVal strPathFileINI As String, ByVal cDialog As dlgFasteners) As Boolean

        UpdateUIIconsScrewND = True

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                Dim iNum As Integer = 1

                While 1 = 1
                    Dim bFind As Boolean = False

                    While 1 = 1
                        ' The search resumes from wherever the previous section left the reader,
                        ' so out-of-order headers are skipped over.
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            If line.StartsWith("[" & iNum & "]") Then
                                bFind = True
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    If bFind Then
                        Dim bVisOpt As Boolean = False
                        ' The row directly after the header decides the button's visibility.
                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            If Not (line.StartsWith("#")) Then
                                line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)
                                If tokens.Length = 4 Then

                                    bVisOpt = True

                                Else
                                    bVisOpt = False
                                    ' A data row without exactly four fields hides its button and
                                    ' turns the result False; later sections are still processed.
                                    UpdateUIIconsScrewND = False
                                End If
                            End If
                        End If

                        Select Case iNum
                            Case 1
                                cDialog.OptScrewND0.Visible = bVisOpt
                            Case 2
                                cDialog.OptScrewND1.Visible = bVisOpt
                            Case 3
                                cDialog.OptScrewND2.Visible = bVisOpt
                            Case 4
                                cDialog.OptScrewND3.Visible = bVisOpt
                            Case 5
                                cDialog.OptScrewND4.Visible = bVisOpt
                            Case 6
                                cDialog.OptScrewND5.Visible = bVisOpt
                            Case 7
                                cDialog.OptScrewND6.Visible = bVisOpt
                            Case 8
                                cDialog.OptScrewND7.Visible = bVisOpt
                            Case 9
                                cDialog.OptScrewND8.Visible = bVisOpt

                        End Select

                        iNum += 1
                        ' Nine sections, one for each ND screw button.
                        If iNum > 9 Then Exit While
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
    ''' Runs the same forward section scan for the washer buttons OptWasher0..OptWasher7, sections
    ''' [1]..[8] of the washer norm INI.
    ''' </summary>
    Private Function UpdateUIIconsWasher(ByVal strPathFileINI As String, ByVal cDialog As dlgFasteners) As Boolean

        UpdateUIIconsWasher = True

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                Dim iNum As Integer = 1

                While 1 = 1
                    Dim bFind As Boolean = False

                    While 1 = 1
                        ' The raw line is tested, so a header indented by spaces is not found, and
                        ' the scan may end early.
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            If line.StartsWith("[" & iNum & "]") Then
                                bFind = True
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    If bFind Then
                        Dim bVisOpt As Boolean = False
                        ' Only the first line after the header is parsed.
                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            If Not (line.StartsWith("#")) Then
                                line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)
                                If tokens.Length = 4 Then

                                    bVisOpt = True

                                Else
                                    bVisOpt = False
                                    ' A malformed row reports False but does not stop later
                                    ' sections from being applied.
                                    UpdateUIIconsWasher = False
                                End If
                            End If
                        End If

                        Select Case iNum
                            Case 1
                                cDialog.OptWasher0.Visible = bVisOpt
                            Case 2
                                cDialog.OptWasher1.Visible = bVisOpt
                            Case 3
                                cDialog.OptWasher2.Visible = bVisOpt
                            Case 4
                                cDialog.OptWasher3.Visible = bVisOpt
                            Case 5
                                cDialog.OptWasher4.Visible = bVisOpt
                            Case 6
                                cDialog.OptWasher5.Visible = bVisOpt
                            Case 7
                                cDialog.OptWasher6.Visible = bVisOpt
                            Case 8
                                cDialog.OptWasher7.Visible = bVisOpt
                        End Select

                        iNum += 1
                        ' Eight sections, matching the eight washer buttons.
                        If iNum > 8 Then Exit While
                    Else
                        Exit While
                    End If

                End While

                sr.Close()

            Catch Excp As Exception

            End Try

        End If


    End Function

    ''' <summary>A nut list: one item per section of the norm's Nuts.ini, its type in the Tag (UpdateUIIconsNut labels them).</summary>
    Private Sub populateListNuts(ByVal cList As UltraListView, ByVal strIni As String)
        ' The list is cleared first, so repeated calls do not accumulate items.
        cList.Items.Clear()
        ' With no file the list stays empty; UpdateUIIconsNut then skips its own scan, because it
        ' checks the same path.
        If Not My.Computer.FileSystem.FileExists(strIni) Then Exit Sub
        For Each strLine As String In IO.File.ReadAllLines(strIni, System.Text.Encoding.Default)
            ' Any line that begins with "[" and contains "]" becomes one item, in file order. The
            ' item count therefore equals the header count, and UpdateUIIconsNut indexes items by
            ' position on that basis.
            If strLine.StartsWith("[") And strLine.Contains("]") Then
                ' Val reads the leading digits after the bracket and stops at "]": "[7]" gives 7,
                ' and a header with no digits gives 0.
                Dim iType As Integer = CInt(Val(strLine.Substring(1)))
                ' The initial caption is the resource text plus the type number; UpdateUIIconsNut
                ' later replaces it with the norm's description when the section's data row is
                ' valid.
                Dim cItem As New UltraListViewItem(My.Resources.SN_NUT & " " & iType, Nothing)
                cItem.Tag = iType
                cList.Items.Add(cItem)
            End If
        Next
    End Sub

    ''' <summary>The nut types of dlgFasteners (its option buttons and list) or of a list alone (aOpt Nothing); the list is filled first (populateListNuts).</summary>
    Friend Function UpdateUIIconsNut(ByVal strPathFileINI As String, ByVal cList As UltraListView, ByVal aOpt() As RadioButton) As Boolean

        ' The result starts as True and turns False only when a found section's data row has the
        ' wrong field count.
        UpdateUIIconsNut = True
        ' The list must be filled before the scan, because each section writes to cList.Items(iNum
        ' - 1). Section [n] lines up with item n-1 only when the headers in the file run [1], [2],
        ' … in order.
        populateListNuts(cList, strPathFileINI)

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                ' A second reader is opened on the same file that populateListNuts has just read
                ' completely.
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                Dim iNum As Integer = 1

                While 1 = 1
                    Dim bFind As Boolean = False

                    While 1 = 1
                        ' The header search continues forward from the previous section, as in the
                        ' other family scans.
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            If line.StartsWith("[" & iNum & "]") Then
                                bFind = True
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    If bFind Then
                        Dim bVisOpt As Boolean = False
                        Dim strLabel As String = ""
                        ' The description for the item comes from the line right after the header.
                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            If Not (line.StartsWith("#")) Then
                                line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)
                                If tokens.Length = 4 Then
                                    ' Field 2 of "key|norm|description|extra" becomes the visible
                                    ' caption of the list item.
                                    strLabel = tokens(2).Trim
                                    bVisOpt = True

                                Else
                                    bVisOpt = False
                                    UpdateUIIconsNut = False
                                End If
                            End If
                        End If

                        ' The caption is replaced only for a valid row with a non-empty
                        ' description. Otherwise the item keeps its resource caption and type
                        ' number.
                        If bVisOpt And strLabel <> "" Then
                            ' The list holds one item per section (populateListNuts).
                            cList.Items(iNum - 1).Value = strLabel
                        End If

                        ' With aOpt Nothing only the list is updated. When an array is passed it
                        ' needs at least as many elements as the sections processed (up to ten),
                        ' or the index error is swallowed by the Catch and the scan ends there.
                        If aOpt IsNot Nothing Then aOpt(iNum - 1).Visible = bVisOpt
                        ' The list item follows the same visibility as the option button, so a
                        ' commented or malformed section disappears from both.
                        cList.Items(iNum - 1).Visible = bVisOpt

                        iNum += 1
                        ' Ten sections at most, matching the ten-element button array built by
                        ' UpdateUIIcons.
                        If iNum > 10 Then Exit While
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
    ''' Dispatches the family index for dlgAssembly. Index 2 has an empty branch here and returns
    ''' False without touching the dialog, as does any index outside 0..4.
    ''' </summary>
    Public Function UpdateUIIcons(ByVal strPathFileINI As String, ByVal iIDFamily As Integer, ByVal cDialog As dlgAssembly) As Boolean

        Select Case iIDFamily
            Case 0
                UpdateUIIcons = UpdateUIIconsBolt(strPathFileINI, cDialog)

            Case 1
                UpdateUIIcons = UpdateUIIconsScrew(strPathFileINI, cDialog)


            Case 2


            Case 3
                UpdateUIIcons = UpdateUIIconsWasher(strPathFileINI, cDialog)

            Case 4
                UpdateUIIcons = UpdateUIIconsNut(strPathFileINI, cDialog)
        End Select

    End Function

    ''' <summary>
    ''' Applies the forward section scan to dlgAssembly, where only sections [1], [2] and [4] drive
    ''' buttons (OptBolt0, OptBolt1 and OptBolt3). Other sections up to [10] are read but change
    ''' nothing. In this version the result turns False only when one of those three buttons ends up
    ''' hidden. That includes a "#" row, not just a wrong field count.
    ''' </summary>
    Private Function UpdateUIIconsBolt(ByVal strPathFileINI As String, ByVal cDialog As dlgAssembly) As Boolean

        UpdateUIIconsBolt = True

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                Dim iNum As Integer = 1

                While 1 = 1
                    Dim bFind As Boolean = False

                    While 1 = 1
                        ' Headers are matched on the untrimmed line in ascending order; a gap in
                        ' the numbering ends the scan before later sections are applied.
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            If line.StartsWith("[" & iNum & "]") Then
                                bFind = True
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    If bFind Then
                        Dim bVisOpt As Boolean = False
                        ' Only the row straight after the header counts.
                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            If Not (line.StartsWith("#")) Then
                                line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)
                                If tokens.Length = 4 Then
                                    bVisOpt = True
                                Else
                                    ' Unlike the dlgFasteners routine, a bad field count does not
                                    ' by itself change the result. A malformed row in a section
                                    ' without a button, e.g. [3], leaves the return value True.
                                    bVisOpt = False
                                End If
                            End If
                        End If

                        ' Sections 3 and 5 to 10 have no Case, so they advance the counter without
                        ' effect.
                        Select Case iNum
                            Case 1
                                cDialog.OptBolt0.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsBolt = False
                            Case 2
                                cDialog.OptBolt1.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsBolt = False
                            Case 4
                                cDialog.OptBolt3.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsBolt = False
                        End Select

                        iNum += 1
                        ' The scan still walks up to ten sections, although only three of them
                        ' have buttons.
                        If iNum > 10 Then Exit While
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
    ''' Runs the forward scan for the dlgAssembly screw buttons OptScrew0..OptScrew14 over sections
    ''' [1]..[16]. The result becomes False both when a row has the wrong field count and when a
    ''' button ends up hidden for any reason, including a "#" row.
    ''' </summary>
    Private Function UpdateUIIconsScrew(ByVal strPathFileINI As String, ByVal cDialog As dlgAssembly) As Boolean

        UpdateUIIconsScrew = True

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                Dim iNum As Integer = 1

                While 1 = 1
                    Dim bFind As Boolean = False

                    While 1 = 1
                        ' The section search resumes after the previous data row, so headers must
                        ' be in ascending order.
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            If line.StartsWith("[" & iNum & "]") Then
                                bFind = True
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    If bFind Then
                        Dim bVisOpt As Boolean = False
                        ' The line immediately after the header decides visibility.
                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            If Not (line.StartsWith("#")) Then
                                line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)
                                If tokens.Length = 4 Then
                                    bVisOpt = True
                                Else
                                    bVisOpt = False
                                    ' A wrong field count marks False here, and the Case below
                                    ' marks it again when that section has a button.
                                    UpdateUIIconsScrew = False
                                End If
                            End If
                        End If

                        ' Section n maps to OptScrew(n-1) for n from 1 to 15. Section 16 has an
                        ' empty Case and only advances the counter.
                        Select Case iNum
                            Case 1
                                cDialog.OptScrew0.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 2
                                cDialog.OptScrew1.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 3
                                cDialog.OptScrew2.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 4
                                cDialog.OptScrew3.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 5
                                cDialog.OptScrew4.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 6
                                cDialog.OptScrew5.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 7
                                cDialog.OptScrew6.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 8
                                cDialog.OptScrew7.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 9
                                cDialog.OptScrew8.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 10
                                cDialog.OptScrew9.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 11
                                cDialog.OptScrew10.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 12
                                cDialog.OptScrew11.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 13
                                cDialog.OptScrew12.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 14
                                cDialog.OptScrew13.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 15
                                cDialog.OptScrew14.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsScrew = False
                            Case 16
                        End Select

                        iNum += 1
                        ' Sixteen sections are read, one more than there are screw buttons.
                        If iNum > 16 Then Exit While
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
    ''' Runs the forward scan for the dlgAssembly washers, where each section controls four buttons
    ''' at once. These are the 1_, 2_, 1A_ and 2A_ variants with the same suffix. Sections [1] to
    ''' [3] drive suffixes 0 to 2, [8] drives suffix 7, and [4] to [7] have empty branches. The
    ''' result turns False on a malformed row or on any hidden button group.
    ''' </summary>
    Private Function UpdateUIIconsWasher(ByVal strPathFileINI As String, ByVal cDialog As dlgAssembly) As Boolean

        UpdateUIIconsWasher = True

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                Dim iNum As Integer = 1

                While 1 = 1
                    Dim bFind As Boolean = False

                    While 1 = 1
                        ' The header search resumes from the previous section's position; a
                        ' missing section number ends the scan.
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            If line.StartsWith("[" & iNum & "]") Then
                                bFind = True
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    If bFind Then
                        Dim bVisOpt As Boolean = False
                        ' Only the row immediately after the header is parsed.
                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            If Not (line.StartsWith("#")) Then
                                line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)
                                If tokens.Length = 4 Then
                                    bVisOpt = True
                                Else
                                    bVisOpt = False
                                    ' A malformed row reports False even for sections 4 to 7,
                                    ' which have no buttons.
                                    UpdateUIIconsWasher = False
                                End If
                            End If
                        End If

                        ' All four washer buttons of a group share one visibility, so they appear
                        ' or disappear together.
                        Select Case iNum
                            Case 1
                                cDialog.OptWasher1_0.Visible = bVisOpt
                                cDialog.OptWasher2_0.Visible = bVisOpt
                                cDialog.OptWasher1A_0.Visible = bVisOpt
                                cDialog.OptWasher2A_0.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsWasher = False
                            Case 2
                                cDialog.OptWasher1_1.Visible = bVisOpt
                                cDialog.OptWasher2_1.Visible = bVisOpt
                                cDialog.OptWasher1A_1.Visible = bVisOpt
                                cDialog.OptWasher2A_1.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsWasher = False
                            Case 3
                                cDialog.OptWasher1_2.Visible = bVisOpt
                                cDialog.OptWasher2_2.Visible = bVisOpt
                                cDialog.OptWasher1A_2.Visible = bVisOpt
                                cDialog.OptWasher2A_2.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsWasher = False

                            Case 4

                            Case 5

                            Case 6

                            Case 7

                            Case 8
                                cDialog.OptWasher1_7.Visible = bVisOpt
                                cDialog.OptWasher2_7.Visible = bVisOpt
                                cDialog.OptWasher1A_7.Visible = bVisOpt
                                cDialog.OptWasher2A_7.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsWasher = False
                        End Select

                        iNum += 1
                        ' Eight sections are scanned, so section [8] is reached only when [1] to
                        ' [7] are all present in order.
                        If iNum > 8 Then Exit While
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
    ''' Runs the forward scan for the dlgAssembly nut buttons over sections [1]..[10]. Sections 1 to
    ''' 3 drive OptNut0..OptNut2 and sections 5 to 9 drive OptNut4..OptNut8. Sections 4 and 10 only
    ''' advance the counter. The result is False when a row is malformed or a mapped button ends up
    ''' hidden.
    ''' </summary>
    Private Function UpdateUIIconsNut(ByVal strPathFileINI As String, ByVal cDialog As dlgAssembly) As Boolean

        UpdateUIIconsNut = True

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                Dim iNum As Integer = 1

                While 1 = 1
                    Dim bFind As Boolean = False

                    While 1 = 1
                        ' Headers are matched on the raw line, in ascending order, from the
                        ' reader's current position.
                        line = sr.ReadLine
                        If line IsNot Nothing Then
                            If line.StartsWith("[" & iNum & "]") Then
                                bFind = True
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While

                    If bFind Then
                        Dim bVisOpt As Boolean = False
                        Dim strLabel As String = ""
                        ' The row after the header is the only one considered.
                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            If Not (line.StartsWith("#")) Then
                                line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)
                                If tokens.Length = 4 Then
                                    strLabel = tokens(2).Trim
                                    bVisOpt = True
                                Else
                                    bVisOpt = False
                                    ' A wrong field count marks False even for sections that have
                                    ' no button.
                                    UpdateUIIconsNut = False
                                End If
                            End If
                        End If

                        ' Each Case sets visibility before reporting, so a hidden button always
                        ' leaves the result False here.
                        Select Case iNum
                            Case 1
                                cDialog.OptNut0.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsNut = False
                            Case 2
                                cDialog.OptNut1.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsNut = False
                            Case 3
                                cDialog.OptNut2.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsNut = False
                            Case 4
                            Case 5
                                cDialog.OptNut4.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsNut = False
                            Case 6
                                cDialog.OptNut5.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsNut = False
                            Case 7
                                cDialog.OptNut6.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsNut = False
                            Case 8
                                cDialog.OptNut7.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsNut = False
                            Case 9
                                cDialog.OptNut8.Visible = bVisOpt
                                If bVisOpt = False Then UpdateUIIconsNut = False
                        End Select

                        iNum += 1
                        ' Ten sections are read in total.
                        If iNum > 10 Then Exit While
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
    ''' Looks up a thread pitch in the tab-separated ThreadDiameters.dat under the norm folder. It
    ''' takes the first non-comment row whose first column is at least dblDiam and returns column
    ''' iIdxPasso + 1. Rows must therefore be sorted by ascending diameter to give the nearest size
    ''' at or above the request. Example: with rows "8 1.25 1" and "10 1.5 1.25", dblDiam 9 and
    ''' iIdxPasso 1 skip the 8 row and return 1.25.
    ''' </summary>
    Public Function getPassoFilettoValue(ByVal dblDiam As Double, ByVal iIdxPasso As Integer) As Double

        ' The result starts at 0.0. A missing file leaves it there, because the fallback below
        ' sits inside the existence check.
        getPassoFilettoValue = 0.0

        ' GetNormeFolder is expected without a trailing backslash, since the relative path adds
        ' its own.
        Dim strFilePath As String = Utils.GetNormeFolder & "\Norme\Holes\ThreadDiameters.dat"

        If My.Computer.FileSystem.FileExists(strFilePath) Then

            Try
                Dim sr As New StreamReader(strFilePath, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {vbTab}
                Dim tokens() As String

                While 1 = 1

                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            ' RemoveEmptyEntries collapses runs of tabs, so columns may be padded
                            ' with several tabs without shifting the pitch index.
                            tokens = line.Split(del, StringSplitOptions.RemoveEmptyEntries)


                            ' Val reads the leading number with "." as the decimal separator,
                            ' whatever the regional settings. An empty line or a row with too few
                            ' columns throws inside the Try, and the 0.0 result then reaches the
                            ' fallback below.
                            If Val(tokens(0)) >= dblDiam Then
                                getPassoFilettoValue = Val(tokens(iIdxPasso + 1))
                                Exit While
                            End If

                        End If
                    Else
                        Exit While
                    End If

                End While

                sr.Close()

            Catch Excp As Exception
            End Try

            ' When no row qualifies, or the chosen cell reads as 0, the pitch is estimated from
            ' the diameter: for example, 9 gives 9 × 0.1111 = 0.9999.
            If getPassoFilettoValue = 0.0 Then
                getPassoFilettoValue = dblDiam * 0.1111
            End If


        End If

    End Function


    ''' <summary>
    ''' Fills the combo with field 2 of every row whose first field equals strMisura, e.g. "M10 | x
    ''' | 40" adds "40" for "M10". All matches are added in file order, and duplicates are kept. The
    ''' result is True when at least one item was added and False when none was added or reading
    ''' failed.
    ''' </summary>
    Public Function populateComboLength(ByVal strFileData As String, ByVal strMisura As String, ByVal cCombo As ComboBox) As Boolean

        ' The combo is cleared even when the file is missing, so a bad path yields an empty list.
        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strFileData) Then

            Try
                Dim sr As New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType("|", Char)}
                Dim tokens() As String

                While 1 = 1
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            ' Tabs are removed before splitting, so tab padding inside fields does
                            ' not reach the comparisons or the combo text.
                            line = line.Replace(vbTab, "")
                            tokens = line.Split(del, StringSplitOptions.None)
                            ' Rows with an empty key are skipped; a row with fewer than three
                            ' fields throws, and the Catch turns the result False.
                            If Not tokens(0).Trim = "" Then
                                If tokens(0).Trim = strMisura Then
                                    cCombo.Items.Add(tokens(2).Trim)
                                    populateComboLength = True
                                End If
                            End If
                        End If
                    Else
                        Exit While
                    End If
                End While

                sr.Close()

            Catch Excp As Exception
                populateComboLength = False
            End Try


        End If


    End Function

    ''' <summary>
    ''' Returns field 1, read with Val, of the row whose trimmed first field equals strCode. The
    ''' result is -1 when the file is missing, no row matches or reading fails. Lines beginning with
    ''' "#" or "&lt;UNIT&gt;" are ignored.
    ''' </summary>
    Public Function GetDiameterUsingCode(ByVal strFileData As String, ByVal strCode As String) As Double

        GetDiameterUsingCode = -1

        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim sr As New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType("|", Char)}
                Dim tokens() As String

                While 1 = 1
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            If Not (line.StartsWith("<UNIT>")) Then
                                tokens = line.Split(del, StringSplitOptions.None)
                                ' This test uses the untrimmed key, so a key made only of spaces
                                ' passes it and then fails the trimmed comparison.
                                If Not tokens(0) = "" Then
                                    If tokens(0).Trim = strCode Then
                                        ' The loop does not stop at a match, so a later row with
                                        ' the same code overrides an earlier one and the last
                                        ' match wins.
                                        GetDiameterUsingCode = Val(tokens(1))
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
                GetDiameterUsingCode = -1
            End Try


        End If


    End Function


    ''' <summary>
    ''' Finds the row for a component code whose length column (field 2) equals dblL, or else the
    ''' row with the nearest length. The whole split row is returned in strValues and the unit
    ''' declared by "&lt;UNIT&gt;" lines in iUnit. The result is True when any row of the code was
    ''' found and False otherwise. Errors are shown in a message box.
    ''' </summary>
    Public Function GetComponentData(ByVal strPathFile As String, ByVal strCode As String, ByVal dblL As Double, ByRef iUnit As ICUnit, ByRef strValues() As String) As Boolean

        ' The unit defaults to millimetres until a "<UNIT>" line says otherwise.
        iUnit = ICUnit.ic_mm

        ' Only the part of the code before the first space is kept: "M10 x 40" becomes "M10". A
        ' code starting with a space gives index 0 and is left whole, to be trimmed below.
        Dim iIndex As Integer = strCode.IndexOf(" ")
        If iIndex > 0 Then
            strCode = strCode.Substring(0, iIndex)
        End If

        ' The appended space stops a prefix match on a longer code, so "M10 " does not match "M100
        ' …". It also means field 0 must hold the code followed by a space, so a field of exactly
        ' "M10" is not found.
        strCode = strCode.Trim & " "

        If My.Computer.FileSystem.FileExists(strPathFile) Then

            Try
                Dim sr As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType("|", Char)}
                Dim tokens() As String
                ' The starting gap is so large that the first row of the code is always accepted
                ' as the best so far.
                Dim dDelta As Double = 1.0E+18
                Dim strUnit As String

                While 1 = 1
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            If Not (line.StartsWith("<UNIT>")) Then
                                ' Tabs are stripped before splitting, and the values returned in
                                ' strValues carry no tabs.
                                line = line.Replace(vbTab, "")
                                tokens = line.Split(del, StringSplitOptions.None)

                                ' TrimStart lets field 0 be indented without breaking the prefix
                                ' test.
                                If tokens(0).TrimStart().StartsWith(strCode) Then
                                    ' An exact length ends the search at once, so any "<UNIT>"
                                    ' lines further down are not read for this call.
                                    If dblL = Val(tokens(2)) Then
                                        strValues = tokens
                                        GetComponentData = True
                                        Exit While
                                    Else
                                        ' The strict comparison keeps the earlier row on a tie.
                                        ' Example: lengths 30, 45 and 50 with dblL 42 give gaps
                                        ' 12, 3 and 8, so the 45 row is returned.
                                        If Math.Abs(Val(tokens(2)) - dblL) < dDelta Then
                                            dDelta = Math.Abs(Val(tokens(2)) - dblL)
                                            strValues = tokens
                                            GetComponentData = True
                                        End If
                                    End If
                                End If
                            Else

                                ' The unit is a running state: whichever "<UNIT>" line was read
                                ' last before the search ends applies to the returned row.
                                strUnit = line.Replace("<UNIT>", "")

                                ' Unrecognised unit text leaves the previous unit in place;
                                ' matching is exact after trimming, so "inches" in lower case is
                                ' ignored.
                                If strUnit.Trim = "INCHES" Then
                                    iUnit = ICUnit.ic_inches
                                ElseIf strUnit.Trim = "MILLIMETERS" Or strUnit.Trim = "MM" Then
                                    iUnit = ICUnit.ic_mm
                                ElseIf strUnit.Trim = "FEET" Then
                                    iUnit = ICUnit.ic_feet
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

    ''' <summary>
    ''' Fills the combo with the labels from the first line that begins with "&lt;Toll&gt;" in the
    ''' metric or imperial Diameters file. Each space-separated word after the tag becomes one item
    ''' in order, e.g. "&lt;Toll&gt; A B C" gives A, B and C. Combo index k is meant to line up with
    ''' iIdxToll k in getTollValue, which reads column k + 1 of the same file. The result is True
    ''' when at least one label was added.
    ''' </summary>
    Public Function getTollLabels(ByVal cCombo As ComboBox, ByVal bISImperial As Boolean) As Boolean
        Dim strHoleFilePath As String = GetLibraryHoleFolder()

        ' A trailing backslash is ensured because GetLibraryHoleFolder returns the folder without
        ' one.
        If Not strHoleFilePath.EndsWith("\") Then strHoleFilePath = strHoleFilePath & "\"

        ' original diameters file
        Dim strFile As String = strHoleFilePath & "\Holes\Diameters.dat"

        ' original imperial diameters file
        If bISImperial Then strFile = strHoleFilePath & "\Holes\Diameters_ENG.dat"

        getTollLabels = False

        ' svuota Combo
        cCombo.Items.Clear()

        ' verify file presence
        If My.Computer.FileSystem.FileExists(strFile) Then
            Try
                ' read file and manage each lines 
                Dim sr As New StreamReader(strFile, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType(" ", Char)}
                Dim tokens() As String


                While 1 = 1
                    line = sr.ReadLine
                    If Not line Is Nothing Then

                        ' Lines are trimmed first, so an indented "<Toll>" line is still
                        ' recognised and blank lines are skipped.
                        line = line.Trim
                        If Not (line = "") Then

                            ' Tabs become spaces so one split on spaces separates the labels, with
                            ' RemoveEmptyEntries absorbing runs of separators.
                            line = line.Replace(vbTab, " ")

                            If line.StartsWith("<Toll>") Then
                                ' read the toll lists
                                Dim strToll As String() = line.Split(del, StringSplitOptions.RemoveEmptyEntries)

                                ' Index 0 is the "<Toll>" tag itself and is skipped; a tag line
                                ' with no labels adds nothing and leaves the result False.
                                For iIndex As Integer = 1 To (strToll.Length - 1)
                                    cCombo.Items.Add(strToll(iIndex))
                                    getTollLabels = True
                                Next

                                ' Only the first tag line is used; any later "<Toll>" line is
                                ' ignored.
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
    ''' Returns the value in column iIdxToll + 1 of the first data row whose diameter column is at
    ''' least dblDiam. The file is the metric or imperial Diameters file used by getTollLabels. Rows
    ''' must be in ascending diameter order for the nearest size at or above to be chosen. The
    ''' result is 0.0 when nothing qualifies.
    ''' </summary>
    Public Function getTollValue(ByVal dblDiam As Double, ByVal iIdxToll As Integer, ByVal bISImperial As Boolean) As Double

        getTollValue = 0.0

        ' A negative index, such as -1 from a combo with no selection, returns 0.0 without opening
        ' the file.
        If iIdxToll < 0 Then Exit Function

        ' original diameters file
        Dim strHoleFilePath As String = GetLibraryHoleFolder()

        If Not strHoleFilePath.EndsWith("\") Then strHoleFilePath = strHoleFilePath & "\"

        ' original diameters file
        Dim strFile As String = strHoleFilePath & "Holes\Diameters.dat"

        ' original imperial diameters file
        If bISImperial Then strFile = strHoleFilePath & "Holes\Diameters_ENG.dat"

        ' verify file presence
        If My.Computer.FileSystem.FileExists(strFile) Then
            Try
                ' read file and manage each lines 
                Dim sr As New StreamReader(strFile, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType(" ", Char)}
                Dim tokens() As String


                While 1 = 1
                    ' The "<Toll>" header line is not skipped, but Val of it is 0, so it is passed
                    ' over for any positive diameter.
                    line = sr.ReadLine
                    If Not line Is Nothing Then

                        If Not (line.StartsWith("#")) Then

                            line = line.Replace(vbTab, " ")

                            ' Tabs were turned into spaces, so columns may be separated by any mix
                            ' of tabs and spaces.
                            tokens = line.Split(del, StringSplitOptions.RemoveEmptyEntries)

                            ' if diameter is the same return value
                            If Val(tokens(0)) >= dblDiam Then

                                ' A row with too few columns for the requested index yields 0.0
                                ' and still ends the search, so a larger diameter row is not
                                ' tried.
                                If (iIdxToll + 1) < tokens.Length Then
                                    getTollValue = Val(tokens(iIdxToll + 1))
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
    ''' Builds the hole library root as the norm folder plus "\Norme", with no trailing backslash;
    ''' getTollLabels and getTollValue add one themselves.
    ''' </summary>
    Private Function GetLibraryHoleFolder() As String

        GetLibraryHoleFolder = GetNormeFolder()

        ' assembly norm folder
        GetLibraryHoleFolder = GetLibraryHoleFolder & "\Norme"

    End Function


    ''' <summary>
    ''' Fills the combo from Customs\&lt;strTitle&gt;.dat in the preferences folder, one item per
    ''' line in file order. Lines beginning with "#" are skipped, and each line is trimmed, so a
    ''' blank line adds an empty item. The combo is cleared even when the file is absent.
    ''' </summary>
    Public Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As ComboBox)
        cCombo.Items.Clear()

        ' get the full path where find the custom data folder
        Dim strDir As String = Utils.GetPrefsFolder

        ' if it not end with a conventional char must be check
        If Not strDir.EndsWith("\") Then strDir = strDir & "\"
        ' build the file path with the custom data path
        Dim strFile As String = strDir & "Customs\" & strTitle & ".dat"
        ' check if file exist
        If My.Computer.FileSystem.FileExists(strFile) Then
            ' populate combo items
            Try
                ' read file and manage each lines 
                Dim sr As New StreamReader(strFile, System.Text.Encoding.Default)
                Dim line As String

                While 1 = 1
                    ' Reading errors are swallowed, so a failure partway through leaves the items
                    ' added up to that point.
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            cCombo.Items.Add(line.Trim)
                        End If
                    Else
                        Exit While
                    End If
                End While

                sr.Close()
            Catch Excp As Exception

            End Try

        End If
    End Sub


    ''' <summary>
    ''' Finds the first row whose trimmed first field equals strMaterial and returns its density
    ''' from field 1, or 0 when no row matches. The texture in field 2 is passed back through
    ''' strTexture when present; a row without a third field leaves strTexture as the caller passed
    ''' it.
    ''' </summary>
    Public Function GetMaterialDensity(ByVal strPathMatFile As String, ByVal strMaterial As String, ByRef strTexture As String) As Double

        If My.Computer.FileSystem.FileExists(strPathMatFile) Then

            Try
                Dim sr As New StreamReader(strPathMatFile, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType("|", Char)}
                Dim tokens() As String

                While 1 = 1

                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            tokens = line.Split(del, StringSplitOptions.None)
                            ' A row needs at least a name and a density; lines without a pipe are
                            ' ignored.
                            If tokens.Length > 1 Then

                                If tokens(0).Trim = strMaterial Then
                                    ' A comma is turned into a dot because Val only understands
                                    ' "." as the decimal separator: "7,85" becomes 7.85, whereas
                                    ' Val("7,85") would stop at the comma and give 7.
                                    GetMaterialDensity = Val(tokens(1).Trim.Replace(",", "."))
                                    Try
                                        strTexture = tokens(2).Trim
                                    Catch ex As Exception

                                    End Try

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
    ''' Returns the description (field 2) for section [iIDComp] of a norm INI, or an empty string.
    ''' After finding the header, it reads on to the first non-comment line with exactly four fields
    ''' and stops at the next "[" line. Unlike the UpdateUIIcons scans, comment lines and malformed
    ''' rows between the header and the data row are stepped over rather than ending the search.
    ''' </summary>
    Public Function GetNormaDescriptionFromINI(ByVal strPathFileINI As String, ByVal iIDComp As Integer) As String
        GetNormaDescriptionFromINI = ""

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String
                Dim bFind As Boolean = False

                'Vado alla riga che inizia con "[iIDComp]"
                While 1 = 1
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        ' The header must begin in column 0; the closing bracket keeps "[1]" from
                        ' matching "[12]".
                        If line.StartsWith("[" & iIDComp & "]") Then
                            bFind = True
                            Exit While
                        End If
                    Else
                        Exit While
                    End If
                End While

                'Se ho trovato l'iDComp
                If bFind Then
                    While 1 = 1

                        line = sr.ReadLine.Trim
                        If line IsNot Nothing Then
                            If Not (line.StartsWith("#")) Then
                                If Not (line.StartsWith("[")) Then
                                    line.Replace(vbTab, "")
                                    tokens = line.Split(del, StringSplitOptions.None)

                                    ' Rows with a different field count are passed over, and the
                                    ' search continues with the next line of the same section.
                                    If tokens.Length = 4 Then

                                        GetNormaDescriptionFromINI = tokens(2).Trim
                                        Exit Function

                                    End If
                                Else
                                    'Se sono arrivato alla riga dell'iDComp successivo allora esco senza trovare nulla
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
            End Try
        End If

    End Function

    ''' <summary>
    ''' The header line itself carries the file names, as "[id]|model|small|lateral". The model path
    ''' is built under the INI's folder in Model\ and the two image paths under Images\, and the
    ''' result is True on the first matching header. The outputs are assigned in order, so a header
    ''' with too few fields may set the earlier names before the failure, and the result stays
    ''' False.
    ''' </summary>
    Public Function GetFileNamesFromCustomINI(ByVal strPathFileINI As String, ByVal iIDComp As Integer, Optional ByRef strModelFile As String = "", _
    Optional ByRef strSmallFile As String = "", Optional ByRef strLatFile As String = "") As Boolean

        GetFileNamesFromCustomINI = False

        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {"|"}
                Dim tokens() As String

                ' Paths are relative to the INI's own folder, so the INI and its Model and Images
                ' subfolders must be kept together.
                Dim strDir As String = System.IO.Path.GetDirectoryName(strPathFileINI)

                While 1 = 1
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If line.StartsWith("[" & iIDComp & "]") Then
                            line.Replace(vbTab, "")
                            tokens = line.Split(del, StringSplitOptions.None)
                            ' Field 0 is "[id]" and is not used for the path; only fields 1 to 3
                            ' name files.
                            strModelFile = strDir & "\Model\" & tokens(1).Trim
                            strSmallFile = strDir & "\Images\" & tokens(2).Trim
                            strLatFile = strDir & "\Images\" & tokens(3).Trim
                            GetFileNamesFromCustomINI = True
                            Exit While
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
    ''' Adds one list item per header line with at least four pipe fields,
    ''' "[id]|model|small|lateral". Each item shows the small image from Images\ and the description
    ''' from field 2 of the line that follows the header. Items are appended; the list is not
    ''' cleared here.
    ''' </summary>
    Public Function populateListViewWithCustomElements(ByVal strPathFileINI As String, ByVal cUltraLV As UltraListView) As Boolean
        ' verify file presence
        If My.Computer.FileSystem.FileExists(strPathFileINI) Then

            Try
                ' read file and manage each lines 
                Dim sr As New StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType("|", Char)}

                Dim tokens() As String

                ' Images are looked up relative to the INI's folder, in its Images subfolder.
                Dim strDirImg As String = System.IO.Path.GetDirectoryName(strPathFileINI)

                Dim strPath As String

                Dim bAtLeastOne As Boolean = False

                While 1 = 1
                    line = sr.ReadLine
                    If line IsNot Nothing Then

                        ' if the line start with "[" we found a definition row
                        If line.StartsWith("[") Then
                            line.Replace(vbTab, "")
                            tokens = line.Split(del, StringSplitOptions.None)

                            If tokens.Length > 3 Then
                                ' Val reads the digits left after removing "[", stopping at "]":
                                ' "[3]" gives 3.
                                Dim iIDComp As Integer = Val(tokens(0).Replace("[", ""))

                                ' Ids are made negative, so "[3]" is tagged -3 and all custom
                                ' items carry tags of zero or below.
                                If iIDComp > 0 Then iIDComp = -iIDComp

                                Dim strModelFile As String = tokens(1).Trim
                                Dim strSmallFile As String = tokens(2).Trim
                                Dim strLatFile As String = tokens(3).Trim

                                ' The description line is read unconditionally; if it is missing
                                ' or has fewer than three fields, the exception ends the whole
                                ' load and is shown in a message box.
                                line = sr.ReadLine
                                tokens = line.Split(del, StringSplitOptions.None)

                                Dim strDescr As String = tokens(2).Trim

                                ' A failed image load is swallowed for this item only, and that
                                ' element is left out of the list while reading continues.
                                Try

                                    Dim newItem As New UltraListViewItem

                                    newItem.Appearance.Image = Image.FromFile(strDirImg & "\Images\" & strSmallFile)
                                    newItem.Value = strDescr
                                    newItem.Tag = iIDComp
                                    cUltraLV.Items.Add(newItem)

                                Catch ex As Exception

                                End Try

                                bAtLeastOne = True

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
    ''' Looks up a countersink diameter and depth in the tab-separated CDiameters file, metric or
    ''' imperial, under the library DB folder. It takes the first non-comment row whose first column
    ''' is at least dblDiam, with columns 1 and 2 giving the outputs. It returns True on a match and
    ''' False otherwise. Without a match the ByRef outputs keep the values the caller passed in.
    ''' </summary>
    Public Function getIncassoValue(ByVal dblDiam As Double, ByRef dblDInc As Double, _
                                ByRef dblDepth As Double, ByVal bIsImperial As Boolean) As Boolean

        ' original diameters file
        Dim strFile As String = Utils.GetLibraryDBFolder + "\Holes\CDiameters.dat"

        ' original imperial diameters file
        If bIsImperial Then strFile = Utils.GetLibraryDBFolder + "\Holes\CDiameters_ENG.dat"

        ' verify file presence
        If My.Computer.FileSystem.FileExists(strFile) Then
            Try
                ' read file and manage each lines 
                Dim sr As New StreamReader(strFile, System.Text.Encoding.Default)
                Dim line As String
                Dim del As Char() = New Char() {CType(vbTab, Char)}
                Dim tokens() As String

                While 1 = 1
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not (line.StartsWith("#")) Then
                            ' RemoveEmptyEntries lets columns be padded with several tabs.
                            tokens = line.Split(del, StringSplitOptions.RemoveEmptyEntries)
                            ' if diameter is the same return value and quit
                            If Val(tokens(0)) >= dblDiam Then
                                dblDInc = Val(tokens(1))
                                dblDepth = Val(tokens(2))
                                getIncassoValue = True
                                Exit While
                            End If
                        End If
                    Else
                        Exit While
                    End If
                End While
                sr.Close()

            Catch Excp As Exception
                ' Any reading error, including a short row, is reported in a message box and
                ' yields False.
                MessageBox.Show(Excp.ToString, "IPROHoles - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End If

    End Function



    ''' <summary>
    ''' The material names of a material file (rows name|density|texture, as GetMaterialDensity
    ''' reads them), for the dialogs' material combos.
    ''' </summary>
    Public Function populateComboMaterial(ByVal strPathMatFile As String, ByVal cCombo As ComboBox) As Boolean
        ' The combo is emptied before the existence check, so a missing file leaves it empty and
        ' returns False.
        cCombo.Items.Clear()
        If Not My.Computer.FileSystem.FileExists(strPathMatFile) Then Return False
        For Each line As String In File.ReadAllLines(strPathMatFile, System.Text.Encoding.Default)
            ' Comment and blank lines are skipped, so they do not add empty items.
            If line.StartsWith("#") OrElse line.Trim = "" Then Continue For
            ' Only the name before the first pipe is listed, trimmed to match how
            ' GetMaterialDensity compares names.
            cCombo.Items.Add(line.Split("|"c)(0).Trim)
        Next
        ' True means at least one material was listed.
        Return cCombo.Items.Count > 0
    End Function

End Module
