' Models a gear rack as a COM object (ProgId PROGear.Rack) that builds the rack's solid in a CAD
' scene and keeps its parameters, BOM fields and custom properties in step with the shape. Create
' or CreateInPart clears the target shape's history, then CreateComponent draws the profile
' through CreateRackIShape, and setBOMInformations writes the name, BOM data and custom properties
' and calls SetData to store every parameter in numbered slots of the shape's first variable
' component. The constructor that takes a shape reads those same slots back through GetData and
' the BOM data through GetBOMInformation. DblClick checks for open dialogs and a licence, then
' EditRack opens dlgGears on the part.
Option Explicit On

Imports ICAOCommon
Imports ICAOCommon.UnitUtils

Imports IronCADCOMInterop
Imports interop.ICApiIronCAD
Imports System.Runtime.InteropServices

''' <summary>
''' The Guid here is the same value as CLASS_ID, which CreateInPart passes to SetGearBehavior when
''' it tags the built shape.
''' </summary>
<Guid("3BF11AFD-9C4D-4CF2-AC2F-101481BCB203")> _
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PROGear.Rack")> _
Public Class Rack
    ''' <summary>
    ''' Rack inputs are kept in the unit held by m_iUnit; CreateRackIShape and CreateComponent
    ''' convert them to page units with ConvertToSceneUnit before drawing.
    ''' </summary>
    Private m_dblM As Double
    ''' <summary>
    ''' m_dblP, m_dblHa, m_dblHf and m_dblHd are overwritten on every read of Passo, Addendum,
    ''' Dedendum and AltDente, and no other code in this class reads them.
    ''' </summary>
    Private m_dblP As Double
    Private m_dblAp As Double
    Private m_dblHa As Double
    Private m_dblHf As Double
    Private m_dblHd As Double
    Private m_dblH As Double
    Private m_dblB As Double
    Private m_dblHo As Double
    Private m_dblL As Double
    Private m_bRibassato As Boolean
    ''' <summary>
    ''' Declared Double despite its prefix; SetData stores it in numeric slot 0, and GetIDType reads
    ''' that slot back as Long.
    ''' </summary>
    Private m_lIDType As Double
    Private m_dblDensity As Double
    Private m_lngCompID As Long
    Private m_strPartNumber As String
    Private m_strDescr As String
    Private m_strMaterial As String
    Private m_strDesCode As String
    Private m_strDataFile As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    Private m_iAutoPartNumber As Integer
    Private m_iPartNameMode As Integer
    ''' <summary>
    ''' Title and value pairs; GetBOMInformation fills them from the element's custom properties and
    ''' setBOMInformations writes them back after the six fixed rack entries.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    Private m_bFastMode As Boolean
    Private m_bAuthoredState As Boolean

    ''' <summary>
    ''' The shape this object reads and writes; the constructor, Create, CreateInPart, EditRack and
    ''' setBOMInformations each set it.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Cached element for the shape, filled by GetBOMInformation, or by setBOMInformations when it
    ''' is still Nothing.
    ''' </summary>
    Private m_cIZElement As IZElement

    ' Unità di misura.
    Private m_iUnit As ICUnit

    ''' <summary>
    ''' Same GUID as the class attribute, written as a braced string for SetGearBehavior.
    ''' </summary>
    Private Const CLASS_ID As String = "{3BF11AFD-9C4D-4CF2-AC2F-101481BCB203}"

    ''' <summary>
    ''' Costruttore della classe.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' m_objShapePart must be set before GetBOMInformation runs, because that method converts this
    ''' field rather than taking the shape as an argument.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)

        m_objShapePart = objShapePart
        GetData(m_objShapePart)

        GetBOMInformation()

    End Sub

    Public Property UnitOfMeasure() As ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal Value As ICUnit)
            m_iUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero or negative values are ignored, so the last positive module stays in effect;
    ''' AngPressione, Lunghezza and Density follow the same rule.
    ''' </summary>
    Public Property Modulo() As Double
        Get
            Modulo = m_dblM
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                m_dblM = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on every read from the current module: module 2 gives a pitch of about 6.2832.
    ''' </summary>
    Public ReadOnly Property Passo() As Double
        Get
            m_dblP = Math.PI * m_dblM
            Passo = m_dblP
        End Get
    End Property

    Public Property AngPressione() As Double
        Get
            AngPressione = m_dblAp
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                m_dblAp = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' When Ribassato is set, the addendum is 0.8 times the module (1.6 for module 2). Otherwise
    ''' it equals the module.
    ''' </summary>
    Public ReadOnly Property Addendum() As Double
        Get
            If m_bRibassato Then
                m_dblHa = 0.8 * m_dblM
            Else
                m_dblHa = m_dblM
            End If
            Addendum = m_dblHa
        End Get
    End Property

    ''' <summary>
    ''' Dedendum = addendum + module/4. Module 2 gives 2.5, or 2.1 when Ribassato is set.
    ''' </summary>
    Public ReadOnly Property Dedendum() As Double
        Get
            m_dblHf = Addendum + m_dblM / 4
            Dedendum = m_dblHf
        End Get
    End Property

    ''' <summary>
    ''' Sum of the two properties above: module 2 gives 2 + 2.5 = 4.5, or 1.6 + 2.1 = 3.7 when
    ''' Ribassato is set. CreateRackIShape uses this value as the tooth depth.
    ''' </summary>
    Public ReadOnly Property AltDente() As Double
        Get
            m_dblHd = Addendum + Dedendum
            AltDente = m_dblHd
        End Get

    End Property

    Public Property Ribassato() As Boolean
        Get
            Ribassato = m_bRibassato
        End Get
        Set(ByVal Value As Boolean)
            m_bRibassato = Value
        End Set
    End Property

    Public Property Spessore() As Double
        Get
            Spessore = m_dblB
        End Get
        Set(ByVal Value As Double)
            m_dblB = Value
        End Set
    End Property

    Public Property Altezza() As Double
        Get
            Altezza = m_dblH
        End Get
        Set(ByVal Value As Double)
            m_dblH = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored in numeric slot 10 and used by CreateComponent in fast mode as the y position of two
    ''' of the three surface finish marks.
    ''' </summary>
    Public Property AltezzaPrimitiva() As Double
        Get
            Return m_dblHo
        End Get
        Set(ByVal Value As Double)
            m_dblHo = Value
        End Set
    End Property

    Public Property Lunghezza() As Double
        Get
            Lunghezza = m_dblL
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                m_dblL = Value
            End If
        End Set
    End Property

    Public Property FastMode() As Boolean
        Get
            Return m_bFastMode
        End Get
        Set(ByVal Value As Boolean)
            m_bFastMode = Value
        End Set
    End Property

    Public Property AuthoredState() As Boolean
        Get
            Return m_bAuthoredState
        End Get
        Set(ByVal Value As Boolean)
            m_bAuthoredState = Value
        End Set
    End Property

    ''' <summary>
    ''' setBOMInformations multiplies a positive value by 1000 before giving it to the part; a
    ''' stored 7.85 becomes 7850.
    ''' </summary>
    Public Property Density() As Double
        Get
            Density = m_dblDensity
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                m_dblDensity = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' In setBOMInformations, 1 names the part from Description, 2 leaves the name alone, and any
    ''' other value uses PartNumber.
    ''' </summary>
    Public Property PartNameMode() As Integer
        Get
            Return m_iPartNameMode
        End Get
        Set(ByVal value As Integer)
            m_iPartNameMode = value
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

    Public Property CompUniqueID() As Long
        Get
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    Public Property IDTypeComponent() As Double
        Get
            IDTypeComponent = m_lIDType
        End Get
        Set(ByVal Value As Double)
            m_lIDType = Value
        End Set
    End Property

    Public Property FileData() As String
        Get
            FileData = m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            Material = m_strMaterial
        End Get
        Set(ByVal Value As String)
            m_strMaterial = Value
        End Set
    End Property

    Public Property CodeConf() As String
        Get
            CodeConf = m_strDesCode
        End Get
        Set(ByVal Value As String)
            m_strDesCode = Value
        End Set
    End Property

    Public Property PartNumber() As String
        Get
            PartNumber = m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_strDescr
        End Get
        Set(ByVal Value As String)
            m_strDescr = Value
        End Set
    End Property

    Public Property AddToBOM() As Boolean
        Get
            AddToBOM = m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            AddPrefixTOPartNumber = m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            PrefixPartNumber = m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        Get
            PartNumberAuto = m_iAutoPartNumber
        End Get
        Set(ByVal value As Integer)
            m_iAutoPartNumber = value
        End Set
    End Property

    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal value As tCustomData())
            m_tDCustoms = value
        End Set
    End Property

    ''' <summary>
    ''' A shape counts as a rack only if text slot 1 of its first variable component holds the
    ''' marker that SetData writes; with no variable component the result stays False.
    ''' </summary>
    Public Function IsRackShape(ByVal objShape As Object) As Boolean

        Dim ShapeVariable As Object
        If objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).count > 0 Then
            ShapeVariable = objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).item(1)
            If ShapeVariable.Variable(EyeVariableComponentVariables.eCustomVariableText, 1).value = "PROGears.Rack" Then
                IsRackShape = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads numeric slot 10, where SetData keeps AltezzaPrimitiva; it returns 0 when the shape has
    ''' no variable component.
    ''' </summary>
    Public Function GetPrimitiveHeight(ByVal objShape As Object) As Double

        Dim ShapeVariable As Object
        If objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).count > 0 Then
            ShapeVariable = objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).item(1)
            GetPrimitiveHeight = ShapeVariable.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 10).value
        End If

    End Function

    ''' <summary>
    ''' Reads numeric slot 2, where SetData keeps the module; it returns 0 when the shape has no
    ''' variable component.
    ''' </summary>
    Public Function GetModule(ByVal objShape As Object) As Double

        If objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).count > 0 Then
            Dim Shapevariable As Object
            Shapevariable = objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).item(1)
            GetModule = Shapevariable.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 2).value
        End If

    End Function

    ''' <summary>
    ''' Slot 30 holds CInt of the flag, -1 or 0, and converts back to True or False; the result is
    ''' False when the shape has no variable component.
    ''' </summary>
    Public Function GetFastMode(ByVal objShape As Object) As Boolean

        If objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).count > 0 Then
            Dim Shapevariable As Object
            Shapevariable = objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).item(1)
            GetFastMode = Shapevariable.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 30).value
        End If

    End Function

    ''' <summary>
    ''' Reads numeric slot 0, where SetData keeps the component type; it returns 0 when the shape
    ''' has no variable component.
    ''' </summary>
    Public Function GetIDType(ByVal objShape As Object) As Long

        If objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).count > 0 Then
            Dim Shapevariable As Object
            Shapevariable = objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).item(1)
            GetIDType = Shapevariable.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 0).value
        End If

    End Function

    ''' <summary>
    ''' The x and Y arguments are not used; the edit starts only when all dialogs are closed and a
    ''' licence check passes.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

        Dim objLic As New IPROMain.IPROLic
        Dim lInserted As Long
        Dim lCodeIPRO As Long
        Dim bValidLic As Boolean
        Dim objApp As Object
        Dim piIC As IZBaseApp = Nothing

        objApp = objPart.Application

        Dim dwICPid As Integer
        Try
            ' The host app may expose either of two properties; the first failure is swallowed so
            ' the second can be tried.
            piIC = objApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If (piIC Is Nothing) Then
                piIC = objApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        ' The process ID scopes the dialog check to the host process.
        dwICPid = piIC.GetProcessID()

        Dim w As New IPROGetICOpenDialogs.GetICOpenWindows

        ' Returns without editing while any dialog of the host process is still open.
        If Not w.AreAllDialogsClosed(dwICPid) Then
            Return
        End If

        ' Add-in builds check the licence through the host app with messages shown, and accept a
        ' full or a trial licence; any other result leaves bValidLic False.
        If objLic.IsIronCADAddinVersion() Then
            objLic.SilentMode = False
            Select Case objLic.VerifyIronCADAddInLicense(piIC)
                Case IPROMain.IPROLic.LicenseAddinType.FULL_LICENSE
                    bValidLic = True
                Case IPROMain.IPROLic.LicenseAddinType.TRIAL_LICENSE
                    bValidLic = True
            End Select
        Else
            objLic.SilentMode = True
            ' Other builds check the licence file in the application folder silently; the check
            ' passes only when the returned value minus the returned code equals the fixed
            ' constant.
            lInserted = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lCodeIPRO)
            If (lInserted - lCodeIPRO) <> 15061985 Then
                bValidLic = False
            Else
                bValidLic = True
            End If
        End If

        If Not bValidLic Then Exit Sub
        EditRack(objPart)
    End Sub

    ''' <summary>The double-click after its licence check: dlgGears edits the rack.</summary>
    Friend Sub EditRack(ByVal objPart As Object)
        Dim objApp As Object
        m_objShapePart = objPart
        Dim frmGear As New dlgGears

        objApp = objPart.Application
        ' The host window handle is wrapped so the dialog opens as its child.
        Dim iMyparentApp As Integer = objApp.hwnd
        Dim my_parent As New Win32HWNDWrapper(iMyparentApp)
        frmGear.OnEdit = True
        frmGear.PartToEdit = objPart
        ' Show with an owner opens the form modeless, so EditRack returns while the dialog is
        ' still open.
        frmGear.Show(my_parent)

    End Sub

    ''' <summary>
    ''' Adds a new volume shape to the parent's shape history and builds the rack into it; the
    ''' Boolean from CreateInPart is discarded, and the caller gets the shape.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object

        Dim sceneUtils As New ICAOCommon.SceneUtils
        Dim scene As Object = sceneUtils.GetShapeHistory(objParent)
        m_objShapePart = scene.Shapes(EyeShapeTypes.eShapeTypeVolume).add

        createInPart(m_objShapePart)
        sceneUtils = Nothing
        Return m_objShapePart

    End Function

    ''' <summary>
    ''' Rebuilds the rack in an existing shape: it empties the shape's history, draws the geometry,
    ''' tags the shape with CLASS_ID and then writes the BOM data, returning the result of
    ''' setBOMInformations.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean

        Dim arrstrPar() As String = Nothing

        ResetShapeBehavior(objShape)
        m_objShapePart = objShape

        Dim _Utils As Object = New ICAOCommon.SceneUtils
        Dim _HistoryDoc As [Object] = _Utils.GetShapeHistory(objShape)
        Dim _DocShapes As [Object] = _HistoryDoc.Shapes
        Dim _ShapesCount As Integer = _DocShapes.Count
        ' Deletes from the last shape to the first, so each deletion leaves the lower indices
        ' still valid for the next pass.
        For j As Integer = _ShapesCount To 1 Step -1
            Dim _Shape As [Object] = _DocShapes.Item(j)
            If (Not _Shape Is Nothing) Then
                _Utils.DeleteShape(_Shape)
            End If
        Next
        _Utils = Nothing

        ' CreateComponent draws into m_objShapePart, so the field must be set before this call.
        CreateComponent()

        m_objShapePart.Page.Update()

        ' Runs after the page update, once the new geometry exists.
        SetGearBehavior(m_objShapePart, CLASS_ID)

        Return setBOMInformations(m_objShapePart)
    End Function

    ''' <summary>
    ''' Draws the rack and, in fast mode, adds three surface finish marks; it ends by copying
    ''' m_bAuthoredState onto the shape and updating it.
    ''' </summary>
    Public Sub CreateComponent()
        Dim objRack As Object
        objRack = CreateRackIShape(m_objShapePart)

        ' Every mark sits at half of Lunghezza along x. The first sits at y = Spessore and z =
        ' half of Altezza, the other two at y = AltezzaPrimitiva with z = Altezza and z = 0.
        If m_bFastMode = True Then
            Dim xRackMill As Double
            Dim yRackMill As Double
            Dim zRackMill As Double

            ' Lengths are converted from m_iUnit to page units first; Utils.PageUnitsToCent then
            ' turns each page value into the coordinate SetSurfaceFinishTeeth receives.
            Dim lenInPageUnits As Double = ConvertToSceneUnit(m_objShapePart.page, m_dblB, m_iUnit)
            Dim wdtInPageUnits As Double = ConvertToSceneUnit(m_objShapePart.page, m_dblH, m_iUnit)
            Dim heiInPageUnits As Double = ConvertToSceneUnit(m_objShapePart.page, m_dblL, m_iUnit)
            Dim baseInPageUnits As Double = ConvertToSceneUnit(m_objShapePart.page, m_dblHo, m_iUnit)

            xRackMill = Utils.PageUnitsToCent(m_objShapePart.Page(), heiInPageUnits / 2)
            yRackMill = Utils.PageUnitsToCent(m_objShapePart.Page(), lenInPageUnits)
            zRackMill = Utils.PageUnitsToCent(m_objShapePart.Page(), wdtInPageUnits / 2)
            SetSurfaceFinishTeeth(objRack, xRackMill, yRackMill, zRackMill, wdtInPageUnits, 3)

            xRackMill = Utils.PageUnitsToCent(m_objShapePart.Page(), heiInPageUnits / 2)
            yRackMill = Utils.PageUnitsToCent(m_objShapePart.Page(), baseInPageUnits)
            zRackMill = Utils.PageUnitsToCent(m_objShapePart.Page(), wdtInPageUnits)
            SetSurfaceFinishTeeth(objRack, xRackMill, yRackMill, zRackMill, wdtInPageUnits, 4)

            xRackMill = Utils.PageUnitsToCent(m_objShapePart.Page(), heiInPageUnits / 2)
            yRackMill = Utils.PageUnitsToCent(m_objShapePart.Page(), baseInPageUnits)
            zRackMill = 0
            SetSurfaceFinishTeeth(objRack, xRackMill, yRackMill, zRackMill, wdtInPageUnits, 4)

        End If

        ' Applied after the marks are added, just before the final update.
        m_objShapePart.AuthoredState = m_bAuthoredState
        m_objShapePart.update()

    End Sub

    ''' <summary>
    ''' Finds or creates the solid tagged "SpurGear Rack" under the part, clears its extrude profile
    ''' and draws a new one. The result is a toothed outline, or in fast mode two plain rectangles.
    ''' </summary>
    Private Function CreateRackIShape(ByVal objParent As Object) As Object

        Dim objGear As Object
        Dim objfeature As Object
        Dim objProfile As Object
        Dim objPoly As Object
        Dim objSegment As Object

        Dim newShape As Boolean

        Dim dblXTemp As Double
        Dim dblYTemp As Double
        Dim dblXPoint As Double
        Dim dblYPoint As Double
        Dim dblXBase As Double

        'Converts all to scene unit.
        Dim lenInPageUnits As Double = ConvertToSceneUnit(m_objShapePart.page, Lunghezza, m_iUnit)
        Dim wdtInPageUnits As Double = ConvertToSceneUnit(m_objShapePart.page, Spessore, m_iUnit)
        Dim heiInPageUnits As Double = ConvertToSceneUnit(m_objShapePart.page, Altezza, m_iUnit)
        ' The tooth depth in page units; the teeth span from Altezza minus this depth up to
        ' Altezza.
        Dim baseInPageUnits As Double = ConvertToSceneUnit(m_objShapePart.page, AltDente, m_iUnit)
        Dim pitchInPageUnit As Double = ConvertToSceneUnit(m_objShapePart.page, Passo, m_iUnit)

        ' When no sub-shape is tagged with this name, a new solid is added under the first shape
        ' component, named and tagged in text slot 100, so the next rebuild finds and reuses it.
        objfeature = GetIShapeByVarName(objParent, "SpurGear Rack")
        If objfeature Is Nothing Then
            objGear = objParent.Components(EyeShapeComponentTypes.eComponentTypeShape).item(1)
            objfeature = objGear.Shapes(EyeShapeTypes.eShapeTypeSolid).add
            objfeature.Name = "SpurGear Rack"

            With objfeature.Components(EyeShapeComponentTypes.eComponentTypeVariable).Add
                .Variable(EyeVariableComponentVariables.eCustomVariableText, 100).Value = "SpurGear Rack"
            End With

            SetShapeAnchorPosition(objfeature, 0, 0, 0)
            newShape = False
        Else
            newShape = True
        End If

        ' The size box is set from Lunghezza, Spessore and Altezza before the profile is redrawn.
        InitializeSizebox(objfeature, lenInPageUnits, wdtInPageUnits, heiInPageUnits)
        SetShapePosition(objfeature, 0, 0, 0)

        'Profilo di estrusione.
        objProfile = objfeature.Components(EyeShapeComponentTypes.eComponentTypeExtrude).item(1)

        'Profilo interno.
        objPoly = objProfile.Profile

        Dim count As Integer = objPoly.Components(EyeShapeComponentTypes.eComponentTypeCurveSegment).Count
        ' Removes the old curve segments from the last to the first so the indices stay valid,
        ' then resets the profile's position and rotation to the origin.
        For i As Integer = count To 1 Step -1
            objPoly.Components(EyeShapeComponentTypes.eComponentTypeCurveSegment).Remove(i)
        Next

        SetShapePosition(objPoly, 0, 0, 0)
        SetShapeRotation(objPoly, 0, 0, 0, 0)

        'Aggiunge un vertice al profilo esterno.
        objSegment = objPoly.Components(EyeShapeComponentTypes.eComponentTypeCurveSegment).Add
        dblXTemp = 0
        dblYTemp = 0
        objSegment.SetStartPoint(dblXTemp, dblYTemp)
        ' Top of the solid base. With Altezza 20 and module 2, the base ends at 20 - 4.5 = 15.5.
        Dim internalY As Double = heiInPageUnits - baseInPageUnits

        If m_bFastMode = False Then

            objSegment.AddLineTo(0, internalY)
            ' Int truncates, so only whole pitches become teeth: a length of 100 with pitch 6.2832
            ' gives 15 teeth, ending at x about 94.25.
            For i As Integer = 0 To Int(lenInPageUnits / pitchInPageUnit) - 1
                dblXBase = pitchInPageUnit * i
                ' In each pitch the outline rises to the tip at 0.28 p, runs along the flat top
                ' until 0.28 p + p/6.5, drops to the base at 0.56 p + p/6.5 and runs flat to p.
                ' For p = 6.2832 these points fall at about 1.759, 2.726, 4.485 and 6.283.
                dblXPoint = dblXBase + pitchInPageUnit * 0.28
                dblYPoint = heiInPageUnits
                objSegment.AddLineTo(dblXPoint, dblYPoint)
                dblXPoint = dblXBase + pitchInPageUnit * 0.28 + pitchInPageUnit / 6.5
                dblYPoint = heiInPageUnits
                objSegment.AddLineTo(dblXPoint, dblYPoint)
                dblXPoint = dblXBase + pitchInPageUnit * 0.56 + pitchInPageUnit / 6.5
                dblYPoint = internalY
                objSegment.AddLineTo(dblXPoint, dblYPoint)
                dblXPoint = dblXBase + pitchInPageUnit
                objSegment.AddLineTo(dblXPoint, dblYPoint)
            Next i
            ' Any length left after the last whole pitch stays flat at base height, then the
            ' outline closes back down to the origin.
            objSegment.AddLineTo(lenInPageUnits, internalY)
            objSegment.AddLineTo(lenInPageUnits, 0)
            objSegment.AddLineTo(dblXTemp, dblYTemp)

        Else

            ' Fast mode draws only the base as a rectangle, then draws the tooth band as a second
            ' closed loop.
            objSegment.AddLineTo(0, internalY)
            objSegment.AddLineTo(lenInPageUnits, internalY)
            objSegment.AddLineTo(lenInPageUnits, 0)
            objSegment.AddLineTo(0, 0) ' Return to origin in order to loop
            ' with next stem profile

            'Inner stem profile
            objSegment = objPoly.Components(EyeShapeComponentTypes.eComponentTypeCurveSegment).Add
            ' The band starts 0.01 page units above the base, so the two loops do not share an
            ' edge.
            objSegment.SetStartPoint(0, internalY + 0.01)
            objSegment.AddLineTo(0, heiInPageUnits)
            objSegment.AddLineTo(lenInPageUnits, heiInPageUnits)
            objSegment.AddLineTo(lenInPageUnits, internalY + 0.01)
            objSegment.AddLineTo(0, internalY + 0.01)

        End If

        'Modifica le proprietà di GEAR e BEVELGEAR in modo tale 
        'da non permettere all'utente una modifica diretta.
        objGear = objfeature.Components(EyeShapeComponentTypes.eComponentTypeSolid).item(1)
        With objGear
            .Variable(EyeSolidComponentVariables.eCustomDefinition).Value = EyeActivatedEditHandles.eEditHandleNone
        End With

        ' Fast mode also sets the size box display precision to 0 and shows the size box only on
        ' selection.
        If m_bFastMode = True Then
            With objfeature.Components(EyeShapeComponentTypes.eComponentTypeSizeBox).item(1)
                .Variable(EyeSizeboxComponentVariables.eSizeboxDisplayPrecision).Value = 0
                .Variable(EyeSizeboxComponentVariables.eSizeboxDisplayType).Value = EyeSizeboxDisplayTypes.eSizeboxDisplaySelection
            End With
        End If
        objfeature.update()
        ' The size box is reset only after the update, so it takes the new geometry.
        objfeature.ResetSizeBox()
        CreateRackIShape = objfeature

    End Function

    'Ricava le informazioni BOM.
    Private Function GetBOMInformation() As Boolean

        ' Returns True once the description, part number and BOM flag are read; if converting the
        ' shape or reading those values throws, it returns False. Failures in custom properties or
        ' the material are swallowed and do not change the result.
        Dim objIronPart As IZPart
        Dim objPartProperties As IZPartProperty
        Dim objCustomProps As IZCustomPropMgr

        Try
            m_cIZElement = XformShapeToIZElement(m_objShapePart)
            objIronPart = m_cIZElement

            m_strDescr = objIronPart.BOMDescription
            m_strPartNumber = objIronPart.BOMPartNumber
            m_bAddToBOM = objIronPart.IncludedInBOM

            Try
                objCustomProps = m_cIZElement.CustomProperties(True)

                ' ReDim(25) gives 26 slots, indices 0 to 25; with more than 25 properties the
                ' array grows to Count + 6 slots, so every property fits.
                ReDim m_tDCustoms(25)

                If (objCustomProps.Count > 25) Then
                    ReDim m_tDCustoms(objCustomProps.Count + 5)
                End If

                For i As Integer = 0 To objCustomProps.Count - 1
                    Dim key As String = ""
                    Dim vv As Object = Nothing
                    objCustomProps.GetAt(i, key, vv)
                    m_tDCustoms(i).strTitle = key
                    ' A property with a Nothing value is stored as an empty string.
                    m_tDCustoms(i).strValue = If(vv Is Nothing, "", vv.ToString())
                Next
            Catch ex As Exception
            End Try

            Try
                objPartProperties = m_cIZElement
                Dim bIsUsingDefaultMaterial As Boolean
                ' Fills m_strMaterial in place; the default-material flag is not used.
                objPartProperties.GetMaterialName(m_strMaterial, bIsUsingDefaultMaterial)
            Catch ex As Exception
            End Try

            Return True

        Catch ex As Exception
            ' Exit Function leaves the default False as the result.
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Writes the part name, the BOM fields, the custom properties, the slot data and the material
    ''' and density from the current fields, and returns True at the end.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean

        Dim strComp As String = ""
        Dim strTolProfile As String = ""

        m_objShapePart = objShape

        'Imposta il nome della parte.
        Dim strPNDesc As String = m_strPartNumber
        ' Mode 1 takes the name from the description; an empty candidate name leaves the shape and
        ' its links unchanged.
        If m_iPartNameMode = 1 Then
            strPNDesc = m_strDescr
        End If
        If strPNDesc <> "" Then
            If m_iPartNameMode <> 2 Then
                m_objShapePart.name = strPNDesc
                Dim objGeometry As Object = m_objShapePart.Links
                Dim linkCount As Integer
                Dim iLink As Integer
                If Not objGeometry Is Nothing Then
                    linkCount = objGeometry.Count
                    ' Each link of the shape gets the same name as the shape.
                    For iLink = 1 To linkCount
                        objGeometry.Item(iLink).Name = strPNDesc
                    Next
                End If
            End If
        End If

        ' Converted only when GetBOMInformation has not already cached the element.
        If m_cIZElement Is Nothing Then
            m_cIZElement = XformShapeToIZElement(m_objShapePart)
        End If

        ' Imposta le informazioni BOM.
        Dim objIronPart As IZPart = m_cIZElement

        objIronPart.BOMDescription = m_strDescr
        objIronPart.BOMPartNumber = m_strPartNumber

        objIronPart.IncludedInBOM = m_bAddToBOM

        ' An empty array is given 26 slots, because indices 0 to 5 are written below.
        If m_tDCustoms Is Nothing Then
            ReDim m_tDCustoms(25)
        End If

        Dim objCustomProps As IZCustomPropMgr = m_cIZElement.CustomProperties(True)
        'Remove the custom properties.
        Dim num As Integer = objCustomProps.Count
        ' Removes num entries, each at position 1, so the remaining entries shift down into that
        ' position on each pass.
        For i As Integer = 1 To num
            objCustomProps.RemoveAt(1)
        Next

        ' The six rack values are added as custom properties first, from the current fields.
        objCustomProps.AddCustomProp(My.Resources.CUSTOM_MODULUS, m_dblM, True)
        objCustomProps.AddCustomProp(My.Resources.CUSTOM_PHEIGHT, m_dblHo, True)
        objCustomProps.AddCustomProp(My.Resources.CUSTOM_HEIGHT, m_dblH, True)
        objCustomProps.AddCustomProp(My.Resources.CUSTOM_THICKNESS, m_dblB, True)
        objCustomProps.AddCustomProp(My.Resources.CUSTOM_LENGTH, m_dblL, True)
        objCustomProps.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)

        'Set the last custom properties.
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MODULUS
        ' Slots 0 to 5 take the six fixed titles and values, with Lunghezza in slot 0; the loop
        ' below skips these titles, so they are not added twice.
        m_tDCustoms(1).strValue = m_dblM
        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_PHEIGHT
        m_tDCustoms(2).strValue = m_dblHo
        m_tDCustoms(3).strTitle = My.Resources.CUSTOM_HEIGHT
        m_tDCustoms(3).strValue = m_dblH
        m_tDCustoms(4).strTitle = My.Resources.CUSTOM_THICKNESS
        m_tDCustoms(4).strValue = m_dblB
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_LENGTH
        m_tDCustoms(0).strValue = m_dblL
        m_tDCustoms(5).strTitle = My.Resources.CUSTOM_MATERIAL
        m_tDCustoms(5).strValue = m_strMaterial

        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For i As Integer = 0 To m_tDCustoms.Length - 1
                    ' Only titles outside the six fixed ones are re-added.
                    If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MODULUS And _
                       m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_PHEIGHT And _
                       m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_HEIGHT And _
                       m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_THICKNESS And _
                       m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH And _
                       m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL Then
                        ' Entries with an empty title or an empty value are skipped, so unused
                        ' array slots add nothing.
                        If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                            objCustomProps.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                        End If
                    End If
                Next
            End If
        End If

        'Set the data of Gear.
        SetData(m_objShapePart)

        'Modifica del materiale.
        Try
            Dim objPartProperty As IZPartProperty = m_cIZElement
            Dim dblTempDensity As Double = objPartProperty.MassDensity

            Try
                ' The material name is set only when the application API version is 10 or higher;
                ' a failure here does not stop the density step.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                    objPartProperty.SetMaterialName(m_strMaterial, False)
                End If
            Catch ex As Exception
            End Try

            ' A positive Density is scaled by 1000; otherwise the density read before the material
            ' name was set is written back.
            If (m_dblDensity > 0) Then
                objPartProperty.MassDensity = m_dblDensity * 1000
            Else
                objPartProperty.MassDensity = dblTempDensity
            End If
        Catch ex As Exception
        End Try

        ' Copied last, after the slot data and material are written.
        m_objShapePart.AuthoredState = m_bAuthoredState

        Return True
    End Function

    ''' <summary>
    ''' Imposta le proprietà nella primitiva.
    ''' </summary>
    ''' <param name="objShape"></param>
    ''' <remarks></remarks>
    Private Sub SetData(ByVal objShape As Object)

        Dim objComponent As Object
        ' Reuses the first variable component, or adds one when the shape has none, so later reads
        ' always find index 1.
        If objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).Count = 0 Then
            objComponent = objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).Add
        Else
            objComponent = objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).item(1)
        End If

        With objComponent
            .Variable(EyeVariableComponentVariables.eCustomVariableText, 0).Value = "IronPRO"
            .Variable(EyeVariableComponentVariables.eCustomVariableText, 1).Value = "PROGears.Rack"
            .Variable(EyeVariableComponentVariables.eCustomVariableText, 2).Value = m_strDesCode
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 0).Value = m_lIDType
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 2).Value = Modulo
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 3).Value = AngPressione
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 10).Value = AltezzaPrimitiva
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 11).Value = Altezza
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 12).Value = Spessore
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 13).Value = Lunghezza
            ' CInt(True) is -1 in Visual Basic, so slot 30 holds -1 or 0, and GetData and
            ' GetFastMode turn it back into the Boolean.
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 30).Value = CInt(m_bFastMode)
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 34).Value = m_iAutoPartNumber
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 35).Value = m_iPartNameMode
            .Variable(EyeVariableComponentVariables.eCustomVariableNumber, 50).Value = m_iUnit
        End With

    End Sub

    ''' <summary>
    ''' Loads the fields from the slots that SetData writes; with no variable component every field
    ''' keeps its current value.
    ''' </summary>
    Public Sub GetData(ByVal objShape As Object)

        Dim objComponent As Object

        ' Text slots 0 and 1 are not read; IsRackShape is the method that checks text slot 1.
        If objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).Count > 0 Then

            objComponent = objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).item(1)

            m_strDesCode = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableText, 2).value

            m_lIDType = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 0).value
            m_dblM = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 2).value
            m_dblAp = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 3).value
            m_dblHo = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 10).value
            m_dblH = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 11).value
            m_dblB = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 12).value
            m_dblL = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 13).value
            m_bFastMode = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 30).value

            ' Ultima scelta fatta dall'utente riguardo all'attribuzione
            ' del part number.
            m_iAutoPartNumber = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 34).value

            m_iPartNameMode = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 35).value

            m_iUnit = objComponent.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 50).value
            ' A shape that stores no unit is treated as millimetres.
            If (m_iUnit = ICUnit.icNone) Then
                m_iUnit = ICUnit.icMillimiter
            End If

            ' The authored state comes from the shape itself, not from a slot.
            m_bAuthoredState = objShape.AuthoredState

        End If

    End Sub

    ''' <summary>
    ''' Returns True when the shape has no variable component or when any stored slot differs from
    ''' its field, and False only when every compared value matches.
    ''' </summary>
    Private Function AreDataChanged(ByVal objShape As Object) As Boolean

        AreDataChanged = True
        Dim objModuloComp As Object
        If objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).count > 0 Then

            objModuloComp = objShape.Components(EyeShapeComponentTypes.eComponentTypeVariable).item(1)

            ' Slot 30 goes through CBool before the comparison, so -1 matches True and 0 matches
            ' False.
            If m_lIDType = objModuloComp.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 0).value AndAlso _
                m_dblM = objModuloComp.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 2).value AndAlso _
                m_dblAp = objModuloComp.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 3).value AndAlso _
                m_dblHo = objModuloComp.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 10).value AndAlso _
                m_dblH = objModuloComp.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 11).value AndAlso _
                m_dblB = objModuloComp.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 12).value AndAlso _
                m_dblL = objModuloComp.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 13).value AndAlso _
                m_bFastMode = CBool(objModuloComp.Variable(EyeVariableComponentVariables.eCustomVariableNumber, 30).value) Then
                AreDataChanged = False
            End If

        End If

    End Function

End Class
