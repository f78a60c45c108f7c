' Implements the behaviour of a countersunk hole shape in the host CAD application, optionally
' threaded. It keeps the hole's parameters in the shape's first variable component, reads them
' back into its fields, and from those fields rebuilds the hole's spin profile, name and thread
' image. Nearly every entry point calls GetHoleData first, so the fields describe the shape being
' handled, and SetHoleData writes them back in the same slot layout. The projected-thread
' overrides answer the host's drawing queries from the same fields, converted into model units.
' PostUpdate passes the shape through the shared m_objIShapeHole field to a one-shot timer, so
' several updates in a row end in one UpdateThread call.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ICAOCommon

''' <summary>
''' The Guid is the same value as CLASS_ID, which UpdateShape attaches to every shape and link as
''' its behaviour, so the two must change together. ClassInterfaceType.None generates no class
''' interface, so COM callers reach the class only through the interfaces it implements.
''' </summary>
<Guid("88D03358-D7EE-11D4-85A2-00E08110F9CF"), ClassInterface(ClassInterfaceType.None), ProgId("Holes.HoleCSink")> _
Public Class HoleCSink
    Inherits ICAOCommon.IC2DProjectedThreads

#Region "Variabili GLOBALI"
    ''' <summary>
    ''' Nominal diameter, in millimetres unless m_bIsImperial is set; stored in double slot 10.
    ''' </summary>
    Private m_dblD As Double
    ''' <summary>
    ''' Hole depth. A threaded hole stores it in double slot 9 and a plain hole in slot 11, because
    ''' slot 11 means thread depth once the hole is threaded.
    ''' </summary>
    Private m_dblL As Double
    ''' <summary>
    ''' Thread depth, double slot 11 for threaded holes. Update and setProfileDimensions make it
    ''' equal the depth for through holes.
    ''' </summary>
    Private m_dblLF As Double
    ''' <summary>
    ''' Thread pitch. For a plain hole, slot 12 holds HToll instead, and GetHoleData copies that
    ''' value into both this field and m_dblHToll.
    ''' </summary>
    Private m_dblP As Double
    ''' <summary>
    ''' Full included tip angle in degrees, double slot 8. It is halved before tan, and a nonzero
    ''' value adds 64 to HoleInformationFlags.
    ''' </summary>
    Private m_dblAngPunta As Double
    ''' <summary>
    ''' Added to the diameter of a plain hole in setProfileDimensions; for example D = 10 and HToll
    ''' = 0.5 give a bore radius of 5.25.
    ''' </summary>
    Private m_dblHToll As Double
    ''' <summary>
    ''' Countersink diameter, double slot 16, used by the profile, the thread start distance and the
    ''' projected offset.
    ''' </summary>
    Private m_dblDInc As Double
    ''' <summary>
    ''' Countersink included angle in degrees, double slot 18. The code always uses half of it, so
    ''' 90 gives tan(45°) = 1.
    ''' </summary>
    Private m_dblAInc As Double
    ''' <summary>
    ''' Taper angle in degrees, double slot 19. Zero means no taper, both for the profile and for
    ''' the projection flags.
    ''' </summary>
    Private m_dblTaperAngle As Double

    ''' <summary>
    ''' Derived from double slot 6: any value above zero means threaded.
    ''' </summary>
    Private m_bIsThread As Boolean
    ''' <summary>
    ''' Double slot 7. When set, the depth is taken from the host's through-hole height in Update,
    ''' and the host is told the depth is not finite.
    ''' </summary>
    Private m_bIsThrough As Boolean
    ''' <summary>
    ''' Double slot 3. Switches the callout symbol from "M" to "G" and names the shape from m_strGAS
    ''' instead of the diameter.
    ''' </summary>
    Private m_bTypeGAS As Boolean
    ''' <summary>
    ''' Used only to build the shape name for GAS holes.
    ''' </summary>
    Private m_strGAS As String
    
    ''' <summary>
    ''' True only when double slot 6 holds exactly 3.
    ''' </summary>
    Private m_bCallout As Boolean

    '20080721 - aggiunto Callout individuale per ogni quota relativa al cavo da Callout
    Private m_bCallP As Boolean
    ''' <summary>
    ''' These flags and m_bCallP are stored as CInt(Boolean) in double slots 25 to 29, which gives
    ''' -1 for True and 0 for False. Any nonzero value reads back as True.
    ''' </summary>
    Private m_bCallTd As Boolean
    Private m_bCallH As Boolean
    Private m_bCallD1 As Boolean
    Private m_bCallC As Boolean

    ''' <summary>
    ''' Double slot 4, copied through unchanged.
    ''' </summary>
    Private m_iTypeThread As Integer
    ''' <summary>
    ''' Double slot 5, copied through unchanged.
    ''' </summary>
    Private m_iTypeToll As Integer
    ''' <summary>
    ''' String slot 13.
    ''' </summary>
    Private m_strNorma As String
    ''' <summary>
    ''' String slot 14; it forms the number part of the callout text. SetHoleByParameters rewrites
    ''' it from the "DiaM" parameter.
    ''' </summary>
    Private m_strCodice As String
    ''' <summary>
    ''' String slot 15.
    ''' </summary>
    Private m_strDataFile As String

    ''' <summary>
    ''' String slot 6. The projected Callout getter may rebuild or clear it.
    ''' </summary>
    Private m_strCallout As String
    ''' <summary>
    ''' For threaded holes this is the raw value of double slot 6, so 1 or 3 as SetHoleData writes
    ''' them. ProjectionFlags ORs it into its result.
    ''' </summary>
    Private m_lDwgTransferFlags As Long

    ''' <summary>
    ''' Double slot 2. SetHoleData keeps a nonzero value, otherwise takes the stored one, otherwise
    ''' generates a new ID.
    ''' </summary>
    Private m_lngCompID As Long 'IDENTIFICATIVO UNIVOCO DELL'ISTANZA di FORO

    ''' <summary>
    ''' Set by PostUpdate and Initialize. OnTimedEvent swaps it to Nothing atomically, so only the
    ''' first pending timer gets the shape.
    ''' </summary>
    Private m_objIShapeHole As Object
    'oggetto Shape che sta facendo scatenare l'evento

    '20081111 - aggiunto per abilitare/disabilitare il raggio per il test raggio
    Private m_MaxHitNumberInRayTest As Integer

    ' Si definisce quale sia il Type-Script COM identificativo di questa classe.
    Private Const CLASS_ID As String = "{88D03358-D7EE-11D4-85A2-00E08110F9CF}"

    '20090106 - gestione impaginazione imperial
    Dim m_bPlacingOnICD As Boolean
    ''' <summary>
    ''' Double slot 50. Selects icDistanceUnit2 instead of millimetres as the source unit of every
    ''' conversion, and drops the "M"/"G" callout symbol.
    ''' </summary>
    Private m_bIsImperial As Boolean
    ''' <summary>
    ''' Double slot 51; used only in the imperial shape name.
    ''' </summary>
    Private m_iThreadPerInch As Integer

    ''' <summary>
    ''' String slot 52; passed to Utils.SetHoleColor.
    ''' </summary>
    Dim m_strHoleColorInfo As String
    ''' <summary>
    ''' Double slot 52. Colour is applied only to unthreaded holes and only when the colour string
    ''' is non-empty.
    ''' </summary>
    Dim m_bApplyColor As Boolean

#End Region

