' Implements a COM-visible groove feature for the CAD host. It answers the host's projected-thread
' queries with fixed geometry, and it drives creating, editing and regenerating a groove. A drop
' enters through OnDragDropCreateGroove, which resolves the host application object, checks that
' no host dialogs are open and verifies a licence before OnDropLicensed reads the picked circular
' edge and opens the groove dialog on this instance. DblClick reopens the same dialog for an
' existing groove shape. Update re-reads the stored groove data and rebuilds the geometry when the
' cylinder's width has changed. The fields are shared state that the dialog reaches through the
' properties and that Update passes to the standard-table lookups.
Option Explicit On
Imports IPROMain
Imports ICAOCommon
Imports IPROGetICOpenDialogs
Imports interop
Imports System.Runtime.InteropServices

<Guid("3AB9A016-0B16-43c2-863C-B45E756743D7"), ClassInterface(ClassInterfaceType.None), ProgId("LanteVo.Grooves")>
Partial Public Class Grooves
    Inherits ICAOCommon.IC2DProjectedThreads

#Region "IC2DProjectedThreads Interface"

    ''' <summary>
    ''' Returns the same text that ProjectionFlags tests, so a non-empty callout here goes together
    ''' with the zero-length-callout flag.
    ''' </summary>
    Public Overrides ReadOnly Property IC2DProjectedThreads_Callout() As String
        Get
            Return m_strCallout
        End Get
    End Property

    Public Overrides Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean

        ' The values are fixed at 40.0 outer and 38.0 inner, each converted by
        ' GetValueInSystemUnits, and do not depend on m_D or the groove dimensions.
        OuterDiameter = GetValueInSystemUnits(40.0)
        InnerDiameter = GetValueInSystemUnits(38.0)

        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean

        ' Reports failure and leaves every ByRef output as passed, so the host gets no hole data
        ' for a groove.
        Return False

    End Function

    Public Overrides Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean

        ' A groove is always reported as not a hole, and the call always succeeds.
        IsHole = False
        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean

        ' Only the length goes through unit conversion; the offset is a plain zero, which is the
        ' same in any unit.
        Length = GetValueInSystemUnits(0.0)
        OffsetDistance = 0.0

        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean

        ' Each step runs only while the previous one returned True, so a False would stop the
        ' chain and leave later outputs untouched. In this class every step returns True, so the
        ' combined result is True. Initialize runs first so the shape's groove data is loaded
        ' before the other queries.
        Dim bRes As Boolean = True
        If (bRes = True) Then bRes = IC2DProjectedThreads_Initialize(Shape)
        If (bRes = True) Then bRes = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If (bRes = True) Then bRes = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If (bRes = True) Then bRes = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If (bRes = True) Then bRes = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If (bRes = True) Then bRes = IC2DProjectedThreads_GetIsHole(IsHole)
        If (bRes = True) Then bRes = IC2DProjectedThreads_GetTaperProjection(TaperProjection)
        Return bRes

    End Function

    Public Overrides Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean

        ' No taper: the thread is reported as straight.
        Angle = 0.0
        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean

        ' Taper projection is always off.
        TaperProjection = False
        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean

        ' The unit +Z vector is the same local axis that OnDropLicensed aligns with the picked
        ' edge's axis.
        VecX = 0.0
        VecY = 0.0
        VecZ = 1.0

        Return True

    End Function

    Public Overrides ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        Get
            ' No hole-information flags are set, which matches GetHoleInformation returning False.
            Return 0
        End Get
    End Property

    Public Overrides Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean

        Dim bRes As Boolean = True
        ' Any outcome of GetGrooveData is ignored, so Initialize always returns True.
        GetGrooveData(Shape)
        Return bRes

    End Function

    Public Overrides ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        Get
            ' With an empty callout the Get ends without a Return and VB yields the Integer
            ' default 0. Because VB string comparison treats Nothing like "", an unset callout
            ' also gives 0.
            If (m_strCallout <> "") Then Return ICAOCommon.enuProjectedThreadFlags.zeroLengthCallout
        End Get
    End Property

