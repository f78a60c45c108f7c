Imports ICAOCommon

''' <summary>The helpers the splined shaft calls that the linked UTILS (003's and 014's) does not hold.</summary>
Partial Module UTILS

    ''' <summary>The standards' tables: the Norme folder below NormeDir (the application folder when unset).</summary>
    Public Function GetLibraryDBFolder() As String
        Dim strFolder As String = ""
        Dim rk As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If rk IsNot Nothing Then strFolder = rk.GetValue("NormeDir")
        If strFolder = "" Then strFolder = GetAppFolder()
        If Not strFolder.EndsWith("\") AndAlso Not strFolder.EndsWith("/") Then strFolder &= "\"
        Return strFolder & "Norme"
    End Function

    ''' <summary>A length in the page's units, in the system's (metres).</summary>
    Public Function ConvertToSystemUnits(ByVal objPage As Object, ByVal value As Double) As Double
        Return New UnitUtils().ConvertUnits(objPage, value, UnitUtils.ICUnit.icPageUnit, UnitUtils.ICUnit.icSystemUnit)
    End Function

    ''' <summary>The point at the distance from the start in the direction of the angle (degrees, counter-clockwise from +X).</summary>
    Public Sub MovePointAtDistanceAndAngle(ByVal dxStart As Double, ByVal dyStart As Double, ByVal dblDist As Double, ByVal dblAngle As Double, ByRef dXDest As Double, ByRef dYDest As Double)
        dXDest = dxStart + dblDist * Math.Cos(dblAngle * Math.PI / 180)
        dYDest = dyStart + dblDist * Math.Sin(dblAngle * Math.PI / 180)
    End Sub

End Module
