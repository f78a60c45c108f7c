' Supplies a boss thread's data to the host's 2D projected-thread interface and starts the thread
' dialog when a circular edge is dropped on. A drop runs OnDragDropCreateBossThread, which does
' the licence check. BossDropAfterLicence then stores the hit edge's geometry and shows
' dlgBossThread1 with this object as its Boss. The dialog fills the fields through the public
' properties. Later, GetProjectedThreadInformation calls Initialize to store the shape and its
' page, then reads diameters, length, offset and direction from those fields. m_objIShape must be
' set before GetDiameters or GetPositionInformation run, because both read its page for unit
' conversion.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ICAOCommon
Imports IPROGetICOpenDialogs
Imports IPROMain

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths
#Disable Warning BC42376 ' Comentario XML no disponible para el elemento XML import
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

<Guid("DE33A837-FD95-11D4-85CB-00E08110F9CF"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("BossThread.PShape")> _
Partial Public Class PShape
    Inherits IC2DProjectedThreads

    'INPROBOSSHAPELib ' Automation Object property variables to hold the values

    Private m_dblD As Double 'Ø 
    ''' <summary>
    ''' Thread length; GetPositionInformation reports it as the projected thread length.
    ''' </summary>
    Private m_dblL As Double 'Length
    ''' <summary>
    ''' Pitch. On an inch page GetDiameters treats a nonzero value as threads per inch.
    ''' </summary>
    Private m_dblP As Double
    ''' <summary>
    ''' Chamfer type, exposed as ChamferType.
    ''' </summary>
    Private m_intSm As Integer
    ''' <summary>
    ''' Diameter of the picked circular edge: twice its major radius, set at drop time.
    ''' </summary>
    Private m_dblEdge As Double 'Ø selected edge

    'NEW DIALOG!!!
    Private m_iThreadType As Integer
    ''' <summary>
    ''' Diameter as text; the callout uses it in place of the numeric diameter when the thread type
    ''' is above 0.
    ''' </summary>
    Private m_strThreadDiam As String
    '<--
    Private m_bPInCallout As Boolean
    ''' <summary>
    ''' Exposed as LengthInCallout; the callout text here is built without it.
    ''' </summary>
    Private m_bHInCallout As Boolean
    Private m_bCallout As Boolean
    ''' <summary>
    ''' Returned to the host through ProjectionFlags after a CInt narrowing.
    ''' </summary>
    Private m_lDwgTransferFlags As Long
    Private m_strCallout As String

    ''' <summary>
    ''' Centre and normal of the hit edge, copied from the drop hook in BossDropAfterLicence.
    ''' </summary>
    Private m_dCenterX As Double
    Private m_dCenterY As Double
    Private m_dCenterZ As Double
    Private m_dDirX As Double
    Private m_dDirY As Double
    Private m_dDirZ As Double

    '--> paar creare pocket in caso di importazione da 2D
    Private m_objPartSelected As Object  'Elemento di partenza per il comando
    ''' <summary>
    ''' Shape being projected, set by GetProjectedThreadInformation and Initialize; all unit
    ''' conversions use its page.
    ''' </summary>
    Private m_objIShape As Object 'Feature inserita nell'albero
    '<--


    '--> Cavia
    Private m_bCreateRunOut As Boolean
    ''' <summary>
    ''' Run-out length and diameter, exposed through RunOutLength and RunOutDiameter.
    ''' </summary>
    Private m_dLenRunOut As Double
    Private m_dDiamRunOut As Double
    Private m_dDg As Double
    Private m_dG1 As Double
    Private m_dG2 As Double
    Private m_dR As Double
    Private m_objRunOutIShape As Object
    '<-- Cavia

    '--> TEST TAPER
    Private m_dTaperAngle As Double
    '<-- TEST TAPER

    '--> Altre prop
    Private m_objPage As Object
    ''' <summary>
    ''' When True, GetDiameters and GetPositionInformation convert the stored pitch and length from
    ''' inches to millimetres.
    ''' </summary>
    Private m_bIsImperial As Boolean
    ''' <summary>
    ''' Standard prefix for the callout when the thread type is above 0; otherwise "M" is used.
    ''' </summary>
    Private m_strThreadLabel As String
    '<-- 
    Private m_iUnitLenght As Integer
    ''' <summary>
    ''' Cylinder length; added to dblLenROut to give the thread offset when iBossThreadType is
    ''' nonzero.
    ''' </summary>
    Public Property dblLenCyl As Double
    Public Property dblDiamCyl As Double
    ''' <summary>
    ''' Run-out length; added to dblLenCyl for the offset.
    ''' </summary>
    Public Property dblLenROut As Double
    Public Property dblDiamRout As Double
    Private m_bUserPitch As Boolean
    Private m_iThreadMode As Integer
    ''' <summary>
    ''' Nonzero means the thread starts after the cylinder and run-out. GetPositionInformation tests
    ''' it as a Boolean.
    ''' </summary>
    Public Property iBossThreadType As Integer
    Private m_iBossShapeID As Integer
    Private m_iRunoutShapeID As Integer

    ''' <summary>
    ''' Set to True when the page length unit is feet-inches, inches or inches in 32nds. No code
    ''' here sets it back to False.
    ''' </summary>
    Private m_bIsEnglisUnit As Boolean

#Region "ClassicADD"

    Public Property EnglishUnit() As Boolean
        Get
            Return m_bIsEnglisUnit
        End Get
        Set(ByVal value As Boolean)
            m_bIsEnglisUnit = value
        End Set
    End Property

    'TEST!!!
    Private Const CLASS_ID As String = "{DE33A837-FD95-11D4-85CB-00E08110F9CF}" 'classID!!!
    ''' <summary>
    ''' Name of the thread texture image file.
    ''' </summary>
    Private Const FILE_THREAD_TEXTURE As String = "3iaoftt.jpg"
    '<-- End Boss shape

    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' True when Initialize finds the active environment is a drawing; the callout then keeps a
    ''' trailing " x ".
    ''' </summary>
    Private m_bPlacingOnICD As Boolean

    ReadOnly Property IZBaseApp() As Object
        Get
            Return m_cIZBaseApp
        End Get
    End Property

#End Region    ' CLASSICAD
    ReadOnly Property Page() As Object
        Get
            Return m_objPage
        End Get
    End Property

    Public Property ThreadLabel() As String
        Get
            Return m_strThreadLabel
        End Get
        Set(ByVal Value As String)
            m_strThreadLabel = Value
        End Set
    End Property

    Public Property ThreadMode() As Integer
        Get
            Return m_iThreadMode
        End Get
        Set(ByVal Value As Integer)
            m_iThreadMode = Value
        End Set
    End Property

    Public Property TaperAngle() As Double
        Get
            Return m_dTaperAngle
        End Get
        Set(ByVal Value As Double)
            m_dTaperAngle = Value
        End Set
    End Property

    'NEW DIALOG!!!

    Public Property ThreadType() As Integer
        Get
            Return m_iThreadType
        End Get
        Set(ByVal Value As Integer)
            m_iThreadType = Value
        End Set
    End Property

    Public Property ThreadValue() As String
        Get
            Return m_strThreadDiam
        End Get
        Set(ByVal Value As String)
            m_strThreadDiam = Value
        End Set
    End Property
    '<--

    Public Property Diameter() As Double
        Get
            Return m_dblD
        End Get
        Set(ByVal Value As Double)
            m_dblD = Value
        End Set
    End Property

    Public Property DiameterSelEdge() As Double
        Get
            Return m_dblEdge
        End Get
        Set(ByVal Value As Double)
            m_dblEdge = Value
        End Set
    End Property

    Public Property Length() As Double
        Get
            Return m_dblL
        End Get
        Set(ByVal Value As Double)
            m_dblL = Value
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
    Public Property ChamferType() As Integer
        Get
            Return m_intSm
        End Get
        Set(ByVal Value As Integer)
            m_intSm = Value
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
    Public Property PitchInCallout() As Boolean
        Get
            Return m_bPInCallout
        End Get
        Set(ByVal Value As Boolean)
            m_bPInCallout = Value
        End Set
    End Property
    Public Property LengthInCallout() As Boolean
        Get
            Return m_bHInCallout
        End Get
        Set(ByVal Value As Boolean)
            m_bHInCallout = Value
        End Set
    End Property
    Public Property Callout() As String
        Get
            Return m_strCallout
        End Get
        Set(ByVal Value As String)
            m_strCallout = Value
        End Set
    End Property


    ' Get Precision property
    Public ReadOnly Property Precision() As Integer
        Get
            Try
                ' Any exception, for example when no part was selected yet, makes the precision
                ' default to 2.
                Precision = Int(m_objPartSelected.application.DialogPrecision)
            Catch ex As Exception
                Precision = 2
            End Try
        End Get
    End Property


    Public Property CreateRunOut() As Boolean
        Get
            Return m_bCreateRunOut
        End Get
        Set(ByVal Value As Boolean)
            m_bCreateRunOut = Value
        End Set
    End Property

    Public Property RunOutLength() As Double
        Get
            Return m_dLenRunOut
        End Get
        Set(ByVal Value As Double)
            m_dLenRunOut = Value
        End Set
    End Property

    Public Property RunOutDiameter() As Double
        Get
            Return m_dDiamRunOut
        End Get
        Set(ByVal Value As Double)
            m_dDiamRunOut = Value
        End Set
    End Property

    Public Property Dg() As Double
        Get
            Return m_dDg
        End Get
        Set(ByVal Value As Double)
            m_dDg = Value
        End Set
    End Property
    Public Property G1() As Double
        Get
            Return m_dG1
        End Get
        Set(ByVal Value As Double)
            m_dG1 = Value
        End Set
    End Property
    Public Property G2() As Double
        Get
            Return m_dG2
        End Get
        Set(ByVal Value As Double)
            m_dG2 = Value
        End Set
    End Property
    Public Property R() As Double
        Get
            Return m_dR
        End Get
        Set(ByVal Value As Double)
            m_dR = Value
        End Set
    End Property
    Public ReadOnly Property IShape() As Object
        Get
            Return m_objIShape
        End Get
    End Property

    Public Property IsImperial() As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(ByVal Value As Boolean)
            m_bIsImperial = Value
        End Set
    End Property
    Public Property UnitLenght() As Integer
        Get
            Return m_iUnitLenght
        End Get
        Set(ByVal Value As Integer)
            m_iUnitLenght = Value
        End Set
    End Property

    Public Property IsUserPitch() As Boolean
        Get
            Return m_bUserPitch
        End Get
        Set(ByVal Value As Boolean)
            m_bUserPitch = Value
        End Set
    End Property


#Region "ICGProjThread"

    Public Overrides ReadOnly Property IC2DProjectedThreads_Callout() As String
        Get

            ' Get the callout of the threads
            ' Create and return the string
            ' i.e. M10 x 1.5

            Dim strFinalSize As String
            Dim strStandard As String
            Dim strSMode As String

            ' Metric defaults: "M" prefix, numeric diameter and no mode suffix.
            strFinalSize = CStr(m_dblD)
            strStandard = "M"
            strSMode = ""

            'TEST!!!
            If m_iThreadType > 0 Then
                strFinalSize = m_strThreadDiam
                strStandard = m_strThreadLabel
            End If

            ' Any mode above 0 adds the "SX" suffix.
            If m_iThreadMode > 0 Then
                strSMode = "SX"
            End If

            'IF STR DEL CALLOUT = 0 (NON DOVREBBE MAI ACCADERE =))
            If m_strCallout = "" Then
                ' Built once and stored. D = 10 and P = 1.5 give "M10 x 1.5". The Replace turns a
                ' culture decimal comma into a point, so "1,5" becomes "1.5".
                m_strCallout = strStandard & strFinalSize & " x " & m_dblP.ToString.Replace(",", ".")
            Else
                ' A callout without " x" is rebuilt from scratch. With D = 10 and mode 1 it
                ' becomes "M10 x SX". With mode 0 it becomes "M10", or "M10 x " when placing on a
                ' drawing.
                If Not (m_strCallout.Contains(" x")) Then
                    If strSMode = "" Then
                        If m_bPlacingOnICD Then
                            m_strCallout = strStandard & strFinalSize & " x "
                        Else
                            m_strCallout = strStandard & strFinalSize
                        End If
                    Else
                        m_strCallout = strStandard & strFinalSize & " x " & strSMode
                    End If
                Else
                    ' A callout that already holds " x" is kept, and a space plus the mode is
                    ' appended unless it already ends that way. With mode 0 only a trailing
                    ' space is added.
                    If Not m_strCallout.EndsWith(" " & strSMode) Then m_strCallout = m_strCallout & " " & strSMode
                End If

            End If


            ' The stored callout is returned, so each change above is kept for the next read.
            IC2DProjectedThreads_Callout = m_strCallout

        End Get
    End Property

    ''' <summary>
    ''' The outer diameter is the boss diameter and the inner diameter is that minus one pitch, both
    ''' converted from page units to system units. On a mm page, D = 10 and P = 1.5 give 10 and 8.5
    ''' before conversion.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean

        Dim objUtil As New UnitUtils
        Dim m_InnerDiameter As Double

        m_InnerDiameter = Me.Diameter
        ' Unit mode 1 means the diameter is stored in inches and is moved to millimetres first;
        ' 0.5 becomes 12.7.
        If m_iUnitLenght = 1 Then m_InnerDiameter = objUtil.ConvertUnits(m_objIShape.page, Me.Diameter, UnitUtils.ICUnit.icInches, UnitUtils.ICUnit.icMillimeters)

        Dim pgUnit As UnitUtils.ICUnit = objUtil.GetPageLengthUnits(m_objIShape.page)
        ' Checks the page unit on each call; an inch-type unit sets the English flag used for the
        ' pitch below.
        If pgUnit = UnitUtils.ICUnit.icFTin16s Or pgUnit = UnitUtils.ICUnit.icInches Or pgUnit = UnitUtils.ICUnit.icInches32s Then m_bIsEnglisUnit = True
        Dim dPitch As Double = Me.m_dblP
        If m_bIsEnglisUnit AndAlso Me.m_dblP <> 0 Then

            ' On an inch page the pitch is taken as threads per inch and turned into a lead in
            ' page units: P = 20 gives 1/20 = 0.05 in. A pitch of 0 is kept as 0, as in mm, so
            ' the inner diameter is the outer one.
            dPitch = Utils.InchesToPageUnits(m_objIShape.page,
                                           1 / Me.m_dblP)
        End If


        ' The outer diameter uses the possibly converted diameter.
        OuterDiameter = GetValueInSystemUnits(m_objIShape.page, m_InnerDiameter)


        Dim Units As Long = objUtil.GetPageLengthUnits(m_objIShape.Page)
        If (m_bIsImperial) Then Me.m_dblP = objUtil.ConvertUnits(m_objIShape.Page, Me.m_dblP, UnitUtils.ICUnit.icInches, UnitUtils.ICUnit.icMillimeters)
        ' Uses dPitch, which was computed before the stored pitch changed above.
        InnerDiameter = GetValueInSystemUnits(m_objIShape.Page, m_InnerDiameter - dPitch)
        Return True
    End Function

    ''' <summary>
    ''' Returning False tells the caller no hole data is offered; the ByRef arguments are left
    ''' unchanged.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean

        ' IMPORTANT: return false.

        Return False

    End Function

    ''' <summary>
    ''' A boss thread, so it always reports that it is not a hole and succeeds.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean

        ' Get if thread is a hole
        IsHole = False
        Return True

    End Function
    ''' <summary>
    ''' The length is the thread length. The offset is 0, or the cylinder plus run-out length when
    ''' iBossThreadType is nonzero: 5 and 2 give 7. Both are converted to system units.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean

        ' Get threads length and offset
        Dim Len01 As Double

        Dim dOffSet As Double
        dOffSet = 0

        ' The Integer is converted to Boolean, so any nonzero type, negative included, applies the
        ' offset.
        If Me.iBossThreadType Then dOffSet = (dblLenCyl + dblLenROut)

        Len01 = m_dblL

        Dim d As Double = 0
        Dim objUtil As New UnitUtils
        Dim units As Long = objUtil.GetPageLengthUnits(m_objIShape.page)
        ' Length stored in inches is moved to millimetres before the page-to-system conversion.
        If (m_bIsImperial) Then
            ' inch -> mm
            Len01 = objUtil.ConvertUnits(m_objIShape.Page, Len01, UnitUtils.ICUnit.icInches, UnitUtils.ICUnit.icMillimeters)
        End If


        'SMUSSO
        If m_intSm = 1 And iBossThreadType = 0 Then
        End If

        ' Converted through the shape's page, so m_objIShape must already be set.
        Length = GetValueInSystemUnits(m_objIShape.Page, Len01)

        OffsetDistance = GetValueInSystemUnits(m_objIShape.Page, dOffSet)

        Return True

    End Function

    ''' <summary>
    ''' Runs each query in order while the previous one returned True. The first False skips the
    ''' rest and is returned. The ByRef outputs of skipped steps keep whatever the caller passed in.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, _
                                                            ByRef InnerDiameter As Double, _
                                                            ByRef OuterDiameter As Double, _
                                                            ByRef TaperAngle As Double, _
                                                            ByRef ThreadLength As Double, _
                                                            ByRef OffsetDistance As Double, _
                                                            ByRef VecX As Double, _
                                                            ByRef VecY As Double, _
                                                            ByRef VecZ As Double, _
                                                            ByRef IsHole As Boolean, _
                                                            ByRef TaperProjection As Boolean) As Boolean

        Dim bSts As Boolean
        bSts = True

        ' Stored before Initialize, so the later steps have a page to convert with.
        m_objIShape = Shape
        ' Initialize loads the data through GetData before any value is read.
        If bSts = True Then bSts = IC2DProjectedThreads_Initialize(Shape)

        If bSts = True Then bSts = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If bSts = True Then bSts = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If bSts = True Then bSts = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If bSts = True Then bSts = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If bSts = True Then bSts = IC2DProjectedThreads_GetIsHole(IsHole)
        If bSts = True Then bSts = IC2DProjectedThreads_GetTaperProjection(TaperProjection)

        IC2DProjectedThreads_GetProjectedThreadInformation = bSts

    End Function

    ''' <summary>
    ''' Always reports a zero taper, whatever the TaperAngle property holds.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean

        Angle = 0
        Return True

    End Function

    ''' <summary>
    ''' Always reports no taper projection and succeeds.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean

        TaperProjection = False
        Return True

    End Function

    ''' <summary>
    ''' Always reports the +Z axis; the stored edge normal is not used here.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, _
                                                        ByRef VecY As Double, _
                                                        ByRef VecZ As Double) As Boolean
        VecX = 0
        VecY = 0
        VecZ = 1
        Return True
    End Function

    ''' <summary>
    ''' No hole information flags are set.
    ''' </summary>
    Public Overrides ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        Get
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' A Nothing shape returns False without loading data, which stops
    ''' GetProjectedThreadInformation.
    ''' </summary>
    Public Overrides Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean
        Dim bSts As Boolean
        ' must have this function
        bSts = True
        If Not Shape Is Nothing Then
            m_objIShape = Shape
            bSts = Me.GetData()

            'TEST!!!
            m_bPlacingOnICD = False
            ' The application is late-bound. If ZIronCADApp or the environment lookup throws, the
            ' exception is swallowed and m_bPlacingOnICD stays False.
            With Shape.application
                Dim PROApp As interop.ICApiIronCAD.IZBaseApp = Nothing
                Try
                    PROApp = .ZIronCADApp
                    Try

                        If PROApp.EnvironmentMgr.ActiveEnvironment.EnvType = interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING Then
                            m_bPlacingOnICD = True
                        End If
                    Catch

                    End Try
                Catch

                End Try


            End With
            '<-- 
        Else
            bSts = False
        End If
        IC2DProjectedThreads_Initialize = bSts

    End Function


    Public Overrides ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        Get
            ' The Long flags are narrowed with CInt; a value outside the Integer range would throw
            ' OverflowException.
            Return CInt(m_lDwgTransferFlags)
        End Get
    End Property

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Converts a value from the page's own length unit to the system setting unit. With a mm page
    ''' and a millimetre system setting, 10 stays 10.
    ''' </summary>
    Private Function GetValueInSystemUnits(ByVal objPage As Object, ByVal Value As Double) As Double
        Dim objUtil As New UnitUtils
        Dim units As Long = objUtil.GetPageLengthUnits(objPage)
        ' Debug.Print shows the same value in metres in debug builds only; it does not change the
        ' result.
        Debug.Print(objUtil.ConvertUnits(objPage, Value, units, UnitUtils.ICUnit.icMeters))

        GetValueInSystemUnits = objUtil.ConvertUnits(objPage, Value, units, UnitUtils.ICUnit.icSystemSetting)
        ' The utility object is created per call and released here.
        objUtil = Nothing
    End Function
#End Region

    'this method will be invoked by the 2Danalyzer command
    Public Sub OnDragDropCreateBossThread(ByVal pDragDropHook As Object)
        ' The licence object is released before the dialog step runs.
        Dim lLicense As IPROLic = New IPROLic
        Dim Version As Long = 0
        Dim LocalVer As Long = 0
        Dim bLicensed As Boolean = False


        '--> Controllo se aperta una finestra di dialogo
        Dim cIronCADApp = pDragDropHook.application
        ' Tries ZIronCADApp first, then ZInovateApp. Either lookup may throw, and those exceptions
        ' are ignored.
        m_cIZBaseApp = Nothing

        Try
            m_cIZBaseApp = cIronCADApp.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If (m_cIZBaseApp Is Nothing) Then
                m_cIZBaseApp = cIronCADApp.ZInovateApp
            End If

        Catch ex As Exception
        End Try

        ' The host process id is used to check for open dialogs. If any is open, the drop is
        ' ignored and no dialog is shown.
        Dim nProcessId As Integer = CInt(m_cIZBaseApp.GetProcessID())
        Dim objOpenWindow As New GetICOpenWindows
        If objOpenWindow.AreAllDialogsClosed(nProcessId) = False Then
            Exit Sub
        End If
        '<-- Controllo se aperta una finestra di dialogo

        If lLicense.IsIronCADAddinVersion = True Then
            lLicense.SilentMode = False
            'tipo di licenza
            Dim Tipo = lLicense.VerifyIronCADAddInLicense(m_cIZBaseApp)

            ' Only the NFR and trial add-in types set bLicensed; every other result leaves it
            ' False.
            Select Case Tipo
                Case IPROLic.LicenseAddinType.PRB_ADDIN_NFR, _
                     IPROLic.LicenseAddinType.PRB_ADDIN_TRIAL

                    bLicensed = True

            End Select
            '<-- Infra 17.0
        Else
            lLicense.SilentMode = True
            ' The licence file is read from the application folder in silent mode; LocalVer is
            ' filled by reference.
            Version = lLicense.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", LocalVer)

            ' The licence counts as valid only when Version minus LocalVer equals this fixed
            ' constant.
            If (Version - LocalVer) <> 15061985 Then
                bLicensed = False
            Else
                bLicensed = True
            End If
        End If
        lLicense = Nothing
        ' The drop goes on either way; the result only reaches the dialog as LicenseExpired.
        BossDropAfterLicence(pDragDropHook, bLicensed)
    End Sub

    ''' <summary>The drop after its licence check: the dialog is told the check's result.</summary>
    Friend Sub BossDropAfterLicence(ByVal pDragDropHook As Object, ByVal bLicensed As Boolean)
        Dim cIronCADApp As Object
        Dim objUtil As New UnitUtils
        ' An inch-type page unit sets the English flag before the dialog opens.
        Dim pgUnit As UnitUtils.ICUnit = objUtil.GetPageLengthUnits(pDragDropHook.page)
        If pgUnit = UnitUtils.ICUnit.icFTin16s Or pgUnit = UnitUtils.ICUnit.icInches Or pgUnit = UnitUtils.ICUnit.icInches32s Then m_bIsEnglisUnit = True

        ' Only an edge hit whose geometry is a circle is accepted. Any other hit shows the
        ' bad-selection dialog modally and stops.
        If pDragDropHook.HitElementType = IronCADCOMInterop.EyeHitElementTypes.EyeHET_Edge Then
            If pDragDropHook.HitElement.GeometryType = IronCADCOMInterop.EyeGeometryTypes.EyeGT_Circle Then
                'it's a valid selection, add to the command holder.
                m_dCenterX = pDragDropHook.HitElement.Pointx
                m_dCenterY = pDragDropHook.HitElement.Pointy
                m_dCenterZ = pDragDropHook.HitElement.PointZ


                ' The normal is read at the index given by the ShapePath count.
                m_dDirX = pDragDropHook.HitNormalX(pDragDropHook.ShapePath.Count)
                m_dDirY = pDragDropHook.HitNormalY(pDragDropHook.ShapePath.Count)
                m_dDirZ = pDragDropHook.HitNormalZ(pDragDropHook.ShapePath.Count)
                ' The diameter is twice the major radius; a radius of 5 gives 10.
                m_dblEdge = pDragDropHook.HitElement.MajorRadius * 2.0
                ' Kept so that Precision can reach the application's dialog precision.
                m_objPartSelected = pDragDropHook.HitElement.part(False)
                ' FORM
                m_objPage = pDragDropHook.page
                Dim MyForm As New dlgBossThread1

                'postino
                'acquisisco le dimensioni...
                cIronCADApp = pDragDropHook.application
                ' The host window handle is wrapped so the dialog opens as a child of the host
                ' window.
                Dim iHwnd As Integer = cIronCADApp.hwnd
                Dim winHandle As New Win32HWNDWrapper(New System.IntPtr(iHwnd))

                ' The dialog learns the licence result, gets OnEdit set to False, and receives
                ' this object to fill through its properties.
                MyForm.LicenseExpired = Not bLicensed
                MyForm.OnEdit = False
                MyForm.Boss = Me

                ' Show is modeless, so this sub returns while the dialog stays open.
                MyForm.Show(winHandle)

            Else
                Dim MsgForm As New dlgBadSelection
                ' Shown modally, so the drop waits until the message is closed.
                MsgForm.ShowDialog()
            End If
        Else
            Dim MsgForm As New dlgBadSelection
            MsgForm.ShowDialog()
        End If

    End Sub

End Class
#Enable Warning BC42106 ' Function doesn't return a value on all code paths
#Enable Warning BC42376 ' Comentario XML no disponible para el elemento XML import
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
