' Handles dropping a Type1 thread boss onto a circular edge of a shape, and rebuilds a boss from a
' shape's stored parameters. The drop entry point finds the host application object and stops
' while any dialog of that process is open. It then sets a licence flag by one of two checks and
' passes it to DropAfterLicence. DropAfterLicence copies the hit circle's centre, normal and
' diameter into the instance fields and opens the boss dialog on this object. SetBossByParameters
' and CreateShape both rebuild the geometry through updateBossThreadShape, and CreateShape also
' attaches behaviours and refreshes the page.
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic


Partial Public Class PShape
    Inherits ICAOCommon.IC2DProjectedThreads



    Public Sub OnDragDropCreateBossThreadType1(ByVal pDragDropHook As Object)
        Dim cGARSAVIKCmd As New IPROMain.IPROLic() 'verifica la licenza
        Dim numLicenze As Long = 0
        Dim nLicenza As Long = 0
        Dim bLicenzaOK As Boolean = False

        'verifica la licenza
        Dim objApplication As Object = pDragDropHook.application
        ' Reset so that the fallback lookup below runs only when the first cast leaves the field
        ' empty.
        m_cIZBaseApp = Nothing
        Try
            m_cIZBaseApp = CType(objApplication.ZIronCADApp, interop.ICApiIronCAD.IZBaseApp)
        Catch ex As Exception
        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = CType(objApplication.ZInovateApp, interop.ICApiIronCAD.IZBaseApp)
            End If
        Catch ex As Exception
        End Try

        Dim processID As Integer = m_cIZBaseApp.GetProcessID

        Dim icfc As New GARSAVIKGetICOpenDialogs.GetICOpenWindows()
        ' Returns silently while any dialog of the host process is open, so no licence check,
        ' dialog or geometry change happens.
        If icfc.AreAllDialogsClosed(processID) = False Then
            Exit Sub
        End If

        ' Add-in builds get the licence type from the host, and only the Lite and Pro results set
        ' the flag. Any other result leaves it False.
        If cGARSAVIKCmd.IsIronCADAddinVersion Then
            cGARSAVIKCmd.SilentMode = False
            Select Case cGARSAVIKCmd.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.iIroncadLiteLicense
                    bLicenzaOK = True
                Case IPROMain.IPROLic.LicenseAddinType.iIroncadProLicense
                    bLicenzaOK = True
            End Select
        Else
            cGARSAVIKCmd.SilentMode = True
            '========================IRON LICENSE
            numLicenze = cGARSAVIKCmd.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", nLicenza)
            ' The licence file check passes only when the returned count minus nLicenza equals
            ' this fixed constant. Any other difference leaves the flag False.
            If numLicenze - nLicenza <> 15061985 Then
                bLicenzaOK = False
            Else
                bLicenzaOK = True
            End If


        End If
        cGARSAVIKCmd = Nothing
        'verifica la licenza
        DropAfterLicence(pDragDropHook, bLicenzaOK)
    End Sub

    ''' <summary>The Type1 drop after its licence check: the dialog is told the check's result.</summary>
    Friend Sub DropAfterLicence(ByVal pDragDropHook As Object, ByVal bLicenzaOK As Boolean)
        Dim objUtil As New ICAOCommon.UnitUtils
        Dim pgUnit As ICAOCommon.UnitUtils.ICUnit = objUtil.GetPageLengthUnits(pDragDropHook.page)
        ' As the other drop: an inch page makes the boss English (threads per inch).
        If pgUnit = ICAOCommon.UnitUtils.ICUnit.icFTin16s Or pgUnit = ICAOCommon.UnitUtils.ICUnit.icInches Or pgUnit = ICAOCommon.UnitUtils.ICUnit.icInches32s Then m_bIsEnglisUnit = True
        Me.iBossThreadType = 1
        ' Only a circle edge of a shape component is accepted. Every other hit falls through to
        ' the bad-selection dialog.
        If pDragDropHook.HitElementType = IronCADCOMInterop.EyeHitElementTypes.iEyeHitElementType_ShapeComponent Then
            If pDragDropHook.HitElement.GeometryType = IronCADCOMInterop.EyeGeometryTypes.iEyeTypeCircle Then
                '2016-02-01: prende l'asse del Boss
                m_dCenterX = pDragDropHook.HitElement.Pointx()
                m_dCenterY = pDragDropHook.HitElement.Pointy()
                m_dCenterZ = pDragDropHook.HitElement.PointZ()
                ' The normal is read at the level given by the shape path's count, the same index
                ' for all three components.
                m_dDirX = pDragDropHook.HitNormalX(pDragDropHook.ShapePath.Count)
                m_dDirY = pDragDropHook.HitNormalY(pDragDropHook.ShapePath.Count)
                m_dDirZ = pDragDropHook.HitNormalZ(pDragDropHook.ShapePath.Count)
                ' The edge field stores the circle's diameter: a major radius of 5 gives 10.
                m_dblEdge = pDragDropHook.HitElement.MajorRadius * 2.0
                m_objPartSelected = pDragDropHook.HitElement.part(False)
                m_objPage = pDragDropHook.page
                Dim dlgForm As dlgBossThread1
                dlgForm = New dlgBossThread1
                Dim objApplication As Object = pDragDropHook.application
                Dim hWnd As Integer = objApplication.hwnd
                Dim MyAppHwndWrapper = New Win32HWNDWrapper(hWnd)
                ' The dialog opens even when the licence check failed, and learns of it only
                ' through LicenseExpired. Show is non-modal and parented to the host window, and
                ' Exit Sub skips the bad-selection dialog.
                dlgForm.LicenseExpired = Not bLicenzaOK
                dlgForm.OnEdit = False
                dlgForm.Boss = Me
                dlgForm.Show(MyAppHwndWrapper)
                Exit Sub
            End If
        End If
        Dim objBadSelection As dlgBadSelection
        objBadSelection = New dlgBadSelection
        ' Modal, unlike the boss dialog, so the drop waits here until it is closed.
        objBadSelection.ShowDialog()
    End Sub


    Public Sub Update(ByVal objIShape As Object)
        Try

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Returns empty unless m_lDwgTransferFlags is 3. Otherwise it joins label, diameter, then
    ''' projection and length, each prefixed " x " only when its flag is set, with commas turned
    ''' into dots. For example, label "M", diameter "10", P 1,5 and L 20 give "M10 x 1.5 x 20".
    ''' </summary>
    Private Function elaborateCalloutString() As String
        Dim strLength As String = ""
        Dim strProject As String = ""
        Dim strDiam As String = ""
        Dim strLabel As String = ""
        Dim strAppo As String = ""
        elaborateCalloutString = ""
        If m_lDwgTransferFlags = 3 Then
            strLabel = m_strThreadLabel
            strDiam = m_strThreadDiam
            If m_bHInCallout Then
                strLength = " x " & m_dblL.ToString.Replace(",", ".")
            End If
            If m_bPInCallout Then
                strProject = " x " & m_dblP.ToString.Replace(",", ".")
            End If
            strAppo = strLabel & strDiam & strProject & strLength
            elaborateCalloutString = strAppo
        End If
    End Function

    ''' <summary>
    ''' Returns False when the shape has no data component or GetData fails. Diameter, Lf and p
    ''' replace the loaded values only when greater than zero. Asf, Dg and Lg are copied as read, so
    ''' a zero there sets the field to zero.
    ''' </summary>
    Public Function SetBossByParameters(ByVal objShape As Object) As Boolean
        Dim dblDiam As Double
        Dim dblLf As Double
        Dim dblAsf As Double
        Dim dblDg As Double
        Dim dblLg As Double
        Dim dblP As Double
        Dim aComponents As Object
        aComponents = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeData)
        ' Only shapes with a data component are loaded.
        If aComponents.Count > 0 Then
            m_objIShape = objShape
            m_objPage = objShape.application.activepage
            'carica i dati dalla forma
            If GetData() = True Then
                Utils.GetParamInShape(objShape, "diam", dblDiam, "")
                If dblDiam > 0 Then
                    m_dblD = dblDiam
                End If
                Utils.GetParamInShape(objShape, "Lf", dblLf, "")
                If dblLf > 0 Then
                    m_dblL = dblLf
                End If
                Utils.GetParamInShape(objShape, "Asf", dblAsf, "")
                m_dTaperAngle = dblAsf
                Utils.GetParamInShape(objShape, "Dg", dblDg, "")
                m_dDiamRunOut = dblDg
                Utils.GetParamInShape(objShape, "Lg", dblLg, "")
                m_dLenRunOut = dblLg
                Utils.GetParamInShape(objShape, "p", dblP, "")
                If dblP > 0 Then
                    m_dblP = dblP
                End If
                ' The result is the rebuild's own success flag.
                SetBossByParameters = updateBossThreadShape()
            End If
        End If
    End Function

    ''' <summary>
    ''' Without the run-out option, m_dG2 and the run-out length are zeroed before the rebuild.
    ''' Behaviours and the shape and page updates follow only when the rebuild succeeds.
    ''' </summary>
    Public Function CreateShape() As Boolean
        If m_bCreateRunOut = False Then
            m_dG2 = 0.0#
            m_dLenRunOut = 0.0#
        End If
        If updateBossThreadShape() Then
            'alla fine attacca il comportamento
            SetShapeBehavior(m_objIShape)
            SetMoveBehavior(m_objIShape)
            'effettua l'aggiornamento del disegno
            m_objIShape.Update()
            m_objIShape.Page.Update()
        End If
    End Function

End Class
