' Builds and maintains a screw without a head, or a stud, as a compound shape in an IronCAD scene,
' taking its dimensions from a row of a standard's data table and keeping its state in the shape's
' variable component. Constructors, the double-click editor and the create and change methods
' share one path. GetData restores the fields from the shape's variables. LoadData, CreateInPart
' or ChangeMeasure fetch the table row, and CreateComponent converts it to scene units, rebuilding
' the solid when asked. setBOMInformations writes part number, description, custom properties,
' material and finish, then SetData persists the fields back. The IC2DProjectedThreads overrides
' report the thread for 2D views, while createHole and RemoveAutomaticHoles replace or delete
' holes tied to the element and its linked instances; m_objShapePart must be assigned first, since
' every unit conversion reads its page.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Math
Imports ICAOCommon.UnitUtils

''' <summary>
''' The Guid is the same value as CLASS_ID, which CreateInPart passes to Utils.SetShapeBehavior;
''' with ClassInterfaceType.None no class interface is generated, so COM clients see the members
''' only through the interfaces the class exposes, and the ProgId is the name used to create it.
''' </summary>
<Guid("32DEF6E0-00BA-11D5-85CD-00E08110F9CF"), _
    ClassInterface(ClassInterfaceType.None), _
    ProgId("Fasteners.ScrewNoHead")> _
Public Class ScrewNoHead
    Inherits ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Leaves every field at its default with no shape attached; a shape must then arrive through
    ''' Create, CreateInPart, ChangeMeasure, Initialize or OpenEditor before anything that reads
    ''' m_objShapePart.page, such as Length or GetValueInSystemUnits, can work.
    ''' </summary>
    Public Sub New()
    End Sub

    'costruttore che riceve il riferimento all'oggetto primitiva e la geometria associata.
    Public Sub New(ByVal objShapePart As Object, ByVal cIZElement As interop.ICApiIronCAD.IZElement)
        ' Both references are set before GetData and LoadData because LoadData converts lengths
        ' through m_objShapePart.page; LoadData runs whatever GetData returns, and this overload
        ' does not read part number, description, BOM flag or custom properties, unlike the
        ' overload taking the element first.
        Me.m_objShapePart = objShapePart
        Me.m_cIZElement = cIZElement
        'leggo dati..
        GetData(Me.m_objShapePart)
        'carico componente
        LoadData()
    End Sub

    'costruttore che riceve il riferimento all'oggetto primitiva e la geometria associata.
    Public Sub New(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal objShapePart As Object)
        ' Same steps as the overload above plus GetBOMInformation, which uses the element passed
        ' here instead of deriving one from the shape, so the BOM fields and custom properties
        ' come from that element.
        Me.m_objShapePart = objShapePart
        Me.m_cIZElement = cIZElement
        'leggo dati..
        GetData(Me.m_objShapePart)
        'carico componente
        LoadData()
        GetBOMInformation()
    End Sub

    'costruttore che riceve la parte nello scenario
    Public Sub New(ByVal objShapePart As Object)
        ' A Nothing shape leaves the object empty; otherwise component and BOM data load only when
        ' GetData recognises the shape's variables, and any exception on the way is swallowed, so
        ' the caller can receive an instance whose fields are only partly filled.
        If Not objShapePart Is Nothing Then
            Try
                Me.m_objShapePart = objShapePart
                If GetData(Me.m_objShapePart) Then
                    Me.LoadData()
                    Me.GetBOMInformation()
                End If
            Catch exc As Exception
            End Try
        End If
    End Sub

    '********************************************************************************************************
    '   PROPRIETA/DATI ACCESSBILI DAL CLIENT

    '*******************************************************************************
    ' UnitOfMeasure
    '
    '> Description: Parameter get the/sets the unit of measure set in the IempiresCam
    '				  app.
    '
    '*******************************************************************************

    Private m_iUnit As ICUnit
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            ' GetData overwrites this field from number variable 50, mapping IUnNone to
            ' millimetres, so a value set here lasts only until the shape is read again;
            ' CreateComponent and the table lookups treat it as the unit of the data file's
            ' numbers.
            UnitOfMeasure = m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
        End Set
    End Property

    Public Property HoleType() As Integer
        Get
            ' Only 4 (through hole) and 5 (blind hole of HoleDepth) make addHoleToPart create a
            ' hole; setting the property rebuilds nothing by itself, while updateHole or
            ' createHole apply it and store it in number variable 20.
            HoleType = m_iHoleType
        End Get
        Set(ByVal Value As Integer)
            m_iHoleType = Value
        End Set
    End Property

    Public Property HoleDepth() As Double
        Get
            ' Passed unchanged to HoleUtils.addSimpleHoleToPart for hole type 5, with no unit
            ' conversion in this class, and persisted in number variable 21.
            HoleDepth = m_dblHoleDepth
        End Get
        Set(ByVal Value As Double)
            m_dblHoleDepth = Value
        End Set
    End Property

    Public Property Texture() As String
        Get
            ' Not stored by SetData; setBOMInformations applies it as the part's surface finish
            ' when non-empty and removes any finish when empty, and LoadData passes it to
            ' DataUtils.GetMaterialDensity together with the material code.
            Texture = m_strTexture
        End Get
        Set(ByVal Value As String)
            m_strTexture = Value
        End Set
    End Property
    Public Property Density() As Double
        Get
            Density = m_dblDensity
        End Get
        Set(ByVal Value As Double)
            ' Zero or negative values are ignored, so the previous density stays;
            ' setBOMInformations multiplies a positive density by 1000 for MassDensity and
            ' otherwise keeps the density the part already has.
            If Value > 0 Then
                m_dblDensity = Value
            End If
        End Set
    End Property

    'identificazione automatica del nome della parte 
    Public Property PartNameMode() As Integer
        Get
            ' Read by setBOMInformations: 1 names the part after the description, 2 never renames
            ' the shape or its links, and any other value uses the '@' part name or the generated
            ' part number. Persisted in number variable 48.
            PartNameMode = m_iPartNameMode
        End Get
        Set(ByVal Value As Integer)
            m_iPartNameMode = Value
        End Set
    End Property


    'riferimento alla primitive nello scenario.
    Public ReadOnly Property ShapePart() As Object
        Get
            ' The shape is reassigned by Create, CreateInPart, ChangeMeasure, Initialize,
            ' OpenEditor and setBOMInformations, so this returns whichever shape was handled last.
            ShapePart = m_objShapePart
        End Get
    End Property

    Public ReadOnly Property IZElementPart() As Object
        Get
            ' Stays Nothing until GetBOMInformation or setBOMInformations derives the element from
            ' the shape, unless a constructor received one; createHole returns early and
            ' RemoveAutomaticHoles reads its Id, so both depend on it.
            IZElementPart = Me.m_cIZElement
        End Get
    End Property


    'identificatore UNIVOCO del componente...
    Public Property CompUniqueID() As Long
        Get
            ' Create assigns Utils.GenerateUniqueID only while this is still zero; SetData stores
            ' it as a Double in number variable 2 and GetData reads it back.
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    Public Property IDTypeComponent() As Integer
        Get
            ' Holds a ScrewTypes value from 1 to 9 that picks the branch in CreateComponent and
            ' the screw-type section read from the INI file for part number, description and
            ' custom data; any other value makes CreateComponent change nothing.
            IDTypeComponent = m_iScrewType
        End Get
        Set(ByVal Value As Integer)
            m_iScrewType = Value
        End Set
    End Property

    '> Length
    'Get/Set della lunghezza della vite.
    Public Property [Length]() As Double
        Get
            ' m_dblL is kept in scene (page) units and the getter converts it to m_iUnit; an unset
            ' unit (0) is replaced by millimetres and written back to m_iUnit before converting.
            ' The page comes from m_objShapePart, so a shape is required.
            If m_iUnit = 0 Then
                m_iUnit = ICUnit.IUnMillimeters
            End If
            Return Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, m_dblL, m_iUnit)
        End Get
        Set(ByVal Value As Double)
            ' The setter stores the value as given, in scene units, without the conversion the
            ' getter applies; CreateInPart later passes this field to the table lookup that picks
            ' the row.
            Me.m_dblL = Value
        End Set
    End Property

    Public Property Diameter() As Double
        Get
            ' Major diameter in scene units, set from column 1 by CreateComponent; unlike Length,
            ' no conversion is applied on get or set.
            Return Me.m_dblD
        End Get
        Set(ByVal Value As Double)
            Me.m_dblD = Value
        End Set
    End Property

    Public Property IDNormativa() As Integer
        Get
            ' Selects the library data folder through Utils.GetLibraryDataFolder in every lookup
            ' of this class, and is stored in number variable 5.
            Return Me.m_iIDNorma
        End Get
        Set(ByVal Value As Integer)
            Me.m_iIDNorma = Value
        End Set
    End Property

    Public Property Normative() As String
        Get
            ' Substituted for <N> in part number, description, part name and custom values, and
            ' written as the CUSTOM_NORME property; ReloadIniInformations passes this field to the
            ' INI reader.
            Normative = Me.m_strNorma
        End Get
        Set(ByVal Value As String)
            Me.m_strNorma = Value
        End Set
    End Property

    Public Property NormativeDescription() As String
        Get
            ' Substituted for the <ND> token by setBOMInformations and stored in name variable 18.
            NormativeDescription = Me.m_strNormDescr
        End Get
        Set(ByVal Value As String)
            Me.m_strNormDescr = Value
        End Set
    End Property

    Public Property Code() As String
        Get
            ' The size code used as the row key in the data file, substituted for <C> and written
            ' as the CUSTOM_MEASURE property; ChangeMeasure replaces it only after the new row has
            ' been found.
            Code = Me.m_strCodice
        End Get
        Set(ByVal Value As String)
            Me.m_strCodice = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            ' Material code: the <M> token, the CUSTOM_MATERIAL property, the key for the density
            ' lookup in LoadData and, on API version 10 or later, the material name set on the
            ' part.
            Material = Me.m_strMatCode
        End Get
        Set(ByVal Value As String)
            Me.m_strMatCode = Value
        End Set
    End Property

    Public Property FileData() As String
        Get
            ' Data file name, appended to the library data folder and component folder 2 to locate
            ' the table, and used by ReloadIniInformations as the key for the norm name and
            ' description.
            Return Me.m_strDataFile
        End Get
        Set(ByVal Value As String)
            Me.m_strDataFile = Value
        End Set
    End Property

    Public Property FileMaterial() As String
        Get
            ' File name under Utils.GetMaterialFolder from which LoadData reads the density.
            Return Me.m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            Me.m_strFileMaterial = Value
        End Set
    End Property

    Public Property PartNumber() As String
        Get
            ' Overwritten by setBOMInformations when PartNumberAuto is 0 or 2, then written to the
            ' element's BOMPartNumber; in the other modes the value set here reaches the BOM
            ' unchanged.
            Return Me.m_strPartNumber
        End Get
        Set(ByVal Value As String)
            Me.m_strPartNumber = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.m_strDescription
        End Get
        Set(ByVal Value As String)
            Me.m_strDescription = Value
        End Set
    End Property

    Public Property AddToBOM() As Boolean
        Get
            ' Copied to IZPart.IncludedInBOM by setBOMInformations and read back from it by
            ' GetBOMInformation.
            Return Me.m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bAddToBOM = Value
        End Set
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            ' The prefix is prepended only when setBOMInformations generates the part number
            ' (modes 0 and 2) and never appears in the part name taken from it; persisted as
            ' number 47 through CInt of the Boolean.
            Return Me.m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bUsePNPrefix = Value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            Return Me.m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            Me.m_strPNPrefix = Value
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        Get
            ' Mode switch for setBOMInformations: 1 skips the INI templates entirely, 0 generates
            ' both part number and description, 2 only the part number, 3 only the description.
            ' Stored in number variable 4.
            Return Me.m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            Me.m_iAutoPartNumber = Value
        End Set
    End Property

    Public Property CustomData() As tCustomData()
        Get
            ' Title/value pairs shared with the dialog: setBOMInformations reserves slots 0 to 3
            ' for material, measure, norm and length and appends INI and file entries after them,
            ' while GetBOMInformation refills the array from the element's custom properties.
            Return Me.m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            Me.m_tDCustoms = Value
        End Set
    End Property

    '********************************************************************************************************
    '   CODICE SPECIFICO PER ESTENSIONE IC2DPROJECTEDTHREAD

    Public Overrides ReadOnly Property IC2DProjectedThreads_Callout() As String
        Get
            IC2DProjectedThreads_Callout = m_strCallout
        End Get
    End Property

    Public Overrides Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean

        OuterDiameter = GetValueInSystemUnits(m_dblD)
        ' The inner diameter is the major diameter minus one pitch, so M10 x 1.5 draws 10 and 8.5.
        ' Both values pass through GetValueInSystemUnits, which takes them in scene units
        ' whatever m_iUnit holds.
        InnerDiameter = GetValueInSystemUnits(m_dblD - m_dblP)

        ' Always reports success, so GetProjectedThreadInformation carries on to the taper step.
        IC2DProjectedThreads_GetDiameters = True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean

        ' Returns False: the screw supplies no hole data, consistent with HoleInformationFlags of
        ' 0 and GetIsHole reporting an external thread.
        IC2DProjectedThreads_GetHoleInformation = False

    End Function

    Public Overrides Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean

        ' The thread belongs to the screw itself, so it is reported as external rather than as a
        ' tapped hole.
        IsHole = False
        IC2DProjectedThreads_GetIsHole = True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean
        ' Returns the threaded length and its offset from the start; both are worked out in scene
        ' units and converted only at the end.
        Dim dblLengthOut As Double
        Dim dblOffsetOut As Double
        Dim dblInnerD As Double
        Dim dblStep As Double
        Dim dblHStd As Double
        Dim dblHStdGamboD As Double


        ' dblStep comes to half the pitch, and dblHStd is the axial length of a chamfer of angle
        ' m_dblSmUp over that radial depth, P/2 · tan(SmUp/2). Example: D 10, P 1.5, SmUp 90 gives
        ' 0.75 · tan 45° = 0.75.
        dblInnerD = m_dblD - m_dblP
        dblStep = (m_dblD - dblInnerD) / 2
        dblHStd = Abs(dblStep * Sin(PI / 180 * m_dblSmUp / 2) / Cos(PI / 180 * m_dblSmUp / 2))

        ' Axial length of the chamfer over the step from D down to Dp. Example: D 10, Dp 7, SmDown
        ' 90 gives 1.5 · tan 45° = 1.5. Abs keeps both lengths positive for negative angles or a
        ' Dp above D.
        dblHStdGamboD = Abs((m_dblD - m_dblDp) / 2 * Sin(PI / 180 * m_dblSmDown / 2) / Cos(PI / 180 * m_dblSmDown / 2))

        ' The thread is shortened by both chamfers and starts after the first one: with L 30 and
        ' the values above, length is 30 − 0.75 − 1.5 = 27.75 and offset 0.75.
        dblLengthOut = m_dblL - dblHStd - dblHStdGamboD 'spostamento della lunghezza della testa nel caso di cilindrica
        dblOffsetOut = dblHStd

        ' Studs ignore the chamfers: offset is half a pitch and length is L + LRadice − HCalotta −
        ' P/2, so L 20, LRadice 8, HCalotta 1 and P 1.5 give 20 + 8 − 1 − 0.75 = 26.25.
        If Me.m_iScrewType = ScrewTypes.PRIGIONIERE Then
            dblOffsetOut = m_dblP / 2
            dblLengthOut = m_dblL + m_dblLRadice - m_dblHCalotta - m_dblP / 2
        End If

        IC2DProjectedThreads_GetPositionInformation = True
        ' The function always returns True; conversion comes last so the arithmetic above stays in
        ' scene units.
        Length = GetValueInSystemUnits(dblLengthOut)
        OffsetDistance = GetValueInSystemUnits(dblOffsetOut)
    End Function

    Public Overrides Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean

        ' Runs the individual queries in order, and the first one returning False stops the chain,
        ' leaving the remaining ByRef outputs as the caller passed them. Initialize comes first
        ' because, given a shape, it reloads every dimension from that shape's variables, so the
        ' reported thread follows what SetData stored rather than the data table.
        Dim bOK As Boolean

        bOK = True

        If bOK = True Then bOK = IC2DProjectedThreads_Initialize(Shape)
        If bOK = True Then bOK = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If bOK = True Then bOK = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If bOK = True Then bOK = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If bOK = True Then bOK = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If bOK = True Then bOK = IC2DProjectedThreads_GetIsHole(IsHole)
        If bOK = True Then bOK = IC2DProjectedThreads_GetTaperProjection(TaperProjection)

        IC2DProjectedThreads_GetProjectedThreadInformation = bOK

    End Function

    Public Overrides Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean

        ' No taper: the thread is cylindrical, and GetTaperProjection likewise reports False.
        Angle = 0.0#
        IC2DProjectedThreads_GetTaperFromMajorDiameter = True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean

        TaperProjection = False
        IC2DProjectedThreads_GetTaperProjection = True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean

        VecX = 0.0#
        VecY = 0.0#
        ' The thread axis is reported as the shape's local −Z direction.
        VecZ = -1.0#
        IC2DProjectedThreads_GetThreadDirection = True

    End Function

    Public Overrides ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        Get
            IC2DProjectedThreads_HoleInformationFlags = 0
        End Get
    End Property

    Public Overrides Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean
        Dim bOK As Boolean

        ' A Nothing shape keeps the current m_objShapePart and reports success; otherwise the
        ' shape replaces it and the result is GetData's, which is False when the shape's variables
        ' do not mark it as a ScrewNoHead, with the fields keeping their old values.
        bOK = True
        If Not Shape Is Nothing Then
            Me.m_objShapePart = Shape
            bOK = GetData(Shape)
        End If

        IC2DProjectedThreads_Initialize = bOK

    End Function

    Public Overrides ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        Get
            ' m_lDwgTransferFlags is 0 until GetData recognises a shape and sets it to 1.
            IC2DProjectedThreads_ProjectionFlags = Me.m_lDwgTransferFlags
        End Get
    End Property
    Private Function GetValueInSystemUnits(ByVal Value As Double) As Double
        Dim objUnitUtils As ICAOCommon.UnitUtils
        objUnitUtils = New ICAOCommon.UnitUtils
        ' The source unit is the scene's (page units, as CreateComponent converts the table's rows), and
        ' the page comes from m_objShapePart. This needs a shape to be assigned first.
        GetValueInSystemUnits = objUnitUtils.ConvertUnits(m_objShapePart.Page, Value, ICUnit.ic_Meter, ICUnit.IUnSysUnits)
        objUnitUtils = Nothing
    End Function
    '********************************************************************************************************
    '   IMPLEMENTO METODI PER LE FASTENER

    'DOUBLE CLICK PER MODIFICARE VALORI
    ' ovviamente è specifica della singola feature.
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        ' Entry point for a double-click on the part: it finds the host's API object, stops if any
        ' dialog of that process is open, checks the licence and hands over to OpenEditor.
        Dim dlgFastener As dlgFasteners
        Dim wndIC As Win32HWNDWrapper
        Dim i As Integer
        Dim oApp As Object
        Dim iApp As interop.ICApiIronCAD.IZBaseApp

        Dim IProLic As IPROMain.IPROLic
        Dim licError1 As Long
        Dim licError2 As Long
        Dim bLicensed As Boolean

        'verifico licenze
        IProLic = New IPROMain.IPROLic
        licError1 = 0
        licError2 = 0
        bLicensed = False

        ' The application object is late bound (Option Strict Off); the IronCAD interface is tried
        ' first and the other host interface only if that yields nothing, each attempt swallowing
        ' its exception. If both fail, iApp stays Nothing and the GetProcessID call below raises.
        oApp = objPart.application
        iApp = Nothing
        Try
            iApp = oApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If iApp Is Nothing Then
                iApp = oApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        'get the ID Process
        Dim iIronPID As Integer
        iIronPID = iApp.GetProcessID()

        'verifico non ci siano maschere aperte
        Dim oGetIcWindows As IPROGetICOpenDialogs.GetICOpenWindows
        oGetIcWindows = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Any open dialog in the host process ends the double-click silently, without opening the
        ' editor.
        If oGetIcWindows.AreAllDialogsClosed(iIronPID) = False Then Exit Sub

        ' Add-in builds call the add-in licence check with messages shown (SilentMode False); both
        ' the instantiate-application and OK results count as licensed, and every other result
        ' leaves bLicensed False.
        If IProLic.IsIronCADAddinVersion = True Then
            IProLic.SilentMode = False
            Select Case IProLic.VerifyIronCADAddInLicense(iApp)
                Case IPROMain.IPROLic.LicenseAddinType.License_IstantiateAPPLICATION
                    bLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.License_OK
                    bLicensed = True
            End Select
        Else
            ' Other builds check the licence file in the application folder silently;
            ' verifyLicense returns one code and fills licError2 with another, and the licence is
            ' accepted only when their difference equals the fixed constant below.
            IProLic.SilentMode = True
            licError1 = IProLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", licError2)
            If licError1 - licError2 = 15061985 Then
                bLicensed = True
            Else
                bLicensed = False
            End If
        End If

        ' The editor opens even without a licence; the flag only tells the dialog to treat the
        ' licence as expired.
        OpenEditor(objPart, bLicensed)
    End Sub

    ''' <summary>
    ''' The double-click's work after the licence check: the fastener's data read back from the
    ''' shape and dlgFasteners opened on it (LicenseExpired when the check failed).
    ''' </summary>
    Friend Sub OpenEditor(ByVal objPart As Object, ByVal bLicensed As Boolean)
        Dim dlgFastener As dlgFasteners
        Dim wndIC As Win32HWNDWrapper
        Dim i As Integer
        Dim oApp As Object
        ' The shape is assigned before GetData so LoadData's unit conversions use this part's
        ' page; if the shape is not a ScrewNoHead, or GetBOMInformation fails, no dialog opens.
        Me.m_objShapePart = objPart


        If Me.GetData(objPart) Then
            Me.LoadData()

            'carico informazioni del BOM
            If Me.GetBOMInformation() Then
                'creo dialogo più specifico 
                dlgFastener = New dlgFasteners
                oApp = objPart.application
                'RECUPERO L'HANDLE COME DA DOCUMENTAZIONE IRONCAD...HOOK order!!
                i = oApp.hwnd
                ' The host's main window handle, read as an Integer and wrapped as an IntPtr,
                ' becomes the owner the dialog is shown with.
                wndIC = New Win32HWNDWrapper(CType(i, IntPtr))

                ' The dialog receives this instance, already filled by GetData, LoadData and
                ' GetBOMInformation, together with the part it was read from.
                dlgFastener.OnEdit = True
                dlgFastener.LicenseExpired = Not bLicensed
                dlgFastener.ComponentToEdit = Me
                dlgFastener.PartToEdit = objPart
                dlgFastener.Show(wndIC)
            End If
        End If
    End Sub

    'CREATE: COSTRUISCO LA FEATURE A PARTIRE DAL PUNTO.
    Public Function Create(ByVal objParent As Object) As Object
        Dim myUtils As ICAOCommon.SceneUtils
        Dim objShape As Object
        ' An ID already set by the caller is kept; only a zero ID gets a new one from
        ' Utils.GenerateUniqueID, and SetData later writes it to number variable 2.
        If Me.m_lngCompID = 0 Then
            Me.m_lngCompID = Utils.GenerateUniqueID
        End If
        myUtils = New ICAOCommon.SceneUtils
        ' The new compound shape is added to the shape history of objParent and becomes
        ' m_objShapePart before CreateInPart fills it; Create returns that shape whatever
        ' CreateInPart reports, so a failed table lookup still yields an empty compound shape.
        objShape = myUtils.GetShapeHistory(objParent)
        Me.m_objShapePart = objShape.Shapes(IronCADCOMInterop.EyeShapeTypes.triCompoundShape).Add
        CreateInPart(Me.m_objShapePart)
        myUtils = Nothing

        Create = Me.m_objShapePart
    End Function


    'CREATE IN PART: COSTRUISCO LA FEATURE A PARTIRE DALL'ELEMENTO PASSATO.
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim dummyVariant As Object

        Dim strValues() As String
        Dim myUtils As Object
        Dim objComp As Object
        Dim objels As Object
        Dim iels As Int32
        'resetto eventuale comportamento dell'objShape
        Utils.ResetShapeBehavior(objShape)

        ' Behaviour on the shape is reset before rebuilding and set again with CLASS_ID at the
        ' end, after geometry and BOM data are in place.
        Me.m_objShapePart = objShape

        Dim strPath As String
        Dim strFile As String
        strPath = Utils.GetLibraryDataFolder(Me.m_iIDNorma)
        ' The table path is library data folder for the norm, then component folder 2, then the
        ' data file name, joined with no separator added here. The row is chosen by m_strCodice
        ' and m_dblL as held in the fields; if none is found nothing else happens and the function
        ' returns False.
        strFile = Utils.GetLibraryCompFolder(2)

        'apro il file dove trovare i dati della norma
        If DataUtils.GetComponentData(strPath & strFile & Me.m_strDataFile, m_strCodice, m_dblL, m_iUnit, strValues) Then

            'ricavo il valore di D/DADM
            m_strPNData = strValues(strValues.Length - 1).Trim

            'valuto se ci sono dati custom nel file di configurazione e li devi attaccare alla parte

            Dim index As Integer
            ' The last column of the row holds the value later substituted for <X>. Columns
            ' starting with '#' are custom data: ReDim Preserve to −1 empties the array, then each
            ' such column is appended, e.g. '#Finish=Zinc' becomes 'Finish=Zinc', which
            ' setBOMInformations later splits on '='.
            index = 0

            'resetto array variabile:
            ReDim Preserve m_strCustomDataComp(-1)
            Dim i As Integer
            For i = 0 To strValues.Length - 1
                If strValues(i).Trim.StartsWith("#") = True Then
                    'prendo il testo fino a +
                    ReDim Preserve m_strCustomDataComp(index)
                    ' Replace removes every '#' in the column, not only the leading one.
                    m_strCustomDataComp(index) = strValues(i).Trim.Replace("#", "")
                    index = index + 1

                End If
            Next i
            'metto dati nella shape.
            Utils.SetCustomDataFileData(Me.m_objShapePart, m_strCustomDataComp)


            ' cancello tutti gli elementi dell'oggetto primitivo esistente
            myUtils = New ICAOCommon.SceneUtils
            ' Every child of the shape's history is deleted from the last index down to 1, so
            ' removing one never shifts the indexes still to be visited; CreateComponent then
            ' builds the new geometry in their place.
            objComp = myUtils.GetShapeHistory(objShape)

            objels = objComp.Shapes
            iels = objels.Count
            Dim p2 As Int32
            For p2 = iels To 1 Step -1
                dummyVariant = objels.Item(p2)
                If Not dummyVariant Is Nothing Then
                    myUtils.DeleteShape(dummyVariant)
                End If
            Next p2
            ' CreateComponent with True reads the dimensions into scene units and rebuilds the
            ' solid; setBOMInformations then writes BOM data and custom properties and, through
            ' SetData, persists every field into the shape's variables.
            myUtils = Nothing

            ' create screw
            Me.CreateComponent(strValues, True)

            'RECUPERO LE INFORMAZIONI DA SETTARE NEL BOM..
            Me.setBOMInformations(Me.m_objShapePart)

            'setto il comportamento per alcune shape.
            Utils.SetShapeBehavior(Me.m_objShapePart, CLASS_ID)

            ' Reaching this page update is the only way CreateInPart returns True.
            Call Me.m_objShapePart.Page.Update()
            Return True

        End If
    End Function


    'CHANGE DEL COMPONENTE
    Public Function ChangeMeasure(ByRef objShape As Object, ByVal strNewMeasure As String) As Boolean
        ' Works like CreateInPart on an existing shape: GetData must first recognise it, otherwise
        ' nothing changes and False is returned; on success the result is that of
        ' setBOMInformations.
        Dim dummyVariant As Object

        Dim strValues() As String
        Dim myUtils As Object
        Dim objComp As Object
        Dim objels As Object
        Dim iels As Int32

        'recupero i dati preliminarmente
        If Me.GetData(objShape) Then

            'assegno il riferimento alla primitiva per i valori che verranno tutti settati.
            Me.m_objShapePart = objShape

            Dim strPath As String
            Dim strFile As String
            strPath = Utils.GetLibraryDataFolder(Me.m_iIDNorma)
            strFile = Utils.GetLibraryCompFolder(2)

            ' For millimetre data the code must start with 'M', so '10' becomes 'M10' while 'M10'
            ' is kept; codes in other units are used as passed.
            If m_iUnit = ICUnit.IUnMillimeters Then
                If strNewMeasure.StartsWith("M") = False Then
                    strNewMeasure = "M" & strNewMeasure
                End If

            End If

            ' The current length is converted from scene units to m_iUnit, so the new size is
            ' looked up with the part's existing length; if no row matches both, the part is left
            ' untouched and False is returned.
            If DataUtils.GetComponentData(strPath & strFile & Me.m_strDataFile, strNewMeasure, Utils.ConvertFromPageUnitToUnit(objShape.page, Me.m_dblL, Me.m_iUnit), m_iUnit, strValues) Then
                'ricavo il valore di D/DADM
                m_strPNData = strValues(strValues.Length - 1).Trim

                'valuto se ci sono dati custom nel file di configurazione e li devi attaccare alla parte

                Dim index As Integer
                index = 0

                'resetto array variabile:
                ReDim Preserve m_strCustomDataComp(-1)
                Dim i As Integer
                For i = 0 To strValues.Length - 1
                    If strValues(i).Trim.StartsWith("#") = True Then
                        'prendo il testo fino a +
                        ReDim Preserve m_strCustomDataComp(index)
                        m_strCustomDataComp(index) = strValues(i).Trim.Replace("#", "")
                        index = index + 1

                    End If
                Next i
                'metto dati nella shape.
                Utils.SetCustomDataFileData(Me.m_objShapePart, m_strCustomDataComp)


                ' cancello tutti gli elementi dell'oggetto primitivo esistente
                myUtils = New ICAOCommon.SceneUtils
                objComp = myUtils.GetShapeHistory(objShape)

                objels = objComp.Shapes
                iels = objels.Count
                Dim p2 As Int32
                For p2 = iels To 1 Step -1
                    dummyVariant = objels.Item(p2)
                    If Not dummyVariant Is Nothing Then
                        myUtils.DeleteShape(dummyVariant)
                    End If
                Next p2
                myUtils = Nothing
                ' The new code is stored only after the old geometry is gone and before
                ' CreateComponent and setBOMInformations, which put it into names and the
                ' CUSTOM_MEASURE property.
                Me.m_strCodice = strNewMeasure
                ' create screw
                Me.CreateComponent(strValues, True)
                'RECUPERO LE INFORMAZIONI DA SETTARE NEL BOM..
                Return Me.setBOMInformations(Me.m_objShapePart)
            End If
        End If
    End Function

    Public Function ReloadIniInformations() As Boolean

        Dim strDir As String
        Dim strLibFolder As String
        Dim strFile As String

        ' Reads the norm name and description for this data file from the family INI file
        ' (GetLibraryINIFile(2)) in the norm's library folder; a trailing backslash is added when
        ' missing so the file name can be appended.
        strLibFolder = Utils.GetLibraryDataFolder(Me.m_iIDNorma)

        If strLibFolder.EndsWith("\") = False Then
            strLibFolder = strLibFolder & "\"
        End If


        strFile = Utils.GetLibraryINIFile(2)
        strDir = strLibFolder

        'leggo le informazioni per popolare BOM Cn ordine
        Return DataUtils.GetNormeInfoFromIni(strDir & strFile, Me.m_strDataFile, m_strNorma, m_strNormDescr)

    End Function

    Public Function setBOMInformations(ByVal objShape As Object) As Boolean

        Dim strLibFolder As String

        ' The library folder and INI file name found here serve both the part number templates and
        ' the custom data definitions further down.
        strLibFolder = Utils.GetLibraryDataFolder(Me.m_iIDNorma)

        m_objShapePart = objShape

        Dim dblLCV As Double
        'setto le proprietà che servono al BOM, per adesso fa prima cancellarle e metterle di nuovo...
        'verifico il tipo di unità
        dblLCV = Utils.ConvertFromPageUnitToUnit(Me.m_objShapePart.page, Me.m_dblL, Me.m_iUnit)
        Dim strNewPartName As String
        strNewPartName = ""

        Dim strINI As String

        '**************GESTISCO OPZIONI DI PART NUMBER E DESCRIPTION**:
        strINI = Utils.GetLibraryINIFile(2)

        Dim strPN As String
        Dim strDescr As String
        strDescr = ""
        strPN = ""

        ' PartNumberAuto 1 skips all template work and keeps the part number and description
        ' already in the fields; strNewPartName then stays empty unless PartNameMode 1 supplies
        ' the description.
        If Me.m_iAutoPartNumber <> 1 Then
            If DataUtils.GetPartNumberAndDescription(strLibFolder, strINI, Me.m_iScrewType, strPN, strDescr) Then
                strPN = strPN.Trim.Replace(vbTab, "")

                Dim bHasName As Boolean

                bHasName = False

                ' A part number template may carry a part name after '@': 'SCR-<C>x<L>@Screw <C>'
                ' gives part number 'SCR-<C>x<L>' and name 'Screw <C>'. Only the first two pieces
                ' are used.
                If strPN.Contains("@") Then
                    Dim strPNValues() As String
                    strPNValues = strPN.Split(New Char() {"@"c}, StringSplitOptions.RemoveEmptyEntries)
                    strPN = strPNValues(0).Trim

                    bHasName = True
                    strNewPartName = strPNValues(1).Trim

                    ' Tokens: <C> code, <L> rounded length, <M> material, <N> norm, <ND> norm
                    ' description, <X> last table column, while <Mc> and <Md> are removed. With
                    ' code 'M10' and length 25 the name 'Screw <C>x<L>' becomes 'Screw M10x25'.
                    strNewPartName = strNewPartName.Replace("<C>", Me.m_strCodice)
                    strNewPartName = strNewPartName.Replace("<L>", Math.Round(dblLCV, 3).ToString.Replace(",", "."))
                    strNewPartName = strNewPartName.Replace("<M>", Me.m_strMatCode)
                    strNewPartName = strNewPartName.Replace("<N>", Me.m_strNorma)
                    strNewPartName = strNewPartName.Replace("<ND>", Me.m_strNormDescr)
                    strNewPartName = strNewPartName.Replace("<X>", Me.m_strPNData)
                    strNewPartName = strNewPartName.Replace("<Mc>", "")
                    strNewPartName = strNewPartName.Replace("<Md>", "")
                End If


                ' Modes 0 and 2 build the part number; without an '@' name the part name is the
                ' substituted number taken before the prefix is added, so the prefix appears only
                ' in the BOM part number.
                If Me.m_iAutoPartNumber = 0 Or Me.m_iAutoPartNumber = 2 Then

                    Me.m_strPartNumber = strPN
                    Me.m_strPartNumber = Me.m_strPartNumber.Replace("<C>", Me.m_strCodice)
                    Me.m_strPartNumber = Me.m_strPartNumber.Replace("<L>", Math.Round(dblLCV, 3).ToString.Replace(",", "."))
                    Me.m_strPartNumber = Me.m_strPartNumber.Replace("<M>", Me.m_strMatCode)
                    Me.m_strPartNumber = Me.m_strPartNumber.Replace("<N>", Me.m_strNorma)
                    Me.m_strPartNumber = Me.m_strPartNumber.Replace("<ND>", Me.m_strNormDescr)
                    Me.m_strPartNumber = Me.m_strPartNumber.Replace("<X>", Me.m_strPNData)
                    Me.m_strPartNumber = Me.m_strPartNumber.Replace("<Mc>", "")
                    Me.m_strPartNumber = Me.m_strPartNumber.Replace("<Md>", "")

                    If bHasName = False Then
                        strNewPartName = Me.m_strPartNumber
                    End If

                    If Me.m_bUsePNPrefix Then
                        Me.m_strPartNumber = Me.m_strPNPrefix & Me.m_strPartNumber
                    End If
                End If

                ' Modes 0 and 3 build the description from the INI template, with tabs removed and
                ' the same token substitution.
                If Me.m_iAutoPartNumber = 0 Or Me.m_iAutoPartNumber = 3 Then
                    strDescr = strDescr.Trim.Replace(vbTab, "")
                    Me.m_strDescription = strDescr

                    Me.m_strDescription = Me.m_strDescription.Replace("<C>", Me.m_strCodice)
                    Me.m_strDescription = Me.m_strDescription.Replace("<L>", Math.Round(dblLCV, 3).ToString.Replace(",", "."))
                    Me.m_strDescription = Me.m_strDescription.Replace("<M>", Me.m_strMatCode)
                    Me.m_strDescription = Me.m_strDescription.Replace("<N>", Me.m_strNorma)
                    Me.m_strDescription = Me.m_strDescription.Replace("<ND>", Me.m_strNormDescr)
                    Me.m_strDescription = Me.m_strDescription.Replace("<X>", Me.m_strPNData)
                    Me.m_strDescription = Me.m_strDescription.Replace("<Mc>", "")
                    Me.m_strDescription = Me.m_strDescription.Replace("<Md>", "")
                End If
            End If
        End If

        ' PartNameMode 1 names the part after the description even when no template was read, in
        ' which case the description field as it stands is used.
        If Me.m_iPartNameMode = 1 Then
            strNewPartName = Me.m_strDescription
        End If

        ' An empty name, or PartNameMode 2, leaves the shape name unchanged; otherwise the shape
        ' and every one of its links receive the same name.
        If strNewPartName <> "" Then
            If Me.m_iPartNameMode <> 2 Then
                Me.m_objShapePart.name = strNewPartName
                'scorro i links e assegno il nome alle parti
                Dim objlinks As Object
                objlinks = Me.m_objShapePart.Links
                If Not objlinks Is Nothing Then
                    Dim il As Integer

                    'dovrebbe essercene solo uno perchè è internal link.
                    For il = 1 To objlinks.Count
                        objlinks.Item(il).Name = strNewPartName
                    Next il
                End If

            End If
        End If

        'recupero le informazioni per il BOM e assegno tali informazioni alla feature
        'PART NUMBER e descrizione
        If m_cIZElement Is Nothing Then
            ' The element is derived from the shape only when none is held yet; AddEDOToElm runs
            ' on it before the BOM description, part number and inclusion flag are written.
            m_cIZElement = Utils.XformShapeToIZElement(Me.m_objShapePart)
        End If

        Dim IZp As interop.ICApiIronCAD.IZPart
        IZp = m_cIZElement
        Utils.AddEDOToElm(m_cIZElement)
        IZp.BOMDescription = m_strDescription
        IZp.BOMPartNumber = m_strPartNumber
        IZp.IncludedInBOM = m_bAddToBOM

        ' A missing array gets 51 slots so the fixed slots 0 to 3 and later entries have room; an
        ' array already filled by GetBOMInformation is reused at its own size.
        If m_tDCustoms Is Nothing Then
            ReDim Preserve m_tDCustoms(50)
        End If
        ' Custom data columns stored on the shape by CreateInPart, ChangeMeasure or LoadData are
        ' read back here in 'Title=Value' form.
        m_strCustomDataComp = Utils.GetCustomDataFileData(Me.m_objShapePart)

        Try
            Dim iCustomData As interop.ICApiIronCAD.IZCustomPropMgr
            iCustomData = m_cIZElement.CustomPropMgr(True)
            Dim i As Integer
            Try
                ' All existing custom properties are removed, last index first, and a failure
                ' while removing is ignored so the new properties are still added.
                For i = iCustomData.Count - 1 To 0 Step -1
                    iCustomData.RemoveAt(i)
                Next i
            Catch ex As Exception

            End Try

            ' Material, measure and norm are always added and kept in slots 0 to 2; length is
            ' added, in the unit of measure, only when m_dblL is positive, otherwise slot 3 keeps
            ' whatever it held.
            iCustomData.AddCustomProp(My.Resources.CUSTOM_MATERIAL, Me.m_strMatCode, True)
            iCustomData.AddCustomProp(My.Resources.CUSTOM_MEASURE, Me.m_strCodice, True)
            iCustomData.AddCustomProp(My.Resources.CUSTOM_NORME, Me.m_strNorma, True)

            'aggiungo come dati sul componente anche i 3 parametri standard della dialog
            'utilizzo array temporaneo per le custom...

            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MATERIAL
            m_tDCustoms(0).strValue = Me.m_strMatCode

            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MEASURE
            m_tDCustoms(1).strValue = Me.m_strCodice

            m_tDCustoms(2).strTitle = My.Resources.CUSTOM_NORME
            m_tDCustoms(2).strValue = Me.m_strNorma

            If Me.m_dblL > 0 Then
                iCustomData.AddCustomProp(My.Resources.CUSTOM_LENGTH, dblLCV, True)
                m_tDCustoms(3).strTitle = My.Resources.CUSTOM_LENGTH
                m_tDCustoms(3).strValue = dblLCV
            End If

            Dim iCUstomCount As Integer
            ' Entries defined in the INI for this screw type start at slot 4; each non-empty value
            ' gets the same token substitution as the part number, and the counter advances once
            ' per non-empty value.
            iCUstomCount = 4
            'recupero le custom data dichiarate per questa partenza ed aggiungo anche quelle
            'sul file
            If DataUtils.GetCustomDefined(strLibFolder, strINI, Me.m_iScrewType, m_tDCustoms, iCUstomCount) Then
                For i = 4 To m_tDCustoms.Length - 1

                    If m_tDCustoms(i).strValue <> "" Then
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", Me.m_strCodice)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<L>", Math.Round(dblLCV, 3).ToString.Replace(",", "."))
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", Me.m_strMatCode)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", Me.m_strNorma)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<ND>", Me.m_strNormDescr)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<X>", Me.m_strPNData)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Mc>", "")
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Md>", "")
                        iCUstomCount = iCUstomCount + 1
                    End If
                Next i
            End If

            If Not m_tDCustoms Is Nothing Then
                If m_tDCustoms.Length > 0 Then

                    ' Every slot whose title is none of the four standard ones and whose title and
                    ' value are both non-empty becomes a property, so the standard four are not
                    ' added twice.
                    For i = 0 To m_tDCustoms.Length - 1
                        If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL And _
                        m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MEASURE And _
                        m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_NORME And _
                        m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH Then
                            If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                                iCustomData.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                            End If
                        End If
                    Next

                    'recupero le custom data che vengono dal file standard:
                    If Not m_strCustomDataComp Is Nothing Then
                        If m_strCustomDataComp.Length > 0 Then
                            For i = 0 To m_strCustomDataComp.Length - 1
                                If m_strCustomDataComp(i) <> "" Then
                                    Dim strValue() As String
                                    ' Each file entry is split on '=' and only the first two
                                    ' pieces count: 'Finish=Zinc' gives title 'Finish' and value
                                    ' 'Zinc', 'A=B=C' gives 'A' and 'B'. Entries go into slots
                                    ' from iCUstomCount on; an index past the array's end raises
                                    ' an exception that the outer Try absorbs, skipping the
                                    ' remaining custom properties.
                                    strValue = m_strCustomDataComp(i).Split("="c)
                                    If strValue.Length > 1 Then
                                        If strValue(0) <> "" And strValue(1) <> "" Then
                                            m_tDCustoms(iCUstomCount).strTitle = strValue(0).Trim
                                            m_tDCustoms(iCUstomCount).strValue = strValue(1).Trim
                                            iCustomData.AddCustomProp(strValue(0).Trim, strValue(1).Trim, True)
                                            iCUstomCount = iCUstomCount + 1
                                        End If
                                    End If

                                End If

                            Next


                        End If
                    End If


                End If
            End If
        Catch ex As Exception
        End Try
        ' SetData runs after the custom properties whether they succeeded or not, so the shape's
        ' variables always receive the current fields.
        Me.SetData(Me.m_objShapePart)

        'setto anche eventuale materiale custom per la parte
        Try
            'aggiorno materiale
            Dim iPartProp As interop.ICApiIronCAD.IZPartProperty
            iPartProp = m_cIZElement
            Dim retDouble As Double
            ' The current density is read first so it can be written back unchanged when
            ' m_dblDensity is not positive.
            retDouble = iPartProp.MassDensity
            Try
                ' Val reads the leading number of the API version string, so the material name is
                ' set only from version 10 on; any failure here is ignored.
                If Val(m_cIZElement.Application.ApiVersion) >= 10.0# Then
                    'setto il nome del file utilizzato.
                    Call iPartProp.SetMaterialName(Me.m_strMatCode, False)
                End If
            Catch ex As Exception
            End Try
            If Me.m_dblDensity > 0 Then
                ' The stored density is multiplied by 1000 before being set, e.g. 7.85 becomes
                ' 7850.
                iPartProp.MassDensity = Me.m_dblDensity * 1000
            Else
                iPartProp.MassDensity = retDouble
            End If

        Catch exc As Exception

        End Try
        Try
            'in base al tipo di texture assegno la texture desiderata.

            If Me.m_strTexture <> "" Then
                ' A texture name applies a surface finish and an empty one removes it; errors in
                ' either case are ignored, and the function returns True in every case.
                Utils.SetSurfaceFinish(IZp, Me.m_strTexture)
            Else
                'rimuovo features...
                Utils.RemoveSurfaceFinish(IZp)
            End If
        Catch exc As Exception
        End Try
        Return True

    End Function


    '********************************************************************************************************
    '   GESTIONE E RIMOZIONE FORI AUTOMATICI
    Public Sub RemoveAutomaticHoles()
        Dim objScene As ICAOCommon.SceneUtils
        ' Holes are found among the active page's top-level child shapes by the Id of this
        ' component's element, so m_cIZElement must be set. Each hole is suppressed first and
        ' deleted afterwards, each deletion failing on its own without stopping the others, and
        ' the page is updated once at the end.
        objScene = New ICAOCommon.SceneUtils
        Dim iTmpColl As Collection
        Dim objshape As Object

        iTmpColl = New Collection

        'recupero i fori associati al componente
        HoleUtils.getCollectionOfHolesUsingID(Me.m_objShapePart.application.activePage.shape.ChildShapes, Me.m_cIZElement.Id, iTmpColl)
        Dim i As Integer
        Dim j As Integer

        If iTmpColl.Count > 0 Then
            For i = 1 To iTmpColl.Count
                '*** cancello fori automatici:
                iTmpColl.Item(i).Suppressed = True

            Next i

            For i = 1 To iTmpColl.Count
                Try
                    objScene.DeleteShape(iTmpColl.Item(i))

                Catch exc As Exception

                End Try

            Next i
            m_objShapePart.Page.Update()
        End If

        Dim IZFastner As interop.ICApiIronCAD.IZSceneElement
        Dim iZel As interop.ICApiIronCAD.IZElement
        IZFastner = m_cIZElement
        Dim iZdes As interop.ICApiIronCAD.IZElement
        ' The same removal then runs for every instance internally linked to this element, except
        ' the element itself, matching holes by that instance's Id.
        If IZFastner.GetInternallyLinkedElementsCount > 0 Then
            Dim objInstanceArray As Object()
            objInstanceArray = IZFastner.GetInternallyLinkedElements
            For i = 0 To objInstanceArray.Length - 1
                iZel = objInstanceArray(i)
                iZdes = iZel
                If iZdes.Id <> Me.m_cIZElement.Id Then
                    'cerco e cancello tutti i fori della parte collegata
                    objshape = Utils.XformIZElementToTShape(Me.m_objShapePart.application.activePage, iZel).instanceshape

                    HoleUtils.getCollectionOfHolesUsingID(Me.m_objShapePart.application.activePage.shape.ChildShapes, iZdes.Id, iTmpColl)

                    If iTmpColl.Count > 0 Then

                        For j = 1 To iTmpColl.Count
                            Try
                                iTmpColl.Item(j).Suppressed = True
                            Catch exc As Exception
                            End Try
                            'cancello l'oggetto dopo averlo reso non visibile.
                        Next j

                        For j = 1 To iTmpColl.Count
                            Try
                                objScene.DeleteShape(iTmpColl.Item(j))
                            Catch exc As Exception
                            End Try
                        Next j
                        m_objShapePart.Page.Update()
                    End If

                End If

            Next i

        End If
    End Sub

    ' funzione da chiamare per aggiornare il foro al componente associato. utile in caso dii changes che necessitano
    ' dell'aggiornamento del foro. (es. change materiale)
    Public Sub updateHole()
        ' Rebuilds the holes with the stored type and depth, e.g. after a change that affects the
        ' hole.
        Me.createHole(Me.m_iHoleType, Me.m_dblHoleDepth)
    End Sub

    Public Sub createHole(ByVal iHoleType As Integer, ByVal dDepth As Double)
        Dim tiTmpColl As Collection

        Dim objScene As ICAOCommon.SceneUtils
        tiTmpColl = New Collection
        objScene = New ICAOCommon.SceneUtils

        'test iniziale: se non c'è nessun riferimento a ME.m_cIZElement non possiamo fare le verifiche

        If m_cIZElement Is Nothing Then Exit Sub

        ' Type and depth go into the fields and number variables 20 and 21 before anything else,
        ' so they persist even when no hole can be made; without an element the method has already
        ' returned.
        m_iHoleType = iHoleType
        m_dblHoleDepth = dDepth
        SetHoleData(Me.m_objShapePart)

        ' Existing holes tied to this element are suppressed, then deleted with errors ignored,
        ' and the page is updated so the ray test in addHoleToPart no longer meets them.
        HoleUtils.getCollectionOfHolesUsingID(Me.m_objShapePart.application.activePage.shape.ChildShapes, Me.m_cIZElement.Id, tiTmpColl)
        Dim i As Integer
        Dim iNum2 As Int32

        iNum2 = tiTmpColl.Count
        For i = 1 To iNum2
            tiTmpColl.Item(i).Suppressed = True
        Next i

        '*** cancello fori automatici:
        iNum2 = tiTmpColl.Count
        For i = 1 To iNum2

            On Error Resume Next
            objScene.DeleteShape(tiTmpColl.Item(i))
            On Error GoTo 0

        Next i

        'aggiorno pagina per cancellare i fori eliminati..
        Call Me.m_objShapePart.Page.Update()

        'creo l'eventuale foro:
        Me.addHoleToPart(Me.m_objShapePart, iHoleType, dDepth)
        ' The collection is emptied so the holes just deleted are not processed again for the
        ' links.
        tiTmpColl.Clear()


        Dim objLinks As Object
        objLinks = Me.m_objShapePart.Links
        Dim iC As Integer
        Dim ObjB As Object
        Dim objLinkElement As interop.ICApiIronCAD.IZElement
        ' For each link of the shape, holes tied to the link's element are removed the same way
        ' and a new hole is made from that link's own position, so each instance of the screw gets
        ' its hole.
        For i = 1 To objLinks.Count

            ObjB = objLinks.Item(i)
            objLinkElement = Utils.XformShapeToIZElement(ObjB)

            'cerco il foro associato al link:

            '*** in tiTmpColl abbiamo tutti i fori associati all'oggetto ZE.ID..rimuovo auto_hole!!!
            HoleUtils.getCollectionOfHolesUsingID(Me.m_objShapePart.application.activePage.shape.ChildShapes, objLinkElement.Id, tiTmpColl)
            If tiTmpColl.Count > 0 Then
                'setto fori non editabili e non visibili, alla fine li cancello..

                iNum2 = tiTmpColl.Count
                For iC = 1 To iNum2
                    On Error Resume Next
                    tiTmpColl.Item(iC).Suppressed = True
                    On Error GoTo 0
                Next iC

                iNum2 = tiTmpColl.Count
                For iC = 1 To iNum2
                    On Error Resume Next
                    objScene.DeleteShape(tiTmpColl.Item(iC))
                    On Error GoTo 0
                Next iC
                Call Me.m_objShapePart.Page.Update()
            End If

            ObjB = objLinks.Item(i)
            Me.addHoleToPart(ObjB, iHoleType, dDepth)

        Next i


        objScene = Nothing

    End Sub




    'esegue raytest per ottenere il foro e aggiunge associazione tra componente e foro.
    Private Function addHoleToPart(ByVal objBoltShape As Object, ByVal iHoleType As Integer, ByVal dDepth As Double) As Boolean
        Dim objHits As Collection
        Dim i As Integer
        Dim j As Integer

        Dim iNumHits As Long
        Dim bIsHole As Boolean
        Dim iarrayHits() As Long

        Dim objElement As interop.ICApiIronCAD.IZElement
        Dim objHitResult As interop.ICApiIronCAD.IZRayTestResult
        Dim objShape As interop.ICApiIronCAD.IZSceneElement
        Dim icMtrx As interop.ICApiIronCAD.ZMathMatrix
        Dim icWMtrx As ICAOCommon.ICMatrix4d

        Dim VecX As Double
        Dim VecY As Double
        Dim VecZ As Double
        Dim VecW As Double
        Dim vecA As ICAOCommon.ICVector4d
        Dim vecB As ICAOCommon.ICVector4d
        Dim instX As Double
        Dim instY As Double
        Dim instZ As Double

        Dim vecOfHoleToCheck As ICAOCommon.ICVector4d

        ' A ray test from the bolt with radius D/2 collects hit results; only the first hit can
        ' receive a hole, of type 4 (through) or 5 (blind, of depth dDepth), with D and P passed
        ' in the unit of measure.
        objHits = New Collection
        vecOfHoleToCheck = New ICAOCommon.ICVector4d

        '*** RECUPERO IL PIANO O WIRE DEL PUNTO
        objElement = Utils.XformShapeToIZElement(objBoltShape)

        '*** RECUPERO LUNGHEZZA PARTE PER RECUPERO FORO A PARTIRE DAL BASSO DELL'ASSEMBLY
        If HoleUtils.RayTestForHoles(objBoltShape, objHits, objElement, m_dblD / 2) Then


            '*** cerco matrice dell'instance..
            objShape = objElement
            ' The global transform gives the instance origin and its rotation as axis and angle;
            ' rotating unit Z about that axis yields the bolt axis in world space, so with no
            ' rotation it stays (0, 0, 1).
            icMtrx = objShape.GetTransformToGlobal
            icWMtrx = Utils.GetMatrix4dFromArray(icMtrx.Data, objBoltShape.page)
            instX = 0.0#
            instY = 0.0#
            instZ = 0.0#
            VecX = 0.0#
            VecY = 0.0#
            VecZ = 0.0#
            VecW = 0.0#
            icWMtrx.GetTranslation(instX, instY, instZ)
            icWMtrx.GetAxisAndAngle(VecX, VecY, VecZ, VecW)
            vecA = New ICAOCommon.ICVector4d
            vecA.SetPosition(instX, instY, instZ)
            vecB = New ICAOCommon.ICVector4d
            vecB.SetPosition(VecX, VecY, VecZ)


            Dim icMtrxAnch As interop.ICApiIronCAD.ZMathMatrix
            Dim icWMtrxAnch As ICAOCommon.ICMatrix4d
            icMtrxAnch = objShape.GetAnchorTransform
            icWMtrxAnch = Utils.GetMatrix4dFromArray(icMtrxAnch.Data, objBoltShape.page)
            Dim mod_dblX As Double
            Dim mod_dblY As Double
            Dim mod_dblZ As Double
            mod_dblX = 0.0#
            mod_dblY = 0.0#
            mod_dblZ = 0.0#
            ' The Z translation of the anchor transform is the distance the origin is then moved
            ' along the bolt axis.
            icWMtrxAnch.GetTranslation(mod_dblX, mod_dblY, mod_dblZ)

            Dim vecRifZ As New ICAOCommon.ICVector4d
            vecRifZ.SetPosition(0.0#, 0.0#, 1.0#)
            vecRifZ.RotateAboutArbitraryAxis(vecB, VecW)

            '*** sposto la libreria lungo il vettore.
            vecA.MoveAlongVector(vecRifZ, mod_dblZ)
            instX = vecA.X
            instY = vecA.Y
            instZ = vecA.Z

            vecOfHoleToCheck.X = instX
            vecOfHoleToCheck.Y = instY
            vecOfHoleToCheck.Z = instZ

            iNumHits = objHits.Count
            ' iarrayHits records the element Id of each accepted hit by hit index; slot 0 is never
            ' assigned and stays zero.
            ReDim iarrayHits(iNumHits)
            'verifico se ho fatto verification del ray test dall'alto o dal basso
            'nel caso venga eseguito verso l'alto devo invertire i fori dato l'ordine crescente.
            Dim bInvertHolesOrder As Boolean
            bInvertHolesOrder = False
            ' Hole order is inverted only when the unit of measure is inches; the flag is passed
            ' on to the HoleUtils call.
            If Me.m_iUnit = ICUnit.IUnInches Then
                bInvertHolesOrder = True
            End If


            For i = 1 To iNumHits

                objHitResult = objHits.Item(i)

                If Not objHitResult Is Nothing Then

                    'verifica direzione dell'asse del foro..

                    If HoleUtils.VerifyHoleDirection(objHitResult, vecRifZ, objBoltShape.application.activePage) = False Then
                        ' Hits whose hole axis does not match the bolt axis are skipped.
                        Continue For
                    End If

                    'FORO DIRETTO.. 
                    bIsHole = False
                    ' A hit counts as already seen when its element matches an Id recorded earlier
                    ' or the bolt's own element; the check runs only while i + 1 is below the hit
                    ' count, so with 3 hits only the first is checked.
                    If i + 1 < iNumHits Then
                        For j = 0 To i + 1
                            If objHitResult.HitElement.Id = iarrayHits(j) Or objHitResult.HitElement.Id = objElement.Id Then
                                bIsHole = True
                                Exit For
                            End If
                        Next j

                    End If
                    If bIsHole = False Then
                        iarrayHits(i) = objHitResult.HitElement.Id

                        'carico ogni punto...
                        'PRIMO HIT..
                        If i = 1 Then
                            ' Hole types other than 4 and 5 add no hole.
                            If iHoleType > 0 Then
                                Select Case iHoleType
                                    Case 4
                                        'gestione foro passante smussato:
                                        HoleUtils.addThroughSimpleHoleThreadToPart(objHitResult, objBoltShape, objElement, Utils.ConvertFromPageUnitToUnit(objBoltShape.page, m_dblD, m_iUnit), Utils.ConvertFromPageUnitToUnit(objBoltShape.page, m_dblP, m_iUnit), bInvertHolesOrder, False, False)
                                    Case 5
                                        'gestione foro cieco smussato
                                        Call HoleUtils.addSimpleHoleToPart(objHitResult, objBoltShape, objElement, Utils.ConvertFromPageUnitToUnit(objBoltShape.page, m_dblD, m_iUnit), Utils.ConvertFromPageUnitToUnit(objBoltShape.page, m_dblP, m_iUnit), 0, dDepth, True, dDepth, bInvertHolesOrder, False, False, False)

                                End Select

                            End If

                        End If

                    End If
                End If
            Next i

        End If
    End Function


    ' funzione che verifica quale componente devo creare e su quale layer va.
    ' è la funzione che invoca le chiamate alla libreria che crea i pezzi.
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)
        ' Column indexes differ per family. Hex types read the chamfer angle (degrees, kept as
        ' read: CreaGamboViteNT and the 2D thread take degrees) from column 8 and the
        ' socket from 5 and 7. Slotted types read the chamfer from 7 and the slot from 4 and 5.
        ' All read D, L, Dp and the pitch from 1, 2, 3 and 6. Studs use their own layout.
        Select Case m_iScrewType
            ' Every number is read with Val, so an empty or non-numeric column gives 0; lengths
            ' are converted from the unit of measure to scene units, while angles are kept as
            ' read.
            Case ScrewTypes.ST_ESAGONALE_PIANA
                Me.m_dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), Me.m_iUnit)
                Me.m_dblSmUp = Val(strValues(8))
                Me.m_dblDp = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)
                ' The thread-end chamfer is fixed at 90 degrees for every type here except the
                ' slotted conical one, which reuses column 7.
                Me.m_dblSmDown = 90
                Me.m_dblL = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), Me.m_iUnit)
                Me.m_dblLInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), Me.m_iUnit)
                Me.m_dblHInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), Me.m_iUnit)

                ' Metric tables give the pitch as a length; other tables give threads per inch, so
                ' the pitch is one inch in page units divided by that count, e.g. 20 threads per
                ' inch gives 0.05 inch.
                If Me.m_iUnit = ICUnit.IUnMillimeters Then
                    m_dblP = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), Me.m_iUnit)
                Else
                    m_dblP = Utils.InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    ' The shank is built first and the recess at position 0 on it; with
                    ' bUpdateGeometry False only the fields are refreshed and the solid stays as
                    ' it is.
                    GeometryUtils.CreaGamboViteNT(m_objShapePart, m_dblD, m_dblSmUp, m_dblDp, m_dblSmDown, m_dblL, m_dblP)
                    GeometryUtils.CreaRecessEsagonale(m_objShapePart, 0, m_dblLInt, m_dblHInt)
                End If
            Case ScrewTypes.ST_ESAGONALE_CILINDRICA
                Me.m_dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), Me.m_iUnit)
                Me.m_dblSmUp = Val(strValues(8))
                Me.m_dblDp = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)

                Me.m_dblSmDown = 90
                ' Column 9 is the cylinder height: the shank is built that much shorter and the
                ' cylinder placed at shank length plus its height. Example: column 2 = 30 and
                ' column 9 = 5 give a 25 shank and a cylinder at 30.
                Me.m_dblL = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), Me.m_iUnit) - Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), Me.m_iUnit)

                Me.m_dblLInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), Me.m_iUnit)
                Me.m_dblHInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), Me.m_iUnit)

                Me.m_dblCylH = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), Me.m_iUnit)
                Me.m_dblCylD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)

                If Me.m_iUnit = ICUnit.IUnMillimeters Then
                    m_dblP = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), Me.m_iUnit)
                Else
                    m_dblP = Utils.InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboViteNT(m_objShapePart, m_dblD, m_dblSmUp, m_dblDp, m_dblSmDown, m_dblL, m_dblP)
                    GeometryUtils.CreaRecessEsagonale(m_objShapePart, 0, m_dblLInt, m_dblHInt)
                    GeometryUtils.CreaTestaCilindrica(m_objShapePart, m_dblL + m_dblCylH, m_dblCylD, m_dblCylH, 0)
                End If
                ' The full length is restored after building, so SetData, Length and the BOM see
                ' column 2's value; because m_dblL is re-read from column 2 on every call, the
                ' addition never accumulates.
                m_dblL += m_dblCylH

            Case ScrewTypes.ST_ESAGONALE_CONICA
                Me.m_dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), Me.m_iUnit)
                Me.m_dblSmUp = Val(strValues(8))
                Me.m_dblDp = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)

                Me.m_dblSmDown = 90
                Me.m_dblL = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), Me.m_iUnit)

                Me.m_dblLInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), Me.m_iUnit)
                Me.m_dblHInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), Me.m_iUnit)

                If Me.m_iUnit = ICUnit.IUnMillimeters Then
                    m_dblP = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), Me.m_iUnit)
                Else
                    m_dblP = Utils.InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboViteNT(m_objShapePart, m_dblD, m_dblSmUp, m_dblDp, m_dblSmDown, m_dblL, m_dblP)
                    GeometryUtils.CreaRecessEsagonale(m_objShapePart, 0, m_dblLInt, m_dblHInt)
                End If
            Case ScrewTypes.ST_ESAGONALE_COPPA
                Me.m_dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), Me.m_iUnit)
                Me.m_dblSmUp = Val(strValues(8))
                Me.m_dblDp = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)

                Me.m_dblSmDown = 90
                Me.m_dblL = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), Me.m_iUnit)
                Me.m_dblLInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), Me.m_iUnit)
                Me.m_dblHInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), Me.m_iUnit)

                Me.m_dblConeD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)
                ' Cone height is half the cone diameter divided by cos 30°, e.g. a diameter of 6
                ' gives 3 / 0.866 ≈ 3.46; the cone recess is placed at m_dblL, the far end of the
                ' shank.
                Me.m_dblConeH = Me.m_dblConeD / 2 / Math.Cos(PI / 6)


                If Me.m_iUnit = ICUnit.IUnMillimeters Then
                    m_dblP = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), Me.m_iUnit)
                Else
                    m_dblP = Utils.InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboViteNT(m_objShapePart, m_dblD, m_dblSmUp, m_dblDp, m_dblSmDown, m_dblL, m_dblP)
                    GeometryUtils.CreaRecessEsagonale(m_objShapePart, 0, m_dblLInt, m_dblHInt)
                    GeometryUtils.CreateRecessCono(m_objShapePart, m_dblL, m_dblConeD, m_dblConeH)
                End If
            Case ScrewTypes.ST_INTAGLIO_PIANA
                Me.m_dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), Me.m_iUnit)
                Me.m_dblSmUp = Val(strValues(7))
                Me.m_dblDp = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)

                Me.m_dblSmDown = 90
                Me.m_dblL = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), Me.m_iUnit)

                Me.m_dblLInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), Me.m_iUnit)
                Me.m_dblHInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), Me.m_iUnit)

                If Me.m_iUnit = ICUnit.IUnMillimeters Then
                    m_dblP = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), Me.m_iUnit)
                Else
                    m_dblP = Utils.InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboViteNT(m_objShapePart, m_dblD, m_dblSmUp, m_dblDp, m_dblSmDown, m_dblL, m_dblP)
                    ' The slot width passed is the full major diameter m_dblD.
                    GeometryUtils.CreateRecessRettangolare(m_objShapePart, 0, m_dblLInt, m_dblD, m_dblHInt)      'Attenzione alla gestione delle pole' inglesi
                End If
            Case ScrewTypes.ST_INTAGLIO_CILINDRICA
                Me.m_dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), Me.m_iUnit)
                Me.m_dblSmUp = Val(strValues(7))
                Me.m_dblDp = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)

                Me.m_dblSmDown = 90
                ' As for hexagon sockets, the shank is built without the dog point, which then ends at the full length.
                Me.m_dblL = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), Me.m_iUnit) - Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), Me.m_iUnit)

                Me.m_dblLInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), Me.m_iUnit)
                Me.m_dblHInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), Me.m_iUnit)

                Me.m_dblCylH = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), Me.m_iUnit)
                Me.m_dblCylD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)

                If Me.m_iUnit = ICUnit.IUnMillimeters Then
                    m_dblP = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), Me.m_iUnit)
                Else
                    m_dblP = Utils.InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboViteNT(m_objShapePart, m_dblD, m_dblSmUp, m_dblDp, m_dblSmDown, m_dblL, m_dblP)
                    GeometryUtils.CreateRecessRettangolare(m_objShapePart, 0, m_dblLInt, m_dblD, m_dblHInt)
                    GeometryUtils.CreaTestaCilindrica(m_objShapePart, m_dblL + m_dblCylH, m_dblCylD, m_dblCylH, 0)
                End If
                m_dblL += m_dblCylH

            Case ScrewTypes.ST_INTAGLIO_CONICA
                Me.m_dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), Me.m_iUnit)
                Me.m_dblSmUp = Val(strValues(7))
                Me.m_dblDp = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)

                Me.m_dblSmDown = Val(strValues(7))
                Me.m_dblL = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), Me.m_iUnit)

                Me.m_dblLInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), Me.m_iUnit)
                Me.m_dblHInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), Me.m_iUnit)

                If Me.m_iUnit = ICUnit.IUnMillimeters Then
                    m_dblP = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), Me.m_iUnit)
                Else
                    m_dblP = Utils.InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboViteNT(m_objShapePart, m_dblD, m_dblSmUp, m_dblDp, m_dblSmDown, m_dblL, m_dblP)
                    GeometryUtils.CreateRecessRettangolare(m_objShapePart, 0, m_dblLInt, m_dblD, m_dblHInt)
                End If
            Case ScrewTypes.ST_INTAGLIO_COPPA
                Me.m_dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), Me.m_iUnit)
                Me.m_dblSmUp = Val(strValues(7))
                Me.m_dblDp = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)

                Me.m_dblSmDown = 90
                Me.m_dblL = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), Me.m_iUnit)
                Me.m_dblLInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), Me.m_iUnit)
                Me.m_dblHInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), Me.m_iUnit)

                Me.m_dblConeD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), Me.m_iUnit)
                Me.m_dblConeH = Me.m_dblConeD / 2 / Math.Cos(PI / 6)


                If Me.m_iUnit = ICUnit.IUnMillimeters Then
                    m_dblP = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), Me.m_iUnit)
                Else
                    m_dblP = Utils.InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboViteNT(m_objShapePart, m_dblD, m_dblSmUp, m_dblDp, m_dblSmDown, m_dblL, m_dblP)
                    GeometryUtils.CreateRecessRettangolare(m_objShapePart, 0, m_dblLInt, m_dblD, m_dblHInt)
                    GeometryUtils.CreateRecessCono(m_objShapePart, m_dblL, m_dblConeD, m_dblConeH)
                End If
            Case ScrewTypes.PRIGIONIERE
                ' Studs read LRadice from column 6, LGambo from 5 and HCalotta from 8, with D, L
                ' and the pitch following the same unit rules; Dp and the chamfer angles are not
                ' set here, so SetData stores whatever values those fields already hold.
                Me.m_dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), Me.m_iUnit)
                Me.m_dblL = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), Me.m_iUnit)
                Me.m_dblLRadice = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), Me.m_iUnit)
                Me.m_dblLGambo = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), Me.m_iUnit)
                Me.m_dblHCalotta = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), Me.m_iUnit)
                If Me.m_iUnit = ICUnit.IUnMillimeters Then
                    m_dblP = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), Me.m_iUnit)
                Else
                    m_dblP = Utils.InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If


                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboPrigioniere(m_objShapePart, m_dblD, m_dblL, m_dblLGambo, m_dblLRadice, m_dblHCalotta, m_dblP)
                End If
            ' Any other type leaves every dimension and the geometry as they were.
            Case Else

        End Select
    End Sub

    'carica i dati del componente dal file della norma
    Private Function LoadData() As Boolean
        Dim i As Integer

        Dim strValues() As String
        Dim strPath As String
        Dim strFile As String
        ' Looks up the row by the stored code and the length converted to the unit of measure,
        ' then refreshes density, the <X> value, the file custom data and all dimensions; with no
        ' row it returns False and changes nothing.
        strPath = Utils.GetLibraryDataFolder(Me.m_iIDNorma)
        strFile = Utils.GetLibraryCompFolder(2)

        'verifico il tipo di unità
        Dim dblLCV As Double
        Dim strMaterialFolder As String
        dblLCV = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, Me.m_dblL, Me.m_iUnit)
        If DataUtils.GetComponentData(strPath & strFile & Me.m_strDataFile, m_strCodice, dblLCV, Me.m_iUnit, strValues) Then

            'RECUPERO LA DENSITA DAL FILE
            Dim retDensity As Double
            strMaterialFolder = Utils.GetMaterialFolder
            If Not strMaterialFolder.EndsWith("\") Then
                strMaterialFolder = strMaterialFolder & "\"
            End If

            retDensity = DataUtils.GetMaterialDensity(strMaterialFolder & Me.m_strFileMaterial, Me.m_strMatCode, Me.m_strTexture)
            ' A non-positive density from the material file keeps the current value.
            If retDensity > 0 Then
                Me.m_dblDensity = retDensity
            End If

            'ricavo il valore di D/DADM
            m_strPNData = strValues(strValues.Length - 1).Trim

            'valuto se ci sono dati custom nel file di configurazione e li devi attaccare alla parte

            Dim index As Integer
            index = 0

            'resetto array variabile:
            ReDim Preserve m_strCustomDataComp(-1)

            For i = 0 To strValues.Length - 1
                If strValues(i).Trim.StartsWith("#") = True Then
                    'prendo il testo fino a +
                    ReDim Preserve m_strCustomDataComp(index)
                    m_strCustomDataComp(index) = strValues(i).Trim.Replace("#", "")
                    index = index + 1

                End If
            Next i
            'metto dati nella shape.
            Utils.SetCustomDataFileData(Me.m_objShapePart, m_strCustomDataComp)

            ' create screw
            Me.CreateComponent(strValues, False)
            ' CreateComponent with False refreshes only the fields, so constructors and the editor
            ' see the table values while the existing solid is left in place.
            Return True
        End If

        LoadData = False
    End Function

    '
    Private Function GetBOMInformation() As Boolean
        Dim iCustomData As interop.ICApiIronCAD.IZCustomPropMgr
        Try
            ' Reads the BOM description, part number and inclusion flag from the element, deriving
            ' the element from the shape first when needed; any error in this outer part returns
            ' False.
            If Me.m_cIZElement Is Nothing Then
                m_cIZElement = Utils.XformShapeToIZElement(Me.m_objShapePart)
            End If

            Dim IZp As interop.ICApiIronCAD.IZPart
            IZp = m_cIZElement
            Me.m_strDescription = IZp.BOMDescription
            Me.m_strPartNumber = IZp.BOMPartNumber
            Me.m_bAddToBOM = IZp.IncludedInBOM
            Try
                iCustomData = m_cIZElement.CustomPropMgr(True)
                Dim i As Integer
                ' The array gets 26 slots, or Count + 6 when more than 25 properties exist, e.g.
                ' 30 properties give 36 slots; properties fill slots from 0 in element order, and
                ' a Nothing value becomes an empty string.
                ReDim Me.m_tDCustoms(25)
                If iCustomData.Count > 25 Then
                    ReDim m_tDCustoms(iCustomData.Count + 5)
                End If

                Dim strK As String
                Dim retValue As Object
                For i = 0 To iCustomData.Count - 1
                    strK = ""
                    retValue = Nothing
                    iCustomData.GetAt(i, strK, retValue)
                    Me.m_tDCustoms(i).strTitle = strK
                    Me.m_tDCustoms(i).strValue = If(retValue Is Nothing, "", retValue.ToString)
                Next i


            Catch exc As Exception

            End Try


            ' Errors while reading the custom properties are ignored, and the result is still
            ' True.
            GetBOMInformation = True
        Catch exc As Exception

        End Try
    End Function


    Private Sub SetHoleData(ByVal objShape As Object)
        Dim objVariables As Object
        ' Uses the shape's first variable component, adding one when there is none, and writes
        ' only the hole type (20) and depth (21), the same slots SetData and GetData use.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count = 0 Then
            objVariables = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Add
        Else
            objVariables = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
        End If
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value = m_iHoleType
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value = m_dblHoleDepth

    End Sub

    'imposta valori nella componente della shape 
    Private Sub SetData(ByVal objShape As Object)
        Dim objVariables As Object
        ' Same component rule as SetHoleData. Name 1 'ScrewNoHead' and number 0 = 2 are the
        ' markers GetData checks; name and number slots are separate, so name 47 and number 47
        ' hold different values. Lengths are stored in scene units.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count = 0 Then
            objVariables = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Add
        Else
            objVariables = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
        End If

        'inserimento parte che valorizza la componente della shape
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value = "ScrewNoHead"
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 2).Value = m_strDesCode
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 0).Value = 2
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 1).Value = m_iScrewType
        ' The Long ID is stored as a Double, the number slot's value type here.
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)

        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 4).Value = Me.m_iAutoPartNumber
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 5).Value = Me.m_iIDNorma

        'altezza calotta h (utile per la creazione dell'elemento)
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 3).Value = Me.m_dblHCalotta 'nella creazione lo gestiamo come a
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 6).Value = Me.m_dblLRadice
        'smusso lato filetto
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 7).Value = Me.m_dblSmDown
        'smusso lato testa
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 8).Value = Me.m_dblSmUp
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 9).Value = Me.m_dblDp
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 10).Value = Me.m_dblD
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 11).Value = Me.m_dblL
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 12).Value = Me.m_dblP

        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 13).Value = Me.m_strNorma
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 14).Value = Me.m_strCodice
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 15).Value = Me.m_strDataFile
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 16).Value = Me.m_strMatCode
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 17).Value = Me.m_strFileMaterial
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 18).Value = Me.m_strNormDescr

        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value = m_iHoleType
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value = Me.m_dblHoleDepth
        ' CInt(True) is −1 in Visual Basic; GetData reads it back into a Boolean, where any
        ' non-zero value becomes True.
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 47).Value = CInt(Me.m_bUsePNPrefix)
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 47).Value = Me.m_strPNPrefix
        'Identificazione nome parte
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 48).Value = Me.m_iPartNameMode

        ' The unit is stored as its enum value, and GetData turns IUnNone back into millimetres.
        objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit

    End Sub

    'restituisce true se ha trovato il fastener.
    Private Function GetData(ByVal objShape As Object) As Boolean
        ' Only the first variable component is examined; when it lacks the two markers the
        ' function returns False and no field changes. Values are assigned late bound under Option
        ' Strict Off, with implicit conversion from the stored values.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count > 0 Then
            'verifichiamo se è il componente gestito..
            Dim objVariables As Object
            objVariables = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)

            If objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value = "ScrewNoHead" And objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 0).Value = 2 Then
                m_strDesCode = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 2).Value
                m_iScrewType = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 1).Value
                m_lngCompID = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value
                m_iIDNorma = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 5).Value
                m_iAutoPartNumber = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 4).Value
                m_dblHCalotta = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 3).Value
                m_dblLRadice = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 6).Value
                m_dblSmDown = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 7).Value
                m_dblSmUp = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 8).Value
                m_dblDp = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 9).Value
                m_dblD = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 10).Value
                m_dblL = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 11).Value
                m_dblP = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 12).Value
                m_strNorma = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 13).Value
                m_strCodice = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 14).Value
                m_strDataFile = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 15).Value
                m_strMatCode = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 16).Value
                m_strFileMaterial = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 17).Value
                m_strNormDescr = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 18).Value
                'VERIFICO SE IL COMPONENTE DEVE AVERE FORI ASSOCIATI
                Me.m_iHoleType = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value

                'potrebbe servire per fori con spessori differenti all'interno dell'assieme...
                Me.m_dblHoleDepth = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value

                'leggo informazioni sul nome della parte.
                Me.m_bUsePNPrefix = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 47).Value
                Me.m_strPNPrefix = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 47).Value

                'identificazione del nome della parte
                Me.m_iPartNameMode = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 48).Value

                m_iUnit = objVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 50).Value
                If m_iUnit = ICUnit.IUnNone Then m_iUnit = ICUnit.IUnMillimeters

                'flag TransferDWG: deve essere disponibile anche nelle viste 2D come oggetto distinto...
                m_lDwgTransferFlags = 1

                ' Recognising the shape also sets the DWG transfer flag to 1, which
                ' ProjectionFlags then reports.
                GetData = True
            End If
        End If

    End Function

    'funzione privata che recupera informazioni da variabili dell'elemento
    Private Function GetCustomData(ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Boolean
        Dim iCustomData As interop.ICApiIronCAD.IZCustomPropMgr
        Dim i As Integer
        Dim strK As String
        Dim retValue As Object

        'recupero custom data:
        iCustomData = cIZElem.CustomPropMgr(True)
        ' Sizes the array to Count + 1 slots and fills slots 1 to Count from GetAt with the same
        ' index.
        ReDim Me.m_tDCustoms(iCustomData.Count)
        For i = 1 To iCustomData.Count
            strK = ""
            retValue = ""

            iCustomData.GetAt(i, strK, retValue)
            Me.m_tDCustoms(i).strTitle = strK
            Me.m_tDCustoms(i).strValue = retValue
        Next i

    End Function


    '********************************************************************************************************
    '   COSTANTI E VARIABILI PRIVATE

    Private Enum ScrewTypes
        ''' <summary>
        ''' Values 1–4 take the hexagon recess, 5–8 the rectangular recess and 9 the stud geometry
        ''' in CreateComponent; the value is stored in number variable 1.
        ''' </summary>
        ST_ESAGONALE_PIANA = 1
        ST_ESAGONALE_CILINDRICA = 2
        ST_ESAGONALE_CONICA = 3
        ST_ESAGONALE_COPPA = 4
        ST_INTAGLIO_PIANA = 5
        ST_INTAGLIO_CILINDRICA = 6
        ST_INTAGLIO_CONICA = 7
        ST_INTAGLIO_COPPA = 8
        PRIGIONIERE = 9
    End Enum

    ' tipo di vite collegato alla feature
    Private m_iScrewType As ScrewTypes

    ' codice unvoco del componente EX: TCEI4
    Private m_lngCompID As Long

    ''' <summary>
    ''' Dimensions below are in scene (page) units, converted from the table by CreateComponent and
    ''' stored as they are by SetData; m_dblD is the major diameter.
    ''' </summary>
    Private m_dblD As Double
    Private m_dblL As Double
    ''' <summary>
    ''' Diameter at the thread-end chamfer; GetPositionInformation uses (D − Dp)/2 as that chamfer's
    ''' radial depth, and the cylinder and cone variants also take their diameter from the same
    ''' column 3.
    ''' </summary>
    Private m_dblDp As Double
    ''' <summary>
    ''' Thread pitch, in scene units even when the table gives threads per inch.
    ''' </summary>
    Private m_dblP As Double
    ''' <summary>
    ''' Chamfer angles in degrees, never unit-converted, each halved inside the tangent in
    ''' GetPositionInformation.
    ''' </summary>
    Private m_dblSmUp As Double
    Private m_dblSmDown As Double
    ''' <summary>
    ''' Cylinder and cone dimensions used only while CreateComponent builds the solid; SetData does
    ''' not persist them.
    ''' </summary>
    Private m_dblCylD As Double
    Private m_dblCylH As Double
    Private m_dblConeD As Double
    Private m_dblConeH As Double
    ''' <summary>
    ''' Recess dimensions passed to CreaRecessEsagonale or CreateRecessRettangolare; SetData does
    ''' not persist them either.
    ''' </summary>
    Private m_dblLInt As Double
    Private m_dblHInt As Double
    ''' <summary>
    ''' Stud dimensions; LRadice and HCalotta are persisted in numbers 6 and 3 and enter the stud
    ''' thread length in GetPositionInformation.
    ''' </summary>
    Private m_dblLRadice As Double
    Private m_dblLGambo As Double
    Private m_dblHCalotta As Double

    ' strings per la gestione e il salvataggio delle variabili della feature
    Private m_iIDNorma As Integer ' tipologia normativa italiana/tedesca/americana
    Private m_strNorma As String
    Private m_strNormDescr As String
    Private m_strCodice As String
    Private m_strMatCode As String
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    ''' <summary>
    ''' Carried only through name variable 2, read by GetData and written back by SetData.
    ''' </summary>
    Private m_strDesCode As String

    Private m_strPNData As String 'dato parametrico utile per creare stringa dimensione nel caso si abbia bisogno del valore della D o DADM nella stringa

    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    Private m_iAutoPartNumber As Integer
    Private m_iPartNameMode As Integer
    'indica se usare Descrizione o PartNumber come Part NAme in caso di aggancio automatico sull'Assieme
    ' 0- PartNumber 1- Description

    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' Density taken from the material file or the Density property; only positive values ever
    ''' reach this field.
    ''' </summary>
    Private m_dblDensity As Double
    Private m_strTexture As String
    ''' <summary>
    ''' Custom data columns from the table row with '#' removed, in 'Title=Value' form.
    ''' </summary>
    Private m_strCustomDataComp() As String

    'variabili per la gestione dei fori
    Private m_iHoleType As Integer

    Private m_dblHoleDepth As Double
    ''' <summary>
    ''' Reported as ProjectionFlags; 0 until GetData recognises a shape.
    ''' </summary>
    Private m_lDwgTransferFlags As Long
    Private m_strCallout As String
    ' FINE PROPRIETA/VARIABILI PRIVAT

    ' OGGETTI COLLEGATI AL COMPONENTE E BRIDGES PER ACCESSO CONNESSIONI - GEOMETRIA -- NON STREAMABLE SU DISCO!
    Private m_objShapePart As Object
    ''' <summary>
    ''' The shape's element in the host API; several methods derive it on demand, and createHole
    ''' returns early while it is Nothing.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    '******************************************************************************************************


    '********************************************************************************************************
    '   IDENTIFICATORI UNIVOCI OGGETTO E CLASSE

    Private Const CLASS_ID As String = "{32DEF6E0-00BA-11D5-85CD-00E08110F9CF}"
    '********************************************************************************************************

End Class
