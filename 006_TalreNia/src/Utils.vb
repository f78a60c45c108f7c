''' <summary>
''' Registry helpers of the numbering dialogs: the active language and the suite's folders.
''' </summary>
Friend Module Utils

    ''' <summary>
    ''' Reads the Language value under the current user's suite key and, if one is set, makes it the
    ''' thread's UI culture so resource lookups made afterwards on this thread use it. Any failure,
    ''' such as an unknown culture name, is swallowed and the culture stays as it was.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim strLang As String = ""
        Try
            Dim oKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If oKey IsNot Nothing Then
                strLang = CType(oKey.GetValue("Language"), String)
            End If
            ' A missing value leaves strLang as Nothing, which VB compares equal to "", so the
            ' culture is only changed for a real name.
            If strLang <> "" Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strLang)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function GetPrefsFolder() As String
        Return GetFolder("PrefsDir", "C:\IronPROXT\Prefs")
    End Function

    ''' <summary>The numbering store: NumberingDir, else the Numbering folder of the preferences.</summary>
    Public Function GetNumberingFolder() As String
        Return GetFolder("NumberingDir", GetPrefsFolder() & "\Numbering")
    End Function

    ''' <summary>
    ''' Returns a folder named by a registry value, with %APPDATA% expanded, or strDefault when the
    ''' key or value is missing or empty. For example, "%APPDATA%\X\" becomes the roaming AppData
    ''' path plus "\X".
    ''' </summary>
    Private Function GetFolder(ByVal strValue As String, ByVal strDefault As String) As String
        Dim sFolder As String = ""
        Dim oKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not oKey Is Nothing Then
            sFolder = CStr(oKey.GetValue(strValue))
            If sFolder IsNot Nothing AndAlso sFolder.Contains("%APPDATA%") Then
                sFolder = sFolder.Replace("%APPDATA%", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
            End If
        End If
        If sFolder = "" Then
            sFolder = strDefault
        End If
        ' Trailing slashes are trimmed so callers can always append "\name".
        Return sFolder.TrimEnd("\"c, "/"c)
    End Function

End Module
