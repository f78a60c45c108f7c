' Models a counterdrilled hole feature on a solid shape in the host CAD application, which may be
' plain, threaded or tapered. All hole parameters live in the private fields. GetHoleData loads
' them from numbered slots of the shape's first Variables component and SetHoleData writes them
' back, so most entry points start by reloading that state from the shape. UpdateShape turns the
' fields into profile point coordinates through setProfileDimensions, writes data and behavior
' onto the shape and each linked shape, then rebuilds the thread image. The IC2DProjectedThreads
' overrides serve drawing projections: Initialize loads the shape, then the getters report sizes
' converted to millimetres, while PostUpdate defers thread refreshes to a 100 ms one-shot timer
' that hands the shape to a fresh instance.
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Timers

''' <summary>
''' COM identity for the class: the Guid matches CLASS_ID below, ClassInterfaceType.None means no
''' class interface is generated for COM clients, and the ProgId lets clients create it by name.
''' </summary>
<Guid("88D0335A-D7EE-11D4-85A2-00E08110F9CF"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("Holes.HoleCDrill")> _
Public Class HoleCDrill
    Inherits ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Nominal diameter, slot 10. Sizes are held in the data unit that the conversions name
    ''' eICData_INCH, or eICData_THOU when m_bIsImperial is set.
    ''' </summary>
    Private m_dblD As Double        'Diameter
    ''' <summary>
    ''' Total hole length, stored in slot 9 for threaded holes and slot 11 otherwise; Update
    ''' replaces it with the measured part height for through holes.
    ''' </summary>
    Private m_dblL As Double        'Length thread profile
    ''' <summary>
    ''' Thread length, slot 11 for threaded holes; setProfileDimensions uses it as the depth where
    ''' the thread ends and treats it as equal to m_dblL for through holes.
    ''' </summary>
    Private m_dblLF As Double       'Lenght holeThread
    ''' <summary>
    ''' Pitch; subtracted from the diameter to get the minor diameter, e.g. 10 - 1.5 = 8.5.
    ''' </summary>
    Private m_dblP As Double        'Pitch
    ''' <summary>
    ''' Tip angle in degrees, slot 8; zero gives a flat bottom in the profile and no angle flag in
    ''' HoleInformationFlags.
    ''' </summary>
    Private m_dblAngPunta As Double 'Angle point
    ''' <summary>
    ''' Loaded only for plain holes, from slot 12, where GetHoleData also copies it into m_dblP;
    ''' setProfileDimensions then uses (D + this) / 2 as the hole radius.
    ''' </summary>
    Private m_dblHToll As Double    'threadInnerDiameter
    ''' <summary>
    ''' Counter diameter, slot 16; reported both as counterbore and countersink diameter.
    ''' </summary>
    Private m_dblDInc As Double
    ''' <summary>
    ''' Straight counter depth before the cone starts, slot 17.
    ''' </summary>
    Private m_dblLInc As Double
    ''' <summary>
    ''' Counter angle in degrees, slot 18; the code halves it before taking the tangent to get the
    ''' cone height.
    ''' </summary>
    Private m_dblAInc As Double
    ''' <summary>
    ''' Taper angle in degrees, slot 19; any nonzero value makes the projection a cone and adds flag
    ''' 8 to ProjectionFlags.
    ''' </summary>
    Private m_dblTaperAngle As Double

    ''' <summary>
    ''' True when slot 6 of the stored data is positive; decides which slots hold length and pitch.
    ''' </summary>
    Private m_bIsThread As Boolean

    ''' <summary>
    ''' Through hole flag, slot 7; Update then measures the length from the part.
    ''' </summary>
    Private m_bIsThrough As Boolean
    ''' <summary>
    ''' Selects the "G" prefix in callouts and names instead of "M"; m_strGAS then replaces the
    ''' diameter in plain and threaded shape names.
    ''' </summary>
    Private m_bTypeGAS As Boolean
    Private m_strGAS As String      'ValoreGAS

    ''' <summary>
    ''' Saved as slot 6 = 3 with callout or 1 without, for threaded holes only.
    ''' </summary>
    Private m_bCallout As Boolean

    ''' <summary>
    ''' These five display flags are saved as integers in slots 25 to 29.
    ''' </summary>
    Private m_bCallP As Boolean       'visualizza profointernohpasso
    Private m_bCallTd As Boolean       'visualizza profilointerno
    Private m_bCallH As Boolean       'visualizza defaultH
    Private m_bCallD1 As Boolean      'visualizza defaultD1(diametro counterdrill
    Private m_bCallC As Boolean       'visualizza defaultC (lunghezza counterdrill)

    ''' <summary>
    ''' Integer selectors stored as they are in slots 4 and 5.
    ''' </summary>
    Private m_iTypeThread As Integer        'HoletypeAssthread
    Private m_iTypeToll As Integer          'HoletypeAssTToll
    ''' <summary>
    ''' Text rows 13 and 14; m_strCodice forms the middle of the callout and, after
    ''' SetHoleByParameters, holds the diameter written with a "." decimal.
    ''' </summary>
    Private m_strNorma As String            'Nome file dati
    Private m_strCodice As String           'Codice 

    ''' <summary>
    ''' Text row 15.
    ''' </summary>
    Private m_strDataFile As String

    ''' <summary>
    ''' Callout text, row 6; the IC2DProjectedThreads_Callout getter builds or clears it whenever it
    ''' is read.
    ''' </summary>
    Private m_strCallout As String

    ''' <summary>
    ''' Copied from slot 6 for threaded holes, so it holds 1 or 3; ProjectionFlags combines it with
    ''' bits 8 and 4.
    ''' </summary>
    Private m_lDwgTransferFlags As Long

    ''' <summary>
    ''' Hole ID, slot 2; SetHoleData fills it from the shape or from GenerateUniqueID while it is
    ''' zero.
    ''' </summary>
    Private m_lngCompID As Long      'ID

    ''' <summary>
    ''' Latest shape handed to PostUpdate or Initialize; OnTimedEvent takes it with
    ''' Interlocked.Exchange and clears it, so each stored shape is consumed by one timer tick.
    ''' </summary>
    Private m_objIShapeHole As Object
    ''' <summary>
    ''' Saved as text in row 7 only for through holes; GetHoleData reads it back with Val, so an
    ''' empty row gives 0.
    ''' </summary>
    Private m_MaxHitNumberInRayTest As Integer

    ''' <summary>
    ''' Same value as the Guid attribute; SetShapeBehavior writes it on the shape and on each link.
    ''' </summary>
    Private Const CLASS_ID As String = "{88D0335A-D7EE-11D4-85A2-00E08110F9CF}"
  
    ''' <summary>
    ''' Set by Initialize only when the active environment is a drawing; lets the callout getter
    ''' rewrite a stored callout that has no "x".
    ''' </summary>
    Private m_bPlacingOnICD As Boolean

    ''' <summary>
    ''' Slots 50 and 51; switches every unit conversion from eICData_INCH to eICData_THOU, drops the
    ''' callout prefix and changes the name format in UpdateShape.
    ''' </summary>
    Private m_bIsImperial As Boolean
    Private m_iThreadPerInch As Integer

    Public Property ThreadPerInch() As Integer
        Get
            Return m_iThreadPerInch
        End Get
        Set(ByVal Value As Integer)
            m_iThreadPerInch = Value
        End Set
    End Property

    Public Property IsImperial() As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(ByVal Value As Boolean)
            m_bIsImperial = Value
        End Set
    End Property


    ''' <summary>
    ''' Color text, row 52; UpdateShape applies it only to plain holes, when m_bApplyColor is set
    ''' and the text is not empty.
    ''' </summary>
    Private m_strHoleColorInfo As String
    Public Property HoleColor() As String
        Get
            Return m_strHoleColorInfo
        End Get
        Set(ByVal Value As String)
            m_strHoleColorInfo = Value
        End Set
    End Property

    Private m_bApplyColor As Boolean
    Public Property ApplyHoleColor() As Boolean
        Get
            Return m_bApplyColor
        End Get
        Set(ByVal Value As Boolean)
            m_bApplyColor = Value
        End Set
    End Property

#Region "Properties"

    Public Property CalloutP() As Boolean
        Get
            Return m_bCallP
        End Get
        Set(ByVal Value As Boolean)
            m_bCallP = Value
        End Set
    End Property

    Public Property CalloutTD() As Boolean
        Get
            Return m_bCallTd
        End Get
        Set(ByVal Value As Boolean)
            m_bCallTd = Value
        End Set
    End Property

    Public Property CalloutH() As Boolean
        Get
            Return m_bCallH
        End Get
        Set(ByVal Value As Boolean)
            m_bCallH = Value
        End Set
    End Property

    Public Property CalloutD1() As Boolean
        Get
            Return m_bCallD1
        End Get
        Set(ByVal Value As Boolean)
            m_bCallD1 = Value
        End Set
    End Property

    Public Property CalloutC() As Boolean
        Get
            Return m_bCallC
        End Get
        Set(ByVal Value As Boolean)
            m_bCallC = Value
        End Set
    End Property
    Public Property MaxHitNumberInRayTest() As Integer
        Get
            Return m_MaxHitNumberInRayTest
        End Get
        Set(ByVal Value As Integer)
            m_MaxHitNumberInRayTest = Value
        End Set
    End Property

    Public Property GASValue() As String
        Get
            Return m_strGAS
        End Get
        Set(ByVal Value As String)
            m_strGAS = Value
        End Set
    End Property

    Public Property HoleID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    Public Property TaperAngle() As Double
        Get

            Return m_dblTaperAngle
        End Get
        Set(ByVal Value As Double)
            m_dblTaperAngle = Value
        End Set
    End Property

    Public Property Diameter() As Double
        Get
            Return m_dblD
        End Get
        Set(ByVal Value As Double)
            m_dblD = Value
        End Set
    End Property

    ''' <summary>
    ''' Depth and ThreadDepth map to m_dblL and m_dblLF; the shape only follows a change once
    ''' UpdateShape or SetHoleData writes the fields out.
    ''' </summary>
    Public Property Depth() As Double
        Get
            Return m_dblL
        End Get
        Set(ByVal Value As Double)
            m_dblL = Value
        End Set
    End Property

    Public Property ThreadDepth() As Double
        Get
            Return m_dblLF
        End Get
        Set(ByVal Value As Double)
            m_dblLF = Value
        End Set
    End Property

    Public Property ThreadPitch() As Double
        Get
            Return m_dblP
        End Get
        Set(ByVal Value As Double)
            m_dblP = Value
        End Set
    End Property

    Public Property BottomAngle() As Double
        Get
            Return m_dblAngPunta
        End Get
        Set(ByVal Value As Double)
            m_dblAngPunta = Value
        End Set
    End Property

    Public Property HToll() As Double
        Get
            Return m_dblHToll
        End Get
        Set(ByVal Value As Double)
            m_dblHToll = Value
        End Set
    End Property

    Public Property CounterDiameter() As Double
        Get
            Return m_dblDInc
        End Get
        Set(ByVal Value As Double)
            m_dblDInc = Value
        End Set
    End Property

    Public Property CounterDepth() As Double
        Get
            Return m_dblLInc
        End Get
        Set(ByVal Value As Double)
            m_dblLInc = Value
        End Set
    End Property

    Public Property CounterAngle() As Double
        Get
            Return m_dblAInc
        End Get
        Set(ByVal Value As Double)
            m_dblAInc = Value
        End Set
    End Property

    Public Property isThread() As Boolean
        Get
            Return m_bIsThread
        End Get
        Set(ByVal Value As Boolean)
            m_bIsThread = Value
        End Set
    End Property

    Public Property isThrough() As Boolean
        Get
            Return m_bIsThrough
        End Get
        Set(ByVal Value As Boolean)
            m_bIsThrough = Value
        End Set
    End Property

    Public Property isTypeGAS() As Boolean
        Get
            Return m_bTypeGAS
        End Get
        Set(ByVal Value As Boolean)
            m_bTypeGAS = Value
        End Set
    End Property

    Public Property Norme() As String
        Get
            Return m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Public Property Code() As String    'Codice
        Get
            Return m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property

    Public Property FileData() As String    'Nome file dati
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property ThreadID() As Integer    'TypeThread
        Get
            Return m_iTypeThread
        End Get
        Set(ByVal Value As Integer)
            m_iTypeThread = Value
        End Set

    End Property

    Public Property TollID() As Integer
        Get
            Return m_iTypeToll
        End Get
        Set(ByVal Value As Integer)
            m_iTypeToll = Value
        End Set
    End Property

    Public Property TransferFlags() As Long
        Get
            Return m_lDwgTransferFlags
        End Get
        Set(ByVal Value As Long)
            m_lDwgTransferFlags = Value
        End Set
    End Property

    Public Property isCallout() As Boolean
        Get
            Return m_bCallout
        End Get
        Set(ByVal Value As Boolean)
            m_bCallout = Value
        End Set
    End Property

    ''' <summary>
    ''' The interface callout getter may overwrite whatever is set here when it is read.
    ''' </summary>
    Public Property Callout() As String
        Get
            Return m_strCallout
        End Get
        Set(ByVal Value As String)
            m_strCallout = Value
        End Set
    End Property

#End Region

#Region "ICAOCommon.IC2DProjectedThreads Interface"

    ''' <summary>
    ''' Builds the callout on read and stores it back, so reading has a side effect. The prefix is
    ''' "M", "G" for GAS, or none for imperial; with code "10" and pitch 1.5 an empty callout
    ''' becomes "M10 x 1.5", the Replace turning a culture decimal comma into a point.
    ''' </summary>
    Public Overrides ReadOnly Property IC2DProjectedThreads_Callout() As String
        Get

            ' And evaluates both flags; a hole that is plain or has the callout off leaves with an
            ' empty callout.
            If m_bIsThread And m_bCallout Then

                Dim strTemp As String = "M"
                If m_bTypeGAS Then
                    strTemp = "G"       'lettera che rappresenta il tipo di norma

                End If
                If m_bIsImperial Then strTemp = ""


                If m_strCallout = "" Then

                    m_strCallout = strTemp & m_strCodice & " x " & m_dblP.ToString.Replace(",", ".")

                Else

                    ' A stored callout without "x" is reset to prefix, code and " x " only while
                    ' placed in a drawing; in any other case the stored text is returned
                    ' unchanged.
                    If Not m_strCallout.Contains("x") Then
                        If m_bPlacingOnICD Then
                            m_strCallout = strTemp & m_strCodice & " x "
                        End If
                    End If

                End If
            Else
                m_strCallout = ""

            End If


            Return m_strCallout

        End Get

    End Property

    ''' <summary>
    ''' Inner = D - P and outer = D, converted from the data unit to millimetres; D 10 and P 1.5
    ''' give 8.5 and 10 before conversion. Reads the fields already loaded by Initialize and always
    ''' returns True.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean
        ' -------------------------------------------------------------------
        '
        ' sets the values to the inner and outer thread diameter.

        'M_dblP rappresenta il passo 
        ' Create ICUtils object
        Dim oUtils As New ICAOCommon.UnitUtils()

        If Not m_bIsImperial Then
            InnerDiameter = oUtils.ConvertUnits(Nothing, (m_dblD - m_dblP), ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
            OuterDiameter = oUtils.ConvertUnits(Nothing, m_dblD, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)

        Else
            InnerDiameter = oUtils.ConvertUnits(Nothing, (m_dblD - m_dblP), ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
            OuterDiameter = oUtils.ConvertUnits(Nothing, m_dblD, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
            
        End If

        Return True

    End Function

    ''' <summary>
    ''' Depth is finite unless the hole is through. Lengths and diameters are converted to
    ''' millimetres, with m_dblDInc reported as both counterbore and countersink diameter, and the
    ''' two angles are passed out in degrees as stored. Always returns True.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean
        ' -------------------------------------------------------------------
        '
        ' retrieves hole information for a hole feature.


        bHoleDepthIsFinite = Not m_bIsThrough
        'DEVO agire alcontrario perch così mi fa vedere il counterdrill sulla vista sbagliata
        Dim oUtils As New ICAOCommon.UnitUtils()
        If Not m_bIsImperial Then


            dHoleDepth = oUtils.ConvertUnits(Nothing, m_dblL, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
            dCounterboreDepth = oUtils.ConvertUnits(Nothing, m_dblLInc, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
            dCounterboreDiameter = oUtils.ConvertUnits(Nothing, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
            dCountersinkDiameter = oUtils.ConvertUnits(Nothing, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
        Else
            dHoleDepth = oUtils.ConvertUnits(Nothing, m_dblL, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
            dCounterboreDepth = oUtils.ConvertUnits(Nothing, m_dblLInc, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
            dCounterboreDiameter = oUtils.ConvertUnits(Nothing, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
            dCountersinkDiameter = oUtils.ConvertUnits(Nothing, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
        End If
       

        dCountersinkAngle = m_dblAInc
        dBottomAngle = m_dblAngPunta

        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean
        ' -------------------------------------------------------------------
        '
        ' sets to True to indicate this feature represents a hole.

        IsHole = True
        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean

        ' Runs only for a positive diameter larger than the pitch; otherwise Length and
        ' OffsetDistance keep the caller's values and True is still returned.
        If (m_dblD > 0 And m_dblP < m_dblD) Then

            Dim dblD1 As Double
            Dim dblL1 As Double

            dblD1 = (m_dblD - m_dblP) / 2
            ' The difference between the counter radius and D1 is divided by the tangent. D 10,
            ' P 1.5, counter diameter 12 and counter angle 90 give D1 = 4.25 and L1
            ' = 6 - 4.25 = 1.75, rounded to three decimals.
            dblL1 = Math.Round((m_dblDInc / 2 - dblD1) / Math.Tan((m_dblAInc * Math.PI / 180) / 2), 3)

            Dim oUtils As New ICAOCommon.UnitUtils()
            If Not m_bIsImperial Then
                ' The thread starts below counter depth plus cone: with the numbers above, counter
                ' depth 3 and thread length 20 give an offset of 4.75 and a length of 15.25 before
                ' conversion.
                Length = oUtils.ConvertUnits(Nothing, m_dblLF - dblL1 - m_dblLInc, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
                OffsetDistance = oUtils.ConvertUnits(Nothing, dblL1 + m_dblLInc, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)

            Else
                Length = oUtils.ConvertUnits(Nothing, m_dblLF - dblL1 - m_dblLInc, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)
                OffsetDistance = oUtils.ConvertUnits(Nothing, dblL1 + m_dblLInc, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_MILLIMETERS)

            End If

        End If

        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean
        ' -------------------------------------------------------------------
        '
        ' retrieves the thread profile for a corresponding projected thread
        ' based on a hole feature.

        Dim bRet As Boolean = True

        ' set the feature information into the class to be used
        If bRet Then bRet = IC2DProjectedThreads_Initialize(Shape)

        ' gets the information from the class into the parameters to return
        If bRet Then bRet = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        ' Initialize must run first because every getter reads the fields it loads; a False from
        ' any step skips the remaining ones and is returned.
        If bRet Then bRet = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If bRet Then bRet = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If bRet Then bRet = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If bRet Then bRet = IC2DProjectedThreads_GetIsHole(IsHole)
        If bRet Then bRet = IC2DProjectedThreads_GetTaperProjection(TaperProjection)

        Return bRet

    End Function

    Public Overrides Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean
        ' -------------------------------------------------------------------
        '
        ' Returns the angle of incline from the center line of the hole
        ' profile to the projected thread cylinder or projected thread cone.
        ' represents the slope of a corresponding hole feature.

        ' The value of angle can be nonzero only if GetTaperProjection
        ' returns True. Return an angle value only if a tapered hole profile
        ' is defined or you wish to define the projected thread as tapered.

        Angle = m_dblTaperAngle

        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean
        ' -------------------------------------------------------------------
        '
        ' sets to True to indicate this feature represents a projected thread
        ' cone and to False to indicate a projected thread cylinder.

        If m_dblTaperAngle = 0 Then
            ' Any nonzero taper, negative included, selects the cone.
            TaperProjection = False
        Else
            TaperProjection = True
        End If

        Return True

    End Function

    Public Overrides Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean
        ' -------------------------------------------------------------------
        '
        ' Retrieves the direction of the projected thread feature. The
        ' projected direction is created from the information set in the
        ' hole feature passed to the Initialize method. An invalid direction
        ' results in the command failing.

        VecX = 0
        VecY = 0
        ' Fixed direction along negative Z, the same way setProfileDimensions lays out depths as
        ' negative values.
        VecZ = -1

        Return True

    End Function

    Public Overrides ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        ' -------------------------------------------------------------------
        '
        ' returns the settings for a hole feature from the SHI_Flags
        ' enumeration in ICADocument.tlb Indicates valid data or special
        ' handling.

        Get
            ' This call and feature represent tape holes projected.
            Dim nFlags As Integer = 3

            ' From the Hole Information object, if a bottom angle is defined,
            ' add the flag that the hole is terminated with an angle.
            ' If no bottom angle is defined, nFlags is unaffected.
            If m_dblAngPunta <> 0 Then
                ' A 118 degree tip gives 3 Or 64 = 67; any nonzero angle, negative included, sets
                ' the bit.
                nFlags = nFlags Or 64
            End If

            Return nFlags
        End Get

    End Property

    ''' <summary>
    ''' Loads the fields from the shape and records whether the host is in drawing mode. When the
    ''' shape carries no hole data the function ends without a Return and so yields False, leaving
    ''' fields from earlier calls in place.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean
        ' -------------------------------------------------------------------
        '
        ' initializes internal values for feature that is being queried using
        ' the IC2DProjectedThreads interface.

        If GetHoleData(Shape) Then

            ' Reset on each successful load so a shape queried in a part or assembly does not keep
            ' a drawing result from an earlier call.
            m_bPlacingOnICD = False
            Dim app As Object = Shape.application

            Dim oIronCAD As interop.ICApiIronCAD.IZBaseApp = Nothing
            ' Both lookups are late-bound; if the application has no ZIronCADApp or the
            ' environment query throws, the flag stays False.
            Try
                oIronCAD = app.ZIronCADApp
                Try
                    If oIronCAD.EnvironmentMgr.ActiveEnvironment.EnvType = interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING Then
                        m_bPlacingOnICD = True
                    End If
                Catch ex As Exception
                    'isn't in drawing Env ... so in part env, or assembly env
                End Try

            Catch ex As Exception
                '' not in IronCAD environment
            End Try

            m_objIShapeHole = Shape


            Return True


        End If
    End Function

    Public Overrides ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        ' -------------------------------------------------------------------
        '
        ' sets the transfer flags from a document to the projection. Values
        ' come from the enumeration SC_xxxx options in ICADocument.tlb.

        Get

            ' The bit 2 test below reads m_lDwgTransferFlags, not lFlags, and the Long result is
            ' narrowed to Integer on return; a tapered callout hole gives 3 Or 8 = 11, then 11 Or
            ' 4 = 15.
            Dim lFlags As Long = m_lDwgTransferFlags
            If Not m_dblTaperAngle = 0 Then
                ' If the hole is tapered, the ProjectionFlags property returns
                ' a flag to indicate that you are projecting a taper.
                lFlags = m_lDwgTransferFlags Or 8
            End If

            ' Threaded holes load 1 or 3 into m_lDwgTransferFlags from slot 6. 3 has bit 2 set, so
            ' an untapered callout hole reports 3 Or 4 = 7 and an untapered threaded hole without
            ' callout reports 1.
            If (m_lDwgTransferFlags And 2) <> 0 Then
                ' If autodimensioning is set, ProjectionFlags returns
                ' a flag to indicate autodimensioning is required
                ' when the projection is created.
                IC2DProjectedThreads_ProjectionFlags = lFlags Or 4
            Else
                IC2DProjectedThreads_ProjectionFlags = lFlags

            End If

        End Get

    End Property

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Opens the edit dialog for a hole on double click. It resolves the host application object,
    ''' returns at once while any dialog of that process is open, then checks the license and passes
    ''' the result to the dialog as LicenseExpired instead of refusing to open it.
    ''' </summary>
    Public Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)
        Dim objIPROLic As New IPROMain.IPROLic
        Dim lr As Long, mcod As Long
        Dim bHasValidLicense As Boolean = False

        Dim objApplication As Object

        Dim IZBaseApp As interop.ICApiIronCAD.IZBaseApp = Nothing

        objApplication = objShapeHole.application

        Try
            ' ZIronCADApp is tried first and ZInovateApp only if that left IZBaseApp empty; each
            ' lookup has its own Try so a missing member just leaves Nothing.
            IZBaseApp = objApplication.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If IZBaseApp Is Nothing Then
                IZBaseApp = objApplication.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        ' Needs one of the two lookups above to have succeeded.
        Dim processID As Integer = IZBaseApp.GetProcessID
        Dim openDialogs As New IPROGetICOpenDialogs.GetICOpenWindows
        If openDialogs.AreAllDialogsClosed(processID) = False Then
            Exit Sub
        End If


        ' Add-in builds verify against the host application with messages shown; other builds
        ' verify a license file in the application folder silently.
        If objIPROLic.IsIronCADAddinVersion Then

            objIPROLic.SilentMode = False
            Select Case objIPROLic.VerifyIronCADAddInLicense(IZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.LicenseValid, IPROMain.IPROLic.LicenseAddinType.LicenseTrial
                    bHasValidLicense = True
                Case Else
            End Select
        Else

            objIPROLic.SilentMode = True
            lr = objIPROLic.verifyLicense(GetAppFolder() & "\" & "IronPROXT.lic", "", mcod)

            ' Accepted only when the result minus mcod equals this fixed constant; any other
            ' result marks the license as expired for the dialog.
            If lr - mcod = 15061985 Then
                bHasValidLicense = True
            Else
                bHasValidLicense = False
            End If
        End If

        Dim CDH As dlgHoles

        CDH = New dlgHoles
        CDH.IZBaseApp = IZBaseApp
        CDH.ShapeHole = objShapeHole
        CDH.OnEdit = True
        CDH.LicenseExpired = Not bHasValidLicense

        ' The application window handle becomes the dialog owner through Win32HWNDWrapper.
        objApplication = objShapeHole.application
        Dim iCADWIndow As Integer = objApplication.hwnd

        Dim win As New Win32HWNDWrapper(iCADWIndow)
        CDH.Show(win)


    End Sub

    ''' <summary>
    ''' Runs after the shape updates; for threaded holes it schedules UpdateThread instead of
    ''' running it at once. CanUpdate and the update lock counter guard against reentry while the
    ''' data is read, and the outer Catch discards any exception.
    ''' </summary>
    Public Sub PostUpdate(ByVal shape As Object)

        Try

            If shape Is Nothing Then Exit Sub

            If CanUpdate(shape) = False Then
                Exit Sub
            End If
            IncrementUpdateLocks()
            Dim bNeedToUpdate As Boolean = False
            Try

            ' Stored before reading so OnTimedEvent can find this shape later.
            m_objIShapeHole = shape

            If GetHoleData(shape) Then

                If m_bIsThread Then
                    bNeedToUpdate = True


                End If
            End If


            Finally
                ' Releases the lock even when GetHoleData throws.
                DecrementUpdateLocks()
            End Try

            If bNeedToUpdate Then

                Dim aTimer As System.Timers.Timer

                ' One-shot 100 ms timer: Elapsed is raised on a thread-pool thread, and AutoReset
                ' = False stops it after the first tick.
                aTimer = New System.Timers.Timer(100)
                ' Hook up the Elapsed event for the timer.  
                AddHandler aTimer.Elapsed, AddressOf OnTimedEvent

                aTimer.Enabled = True
                aTimer.AutoReset = False

            End If

        Catch

        End Try



    End Sub

    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Atomic take-and-clear: when several timers are pending, only the first finds a shape and
        ' the rest see Nothing and do nothing.
        Dim objShapeHole As Object = System.Threading.Interlocked.Exchange(m_objIShapeHole, Nothing)
        If Not objShapeHole Is Nothing Then
            ' A fresh instance does the work, so this instance's fields stay as they are;
            ' UpdateThread reloads everything from the shape anyway.
            Dim CDH As New HoleCDrill
            CDH.UpdateThread(objShapeHole)
            

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the thread image from the data stored on Shape, only for threaded holes with a
    ''' positive length. The radius is (D - P) / 2 and the start depth is the counter cone height
    ''' plus the counter depth.
    ''' </summary>
    Public Sub UpdateThread(ByVal Shape As Object)

        If GetHoleData(Shape) Then


            If m_dblL > 0 Then

                Dim dblD As Double 'diametro 
                dblD = (m_dblD - m_dblP) / 2

                Dim dblL As Double ' Lunghezza triangolo rappresentante la punta

                ' D 10, P 1.5, counter diameter 12, angle 90 and counter depth 3 give radius 4.25,
                ' cone 1.75 and start 4.75.
                dblL = ((m_dblDInc / 2) - dblD) / Math.Tan((m_dblAInc * Math.PI / 180) / 2)
                dblL = dblL + m_dblLInc

                If m_bIsThread Then
                    If Not m_dblTaperAngle = 0.0 Then
                        Dim dblDT As Double

                        dblDT = ((m_dblDInc / 2) - (dblD)) / Math.Tan((m_dblAInc * Math.PI / 180) / 2)
                        ' The radius grows by L times the tangent of the taper; L 20 at 1 degree
                        ' adds about 0.349, and the start moves 0.01 past counter depth plus cone.
                        Dim Scost As Double = m_dblL * Math.Tan(m_dblTaperAngle * Math.PI / 180)

                        SetThreadImageNEW(Shape, dblD + Scost, dblDT + m_dblLInc + 0.01, m_dblP)

                    Else
                        ' Untapered holes pass the start plus 5 % of start and length: start 4.75
                        ' and L 20 give 4.75 + 24.75 * 0.05 = 5.9875.
                        SetThreadImageNEW(Shape, dblD, dblL + ((dblL + m_dblL) * 0.05), m_dblP)
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Resyncs a through hole with its part: it measures the height with GetThroughHoleHeight,
    ''' converts page units to millimetres and then to the data unit, and when the result is
    ''' positive and differs at all from the stored length it sets length and thread length,
    ''' rewrites the profile and saves the data. Every exception is swallowed.
    ''' </summary>
    Public Sub Update(ByVal shape As Object)

        Try
            If GetHoleData(shape) Then
                If m_bIsThrough Then
                    Dim sHeight As Double = GetThroughHoleHeight(shape)
                    ' Create ICUtils object
                    Dim oUtils As New ICAOCommon.UnitUtils()
                    If Not m_bIsImperial Then
                        sHeight = oUtils.ConvertUnits(shape.Page, sHeight, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.eICData_MM)
                        sHeight = oUtils.ConvertUnits(shape.Page, sHeight, ICAOCommon.UnitUtils.ICUnit.eICData_MM, ICAOCommon.UnitUtils.ICUnit.eICData_INCH)


                    Else
                        sHeight = oUtils.ConvertUnits(shape.Page, sHeight, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.eICData_MM)
                        sHeight = oUtils.ConvertUnits(shape.Page, sHeight, ICAOCommon.UnitUtils.ICUnit.eICData_MM, ICAOCommon.UnitUtils.ICUnit.eICData_THOU)


                    End If
                    If sHeight > 0 Then
                        If sHeight <> m_dblL Then
                            ' at least one through hole is selected with a different hight
                            ' set the new hight
                            m_dblL = sHeight
                            m_dblLF = m_dblL
                            setProfileDimensions(shape)
                            ' update the thread
                            SetHoleData(shape)
                        End If
                    End If

                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Adds a new solid shape to the first feature component of objPart, makes its first face add
    ''' material and builds it with UpdateShape from the current fields, so those must be set
    ''' beforehand. Returns Nothing when objPart is Nothing.
    ''' </summary>
    Public Function CreateInPart(ByVal objPart As Object) As Object
        Dim objIHole As Object = Nothing
        If objPart IsNot Nothing Then
            Dim objComps As Object
            Dim iFeature As Object
            objComps = objPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.Features)
            iFeature = objComps.Item(1)
            Dim shps As Object
            Dim iHoleShape As Object
            Dim objShpFaces As Object
            Dim objShpFace As Object
            shps = iFeature.Shapes(IronCADCOMInterop.EyeShapeTypes.Solid)
            iHoleShape = shps.Add
            objShpFaces = iHoleShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SolidFaces)
            objShpFace = objShpFaces.Item(1)
            objShpFace.Variable(IronCADCOMInterop.EyeSolidComponentVariables.Variable) = IronCADCOMInterop.EyeShapeOperationTypes.AddMaterial

            UpdateShape(iHoleShape)

            objIHole = iHoleShape
        End If
        Return objIHole
    End Function

    ''' <summary>
    ''' Applies the current fields to objIShape and each of its links. Holes below version 6 are
    ''' rebuilt first; then the name, profile coordinates, stored data and behavior ID are written,
    ''' the page is updated, and last the thread images are rebuilt or, for plain holes, a color or
    ''' image reset is applied.
    ''' </summary>
    Public Sub UpdateShape(ByVal objIShape As Object)
        Dim bIsOldVersion As Boolean = False
        If getHoleVersion(objIShape) < 6 Then
            bIsOldVersion = True
        End If

        If bIsOldVersion Then
            CreateHoleNewVersion(objIShape, m_dblD, m_dblL)
        End If

        Dim strName As String
        If Not isThread Then
            If Not m_bTypeGAS Then
                strName = "CDHole " & Str(m_dblD)
            Else
                strName = "CDHole " & m_strGAS
            End If
        Else
            If m_bIsImperial = False Then
                If Not m_bTypeGAS Then
                    If m_dblP >= 1 Then
                        ' Str always writes a "." decimal and puts a leading space before positive
                        ' numbers, which Trim strips; D 10 and P 1.5 give "CDHole M10x1.5".
                        strName = "CDHole M" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_dblP))
                    Else
                        strName = "CDHole M" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_dblP))
                    End If
                Else
                    If m_dblP >= 1 Then
                        strName = "CDHole G" & Trim(m_strGAS) & "x" & Trim(Str(m_dblP))
                    Else
                        strName = "CDHole G" & Trim(m_strGAS) & "x" & Trim(Str(m_dblP))
                    End If
                End If
            Else
                ' Imperial threads use diameter and threads per inch with no letter or space, so D
                ' 250 and 20 give "CDHole250x20".
                strName = "CDHole" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_iThreadPerInch))
            End If

        End If
        SetShapeAndLinkNames(objIShape, strName)

        setProfileDimensions(objIShape)


        Dim i As Long
        Dim objLinks As Object = objIShape.Links
        Dim TotLen As Long = objLinks.Count
        ' Links are handled in separate passes: all profiles, then all data, then all behaviors,
        ' each pass reading Links again.
        For i = 1 To TotLen
            Dim iProfFeat As Object = objLinks.Item(i)
            setProfileDimensions(iProfFeat)
        Next

        ' put the important data in one link
        SetHoleData(objIShape)

        ' use special func in members
        objLinks = objIShape.Links
        TotLen = objLinks.Count
        For i = 1 To TotLen
            Dim iFeature As Object = objLinks.Item(i)
            SetHoleData(iFeature)
        Next

        ' set IDs in order to support tagging
        SetShapeBehavior(objIShape, CLASS_ID)

        ' so that update can talk to us if needed
        objLinks = objIShape.Links
        TotLen = objLinks.Count
        For i = 1 To TotLen
            Dim iFeature As Object = objLinks.Item(i)
            SetShapeBehavior(iFeature, CLASS_ID)
        Next

        ' Runs after every profile and data slot is written and before any thread image is
        ' rebuilt.
        objIShape.Page.Update()


        If m_bIsThread Then

            ' Images are reset on every shape before any is rebuilt. Each UpdateThread call
            ' reloads this instance from the shape it gets, so afterwards the fields reflect the
            ' last link that carries hole data.
            ResetThreadImageNEW(objIShape)
            For i = 1 To objLinks.Count
                ResetThreadImageNEW(objLinks.Item(i))
            Next
            UpdateThread(objIShape)
            For i = 1 To objLinks.Count
                Dim item As Object = objLinks.Item(i)
                UpdateThread(item)
            Next

        Else
            'Se nn è filettatura ma un semplice counterdrill, sembra ci sia qualche probelma nell'inserimento  di un semplice counterdrill con il nuovo codice

            If m_bApplyColor And Not m_strHoleColorInfo = "" Then
                SetHoleColor(objIShape, m_strHoleColorInfo)

                'apply also on infinite way
                For i = 1 To objLinks.Count
                    SetHoleColor(objLinks.Item(i), m_strHoleColorInfo)
                Next

            Else

                ResetThreadImageNEW(objIShape)
                For i = 1 To objLinks.Count
                    ResetThreadImageNEW(objLinks.Item(i))
                Next
            End If


        End If
    End Sub

    Public Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean
        ' Loads the fields from objShape; False means the shape has no Variables component with
        ' marker 4 in slot 1.
        If GetHoleData(objShape) Then
            Return True
        End If


        Return False
    End Function

    ''' <summary>
    ''' Overrides the fields from the shape's named parameters and rebuilds it. Names match
    ''' case-insensitively, and a value is used only when positive, except "a" and "g", which always
    ''' overwrite and so become 0 when absent. Returns True after UpdateShape, or False by default
    ''' when the shape has no parameters or no hole data.
    ''' </summary>
    Public Function SetHoleByParameters(ByVal objShape As Object) As Boolean
        Dim strParName As String
        Dim lngParPos As Long
        Dim dblParValue As Double

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Parameters).Count > 0 Then
            If GetHoleData(objShape) Then
                ' get the parameters
                strParName = "DiaM"
                dblParValue = 0
                lngParPos = GetParamInShape(objShape, strParName, dblParValue)
                If dblParValue > 0 Then
                    m_dblD = dblParValue
                    ' The code text follows the new diameter, with a "." decimal whatever the
                    ' culture.
                    m_strCodice = m_dblD.ToString.Replace(",", ".")
                End If

                strParName = "L"
                dblParValue = 0
                lngParPos = GetParamInShape(objShape, strParName, dblParValue)
                If dblParValue > 0 Then
                    m_dblL = dblParValue
                End If

                strParName = "a"
                dblParValue = 0
                lngParPos = GetParamInShape(objShape, strParName, dblParValue)
                m_dblAngPunta = dblParValue

                strParName = "g"
                dblParValue = 0
                lngParPos = GetParamInShape(objShape, strParName, dblParValue)
                m_dblTaperAngle = dblParValue

                strParName = "d1"
                dblParValue = 0
                lngParPos = GetParamInShape(objShape, strParName, dblParValue)
                If dblParValue > 0 Then
                    m_dblDInc = dblParValue
                End If

                strParName = "c"
                dblParValue = 0
                lngParPos = GetParamInShape(objShape, strParName, dblParValue)
                If dblParValue > 0 Then
                    m_dblLInc = dblParValue
                End If

                strParName = "td"
                dblParValue = 0
                lngParPos = GetParamInShape(objShape, strParName, dblParValue)
                If dblParValue > 0 Then
                    m_dblLF = dblParValue
                End If

                strParName = "p"
                dblParValue = 0
                lngParPos = GetParamInShape(objShape, strParName, dblParValue)
                If dblParValue > 0 Then
                    m_dblP = dblParValue
                End If

                strParName = "b"
                dblParValue = 0
                lngParPos = GetParamInShape(objShape, strParName, dblParValue)
                If dblParValue > 0 Then
                    m_dblAInc = dblParValue
                End If

                UpdateShape(objShape)
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Finds one parameter by name in the shape's first Parameters component. It walks positions 1
    ''' to NumberOfParameters, turns each into an ID with GetParameterAt and compares that ID's name
    ''' case-insensitively. On a match it fills dValue and dExpression and returns the ID; otherwise
    ''' it returns -1 and leaves both untouched, which is why callers reset dblParValue to 0 first.
    ''' </summary>
    Private Function GetParamInShape(ByVal objShape As Object, ByVal strParName As String, Optional ByRef dValue As Double = 0, Optional ByRef dExpression As String = "") As Long
        GetParamInShape = -1
        Dim objFirstParameter As Object
        Dim i As Integer
        Dim lngPar As Long

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Parameters).Count > 0 Then

            objFirstParameter = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Parameters).Item(1)

            For i = 1 To objFirstParameter.NumberOfParameters
                Dim objParamName As Object

                objParamName = objFirstParameter.GetParameterAt(i)
                lngPar = CLng(objParamName)
                objParamName = objFirstParameter.ParameterName(lngPar)

                If objParamName.ToString.ToLower() = strParName.ToLower() Then
                    dExpression = objFirstParameter.ParameterExpression(lngPar)
                    dValue = objFirstParameter.ParameterValue(lngPar)
                    GetParamInShape = lngPar

                    Exit Function
                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Writes the hole outline into a profile curve of the shape's first solid, in page units.
    ''' Points 0 to 6 run from the axis at the top, out to the counter diameter, down the counter
    ''' and cone, along the hole to its length and back to the axis at the tip; the first index
    ''' takes radial values and the second depth, negative downward.
    ''' </summary>
    Private Sub setProfileDimensions(ByVal objShape As Object)
        ' aggiornamento per poter funzionare anche in pezzi multilivello

        Dim varArgs As Object = Nothing
        Dim objShpHole As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Solids).Item(1)
        Dim objProf As Object = objShpHole.Profile
        Dim lngProfCurves As Integer = objProf.Components(IronCADCOMInterop.EyeShapeComponentTypes.Curves).Count
        Dim i As Integer
        For i = 1 To lngProfCurves
            varArgs = objProf.Components(IronCADCOMInterop.EyeShapeComponentTypes.Curves).Item(i)
            ' VB binds And tighter than Or, so a curve is chosen when it is none of the three
            ' construction kinds or when it has more than six curves. If no curve matches, the
            ' loop leaves the last curve in varArgs.
            If varArgs.Construction <> IronCADCOMInterop.EyeScalarBTypes.eZCenterline _
            And varArgs.Construction <> IronCADCOMInterop.EyeScalarBTypes.eZCenterlineNormalP _
            And varArgs.Construction <> IronCADCOMInterop.EyeScalarBTypes.eZSketchPlane _
            Or varArgs.NumberOfCurves > 6 Then

                Exit For        ' trovato il profilo corretto quindi esco dal ciclo

            End If
        Next


        ' Create ICUtils object
        Dim oUtils As New ICAOCommon.UnitUtils()

        Dim dblD As Double 'diametro 
        Dim dblL As Double ' Lunghezza della foratura
        Dim dblP As Double ' Passo
        Dim dblLF As Double ' Lunghezza della filettatura

        Dim dblHS As Double 'distanza centro del Toll Hole
        Dim dblDI As Double ' Diametro interno Toll Hole (diametro cilindro C)
        Dim dblLI As Double ' Lunghezza cilindro C (profondità)

        If Not m_bIsImperial Then
            ' Every length is converted from the data unit into the page unit of the shape's page
            ' before the geometry is worked out.
            dblD = oUtils.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblL = oUtils.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblLF = oUtils.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblP = oUtils.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblHS = oUtils.ConvertUnits(objShape.page, m_dblHToll, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblDI = oUtils.ConvertUnits(objShape.page, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblLI = oUtils.ConvertUnits(objShape.page, m_dblLInc, ICAOCommon.UnitUtils.ICUnit.eICData_INCH, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)

        Else
            dblD = oUtils.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblL = oUtils.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblLF = oUtils.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblP = oUtils.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblHS = oUtils.ConvertUnits(objShape.page, m_dblHToll, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblDI = oUtils.ConvertUnits(objShape.page, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
            dblLI = oUtils.ConvertUnits(objShape.page, m_dblLInc, ICAOCommon.UnitUtils.ICUnit.eICData_THOU, ICAOCommon.UnitUtils.ICUnit.eICUnit_PAGEUNITS)
        End If



        Dim dblDm As Double ' Diametro minore Toll

        ' dblDm is a radius: threaded (D - P) / 2, e.g. 4.25 for D 10 and P 1.5; plain (D + stored
        ' HToll) / 2.
        If Not m_bIsThread Then	'per il mio caso non sono threaded ovvero filettati
            dblDm = (dblD + dblHS) / 2
        Else
            dblDm = (dblD - dblP) / 2
        End If
        Dim dblHp As Double
        Dim dblHSc As Double
        Dim dblLs As Double

        Dim objNewVariables As Object

        If m_dblAInc > 0 Then
            ' Cone height from the counter radius down to dblDm; Abs keeps it positive when the
            ' counter is smaller, and it stays 0 when the counter angle is 0. Counter diameter 12
            ' at 90 degrees over a 4.25 radius gives 1.75.
            dblHp = ((dblDI / 2) - dblDm) / Math.Tan((m_dblAInc * Math.PI / 180) / 2)
            dblHp = Abs(dblHp)


        End If

        If m_bIsThrough Then
            ' Through holes thread the full length, which sends threaded through holes to the
            ' branch where points 4 and 5 coincide.
            dblLF = dblL


        End If

        If Not m_dblTaperAngle = 0.0 Then
            ' Taper widens the top: dblLs moves the counter edge out and dblHSc the radius at the
            ' cone end, both staying 0 without taper; L 20 at 1 degree gives dblHSc of about
            ' 0.349.
            dblLs = dblLI * Math.Tan(m_dblTaperAngle * Math.PI / 180)
            dblHSc = dblL * Math.Tan(m_dblTaperAngle * Math.PI / 180)
        End If


        ' Point 0 on the axis at the top, point 1 at the top edge of the counter, point 2 at the
        ' counter depth, point 3 at the end of the cone.
        objNewVariables = varArgs.Variable(1, 0)
        objNewVariables.Value = 0
        objNewVariables = varArgs.Variable(2, 0)
        objNewVariables.Value = 0
        objNewVariables = varArgs.Variable(1, 1)
        objNewVariables.Value = dblDI / 2 + dblLs
        objNewVariables = varArgs.Variable(2, 1)
        objNewVariables.Value = 0
        objNewVariables = varArgs.Variable(1, 2)
        objNewVariables.Value = dblDI / 2
        objNewVariables = varArgs.Variable(2, 2)
        objNewVariables.Value = -dblLI
        objNewVariables = varArgs.Variable(1, 3)
        objNewVariables.Value = dblDm + dblHSc
        objNewVariables = varArgs.Variable(2, 3)
        objNewVariables.Value = -(dblLI + dblHp)

        ' Plain holes put point 4 on point 3, then run straight down to depth L at point 5.
        If Not isThread Then
            objNewVariables = varArgs.Variable(1, 4)
            objNewVariables.Value = varArgs.Variable(1, 3).Value
            objNewVariables = varArgs.Variable(2, 4)
            objNewVariables.Value = varArgs.Variable(2, 3).Value

            objNewVariables = varArgs.Variable(1, 5)
            objNewVariables.Value = dblDm
            objNewVariables = varArgs.Variable(2, 5)
            objNewVariables.Value = -dblL

            Dim dblT As Double = 0
            ' Tip height from the half angle: radius 4.25 at 118 degrees gives 4.25 / tan 59
            ' degrees, about 2.55; with no angle the tip point stays at depth L on the axis.
            If m_dblAngPunta > 0 Then
                dblT = dblDm / Math.Tan((m_dblAngPunta * Math.PI / 180) / 2)
            End If

            objNewVariables = varArgs.Variable(1, 6)
            objNewVariables.Value = 0
            objNewVariables = varArgs.Variable(2, 6)
            objNewVariables.Value = -(dblL + dblT)

        Else

            ' When the thread stops short of L, point 4 marks the thread end at depth LF and point
            ' 5 the hole bottom, with the radius scaled by 0.9995 (4.25 becomes 4.247875).
            If Not dblL = dblLF Then

                If Not m_dblTaperAngle = 0.0 Then
                    Dim dblP1 As Double
                    ' Tapered thread end: the taper over the stretch from LF to L is added to the
                    ' radius, e.g. L 20, LF 15 and 1 degree add about 0.087.
                    dblP1 = (dblL - dblLF) * Math.Tan((m_dblTaperAngle * Math.PI / 180))

                    objNewVariables = varArgs.Variable(1, 4)
                    objNewVariables.Value = (dblDm + dblP1) * 0.9995
                    objNewVariables = varArgs.Variable(2, 4)
                    objNewVariables.Value = -dblLF

                Else

                    objNewVariables = varArgs.Variable(1, 4)
                    objNewVariables.Value = dblDm * 0.9995
                    objNewVariables = varArgs.Variable(2, 4)
                    objNewVariables.Value = -dblLF


                End If

                objNewVariables = varArgs.Variable(1, 5)
                objNewVariables.Value = dblDm * 0.9995
                objNewVariables = varArgs.Variable(2, 5)
                objNewVariables.Value = -dblL

            Else

                ' Thread along the full length: points 4 and 5 both sit at depth LF on the
                ' unscaled radius.
                objNewVariables = varArgs.Variable(1, 4)
                objNewVariables.Value = dblDm
                objNewVariables = varArgs.Variable(2, 4)
                objNewVariables.Value = -dblLF

                objNewVariables = varArgs.Variable(1, 5)
                objNewVariables.Value = dblDm
                objNewVariables = varArgs.Variable(2, 5)
                objNewVariables.Value = -dblLF

            End If

            Dim dblT As Double = 0
            If m_dblAngPunta > 0 Then
                dblT = dblDm / Math.Tan((m_dblAngPunta * Math.PI / 180) / 2)
            End If

            ' The tip always ends on the axis, below depth L by the tip height.
            objNewVariables = varArgs.Variable(1, 6)
            objNewVariables.Value = 0
            objNewVariables = varArgs.Variable(2, 6)
            objNewVariables.Value = -(dblL + dblT)


        End If
    End Sub


    ''' <summary>
    ''' Writes the fields into the first Variables component of objShape, adding one if none exists.
    ''' Rows hold text and Value slots hold numbers; slot 1 = 4 is the marker GetHoleData checks,
    ''' and slots 9, 11 and 12 change meaning between threaded and plain holes, so both methods must
    ''' stay in step slot for slot.
    ''' </summary>
    Private Sub SetHoleData(ByVal objShape As Object)
        Dim iFea As Object

        ' Look for Component of member type.  Create if necessary
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Variables).Count = 0 Then
            iFea = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Variables).Add
        Else
            iFea = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Variables).Item(1)
        End If

        ' An ID once set is kept; a zero ID is first taken from slot 2 of the shape, and only when
        ' that is also 0 is a new one generated.
        If m_lngCompID = 0 Then
            m_lngCompID = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 2).Value()
            If m_lngCompID = 0 Then
                m_lngCompID = GenerateUniqueID()
            End If
        End If



        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 0).Value = "IronPRO"
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 0).Value = 2009 ' marked as IronPRO member

        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 1).Value = "HoleCounterDrill"
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 2).Value = "" ' reserved for future use

        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 0).Value = 2009 ' marked as IronPRO member
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 1).Value = 4            ' member ID
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 2).Value = CDbl(m_lngCompID)
        ' CInt of a Boolean gives -1 for True and 0 for False; GetHoleData turns any nonzero value
        ' back into True.
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 3).Value = CInt(m_bTypeGAS)
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 4).Value = m_iTypeThread ' Filettatura (nel mio caso è una foro smerigliato) 
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 5).Value = m_iTypeToll ' Toll (conicità)

        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 19).Value = m_dblTaperAngle


        ' Slot 6 both marks a threaded hole by being positive and carries the transfer flags that
        ' GetHoleData reads back.
        If m_bIsThread Then
            If m_bCallout Then

                iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 6).Value = 3  ' callout
            Else
                iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 6).Value = 1  ' callout
            End If

            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 6).Value = m_strCallout   ' callout usato nella visualizzazione

            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 11).Value = m_dblLF  ' thread length
            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 12).Value = m_dblP   ' thread pitch passo!!

            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 9).Value = m_dblL    ' LunghezzaTotale

        Else
            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 6).Value = 0  ' callout inf
            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 6).Value = ""  'rappresenta il callout
            ' Plain holes keep the length in slot 11 and HToll in slot 12, the slots threaded
            ' holes use for thread length and pitch.
            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 11).Value = m_dblL    ' LunghezzaTotale
            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 12).Value = m_dblHToll   ' "thread length"
        End If

        ' The ray test count is written only for through holes; depth holes clear the row.
        If m_bIsThrough Then
            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 7).Value = 1  ' Passante
            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 7).Value = Str(m_MaxHitNumberInRayTest)
        Else
            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 7).Value = 0
            iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 7).Value = ""
        End If

        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 8).Value = m_dblAngPunta         ' AnglePoint
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 10).Value = m_dblD       ' diameter

        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 13).Value = m_strNorma
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 14).Value = m_strCodice
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 15).Value = m_strDataFile
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 16).Value = m_dblDInc    'defaultD1 ( Diametro counterdrill)
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 17).Value = m_dblLInc    'defaultC (Lunghezza counterdrill)
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 18).Value = m_dblAInc    'defaultA (Angolo counterdrill)


        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 25).Value = CInt(m_bCallP)
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 26).Value = CInt(m_bCallTd)    'VisualizzaProfointerno TD1
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 27).Value = CInt(m_bCallH)    'VisualizzadefaultH
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 28).Value = CInt(m_bCallD1)   'VisualizzadefaultD1
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 29).Value = CInt(m_bCallC)    'Visualizzadefault C

        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 50).Value = CInt(m_bIsImperial)
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 51).Value = m_iThreadPerInch
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 52).Value = CInt(m_bApplyColor)
        iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 52).Value = m_strHoleColorInfo


    End Sub

    ''' <summary>
    ''' Loads every field from the first Variables component of objShape when slot 1 holds 4;
    ''' otherwise it returns False by default without touching the fields. The reads mirror
    ''' SetHoleData slot for slot.
    ''' </summary>
    Private Function GetHoleData(ByVal objShape As Object) As Boolean
        ' Look for Component of type Features.  Create if necessary
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Variables).Count > 0 Then
            Dim iFea As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Variables).Item(1)
            If iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 1).Value = 4 Then
                m_lngCompID = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 2).Value

                m_bTypeGAS = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 3).Value
                m_iTypeThread = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 4).Value
                m_iTypeToll = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 5).Value
                m_dblTaperAngle = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 19).Value

                ' A positive slot 6 means threaded, and its value, 1 or 3, also becomes the
                ' transfer flags.
                If iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 6).Value > 0 Then
                    ' it's a thread hole
                    m_bIsThread = True
                    m_lDwgTransferFlags = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 6).Value

                    If iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 6).Value = 3 Then
                        m_bCallout = True
                    Else
                        m_bCallout = False
                    End If

                    m_strCallout = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 6).Value

                    m_dblLF = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 11).Value
                    m_dblP = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 12).Value

                    m_dblL = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 9).Value
                Else
                    m_bIsThread = False
                    m_bCallout = False
                    m_strCallout = ""
                    m_dblL = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 11).Value
                    m_dblP = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 12).Value
                    ' For plain holes slot 12 fills both pitch and HToll.
                    m_dblHToll = m_dblP
                End If

                ' Any nonzero slot 7 value converts to True.
                m_bIsThrough = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 7).Value
                m_MaxHitNumberInRayTest = Val(iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 7).Value)

                m_dblAngPunta = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 8).Value
                m_dblD = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 10).Value


                m_strNorma = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 13).Value
                m_strCodice = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 14).Value
                m_strDataFile = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 15).Value

                m_dblDInc = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 16).Value
                m_dblLInc = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 17).Value
                m_dblAInc = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 18).Value

                m_bCallP = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 25).Value
                m_bCallTd = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 26).Value
                m_bCallH = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 27).Value
                m_bCallD1 = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 28).Value
                m_bCallC = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 29).Value

                m_bIsImperial = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 50).Value
                m_iThreadPerInch = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 51).Value
                m_strHoleColorInfo = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Row, 52).Value
                m_bApplyColor = iFea.Variable(IronCADCOMInterop.EyeVariableComponentVariables.Value, 52).Value

                Return True

            End If

        End If
    End Function

#End Region


End Class
