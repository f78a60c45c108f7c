' Models a simple hole, plain or threaded, as a behaviour of a shape in the CAD platform. Its
' parameters are kept in the shape's first generic component: GetHoleData loads them into the
' fields and SetHoleData writes them back. UpdateShape is the main write path. It upgrades old
' shapes, names the shape, reshapes the hole's sketch profile, saves data and behaviour on the
' shape and on each of its links, and then applies a thread image or a colour. The
' IC2DProjectedThreads overrides report diameters, depths, taper and flags for drawing projection,
' converting stored millimetre or inch values to internal units. Most entry points reload the
' fields from the shape they receive, so the fields reflect whichever shape was read last.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD
Imports IRONCAD9Interop = IronCADCOMInterop
Imports ICAOCommon.UnitUtils
Imports Microsoft.Win32
Imports IPROGetICOpenDialogs
Imports IPROMain

''' <summary>
''' The Guid here must stay equal to CLASS_ID, because UpdateShape registers that string as the
''' behaviour of every shape it writes.
''' </summary>
<ProgId("Holes.HoleSimple"), Guid("88D03352-D7EE-11D4-85A2-00E08110F9CF"), ClassInterface(ClassInterfaceType.None)> _
Public Class HoleSimple
    Inherits ICAOCommon.IC2DProjectedThreads
    ''' <summary>
    ''' Nominal diameter, in millimetres or in inches depending on m_bIsImperial; it is saved in
    ''' value index 10.
    ''' </summary>
    Private m_dblD As Double
    ''' <summary>
    ''' Hole depth. It is kept in value index 9 for threaded holes and in value index 11 for plain
    ''' ones.
    ''' </summary>
    Private m_dblL As Double
    ''' <summary>
    ''' Thread depth, kept in value index 11 for threaded holes. Update makes it equal to the depth
    ''' whenever a through hole's height changes.
    ''' </summary>
    Private m_dblLF As Double
    ''' <summary>
    ''' Thread pitch. For plain holes, GetHoleData loads value index 12 (the HToll value) into both
    ''' this field and m_dblHToll.
    ''' </summary>
    Private m_dblP As Double
    ''' <summary>
    ''' Bottom point angle in degrees. Zero means a flat bottom: no flag 64 in HoleInformationFlags
    ''' and no cone tip in the profile.
    ''' </summary>
    Private m_dblAngPunta As Double
    ''' <summary>
    ''' Used only for plain holes, where the profile radius becomes (diameter + HToll) / 2.
    ''' </summary>
    Private m_dblHToll As Double
    ''' <summary>
    ''' Taper angle in degrees, value index 19; any non-zero value widens the profile and sets the
    ''' taper projection bits.
    ''' </summary>
    Private m_dblTaperAngle As Double
    ''' <summary>
    ''' Not stored directly; GetHoleData sets it when value index 6 is greater than zero.
    ''' </summary>
    Private m_bIsThread As Boolean
    Private m_bIsThrough As Boolean
    ''' <summary>
    ''' Value index 3. It selects the "G" prefix in callouts and shape names instead of "M".
    ''' </summary>
    Private m_bTypeGAS As Boolean
    Private m_strGAS As String
    ''' <summary>
    ''' True only when value index 6 holds exactly 3.
    ''' </summary>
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
    ''' Loaded from value index 6 only for threaded holes. With the values SetHoleData writes, that
    ''' is 1 or 3, and it drives ProjectionFlags.
    ''' </summary>
    Private m_lDwgTransferFlags As Long
    ''' <summary>
    ''' Value index 2. SetHoleData fills it from the shape or from Utils.GenerateUniqueID when it is
    ''' still zero.
    ''' </summary>
    Private m_lngCompID As Long
    ''' <summary>
    ''' The shape waiting for the deferred thread update. PostUpdate and Initialize set it, and
    ''' OnTimedEvent takes and clears it atomically.
    ''' </summary>
    Private m_objIShapeHole As Object
    ''' <summary>
    ''' Saved as text in text index 7, only for through holes; GetHoleData parses it back with Val.
    ''' </summary>
    Private m_MaxHitNumberInRayTest As Integer
    Private Const CLASS_ID = "{88D03352-D7EE-11D4-85A2-00E08110F9CF}"
    ''' <summary>
    ''' Set by Initialize when the active environment is the drawing environment; it changes how the
    ''' Callout getter completes an existing callout.
    ''' </summary>
    Private m_bPlacingOnICD As Boolean
    Private m_bIsImperial As Boolean
    Private m_iThreadPerInch As Integer
    Private m_strHoleColorInfo As String
    Private m_bApplyColor As Boolean

