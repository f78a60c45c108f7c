' Resolves the material folder, preferring a per-user registry value over GetNormeFolder's Norme
' subfolder, and resets a shape's surface finish to its defaults.
Imports interop.ICApiIronCAD
Imports ICAOCommon

''' <summary>The material folder and the removal of a surface finish, which 010, 021 and 026 link.</summary>
Partial Module Utils
    Public Function GetMaterialFolder() As String
        Dim strMaterialPath As String
        strMaterialPath = ""
        Dim oKey As Microsoft.Win32.RegistryKey
        oKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not oKey Is Nothing Then
            strMaterialPath = CStr(oKey.GetValue("MaterialDir"))
            oKey.Close()
        End If
        ' A missing key, a missing value or an empty one all leave this empty and select the
        ' fallback.
        If strMaterialPath = "" Then
            strMaterialPath = GetNormeFolder() + "Norme\Materials\"
        End If
        GetMaterialFolder = strMaterialPath
    End Function

    Public Sub ResetSurfaceFinish(ByVal objShape As Object)

        Dim cSurfFinish As New ICSurfaceFinish
        cSurfFinish.Shape = objShape
        cSurfFinish.AssignDefaults()
        cSurfFinish = Nothing

    End Sub
End Module
