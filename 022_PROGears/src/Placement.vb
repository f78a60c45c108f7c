' Handles dropping gear, pulley and belt items into the CAD scene. Each public OnDragDrop entry
' point resolves the host application object, stops if any dialog of the host process is open,
' runs a licence check and then calls its Friend Create method. The gear and pulley drops store a
' parent shape, a drop point, an axis-angle rotation and the part under the cursor in the fields,
' then open dlgGears with this instance assigned to it, and the read-only properties expose those
' values. With exactly two instances selected, the gear drop opens no dialog and instead moves the
' second spur so that it meshes with the first. The belt drop passes the current shape selection
' to BeltPulley.
Imports interop.ICApiIronCAD
Imports ICAOCommon
Imports System.Runtime.InteropServices
Imports PROGears.Spur
Imports IPROHoles
Imports IPROMain
Imports Infragistics.Win.UltraWinTabControl
Imports System.ComponentModel
Imports IPROGetICOpenDialogs
Imports IronCADCOMInterop
Imports System.Windows.Forms


''' <summary>
''' Registered for COM under a fixed GUID and ProgId; ClassInterfaceType.None means no class
''' interface is generated for it.
''' </summary>
<Guid("AA3DA217-8FD6-4e36-A04D-9C84D4EA3765")> _
<ProgId("PROGears.Placement")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class Placement
    ''' <summary>
    ''' Parent for the new part: the page root shape, replaced by a selected part, then by whatever
    ''' GetFastenerParent returns if that call succeeds.
    ''' </summary>
    Private m_objShapeParent As Object
    ''' <summary>
    ''' Part under the cursor when the drop hits a face or body; set to Nothing for any other drop.
    ''' </summary>
    Private m_objTPartOverDrop As Object
    ''' <summary>
    ''' Drop point; together with m_cVecRotation (axis) and m_dRotAngle it describes where and how
    ''' the new part is placed.
    ''' </summary>
    Private m_cVecPosition As ICVector4d
    Private m_cVecRotation As ICVector4d
    Private m_dRotAngle As Double

    Public ReadOnly Property PartOverDrop() As Object
        Get
            Return m_objTPartOverDrop
        End Get
    End Property
    Public ReadOnly Property Parent() As Object
        Get
            Return m_objShapeParent
        End Get
    End Property
    Public ReadOnly Property VecPosition() As ICVector4d
        Get
            Return m_cVecPosition
        End Get
    End Property
    Public ReadOnly Property VecRotation() As ICVector4d
        Get
            Return m_cVecRotation
        End Get
    End Property
    Public ReadOnly Property AngleRotation() As Double
        Get
            Return m_dRotAngle
        End Get
    End Property
    Public Sub OnDragDropCreateGears(ByVal pDragDropHook As Object)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lRet As Long
        Dim lProcessBits As Long
        Dim bIsLic As Boolean
        Dim objICApp As Object
        Dim objICApp1 As IZBaseApp
        Dim IDProcess As Integer
        Dim objIroniCADOpenDlgs As IPROGetICOpenDialogs.GetICOpenWindows

        bIsLic = False
        ' The hook is late bound, so the host is probed first as ZIronCADApp and then as
        ' ZInovateApp, and each failure is swallowed.
        objICApp = pDragDropHook.application
        objICApp1 = Nothing

        Try
            objICApp1 = objICApp.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If objICApp1 Is Nothing Then
                objICApp1 = objICApp.ZInovateApp
            End If

        Catch ex As Exception
        End Try
        IDProcess = objICApp1.GetProcessID
        objIroniCADOpenDlgs = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Nothing happens while any dialog of the host process is open.
        If objIroniCADOpenDlgs.AreAllDialogsClosed(IDProcess) = False Then
            Exit Sub
        End If

        ' In the add-in build, only a Pro or Pro XT result sets bIsLic; any other result leaves it
        ' False and the method ends at the check below.
        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(objICApp1)
                Case IPROMain.IPROLic.LicenseAddinType.Of_Pro_Lic
                    bIsLic = True
                Case IPROMain.IPROLic.LicenseAddinType.Of_Pro_XT_Lic
                    bIsLic = True
            End Select

        Else
            cIPROLic.SilentMode = False
            ' In the standalone build, lProcessBits is filled by reference, and the licence passes
            ' only when the return value minus those bits equals a fixed constant.
            lRet = cIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lProcessBits)
            If (lRet - lProcessBits) <> 15061985 Then
                Exit Sub
            End If
            bIsLic = True
        End If


        cIPROLic = Nothing
        If bIsLic = False Then
            Exit Sub
        End If
        ' Reached only after a successful licence check.
        CreateGears(pDragDropHook)
    End Sub

    ''' <summary>The gear drop after its licence check: meshes two selected spurs or opens dlgGears.</summary>
    Friend Sub CreateGears(ByVal pDragDropHook As Object)
        Dim objICApp As Object

        ' New vectors on every drop, so a vector handed out earlier through VecPosition or
        ' VecRotation is not changed by this drop.
        m_cVecPosition = New ICVector4d
        m_cVecRotation = New ICVector4d

        ' With two selected instances, the spurs are meshed and no dialog opens; the Boolean
        ' result of SetPositionOfGears is ignored.
        If pDragDropHook.Page.SelectedItems(SITYPE_INSTANCE).Count = 2 Then
            SetPositionOfGears(pDragDropHook)
        Else
            m_objTPartOverDrop = Nothing
            m_objShapeParent = pDragDropHook.Page.shape
            If pDragDropHook.Page.SelectedItems(SITYPE_SHAPE).Count > 0 Then
                If pDragDropHook.Page.SelectedItems(SITYPE_SHAPE).Item(1).Type = SHTYPE_PART Then
                    m_objShapeParent = pDragDropHook.Page.SelectedItems(SITYPE_SHAPE).Item(1)
                End If
            End If
            ' Row-major identity (elements 0, 5, 10 and 15 set to 1), kept as the placement matrix
            ' if GetFastenerParent throws or does not fill it.
            Dim ArrayMTX(15) As Double
            ArrayMTX(0) = 1 : ArrayMTX(5) = 1 : ArrayMTX(10) = 1 : ArrayMTX(15) = 1
            Dim matrix As New ICMatrix4d
            Try
                m_objShapeParent = pDragDropHook.GetFastenerParent(ArrayMTX)
            Catch ex As Exception
            End Try
            matrix = GetMatrix4dFromArray(ArrayMTX, pDragDropHook.Page)
            ' On a face or body hit, setPositionOnFace then replaces all three coordinates with
            ' its own result and also sets the rotation; on any other hit the raw hit point is
            ' used with no rotation.
            If pDragDropHook.HitElementType = EyeHitElementTypes.eyeFaceHit Or _
                    pDragDropHook.HitElementType = EyeHitElementTypes.eyeBodyHit Then
                m_cVecPosition.X = pDragDropHook.HitElement.PointX
                m_cVecPosition.Y = pDragDropHook.HitElement.PointY
                m_cVecPosition.Z = pDragDropHook.HitElement.PickPointZ
                setPositionOnFace(pDragDropHook, matrix)
                m_objTPartOverDrop = pDragDropHook.HitElement.part(True)
            Else
                m_cVecPosition.X = pDragDropHook.HitPointX(1)
                m_cVecPosition.Y = pDragDropHook.HitPointY(1)
                m_cVecPosition.Z = pDragDropHook.HitPointZ(1)
                m_cVecRotation.SetPosition(0, 0, 0)
                m_dRotAngle = 0
            End If

            Dim dlgPatr As New dlgGears
            objICApp = pDragDropHook.application
            Dim idWin As Integer = objICApp.hwnd
            ' The host window handle is wrapped so the dialog opens modeless and owned by the CAD
            ' window.
            Dim win32 As New Win32HWNDWrapper(New System.IntPtr(idWin))

            ' The dialog receives this instance, and through it the parent, position and rotation
            ' computed above.
            dlgPatr.Placement = Me
            dlgPatr.Show(win32)
        End If
    End Sub
    ''' <summary>
    ''' Call when begin drop shape from shape directory into IPRO view environment
    ''' </summary>
    ''' <param name="pDragDropHook"></param>
    ''' <remarks></remarks>
    Public Sub OnDragDropCreatePulley(ByVal pDragDropHook As Object)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lRet As Long
        Dim lProcessBits As Long
        Dim bIsLic As Boolean
        Dim objICApp As Object
        Dim objICApp1 As IZBaseApp
        Dim IDProcess As Integer
        Dim objIroniCADOpenDlgs As IPROGetICOpenDialogs.GetICOpenWindows

        ' Same host lookup, open-dialog gate and licence check as OnDragDropCreateGears; only the
        ' final call differs.
        bIsLic = False
        objICApp = pDragDropHook.application
        objICApp1 = Nothing

        Try
            objICApp1 = objICApp.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If objICApp1 Is Nothing Then
                objICApp1 = objICApp.ZInovateApp
            End If

        Catch ex As Exception
        End Try
        IDProcess = objICApp1.GetProcessID
        objIroniCADOpenDlgs = New IPROGetICOpenDialogs.GetICOpenWindows
        If objIroniCADOpenDlgs.AreAllDialogsClosed(IDProcess) = False Then
            Exit Sub
        End If

        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(objICApp1)
                Case IPROMain.IPROLic.LicenseAddinType.Of_Pro_Lic
                    bIsLic = True
                Case IPROMain.IPROLic.LicenseAddinType.Of_Pro_XT_Lic
                    bIsLic = True
            End Select

        Else
            cIPROLic.SilentMode = False
            lRet = cIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lProcessBits)
            If (lRet - lProcessBits) <> 15061985 Then
                Exit Sub
            End If
            bIsLic = True
        End If


        cIPROLic = Nothing
        If bIsLic = False Then
            Exit Sub
        End If
        CreatePulley(pDragDropHook)
    End Sub

    ''' <summary>The pulley drop after its licence check: opens dlgGears on the pulley tab.</summary>
    Friend Sub CreatePulley(ByVal pDragDropHook As Object)
        ' Same placement steps as the dialog branch of CreateGears, with no two-instance meshing
        ' case.
        Dim objICApp As Object
        m_cVecPosition = New ICVector4d
        m_cVecRotation = New ICVector4d
        m_objTPartOverDrop = Nothing
        m_objShapeParent = pDragDropHook.Page.shape
        If pDragDropHook.Page.SelectedItems(SITYPE_SHAPE).Count > 0 Then
            If pDragDropHook.Page.SelectedItems(SITYPE_SHAPE).Item(1).Type = SHTYPE_PART Then
                m_objShapeParent = pDragDropHook.Page.SelectedItems(SITYPE_SHAPE).Item(1)
            End If
        End If
        Dim ArrayMTX(15) As Double
        ArrayMTX(0) = 1 : ArrayMTX(5) = 1 : ArrayMTX(10) = 1 : ArrayMTX(15) = 1
        Dim matrix As New ICMatrix4d
        Try
            m_objShapeParent = pDragDropHook.GetFastenerParent(ArrayMTX)
        Catch ex As Exception
        End Try
        matrix = GetMatrix4dFromArray(ArrayMTX, pDragDropHook.Page)
        If pDragDropHook.HitElementType = EyeHitElementTypes.eyeFaceHit Or _
                pDragDropHook.HitElementType = EyeHitElementTypes.eyeBodyHit Then
            m_cVecPosition.X = pDragDropHook.HitElement.PointX
            m_cVecPosition.Y = pDragDropHook.HitElement.PointY
            m_cVecPosition.Z = pDragDropHook.HitElement.PickPointZ
            setPositionOnFace(pDragDropHook, matrix)
            m_objTPartOverDrop = pDragDropHook.HitElement.part(True)
        Else
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)
            m_cVecRotation.SetPosition(0, 0, 0)
            m_dRotAngle = 0
        End If
        Dim dlgPatr As New dlgGears
        objICApp = pDragDropHook.application
        Dim idWin As Integer = objICApp.hwnd
        Dim win32 As New Win32HWNDWrapper(New System.IntPtr(idWin))

        dlgPatr.Placement = Me
        ' Set before Show so the dialog opens on that tab.
        dlgPatr.SelectTab = 4
        dlgPatr.Show(win32)
    End Sub
    ''' <summary>
    ''' Meshes two spur instances: Item(1) stays fixed and Item(2) is rotated to match it, moved to
    ''' the centre distance and then turned to clear interference. It returns True only when both
    ''' are spurs with equal module and every step completes; an exception at any step returns False
    ''' and keeps whatever moves were already applied.
    ''' </summary>
    Private Function SetPositionOfGears(ByVal pDragDropHook As Object) As Boolean
        SetPositionOfGears = False
        Try
            Dim objFrom As Object
            Dim objPDown As Object
            Dim objInstShapeFrom As Object
            Dim objInstShapePDown As Object
            Dim dAxisX As Double, dAxisY As Double, dAxisZ As Double, dAngle As Double
            Dim dPDownPosX As Double, dPDownPosY As Double, dPDownPosZ As Double

            objInstShapeFrom = pDragDropHook.Page.SelectedItems(SITYPE_INSTANCE).Item(1)
            objInstShapePDown = pDragDropHook.Page.SelectedItems(SITYPE_INSTANCE).Item(2)
            objFrom = objInstShapeFrom.instanceshape
            objPDown = objInstShapePDown.instanceshape
            ' cSpur is built from the fixed gear, so the distance is computed by that gear's
            ' object using the moving gear's tooth count.
            Dim cSpur As New PROGears.Spur(objFrom)
            If cSpur.IsSpurShape(objFrom) = True And _
                cSpur.IsSpurShape(objPDown) = True Then

                Dim siTeeth As Integer = cSpur.GetTeethNumbers(objPDown)
                Dim dModule As Double = cSpur.GetModule(objPDown)
                Dim dInterax As Double = Utils.ConvertToSceneUnit(pDragDropHook.Page, cSpur.CalcInterasse(siTeeth), cSpur.UnitOfMeasure)
                ' Gears with different modules cannot mesh, so the moving gear is left untouched
                ' and a warning is shown.
                If dModule <> cSpur.Modulo Then
                    MessageBox.Show(My.Resources.MSG_NOTEQUALMODULUS, "IPROGears", _
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Function
                End If

                ' Copying the fixed gear's rotation makes both gears share axes, so the offset can
                ' be worked out in the fixed gear's local XY plane.
                Utils.GetShapeRotation(objFrom, dAxisX, dAxisY, dAxisZ, dAngle)
                Utils.SetShapeRotation(objPDown, dAxisX, dAxisY, dAxisZ, dAngle)

                Dim trShapeIC As New ICMatrix4d
                Dim vectorAxis As New ICVector4d
                Dim vecPosition As New ICVector4d
                Utils.GetShapePosition(objFrom, dPDownPosX, dPDownPosY, dPDownPosZ)
                vecPosition.SetPosition(dPDownPosX, dPDownPosY, dPDownPosZ)
                vectorAxis.SetPosition(dAxisX, dAxisY, dAxisZ)
                trShapeIC.SetRotationAboutArbitraryAxis(vectorAxis, dAngle, True)
                trShapeIC.SetTranslation(dPDownPosX, dPDownPosY, dPDownPosZ, False)
                ' The inverted transform maps world points into the fixed gear's local frame,
                ' where its centre is at the origin.
                trShapeIC.Invert()
                Dim PosPDown2Up As Double, PosPDown2Left As Double, PosPDown2Low As Double
                Utils.GetShapePosition(objPDown, PosPDown2Up, PosPDown2Left, PosPDown2Low)
                Dim vecPosShapeDown2Up As New ICVector4d
                vecPosShapeDown2Up.SetPosition(PosPDown2Up, PosPDown2Left, PosPDown2Low)

                vecPosition = trShapeIC.MultiplyByPoint(vecPosition)
                vecPosShapeDown2Up = trShapeIC.MultiplyByPoint(vecPosShapeDown2Up)
                Dim angle As Double = Utils.GetAngleBetweenTwoPoints(vecPosition.X, vecPosition.Y, vecPosShapeDown2Up.X, vecPosShapeDown2Up.Y)
                ' The direction from the fixed gear to the moving gear is snapped to the nearest
                ' quarter turn; for example 100 becomes 90, 300 becomes 270, 350 becomes 0, and
                ' exactly 315 falls into the first branch and becomes 0.
                If angle >= 315 Or angle <= 45 Then
                    angle = 0
                ElseIf angle > 45 And angle <= 135 Then
                    angle = 90
                ElseIf angle > 135 And angle <= 225 Then
                    angle = 180
                ElseIf angle > 225 And angle <= 315 Then
                    angle = 270
                End If

                ' Local offset at the centre distance; for example dInterax 50 at angle 90 gives
                ' about (0, 50, 0).
                Dim dX_of_PDown As Double = dInterax * Math.Cos(angle * Math.PI / 180)
                Dim dY_of_PDown As Double = dInterax * Math.Sin(angle * Math.PI / 180)
                ' Invert changed trShapeIC, so the forward transform is rebuilt to map the local
                ' offset back to world coordinates.
                trShapeIC.SetRotationAboutArbitraryAxis(vectorAxis, dAngle, True)
                trShapeIC.SetTranslation(dPDownPosX, dPDownPosY, dPDownPosZ, False)
                vecPosShapeDown2Up.SetPosition(dX_of_PDown, dY_of_PDown, 0)
                vecPosShapeDown2Up = trShapeIC.MultiplyByPoint(vecPosShapeDown2Up)


                Utils.SetShapePosition(objPDown, vecPosShapeDown2Up.X, vecPosShapeDown2Up.Y, vecPosShapeDown2Up.Z)
                ' The page is updated before the interference test so that the test sees the new
                ' position.
                pDragDropHook.Page.update()

                '====================CHECK INTERFERENZE===============================
                If cSpur.GetFastMode(objFrom) = False And _
                        cSpur.GetFastMode(objPDown) = False Then

                    Dim siTeethDown As Integer = cSpur.GetTeethNumbers(objPDown)
                    ' Search range of three tooth pitches in 0.1 degree steps; for 20 teeth that
                    ' is 54 degrees, or about 540 checks at most.
                    Dim dRotateDeg As Double = 360 / siTeethDown * 3
                    Dim dRot As Double = 0

                    While dRot <= dRotateDeg
                        ' The loop stops as soon as no interference is found; if interference
                        ' remains, the gear ends up rotated by the whole range.
                        If pDragDropHook.Page.CheckInterference(objInstShapeFrom, objInstShapePDown) = True Then
                            ' The step is in degrees, and Rotate is given radians.
                            objPDown.Rotate(CType(3, EyePositionAndAnchorComponentVariables), 0.1 * Math.PI / 180)
                            objPDown.update()
                        Else
                            Exit While
                        End If
                        dRot += 0.1
                    End While
                End If
                SetPositionOfGears = True
            End If

        Catch ex As Exception

        End Try
    End Function

    Public Sub OnDragDropCreateBelt(ByVal pDragDropHook As Object)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lRet As Long
        Dim lProcessBits As Long
        Dim bIsLic As Boolean
        Dim objICApp As Object
        Dim objICApp1 As IZBaseApp
        Dim IDProcess As Integer
        Dim objIroniCADOpenDlgs As IPROGetICOpenDialogs.GetICOpenWindows

        bIsLic = False
        objICApp = pDragDropHook.application
        objICApp1 = Nothing

        Try
            objICApp1 = objICApp.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If objICApp1 Is Nothing Then
                objICApp1 = objICApp.ZInovateApp
            End If

        Catch ex As Exception
        End Try
        IDProcess = objICApp1.GetProcessID
        objIroniCADOpenDlgs = New IPROGetICOpenDialogs.GetICOpenWindows
        If objIroniCADOpenDlgs.AreAllDialogsClosed(IDProcess) = False Then
            Exit Sub
        End If

        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(objICApp1)
                Case IPROMain.IPROLic.LicenseAddinType.Of_Pro_Lic
                    bIsLic = True
                Case IPROMain.IPROLic.LicenseAddinType.Of_Pro_XT_Lic
                    bIsLic = True
            End Select

        Else
            cIPROLic.SilentMode = False
            lRet = cIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lProcessBits)
            If (lRet - lProcessBits) <> 15061985 Then
                Exit Sub
            End If
            bIsLic = True
        End If


        cIPROLic = Nothing
        If bIsLic = False Then
            Exit Sub
        End If
        ' The host object found during the licence gate is passed on, so BeltPulley works with the
        ' same application instance.
        CreateBelt(pDragDropHook, objICApp1)
    End Sub

    ''' <summary>The belt drop after its licence check: starts the belt command on the selected pulleys.</summary>
    Friend Sub CreateBelt(ByVal pDragDropHook As Object, ByVal objICApp1 As IZBaseApp)
            Dim objApplic As Object = pDragDropHook.application
            Dim objBelt As New BeltPulley
            objBelt.IZBaseApp = objICApp1
            objBelt.ICPage = pDragDropHook.page
            ' The belt command receives the selected shapes and the right-button state of the
            ' drop.
            objBelt.StartBeltPlacementCMD(pDragDropHook.Page.SelectedItems(SITYPE_SHAPE), pDragDropHook.RightButtonDown)

    End Sub
    ''' <summary>
    ''' This builds a matrix from a 16-element row-major array. The translation sits in row 3 and is
    ''' converted from system to scene units. Rows 0 to 2 and element 15 are copied unchanged.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx As Double(), ByVal objPage As Object) As ICMatrix4d
        ' mtx(4*r + c) goes to p(r, c); for example mtx(7) becomes p(1, 3) and mtx(13) becomes
        ' p(3, 1).
        Dim p(3, 3) As Double
        Dim units As New ICAOCommon.UnitUtils
        Dim mtxIC As New ICMatrix4d

        units.Page = objPage
        p(0, 0) = mtx(0)
        p(0, 1) = mtx(1)
        p(0, 2) = mtx(2)
        p(0, 3) = mtx(3)
        p(1, 0) = mtx(4)
        p(1, 1) = mtx(5)
        p(1, 2) = mtx(6)
        p(1, 3) = mtx(7)
        p(2, 0) = mtx(8)
        p(2, 1) = mtx(9)
        p(2, 2) = mtx(10)
        p(2, 3) = mtx(11)
        ' Each translation component is converted separately, using the unit settings of the page
        ' set above.
        p(3, 0) = units.ConvertUnits(Nothing, mtx(12), eLenMM, eLenIN)
        p(3, 1) = units.ConvertUnits(Nothing, mtx(13), eLenMM, eLenIN)
        p(3, 2) = units.ConvertUnits(Nothing, mtx(14), eLenMM, eLenIN)
        p(3, 3) = mtx(15)

        mtxIC.SetMatrix(p)

        Return mtxIC
    End Function

    ''' <summary>
    ''' Orients the dropped part so that its +Z axis follows the hit face normal at the pick point,
    ''' combines this with the parent matrix and writes the resulting translation and axis-angle
    ''' into the fields.
    ''' </summary>
    Private Sub setPositionOnFace(ByVal hook As Object, ByVal mtxIC As ICMatrix4d)

        Dim mtxIC2 As ICMatrix4d
        Dim vecUp As ICVector4d
        Dim vecNew As ICVector4d
        Dim vecNewPos As ICVector4d
        Dim vecPos As New ICVector4d
        Dim vecResult As ICVector4d
        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim dPosX As Double
        Dim dPosY As Double
        Dim dPosZ As Double
        Dim dAxisX As Double
        Dim dAxisY As Double
        Dim dAxisZ As Double
        Dim dAngle As Double

        '' try to GET THE POSITION ON FACE
        dX = hook.HitElement.PickPointX
        dY = hook.HitElement.PickPointY
        dZ = hook.HitElement.PickPointZ

        vecPos.SetPosition(dX, dY, dZ)

        '' ROTATE THE SHAPE AS THE NORMAL TO FACE
        dX = hook.HitNormalX(hook.ShapePath.Count)
        ' The normal is read at the deepest level of the shape path, which is the level of the
        ' face that was actually hit.
        dY = hook.HitNormalY(hook.ShapePath.Count)
        dZ = hook.HitNormalZ(hook.ShapePath.Count)

        vecNew = New ICVector4d
        vecNew.SetPosition(dX, dY, dZ)
        ' Normalised so the length of the reported normal does not affect the rotation.
        vecNew.Normalize()
        vecUp = New ICVector4d
        vecUp.SetPosition(0, 0, 1)
        vecNewPos = New ICVector4d
        vecNewPos.SetPosition(0, 0, 0)
        mtxIC2 = New ICMatrix4d
        ' Maps the origin with a +Z direction onto the pick point with the face normal, so the
        ' rotation aligns the part's Z axis with the normal.
        mtxIC2.SetRotationFromPtAndVecToPtAndVec(vecNewPos, vecUp, vecPos, vecNew)
        mtxIC2.MultiplySelfByMatrix(mtxIC)
        mtxIC2.GetTranslation(dPosX, dPosY, dPosZ)
        mtxIC2.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, dAngle)

        ' When the combined matrix equals the parent matrix, the position instead comes from the
        ' parent matrix applied to the pick point; the axis and angle from mtxIC2 are kept in both
        ' cases.
        If mtxIC.IsMatrixEqual(mtxIC2) Then
            vecResult = mtxIC.MultiplyByPoint(vecPos)
            vecResult.GetPosition(dPosX, dPosY, dPosZ)
        End If

        m_cVecPosition.SetPosition(dPosX, dPosY, dPosZ)
        m_cVecRotation.SetPosition(dAxisX, dAxisY, dAxisZ)
        m_dRotAngle = dAngle
    End Sub

    ''' <summary>
    ''' Builds a transform from a position and an axis-angle rotation, then multiplies it by the
    ''' sizebox-to-parent transform of each shape up the parent chain. It writes the resulting world
    ''' position and axis-angle back through the ByRef arguments and returns the matrix.
    ''' </summary>
    Private Function TransformLocalPosToGlobal(ByVal objShape As Object, ByRef dx As Double, ByRef dy As Double, _
                                               ByRef dz As Double, ByRef drx As Double, ByRef dry As Double, _
                                               ByRef drz As Double, ByRef drangle As Double) As ICMatrix4d
        Dim cSceneUtils As New ICAOCommon.SceneUtils
        Dim vect As New ICVector4d
        Dim trIC As New ICMatrix4d
        Dim trIC2 As ICMatrix4d

        Dim cShape As New ICShape

        vect.X = drx
        vect.Y = dry
        vect.Z = drz
        trIC.SetRotationAboutArbitraryAxis(vect, drangle, True)
        trIC.SetTranslation(dx, dy, dz, False)

        cShape.Shape = objShape
        Dim s As Object = objShape
        ' Each pass first moves to the parent when the current SystemID is nonzero, then
        ' multiplies in that shape's transform; the pass that reaches SystemID 0 still includes
        ' its transform before the loop ends.
        Do
            If s.SystemID <> 0 Then
                s = cSceneUtils.GetShapeParent(s)
                cShape.Shape = s
            End If
            trIC2 = cShape.SizeboxToParentTransform()
            trIC.MultiplySelfByMatrix(trIC2)
        Loop While s.SystemID <> 0

        trIC.GetTranslation(dx, dy, dz)

        trIC.GetAxisAndAngle(drx, dry, drz, drangle)
        Return trIC
    End Function
    ''' <summary>
    ''' Places a point at distance dInterax from the gear in the gear's own frame, in a direction
    ''' taken from the X coordinates of the gear and the pick point. The world position is returned
    ''' through dPosX, dPosY and dPosZ.
    ''' </summary>
    Private Sub setGearPositionRespectGear(ByVal objPartGear As Object, ByVal dInterax As Double, _
                                           ByVal dPickPointX As Double, ByVal dPickPointY As Double, _
                                           ByRef dPosX As Double, ByRef dPosY As Double, _
                                           ByRef dPosZ As Double)

        Dim trIC As ICTransform
        Dim dUp As Double
        Dim dLeft As Double
        Dim dLower As Double
        Dim dAxisX As Double, dAxisY As Double, dAxisZ As Double, dAngle As Double
        Dim dX_of_R As Double
        Dim dY_of_R As Double
        Dim angle As Double
        Dim trICLin As ICTransform

        Utils.GetShapePosition(objPartGear, dUp, dLeft, dLower)
        Utils.GetShapeRotation(objPartGear, dAxisX, dAxisY, dAxisZ, dAngle)

        trIC = New ICTransform
        trIC.SetRotation(dAxisX, dAxisY, dAxisZ, dAngle)
        trIC.SetPosition(dUp, dLeft, dLower)


        ' Both points have a Y value of 0, so only the X coordinates decide the angle.
        angle = Utils.GetAngleBetweenTwoPoints(dUp, 0, dPickPointX, 0)
        dX_of_R = dInterax * Math.Cos(angle * Math.PI / 180)
        dY_of_R = dInterax * Math.Sin(angle * Math.PI / 180)
        trICLin = New ICTransform
        trICLin.InheritTransform(trIC)
        ' The shift is applied in the gear's local frame; for example an angle of 180 gives a
        ' shift of about (-dInterax, 0, 0) along the gear's own X axis.
        trICLin.ShiftLocal(dX_of_R, dY_of_R, 0)
        trICLin.GetPosition(dPosX, dPosY, dPosZ)

    End Sub

End Class
