Imports System.Runtime.InteropServices
Imports IronCADCOMInterop.EyeSelectedItemsTypes
Imports IronCADCOMInterop.EyeShapeTypes
Imports IronCADCOMInterop.EyeHitElementTypes
Imports IronCADCOMInterop.EyeGeometryTypes

''' <summary>
''' The drop entry of the bearings (after 010's Placement), also linked by 016 for its holder rings:
''' where a catalogue item is dropped (on a circular edge: its centre, axis and diameter; else the
''' hit point) and the parent it goes into; then opens dlgBearings (016: dlgHolderRings, by a project
''' import), which builds the new item there. Each part's class identity and drop with its licence
''' check are in its Placement.Part.vb.
''' </summary>
Public Class Placement

    ''' <summary>
    ''' The shape the new item is placed into. It starts as the page's shape, is replaced by the
    ''' first selected item when that item is a plain shape, and is replaced again by
    ''' GetFastenerParent's result when that call does not throw.
    ''' </summary>
    Private m_objShapeParent As Object
    ''' <summary>
    ''' Position, rotation axis and angle are set by PlaceAndShowDialog before the dialog is shown,
    ''' and the dialog reads them back through the read-only properties below.
    ''' </summary>
    Private m_cVecPosition As ICAOCommon.ICVector4d
    Private m_cVecRotation As ICAOCommon.ICVector4d
    Private m_dRotAngle As Double
    ''' <summary>
    ''' Zero when the drop was not on a circular edge; otherwise the edge's diameter rounded to five
    ''' decimals.
    ''' </summary>
    Private m_dEdgeDiameter As Double
    ''' <summary>
    ''' This must be set before GetMatrix4dFromArray runs, because that method converts units
    ''' against this page.
    ''' </summary>
    Private m_objPage As Object

    Public ReadOnly Property EdgeDiameter() As Double
        Get
            Return m_dEdgeDiameter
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

    ''' <summary>The drop after the licence check: the placement, then the dialog (shown, returned).</summary>
    Friend Function PlaceAndShowDialog(ByVal pDragDropHook As Object, ByVal bLicenseValid As Boolean) As dlgBearings
        ' Every drop creates new vectors, so values from an earlier drop are not carried over.
        m_cVecPosition = New ICAOCommon.ICVector4d()
        m_cVecRotation = New ICAOCommon.ICVector4d()
        m_objPage = pDragDropHook.Page
        m_objShapeParent = pDragDropHook.Page.shape

        If pDragDropHook.Page.SelectedItems(eyeSelectedItemsTypes_Shapes).Count > 0 Then
            If pDragDropHook.Page.SelectedItems(eyeSelectedItemsTypes_Shapes).Item(1).Type = eyeShapeTypes_Shape Then
                m_objShapeParent = pDragDropHook.Page.SelectedItems(eyeSelectedItemsTypes_Shapes).Item(1)
            End If
        End If

        ' GetFastenerParent fills this 16-element array. If the call throws, the parent keeps its
        ' earlier choice and the array keeps its default values.
        Dim mtx(15) As Double
        Try
            m_objShapeParent = pDragDropHook.GetFastenerParent(mtx)
        Catch
        End Try
        Dim mtxIC As ICAOCommon.ICMatrix4d = GetMatrix4dFromArray(mtx)

        Dim bOnEdge As Boolean = False
        ' Only a face or edge hit whose geometry is a circle, arc or circular edge counts as a
        ' drop on an edge.
        If (pDragDropHook.HitElementType = eyeHitElementTypes_Face) Or (pDragDropHook.HitElementType = eyeHitElementTypes_Edge) Then
            Dim eGeom As Integer = pDragDropHook.HitElement.GeometryType
            bOnEdge = (eGeom = eyeGeometryTypes_Circle) Or (eGeom = eyeGeometryTypes_Arc) Or (eGeom = eyeGeometryTypes_CircularEdge)
        End If

        If bOnEdge Then
            setPositionOnEdge(pDragDropHook, mtxIC)
        Else
            ' Dropped on nothing round: the hit point, no rotation, no diameter to match.
            m_cVecPosition.SetPosition(pDragDropHook.HitPointX(1), pDragDropHook.HitPointY(1), pDragDropHook.HitPointZ(1))
            m_cVecRotation.SetPosition(0.0, 0.0, 0.0)
            m_dRotAngle = 0.0
            m_dEdgeDiameter = 0.0
        End If

        Dim Dlg As New dlgBearings
        ' The dialog is shown non-modally, owned by the application's main window handle.
        Dim hWnd1 As New Win32HWNDWrapper(CInt(pDragDropHook.application.hwnd))
        Dlg.LicenseExpired = Not bLicenseValid
        Dlg.OnEdit = False
        ' The dialog gets this object itself, so it reads the placement through the properties
        ' above.
        Dlg.Placement = Me
        Dlg.Show(hWnd1)
        Return Dlg
    End Function

    ''' <summary>
    ''' The array is read row by row: element i·4+j goes to row i, column j, so mtx(13) becomes
    ''' dContents(3, 1). Elements 12 to 14 in row 3 are then overwritten with values converted from
    ''' the system unit to model units. Element 15 is kept as it is.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double) As ICAOCommon.ICMatrix4d
        Dim dContents(3, 3) As Double
        Dim cUnitUtils As New ICAOCommon.UnitUtils()
        Dim MatrixTemp As New ICAOCommon.ICMatrix4d()
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                dContents(i, j) = mtx(i * 4 + j)
            Next
        Next
        For j As Integer = 0 To 2
            dContents(3, j) = cUnitUtils.ConvertUnits(m_objPage, mtx(12 + j), ICAOCommon.UnitUtils.ICUnit.icSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICModelUnits)
        Next
        MatrixTemp.SetMatrix(dContents)
        Return MatrixTemp
    End Function

    ''' <summary>Centre, axis (rotation from +Z onto the edge's normal) and diameter of the hit circular edge.</summary>
    Private Sub setPositionOnEdge(ByVal hook As Object, ByVal mtxIC As ICAOCommon.ICMatrix4d)
        Dim HitElement As Object = hook.HitElement
        Dim ptX, ptY, ptZ, daxiX, daxiY, daxiZ, dangle As Double

        Dim vecCentre As New ICAOCommon.ICVector4d()
        vecCentre.SetPosition(HitElement.PointX, HitElement.PointY, HitElement.PointZ)

        Dim directionOfPartInModel As New ICAOCommon.ICVector4d()
        ' The normal is read at the deepest level of the shape path, indexed by the path's Count.
        directionOfPartInModel.SetPosition(hook.HitNormalX(hook.ShapePath.Count), hook.HitNormalY(hook.ShapePath.Count), hook.HitNormalZ(hook.ShapePath.Count))
        directionOfPartInModel.Normalize()

        Dim directionOfEdge As New ICAOCommon.ICVector4d()
        ' A face hit gives its axis through Direction, while an edge hit gives it through Normal.
        If hook.HitElementType = eyeHitElementTypes_Face Then
            directionOfEdge.SetPosition(HitElement.DirectionX, HitElement.DirectionY, HitElement.DirectionZ)
        Else
            directionOfEdge.SetPosition(HitElement.NormalX, HitElement.NormalY, HitElement.NormalZ)
        End If
        directionOfEdge.Normalize()

        Dim Angle As Double = directionOfPartInModel.AngleBetween(directionOfEdge)
        ' The two directions differ only when the angle is zero. The local Z axis is flipped to −Z
        ' when the angle reaches 91 or more.
        Dim vecPartPos As ICAOCommon.ICVector4d = If(Angle <> 0.0, directionOfEdge, directionOfPartInModel)
        Dim vecZ As New ICAOCommon.ICVector4d()
        vecZ.SetPosition(0.0, 0.0, If(Angle < 91, 1.0, -1.0))
        Dim ptOrigin As New ICAOCommon.ICVector4d()
        ptOrigin.SetPosition(0.0, 0.0, 0.0)

        Dim MtxPart As New ICAOCommon.ICMatrix4d()
        ' Maps the origin and Z axis onto the edge centre and chosen axis, then composes the
        ' result with the parent's matrix, so the translation and axis/angle read next are in the
        ' parent's frame.
        MtxPart.SetRotationFromPtAndVecToPtAndVec(ptOrigin, vecZ, vecCentre, vecPartPos)
        MtxPart.MultiplySelfByMatrix(mtxIC)
        MtxPart.GetTranslation(ptX, ptY, ptZ)
        MtxPart.GetAxisAndAngle(daxiX, daxiY, daxiZ, dangle)
        ' When composing left the parent matrix unchanged, the translation is taken instead by
        ' applying that matrix to the edge centre.
        If mtxIC.IsMatrixEqual(MtxPart) Then
            mtxIC.MultiplyByPoint(vecCentre).GetPosition(ptX, ptY, ptZ)
        End If

        m_cVecPosition.SetPosition(ptX, ptY, ptZ)
        m_cVecRotation.SetPosition(daxiX, daxiY, daxiZ)
        m_dRotAngle = dangle
        ' Example: MajorRadius 12.3456789 gives 24.6913578, which rounds to 24.69136.
        m_dEdgeDiameter = Math.Round(HitElement.MajorRadius * 2, 5)
    End Sub

End Class
