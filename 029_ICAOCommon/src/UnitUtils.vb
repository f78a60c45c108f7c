Imports interop.ICApiIronCAD

''' <summary>
''' Unit conversion for the suite's shapes. A length is converted between millimetres,
''' centimetres, metres, inches and feet, the page (scene) units of the document the shapes
''' are on, and the system units of IronCAD's API (metres); an angle between degrees and radians
''' (the system angle unit).
''' </summary>
Public Class UnitUtils

    ''' <summary>
    ''' The units. The parts spell them in many ways; every spelling of one unit has that unit's
    ''' value. 0 is "no unit", 1 to 5 are millimetres, centimetres, metres, inches and feet (the
    ''' order of the unit index the parts store).
    ''' </summary>
    Public Enum ICUnit
        ' no unit, unknown
        IC_NONE = 0
        icNone = 0
        IUnNone = 0
        IC_Unknown = 0
        icUnitUnknown = 0
        eInvalidUnits = 0
        UNITS_INCONSISTENT = 0

        ' millimetres
        MILLIMETER = 1
        MM = 1
        IC_MILLIMETER = 1
        IC_MILLIMETERS = 1
        IC_UNIT_MILLIMETERS = 1
        ICMM = 1
        ICU_MM = 1
        ICU_Millimeter = 1
        ICUnit_Millimeter = 1
        ICUnitMM = 1
        UN_mm = 1
        UNIT_MM = 1
        cadUnitMillimeter = 1
        cmm = 1
        eICData_MM = 1
        ' 024's counterdrill tags its metric data eICData_INCH and its inch data eICData_THOU
        ' (its Update converts page units to eICData_MM and on to eICData_INCH)
        eICData_INCH = 1
        eICMillimeters = 1
        eICUnit_MILLIMETERS = 1
        eICUnitmm = 1
        eIMillimeter = 1
        eUnitMillimeters = 1
        ic_mm = 1
        ic_MMMillimeters = 1
        icMetricMillimeters = 1
        icMillimeters = 1
        icMillimeter = 1
        icMillimiter = 1
        icMMUnit = 1
        icUnitMillimeter = 1
        iMILLIMETERS = 1
        IUnMillimeters = 1
        icMetricUnit = 1
        icUnitMetric = 1
        MetricUnit = 1

        ' centimetres
        IC_Centimeters = 2
        IC_UNIT_CENTIMETERS = 2
        ICCentimeter = 2
        UN_cm = 2
        cadUnitCentimeter = 2
        eICCentimeters = 2
        ic_Centimeter = 2
        icMetricCentimeters = 2
        icUnitCentimeters = 2
        icCentimeters = 2

        ' metres
        METER = 3
        DISTANCE_M = 3
        IC_UNIT_METERS = 3
        eUnitMeters = 3
        icMeters = 3

        ' inches
        Inch = 4
        Inches = 4
        IC_INCH = 4
        UN_inch = 4
        UNIT_INCH = 4
        UNIT_INCHES = 4
        UNITS_INCHES = 4
        IC_UNIT_INCHES = 4
        icInches = 4
        icUnitInches = 4
        eICUnitIn = 4
        ic_ImperialInches = 4
        ic_inches = 4
        ic_INCHInches = 4
        icInch = 4
        icUnitInch = 4
        iINCHES = 4
        IUnInches = 4
        imperialDistanceUnit = 4
        icDistanceUnit2 = 4
        eICData_THOU = 4

        ' feet
        Feet = 5
        UNIT_FEET = 5
        eICUnitFt = 5
        ic_feet = 5
        icFeet = 5
        iFEET = 5

        ' feet and inches in sixteenths, inches in thirty-seconds: page formats in inches
        icFTin16s = 7
        icInches32s = 8

        ' the page (scene, model, document) units of the document
        UNIT_PAGEUNITS = 10
        eICUnit_PAGEUNITS = 10
        ICUnit_Page = 10
        ICUnitSystemPageUnit = 10
        ICPage = 10
        icPageUnit = 10
        icSceneUnit = 10
        icUserPageUnits = 10
        kPageUnits = 10
        Document = 10
        eICUnitDocument = 10
        DefaultUnit = 10
        ICModelUnits = 10
        icModelUnitsNoScale = 10
        ' 010 HoleUtils: the target of its groove search's matrix translation
        icLengthInches = 10
        ' 010 Seeger: the 9 and 170 mm limits of the ring builders, compared with page-unit diameters
        eInternalUnit = 10
        ' 017's scene helpers (ConvertToSceneUnit, ConvertMMtoScene, PageUnitsToCent, ...)
        ic_Meter = 10
        Length = 10
        ' 003's targets of its hook and connector translations, ray hits (Placement, CalcDistance)
        eyeMeters = 10
        eyeInch = 10
        ' 024's hole profiles and heights: HoleCBore (UN_m), HoleNPT (icUnitThou), and MultiHoles'
        ' IZ hit points turned into hole positions (DISTANCE_M to ANGLE_DEGREES)
        UN_m = 10
        icUnitThou = 10
        ANGLE_DEGREES = 10
        ' 015's PageUnitsToCent and InchesToPageUnits (Utils)
        icUnitMillimeters = 10

        ' IronCAD's system length unit (metres), the unit of its API
        UNIT_SYSTEM_LENGTH_UNITS = 11
        UNIT_IRONCADSCENEUNITS = 11
        ICUnitSystemUnit = 11
        icSystemUnit = 11
        ' 010 HoleUtils and 026 HoleUtils: the groove search's ray point (and 010's matrix)
        icLengthMM = 11
        icDistanceMM = 11
        ' 014 IPROInsert: GetFastenerParent's and the connectors' translations
        kInches = 11
        icSystemSetting = 11
        icUnitSystemMillimeter = 11
        IC_INTERNAL_UNITS = 11
        ICInternal = 11
        icInternalUnit = 11
        IUnSysUnits = 11
        iUnited = 11
        UNIT = 11
        UnitMeasure = 11
        ' 003's units of the hook matrix, connectors and ray tests (Placement, CalcDistance, SelreZo)
        eyeMillimeter = 11
        eyeMillimeters = 11
        ICUN_MILLIMETER = 11

        ' angles
        UNIT_DEGREES = 12
        icDegrees = 12
        UNIT_SYSTEM_ANGLE_UNITS = 13
        icRadians = 13
    End Enum

    ''' <summary>Yards: the unit after feet in the order of the stored unit index (no part names it).</summary>
    Private Const YARDS As ICUnit = CType(6, ICUnit)

    Private m_objPage As Object

    ''' <summary>The page used when ConvertUnits is given no page.</summary>
    Public Property Page() As Object
        Get
            Return m_objPage
        End Get
        Set(ByVal value As Object)
            m_objPage = value
        End Set
    End Property

    ''' <summary>
    ''' Converts dValue from one unit to another. Page units are read from objPage, or from Page
    ''' when objPage is Nothing (millimetres when neither is set). A length is never converted to
    ''' an angle: such a value is returned unchanged.
    ''' </summary>
    Public Function ConvertUnits(ByVal objPage As Object, ByVal dValue As Double, ByVal eFrom As ICUnit, ByVal eTo As ICUnit) As Double
        If objPage Is Nothing Then objPage = m_objPage
        Dim eF As ICUnit = Resolve(objPage, eFrom)
        Dim eT As ICUnit = Resolve(objPage, eTo)
        If eF = eT Then Return dValue
        If IsAngle(eF) <> IsAngle(eT) Then Return dValue
        ' Whole powers of ten are multiplied or divided as such, so that 0.3 m gives 300 mm exactly.
        Dim dMetres As Double = If(IsDecimal(eF), dValue / (1 / UnitFactor(eF)), dValue * UnitFactor(eF))
        Return If(IsDecimal(eT), dMetres * (1 / UnitFactor(eT)), dMetres / UnitFactor(eT))
    End Function

    Private Shared Function IsDecimal(ByVal eUnit As ICUnit) As Boolean
        Return eUnit = ICUnit.MM OrElse eUnit = ICUnit.IC_Centimeters
    End Function

    ''' <summary>The length unit of the page's document (millimetres if it has none).</summary>
    Public Overridable Function GetPageLengthUnits(ByVal objPage As Object) As ICUnit
        If objPage Is Nothing Then objPage = m_objPage
        Return UnitOfDocument(objPage)
    End Function

    ''' <summary>The length unit of a document of IronCAD's API (millimetres if it is none).</summary>
    Protected Shared Function UnitOfDocument(ByVal objDoc As Object) As ICUnit
        Dim cDoc As IZSceneDocProperty = TryCast(objDoc, IZSceneDocProperty)
        If cDoc Is Nothing Then Return ICUnit.MM
        Select Case cDoc.LengthUnit
            Case eZLengthUnit.Z_CENTIMETER : Return ICUnit.IC_Centimeters
            Case eZLengthUnit.Z_METER : Return ICUnit.METER
            Case eZLengthUnit.Z_INCH : Return ICUnit.Inch
            Case eZLengthUnit.Z_FOOT : Return ICUnit.Feet
            Case eZLengthUnit.Z_YARD : Return YARDS
            Case Else : Return ICUnit.MM
        End Select
    End Function

    Private Function Resolve(ByVal objPage As Object, ByVal eUnit As ICUnit) As ICUnit
        If eUnit = ICUnit.UNIT_PAGEUNITS Then Return GetPageLengthUnits(objPage)
        If eUnit = ICUnit.IC_NONE Then Return ICUnit.MM
        Return eUnit
    End Function

    Private Shared Function IsAngle(ByVal eUnit As ICUnit) As Boolean
        Return eUnit = ICUnit.icDegrees OrElse eUnit = ICUnit.UNIT_SYSTEM_ANGLE_UNITS
    End Function

    ''' <summary>Size of one unit in metres (lengths) or radians (angles).</summary>
    Private Shared Function UnitFactor(ByVal eUnit As ICUnit) As Double
        Select Case eUnit
            Case ICUnit.MM : Return 0.001
            Case ICUnit.IC_Centimeters : Return 0.01
            Case ICUnit.METER, ICUnit.UNIT_SYSTEM_LENGTH_UNITS : Return 1.0
            Case ICUnit.Inch, ICUnit.icFTin16s, ICUnit.icInches32s : Return 0.0254
            Case ICUnit.Feet : Return 0.3048
            Case YARDS : Return 0.9144
            Case ICUnit.icDegrees : Return Math.PI / 180.0
            Case ICUnit.UNIT_SYSTEM_ANGLE_UNITS : Return 1.0
            Case Else : Return 0.001
        End Select
    End Function

End Class