#End Region
    ''' <summary>
    ''' The part the groove is cut into: taken from the hit element on a drop, and from the parent
    ''' of the groove's tree shape in DblClick and Update.
    ''' </summary>
    Dim m_objTShapeToDrill As Object
    Dim m_objPage As Object
    ''' <summary>
    ''' The circular edge picked on a drop; its MajorRadius supplies m_D.
    ''' </summary>
    Dim m_cSelEdge As Object
    Dim m_lStandardID As Integer
    ''' <summary>
    ''' In Update, 1 places a counterpart groove at the cylinder's top (Z plus height) and any other
    ''' value places it at the base Z; the value is also passed to every Create call.
    ''' </summary>
    Dim m_iDirection As Integer
    ''' <summary>
    ''' Selects the form that Update rebuilds: 1 E, 2 F, 3 G, 4 H, 5 AB. Any other value rebuilds
    ''' nothing.
    ''' </summary>
    Dim m_iGrooveType As Integer
    Dim m_strGrooveLabel As String
    Dim m_strCallout As String
    Dim m_strStandard As String
    ''' <summary>
    ''' Diameter: twice the edge radius on a drop, and replaced by the size-box width in Update.
    ''' </summary>
    Dim m_D As Double
    ''' <summary>
    ''' The dimensions are filled by the standard lookup for the form. E sets r, t and b; F, G and H
    ''' also set c and t1; AB sets r, t, b, c and m_Pitch; a counterpart sets only m_a.
    ''' </summary>
    Dim m_r As Double
    Dim m_t As Double
    Dim m_b As Double
    Dim m_c As Double
    Dim m_t1 As Double
    Dim m_a As Double
    Dim m_Pitch As Double
    Dim m_bOnEdit As Boolean
    Dim m_bInner As Boolean
    ''' <summary>
    ''' Switches Update to the chamfer path. Nothing shown here assigns it.
    ''' </summary>
    Dim m_bOnCounterPart As Boolean
    Dim m_objGrooveShape As Object
    Dim m_objSMShape As Object
    ''' <summary>
    ''' Compared with the SystemID of each child's InstanceShape to find the cylinder in Update.
    ''' </summary>
    Dim m_lIDAssCylinder As Object
    ''' <summary>
    ''' The axis and angle from the drop's alignment matrix are kept in m_drX through m_drAngle.
    ''' </summary>
    Dim m_drX As Double
    Dim m_drY As Double
    Dim m_drZ As Double
    Dim m_drAngle As Double
    ''' <summary>
    ''' Resolved at the start of both the drop and DblClick; it stays Nothing until one of them
    ''' runs.
    ''' </summary>
    Dim m_cIZApp As ICApiIronCAD.IZBaseApp

    ''' <summary>
    ''' Holds the same GUID as the class's Guid attribute, in braced form.
    ''' </summary>
    Const CLASS_ID As String = "{3AB9A016-0B16-43c2-863C-B45E756743D7}"

    Public ReadOnly Property IZBaseApp() As Object

        Get
            Return m_cIZApp
        End Get

    End Property

    Public ReadOnly Property Precision() As Integer

        Get
            ' Reads the page's application, so m_objPage must already be set by a drop or
            ' DblClick; Update does not set it.
            Return CInt(m_objPage.application.dialogprecision)
        End Get

    End Property

    Public ReadOnly Property Page() As Object

        Get
            Return m_objPage

        End Get

    End Property

    Public Property GrooveLabel() As String

        Get
            Return m_strGrooveLabel
        End Get

        Set(ByVal Value As String)

            m_strGrooveLabel = Value

        End Set

    End Property

    Public Property StandardName() As String

        Get
            Return m_strStandard
        End Get

        Set(ByVal Value As String)

            m_strStandard = Value

        End Set

    End Property

    ''' <summary>
    ''' The key that Update passes to getNormaInfo to find the standard's table data.
    ''' </summary>
    Public Property StandardID() As Integer

        Get
            Return m_lStandardID
        End Get

        Set(ByVal Value As Integer)

            m_lStandardID = Value

        End Set

    End Property

    Public Property GrooveType() As Short

        Get
            Return CShort(m_iGrooveType)
        End Get

        Set(ByVal Value As Short)

            m_iGrooveType = Value

        End Set

    End Property

    Public Property OnEdit() As Boolean

        Get
            Return m_bOnEdit
        End Get

        Set(ByVal Value As Boolean)

            m_bOnEdit = Value

        End Set

    End Property

    Public ReadOnly Property OnCounterPart() As Boolean

        Get
            Return m_bOnCounterPart
        End Get

    End Property

    ''' <summary>
    ''' Passed to the form AB lookup, which uses it alongside the diameter.
    ''' </summary>
    Public ReadOnly Property InnerGroove() As Boolean

        Get
            Return m_bInner
        End Get

    End Property

    Public ReadOnly Property d() As Double

        Get
            Return m_D
        End Get

    End Property

    Public Property Pitch() As Double

        Get
            Return m_Pitch
        End Get

        Set(ByVal Value As Double)

            m_Pitch = Value

        End Set

    End Property

    Public Property r() As Double

        Get
            Return m_r
        End Get

        Set(ByVal value As Double)

            m_r = value

        End Set

    End Property

    Public Property t() As Double

        Get
            Return m_t
        End Get

        Set(ByVal value As Double)

            m_t = value

        End Set

    End Property

    Public Property t1() As Double

        Get
            Return m_t1
        End Get

        Set(ByVal value As Double)

            m_t1 = value

        End Set

    End Property

    Public Property b() As Double

        Get
            Return m_b
        End Get

        Set(ByVal value As Double)

            m_b = value

        End Set

    End Property

    Public Property c() As Double

        Get
            Return m_c
        End Get

        Set(ByVal value As Double)

            m_c = value

        End Set

    End Property

    Public Property a() As Double

        Get
            Return m_a
        End Get


        Set(ByVal value As Double)

            m_a = value

        End Set

    End Property

    Public Sub OnDragDropCreateGroove(ByVal pDragDropHook As Object)

        Dim cICLic As New IPROLic
        Dim lResult As Long
        Dim lResultEx As Long
        Dim bRun As Boolean
        Dim objApp As Object
        Dim idProcess As Integer
        Dim objICDial As GetICOpenWindows

        ' Stays False unless a licence check succeeds; the drop ends at the gate below if it is
        ' still False.
        bRun = False
        objApp = pDragDropHook.application
        m_cIZApp = Nothing

        Try
            ' Tries the first host property and then the fallback; exceptions are swallowed so
            ' that a host lacking one property can still supply the other.
            m_cIZApp = objApp.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If m_cIZApp Is Nothing Then m_cIZApp = objApp.ZInovateApp
        Catch ex As Exception
        End Try

        idProcess = CInt(m_cIZApp.GetProcessID())

        objICDial = New GetICOpenWindows

        ' The drop is abandoned silently while the host process still has dialogs open.
        If objICDial.AreAllDialogsClosed(idProcess) = False Then Exit Sub
        ' The add-in build verifies against the host application, and both the OK and the trial
        ' results allow the run; any other result leaves bRun False.
        If (cICLic.IsIronCADAddinVersion = True) Then
            cICLic.SilentMode = False

            Select Case cICLic.VerifyIronCADAddInLicense(m_cIZApp)

                Case IPROLic.LicenseAddinType.LicenseAddinOK
                    bRun = True

                Case IPROLic.LicenseAddinType.LicenseAddinTrialMode
                    bRun = True

            End Select
        Else
            cICLic.SilentMode = False
            ' The file licence is read from the application folder and is accepted only when
            ' lResult minus lResultEx equals the expected constant.
            lResult = cICLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lResultEx)

            If lResult - lResultEx <> 15061985 Then Exit Sub
            bRun = True
        End If

        cICLic = Nothing

        If bRun = False Then Exit Sub

        OnDropLicensed(pDragDropHook)

    End Sub

    ''' <summary>The drop's work once the licence check has passed (m_cIZApp is set).</summary>
    Friend Sub OnDropLicensed(ByVal pDragDropHook As Object)

        Dim objApp As Object
        Dim objSceneDoc As ICApiIronCAD.IZSceneDoc
        Dim objDocProperty As ICApiIronCAD.IZSceneDocProperty

        objSceneDoc = m_cIZApp.ActiveDoc
        objDocProperty = objSceneDoc

        ' The scene must use millimetres; otherwise the user gets a message and nothing else is
        ' touched.
        If objDocProperty.LengthUnit <> ICApiIronCAD.enuZLengthUnits.zMilliMetre Then

            MessageBox.Show(My.Resources.MSG_SCENENOTINMM, "LanteVo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End If

        m_objPage = pDragDropHook.Page

        Dim bFound As Boolean

        bFound = False

        ' An empty shape path means nothing was hit, which falls through to the bad-selection
        ' dialog.
        If (pDragDropHook.ShapePath.Count > 0) Then

            'get highlighted cylinder
            m_objTShapeToDrill = pDragDropHook.HitElement.part(True)

            'get highlighted edge
            If pDragDropHook.HitElementType = IronCADCOMInterop.EyeHitElementTypes.eHitEdge Then

                ' Only a circular edge proceeds. Any other hit also ends at the bad-selection
                ' dialog.
                If pDragDropHook.HitElement.GeometryType = IronCADCOMInterop.EyeGeometryTypes.eCircularEdge Then

                    m_cSelEdge = pDragDropHook.HitElement
                    ' Diameter is twice the radius; for example, a radius of 20 gives m_D 40.
                    m_D = m_cSelEdge.MajorRadius * 2
                    bFound = True

                    Dim ICVector1 As New ICVector4d 'direzione cilindro
                    Dim ICVector2 As New ICVector4d 'direzione XY Plane
                    Dim ICVector3 As New ICVector4d 'direzione asse cerchio
                    Dim ICVector4 As New ICVector4d 'posizione centro cerchio
                    Dim ICMat As New ICMatrix4d

                    'set vector
                    ICVector1.SetPosition(0.0, 0.0, 1.0)
                    ICVector2.SetPosition(0.0, 0.0, 0.0)
                    ICVector4.SetPosition(m_cSelEdge.Pointx, m_cSelEdge.PointY, m_cSelEdge.Pointz)
                    ICVector3.SetPosition(m_cSelEdge.DirectionX, m_cSelEdge.DirectionY, m_cSelEdge.DirectionZ)

                    ' The origin and +Z are paired with the edge's centre and axis. Only the
                    ' axis-angle decomposition of the resulting matrix is kept, in the m_dr
                    ' fields.
                    ICMat.SetRotationFromPtAndVecToPtAndVec(ICVector2, ICVector1, ICVector4, ICVector3) 'direzione cilindro allineata con quella del cerchio
                    ICMat.GetAxisAndAngle(m_drX, m_drY, m_drZ, m_drAngle) 'handle rotation

                    ' These run after the edge, diameter and orientation are stored and before the
                    ' dialog receives this instance.
                    verifyIntersectEdge()
                    getDirection()

                    Dim dlgGrv As New dlgGroove
                    Dim hWndSrc As Win32HWNDWrapper
                    Dim h As Integer

                    objApp = pDragDropHook.application
                    h = objApp.hwnd
                    ' The host window is passed as the owner. Show returns without waiting, unlike
                    ' the ShowDialog used below.
                    hWndSrc = New Win32HWNDWrapper(h)
                    dlgGrv.Groove = Me
                    dlgGrv.Show(hWndSrc)

                End If

            End If

        End If

        ' The bad-selection dialog is modal and is the only feedback for a miss.
        If Not bFound Then

            Dim dlgBadSel As New dlgBadSelection

            dlgBadSel.ShowDialog()

        End If

    End Sub

    Public Sub DblClick(ByVal objShape As Object, ByVal x As Long, ByVal Y As Long)

        Dim objApp As Object
        Dim objTreeShape As Object
        Dim idProcess As Integer
        Dim objICDial As GetICOpenWindows

        ' Same host resolution and dialog gate as the drop path, but there is no licence check
        ' before editing.
        objApp = objShape.application
        m_cIZApp = Nothing

        Try
            m_cIZApp = objApp.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If m_cIZApp Is Nothing Then m_cIZApp = objApp.ZInovateApp
        Catch ex As Exception
        End Try

        idProcess = CInt(m_cIZApp.GetProcessID())

        objICDial = New GetICOpenWindows

        If objICDial.AreAllDialogsClosed(idProcess) = False Then Exit Sub

        ' Edit mode is set before the dialog gets this instance.
        m_bOnEdit = True
        m_objGrooveShape = objShape
        m_objPage = objShape.Page
        ' Maps the clicked shape to its tree shape among the page's children. If none is found, no
        ' dialog opens.
        objTreeShape = XFormShapeToTreeShape(m_objGrooveShape.Page.Shape.ChildShapes, m_objGrooveShape)

        If objTreeShape IsNot Nothing Then

            m_objTShapeToDrill = objTreeShape.Parent
            GetGrooveData(m_objGrooveShape)

            Dim dlgGrv As New dlgGroove
            Dim hWndSrc As Win32HWNDWrapper
            Dim h As Integer

            h = objApp.hwnd
            hWndSrc = New Win32HWNDWrapper(h)
            dlgGrv.Groove = Me
            dlgGrv.Show(hWndSrc)

        End If

    End Sub

    Public Sub Update(ByVal objShape As Object)

        Dim dWidth As Double
        Dim dHeight As Double
        Dim i As Integer
        Dim objTreeShape As Object

        m_objGrooveShape = objShape
        ' Uses the same tree lookup as DblClick. If the shape is not found, Update does nothing.
        objTreeShape = XFormShapeToTreeShape(m_objGrooveShape.Page.Shape.ChildShapes, m_objGrooveShape)

        If objTreeShape IsNot Nothing Then

            'get component shape
            m_objTShapeToDrill = objTreeShape.Parent
            'get groove data
            GetGrooveData(m_objGrooveShape)

            ' Scans the 1-based COM child collection for the cylinder whose SystemID matches
            ' m_lIDAssCylinder.
            For i = 1 To m_objTShapeToDrill.ChildShapes.Count

                If m_objTShapeToDrill.ChildShapes.Item(i).InstanceShape.SystemID = m_lIDAssCylinder Then

                    ' The box width is treated as the cylinder diameter and the height as its
                    ' length.
                    dWidth = GetSizeBoxWidth(m_objTShapeToDrill.ChildShapes.Item(i).InstanceShape)
                    dHeight = GetSizeBoxHeight(m_objTShapeToDrill.ChildShapes.Item(i).InstanceShape)

                    Dim dX As Double
                    Dim dY As Double
                    Dim dZ As Double

                    'get com shape
                    GetShapePosition(m_objTShapeToDrill.ChildShapes.Item(i).InstanceShape, dX, dY, dZ)

                    ' A counterpart groove follows the cylinder. For example, with the cylinder at
                    ' Z 10 and height 50, direction 1 moves the groove to Z 60, and any other
                    ' direction moves it to Z 10.
                    If m_bOnCounterPart Then

                        If m_iDirection = 1 Then
                            SetShapePosition(m_objGrooveShape, dX, dY, dHeight + dZ)
                        Else
                            SetShapePosition(m_objGrooveShape, dX, dY, 0.0 + dZ)
                        End If

                    End If

                    ' Rebuilds only when the width differs from the stored diameter by more than
                    ' 0.01. For example, m_D 40 with width 40.005 keeps the shape, while width 42
                    ' sets m_D to 42. m_D is updated before the lookup, so it changes even if the
                    ' lookup then fails.
                    If Math.Abs(m_D - dWidth) > 0.01 Then

                        Dim NI As NormativeData

                        m_D = dWidth

                        If m_bOnCounterPart Then

                            ' Counterpart path: the new m_a comes from the standard's table. The
                            ' anchor is reset to the origin, the chamfer is recreated and the data
                            ' is stored, but only when the standard is found and the lookup
                            ' returns True.
                            NI = getNormaInfo(m_lStandardID)
                            If Not NI Is Nothing Then
                                If GetParameterA(NI.FileData, m_D, m_a) = True Then
                                    SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)
                                    CreateChamfer(m_objGrooveShape, m_D, m_iDirection)
                                    SetGrooveData(m_objGrooveShape)
                                End If
                            End If

                        Else

                            ' Each form looks up its dimensions for the new diameter and recreates
                            ' only on success. Forms F, G and H share the F table lookup, and AB
                            ' also uses the inner flag and returns the pitch.
                            Select Case m_iGrooveType

                                Case 1 'forma E

                                    NI = getNormaInfo(m_lStandardID)
                                    If Not NI Is Nothing Then
                                        If GetParametersOfFormE(NI.FileData, m_D, m_r, m_t, m_b) = True Then
                                            SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)
                                            CreateFormaE(objShape, m_D, m_iDirection)
                                            SetGrooveData(m_objGrooveShape)
                                        End If
                                    End If

                                Case 2 'forma F

                                    NI = getNormaInfo(m_lStandardID)
                                    If Not NI Is Nothing Then
                                        If GetParametersOfFormF(NI.FileData, m_D, m_r, m_t, m_b, m_c, m_t1) = True Then
                                            SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)
                                            CreateFormaF(objShape, m_D, m_iDirection)
                                            SetGrooveData(m_objGrooveShape)

                                        End If
                                    End If

                                Case 3 'forma G

                                    NI = getNormaInfo(m_lStandardID)
                                    If Not NI Is Nothing Then
                                        If GetParametersOfFormF(NI.FileData, m_D, m_r, m_t, m_b, m_c, m_t1) = True Then
                                            SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)
                                            CreateFormaG(objShape, m_D, m_iDirection)
                                            SetGrooveData(m_objGrooveShape)

                                        End If
                                    End If

                                Case 4 'forma H

                                    NI = getNormaInfo(m_lStandardID)
                                    If Not NI Is Nothing Then
                                        If GetParametersOfFormF(NI.FileData, m_D, m_r, m_t, m_b, m_c, m_t1) = True Then
                                            SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)
                                            CreateFormaH(objShape, m_D, m_iDirection)
                                            SetGrooveData(m_objGrooveShape)

                                        End If
                                    End If

                                Case 5 'forma AB

                                    NI = getNormaInfo(m_lStandardID)
                                    If Not NI Is Nothing Then
                                        If GetParametersOfFormAB(NI.FileData, m_bInner, m_D, m_r, m_t, m_b, m_c, m_Pitch) = True Then
                                            SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)
                                            CreateFormaAB(objShape, m_D, m_iDirection)
                                            SetGrooveData(m_objGrooveShape)

                                        End If
                                    End If

                            End Select

                        End If

                    End If

                    ' Only the first matching cylinder is handled.
                    Exit For

                End If

            Next

        End If

    End Sub

End Class
