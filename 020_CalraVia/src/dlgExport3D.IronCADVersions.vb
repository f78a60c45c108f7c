Imports Microsoft.Win32

Partial Public Class dlgExport3D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The IronCAD versions installed, as their key names under HKLM\Software\IronCAD\New User
    ''' Settings (e.g. "IRONCAD 19.0"), in registry order and with the filter that
    ''' getRequestedIronCADInstalled applies, so a list index selects the same version there.
    ''' Nothing when the key is missing or no version matches.
    ''' </summary>
    Private Function getIronCADInstalled() As String()
        Dim sRet() As String = Nothing
        Dim iL As Integer = 0
        Try
            Dim rk As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            For Each sKey As String In rk.GetSubKeyNames()
                If sKey.ToUpper.StartsWith("IRONCAD") And Not sKey.ToUpper.StartsWith("IRONCAD COMPOSE") And Not sKey.ToUpper.StartsWith("IRONCAD DRAFT") Then
                    ReDim Preserve sRet(iL)
                    sRet(iL) = sKey
                    iL += 1
                End If
            Next
        Catch ex As Exception
        End Try
        Return sRet
    End Function

End Class
