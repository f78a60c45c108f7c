Imports System.IO

''' <summary>
''' Thread pitches for the boss dialog (Norme\BossThread\ThreadPitch.dat, in inch units
''' ThreadPitch_ENG.dat with threads per inch) and the dialog's saved presets
''' (Prefs\BossThread1Settings.dat, in inch units BossThread1Settings_ENG.dat).
''' Both are tab-separated; lines starting with "#" are comments.
''' </summary>
Module DataUtils

    Private Function GetPitchFile(ByVal bEnglish As Boolean) As String
        Return GetLibraryDBFolder() & "\BossThread\" & If(bEnglish, "ThreadPitch_ENG.dat", "ThreadPitch.dat")
    End Function

    Private Function GetSettingsFile(ByVal bEnglish As Boolean) As String
        Dim strPrefs As String = GetPrefsFolder()
        If Not strPrefs.EndsWith("\") Then strPrefs = strPrefs & "\"
        Return strPrefs & If(bEnglish, "BossThread1Settings_ENG.dat", "BossThread1Settings.dat")
    End Function

    Private Function ReadRows(ByVal strFile As String) As List(Of String())
        Dim rows As New List(Of String())
        If File.Exists(strFile) Then
            For Each strLine As String In File.ReadAllLines(strFile, System.Text.Encoding.Default)
                If strLine.Trim() <> "" AndAlso Not strLine.StartsWith("#") Then rows.Add(strLine.Split(vbTab.ToCharArray()))
            Next
        End If
        Return rows
    End Function

    ''' <summary>
    ''' Fills the combo with the pitches of the first table row whose diameter is not below
    ''' dDiameter (coarse pitch first), or with every pitch of the table when bAll is set.
    ''' </summary>
    Public Function populatePitchCombo(ByVal cCombo As ComboBox, ByVal dDiameter As Double, ByVal bAll As Boolean, ByVal bEnglish As Boolean) As Boolean
        cCombo.Items.Clear()
        For Each items As String() In ReadRows(GetPitchFile(bEnglish))
            If bAll Then
                For i As Integer = 1 To items.Length - 1
                    If items(i).Trim() <> "" AndAlso Not cCombo.Items.Contains(items(i).Trim()) Then cCombo.Items.Add(items(i).Trim())
                Next
            ElseIf Val(items(0)) >= dDiameter - 0.0001 Then
                For i As Integer = 1 To items.Length - 1
                    If items(i).Trim() <> "" Then cCombo.Items.Add(items(i).Trim())
                Next
                Exit For
            End If
        Next
        Return cCombo.Items.Count > 0
    End Function

    ''' <summary>Lists the saved presets (ID, name) of the unit system.</summary>
    Public Function populateComboSettings(ByVal cCombo As ComboBox, ByVal bEnglish As Boolean) As Boolean
        cCombo.Items.Clear()
        For Each items As String() In ReadRows(GetSettingsFile(bEnglish))
            If items.Length > 1 Then cCombo.Items.Add(New SettingInfo(items(1), CInt(Val(items(0)))))
        Next
        Return True
    End Function

    ''' <summary>
    ''' Appends the dialog's values as a preset named strName, with the next free ID:
    ''' ID, name, diameter, length, pitch, run-out diameter and length, body diameter and length, chamfer.
    ''' </summary>
    Public Function SaveBossThread1Settings(ByVal strName As String, ByVal cDlg As dlgBossThread1) As Boolean
        Try
            Dim strFile As String = GetSettingsFile(cDlg.EnglishUnit)
            Dim iID As Integer = 0
            For Each items As String() In ReadRows(strFile)
                iID = Math.Max(iID, CInt(Val(items(0))))
            Next
            Dim strLine As String = String.Join(vbTab, New String() {CStr(iID + 1), strName,
                cDlg.txtDiameter.Text, cDlg.ComboLength.Text, cDlg.ComboPitch.Text,
                cDlg.ComboRunOutDiam.Text, cDlg.ComboRunOutLength.Text,
                cDlg.ComboCylDiam.Text, cDlg.ComboCylLength.Text, CStr(cDlg.ComboChamfer.SelectedIndex)})
            Directory.CreateDirectory(Path.GetDirectoryName(strFile))
            File.AppendAllText(strFile, strLine & vbCrLf, System.Text.Encoding.Default)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Puts the values of preset iID into the dialog.</summary>
    Public Function GetBossThread1Settings(ByVal iID As Integer, ByVal cDlg As dlgBossThread1, ByVal bEnglish As Boolean) As Boolean
        For Each items As String() In ReadRows(GetSettingsFile(bEnglish))
            If CInt(Val(items(0))) = iID AndAlso items.Length >= 10 Then
                ' The diameter first: its change refills the pitch list, the pitch is set after.
                cDlg.txtDiameter.Text = items(2)
                cDlg.ComboLength.Text = items(3)
                cDlg.ComboPitch.Text = items(4)
                cDlg.ComboRunOutDiam.Text = items(5)
                cDlg.ComboRunOutLength.Text = items(6)
                cDlg.ComboCylDiam.Text = items(7)
                cDlg.ComboCylLength.Text = items(8)
                If CInt(Val(items(9))) < cDlg.ComboChamfer.Items.Count Then cDlg.ComboChamfer.SelectedIndex = CInt(Val(items(9)))
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Removes preset iID from the file.</summary>
    Public Function DeleteBossThread1Settings(ByVal iID As Integer, ByVal bEnglish As Boolean) As Boolean
        Try
            Dim strFile As String = GetSettingsFile(bEnglish)
            If Not File.Exists(strFile) Then Return False
            Dim lines As New List(Of String)
            Dim bFound As Boolean = False
            For Each strLine As String In File.ReadAllLines(strFile, System.Text.Encoding.Default)
                If Not strLine.StartsWith("#") AndAlso strLine.Trim() <> "" AndAlso CInt(Val(strLine.Split(vbTab.ToCharArray())(0))) = iID Then
                    bFound = True
                Else
                    lines.Add(strLine)
                End If
            Next
            File.WriteAllLines(strFile, lines.ToArray(), System.Text.Encoding.Default)
            Return bFound
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