#Region "Properties"

    ''' <summary>
    ''' Read by UpdateShape only in the unthreaded branch; a threaded hole gets the thread image
    ''' instead.
    ''' </summary>
    Public Property ApplyHoleColor() As Boolean
        Get
            Return m_bApplyColor
        End Get
        Set(ByVal Value As Boolean)
            m_bApplyColor = Value
        End Set
    End Property

    Public Property HoleColor() As String
        Get
            Return m_strHoleColorInfo
        End Get
        Set(ByVal Value As String)
            m_strHoleColorInfo = Value
        End Set
    End Property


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


    '20081111 - aggiunto per abilitare/disabilitare il raggio per il test raggio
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

    ''' <summary>
    ''' Leaving this at 0 lets SetHoleData reuse the ID stored on the shape or generate a fresh one.
    ''' </summary>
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
    ''' <summary>
    ''' Degrees, full included angle; zero leaves the bottom flat in the profile.
    ''' </summary>
    Public Property BottomAngle() As Double
        Get
            Return m_dblAngPunta
        End Get
        Set(ByVal Value As Double)
            m_dblAngPunta = Value
        End Set
    End Property
    ''' <summary>
    ''' Meaningful only for unthreaded holes; it shares storage slot 12 with the pitch.
    ''' </summary>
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

    Public Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property
    Public Property ThreadID() As Integer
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


    ''' <summary>
    ''' Overwritten by GetHoleData from slot 6 whenever a threaded hole is loaded.
    ''' </summary>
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
    ''' Returns the stored text as it is, unlike IC2DProjectedThreads_Callout, which may rebuild or
    ''' clear it first.
    ''' </summary>
    Public Property Callout() As String
        Get
            Return m_strCallout
        End Get
        Set(ByVal Value As String)
            m_strCallout = Value
        End Set
    End Property
#Region " Projected Threads Properties "

    ' Projected Threads Properties
    Public Overrides ReadOnly Property IC2DProjectedThreads_Callout() As String
        Get
            ' Il testo da utilizzare per il callout.
            If (Me.m_bIsThread And Me.m_bCallout) Then
                ' The symbol is "M" by default, becomes "G" for GAS holes, and is empty for
                ' imperial holes; the imperial check runs last, so it wins over GAS.
                Dim strSymbol As String = "M"
                If (Me.m_bTypeGAS) Then
                    strSymbol = "G"
                End If
                If Me.m_bIsImperial Then
                    strSymbol = ""
                End If

                ' An empty callout is built from code and pitch. Code "10" with pitch 1.5 gives
                ' "M10 x 1.5". The Replace keeps a dot decimal separator under cultures that
                ' format with a comma.
                If (Me.m_strCallout = "") Then
                    Me.m_strCallout = strSymbol & "" & Me.m_strCodice & " x " & Me.m_dblP.ToString.Replace(",", ".")
                Else
                    ' A stored callout without "x" is rebuilt as symbol, code and " x ", with no
                    ' pitch. This happens only while Initialize found the host in its drawing
                    ' environment.
                    If Not Me.m_strCallout.Contains("x") Then
                        If (Me.m_bPlacingOnICD) Then
                            Me.m_strCallout = strSymbol & "" & Me.m_strCodice & " x "
                        End If
                    End If
                End If
            Else
                ' The getter writes to the field, so a hole that is unthreaded or has callout off
                ' ends with an empty callout, and a later SetHoleData stores that.
                Me.m_strCallout = ""
            End If

            Return m_strCallout
        End Get

    End Property

    ''' <summary>
    ''' Inner diameter is D − P and outer is D, so M10×1.5 gives 8.5 and 10 before conversion. It
    ''' always returns True.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetDiameters( _
      ByRef InnerDiameter As Double, _
	    ByRef OuterDiameter As Double _
    ) As Boolean

        Dim sUtil As New UnitUtils()

        '20090123-ScalingProblem_ONLY_FOR_ICD
        If (Not Me.m_bIsImperial) Then
            ' The conversions pass Nothing as the page and target icModelUnitsNoScale, so no page
            ' scale enters these values, unlike setProfileDimensions.
            InnerDiameter = sUtil.ConvertUnits(Nothing, Me.m_dblD - Me.m_dblP, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnitsNoScale)
            OuterDiameter = sUtil.ConvertUnits(Nothing, Me.m_dblD, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnitsNoScale)

        Else
            InnerDiameter = sUtil.ConvertUnits(Nothing, Me.m_dblD - Me.m_dblP, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnitsNoScale)
            OuterDiameter = sUtil.ConvertUnits(Nothing, Me.m_dblD, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnitsNoScale)

        End If

        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetHoleInformation( _
      ByVal bWantAnglesInDegrees As Boolean, _
      ByRef bHoleDepthIsFinite As Boolean, _
      ByRef dHoleDepth As Double, _
      ByRef dCounterboreDepth As Double, _
      ByRef dCounterboreDiameter As Double, _
      ByRef dCountersinkDiameter As Double, _
      ByRef dCountersinkAngle As Double, _
      ByRef dBottomAngle As Double _
    ) As Boolean

        ' A through hole is reported with a depth that is not finite; the converted depth is still
        ' filled in.
        bHoleDepthIsFinite = Not Me.m_bIsThrough

        Dim sUtil As New UnitUtils()

        '20090123-ScalingProblem_ONLY_FOR_ICD
        If (Not Me.m_bIsImperial) Then
            dHoleDepth = sUtil.ConvertUnits(Nothing, Me.m_dblL, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnitsNoScale)
            dCountersinkDiameter = sUtil.ConvertUnits(Nothing, Me.m_dblDInc, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnitsNoScale)
        Else
            dHoleDepth = sUtil.ConvertUnits(Nothing, Me.m_dblL, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnitsNoScale)
            dCountersinkDiameter = sUtil.ConvertUnits(Nothing, Me.m_dblDInc, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnitsNoScale)
        End If

        ' This shape has no counterbore, so both counterbore outputs are always zero.
        dCounterboreDepth = 0.0
        dCounterboreDiameter = 0.0
        ' Angles are passed on as stored, in degrees. bWantAnglesInDegrees is not read.
        dCountersinkAngle = Me.m_dblAInc


        dBottomAngle = Me.m_dblAngPunta
        Return True
    End Function

    ''' <summary>
    ''' Always reports a hole and success, whatever the shape.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean

        IsHole = True
        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetPositionInformation( _
      ByRef Length As Double, _
      ByRef OffsetDistance As Double _
    ) As Boolean
        ' Holds the inner radius (D − P)/2, not a diameter.
        Dim dTmpInnerDiam As Double
        Dim dOffsetDistance As Double
        'Return the length of the projected threads.
        If (Me.m_dblD > 0.0 And Me.m_dblDInc > 0.0 And Me.m_dblP > 0.0 And Me.m_dblAInc > 0.0) Then
            ' Offset is (DInc/2 − (D − P)/2)/tan(AInc/2), the same formula UpdateThread uses. For
            ' example, D=10, P=1.5, DInc=20 and AInc=90 give (10 − 4.25)/1 = 5.75, so the length is
            ' the thread depth − 5.75. If any of the four inputs is 0 or negative, Length and
            ' OffsetDistance are left untouched and True is still returned.
            dTmpInnerDiam = (Me.m_dblD - Me.m_dblP) / 2.0

            ' Rounded to three decimals before it is subtracted from the thread depth.
            dOffsetDistance = Math.Round((Me.m_dblDInc / 2 - dTmpInnerDiam) / (Math.Tan(Math.PI / 180 * Me.m_dblAInc / 2)), 3)

            Dim sUtil As New UnitUtils()

            '20090123-ScalingProblem_ONLY_FOR_ICD
            If (Not Me.m_bIsImperial) Then
                ' Length is thread depth minus offset; with LF = 15 and the 5.75 offset it is 9.25
                ' before conversion. A thread shallower than the offset gives a negative length.
                Length = sUtil.ConvertUnits(Nothing, Me.m_dblLF - dOffsetDistance, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnitsNoScale)
                OffsetDistance = sUtil.ConvertUnits(Nothing, dOffsetDistance, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnitsNoScale)

            Else
                Length = sUtil.ConvertUnits(Nothing, Me.m_dblLF - dOffsetDistance, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnitsNoScale)
                OffsetDistance = sUtil.ConvertUnits(Nothing, dOffsetDistance, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnitsNoScale)

            End If

        End If


        Return True
    End Function

    ''' <summary>
    ''' Initialize runs first because it loads the fields every later getter reads. The chain stops
    ''' at the first False, and then the remaining ByRef outputs keep their incoming values.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetProjectedThreadInformation( _
          ByRef Shape As Object, _
    ByRef InnerDiameter As Double, _
    ByRef OuterDiameter As Double, _
    ByRef TaperAngle As Double, _
    ByRef ThreadLength As Double, _
    ByRef OffsetDistance As Double, _
    ByRef VecX As Double, _
    ByRef VecY As Double, _
    ByRef VecZ As Double, _
    ByRef IsHole As Boolean, _
    ByRef TaperProjection As Boolean _
    ) As Boolean

        Dim bSuccess As Boolean = True

        If (bSuccess) Then
            ' Fails when the shape has no variable component, or its slot 1 is not 3.
            bSuccess = IC2DProjectedThreads_Initialize(Shape)
        End If

        If (bSuccess) Then
            bSuccess = IC2DProjectedThreads_GetDiameters( _
                InnerDiameter, OuterDiameter _
            )
        End If

        If (bSuccess) Then
            bSuccess = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        End If

        If (bSuccess) Then
            bSuccess = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        End If

        If (bSuccess) Then
            bSuccess = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        End If

        If (bSuccess) Then
            bSuccess = IC2DProjectedThreads_GetIsHole(IsHole)
        End If

        If (bSuccess) Then
            bSuccess = IC2DProjectedThreads_GetTaperProjection(TaperProjection)
        End If

        Return bSuccess
    End Function
    ''' <summary>
    ''' Taper angle in degrees, unconverted; zero for untapered holes.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetTaperFromMajorDiameter( _
	    ByRef Angle As Double _
    ) As Boolean
        Angle = Me.m_dblTaperAngle
        Return True
    End Function
    ''' <summary>
    ''' Taper projection is on exactly when the stored taper angle is nonzero; the call itself
    ''' always succeeds.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean

        ' There is no taper projection for a hole without a taper angle.
        If (Me.m_dblTaperAngle = 0.0) Then
            'Return false indicating no taper projection for this shape.
            TaperProjection = False
        Else
            'Return true indicating taper projection for this shape.
            TaperProjection = True
        End If

        Return True
    End Function

    ''' <summary>
    ''' The thread direction is fixed to the negative Z axis, whatever the shape's placement.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetThreadDirection( _
	    ByRef VecX As Double, _
	    ByRef VecY As Double, _
	    ByRef VecZ As Double _
    ) As Boolean
        VecX = 0.0
        VecY = 0.0
        VecZ = -1.0

        Return True
    End Function

    ''' <summary>
    ''' Base value 3 is always set; 64 is added only for a nonzero tip angle, giving 3 or 67.
    ''' </summary>
    Public Overrides ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        Get
            ' Return flags indicating what is valid for the hole being tapped.
            Dim dwFlags As Integer
            dwFlags = 3
            If Me.m_dblAngPunta <> 0.0 Then dwFlags = dwFlags Or 64

            Return dwFlags
        End Get
    End Property

    ''' <summary>
    ''' Succeeds only when GetHoleData finds this class's data on the shape. Only then does it
    ''' record the drawing state and keep the shape.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean

        Dim bSuccess As Boolean


        If GetHoleData(Shape) Then

            ' Reset on every call so that a drawing state from an earlier shape does not carry
            ' over.
            Me.m_bPlacingOnICD = False
            ' Late-bound calls; each failure is swallowed and leaves m_bPlacingOnICD False.
            Dim objApp As Object = Shape.application
            Dim objZApp As interop.ICApiIronCAD.IZBaseApp = Nothing
            Try
                objZApp = objApp.ZIronCADApp
                Try
                    If objZApp.EnvironmentMgr.ActiveEnvironment.EnvType = interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING Then Me.m_bPlacingOnICD = True
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try

            ' Remembered for the projected-thread calls that follow on this instance.
            Me.m_objIShapeHole = Shape

            bSuccess = True
        Else
            ' Early look up failured. Usaully meaning the shape is not
            ' of our type.
            ' 
            bSuccess = False
        End If

        Return bSuccess
    End Function


    ''' <summary>
    ''' Starts from 0 and adds 8 for a tapered hole. The transfer flags are ORed in, and when they
    ''' have bit 2 set, 4 is added as well.
    ''' </summary>
    Public Overrides ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        Get

            ' Return flags indicating Big Iron how the thread information is
            ' projected into the view.

            ' Enable tapered thread projection if the information comes from the HoleInfo Call
            ' Enable tap or pilot drill projection if the inforamtion comes from the HoleInfo Call.
            Dim lFlags As Integer
            ' For example, taper with transfer flags 3 gives 8 Or 3 Or 4 = 15; no taper with flags
            ' 1 gives 1.
            If (Me.m_dblTaperAngle <> 0.0) Then
                lFlags = 8
            End If
            If (Me.m_lDwgTransferFlags And 2) <> 0 Then
                lFlags = lFlags Or Me.m_lDwgTransferFlags Or 4
            Else
                lFlags = lFlags Or Me.m_lDwgTransferFlags
            End If


            Return lFlags
        End Get
    End Property


