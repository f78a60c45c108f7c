Imports System.Runtime.InteropServices

''' <summary>What makes the shared Placement (also linked by 016) the bearings' drop: its class identity and the drop with its licence check.</summary>
<Guid("B83D9406-0BBF-11D5-85DD-00E08110F9CF"), _
ClassInterface(ClassInterfaceType.None), _
ProgIdAttribute("Cuscinetti.Placement")> _
Partial Public Class Placement

    Public Sub OnDragDropCreateBearing(ByVal pDragDropHook As Object)
        Dim cLicence As New IPROMain.IPROLic
        Dim lValue As Long
        Dim lRetrieveTime As Long
        Dim bLicenseValid As Boolean = False

        Dim ZApp As Object = pDragDropHook.application
        Dim objBaseApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            objBaseApp = ZApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If objBaseApp Is Nothing Then objBaseApp = ZApp.ZInovateApp
        Catch ex As Exception
        End Try

        Dim objOpenICWin As New IPROGetICOpenDialogs.GetICOpenWindows
        If Not objOpenICWin.AreAllDialogsClosed(CInt(objBaseApp.GetProcessID)) Then Exit Sub

        If cLicence.IsIronCADAddinVersion Then
            cLicence.SilentMode = False
            Select Case cLicence.VerifyIronCADAddInLicense(objBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.IPROAddinTrial : bLicenseValid = True
                Case IPROMain.IPROLic.LicenseAddinType.IPROAddinDongle : bLicenseValid = True
            End Select
        Else
            cLicence.SilentMode = True
            lValue = cLicence.verifyLicense(Utils.GetAppFolder & "\" & "IronPROXT.lic", "", lRetrieveTime)
            bLicenseValid = ((lValue - lRetrieveTime) = 15061985)
        End If

        ' As on a double-click, the dialog opens either way; without a licence its data tabs stay hidden.
        PlaceAndShowDialog(pDragDropHook, bLicenseValid)
    End Sub

End Class
