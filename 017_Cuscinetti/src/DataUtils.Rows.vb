Imports System.IO
Imports System.Text
Imports ICAOCommon.UnitUtils

''' <summary>
''' The size table's row reader (the row of a code and the table's unit), also linked by 010 and 026.
''' </summary>
Partial Module DataUtils

    '' search for the component with the specified code and get the data values
    Public Function GetComponentData(ByVal strPathFile As String, ByVal strCode As String, ByRef iUnit As ICUnit, ByRef strValues As String()) As Boolean
        Dim line As String
        ' Millimeters is the default when the file has no usable unit line.
        iUnit = ICUnit.iMILLIMETERS
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            '' get the unit of measure
            Try
                Dim sr As New StreamReader(strPathFile, Encoding.Default)
                Dim str_Separator As Char() = New Char() {"|"c}
                Dim strCells As String()

                Do
                    line = sr.ReadLine
                    If line IsNot Nothing Then
                        If Not line.StartsWith("#") Then
                            ' The unit is taken only from a <UNIT> line met before the component's
                            ' row; unrecognised unit text keeps millimeters.
                            If Not line.StartsWith("<UNIT>") Then
                                '' get data for the current component
                                line = line.Replace(vbTab, "")
                                strCells = line.Split(str_Separator, StringSplitOptions.None)
                                If strCells(0).Trim = strCode Then
                                    ' The cells are returned untrimmed except for removed tabs;
                                    ' the code is cell 0.
                                    strValues = strCells
                                    GetComponentData = True
                                    Exit Do
                                End If
                            Else '' read unit
                                Dim ustr As String = line.Replace("<UNIT>", "")
                                If ustr.Trim = "INCHES" Then
                                    iUnit = ICUnit.iINCHES
                                ElseIf ustr.Trim = "MILLIMETERS" Or ustr.Trim = "MM" Then
                                    iUnit = ICUnit.iMILLIMETERS
                                ElseIf ustr.Trim = "FEET" Then
                                    iUnit = ICUnit.iFEET
                                End If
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

End Module