#End Region

#End Region

#Region "Funzioni del TypeScript Hole"
    ''' <summary>
    ''' Opens the hole dialog in edit mode for the double-clicked shape. It does nothing while
    ''' another host dialog is open.
    ''' </summary>
    Public Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)
        Dim objIPROLic As IPROMain.IPROLic
        Dim lngRetValue As Long
        Dim lngKeyIDLocked As Long
        Dim boolOK As Boolean
        Dim dlgHdlr As dlgHoles

        ' The host's native application object is looked up under two property names in turn; a
        ' failed lookup leaves objZApp as it was.
        Dim objApp As Object = objShapeHole.application
        Dim objZApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            objZApp = objApp.ZIronCADApp
        Catch oErr As Exception
        End Try
        Try
            If objZApp Is Nothing Then objZApp = objApp.ZInovateApp
        Catch oErr As Exception
        End Try

        Dim hApp As Integer = objZApp.GetProcessID
        Dim oGetICDlgs As New IPROGetICOpenDialogs.GetICOpenWindows
        ' Leaves without opening anything when the process still has a dialog open.
        If oGetICDlgs.AreAllDialogsClosed(hApp) = False Then Exit Sub

        objIPROLic = New IPROMain.IPROLic

        ' Two license paths: the add-in check through the host application, or a license file in
        ' the application folder checked silently.
        If objIPROLic.IsIronCADAddinVersion Then
            objIPROLic.SilentMode = False
            ' Only commercial and educational results count as valid; any other result leaves
            ' boolOK False.
            Select Case objIPROLic.VerifyIronCADAddInLicense(objZApp)
                Case IPROMain.IPROLic.LicenseAddinType.icCommercialLicense
                    boolOK = True
                Case IPROMain.IPROLic.LicenseAddinType.icEducationalLicense
                    boolOK = True
            End Select
        Else
            objIPROLic.SilentMode = True
            lngRetValue = objIPROLic.verifyLicense(Utils.GetAppFolder & "\" & "IronPROXT.lic", "", lngKeyIDLocked)
            ' The file check passes only when the returned value minus the locked key ID equals
            ' this fixed constant.
            If lngRetValue - lngKeyIDLocked <> 15061985 Then
                boolOK = False
            Else
                boolOK = True
            End If
        End If


        ' The dialog opens whatever the license outcome; a failed check only sets LicenseExpired.
        dlgHdlr = New dlgHoles

        dlgHdlr.IZBaseApp = objZApp

        dlgHdlr.ShapeHole = objShapeHole
        dlgHdlr.OnEdit = True

        dlgHdlr.LicenseExpired = Not boolOK

        objApp = objShapeHole.application
        Dim intHWND As Integer = objApp.hwnd
        ' The host's main window handle is wrapped as the owner. Show with an owner is modeless,
        ' so this method returns at once.
        Dim winIC As New Win32HWNDWrapper(intHWND)
        dlgHdlr.Show(winIC)

    End Sub

    ''' <summary>
    ''' Runs after the host updates a shape. It rereads the hole data under an update lock, and for
    ''' threaded holes schedules a delayed UpdateThread.
    ''' </summary>
    Public Sub PostUpdate(ByVal shape As Object)
        Try
            ' Utils.CanUpdate gates re-entry; when it says no, nothing is locked or scheduled.
            If shape Is Nothing Then Exit Sub
            If Utils.CanUpdate(shape) = False Then Exit Sub

            ' Paired with DecrementUpdateLocks in the Finally, so the lock count is restored even
            ' if GetHoleData throws.
            Utils.IncrementUpdateLocks()
            Dim boolOK As Boolean
            boolOK = False
            Try


            'IN CASO SIANO DATI VALIDI PER INSERIRE UN FILETTO SU UN FORO, 
            'DEVO INIZILMENTE ORIENTARE L'ASSE DELL'IMMAGINE FILETTO NELLA FORMA DEL FORO
            Me.m_objIShapeHole = shape
            ' The shape is stored before this check, so an unthreaded hole still leaves it in the
            ' field, where an earlier pending timer can pick it up.
            If Me.GetHoleData(shape) Then
                If Me.m_bIsThread Then
                    'SET DELLA PROIEZIONE DEL FILETTO DEL FORO SELEZIONATO
                    boolOK = True
                End If
            End If


            Finally
                Utils.DecrementUpdateLocks()
            End Try
            If (boolOK) Then

                ' Each qualifying call makes its own one-shot 100 ms timer. Elapsed runs on a
                ' thread-pool thread, and all timers share m_objIShapeHole.
                Dim timer As New Timers.Timer(100)
                AddHandler timer.Elapsed, AddressOf OnTimedEvent
                timer.Enabled = True
                ' AutoReset is set just after enabling; the 100 ms delay leaves time for this
                ' before the first tick.
                timer.AutoReset = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handler for the PostUpdate timers.
    ''' </summary>
    Private Sub OnTimedEvent( _
     ByVal source As Object, _
     ByVal e As System.Timers.ElapsedEventArgs)
        'QUESTO PER ACCUMULARE GLI EVENTI SUCCESSIVI ALL'UPDATE DI UN SOLO UPDATE SHAPE

        Dim objShapeHole As Object = System.Threading.Interlocked.Exchange(Me.m_objIShapeHole, Nothing)
        ' A later timer finds Nothing here and does no work.
        If objShapeHole Is Nothing = False Then
            ' A fresh instance does the update, working from the data stored on the shape.
            ' Taking and clearing the shape in one step means any timers still pending find nothing
            ' and exit, so several events end in one update.
            Dim objHole As New HoleCSink
            ' UpdateThread rereads everything from the shape, so the new instance needs no state
            ' copied from this one.
            objHole.UpdateThread(objShapeHole)
        End If
    End Sub

    ''' <summary>
    ''' Places the thread image from the shape's own stored data. It acts only on threaded holes
    ''' with positive depth.
    ''' </summary>
    Public Sub UpdateThread(ByVal Shape As Object)
        Dim dblLFilettoDaSet As Double
        Dim dblDistanzaInnestoDaSet As Double

        ' Reload first: this may run on a fresh instance whose fields are all zero.
        If Me.GetHoleData(Shape) Then
            If Me.m_dblL > 0 Then
                If Me.m_bIsThread Then


                    '"fi"
                    dblLFilettoDaSet = Me.m_dblD - Me.m_dblP
                    ' Minor radius: D = 10 and P = 1.5 give 4.25.
                    dblLFilettoDaSet = dblLFilettoDaSet / 2

                    '"d2"
                    dblDistanzaInnestoDaSet = (Me.m_dblDInc / 2 - dblLFilettoDaSet) / (Math.Tan(Math.PI / 180 * Me.m_dblAInc / 2))


                    ' d2 matches the projected-thread offset: with DInc=20 and AInc=90 it is
                    ' (10 − 4.25)/1 = 5.75. For a tapered hole the radius grows by depth × tan(taper),
                    ' e.g. L=20 at 2° adds about 0.70, and the start moves 0.01 past d2.
                    If Me.m_dblTaperAngle <> 0 Then
                        Dim dblAltezzaCon As Double
                        '20090903 - COMPLETAMENTO GESTIONE TAPERED HOLE
                        'calcolo la risultante(pitagora) del filetto + l'aggiunta di apertura conica
                        dblAltezzaCon = Me.m_dblL * Math.Tan(Math.PI / 180 * Me.m_dblTaperAngle)
                        ' For a tapered hole, the radius grows by the full-depth taper. The start
                        ' sits a fixed 0.01 beyond the countersink, instead of the 5% margin used
                        ' below.
                        Utils.SetThreadImageNEW(Shape, dblLFilettoDaSet + dblAltezzaCon, dblDistanzaInnestoDaSet + 0.01, Me.m_dblP)

                    Else
                        ' The start is d2 plus 5% of |L − d2|: with L = 20 and d2 = 5.75 that is
                        ' 5.75 + 0.7125 = 6.4625. A countersink angle of 0 makes tan zero, and the
                        ' double division gives an infinite or NaN distance rather than an
                        ' exception.
                        Utils.SetThreadImageNEW(Shape, dblLFilettoDaSet, dblDistanzaInnestoDaSet + Math.Abs(Me.m_dblL - dblDistanzaInnestoDaSet) * 0.05, Me.m_dblP)

                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' For through holes, it matches the stored depth to the height the host reports, then rebuilds
    ''' the profile and rewrites the data. Any exception is swallowed.
    ''' </summary>
    Public Sub Update(ByVal shape As Object)
        Try
            Dim dblThroughHoleMaxValue As Double
            Dim objUtils As UnitUtils
            If Me.GetHoleData(shape) Then
                'SE NON E' UN HOLE INTERO BISOGNA VERIFICARE CHE NON INCROCI ALTRO
                If Me.m_bIsThrough Then
                    ' Host value in model units; zero or negative values are ignored below.
                    dblThroughHoleMaxValue = Utils.GetThroughHoleHeight(shape)
                    objUtils = New UnitUtils
                    If m_bIsImperial = False Then
                        ' Converts in two steps, model units to metres and then to millimetres,
                        ' with the shape's page supplying the scale.
                        dblThroughHoleMaxValue = objUtils.ConvertUnits(shape.Page, dblThroughHoleMaxValue, UnitUtils.ICUnit.icModelUnits, UnitUtils.ICUnit.icMeters)
                        dblThroughHoleMaxValue = objUtils.ConvertUnits(shape.Page, dblThroughHoleMaxValue, UnitUtils.ICUnit.icMeters, UnitUtils.ICUnit.icMillimeters)
                    Else
                        dblThroughHoleMaxValue = objUtils.ConvertUnits(shape.Page, dblThroughHoleMaxValue, UnitUtils.ICUnit.icModelUnits, UnitUtils.ICUnit.icMeters)
                        dblThroughHoleMaxValue = objUtils.ConvertUnits(shape.Page, dblThroughHoleMaxValue, UnitUtils.ICUnit.icMeters, UnitUtils.ICUnit.icDistanceUnit2)
                    End If

                    If dblThroughHoleMaxValue > 0 Then
                        ' Rewriting only on change keeps repeated updates from rebuilding the
                        ' profile when nothing moved.
                        If dblThroughHoleMaxValue <> Me.m_dblL Then
                            Me.m_dblL = dblThroughHoleMaxValue
                            ' For a through hole the thread runs the full depth, so the thread
                            ' depth follows the new depth.
                            Me.m_dblLF = Me.m_dblL
                            ' The profile is rebuilt before SetHoleData stores the new depth.
                            Me.setProfileDimensions(shape)
                            'salvo i dati sul componente ID dell'Hole Instance
                            Me.SetHoleData(shape)

                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "Funzioni statiche PRIVATE"
    ''' <summary>
    ''' Adds a proxy shape to the first part component of objPart and sets its solid operation to
    ''' difference, so it cuts material. It then builds it from the current fields. It returns
    ''' Nothing when objPart is Nothing.
    ''' </summary>
    Public Function CreateInPart(ByVal objPart As Object) As Object
        Dim objShape As Object = Nothing
        Dim objSolid, objHoleProxy As Object

        If objPart Is Nothing = False Then
            objSolid = objPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyePartComponent).Item(1)
            objHoleProxy = objSolid.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeProxyShape).Add
            objHoleProxy.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSolidComponent).Item(1).Variable(IronCADCOMInterop.EyeSolidComponentVariables.eySolidOperationType) = IronCADCOMInterop.EyeShapeOperationTypes.eyedShapeOperationDifference

            ' UpdateShape reads this instance's fields, so they must be set before calling
            ' CreateInPart.
            Me.UpdateShape(objHoleProxy)

            objShape = objHoleProxy
        End If

        Return objShape
    End Function

    ''' <summary>
    ''' Full rebuild from the current fields: name, profile, stored data and behaviour for the shape
    ''' and each link, then either the thread image or the colour/reset step.
    ''' </summary>
    Public Sub UpdateShape(ByVal objIShape As Object)
        ' Shapes whose hole version is below 6 first get their profile created from diameter and
        ' depth.
        If Utils.getHoleVersion(objIShape) < 6 Then
            '//IN caso di versioni precedenti alla 6 e' necessario forzare la creazione delle linee di feature
            'inizializzazione profilo
            Utils.CreateHoleNewVersion(objIShape, Me.m_dblD, Me.m_dblL)
        End If

        ' Str adds a leading space to positive numbers, so the plain name for D = 10 is "CSHole
        ' 10"; the threaded branches Trim it away.
        Dim strName As String
        If (Not Me.isThread) Then

            If (Not Me.m_bTypeGAS) Then
                strName = "CSHole " & Str(Me.m_dblD)
            Else
                strName = "CSHole " & Me.m_strGAS
            End If
        Else

            If (Not Me.m_bIsImperial) Then
                If (Not Me.m_bTypeGAS) Then
                    ' Both pitch branches produce the same text, for example "CSHole M10x1.5".
                    If Me.m_dblP >= 1 Then
                        strName = "CSHole M" & Trim(Str(Me.m_dblD)) & "x" & Trim(Str(Me.m_dblP))
                    Else
                        strName = "CSHole M" & Trim(Str(Me.m_dblD)) & "x" & Trim(Str(Me.m_dblP))
                    End If
                Else
                    If Me.m_dblP >= 1 Then
                        strName = "CSHole G" & Trim(Me.m_strGAS) & "x" & Trim(Str(Me.m_dblP))
                    Else
                        strName = "CSHole G" & Trim(Me.m_strGAS) & "x" & Trim(Str(Me.m_dblP))
                    End If
                End If

            Else
                ' Imperial names have no space or symbol, for example D = 0.5 and 13 TPI give
                ' "CSHole0.5x13".
                strName = "CSHole" & Trim(Str(Me.m_dblD)) & "x" & Trim(Str(Me.m_iThreadPerInch))
            End If

        End If


        Utils.SetShapeAndLinkNames(objIShape, strName)


        ' The profile is set on the shape and then on each link, so linked copies keep the same
        ' geometry.
        Me.setProfileDimensions(objIShape)


        Dim lngLinkNum As Long
        Dim colLinks As Object
        Dim lngLinks As Long
        Dim objLink As Object

        colLinks = objIShape.Links
        lngLinks = colLinks.Count

        For lngLinkNum = 1 To lngLinks
            objLink = colLinks.Item(lngLinkNum)
            Me.setProfileDimensions(objLink)
        Next

        'salvo i dati sul componente ID dell'Hole Instance
        Me.SetHoleData(objIShape)


        ' The data is written to each link too, so GetHoleData succeeds on any of them later.
        colLinks = objIShape.Links
        lngLinks = colLinks.Count

        For lngLinkNum = 1 To lngLinks
            objLink = colLinks.Item(lngLinkNum)
            'salvo i dati sul componente ID dell'Hole Instance
            Me.SetHoleData(objLink)
        Next


        ' Ties the shape and its links to this class through CLASS_ID, the value in the Guid
        ' attribute.
        Utils.SetShapeBehavior(objIShape, CLASS_ID)

        colLinks = objIShape.Links
        lngLinks = colLinks.Count

        For lngLinkNum = 1 To lngLinks
            objLink = colLinks.Item(lngLinkNum)
            Utils.SetShapeBehavior(objLink, CLASS_ID)
        Next

        ' The page is updated before the thread image is placed, so the image sees the rebuilt
        ' geometry.
        objIShape.Page.Update()

        ' The image is reset before UpdateThread places it again, on the shape and on every link.
        If Me.m_bIsThread Then
            'reimposto la vista in oggetto premordendo in qualosasi modo l'applicazione dell'imagine
            Utils.ResetThreadImageNEW(objIShape)

            Dim intLink As Long
            Dim objColLinks As Object
            Dim objShapeLink As Object
            Dim lngLinkCount As Long

            ' colLinks is the collection fetched just before the behaviour loop, the same links as
            ' before.
            objColLinks = colLinks
            lngLinkCount = objColLinks.Count
            For intLink = 1 To lngLinkCount
                objShapeLink = objColLinks.Item(intLink)
                Utils.ResetThreadImageNEW(objShapeLink)
                objColLinks.Item(intLink) = objShapeLink
            Next

            ' UpdateThread rereads each shape's stored data, which SetHoleData wrote above.
            Me.UpdateThread(objIShape)

            lngLinkCount = colLinks.Count
            For lngLinkNum = 1 To lngLinkCount
                objLink = colLinks.Item(lngLinkNum)
                Me.UpdateThread(objLink)
            Next


        Else
            ' Colour is set only when enabled and non-empty; otherwise the unthreaded hole has any
            ' thread image cleared.
            If Me.m_bApplyColor And Me.m_strHoleColorInfo <> "" Then
                Utils.SetHoleColor(objIShape, m_strHoleColorInfo)
                Dim intLink As Long
                Dim objColLinks As Object
                Dim objShapeLink As Object
                Dim lngLinkCount As Long

                objColLinks = colLinks
                lngLinkCount = objColLinks.Count
                For intLink = 1 To lngLinkCount
                    objShapeLink = objColLinks.Item(intLink)
                    Utils.SetHoleColor(objShapeLink, m_strHoleColorInfo)
                    objColLinks.Item(intLink) = objShapeLink
                Next
            Else
                Utils.ResetThreadImageNEW(objIShape)
                Dim intLink As Long
                Dim objColLinks As Object
                Dim objShapeLink As Object
                Dim lngLinkCount As Long

                objColLinks = colLinks
                lngLinkCount = objColLinks.Count
                For intLink = 1 To lngLinkCount
                    objShapeLink = objColLinks.Item(intLink)
                    Utils.ResetThreadImageNEW(objShapeLink)
                    objColLinks.Item(intLink) = objShapeLink
                Next

            End If
        End If


    End Sub

    ''' <summary>
    ''' Loads the fields from the shape and reports whether it held this class's data.
    ''' </summary>
    Public Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean
        Dim boolOK As Boolean

        If Me.GetHoleData(objShape) Then
            boolOK = True
        End If

        GetHoleInformationsByShape = boolOK
    End Function

    ''' <summary>
    ''' Reads the hole's primitive parameters by name and overrides the fields, then rebuilds the
    ''' shape. It returns True only after UpdateShape runs; otherwise it returns the default False.
    ''' </summary>
    Public Function SetHoleByParameters(ByVal objShape As Object) As Boolean
        'VERIFICO QUALI TYPE DI FORO CI SONO NELLO SHAPE
        Dim dblDiam As Double
        Dim dblLunghezzaReale As Double
        Dim dblPunta As Double
        Dim dblTaper As Double
        Dim dblFiletto As Double
        Dim dblPitch As Double
        Dim dblDiamZucca As Double
        Dim dblAngleZucca As Double

        ' Both this check and GetHoleData must pass; GetHoleData loads the stored values, which
        ' the parameters then override.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyePrimitiveComponent).Count > 0 Then
            If Me.GetHoleData(objShape) Then

                Dim varParam As Object
                varParam = objShape

                'RECUPERO IL PARAMETRO "DiaM" RIFERITO ALLO SHAPE DELL'HOLE
                Me.GetParamInShape(varParam, "DiaM", dblDiam)

                'SOLO IN CASO VALIDO IMPOSTO LA PROPRIETA'
                If dblDiam > 0 Then
                    ' Only positive values replace fields here; a missing parameter leaves its
                    ' variable at 0, so the stored value stays.
                    Me.m_dblD = dblDiam
                    ' The code follows the diameter, for example 10 gives "10", and it feeds the
                    ' callout text.
                    m_strCodice = Me.m_dblD.ToString.Replace(",", ".")
                End If

                varParam = objShape
                'RECUPERO IL PARAMETRO "L" RIFERITO ALLO SHAPE DELL'HOLE
                Me.GetParamInShape(varParam, "L", dblLunghezzaReale)

                If dblLunghezzaReale > 0 Then
                    Me.m_dblL = dblLunghezzaReale
                End If


                '"a"
                varParam = objShape
                ' Unlike the other parameters, "a" and "g" are copied even when zero or missing,
                ' which clears the tip and taper angles.
                Me.GetParamInShape(varParam, "a", dblPunta)
                Me.m_dblAngPunta = dblPunta

                '"g"
                varParam = objShape
                Me.GetParamInShape(varParam, "g", dblTaper)
                Me.m_dblTaperAngle = dblTaper

                '"d1"
                varParam = objShape
                Me.GetParamInShape(varParam, "d1", dblDiamZucca)
                If dblDiamZucca > 0 Then
                    Me.m_dblDInc = dblDiamZucca
                End If

                varParam = objShape
                Me.GetParamInShape(varParam, "td", dblFiletto)
                If dblFiletto > 0 Then
                    Me.m_dblLF = dblFiletto
                End If

                '"p"
                varParam = objShape
                Me.GetParamInShape(varParam, "p", dblPitch)
                If dblPitch > 0 Then
                    Me.m_dblP = dblPitch
                End If

                '"b"
                varParam = objShape
                Me.GetParamInShape(varParam, "b", dblAngleZucca)
                If dblAngleZucca > 0 Then
                    Me.m_dblAInc = dblAngleZucca
                End If


                'AGGIORNO LO STATO DELL'HOLE (FINITO-PASSANTE) E RELATIVAMENTE AI VARI PARAMETRI
                Me.UpdateShape(objShape)
                ' Set only after the rebuild has finished.
                SetHoleByParameters = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Looks up a primitive parameter by name, ignoring case, and returns the first match's index,
    ''' or -1 when there is none. When nothing matches, both ByRef outputs keep their incoming
    ''' values.
    ''' </summary>
    Private Function GetParamInShape( _
                                        ByVal objShape As Object, _
                                        ByVal strParName As String, _
                                        Optional ByRef dValue As Double = 0, _
                                        Optional ByRef dExpression As String = "" _
                                    ) As Long
        Dim objPrimitiveComp As Object
        Dim lngNumArg As Long
        Dim udtNumArg As Integer

        'RESET VARIABILE
        GetParamInShape = -1

        'INIZIALIZZO LA COMPONENTE DEL SOLID FEATURE
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyePrimitiveComponent).Count > 0 Then
            objPrimitiveComp = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyePrimitiveComponent).Item(1)

            'CICLO PER VERIFICARE I PARAMETRI DELLA DEFINIZIONE DEL FORO
            For udtNumArg = 1 To objPrimitiveComp.NumberOfParameters
                ' Parameters are addressed through the index GetParameterAt returns, not by loop
                ' position.
                lngNumArg = objPrimitiveComp.GetParameterAt(udtNumArg)
                If objPrimitiveComp.ParameterName(lngNumArg).ToString.ToLower = strParName.ToLower Then
                    'SE IL PARAMETRO E' STATO TROVATO IMPOSTO LA VARIABILE  E SI ESCE
                    dExpression = objPrimitiveComp.ParameterExpression(lngNumArg)
                    dValue = objPrimitiveComp.ParameterValue(lngNumArg)
                    GetParamInShape = lngNumArg
                    Exit For
                End If
            Next
        End If


    End Function

    ''' <summary>
    ''' Finds the first spin component's profile segment and writes seven points, indices 0 to 6, as
    ''' (radius, axial) pairs. Depth goes along negative axial values, and radii come from the
    ''' fields converted with page scale.
    ''' </summary>
    Private Sub setProfileDimensions(ByVal objShape As Object)

        Dim objPrimitive As Object
        Dim objSolid As Object
        Dim objScalarInterface As Object = Nothing

        ' Only the first spin component is used.
        objPrimitive = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSpinComponent).Item(1)
        objSolid = objPrimitive.Profile

        Dim lngI As Integer
        Dim dblOffset As Double, dblSpess As Double
        Dim dblDMolla As Double, dblLMolla As Double, dblLFiletto As Double, dblDContr As Double
        Dim dblDInc As Double
        Dim dblLLAvor As Double

        ' Stops at the first segment whose construction is none of label, default label or note,
        ' or which has more than six curves. If none stops the loop, the last segment visited is
        ' used.
        For lngI = 1 To objSolid.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentTypeSegment).Count

            objScalarInterface = objSolid.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentTypeSegment).Item(lngI)
            If objScalarInterface.Construction <> IronCADCOMInterop.EyeScalarBTypes.eyedScalarBLabel And _
                objScalarInterface.Construction <> IronCADCOMInterop.EyeScalarBTypes.eyedScalarBDefaultLabel And _
                objScalarInterface.Construction <> IronCADCOMInterop.EyeScalarBTypes.eyedScalarBNote Or _
                objScalarInterface.NumberOfCurves > 6 Then
                Exit For
            End If
        Next


        ' Converted with the page's scale. Here dblDInc holds HToll and dblDContr holds the
        ' countersink diameter.
        Dim objUtil As New ICAOCommon.UnitUtils
        If Me.m_bIsImperial = False Then
            dblSpess = objUtil.ConvertUnits(objShape.page, Me.m_dblD, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnits)
            dblOffset = objUtil.ConvertUnits(objShape.page, Me.m_dblL, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnits)
            dblLFiletto = objUtil.ConvertUnits(objShape.page, Me.m_dblLF, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnits)
            dblLLAvor = objUtil.ConvertUnits(objShape.page, Me.m_dblP, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnits)
            dblDInc = objUtil.ConvertUnits(objShape.page, Me.m_dblHToll, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnits)
            dblDContr = objUtil.ConvertUnits(objShape.page, Me.m_dblDInc, UnitUtils.ICUnit.icMillimeters, UnitUtils.ICUnit.icModelUnits)

        Else
            dblSpess = objUtil.ConvertUnits(objShape.page, Me.m_dblD, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnits)
            dblOffset = objUtil.ConvertUnits(objShape.page, Me.m_dblL, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnits)
            dblLFiletto = objUtil.ConvertUnits(objShape.page, Me.m_dblLF, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnits)
            dblLLAvor = objUtil.ConvertUnits(objShape.page, Me.m_dblP, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnits)
            dblDInc = objUtil.ConvertUnits(objShape.page, Me.m_dblHToll, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnits)
            dblDContr = objUtil.ConvertUnits(objShape.page, Me.m_dblDInc, UnitUtils.ICUnit.icDistanceUnit2, UnitUtils.ICUnit.icModelUnits)

        End If
        ' The bore radius for plain holes is (D + HToll)/2, and for threaded holes the minor
        ' radius (D − P)/2.
        If Me.m_bIsThread = False Then
            dblDMolla = (dblSpess + dblDInc) / 2
        Else
            dblDMolla = (dblSpess - dblLLAvor) / 2
        End If

        If Me.m_dblAInc > 0 Then
            ' Countersink height from rim radius to bore radius: DContr = 20, radius 4.25 and
            ' angle 90 give 5.75. It stays 0 when the angle is not positive.
            dblLMolla = (dblDContr / 2 - dblDMolla) / (Math.Tan(Math.PI / 180 * Me.m_dblAInc / 2))
        End If
        ' A through hole's thread runs its full depth, which selects the straight-bore branch
        ' below.
        If Me.m_bIsThrough Then
            dblLFiletto = dblOffset
        End If

        Dim dblTaperOff As Double

        '20090903 - COMPLETAMENTO GESTIONE TAPERED HOLE
        If Me.m_dblTaperAngle <> 0 Then
            ' Radius growth over the full depth, for example 20 × tan 2° ≈ 0.70.
            dblTaperOff = dblOffset * Math.Tan(Math.PI / 180 * Me.m_dblTaperAngle)
        End If
        '
        objScalarInterface.Variable(1, 0).Value = 0
        objScalarInterface.Variable(2, 0).Value = 0

        ' Point 0 is the axis at the top. Points 1 and 2 are both the countersink rim, and point 3
        ' is where the cone meets the bore, widened by any taper.
        objScalarInterface.Variable(1, 1).Value = dblDContr / 2
        objScalarInterface.Variable(2, 1).Value = 0

        objScalarInterface.Variable(1, 2).Value = objScalarInterface.Variable(1, 1).Value
        objScalarInterface.Variable(2, 2).Value = objScalarInterface.Variable(2, 1).Value

        objScalarInterface.Variable(1, 3).Value = dblDMolla + dblTaperOff
        objScalarInterface.Variable(2, 3).Value = -dblLMolla

        If Me.isThread = False Then

            ' For an unthreaded hole, point 4 repeats point 3 and point 5 is the bore at full
            ' depth.
            objScalarInterface.Variable(1, 4).Value = objScalarInterface.Variable(1, 3).Value
            objScalarInterface.Variable(2, 4).Value = objScalarInterface.Variable(2, 3).Value


            objScalarInterface.Variable(1, 5).Value = dblDMolla
            objScalarInterface.Variable(2, 5).Value = -dblOffset

            Dim dblLP As Double = 0
            If Me.m_dblAngPunta > 0 Then

                ' Tip length is radius / tan(half angle); radius 4.25 at 118° gives about 2.55.
                dblLP = dblDMolla / (Math.Tan(Math.PI / 180 * Me.m_dblAngPunta / 2))

            End If


            ' Point 6 is on the axis at depth plus tip; with no tip angle it sits at the full
            ' depth.
            objScalarInterface.Variable(1, 6).Value = 0
            objScalarInterface.Variable(2, 6).Value = -(dblOffset + dblLP)

        Else
            'VERIFICO SE E' UN FORO PASSANTE ALLORA DISEGNO SOLO UN SEGMENTO CONICO CON PUNTA
            If dblOffset <> dblLFiletto Then
                ' The threaded part ends at the thread depth. The radius there is taken 0.9995
                ' times smaller, and the taper is recomputed over the unthreaded length only.
                If Me.m_dblTaperAngle <> 0 Then
                    dblTaperOff = (dblOffset - dblLFiletto) * Math.Tan(Math.PI / 180 * Me.m_dblTaperAngle)

                    objScalarInterface.Variable(1, 4).Value = (dblDMolla + dblTaperOff) * 0.9995
                    objScalarInterface.Variable(2, 4).Value = -dblLFiletto
                Else
                    objScalarInterface.Variable(1, 4).Value = (dblDMolla) * 0.9995
                    objScalarInterface.Variable(2, 4).Value = -dblLFiletto

                End If

                ' Point 5 is the bore at full depth, below the threaded part.
                objScalarInterface.Variable(1, 5).Value = dblDMolla
                objScalarInterface.Variable(2, 5).Value = -dblOffset
            Else    'VERIFICO SE E' UN FORO PASSANTE ALLORA DISEGNO SOLO UN SEGMENTO CONICO SENZA PUNTA ms con spessore per evitare rientranze al filetto
                ' When thread depth equals depth, points 4 and 5 coincide at the bottom of the
                ' bore.
                objScalarInterface.Variable(1, 4).Value = dblDMolla
                objScalarInterface.Variable(2, 4).Value = -dblLFiletto

                objScalarInterface.Variable(1, 5).Value = dblDMolla
                objScalarInterface.Variable(2, 5).Value = -dblLFiletto
            End If

            Dim dblLP As Double = 0
            If Me.m_dblAngPunta > 0 Then

                dblLP = dblDMolla / (Math.Tan(Math.PI / 180 * Me.m_dblAngPunta / 2))

            End If


            objScalarInterface.Variable(1, 6).Value = 0
            objScalarInterface.Variable(2, 6).Value = -(dblOffset + dblLP)
        End If
    End Sub

    ''' <summary>
    ''' Writes every field into the shape's first variable component, creating the component when
    ''' there is none. The slot layout must match GetHoleData.
    ''' </summary>
    Private Sub SetHoleData(ByVal objShape As Object)
        Dim objHoleInstance As Object

        'VERIFICO QUALI TYPE DI FORO CI SONO NELLO SHAPE
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count = 0 Then
            ' A new component is added only when the shape has none; otherwise the first one is
            ' reused.
            objHoleInstance = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Add
        Else
            objHoleInstance = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
        End If

        ' Keeps a known ID; otherwise the one already on the shape, otherwise a new one, so
        ' rewriting a shape keeps its ID.
        If Me.m_lngCompID = 0 Then
            Me.m_lngCompID = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 2).Value
            If Me.m_lngCompID = 0 Then Me.m_lngCompID = Utils.GenerateUniqueID()
        End If

        ' String slot 0 and double slot 0 carry fixed values written on every save.
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 0).Value = "IronPRO"
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 0).Value = 2009

        '20090331 - id del prodotto
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 1).Value = "HoleCounterSink"
        ' String slot 2 is always stored empty.
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 2).Value = ""

        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 0).Value = 2009
        ' The value 3 in slot 1 is the marker GetHoleData checks before it reads anything.
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 1).Value = 3
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 2).Value = CDbl(Me.m_lngCompID)
        ' CInt(True) is -1, so booleans are stored as -1 or 0.
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 3).Value = CInt(Me.m_bTypeGAS)
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 4).Value = Me.m_iTypeThread
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 5).Value = Me.m_iTypeToll
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 19).Value = Me.m_dblTaperAngle
        If Me.m_bIsThread Then

            ' Slot 6 holds 3 for threaded with callout, 1 for threaded without, and 0 for plain.
            ' GetHoleData maps above zero to threaded and exactly 3 to callout.
            If Me.m_bCallout Then
                objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 6).Value = 3
            Else
                'NON STO DISEGNANDO IL CALLOUT
                objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 6).Value = 1
            End If
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 6).Value = Me.m_strCallout
            ' For threaded holes slot 11 is thread depth, slot 12 pitch and slot 9 depth. Plain
            ' holes put depth in 11 and HToll in 12.
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 11).Value = Me.m_dblLF
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 12).Value = Me.m_dblP
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 9).Value = Me.m_dblL
        Else
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 6).Value = 0
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 6).Value = ""
            '20081113 - inserito per chiudere il FORO con il valore della profondita' dato informato da utente
            'PER PROBLEMA INVERSIONE DI PIANO IN3D
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 11).Value = Me.m_dblL


            ' GetHoleData reads this slot back as both pitch and HToll for plain holes.
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 12).Value = Me.m_dblHToll
        End If
        If Me.m_bIsThrough Then
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 7).Value = 1
            ' Str gives a leading space, for example " 2"; Val on reading ignores it.
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 7).Value = Str(Me.m_MaxHitNumberInRayTest)
        Else
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 7).Value = 0
            objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 7).Value = ""
        End If


        ' These slots are written the same way for every kind of hole.
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 8).Value = Me.m_dblAngPunta
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 10).Value = Me.m_dblD
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 13).Value = Me.m_strNorma
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 14).Value = Me.m_strCodice
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 15).Value = Me.m_strDataFile
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 16).Value = Me.m_dblDInc
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 18).Value = Me.m_dblAInc
        'CALLOUTINDIVIDUALE
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 25).Value = CInt(Me.m_bCallP)
        ' The individual callout flags follow the -1/0 encoding of the other booleans.
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 26).Value = CInt(Me.m_bCallTd)
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 27).Value = CInt(Me.m_bCallH)
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 28).Value = CInt(Me.m_bCallD1)
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 29).Value = CInt(Me.m_bCallC)

        '20090106 - gestione impaginazione imperial
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 50).Value = CInt(Me.m_bIsImperial)
        ' Imperial mode and threads per inch go in slots 50 and 51; slot 52 carries the colour
        ' flag and string.
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 51).Value = Me.m_iThreadPerInch
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 52).Value = CInt(Me.m_bApplyColor)
        objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 52).Value = Me.m_strHoleColorInfo

    End Sub

    'Return TRUE se l'oggetto corrente ha i DATI Componente di un HOLE e li ha recuperati
    Private Function GetHoleData(ByVal objShape As Object) As Boolean
        ' Fills the fields only when the first variable component has 3 in double slot 1.
        ' Otherwise it changes nothing and returns False.
        Dim objHoleInstance As Object
        Dim boolValue As Boolean

        'VERIFICO QUALI TYPE DI FORO CI SONO NELLO SHAPE
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            ' Only the first variable component is examined.
            objHoleInstance = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)

            If objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 1).Value = 3 Then
                ' The stored double is converted to Long on assignment.
                Me.m_lngCompID = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 2).Value
                '
                Me.m_bTypeGAS = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 3).Value

                Me.m_iTypeThread = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 4).Value
                '
                Me.m_iTypeToll = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 5).Value

                Me.m_dblTaperAngle = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 19).Value

                ' The meaning of slots 11 and 12 depends on this value, as in SetHoleData.
                If objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 6).Value > 0 Then
                    Me.m_bIsThread = True

                    ' The transfer flags are updated only in the threaded branch; a plain hole
                    ' leaves the previous value in place.
                    Me.m_lDwgTransferFlags = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 6).Value

                    If (objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 6).Value = 3) Then
                        Me.m_bCallout = True
                        Me.m_strCallout = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 6).Value
                    Else
                        Me.m_bCallout = False
                        Me.m_strCallout = ""
                    End If

                    Me.m_dblLF = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 11).Value
                    Me.m_dblP = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 12).Value
                    Me.m_dblL = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 9).Value
                Else
                    Me.m_bIsThread = False
                    Me.m_bCallout = False
                    Me.m_strCallout = ""
                    Me.m_dblL = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 11).Value
                    Me.m_dblP = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 12).Value
                    ' For plain holes, pitch and HToll hold the same value from slot 12.
                    Me.m_dblHToll = Me.m_dblP
                End If
                ' A nonzero stored double reads back as True.
                Me.m_bIsThrough = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 7).Value

                '20081111 - aggiunto per abilitare/disabilitare il raggio per il test raggio
                Me.m_MaxHitNumberInRayTest = Val(objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 7).Value)

                'NUOVO INSERIMENTO
                Me.m_dblAngPunta = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 8).Value

                'PER PROBLEMA INVERSIONE DI PIANO IN3D
                Me.m_dblD = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 10).Value
                ' String slots 13 to 15 are read for both kinds of hole.
                Me.m_strNorma = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 13).Value

                Me.m_strCodice = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 14).Value
                Me.m_strDataFile = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 15).Value
                Me.m_dblDInc = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 16).Value
                Me.m_dblAInc = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 18).Value
                'CALLOUTINDIVIDUALE
                Me.m_bCallP = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 25).Value
                Me.m_bCallTd = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 26).Value
                Me.m_bCallH = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 27).Value
                Me.m_bCallD1 = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 28).Value
                Me.m_bCallC = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 29).Value

                '20090102 - gestione imperial
                Me.m_bIsImperial = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 50).Value
                Me.m_iThreadPerInch = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 51).Value

                '20090828 - funzionalita' set color
                Me.m_strHoleColorInfo = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeStringVariable, 52).Value
                ' Any nonzero stored value enables the colour.
                Me.m_bApplyColor = objHoleInstance.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeDoubleVariable, 52).Value


                boolValue = True
            End If
        End If

        ' False when there is no variable component or the marker is not 3.
        GetHoleData = boolValue

    End Function

#End Region


End Class
