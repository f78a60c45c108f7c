' Handles a hole shape dropped into the CAD scene by first deciding whether a licence is valid and
' then opening the hole dialog with the parent transform. The licence outcome is kept in
' m_bValidLicense. DropHook sets it and DropAfterLicence reads it, so DropAfterLicence depends on
' DropHook having run first. Both methods rely on late binding on the hook and application
' objects, which Option Strict Off allows.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.GuidAttribute("88D03354-D7EE-11D4-85A2-00E08110F9CF"), _
 System.Runtime.InteropServices.ProgIdAttribute("Holes.Holes"), _
 System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)>
Public Class Holes

    ''' <summary>
    ''' Reset to False at the start of each DropHook call. It becomes True only for an accepted
    ''' add-in licence type or a passing file check, and reaches the dialog inverted as
    ''' LicenseExpired.
    ''' </summary>
    Private m_bValidLicense As Boolean

    Public Sub DropHook(objHole As Object, pDragDropHook As Object)

        Dim Lic As New IPROMain.IPROLic
        Dim lExpectedDate As Long
        Dim lLicDate As Long


        'init license flag
        m_bValidLicense = False

        ' Si on est en version Addin (ZInovateApp ou ZIronCADApp non nule):
        ' ------------------------------------------------------------------
        ' Récupération de l'application InovateApp
        Dim app = pDragDropHook.application
        Dim appz As interop.ICApiIronCAD.IZBaseApp = Nothing

        ' Future version
        Try
            ' Each lookup is wrapped in Try because the late-bound member may be missing on the
            ' application object; a failed lookup leaves appz as Nothing.
            appz = app.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            ' ZInovateApp is tried only when ZIronCADApp gave nothing, so ZIronCADApp takes
            ' precedence.
            If appz Is Nothing Then appz = app.ZInovateApp
        Catch ex As Exception

        End Try

        If (Lic.IsIronCADAddinVersion) Then
            Lic.SilentMode = False
            ' Only the add-in and full version results set the flag. Any other result leaves it
            ' False, but the dialog is still opened, marked as expired.
            Select Case Lic.VerifyIronCADAddInLicense(appz)
                Case IPROMain.IPROLic.LicenseAddinType.LT_ADDIN_VERSION
                    m_bValidLicense = True
                Case IPROMain.IPROLic.LicenseAddinType.LT_FULL_VERSION
                    m_bValidLicense = True
            End Select
        Else

            '-- Verification de la licence
            Lic.SilentMode = True
            lLicDate = Lic.verifyLicense(Utils.GetAppFolder + "\IronPROXT.lic", "", lExpectedDate)

            ' The file check passes only when the returned date minus the expected date equals
            ' this fixed constant. Otherwise the method returns without opening the dialog.
            If lLicDate - lExpectedDate <> 15061985 Then
                'License failed
                m_bValidLicense = False
                Exit Sub
            End If
            m_bValidLicense = True
        End If

        DropAfterLicence(objHole, pDragDropHook, appz)
    End Sub

    ''' <summary>What DropHook does once the licence check has let it on.</summary>
    Friend Sub DropAfterLicence(objHole As Object, pDragDropHook As Object, appz As interop.ICApiIronCAD.IZBaseApp)

        ' resultat Tooling = 16 doubles
        ' -----------------------------
        Dim resultmatrix(15) As Double
        Dim omatrix1 As New ICAOCommon.ICMatrix4d

        Try
            ' If the hook cannot supply the fastener parent, the array keeps its default zeros and
            ' is still converted below.
            pDragDropHook.GetFastenerParent(resultmatrix)
        Catch ex As Exception

        End Try

        omatrix1 = Utils.GetMatrix4dFromArray(resultmatrix, pDragDropHook.Page)


        ' display formulaire
        ' ------------------
        Dim dlgHoles As New dlgHoles

        ' set ZApp
        dlgHoles.IZBaseApp = appz

        ' set parent matrix
        dlgHoles.ParentMatrix = omatrix1

        ' set shapehole
        dlgHoles.ShapeHole = objHole

        ' set NOT OnEdit
        dlgHoles.OnEdit = False

        ' display formulaire
        dlgHoles.LicenseExpired = Not m_bValidLicense
        Dim app = pDragDropHook.application
        ' The host window handle is wrapped so the dialog can be shown owned by the CAD
        ' application's window through IWin32Window.
        Dim hwnd As Integer = app.hwnd

        Dim oHwnd As New Win32HWNDWrapper(New IntPtr(hwnd))
        dlgHoles.Show(oHwnd)

    End Sub

End Class
