' Models a counterbored hole that can also be threaded, tapered, through or drilled to a tip. Its
' parameters live in the class fields and are kept in the first variable component of a host
' shape. GetHoleData loads the fields from a shape and SetHoleData writes them back, so most entry
' points first reload the data from the shape they are given. UpdateShape drives a rebuild: it
' names the shape, writes the seven-vertex profile in setProfileDimensions, saves the data, sets
' the behavior, then draws or clears the thread image, and it repeats each step for every linked
' shape. The IC2DProjectedThreads overrides report diameters, depths, offsets and flags to the
' drawing module in inches. PostUpdate, Update and DblClick respond to host events, and PostUpdate
' schedules a delayed thread-image refresh on a timer.
Imports ICAOCommon

<Runtime.InteropServices.Guid("88D03356-D7EE-11D4-85A2-00E08110F9CF"), _
Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), _
Runtime.InteropServices.ProgId("Holes.HoleCBore")> _
Public Class HoleCBore
    Inherits ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Lengths are in mm, or in the imperial distance unit when m_bIsImperial is set. They are
    ''' converted to page units for the profile and to inches for the drawing module.
    ''' </summary>
    Private m_dblD As Double 'Diametro
    Private m_dblL As Double 'Profondità del foro
    Private m_dblLF As Double 'Lunghezza filettatura
    Private m_dblP As Double 'Passo
    Private m_dblAngPunta As Double  'Angolo punta
    ''' <summary>
    ''' For non-threaded holes this value shares a stored slot (int 12) with the pitch, so
    ''' GetHoleData sets it equal to m_dblP. setProfileDimensions adds it to the diameter to get the
    ''' plain hole radius.
    ''' </summary>
    Private m_dblHToll As Double 'Altezza smusso
    Private m_dblDInc As Double 'Diametro incavo
    Private m_dblLInc As Double 'Profondità incavo
    Private m_dblTaperAngle As Double
    Private m_bIsThread As Boolean
    Private m_bIsThrough As Boolean
    Private m_bTypeGAS As Boolean
    Private m_strGAS As String
    Private m_bCallout As Boolean
    Private m_bCallP As Boolean
    Private m_bCallTd As Boolean
    Private m_bCallH As Boolean
    Private m_bCallD1 As Boolean
    Private m_bCallC As Boolean
    Private m_iTypeThread As Integer
    Private m_iTypeToll As Integer
    Private m_strNorma As String
    Private m_strCodice As String
    Private m_strDataFile As String
    Private m_strCallout As String
    ''' <summary>
    ''' Loaded from int slot 6 of the shape's variable component. SetHoleData writes that slot as 3
    ''' (thread with callout), 1 (thread without) or 0, and GetHoleData reloads it only for threaded
    ''' holes.
    ''' </summary>
    Private m_lDwgTransferFlags As Long

    Private m_lngCompID As Long
    ''' <summary>
    ''' Holds the shape last passed to Initialize or PostUpdate. OnTimedEvent takes it with
    ''' Interlocked.Exchange and leaves Nothing behind, so each stored shape is consumed by one
    ''' timer callback.
    ''' </summary>
    Private m_objIShapeHole As Object

    ''' <summary>
    ''' Saved only for through holes, as text in string slot 7, and read back with Val, so an empty
    ''' slot yields 0.
    ''' </summary>
    Private m_MaxHitNumberInRayTest As Integer

    ''' <summary>
    ''' Same GUID as the Guid attribute, in braces. UpdateShape passes it to SetShapeBehavior for
    ''' the shape and for each linked shape.
    ''' </summary>
    Private Const CLASS_ID As String = "{88D03356-D7EE-11D4-85A2-00E08110F9CF}"
    ''' <summary>
    ''' Set True only when Initialize finds that the host's active environment is the drawing
    ''' environment. It changes how IC2DProjectedThreads_Callout treats a stored callout that lacks
    ''' an x.
    ''' </summary>
    Private m_bPlacingOnICD As Boolean

    ''' <summary>
    ''' Chooses the source unit in every conversion: millimetres when False, the imperial distance
    ''' unit when True. Stored in int slot 50.
    ''' </summary>
    Private m_bIsImperial As Boolean
    ''' <summary>
    ''' Used only to build the name of imperial threaded holes and stored in int slot 51. It takes
    ''' no part in the profile geometry.
    ''' </summary>
    Private m_iThreadPerInch As Integer

    ''' <summary>
    ''' Applied by UpdateShape only to non-threaded holes, and only when m_bApplyColor is set and
    ''' this text is not empty. Stored in string slot 52.
    ''' </summary>
    Private m_strHoleColorInfo As String
    Private m_bApplyColor As Boolean

    Public Property ApplyHoleColor() As Boolean
        Get
            Return m_bApplyColor
        End Get
        Set(ByVal value As Boolean)
            m_bApplyColor = value
        End Set
    End Property

    Public Property HoleColor() As String
        Get
            Return m_strHoleColorInfo
        End Get
        Set(ByVal value As String)
            m_strHoleColorInfo = value
        End Set
    End Property

    Public Property ThreadPerInch() As Integer
        Get
            Return m_iThreadPerInch
        End Get
        Set(ByVal value As Integer)
            m_iThreadPerInch = value
        End Set
    End Property

    Public Property IsImperial() As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(ByVal value As Boolean)
            m_bIsImperial = value
        End Set
    End Property

    Public Property CalloutP() As Boolean
        Get
            Return m_bCallP
        End Get
        Set(ByVal value As Boolean)
            m_bCallP = value
        End Set
    End Property

    Public Property CalloutTD() As Boolean
        Get
            Return m_bCallTd
        End Get
        Set(ByVal value As Boolean)
            m_bCallTd = value
        End Set
    End Property

    Public Property CalloutH() As Boolean
        Get
            Return m_bCallH
        End Get
        Set(ByVal value As Boolean)
            m_bCallH = value
        End Set
    End Property

    Public Property CalloutD1() As Boolean
        Get
            Return m_bCallD1
        End Get
        Set(ByVal value As Boolean)
            m_bCallD1 = value
        End Set
    End Property

    Public Property CalloutC() As Boolean
        Get
            Return m_bCallC
        End Get
        Set(ByVal value As Boolean)
            m_bCallC = value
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

    ''' <summary>
    ''' Used in the shape name in place of the diameter when isTypeGAS is set.
    ''' </summary>
    Public Property GASValue() As String
        Get
            Return m_strGAS
        End Get
        Set(ByVal Value As String)
            m_strGAS = Value
        End Set
    End Property

    ''' <summary>
    ''' A zero ID makes SetHoleData take the ID already stored in the shape, or generate a new one.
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

    ''' <summary>
    ''' For through holes, setProfileDimensions and Update overwrite this with Depth.
    ''' </summary>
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
    ''' Returned as loaded from the shape, and also combined into
    ''' IC2DProjectedThreads_ProjectionFlags.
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
    ''' Returns the raw stored text. IC2DProjectedThreads_Callout may rebuild or clear the same
    ''' field when it is read.
    ''' </summary>
    Public Property Callout() As String
        Get
            Return m_strCallout
        End Get
        Set(ByVal Value As String)
            m_strCallout = Value
        End Set
    End Property

    ' metodi IC2DProjectedThreads (interfaccia utilizzata dal componente per creare l'horizon)
    Public Overrides ReadOnly Property IC2DProjectedThreads_Callout() As String
        Get
            ' Reading this property changes m_strCallout. The text is cleared unless the hole is
            ' threaded with the callout flag set, and a later SetHoleData stores whatever text is
            ' left.
            If (m_bIsThread And m_bCallout) Then
                Dim strPrefix As String = "M"
                If (m_bTypeGAS) Then
                    strPrefix = "G"
                End If
                ' Imperial holes get no prefix even when the GAS flag is set, because this
                ' assignment comes after the GAS check.
                If (m_bIsImperial) Then strPrefix = ""
                If m_strCallout = "" Then
                    ' Example: code 10 with pitch 1.5 gives "M10 x 1.5". Replacing commas keeps a
                    ' decimal point on locales whose ToString writes a comma.
                    m_strCallout = strPrefix & m_strCodice & " x " & m_dblP.ToString.Replace(",", ".")
                Else
                    ' A stored callout without a lowercase x is rebuilt as prefix, code and " x ",
                    ' with no pitch, but only while placing in the drawing environment. Otherwise
                    ' the stored text is returned unchanged.
                    If (Not m_strCallout.Contains("x")) Then
                        If (m_bPlacingOnICD) Then
                            m_strCallout = strPrefix & m_strCodice & " x "
                        End If
                    End If
                End If
            Else
                m_strCallout = ""
            End If
            Return m_strCallout
        End Get
    End Property

    Public Overrides Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean
        ' The drawing module receives inches, so both diameters are converted from the stored
        ' unit, and the inner diameter is taken as diameter minus pitch. Example: diameter 10 mm
        ' with pitch 1.5 mm gives 8.5 mm inner (about 0.335 in) and 0.394 in outer.
        Dim UU As New UnitUtils
        '--INNER DIAMETER
        If Not m_bIsImperial Then
            InnerDiameter = UU.ConvertUnits(Nothing, m_dblD - m_dblP, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_inch)
            '--OUTER DIAMETER
            OuterDiameter = UU.ConvertUnits(Nothing, m_dblD, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_inch)
        Else
            InnerDiameter = UU.ConvertUnits(Nothing, m_dblD - m_dblP, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_inch)
            '--OUTER DIAMETER
            OuterDiameter = UU.ConvertUnits(Nothing, m_dblD, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_inch)
        End If
        ' Always reports success and checks no input, so a zero pitch makes the two diameters
        ' equal.
        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean
        '--CLEAR OUT STORAGE VARIABLES
        bHoleDepthIsFinite = Not (m_bIsThrough)
        ' The finite-depth flag is the inverse of the through flag. Hole depth, counterbore depth
        ' and counterbore diameter are sent in inches, converted from the stored unit.
        Dim UU As New UnitUtils
        '--HOLE DEPTH
        If Not m_bIsImperial Then
            dHoleDepth = UU.ConvertUnits(Nothing, m_dblL, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_inch)

            '--COUNTERBORE INFORMATION
            dCounterboreDepth = UU.ConvertUnits(Nothing, m_dblLInc, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_inch)
            dCounterboreDiameter = UU.ConvertUnits(Nothing, m_dblDInc, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_inch)
        Else
            dHoleDepth = UU.ConvertUnits(Nothing, m_dblL, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_inch)

            '--COUNTERBORE INFORMATION
            dCounterboreDepth = UU.ConvertUnits(Nothing, m_dblLInc, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_inch)
            dCounterboreDiameter = UU.ConvertUnits(Nothing, m_dblDInc, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_inch)
        End If
        '--COUNTERSINK INFORMATION
        dCountersinkDiameter = 0.0#
        ' No countersink is modelled, so its diameter and angle are always reported as zero.
        dCountersinkAngle = 0.0#

        '--BOTTOM ANGLE
        dBottomAngle = m_dblAngPunta 'THIS ASSUMES BOTTOM ANGLE IS IN DEGREES
        ' bWantAnglesInDegrees is not consulted, and the stored bottom angle is returned
        ' unchanged.
        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean
        '--IF YOUR COMPONENT REPRESENTS A HOLE, SET THIS TO TRUE
        IsHole = True 'WE ARE REPRESENTING A HOLE, SO SET THIS TO TRUE
        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean
        Dim UU As New UnitUtils
        '--CALCULATE PARAMETERS
        If (Not m_bIsImperial) Then
            ' The thread starts at the counterbore floor. The offset is therefore the counterbore
            ' depth, and the threaded length is the thread depth minus that offset. Example:
            ' thread depth 20 mm and counterbore depth 5 mm give a length of 15 mm (0.591 in) at a
            ' 5 mm (0.197 in) offset.
            Length = UU.ConvertUnits(Nothing, m_dblLF - m_dblLInc, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_inch)
            OffsetDistance = UU.ConvertUnits(Nothing, m_dblLInc, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_inch)
        Else
            Length = UU.ConvertUnits(Nothing, m_dblLF - m_dblLInc, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_inch)
            OffsetDistance = UU.ConvertUnits(Nothing, m_dblLInc, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_inch)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills every out-parameter for the drawing module by calling the getters in a fixed order,
    ''' and each step runs only while all earlier steps returned True. Initialize runs on every call
    ''' and reloads the fields from Shape first, so the reported values come from the shape. If the
    ''' shape has no hole record, Initialize returns False and none of the later out-parameters is
    ''' filled.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean
        '--ASSUME SUCCESS
        Dim bReturnValue As Boolean = True

        '--INITIALIZE OUR DATA USING OUR SHAPE, ONLY IF THIS IS THE FIRST CALL, OR IF WE ARE USING DIFFERENT DWG TRANSFER FLAGS
        If bReturnValue Then bReturnValue = IC2DProjectedThreads_Initialize(Shape)

        '-- GET DIAMETERS
        If (bReturnValue) Then bReturnValue = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)


        '--GET TAPER INFORMATION
        If (bReturnValue) Then bReturnValue = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)

        '--GET POSITION INFORMATION
        If (bReturnValue) Then bReturnValue = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)

        '--GET DIRECTION
        If (bReturnValue) Then bReturnValue = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)

        '--GET THIS IS A HOLE BOOL
        If (bReturnValue) Then bReturnValue = IC2DProjectedThreads_GetIsHole(IsHole)

        '--GET TAPER PROJECTION
        If (bReturnValue) Then bReturnValue = IC2DProjectedThreads_GetTaperProjection(TaperProjection)

        '--RETURN SUCCESS
        Return bReturnValue
    End Function

    ''' <summary>
    ''' The taper angle is passed through as stored, without conversion.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean
        '--TAPER INFORMATION
        Angle = m_dblTaperAngle 'THIS RETURNS HOLE ANGLE IN DEGREES FROM VERTICAL
        '--RETURN SUCCES
        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean
        ' A taper projection is reported only for holes with a nonzero taper angle.
        If (m_dblTaperAngle = 0) Then
            TaperProjection = False
        Else
            TaperProjection = True
        End If
        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean
        '--STANDARD TAP PROJECTION ALWAYS HAPPENS IN DOWN DIRECTION
        VecX = 0.0#
        VecY = 0.0#
        VecZ = -1.0#
        Return True
    End Function

    Public Overrides ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        Get
            ' Starts from 3, and a nonzero bottom angle adds 0x40. A hole with a drilled tip
            ' therefore reports 0x43 (67), and a flat-bottomed hole reports 3.
            Dim iReturnValue As Integer = &H3
            'Don't Tell host if we use Countersink or Counterbore
            If (m_dblAngPunta <> 0) Then iReturnValue = iReturnValue Or &H40
            Return iReturnValue
        End Get
    End Property

    ''' <summary>
    ''' Returns True only after GetHoleData accepts the shape. Otherwise it falls through and
    ''' returns the default False, leaving the environment flag and the stored shape unchanged.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean
        If GetHoleData(Shape) Then
            m_bPlacingOnICD = False
            ' The host application is reached late-bound through Shape.application. Any failure on
            ' the way to the active environment is swallowed and leaves m_bPlacingOnICD False, as
            ' reset just above.
            Dim objIRONCAD As Object = Shape.application
            Dim IZIronCadApp As interop.ICApiIronCAD.IZBaseApp = Nothing
            Try
                IZIronCadApp = objIRONCAD.ZIronCADApp
                Try
                    If IZIronCadApp.EnvironmentMgr.ActiveEnvironment.EnvType = interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING Then m_bPlacingOnICD = True
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            ' Stored in the same field that OnTimedEvent later takes and clears.
            m_objIShapeHole = Shape
            Return True
        Else
        End If
    End Function

    ''' <summary>
    ''' iReturnValue starts at 0, and a nonzero taper first sets it to the stored flags plus bit 8.
    ''' Example with a taper and stored flags 3: 3 Or 8 = 11, then 11 Or 3 Or 4 = 15.
    ''' </summary>
    Public Overrides ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        Get
            '--DEFAULT TO STANDARD PROJECTION
            Dim iReturnValue As Integer
            '--TELL HOST IF WE HAVE A TAPER ANGLE
            If (m_dblTaperAngle <> 0) Then iReturnValue = Me.m_lDwgTransferFlags Or &H8


            ' Apart from the taper bit, the result depends only on the stored flags. Flags 3
            ' (thread with callout) give 7, and flags 1 give 1.
            If ((m_lDwgTransferFlags And 2) <> 0) Then
                iReturnValue = iReturnValue Or Me.m_lDwgTransferFlags Or 4
            Else
                iReturnValue = iReturnValue Or Me.m_lDwgTransferFlags
            End If
            '--RETURN THE FLAGS
            Return iReturnValue
        End Get
    End Property


    ''' <summary>
    ''' Opens the hole editing dialog for a double-clicked shape. It resolves the host application
    ''' by trying ZIronCADApp and then ZInovateApp, and swallows the failure of either. It then
    ''' returns early while the host process still reports open dialogs. The x and Y arguments are
    ''' not used.
    ''' </summary>
    Public Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)

        Dim objLicence As New IPROMain.IPROLic
        Dim L1 As Long = 0
        Dim L2 As Long = 0
        Dim bLic As Boolean = False
        '--ACCESSO LICENZA
        Dim objIRONCAD As Object = objShapeHole.application
        Dim IZIronCadApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        '--CHECK PER SERVER PER DWG 
        Try
            'NEW VERSION
            IZIronCadApp = objIRONCAD.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If IZIronCadApp Is Nothing Then
                'OLD VERSION
                IZIronCadApp = objIRONCAD.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        ' The process ID is used only to ask whether the host still has dialogs open. When it
        ' does, the sub returns without showing anything.
        Dim lProcessID As Integer = IZIronCadApp.GetProcessID

        Dim ogetdlg As New IPROGetICOpenDialogs.GetICOpenWindows

        If Not ogetdlg.AreAllDialogsClosed(lProcessID) Then
            Exit Sub
        End If

        ' In add-in mode, bLic becomes True only for the return codes listed in the Case lines.
        ' Any other code leaves it False.
        If objLicence.IsIronCADAddinVersion = True Then
            objLicence.SilentMode = False
            Dim retLic As Integer = objLicence.VerifyIronCADAddInLicense(IZIronCadApp)
            Select Case retLic
                Case IPROMain.IPROLic.LicenseAddinType.adNOLicense, IPROMain.IPROLic.LicenseAddinType.adBETALicense

                    bLic = True 'Run the Application--> No License
                Case IPROMain.IPROLic.LicenseAddinType.adExpired

                    bLic = True 'Application Expired
            End Select
        Else

            objLicence.SilentMode = True
            ' The license file path is the application folder plus a fixed file name. Both L1 and
            ' L2 take part in the check that follows.
            L1 = objLicence.verifyLicense(GetAppFolder() & "\" & "IronPROXT.lic", "", L2)
            ' Outside add-in mode, bLic is True only when L1 minus L2 equals this fixed constant.
            If (L1 - L2 <> 15061985) Then
                bLic = False
            Else
                bLic = True
            End If
        End If

        '-- Create the UI for the property sheet.
        Dim dlg As New dlgHoles
        Dim dlglic As New dlgWarningTrial
        dlg.IZBaseApp = IZIronCadApp
        dlg.ShapeHole = objShapeHole
        dlg.OnEdit = True
        ' The dialog is told the license has expired whenever bLic stayed False.
        dlg.LicenseExpired = Not bLic

        objIRONCAD = objShapeHole.application

        ' The host main window handle is wrapped so that the dialog is shown with the host window
        ' as its owner.
        Dim Hwnd As Integer = objIRONCAD.hwnd

        Dim pw As New Win32HWNDWrapper(Hwnd)

        dlg.Show(pw)
    End Sub


    '--ESTENDE LA LETTURA DELLA LUNGHEZZA DELLA FILETTATURA IN CASO DI UDPATE ESTERNO
    Public Sub PostUpdate(ByRef Shape As Object)
        ' Responds to an external update by reloading the hole data. For threaded holes it
        ' schedules UpdateThread about 100 ms later on a timer instead of drawing the thread image
        ' here. Every exception, including those from shape calls, is swallowed.
        Try
            If Shape Is Nothing Then Exit Sub

            If CanUpdate(Shape) = False Then Exit Sub
            '--BLOCK OTHER EVENTS FOR THIS COMPONENT
            IncrementUpdateLocks()

            '--UPDATE
            Dim bDoTimer As Boolean = False
            ' The update lock count raised just above is lowered in the Finally block even when
            ' GetHoleData throws, so the increment and decrement always pair up.
            Try
                ' Stored before the data is read, so that the timer callback finds this shape.
                m_objIShapeHole = Shape
                If GetHoleData(Shape) Then
                    If m_bIsThread Then
                        bDoTimer = True

                    End If
                End If
            Finally
                '--UNLOCK
                DecrementUpdateLocks()
            End Try
            If bDoTimer = True Then
                ' One-shot timer: with AutoReset False, Elapsed fires once, on a thread-pool
                ' thread, after about 100 ms.
                Dim myTimer As System.Timers.Timer = New System.Timers.Timer(100)
                AddHandler myTimer.Elapsed, AddressOf OnTimedEvent
                myTimer.Enabled = True
                myTimer.AutoReset = False
            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim Hhole As HoleCBore
        ' Interlocked.Exchange takes the stored shape and clears the field in a single step. If
        ' two timers fire, only the first gets the shape and the second does nothing.
        Dim objShapeHole As Object = System.Threading.Interlocked.Exchange(m_objIShapeHole, Nothing)
        If objShapeHole IsNot Nothing Then
            ' A fresh instance is enough, because UpdateThread reloads every field from the shape
            ' itself.
            Hhole = New HoleCBore
            Hhole.UpdateThread(objShapeHole)
        End If
    End Sub

    ''' <summary>
    ''' Draws the thread image from data read off the shape. It leaves untouched any shape without a
    ''' hole record, any non-threaded hole and any depth that is zero or negative.
    ''' </summary>
    Public Sub UpdateThread(ByVal Shape As Object)

        'Get the Current Geometry Information from our hole’s variables.
        If Not GetHoleData(Shape) Then Exit Sub 'Just exit if the shape is not recognized as one of ours

        If Not (m_dblL > 0) Then Exit Sub
        If Me.m_bIsThread Then
            '-- Update the Thread Image

            If Not m_dblTaperAngle = 0.0# Then

                ' With a taper, the thread radius is widened by depth times tan(taper), and the
                ' image starts 0.01 below the counterbore floor. Example: depth 20 and a taper of
                ' 2 degrees add 20 x 0.0349 = 0.70. Values are passed in the stored unit.
                Dim dblAddLenght As Double = m_dblL * Math.Tan((Math.PI / 180) * m_dblTaperAngle)
                SetThreadImageNEW(Shape, (m_dblD - m_dblP) / 2 + dblAddLenght, m_dblLInc + 0.01, m_dblP)
            Else
                ' Without a taper, the radius is the minor radius, and the start is placed 5% of
                ' the remaining depth below the counterbore floor. Example: diameter 10, pitch
                ' 1.5, depth 20 and counterbore depth 5 give radius 4.25 and start 5 + 15 x 0.05 =
                ' 5.75.
                SetThreadImageNEW(Shape, (m_dblD - m_dblP) / 2, m_dblLInc + Math.Abs(m_dblL - m_dblLInc) * 0.05, m_dblP)
            End If

        End If

    End Sub

    Public Sub Update(ByRef shape As Object)
        '-- Aggiorna
        Try
            ' Only through holes react here: their depth follows the measured through height.
            If Not GetHoleData(shape) Then Exit Sub 'Just exit if the shape is not recognized as one of ours
            If m_bIsThrough Then
                ' The through height comes back in page units. It is converted to cm and on to mm,
                ' or to the imperial unit, matching m_dblL.
                Dim dblLength As Double = GetThroughHoleHeight(shape)

                Dim UU As New UnitUtils

                If Not m_bIsImperial Then

                    dblLength = UU.ConvertUnits(shape.Page, dblLength, UnitUtils.ICUnit.UN_m, UnitUtils.ICUnit.UN_cm)
                    dblLength = UU.ConvertUnits(shape.Page, dblLength, UnitUtils.ICUnit.UN_cm, UnitUtils.ICUnit.UN_mm)
                Else
                    dblLength = UU.ConvertUnits(shape.Page, dblLength, UnitUtils.ICUnit.UN_m, UnitUtils.ICUnit.UN_cm)
                    dblLength = UU.ConvertUnits(shape.Page, dblLength, UnitUtils.ICUnit.UN_cm, UnitUtils.ICUnit.imperialDistanceUnit)
                End If
                ' A zero or negative height and an unchanged depth both skip the rebuild, so
                ' repeated updates with the same height do not rewrite the shape.
                If dblLength > 0 Then
                    If Not dblLength = m_dblL Then
                        m_dblL = dblLength
                        ' For a through hole, thread depth is kept equal to the full depth before
                        ' the profile and stored data are rewritten. Thread images and linked
                        ' shapes are not touched here.
                        m_dblLF = m_dblL
                        setProfileDimensions(shape)
                        SetHoleData(shape)
                    End If
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    '-- Creates an instance of this object within the specified part and adds the correct data variables to it
    Public Function CreateInPart(ByVal objPart As Object) As Object
        ' Returns Nothing when objPart is Nothing. Otherwise it adds a plane shape under the
        ' part's first level-one component, sets the shape's first solid component to extrude, and
        ' builds it from the current field values through UpdateShape.
        Dim IShape As Object = Nothing
        Dim LevelOneComp As Object
        Dim profile As Object

        If Not objPart Is Nothing Then

            '— Get the first level-one component.
            LevelOneComp = objPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLevelOneComponent).Item(1)


            '— Create an empty shape in the components collection.
            IShape = LevelOneComp.Shapes(IronCADCOMInterop.EyeShapeTypes.eyePlaneShape).Add
            profile = IShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSolidComponent).Item(1)
            '--DEFAULT PROFILEOPER = EXTRUDE
            profile.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeSolidCompOperation) = IronCADCOMInterop.EyeShapeOperationTypes.eyeShapeOperExtrude
            UpdateShape(IShape)

            Return IShape
        End If
    End Function

    '-- Called by CreateInPart, or from client environment whenever something forces you to update this shape.
    Public Sub UpdateShape(ByVal objIShape As Object)

        ' Holes older than version 6 are first rebuilt by CreateHoleNewVersion with the current
        ' diameter and depth, on the shape and on each linked shape, before the normal steps run.
        Dim bIsOldVersion As Boolean = False
        '--FOR WHEN THERE ARE KNOWN BUGS IN OUR CODE WITH OLD VERSIONS
        If getHoleVersion(objIShape) < 6 Then
            bIsOldVersion = True
        End If
        If bIsOldVersion Then
            '--SUB COLD NECESSARY EXIT
            CreateHoleNewVersion(objIShape, m_dblD, m_dblL)


            Dim objColdLinks As Object = objIShape.Links
            Dim lColdCount As Long = objColdLinks.Count
            Dim cntCold As Long = 1
            While cntCold <= lColdCount
                Dim objSubHole As Object = objColdLinks.Item(cntCold)

                CreateHoleNewVersion(objSubHole, m_dblD, m_dblL)

                cntCold = cntCold + 1

            End While
        End If


        '-- Set the name of the component IN ENGLISH
        Dim strShapeAndLinkName As String


        ' The name comes from the fields. A non-threaded hole uses its diameter or its GAS text. A
        ' threaded metric hole adds M or G and the pitch. A threaded imperial hole uses its
        ' diameter and threads per inch. Example: threaded metric, diameter 10, pitch 1.5 gives
        ' "CBHole M10x1.5".
        If Not isThread Then
            If Not m_bTypeGAS Then
                ' Str puts a leading space before positive numbers and the result is not trimmed
                ' here, so diameter 10 gives "CBHole  10" with two spaces.
                strShapeAndLinkName = "CBHole " & Str(m_dblD)
            Else
                strShapeAndLinkName = "CBHole " & m_strGAS
            End If
        Else
            If Not m_bIsImperial Then
                If Not m_bTypeGAS Then
                    If (m_dblP >= 1) Then
                        ' Trim removes the leading space that Str adds. Str writes a period as the
                        ' decimal separator whatever the locale, so pitch 1.25 appears as 1.25.
                        strShapeAndLinkName = "CBHole M" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_dblP))
                    Else
                        strShapeAndLinkName = "CBHole M" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_dblP))
                    End If
                Else
                    If (m_dblP >= 1) Then
                        strShapeAndLinkName = "CBHole G" & Trim(m_strGAS) & "x" & Trim(Str(m_dblP))
                    Else
                        strShapeAndLinkName = "CBHole G" & Trim(m_strGAS) & "x" & Trim(Str(m_dblP))
                    End If
                End If
            Else
                ' No space follows CBHole in the imperial name, and the threads-per-inch count
                ' takes the place of the pitch.
                strShapeAndLinkName = "CBHole" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_iThreadPerInch))
            End If
        End If
        SetShapeAndLinkNames(objIShape, strShapeAndLinkName)


        '-- Set the profile dimensions.
        setProfileDimensions(objIShape)

        ' The same profile dimensions are written to every linked shape, so each link gets the
        ' same seven vertices.
        Dim objHoleLinks0 As Object = objIShape.Links
        Dim lHolesCount0 As Long = objHoleLinks0.Count
        Dim cnt0 As Long = 1
        While cnt0 <= lHolesCount0
            Dim objSubHole As Object = objHoleLinks0.Item(cnt0)
            setProfileDimensions(objSubHole)


            cnt0 = cnt0 + 1

        End While



        ' Data is saved after the profile is set, because setProfileDimensions sets thread depth
        ' equal to depth for through holes and that value must be the one stored.
        SetHoleData(objIShape)

        Dim objHoleLinks As Object = objIShape.Links
        Dim lHolesCount As Long = objHoleLinks.Count
        Dim cnt As Long = 1
        While cnt <= lHolesCount
            Dim objSubHole As Object = objHoleLinks.Item(cnt)
            SetHoleData(objSubHole)

            cnt = cnt + 1

        End While

        '-- Set the shape behavior
        SetShapeBehavior(objIShape, CLASS_ID)

        ' Each linked shape receives the same behavior class ID as the main shape.
        Dim objHoleLinks1 As Object = objIShape.Links
        Dim lHolesCount1 As Long = objHoleLinks1.Count
        Dim cnt1 As Long = 1
        While cnt1 <= lHolesCount1
            Dim objSubHole As Object = objHoleLinks1.Item(cnt1)
            SetShapeBehavior(objSubHole, CLASS_ID)

            cnt1 = cnt1 + 1

        End While

        '-- Update the shape.
        objIShape.Page.Update()
        ' For older holes, thread images are cleared from the shape and from every link after the
        ' first page update, and the page is then updated again.
        If bIsOldVersion Then
            ResetThreadImageNEW(objIShape)
            Dim objHoleLinks51 As Object = objHoleLinks1

            Dim lHolesCount51 As Long = objHoleLinks51.Count
            Dim cnt51 As Long = 1
            While cnt51 <= lHolesCount51
                ResetThreadImageNEW(objHoleLinks51.Item(cnt51))
                cnt51 = cnt51 + 1
            End While
        End If
        objIShape.Page.Update()

        ' A threaded hole has its image cleared and then redrawn by UpdateThread. UpdateThread
        ' reloads the fields from each shape, so the data saved above must already be in place.
        If m_bIsThread Then

            '--RESET
            ResetThreadImageNEW(objIShape)
            Dim objHoleLinks12 As Object = objHoleLinks1

            Dim lHolesCount12 As Long = objHoleLinks12.Count
            Dim cnt113 As Long = 1
            While cnt113 <= lHolesCount12
                ResetThreadImageNEW(objHoleLinks12.Item(cnt113))
                cnt113 = cnt113 + 1
            End While


            '-- Create the thread image (this should return quickly, and should not generate a recursive update.
            UpdateThread(objIShape)

            Dim objHoleLinks1IF As Object = objHoleLinks1

            Dim lHolesCount1IF As Long = objHoleLinks1IF.Count
            Dim cnt1IF As Long = 1
            While cnt1IF <= lHolesCount1IF

                Dim objSubHole As Object = objHoleLinks1IF.Item(cnt1IF)
                UpdateThread(objSubHole)

                cnt1IF = cnt1IF + 1
            End While
        Else
            ' A non-threaded hole is coloured when colouring is enabled and the colour text is not
            ' empty. Otherwise any leftover thread image is cleared from the shape and its links.
            If m_bApplyColor And m_strHoleColorInfo <> "" Then
                SetHoleColor(objIShape, m_strHoleColorInfo)
                Dim objHoleLinks12 As Object = objHoleLinks1

                Dim lHolesCount12 As Long = objHoleLinks12.Count
                Dim cnt113 As Long = 1
                While cnt113 <= lHolesCount12
                    SetHoleColor(objHoleLinks12.Item(cnt113), m_strHoleColorInfo)
                    cnt113 = cnt113 + 1
                End While
            Else
                ResetThreadImageNEW(objIShape)
                Dim objHoleLinks12 As Object = objHoleLinks1

                Dim lHolesCount12 As Long = objHoleLinks12.Count
                Dim cnt113 As Long = 1
                While cnt113 <= lHolesCount12
                    ResetThreadImageNEW(objHoleLinks12.Item(cnt113))
                    cnt113 = cnt113 + 1
                End While
            End If


        End If

    End Sub

    ''' <summary>
    ''' Loads the fields from the shape. It returns True only when the shape carries a hole record
    ''' marked 2 in int slot 1, and otherwise returns the default False.
    ''' </summary>
    Public Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean

        If GetHoleData(objShape) Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' Overrides the loaded fields with the shape's named scalar parameters and rebuilds the shape.
    ''' It returns the default False when the shape has no scalar component or no hole record.
    ''' </summary>
    Public Function SetHoleByParameters(ByVal objShape As Object) As Boolean
        Dim dValue As Double
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeScalarComponent).Count > 0 Then
            If GetHoleData(objShape) Then
                ' dValue is reset before each lookup, because GetParamInShape leaves it unchanged
                ' when the name is not found.
                dValue = 0
                GetParamInShape(objShape, "DiaM", dValue)
                ' A positive diameter also becomes the code text. Example: 12.5 becomes the code
                ' "12.5" even where ToString writes a comma.
                If dValue > 0 Then
                    m_dblD = dValue
                    m_strCodice = m_dblD.ToString.Replace(",", ".")
                End If
                dValue = 0
                GetParamInShape(objShape, "L", dValue)
                If dValue > 0 Then m_dblL = dValue
                dValue = 0
                GetParamInShape(objShape, "a", dValue)
                ' Unlike the other parameters, the angles a and g are assigned without a positive
                ' check. A missing parameter therefore sets the bottom angle or the taper angle to
                ' 0.
                m_dblAngPunta = dValue
                dValue = 0
                GetParamInShape(objShape, "g", dValue)
                m_dblTaperAngle = dValue
                dValue = 0
                GetParamInShape(objShape, "d1", dValue)
                ' For the remaining parameters, a zero, negative or missing value keeps the value
                ' loaded from the hole record.
                If dValue > 0 Then m_dblDInc = dValue
                dValue = 0
                GetParamInShape(objShape, "c", dValue)
                If dValue > 0 Then m_dblLInc = dValue
                dValue = 0
                GetParamInShape(objShape, "td", dValue)
                If dValue > 0 Then m_dblLF = dValue
                dValue = 0
                GetParamInShape(objShape, "p", dValue)
                If dValue > 0 Then m_dblP = dValue

                ' The rebuild uses the merged values, and UpdateShape saves them back to the shape
                ' through SetHoleData.
                Me.UpdateShape(objShape)
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Searches the first scalar component for a parameter whose name matches strParName regardless
    ''' of case. The first match fills the expression and the value, and its index is returned. When
    ''' there is no scalar component or no match, it returns -1 and leaves both ByRef values
    ''' unchanged.
    ''' </summary>
    Private Function GetParamInShape(ByVal objShape As Object, ByVal strParName As String, _
                                   Optional ByRef dValue As Double = 0, Optional ByRef dExpression As String = "") As Long
        Dim lParIndex As Long = -1
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeScalarComponent).Count > 0 Then
            With objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeScalarComponent).Item(1)
                Dim lCont As Integer
                Dim Count As Integer = .NumberOfParameters
                For lCont = 1 To Count
                    ' Positions run from 1 to NumberOfParameters. GetParameterAt maps each
                    ' position to the index that the name, expression and value lookups expect.
                    Dim ParameterIndex As Long = .GetParameterAt(lCont)
                    If .ParameterName(ParameterIndex).ToString.ToLower = strParName.ToLower Then
                        dExpression = .ParameterExpression(ParameterIndex)
                        dValue = .ParameterValue(ParameterIndex)
                        lParIndex = ParameterIndex
                        Exit For
                    End If
                Next
            End With
        End If
        Return lParIndex
    End Function

    '-- Sets the dimensions of the profile based on the parameters entered in the UI (and stored in the variables).
    Private Sub setProfileDimensions(ByVal objShape As Object)

        ' Writes the seven vertices of the hole's half-profile into a 2D curve component of the
        ' shape's first profile component. For through holes, thread depth is first forced to
        ' equal depth, and SetHoleData later stores that value.
        Dim objVariable As Object = Nothing
        If m_bIsThrough Then m_dblLF = m_dblL
        Dim shpComponent As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeProfileComponent).Item(1)

        Dim objProfile As Object = shpComponent.Profile
        Dim cnt As Integer

        ' Picks the curve component to edit: the loop stops at the first one that passes the test
        ' below. If none passes, objVariable keeps the last item, and with no items it stays
        ' Nothing.
        For cnt = 1 To objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCurve2dComponent).Count

            objVariable = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCurve2dComponent).Item(cnt)

            ' And binds tighter than Or, so the test reads: the construction is none of Both, End
            ' or Start, or the component has more than six curves.
            If objVariable.Construction <> IronCADCOMInterop.EyeScalarBTypes.eyeScalarBoth _
               And objVariable.Construction <> IronCADCOMInterop.EyeScalarBTypes.eyeScalarEnd _
               And objVariable.Construction <> IronCADCOMInterop.EyeScalarBTypes.eyeScalarStart _
               Or objVariable.NumberOfCurves > 6 Then

                Exit For
            End If

        Next cnt

        '-- Set the profile.
        Dim UU As New UnitUtils
        Dim diam As Double
        Dim l As Double
        Dim lf As Double
        Dim p As Double
        Dim HToll As Double
        Dim Dinc As Double
        Dim Linc As Double


        If Not m_bIsImperial Then

            ' Profile values are in page units. Stored lengths are millimetres, or the imperial
            ' distance unit when m_bIsImperial is set.
            diam = UU.ConvertUnits(objShape.page, m_dblD, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_m)
            l = UU.ConvertUnits(objShape.page, m_dblL, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_m)
            lf = UU.ConvertUnits(objShape.page, m_dblLF, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_m)
            p = UU.ConvertUnits(objShape.page, m_dblP, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_m)
            HToll = UU.ConvertUnits(objShape.page, m_dblHToll, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_m)
            Dinc = UU.ConvertUnits(objShape.page, m_dblDInc, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_m)
            Linc = UU.ConvertUnits(objShape.page, m_dblLInc, UnitUtils.ICUnit.UN_mm, UnitUtils.ICUnit.UN_m)
        Else
            diam = UU.ConvertUnits(objShape.page, m_dblD, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_m)
            l = UU.ConvertUnits(objShape.page, m_dblL, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_m)
            lf = UU.ConvertUnits(objShape.page, m_dblLF, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_m)
            p = UU.ConvertUnits(objShape.page, m_dblP, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_m)
            HToll = UU.ConvertUnits(objShape.page, m_dblHToll, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_m)
            Dinc = UU.ConvertUnits(objShape.page, m_dblDInc, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_m)
            Linc = UU.ConvertUnits(objShape.page, m_dblLInc, UnitUtils.ICUnit.imperialDistanceUnit, UnitUtils.ICUnit.UN_m)
        End If
        Dim diamTemp As Double
        ' -- Definisce il diametro dell'incavo
        If Not m_bIsThread Then
            ' diamTemp is a radius. A plain counterbored hole uses half of diameter plus HToll,
            ' and a threaded hole uses the minor radius. Example: diameter 10 mm and pitch 1.5 mm
            ' give (10 - 1.5) / 2 = 4.25 mm, expressed in page units.
            diamTemp = (diam + HToll) / 2
        Else
            diamTemp = (diam - p) / 2
        End If


        ' With a taper, the counterbore top radius grows by counterbore depth times tan(taper),
        ' and the step radius grows by full depth times tan(taper). Both walls therefore widen
        ' toward the top. Example: depth 20 with 2 degrees adds about 0.70 at the step.
        Dim dInitialOffset As Double = 0.0
        Dim dInitialOffset2 As Double = 0.0
        If Not m_dblTaperAngle = 0.0# Then 'fixed a bug if the conic thread or hole in ironcad raisa an error 17/07/2015
            '--THE CONIC HOLE EXTENDS OUT TO ENCOMPASS THE X DIAMETER AT 0 DEGREES
            'Actual Extensions are found on their own angle 03/04/2012
            dInitialOffset2 = (Linc) * Math.Tan((Math.PI / 180) * m_dblTaperAngle)
            '--QUESTO E' IL RAPPORTO TRA I DUE ANGOLI 
            dInitialOffset = (l) * Math.Tan((Math.PI / 180) * m_dblTaperAngle)
        End If
        ' The first index 1 holds the radius and index 2 holds the depth, negative downward, both
        ' in page units. The second index is the vertex number: 0 is the axis top, 1 and 2 the
        ' counterbore wall, 3 the step into the hole, 4 and 5 the hole wall, 6 the tip on the
        ' axis.
        objVariable.Variable(1, 0).Value = 0

        objVariable.Variable(2, 0).Value = 0

        ' The top of the counterbore wall, which equals Dinc/2 when there is no taper.
        objVariable.Variable(1, 1).Value = Dinc / 2 + dInitialOffset2

        objVariable.Variable(2, 1).Value = 0

        objVariable.Variable(1, 2).Value = Dinc / 2

        objVariable.Variable(2, 2).Value = -Linc

        ' At the counterbore floor the step reaches in to the hole radius, widened by the taper
        ' offset.
        objVariable.Variable(1, 3).Value = diamTemp + dInitialOffset

        objVariable.Variable(2, 3).Value = -Linc
        '-- Solo incavato
        If Not isThread Then
            ' For a plain counterbored hole, vertex 4 copies vertex 3, so the hole wall runs from
            ' the step straight to vertex 5 at full depth.
            objVariable.Variable(1, 4).Value = objVariable.Variable(1, 3).Value

            objVariable.Variable(2, 4).Value = objVariable.Variable(2, 3).Value

            objVariable.Variable(1, 5).Value = diamTemp

            objVariable.Variable(2, 5).Value = -l
        Else
            ' Partial thread: vertex 4 marks the thread end at -lf and vertex 5 the hole bottom at
            ' -l. The taper offset is recomputed for the unthreaded stretch l - lf.
            If Not m_dblL = m_dblLF Then '--CON FILETTATURA PARZIALE
                If Not m_dblTaperAngle = 0.0# Then
                    dInitialOffset = (l - lf) * Math.Tan((Math.PI / 180) * m_dblTaperAngle)
                    ' With a taper, vertex 4 takes the hole radius plus (l - lf) times tan(taper),
                    ' scaled by 0.9995.
                    objVariable.Variable(1, 4).Value = (diamTemp + dInitialOffset) * 0.9995

                    objVariable.Variable(2, 4).Value = -lf
                Else
                    ' Without a taper, the 0.9995 factor puts vertex 4 just inside the radius of
                    ' vertex 5. Example: radius 4.25 becomes 4.247875.
                    objVariable.Variable(1, 4).Value = diamTemp * 0.9995

                    objVariable.Variable(2, 4).Value = -lf
                End If

                objVariable.Variable(1, 5).Value = diamTemp

                objVariable.Variable(2, 5).Value = -l
            Else '--FILETTATURA COMPLETA
                ' Full thread: thread depth equals depth, so vertices 4 and 5 coincide at the
                ' thread end.
                objVariable.Variable(1, 4).Value = diamTemp

                objVariable.Variable(2, 4).Value = -lf

                objVariable.Variable(1, 5).Value = diamTemp

                objVariable.Variable(2, 5).Value = -lf
            End If
        End If

        '--02/01/2012
        Dim dblTipHeight As Double = 0


        ' The tip height is the radius divided by tan of half the bottom angle. A zero or negative
        ' angle leaves it at 0, so the tip vertex sits on the axis at full depth. Example: radius
        ' 4.25 with angle 118 gives 4.25 / tan 59 = about 2.55.
        If m_dblAngPunta > 0 Then dblTipHeight = diamTemp / Math.Tan((Math.PI / 180) * m_dblAngPunta / 2)

        objVariable.Variable(1, 6).Value = 0

        ' Vertex 6 closes the profile on the axis, below the hole bottom by the tip height.
        objVariable.Variable(2, 6).Value = -(l + dblTipHeight)

    End Sub


    '-- Stores all the static part information into the IShape.
    '-- This includes the user inputs and the ID of this part
    Private Sub SetHoleData(ByVal objShape As Object)
        ' Writes every field into the shape's first variable component, adding one when none
        ' exists. The slot layout here must match GetHoleData exactly, because that is how the
        ' values are read back.
        Dim holeParameters As Object

        '-- First set our part type information and identifier
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count = 0 Then
            holeParameters = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Add
        Else
            holeParameters = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
        End If

        '--INIT HOLE GUID IF NOT SET
        If m_lngCompID = 0 Then
            ' A zero ID is first taken from int slot 2, and a new one is generated only if that is
            ' zero too, so rewriting an existing hole keeps its ID.
            m_lngCompID = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 2).Value

            '--IF STILL NOT SET, GENERATE AN ID
            If m_lngCompID = 0 Then
                m_lngCompID = GenerateUniqueID()
            End If
        End If

        '-- Make sure this variable component knows who created it
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 0).Value = "IronPRO"
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 0).Value = 2009

        '-- This sub assumes there is a component here. Since this really should be a part we control, we will set the part Type here.
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 1).Value = "HoleCounterbore"
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 2).Value = ""

        '-- Now set the actual parameters. These are used to tag the component and associate it with our IZElement.
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 0).Value = 2009
        ' Int slot 1 set to 2 is the mark that GetHoleData checks. A component without it is not
        ' recognised as this hole.
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 1).Value = 2 'CHANGED FROM 1 TO 2 IN V8.1 SP1
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 2).Value = CDbl(m_lngCompID)
        ' Booleans are stored through CInt, so True is saved as -1 and False as 0. GetHoleData
        ' turns any nonzero value back into True.
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 3).Value = CInt(m_bTypeGAS)
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 4).Value = m_iTypeThread
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 5).Value = m_iTypeToll
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 19).Value = m_dblTaperAngle 'CHANGED FROM 18 TO 19 IN V8.1 SP1

        'SAVE CALLOUT INFORMATION TO MODEL.
        If m_bIsThread Then
            If m_bCallout Then
                ' Int slot 6 is both the thread flag and the callout flag: 3 means thread with
                ' callout, 1 thread without, 0 no thread. GetHoleData also loads it as the
                ' transfer flags.
                holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 6).Value = 3
            Else
                holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 6).Value = 1
            End If
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 6).Value = m_strCallout
            ' Slots 11 and 12 change meaning with the thread flag: they hold thread depth and
            ' pitch for threaded holes, and depth and HToll otherwise. Depth gets its own slot 9
            ' only in the threaded case.
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 11).Value = m_dblLF 'CHANGED FROM 10 TO 11 IN V8.1 SP1
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 12).Value = m_dblP 'CHANGED FROM 11 TO 12 IN V8.1 SP1
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 9).Value = m_dblL 'CHANGED FROM 8 TO 9 IN V8.1 SP1
        Else
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 6).Value = 0
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 6).Value = ""
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 11).Value = m_dblL
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 12).Value = m_dblHToll
        End If

        ' The ray-test hit count is saved only for through holes, as text via Str. Blind holes
        ' store an empty string.
        If m_bIsThrough Then
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 7).Value = 1
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 7).Value = Str(m_MaxHitNumberInRayTest)
        Else
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 7).Value = 0
            holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 7).Value = ""
        End If
        ' Bottom angle (int slot 8) and diameter (int slot 10) are stored for every kind of hole.
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 8).Value = m_dblAngPunta
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 10).Value = m_dblD


        '-- Non inserito in PART
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 13).Value = m_strNorma
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 14).Value = m_strCodice
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 15).Value = m_strDataFile
        '--All'interno
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 16).Value = m_dblDInc
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 17).Value = m_dblLInc

        '-- Call out parameter in part IPRO 2010
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 25).Value = CInt(m_bCallP)
        ' The five callout flags take int slots 25 to 29, in the order P, Td, H, D1, C.
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 26).Value = CInt(m_bCallTd)
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 27).Value = CInt(m_bCallH)
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 28).Value = CInt(m_bCallD1)
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 29).Value = CInt(m_bCallC)

        ' The unit flag and threads per inch take int slots 50 and 51. The colour flag and the
        ' colour text both use slot number 52, in the int list and the string list.
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 50).Value = CInt(m_bIsImperial)
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 51).Value = m_iThreadPerInch

        '-- Color Information
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 52).Value = CInt(m_bApplyColor)
        holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 52).Value = m_strHoleColorInfo
    End Sub


    '-- Extracts all the static part info from the IShape
    '-- This includes the user inputs and the ID of this part
    Private Function GetHoleData(ByVal objShape As Object) As Boolean
        '-- Check to see if there are any componets to examine
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then

            '-- Look at the component information to make sure that it is a hole
            Dim holeParameters As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)

            ' Returns True only when the first variable component has 2 in int slot 1. Otherwise
            ' it returns the default False and leaves every field as it was.
            If holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 1).Value = 2 Then


                ' Fields are read back slot for slot as SetHoleData wrote them. Stored values are
                ' assigned straight to Double, Long, Integer or Boolean fields through implicit
                ' conversion.
                m_lngCompID = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 2).Value
                m_bTypeGAS = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 3).Value
                m_iTypeThread = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 4).Value
                m_iTypeToll = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 5).Value
                m_dblTaperAngle = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 19).Value 'CHANGED FROM 18 TO 19 IN V8.1 SP1

                ' A positive int slot 6 marks a threaded hole. Its value becomes the transfer
                ' flags, and it equals 3 only when a callout is wanted.
                If (holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 6).Value > 0) Then
                    '--HOLE IS A THREAD
                    m_bIsThread = True
                    '--GET DATA FROM VARIABLE COMPONENT 6
                    m_lDwgTransferFlags = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 6).Value

                    'LOAD CALLOUT INFORMATION
                    If (holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 6).Value = 3) Then
                        m_bCallout = True
                    Else
                        m_bCallout = False
                    End If
                    m_strCallout = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 6).Value
                    m_dblLF = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 11).Value 'CHANGED FROM 10 TO 11 IN V8.1 SP1
                    m_dblP = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 12).Value 'CHANGED FROM 11 TO 12 IN V8.1 SP1
                    m_dblL = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 9).Value 'CHANGED FROM 8 TO 9 IN V8.1 SP1
                Else
                    '--HOLE IS NOT A THREAD
                    m_bIsThread = False
                    ' For non-threaded holes m_lDwgTransferFlags is not reloaded, so it keeps its
                    ' previous value.
                    m_bCallout = False
                    m_strCallout = ""
                    'THOUGH THIS ITEM IS SET TO 0, I'M ADDING FOR SAFETY.
                    m_dblL = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 11).Value 'CHANGED FROM 10 TO 11 IN V8.1 SP1
                    m_dblP = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 12).Value 'CHANGED FROM 11 TO 12 IN V8.1 SP1
                    ' For non-threaded holes slot 12 holds HToll, so both the pitch field and
                    ' HToll receive that value.
                    m_dblHToll = m_dblP
                End If
                ' Any nonzero int slot 7 makes the hole a through hole.
                m_bIsThrough = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 7).Value

                ' Val parses the text that Str saved, and returns 0 for the empty string stored
                ' for blind holes.
                m_MaxHitNumberInRayTest = Val(holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 7).Value)

                m_dblAngPunta = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 8).Value
                m_dblD = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 10).Value 'CHANGED FROM 9  TO 10 IN V8.1 SP1

                m_strNorma = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 13).Value
                m_strCodice = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 14).Value
                m_strDataFile = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 15).Value

                m_dblDInc = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 16).Value
                m_dblLInc = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 17).Value

                m_bCallP = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 25).Value
                m_bCallTd = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 26).Value
                m_bCallH = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 27).Value
                m_bCallD1 = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 28).Value
                m_bCallC = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 29).Value

                ' This flag decides the source unit of every later conversion, so it must be
                ' loaded with the rest of the record before any geometry is computed.
                m_bIsImperial = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 50).Value
                m_iThreadPerInch = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 51).Value

                '-- Color Information
                m_strHoleColorInfo = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompString, 52).Value
                m_bApplyColor = holeParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompInt, 52).Value

                Return True
            End If
        End If

    End Function


End Class
