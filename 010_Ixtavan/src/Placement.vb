' Handles a drop of the Seeger part onto the model: it checks the licence, works out where and how
' the part should sit, and opens dlgIxtavan with that placement. OnDragDropCreateSeeger decides
' licence validity and hands the drop hook to CreateSeeger, which resets the placement fields,
' picks the parent shape and matrix, and reads the hit. Circular hits go through
' setPositionOnEdge, which turns the hit into a position, an axis-and-angle rotation and an edge
' diameter. It then asks getEdgeType to classify the nearest body geometry, and the dialog
' receives that result as IsOnSolidEdge. The dialog gets this object and reads the results through
' the read-only properties.
Imports System.Runtime.InteropServices
Imports IronCADCOMInterop.EyeSelectedItemsTypes
Imports IronCADCOMInterop.EyeShapeTypes
Imports IronCADCOMInterop.EyeHitElementTypes
Imports IronCADCOMInterop.EyeGeometryTypes

''' <summary>
''' Holds the result of one drop; CreateSeeger and setPositionOnEdge write the fields and the dialog
''' reads them back, so a new drop on the same instance overwrites the previous one.
''' </summary>
Public Class Placement


    ''' <summary>
    ''' Shape the new part goes under: the page shape, replaced by the first selected shape and then
    ''' by whatever GetFastenerParent returns.
    ''' </summary>
    Private m_objShapeParent As Object
    Private m_objPartOverDrop As Object
    ''' <summary>
    ''' Drop position in model units; on circular hits it is the translation of the combined
    ''' placement matrix.
    ''' </summary>
    Private m_cVecPosition As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Rotation axis paired with m_dRotAngle; together they give the orientation as axis and angle,
    ''' and both are zero for a drop onto empty space.
    ''' </summary>
    Private m_cVecRotation As ICAOCommon.ICVector4d
    Private m_dRotAngle As Double
    ''' <summary>
    ''' Twice the hit circle's major radius, rounded to 5 decimals; 0 when nothing was hit.
    ''' </summary>
    Private m_dEdgeDiameter As Double
    Private m_objPage As Object
    ''' <summary>
    ''' Result of getEdgeType for the last circular hit; an empty drop does not reset it, so it
    ''' keeps an earlier drop's value, or False on a fresh instance.
    ''' </summary>
    Private m_bIsOnSolidEdge As Boolean

    Public ReadOnly Property EdgeDiameter() As Double
        Get
            Return m_dEdgeDiameter
        End Get
    End Property

    Public ReadOnly Property PartOverDrop() As Object
        Get
            Return m_objPartOverDrop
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


    Public ReadOnly Property AngleRotation() As Double
        Get
            Return m_dRotAngle
        End Get
    End Property
    ''' <summary>
    ''' Entry point for a drop: it resolves the host application interface and does nothing while a
    ''' host dialog is open. It then decides licence validity and always calls CreateSeeger with
    ''' that result, so an invalid licence changes the dialog's mode rather than cancelling the
    ''' drop.
    ''' </summary>
    Public Sub OnDragDropCreateSeeger(ByVal pDragDropHook As Object)

        Dim _TheIronProXT As IPROMain.IPROLic = New IPROMain.IPROLic()

        Dim main As Int64
        Dim sec As Int64

        Dim _LicenseAppValid As Boolean = False

        Dim ZApp As Object = pDragDropHook.application

        ' Two host application properties are tried in turn, each in its own Try, so a missing
        ' property leaves Izapp1 Nothing and falls through to the next attempt.
        Dim Izapp1 As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            Izapp1 = CType(ZApp.ZIronCADApp, interop.ICApiIronCAD.IZBaseApp)
        Catch ex As Exception

        End Try

        Try
            If (Izapp1 Is Nothing) Then
                Izapp1 = CType(ZApp.ZInovateApp, interop.ICApiIronCAD.IZBaseApp)
            End If

        Catch ex As Exception

        End Try

        Dim ZCad As Integer = CInt(Izapp1.GetProcessID())

        ' this addin will break when a dialog is opened
        Dim IsDialogOpen As IPROGetICOpenDialogs.GetICOpenWindows = New IPROGetICOpenDialogs.GetICOpenWindows()
        If (False = IsDialogOpen.AreAllDialogsClosed(ZCad)) Then
            Exit Sub
        End If

        ' Add-in builds ask the host licence service with messages shown; free and full add-in
        ' licences both count as valid, and any other result leaves the flag False.
        If (_TheIronProXT.IsIronCADAddinVersion()) Then
            _TheIronProXT.SilentMode = False
            Dim AddinLicenceType As IPROMain.IPROLic.LicenseAddinType
            AddinLicenceType = _TheIronProXT.VerifyIronCADAddInLicense(Izapp1)
            Select Case AddinLicenceType
                Case IPROMain.IPROLic.LicenseAddinType.eLicAddinIsFree
                    _LicenseAppValid = True
                Case IPROMain.IPROLic.LicenseAddinType.eLicAddinIsFull
                    _LicenseAppValid = True
            End Select

        Else
            ' Other builds check the licence file in the application folder without messages;
            ' verifyLicense returns one value and writes a second through sec, and the licence is
            ' valid only when their difference equals the fixed constant below.
            _TheIronProXT.SilentMode = True

            main = _TheIronProXT.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", sec)

            If (main - sec <> 15061985) Then
                _LicenseAppValid = False

            Else
                _LicenseAppValid = True

            End If

        End If


        ' The licence object is released before the placement work; nothing below uses it.
        _TheIronProXT = Nothing

        CreateSeeger(pDragDropHook, _LicenseAppValid)
    End Sub

    ''' <summary>
    ''' The drop behind the licence check: the placement from the hit, then the ring dialog
    ''' (opened in its expired mode when the licence is not valid).
    ''' </summary>
    Friend Sub CreateSeeger(ByVal pDragDropHook As Object, ByVal _LicenseAppValid As Boolean)
        Dim ZApp As Object

        ' Fresh vectors and a cleared part on every drop, so no position or part from an earlier
        ' drop carries over.
        m_cVecPosition = New ICAOCommon.ICVector4d()
        m_cVecRotation = New ICAOCommon.ICVector4d()
        m_objPartOverDrop = Nothing
        m_objPage = pDragDropHook.Page
        m_objShapeParent = pDragDropHook.Page.shape


        ' A selected item of plain shape type becomes the default parent; only the first selected
        ' item is checked.
        If pDragDropHook.Page.SelectedItems(eyeSelectedItemsTypes_Shapes).Count > 0 Then
            If pDragDropHook.Page.SelectedItems(eyeSelectedItemsTypes_Shapes).Item(1).Type = eyeShapeTypes_Shape Then
                m_objShapeParent = pDragDropHook.Page.SelectedItems(eyeSelectedItemsTypes_Shapes).Item(1)
            End If
        End If

        Dim mtx(15) As Double
        Dim mtxParent As ICAOCommon.ICMatrix4d = New ICAOCommon.ICMatrix4d()

        'Ausfuehrungsparameter
        Try
            ' GetFastenerParent returns the parent and fills mtx with 16 values; if it throws, the
            ' parent chosen above stays and mtx keeps its default values.
            m_objShapeParent = pDragDropHook.GetFastenerParent(mtx)

        Catch

        End Try

        ' mtxParent carries the parent transform into setPositionOnEdge, which multiplies the part
        ' placement by it.
        mtxParent = GetMatrix4dFromArray(mtx, pDragDropHook.Page)

        ' Face and edge hits are accepted only with circle, arc or circular-edge geometry, and
        ' setPositionOnEdge then replaces the point read here. Any other geometry shows the
        ' bad-selection dialog and ends the drop without opening the main dialog.
        If (pDragDropHook.HitElementType = eyeHitElementTypes_Face) Or (pDragDropHook.HitElementType = eyeHitElementTypes_Edge) Then
            m_cVecPosition.X = pDragDropHook.HitElement.PointX
            m_cVecPosition.Y = pDragDropHook.HitElement.PointY
            m_cVecPosition.Z = pDragDropHook.HitElement.PointZ
            If (pDragDropHook.HitElement.GeometryType = eyeGeometryTypes_Circle) Or (pDragDropHook.HitElement.GeometryType = eyeGeometryTypes_Arc) Or (pDragDropHook.HitElement.GeometryType = eyeGeometryTypes_CircularEdge) Then
                setPositionOnEdge(pDragDropHook, mtxParent)
            Else
                Dim badDlg As New dlgBadSelection
                badDlg.ShowDialog()
                badDlg.Dispose()
                Exit Sub
            End If
        Else
            ' wir sind ueber nichts drueber gedroppt
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)
            m_cVecRotation.SetPosition(0.0, 0.0, 0.0)
            m_dRotAngle = 0.0
            m_dEdgeDiameter = 0.0
        End If

        Dim Dlg As dlgIxtavan = New dlgIxtavan

        ' The dialog is owned by the host main window through its handle and opened modeless with
        ' Show, so this method returns while the dialog stays open and reads the placement from
        ' Me.
        ZApp = pDragDropHook.application
        Dim ParentHWND As Integer = ZApp.hwnd
        Dim WindowWrapper As Win32HWNDWrapper = New Win32HWNDWrapper(ParentHWND)

        Dlg.LicenseExpired = Not (_LicenseAppValid)
        Dlg.OnEdit = False
        Dlg.IsOnSolidEdge = m_bIsOnSolidEdge
        Dlg.Placement = Me
        Dlg.Show(WindowWrapper)

    End Sub


    ''' <summary>
    ''' Builds an ICMatrix4d from 16 values in row order. Elements 0 to 11 and 15 are copied
    ''' unchanged. Elements 12 to 14 are converted from system units (metres) to model (page)
    ''' units; with inch model units, 0.0254 becomes 1.0.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d
        ' this will take a Matrix from a PartProperty
        ' and create an ICMatrix4d of it.

        Dim dContents(3, 3) As Double
        Dim UnitUtils As New ICAOCommon.UnitUtils()
        Dim MatrixTemp As New ICAOCommon.ICMatrix4d()

        ' Setting Page ties ICModelUnits in the conversions below to this page.
        UnitUtils.Page = objPage

        ' The first 12 values are correct
        ' The translation values are in system units (metres) and not in local Unit, so they
        ' need to be converted to model units.
        dContents(0, 0) = mtx(0)
        dContents(0, 1) = mtx(1)
        dContents(0, 2) = mtx(2)
        dContents(0, 3) = mtx(3)

        dContents(1, 0) = mtx(4)
        dContents(1, 1) = mtx(5)
        dContents(1, 2) = mtx(6)
        dContents(1, 3) = mtx(7)

        dContents(2, 0) = mtx(8)
        dContents(2, 1) = mtx(9)
        dContents(2, 2) = mtx(10)
        dContents(2, 3) = mtx(11)


        ' Only the translation row is converted; with millimetre model units, 0.01 becomes 10.
        dContents(3, 0) = UnitUtils.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.icSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICModelUnits)
        dContents(3, 1) = UnitUtils.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.icSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICModelUnits)
        dContents(3, 2) = UnitUtils.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.icSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICModelUnits)

        dContents(3, 3) = mtx(15)

        MatrixTemp.SetMatrix(dContents)

        GetMatrix4dFromArray = MatrixTemp

    End Function


    ''' <summary>
    ''' Turns a circular hit into the placement: it builds a matrix that moves the local origin and
    ''' Z axis onto the hit point and a chosen direction, then combines it with the parent matrix.
    ''' It stores translation, axis, angle, diameter, the hit part and the getEdgeType result in the
    ''' fields.
    ''' </summary>
    Private Sub setPositionOnEdge(ByVal hook As Object, ByVal mtxIC As ICAOCommon.ICMatrix4d)
        Dim ptX As Double
        Dim ptY As Double
        Dim ptZ As Double
        Dim dirX As Double
        Dim dirY As Double
        Dim dirZ As Double
        Dim ptXOut As Double
        Dim ptYOut As Double
        Dim ptZOut As Double
        Dim daxiX As Double
        Dim daxiY As Double
        Dim daxiZ As Double
        Dim dangle As Double
        Dim ptOrigin As ICAOCommon.ICVector4d
        Dim directionOfPartInModel As ICAOCommon.ICVector4d
        Dim directionOfEdge As ICAOCommon.ICVector4d
        Dim MtxPart As ICAOCommon.ICMatrix4d
        Dim vecPartPos As ICAOCommon.ICVector4d
        Dim vecEdgePos As ICAOCommon.ICVector4d
        Dim globaleKugelPosition As ICAOCommon.ICVector4d
        Dim Angle As Double

        Dim vecPosition1 As ICAOCommon.ICVector4d
        Dim vecPosition2 As ICAOCommon.ICVector4d
        Dim bOnFace As Boolean

        Dim HitElement As Object = hook.HitElement

        ptX = hook.HitElement.PickPointX
        ptY = hook.HitElement.PickPointY
        ptZ = hook.HitElement.PickPointZ

        vecPosition2 = New ICAOCommon.ICVector4d()
        vecPosition2.SetPosition(ptX, ptY, ptZ)

        ' vecPosition1 keeps the pick point, which getEdgeType uses as its probe centre;
        ' vecPosition2 gets the element point for face and edge hits and is where the part is
        ' moved to.
        vecPosition1 = New ICAOCommon.ICVector4d()
        vecPosition1.SetPosition(ptX, ptY, ptZ)
        ' bOnFace is True only for face hits. It is passed to getEdgeType as bPlacedOnFace, so face
        ' hits take that function's second branch.
        bOnFace = False
        If hook.HitElementType = eyeHitElementTypes_Face Then
            bOnFace = True
            ptX = HitElement.PointX
            ptY = HitElement.PointY
            ptZ = HitElement.PointZ

        End If
        If hook.HitElementType = eyeHitElementTypes_Edge Then
            ptX = HitElement.PointX
            ptY = HitElement.PointY
            ptZ = HitElement.PointZ
        End If

        vecPosition2 = New ICAOCommon.ICVector4d()
        vecPosition2.SetPosition(ptX, ptY, ptZ)

        ' The hit normal is read at index hook.ShapePath.Count, whereas CreateSeeger reads the
        ' empty-drop hit point at index 1.
        dirX = hook.HitNormalX(hook.ShapePath.Count)
        dirY = hook.HitNormalY(hook.ShapePath.Count)
        dirZ = hook.HitNormalZ(hook.ShapePath.Count)
        directionOfPartInModel = New ICAOCommon.ICVector4d()

        directionOfPartInModel.SetPosition(dirX, dirY, dirZ)
        directionOfPartInModel.Normalize()

        ' Only face hits and circle, arc or circular-edge geometry get past here. Anything else
        ' returns with no field changed by this method.
        If hook.HitElementType = eyeHitElementTypes_Face Then
            ' Faces supply their direction and circular edges their circle normal; either is then
            ' compared with the hit normal.
            dirX = HitElement.DirectionX
            dirY = HitElement.DirectionY
            dirZ = HitElement.DirectionZ
        ElseIf (hook.HitElement.GeometryType = eyeGeometryTypes_Circle) Or (hook.HitElement.GeometryType = eyeGeometryTypes_Arc) Or (hook.HitElement.GeometryType = eyeGeometryTypes_CircularEdge) Then
            dirX = HitElement.NormalX
            dirY = HitElement.NormalY
            dirZ = HitElement.NormalZ
        Else
            Exit Sub
        End If

        directionOfEdge = New ICAOCommon.ICVector4d()

        directionOfEdge.SetPosition(dirX, dirY, dirZ)
        directionOfEdge.Normalize()
        Angle = directionOfPartInModel.AngleBetween(directionOfEdge)

        If Angle <> 0.0 Then
            vecPartPos = directionOfEdge
        Else
            vecPartPos = directionOfPartInModel
        End If
        vecEdgePos = New ICAOCommon.ICVector4d()

        ' Below 91 the local +Z axis is mapped onto vecPartPos, otherwise -Z, so the part's
        ' orientation flips at that threshold.
        If Angle < 91 Then
            vecEdgePos.SetPosition(0.0, 0.0, 1.0)
        Else
            vecEdgePos.SetPosition(0.0, 0.0, -1.0)
        End If

        ptOrigin = New ICAOCommon.ICVector4d()
        ptOrigin.SetPosition(0.0, 0.0, 0.0)

        MtxPart = New ICAOCommon.ICMatrix4d()
        ' Maps ptOrigin and vecEdgePos onto vecPosition2 and vecPartPos; multiplying by mtxIC
        ' afterwards applies the parent transform to that placement.
        MtxPart.SetRotationFromPtAndVecToPtAndVec(ptOrigin, vecEdgePos, vecPosition2, vecPartPos)
        MtxPart.MultiplySelfByMatrix(mtxIC)

        ' The combined matrix yields the stored translation and the axis-and-angle values used for
        ' m_cVecRotation and m_dRotAngle.
        MtxPart.GetTranslation(ptXOut, ptYOut, ptZOut)
        MtxPart.GetAxisAndAngle(daxiX, daxiY, daxiZ, dangle)

        ' When the combined matrix equals the parent matrix, the translation read above is
        ' replaced by vecPosition2 transformed through mtxIC.
        If mtxIC.IsMatrixEqual(MtxPart) Then
            globaleKugelPosition = mtxIC.MultiplyByPoint(vecPosition2)
            globaleKugelPosition.GetPosition(ptXOut, ptYOut, ptZOut)
        End If

        m_cVecPosition.SetPosition(ptXOut, ptYOut, ptZOut)
        m_cVecRotation.SetPosition(daxiX, daxiY, daxiZ)
        m_dRotAngle = dangle
        ' For example, a MajorRadius of 4.0000003 gives 8.0000006, stored as 8.
        m_dEdgeDiameter = Math.Round(HitElement.MajorRadius * 2, 5)
        m_objPartOverDrop = HitElement.part(False)
        ' Must run after m_objPartOverDrop and m_dEdgeDiameter are set, because getEdgeType reads
        ' both.
        m_bIsOnSolidEdge = getEdgeType(vecPosition1, bOnFace)

    End Sub

    ''' <summary>
    ''' Asks the hit part's body for the entity nearest a probe point, then tests that entity's
    ''' surface type or distance; the result starts False and only the cases below set it True.
    ''' </summary>
    Private Function getEdgeType(ByVal cPntCenter As ICAOCommon.ICVector4d, ByVal bPlacedOnFace As Boolean) As Boolean

        Dim ptLoc As Object = Nothing
        Dim ptClose As interop.ICApiIronCAD.ZMathPoint
        Dim vectNormal As interop.ICApiIronCAD.ZMathVector = Nothing
        Dim ptOnEdge As interop.ICApiIronCAD.ZMathPoint = Nothing
        Dim dist As Double = 0.0
        Dim entype As interop.ICApiIronCAD.eZEntityType
        Dim id As Int64
        Dim body As interop.ICApiIronCAD.IZBody


        Dim vPntInWordCoord As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d()

        ' Any exception leaves the result False, since each True assignment is the last step of
        ' its branch.
        getEdgeType = False
        Try
            If Not bPlacedOnFace Then

                ' Edge drops shift the probe along X by 95 percent of the radius from the pick
                ' point; a diameter of 10 and centre X of 2 give probe X 6.75.
                Dim shape1 As interop.ICApiIronCAD.IZElement = Utils.XformShapeToIZElement(m_objPartOverDrop)

                Dim postedPart As interop.ICApiIronCAD.IZPart = shape1
                body = postedPart.GetBody(True)

                ptClose = CType(shape1.Application, interop.ICApiIronCAD.IZMathUtility).CreateMathPoint(ptLoc)
                vPntInWordCoord.X = cPntCenter.X + (m_dEdgeDiameter / 2) * 0.95
                vPntInWordCoord.Y = cPntCenter.Y
                vPntInWordCoord.Z = cPntCenter.Z


                ' Coordinates go from page units to system units for the body query, whose
                ' distance is treated as system units further down.
                ptClose.X = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, vPntInWordCoord.X, ICAOCommon.UnitUtils.ICUnit.icSystemUnit)
                ptClose.Y = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, vPntInWordCoord.Y, ICAOCommon.UnitUtils.ICUnit.icSystemUnit)
                ptClose.Z = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, vPntInWordCoord.Z, ICAOCommon.UnitUtils.ICUnit.icSystemUnit)

                body.FindClosestToPoint(ptClose, dist, ptOnEdge, entype, id, vectNormal)
                Debug.Print(ptOnEdge.X * 1000 & "   " & ptOnEdge.Y * 1000 & "   " & ptOnEdge.Z * 1000 & "   Dist: " & dist * 1000)
                If entype = interop.ICApiIronCAD.eZEntityType.Z_ENTITY_FACE Then
                    Dim tt As Object = body.GetFaceIds()
                    Dim fc As interop.ICApiIronCAD.IZBodyFace = body
                    ' The face interface's default indexer, read with the face id, is compared
                    ' with a surface type; a cylinder face sets True only when GetCylinderData
                    ' reports bPlaneOrCyl False.
                    If (fc(CInt(id)) = interop.ICApiIronCAD.eZSurfaceType.Z_SURFACE_CYLINDER) Then
                        Dim bPlaneOrCyl As Boolean
                        Dim ptCenterOfCyl As interop.ICApiIronCAD.ZMathPoint = Nothing
                        Dim vDirOfCyl As interop.ICApiIronCAD.ZMathVector = Nothing
                        Dim radius As Double

                        fc.GetCylinderData(CInt(id), bPlaneOrCyl, ptCenterOfCyl, vDirOfCyl, radius)

                        If Not bPlaneOrCyl Then getEdgeType = True
                    End If
                End If
            Else
                ' Face drops probe at the pick point itself, with no offset.
                Dim shape1 As interop.ICApiIronCAD.IZElement = Utils.XformShapeToIZElement(m_objPartOverDrop)

                Dim postedPart As interop.ICApiIronCAD.IZPart = shape1
                body = postedPart.GetBody(True)

                ptClose = CType(shape1.Application, interop.ICApiIronCAD.IZMathUtility).CreateMathPoint(ptLoc)
                vPntInWordCoord.X = cPntCenter.X
                vPntInWordCoord.Y = cPntCenter.Y
                vPntInWordCoord.Z = cPntCenter.Z


                ptClose.X = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, vPntInWordCoord.X, ICAOCommon.UnitUtils.ICUnit.icSystemUnit)
                ptClose.Y = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, vPntInWordCoord.Y, ICAOCommon.UnitUtils.ICUnit.icSystemUnit)
                ptClose.Z = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, vPntInWordCoord.Z, ICAOCommon.UnitUtils.ICUnit.icSystemUnit)
                body.FindClosestToPoint(ptClose, dist, ptOnEdge, entype, id, vectNormal)
                Debug.Print(ptOnEdge.X * 1000 & "   " & ptOnEdge.Y * 1000 & "   " & ptOnEdge.Z * 1000 & "   Dist: " & dist * 1000)
                ' dist is converted from system units (metres) to model units so it can be
                ' compared with m_dEdgeDiameter.
                dist = Utils.ConvertUnit(m_objPartOverDrop.page, dist, ICAOCommon.UnitUtils.ICUnit.icSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICModelUnits)
                dist = Math.Round(dist, 6)
                If entype = interop.ICApiIronCAD.eZEntityType.Z_ENTITY_FACE Then
                    Dim fc As interop.ICApiIronCAD.IZBodyFace = body
                    If (fc(CInt(id)) = interop.ICApiIronCAD.eZSurfaceType.Z_SURFACE_PLANE) Then
                        ' Plane faces count only when the distance rounds to 0 at three decimals:
                        ' 0.0004 gives 0 and returns True, 0.0006 gives 0.001 and does not.
                        If Math.Round(dist, 3) = 0 Then
                            getEdgeType = True

                        End If
                    Else
                        ' Other faces count when the probe lies within the radius, half of
                        ' m_dEdgeDiameter.
                        If dist < m_dEdgeDiameter / 2 Then
                            getEdgeType = True

                        End If
                    End If
                ElseIf entype = interop.ICApiIronCAD.eZEntityType.Z_ENTITY_EDGE Then
                    ' For a nearest edge, its adjacent faces are scanned and the first cylinder
                    ' face alone decides, by the same bPlaneOrCyl rule; with no cylinder face the
                    ' result stays False.
                    Dim longID As Object = Nothing
                    Dim fc As interop.ICApiIronCAD.IZBodyEdge = body
                    fc.GetEdgeFaceIds(CInt(id), longID)
                    If Not longID Is Nothing Then
                        Dim EdgeFace As interop.ICApiIronCAD.IZBodyFace = body
                        For i As Integer = 0 To longID.length - 1
                            If EdgeFace(longID(i)) = interop.ICApiIronCAD.eZSurfaceType.Z_SURFACE_CYLINDER Then
                                Dim bPlaneOrCyl As Boolean
                                Dim ptCenterOfCyl As interop.ICApiIronCAD.ZMathPoint = Nothing
                                Dim vDirOfCyl As interop.ICApiIronCAD.ZMathVector = Nothing
                                Dim radius As Double

                                EdgeFace.GetCylinderData(longID(i), bPlaneOrCyl, ptCenterOfCyl, vDirOfCyl, radius)

                                If Not bPlaneOrCyl Then getEdgeType = True

                                Exit For
                            End If
                        Next
                    End If
                ElseIf entype = interop.ICApiIronCAD.eZEntityType.Z_ENTITY_VERTEX Then
                    ' das ist ein knoten und keine kugel
                    If dist < m_dEdgeDiameter / 2 Then
                        ' A nearest vertex uses the same within-radius test as non-plane faces.
                        getEdgeType = True

                    End If

                End If
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Builds a matrix from a local translation plus axis and angle, then multiplies in parent
    ''' transforms; the ByRef arguments are overwritten with the resulting translation, axis and
    ''' angle, and the matrix is also returned.
    ''' </summary>
    Private Function TransformLocalPosToGlobal(ByVal objShape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef drangle As Double) As ICAOCommon.ICMatrix4d

        Dim oSceneUtils As New ICAOCommon.SceneUtils()

        Dim vect As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
        Dim mtxPartOffset As ICAOCommon.ICMatrix4d = New ICAOCommon.ICMatrix4d()

        vect.X = drx
        vect.Y = dry
        vect.Z = drz

        mtxPartOffset.SetRotationAboutArbitraryAxis(vect, drangle, True)
        mtxPartOffset.SetTranslation(dx, dy, dz, False)

        ' Get global transforms

        Dim iCShape As ICAOCommon.ICShape = New ICAOCommon.ICShape()
        Dim mtxTemp As ICAOCommon.ICMatrix4d
        iCShape.Shape = objShape
        Dim objTemp As Object = objShape
        ' Each pass with a non-zero SystemID steps to the parent first and applies that parent's
        ' SizeboxToParentTransform; the loop ends after applying the transform of a shape with
        ' SystemID 0, and if objShape itself has SystemID 0 only its own transform is applied.
        Do
            If Not (objTemp.SystemID = 0) Then
                objTemp = oSceneUtils.GetShapeParent(objTemp)
                iCShape.Shape = objTemp
            End If

            mtxTemp = iCShape.SizeboxToParentTransform

            mtxPartOffset.MultiplySelfByMatrix(mtxTemp)
        Loop While Not (objTemp.SystemID = 0)


        ' The ByRef outputs are read from the fully combined matrix, replacing the local values
        ' passed in.
        mtxPartOffset.GetTranslation(dx, dy, dz)
        mtxPartOffset.GetAxisAndAngle(drx, dry, drz, drangle)

        Return mtxPartOffset
    End Function


End Class
