''' <summary>The library and material folders, which 003 (and the parts linking its Utils) link.</summary>
Partial Module Utils
    ''' <summary>
    ''' Both functions read a folder path from the add-in's key under HKEY_CURRENT_USER:
    ''' GetLibraryFolder from the MelneToDir value, GetMaterialFolder from MaterialDir. A missing
    ''' key gives an empty string. Only GetLibraryFolder also turns a registry error into an empty
    ''' string.
    ''' </summary>
    Public Function GetLibraryFolder() As String
        Dim ret As String = ""

        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regkey IsNot Nothing Then
                ret = regkey.GetValue("MelneToDir")
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return ret
    End Function

    Public Function GetMaterialFolder() As String

        Dim ret As String = ""

        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If regkey IsNot Nothing Then
            ret = regkey.GetValue("MaterialDir")
        End If

        Return ret
    End Function
End Module
