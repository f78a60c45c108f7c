' Places a custom steel profile part on the host CAD page from a drag-and-drop.
' OnDragDropCreateCustomSteel lets the drop go ahead only when the host's dialogs are closed and a
' licence check passes. CreateCustomSteel then resets the per-drop fields, picks the parent shape
' and transform, and derives position, rotation and normal from the hit through setPositionOnFace
' and VerifyIfDroppedOnSteelComponent. That second method also records the part under the pick.
' For an instanced part that Utils.isAnIronPROSteel accepts, it also records a start or end snap
' and the nearest connector. Finally either dlgCustomSteels opens with this instance, or
' CreateComponentUsingDefaultSettings and updateComponent build the part. State travels through
' the fields, so the properties mean something only after CreateCustomSteel.
Imports System.Windows
Imports System.Runtime.InteropServices

''' <summary>
''' Registered for COM with a fixed GUID and ProgId; ClassInterfaceType.None means .NET generates no
''' class interface for COM clients.
''' </summary>
<Guid("FFACE38D-BBA2-46A4-BE18-83ADA34A1503"), ClassInterface(ClassInterfaceType.None), ProgId("SelreZo.Placement")> _
Public Class Placement

#Region "Variables"
    'variables for the Interface
    Private m_objShapeParent As Object
    ''' <summary>
    ''' Part under the pick point, set by VerifyIfDroppedOnSteelComponent. It stays Nothing when the
    ''' hit is not a face, edge or vertex. Whether it is set decides between the dialog and direct
    ''' creation, and whether updateComponent tries connector placement.
    ''' </summary>
    Private m_objTPartOverDrop As Object
    ''' <summary>
    ''' Connector-capable view of the target part, assigned only when the drop snaps to its start or
    ''' end; CreateCustomSteel does not clear it between drops.
    ''' </summary>
    Private m_cIZElmOverDrop As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Position, rotation axis and angle applied through SetShapePosition and SetShapeRotation
    ''' whenever connector placement is not used; the axis here pairs with the angle in m_dRotAngle.
    ''' </summary>
    Private m_cVecPosition As ICAOCommon.ICVector4d
    Private m_cVecRotation As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Unit face normal at the pick point, written only on vertex drops through setPositionOnFace.
    ''' </summary>
    Private m_cVecNormal As ICAOCommon.ICVector4d
    Private m_dRotAngle As Double

    Private m_lSelectedCompID As Long
    Private m_objPage As Object
    Private m_bAttachedToStart As Boolean
    Private m_bAttachedToEnd As Boolean
    ''' <summary>
    ''' True when the drag used the right mouse button, read from the hook at the start of every
    ''' drop.
    ''' </summary>
    Private m_bDropRight As Boolean

    ''' <summary>
    ''' Zero-based index of the target part's connector nearest the pick point inside the snap
    ''' radius, or -1 when none qualifies.
    ''' </summary>
    Private m_iIdxOverDropAttachPoint As Integer
    ''' <summary>
    ''' Set to -1 on a steel drop and to 0 once connectors are searched; also writable through
    ''' LandingAttachPointIndex.
    ''' </summary>
    Private m_iIdxLandingAttachPoint As Integer

    Private m_strOverDropAttachPoint As String
    Private m_strLandingAttachPoint As String

    'Drop Snap Variables
    Private m_cVecInitialPosition As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Parent transform built from GetFastenerParent on each drop, multiplied onto the face-aligned
    ''' transform in setPositionOnFace and in the non-steel branch of
    ''' VerifyIfDroppedOnSteelComponent.
    ''' </summary>
    Private m_cMtrxParent As ICAOCommon.ICMatrix4d

    'Properties
    Public Property OverDropAttachPointIndex() As Integer
        Get
            Return Me.m_iIdxOverDropAttachPoint
        End Get
        Set(ByVal value As Integer)
            Me.m_iIdxOverDropAttachPoint = value
        End Set
    End Property
    Public Property LandingAttachPointIndex() As Integer
        Get
            Return Me.m_iIdxLandingAttachPoint
        End Get
        Set(ByVal value As Integer)
            Me.m_iIdxLandingAttachPoint = value
        End Set
    End Property

    Public Property OverDropAttachPointName() As String
        Get
            Return Me.m_strOverDropAttachPoint
        End Get
        Set(ByVal value As String)
            Me.m_strOverDropAttachPoint = value
        End Set
    End Property
    Public Property LandingAttachPointName() As String
        Get
            Return Me.m_strLandingAttachPoint
        End Get
        Set(ByVal value As String)
            Me.m_strLandingAttachPoint = value
        End Set
    End Property

    Public ReadOnly Property DropUsingRight() As Boolean
        Get
            Return Me.m_bDropRight
        End Get
    End Property

    Public ReadOnly Property AttachedToStart() As Boolean
        Get
            Return Me.m_bAttachedToStart
        End Get
    End Property

    Public ReadOnly Property AttachedToEnd() As Boolean
        Get
            Return Me.m_bAttachedToEnd
        End Get
    End Property

    Public ReadOnly Property TShapeOverDrop() As Object
        Get
            Return Me.m_objTPartOverDrop
        End Get
    End Property

    Public ReadOnly Property IZElementOverDrop() As interop.ICApiIronCAD.IZElement
        Get
            Return Me.m_cIZElmOverDrop
        End Get
    End Property
    Public ReadOnly Property CompUniqueID() As Long
        Get
            Return Me.m_lSelectedCompID
        End Get
    End Property

    Public ReadOnly Property Parent() As Object
        Get
            Return m_objShapeParent
        End Get
    End Property

    Public ReadOnly Property Page() As Object
        Get
            Return m_objPage
        End Get
    End Property

    Public ReadOnly Property VecPosition() As ICAOCommon.ICVector4d
        Get
            Return m_cVecPosition
        End Get
    End Property

    Public ReadOnly Property VecRotation() As ICAOCommon.ICVector4d
        Get
            Return m_cVecRotation
        End Get
    End Property

    Public ReadOnly Property VecNormal() As ICAOCommon.ICVector4d
        Get
            Return m_cVecNormal
        End Get
    End Property

    Public ReadOnly Property AngleRotation() As Double
        Get
            Return m_dRotAngle
        End Get
    End Property

    ''' <summary>
    ''' Entry point for the drag-drop hook. It returns without creating anything unless the
    ''' open-dialog check and the licence check both pass, then hands the same hook to
    ''' CreateCustomSteel.
    ''' </summary>
    Public Sub OnDragDropCreateCustomSteel(ByVal pDragDropHook As Object)

        'proteçao
        Dim cLic As New IPROMain.IPROLic
        Dim lVal As Long
        Dim lExpDt As Long
        Dim bLicOK As Boolean
        Dim objIC As Object
        objIC = pDragDropHook.application
        Dim iZBaseApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        ' The host object is tried as ZIronCADApp first and as ZInovateApp second. Each attempt
        ' swallows its exception, so the fallback runs when the first attempt raises or yields
        ' Nothing.
        Try
            iZBaseApp = objIC.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If iZBaseApp Is Nothing Then
                iZBaseApp = objIC.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        ' The process ID scopes the open-dialog check to this host process; while
        ' AreAllDialogsClosed reports False the drop is ignored without a message.
        Dim iProcID As Integer = iZBaseApp.GetProcessID
        Dim cOpenWindows As New IPROGetICOpenDialogs.GetICOpenWindows
        If Not (cOpenWindows.AreAllDialogsClosed(iProcID)) Then
            Exit Sub
        End If

        ' The add-in path accepts only the OK and temporary-OK results, and any other result
        ' leaves bLicOK at its default False. The file path checks IronPROXT.lic in the
        ' application folder.
        If cLic.IsIronCADAddinVersion Then
            cLic.SilentMode = False
            Select Case cLic.VerifyIronCADAddInLicense(iZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.IP_ADDIN_OK
                    bLicOK = True
                Case IPROMain.IPROLic.LicenseAddinType.IP_ADDIN_OK_TEMPORARY
                    bLicOK = True
            End Select
        Else
            cLic.SilentMode = False
            lVal = cLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lExpDt)
            ' The file check passes only when the returned value minus the returned expiry value
            ' equals this fixed constant.
            If (lVal - lExpDt) = 15061985 Then
                bLicOK = True
            Else
                bLicOK = False
            End If
        End If
        If Not bLicOK Then
            Exit Sub
        End If
        CreateCustomSteel(pDragDropHook)
    End Sub

    ''' <summary>The drop, from right behind the licence check.</summary>
    Friend Sub CreateCustomSteel(ByVal pDragDropHook As Object)
        Dim objIC As Object

        ' New vectors on every drop, so a reused instance carries no position or rotation from an
        ' earlier drop; the landing index and m_cIZElmOverDrop are not cleared here.
        m_cVecPosition = New ICAOCommon.ICVector4d
        m_cVecRotation = New ICAOCommon.ICVector4d
        m_cVecNormal = New ICAOCommon.ICVector4d
        m_cVecInitialPosition = New ICAOCommon.ICVector4d

        m_bDropRight = pDragDropHook.RightButtonDown
        m_objTPartOverDrop = Nothing
        m_bAttachedToStart = False
        m_bAttachedToEnd = False
        ' -1 marks no connector; VerifyIfDroppedOnSteelComponent sets a real index only on a snap.
        m_iIdxOverDropAttachPoint = -1

        m_objPage = pDragDropHook.Page
        ' Parent choice is layered: first the page's own shape, then the first selected page shape
        ' if it is a part, then whatever GetFastenerParent returns. Each later choice overrides
        ' the earlier one.
        m_objShapeParent = pDragDropHook.Page.shape

        If pDragDropHook.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectedPageShapes).Count > 0 Then
            If pDragDropHook.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectedPageShapes).Item(1).Type = IronCADCOMInterop.EyeShapeTypes.eyeShapePart Then
                m_objShapeParent = pDragDropHook.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectedPageShapes).Item(1)
            End If
        End If
        ' Sixteen slots, 0 to 15, that GetFastenerParent fills with a row-major 4x4 transform; if
        ' that call raises, the array keeps its initial values and the parent stays as chosen
        ' above.
        Dim mtxMtrx(15) As Double
        m_cMtrxParent = New ICAOCommon.ICMatrix4d
        Try
            m_objShapeParent = pDragDropHook.GetFastenerParent(mtxMtrx)
        Catch ex As Exception
        End Try
        ' The parent matrix is held in page units, like every position computed below.
        m_cMtrxParent = GetMatrix4dFromArray(mtxMtrx, pDragDropHook.Page)

        ' Vertex hits go through setPositionOnFace, which overwrites the position set here. Face
        ' and edge hits keep the raw hit point unless VerifyIfDroppedOnSteelComponent replaces it.
        ' Any other hit uses the raw point with no rotation and no part check, so
        ' m_objTPartOverDrop stays Nothing.
        If pDragDropHook.HitElementType = IronCADCOMInterop.EyeHitElementTypes.eyeHitVertex Then
            m_cVecPosition.X = pDragDropHook.HitElement.PointX
            m_cVecPosition.Y = pDragDropHook.HitElement.PointY
            m_cVecPosition.Z = pDragDropHook.HitElement.PickPointZ

            setPositionOnFace(pDragDropHook, m_cMtrxParent)

        ElseIf pDragDropHook.HitElementType = IronCADCOMInterop.EyeHitElementTypes.eyeHitFace Or pDragDropHook.HitElementType = IronCADCOMInterop.EyeHitElementTypes.eyeHitEdge Then
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)

            m_cVecRotation.SetPosition(0, 0, 0)
            m_dRotAngle = 0
            VerifyIfDroppedOnSteelComponent(pDragDropHook)
        Else
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)

            m_cVecRotation.SetPosition(0, 0, 0)
            m_dRotAngle = 0
        End If

        ' The stored text passes through Val, so a missing or non-numeric value gives 0. With 0
        ' the dialog always opens, and with 1 it opens only when no part was under the pick. Any
        ' other value creates the part without the dialog. Example: 1 and a drop in empty space
        ' still shows the dialog.
        Dim iDropBehaviour As Object = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "DropBehavior", "0"))
        If iDropBehaviour = 0 Or (iDropBehaviour = 1 And m_objTPartOverDrop Is Nothing) Then
            Dim dlgSteels As New dlgCustomSteels
            objIC = pDragDropHook.application
            ' The host window handle is wrapped as owner of the modeless dialog, which receives
            ' this instance as its Placement.
            Dim hwnd As Integer = objIC.hwnd
            Dim win As New Win32HWNDWrapper(CType(hwnd, IntPtr))
            dlgSteels.ICPage = pDragDropHook.Page
            dlgSteels.OnEdit = False
            dlgSteels.Placement = Me
            dlgSteels.Show(win)
        Else
            CreateComponentUsingDefaultSettings()
        End If

    End Sub


    ''' <summary>
    ''' Turns a 16-element row-major array into a 4x4 matrix. Only the translation row, elements 12
    ''' to 14, is converted from system units (metres) to page units, so 0.25 becomes 250 in mm.
    ''' Rotation terms and element 15 are copied as they are.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d
        ' Element mtx(4*r + c) lands at row r, column c; for example mtx(13) becomes row 3, column
        ' 1, the Y entry of the translation row.
        Dim dMtrxResult(3, 3) As Double
        Dim cUnits As New ICAOCommon.UnitUtils
        Dim cMtxTrf As New ICAOCommon.ICMatrix4d

        cUnits.Page = objPage

        dMtrxResult(0, 0) = mtx(0)
        dMtrxResult(0, 1) = mtx(1)
        dMtrxResult(0, 2) = mtx(2)
        dMtrxResult(0, 3) = mtx(3)
        dMtrxResult(1, 0) = mtx(4)
        dMtrxResult(1, 1) = mtx(5)
        dMtrxResult(1, 2) = mtx(6)
        dMtrxResult(1, 3) = mtx(7)
        dMtrxResult(2, 0) = mtx(8)
        dMtrxResult(2, 1) = mtx(9)
        dMtrxResult(2, 2) = mtx(10)
        dMtrxResult(2, 3) = mtx(11)
        dMtrxResult(3, 0) = cUnits.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.eyeMillimeters, ICAOCommon.UnitUtils.ICUnit.eyeMeters)
        dMtrxResult(3, 1) = cUnits.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.eyeMillimeters, ICAOCommon.UnitUtils.ICUnit.eyeMeters)
        dMtrxResult(3, 2) = cUnits.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.eyeMillimeters, ICAOCommon.UnitUtils.ICUnit.eyeMeters)
        dMtrxResult(3, 3) = mtx(15)

        cMtxTrf.SetMatrix(dMtrxResult)

        Return cMtxTrf
    End Function

    ''' <summary>
    ''' Handles vertex drops. It builds a transform that takes the origin and +Z axis to the pick
    ''' point and face normal, combines it with the parent matrix, and stores the resulting
    ''' translation and axis-angle rotation.
    ''' </summary>
    Private Sub setPositionOnFace(ByVal hook As Object, ByVal mtxIC As ICAOCommon.ICMatrix4d)
        Dim cMatrixTemp As ICAOCommon.ICMatrix4d
        Dim vectroyNormal As ICAOCommon.ICVector4d
        Dim vectorRefNormal As ICAOCommon.ICVector4d
        Dim vecPosition As New ICAOCommon.ICVector4d
        Dim cPlaneVecPosition As ICAOCommon.ICVector4d
        Dim vecPositionInWCS As ICAOCommon.ICVector4d

        Dim dx As Double
        Dim dy As Double
        Dim dz As Double
        Dim drx As Double
        Dim dry As Double
        Dim drz As Double
        Dim drangle As Double

        Dim mNX As Double
        Dim mNY As Double
        Dim mNZ As Double

        mNX = hook.HitElement.PickPointX
        mNY = hook.HitElement.PickPointY
        mNZ = hook.HitElement.PickPointZ

        vecPosition.SetPosition(mNX, mNY, mNZ)


        Dim nx As Double
        Dim ny As Double
        Dim nz As Double
        ' Normal components are read at the last index of the hit's shape path; normalising keeps
        ' m_cVecNormal at unit length whatever length the hook reports.
        nx = hook.HitNormalX(hook.ShapePath.Count)
        ny = hook.HitNormalY(hook.ShapePath.Count)
        nz = hook.HitNormalZ(hook.ShapePath.Count)
        vectroyNormal = New ICAOCommon.ICVector4d
        vectroyNormal.SetPosition(nx, ny, nz)
        vectroyNormal.Normalize()
        m_cVecNormal.SetPosition(vectroyNormal.X, vectroyNormal.Y, vectroyNormal.Z)

        ' Create a transform to rotate to the new normal
        vectorRefNormal = New ICAOCommon.ICVector4d
        vectorRefNormal.SetPosition(0.0, 0.0, 1.0)

        cPlaneVecPosition = New ICAOCommon.ICVector4d
        cPlaneVecPosition.SetPosition(0, 0, 0)

        cMatrixTemp = New ICAOCommon.ICMatrix4d
        ' The reference frame is the origin with +Z up, so a face whose normal is already +Z
        ' yields no rotation, only the move to the pick point.
        cMatrixTemp.SetRotationFromPtAndVecToPtAndVec(cPlaneVecPosition, vectorRefNormal, vecPosition, vectroyNormal)
        ' The parent matrix is multiplied in before translation and axis-angle are read, so both
        ' include the parent transform.
        cMatrixTemp.MultiplySelfByMatrix(mtxIC)
        cMatrixTemp.GetTranslation(dx, dy, dz)
        cMatrixTemp.GetAxisAndAngle(drx, dry, drz, drangle)

        ' When the combined matrix compares equal to the parent matrix, the translation just read
        ' is replaced by the pick point mapped through the parent matrix.
        If mtxIC.IsMatrixEqual(cMatrixTemp) Then
            vecPositionInWCS = mtxIC.MultiplyByPoint(vecPosition)
            vecPositionInWCS.GetPosition(dx, dy, dz)
        End If

        ' Only this path records the initial position; the VerifyIfDroppedOnSteelComponent call
        ' below may overwrite position and rotation but never this value.
        m_cVecInitialPosition.SetPosition(dx, dy, dz)
        m_cVecPosition.SetPosition(dx, dy, dz)
        m_cVecRotation.SetPosition(drx, dry, drz)
        m_dRotAngle = drangle

        ' For non-steel targets this call recomputes the same face transform from m_cMtrxParent,
        ' which is the matrix passed in here as mtxIC.
        VerifyIfDroppedOnSteelComponent(hook)

    End Sub

    ''' <summary>
    ''' Turns a local position and axis-angle rotation into values composed with the ancestors'
    ''' sizebox-to-parent transforms. The ByRef arguments come back overwritten with the result, and
    ''' the full matrix is returned.
    ''' </summary>
    Private Function TransformLocalPosToGlobal(ByVal objShape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef drangle As Double) As ICAOCommon.ICMatrix4d
        Dim SceneUtils As New ICAOCommon.SceneUtils
        Dim vdir As New ICAOCommon.ICVector4d
        Dim MTD As New ICAOCommon.ICMatrix4d
        Dim SizeBox2ParentMTX As ICAOCommon.ICMatrix4d
        Dim shapeParentPos As Object
        Dim shape As ICAOCommon.ICShape

        vdir.X = drx
        vdir.Y = dry
        vdir.Z = drz
        ' Rotation is set first and the translation afterwards, so the translation is not turned
        ' by the rotation.
        MTD.SetRotationAboutArbitraryAxis(vdir, drangle, True)
        MTD.SetTranslation(dx, dy, dz, False)

        shape = New ICAOCommon.ICShape
        shape.Shape = objShape
        shapeParentPos = objShape

        ' Each pass climbs one level before multiplying, so the starting shape's own sizebox
        ' transform is used only when its SystemID is already 0. Example: a chain from A (ID 5) to
        ' B (ID 3) to C (ID 0) multiplies B's transform, then C's, and stops at C.
        Do
            If shapeParentPos.SystemID <> 0 Then
                shapeParentPos = SceneUtils.GetShapeParent(shapeParentPos)
                shape.Shape = shapeParentPos
            End If
            SizeBox2ParentMTX = shape.SizeboxToParentTransform
            MTD.MultiplySelfByMatrix(SizeBox2ParentMTX)
        Loop While shapeParentPos.SystemID <> 0

        MTD.GetTranslation(dx, dy, dz)
        MTD.GetAxisAndAngle(drx, dry, drz, drangle)
        Return MTD

    End Function

    ''' <summary>
    ''' Reads the width variable of the shape's first sizebox component; GetSizeBoxL below reads the
    ''' length the same way.
    ''' </summary>
    Private Function GetSizeBoxW(ByVal objIShape As Object) As Double
        Dim oComp As Object
        oComp = objIShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSizebox).Item(1)
        Return oComp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxWidth).Value
    End Function

    Private Function GetSizeBoxL(ByVal objIShape As Object) As Double
        Dim oComp As Object
        oComp = objIShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSizebox).Item(1)
        Return oComp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxLength).Value
    End Function

    ''' <summary>
    ''' Decides what the drop lands on. For an instanced steel part it measures the pick against the
    ''' profile's start and end and, on a snap, finds the nearest connector. For any other target it
    ''' rebuilds position and rotation from the face normal.
    ''' </summary>
    Private Sub VerifyIfDroppedOnSteelComponent(ByVal hook As Object)
        Dim cVecPoint As New ICAOCommon.ICVector4d
        Dim lX As Double
        Dim lY As Double
        Dim lZ As Double
        lX = hook.HitElement.PickPointX
        lY = hook.HitElement.PickPointY
        lZ = hook.HitElement.PickPointZ
        cVecPoint.SetPosition(lX, lY, lZ)
        ' The part is recorded for every hit that reaches here, steel or not. That is what sends
        ' DropBehavior 1 to direct creation when the hit yields a part.
        m_objTPartOverDrop = hook.HitElement.part(True)

        ' The steel branch needs the hit part to carry instance components and to pass
        ' Utils.isAnIronPROSteel.
        If hook.HitElement.part(False).Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeInstance).Count > 0 Then
            If Utils.isAnIronPROSteel(hook.HitElement.part(False)) Then
                Dim i As Integer = 1
                Dim shapeTemp As Object = Nothing
                Dim dHeight As Double
                ' Scans the shapes of the first instance-axis component from index 1 for the first
                ' unsuppressed sizebox taller than 1. Running past the last shape leaves the
                ' method with no snap.
                Do
                    If m_objTPartOverDrop.instanceshape.components(IronCADCOMInterop.EyeShapeComponentTypes.eyeInstanceAxis).Item(1).Shapes.count >= i Then
                        shapeTemp = m_objTPartOverDrop.instanceshape.components(IronCADCOMInterop.EyeShapeComponentTypes.eyeInstanceAxis).Item(1).Shapes.item(i)
                        If shapeTemp.suppressed = False And shapeTemp.type = IronCADCOMInterop.EyeShapeTypes.eyeShapeSizebox Then
                            Dim zComp As Object

                            zComp = shapeTemp.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSizebox).item(1)
                            dHeight = zComp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxHeight).value
                            If dHeight > 1 Then
                                Exit Do
                            End If
                        End If
                        i += 1
                    Else
                        Exit Sub
                    End If
                Loop
                If shapeTemp Is Nothing Then
                    Exit Sub
                End If

                ' The snap radius is twice the larger footprint side. Example: width 50 and length
                ' 80 give 100 and 160, so dSi = 160.
                Dim dWi As Double = Me.GetSizeBoxW(shapeTemp) * 2
                Dim dLe As Double = Me.GetSizeBoxL(shapeTemp) * 2
                Dim dSi As Double
                If dWi > dLe Then
                    dSi = dWi
                Else
                    dSi = dLe
                End If

                Dim X As Double
                Dim Y As Double
                Dim Z As Double
                Dim dStartPtToPoint As Double
                Dim dEndPtToPoint As Double
                ' The profile's start is the sizebox position, and its end lies dHeight along Z
                ' from it. Example: start (0,0,0), height 1000 and pick (0,0,900) give distances
                ' 900 and 100, so the end wins, and 100 <= 160 sets AttachedToEnd.
                Utils.GetShapePosition(shapeTemp, X, Y, Z)
                dStartPtToPoint = Utils.CalcPointDistance(X, Y, Z, lX, lY, lZ)
                dEndPtToPoint = Utils.CalcPointDistance(X, Y, Z + dHeight, lX, lY, lZ)

                m_iIdxOverDropAttachPoint = -1
                m_iIdxLandingAttachPoint = -1
                ' A tie goes to the end. When the nearer end lies beyond the snap radius, neither
                ' flag is written here, so both stay False from the start of the drop.
                If dStartPtToPoint < dEndPtToPoint Then
                    If dStartPtToPoint <= dSi Then
                        m_bAttachedToStart = True
                        m_bAttachedToEnd = False
                    End If
                Else
                    If dEndPtToPoint <= dSi Then
                        m_bAttachedToEnd = True
                        m_bAttachedToStart = False
                    End If
                End If

                If m_bAttachedToStart Or m_bAttachedToEnd Then
                    ' Get Connectors position
                    m_cIZElmOverDrop = Utils.XformShapeToIZElement(m_objTPartOverDrop.instanceshape)
                    Dim cIZMasterConnMgr As interop.ICApiIronCAD.IZConnectorMgr = m_cIZElmOverDrop
                    If cIZMasterConnMgr.GetConnectorsCount > 0 Then
                        ' A large starting minimum so the first connector with a position always
                        ' wins; the strict < keeps the lower index on a tie.
                        Dim dMinDist As Double = 1000000000000000000
                        Dim vecConnectorPos As ICAOCommon.ICVector4d
                        Dim dDist As Double
                        m_iIdxOverDropAttachPoint = -1
                        m_iIdxLandingAttachPoint = 0
                        For i = 0 To cIZMasterConnMgr.GetConnectorsCount - 1
                            vecConnectorPos = GetConnectorPositionByIndex(cIZMasterConnMgr, i)
                            If Not (vecConnectorPos Is Nothing) Then
                                ' Connector positions come back in page units, the same units as the
                                ' pick point.
                                dDist = Math.Sqrt((vecConnectorPos.X - cVecPoint.X) ^ 2 + (vecConnectorPos.Y - cVecPoint.Y) ^ 2 + (vecConnectorPos.Z - cVecPoint.Z) ^ 2)
                                If dDist < dMinDist Then
                                    m_iIdxOverDropAttachPoint = i
                                    dMinDist = dDist
                                End If
                            End If
                        Next
                        ' The nearest connector counts only inside the snap radius. If every
                        ' position came back Nothing, the starting minimum exceeds dSi and the
                        ' index returns to -1.
                        If dMinDist > dSi Then
                            m_iIdxOverDropAttachPoint = -1
                        End If
                    End If
                End If
            End If
        Else
            'compute atPoint position on face (HitElement must be a face but also the VertexPosition must be on it)
            Dim objHitElement As Object
            Dim mNX As Double
            Dim mNY As Double
            Dim mNZ As Double
            Dim vecdirNormal As ICAOCommon.ICVector4d
            Dim vectorRefNormal As ICAOCommon.ICVector4d
            Dim cPlaneVecPosition As ICAOCommon.ICVector4d
            Dim vectorFaceNormal As ICAOCommon.ICVector4d
            Dim dddx As Double
            Dim dddy As Double
            Dim dddz As Double
            Dim dddrx As Double
            Dim dddry As Double
            Dim dddrz As Double
            Dim dddrangle As Double
            Dim cMatrixTemp As ICAOCommon.ICMatrix4d
            Dim cVecPositionTemp As ICAOCommon.ICVector4d

            ' This repeats the face-aligned transform of setPositionOnFace with m_cMtrxParent,
            ' overwriting position, rotation and angle but leaving the normal and the initial
            ' position untouched.
            objHitElement = hook.HitElement
            mNX = hook.HitElement.PickPointX
            mNY = hook.HitElement.PickPointY
            mNZ = hook.HitElement.PickPointZ

            cVecPoint.SetPosition(mNX, mNY, mNZ)

            Dim nx As Double
            Dim ny As Double
            Dim nz As Double
            nx = hook.HitNormalX(hook.ShapePath.Count)
            ny = hook.HitNormalY(hook.ShapePath.Count)
            nz = hook.HitNormalZ(hook.ShapePath.Count)
            vectorFaceNormal = New ICAOCommon.ICVector4d
            vectorFaceNormal.SetPosition(nx, ny, nz)
            vectorFaceNormal.Normalize()

            ' Create a transform to rotate from ref normal to curr Normal
            vecdirNormal = New ICAOCommon.ICVector4d
            vecdirNormal.SetPosition(0.0, 0.0, 1.0)

            cPlaneVecPosition = New ICAOCommon.ICVector4d
            cPlaneVecPosition.SetPosition(0, 0, 0)
            cMatrixTemp = New ICAOCommon.ICMatrix4d
            cMatrixTemp.SetRotationFromPtAndVecToPtAndVec(cPlaneVecPosition, vecdirNormal, cVecPoint, vectorFaceNormal)
            'final Matrix must be considered the final matrix with respect to the Parent Matrix from WCS if any
            cMatrixTemp.MultiplySelfByMatrix(m_cMtrxParent)
            cMatrixTemp.GetTranslation(dddx, dddy, dddz)
            cMatrixTemp.GetAxisAndAngle(dddrx, dddry, dddrz, dddrangle)

            cVecPositionTemp = New ICAOCommon.ICVector4d
            If m_cMtrxParent.IsMatrixEqual(cMatrixTemp) Then
                cVecPositionTemp = m_cMtrxParent.MultiplyByPoint(cVecPoint)
                cVecPositionTemp.GetPosition(dddx, dddy, dddz)
            End If

            m_cVecPosition.SetPosition(dddx, dddy, dddz)
            m_cVecRotation.SetPosition(dddrx, dddry, dddrz)
            m_dRotAngle = dddrangle

        End If


    End Sub

    ''' <summary>
    ''' Returns the connector translation in page units. It returns Nothing when the transform is
    ''' missing or any call raises, and the caller skips Nothing.
    ''' </summary>
    Private Function GetConnectorPositionByIndex(ByVal cIZMasterConnMgr As interop.ICApiIronCAD.IZConnectorMgr, ByVal iIndex As Integer) As ICAOCommon.ICVector4d
        Dim vecPosition As ICAOCommon.ICVector4d = Nothing
        Try
            If iIndex <= cIZMasterConnMgr.GetConnectorsCount() Then
                Dim mConnTransform As interop.ICApiIronCAD.IZMathMatrix
                mConnTransform = cIZMasterConnMgr.GetConnectorTransformByIndex(iIndex)
                If Not (mConnTransform Is Nothing) Then
                    Dim x As Double
                    Dim y As Double
                    Dim z As Double
                    ' Only the translation of the connector transform is used; its rotation part
                    ' is not read.
                    mConnTransform.GetTranslation(x, y, z)
                    Dim cUnits As New ICAOCommon.UnitUtils
                    cUnits.Page = m_objPage
                    x = cUnits.ConvertUnits(Nothing, x, ICAOCommon.UnitUtils.ICUnit.eyeMillimeters, ICAOCommon.UnitUtils.ICUnit.eyeMeters)
                    y = cUnits.ConvertUnits(Nothing, y, ICAOCommon.UnitUtils.ICUnit.eyeMillimeters, ICAOCommon.UnitUtils.ICUnit.eyeMeters)
                    z = cUnits.ConvertUnits(Nothing, z, ICAOCommon.UnitUtils.ICUnit.eyeMillimeters, ICAOCommon.UnitUtils.ICUnit.eyeMeters)
                    vecPosition = New ICAOCommon.ICVector4d
                    vecPosition.SetPosition(x, y, z)
                    Return vecPosition
                End If
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the part without the dialog. A drop on an existing part starts from that part's own
    ''' settings and adjusts its tapers to the snap. Otherwise the settings come from the registry
    ''' through getSettings.
    ''' </summary>
    Private Sub CreateComponentUsingDefaultSettings()
        Dim cCompToEdit As SelreZo
        If Not m_objTPartOverDrop Is Nothing Then
            ' When ShapePart comes back Nothing for the target, registry defaults replace the
            ' target's values below.
            cCompToEdit = New SelreZo(m_objTPartOverDrop.instanceshape)
            If Not (cCompToEdit.ShapePart Is Nothing) Then
                Dim strPrevIShapeName As String
                strPrevIShapeName = cCompToEdit.ActiveIShapeName
                ' A start snap on connector 0 keeps the tapers as read from the target; any other
                ' index, including -1, clears both tapers.
                If m_bAttachedToStart Then
                    If m_iIdxOverDropAttachPoint = 0 Then

                    Else
                        cCompToEdit.StartTaperAngle = 0
                        cCompToEdit.EndTaperAngle = 0
                    End If
                End If
                If m_bAttachedToEnd Then
                    ' At the end with connector 1, start and end tapers swap. The new start
                    ' orientation maps 1 to 3 and 3 to 1 and keeps any other value. The new end
                    ' orientation takes the old start orientation mirrored the same way.
                    If m_iIdxOverDropAttachPoint = 1 Then
                        Dim dStartTaperAngle As Double = cCompToEdit.StartTaperAngle
                        Dim iStartTaperOrient As Integer = cCompToEdit.StartTaperOrientation
                        cCompToEdit.StartTaperAngle = cCompToEdit.EndTaperAngle
                        ' Invert orientation
                        If cCompToEdit.EndTaperOrientation = 3 Then
                            cCompToEdit.StartTaperOrientation = 1
                        ElseIf cCompToEdit.EndTaperOrientation = 1 Then
                            cCompToEdit.StartTaperOrientation = 3
                        Else
                            cCompToEdit.StartTaperOrientation = cCompToEdit.EndTaperOrientation
                        End If
                        cCompToEdit.EndTaperAngle = dStartTaperAngle
                        ' Example: old start 30 degrees with orientation 3 and old end 45 degrees
                        ' with orientation 1 give a new start of 45 degrees with orientation 3 and
                        ' a new end of 30 degrees with orientation 1.
                        cCompToEdit.EndTaperOrientation = If(iStartTaperOrient = 3, 1, If(iStartTaperOrient = 1, 3, iStartTaperOrient))
                    Else
                        cCompToEdit.StartTaperAngle = 0
                        cCompToEdit.EndTaperAngle = 0
                    End If
                End If

                ' No snap at either end clears both tapers.
                If Not m_bAttachedToStart And Not m_bAttachedToEnd Then
                    cCompToEdit.StartTaperAngle = 0
                    cCompToEdit.EndTaperAngle = 0
                End If
            Else
                getSettings(cCompToEdit)
            End If
        Else
            cCompToEdit = New SelreZo
            getSettings(cCompToEdit)
        End If
        ' Every branch ends here, so creation and placement follow one path whatever the source of
        ' the settings.
        updateComponent(cCompToEdit)
        cCompToEdit = Nothing
    End Sub

    ''' <summary>
    ''' Creates the part under m_objShapeParent and places it; when Create returns Nothing, nothing
    ''' further happens.
    ''' </summary>
    Private Sub updateComponent(ByVal cCompToEdit As SelreZo)
        Dim objIronCADPart As Object
        objIronCADPart = cCompToEdit.Create(m_objShapeParent)
        If Not objIronCADPart Is Nothing Then
            If Not cCompToEdit.ActiveIShapeName Is Nothing Then
                If cCompToEdit.ActiveIShapeName <> "" Then
                    ' Only entries whose names match ActiveIShapeName, compared in lower case,
                    ' stay unsuppressed; if none matches, every entry ends up suppressed.
                    For i As Integer = 0 To cCompToEdit.ISHapeList.Count - 1
                        Dim ishape As Object
                        ishape = cCompToEdit.ISHapeList.Item(i)
                        If ishape.name.ToString.ToLower = cCompToEdit.ActiveIShapeName.ToLower Then
                            ishape.suppressed = False
                        Else
                            ishape.suppressed = True
                        End If
                    Next
                End If
            End If
            If Not m_objTPartOverDrop Is Nothing Then
                ' Over a part, SetConnector.setConnectorPosition gets this instance and tries
                ' connector placement first. When it returns False, the stored position and
                ' axis-angle rotation are applied as in the no-target case.
                If SetConnector.setConnectorPosition(m_objTPartOverDrop.instanceshape, objIronCADPart, Me) Then
                    ' do nothing
                Else
                    Utils.SetShapePosition(objIronCADPart, m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z)
                    Utils.SetShapeRotation(objIronCADPart, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)
                End If
            Else
                Utils.SetShapePosition(objIronCADPart, m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z)
                Utils.SetShapeRotation(objIronCADPart, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)
            End If
            ' A single page update after all property and placement changes.
            objIronCADPart.page.update()
        End If
    End Sub

    ''' <summary>
    ''' Copies stored defaults from the registry section Steels into the component. The body is one
    ''' Try, so the first value that fails to convert ends the copy and leaves the later properties
    ''' unset.
    ''' </summary>
    Private Sub getSettings(ByVal cCompToEdit As SelreZo)
        Dim bCheck As Boolean
        Try
            cCompToEdit.ProfilGroup = GetSetting("IronPROXT-CustomSteels", "Steels", "Group", "")
            cCompToEdit.ProfilModelName = GetSetting("IronPROXT-CustomSteels", "Steels", "Element", "")

            ' On/off values follow one rule: Val of the stored text, where 0 means off and any
            ' other number means on. AddToBOM alone defaults to on.
            bCheck = (Val(GetSetting("IronPROXT-CustomSteels", "Steels", "AddPrefix", 0)) = 0)
            cCompToEdit.AddPrefixTOPartNumber = Not bCheck

            bCheck = (Val(GetSetting("IronPROXT-CustomSteels", "Steels", "AddToBOM", 1)) = 0)
            cCompToEdit.AddToBOM = Not bCheck
            cCompToEdit.PartNumberAuto = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "PNMode", 0))
            cCompToEdit.PrefixPartNumber = GetSetting("IronPROXT-CustomSteels", "Steels", "PNPrefix", "")

            Dim dVal As Double
            dVal = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "Length", "100"))

            Dim iValDec As Integer
            ' The stored text is converted implicitly to Integer, so non-numeric text raises and
            ' lands in the Catch.
            iValDec = GetSetting("IronPROXT-CustomSteels", "Steels", "Decimals", 0)

            ' The value 7 selects no rounding, so the length is kept as stored and
            ' NumOfDecimalInLen is left alone. Other values go to Math.Round, which rounds
            ' midpoints to even: 102.5 with 0 decimals gives 102, and 123.456 with 2 gives 123.46.
            If iValDec = 7 Then
                iValDec = -1
                cCompToEdit.Length = dVal
            Else
                cCompToEdit.NumOfDecimalInLen = iValDec
                cCompToEdit.Length = Math.Round(dVal, iValDec)
            End If

            ' Taper angle and orientation are copied only when that taper is switched on; switched
            ' off, both are cleared, at the start and at the end alike.
            bCheck = (Val(GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperOn", 0)) = 0)
            If Not bCheck Then
                cCompToEdit.StartTaperAngle = GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperAngle", "45")
                cCompToEdit.StartTaperOrientation = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDStartTaperOrient", 0))
            Else
                cCompToEdit.StartTaperOrientation = 0
                cCompToEdit.StartTaperAngle = 0
            End If

            bCheck = (Val(GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperOn", 0)) = 0)
            If Not bCheck Then
                cCompToEdit.EndTaperAngle = GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperAngle", "45")
                cCompToEdit.EndTaperOrientation = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDEndTaperOrient", 0))
            Else
                cCompToEdit.EndTaperOrientation = 0
                cCompToEdit.EndTaperAngle = 0
            End If

            bCheck = (Val(GetSetting("IronPROXT-CustomSteels", "Steels", "CreateJTAttach", 0)) = 0)
            cCompToEdit.CreateConnectors = Not bCheck
            cCompToEdit.PartNameMode = GetSetting("IronPROXT-CustomSteels", "Steels", "PartNameMode", 0)
            Dim strFolder As String
            strFolder = Utils.GetMaterialFolder
            ' A trailing backslash is added so the data file name can be appended directly.
            If Not strFolder.EndsWith("\") Then
                strFolder = strFolder & "\"
            End If

            cCompToEdit.Material = GetSetting("IronPROXT-CustomSteels", "Steels", "MaterialName", "")
            ' FileMaterial holds only the file name, while the density lookup below uses the full
            ' path in the material folder.
            cCompToEdit.FileMaterial = "CustomProfiles.dat"

            Dim strFileMaterial As String
            strFileMaterial = strFolder & "CustomProfiles.dat"
            cCompToEdit.Density = DataUtils.GetMaterialDensity(strFileMaterial, cCompToEdit.Material)
        Catch ex As Exception
        End Try
    End Sub


#End Region

End Class
