' Reads pipe-delimited text data files to fill WinForms ComboBoxes and to look up values for a
' chosen entry; lines starting with "#" are treated as comments throughout. populateComboNorme
' lists the norms from the SplinedShaft ini file, populateComboDiam lists the size keys of a data
' file, and GetDataValues then reads the matching row of that same file together with its unit
' tag. The material, custom-title and custom-item routines fill other combos, and
' GetMaterialDensity reads one numeric field for a material. No state is shared: each routine
' opens, scans and closes its own reader.
Imports System.IO
Imports ICAOCommon.UnitUtils


Module DataUtils

#Region "Read Data In Combo Lists "


    ''' <summary>
    ''' Builds one NormativeData item from the first six trimmed fields of each usable line of
    ''' SplinedShaft.ini in the library DB folder. Returns False when the file is missing, or when
    ''' reading throws, after the exception is shown in a message box.
    ''' </summary>
    Public Function populateComboNorme(ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        Dim bRet As Boolean = False
        Dim strPathNorme As String = GetLibraryDBFolder() & "\SplinedShaft\SplinedShaft.ini"
        If My.Computer.FileSystem.FileExists(strPathNorme) Then
            Try
                Dim objReader As New StreamReader(strPathNorme, System.Text.Encoding.Default)
                Dim line As String
                Dim delimiter As Char() = {"|"c}
                Do
                    line = objReader.ReadLine()
                    If (line IsNot Nothing) Then
                        If Not line.StartsWith("#") Then
                            Dim vals As String() = line.Split(delimiter)
                            ' A line needs at least six fields: "A|B|C|D|E|F" is used, while a
                            ' five-field line is skipped silently. Fields beyond the sixth are
                            ' ignored.
                            If vals.Length > 5 Then
                                Dim n As New NormativeData(vals(0).Trim(), vals(1).Trim(), vals(2).Trim(), vals(3).Trim(), vals(4).Trim(), vals(5).Trim())
                                cCombo.Items.Add(n)
                                bRet = True
                            End If

                        End If

                    End If
                Loop Until line Is Nothing
                objReader.Close()
                ' This overrides the per-row flag, so a readable file holding only comments still
                ' returns True.
                bRet = True
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "IPROSplinedShaft - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                bRet = False
            End Try


        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Lists the distinct trimmed first fields of the file. Returns True only if at least one item
    ''' was added; a missing file or a read error returns False with no message.
    ''' </summary>
    Public Function populateComboDiam(ByVal cCombo As ComboBox, ByVal strPathFile As String) As Boolean
        cCombo.Items.Clear()
        Dim bRet As Boolean = False
        If My.Computer.FileSystem.FileExists(strPathFile) Then

            Try
                Dim objReader As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim line As String
                Dim delimiter As Char() = {"|"c}
                Do
                    line = objReader.ReadLine()
                    If (line IsNot Nothing) Then
                        ' Trimming first lets indented comment and tag lines such as "  <UNIT> MM"
                        ' be recognised. Removing tabs keeps keys like "M10\t|..." from carrying
                        ' tab characters.
                        line = line.Trim()
                        If Not line.StartsWith("#") And Not line.StartsWith("<") Then
                            line = line.Replace(vbTab, "")
                            Dim vals As String() = line.Split(delimiter)
                            Dim str As String = ""
                            Try
                                str = vals(0).Trim()
                                If str <> "" Then
                                    ' Duplicate keys across rows appear once, at the position of
                                    ' their first occurrence.
                                    If cCombo.FindStringExact(str) < 0 Then
                                        cCombo.Items.Add(str)
                                        bRet = True
                                    End If
                                    
                                End If
                            Catch ex As Exception

                            End Try


                        End If

                    End If
                Loop Until line Is Nothing
                objReader.Close()

            Catch ex As Exception
                bRet = False
            End Try


        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Finds the first row whose trimmed first field equals strDiam and writes fields 1 to 4 and
    ''' the last field to the ByRef outputs. For example, "M20|20|30|18|19.5|x" gives 20, 30, 18,
    ''' 19.5 and "x". Val reads the leading number with a period as decimal separator. Because of
    ''' Exit Do, only &lt;UNIT&gt; lines that come before the matched row set iUnit. Unrecognised
    ''' unit text leaves iUnit unchanged. No return type is declared, so the Boolean comes back as
    ''' Object.
    ''' </summary>
    Public Function GetDataValues(ByVal strFileData As String, _
                                  ByVal strDiam As String, ByRef dMaxDiam As Double, _
                                  ByRef dLenTooth As Double, ByRef iNumTeeth As Integer, _
                                  ByRef dExtDiam As Double, ByRef strLastField As String, _
                                  ByRef iUnit As ICUnit)
        Dim bRet = False

        If My.Computer.FileSystem.FileExists(strFileData) Then

            Try
                Dim objReader As New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim line As String
                Dim delimiter As Char() = {"|"c}
                Do
                    line = objReader.ReadLine()
                    If (line IsNot Nothing) Then
                        line = line.Trim()
                        If Not line.StartsWith("#") Then
                            If Not line.StartsWith("<UNIT>") Then
                                line = line.Replace(vbTab, "")
                                Dim vals As String() = line.Split(delimiter)
                                Dim strtitle As String = ""
                                ' If a row has fewer than five fields, indexing throws here, the
                                ' row is skipped, and scanning continues.
                                Try
                                    strtitle = vals(0).Trim()
                                    If strtitle = strDiam Then
                                        dMaxDiam = Val(vals(1))
                                        dLenTooth = Val(vals(2))
                                        ' CInt rounds half to even, so "18.5" gives 18 and "19.5"
                                        ' gives 20.
                                        iNumTeeth = CInt(Val(vals(3)))
                                        dExtDiam = Val(vals(4))
                                        ' With exactly five fields, this is the same text as the
                                        ' external diameter field, untrimmed.
                                        strLastField = vals(vals.Length - 1)
                                        bRet = True
                                        Exit Do
                                    End If
                                Catch ex As Exception

                                End Try
                            Else
                                ' For example, "<UNIT> MM" leaves " MM", which trims to "MM" and
                                ' selects millimetres.
                                Dim strTag As String = line.Replace("<UNIT>", "")
                                If strTag.Trim() = "INCHES" Then
                                    iUnit = ICUnit.UNIT_INCH
                                ElseIf strTag.Trim() = "MILLIMETERS" Or strTag.Trim() = "MM" Then
                                    iUnit = ICUnit.UNIT_MM
                                ElseIf strTag.Trim() = "FEET" Then
                                    iUnit = ICUnit.UNIT_FEET
                                End If
                                     
                            End If          

                        End If

                    End If
                Loop Until line Is Nothing
                objReader.Close()

            Catch ex As Exception
                bRet = False
            End Try


        End If
        Return bRet
    End Function

#End Region

#Region "CUSTOM COMBO POPULATION "

    '*****************************************************************
    '*****************************************************************
    '*                                                               *
    '*   GRID COMBO POPULATION METHODS                               *
    '*                                                               *
    '*                                                               *
    '*****************************************************************
    '*****************************************************************

    Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
        ' Adds a first field only when it differs from the previously added one, so only
        ' consecutive repeats collapse. Rows Steel, Steel, Brass, Steel give Steel, Brass, Steel.
        Dim bRet As Boolean = False
        cCombo.Items.Clear()
        ' si legge il file contente i materiali 
        If My.Computer.FileSystem.FileExists(strFileData) Then

            Try
                Dim objReader As New StreamReader(strFileData, System.Text.Encoding.Default)
                Dim line As String
                Dim delimiter As Char() = {"|"c}
                Dim vals As String()
                Dim clInterface As String = ""
                Do
                    line = objReader.ReadLine()
                    If (line IsNot Nothing) Then

                        line = line.Replace(vbTab, "")

                        If line IsNot Nothing Then

                            If Not line.StartsWith("#") Then

                                vals = line.Split(delimiter)

                                ' Blank lines give an empty vals(0) and are skipped. A
                                ' whitespace-only first field trims to "", which matches the
                                ' initial clInterface and is also skipped.
                                If vals(0) <> "" Then

                                    If vals(0).Trim() <> clInterface Then

                                        cCombo.Items.Add(vals(0).Trim())
                                        clInterface = vals(0).Trim()

                                        bRet = True

                                    End If

                                End If

                            End If

                        End If

                    End If
                Loop Until line Is Nothing
                objReader.Close()
                ' Any complete read returns True, even when no material was added.
                bRet = True
            Catch ex As Exception
                bRet = False
            End Try

        End If
        Return bRet
    End Function

   
    ''' <summary>
    ''' metodo che popola le Combo della griglia in uscita con le intestazioni personalizzate
    ''' </summary>
    Public Sub populateGridComboWithCustomNames(ByVal cCombo As ComboBox)
       
        ' Fills the combo from Titles.dat in the prefs Customs folder, taking the trimmed first
        ' tab-separated field of each non-comment line. No duplicate or blank filtering is done,
        ' so an empty line adds an empty item.
        cCombo.Items.Clear()

        Dim strPathTitleFile As String = GetPrefsFolder() & "\Customs\Titles.dat"
        If My.Computer.FileSystem.FileExists(strPathTitleFile) Then
            Dim objReader As StreamReader = Nothing
            Try
                objReader = New StreamReader(strPathTitleFile, System.Text.Encoding.Default)
                Dim line As String
                Dim delimiter As Char() = {vbTab}
                Do
                    line = objReader.ReadLine()
                    If (line IsNot Nothing) Then
                        If Not line.StartsWith("#") Then
                            Dim vals As String() = line.Split(delimiter)
                            cCombo.Items.Add(vals(0).Trim)
                        End If
                    End If
                Loop Until line Is Nothing
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "IPROSprings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Finally closes the reader whether reading finished or threw.
                If objReader IsNot Nothing Then objReader.Close()
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Reads a file named after strTitle, e.g. "Finish" gives "&lt;prefs&gt;\Customs\Finish.dat",
    ''' and adds each trimmed non-comment line as an item.
    ''' </summary>
    Public Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As ComboBox)
        'popolazione della combo 
        Dim strPathFile As String = GetPrefsFolder() & "\Customs\" & strTitle & ".dat"
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim objReader As New StreamReader(strPathFile, System.Text.Encoding.Default)

                Dim line As String

                ' Clearing happens only after the file exists and opens, so a missing file leaves
                ' the combo's previous items in place.
                cCombo.Items.Clear()
                Do
                    line = objReader.ReadLine()
                    If (line IsNot Nothing) Then
                        If Not line.StartsWith("#") Then
                            cCombo.Items.Add(line.Trim)
                        End If

                    End If
                Loop Until line Is Nothing
                objReader.Close()

            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region

