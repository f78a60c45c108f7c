' Fills Windows Forms combo boxes from pipe-separated size tables and looks up rows by their
' cells. Cell 0 holds the material or code, cell 1 the shaft diameter and cell 2 the torus
' diameter. Each reader opens the file with the system's default encoding and reads it line by
' line, skipping rows that start with "#". Most also skip rows that start with "<". The shaft and
' torus readers trim their cells the same way, so a value picked from the shaft combo can be
' passed back as strShaftDiam to populateComboTorusDiameter and FindCodeUsingDiameters.
Imports System.IO
Imports System.Text

''' <summary>
''' The readers of the tables by shaft and torus diameter (cells split by "|"), also linked by 026.
''' </summary>
Partial Module DataUtils

    ''' <summary>
    ''' Returns True once at least one material was added. It returns False if the file is missing,
    ''' if no row has a non-empty cell 0, or if reading throws. Tabs are removed before splitting,
    ''' so "Steel&lt;tab&gt;|..." still yields "Steel".
    ''' </summary>
    Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
        Dim line As String
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim sr As New StreamReader(strFileData, Encoding.Default)
                Dim str_Separator As Char() = New Char() {"|"c} 'cell separator
                Dim strCells As String()
                Dim strMaterial As String = ""

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        line = line.Replace(vbTab, "")
                        If line IsNot Nothing Then
                            If Not line.StartsWith("#") Then
                                strCells = line.Split(str_Separator, StringSplitOptions.None)
                                If Not strCells(0) = "" Then
                                    ' Only consecutive duplicates are dropped, because each cell
                                    ' is compared with the previous material only. For example,
                                    ' rows A, A, B, A give the combo items A, B, A. The table
                                    ' therefore needs its rows grouped by material.
                                    If (strCells(0).Trim <> strMaterial) Then
                                        cCombo.Items.Add(strCells(0).Trim) ' add material
                                        strMaterial = strCells(0).Trim
                                        populateComboMaterial = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
                ' An exception returns False, but any items added before it stay in the combo.
                populateComboMaterial = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Works like populateComboMaterial, but on cell 1. It also skips "&lt;" rows and rows that
    ''' have no "|" at all.
    ''' </summary>
    Public Function populateComboShaftDiameter(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
        Dim line As String
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim sr As New StreamReader(strFileData, Encoding.Default)
                Dim str_Separator As Char() = New Char() {"|"c} 'cell separator
                Dim strCells As String()
                Dim strDiam As String = ""

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        line = line.Replace(vbTab, "")
                        If line IsNot Nothing Then
                            If Not line.StartsWith("#") And Not line.StartsWith("<") Then
                                strCells = line.Split(str_Separator, StringSplitOptions.None)
                                If strCells.Length > 1 Then
                                    If strCells(1).Trim <> "" Then
                                        ' Rows must be grouped by shaft diameter. For example,
                                        ' shafts 10, 10, 12 give the items 10 and 12.
                                        If (strCells(1).Trim <> strDiam) Then
                                            cCombo.Items.Add(strCells(1).Trim) ' add shaft diamter
                                            strDiam = strCells(1).Trim
                                            populateComboShaftDiameter = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
                populateComboShaftDiameter = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Lists cell 2 of every row whose trimmed cell 1 equals strShaftDiam exactly as a string, so
    ''' "10" does not match "10.0". Torus diameters are not de-duplicated.
    ''' </summary>
    Public Function populateComboTorusDiameter(ByVal strFileData As String, ByVal strShaftDiam As String, ByVal cCombo As ComboBox) As Boolean
        Dim line As String
        cCombo.Items.Clear()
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
                                    ' A non-comment row with no "|" makes strCells(1) throw. The
                                    ' Catch then returns False, even when items were already
                                    ' added.
                                    If strCells(1).Trim = strShaftDiam Then
                                        cCombo.Items.Add(strCells(2).Trim) ' add torus diameter
                                        populateComboTorusDiameter = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
                populateComboTorusDiameter = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns the code of the matching row at zero-based position iIdx among rows with both
    ''' diameters. For example, with matches X, Y, Z: iIdx 0 gives X, iIdx 1 gives Y, and iIdx 5
    ''' gives Z, because the last match is kept when there are fewer matches. No match returns "".
    ''' </summary>
    Public Function FindCodeUsingDiameters(ByVal strFileData As String, ByVal strShaftDiam As String, ByVal strTorusDiam As String, ByVal iIdx As Integer) As String
        Dim line As String
        Dim iCounter As Integer = 0
        FindCodeUsingDiameters = ""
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
                                    If strCells(1).Trim = strShaftDiam And strCells(2).Trim = strTorusDiam Then
                                        iCounter = iCounter + 1

                                        FindCodeUsingDiameters = strCells(0).Trim
                                        ' The counter is one ahead of iIdx at the wanted row. For
                                        ' iIdx = 1 the second match makes iCounter 2, which is
                                        ' greater than 1, so the search stops there.
                                        If iCounter > iIdx Then
                                            Exit Try
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
                FindCodeUsingDiameters = ""
            End Try
        End If

    End Function

    ''' <summary>
    ''' Cell 1 is read with Val and tabs are not removed. Rows with an empty cell 0 are skipped, so
    ''' blank lines are ignored.
    ''' </summary>
    Public Function FindShaftDiameter(ByVal strFileData As String, ByVal dDiam As Double, ByVal bEqual As Boolean) As String
        Dim line As String
        FindShaftDiameter = ""
        If My.Computer.FileSystem.FileExists(strFileData) Then
            Try
                Dim sr As New StreamReader(strFileData, Encoding.Default)
                Dim str_Separator As Char() = New Char() {"|"c} 'cell separator
                Dim strCells As String()
                ' This acts as infinity, so the first row at or below dDiam always becomes the
                ' first candidate.
                Dim dMinimal As Double = 1.0E+18
                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not line.StartsWith("#") And Not line.StartsWith("<") Then
                            strCells = line.Split(str_Separator, StringSplitOptions.None)
                            If strCells(0) <> "" Then
                                If bEqual Then
                                    Debug.Print(strCells(1))
                                    ' This is an exact comparison with dDiam rounded to two
                                    ' decimals. For example, 12.004 matches a cell of 12 and
                                    ' 12.006 does not. The first equal row wins.
                                    If Val(strCells(1)) = Math.Round(dDiam, 2) Then '' internal diam
                                        FindShaftDiameter = strCells(1).Trim
                                        Exit Do
                                    End If
                                Else
                                    ' The search finds the largest diameter not above dDiam and
                                    ' assumes the rows are in ascending order. For a row above
                                    ' dDiam the difference is negative, so this test passes and
                                    ' the Else branch stops the search. For example, with rows 10,
                                    ' 12, 15 and dDiam 13: 10 gives a minimum of 3, 12 gives 1,
                                    ' and 15 ends the read, so the result is "12".
                                    If dDiam - Val(strCells(1)) < dMinimal Then '' internal diam
                                        If Val(strCells(1)) <= dDiam Then
                                            dMinimal = dDiam - Val(strCells(1)) '' internal diam
                                            FindShaftDiameter = strCells(1).Trim
                                        Else
                                            ' The first row larger than dDiam ends the read. If
                                            ' the very first row is already larger, the result
                                            ' stays "".
                                            Exit Do
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While (line IsNot Nothing)

                sr.Close()
            Catch ex As Exception
                FindShaftDiameter = ""
            End Try
        End If

    End Function

End Module
