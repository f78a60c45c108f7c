' Both routines read Dimensions.dat from the archive folder, where each section starts with a
' header line such as "[Type: cm]" and the next line holds semicolon-separated values.
' populateComboDimension fills a ComboBox with every value of the section matching a type and
' drawing unit, and GetFirstWallTh returns the first value of the Wall_Th section as a number.
' Both build the unit suffix the same way, so a header must use exactly the same suffix text to be
' found. Any read error is swallowed, leaving an empty combo or a result of 0.
#Region "Imports statements"

Imports WW.Cad.Model
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

#End Region

Module DataUtils
#Region "Public methods"
    'Popola le combo box dimensioni esistenti a partire dal tipo
    Public Sub populateComboDimension(ByVal cCombo As ComboBox, ByVal strType As String, ByVal iUnit As DrawingUnits)
        Dim strPath As String
        Dim strFile As String
        Dim ReadFile As StreamReader = Nothing
        Dim strDim As String
        Dim strVal As String

        strPath = Utils.GetArchFolder
        strFile = strPath & "Dimensions.dat"


        ' The combo is cleared before the unit check, so an unsupported unit leaves it empty.
        cCombo.Items.Clear()

        strVal = ""
        Select Case iUnit
            Case DrawingUnits.Centimeters
                strVal = ": cm"
            Case DrawingUnits.Meters
                strVal = ": m"
            Case DrawingUnits.Millimeters
                strVal = ": mm"
            Case DrawingUnits.Feet
                strVal = ": ft"
            Case DrawingUnits.Inches
                strVal = ": in"
            Case DrawingUnits.Yards
                strVal = ": yn"
            Case Else
                Exit Sub
        End Select
        Try

            ' A missing or unreadable file throws here and lands in the empty Catch.
            ReadFile = New StreamReader(strFile, System.Text.Encoding.Default)

            Do
                strDim = ReadFile.ReadLine
                If Not strDim Is Nothing Then
                    ' The closing bracket is part of the match, so "[Wall: m]" does not match a
                    ' "[Wall: mm]" header.
                    If strDim.StartsWith("[" & strType & strVal & "]") Then
                        ' Values must sit on the line right after the header; a later line is not
                        ' read.
                        strDim = ReadFile.ReadLine
                        If Not strDim Is Nothing Then
                            Dim strDims As String() = strDim.Split(New Char() {CChar(";")})
                            For i As Integer = 0 To strDims.Length - 1
                                ' Empty and blank entries are skipped, so "20; ;30;" adds only 20
                                ' and 30.
                                If strDims(i) <> "" Then
                                    If strDims(i).Trim <> "" Then
                                        cCombo.Items.Add(strDims(i).Trim)
                                    End If

                                End If
                            Next
                            ' Only the first matching section is used.
                            Exit Do
                        End If
                    End If
                End If
            Loop Until strDim Is Nothing
            ' With no values added, this assignment throws and the empty Catch absorbs it.
            cCombo.SelectedIndex = 0

        Catch ex As Exception
        Finally
            If ReadFile IsNot Nothing Then ReadFile.Close()
        End Try
    End Sub
    Public Function GetFirstWallTh(ByVal iUnit As DrawingUnits) As Double
        Dim strPath As String
        Dim strFile As String
        Dim ReadFile As StreamReader = Nothing
        Dim strDim As String
        Dim strVal As String

        strPath = Utils.GetArchFolder

        strFile = strPath & "Dimensions.dat"
        ' The function returns 0 for an unsupported unit, a missing section, an empty value line
        ' or a read error.
        GetFirstWallTh = 0

        strVal = ""
        Select Case iUnit
            Case DrawingUnits.Centimeters
                strVal = ": cm"
            Case DrawingUnits.Meters
                strVal = ": m"
            Case DrawingUnits.Millimeters
                strVal = ": mm"
            Case DrawingUnits.Feet
                strVal = ": ft"
            Case DrawingUnits.Inches
                strVal = ": in"
            Case DrawingUnits.Yards
                strVal = ": yn"
            Case Else
                Exit Function
        End Select
        Try

            ReadFile = New StreamReader(strFile, System.Text.Encoding.Default)

            Do
                strDim = ReadFile.ReadLine
                If Not strDim Is Nothing Then
                    If strDim.StartsWith("[" & "Wall_Th" & strVal & "]") Then
                        strDim = ReadFile.ReadLine
                        If Not strDim Is Nothing Then
                            Dim strDims As String() = strDim.Split(New Char() {CChar(";")})
                            For i As Integer = 0 To strDims.Length - 1
                                If strDims(i) <> "" Then
                                    If strDims(i).Trim <> "" Then
                                        ' Val reads only the leading number with "." as the
                                        ' decimal mark, so "12.5cm" gives 12.5 and "12,5" gives
                                        ' 12.
                                        GetFirstWallTh = Val(strDims(i).Trim)
                                        Exit Function
                                    End If

                                End If
                            Next
                            ' This is reached when the value line has no non-blank entry, and the
                            ' result stays 0.
                            Exit Do
                        End If
                    End If
                End If
            Loop Until strDim Is Nothing

        Catch ex As Exception
        Finally
            If ReadFile IsNot Nothing Then ReadFile.Close()
        End Try
    End Function

#End Region
End Module
