''' <summary>
''' Loads one row of a pipe-separated data file into an array of DataParameter objects and then
''' answers lookups by position or by name. GetParameterData must run first. It rebuilds the
''' parameter labels from the file's header line and copies the chosen row's fields into them. The
''' indexer, ParameterCount and the name lookups only read that shared array. Failures are reported
''' through ErrorMessage and a False result, not by throwing.
''' </summary>
Public Class ParameterDataFile
    Private m_strFileName As String
    Private m_cParams() As DataParameter = New DataParameter() {}
    Private m_strErrMessage As String
    Private m_strMessage As String

    Public Property DataFileName() As String
        Get
            Return m_strFileName
        End Get
        Set(strName As String)
            m_strFileName = strName
        End Set
    End Property


    Default Public ReadOnly Property Parameter(ByVal iIdx As Integer) As DataParameter
        Get
            ' An index outside the loaded range gives Nothing rather than an exception.
            If (iIdx >= 0 And iIdx < m_cParams.Length) Then
                Return m_cParams(iIdx)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ParameterCount() As Integer
        Get
            Return m_cParams.Length
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return m_strMessage
        End Get
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_strErrMessage
        End Get
    End Property
    Public Function GetParameterByName(ByVal strName As String) As DataParameter
        Dim obj As DataParameter = Nothing
        For j As Integer = 0 To m_cParams.Length - 1
            ' Matching ignores case and returns the first hit, or Nothing if no name matches.
            If (m_cParams(j).Name.ToUpper() = strName.ToUpper()) Then
                obj = m_cParams(j)
                Exit For
            End If
        Next
        Return obj
    End Function

    Public Function GetParameterValueByName(ByVal strName As String) As Double
        ' A missing parameter gives 0, which looks the same as a stored value of 0.
        Dim dblVal As Double = 0
        Dim obj As DataParameter = GetParameterByName(strName)
        If Not obj Is Nothing Then
            dblVal = obj.Value
        Else
        End If
        Return dblVal
    End Function

    Public Function GetParameterData(ByVal strPathFile As String, ByVal strCodeToSearch As String, Optional ByVal dblLenToSearch As Double = -1) As Boolean
        Dim bRetVal As Boolean = False

        ' Only the first word of the code is used, with a trailing space added so that "M8 x 20"
        ' searches for "M8 " and does not also match "M80".
        Dim iPos As Integer = strCodeToSearch.IndexOf(" ")
        If iPos > 0 Then strCodeToSearch = strCodeToSearch.Substring(0, iPos)
        strCodeToSearch = strCodeToSearch.Trim() + " "
        ' A missing file returns False and leaves DataFileName unchanged.
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            m_strFileName = strPathFile
            Try
                Using reader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim sRiga As String
                Dim cSep As Char() = New Char(0) {"|"c}
                Dim adbl() As String
                Dim bFound As Boolean = False
                'skip
                Dim dblLenOld As Double = 1.0E+18
                Do
                    sRiga = reader.ReadLine()
                    If Not sRiga Is Nothing Then
                        If (Not sRiga.StartsWith("#")) Then
                            ' A header line such as "<Code|Dia|Len>" has its tabs and angle
                            ' brackets stripped. It becomes one parameter per label, upper-cased
                            ' and with empty text. Resizing on each label leaves the array exactly
                            ' as long as the header.
                            If (sRiga.StartsWith("<")) Then
                                'is data type
                                sRiga = sRiga.Replace(vbTab, "")
                                sRiga = sRiga.Replace("<", "")
                                sRiga = sRiga.Replace(">", "")
                                adbl = sRiga.Split(cSep)
                                For i As Integer = 0 To (adbl.Length - 1)
                                    'label
                                    Dim cParam As New DataParameter(adbl(i).Trim().ToUpper(), "")
                                    Array.Resize(m_cParams, i + 1)
                                    m_cParams(i) = cParam
                                Next
                                bFound = True
                                'end skip
                            Else
                                ' Data lines before the first header are ignored.
                                If (bFound) Then
                                    sRiga = sRiga.Replace(vbTab, "")
                                    adbl = sRiga.Split(cSep)
                                    If adbl(0).TrimStart().StartsWith(strCodeToSearch) Then
                                        ' With no length given, the first row with a matching code
                                        ' wins and reading stops.
                                        If (dblLenToSearch < 0) Then
                                            For j As Integer = 0 To (Math.Min(adbl.Length, m_cParams.Length) - 1)
                                                m_cParams(j).Text = adbl(j).Trim()
                                            Next
                                            bRetVal = True
                                            Exit Do
                                        Else
                                            ' The third field is read as the length. Val takes its
                                            ' leading number, so "20mm" reads as 20.
                                            If dblLenToSearch = Val(adbl(2)) Then
                                                For j As Integer = 0 To (Math.Min(adbl.Length, m_cParams.Length) - 1)
                                                    m_cParams(j).Text = adbl(j).Trim()
                                                Next
                                                bRetVal = True
                                                Exit Do
                                            Else
                                                ' Without an exact match, the row nearest in length
                                                ' is kept and reading goes on. For a search of 22
                                                ' with rows of 20 and 25, the 20 row is stored
                                                ' (difference 2) and the 25 row is skipped
                                                ' (difference 3).
                                                If Math.Abs(Val(adbl(2)) - dblLenToSearch) < dblLenOld Then
                                                    'set the closer value
                                                    dblLenOld = Math.Abs(Val(adbl(2)) - dblLenToSearch)
                                                    For j As Integer = 0 To (Math.Min(adbl.Length, m_cParams.Length) - 1)
                                                        m_cParams(j).Text = adbl(j).Trim()
                                                    Next
                                                    bRetVal = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While Not sRiga Is Nothing
                End Using
            Catch ex As Exception
                ' The result keeps whatever was found before the error.
                m_strErrMessage = ex.ToString()
            End Try
        End If
        Return bRetVal
    End Function


End Class
