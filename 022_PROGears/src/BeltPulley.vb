' Builds and rebuilds a belt part wrapped round two or more pulley parts in an IronCAD scene, and
' is exposed as a COM class. New belts start from BeltCommand or StartBeltPlacementCMD, which
' collect pulleys, record the first pulley's placement in CreateBeltCmd and hand this object to a
' dialog. Existing belts start from DblClick, where RebuildBelt reads the stored data back with
' GetData. Create and RebuildBelt both end in CreateInPart, which empties the part, calls
' CreateComponent to turn each pulley into a Circle in the first pulley's local frame, and draws
' the outline with CreateProfile or CreateProfileMulti. m_objPulleys, the m_cVec fields and
' m_iUnit must be set before CreateComponent runs; m_dblBeltLength is written while drawing and
' read afterwards by SetData and setBOMInformations.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices

Imports interop.ICApiIronCAD
Imports ICAOCommon
Imports System.Diagnostics

<Guid("B449749C-3877-4184-90E5-67CFE9012487"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("PROGear.BeltPulley")> _
Public Class BeltPulley
    ''' <summary>
    ''' Host API object. BeltCommand and DblClick set it; GetData needs it to look pulleys up by
    ''' element id.
    ''' </summary>
    Dim m_cIZBase As IZBaseApp
    Dim m_objPage As Object
    ''' <summary>
    ''' Pulley shapes in belt order. Entry 0 is the reference pulley: its global matrix gives the
    ''' belt's origin and rotation, and its unit and widths size the belt.
    ''' </summary>
    Dim m_objPulleys() As Object
    ''' <summary>
    ''' The belt's own shape. Create adds it and RebuildBelt receives it; CreateInPart deletes and
    ''' rebuilds everything inside it.
    ''' </summary>
    Dim m_objShapePart As Object
    ''' <summary>
    ''' Element form of m_objShapePart, used for BOM and custom properties; setBOMInformations fills
    ''' it on demand when it is Nothing.
    ''' </summary>
    Dim m_cIZElement As IZElement
    Dim m_cVecPos As ICAOCommon.ICVector4d ' position of the Belt Pack (at beginning)
    Dim m_cVecRot As ICAOCommon.ICVector4d ' rotation of the pack (at beginning)
    Dim m_dRotAngle As Double ' angle of rotation of the Belt Pack (at beginning)
    ''' <summary>
    ''' Radial thickness of the belt band, added to each circle radius for the outer edge. It is in
    ''' m_iUnit, and CreateComponent turns 0 into 1.
    ''' </summary>
    Dim m_dblThickness As Double
    ''' <summary>
    ''' Total belt length in m_iUnit. The profile routines compute it while drawing; it goes to
    ''' double slot 6, to a custom property and into the &lt;L&gt; tag.
    ''' </summary>
    Dim m_dblBeltLength As Double
    Dim m_strPasso As String ' passo
    Dim m_iLargCinghia As Integer ' larghezza della cinghia
    Dim m_strType As String ' 1 = trapezoidale (default), 2 = profilo a sezione variabile come i variatori
    Dim m_strCode As String
    Dim m_strPartNumber As String
    Dim m_strDescr As String
    Dim m_strMaterial As String             ' material
    Dim m_strDesCode As String              ' expression code
    Dim m_strDataFile As String             ' datafile to use (NOT USED IN THIS VERSION)
    Dim m_bAddToBOM As Boolean
    Dim m_bUsePNPrefix As Boolean
    Dim m_strPNPrefix As String
    Dim m_iAutoPartNumber As Integer
    Dim m_bSetPartNameUsingDescr As Boolean
    ''' <summary>
    ''' Custom property title/value pairs. Slots 0 to 2 always get the belt's length, pitch and
    ''' width in setBOMInformations; the other non-empty slots are copied to the part as they stand.
    ''' </summary>
    Dim m_tDCustoms() As tCustomData
    ''' <summary>
    ''' Density written to the part multiplied by 1000 when positive; 0 keeps the part's own
    ''' density.
    ''' </summary>
    Dim m_dblDensity As Double
    ''' <summary>
    ''' Unit of the reference pulley's table. Circle centres, radii, thickness and belt length are
    ''' all kept in it; only coordinates handed to the profile are converted to system units.
    ''' </summary>
    Dim m_iUnit As UnitUtils.ICUnit

    ''' <summary>
    ''' Same GUID as the class attribute, given to SetGearBehavior when the part is rebuilt.
    ''' </summary>
    Const CLASS_ID As String = "{B449749C-3877-4184-90E5-67CFE9012487}"

    ''' <summary>
    ''' Working list of pulley circles in the belt's local XY plane. CreateComponent builds it,
    ''' ReorderCircles may rewrite it, and it is dropped once the profile is drawn.
    ''' </summary>
    Dim m_cCircles() As Circle

    Public Property IZBaseApp() As IZBaseApp
        Get
            Return m_cIZBase
        End Get
        Set(ByVal Value As IZBaseApp)
            m_cIZBase = Value
        End Set
    End Property
    Public Property ICPage() As Object
        Get
            Return m_objPage
        End Get
        Set(ByVal Value As Object)
            m_objPage = Value
        End Set
    End Property
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property
    ''' <summary>
    ''' Setting this replaces the list that CreateComponent, SetData and the placement code walk;
    ''' entry 0 must be the reference pulley.
    ''' </summary>
    Public Property Pulleys() As Object()
        Get
            Return m_objPulleys
        End Get
        Set(ByVal Value As Object())
            m_objPulleys = Value
        End Set
    End Property
    Public Property Thickness() As Double
        Get
            Return m_dblThickness
        End Get
        Set(ByVal Value As Double)
            m_dblThickness = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only: only the profile routines and GetData change the value behind it.
    ''' </summary>
    Public ReadOnly Property Length() As Double
        Get
            Return m_dblBeltLength
        End Get
    End Property
    Public Property Type() As String
        Get
            Return m_strType
        End Get
        Set(ByVal Value As String)
            m_strType = Value
        End Set
    End Property
    Public Property Code() As String
        Get
            Return m_strCode
        End Get
        Set(ByVal Value As String)
            m_strCode = Value
        End Set
    End Property
    Public Property Passo() As String
        Get
            Return m_strPasso
        End Get
        Set(ByVal Value As String)
            m_strPasso = Value
        End Set
    End Property
    Public Property LarghezzaCinghia() As Integer
        Get
            Return m_iLargCinghia
        End Get
        Set(ByVal Value As Integer)
            m_iLargCinghia = Value
        End Set
    End Property
    Public Property Density() As Double
        Get
            Return m_dblDensity
        End Get
        Set(ByVal Value As Double)
            ' Zero or negative values are ignored, so the previous density stays.
            If Value > 0 Then m_dblDensity = Value
        End Set
    End Property
    Public Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(ByVal Value As Boolean)
            m_bSetPartNameUsingDescr = Value
        End Set
    End Property
    Public Property CodeConf() As String
        Get
            Return m_strDesCode
        End Get
        Set(ByVal Value As String)
            m_strDesCode = Value
        End Set
    End Property
    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal Value As String)
            m_strDescr = Value
        End Set
    End Property
    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property
    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property
    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property
    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property
    Public Property CustomData() As ICAOCommon.tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal Value As ICAOCommon.tCustomData())
            m_tDCustoms = Value
        End Set
    End Property
    ''' <summary>
    ''' A right-click with more than one selected item uses the selected pulleys directly. Any other
    ''' case, a selection of fewer than two pulleys, or an exception opens the pulley selection
    ''' dialog instead.
    ''' </summary>
    Public Sub StartBeltPlacementCMD(ByVal objSelection As Object, ByVal bRightButtonDown As Boolean)
        Dim w32Parent As Win32HWNDWrapper
        Dim dlgSelect As dlgSelectPulleys
        Dim iHwnd As Integer
        Try
            If bRightButtonDown = True Then
                ' objSelection is a late-bound, one-based collection of the selected shapes.
                If objSelection.count > 1 Then
                    Dim j As Integer = 0
                    For i As Integer = 1 To objSelection.count
                        If isPulley(objSelection.Item(i)) = True Then
                            ' Each ReDim Preserve sets the length to j + 1, so when any pulley is
                            ' found the array ends with exactly the pulleys picked, in selection
                            ' order.
                            ReDim Preserve m_objPulleys(j)
                            m_objPulleys(j) = objSelection.Item(i)
                            j = j + 1
                        End If
                    Next

                    If Not m_objPulleys Is Nothing Then
                        ' At least two pulleys are needed to wrap a belt; returning here skips the
                        ' selection dialog. CreateBeltCmd runs inside this Try, so its failures
                        ' also fall through to the dialog.
                        If m_objPulleys.Length > 1 Then
                            CreateBeltCmd()
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        dlgSelect = New dlgSelectPulleys
        ' The host window handle is wrapped so the dialog is owned by the host window; Show(owner)
        ' is modeless, so this method returns at once.
        iHwnd = m_objPage.application.hwnd
        w32Parent = New Win32HWNDWrapper(iHwnd)
        ' The dialog gets this instance and works through its properties and methods.
        dlgSelect.Belt = Me
        dlgSelect.Show(w32Parent)
    End Sub
    ''' <summary>
    ''' The toolbar's belt command: the licence check of the belt drop (Placement.OnDragDropCreateBelt),
    ''' then the running host's active page and its selected shapes. Two or more selected pulleys
    ''' are wrapped directly; otherwise the pulley selection dialog opens.
    ''' </summary>
    Public Sub BeltCommand()
        ' Gets the application object through COM by its ProgID; its ZIronCADApp gives the API
        ' object the licence check needs.
        Dim objApp As Object = CreateObject("IronCAD.Application")
        m_cIZBase = objApp.ZIronCADApp
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lRet As Long
        Dim lProcessBits As Long
        Dim bIsLic As Boolean = False
        ' Two licence paths: the add-in build asks the host, any other build checks a licence file
        ' beside the application. This command accepts only the two Pro licence kinds.
        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROMain.IPROLic.LicenseAddinType.Of_Pro_Lic, IPROMain.IPROLic.LicenseAddinType.Of_Pro_XT_Lic
                    bIsLic = True
            End Select
        Else
            cIPROLic.SilentMode = False
            ' lProcessBits is an output argument filled by verifyLicense.
            lRet = cIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lProcessBits)
            ' The licence counts as valid only when the return value minus the process bits equals
            ' this fixed constant.
            bIsLic = (lRet - lProcessBits) = 15061985
        End If
        ' The licence object is released before the command continues.
        cIPROLic = Nothing
        If bIsLic = False Then
            Exit Sub
        End If
        BeltCommandAfterLicence(objApp)
    End Sub

    ''' <summary>The toolbar's belt command after its licence check (m_cIZBase set).</summary>
    Friend Sub BeltCommandAfterLicence(ByVal objApp As Object)
        m_objPage = objApp.ActivePage
        ' The flag is passed as True so StartBeltPlacementCMD tries the selected shapes first.
        StartBeltPlacementCMD(m_objPage.SelectedItems(SITYPE_SHAPE), True)
    End Sub
    ''' <summary>
    ''' A shape is a pulley when it is a part whose first variables component holds this tag in
    ''' definition slot 1. SetData writes "PROGears.PulleyBelt" into the same slot, so a belt does
    ''' not match.
    ''' </summary>
    Public Function isPulley(ByVal objShape As Object) As Boolean
        Dim bRet As Boolean = False
        Dim objCmp As Object
        ' Non-parts, and parts with no variables component, return False without reading any
        ' variable.
        If objShape.Type = IronCADCOMInterop.EyeShapeTypes.eyeShapeTypePart Then
            If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentVariables).Count > 0 Then
                objCmp = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentVariables).Item(1)
                If objCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 1).Value = "PROGears.Pulley" Then
                    bRet = True
                Else

                End If
            Else

            End If
        Else

        End If
        isPulley = bRet
    End Function
    ''' <summary>
    ''' Records the first pulley's global placement as the belt's origin and rotation, then opens
    ''' the belt dialog. Create and CreateComponent later read these fields.
    ''' </summary>
    Public Sub CreateBeltCmd()
        m_cVecPos = New ICAOCommon.ICVector4d
        m_cVecRot = New ICAOCommon.ICVector4d
        Dim cIZMatrix As ICAOCommon.ICMatrix4d
        Dim x As Double, y As Double, z As Double
        Dim dblX As Double, dblY As Double, dblZ As Double

        ' This call stands outside the Try; any failure here reaches the caller.
        cIZMatrix = Utils.GetElementGlobalMatrix(m_objPulleys(0))

        Try
            cIZMatrix.GetTranslation(dblX, dblY, dblZ)
            ' The rotation is kept as axis plus angle, the form SetShapeRotation and
            ' RotateAboutArbitraryAxis take.
            cIZMatrix.GetAxisAndAngle(x, y, z, m_dRotAngle)
            m_cVecPos.SetPosition(dblX, dblY, dblZ)
            m_cVecRot.SetPosition(x, y, z)

            Dim w32Parent As Win32HWNDWrapper
            Dim dlgBelt As dlgPulleyBelt
            dlgBelt = New dlgPulleyBelt
            Dim iHwnd As Integer
            iHwnd = m_objPage.application.hwnd
            w32Parent = New Win32HWNDWrapper(iHwnd)
            dlgBelt.Belt = Me
            dlgBelt.Show(w32Parent)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handler for a double-click on a belt part; x and Y are not read. The licence check differs
    ''' from BeltCommand: other licence kinds are accepted, and the file check runs silently.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

        Dim cLic As New IPROMain.IPROLic
        Dim licSerial As Long = 0
        Dim licDate As Long = 0
        Dim bLic As Boolean = False

        Dim objApp As Object = objPart.application

        ' Cleared first so the second Try can tell whether ZIronCADApp worked before falling back
        ' to ZInovateApp.
        m_cIZBase = Nothing
        Try
            m_cIZBase = objApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBase Is Nothing Then
                m_cIZBase = objApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        ' Only the module-only and all-master add-in licence kinds enable the rebuild.
        If cLic.IsIronCADAddinVersion() Then
            cLic.SilentMode = False
            Select Case cLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROMain.IPROLic.LicenseAddinType.ADDIN_SPECIFIC_MODULEONLY
                    bLic = True
                Case IPROMain.IPROLic.LicenseAddinType.ADDIN_ALLMASTER_ENABLED
                    bLic = True
                Case Else
                    bLic = False
            End Select
        Else
            ' File check without dialogs; licDate is filled by verifyLicense.
            cLic.SilentMode = True
            licSerial = cLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", licDate)
            ' Same fixed-constant test as BeltCommand.
            If licSerial - licDate = 15061985 Then
                bLic = True
            Else
                bLic = False
            End If
        End If

        If bLic = False Then
            Exit Sub
        End If
        RebuildBelt(objPart)
    End Sub

    ''' <summary>The double-click after its licence check (m_cIZBase set): rebuilds the belt round its pulleys.</summary>
    Friend Sub RebuildBelt(ByVal objPart As Object)
        ' The page is taken from the part itself, so the command works on whichever page holds the
        ' belt.
        m_objShapePart = objPart
        m_objPage = m_objShapePart.page


        ' GetData must run first: it restores m_objPulleys from the stored ids, and the lines
        ' below index m_objPulleys(0). GetBOMInformation then reloads the BOM and custom fields,
        ' which CreateInPart writes back.
        GetData(m_objShapePart)
        GetBOMInformation()

        m_cVecPos = New ICAOCommon.ICVector4d
        m_cVecRot = New ICAOCommon.ICVector4d
        Dim dAxisX As Double, dAxisY As Double, dAxisZ As Double
        Dim dblX As Double, dblY As Double, dblZ As Double
        Dim cIZMatrix As ICAOCommon.ICMatrix4d
        ' Needs at least one pulley restored by GetData.
        cIZMatrix = Utils.GetElementGlobalMatrix(m_objPulleys(0))

        cIZMatrix.GetTranslation(dblX, dblY, dblZ)
        cIZMatrix.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, m_dRotAngle)
        m_cVecPos.SetPosition(dblX, dblY, dblZ)
        m_cVecRot.SetPosition(dAxisX, dAxisY, dAxisZ)

        ' The belt part is moved to the reference pulley's current placement, so a belt follows
        ' pulleys that moved since it was last built.
        Utils.SetShapePosition(m_objShapePart, m_cVecPos.X, m_cVecPos.Y, m_cVecPos.Z)
        Utils.SetShapeRotation(m_objShapePart, m_cVecRot.X, m_cVecRot.Y, m_cVecRot.Z, m_dRotAngle)

        ' Redraws the belt inside the existing part; the part itself is kept.
        CreateInPart()

    End Sub
    ''' <summary>
    ''' Adds a new assembly shape for the belt to the page's scene, places it at the reference
    ''' pulley, builds it, and moves it under the reference pulley's parent assembly when there is
    ''' one. Returns whether the geometry came out valid.
    ''' </summary>
    Public Function Create() As Boolean
        Dim cUtils As New ICAOCommon.SceneUtils
        Dim objHistory As Object
        Dim objShape As Object
        ' The page's top shape; its history is where the new belt shape is added.
        objShape = m_objPage.shape
        objHistory = cUtils.GetShapeHistory(objShape)
        m_objShapePart = objHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeTypeAssembly).Add
        ' The part must sit at the reference pulley before CreateInPart, because CreateComponent
        ' draws the circles relative to that pulley at the part's origin.
        Utils.SetShapePosition(m_objShapePart, m_cVecPos.X, m_cVecPos.Y, m_cVecPos.Z)
        Utils.SetShapeRotation(m_objShapePart, m_cVecRot.X, m_cVecRot.Y, m_cVecRot.Z, m_dRotAngle)
        Dim bRet As Boolean = CreateInPart()
        cUtils = Nothing

        ' Reparenting comes after the build. A failure there leaves the belt where it was and does
        ' not change the result.
        m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        Try
            Dim o As IZElement = Utils.XformShapeToIZElement(m_objPulleys(0))
            Dim cParent As IZElement = o.GetParent()
            ' Only an assembly parent adopts the belt; for any other parent it stays at the scene
            ' level.
            If cParent.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cParentIZAss As IZAssembly
                cParentIZAss = cParent
                cParentIZAss.AddChild(m_cIZElement)
                m_objPage.update()
            End If
        Catch ex As Exception
        End Try

        Return bRet
    End Function
    ''' <summary>
    ''' Rebuilds the belt part from scratch: empties its history, builds the extrusion, stores the
    ''' data block, and refreshes the BOM fields. Returns the validity reported by CreateComponent.
    ''' </summary>
    Public Function CreateInPart() As Boolean
        Dim objHistory As Object
        Dim objShapeHistory As Object
        Dim objShapes As Object
        Dim nShapes As Integer
        Dim nIndx As Integer
        Dim objShape As Object
        Dim bValid As Boolean

        ' Resets the part's behaviour before its contents are replaced; SetGearBehavior sets it
        ' again at the end.
        Utils.ResetShapeBehavior(m_objShapePart)

        objHistory = New ICAOCommon.SceneUtils
        objShapeHistory = objHistory.GetShapeHistory(m_objShapePart)
        objShapes = objShapeHistory.Shapes
        nShapes = objShapes.Count
        ' Deletes from Count down to 1, so each removal does not shift the indices still to be
        ' visited.
        For nIndx = nShapes To 1 Step -1
            objShape = objShapes.Item(nIndx)
            If Not (objShape Is Nothing) Then
                objHistory.DeleteShape(objShape)
            End If
        Next
        objHistory = Nothing

        ' CreateComponent comes before SetData because it computes m_dblBeltLength and m_iUnit,
        ' which SetData stores.
        bValid = CreateComponent()
        SetData(m_objShapePart)

        ' An invalid build suppresses the part instead of removing it, so its stored data stays
        ' for a later rebuild.
        If Not bValid Then
            m_objShapePart.suppressed = True
        End If

        m_objShapePart.Page.Update()

        Utils.SetGearBehavior(m_objShapePart, CLASS_ID)
        ' Runs last so the <L> tag in the part-number expression sees the new length.
        setBOMInformations()
        CreateInPart = bValid
    End Function
    Public Sub SelectBelt()
        Try
            ' Errors are ignored; the selection is only a convenience.
            Utils.SelectShapeInScene(m_objShapePart)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a sketch extrusion named Belt to the part's first plates component and fills its cross
    ''' section with the belt outline. The extrusion depth is the reference pulley's belt width.
    ''' Returns the element's valid state.
    ''' </summary>
    Private Function CreateComponent()
        Dim objPartADV As Object
        Dim objSPart As Object

        ' One slot for the reference circle; the loop grows the array by one per further pulley.
        ReDim Preserve m_cCircles(0)

        ' Belt
        objPartADV = m_objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentPlates).Item(1)
        Const sPartName As String = "Belt"
        objSPart = objPartADV.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeTypeSketch).Add
        objSPart.Name = sPartName
        'Set the Belt Shape Component Variable 
        objSPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentVariables).Add.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 100).Value = sPartName
        ' Anchor and position at the part origin, so circle coordinates measured from the
        ' reference pulley land directly on the part, which sits at that pulley.
        Utils.SetShapeAnchorPosition(objSPart, 0, 0, 0)
        Utils.SetShapePosition(objSPart, 0, 0, 0)

        Dim cIZElm As interop.ICApiIronCAD.IZElement = Utils.XformShapeToIZElement(objSPart)
        Dim cIZExtrusion As interop.ICApiIronCAD.IZExtrudeFeature

        ' The same element seen as an extrude feature, for access to its cross-section profile.
        cIZExtrusion = cIZElm
        ' A zero thickness would make the inner and outer arcs coincide, so it becomes 1 (in
        ' m_iUnit).
        If m_dblThickness = 0 Then m_dblThickness = 1

        ' The reference pulley is read first; its unit becomes m_iUnit for every circle, the
        ' thickness and the length.
        Dim obj As New Pulley(m_objPulleys(0))
        Dim diamEsterno As Double = obj.DiamEsterno

        m_iUnit = obj.UnitOfMeasure     ' UNIT OF MEASURE USED

        ' Shifts the sketch along local Z by half the gap between the pulley and belt widths,
        ' centring the belt on the pulley. For example, pulley 30 and belt 20 give 5 in the
        ' pulley's unit, converted to scene units.
        Utils.SetShapePosition(objSPart, 0, 0, Utils.ConvertToSceneUnit(m_objPage, (obj.LarghezzaPuleggia - obj.LarghezzaCinghia) / 2, m_iUnit))
        Dim cPulleyElement As interop.ICApiIronCAD.IZElement = obj.IZElementPart
        ' Radius is half the outer diameter plus a 0.2 margin in the pulley's unit, e.g. diameter
        ' 100 gives 50.2. The reference circle sits at the origin.
        Dim cCircle As New Circle(0, 0, (diamEsterno / 2 + 0.2), cPulleyElement.Id, False)
        m_cCircles(0) = cCircle

        ' Each further pulley becomes one circle, in the order of m_objPulleys.
        For i = 1 To m_objPulleys.Length - 1
            Dim cMoves As New ICAOCommon.ICVector4d
            Dim dblX As Double, dblY As Double, dblZ As Double
            Dim cIZMatrix As ICAOCommon.ICMatrix4d
            cIZMatrix = Utils.GetElementGlobalMatrix(m_objPulleys(i))
            cIZMatrix.GetTranslation(dblX, dblY, dblZ)
            ' Offset of this pulley from the reference pulley, in scene coordinates.
            cMoves.SetPosition(dblX - m_cVecPos.X, dblY - m_cVecPos.Y, dblZ - m_cVecPos.Z)
            ' Turning by the negative reference angle about the reference axis brings the offset
            ' into the belt's local frame. Only X and Y are used afterwards, so every centre is
            ' projected onto the local XY plane.
            cMoves.RotateAboutArbitraryAxis(m_cVecRot, -m_dRotAngle)

            Dim singlePulley As New Pulley(m_objPulleys(i))
            cPulleyElement = singlePulley.IZElementPart
            Dim dbl_Diam As Double = singlePulley.DiamEsterno
            ' The offsets are in scene units (GetElementGlobalMatrix), the radii in the table's unit.
            Dim x As Double = New UnitUtils().ConvertUnits(m_objPage, cMoves.X, UnitUtils.ICUnit.icSceneUnit, m_iUnit)
            Dim y As Double = New UnitUtils().ConvertUnits(m_objPage, cMoves.Y, UnitUtils.ICUnit.icSceneUnit, m_iUnit)


            'aggiunge una posizione in vettore
            ReDim Preserve m_cCircles(m_cCircles.Length)
            ' Same 0.2 margin as the reference circle.
            cCircle = New Circle(x, y, (dbl_Diam / 2 + 0.2), cPulleyElement.Id, False)
            m_cCircles(m_cCircles.Length - 1) = cCircle
        Next
        ' Two circles give an open drive; three or more are ordered and chained. Both paths also
        ' set m_dblBeltLength.
        CreateProfile(cIZExtrusion.CrossSection)
        ' The circles are only needed while drawing; the list is dropped so the next build starts
        ' fresh.
        Array.Clear(m_cCircles, 0, m_cCircles.Length - 1)
        m_cCircles = Nothing

        Dim objShape As Object
        objShape = objSPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentExtrudeFeatures).Item(1)
        ' Sets the extrude feature's dependent variable to 0 before its thickness is set.
        objShape.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeSolidComponentVariableDependent).Value = 0
        ' Depth comes from the reference pulley's belt width, not from m_iLargCinghia.
        objShape.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeSolidComponentVariableThickness).Value = obj.LarghezzaCinghia
        objSPart.Update()
        objSPart.ResetSizeBox()
        ' The element's valid state is the return value; CreateInPart suppresses the part when it
        ' is False.
        CreateComponent = cIZElm.GetStateStatus(eZElementState.Z_VALID)
    End Function
    ''' <summary>
    ''' Pushes the part number, name, BOM fields, custom properties, material and density from the
    ''' fields onto the belt part. Always returns True; failures in the material and density step
    ''' are swallowed.
    ''' </summary>
    Public Function setBOMInformations() As Boolean
        Dim sPartNumber As String = ""
        Dim sPartName As String = ""

        ' The part number is regenerated from the expression on every call, overwriting any stored
        ' one. E.g. "B-<W>" with width 20 gives "B-20".
        m_strPartNumber = EvaluateExpressionCode(m_strDesCode)
        sPartName = m_strPartNumber
        ' The description wins over the part number as the name when the flag is set.
        If m_bSetPartNameUsingDescr Then sPartName = m_strDescr
        ' if partname is empty, do nothing.
        If sPartName <> "" Then
            m_objShapePart.name = sPartName

            ' Every link of the shape gets the same name, so all of them read alike.
            Dim links = m_objShapePart.Links
            If links Is Nothing = False Then
                For jj = 1 To links.Count
                    links.Item(jj).Name = sPartName
                Next
            End If
        End If

        If m_cIZElement Is Nothing Then
            m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        End If

        Dim cIZPart As IZPart = m_cIZElement
        cIZPart.BOMDescription = m_strDescr
        cIZPart.BOMPartNumber = m_strPartNumber
        cIZPart.IncludedInBOM = m_bAddToBOM

        If m_tDCustoms Is Nothing Then
            ' Without loaded data a 26-slot array (0 to 25) is made, so slots 0 to 2 below can be
            ' written.
            ReDim m_tDCustoms(25)
        End If

        Dim cIZCustProp As IZCustomPropMgr = m_cIZElement.CustomProperties(True)
        ' Removes item 1 Count times; each removal shifts the rest down, so the manager ends
        ' empty.
        For i = 1 To cIZCustProp.Count
            cIZCustProp.RemoveAt(1)
        Next
        cIZCustProp.AddCustomProp(My.Resources.CUSTOM_LENGTH, m_dblBeltLength)
        cIZCustProp.AddCustomProp(My.Resources.CUSTOM_PCHAIN, m_strPasso)
        cIZCustProp.AddCustomProp(My.Resources.CUSTOM_LCHAIN, m_iLargCinghia)
        ' Slots 0 to 2 are overwritten with the belt's own values, whatever GetBOMInformation
        ' loaded there.
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_LENGTH
        m_tDCustoms(0).strValue = m_dblBeltLength
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_PCHAIN
        m_tDCustoms(1).strValue = m_strPasso
        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_LCHAIN
        m_tDCustoms(2).strValue = m_iLargCinghia

        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For i = 0 To m_tDCustoms.Length - 1
                    ' Entries titled like the three belt properties are skipped so they are not
                    ' added twice; entries with an empty title or value are skipped as well.
                    If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH And _
                        m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_PCHAIN And _
                        m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LCHAIN Then
                        If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                            cIZCustProp.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue)
                        End If
                    End If
                Next
            End If
        End If

        ' Writes the data block again after the BOM update.
        SetData(m_objShapePart)

        Try
            Dim cIZPartP As IZPartProperty = m_cIZElement
            ' The current density is read first so it can be written back when no own density is
            ' set.
            Dim nval As Double = cIZPartP.MassDensity
            Try
                ' The material name is only set when the host API version, parsed by Val from its
                ' leading digits, is 10 or more; failures here are ignored.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then cIZPartP.SetMaterialName(m_strMaterial, False)
            Catch ex As Exception
            End Try

            ' A positive density is scaled by 1000, e.g. 7.85 becomes 7850; otherwise the value
            ' read above is written back unchanged.
            If m_dblDensity > 0 Then
                cIZPartP.MassDensity = m_dblDensity * 1000
            Else
                cIZPartP.MassDensity = nval
            End If

        Catch ex As Exception
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Reads the BOM description, part number, inclusion flag, custom properties and material from
    ''' the belt part into the fields. It also caches the element in m_cIZElement. Returns True when
    ''' the outer block finishes, and False by default otherwise.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Try
            Dim cIZ As IZElement
            cIZ = Utils.XformShapeToIZElement(m_objShapePart)
            Dim cIZPart As IZPart
            cIZPart = cIZ
            m_cIZElement = cIZ
            m_strDescr = cIZPart.BOMDescription
            m_strPartNumber = cIZPart.BOMPartNumber
            m_bAddToBOM = cIZPart.IncludedInBOM
            Try
                Dim cIZCustProp As IZCustomPropMgr = cIZ.CustomProperties(True)
                m_tDCustoms = Nothing
                ' 26 slots, or Count + 5 when there are more than 25 properties, e.g. 30
                ' properties give 36 slots, so every property fits.
                ReDim m_tDCustoms(25)
                If cIZCustProp.Count > 25 Then
                    ReDim m_tDCustoms(cIZCustProp.Count + 5)
                End If
                For i = 0 To cIZCustProp.Count - 1
                    Dim strTitle As String = ""
                    Dim strValue As Object = Nothing
                    cIZCustProp.GetAt(i, strTitle, strValue)
                    m_tDCustoms(i).strTitle = strTitle
                    ' A Nothing value is stored as an empty string, so the <> "" tests in
                    ' setBOMInformations work on it.
                    m_tDCustoms(i).strValue = If(strValue Is Nothing, "", strValue.ToString)
                Next
            Catch ex As Exception
            End Try
            Dim IZPartP As IZPartProperty
            Try
                IZPartP = m_cIZElement
                Dim bMatUsed As Boolean
                ' bMatUsed is read but not used; only the material name is kept.
                IZPartP.GetMaterialName(m_strMaterial, bMatUsed)
            Catch ex As Exception
            End Try
            GetBOMInformation = True
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Stores the belt data in the first variables component. GetData reads the same slots back, so
    ''' numbers and kinds must stay matched: definition 3, 4, 7, 8, 9, 10 and double 4, 5, 6, 34, 50.
    ''' Definition slot 1 holds the tag that isPulley compares.
    ''' </summary>
    Private Sub SetData(ByVal objShape)
        Dim objSCmp As Object
        ' A part without a variables component gets one, so the slots can always be written.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentVariables).Count = 0 Then
            objSCmp = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentVariables).Add
        Else
            objSCmp = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentVariables).Item(1)
        End If
        ' Slot 0 holds a fixed product tag.
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 0).Value = "IronPRO"
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 1).Value = "PROGears.PulleyBelt"
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 3).Value = m_strType
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 4).Value = m_strPasso
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 4).Value = m_iLargCinghia
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 5).Value = m_dblThickness
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 6).Value = Me.m_dblBeltLength
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 7).Value = m_strDesCode
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 8).Value = m_strCode
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 9).Value = m_strDescr
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 34).Value = Me.m_iAutoPartNumber
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 50).Value = m_iUnit
        ' Pulley ids joined with a trailing ";", e.g. "12;15;". GetData splits this string and
        ' skips entries that are not positive.
        Dim strIDs As String = ""
        Try
            For i = 0 To m_objPulleys.Length - 1
                Dim ob As Object = m_objPulleys(i)
                Dim cIZP As IZElement = Utils.XformShapeToIZElement(ob)
                strIDs = strIDs & CStr(cIZP.Id) & ";"
            Next
        Catch ex As Exception
        End Try
        ' If an id cannot be read, the ids gathered before the failure are still stored.
        objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 10).Value = strIDs
    End Sub
    ''' <summary>
    ''' Reverse of SetData: reads the same slots back into the fields and rebuilds m_objPulleys from
    ''' the stored ids. A part without a variables component leaves every field untouched.
    ''' </summary>
    Private Sub GetData(ByVal objShape)
        Dim objSCmp As Object

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentVariables).Count > 0 Then
            objSCmp = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentVariables).Item(1)
            m_strType = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 3).Value
            m_strPasso = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 4).Value
            m_iLargCinghia = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 4).Value
            m_dblThickness = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 5).Value
            m_dblBeltLength = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 6).Value
            m_strDesCode = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 7).Value
            m_strCode = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 8).Value
            m_strDescr = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 9).Value
            Dim strIDs As String = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDefinition, 10).Value

            m_iAutoPartNumber = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 34).Value
            m_iUnit = objSCmp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentVariableDouble, 50).Value

            ' An inconsistent stored unit falls back to inches, so conversions always get a
            ' definite unit.
            If m_iUnit = UnitUtils.ICUnit.UNITS_INCONSISTENT Then m_iUnit = UnitUtils.ICUnit.UNITS_INCHES

            ' "12;15;" splits into "12", "15" and "". Val of the empty entry is 0, which the test
            ' below skips.
            Dim arrIDs() As String = strIDs.Split(";"c)
            Dim ii As Integer = 0
            For i = 0 To arrIDs.Length - 1
                Dim iId As Integer = Val(arrIDs(i))
                If iId > 0 Then
                    Try
                        ' Ids are resolved in the host's active document through m_cIZBase, which
                        ' must be set before this runs.
                        Dim cIZDoc As IZSceneDoc = m_cIZBase.ActiveDoc
                        Dim cISDU As IZSceneDocUtility
                        cISDU = cIZDoc
                        Dim cIZ As IZElement = cISDU.GetElementById(iId)
                        If Not cIZ Is Nothing Then
                            ' The element is converted back to a scene shape and its instance
                            ' shape is kept. Ids no longer found are skipped, so the pulley list
                            ' can shrink.
                            Dim objS As Object = Utils.XformIZElementToTShape(objShape.page, cIZ)
                            ReDim Preserve m_objPulleys(ii)
                            m_objPulleys(ii) = objS.instanceshape
                            ii = ii + 1
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        End If
    End Sub
    'decode the belt expression code to obtain the part number
    'variables are: <W> Belt width <P> Belt Pitch <C> Chain code <L> Belt length
    Public Function EvaluateExpressionCode(ByVal strExpr As Object) As String

        Dim nPos As Integer
        Dim strExprTemp As String = CStr(strExpr)

        ' LARGHEZZA CINGHIA
        nPos = InStr(1, strExprTemp, "<W>")
        If nPos > 0 Then
            ' Str puts a leading space before a positive number; Trim removes it, so 20 becomes
            ' "20".
            Dim s As String = Trim(Str(m_iLargCinghia))
            strExprTemp = strExprTemp.Replace("<W>", s)
        End If

        ' CHAIN CODE
        nPos = InStr(1, strExprTemp, "<C>")
        If nPos > 0 Then
            Dim s As String = Trim(m_strCode)
            strExprTemp = strExprTemp.Replace("<C>", s)
        End If

        ' PASSO
        nPos = InStr(1, strExprTemp, "<P>")
        If nPos > 0 Then
            ' A decimal comma becomes a dot, so a pitch of "8,5" is written as "8.5".
            Dim s As String = Trim(m_strPasso.Replace(",", "."))
            strExprTemp = strExprTemp.Replace("<P>", s)
        End If

        ' LUNGHEZZA CINGHIA
        nPos = InStr(1, strExprTemp, "<L>")
        If nPos > 0 Then
            ' Rounded to two decimals, e.g. 1234.5678 gives 1234.57; ToString follows the current
            ' culture's number format.
            Dim s As String = Math.Round(m_dblBeltLength, 2).ToString
            strExprTemp = strExprTemp.Replace("<L>", s)
        End If
        ' Each tag is replaced wherever it appears; tags that are not present leave the text as it
        ' is.
        EvaluateExpressionCode = strExprTemp
    End Function

    ''' <summary>
    ''' With exactly two circles the belt is an open drive: m is the radius difference, l the centre
    ''' distance and d = sqrt(l² − m²) the length of each straight span. Example: radii 50 and 30
    ''' with l = 100 give m = 20 and d ≈ 97.98. l must exceed m; otherwise Math.Sqrt returns NaN.
    ''' A single circle (the other pulleys deleted) draws nothing.
    ''' </summary>
    Private Sub CreateProfile(ByVal cIZProfile As interop.ICApiIronCAD.IZProfile)
        Dim cCircleA As Circle
        Dim cCircleB As Circle

        If m_cCircles.Length = 2 Then
            Dim dRadius1 As Double
            Dim dRadius2 As Double
            dRadius1 = m_cCircles(0).Radius
            dRadius2 = m_cCircles(1).Radius
            ' A is the larger circle and B the smaller; with equal radii, circle 0 becomes B.
            If dRadius1 > dRadius2 Then
                cCircleA = m_cCircles(0)
                cCircleB = m_cCircles(1)
            Else
                cCircleA = m_cCircles(1)
                cCircleB = m_cCircles(0)
            End If

            Dim m As Double = Math.Max(dRadius1, dRadius2) - Math.Min(dRadius1, dRadius2)
            Dim l As Double
            Dim d As Double
            l = Utils.GetPointDistance(cCircleB.CenterX, cCircleB.CenterY, cCircleA.CenterX, cCircleA.CenterY)
            d = Math.Sqrt(l * l - m * m)

            Dim a As Double
            ' a is the half-angle, at B's centre, between the centre line and the tangent points
            ' on the far side, plus 90°. With d/l = 0.9798, acos gives about 11.54°, so a ≈
            ' 101.54°.
            a = Math.Acos(d / l) + Math.PI / 2
            Dim a_deg As Double = a * 180 / Math.PI
            Dim X_Circle_B As Double = 0
            Debug.Print(Utils.Atn2(cCircleA.CenterX - cCircleB.CenterX, cCircleA.CenterY - cCircleB.CenterY) * 180 / Math.PI)
            ' The direction of A seen from B, from Utils.Atn2; its degree value rotates the
            ' tangent angles with the centre line.
            X_Circle_B = Utils.Atn2(cCircleA.CenterX - cCircleB.CenterX, cCircleA.CenterY - cCircleB.CenterY)
            Dim Y_Circle_B As Double = X_Circle_B * 180 / Math.PI


            '*************RISULTATI DELLA FUNZIONE ARCTAN2(y, x)************
            'positive x axis                                    0
            'positive y axis                                    Math.PI/2
            'negative x axis                                    Math.PI
            'negative y axis                                    -Math.PI / 2

            Dim StartAngle As Double = a_deg + Y_Circle_B
            ' B's arc runs from StartAngle to EndAngle and spans 360 − 2·a_deg. With a ≈ 101.54°
            ' and a direction of 0°, that is 101.54° to 258.46°, a span of 156.92° on the smaller
            ' pulley.
            Dim EndAngle As Double = 360 - (a_deg - Y_Circle_B)
            Dim StartAngle_Rad As Double = StartAngle * Math.PI / 180
            Dim EndAngle_Rad As Double = EndAngle * Math.PI / 180
            Dim ArcLengthB As Double = 2 * Math.PI * cCircleB.Radius * (EndAngle - StartAngle) / 360
            Dim ArcLengthA As Double = 2 * Math.PI * cCircleA.Radius * (360 - (EndAngle - StartAngle)) / 360
            ' Two straight spans plus both wraps. For radii 50 and 30 with l = 100: 195.96 + 82.17
            ' (B over 156.92°) + 177.22 (A over 203.08°) ≈ 455.35 in m_iUnit.
            m_dblBeltLength = d * 2 + ArcLengthB + ArcLengthA

            ' The length above stays in m_iUnit; only the values handed to the profile are
            ' converted to system units.
            Dim B_Radius As Double = Utils.ConvertToSystemUnits(m_objPage, cCircleB.Radius, m_iUnit)
            Dim A_Radius As Double = Utils.ConvertToSystemUnits(m_objPage, cCircleA.Radius, m_iUnit)
            Dim B_Thick As Double = Utils.ConvertToSystemUnits(m_objPage, m_dblThickness, m_iUnit)

            Dim P1(1) As Double
            Dim P2(1) As Double
            P1(0) = Utils.ConvertToSystemUnits(m_objPage, cCircleB.CenterX, m_iUnit)
            P1(1) = Utils.ConvertToSystemUnits(m_objPage, cCircleB.CenterY, m_iUnit)

            'pick up top point on left arc, at the top, on external radius  --> EXTERNAL ARC CREATION
            cIZProfile.CreateArc(P1, B_Radius, StartAngle_Rad, EndAngle_Rad)
            'pick up top point on left arc, at the top, on internal radius  --> INTERNAL ARC CREATION
            cIZProfile.CreateArc(P1, B_Radius + B_Thick, StartAngle_Rad, EndAngle_Rad)

            Dim Px As Double, Py As Double

            'TOP LINE CREATION
            Utils.MovePointAtDistanceAndAngle(cCircleB.CenterX, cCircleB.CenterY, cCircleB.Radius, StartAngle, Px, Py)
            P1(0) = Utils.ConvertToSystemUnits(m_objPage, Px, m_iUnit)
            P1(1) = Utils.ConvertToSystemUnits(m_objPage, Py, m_iUnit)
            Utils.MovePointAtDistanceAndAngle(cCircleA.CenterX, cCircleA.CenterY, cCircleA.Radius, StartAngle, Px, Py)
            P2(0) = Utils.ConvertToSystemUnits(m_objPage, Px, m_iUnit)
            P2(1) = Utils.ConvertToSystemUnits(m_objPage, Py, m_iUnit)
            cIZProfile.CreateLine(P1, P2)
            ' The same line moved out by the thickness forms the outer edge of the band.
            Utils.MovePointAtDistanceAndAngle(cCircleB.CenterX, cCircleB.CenterY, cCircleB.Radius + m_dblThickness, StartAngle, Px, Py)
            P1(0) = Utils.ConvertToSystemUnits(m_objPage, Px, m_iUnit)
            P1(1) = Utils.ConvertToSystemUnits(m_objPage, Py, m_iUnit)
            Utils.MovePointAtDistanceAndAngle(cCircleA.CenterX, cCircleA.CenterY, cCircleA.Radius + m_dblThickness, StartAngle, Px, Py)
            P2(0) = Utils.ConvertToSystemUnits(m_objPage, Px, m_iUnit)
            P2(1) = Utils.ConvertToSystemUnits(m_objPage, Py, m_iUnit)
            cIZProfile.CreateLine(P1, P2)

            ' A's two arcs take the angles in the opposite order to B's.
            P2(0) = Utils.ConvertToSystemUnits(m_objPage, cCircleA.CenterX, m_iUnit)
            P2(1) = Utils.ConvertToSystemUnits(m_objPage, cCircleA.CenterY, m_iUnit)
            cIZProfile.CreateArc(P2, A_Radius, EndAngle_Rad, StartAngle_Rad)
            cIZProfile.CreateArc(P2, A_Radius + B_Thick, EndAngle_Rad, StartAngle_Rad)


            ' The second straight span uses EndAngle on both circles, again drawn at the inner
            ' radius and then at radius plus thickness.
            Utils.MovePointAtDistanceAndAngle(cCircleA.CenterX, cCircleA.CenterY, cCircleA.Radius, EndAngle, Px, Py)
            P1(0) = Utils.ConvertToSystemUnits(m_objPage, Px, m_iUnit)
            P1(1) = Utils.ConvertToSystemUnits(m_objPage, Py, m_iUnit)
            Utils.MovePointAtDistanceAndAngle(cCircleB.CenterX, cCircleB.CenterY, cCircleB.Radius, EndAngle, Px, Py)
            P2(0) = Utils.ConvertToSystemUnits(m_objPage, Px, m_iUnit)
            P2(1) = Utils.ConvertToSystemUnits(m_objPage, Py, m_iUnit)
            cIZProfile.CreateLine(P1, P2)
            Utils.MovePointAtDistanceAndAngle(cCircleA.CenterX, cCircleA.CenterY, cCircleA.Radius + m_dblThickness, EndAngle, Px, Py)
            P1(0) = Utils.ConvertToSystemUnits(m_objPage, Px, m_iUnit)
            P1(1) = Utils.ConvertToSystemUnits(m_objPage, Py, m_iUnit)
            Utils.MovePointAtDistanceAndAngle(cCircleB.CenterX, cCircleB.CenterY, cCircleB.Radius + m_dblThickness, EndAngle, Px, Py)
            P2(0) = Utils.ConvertToSystemUnits(m_objPage, Px, m_iUnit)
            P2(1) = Utils.ConvertToSystemUnits(m_objPage, Py, m_iUnit)
            cIZProfile.CreateLine(P1, P2)
        ElseIf m_cCircles.Length > 2 Then
            ReorderCircles()
            CreateProfileMulti(cIZProfile)

        End If

    End Sub
    ''' <summary>
    ''' Keeps m_cCircles(0), the reference pulley, first and orders the rest so consecutive circles
    ''' can be joined by tangents. Circles in a row, or already counter-clockwise, skip the sort.
    ''' </summary>
    Private Sub ReorderCircles()

        ' VERIFICA SE I CENTRI GIACCIONO SULLO STESSO ASSE PRIMA DI CALCOLARE I PERCORS DEI CENTRI
        If AreCirclesOnTheSameAxis() Then
            ' AreCirclesOnTheSameAxis has already rewritten m_cCircles in path order when it
            ' returns True.
            Exit Sub
        End If

        ' VERIFICA SE I CERCHI SONO GIA' IN SEQUENZA DI SENSO ANTIORARIO PRIMA DI PROCEDERE AL RIORDINO
        If AreCounterClockWiseOrder() Then
            Exit Sub
        End If


        Debug.Print("*** Prima ***")
        For i = 0 To m_cCircles.Length - 1
            Debug.Print(m_cCircles(i).ElementID)
        Next

        Try
            Dim pCom As New ClassClockWiseComparer(m_cCircles)
            ' Sorting starts at index 1 with length − 1, so the reference circle stays first; the
            ' comparer ranks the others around the centroid of all centres.
            Array.Sort(m_cCircles, 1, m_cCircles.Length - 1, pCom)
        Catch ex As Exception

        End Try

        Debug.Print("*** Dopo ***")
        For i = 0 To m_cCircles.Length - 1
            Debug.Print(m_cCircles(i).ElementID)
        Next
    End Sub
    ''' <summary>
    ''' Checks whether every centre lies within 0.01 of the segment joining the two centres farthest
    ''' apart. If one does not, it returns False and the order is left unchanged. Otherwise it
    ''' rewrites m_cCircles as a path along that line and returns True.
    ''' </summary>
    Private Function AreCirclesOnTheSameAxis() As Boolean
        Dim bRet As Boolean = False

        '1) trova la coppia di cerchi con i centri piu' distanti
        Dim iID_1 As Integer
        Dim iID_2 As Integer
        Dim dDistFirst As Double
        Dim dMinDist As Double
        iID_1 = -1
        iID_2 = -1
        ' Starts very negative so the first pair is always taken; despite its name the variable
        ' ends as the largest distance.
        dMinDist = -1.0E+18
        Dim startX_Circle_A As Double
        Dim startY_Circle_A As Double
        Dim endX_Circle_A As Double
        Dim endY_Circle_A As Double
        Dim angle As Double

        For i = 0 To m_cCircles.Length - 1
            For j = i + 1 To m_cCircles.Length - 1
                dDistFirst = Utils.GetPointDistance(m_cCircles(i).CenterX, m_cCircles(i).CenterY, m_cCircles(j).CenterX, m_cCircles(j).CenterY)
                ' Strict comparison keeps the first of equally distant pairs.
                If dDistFirst > dMinDist Then
                    iID_1 = i
                    iID_2 = j
                    dMinDist = dDistFirst
                End If
            Next
        Next

        angle = Utils.GetAngleBetweenTwoPoints(m_cCircles(iID_1).CenterX, m_cCircles(iID_1).CenterY, m_cCircles(iID_2).CenterX, m_cCircles(iID_2).CenterY)
        ' Both branches make iID_1 the end circle the walk starts from and angle the direction the
        ' first walk follows from it. The else branch takes the other end and turns the direction
        ' by 180°.
        If angle >= 180 Then
            startX_Circle_A = m_cCircles(iID_1).CenterX
            startY_Circle_A = m_cCircles(iID_1).CenterY
            endX_Circle_A = m_cCircles(iID_2).CenterX
            endY_Circle_A = m_cCircles(iID_2).CenterY
        Else
            startX_Circle_A = m_cCircles(iID_2).CenterX
            startY_Circle_A = m_cCircles(iID_2).CenterY
            endX_Circle_A = m_cCircles(iID_1).CenterX
            endY_Circle_A = m_cCircles(iID_1).CenterY

            iID_1 = iID_2
            angle = angle + 180
        End If


        ' The 0.01 tolerance is in m_iUnit and applies to each centre's distance from the segment.
        For i = 0 To m_cCircles.Length - 1
            Dim dX As Double
            Dim dY As Double
            Utils.GetClosestPointToSegment(startX_Circle_A, startY_Circle_A, endX_Circle_A, endY_Circle_A, m_cCircles(i).CenterX, m_cCircles(i).CenterY, dX, dY)
            Dim dDist_ As Double
            dDist_ = Utils.GetPointDistance(m_cCircles(i).CenterX, m_cCircles(i).CenterY, dX, dY)
            If dDist_ > 0.01 Then   'ToleranzaCerchi
                bRet = False
                Return bRet
            End If
        Next

        Dim arrNewOrderedCircles() As Circle
        ReDim arrNewOrderedCircles(m_cCircles.Length - 1)
        'aggiungo il piu' vicino al vettore ordinato in senso orario
        arrNewOrderedCircles(0) = m_cCircles(iID_1)
        ' The start circle is set to Nothing in the source array so the search loops skip it.
        m_cCircles(iID_1) = Nothing
        Dim iNewOrdCount As Integer = 1
        Dim jj As Integer = 0
        Dim posBiggestDist As Integer = -1


        ' First walk: from the circle added last, pick the nearest remaining circle whose
        ' direction, rounded to two decimals, equals angle, and append it. It ends when no such
        ' circle is found.
        Do
            posBiggestDist = -1


            Dim minDist As Double = 1.0E+18

            For i = 0 To m_cCircles.Length - 1
                If Not m_cCircles(i) Is Nothing Then
                    Dim dimDistLetta As Double = Utils.GetPointDistance(arrNewOrderedCircles(jj).CenterX, arrNewOrderedCircles(jj).CenterY, m_cCircles(i).CenterX, m_cCircles(i).CenterY)
                    Dim dAngleLetto As Double = Utils.GetAngleBetweenTwoPoints(arrNewOrderedCircles(jj).CenterX, arrNewOrderedCircles(jj).CenterY, m_cCircles(i).CenterX, m_cCircles(i).CenterY)
                    ' Angles are compared after rounding to two decimals, so small numeric noise
                    ' in collinear centres still matches.
                    If dimDistLetta < minDist And Math.Round(angle, 2) = Math.Round(dAngleLetto, 2) Then
                        posBiggestDist = i
                        minDist = dimDistLetta
                    End If
                End If
            Next

            If posBiggestDist >= 0 Then

                arrNewOrderedCircles(iNewOrdCount) = m_cCircles(posBiggestDist)
                iNewOrdCount = iNewOrdCount + 1
                jj = jj + 1
            End If

        Loop Until posBiggestDist < 0

        ' Second walk: among remaining circles in the same direction from the start circle, take
        ' the one farthest from the start. Each pick is cleared from the source, so the picks come
        ' in decreasing distance.
        jj = 0
        posBiggestDist = -1
        Do
            posBiggestDist = -1

            dMinDist = -1.0E+18

            'aggiungo il secondo piu' lontano in senso antiorario
            For i = 0 To m_cCircles.Length - 1
                If Not m_cCircles(i) Is Nothing Then
                    Dim dimDistLetta As Double = Utils.GetPointDistance(arrNewOrderedCircles(0).CenterX, arrNewOrderedCircles(0).CenterY, m_cCircles(i).CenterX, m_cCircles(i).CenterY)
                    Dim dAngleLetto As Double = Utils.GetAngleBetweenTwoPoints(arrNewOrderedCircles(jj).CenterX, arrNewOrderedCircles(jj).CenterY, m_cCircles(i).CenterX, m_cCircles(i).CenterY)
                    If dimDistLetta > dMinDist And Math.Round(angle, 2) = Math.Round(dAngleLetto, 2) Then
                        posBiggestDist = i
                        dMinDist = dimDistLetta
                    End If

                End If
            Next

            If posBiggestDist >= 0 Then
                ' A pick equal to the circle appended last, or to the start circle, is cleared but
                ' not appended again.
                If arrNewOrderedCircles(iNewOrdCount - 1).ElementID <> m_cCircles(posBiggestDist).ElementID And arrNewOrderedCircles(0).ElementID <> m_cCircles(posBiggestDist).ElementID Then
                    ReDim Preserve arrNewOrderedCircles(iNewOrdCount)
                    arrNewOrderedCircles(iNewOrdCount) = m_cCircles(posBiggestDist)
                    iNewOrdCount = iNewOrdCount + 1
                End If

                m_cCircles(posBiggestDist) = Nothing
            End If
        Loop Until posBiggestDist < 0

        ' The path can be longer than the number of pulleys, because the second walk appends
        ' circles on the way back.
        m_cCircles = arrNewOrderedCircles

        bRet = True
        Return bRet
    End Function
    ''' <summary>
    ''' True when no three consecutive circles turn clockwise according to Utils.ArePointsClockwise.
    ''' The triples that wrap from the end back to the start are not tested.
    ''' </summary>
    Private Function AreCounterClockWiseOrder() As Boolean

        Dim bRet As Boolean = False
        ' With three circles only the triple 0, 1, 2 is tested.
        For i = 2 To m_cCircles.Length - 1
            If Utils.ArePointsClockwise(m_cCircles(i - 2).CenterX, m_cCircles(i - 2).CenterY, m_cCircles(i - 1).CenterX, m_cCircles(i - 1).CenterY, m_cCircles(i).CenterX, m_cCircles(i).CenterY) Then
                bRet = False
                Return bRet
            End If
        Next

        bRet = True
        Return bRet
    End Function
    ''' <summary>
    ''' For each consecutive pair it draws the two edge lines of the tangent span. From the second
    ''' pair on, it also draws the arcs on the shared circle between the previous span's end and the
    ''' new span's start. After the loop it closes the outline from the last circle back to the
    ''' first. Arc lengths go straight into m_dblBeltLength in m_iUnit; line lengths are converted
    ''' back from system units.
    ''' </summary>
    Private Sub CreateProfileMulti(ByVal cIZProfile As interop.ICApiIronCAD.IZProfile)

        Dim A_Radius As Double
        Dim B_Radius As Double
        ' The length is rebuilt from zero as segments are drawn.
        m_dblBeltLength = 0
        ' StartX/StartY keep where the first span leaves circle 0, the end of the closing arc on
        ' that circle.
        Dim StartX As Double
        Dim StartY As Double
        ' T_Pt_Start holds where the previous span reached the current circle; the next arc on
        ' that circle starts there.
        Dim T_Pt_Start_X As Double
        Dim T_Pt_Start_Y As Double
        For ii As Integer = 1 To m_cCircles.Length - 1

            A_Radius = m_cCircles(ii - 1).Radius
            B_Radius = m_cCircles(ii).Radius

            ' _____|.\     m   . --> primo triangolo rettangolo
            '     |    \     p   .-->secondo
            '    R| °   \
            '     |___°__\
            '         r             . --> terzo

            'trova lato minore -> deve corrispondere a R -> ricava l'altro usando pitagora
            'trova l'angolo omicron verificando se è circa 25,5625 nel semicircoletto sotto
            'trova Teta e gli angoli come nel disegno seguente:

            '            ____
            '        .-"°   | \     .-"
            '      /      Teta\  /r
            '     :           :  ;
            '      \         /  /
            '       '-      /-'  .-"
            '          `""°

            'parte relativa al primo arco tangente + linea + raggio esterno se c'è -------------------------------------------------

            Dim m As Double = Math.Max(A_Radius, B_Radius) - Math.Min(A_Radius, B_Radius)
            Dim l As Double
            Dim d As Double
            ' l is the centre distance and d = sqrt(l² − m²) the straight span length, as in
            ' CreateProfile; l must exceed m.
            l = Utils.GetPointDistance(m_cCircles(ii - 1).CenterX, m_cCircles(ii - 1).CenterY, m_cCircles(ii).CenterX, m_cCircles(ii).CenterY)

            d = Math.Sqrt(l * l - m * m)

            ' Alpha is the angle between the centre line and the radius to the tangent point.
            ' Radii 50 and 30 with l = 100 give atan(20/97.98) ≈ 11.54°, so Alpha ≈ 78.46°.
            Dim Alpha As Double = Math.PI / 2 - Math.Atan(m / d)
            Dim AlphaDegree As Double = Alpha * 180 / Math.PI

            Dim X_Circle_B As Double

            Dim Theta As Double
            Dim ThetaDegree As Double
            ' Direction from the previous circle to the current one, from Utils.Atn2.
            X_Circle_B = Utils.Atn2(m_cCircles(ii).CenterX - m_cCircles(ii - 1).CenterX, m_cCircles(ii).CenterY - m_cCircles(ii - 1).CenterY)
            Debug.Print(X_Circle_B * 180 / Math.PI)
            ' The quadrant of the direction and which radius is larger decide Theta, the angle of
            ' the tangent points, which is the same on both circles. With a direction of 0, the
            ' last branch applies: 0 − 78.46° when the previous circle is larger, otherwise 180° +
            ' 78.46° = 258.46°.
            If X_Circle_B < 0 Then
                If X_Circle_B < -Math.PI / 2 Then
                    If A_Radius > B_Radius Then
                        X_Circle_B = Math.PI - Math.Abs(X_Circle_B) + (Math.PI - Alpha)
                    Else
                        X_Circle_B = Math.PI - Math.Abs(X_Circle_B) + (Alpha)
                    End If
                Else
                    If A_Radius > B_Radius Then
                        X_Circle_B = X_Circle_B - Alpha
                    Else
                        X_Circle_B = Math.PI - (Math.Abs(X_Circle_B) - Alpha)
                    End If
                End If
            Else
                If X_Circle_B > Math.PI / 2 Then
                    If A_Radius < B_Radius Then
                        X_Circle_B = Alpha - (Math.PI - X_Circle_B)
                    Else
                        X_Circle_B = X_Circle_B - Alpha
                    End If
                Else
                    If A_Radius < B_Radius Then
                        X_Circle_B = Math.PI + X_Circle_B + Alpha
                    Else
                        X_Circle_B = X_Circle_B - Alpha
                    End If
                End If
            End If

            ' Theta in degrees is what MovePointAtDistanceAndAngle takes.
            Theta = X_Circle_B
            ThetaDegree = Theta * 180 / Math.PI
            Debug.Print(ThetaDegree)


            '*************RISULTATI DELLA FUNZIONE ARCTAN2(y, x)************
            'positive x axis                                    0
            'positive y axis                                    Math.PI/2
            'negative x axis                                    Math.PI
            'negative y axis                                    -Math.PI / 2

            Dim Pt_Center_Start_X As Double
            Dim Pt_Center_Start_Y As Double
            Dim StartAngle As Double
            Dim EndAngle As Double


            Dim P1(1) As Double
            Dim P2(1) As Double


            ' Start of the span on the previous circle, at its radius along ThetaDegree.
            Utils.MovePointAtDistanceAndAngle(m_cCircles(ii - 1).CenterX, m_cCircles(ii - 1).CenterY, m_cCircles(ii - 1).Radius, ThetaDegree, Pt_Center_Start_X, Pt_Center_Start_Y)
            P1(0) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_X, m_iUnit)
            P1(1) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_Y, m_iUnit)

            ' The first span's start is remembered to close the outline on circle 0 at the end.
            If ii = 1 Then
                StartX = Pt_Center_Start_X
                StartY = Pt_Center_Start_Y
            End If

            ' From the second pair on, circle ii − 1 has both an incoming and an outgoing span, so
            ' its wrap arc is drawn between them.
            If ii > 1 Then

                Dim B_Thick As Double = Utils.ConvertToSystemUnits(m_objPage, m_dblThickness, m_iUnit)

                Dim B_Radius_ As Double = Utils.ConvertToSystemUnits(m_objPage, m_cCircles(ii - 1).Radius, m_iUnit)
                ' Angles of the incoming span's end and the outgoing span's start about the
                ' circle's centre, in radians as CreateArc takes them.
                Dim _StartAngle As Double = Utils.Atn2(T_Pt_Start_X - m_cCircles(ii - 1).CenterX, T_Pt_Start_Y - m_cCircles(ii - 1).CenterY)
                Dim _EndAngle As Double = Utils.Atn2(Pt_Center_Start_X - m_cCircles(ii - 1).CenterX, Pt_Center_Start_Y - m_cCircles(ii - 1).CenterY)

                Dim _Pt_Center_Start_(1) As Double
                _Pt_Center_Start_(0) = Utils.ConvertToSystemUnits(m_objPage, m_cCircles(ii - 1).CenterX, m_iUnit)
                _Pt_Center_Start_(1) = Utils.ConvertToSystemUnits(m_objPage, m_cCircles(ii - 1).CenterY, m_iUnit)
                'pick up top point on left arc, at the top, on external radius  --> EXTERNAL ARC CREATION
                cIZProfile.CreateArc(_Pt_Center_Start_, B_Radius_, _StartAngle, _EndAngle)
                'pick up top point on left arc, at the top, on internal radius  --> INTERNAL ARC CREATION
                cIZProfile.CreateArc(_Pt_Center_Start_, B_Radius_ + B_Thick, _StartAngle, _EndAngle)

                StartAngle = _StartAngle * 180 / Math.PI
                EndAngle = _EndAngle * 180 / Math.PI
                ' Only EndAngle is moved into 0–360; StartAngle keeps the Atn2 range. Example:
                ' start 170° and end −170° become 170° and 190°, a span of 20°. A span above 360°
                ' loses a whole turn: start −170° and end −10° give 160°, not 520°.
                If EndAngle < 0 Then
                    EndAngle = 360 - Math.Abs(EndAngle)
                End If
                If EndAngle - StartAngle > 360 Then EndAngle = EndAngle - 360
                ' Arc length 2πr times the span over 360, e.g. r = 50.2 over 90° adds about 78.85.
                m_dblBeltLength = m_dblBeltLength + 2 * m_cCircles(ii - 1).Radius * Math.PI * (EndAngle - StartAngle) / 360
            End If

            ' End of the span on the current circle at the same angle, because the radii to the
            ' two tangent points are parallel.
            Utils.MovePointAtDistanceAndAngle(m_cCircles(ii).CenterX, m_cCircles(ii).CenterY, m_cCircles(ii).Radius, ThetaDegree, Pt_Center_Start_X, Pt_Center_Start_Y)
            P2(0) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_X, m_iUnit)
            P2(1) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_Y, m_iUnit)

            cIZProfile.CreateLine(P1, P2)
            ' Kept as the start of the next arc on this circle.
            T_Pt_Start_X = Pt_Center_Start_X
            T_Pt_Start_Y = Pt_Center_Start_Y
            ' P1 and P2 are already in system units, so the straight length is converted back to
            ' the pulley unit m_iUnit of the arcs before it is added.
            m_dblBeltLength = m_dblBeltLength + New UnitUtils().ConvertUnits(m_objPage, Utils.GetPointDistance(P1(0), P1(1), P2(0), P2(1)), UnitUtils.ICUnit.icSystemUnit, m_iUnit)

            'fine parte relativa al primo arco tangente + linea + raggio esterno se c'è -------------------------------------------------

            'parte relativa al primo arco tangente + linea + raggio interno (+ thickness) se c'è -------------------------------------------------

            Utils.MovePointAtDistanceAndAngle(m_cCircles(ii - 1).CenterX, m_cCircles(ii - 1).CenterY, m_cCircles(ii - 1).Radius + m_dblThickness, ThetaDegree, Pt_Center_Start_X, Pt_Center_Start_Y)
            P1(0) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_X, m_iUnit)
            P1(1) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_Y, m_iUnit)
            Utils.MovePointAtDistanceAndAngle(m_cCircles(ii).CenterX, m_cCircles(ii).CenterY, m_cCircles(ii).Radius + m_dblThickness, ThetaDegree, Pt_Center_Start_X, Pt_Center_Start_Y)
            P2(0) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_X, m_iUnit)
            P2(1) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_Y, m_iUnit)
            cIZProfile.CreateLine(P1, P2)
        Next


        ' PER USCIRE DAL CICLO TRA ULTIMO E PRIMO ELEMENTO
        If m_cCircles.Length > 0 Then

            ' Closing span from the last circle to circle 0, with the same formulas as the loop.
            Dim LastIndex As Integer = m_cCircles.Length
            A_Radius = m_cCircles(LastIndex - 1).Radius
            B_Radius = m_cCircles(0).Radius

            ' _____|.\     m   . --> primo triangolo rettangolo
            '     |    \     p   .-->secondo
            '    R| °   \
            '     |___°__\
            '         r             . --> terzo

            'trova lato minore -> deve corrispondere a R -> ricava l'altro usando pitagora
            'trova l'angolo omicron verificando se è circa 25,5625 nel semicircoletto sotto
            'trova Teta e gli angoli come nel disegno seguente:

            '            ____
            '        .-"°   | \     .-"
            '      /      Teta\  /r
            '     :           :  ;
            '      \         /  /
            '       '-      /-'  .-"
            '          `""°

            'parte relativa al primo arco tangente + linea + raggio esterno se c'è -------------------------------------------------

            Dim m As Double = Math.Max(A_Radius, B_Radius) - Math.Min(A_Radius, B_Radius)
            Dim l As Double
            Dim d As Double
            ' Centre distance of the closing pair; l must exceed the radius difference, as in the
            ' loop.
            l = Utils.GetPointDistance(m_cCircles(LastIndex - 1).CenterX, m_cCircles(LastIndex - 1).CenterY, m_cCircles(0).CenterX, m_cCircles(0).CenterY)
            d = Math.Sqrt(l * l - m * m)

            ' Same angle formula as in the loop, for the closing pair.
            Dim Alpha As Double = Math.PI / 2 - Math.Atan(m / d)
            Dim AlphaDegree As Double = Alpha * 180 / Math.PI

            Dim X_Circle_B As Double

            Dim Theta As Double
            Dim ThetaDegree As Double
            ' Direction from the last circle to circle 0; the branches below match the loop's.
            X_Circle_B = Utils.Atn2(m_cCircles(0).CenterX - m_cCircles(LastIndex - 1).CenterX, m_cCircles(0).CenterY - m_cCircles(LastIndex - 1).CenterY)
            Debug.Print(X_Circle_B * 180 / Math.PI)
            If X_Circle_B < 0 Then
                If X_Circle_B < -Math.PI / 2 Then
                    If A_Radius > B_Radius Then
                        X_Circle_B = Math.PI - Math.Abs(X_Circle_B) + (Math.PI - Alpha)
                    Else
                        X_Circle_B = Math.PI - Math.Abs(X_Circle_B) + (Alpha)
                    End If
                Else
                    If A_Radius > B_Radius Then
                        X_Circle_B = X_Circle_B - Alpha
                    Else
                        X_Circle_B = Math.PI - (Math.Abs(X_Circle_B) - Alpha)
                    End If
                End If
            Else
                If X_Circle_B > Math.PI / 2 Then
                    If A_Radius < B_Radius Then
                        X_Circle_B = Alpha - (Math.PI - X_Circle_B)
                    Else
                        X_Circle_B = X_Circle_B - Alpha
                    End If
                Else
                    If A_Radius < B_Radius Then
                        X_Circle_B = Math.PI + X_Circle_B + Alpha
                    Else
                        X_Circle_B = X_Circle_B - Alpha
                    End If
                End If
            End If

            Theta = X_Circle_B
            ThetaDegree = Theta * 180 / Math.PI


            '*************RISULTATI DELLA FUNZIONE ARCTAN2(y, x)************
            'positive x axis                                    0
            'positive y axis                                    Math.PI/2
            'negative x axis                                    Math.PI
            'negative y axis                                    -Math.PI / 2

            Dim Pt_Center_Start_X As Double
            Dim Pt_Center_Start_Y As Double
            Dim StartAngle As Double
            Dim EndAngle As Double


            Dim P1(1) As Double
            Dim P2(1) As Double


            ' Start of the closing span on the last circle.
            Utils.MovePointAtDistanceAndAngle(m_cCircles(LastIndex - 1).CenterX, m_cCircles(LastIndex - 1).CenterY, m_cCircles(LastIndex - 1).Radius, ThetaDegree, Pt_Center_Start_X, Pt_Center_Start_Y)
            P1(0) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_X, m_iUnit)
            P1(1) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_Y, m_iUnit)


            ' Wrap arc on the last circle, between the last loop span's end and the closing span's
            ' start.
            Dim B_Thick As Double = Utils.ConvertToSystemUnits(m_objPage, m_dblThickness, m_iUnit)

            Dim B_Radius_ As Double = Utils.ConvertToSystemUnits(m_objPage, m_cCircles(LastIndex - 1).Radius, m_iUnit)
            ' T_Pt_Start still holds where the loop's last span reached the last circle.
            Dim _StartAngle As Double = Utils.Atn2(T_Pt_Start_X - m_cCircles(LastIndex - 1).CenterX, T_Pt_Start_Y - m_cCircles(LastIndex - 1).CenterY)
            Dim _EndAngle As Double = Utils.Atn2(Pt_Center_Start_X - m_cCircles(LastIndex - 1).CenterX, Pt_Center_Start_Y - m_cCircles(LastIndex - 1).CenterY)

            Dim _Pt_Center_Start_(1) As Double
            _Pt_Center_Start_(0) = Utils.ConvertToSystemUnits(m_objPage, m_cCircles(LastIndex - 1).CenterX, m_iUnit)
            _Pt_Center_Start_(1) = Utils.ConvertToSystemUnits(m_objPage, m_cCircles(LastIndex - 1).CenterY, m_iUnit)
            'pick up top point on left arc, at the top, on external radius  --> EXTERNAL ARC CREATION
            cIZProfile.CreateArc(_Pt_Center_Start_, B_Radius_, _StartAngle, _EndAngle)
            'pick up top point on left arc, at the top, on internal radius  --> INTERNAL ARC CREATION
            cIZProfile.CreateArc(_Pt_Center_Start_, B_Radius_ + B_Thick, _StartAngle, _EndAngle)

            StartAngle = _StartAngle * 180 / Math.PI
            EndAngle = _EndAngle * 180 / Math.PI
            If EndAngle < 0 Then
                EndAngle = 360 - Math.Abs(EndAngle)
            End If
            If EndAngle - StartAngle > 360 Then EndAngle = EndAngle - 360
            ' Same normalisation as in the loop before the arc length is added.
            m_dblBeltLength = m_dblBeltLength + 2 * m_cCircles(LastIndex - 1).Radius * Math.PI * (EndAngle - StartAngle) / 360


            Utils.MovePointAtDistanceAndAngle(m_cCircles(0).CenterX, m_cCircles(0).CenterY, m_cCircles(0).Radius, ThetaDegree, Pt_Center_Start_X, Pt_Center_Start_Y)
            P2(0) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_X, m_iUnit)
            P2(1) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_Y, m_iUnit)

            ' The closing span's inner edge, from the last circle to circle 0.
            cIZProfile.CreateLine(P1, P2)
            T_Pt_Start_X = Pt_Center_Start_X
            T_Pt_Start_Y = Pt_Center_Start_Y

            ' The closing line's length, converted back to m_iUnit like the loop's lines.
            m_dblBeltLength = m_dblBeltLength + New UnitUtils().ConvertUnits(m_objPage, Utils.GetPointDistance(P1(0), P1(1), P2(0), P2(1)), UnitUtils.ICUnit.icSystemUnit, m_iUnit)

            'fine parte relativa al primo arco tangente + linea + raggio esterno se c'è -------------------------------------------------

            'parte relativa al primo arco tangente + linea + raggio interno (+ thickness) se c'è -------------------------------------------------


            Utils.MovePointAtDistanceAndAngle(m_cCircles(LastIndex - 1).CenterX, m_cCircles(LastIndex - 1).CenterY, m_cCircles(LastIndex - 1).Radius + m_dblThickness, ThetaDegree, Pt_Center_Start_X, Pt_Center_Start_Y)
            P1(0) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_X, m_iUnit)
            P1(1) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_Y, m_iUnit)
            Utils.MovePointAtDistanceAndAngle(m_cCircles(0).CenterX, m_cCircles(0).CenterY, m_cCircles(0).Radius + m_dblThickness, ThetaDegree, Pt_Center_Start_X, Pt_Center_Start_Y)
            P2(0) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_X, m_iUnit)
            P2(1) = Utils.ConvertToSystemUnits(m_objPage, Pt_Center_Start_Y, m_iUnit)
            cIZProfile.CreateLine(P1, P2)

            'ARCO INTERNO SULL'ULTIMO CERCHIO

            B_Radius_ = Utils.ConvertToSystemUnits(m_objPage, m_cCircles(0).Radius, m_iUnit)
            ' The final wrap arc on circle 0 runs from the closing span's end to the first span's
            ' start, StartX/StartY, which closes the outline.
            _StartAngle = Utils.Atn2(T_Pt_Start_X - m_cCircles(0).CenterX, T_Pt_Start_Y - m_cCircles(0).CenterY)
            _EndAngle = Utils.Atn2(StartX - m_cCircles(0).CenterX, StartY - m_cCircles(0).CenterY)

            _Pt_Center_Start_(0) = Utils.ConvertToSystemUnits(m_objPage, m_cCircles(0).CenterX, m_iUnit)
            _Pt_Center_Start_(1) = Utils.ConvertToSystemUnits(m_objPage, m_cCircles(0).CenterY, m_iUnit)
            'pick up top point on left arc, at the top, on external radius  --> EXTERNAL ARC CREATION
            cIZProfile.CreateArc(_Pt_Center_Start_, B_Radius_, _StartAngle, _EndAngle)
            'pick up top point on left arc, at the top, on internal radius  --> INTERNAL ARC CREATION
            cIZProfile.CreateArc(_Pt_Center_Start_, B_Radius_ + B_Thick, _StartAngle, _EndAngle)

            StartAngle = _StartAngle * 180 / Math.PI
            EndAngle = _EndAngle * 180 / Math.PI
            If EndAngle < 0 Then
                EndAngle = 360 - Math.Abs(EndAngle)
            End If
            If EndAngle - StartAngle > 360 Then EndAngle = EndAngle - 360
            ' The last arc length completes m_dblBeltLength.
            m_dblBeltLength = m_dblBeltLength + 2 * m_cCircles(0).Radius * Math.PI * (EndAngle - StartAngle) / 360
        End If

    End Sub

    ''' <summary>
    ''' Holds one pulley circle: centre in the belt's local XY plane and radius, both in m_iUnit,
    ''' plus the scene element id of its pulley.
    ''' </summary>
    Public Class Circle
        Private m_dCenterX As Double
        Private m_dCenterY As Double
        Private m_dRadius As Double
        ''' <summary>
        ''' Element id of the pulley; AreCirclesOnTheSameAxis compares circles by it.
        ''' </summary>
        Private m_iElmID As Integer
        Private m_bReverted As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' bReverted is only stored; no property reads it.
        ''' </summary>
        Public Sub New(ByVal dX As Double, ByVal dY As Double, ByVal dRadius As Double, ByVal iElmID As Integer, ByVal bReverted As Boolean)
            m_dCenterX = dX
            m_dCenterY = dY
            m_dRadius = dRadius
            m_iElmID = iElmID
            m_bReverted = bReverted
        End Sub

        ''' <summary>
        ''' Ids compare circles that may be different objects for the same pulley.
        ''' </summary>
        Public Property ElementID() As Integer
            Get
                Return m_iElmID
            End Get
            Set(ByVal Value As Integer)
                m_iElmID = Value
            End Set
        End Property
        Public Property CenterX() As Double
            Get
                Return m_dCenterX
            End Get
            Set(ByVal Value As Double)
                m_dCenterX = Value
            End Set
        End Property
        Public Property CenterY() As Double
            Get
                Return m_dCenterY
            End Get
            Set(ByVal Value As Double)
                m_dCenterY = Value
            End Set
        End Property
        Public Property Radius() As Double
            Get
                Return m_dRadius
            End Get
            Set(ByVal Value As Double)
                m_dRadius = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Ranks circles by a key from their position around the centroid of all centres, measured from
    ''' the first circle. ReorderCircles sorts with it from index 1, so the first circle stays in
    ''' place.
    ''' </summary>
    Public Class ClassClockWiseComparer
        Implements IComparer

        Private m_dCenterX As Double
        Private m_dCenterY As Double
        Private m_dFirstX As Double
        Private m_dFirstY As Double
        Private m_dFirstSegmentLength As Double

        ''' <summary>
        ''' The centroid and the first circle are fixed at construction. Circles at (0,0), (10,0),
        ''' (10,10), (0,10) give centroid (5,5), first (0,0) and a first segment of 7.07.
        ''' </summary>
        Public Sub New(ByVal cCircles() As Circle)
            For i As Integer = 0 To cCircles.Length - 1
                m_dCenterX += cCircles(i).CenterX
                m_dCenterY += cCircles(i).CenterY
            Next
            ' The centroid includes circle 0, although the sort leaves that circle where it is.
            m_dCenterX /= cCircles.Length
            m_dCenterY /= cCircles.Length
            m_dFirstX = cCircles(0).CenterX
            m_dFirstY = cCircles(0).CenterY
            m_dFirstSegmentLength = Utils.GetPointDistance(m_dCenterX, m_dCenterY, m_dFirstX, m_dFirstY)
        End Sub

        ''' <summary>
        ''' Ascending by key; Array.Sort calls this for each pair it compares.
        ''' </summary>
        Public Function Compare(ByVal c1 As Object, ByVal c2 As Object) As Integer Implements IComparer.Compare
            Return GetAngle(DirectCast(c1, Circle)).CompareTo(GetAngle(DirectCast(c2, Circle)))
        End Function

        Public Function GetAngle(ByVal cCircle As Circle) As Double
            Dim dDistFromFirst As Double = Utils.GetPointDistance(m_dFirstX, m_dFirstY, cCircle.CenterX, cCircle.CenterY)
            Dim dFirstSegment As Double = m_dFirstSegmentLength
            Dim dDistFromCenter As Double = Utils.GetPointDistance(cCircle.CenterX, cCircle.CenterY, m_dCenterX, m_dCenterY)
            ' Law of cosines: the cosine of the angle at the centroid between the first circle and
            ' this one. In the example, (10,0) gives (50 + 50 − 100) / 100 = 0 and (10,10) gives
            ' (50 + 50 − 200) / 100 = −1.
            Dim dAngle As Double = (dFirstSegment ^ 2 + dDistFromCenter ^ 2 - dDistFromFirst ^ 2) / (2 * dFirstSegment * dDistFromCenter)
            ' Adding 1 moves the cosine into 0 to 2, so the example keys are 1 for (10,0) and for
            ' (0,10) and 0 for (10,10).
            dAngle += 1
            Dim vCircle As New WW.Math.Vector2D(cCircle.CenterX, cCircle.CenterY)
            Dim vFirst As New WW.Math.Vector2D(m_dFirstX, m_dFirstY)
            Dim vCenter As New WW.Math.Vector2D(m_dCenterX, m_dCenterY)
            ' The sign of this cross product tells on which side of the line from the first circle
            ' to the centroid the circle lies.
            Dim dCross As Double = WW.Math.Vector2D.CrossProduct(WW.Math.Vector2D.Subtract(vCircle, vFirst), WW.Math.Vector2D.Subtract(vCenter, vFirst))
            ' Circles on the positive side get negative keys (−2 to 0), so they sort ahead of the
            ' other side's 0 to 2. (10,0) and (0,10), both at 1 before this step, end on opposite
            ' sides of zero.
            If dCross > 0 Then dAngle *= -1
            Return dAngle
        End Function
    End Class

End Class
