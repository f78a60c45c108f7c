' Handles drag-and-drop from the host's frame: it works out where and how a fastener sits relative
' to the drop target, and it can also drill holes for the fasteners that are dropped or selected.
' Each public OnDragDrop entry point first resolves m_cIZBaseApp and checks the licence. The
' fastener and composition entry points also check that the host process has no open dialogs. Each
' entry point then passes the hook to a Friend worker. The placement workers fill the position,
' rotation axis, angle and diameter fields through setPositionOnEdge, setPositionOnFace,
' setPositionGaldetecOnEdge or convertPointToParent. They then show a modeless dialog owned by the
' host window, and the dialog reads those fields back through its Placement property. The hole
' worker gathers drilling fasteners and has Bolt or Screw rebuild their holes. GetHoleCordinates
' relies on the edge, part and real diameter that the last edge drop left in the fields.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Interop.ICApiIronCAD
Imports IronCADCOMInterop
Imports System.IO
''' <summary>
''' The fixed GUID and ProgId are the COM identity the host uses to create this object by name, so
''' changing either breaks existing registrations; ClassInterfaceType.None stops .NET from
''' generating a class interface from the public members.
''' </summary>
<Guid("32DEF6D2-00BA-11D5-85CD-00E08110F9CF")> _
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("Fasteners.Placement")> _
Public Class Placement
    ''' <summary>
    ''' Shape whose coordinate system the stored position and rotation are expressed in. Each drop
    ''' worker starts it at the page's root shape, replaces it with the first selected shape when
    ''' that is a group, and then with whatever GetFastenerParent returns; if that call throws, the
    ''' previous choice is kept.
    ''' </summary>
    Private m_objShapeParent As Object
    ''' <summary>
    ''' Set only inside setPositionOnEdge: to the hit part on an edge hit, and again when a
    ''' fastener's finished size, a boss thread or a nearest hole supplies the diameter. Every drop
    ''' worker except CreateHolesOnDrop clears it first, so a face drop on flat geometry leaves it
    ''' Nothing.
    ''' </summary>
    Private m_objPartOverDrop As Object
    ''' <summary>
    ''' A new vector is assigned to this field and to m_cVecRotation at the start of every placement
    ''' worker, so a dialog from an earlier drop keeps the object it was handed while later drops
    ''' fill fresh ones.
    ''' </summary>
    Private m_cVecPosition As ICAOCommon.ICVector4d
    Private m_cVecRotation As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Angle of rotation about m_cVecRotation, taken from GetAxisAndAngle or
    ''' ICTransform.GetRotation; it is 0 on drops that hit no edge or face. AngleRotation lets the
    ''' dialog overwrite it without touching the axis.
    ''' </summary>
    Private m_dRotAngle As Double
    ''' <summary>
    ''' Diameter handed to the dialogs. setPositionOnEdge starts it at twice the hit's major radius
    ''' and may then replace it, in order, with a fastener's finished size, a boss thread's size box
    ''' width or the nearest hole's nominal size, so the last source that applies wins. Drops
    ''' without an edge or face hit set it to 0.
    ''' </summary>
    Private m_dEdgeDiameter As Double
    ''' <summary>
    ''' The purely geometric diameter from the hit's major radius, kept apart from the overrides
    ''' applied to m_dEdgeDiameter; GetHoleCordinates matches other circular edges against this
    ''' value.
    ''' </summary>
    Private m_dRealEdgeDiameter As Double
    ''' <summary>
    ''' Value of the nearest hole feature's number variable 9, written only during
    ''' setPositionOnEdge's history scan; every other drop leaves the previous value in place.
    ''' </summary>
    Private m_dLungOfHole As Double
    ''' <summary>
    ''' Read from number variable 2 of the hit part's first variable component; it stays unchanged
    ''' when the hit part is not one of the recognised fastener types.
    ''' </summary>
    Private m_lSelectedCompID As Long
    Private m_objPage As Object
    Private m_objBoltShapeParent As Object
    ''' <summary>
    ''' Plate thickness in millimetres, set only by setPositionGaldetecOnEdge, either from the other
    ''' face's extent across the main face or from a ray test across a bend.
    ''' </summary>
    Private m_dblSpessore As Double
    Private m_lSelectedEdge As Long
    Private m_objActivePage As Object
    Private m_cIZSelectedElement As IZElement
    Private m_cVecPickedPoint As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Written only by ShowGaldetecDialog: cleared on every edge or face hit and set after a
    ''' straight-line edge; a drop with no edge or face hit leaves the earlier value.
    ''' </summary>
    Private m_bPlacementOnEdge As Boolean
    Private m_cMatrix4d As ICAOCommon.ICMatrix4d
    ''' <summary>
    ''' Persistent ID of the last edge hit seen by setPositionOnEdge; nothing resets it between
    ''' drops, and GetHoleCordinates returns Nothing while it is 0 or less.
    ''' </summary>
    Private m_iSelectedEdge As Integer
    ''' <summary>
    ''' Resolved by each public drop entry point before licensing, because the add-in licence query,
    ''' the process ID lookup and the progress dialog's owner window all go through it.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp
    Private m_iCountElement As Integer '<--tmp for benchmark purposes

#Region "Public properties"
    ''' <summary>
    ''' Returns the base application
    ''' </summary>
    Public ReadOnly Property IZBaseApp() As Object
        Get
            Return m_cIZBaseApp
        End Get
    End Property

    ''' <summary>
    ''' True only after a straight-edge drop in OnDragDropCreateGALDETECComposition.
    ''' </summary>
    Public ReadOnly Property PlacementOnEdge() As Boolean
        Get
            Return m_bPlacementOnEdge
        End Get
    End Property

    ''' <summary>
    ''' Returns the thickness of the drop face
    ''' </summary>
    Public ReadOnly Property Thickness() As Double
        Get
            Return m_dblSpessore
        End Get
    End Property

    ''' <summary>
    ''' Returns m_dLungOfHole as last written by an edge drop near a hole feature, in whatever unit
    ''' that hole's variable 9 holds.
    ''' </summary>
    Public ReadOnly Property HoleLength() As Double
        Get
            Return m_dLungOfHole
        End Get
    End Property

    ''' <summary>
    ''' Returns the Edge Diameter when dropped an Iso Fastener on an edge (bolt circular edge)
    ''' </summary>
    Public ReadOnly Property EdgeDiameter() As Double
        Get
            Return m_dEdgeDiameter
        End Get
    End Property

    ''' <summary>
    ''' Returns the part selected for the dropping
    ''' </summary>
    Public ReadOnly Property PartOverDrop() As Object
        Get
            Return m_objPartOverDrop
        End Get
    End Property

    ''' <summary>
    ''' Returns the Unique ID of the fastener to be dropped
    ''' </summary>
    Public ReadOnly Property CompUniqueID() As Long
        Get
            Return m_lSelectedCompID
        End Get
    End Property

    ''' <summary>
    ''' Returns the parent of the IShape object
    ''' </summary>
    Public ReadOnly Property Parent() As Object
        Get
            Return m_objShapeParent
        End Get
    End Property

    ''' <summary>
    ''' Instance shape of the assembly fastener that owns the hit part; only PlaceAndShowDialog
    ''' fills it, and it otherwise keeps the value of an earlier drop.
    ''' </summary>
    Public ReadOnly Property BoltParent() As Object
        Get
            Return m_objBoltShapeParent
        End Get
    End Property

    ''' <summary>
    ''' Page of the most recent drop; it is also the unit context for the conversions in
    ''' GetHoleCordinates and setPositionOnEdge.
    ''' </summary>
    Public ReadOnly Property Page() As Object
        Get
            Return m_objPage
        End Get
    End Property

    ''' <summary>
    ''' Returns the Position Vector relative to the Parent of the selected Fastener
    ''' </summary>
    Public ReadOnly Property VecPosition() As ICAOCommon.ICVector4d
        Get
            Return m_cVecPosition
        End Get
    End Property

    ''' <summary>
    ''' Returns the Rotation Vector relative to the Parent of the selected Fastener
    ''' </summary>
    Public ReadOnly Property VecRotation() As ICAOCommon.ICVector4d
        Get
            Return m_cVecRotation
        End Get
    End Property

    ''' <summary>
    ''' Returns or Set the Angle of the Rotation of the selected fastener
    ''' </summary>
    Public Property AngleRotation() As Double
        Get
            Return m_dRotAngle
        End Get
        Set(ByVal Value As Double)
            ' Only the angle changes; the axis in m_cVecRotation and the position stay as the drop
            ' set them.
            m_dRotAngle = Value
        End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Create a new IPRO Fastener component thru the drag and drop operation
    ''' </summary>
    ''' <param name="pDragDropHook"></param>
    Public Sub OnDragDropCreateFasteners(ByVal pDragDropHook As Object)
        ' Resolves the host application and refuses to run while the host process has dialogs
        ' open. It then decides whether the licence allows fasteners and always continues to
        ' PlaceAndShowDialog, which opens the dialog in expired mode when the check failed. The
        ' outer Try reports any exception in a message box, including exceptions raised while
        ' placing.
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lCode As Long = 0
        Dim lResult As Long = 0
        Dim bModeEnabledFasteners As Boolean = False
        Try
            Dim obApp As Object
            ' pDragDropHook is late bound, so every member used on it is resolved at run time, and
            ' a missing member raises an exception rather than a compile error.
            obApp = pDragDropHook.application
            m_cIZBaseApp = Nothing
            ' Both application properties are tried in turn and their exceptions are swallowed. If
            ' neither yields an object, m_cIZBaseApp stays Nothing and the GetProcessID call below
            ' throws into the outer handler.
            Try
                m_cIZBaseApp = obApp.ZIronCADApp
            Catch ex As Exception

            End Try
            Try
                If m_cIZBaseApp Is Nothing Then
                    m_cIZBaseApp = obApp.ZInovateApp
                End If
            Catch ex As Exception
            End Try
            Dim iProcessID As Integer = m_cIZBaseApp.GetProcessID
            Dim cGetICOw As New IPROGetICOpenDialogs.GetICOpenWindows
            Dim bAllClosed As Boolean
            ' When any of the host process's dialogs is still open, the drop is ignored without a
            ' message.
            bAllClosed = cGetICOw.AreAllDialogsClosed(iProcessID)
            If bAllClosed = False Then Exit Sub
            ' Add-in builds ask the host for the licence tier and enable fasteners for the elite
            ' and professional tiers only; every other tier leaves the flag False. Other builds
            ' check the licence file in the application folder, which passes only when the
            ' returned code minus the result equals the fixed constant.
            If cIPROLic.IsIronCADAddinVersion Then
                cIPROLic.SilentMode = False
                Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
                    Case IPROMain.IPROLic.LicenseAddinType.LAT_ELITE_VERSION
                        bModeEnabledFasteners = True
                    Case IPROMain.IPROLic.LicenseAddinType.LAT_PROFESSIONAL_VERSION
                        bModeEnabledFasteners = True
                End Select
            Else
                ' Silent mode is turned on only here; the other entry points run the file check
                ' with it off.
                cIPROLic.SilentMode = True
                lCode = cIPROLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lResult)
                If lCode - lResult <> 15061985 Then
                    bModeEnabledFasteners = False
                Else
                    bModeEnabledFasteners = True
                End If
            End If
            cIPROLic = Nothing
            ' The licence outcome is passed on rather than ending the drop, so the dialog still
            ' opens.
            PlaceAndShowDialog(pDragDropHook, bModeEnabledFasteners)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "<IPROFasteners>")
        End Try
    End Sub

    ''' <summary>
    ''' The drop's work after the licence check: the position, rotation and edge diameter from the
    ''' hit, then dlgFasteners opened on them (LicenseExpired when the check failed).
    ''' </summary>
    Friend Function PlaceAndShowDialog(ByVal pDragDropHook As Object, ByVal bModeEnabledFasteners As Boolean) As dlgFasteners
        ' Fills the placement fields from the hook's hit and returns the dialog it showed. Show is
        ' modeless, so the dialog is still open when the function returns and keeps reading the
        ' fields through Placement.
        Dim obApp As Object
            m_cVecPosition = New ICAOCommon.ICVector4d
            m_cVecRotation = New ICAOCommon.ICVector4d
            'Get the active Part under the mouse
            m_objPartOverDrop = Nothing
            ' The page's root shape is the default parent, used when nothing is selected and
            ' GetFastenerParent fails.
            m_objPage = pDragDropHook.Page
            m_objShapeParent = pDragDropHook.Page.shape

            'Get the Transformation matrix
            If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
                If (pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1).Type = EyeShapeTypes.triGroupShape) Then
                    m_objShapeParent = pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)
                End If
            End If

            ' Sixteen doubles (bounds 0 to 15) that GetFastenerParent fills with the parent's 4x4
            ' transform. Its exception is swallowed, so the parent chosen above remains.
            Dim adPart(15) As Double
            Dim cMatrix4d As New ICAOCommon.ICMatrix4d

            Try
                m_objShapeParent = pDragDropHook.GetFastenerParent(adPart)
            Catch ex As Exception

            End Try

            ' This matrix is passed to the setPosition helpers, which multiply their local
            ' placement by it to express the result in the parent's coordinates.
            cMatrix4d = Utils.GetMatrix4dFromArray(adPart, pDragDropHook.Page)
            If pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Or _
            pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeFace Or _
            pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeVertex Then
                ' X and Y come from the hit element's point but Z from its pick point. These
                ' starting values survive only if the chosen helper exits before writing the
                ' position, as setPositionOnEdge does for a face hit whose geometry is not a
                ' cylinder or cone.
                m_cVecPosition.X = pDragDropHook.HitElement.PointX
                m_cVecPosition.Y = pDragDropHook.HitElement.PointY
                m_cVecPosition.Z = pDragDropHook.HitElement.PickPointZ
                ' Round geometry (circle curve, cylinder, cone) goes to setPositionOnEdge, which
                ' aligns with the axis and measures a diameter; anything else, such as a plane,
                ' gets the face-normal placement.
                If pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triCurveCircle Or _
                    pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCylinder Or _
                    pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCone Then
                    setPositionOnEdge(pDragDropHook, cMatrix4d)
                Else
                    setPositionOnFace(pDragDropHook, cMatrix4d)
                End If

                'Setting the part dropped
                Dim vartmp As Object
                ' The hit part's parent becomes BoltParent when its tsid is nonzero and Utils
                ' recognises its instance shape as an assembly fastener. Any error while probing
                ' leaves the field as it was.
                vartmp = pDragDropHook.hitelement.part(True)
                Try
                    If vartmp.Parent.tsid <> 0 Then
                        If Utils.isAnIronPROAssemblyFastener(vartmp.Parent.InstanceShape) Then m_objBoltShapeParent = vartmp.Parent.InstanceShape
                    End If
                Catch ex As Exception

                End Try

            Else
                Dim dX As Double
                Dim dY As Double
                Dim dZ As Double
                ' With no edge, face or vertex hit, the hook's hit point at index 1 is used and
                ' converted into the parent's coordinates. The rotation axis, angle and diameter
                ' are zeroed for this case.
                dX = pDragDropHook.HitPointX(1)
                dY = pDragDropHook.HitPointY(1)
                dZ = pDragDropHook.HitPointZ(1)
                Dim cIntPt As New ICAOCommon.ICVector4d
                cIntPt.SetPosition(dX, dY, dZ)
                m_cVecPosition = convertPointToParent(m_objShapeParent, cIntPt)
                m_cVecRotation.SetPosition(0.0#, 0.0#, 0.0#)
                m_dRotAngle = 0.0#
                m_dEdgeDiameter = 0.0#

            End If


            ' All properties are set before Show, so the dialog sees the placement and the licence
            ' state when it loads. The host's main window, wrapped as an IWin32Window, becomes the
            ' owner, so the dialog stays above the host.
            Dim dlgFastenerProps As New dlgFasteners
            obApp = pDragDropHook.application
            Dim hwnd As Integer = obApp.hwnd
            Dim iwin32 As New Win32HWNDWrapper(CType(hwnd, IntPtr))

            dlgFastenerProps.LicenseExpired = Not bModeEnabledFasteners
            dlgFastenerProps.OnEdit = False
            dlgFastenerProps.Placement = Me
            dlgFastenerProps.Show(iwin32)
        Return dlgFastenerProps
    End Function

    ''' <summary>
    ''' Create a new IPRO Fastener component thru the drag and drop operation
    ''' </summary>
    ''' <param name="pDragDropHook"></param>
    Public Sub OnDragDropCreateFastenerComposition(ByVal pDragDropHook As Object)
        ' Makes the same application and licence checks as OnDragDropCreateFasteners, but no Try
        ' surrounds them, so errors reach the caller. A failed licence ends the drop here with no
        ' dialog.
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lCode As Long = 0
        Dim lResult As Long = 0
        Dim bModeEnabledFasteners As Boolean = False
        Dim obApp As Object
        obApp = pDragDropHook.application
        m_cIZBaseApp = Nothing
        Try
            m_cIZBaseApp = obApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = obApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        Dim iProcessID As Integer = m_cIZBaseApp.GetProcessID
        Dim cGetICOw As New IPROGetICOpenDialogs.GetICOpenWindows
        Dim bAllClosed As Boolean
        bAllClosed = cGetICOw.AreAllDialogsClosed(iProcessID)
        If bAllClosed = False Then Exit Sub
        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.LAT_ELITE_VERSION
                    bModeEnabledFasteners = True
                Case IPROMain.IPROLic.LicenseAddinType.LAT_PROFESSIONAL_VERSION
                    bModeEnabledFasteners = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lCode = cIPROLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lResult)
            If lCode - lResult <> 15061985 Then
                bModeEnabledFasteners = False
            Else
                bModeEnabledFasteners = True
            End If
        End If
        If bModeEnabledFasteners = False Then Exit Sub
        cIPROLic = Nothing
        ShowCompositionDialog(pDragDropHook)
    End Sub

    ''' <summary>
    ''' The bolt assembly drop after a passed licence check: the position from the hit, then
    ''' dlgAssembly.
    ''' </summary>
    Friend Sub ShowCompositionDialog(ByVal pDragDropHook As Object)
        ' Falls back to ZIronCADApp when it is called without an entry point having set
        ' m_cIZBaseApp.
        Dim obApp As Object = pDragDropHook.application
        If m_cIZBaseApp Is Nothing Then m_cIZBaseApp = obApp.ZIronCADApp
        m_cVecPosition = New ICAOCommon.ICVector4d
        m_cVecRotation = New ICAOCommon.ICVector4d
        'Get the active Part under the mouse
        m_objPartOverDrop = Nothing
        m_objPage = pDragDropHook.Page
        m_objShapeParent = pDragDropHook.Page.shape

        'Get the Transformation matrix
        If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
            If (pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1).Type = EyeShapeTypes.triGroupShape) Then
                m_objShapeParent = pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)
            End If
        End If

        Dim adPart(15) As Double
        Dim cMatrix4d As New ICAOCommon.ICMatrix4d

        Try
            m_objShapeParent = pDragDropHook.GetFastenerParent(adPart)
        Catch ex As Exception

        End Try

        cMatrix4d = Utils.GetMatrix4dFromArray(adPart, pDragDropHook.Page)
        ' Only edge and face hits use hit-element geometry here, so a vertex hit takes the
        ' hit-point branch, unlike in PlaceAndShowDialog.
        If pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Or _
        pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeFace Then
            m_cVecPosition.X = pDragDropHook.HitElement.PointX
            m_cVecPosition.Y = pDragDropHook.HitElement.PointY
            m_cVecPosition.Z = pDragDropHook.HitElement.PickPointZ
            If pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triCurveCircle Or _
                pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCylinder Or _
                pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCone Then
                setPositionOnEdge(pDragDropHook, cMatrix4d)
            Else
                setPositionOnFace(pDragDropHook, cMatrix4d)
            End If
        Else
            Dim dX As Double
            Dim dY As Double
            Dim dZ As Double
            dX = pDragDropHook.HitPointX(1)
            dY = pDragDropHook.HitPointY(1)
            dZ = pDragDropHook.HitPointZ(1)
            Dim cIntPt As New ICAOCommon.ICVector4d
            cIntPt.SetPosition(dX, dY, dZ)
            m_cVecPosition = convertPointToParent(m_objShapeParent, cIntPt)
            m_cVecRotation.SetPosition(0.0#, 0.0#, 0.0#)
            m_dRotAngle = 0.0#
            m_dEdgeDiameter = 0.0#

            m_dRotAngle = 0.0#
            m_dEdgeDiameter = 0.0#
        End If

        ' Any exception while building or showing dlgAssembly is reported with its full text,
        ' including the stack trace.
        Try

            Dim dlgFastenerProps As New dlgAssembly
            obApp = pDragDropHook.application
            Dim hwnd As Integer = obApp.hwnd
            Dim iwin32 As New Win32HWNDWrapper(CType(hwnd, IntPtr))

            dlgFastenerProps.Placement = Me
            dlgFastenerProps.Show(iwin32)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Public Sub OnDragDropCreateGALDETECComposition(ByVal pDragDropHook As Object)
        ' This entry point makes no open-dialog check, unlike the fastener and composition entry
        ' points. Its licence check is the same as theirs, and a failure ends the drop.
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lCode As Long = 0
        Dim lResult As Long = 0
        Dim bModeEnabledFasteners As Boolean = False
        Dim obApp As Object
        obApp = pDragDropHook.application
        m_cIZBaseApp = Nothing
        Try
            m_cIZBaseApp = obApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = obApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.LAT_ELITE_VERSION
                    bModeEnabledFasteners = True
                Case IPROMain.IPROLic.LicenseAddinType.LAT_PROFESSIONAL_VERSION
                    bModeEnabledFasteners = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lCode = cIPROLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lResult)
            If lCode - lResult <> 15061985 Then
                bModeEnabledFasteners = False
            Else
                bModeEnabledFasteners = True
            End If
        End If
        If bModeEnabledFasteners = False Then Exit Sub
        cIPROLic = Nothing
        ShowGaldetecDialog(pDragDropHook)
    End Sub

    ''' <summary>
    ''' The through-plate drop after a passed licence check: the position (and on a straight edge
    ''' the plate thickness), then dlgAssemblyGaldetec.
    ''' </summary>
    Friend Sub ShowGaldetecDialog(ByVal pDragDropHook As Object)
        ' Chooses the parent and matrix the same way as the other workers. What differs is the
        ' straight-edge branch, which measures the plate thickness and centres the fastener in it.
        Dim obApp As Object = pDragDropHook.application
        If m_cIZBaseApp Is Nothing Then m_cIZBaseApp = obApp.ZIronCADApp
        m_cVecPosition = New ICAOCommon.ICVector4d
        m_cVecRotation = New ICAOCommon.ICVector4d
        'Get the active Part under the mouse
        m_objPartOverDrop = Nothing
        m_objPage = pDragDropHook.Page
        m_objShapeParent = pDragDropHook.Page.shape

        'Get the Transformation matrix
        If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
            If (pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1).Type = EyeShapeTypes.triGroupShape) Then
                m_objShapeParent = pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)
            End If
        End If

        Dim adPart(15) As Double
        Dim cMatrix4d As New ICAOCommon.ICMatrix4d

        Try
            m_objShapeParent = pDragDropHook.GetFastenerParent(adPart)
        Catch ex As Exception

        End Try

        cMatrix4d = Utils.GetMatrix4dFromArray(adPart, pDragDropHook.Page)
        If pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Or _
        pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeFace Then
            m_cVecPosition.X = pDragDropHook.HitElement.PointX
            m_cVecPosition.Y = pDragDropHook.HitElement.PointY
            m_cVecPosition.Z = pDragDropHook.HitElement.PickPointZ
            ' if it is an edge
            m_bPlacementOnEdge = False
            If pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triCurveCircle Or _
                pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCylinder Or _
                pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCone Then
                setPositionOnEdge(pDragDropHook, cMatrix4d)
            ElseIf pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triCurveLine Then
                ' A straight line edge goes to setPositionGaldetecOnEdge, which also fills
                ' m_dblSpessore.
                setPositionGaldetecOnEdge(pDragDropHook, cMatrix4d)
                m_bPlacementOnEdge = True
            Else
                setPositionOnFace(pDragDropHook, cMatrix4d)
            End If
        Else
            ' As in the other drop methods, the hit point is converted into the parent's
            ' coordinates.
            Dim cIntPt As New ICAOCommon.ICVector4d
            cIntPt.SetPosition(pDragDropHook.HitPointX(1), pDragDropHook.HitPointY(1), pDragDropHook.HitPointZ(1))
            m_cVecPosition = convertPointToParent(m_objShapeParent, cIntPt)
            m_cVecRotation.SetPosition(0.0#, 0.0#, 0.0#)
            m_dRotAngle = 0.0#
            m_dEdgeDiameter = 0.0#
        End If
        ' Shown modeless with the host as owner, like the other dialogs. No handler surrounds it
        ' here, so errors go to the caller.
        Dim dlgFastenerProps As New dlgAssemblyGaldetec
        obApp = pDragDropHook.application
        Dim hwnd As Integer = obApp.hwnd
        Dim iwin32 As New Win32HWNDWrapper(CType(hwnd, IntPtr))

        dlgFastenerProps.Placement = Me
        dlgFastenerProps.Show(iwin32)
    End Sub

    ''' <summary>
    ''' Create fastener Holes on the selected part involved in the drag and drop operations
    ''' </summary>
    ''' <param name="pDragDropHook">drag and drop hook <see cref="ICFrame">see drag and drop hook</see></param>
    Public Sub OnDragDropCreateFastenerHoles(ByVal pDragDropHook As Object)
        ' Makes no open-dialog check. The licence object is released before its result is tested,
        ' and the work passes to CreateHolesOnDrop only on success.
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lCode As Long = 0
        Dim lResult As Long = 0
        Dim bModeEnabledFasteners As Boolean = False
        Dim obApp As Object
        obApp = pDragDropHook.application
        m_cIZBaseApp = Nothing
        Try
            m_cIZBaseApp = obApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = obApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.LAT_ELITE_VERSION
                    bModeEnabledFasteners = True
                Case IPROMain.IPROLic.LicenseAddinType.LAT_PROFESSIONAL_VERSION
                    bModeEnabledFasteners = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lCode = cIPROLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lResult)
            If lCode - lResult <> 15061985 Then
                bModeEnabledFasteners = False
            Else
                bModeEnabledFasteners = True
            End If
        End If
        cIPROLic = Nothing
        If bModeEnabledFasteners = False Then Exit Sub
        CreateHolesOnDrop(pDragDropHook)
    End Sub

    ''' <summary>
    ''' The holes drop after a passed licence check: the selected fasteners (or the one under the
    ''' cursor) drill their holes; the right button first removes the automatic holes.
    ''' </summary>
    Friend Sub CreateHolesOnDrop(ByVal pDragDropHook As Object)
        ' Selected fasteners take priority over the part under the cursor. The right mouse button
        ' at drop time becomes bUpdateHoles, which removes the existing automatic holes before the
        ' selection is processed.
        Dim obApp As Object = pDragDropHook.application
        If m_cIZBaseApp Is Nothing Then m_cIZBaseApp = obApp.ZIronCADApp
        Dim hwnd As Integer = obApp.hwnd
        Dim iwin32 As New Win32HWNDWrapper(CType(hwnd, IntPtr))
        m_objPage = pDragDropHook.page
        ' The count test uses triShape, but the loop is handed the triTreeShape collection, whose
        ' items expose instanceshape.
        If m_objPage.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
            'Hole on multiple selection
            CreateFastenerHolesOnSelection(m_objPage.SelectedItems(EyeSelectedItemsTypes.triTreeShape), pDragDropHook.RightButtonDown)
        Else
            Try
                'Holes on selected part in the ICFrame
                Dim objPart As Object
                ' Without a selection only the hit part is considered, and no progress dialog is
                ' shown. A drop on a non-fastener does nothing, and any exception ends the drop
                ' silently.
                objPart = pDragDropHook.HitElement.Part(True)
                If Utils.isAnIronPROFastener(objPart.instanceshape) Then
                    CreateFastenerHoles(objPart, pDragDropHook.RightButtonDown)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the centres of the circular holes, with the diameter of the selected edge, on the plane face of the selected edge
    ''' </summary>
    Public Function GetHoleCordinates() As ICAOCommon.ICVector4d()

        Dim adPoints() As ICAOCommon.ICVector4d = Nothing
        Dim adTempPoints() As ICAOCommon.ICVector4d = Nothing
        ' Works from the part and edge stored by the last edge drop. It finds a plane face
        ' touching that edge and collects the global centres of that face's inner circular edges
        ' whose diameter equals the picked one. Until an edge drop has set m_iSelectedEdge, it
        ' returns Nothing.
        If m_iSelectedEdge <= 0 Then Exit Function
        Try
            Dim cIZElement As IZElement
            ' The same COM object is cast to several interfaces (element, scene element, part,
            ' then body to edge and face) to reach both the global transform and the topology
            ' queries.
            cIZElement = Utils.XformShapeToIZElement(m_objPartOverDrop)
            Dim cIZSceneElement As IZSceneElement
            cIZSceneElement = cIZElement
            Dim cMathMatrix As IZMathMatrix
            cMathMatrix = cIZSceneElement.GetTransformToGlobal
            Dim cIZPart As IZPart
            cIZPart = cIZElement
            Dim cIZBody As IZBody
            cIZBody = cIZPart.GetBody(True)
            Dim cIZBodyEdge As IZBodyEdge
            cIZBodyEdge = cIZBody
            Dim pvntFaceIDs As Object = Nothing
            ' Face IDs come back in a late-bound array, and the first plane face next to the
            ' selected edge is the one searched. If the array is Nothing, its length access throws
            ' and the Catch returns Nothing.
            cIZBodyEdge.GetEdgeFaceIds(m_iSelectedEdge, pvntFaceIDs)
            Dim iFaceID As Integer = -1
            For i As Integer = 0 To pvntFaceIDs.length - 1
                Dim cIZBodyFace As IZBodyFace
                cIZBodyFace = cIZBody
                ' Indexing the face interface by an ID returns that face's surface type.
                If cIZBodyFace(pvntFaceIDs(i)) = eZSurfaceType.Z_SURFACE_PLANE Then
                    iFaceID = i
                    Exit For
                End If
            Next
            Dim pvntIEdgeIDs
            If pvntFaceIDs IsNot Nothing And iFaceID >= 0 Then
                Dim cZIBodyFace As IZBodyFace
                cZIBodyFace = cIZBody
                ' Each inner loop of the plane face yields its own array of edge IDs, so the two
                ' nested loops visit every edge of every inner loop on the face.
                pvntIEdgeIDs = cZIBodyFace.GetInnerEdgeIds(pvntFaceIDs(iFaceID))
                Dim iCounTmp As Integer = 0
                If pvntIEdgeIDs IsNot Nothing Then
                    If pvntIEdgeIDs.length > 0 Then
                        For k As Integer = 0 To pvntIEdgeIDs.length - 1
                            Dim iIEdgeIDs() As Integer
                            iIEdgeIDs = pvntIEdgeIDs(k)
                            For i As Integer = 0 To iIEdgeIDs.Length - 1
                                Dim iIEdgeId As Integer
                                iIEdgeId = iIEdgeIDs(i)
                                ' The picked edge itself and non-positive IDs are skipped, so only
                                ' the other holes are collected.
                                If iIEdgeId > 0 And iIEdgeId <> m_iSelectedEdge Then
                                    cIZBodyEdge = cZIBodyFace
                                    ' Indexing the edge interface by ID gives its curve type; only
                                    ' circles report a centre and radius.
                                    If cIZBodyEdge(iIEdgeId) = eZCurve3DType.Z_CURVE3D_CIRCLE Then
                                        Dim bReversed As Boolean
                                        Dim cMathPoint As ZMathPoint = Nothing
                                        Dim cMathVector As ZMathVector = Nothing
                                        Dim dRadius As Double
                                        cIZBodyEdge.GetCircleData(iIEdgeId, bReversed, cMathPoint, cMathVector, dRadius)
                                        Dim cUnitUtils As New ICAOCommon.UnitUtils
                                        Dim dTmpRadius As Double
                                        ' The kernel radius is in meters and converted to page
                                        ' units, as the picked edge's diameter is, before
                                        ' comparing. Both sides are rounded to
                                        ' 3 decimals so floating noise does not break equality.
                                        ' Example: 0.005 m gives 5 mm and a diameter of 10.000.
                                        dTmpRadius = cUnitUtils.ConvertUnits(m_objPage, dRadius, ICAOCommon.UnitUtils.ICUnit.IC_UNIT_METERS, ICAOCommon.UnitUtils.ICUnit.ICUnit_Page)
                                        ' The centre is moved into global coordinates with the
                                        ' part's transform; only the radius goes through unit
                                        ' conversion.
                                        cMathPoint.TransformBy(cMathMatrix)
                                        If Math.Round(dTmpRadius * 2, 3) = Math.Round(m_dRealEdgeDiameter, 3) Then
                                            Dim cCordinates As New ICAOCommon.ICVector4d
                                            cCordinates.SetPosition(cMathPoint.X, cMathPoint.Y, cMathPoint.Z)
                                            ' The result array grows by one slot per match, so
                                            ' three matching holes give an array of length three
                                            ' in loop order. If none match, adTempPoints stays
                                            ' Nothing and so does the result.
                                            ReDim Preserve adTempPoints(iCounTmp)
                                            adTempPoints(iCounTmp) = cCordinates
                                            iCounTmp = iCounTmp + 1
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            End If
            adPoints = adTempPoints
        Catch ex As Exception
            ' Any failure discards the points found so far and returns Nothing.
            Exit Function
        End Try
        Return adPoints
    End Function
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Hole Creation logic for the multiple selection
    ''' </summary>
    ''' <param name="objTShapeSelected">Selection collection</param>
    ''' <param name="bUpdateHoles">Search for previusly automatic created holes</param>
    Private Sub CreateFastenerHolesOnSelection(ByVal objTShapeSelected As Object, ByVal bUpdateHoles As Boolean)
        ' Gathers every drilling fastener reachable from the selection into an ArrayList. It then
        ' processes them one by one under a cancellable progress dialog owned by the host frame.
        Dim objCollFastenersSelected As New ArrayList
        Try
            For iTer As Integer = 1 To objTShapeSelected.Count
                Dim objTShape As Object
                objTShape = objTShapeSelected.Item(iTer)
                If objTShape IsNot Nothing Then
                    ' Groups are searched recursively, and compound shapes are taken when Utils
                    ' recognises them as drilling fasteners. A shape whose instance type is 0 is
                    ' probed as a pattern element.
                    If objTShape.instanceshape.type = EyeShapeTypes.triGroupShape Then
                        CreateFastenerHolesInAssembly(objCollFastenersSelected, objTShape, bUpdateHoles)
                    ElseIf objTShape.instanceshape.type = EyeShapeTypes.triCompoundShape Then
                        If Utils.isAnIronPRODrillingFastener(objTShape.instanceshape) Then
                            objCollFastenersSelected.Add(objTShape)
                        End If
                    ElseIf objTShape.instanceshape.type = 0 Then
                        Try
                            Dim tmpFastener As IZElement
                            tmpFastener = Utils.XFormTShapeToIZElement(objTShape)
                            ' For a pattern, each master that is an assembly or a drilling
                            ' fastener part is collected, and then so are its slaves; the slaves
                            ' of a master that qualified neither way are skipped. An assembly
                            ' master counts as qualifying even when it holds no fastener.
                            If tmpFastener.Type = eZElementType.Z_ELEMENT_PATTERN Then
                                Dim tmpZPattern As IZPattern
                                tmpZPattern = tmpFastener
                                Dim zArrayElements As Integer = 0
                                tmpZPattern.MasterShapesZArray.Count(zArrayElements)
                                For i As Integer = 0 To zArrayElements - 1
                                    Dim objefastener As IZElement = Nothing
                                    tmpZPattern.MasterShapesZArray.Get(i, objefastener)
                                    Dim bisfastener As Boolean = False
                                    If objefastener.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                                        Dim objEleasse As Object
                                        objEleasse = Utils.XformIZElementToTShape(m_objPage, objefastener)
                                        CreateFastenerHolesInAssembly(objCollFastenersSelected, objEleasse, bUpdateHoles)
                                        bisfastener = True
                                    ElseIf objefastener.Type = eZElementType.Z_ELEMENT_PART Then
                                        Dim objFastener2 As Object
                                        objFastener2 = Utils.XformIZElementToTShape(m_objPage, objefastener)
                                        If Utils.isAnIronPRODrillingFastener(objFastener2.instanceshape) Then
                                            objCollFastenersSelected.Add(objFastener2)
                                            bisfastener = True
                                        End If
                                    End If
                                    If bisfastener Then
                                        Dim iArray As IZArray = tmpZPattern.GetSlavesForGivenMasterZArray(objefastener)
                                        Dim iICount As Integer = 0
                                        iArray.Count(iICount)
                                        For j As Integer = 0 To iICount - 1
                                            Dim objEl As IZElement = Nothing
                                            iArray.Get(j, objEl)
                                            If objEl.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                                                Dim objEleasse As Object
                                                objEleasse = Utils.XformIZElementToTShape(m_objPage, objEl)
                                                CreateFastenerHolesInAssembly(objCollFastenersSelected, objEleasse, bUpdateHoles)
                                            ElseIf objEl.Type = eZElementType.Z_ELEMENT_PART Then
                                                Dim objFastener2 As Object
                                                objFastener2 = Utils.XformIZElementToTShape(m_objPage, objEl)
                                                If Utils.isAnIronPRODrillingFastener(objFastener2.instanceshape) Then
                                                    objCollFastenersSelected.Add(objFastener2)
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                        End Try

                    End If
                End If
            Next
            ' When nothing was collected, no dialog is shown and nothing changes.
            If objCollFastenersSelected.Count > 0 Then
                Dim dlg As New dlgUpdateHoleProgress
                Dim hwnd As Integer = m_cIZBaseApp.Frame.HWND
                Dim iwin32 As New Win32HWNDWrapper(CType(hwnd, IntPtr))
                dlg.Show(iwin32)
                ' Right-button drops first gather every automatic hole under the page root,
                ' suppress them all, and then delete them all. Delete failures are ignored, so one
                ' bad hole does not stop the rest.
                If bUpdateHoles Then
                    dlg.lblInfo.Text = "Search of existing Automatic Holes..."
                    dlg.lblCount.Text = ""
                    dlg.Refresh()
                    Dim cCollHoles As New Collection
                    Dim cSceneUtils As New ICAOCommon.SceneUtils
                    HoleUtils.getCollectionOfAutomaticHoles(m_objPage.shape.childshapes, cCollHoles)
                    dlg.lblCount.Text = "1 of " & cCollHoles.Count
                    ' The bar's maximum is the count plus one, so its value, which ends at the
                    ' count, never fills the bar; the value is reset to 0 between the suppress
                    ' pass and the delete pass.
                    dlg.UltraProgressBar.Maximum = cCollHoles.Count + 1
                    If cCollHoles.Count > 0 Then
                        For iTer As Integer = 1 To cCollHoles.Count
                            cCollHoles.Item(iTer).Suppressed = True
                            dlg.UltraProgressBar.Value = iTer
                            dlg.Refresh()
                        Next
                        dlg.UltraProgressBar.Value = 0
                        dlg.Refresh()
                        For iTer As Integer = 1 To cCollHoles.Count
                            Try
                                cSceneUtils.DeleteShape(cCollHoles.Item(iTer))
                            Catch ex As Exception

                            End Try
                            dlg.UltraProgressBar.Value = iTer
                            dlg.Refresh()
                        Next
                    End If
                    cCollHoles.Clear()
                End If
                dlg.lblCount.Text = "1 of " & objCollFastenersSelected.Count
                dlg.UltraProgressBar.Value = 0
                dlg.UltraProgressBar.Maximum = objCollFastenersSelected.Count + 1
                dlg.Refresh()
                ' The list is zero-based. DoEvents before and after each fastener lets the dialog
                ' process a stop request, so stopping takes effect only between fasteners. With
                ' five fasteners, after the third (iTer 2) the bar is at 3 and the label reads "3
                ' of 5".
                For iTer As Integer = 0 To objCollFastenersSelected.Count - 1
                    Application.DoEvents()
                    If dlg.StoppedByUser Then
                        Exit For
                    End If
                    Dim objTShapeFastener As Object = objCollFastenersSelected(iTer)

                    dlg.lblInfo.Text = objTShapeFastener.instanceshape.name
                    dlg.Refresh()
                    Try
                        ' A failure on one fastener is swallowed, and the loop moves on to the
                        ' next.
                        CreateFastenerHoles(objTShapeFastener, bUpdateHoles)
                    Catch ex As Exception

                    End Try

                    Application.DoEvents()
                    dlg.UltraProgressBar.Value = iTer + 1
                    dlg.Refresh()
                    Application.DoEvents()
                    If dlg.StoppedByUser Then
                        Exit For
                    End If
                    dlg.lblCount.Text = iTer + 1 & " of " & objCollFastenersSelected.Count
                    dlg.Refresh()
                    Application.DoEvents()
                Next
                ' Closed and disposed both on normal completion and when the user stops.
                dlg.Close()
                dlg.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hole Creation logic for the multiple selection
    ''' </summary>
    ''' <param name="cCollFasteners">Add fasteners in the collection</param>
    ''' <param name="objTShapeAss">Assembly to analyze</param>
    ''' <param name="bUpdateHoles">Search for previusly automatic created holes</param>
    Private Sub CreateFastenerHolesInAssembly(ByVal cCollFasteners As ArrayList, ByVal objTShapeAss As Object, ByVal bUpdateHoles As Boolean)
        ' Walks the child shapes depth first, indexed from 1. It recurses into groups and adds
        ' compound drilling fasteners; patterns inside assemblies are not expanded here. ArrayList
        ' accepts duplicates, so a fastener selected directly and also inside a selected assembly
        ' is processed twice. An error ends only this level's loop and keeps what was already
        ' added.
        Try
            For iTer As Integer = 1 To objTShapeAss.childshapes.count
                Dim objTShape = objTShapeAss.childshapes.Item(iTer)
                If objTShape IsNot Nothing Then
                    If objTShape.instanceshape.type = EyeShapeTypes.triGroupShape Then
                        CreateFastenerHolesInAssembly(cCollFasteners, objTShape, bUpdateHoles)
                    ElseIf objTShape.instanceshape.type = EyeShapeTypes.triCompoundShape Then
                        If Utils.isAnIronPRODrillingFastener(objTShape.instanceshape) Then
                            cCollFasteners.Add(objTShape)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Create Hole Logic for the IPRO Fasteners Drilling, supporting the progress bar
    ''' </summary>
    ''' <param name="objTShapeFastener">IPRO fastener TShape for the hole Creation</param>
    ''' <param name="bUpdateHoles">Search for previusly automatic created holes</param>
    Private Sub CreateFastenerHoles(ByVal objTShapeFastener As Object, ByVal bUpdateHoles As Boolean)
        ' The conversion to an element happens outside the Try, so a conversion failure goes to
        ' the caller, which swallows it for that fastener.
        Dim cFastenerIZElement As IZElement
        cFastenerIZElement = Utils.XFormTShapeToIZElement(objTShapeFastener)
        Try
            ' Family 0 is handled as a bolt and 1 as a screw, and each rebuilds its hole through
            ' updateFastenerHole(False); family 2 and any other value do nothing.
            Select Case Utils.GetFamilyOfComponent(objTShapeFastener.instanceshape)
                Case 0 'Bolt
                    Dim objFastener As New Bolt(objTShapeFastener.instanceshape, cFastenerIZElement)
                    objFastener.updateFastenerHole(False)
                    m_iCountElement += 1
                Case 1  'Screw
                    Dim objFastener As New Screw(objTShapeFastener.instanceshape, cFastenerIZElement)
                    objFastener.updateFastenerHole(False)
                    m_iCountElement += 1
                Case 2  'Rivets
            End Select
        Catch ex As Exception

        End Try
    End Sub
    Private Sub AddMessageToReport(ByVal strMessage As String)
        ' Each call opens, appends to and closes the file. WriteLine already ends the line, so the
        ' added vbCrLf leaves a blank line after every message.
        Dim strFileName As String = "C:\Temp\IPROCreateHoleTest.dat"
        If Not File.Exists(strFileName) Then
            Dim fs As FileStream = File.Create(strFileName)
            fs.Close()
        End If
        Dim sw As TextWriter = File.AppendText(strFileName)
        sw.WriteLine(strMessage + vbCrLf)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Returns the distance from the start point to the opposite face hit by a ray along the given direction
    ''' </summary>
    ''' <param name="objICApp">Application object</param>
    ''' <param name="cZStartPoint">Start point of the ray (meters)</param>
    ''' <param name="cZDirection">Direction of the ray</param>
    ''' <param name="cPartMatrix">Transformation matrix of the part</param>
    Private Function GetDistanceFromOppositeFace(ByVal objICApp As Object, ByVal cZStartPoint As IZMathPoint, ByVal cZDirection As IZMathVector, ByVal cPartMatrix As ICAOCommon.ICMatrix4d) As Double
        ' Casts a thin ray and returns, in millimetres, the distance to the first reported hit
        ' that lies ahead of the start point along the direction. It returns 0 when nothing
        ' qualifies, when no application is found, or when the ray test throws.
        Dim dDistance As Double
        Dim lCount As Long
        Dim dXAxis, dYAxis, dZAxis, dAngle As Double
        Dim cRayResults As IZArray
        Dim dXStart, dYStart, dZStart As Double
        Dim cRayTestContext As New ZRayTestContext
        Dim cRayResult As IZRayTestResult = Nothing
        Dim cSceneDoc As IZSceneDoc
        Dim cSceneDocUtility As IZSceneDocUtility
        Dim cDirection As New ICAOCommon.ICVector4d
        ' The start point arrives in metres and is scaled to millimetres to match the hit points,
        ' which are scaled and then mapped through cPartMatrix below; callers pass a start point
        ' that has already been through that matrix.
        dXStart = cZStartPoint.X * 1000
        dYStart = cZStartPoint.Y * 1000
        dZStart = cZStartPoint.Z * 1000
        cDirection.SetPosition(cZDirection.X, cZDirection.Y, cZDirection.Z)
        Dim cZBaseApp As IZBaseApp = Nothing
        Try
            ' ZInovateApp is tried only if reading ZIronCADApp throws.
            cZBaseApp = objICApp.ZIronCADApp
        Catch ex As Exception
            If cZBaseApp Is Nothing Then cZBaseApp = objICApp.ZInovateApp
        End Try
        If cZBaseApp IsNot Nothing Then
            cSceneDoc = cZBaseApp.ActiveDoc
            cSceneDocUtility = cSceneDoc
            ' Results are unsorted and capped at 100, so the distance returned belongs to the
            ' first qualifying hit in report order, not necessarily the nearest one. The request
            ' type value is passed through as given.
            cRayTestContext.SortResults = False
            cRayTestContext.MaxHitNumber = 100
            cRayTestContext.RayDirection = cZDirection
            cRayTestContext.RayPoint = cZStartPoint
            cRayTestContext.RayRadius = 0.000001
            cRayTestContext.RayTestRequestTypes = 22
            Try
                cRayResults = cSceneDocUtility.RayTest(cRayTestContext)
                If cRayResults IsNot Nothing Then
                    cRayResults.Count(lCount)
                    Debug.Print("*******")
                    Dim dMinDist As Double
                    dMinDist = 0
                    For iHit As Integer = 0 To lCount - 1
                        cRayResults.Get(iHit, cRayResult)
                        cPartMatrix.GetAxisAndAngle(dXAxis, dYAxis, dZAxis, dAngle)
                        Dim cVectTmp As ICAOCommon.ICVector4d
                        cVectTmp = New ICAOCommon.ICVector4d
                        Dim cHitPoint As ICAOCommon.ICVector4d
                        cHitPoint = New ICAOCommon.ICVector4d
                        cHitPoint.SetPosition(cRayResult.HitPoint.X * 1000, cRayResult.HitPoint.Y * 1000, cRayResult.HitPoint.Z * 1000)
                        cHitPoint = cPartMatrix.MultiplyByPoint(cHitPoint)
                        Dim dDist As Double
                        ' The direction computed here points from the hit back to the start, so
                        ' being opposite to the ray direction means the hit lies ahead on the ray.
                        ' Example: start (0,0,0) mm, ray (0,0,-1) and hit (0,0,-8) give distance 8
                        ' and direction (0,0,1), so 8 is returned.
                        dDist = Math.Sqrt((dXStart - cHitPoint.X) ^ 2 + (dYStart - cHitPoint.Y) ^ 2 + (dZStart - cHitPoint.Z) ^ 2)
                        Dim cHitDirection As ICAOCommon.ICVector4d
                        cHitDirection = New ICAOCommon.ICVector4d
                        cHitDirection.X = (dXStart - cHitPoint.X) / dDist
                        cHitDirection.Y = (dYStart - cHitPoint.Y) / dDist
                        cHitDirection.Z = (dZStart - cHitPoint.Z) / dDist
                        ' Hits whose distance rounds to zero at four decimals are skipped, such as
                        ' the start face itself; this also skips the undefined direction produced
                        ' by dividing by a zero distance.
                        If Math.Round(dDist, 4) > 0 Then
                            If cDirection.GetColinearStatus(cHitDirection) = ICAOCommon.ICVector4d.ICColinearStatus.IC_COLINEAR_OPPOSITE_DIRECTION Then
                                Debug.Print("Type : " & cRayResult.Type & " Dist: " & dDist & " Direction " & cHitDirection.X & "," & cHitDirection.Y & "," & cHitDirection.Z & "   Position :" & cHitPoint.X & " ; " & cHitPoint.Y & " ; " & cHitPoint.Z)
                                dDistance = dDist
                                Return dDistance
                            End If
                        End If
                    Next
                    Debug.Print("*******")
                End If
            Catch ex As Exception
                ' Any error in the ray test returns 0, which callers treat as no measurement.
                dDistance = 0
            End Try
        End If
        Return dDistance
    End Function

    ''' <summary>
    ''' Places the fastener on round geometry. The pick point plus either the hit edge's direction
    ''' or the round face's normal define the axis, and the result is put in parent coordinates. The
    ''' diameter comes from the geometry and is then refined from fastener, boss thread or hole data
    ''' in the part's history. On an edge hit it also records the edge and part for
    ''' GetHoleCordinates.
    ''' </summary>
    Private Sub setPositionOnEdge(ByVal hook As Object, ByVal mtxIC As ICAOCommon.ICMatrix4d)
        Dim hlmtx As ICAOCommon.ICMatrix4d
        Dim locaXPoint As ICAOCommon.ICVector4d
        Dim dNx, dNy, dNz As Double
        Dim dXAP, dYAP, dZAP As Double
        Dim vnXAxisD As ICAOCommon.ICVector4d
        Dim vnYAxisD As ICAOCommon.ICVector4d
        Dim vnAxisD As ICAOCommon.ICVector4d
        Dim dAngleBetweenVector As Double
        Dim cRotBack As ICAOCommon.ICVector4d
        Dim cVectZero4d As ICAOCommon.ICVector4d
        Dim objTmp As Object
        Dim cHitNode As Object
        Dim iTmp As Integer


        cHitNode = hook.HitElement
        dXAP = hook.HitElement.PickPointX
        dYAP = hook.HitElement.PickPointY
        dZAP = hook.HitElement.PickPointZ
        locaXPoint = New ICAOCommon.ICVector4d
        locaXPoint.SetPosition(dXAP, dYAP, dZAP)
        ' Edge hits switch to the edge's point and remember its persistent ID and owning part.
        If hook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Then
            dXAP = cHitNode.PointX
            dYAP = cHitNode.PointY
            dZAP = cHitNode.PointZ
            m_iSelectedEdge = hook.HitElement.PersID
            m_objPartOverDrop = cHitNode.Part(False)
        End If

        'Get the tranformation matrix from Local geometry to Global Geometry
        If hook.HitElementType = EyeHitElementTypes.triElementHitTypeFace Then
            Dim strTest As String
            strTest = "Analyze Selection - FaceNormal X =" & cHitNode.NormalX
            Debug.Print(strTest)
            strTest = "Analyze Selection - FaceNormal Y =" & cHitNode.NormalY
            Debug.Print(strTest)
            strTest = "Analyze Selection - FaceNormal Z =" & cHitNode.NormalZ
            Debug.Print(strTest)

            strTest = "Analyze Selection - Point X =" & cHitNode.PointX
            Debug.Print(strTest)
            strTest = "Analyze Selection - Point Y =" & cHitNode.PointY
            Debug.Print(strTest)
            strTest = "Analyze Selection - Point Z =" & cHitNode.PointZ
            Debug.Print(strTest)

            dXAP = cHitNode.PointX
            dYAP = cHitNode.PointY
            dZAP = cHitNode.PickPointZ
        End If

        locaXPoint = New ICAOCommon.ICVector4d
        locaXPoint.SetPosition(dXAP, dYAP, dZAP)
        ' The hit normal is read at the last level of the shape path, the innermost shape that was
        ' hit.
        dNx = hook.HitNormalX(hook.ShapePath.Count)
        dNy = hook.HitNormalY(hook.ShapePath.Count)
        dNz = hook.HitNormalZ(hook.ShapePath.Count)

        vnYAxisD = New ICAOCommon.ICVector4d
        vnYAxisD.SetPosition(dNx, dNy, dNz)
        vnYAxisD.Normalize()

        ' The axis is the edge direction for an edge and the surface normal for a cylinder or
        ' cone. Any other face ends the method before a field is written, so the caller's starting
        ' values stay.
        If hook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Then
            dNx = cHitNode.DirectionX
            dNy = cHitNode.DirectionY
            dNz = cHitNode.DirectionZ
        Else
            If hook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCylinder Or _
                    hook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCone Then
                dNx = cHitNode.NormalX
                dNy = cHitNode.NormalY
                dNz = cHitNode.NormalZ
            Else
                Exit Sub
            End If

        End If


        vnXAxisD = New ICAOCommon.ICVector4d
        vnXAxisD.SetPosition(dNx, dNy, dNz)
        vnXAxisD.Normalize()
        ' The name variable of the hit part's first variable component gives its fastener type.
        ' For bolts and screws the axis's Z component is made non-positive.
        If (cHitNode.part(False).Components(EyeShapeComponentTypes.triVariable).Count > 0) Then
            Dim objTmpBoltSF As Object
            objTmpBoltSF = cHitNode.part(False).Components(EyeShapeComponentTypes.triVariable).Item(1)
            Dim strFastenerType As String
            strFastenerType = objTmpBoltSF.Variable(EyeVariableComponentVariables.triName, 1).value
            If strFastenerType = "Bolt" Or strFastenerType = "Screw" Or strFastenerType = "ScrewNoHead" Then
                If vnXAxisD.Z > 0 Then
                    vnXAxisD.Z = -vnXAxisD.Z
                End If
            End If

        End If
        ' On a boss thread the sign of the axis's Z follows the pick point's Z. A pick Z of 12
        ' with an axis Z of -0.8 gives 0.8, and a pick Z of -3 gives -0.8.
        If IsDroppedOnBossThread(cHitNode.part(False)) Then
            If locaXPoint.Z > 0 Then
                vnXAxisD.Z = Math.Abs(vnXAxisD.Z)
            Else
                vnXAxisD.Z = Math.Abs(vnXAxisD.Z) * -1
            End If
        End If

        ' The base direction is +Z when the angle between hit normal and axis is below 91 and -Z
        ' otherwise, so 90 gives +Z and 180 gives -Z. The hit normal itself is used only when the
        ' angle is exactly 0.
        dAngleBetweenVector = vnYAxisD.AngleBetween(vnXAxisD)

        If dAngleBetweenVector <> 0 Then
            vnAxisD = vnXAxisD
        Else
            vnAxisD = vnYAxisD
        End If
        cRotBack = New ICAOCommon.ICVector4d
        If dAngleBetweenVector < 91 Then
            cRotBack.SetPosition(0, 0, 1)
        Else
            cRotBack.SetPosition(0, 0, -1)
        End If

        cVectZero4d = New ICAOCommon.ICVector4d
        cVectZero4d.SetPosition(0, 0, 0)
        hlmtx = New ICAOCommon.ICMatrix4d
        ' The rotation carries the base direction at the origin onto the chosen axis at the pick
        ' point. Multiplying by mtxIC then moves it into the parent's frame.
        hlmtx.SetRotationFromPtAndVecToPtAndVec(cVectZero4d, cRotBack, locaXPoint, vnAxisD)
        hlmtx.MultiplySelfByMatrix(mtxIC)
        'HERE THE CODE TO GET THE POSITION, ROTATION AND THE ROTATION VECTOR
        Dim dXPos As Double
        Dim dYPOs As Double
        Dim dZPos As Double
        Dim dXDir As Double
        Dim dYDir As Double
        Dim dZDir As Double
        Dim dANgle As Double
        hlmtx.GetTranslation(dXPos, dYPOs, dZPos)
        hlmtx.GetAxisAndAngle(dXDir, dYDir, dZDir, dANgle)
        ' When the combined matrix equals mtxIC the local placement added nothing, so the position
        ' becomes the pick point transformed by mtxIC.
        If mtxIC.IsMatrixEqual(hlmtx) Then
            Dim cVectPosition As ICAOCommon.ICVector4d
            cVectPosition = mtxIC.MultiplyByPoint(locaXPoint)
            cVectPosition.GetPosition(dXPos, dYPOs, dZPos)
        End If
        m_cVecPosition.SetPosition(dXPos, dYPOs, dZPos)
        m_cVecRotation.SetPosition(dXDir, dYDir, dZDir)
        m_dRotAngle = dANgle
        ' The real diameter keeps this geometric value before the overrides below change
        ' m_dEdgeDiameter.
        m_dEdgeDiameter = cHitNode.MajorRadius * 2
        m_dRealEdgeDiameter = m_dEdgeDiameter
        If (cHitNode.part(False).Components(EyeShapeComponentTypes.triVariable).Count > 0) Then
            Dim objTmpBoltSF As Object
            objTmpBoltSF = cHitNode.part(False).Components(EyeShapeComponentTypes.triVariable).Item(1)
            Dim strFastenerType As String
            strFastenerType = objTmpBoltSF.Variable(EyeVariableComponentVariables.triName, 1).value
            If strFastenerType = "Bolt" Or _
            strFastenerType = "Nut" Or _
            strFastenerType = "Screw" Or _
            strFastenerType = "ScrewNoHead" Or _
            strFastenerType = "Washer" Then
                Dim dTmpEdgeRFinishedSize As Double
                Dim lTmpSelectedEdgeUnits As ICAOCommon.UnitUtils.ICUnit
                ' Number variable 10 holds the finished size, and only a positive value replaces
                ' the diameter and marks the part as the drop target. The component ID goes
                ' through CDbl and then CLng, so a numeric string such as "12.0" gives 12.
                dTmpEdgeRFinishedSize = objTmpBoltSF.Variable(EyeVariableComponentVariables.triNumber, 10).Value
                lTmpSelectedEdgeUnits = CInt(objTmpBoltSF.Variable(EyeVariableComponentVariables.triNumber, 50).Value)
                If lTmpSelectedEdgeUnits = 0 Then lTmpSelectedEdgeUnits = 1
                If dTmpEdgeRFinishedSize > 0 Then
                    m_dEdgeDiameter = dTmpEdgeRFinishedSize
                    m_objPartOverDrop = cHitNode.part(False)
                End If
                m_lSelectedCompID = CLng(CDbl(objTmpBoltSF.Variable(EyeVariableComponentVariables.triNumber, 2).Value))
            End If
        End If
        ' From here on, errors skip to the next statement. A part with no history component, or a
        ' feature missing a variable, therefore leaves the values already set.
        On Error Resume Next

        Dim dMinDistance As Double = 999999999
        Dim iCount2 As Integer
        ' History shapes are scanned in order. The first BossThread takes its size box width,
        ' rounded to six decimals, and ends the scan. Features whose name starts with Hole compete
        ' by distance from the pick point, and a closer one replaces an earlier one's diameter and
        ' length.
        iCount2 = cHitNode.part(False).Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
        For iTmp = 1 To iCount2
            objTmp = cHitNode.part(False).Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iTmp)
            If objTmp.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim objTmpVariable As Object = objTmp.Components(EyeShapeComponentTypes.triVariable).Item(1)
                If objTmpVariable.Variable(EyeVariableComponentVariables.triName, 1).value = "BossThread" Then
                    Dim dDiameter As Double
                    dDiameter = GetSizeBoxWidth(objTmp)
                    m_dEdgeDiameter = Math.Round(dDiameter, 6)
                    m_objPartOverDrop = cHitNode.part(False)
                    Exit For
                ElseIf Left(objTmpVariable.Variable(EyeVariableComponentVariables.triName, 1).Value, 4) = "Hole" Then
                    Dim dDX As Double
                    Dim dDY As Double
                    Dim dDz As Double
                    Utils.GetShapePosition(objTmp, dDX, dDY, dDz)
                    Dim dTmp As Double
                    dTmp = Utils.GetPointDistance(locaXPoint.X, locaXPoint.Y, locaXPoint.Z, dDX, dDY, dDz)
                    If dTmp < dMinDistance Then
                        Dim strHoleDiameter As String
                        strHoleDiameter = objTmpVariable.Variable(EyeVariableComponentVariables.triName, 14).Value
                        ' A leading M is dropped and Val reads only the leading number: "M8" gives
                        ' 8, "M8x1.25" also gives 8, and "10.5" gives 10.5.
                        If Left(strHoleDiameter, 1) = "M" Then
                            m_dEdgeDiameter = Val(Mid(strHoleDiameter, 2))
                        Else
                            m_dEdgeDiameter = Val(strHoleDiameter)
                        End If
                        ' The hole's size is in its table's unit (inches when its variable 50 says so); the edge diameter is in page units.
                        m_dEdgeDiameter = New ICAOCommon.UnitUtils().ConvertUnits(m_objPage, m_dEdgeDiameter, If(CInt(objTmpVariable.Variable(EyeVariableComponentVariables.triNumber, 50).Value) = 0, ICAOCommon.UnitUtils.ICUnit.icMillimeters, ICAOCommon.UnitUtils.ICUnit.Inch), ICAOCommon.UnitUtils.ICUnit.ICUnit_Page)
                        m_dLungOfHole = objTmpVariable.Variable(EyeVariableComponentVariables.triNumber, 9).Value
                        dMinDistance = dTmp
                    End If
                End If
            End If
        Next
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Handles a drop on a straight plate edge. It picks the larger adjacent face as the main face
    ''' and measures the plate thickness, from the other face when that face is flat or with a ray
    ''' across the bend. It orients the fastener along the main face normal with one axis along the
    ''' edge, then shifts it to the middle of the thickness.
    ''' </summary>
    Private Sub setPositionGaldetecOnEdge(ByVal pDragDropHook As Object, ByVal mtxIC As ICAOCommon.ICMatrix4d)
        Dim pntIZMathPoint As ZMathPoint = Nothing
        Dim pntIZMathVectorNormal1 As ZMathVector = Nothing
        Dim pntIZMathVectorNormal2 As ZMathVector = Nothing
        Dim hitPointStartFace As New ICAOCommon.ICVector4d
        Dim dTmpMovePoint As Double
        Dim X As Double
        Dim Y As Double
        Dim Z As Double

        Dim lSelectedPID As Long = pDragDropHook.HitElement.PersID
        X = pDragDropHook.HitElement.PickPointX
        Y = pDragDropHook.HitElement.PickPointY
        Z = pDragDropHook.HitElement.PickPointZ
        Dim cTmpShape As Object = pDragDropHook.HitElement.Part(True)
        Dim vartmp As IZElement = Utils.XformShapeToIZElement(cTmpShape.InstanceShape)
        Dim bodytmp As IZPart = vartmp
        Dim bodySelected As IZBody = bodytmp.GetBody(True)
        Dim faceOnEdgeSelected As IZBodyFace = bodySelected
        Dim edgeSelected As IZBodyEdge = bodySelected
        Dim localGeoMatrix As IZSceneElement = vartmp
        Dim mtxLT2GTmp As ZMathMatrix = localGeoMatrix.GetTransformToGlobal
        ' mtxPart is the part's local-to-global transform in page units. The kernel returns
        ' coordinates in metres, hence the repeated scaling by 1000.
        Dim mtxPart As ICAOCommon.ICMatrix4d = Utils.GetMatrix4dFromArray(mtxLT2GTmp.Data, pDragDropHook.application.activepage)

        Dim iFirstBodyFaceId As Integer = -1
        Dim ppvntFaceIDs As Object = Nothing
        edgeSelected.GetEdgeFaceIds(lSelectedPID, ppvntFaceIDs)
        ' Only line edges proceed; any other curve leaves every field as the caller set it.
        If edgeSelected(lSelectedPID) = eZCurve3DType.Z_CURVE3D_LINE Then
            Dim dTmpBBFace As Double
            Dim dTmpMaxBBFace As Double = 0
            Dim iTmpCornerBBFace As Integer
            ' Each adjacent face is sized by its bounding-box diagonal in X and Y only, in
            ' millimetres, because the same Z value is used at both ends; the largest is the main
            ' face. A box spanning 0.2 by 0.1 m gives about 223.6. A tie keeps the earlier face,
            ' and with no faces nothing is written.
            For iTmpCornerBBFace = 0 To ppvntFaceIDs.length - 1
                Dim ppvntbbFace = faceOnEdgeSelected.GetFaceBoundingBox(ppvntFaceIDs(iTmpCornerBBFace))
                dTmpBBFace = Utils.GetPointDistance(ppvntbbFace(0), ppvntbbFace(1), _
                                        ppvntbbFace(2), ppvntbbFace(3), _
                                         ppvntbbFace(4), ppvntbbFace(2)) * 1000
                If dTmpBBFace > dTmpMaxBBFace Then
                    dTmpMaxBBFace = dTmpBBFace
                    iFirstBodyFaceId = iTmpCornerBBFace
                End If
            Next

            If iFirstBodyFaceId >= 0 Then
                Dim bOnCurvedFace As Boolean = False
                Dim hitPointFP As New ICAOCommon.ICVector4d
                faceOnEdgeSelected.GetFaceMidInfo(ppvntFaceIDs(iFirstBodyFaceId), pntIZMathPoint, pntIZMathVectorNormal1)
                Dim iBFBaseId As Integer
                Dim iFatherFaceID As Integer
                ' The other face is index 1 when the main face is index 0 and index 0 otherwise,
                ' so the edge is treated as shared by exactly two faces. A flat other face
                ' supplies its normal, stored in hitPointStartFace as a direction, for the final
                ' shift.
                If iFirstBodyFaceId = 0 Then
                    If faceOnEdgeSelected(ppvntFaceIDs(1)) = eZSurfaceType.Z_SURFACE_PLANE Then
                        faceOnEdgeSelected.GetFaceMidInfo(ppvntFaceIDs(1), pntIZMathPoint, pntIZMathVectorNormal2)
                        hitPointStartFace.SetPosition(pntIZMathVectorNormal2.X, pntIZMathVectorNormal2.Y, pntIZMathVectorNormal2.Z)
                        Dim vntTmpBB2 = faceOnEdgeSelected.GetFaceBoundingBox(ppvntFaceIDs(1))
                        ' The thickness is the other face's extent across the main face (its box's diagonal in X and Y was the face's length on a flat plate).
                        m_dblSpessore = (Math.Abs((vntTmpBB2(3) - vntTmpBB2(0)) * pntIZMathVectorNormal1.X) + Math.Abs((vntTmpBB2(4) - vntTmpBB2(1)) * pntIZMathVectorNormal1.Y) + _
                                         Math.Abs((vntTmpBB2(5) - vntTmpBB2(2)) * pntIZMathVectorNormal1.Z)) * 1000
                        ' Worked thickness: a main normal of (0,0,1) with the other face's box
                        ' running in Z from 0 to 0.005 m gives 5 mm. The other face's midpoint, in
                        ' millimetres, becomes the start of the final ray.
                        hitPointFP.SetPosition(pntIZMathPoint.X * 1000, pntIZMathPoint.Y * 1000, pntIZMathPoint.Z * 1000)
                    Else
                        ' A curved other face is a bend; its ID and index are kept for the bend
                        ' handling below.
                        iFatherFaceID = ppvntFaceIDs(1)
                        iBFBaseId = 1
                        bOnCurvedFace = True

                    End If
                Else
                    If faceOnEdgeSelected(ppvntFaceIDs(0)) = eZSurfaceType.Z_SURFACE_PLANE Then
                        faceOnEdgeSelected.GetFaceMidInfo(ppvntFaceIDs(0), pntIZMathPoint, pntIZMathVectorNormal2)
                        hitPointStartFace.SetPosition(pntIZMathVectorNormal2.X, pntIZMathVectorNormal2.Y, pntIZMathVectorNormal2.Z)
                        Dim vntTmpBB2 = faceOnEdgeSelected.GetFaceBoundingBox(ppvntFaceIDs(0))
                        ' The thickness is the other face's extent across the main face (its box's diagonal in X and Y was the face's length on a flat plate).
                        m_dblSpessore = (Math.Abs((vntTmpBB2(3) - vntTmpBB2(0)) * pntIZMathVectorNormal1.X) + Math.Abs((vntTmpBB2(4) - vntTmpBB2(1)) * pntIZMathVectorNormal1.Y) + _
                                         Math.Abs((vntTmpBB2(5) - vntTmpBB2(2)) * pntIZMathVectorNormal1.Z)) * 1000
                        hitPointFP.SetPosition(pntIZMathPoint.X * 1000, pntIZMathPoint.Y * 1000, pntIZMathPoint.Z * 1000)
                    Else
                        iFatherFaceID = ppvntFaceIDs(0)
                        iBFBaseId = 0
                        bOnCurvedFace = True

                    End If
                End If
                Dim dCylRadius As Double = 0

                ' For a bend, the cylinder radius is converted to millimetres. The main normal is
                ' turned by Rotate(3, 180) and then by the part's rotation. A ray along it,
                ' starting from the pick point in global metres, gives the thickness.
                If bOnCurvedFace = True Then
                    Dim zMathUtilty As IZMathUtility
                    zMathUtilty = vartmp.Application
                    Dim dZero(3) As Double
                    Dim zMathPoint As ZMathPoint
                    zMathPoint = zMathUtilty.CreateMathPoint(dZero)
                    Dim zMathVector As ZMathVector
                    zMathVector = zMathUtilty.CreateMathVector(dZero)
                    Dim zOut As Boolean
                    faceOnEdgeSelected.GetCylinderData(ppvntFaceIDs(iBFBaseId), zOut, zMathPoint, zMathVector, dCylRadius)
                    dCylRadius = dCylRadius * 1000#

                    Dim zNormal1 As New ICAOCommon.ICVector4d
                    zNormal1.SetPosition(pntIZMathVectorNormal1.X, pntIZMathVectorNormal1.Y, pntIZMathVectorNormal1.Z)
                    zNormal1.Rotate(3, 180)
                    Dim zNormal2 As New ICAOCommon.ICVector4d
                    Dim zAngle As Double
                    mtxPart.GetVectorAxisAndAngle(zNormal2, zAngle)
                    zNormal1.RotateAboutArbitraryAxis(zNormal2, zAngle)
                    Dim zNormal1Vector As ZMathVector
                    zNormal1Vector = zMathUtilty.CreateMathVector(dZero)
                    pntIZMathVectorNormal2 = zMathUtilty.CreateMathVector(dZero)
                    zNormal1Vector.X = zNormal1.X
                    zNormal1Vector.Y = zNormal1.Y
                    zNormal1Vector.Z = zNormal1.Z

                    hitPointFP.SetPosition(X, Y, Z)
                    hitPointFP = mtxPart.MultiplyByPoint(hitPointFP)
                    pntIZMathPoint.X = hitPointFP.X / 1000
                    pntIZMathPoint.Y = hitPointFP.Y / 1000
                    pntIZMathPoint.Z = hitPointFP.Z / 1000
                    m_dblSpessore = GetDistanceFromOppositeFace(pDragDropHook.application, pntIZMathPoint, zNormal1Vector, mtxPart)

                    ' getting the postion of the Flange
                    Dim blDirectionOfEdge As Boolean = False
                    ' The bend's first straight edge, other than the picked one, leads to the
                    ' flange. Of that edge's two faces, the one that is not the bend supplies the
                    ' shift direction and the ray start. Without such an edge, both keep their
                    ' earlier values.
                    Dim tmpVar = faceOnEdgeSelected.GetFaceEdgeIds(ppvntFaceIDs(iBFBaseId))
                    Dim tmpcountedge As Integer = tmpVar.length
                    Dim iTmpBFFlange As Integer
                    Dim iSelectedEdgeFlange As Integer

                    For iTmpBFFlange = 0 To tmpcountedge - 1
                        If (edgeSelected(tmpVar(iTmpBFFlange)) = eZCurve3DType.Z_CURVE3D_LINE) And (tmpVar(iTmpBFFlange) <> lSelectedPID) Then
                            blDirectionOfEdge = True
                            iSelectedEdgeFlange = iTmpBFFlange
                            Exit For
                        End If
                    Next
                    If blDirectionOfEdge = True Then
                        edgeSelected.GetEdgeFaceIds(tmpVar(iSelectedEdgeFlange), ppvntFaceIDs)
                        If ppvntFaceIDs(0) = iFatherFaceID Then
                            faceOnEdgeSelected.GetFaceMidInfo(ppvntFaceIDs(1), pntIZMathPoint, pntIZMathVectorNormal2)
                            hitPointStartFace.SetPosition(pntIZMathVectorNormal2.X, pntIZMathVectorNormal2.Y, pntIZMathVectorNormal2.Z)
                            hitPointFP.SetPosition(pntIZMathPoint.X * 1000, pntIZMathPoint.Y * 1000, pntIZMathPoint.Z * 1000)
                        Else
                            faceOnEdgeSelected.GetFaceMidInfo(ppvntFaceIDs(0), pntIZMathPoint, pntIZMathVectorNormal2)
                            hitPointStartFace.SetPosition(pntIZMathVectorNormal2.X, pntIZMathVectorNormal2.Y, pntIZMathVectorNormal2.Z)
                            hitPointFP.SetPosition(pntIZMathPoint.X * 1000, pntIZMathPoint.Y * 1000, pntIZMathPoint.Z * 1000)
                        End If

                    End If

                End If

                ' The orientation carries +Z at the origin onto the main face normal at the pick
                ' point and then into the parent frame. The identity fallback is the same as in
                ' setPositionOnEdge.
                Dim locaXPoint As New ICAOCommon.ICVector4d
                locaXPoint.SetPosition(X, Y, Z)
                Dim vnXAxisD As New ICAOCommon.ICVector4d
                vnXAxisD.SetPosition(pntIZMathVectorNormal1.X, pntIZMathVectorNormal1.Y, pntIZMathVectorNormal1.Z)
                vnXAxisD.Normalize()
                Dim vnYAxisD As New ICAOCommon.ICVector4d
                vnYAxisD.SetPosition(0, 0, 1)
                Dim cRotBack As New ICAOCommon.ICVector4d
                cRotBack.SetPosition(0, 0, 0)

                Dim hlmtx As New ICAOCommon.ICMatrix4d
                hlmtx.SetRotationFromPtAndVecToPtAndVec(cRotBack, vnYAxisD, locaXPoint, vnXAxisD)
                hlmtx.MultiplySelfByMatrix(mtxIC)
                'HERE THE CODE TO GET THE POSITION, ROTATION AND THE ROTATION VECTOR
                Dim dXPos As Double
                Dim dYPOs As Double
                Dim dZPos As Double
                Dim dXDir As Double
                Dim dYDir As Double
                Dim dZDir As Double
                Dim dANgle As Double
                hlmtx.GetTranslation(dXPos, dYPOs, dZPos)
                hlmtx.GetAxisAndAngle(dXDir, dYDir, dZDir, dANgle)
                If mtxIC.IsMatrixEqual(hlmtx) Then
                    Dim cVectPosition As ICAOCommon.ICVector4d
                    cVectPosition = mtxIC.MultiplyByPoint(locaXPoint)
                    cVectPosition.GetPosition(dXPos, dYPOs, dZPos)
                End If

                'THE EDGE'S TRANSFORM MATRIX
                Dim sLPnt As ICAOCommon.ICVector4d = getEdgePoint(edgeSelected, lSelectedPID, 0, 0)
                Dim sRPnt As ICAOCommon.ICVector4d = getEdgePoint(edgeSelected, lSelectedPID, 2, 0)
                Dim dEdgeLength As Double = Utils.GetPointDistance(sLPnt.X, sLPnt.Y, sLPnt.Z, sRPnt.X, sRPnt.Y, sRPnt.Z)
                Dim cEdgeAxis As New ICAOCommon.ICVector4d
                cEdgeAxis.X = (sRPnt.X - sLPnt.X) / dEdgeLength
                cEdgeAxis.Y = (sRPnt.Y - sLPnt.Y) / dEdgeLength
                cEdgeAxis.Z = (sRPnt.Z - sLPnt.Z) / dEdgeLength
                Dim cVecAxis As New ICAOCommon.ICVector4d  'axis to rotate by
                Dim dTheta As Double = 0
                mtxPart.GetVectorAxisAndAngle(cVecAxis, dTheta)
                cEdgeAxis.RotateAboutArbitraryAxis(cVecAxis, dTheta)

                ' If the placement's AxisVector(1) does not already lie along the edge, the
                ' transform is turned about its local axis 3 by the angle between them, so that
                ' this axis follows the edge.
                Dim cTrnsf As New ICAOCommon.ICTransform
                Dim vRotAxis As New ICAOCommon.ICVector4d
                cTrnsf.SetRotation(dXDir, dYDir, dZDir, dANgle)
                vRotAxis = cTrnsf.AxisVector(1)
                Dim thetaRot As Object = vRotAxis.AngleBetween(cEdgeAxis)
                If thetaRot <> 0 Then
                    cTrnsf.RotateAboutLocalAxis(3, thetaRot)
                    cTrnsf.GetRotation(dXDir, dYDir, dZDir, dANgle)
                End If
                m_cVecPosition.SetPosition(dXPos, dYPOs, dZPos)
                m_cVecRotation.SetPosition(dXDir, dYDir, dZDir)
                m_dRotAngle = dANgle
                ' The part's rotation and matrix now carry the shift direction and the ray start
                ' into global space, and the start is converted back to metres for the ray test.
                mtxPart.GetAxisAndAngle(dXDir, dYDir, dZDir, dANgle)
                mtxPart.GetTranslation(dXPos, dYPOs, dZPos)
                hitPointFP = mtxPart.MultiplyByPoint(hitPointFP)
                pntIZMathPoint.X = hitPointFP.X / 1000
                pntIZMathPoint.Y = hitPointFP.Y / 1000
                pntIZMathPoint.Z = hitPointFP.Z / 1000

                Dim vRot As New ICAOCommon.ICVector4d
                vRot.SetPosition(dXDir, dYDir, dZDir)

                hitPointStartFace.RotateAboutArbitraryAxis(vRot, dANgle)
                pntIZMathVectorNormal2.X = hitPointStartFace.X
                pntIZMathVectorNormal2.Y = hitPointStartFace.Y
                pntIZMathVectorNormal2.Z = hitPointStartFace.Z
                ' The ray measures across from the start face along its normal. The fastener is
                ' then moved by half that distance plus the bend radius, which is 0 for a flat
                ' plate: 10 mm with no bend moves it 5 mm, and with a 3 mm bend radius it moves 8
                ' mm. A result of 0 leaves the position on the edge.
                dTmpMovePoint = GetDistanceFromOppositeFace(pDragDropHook.application, pntIZMathPoint, pntIZMathVectorNormal2, mtxPart)
                If dTmpMovePoint > 0 Then
                    m_cVecPosition.MoveAlongVector(hitPointStartFace, ((dTmpMovePoint / 2) + dCylRadius))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True if the bolt is dropped on a boss thread.
    ''' </summary>
    ''' <param name="objPart">Part of the drop face</param>
    Private Function IsDroppedOnBossThread(ByVal objPart As Object) As Boolean
        ' Returns True as soon as a history shape's first variable component is named BossThread;
        ' a part with no history, or any error, gives False.
        Dim bIsBossThread As Boolean = False
        Try
            For iTer As Integer = 1 To objPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count
                Dim objTmpShape As Object = objPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(iTer)
                If objTmpShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count > 0 Then
                    Dim objTmpVariable As Object = objTmpShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
                    If objTmpVariable.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).value = "BossThread" Then
                        bIsBossThread = True
                        Exit For
                    End If

                End If
            Next
        Catch ex As Exception
        End Try
        Return bIsBossThread
    End Function

    ''' <summary>
    ''' Returns the width of the shape's first size box. Errors go to the caller; setPositionOnEdge
    ''' skips them through On Error Resume Next.
    ''' </summary>
    Private Function GetSizeBoxWidth(ByVal objIShape As Object) As Double
        Dim objTSizeBox As Object = objIShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSizeBox).Item(1)
        Return objTSizeBox.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.triWidth).Value
    End Function

    ''' <summary>
    ''' Stands the fastener on a face: the rotation carries +Z at the origin onto the hit normal at
    ''' the pick point, and mtxIC then moves it into the parent frame. A normal of (0,0,1) needs no
    ''' turn and gives angle 0, while (0,0,-1) gives a half turn.
    ''' </summary>
    Private Sub setPositionOnFace(ByVal hook As Object, ByVal mtxIC As ICAOCommon.ICMatrix4d)
        Dim locaXPoint As ICAOCommon.ICVector4d

        Dim dNx, dNy, dNz As Double
        Dim dXAP, dYAP, dZAP As Double
        Dim vnAxisD As ICAOCommon.ICVector4d

        locaXPoint = New ICAOCommon.ICVector4d
        System.Diagnostics.Debug.Print(hook.HitElement.PersID)
        dXAP = hook.HitElement.PickPointX
        dYAP = hook.HitElement.PickPointY
        dZAP = hook.HitElement.PickPointZ
        locaXPoint.SetPosition(dXAP, dYAP, dZAP)

        dNx = hook.HitNormalX(hook.ShapePath.Count)
        dNy = hook.HitNormalY(hook.ShapePath.Count)
        dNz = hook.HitNormalZ(hook.ShapePath.Count)

        vnAxisD = New ICAOCommon.ICVector4d
        vnAxisD.SetPosition(dNx, dNy, dNz)
        vnAxisD.Normalize()

        Dim AxisZ As New ICAOCommon.ICVector4d
        Dim zeroOrigin As New ICAOCommon.ICVector4d
        AxisZ.SetPosition(0, 0, 1)
        zeroOrigin.SetPosition(0, 0, 0)

        Dim hlmtx2 As New ICAOCommon.ICMatrix4d
        hlmtx2.SetRotationFromPtAndVecToPtAndVec(zeroOrigin, AxisZ, locaXPoint, vnAxisD)
        hlmtx2.MultiplySelfByMatrix(mtxIC)
        'HERE THE CODE TO GET THE POSITION, ROTATION AND THE ROTATION VECTOR
        Dim dXPos As Double
        Dim dYPOs As Double
        Dim dZPos As Double
        Dim dXDir As Double
        Dim dYDir As Double
        Dim dZDir As Double
        Dim dANgle As Double
        hlmtx2.GetTranslation(dXPos, dYPOs, dZPos)
        hlmtx2.GetAxisAndAngle(dXDir, dYDir, dZDir, dANgle)
        If mtxIC.IsMatrixEqual(hlmtx2) Then
            Dim cVectPosition As ICAOCommon.ICVector4d
            cVectPosition = mtxIC.MultiplyByPoint(locaXPoint)
            cVectPosition.GetPosition(dXPos, dYPOs, dZPos)
        End If
        m_cVecPosition.SetPosition(dXPos, dYPOs, dZPos)
        m_cVecRotation.SetPosition(dXDir, dYDir, dZDir)
        m_dRotAngle = dANgle

    End Sub

    ''' <summary>
    ''' Builds a matrix from a rotation (axis and angle) and a translation, then multiplies it by
    ''' size-box-to-parent transforms up the parent chain. It writes the resulting global position
    ''' and rotation back into the ByRef arguments and returns the matrix.
    ''' </summary>
    Private Function TransformLocalPosToGlobal(ByVal objShape As Object, ByRef dx As Double, ByRef dy As Double, _
                                    ByRef dz As Double, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, _
                                    ByRef drangle As Double) As ICAOCommon.ICMatrix4d
        Dim cSceneUtils As New ICAOCommon.SceneUtils
        Dim cVector4d As New ICAOCommon.ICVector4d
        Dim cMatrix4d As New ICAOCommon.ICMatrix4d
        cVector4d.X = drx
        cVector4d.Y = dry
        cVector4d.Z = drz
        cMatrix4d.SetRotationAboutArbitraryAxis(cVector4d, drangle, True)
        cMatrix4d.SetTranslation(dx, dy, dz, False)
        Dim cShape As New ICAOCommon.ICShape
        cShape.Shape = objShape
        Dim objTmpShape As Object = objShape
        Dim cTmpMatrix As ICAOCommon.ICMatrix4d
        ' The loop moves to the parent before reading a transform, so the starting shape's own
        ' transform is not applied and the input counts as relative to its parent. The transform
        ' of the shape with SystemID 0 is applied once before the loop stops.
        Do
            If objTmpShape.SystemID <> 0 Then

                objTmpShape = cSceneUtils.GetShapeParent(objTmpShape)
                cShape.Shape = objTmpShape
            End If
            cTmpMatrix = cShape.SizeboxToParentTransform
            cMatrix4d.MultiplySelfByMatrix(cTmpMatrix)
        Loop While objTmpShape.SystemID <> 0
        cMatrix4d.GetTranslation(dx, dy, dz)
        cMatrix4d.GetAxisAndAngle(drx, dry, drz, drangle)
        Return cMatrix4d
    End Function

    ''' <summary>
    ''' Returns the EndPoint of the Edge of the drop face, or the point between the start and end point at the distance from the start point
    ''' In the middle.
    ''' </summary>
    ''' <param name="cIZBodyEdge">Parameter IZBodyEdge</param>
    ''' <param name="lEdgeID">Edge PersistentID</param>
    ''' <param name="iPoint">Iditifier of the retrieved point known as 0 Start, 1 Mid, 2 End</param>
    ''' <param name="dOffset">Offset point default 0.00</param>
    ''' <returns>ICVector4d with x, y, z cordinates of the point</returns>
    Private Function getEdgePoint(ByVal cIZBodyEdge As IZBodyEdge, ByVal lEdgeID As Long, ByVal iPoint As Integer, ByVal dOffset As Double) As ICAOCommon.ICVector4d
        ' Returns an edge point in millimetres: the start for iPoint 0, the mid for 1 and the end
        ' for any other value. A nonzero offset moves the start and mid forward along the returned
        ' direction and the end backward. For an edge from 0 to 0.1 m along X with direction +X
        ' and offset 5, the start becomes 5 mm and the end 95 mm.
        Dim pntIZMathPoint As ZMathPoint = Nothing
        Dim pntIZMathVectorNormal1 As ZMathVector = Nothing
        Dim hitPointEdge As New ICAOCommon.ICVector4d
        Dim vectNormalTmp As New ICAOCommon.ICVector4d
        If iPoint = 0 Then
            cIZBodyEdge.GetEdgeStartInfo(lEdgeID, pntIZMathPoint, pntIZMathVectorNormal1)
            hitPointEdge.SetPosition(pntIZMathPoint.X * 1000, pntIZMathPoint.Y * 1000, pntIZMathPoint.Z * 1000)
            If dOffset <> 0 Then
                vectNormalTmp.SetPosition(pntIZMathVectorNormal1.X, pntIZMathVectorNormal1.Y, pntIZMathVectorNormal1.Z)
                hitPointEdge.MoveAlongVector(vectNormalTmp, dOffset)
            End If
            Return hitPointEdge
        ElseIf iPoint = 1 Then
            cIZBodyEdge.GetEdgeMidInfo(lEdgeID, pntIZMathPoint, pntIZMathVectorNormal1)
            hitPointEdge.SetPosition(pntIZMathPoint.X * 1000, pntIZMathPoint.Y * 1000, pntIZMathPoint.Z * 1000)
            If dOffset <> 0 Then
                vectNormalTmp.SetPosition(pntIZMathVectorNormal1.X, pntIZMathVectorNormal1.Y, pntIZMathVectorNormal1.Z)
                hitPointEdge.MoveAlongVector(vectNormalTmp, dOffset)
            End If
            Return hitPointEdge
        Else
            cIZBodyEdge.GetEdgeEndInfo(lEdgeID, pntIZMathPoint, pntIZMathVectorNormal1)
            hitPointEdge.SetPosition(pntIZMathPoint.X * 1000, pntIZMathPoint.Y * 1000, pntIZMathPoint.Z * 1000)
            If dOffset <> 0 Then
                vectNormalTmp.SetPosition(pntIZMathVectorNormal1.X, pntIZMathVectorNormal1.Y, pntIZMathVectorNormal1.Z)
                hitPointEdge.MoveAlongVector(vectNormalTmp, -dOffset)
            End If
            Return hitPointEdge
        End If
    End Function

    ''' <summary>
    ''' Converts a point into the coordinate system of the given parent shape
    ''' </summary>
    ''' <param name="cParent">Parent shape</param>
    ''' <param name="cIntPoint">Point to convert</param>
    ''' <returns>The converted point</returns>
    Private Function convertPointToParent(ByVal cParent As Object, ByVal cIntPoint As ICAOCommon.ICVector4d) As ICAOCommon.ICVector4d
        ' Gathers the size-box-to-parent transforms from cParent up to the shape with SystemID 0,
        ' then applies their inverses from the top down. A point in top-level coordinates thus
        ' ends up in cParent's own frame. For cParent inside a group under the root, the point
        ' goes through inv(root), then inv(group), then inv(cParent).
        Dim cTmpVector As New ICAOCommon.ICVector4d
        cTmpVector.Copy(cIntPoint)
        Dim cShape As New ICAOCommon.ICShape
        Dim dMat As ICAOCommon.ICMatrix4d
        Dim cSceneUtils As New ICAOCommon.SceneUtils
        Dim cArray As New ArrayList
        cShape.Shape = cParent
        dMat = cShape.SizeboxToParentTransform
        cArray.Add(dMat)
        Do
            If cParent.SystemID <> 0 Then

                cParent = cSceneUtils.GetShapeParent(cParent)
                cShape.Shape = cParent
            End If
            dMat = cShape.SizeboxToParentTransform
            cArray.Add(dMat)
        Loop While cParent.SystemID <> 0

        cSceneUtils = Nothing
        cShape = Nothing
        For iTmp As Integer = cArray.Count - 1 To 0 Step -1
            dMat = CType(cArray(iTmp), ICAOCommon.ICMatrix4d)
            ' Invert works on each stored matrix in place, immediately before it is applied to the
            ' point.
            dMat.Invert()
            cTmpVector = dMat.MultiplyByPoint(cTmpVector)
        Next
        Return cTmpVector
    End Function
#End Region

End Class
