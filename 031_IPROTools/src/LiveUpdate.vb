Imports System.IO
Imports Microsoft.Win32

Namespace IPROLiveUpdate

    ''' <summary>
    ''' Looks for a newer version of the suite in the update folder named by the LiveUpdate key
    ''' (UpdateFolder, holding Version.txt with the version on its first line and the setup named
    ''' on its second). The check time is kept in LastCheck; a newer version is offered to the user.
    ''' </summary>
    Public Class IPROLUpd

        Public Sub StartLiveUpdate()
            Dim strSetup As String = FindUpdate()
            If strSetup <> "" Then
                If MessageBox.Show("A new version is available. Install it now?", "Live Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Process.Start(New ProcessStartInfo(strSetup) With {.UseShellExecute = True})
                End If
            End If
        End Sub

        ''' <summary>The setup of a version newer than ProductVersion, or "".</summary>
        Friend Shared Function FindUpdate() As String
            Dim regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT\LiveUpdate")
            regKey.SetValue("LastCheck", Now.ToString("yyyy-MM-dd HH:mm:ss"))
            Dim strFolder As String = CStr(regKey.GetValue("UpdateFolder", ""))
            If strFolder = "" Then Return ""
            Dim strVersionFile As String = Path.Combine(strFolder, "Version.txt")
            If Not File.Exists(strVersionFile) Then Return ""
            Dim strLines() As String = File.ReadAllLines(strVersionFile)
            If strLines.Length < 2 Then Return ""
            Dim strInstalled As String = CStr(Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT").GetValue("ProductVersion", ""))
            If VersionNumber(strLines(0)) <= VersionNumber(strInstalled) Then Return ""
            Dim strSetup As String = Path.Combine(strFolder, strLines(1).Trim)
            If Not File.Exists(strSetup) Then Return ""
            Return strSetup
        End Function

        ''' <summary>"18.06.01" gives 180601; "" gives 0.</summary>
        Friend Shared Function VersionNumber(ByVal strVersion As String) As Long
            Dim lValue As Long = 0
            For Each strPart As String In strVersion.Trim.Split("."c)
                lValue = lValue * 100 + CLng(Val(strPart))
            Next
            Return lValue
        End Function

    End Class

End Namespace
