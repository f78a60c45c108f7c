' Finds a material's density in a '|'-separated material file: the first line not starting with
' '#' whose first field, trimmed, equals strMaterial exactly gives the value of its second field.
' A missing file, no match or a read error leaves the result at 0.
Imports System.IO
Imports System.Text

''' <summary>The material list's density reader, which the retaining rings (010, 026) link.</summary>
Partial Module DataUtils
    Public Function GetMaterialDensity(ByVal strPathMatFile As String, ByVal strMaterial As String) As Double

        If My.Computer.FileSystem.FileExists(strPathMatFile) = True Then
            Try
                Dim reader As New StreamReader(strPathMatFile, Encoding.Default)
                Dim strLine As String
                Dim strSep() As Char = {"|"}
                Dim StrSplit() As String

                Do
                    strLine = reader.ReadLine()

                    If Not strLine Is Nothing Then

                        If Not strLine.StartsWith("#") Then
                            StrSplit = strLine.Split(strSep, StringSplitOptions.None)
                            If StrSplit.Length > 1 Then
                                If StrSplit(0).Trim = strMaterial Then
                                    ' Val parses as far as it can, so "7,85" becomes 7.85, and
                                    ' text that is not a number gives 0.
                                    GetMaterialDensity = Val(StrSplit(1).Trim.Replace(",", "."))
                                    Exit Do
                                End If
                            End If
                        End If

                    End If

                Loop Until strLine Is Nothing

                reader.Close()


            Catch ex As Exception
            End Try
        End If

    End Function
End Module