#Region "PROPERTIES"

    ''' <summary>
    ''' Like every property in this region, it only reads or writes a field. A value set here
    ''' reaches the shape only when UpdateShape or Update calls SetHoleData, and any method that
    ''' first calls GetHoleData replaces it with the stored value. The colour is applied only to
    ''' non-threaded holes, and only when HoleColor is non-empty.
    ''' </summary>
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

    ''' <summary>
    ''' Used only to build imperial thread shape names; it is saved in value index 51.
    ''' </summary>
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

        Set(ByVal value As Integer)
            m_MaxHitNumberInRayTest = value
        End Set
    End Property

    ''' <summary>
    ''' Read only when UpdateShape builds a name for a GAS hole. SetHoleData does not write this
    ''' value to the shape.
    ''' </summary>
    Public Property GASValue() As String
        Get
            Return m_strGAS
        End Get

        Set(ByVal value As String)
            m_strGAS = value
        End Set
    End Property
    ''' <summary>
    ''' Leaving it at zero lets SetHoleData reuse the ID already stored on the shape, or generate a
    ''' new one.
    ''' </summary>
    Public Property HoleID() As Long
        Get
            Return m_lngCompID
        End Get

        Set(ByVal value As Long)
            m_lngCompID = value
        End Set
    End Property
    Public Property TaperAngle() As Double
        Get
            Return m_dblTaperAngle
        End Get

        Set(ByVal value As Double)
            m_dblTaperAngle = value
        End Set
    End Property
    Public Property Diameter() As Double
        Get
            Return m_dblD
        End Get

        Set(ByVal value As Double)
            m_dblD = value
        End Set
    End Property
    Public Property Depth() As Double
        Get
            Return m_dblL
        End Get

        Set(ByVal value As Double)
            m_dblL = value
        End Set
    End Property
    Public Property ThreadDepth() As Double
        Get
            Return m_dblLF
        End Get

        Set(ByVal value As Double)
            m_dblLF = value
        End Set
    End Property
    Public Property ThreadPitch() As Double
        Get
            Return m_dblP
        End Get

        Set(ByVal value As Double)
            m_dblP = value
        End Set
    End Property
    Public Property ThreadID() As Integer
        Get
            Return m_iTypeThread
        End Get

        Set(ByVal value As Integer)
            m_iTypeThread = value
        End Set
    End Property
    Public Property BottomAngle() As Double
        Get
            Return m_dblAngPunta
        End Get

        Set(ByVal value As Double)
            m_dblAngPunta = value
        End Set
    End Property

    Public Property TollID() As Integer
        Get
            Return m_iTypeToll
        End Get

        Set(ByVal value As Integer)
            m_iTypeToll = value
        End Set
    End Property
    ''' <summary>
    ''' For plain holes it is saved in value index 12 and enlarges the profile diameter.
    ''' </summary>
    Public Property HToll() As Double
        Get
            Return m_dblHToll
        End Get

        Set(ByVal value As Double)
            m_dblHToll = value
        End Set
    End Property
    Public Property isThread() As Boolean
        Get
            Return m_bIsThread
        End Get

        Set(ByVal value As Boolean)
            m_bIsThread = value
        End Set
    End Property
    Public Property isThrough() As Boolean
        Get
            Return m_bIsThrough
        End Get

        Set(ByVal value As Boolean)
            m_bIsThrough = value
        End Set
    End Property
    Public Property isTypeGAS() As Boolean
        Get
            Return m_bTypeGAS
        End Get

        Set(ByVal value As Boolean)
            m_bTypeGAS = value
        End Set
    End Property
    Public Property Norme() As String
        Get
            Return m_strNorma
        End Get

        Set(ByVal value As String)
            m_strNorma = value
        End Set
    End Property
    Public Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal value As String)
            m_strCodice = value
        End Set

    End Property
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal value As String)
            m_strDataFile = value
        End Set

    End Property
    ''' <summary>
    ''' Overwritten by GetHoleData for threaded holes; ProjectionFlags combines it with the taper
    ''' bit.
    ''' </summary>
    Public Property TransferFlags() As Long
        Get
            Return m_lDwgTransferFlags
        End Get
        Set(ByVal value As Long)
            m_lDwgTransferFlags = value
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
    Public Property Callout() As String
        Get
            Return m_strCallout
        End Get
        Set(ByVal value As String)
            m_strCallout = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The getter also writes the field it returns. For a threaded hole with callout on and an
    ''' empty text, it builds prefix + code + " x " + pitch. For example, prefix "M", code "10" and
    ''' pitch 1.5 give "M10 x 1.5". The comma is replaced because ToString follows the current
    ''' culture and may print "1,5". Imperial holes get no prefix. Any non-threaded or callout-off
    ''' state clears the text to empty.
    ''' </summary>
    Public Overrides ReadOnly Property IC2DProjectedThreads_Callout() As String
        Get
            Dim strT As String
            If (m_bIsThread And m_bCallout) Then
                'Se vuota costruisco la callout e la setto come testo
                strT = "M"
                If m_bTypeGAS Then strT = "G"
                'Supporto per le viti inglesi (07-09-07)
                If m_bIsImperial Then strT = ""
                If m_strCallout = "" Then
                    m_strCallout = strT & m_strCodice & " x " & m_dblP.ToString.Replace(",", ".")

                Else
                    ' The test is case-sensitive. An existing text without a lowercase "x" is
                    ' rebuilt as prefix, code and " x " with no pitch, but only while placing on a
                    ' drawing; otherwise it is returned unchanged.
                    If m_strCallout.Contains("x") = False Then
                        If m_bPlacingOnICD Then
                            m_strCallout = strT & m_strCodice & " x "
                        End If
                    End If
                End If
            Else
                m_strCallout = "" 'Se e' foro lo lascio vuoto. Lo aggiunge IC
            End If
            Return m_strCallout
        End Get
    End Property
    ''' <summary>
    ''' Inner diameter is the nominal diameter minus the pitch. For example, D = 10 and P = 1.5 give
    ''' 8.5 and 10 before conversion. Values are treated as inches or millimetres according to
    ''' m_bIsImperial and are returned in internal units. The method always succeeds.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean
        Dim UP As New ICAOCommon.UnitUtils

        'IC restituisce tutti i valori in MM quindi bisogna convertirli alla fine se stampo
        'su quota in INCH (07-11-2014)
        If (m_bIsImperial = False) Then
            InnerDiameter = UP.ConvertUnits(Nothing, (m_dblD - m_dblP), ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICInternal)
            OuterDiameter = UP.ConvertUnits(Nothing, m_dblD, ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICInternal)
        Else
            InnerDiameter = UP.ConvertUnits(Nothing, (m_dblD - m_dblP), ICAOCommon.UnitUtils.ICUnit.ICInch, ICAOCommon.UnitUtils.ICUnit.ICInternal)
            OuterDiameter = UP.ConvertUnits(Nothing, m_dblD, ICAOCommon.UnitUtils.ICUnit.ICInch, ICAOCommon.UnitUtils.ICUnit.ICInternal)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Depth is finite unless the hole is through, and the depth is converted from the stored unit
    ''' to internal units. Counterbore and countersink values are always zero. The bottom angle is
    ''' passed on as the stored number of degrees.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean
        bHoleDepthIsFinite = Not (m_bIsThrough)
        Dim UP As New ICAOCommon.UnitUtils
        'IC restituisce tutti i valori in MM quindi bisogna convertirli alla fine se stampo
        'su quota in INCH (07-11-2014)
        If (m_bIsImperial = False) Then
            dHoleDepth = UP.ConvertUnits(Nothing, m_dblL, ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICInternal)
        Else
            dHoleDepth = UP.ConvertUnits(Nothing, m_dblL, ICAOCommon.UnitUtils.ICUnit.ICInch, ICAOCommon.UnitUtils.ICUnit.ICInternal)
        End If
        dCounterboreDepth = 0
        dCounterboreDiameter = 0
        dCountersinkDiameter = 0
        dCountersinkAngle = 0
        dBottomAngle = m_dblAngPunta
        Return True
    End Function

    ''' <summary>
    ''' Reports every shape handled by this class as a hole.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean
        IsHole = True
        Return True
    End Function
    ''' <summary>
    ''' Length is the thread depth, not the full hole depth, converted like the other values; the
    ''' offset is always zero.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean
        'IC restituisce tutti i valori in MM quindi bisogna convertirli alla fine se stampo
        'su quota in INCH (07-11-2014)
        Dim UP As New ICAOCommon.UnitUtils
        If m_bIsImperial = False Then
            Length = UP.ConvertUnits(Nothing, m_dblLF, ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICInternal)
        Else
            Length = UP.ConvertUnits(Nothing, m_dblLF, ICAOCommon.UnitUtils.ICUnit.ICInch, ICAOCommon.UnitUtils.ICUnit.ICInternal)
        End If
        OffsetDistance = 0
        Return True
    End Function


    ''' <summary>
    ''' Initialize must run first, because it loads the fields from Shape and every later getter
    ''' reads those fields. The chain stops at the first False. Here only Initialize can fail, when
    ''' the shape carries no hole data, so the ByRef outputs are then left untouched.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, _
                                ByRef OuterDiameter As Double, ByRef TaperAngle As Double, _
                                ByRef ThreadLength As Double, ByRef OffsetDistance As Double, _
                                ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, _
                                ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean

        Dim bRes As Boolean = True
        If bRes Then bRes = IC2DProjectedThreads_Initialize(Shape)
        If bRes Then bRes = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If bRes Then bRes = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If bRes Then bRes = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If bRes Then bRes = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If bRes Then bRes = IC2DProjectedThreads_GetIsHole(IsHole)
        If bRes Then bRes = IC2DProjectedThreads_GetTaperProjection(TaperProjection)
        Return bRes
    End Function

    ''' <summary>
    ''' Passes the stored taper angle on in degrees, without conversion.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean
        Angle = m_dblTaperAngle
        Return True
    End Function
    Public Overrides Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean
        ' Only a hole with a taper angle projects a taper.
        If m_dblTaperAngle = 0 Then
            TaperProjection = False
        Else
            TaperProjection = True
        End If

        Return True
    End Function

    ''' <summary>
    ''' The thread direction is fixed along negative Z, whatever the shape's orientation.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean
        VecX = 0
        VecY = 0
        VecZ = -1
        Return True
    End Function

    ''' <summary>
    ''' Starts from 3 and adds 64 only for a non-zero bottom angle. For example, an angle of 118
    ''' gives 67 and a flat bottom gives 3.
    ''' </summary>
    Public Overrides ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        Get
            Dim lFlags As Integer = 0
            'Imposto la profondita' del foro
            lFlags = 3
            'Se l'angolo è diverso da zero imposto makebottomangle
            If Not (m_dblAngPunta = 0) Then lFlags = lFlags Or 64

            IC2DProjectedThreads_HoleInformationFlags = lFlags
        End Get
    End Property


    ''' <summary>
    ''' Reloads all fields from Shape. The drawing-environment check is best effort: any failure
    ''' reaching the application or its environment manager leaves m_bPlacingOnICD False. The shape
    ''' is kept for a later timer tick only when the data loaded.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean

        If GetHoleData(Shape) Then
            m_bPlacingOnICD = False
            Dim obj As Object = Shape.application
            Dim IronApp As IZBaseApp = Nothing
            Try
                IronApp = obj.ZIronCADApp
                Try
                    If IronApp.EnvironmentMgr.ActiveEnvironment.EnvType = eZEnvType.Z_ENV_DRAWING Then
                        m_bPlacingOnICD = True
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception
            End Try
            m_objIShapeHole = Shape
            Return True
        Else

            Return False
        End If
    End Function
    ''' <summary>
    ''' lFlags starts at 0, so without taper the result depends only on the stored flags. With a
    ''' non-zero taper and stored flags of 3, the result is 3 | 8 | 4 = 15.
    ''' </summary>
    Public Overrides ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        Get
            Dim lFlags As Integer
            If (Not (m_dblTaperAngle = 0)) Then
                lFlags = m_lDwgTransferFlags Or 8
            End If

            ' Bit 2 in the stored transfer flags adds bit 4 to the result, so a stored 3 gives 7.
            ' Otherwise the stored flags are returned with any taper bit, so 1 stays 1 without taper.
            If (m_lDwgTransferFlags And 2) Then
                lFlags = lFlags Or m_lDwgTransferFlags Or 4
            Else
                lFlags = lFlags Or m_lDwgTransferFlags
            End If
            Return lFlags
        End Get
    End Property

    ''' <summary>
    ''' Opens the hole dialog to edit an existing shape, owned by the application's main window. The
    ''' application object is looked up first as ZIronCADApp and then as ZInovateApp, and each
    ''' failure is ignored.
    ''' </summary>
    Public Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)
        Dim oKey As New IPROMain.IPROLic
        Dim lValue As Long = 0
        Dim lRest As Long = 0
        Dim bLicFound As Boolean = False
        Dim obj As Object = objShapeHole.application
        Dim IronApp As IZBaseApp = Nothing
        Try
            IronApp = obj.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If IronApp Is Nothing Then
                IronApp = obj.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        Dim iProc As Integer = IronApp.GetProcessID

        Dim objGetPane As New IPROGetICOpenDialogs.GetICOpenWindows

        ' Double-clicks are ignored while any other dialog of the same process is open.
        If Not objGetPane.AreAllDialogsClosed(iProc) Then
            Exit Sub

        End If

        ' In the add-in branch, only the two listed results count as a licence found; any other
        ' result leaves bLicFound False. The other branch reads a licence file from the
        ' application folder silently and accepts it only when the returned value minus the rest
        ' equals a fixed constant.
        If oKey.IsIronCADAddinVersion Then
            oKey.SilentMode = False
            Select Case oKey.VerifyIronCADAddInLicense(IronApp)
                Case IPROMain.IPROLic.LicenseAddinType.EXPIRED_ADDIN_LICENSE_FILE_FOUND
                    bLicFound = True
                Case IPROMain.IPROLic.LicenseAddinType.UPDATED_ADDIN_LICENSE_FILE_FOUND
                    bLicFound = True
            End Select
        Else
            oKey.SilentMode = True
            lValue = oKey.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lRest)

            If (lValue - lRest) = 15061985 Then
                bLicFound = True
            Else
                bLicFound = False
            End If
        End If

        Dim oDlg As New dlgHoles
        oDlg.IZBaseApp = IronApp
        oDlg.ShapeHole = objShapeHole
        oDlg.OnEdit = True
        ' The dialog is told the licence expired whenever neither check found a licence.
        oDlg.LicenseExpired = (Not (bLicFound))

        Dim hwnd As Integer

        obj = objShapeHole.application

        ' The application's window handle is wrapped so it can serve as the owner passed to Show.
        hwnd = obj.hwnd
        Dim oWindow As Win32HWNDWrapper
        oWindow = New Win32HWNDWrapper(hwnd)

        oDlg.Show(oWindow)

    End Sub
    ''' <summary>
    ''' Reads the shape under an update lock from Utils, which the Finally releases even if reading
    ''' throws. A follow-up is scheduled only for threaded holes or holes with a colour to apply.
    ''' Every exception, including one raised before the lock is taken, is swallowed.
    ''' </summary>
    Public Sub PostUpdate(ByVal shape As Object)

        Try
            If shape Is Nothing Then Return
            If Utils.CanUpdate(shape) = False Then Return
            Utils.IncrementUpdateLocks()

            Dim bUpdate As Boolean = False
            Try
            m_objIShapeHole = shape
            If GetHoleData(shape) Then
                If (m_bIsThread Or (m_bApplyColor And m_strHoleColorInfo <> "")) Then bUpdate = True
            End If

            Finally
                Utils.DecrementUpdateLocks()
            End Try

            If bUpdate Then
                ' A one-shot timer: AutoReset False makes it fire once, after 100 ms.
                ' System.Timers.Timer raises Elapsed on a thread-pool thread, so the work runs
                ' after this call has returned.
                Dim tUpdate As New System.Timers.Timer(100)
                AddHandler tUpdate.Elapsed, AddressOf OnTimedEvent
                tUpdate.Enabled = True
                tUpdate.AutoReset = False

            End If


        Catch ex As Exception

        End Try

    End Sub

    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim objShapeHole As Object = System.Threading.Interlocked.Exchange(m_objIShapeHole, Nothing)
        If (Not (objShapeHole Is Nothing)) Then
            ' A fresh instance does the work, so the reload inside UpdateThread does not overwrite
            ' this instance's fields. Only the shape stored last is processed, and taking it and
            ' clearing it in one step makes a later tick without a new PostUpdate do nothing.
            Dim oRoute As New HoleSimple
            oRoute.UpdateThread(objShapeHole)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the fields from Shape, then draws the thread image only for threaded holes with
    ''' positive depth. The radius is (D - P) / 2 plus L · tan(taper). For example, D = 10, P = 1.5,
    ''' L = 20 and a taper of 1° give 4.25 + 20 · 0.017455 ≈ 4.599. Plain holes get the colour
    ''' instead, when one is set.
    ''' </summary>
    Public Sub UpdateThread(ByVal Shape As Object)
        Dim dblT As Double
        If GetHoleData(Shape) Then
            If m_bIsThread Then
                If m_dblL > 0 Then
                    If Not (m_dblTaperAngle = 0) Then
                        dblT = m_dblL * Math.Tan(m_dblTaperAngle * (Math.PI / 180))
                        Utils.SetThreadImageNEW(Shape, (m_dblD - m_dblP) / 2 + dblT, 0.01, m_dblP)
                    Else
                        Call Utils.SetThreadImageNEW(Shape, (m_dblD - m_dblP) / 2, 0.01, m_dblP)
                    End If
                End If
            Else
                If m_bApplyColor = True And m_strHoleColorInfo <> "" Then Utils.SetHoleColor(Shape, m_strHoleColorInfo)
            End If

        End If


    End Sub
    ''' <summary>
    ''' Acts only on through holes. It measures the current through-hole height, converts it from
    ''' page units through centimetres to millimetres or inches, and saves it only when it is
    ''' positive and differs from the stored depth. The thread depth is set equal to the new depth
    ''' and the profile is rebuilt. Only this shape is rewritten, not its links, and all exceptions
    ''' are swallowed.
    ''' </summary>
    Public Sub Update(ByVal shape As Object)
        Try
            'Legge tutti i dati dalla shape
            If GetHoleData(shape) = True Then
                'Se e' foro passante aggiorno la lunghezza del foro
                If m_bIsThrough Then
                    Dim dblL As Double = Utils.GetThroughHoleHeight(shape)
                    Dim UP As New ICAOCommon.UnitUtils

                    'IC restituisce tutti i valori in MM quindi bisogna convertirli alla fine se stampo
                    'su quota in INCH (07-11-2014)
                    If m_bIsImperial = False Then
                        dblL = UP.ConvertUnits(shape.Page, dblL, ICAOCommon.UnitUtils.ICUnit.ICPage, ICAOCommon.UnitUtils.ICUnit.ICCentimeter)
                        dblL = UP.ConvertUnits(shape.Page, dblL, ICAOCommon.UnitUtils.ICUnit.ICCentimeter, ICAOCommon.UnitUtils.ICUnit.ICMillimeter)
                    Else
                        dblL = UP.ConvertUnits(shape.Page, dblL, ICAOCommon.UnitUtils.ICUnit.ICPage, ICAOCommon.UnitUtils.ICUnit.ICCentimeter)
                        dblL = UP.ConvertUnits(shape.Page, dblL, ICAOCommon.UnitUtils.ICUnit.ICCentimeter, ICAOCommon.UnitUtils.ICUnit.ICInch)
                        ' In inch mode the converted height is raised by 0.0001 before it is
                        ' compared and stored.
                        dblL = dblL + 0.0001
                    End If

                    'modifica 14-05-09 per bug pertubazioni e arrotondamenti ai decimali
                    If dblL > 0 Then
                        ' An exact comparison: any difference at all, even from rounding, triggers
                        ' a profile rebuild and a save.
                        If dblL <> m_dblL Then
                            m_dblL = dblL
                            m_dblLF = m_dblL
                            'Aggiorno profondita' e colore della dima
                            '(18-07-05) Aggiunto UpdateProfileDimensions
                            setProfileDimensions(shape)
                            'Salvo la profondita' nello shape
                            SetHoleData(shape)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns Nothing for a missing part. Otherwise it adds a hole shape to the part's first shape
    ''' collection, sets its solid operation to cut and builds it from the current fields. Those
    ''' fields must be set through the properties beforehand, because UpdateShape does not reload
    ''' them.
    ''' </summary>
    Public Function CreateInPart(ByVal objPart As Object) As Object
        CreateInPart = Nothing
        If objPart Is Nothing Then Exit Function
        Dim Item As Object = objPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_ShapeCollection).Item(1)
        'Mi assicuro che ICAD mi restituisca un hole shape 
        Dim objIShape As Object = Item.Shapes(IronCADCOMInterop.EyeShapeTypes.SHT_Hole).Add
        Dim objSolidComp As Object = objIShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Solid).Item(1)
        objSolidComp.Variable(IronCADCOMInterop.EyeSolidComponentVariables.SCV_Operation) = IronCADCOMInterop.EyeShapeOperationTypes.SHP_OP_Cut
        UpdateShape(objIShape)
        CreateInPart = objIShape
    End Function
    ''' <summary>
    ''' Shapes whose stored setup version is below 6 are first rebuilt, together with each link,
    ''' using the current diameter and depth. Str always uses a period and puts a leading space
    ''' before positive numbers. So a threaded metric hole with D = 10 and P = 1.5 is named "Hole
    ''' M10x1.5", an untrimmed plain D = 8 gives "Hole  8", and an imperial hole with D = 1 and 8
    ''' threads per inch gives "Hole1x8".
    ''' </summary>
    Public Sub UpdateShape(ByVal objIShape As Object)
        Dim bIsOldVersion As Boolean = False
        'Leggo la versione del setup
        If Utils.getHoleVersion(objIShape) < 6 Then
            'se versione < 6, la aggiorno
            bIsOldVersion = True
        End If
        'Aggiorno la versione del setup

        If bIsOldVersion Then
            'Aggiorno la versione delle shapes (14-03-2006)
            Utils.CreateHoleNewVersion(objIShape, m_dblD, m_dblL)
            Dim links As Object = objIShape.Links
            Dim nLinks As Long = links.Count
            Dim i As Long = 1
            While i <= nLinks
                Dim objTemp As Object = links.Item(i)
                Utils.CreateHoleNewVersion(objTemp, m_dblD, m_dblL)
                i = i + 1
            End While
        End If
        'Setto il nome delle shapes
        Dim strShapeName As String
        If isThread = False Then
            If m_bTypeGAS = False Then
                strShapeName = "Hole " & Str(m_dblD)
            Else
                strShapeName = "Hole " & m_strGAS
            End If
        Else
            'supporto mis inglesi 07-11-2014
            If m_bIsImperial = False Then
                If m_bTypeGAS = False Then
                    If m_dblP >= 1 Then
                        strShapeName = "Hole M" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_dblP))
                    Else
                        strShapeName = "Hole M" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_dblP))
                    End If
                Else
                    If m_dblP >= 1 Then
                        strShapeName = "Hole G" & Trim(m_strGAS) & "x" & Trim(Str(m_dblP))
                    Else
                        strShapeName = "Hole G" & Trim(m_strGAS) & "x" & Trim(Str(m_dblP))
                    End If
                End If
            Else
                strShapeName = "Hole" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_iThreadPerInch))
            End If
        End If

        Call Utils.SetShapeAndLinkNames(objIShape, strShapeName)

        '(18-07-05)
        Call setProfileDimensions(objIShape)

        ' The profile of the shape and of each link is resized before the data is saved, so the
        ' stored values and the geometry match.
        Dim cLinks As Object, cL As Long, cL2 As Long, Ci As Long
        cLinks = objIShape.Links
        cL = cLinks.Count
        cL2 = 1
        While cL2 <= cL
            Dim links As Object = cLinks.Item(cL2)
            Call setProfileDimensions(links)
            cL2 = cL2 + 1
        End While

        'Salvo come dati shapehole
        SetHoleData(objIShape)

        ' Each link gets the same data as the shape, including the component ID already resolved
        ' for the shape.
        cLinks = objIShape.Links
        cL = cLinks.Count
        cL2 = 1
        While cL2 <= cL
            Dim links As Object = cLinks.Item(cL2)
            SetHoleData(links)
            cL2 = cL2 + 1
        End While

        'Setto il comportamento (09-07-2005: aggiunto setShapesBehavior)
        Utils.SetShapeBehavior(objIShape, CLASS_ID)
        ' The behaviour is tied to CLASS_ID so the platform routes later events on these shapes to
        ' this class. The collection fetched here is reused below for the thread and colour
        ' passes.
        cLinks = objIShape.Links
        cL = cLinks.Count
        cL2 = 1
        While cL2 <= cL
            Dim links As Object = cLinks.Item(cL2)
            Utils.SetShapeBehavior(links, CLASS_ID)
            cL2 = cL2 + 1
        End While

        'Aggiorno texture della dima
        objIShape.Page.Update()

        ' Old thread images are cleared on the shape and all its links before UpdateThread draws
        ' new ones. UpdateThread reloads this instance's fields from each object, which at this
        ' point hold the values just saved.
        If m_bIsThread Then
            'eseguo il resetThreadImage solo sulla shape ed i link (03-03-08)
            Utils.ResetThreadImageNEW(objIShape)
            Ci = cLinks.Count

            Dim i As Long
            i = 1
            While i <= Ci
                Utils.ResetThreadImageNEW(cLinks.Item(i))
                i = i + 1
            End While
            Call UpdateThread(objIShape)
            Ci = cLinks.Count
            cL2 = 1
            While cL2 <= Ci
                Dim links As Object = cLinks.Item(cL2)
                Call UpdateThread(links)
                cL2 = cL2 + 1
            End While
        Else

            ' The colour goes to the shape and every link. A plain hole without colour has any
            ' earlier thread image cleared instead.
            If m_bApplyColor = True And m_strHoleColorInfo <> "" Then
                Utils.SetHoleColor(objIShape, m_strHoleColorInfo)
                Ci = cLinks.Count
                Dim i As Long
                i = 1
                While i <= Ci
                    Utils.SetHoleColor(cLinks.Item(i), m_strHoleColorInfo)
                    i = i + 1
                End While
            Else
                'eseguo il resetThreadImage solo sulla shape ed i link
                Utils.ResetThreadImageNEW(objIShape)
                Ci = cLinks.Count
                Dim i As Long
                i = 1
                While i <= Ci
                    Utils.ResetThreadImageNEW(cLinks.Item(i))
                    i = i + 1
                End While

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the shape's data loaded into the fields. Otherwise it ends without
    ''' assigning a result, so it returns the default, False.
    ''' </summary>
    Public Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean

        If GetHoleData(objShape) Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' Works only when the shape has both a parameters component and stored hole data, and then
    ''' returns True.
    ''' </summary>
    Public Function SetHoleByParameters(ByVal objShape As Object) As Boolean
        ' Needs a parameters component and stored hole data, then copies the named parameters into
        ' the fields and rebuilds with UpdateShape. DiaM, L, td and p are applied only when
        ' positive, and DiaM also replaces the code with its text using a period. The parameters a
        ' and g are always applied, so when either is missing it resets to zero.
        Dim dDiam, dLength, dAngle, dTaper, dThreadDepth, dPitch As Double
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Parameters).Count > 0 Then


            If GetHoleData(objShape) Then

                GetParamInShape(objShape, "DiaM", dDiam)
                If dDiam > 0 Then
                    m_dblD = dDiam
                    m_strCodice = m_dblD.ToString.Replace(",", ".")
                End If

                GetParamInShape(objShape, "L", dLength)
                If dLength > 0 Then
                    m_dblL = dLength
                End If

                GetParamInShape(objShape, "a", dAngle)
                m_dblAngPunta = dAngle

                GetParamInShape(objShape, "g", dTaper)
                m_dblTaperAngle = dTaper


                GetParamInShape(objShape, "td", dThreadDepth)
                If dThreadDepth > 0 Then
                    m_dblLF = dThreadDepth
                End If

                GetParamInShape(objShape, "p", dPitch)
                If dPitch > 0 Then
                    m_dblP = dPitch
                End If

                UpdateShape(objShape)
                Return True
            End If

        End If

    End Function

    ''' <summary>
    ''' Looks up a parameter by name, ignoring case, in the shape's first parameters component. It
    ''' returns the parameter's index and fills the value and the expression text, or returns -1 and
    ''' leaves both untouched when no parameter matches or there is no parameters component.
    ''' </summary>
    Private Function GetParamInShape(ByVal objShape As Object, ByVal strParName As String, Optional ByRef dValue As Double = 0, Optional ByRef dExpression As String = "") As Long
        'Leggo tutti gli shphole del cilindro
        Dim Item As Object
        Dim iParam As Long
        Dim i As Integer


        GetParamInShape = -1

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Parameters).Count > 0 Then
            Item = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Parameters).Item(1)

            For i = 1 To Item.NumberOfParameters
                iParam = Item.GetParameterAt(i)
                If Item.ParameterName(iParam).ToString.ToLower = strParName.ToLower Then
                    dExpression = Item.ParameterExpression(iParam)
                    dValue = Item.ParameterValue(iParam)
                    GetParamInShape = iParam
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Rewrites the seven vertices of the hole's sketch profile. The first index of Variable
    ''' selects the radial coordinate or the depth coordinate, and depth runs negative. The sketch
    ''' used is the first one whose Construction is not 2, 4 or 8, or that has more than six curves;
    ''' if none matches, the last one examined is used. All lengths are first converted from
    ''' millimetres or inches to page units.
    ''' </summary>
    Private Sub setProfileDimensions(ByVal objShape As Object)


        Dim Item As Object
        Dim Prof As Object = Nothing
        Dim objShapeHole As Object

        Item = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_SolidFeature).Item(1)
        'Componente Hole
        objShapeHole = Item.Profile


        Dim i As Integer = 1

        Dim lNCurve As Integer = objShapeHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_BaseSketch3D).Count


        While i <= lNCurve
            'Leggo il profilo del cilindro (Solo il profilo esterno)
            Prof = objShapeHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_BaseSketch3D).Item(i)

            If (Prof.Construction <> 2 And Prof.Construction <> 4 And Prof.Construction <> 8) Or _
                Prof.NumberOfCurves > 6 Then
                Exit While
            End If
            i = (i + 1)

        End While

        'Calcolo posizione e dimensioni foro
        Dim dblL, dblD, dblP, dblHToll, dblA, dblB, dblC, dblLCone As Double
        Dim GlobalUtils As New ICAOCommon.UnitUtils

        'IC restituisce tutti i valori in MM quindi bisogna convertirli alla fine se stampo
        'su quota in INCH (07-11-2014)
        If m_bIsImperial = False Then
            dblD = GlobalUtils.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICPage)
            dblA = GlobalUtils.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICPage)
            dblC = GlobalUtils.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICPage)
            dblB = GlobalUtils.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICPage)
            dblP = GlobalUtils.ConvertUnits(objShape.page, m_dblHToll, ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICPage)
        Else
            dblD = GlobalUtils.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.ICInch, ICAOCommon.UnitUtils.ICUnit.ICPage)
            dblA = GlobalUtils.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.ICInch, ICAOCommon.UnitUtils.ICUnit.ICPage)
            dblC = GlobalUtils.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.ICInch, ICAOCommon.UnitUtils.ICUnit.ICPage)
            dblB = GlobalUtils.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.ICInch, ICAOCommon.UnitUtils.ICUnit.ICPage)
            dblP = GlobalUtils.ConvertUnits(objShape.page, m_dblHToll, ICAOCommon.UnitUtils.ICUnit.ICInch, ICAOCommon.UnitUtils.ICUnit.ICPage)

        End If

        ' The radius is (D + HToll) / 2 for plain holes and (D - P) / 2 for threaded ones. For
        ' example, D = 10 and P = 1.5 give 4.25, in page units after conversion.
        If m_bIsThread = False Then
            dblL = (dblD + dblP) / 2
        Else
            dblL = (dblD - dblB) / 2
        End If
        ' The taper widens the top by depth · tan(angle), so vertices 1 to 3 lie at the radius
        ' plus this growth.
        If Not (m_dblTaperAngle = 0) Then
            'Calcolo effetto conicita'
            dblLCone = dblA * Math.Tan(m_dblTaperAngle * (Math.PI / 180))
        End If
        Prof.Variable(1, 0).Value = 0
        Prof.Variable(2, 0).Value = 0
        Prof.Variable(1, 1).Value = dblL + dblLCone
        Prof.Variable(2, 1).Value = 0
        Prof.Variable(1, 2).Value = Prof.Variable(1, 1).Value
        Prof.Variable(2, 2).Value = Prof.Variable(2, 1).Value
        Prof.Variable(1, 3).Value = Prof.Variable(1, 1).Value
        Prof.Variable(2, 3).Value = Prof.Variable(2, 1).Value
        If isThread = False Then
            Prof.Variable(1, 4).Value = Prof.Variable(1, 1).Value
            Prof.Variable(2, 4).Value = Prof.Variable(2, 1).Value
            Prof.Variable(1, 5).Value = dblL
            Prof.Variable(2, 5).Value = -dblA
        Else
            ' When the thread is shorter than the hole, vertex 4 sits at the thread depth at
            ' 0.9995 of the radius there, including taper over the unthreaded length, and vertex 5
            ' sits at full depth. When the two are equal, both vertices sit at the thread depth.
            If Not (m_dblL = m_dblLF) Then
                If Not (m_dblTaperAngle = 0) Then
                    dblLCone = (dblA - dblC) * Math.Tan(m_dblTaperAngle * (Math.PI / 180))
                    Prof.Variable(1, 4).Value = (dblL + dblLCone) * 0.9995
                    Prof.Variable(2, 4).Value = -dblC
                Else
                    Prof.Variable(1, 4).Value = dblL * 0.9995
                    Prof.Variable(2, 4).Value = -dblC
                End If
                Prof.Variable(1, 5).Value = dblL
                Prof.Variable(2, 5).Value = -dblA
            Else
                Prof.Variable(1, 4).Value = dblL
                Prof.Variable(2, 4).Value = -dblC
                Prof.Variable(1, 5).Value = dblL
                Prof.Variable(2, 5).Value = -dblC
            End If

        End If
        ' The variable is reused here for the cone tip height, radius / tan(angle / 2). For
        ' example, a radius of 4.25 and 118° give 4.25 / tan 59° ≈ 2.554, and vertex 6 then lies
        ' on the axis at -(depth + tip).
        dblP = 0
        'Calcolo profondita' base punta conica
        If (m_dblAngPunta > 0) Then
            dblP = dblL / Math.Tan((m_dblAngPunta * (Math.PI / 180)) / 2)
        End If
        Prof.Variable(1, 6).Value = 0
        Prof.Variable(2, 6).Value = -(dblA + dblP)

    End Sub
    ''' <summary>
    ''' Uses the first generic component, creating it if there is none. Text index 0 and value index
    ''' 0 get fixed markers, text index 1 the class name, and value index 1 the value 1 that
    ''' GetHoleData requires. Booleans are stored with CInt, which turns True into -1; GetHoleData
    ''' reads any non-zero value back as True.
    ''' </summary>
    Private Sub SetHoleData(ByVal objShape As Object)

        Dim Item As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Generic).Count = 0 Then
            Item = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Generic).Add
        Else
            Item = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Generic).Item(1)
        End If


        ' A zero ID is first taken from the component. A new ID is generated only when the
        ' component has none either, so an existing identity survives re-saving.
        If m_lngCompID = 0 Then
            m_lngCompID = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 2).Value
            'Creo l'ID della shape
            If m_lngCompID = 0 Then
                m_lngCompID = Utils.GenerateUniqueID
            End If
        End If

        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 0).Value = "IronPRO"
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 0).Value = 2009
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 1).Value = "HoleSimple"
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 2).Value = ""
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 0).Value = 2009
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 1).Value = 1
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 2).Value = CDbl(m_lngCompID)
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 3).Value = CInt(m_bTypeGAS)
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 4).Value = m_iTypeThread
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 5).Value = m_iTypeToll
        'Per il reload
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 19).Value = m_dblTaperAngle
        ' Value index 6 encodes the hole type: 3 for threaded with callout, 1 for threaded
        ' without, 0 for plain. GetHoleData relies on exactly these values. Index 11 holds the
        ' thread depth for threaded holes but the depth for plain ones, and index 12 holds the
        ' pitch or HToll.
        If m_bIsThread = True Then
            If m_bCallout Then
                Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 6).Value = 3
            Else
                Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 6).Value = 1
            End If
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 6).Value = m_strCallout
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 11).Value = m_dblLF
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 12).Value = m_dblP
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 9).Value = m_dblL
        Else
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 6).Value = 0
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 6).Value = ""
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 11).Value = m_dblL
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 12).Value = m_dblHToll
        End If
        ' The ray-test count is stored as text only for through holes; blind holes get an empty
        ' text, which Val reads back as 0.
        If m_bIsThrough Then
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 7).Value = 1
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 7).Value = Str((m_MaxHitNumberInRayTest))
        Else
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 7).Value = 0
            Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 7).Value = ""
        End If
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 8).Value = m_dblAngPunta
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 10).Value = m_dblD
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 13).Value = m_strNorma
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 14).Value = m_strCodice
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 15).Value = m_strDataFile

        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 25).Value = CInt(m_bCallP)
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 26).Value = CInt(m_bCallTd)
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 27).Value = CInt(m_bCallH)
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 28).Value = CInt(m_bCallD1)
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 29).Value = CInt(m_bCallC)

        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 50).Value = CInt(m_bIsImperial)
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 51).Value = m_iThreadPerInch

        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 52).Value = CInt(m_bApplyColor)
        Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 52).Value = m_strHoleColorInfo

    End Sub

    'MODIFICA 08/01/2009 adeguata a IC14GOLD
    Private Function GetHoleData(ByVal objShape As Object) As Boolean
        ' Returns False and leaves every field unchanged unless the first generic component has 1
        ' in value index 1. Otherwise it loads each field from the indices SetHoleData writes. For
        ' threaded holes, the raw value index 6 becomes the transfer flags, and callout is on only
        ' when that value is exactly 3. For plain holes, the callout is cleared and index 12 fills
        ' both the pitch and HToll.
        GetHoleData = False
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Generic).Count > 0 Then
            Dim Item As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Generic).Item(1)
            If Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 1).Value = 1 Then
                m_lngCompID = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 2).Value
                m_bTypeGAS = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 3).Value
                m_iTypeThread = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 4).Value
                m_iTypeToll = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 5).Value
                'Per il reload
                m_dblTaperAngle = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 19).Value
                If Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 6).Value > 0 Then
                    m_bIsThread = True
                    'Salvo il COMPONENT TRANSFER FLAGS
                    m_lDwgTransferFlags = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 6).Value

                    If Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 6).Value = 3 Then
                        m_bCallout = True
                    Else
                        m_bCallout = False
                    End If

                    m_strCallout = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 6).Value
                    m_dblLF = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 11).Value
                    m_dblP = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 12).Value
                    m_dblL = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 9).Value
                Else
                    m_bIsThread = False
                    m_bCallout = False
                    m_strCallout = ""
                    m_dblL = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 11).Value
                    m_dblP = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 12).Value
                    m_dblHToll = m_dblP
                End If
                m_bIsThrough = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 7).Value
                m_MaxHitNumberInRayTest = Val(Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 7).Value)
                m_dblAngPunta = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 8).Value
                m_dblD = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 10).Value
                m_strNorma = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 13).Value
                m_strCodice = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 14).Value
                m_strDataFile = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 15).Value
                m_bCallP = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 25).Value
                m_bCallTd = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 26).Value
                m_bCallH = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 27).Value
                m_bCallD1 = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 28).Value
                m_bCallC = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 29).Value
                m_bIsImperial = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 50).Value
                m_iThreadPerInch = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 51).Value
                m_strHoleColorInfo = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Text, 52).Value
                m_bApplyColor = Item.Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 52).Value
                Return True
            End If
        End If

    End Function

End Class