#Region "other public methods "
    ''' <summary>
    ''' Returns the second field of the first line whose trimmed first field equals strMaterial.
    ''' Commas become periods before Val, so "Steel|7,85" gives 7.85. A missing file, an absent
    ''' material or a read error all return 0, so a returned 0 cannot be told apart from a stored
    ''' zero.
    ''' </summary>
    Public Function GetMaterialDensity(ByVal strPathMatFile As String, ByVal strMaterial As String) As Double
        Dim dDensity As Double = 0
        If My.Computer.FileSystem.FileExists(strPathMatFile) Then
            Try
                Dim objReader As New StreamReader(strPathMatFile, System.Text.Encoding.Default)
                Dim line As String
                Dim delimiter As Char() = {"|"c}
                
                Do
                    line = objReader.ReadLine()
                    If (line IsNot Nothing) Then

                        If Not line.StartsWith("#") Then

                            Dim vals As String() = line.Split(delimiter)

                            ' Single-field lines are skipped, so vals(1) always exists below.
                            If vals.Length > 1 Then
                                If vals(0).Trim = strMaterial Then
                                    dDensity = Val(vals(1).Trim.Replace(",", "."))
                                    Exit Do
                                End If
                            
                            End If

                        End If

                    End If
                Loop Until line Is Nothing
                objReader.Close()

            Catch ex As Exception
            End Try

        End If
        Return dDensity
    End Function
#End Region


End Module
