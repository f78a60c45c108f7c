' Reads pipe-separated groove tables from the "Norme\Grooves" folder under the folder returned by
' GetNormeFolder, and turns them into combo-box lists and numeric lookups. A master file,
' Grooves.ini, holds one row per type: field 0 an ID, field 1 a norm name, fields 2 and 3 text,
' and field 4 a number. The two populate functions fill combos from it (first the norms, then the
' types of one norm), and getNormaInfo fetches one row by ID. Separate data files, named by the
' caller, hold diameter ranges. The GetParameter functions return the first row whose range
' contains a given diameter through ByRef arguments and a Boolean success flag. Each reader
' function reopens and scans its file from the top, skips lines starting with "#", and keeps no
' state between calls.
Imports System.IO
Imports System.Math

Module DataUtils
    ''' <summary>
    ''' Builds the root of the data tables: the GetNormeFolder result with a trailing backslash
    ''' ensured, then "Norme". For example, "C:\Lib" and "C:\Lib\" both become "C:\Lib\Norme", and
    ''' callers then append "\Grooves\...".
    ''' </summary>
    Private Function GetLibraryFolder() As String
        Dim strFolder As String = GARSAVIKGetICOpenDialogs.Utils.GetNormeFolder

        If strFolder.EndsWith("\") = False Then
            strFolder = strFolder & "\"
        End If
        strFolder = strFolder & "Norme"

        Return strFolder
    End Function

    ''' <summary>
    ''' Fills cCombo with one NormativeData per distinct norm name in Grooves.ini. Returns True only
    ''' if the file exists, opens, and has at least one uncommented line with five or more fields.
    ''' </summary>
    Public Function populateComboNormative(ByVal cCombo As ComboBox) As Boolean
        Dim bOk As Boolean

        Dim strFullFileName As String = GetLibraryFolder() & "\Grooves\Grooves.ini"

        ' Cleared before the existence check, so a missing file leaves an empty combo and a False
        ' result.
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFullFileName) Then
            Try
                Dim fs As System.IO.StreamReader = New System.IO.StreamReader(strFullFileName, System.Text.Encoding.Default)
                Dim strLine As String

                'legge le righe
                Dim separator() As Char = {"|"c}
                ' ReadLine returns Nothing at end of file, which both skips the body and ends the
                ' loop.
                Do
                    strLine = fs.ReadLine

                    If strLine IsNot Nothing Then

                        ' Only a "#" in the first column marks a comment; a line with leading
                        ' spaces before "#" is parsed as data.
                        If Not strLine.StartsWith("#"c) Then
                            'splits the line in substrings.
                            Dim substrings() As String = strLine.Split(separator, StringSplitOptions.None)
                            ' Lines with fewer than five fields (a blank line among them) are
                            ' skipped.
                            If substrings.Length > 4 Then
                                ' Because the split keeps empty fields, column positions stay
                                ' fixed even when a field is blank. Several rows can share a norm
                                ' name, so field 1 is looked up among the combo's item text and
                                ' only the first row for each name adds an item.
                                Dim nPos As Integer = cCombo.FindStringExact(substrings(1).Trim)
                                If nPos < 0 Then
                                    ' Val reads the leading number and yields 0 for non-numeric
                                    ' text; CInt then rounds it, so "2.6" gives 3.
                                    cCombo.Items.Add(New NormativeData(substrings(1).Trim, substrings(2).Trim, substrings(3).Trim, CInt(Val(substrings(4).Trim))))
                                End If
                                ' True as soon as one line of five fields has been processed, even
                                ' if it added nothing new.
                                bOk = True
                            End If
                        End If

                    End If

                Loop While strLine IsNot Nothing

                fs.Close()

            Catch ex As Exception
                ' Any read or parse error returns False, but items added before the error stay in
                ' the combo.
                bOk = False
            End Try

        End If

        Return bOk
    End Function

    ''' <summary>
    ''' Fills cCombo with one FormType per Grooves.ini row whose trimmed field 1 equals strNormName
    ''' exactly, with case counting. The fields are passed in the order ID, field 3, field 4, field
    ''' 2. strNormName is meant to be a name listed by populateComboNormative.
    ''' </summary>
    Public Function populateComboTypes(ByVal cCombo As ComboBox, ByVal strNormName As String) As Boolean
        Dim bOk As Boolean

        Dim strFullFileName As String = GetLibraryFolder() & "\Grooves\Grooves.ini"

        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strFullFileName) Then
            Try
                Dim fs As System.IO.StreamReader = New System.IO.StreamReader(strFullFileName, System.Text.Encoding.Default)
                Dim strLine As String

                'legge le righe
                Dim separator() As Char = {"|"c}
                Do
                    strLine = fs.ReadLine

                    If strLine IsNot Nothing Then

                        If Not strLine.StartsWith("#"c) Then
                            'splits the line in substrings.
                            Dim substrings() As String = strLine.Split(separator, StringSplitOptions.None)
                            If substrings.Length > 4 Then

                                If substrings(1).Trim = strNormName Then
                                    cCombo.Items.Add(New FormType(CInt(Val(substrings(0).Trim)),
                                                               substrings(3).Trim(),
                                                               CInt((Val(substrings(4).Trim))),
                                                               substrings(2).Trim))
                                End If

                                ' Set for any well-formed row, matched or not, so True together
                                ' with an empty combo means the norm name matched nothing.
                                bOk = True
                            End If
                        End If

                    End If

                Loop While strLine IsNot Nothing

                fs.Close()

            Catch ex As Exception
                bOk = False
            End Try

        End If

        Return bOk
    End Function


    ''' <summary>
    ''' Returns the norm data of the first row whose numeric field 0 equals iID. It returns Nothing
    ''' when the file is missing or no row matches, and also after a read error has been shown in a
    ''' message box.
    ''' </summary>
    Public Function getNormaInfo(ByVal iID As Integer) As NormativeData
        Dim cRet As NormativeData

        Dim strFullFileName As String = GetLibraryFolder() & "\Grooves\Grooves.ini"

        cRet = Nothing


        If My.Computer.FileSystem.FileExists(strFullFileName) Then
            Try
                Dim fs As System.IO.StreamReader = New System.IO.StreamReader(strFullFileName, System.Text.Encoding.Default)
                Dim strLine As String

                'legge le righe
                Dim separator() As Char = {"|"c}
                Do
                    strLine = fs.ReadLine

                    If strLine IsNot Nothing Then

                        If Not strLine.StartsWith("#"c) Then
                            'splits the line in substrings.
                            Dim substrings() As String = strLine.Split(separator, StringSplitOptions.RemoveEmptyEntries)
                            ' Unlike the populate functions, empty fields are dropped here. A
                            ' blank field therefore shifts the later fields left, and a row with
                            ' one blank field can fall below five fields and be skipped.
                            If substrings.Length > 4 Then

                                ' Val stops at the first non-numeric character, so an ID written
                                ' "7a" matches iID 7, and a non-numeric ID reads as 0.
                                If iID = Val(substrings(0)) Then
                                    cRet = New NormativeData(substrings(1).Trim(),
                                                                substrings(2).Trim(),
                                                                substrings(3).Trim(),
                                                                CInt(Val(substrings(4).Trim)))
                                    ' Leaving at the first match means later rows with the same ID
                                    ' are ignored.
                                    Exit Do

                                End If

                            End If
                        End If

                    End If

                Loop While strLine IsNot Nothing

                fs.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        Return cRet

    End Function


    ''' <summary>
    ''' Looks up dA in strDataFile under the Grooves folder, using the first row whose field 0 (min)
    ''' and field 1 (max) bound dD. dA is the row's last field, which for a two-field row is the max
    ''' itself. For example, row "10|20|1.5" with dD 20 gives 1.5. When nothing matches, dA is left
    ''' unchanged and False is returned.
    ''' </summary>
    Public Function GetParameterA(ByVal strDataFile As String,
                                ByVal dD As Double,
                                ByRef dA As Double) As Boolean
        Dim bRet As Boolean

        Dim strFullFileName As String = GetLibraryFolder() & "\Grooves\" & strDataFile

        bRet = False


        If My.Computer.FileSystem.FileExists(strFullFileName) Then
            Try
                Dim fs As System.IO.StreamReader = New System.IO.StreamReader(strFullFileName, System.Text.Encoding.Default)
                Dim strLine As String

                'legge le righe
                Dim separator() As Char = {"|"c}
                Do
                    strLine = fs.ReadLine

                    If strLine IsNot Nothing Then

                        If Not strLine.StartsWith("#"c) Then
                            'splits the line in substrings.
                            Dim substrings() As String = strLine.Split(separator, StringSplitOptions.RemoveEmptyEntries)
                            If substrings.Length > 1 Then
                                Dim dMinD As Double = Val(substrings(0))
                                Dim dMaxD As Double = Val(substrings(1))

                                ' Both ends are inclusive, so when rows share a boundary the
                                ' earlier row wins: with rows 6|10 and 10|18, a dD of 10 takes
                                ' 6|10.
                                If dMaxD >= dD And dMinD <= dD Then

                                    dA = Val(substrings(substrings.Length - 1))
                                    bRet = True
                                    Exit Do

                                End If

                            End If
                        End If

                    End If

                Loop While strLine IsNot Nothing

                fs.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Uses the same inclusive, first-match range lookup as GetParameterA. It needs five fields and
    ''' returns fields 2 to 4 as dR, dT and dB.
    ''' </summary>
    Public Function GetParametersOfFormE(ByVal strDataFile As String,
                               ByVal dD As Double,
                               ByRef dR As Double, ByRef dT As Double, ByRef dB As Double) As Boolean
        Dim bRet As Boolean

        Dim strFullFileName As String = GetLibraryFolder() & "\Grooves\" & strDataFile

        bRet = False


        If My.Computer.FileSystem.FileExists(strFullFileName) Then
            Try
                Dim fs As System.IO.StreamReader = New System.IO.StreamReader(strFullFileName, System.Text.Encoding.Default)
                Dim strLine As String

                'legge le righe
                Dim separator() As Char = {"|"c}
                Do
                    strLine = fs.ReadLine

                    If strLine IsNot Nothing Then

                        If Not strLine.StartsWith("#"c) Then
                            'splits the line in substrings.
                            Dim substrings() As String = strLine.Split(separator, StringSplitOptions.RemoveEmptyEntries)
                            If substrings.Length > 4 Then
                                Dim dMinD As Double = Val(substrings(0))
                                Dim dMaxD As Double = Val(substrings(1))

                                If dMaxD >= dD And dMinD <= dD Then
                                    dR = Val(substrings(2))
                                    dT = Val(substrings(3))
                                    dB = Val(substrings(4))
                                    bRet = True
                                    Exit Do

                                End If

                            End If
                        End If

                    End If

                Loop While strLine IsNot Nothing

                fs.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        Return bRet
    End Function


    ''' <summary>
    ''' Works like GetParametersOfFormE but needs seven fields; fields 5 and 6 fill dC and dT1.
    ''' </summary>
    Public Function GetParametersOfFormF(ByVal strDataFile As String,
                               ByVal dD As Double,
                               ByRef dR As Double, ByRef dT As Double, ByRef dB As Double,
                               ByRef dC As Double, ByRef dT1 As Double) As Boolean
        Dim bRet As Boolean

        Dim strFullFileName As String = GetLibraryFolder() & "\Grooves\" & strDataFile

        bRet = False


        If My.Computer.FileSystem.FileExists(strFullFileName) Then
            Try
                Dim fs As System.IO.StreamReader = New System.IO.StreamReader(strFullFileName, System.Text.Encoding.Default)
                Dim strLine As String

                'legge le righe
                Dim separator() As Char = {"|"c}
                Do
                    strLine = fs.ReadLine

                    If strLine IsNot Nothing Then

                        If Not strLine.StartsWith("#"c) Then
                            'splits the line in substrings.
                            Dim substrings() As String = strLine.Split(separator, StringSplitOptions.RemoveEmptyEntries)
                            If substrings.Length > 6 Then
                                Dim dMinD As Double = Val(substrings(0))
                                Dim dMaxD As Double = Val(substrings(1))

                                If dMaxD >= dD And dMinD <= dD Then
                                    dR = Val(substrings(2))
                                    dT = Val(substrings(3))
                                    dB = Val(substrings(4))
                                    dC = Val(substrings(5))
                                    dT1 = Val(substrings(6))
                                    bRet = True
                                    Exit Do

                                End If

                            End If
                        End If

                    End If

                Loop While strLine IsNot Nothing

                fs.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Uses a half-open range, min &lt;= dD &lt; max, so a shared boundary goes to the later row:
    ''' with rows 6|10 and 10|18, a dD of 10 takes 10|18. A dD equal to the last row's max finds
    ''' nothing.
    ''' </summary>
    Public Function GetParametersOfFormAB(ByVal strDataFile As String,
                              ByVal bInner As Boolean,
                              ByVal dD As Double,
                              ByRef dR As Double, ByRef dT As Double, ByRef dB As Double,
                              ByRef dC As Double, ByRef dPitch As Double) As Boolean
        Dim bRet As Boolean

        Dim strFullFileName As String = GetLibraryFolder() & "\Grooves\" & strDataFile

        bRet = False


        If My.Computer.FileSystem.FileExists(strFullFileName) Then
            Try
                Dim fs As System.IO.StreamReader = New System.IO.StreamReader(strFullFileName, System.Text.Encoding.Default)
                Dim strLine As String

                'legge le righe
                Dim separator() As Char = {"|"c}
                ' Rounding to three decimals lets a computed diameter such as 9.99999999 become
                ' 10, so it selects the 10 row rather than the one below. Only the local copy
                ' changes, since dD is passed ByVal. Math.Round sends exact halves to the even
                ' digit.
                dD = Round(dD, 3)
                Do
                    strLine = fs.ReadLine

                    If strLine IsNot Nothing Then

                        If Not strLine.StartsWith("#"c) Then
                            'splits the line in substrings.
                            Dim substrings() As String = strLine.Split(separator, StringSplitOptions.RemoveEmptyEntries)
                            ' Inner rows need at least nine fields and outer rows at least seven;
                            ' shorter rows are skipped, not reported.
                            If substrings.Length > If(bInner, 8, 6) Then
                                Dim dMinD As Double = Val(substrings(0))
                                Dim dMaxD As Double = Val(substrings(1))

                                If dD >= dMinD And dD < dMaxD Then
                                    ' Both layouts share pitch, R and T in fields 2 to 4. Outer
                                    ' reads C then B from fields 5 and 6, and inner reads them
                                    ' from 7 and 8, so an inner row carries the outer values
                                    ' before its own. Here C comes before B, the reverse of the
                                    ' field order in forms E and F.
                                    If bInner = False Then
                                        dPitch = Val(substrings(2))
                                        dR = Val(substrings(3))
                                        dT = Val(substrings(4))
                                        dC = Val(substrings(5))
                                        dB = Val(substrings(6))
                                    Else
                                        dPitch = Val(substrings(2))
                                        dR = Val(substrings(3))
                                        dT = Val(substrings(4))
                                        dC = Val(substrings(7))
                                        dB = Val(substrings(8))
                                    End If
                                    bRet = True
                                    Exit Do

                                End If

                            End If
                        End If

                    End If

                Loop While strLine IsNot Nothing

                fs.Close()
            Catch ex As Exception
                ' A read error shows the full exception text and returns False, unless a matching
                ' row had already been read.
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        Return bRet
    End Function
End Module
