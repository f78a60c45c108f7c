''' <summary>The suite's application folder, which 019 and 027 link.</summary>
Partial Module Utils
    ''' <summary>
    ''' Liest aus Registry das Anwendungsverzeichnis aus
    ''' </summary>
    ''' <returns>String Anwendungsverzeichnis</returns>
    ''' <remarks></remarks>
    Function GetAppFolder() As String
        Dim sAppFolder As String = ""
        Dim objSubKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not objSubKey Is Nothing Then
            sAppFolder = objSubKey.GetValue("ApplDir")
        End If
        ' A missing key or value also ends here: Nothing compares equal to an empty string, so the
        ' fixed default folder is used.
        If sAppFolder = "" Then sAppFolder = "C:\IronPROXT\"
        Return sAppFolder
    End Function
End Module
