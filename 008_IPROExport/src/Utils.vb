' Reads settings from the current user's registry: the UI language, the application and
' preferences folders, and, from a CAD application's version-specific keys, its working directory
' and recent-file list. The folder lookups fall back to fixed default paths when a key or value is
' missing, while the version-based lookups return an empty string or zero. GetIronCADVersion
' supplies the version that GetWorkingDir and, unless one is passed in, GetRecentlyOpenedFiles
' append to build the per-version subkey name.
Imports interop.ICApiIronCAD
Imports Microsoft.Win32

Module Utils
	''' <summary>
	''' Uses the Language value, when non-empty, as a culture name for the current thread's UI
	''' culture; for example "fr-FR" selects French resources. Any exception, such as an unknown
	''' culture name, is swallowed and the culture is left unchanged.
	''' </summary>
	Public Sub setActiveLanguage()
		Dim strActive As String = ""
		
		Try
			Dim regApplDir As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
			If (Not regApplDir Is Nothing) Then
				strActive = regApplDir.GetValue("Language")
			End If
			
			If strActive <> "" Then
				Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strActive)
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	Public Function GetAppFolder() As String
        Dim strAppFolder As String
        Dim regApplDir As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")  'HKEY_CURRENT_USER
        Dim regSubApplDir As RegistryKey
        strAppFolder = Nothing

        If (Not regApplDir Is Nothing) Then
            ' Each parent key is closed as soon as its child has been opened, walking down one
            ' level at a time.
            regSubApplDir = regApplDir.OpenSubKey("Prirevo")  'HKEY_CURRENT_USER\Software
            regApplDir.Close()
            If (Not regSubApplDir Is Nothing) Then
                Dim regPrirevoDir As RegistryKey = regSubApplDir
                regSubApplDir = regSubApplDir.OpenSubKey("IronPROXT") 'HKEY_CURRENT_USER\Software\Prirevo
                regPrirevoDir.Close()
                If (Not regSubApplDir Is Nothing) Then
                    strAppFolder = regSubApplDir.GetValue("ApplDir")
                    regSubApplDir.Close()
                End If
            End If
        End If

        ' A missing key or value leaves strAppFolder as Nothing, which VB treats as equal to "",
        ' so both cases use the default path.
        If strAppFolder = "" Then
            strAppFolder = "C:\IronPROXT\"
        End If

        Return strAppFolder
	End Function
	
	Public Function GetPrefsFolder() As String
        Dim regApplDir As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")  'HKEY_CURRENT_USER
        Dim strPrefsFolder As String = ""
        If (Not regApplDir Is Nothing) Then  'PrefsDir

            strPrefsFolder = regApplDir.GetValue("PrefsDir")
            ' An %APPDATA% placeholder is expanded to the user's roaming application-data folder;
            ' a missing value skips this and then counts as "" below, giving the default.
            If strPrefsFolder IsNot Nothing AndAlso strPrefsFolder.Contains("%APPDATA%") Then
                Dim appDataFolderName As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                strPrefsFolder = strPrefsFolder.Replace("%APPDATA%", appDataFolderName)
            End If
        End If

        If strPrefsFolder = "" Then
            strPrefsFolder = "C:\IronPROXT\Prefs"
        End If

        Return strPrefsFolder
    End Function

    Public Function GetIronCADVersion() As String
        Dim strVersion As String = ""
        Dim regApplDir As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")       'HKEY_CURRENT_USER
        Dim regSubApplDir As RegistryKey

        If (Not regApplDir Is Nothing) Then
            regSubApplDir = regApplDir.OpenSubKey("IronCAD")                                     'HKEY_CURRENT_USER\Software
            If (Not regSubApplDir Is Nothing) Then
                ' The version comes from a subkey with the same name as its parent, two levels
                ' under Software; if any level is missing, "" is returned.
                regSubApplDir = regSubApplDir.OpenSubKey("IronCAD")
                If (Not regSubApplDir Is Nothing) Then
                    strVersion = regSubApplDir.GetValue("ProductVersion")
                End If
            End If
        End If
        Return strVersion
    End Function

    Public Function GetWorkingDir() As String
        Dim currentVersion As String
        Dim strWorkingDir As String = ""
        currentVersion = GetIronCADVersion()

        ' Without a version the per-version key name cannot be built, so the result stays "".
        If currentVersion <> "" Then
            Dim regApplDir As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")       'HKEY_CURRENT_USER
            Dim regSubApplDir As RegistryKey

            If (Not regApplDir Is Nothing) Then
                regSubApplDir = regApplDir.OpenSubKey("IronCAD")                                     'HKEY_CURRENT_USER\Software
                If (Not regSubApplDir Is Nothing) Then
                    Dim regVersApplDir As RegistryKey = regSubApplDir.OpenSubKey("IronCAD " & currentVersion)
                    If (Not regVersApplDir Is Nothing) Then
                        regSubApplDir = regVersApplDir.OpenSubKey("Directories")
                        If (Not regSubApplDir Is Nothing) Then
                            strWorkingDir = regSubApplDir.GetValue("Working")
                        End If
                    End If
                End If
            End If
        End If
        Return strWorkingDir
    End Function

    ''' <summary>
    ''' Collects the non-empty File1 to FileN values of the version's Recent File List key, where N
    ''' is NumberofRecentlyChangeFiles under General, and returns how many were stored. strFileList
    ''' is ByRef because it is reallocated here.
    ''' </summary>
    Public Function GetRecentlyOpenedFiles(ByRef strFileList() As String, Optional ByVal strICVer As String = "") As Integer
        Dim i, iCount, iMax As Integer
        Dim strFileName, strEntry As String
        Dim strVersion As String

        If strICVer = "" Then   'currentVersion is passed in api; if user pressed PSA menu uses whatever version is open
            strVersion = GetIronCADVersion()
        Else
            strVersion = strICVer
        End If

        If strVersion <> "" Then
            Dim regApplDir As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")       'HKEY_CURRENT_USER
            Dim regSubApplDir As RegistryKey

            If (Not regApplDir Is Nothing) Then
                regSubApplDir = regApplDir.OpenSubKey("IronCAD")                                     'HKEY_CURRENT_USER\Software
                If (Not regSubApplDir Is Nothing) Then
                    Dim regVersApplDir As RegistryKey = regSubApplDir.OpenSubKey("IronCAD " & strVersion)
                    If (Not regVersApplDir Is Nothing) Then
                        regSubApplDir = regVersApplDir.OpenSubKey("General")
                        If (Not regSubApplDir Is Nothing) Then
                            ' If any key along the way is missing, the return value is never
                            ' assigned and defaults to 0.
                            iMax = regSubApplDir.GetValue("NumberofRecentlyChangeFiles")
                            'Get List of recents files for the right version of IronCAD
                            regSubApplDir = regVersApplDir.OpenSubKey("Recent File List")
                            If (Not regSubApplDir Is Nothing) Then
                                iCount = 0
                                ' With N = 3 and only File1 and File3 set, these land at indices 0
                                ' and 1 and the result is 2; an absent value reads as Nothing,
                                ' equals "", and is skipped.
                                For i = 1 To iMax
                                    strEntry = "File" & CStr(i)
                                    strFileName = regSubApplDir.GetValue(strEntry)
                                    If strFileName <> "" Then
                                        ' Once at least one entry has been stored, the array holds
                                        ' one more element than the count; callers should loop
                                        ' over the returned count, not the array length.
                                        ReDim Preserve strFileList(iCount + 1)
                                        strFileList(iCount) = strFileName
                                        iCount = iCount + 1
                                    End If
                                Next i
                                GetRecentlyOpenedFiles = iCount
                                regVersApplDir.Close()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function
End Module
