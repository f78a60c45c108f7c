''' <summary>
''' The library helpers of Utils: the part's norm folder, tables' folder and normatives INI, read from
''' its registry key (PartKey) under the suite's, or its default folder (PartFolder) when the key is
''' absent. Linked, with Utils.vb, by the parts that keep such a library (010, 016, 026); each names
''' both constants in its own Partial Module Utils.
''' </summary>
Partial Module Utils
    Public Function GetLibraryDataFolder(ByVal iIDNorma As Integer) As String
        Dim strNormeFolder As String = GetNormeFolder()
        Dim folder As String = ""
        Dim iniFolder As String = Nothing
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\" & PartKey & "\\")
        If Not (rKey Is Nothing) Then
            ' prendo la cartella dati della libraria corrente
            iniFolder = rKey.GetValue("Norme Dir#" & iIDNorma)
            rKey.Close()
            ' The registry value is appended as is, with no separator added. If the value is
            ' absent, the result is just the norme folder.
            folder = strNormeFolder & iniFolder
        Else
            'di default se non impostato
            iniFolder = "\Norme\UNI\"
            folder = strNormeFolder & iniFolder
        End If
        Return folder
    End Function

    Public Function GetLibraryCompFolder(Optional ByVal iIDFamily As Integer = 0) As String
        Dim folder As String = ""
        Dim iniFolder As String = ""
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\" & PartKey & "\\")
        If Not (rKey Is Nothing) Then
            ' prendo la cartella dati della libraria corrente
            iniFolder = rKey.GetValue("Data#" & iIDFamily)
            rKey.Close()
            ' The value is returned as read. When the part's key exists but the value does not,
            ' the result is Nothing. The default applies only when the key itself is absent.
            folder = iniFolder
        Else
            'di default se non impostato
            iniFolder = PartFolder & "\"
            folder = iniFolder
        End If
        Return folder
    End Function

    Public Function GetLibraryINIFile(Optional ByVal iIDFamily As Integer = 0) As String
        Dim folder As String = ""
        Dim iniFile As String = ""
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\" & PartKey & "\\")
        If Not (rKey Is Nothing) Then
            ' prendo il file Ini della libraria corrente
            iniFile = rKey.GetValue("File INI#" & iIDFamily)
            rKey.Close()
            ' Same rule as GetLibraryCompFolder: the default file name is used only when the
            ' part's key is absent.
            folder = iniFile
        Else
            'di default se non impostato
            iniFile = PartFolder & ".ini"
            folder = iniFile
        End If
        Return folder
    End Function
End Module
