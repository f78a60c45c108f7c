Imports System.Runtime.InteropServices

''' <summary>What makes 017's Placement (linked) the holder rings' drop: its class identity and the drop with its licence check.</summary>
<Guid("5E1C3B6A-7A0B-4C41-9E0D-2E7F1B7A0C16"), _
ClassInterface(ClassInterfaceType.None), _
ProgIdAttribute("AnelliTenuta.Placement")> _
Partial Public Class Placement

    ''' <summary>
    ''' Finds the host application object, returns early while any of its dialogs are open, then
    ''' sets the licence flag and opens the dialog whether the check passed or not.
    ''' </summary>
    Public Sub OnDragDropCreateHolderRing(ByVal pDragDropHook As Object)
        Dim cLicence As New IPROMain.IPROLic
        Dim lValue As Long
        Dim lRetrieveTime As Long
        Dim bLicenseValid As Boolean = False

        Dim ZApp As Object = pDragDropHook.application
        Dim objBaseApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        ' Each lookup has its own Try, so a host without ZIronCADApp still reaches the ZInovateApp
        ' lookup.
        Try
            objBaseApp = ZApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If objBaseApp Is Nothing Then objBaseApp = ZApp.ZInovateApp
        Catch ex As Exception
        End Try

        Dim objOpenICWin As New IPROGetICOpenDialogs.GetICOpenWindows
        ' While the host process reports any dialog still open, the drop is ignored and no dialog
        ' is shown.
        If Not objOpenICWin.AreAllDialogsClosed(CInt(objBaseApp.GetProcessID)) Then Exit Sub

        If cLicence.IsIronCADAddinVersion Then
            cLicence.SilentMode = False
            ' Base and full versions, permanent or timed, count alike; any other result leaves the
            ' flag False.
            Select Case cLicence.VerifyIronCADAddInLicense(objBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.IPRO_BaseVersion_Permanent, IPROMain.IPROLic.LicenseAddinType.IPRO_BaseVersion_Time
                    bLicenseValid = True
                Case IPROMain.IPROLic.LicenseAddinType.IPRO_FullVersion_Permanent, IPROMain.IPROLic.LicenseAddinType.IPRO_FullVersion_Time
                    bLicenseValid = True
            End Select
        Else
            cLicence.SilentMode = True
            lValue = cLicence.verifyLicense(Utils.GetAppFolder & "\" & "IronPROXT.lic", "", lRetrieveTime)
            ' Outside the add-in case, the check passes only when the returned value minus the
            ' retrieve time equals this fixed number.
            bLicenseValid = ((lValue - lRetrieveTime) = 15061985)
        End If

        ' As on a double-click, the dialog opens either way; without a licence its data tabs stay hidden.
        PlaceAndShowDialog(pDragDropHook, bLicenseValid)
    End Sub

End Class
