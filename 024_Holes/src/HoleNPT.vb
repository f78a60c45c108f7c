Imports System.Runtime.InteropServices
Imports ICAOCommon
Imports IronCADCOMInterop
Imports Holes.Utils

''' <summary>
''' COM-visible hole class. The Guid here and CLASS_ID below must stay identical, because
''' CLASS_ID is what SetShapeBehavior attaches to the shape and to each of its links.
''' </summary>
<Guid("A29D69B1-77A0-4aa8-A174-03450CDF6BD2"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("Holes.HoleNPT")>
Public Class HoleNPT
    Inherits IC2DProjectedThreads


#Region " Variabili Private della classe "

    ''' <summary>
    ''' Lengths are held in user units. Diameter and pitch follow m_bIsImperial, while depth and
    ''' thread depth follow m_iUnitLenght. They are converted only when geometry is written or
    ''' reported.
    ''' </summary>
    Private m_dblD As Double
    Private m_dblL As Double
    Private m_dblLF As Double
    Private m_dblP As Double
    Private m_dblTaperAngle As Double
    Private m_bCallout As Boolean
    Private m_iTypeThread As Integer
    Private m_strNorma As String
    Private m_strCodice As String
    Private m_strDataFile As String
    Private m_strCallout As String
    Private m_lDwgTransferFlags As Long
    Private m_lngCompID As Long
    Private m_objIShapeHole As Object
    Private m_objPage As Object
    Private m_bIsImperial As Boolean
    Private m_strThreadLabel As String
    Private m_iUnitLenght As Integer
    Private m_iThreadType As Integer
#End Region

#Region " Costanti Private della classe "
    ''' <summary>
    ''' Same value as the Guid attribute, but with braces. Change both together.
    ''' </summary>
    Private Const CLASS_ID As String = "{A29D69B1-77A0-4aa8-A174-03450CDF6BD2}"
#End Region

#Region " Property che devono essere implementate da IC2DProjectedThreads "

#Region " Property Pubbliche "

    ''' <summary>
    ''' Set only by Initialize. It is True when the active environment is a drawing, and False
    ''' before the first Initialize.
    ''' </summary>
    Private m_bPlacingOnICD As Boolean

    ''' <summary>
    ''' This is the thread type stored in slot 22 of the custom component.
    ''' </summary>
    Public Property ThreadType As Integer
        Get
            ThreadType = m_iThreadType
        End Get
        Set(ByVal Value As Integer)
            m_iThreadType = Value
        End Set
    End Property

    Public ReadOnly Property Page As Object
        Get
            Page = m_objPage
        End Get
    End Property
    Public Property ThreadLabel As String  ' Etichetta del thread in formato "ICADTH:THREADTYPE=XXX"
        Get
            ThreadLabel = m_strThreadLabel
        End Get
        Set(ByVal Value As String)
            m_strThreadLabel = Value
        End Set
    End Property
    Public Property HoleID As Long
        Get
            HoleID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    Public Property TaperAngle As Double
        Get
            TaperAngle = m_dblTaperAngle
        End Get
        Set(ByVal Value As Double)
            m_dblTaperAngle = Value
        End Set
    End Property
    Public Property Diameter As Double
        Get
            Diameter = m_dblD
        End Get
        Set(ByVal Value As Double)
            m_dblD = Value
        End Set
    End Property
    Public Property Depth As Double
        Get
            Depth = m_dblL
        End Get
        Set(ByVal Value As Double)
            m_dblL = Value
        End Set
    End Property

    Public Property ThreadID As Integer
        Get
            ThreadID = m_iTypeThread
        End Get
        Set(ByVal Value As Integer)
            m_iTypeThread = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaced by Depth on every reload in which the profile has a Length parameter.
    ''' </summary>
    Public Property ThreadDepth As Double
        Get
            ThreadDepth = m_dblLF
        End Get
        Set(ByVal Value As Double)
            m_dblLF = Value
        End Set
    End Property
    Public Property ThreadPitch As Double
        Get
            ThreadPitch = m_dblP
        End Get
        Set(ByVal Value As Double)
            m_dblP = Value
        End Set
    End Property

    Public Property Norme As String
        Get
            Norme = m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Public Property Code As String
        Get
            Code = m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property
    Public Property FileData As String
        Get
            FileData = m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property IsImperial As Boolean
        Get
            IsImperial = m_bIsImperial
        End Get
        Set(ByVal Value As Boolean)
            m_bIsImperial = Value
        End Set
    End Property

    Public Property UnitLenght As Integer
        Get
            UnitLenght = m_iUnitLenght
        End Get
        Set(ByVal Value As Integer)
            m_iUnitLenght = Value
        End Set
    End Property


    Public Property TransferFlags As Long
        Get
            TransferFlags = m_lDwgTransferFlags
        End Get
        Set(ByVal Value As Long)
            m_lDwgTransferFlags = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored in slot 6 as 3 when True and 1 when False. That slot is also read back as the
    ''' transfer flags.
    ''' </summary>
    Public Property isCallout As Boolean
        Get
            isCallout = m_bCallout
        End Get
        Set(ByVal Value As Boolean)
            m_bCallout = Value
        End Set
    End Property

    Public Property Callout As String
        Get
            Callout = m_strCallout
        End Get
        Set(ByVal Value As String)
            m_strCallout = Value
        End Set
    End Property

    Public Overrides ReadOnly Property IC2DProjectedThreads_Callout() As String

        Get
            Dim sPrefix As String

            sPrefix = "NPT"

            ' In VB a Nothing string compares equal to "", so an empty or unread callout is
            ' rebuilt here. The result is cached in m_strCallout, which SetHoleData later
            ' stores. The pitch is formatted in the current culture and any comma becomes a
            ' dot: Code "1/2" with pitch 1,814 gives "NPT1/2 x 1.814".
            If m_strCallout = "" Then
                m_strCallout = sPrefix & m_strCodice & " x " & m_dblP.ToString.Replace(",", ".")
            Else
                ' This test is case-sensitive and matches an "x" anywhere in the callout,
                ' including inside the code.
                If Not m_strCallout.Contains("x") Then
                    ' An existing callout without "x" is replaced only in the drawing
                    ' environment, and then with no pitch after " x ".
                    If m_bPlacingOnICD Then
                        m_strCallout = sPrefix & m_strCodice & " x "
                    End If
                End If
            End If
            IC2DProjectedThreads_Callout = m_strCallout

        End Get

    End Property

#End Region

#Region " Functions di proiezione della geometria "

    ' Restituisce il diametro minore e maggiore della filettatura proiettata
    Public Overrides Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean
        ' Notes:
        '   Fine thread -> OuterDiameter (od)
        '   Root -> InnerDiameter (id)
        ' NIST-defined ISO threads:	
        '   Minor diameter fit for class 2A thread = major - 1.0825 * pitch
        '   Pitch diameter fit for class 2A thread = major - 0.6495 * pitch

        InnerDiameter = ConvertUserToSystem((m_dblD - m_dblP), m_bIsImperial)
        ' Both diameters sit one full pitch either side of the stored diameter. A diameter of
        ' 21.3 with a pitch of 1.814 gives 19.486 and 23.114 before conversion.
        OuterDiameter = ConvertUserToSystem((m_dblD + m_dblP), m_bIsImperial)
        Return True
    End Function

    ' Restituisce le informazioni relative ai parametri del buco necessarie per la generazione della geometria proiettata
    Public Overrides Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, _
                                                                  ByRef bHoleDepthIsFinite As Boolean, _
                                                                  ByRef dHoleDepth As Double, _
                                                                  ByRef dCounterboreDepth As Double, _
                                                                  ByRef dCounterboreDiameter As Double, _
                                                                  ByRef dCountersinkDiameter As Double, _
                                                                  ByRef dCountersinkAngle As Double, _
                                                                  ByRef dBottomAngle As Double) As Boolean
        ' Notes:
        '  The Hole Information Flags function determines which informative items get set.  This option is used when
        '  holes are passed through to Nuts and Bolts or fasteners.

        bHoleDepthIsFinite = False 'If the profile has no extensions this should always be false

        ' Here any value other than 0 means inches. The thread-image and profile code test for
        ' 1 instead, so the two agree only while UnitLenght is 0 or 1.
        If m_iUnitLenght = 0 Then
            dHoleDepth = ConvertUserToSystem(m_dblL, False)
        Else
            dHoleDepth = ConvertUserToSystem(m_dblL, True)
        End If

        ' This hole reports no counterbore or countersink, and a bottom angle of 0.
        dCounterboreDepth = 0.0
        dCounterboreDiameter = 0.0
        dCountersinkDiameter = 0.0
        dCountersinkAngle = 0.0  ' in degrees
        dBottomAngle = 0.0  ' in degrees

        Return True


    End Function

    ' Restituisce l'informazione se l'oggetto è un foro o meno
    Public Overrides Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean
        IsHole = True
        Return True
    End Function

    ' Ricava Lunghezza foro e distanza offset della filettatura
    Public Overrides Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean
        ' Notes:
        '   Length = Proiected thred depth.
        '   OffsetDistance = Used for counterbore depth and tap length specifications.

        If m_iUnitLenght = 0 Then
            ' OffsetDistance is never written, so the caller's value comes back unchanged.
            Length = ConvertUserToSystem(m_dblLF, False)
        Else
            Length = ConvertUserToSystem(m_dblLF, True)
        End If

        Return True
    End Function

    ' Ricava tutte le informazioni
    Public Overrides Function IC2DProjectedThreads_GetProjectedThreadInformation _
            (ByRef Shape As Object, _
            ByRef InnerDiameter As Double, _
            ByRef OuterDiameter As Double, _
            ByRef TaperAngle As Double, _
            ByRef ThreadLength As Double, _
            ByRef OffsetDistance As Double, _
            ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, _
            ByRef IsHole As Boolean, _
            ByRef TaperProjection As Boolean) As Boolean
        ' Notes:
        '  This function should be used with the projected threads option that has no callout.
        '  The right-click tool can be used on the profile to read the diameters and taper angle.

        Dim ret As Boolean = True

        ' Initialize the hole and taper data.
        If ret Then ret = Me.IC2DProjectedThreads_Initialize(Shape)

        ' Get major and minor diameters:
        If ret Then ret = Me.IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)

        ' Get projected thread starting location and direction vector.
        If ret Then ret = Me.IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)

        ' Each step runs only while the previous ones returned True. After the first False,
        ' the remaining ByRef outputs keep their incoming values. Initialize must stay first,
        ' because the later steps read the members it loads.
        If ret Then ret = Me.IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)

        If ret Then ret = Me.IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)

        If ret Then ret = Me.IC2DProjectedThreads_GetIsHole(IsHole)

        If ret Then ret = Me.IC2DProjectedThreads_GetTaperProjection(TaperProjection)

        Return ret
    End Function

    ' Restituisce la conicità del taglio dell'hole
    Public Overrides Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean

        ' ZIE 48  See the ZEyeShape.TaperAngle property for more information on how this angle is measured.
        Angle = m_dblTaperAngle
        Return True
    End Function

    ' Conferma le informazioni sulla posizione della conicità
    Public Overrides Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean
        ' Notes:
        '   Return true if the taper should be observed.
        TaperProjection = True

        Return True
    End Function

    ' Restituisce il vettore del foro
    Public Overrides Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean
        ' The direction is fixed at -Z whatever the shape.
        VecX = 0.0
        VecY = 0.0
        VecZ = -1.0
        Return True
    End Function

    ' Imposta le priorità per la proiezione della geometria
    Public Overrides ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        Get
            Dim lFlags As Integer

            ' Only the bottom-angle item is requested, and GetHoleInformation always reports
            ' it as 0.
            lFlags = eHoleInformationFlag.HIFWantBottomAngles

            Return lFlags
        End Get
    End Property

    ' Inizializza l'encapsulation dello shape foro e inizializza i valori membri sulla base del data attributes
    Public Overrides Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean
        ' Initialize member variables. The IronCAD member variables are read from the shape object
        ' supplied into the Shape argument and reside in local members for better performance.

        If GetHoleData(Shape) Then

            ' The flag is reset first, so any failure in the environment query below leaves it
            ' False. Errors there are swallowed, and Initialize still returns True.
            m_bPlacingOnICD = False
            ' Check if it is Placing Projected Thread on ICD
            Dim objZIroncadApp As Object = Shape.application

            Dim zBaseApp As interop.ICApiIronCAD.IZBaseApp = Nothing

            Try
                zBaseApp = objZIroncadApp.ZIronCADApp

                Try
                    ' The flag is True only in the drawing environment, where the Callout
                    ' property rewrites a callout that has no "x".
                    If zBaseApp.EnvironmentMgr.ActiveEnvironment.EnvType = interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING Then
                        m_bPlacingOnICD = True
                    End If
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try

            ' The shape is kept only when its hole data could be read.
            m_objIShapeHole = Shape

            Return True
        Else
            'Cannot initialize the shape so return false.
            Return False
        End If
    End Function

    ' Imposta le bandiere per la proiezione della geometria
    Public Overrides ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        Get
            Dim lFlags As Long = m_lDwgTransferFlags
            If m_dblTaperAngle <> 0 Then lFlags = lFlags Or eDwgTransferFlags.TransferTaperInformation
            ' When the thread-label bit is set, the project-threads bit is added too.
            ' Otherwise the flags are returned as read from slot 6, plus the taper bit when tapered.
            If (lFlags And eDwgTransferFlags.TransferThreadLabels) Then
                IC2DProjectedThreads_ProjectionFlags = CType(lFlags Or eDwgTransferFlags.TransferProjectThreads, Integer)
            Else
                IC2DProjectedThreads_ProjectionFlags = CType(lFlags, Integer)
            End If
        End Get
    End Property

#End Region

#End Region


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Converte le unità da utente ad unità interne
    ''' </summary>
    ''' <param name="Value">Valore da convertire</param>
    ''' <param name="bIsImperial">Flag che indica se le unità sono Imperial o meno</param>
    ''' <returns>Unità convertite nel sistema di unità interno</returns>
    ''' <remarks>Da Inch a Mm
    ''' Dalla versione 2009 R1 SP1, le API non eseguono più le conversioni automatiche. 
    ''' Le conversioni delle unit di misura possono essere ottenute utilizzando il metodo UnitUtils.ConvertUnits.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function ConvertUserToSystem(ByVal Value As Double, ByVal bIsImperial As Boolean) As Double

        ' Converts to the system millimetre unit. The source is millimetres when bIsImperial
        ' is False and inches otherwise.
        Dim myUtils As UnitUtils = New UnitUtils
        If bIsImperial = False Then
            ConvertUserToSystem = myUtils.ConvertUnits(Nothing, Value, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitSystemMillimeter)
        Else
            ConvertUserToSystem = myUtils.ConvertUnits(Nothing, Value, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitSystemMillimeter)
        End If
        myUtils = Nothing
    End Function

    ''' <summary>
    ''' Runs when a hole is dropped. After the licence check it opens the dialog for the new
    ''' hole, or deletes the dropped shape when unlicensed.
    ''' </summary>
    Public Sub DropHook(ByVal objHole As Object, ByVal pDragDropHook As Object)

        'On drop hook
        Dim licManager As IPROMain.IPROLic = New IPROMain.IPROLic

        Dim verified As Long
        Dim CurrentMode As Long
        Dim bLicensedVersion As Boolean

        Dim objZIroncadApp As Object = pDragDropHook.application
        Dim zBaseApp As interop.ICApiIronCAD.IZBaseApp = Nothing

        ' ZIronCADApp is tried first, and ZInovateApp only if that fails. If both fail,
        ' zBaseApp stays Nothing and is passed on as such.
        Try
            zBaseApp = objZIroncadApp.ZIronCADApp
        Catch ex As Exception

        End Try

        Try
            If zBaseApp Is Nothing Then
                zBaseApp = objZIroncadApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        ' In the add-in path only stand-alone and enterprise licences count. Any other result
        ' leaves bLicensedVersion at its default of False.
        If licManager.IsIronCADAddinVersion Then
            licManager.SilentMode = False
            Select Case licManager.VerifyIronCADAddInLicense(zBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.STAND_ALONE_LICENSED
                    bLicensedVersion = True
                Case IPROMain.IPROLic.LicenseAddinType.ENTERPRISE_LICENSED
                    bLicensedVersion = True
            End Select
        Else
            licManager.SilentMode = False
            verified = licManager.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", CurrentMode)
            ' The file check passes only when the returned value minus CurrentMode equals this
            ' exact constant. CurrentMode starts at 0 and is read only after the call.
            If (verified - CurrentMode) <> 15061985 Then
                bLicensedVersion = False
            Else
                bLicensedVersion = True
            End If
        End If

        ' An unlicensed drop removes the shape that was just dropped.
        If Not bLicensedVersion Then
            Dim objSceneUtils As ICAOCommon.SceneUtils = New ICAOCommon.SceneUtils
            objSceneUtils.DeleteShape(objHole)
        Else
            DropAfterLicence(objHole, pDragDropHook, zBaseApp)
        End If
    End Sub

    ''' <summary>What DropHook does once the licence check has let it on.</summary>
    Friend Sub DropAfterLicence(ByVal objHole As Object, ByVal pDragDropHook As Object, ByVal zBaseApp As interop.ICApiIronCAD.IZBaseApp)
            Dim dlgHole As dlgHolesNPT = New dlgHolesNPT
            dlgHole.IZBaseApp = zBaseApp
            dlgHole.ShapeHole = objHole
            ' DblClick passes True here instead.
            dlgHole.OnEdit = False

            ' Metto la dialog modal sotto IronCAD
            Dim pObj As Object = pDragDropHook.application
            ' The IronCAD main window handle is wrapped so it can be passed as the dialog's
            ' owner.
            Dim iWinHandle As Int32 = pObj.hwnd
            Dim WinIronCadIPRO As Win32HWNDWrapper = New Win32HWNDWrapper(New System.IntPtr(iWinHandle))

            ' Mostro la dialog del foro
            Call dlgHole.Show(WinIronCadIPRO)
    End Sub

    ''' <summary>
    ''' Opens the same dialog in edit mode. Unlike DropHook, it never deletes the shape when
    ''' unlicensed.
    ''' </summary>
    Public Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)

        'Verifica della licenza
        Dim licManager As IPROMain.IPROLic = New IPROMain.IPROLic
        Dim verified As Long
        Dim CurrentMode As Long
        Dim bLicensedVersion As Boolean

        Dim objZIroncadApp As Object = objShapeHole.application
        Dim zBaseApp As interop.ICApiIronCAD.IZBaseApp = Nothing

        Try
            zBaseApp = objZIroncadApp.ZIronCADApp
        Catch ex As Exception

        End Try

        Try
            If zBaseApp Is Nothing Then
                zBaseApp = objZIroncadApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        Dim procID As Integer
        Dim objWindows As IPROGetICOpenDialogs.GetICOpenWindows
        procID = zBaseApp.GetProcessID
        objWindows = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Nothing happens while any dialog of this IronCAD process is open. This check comes
        ' before the licence check, so no licence prompt appears in that case.
        If Not objWindows.AreAllDialogsClosed(procID) Then Return

        If licManager.IsIronCADAddinVersion Then
            licManager.SilentMode = False
            Select Case licManager.VerifyIronCADAddInLicense(zBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.STAND_ALONE_LICENSED
                    bLicensedVersion = True
                Case IPROMain.IPROLic.LicenseAddinType.ENTERPRISE_LICENSED
                    bLicensedVersion = True
            End Select
        Else
            ' Unlike DropHook, the file-based check runs with SilentMode on here.
            licManager.SilentMode = True
            verified = licManager.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", CurrentMode)
            If (verified - CurrentMode) <> 15061985 Then
                bLicensedVersion = False
            Else
                bLicensedVersion = True
            End If
        End If

        If Not bLicensedVersion Then
            Return
        Else
            DblClickAfterLicence(objShapeHole, zBaseApp)
        End If
    End Sub

    ''' <summary>What DblClick does once the licence check has let it on.</summary>
    Friend Sub DblClickAfterLicence(ByVal objShapeHole As Object, ByVal zBaseApp As interop.ICApiIronCAD.IZBaseApp)
            'Init dialog instance
            Dim dlgHole As dlgHolesNPT = New dlgHolesNPT
            dlgHole.IZBaseApp = zBaseApp
            dlgHole.ShapeHole = objShapeHole
            dlgHole.OnEdit = True

            ' Metto la dialog modal sotto IronCAD
            Dim pObj As Object = objShapeHole.application
            Dim iWinHandle As Int32 = pObj.hwnd
            Dim WinIronCadIPRO As Win32HWNDWrapper = New Win32HWNDWrapper(New System.IntPtr(iWinHandle))

            ' Mostro la dialog del foro
            Call dlgHole.Show(WinIronCadIPRO)

    End Sub

    ''' <summary>
    ''' Recomputes the thread image after the shape changes. It returns early for Nothing or
    ''' when CanUpdate refuses, and any error is swallowed.
    ''' </summary>
    Public Sub PostUpdate(ByVal shape As Object)

        Dim dOffset As Double
        Dim bThreadFound As Boolean
        Dim bLocked As Boolean = False

        Try

            If shape Is Nothing Then
                Exit Sub
            End If

            If CanUpdate(shape) = False Then Exit Sub

            'Increment update lock to prevent cyclic looping.
            IncrementUpdateLocks()
            bLocked = True

            bThreadFound = False

            If GetHoleData(shape) Then
                'Using the shaped depth, calculate the taper offset
                Dim dblMajObj As Double
                Dim dblLen As Double
                Dim sVarName As String
                Dim objProfile As Object
                Dim objVariable As Object

                dblMajObj = 0

                ' Repeats the Radius and Length lookup that GetHoleData has just done. Here
                ' bThreadFound records only whether a Radius parameter exists.
                objVariable = shape.Components(EyeShapeComponentTypes.icShapeComponentTypeVariableComponent).Item(1)

                'Find a radius parameter in the hole shape.
                objProfile = objVariable.Profile
                sVarName = "Radius"
                If GetParamInShape(objProfile, sVarName, dblMajObj, "") > 0 Then
                    m_dblD = dblMajObj * 2
                    bThreadFound = True
                End If

                dblLen = 0
                'Find a length parameter in the hole shape.
                sVarName = "Length"
                If GetParamInShape(objProfile, sVarName, dblLen, "") > 0 Then
                    m_dblL = dblLen
                End If

                ' A depth of zero or less skips the thread image entirely.
                If m_dblL > 0 Then
                    'Adjust the length for taper if needed and set the shape height.
                    Dim myUtils As UnitUtils = New UnitUtils
                    Dim width As Double
                    Dim height As Double
                    Dim depth As Double
                    Dim minDiameter As Double

                    ' Diameter and pitch follow IsImperial while depths follow UnitLenght, so
                    ' they may start in different units. All of them end up in page units.
                    If m_bIsImperial Then
                        width = myUtils.ConvertUnits(shape.page, m_dblD, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
                        minDiameter = myUtils.ConvertUnits(shape.page, m_dblP, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
                    Else
                        width = myUtils.ConvertUnits(shape.page, m_dblD, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
                        minDiameter = myUtils.ConvertUnits(shape.page, m_dblP, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
                    End If

                    If m_iUnitLenght = 1 Then
                        depth = myUtils.ConvertUnits(shape.page, m_dblL, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
                        height = myUtils.ConvertUnits(shape.page, m_dblLF, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
                    Else
                        depth = myUtils.ConvertUnits(shape.page, m_dblL, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
                        height = myUtils.ConvertUnits(shape.page, m_dblLF, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
                    End If

                    ' Without a Radius parameter, the start X is half of the diameter minus
                    ' the pitch, plus the taper offset. On an inch page, 0.84, 0.0714, a 0.5 depth
                    ' and 1.79 degrees give 0.3843 + 0.0156 = 0.3999. With a Radius parameter, the
                    ' full half-diameter is used and the taper is ignored.
                    If Not bThreadFound Then
                        If Not Me.m_dblTaperAngle = 0 Then
                            dOffset = depth * Math.Tan(m_dblTaperAngle * (Math.PI / 180))
                            Call SetThreadImage(shape, ((width - minDiameter) / 2) + dOffset, 0.01, minDiameter)
                        Else
                            Call SetThreadImage(shape, (width - minDiameter) / 2, depth * 0.05, minDiameter)
                        End If
                    Else
                        Call SetThreadImage(shape, width / 2, depth * 0.05, minDiameter)
                    End If

                End If

            End If


            Exit Sub

        Catch

        Finally
            If bLocked Then Call DecrementUpdateLocks()
        End Try

    End Sub

    ' Effettua la preview del filetto foro
    Public Sub UpdateThread(ByVal Shape As Object)

        ' Preview path. It always calls SetThreadImageNEW with 0.01 as the second argument. It
        ' does nothing when the hole data cannot be read or Depth is not positive.
        If GetHoleData(Shape) Then
            If m_dblL > 0 Then
                'Adjust the length for taper if needed and set the shape height.
                Dim myUtils As UnitUtils = New UnitUtils
                Dim width As Double
                Dim height As Double
                Dim depth As Double
                Dim minDiameter As Double
                If m_bIsImperial Then
                    width = myUtils.ConvertUnits(Shape.page, m_dblD, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
                    minDiameter = myUtils.ConvertUnits(Shape.page, m_dblP, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
                Else
                    width = myUtils.ConvertUnits(Shape.page, m_dblD, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
                    minDiameter = myUtils.ConvertUnits(Shape.page, m_dblP, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
                End If

                If m_iUnitLenght = 1 Then
                    depth = myUtils.ConvertUnits(Shape.page, m_dblL, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
                    height = myUtils.ConvertUnits(Shape.page, m_dblLF, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
                Else
                    depth = myUtils.ConvertUnits(Shape.page, m_dblL, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
                    height = myUtils.ConvertUnits(Shape.page, m_dblLF, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
                End If

                If Not Me.m_dblTaperAngle = 0 Then
                    Dim dTmpDepth As Double
                    dTmpDepth = depth * Math.Tan(m_dblTaperAngle * (Math.PI / 180))
                    Call SetThreadImageNEW(Shape, ((width - minDiameter) / 2) + dTmpDepth, 0.01, minDiameter)
                Else
                    Call SetThreadImageNEW(Shape, ((width - minDiameter) / 2), 0.01, minDiameter)
                End If
            End If
        End If

    End Sub

    Public Sub Update(ByVal shape As Object)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Permette di disegnare un nuovo foro
    ''' </summary>
    ''' <param name="objPart">part nei quali eseguire l'inserimento della geometria</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function CreateInPart(ByVal objPart As Object) As Object
        Dim objIShape As Object
        Dim objComponent As Object

        ' Returns Nothing when objPart is Nothing.
        CreateInPart = Nothing

        'Part esiste 
        If Not objPart Is Nothing Then

            'Creo lo shape vuoto nel part indicato
            objComponent = objPart.Components(EyeShapeComponentTypes.icShapeComponentTypePartComponent).Item(1)
            ' Adds an empty variable-parameter shape to the first part component. UpdateShape
            ' then applies the current members, so they must be set before this call.
            objIShape = objComponent.Shapes(EyeShapeTypes.icShapeTypeVariableParameters).Add

            'Setto lo shape come solid
            objIShape.Components(EyeShapeComponentTypes.icShapeComponentTypeSolidComponent).Item(1).Variable(EyeSolidComponentVariables.icSolidComponentOperationType) = EyeShapeOperationTypes.icOperationTypeAdd

            'Aggiorno lo shape vuoto
            UpdateShape(objIShape)

            CreateInPart = objIShape

        End If

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Eseguo l'aggiornamento dello shape con nuove caratteristiche
    ''' </summary>
    ''' <param name="objIShape">Profilo che evidenzia il Foro importato</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub UpdateShape(ByVal objIShape As Object)
        Dim shapeName As String
        Dim lIndex As Long
        Dim objLinks As Object
        Dim lLinksCount As Long
        Dim link As Object
        Dim bIsVersion2006 As Boolean

        'Recupero l'oggetto profilo
        Dim dblMajObj As Double
        Dim objProfileHole As Object
        Dim sVarName As String
        Dim objVariable As Object
        Dim bHasParam As Boolean

        dblMajObj = 0
        objVariable = objIShape.Components(EyeShapeComponentTypes.icShapeComponentTypeVariableComponent).Item(1)

        ' -- Recupero l'oggetto Profile. 
        objProfileHole = objVariable.Profile

        ' -- Cerco la goccia
        If Not (objProfileHole Is Nothing) Then
            'Find a radius parameter in the hole shape.
            sVarName = "Radius"
            If GetParamInShape(objProfileHole, sVarName, dblMajObj, "") > 0 Then
                bHasParam = True
            End If
        End If

        ' Without a Radius parameter, the profile is rebuilt point by point on the shape and
        ' on each link. With one, only Radius and Length are written and the point layout
        ' stays as it is.
        If Not bHasParam Then

            bIsVersion2006 = False

            If getHoleVersion(objIShape) < 6 Then bIsVersion2006 = True


            If bIsVersion2006 Then
                CreateHoleNewVersion(objIShape, m_dblD, m_dblL)
            End If

            ' Code must be set before this point, since Trim on Nothing throws. A Code of "
            ' 1/2 " gives the name "Hole NPT1/2".
            shapeName = "Hole NPT" + m_strCodice.Trim()

            'Set alla shape e ai link il nome e il figlio parametrico
            Call SetShapeAndLinkNames(objIShape, shapeName)

            'Set del profilo al figlio parametrico
            setProfileDimensions(objIShape)

            'FORI
            'Set del profilo su tutti i links
            objLinks = objIShape.Links
            lLinksCount = objLinks.Count
            ' Every link receives the same profile as the main shape.
            For lIndex = 1 To lLinksCount
                link = objLinks.Item(lIndex)
                setProfileDimensions(link)
            Next

        Else

            If Not objProfileHole Is Nothing Then
                ' Radius takes half the diameter, so 21.3 writes 10.65. The return values are
                ' not checked.
                If SetLengthParamInShape(objProfileHole, "Radius", m_dblD / 2, "") > 0 Then
                End If
                If SetLengthParamInShape(objProfileHole, "Length", m_dblL, "") > 0 Then
                End If
            End If

        End If

        ' SetHoleData must run before UpdateThread, because UpdateThread reloads every member
        ' from the shape through GetHoleData. That reload also replaces Diameter and Depth
        ' with the profile's Radius and Length, and sets ThreadDepth to Depth.
        SetHoleData(objIShape)
        objLinks = objIShape.Links
        lLinksCount = objLinks.Count
        For lIndex = 1 To lLinksCount
            link = objLinks.Item(lIndex)
            SetHoleData(link)
        Next

        SetShapeBehavior(objIShape, CLASS_ID)

        'Un solo set necessario per rendere indipendenti shape e links
        objLinks = objIShape.Links
        lLinksCount = objLinks.Count
        For lIndex = 1 To lLinksCount
            link = objLinks.Item(lIndex)
            SetShapeBehavior(link, CLASS_ID)
        Next

        'aggiorno lo shape
        objIShape.Page.Update()

        'aggiorno la sezione della filettatura
        UpdateThread(objIShape)

        'FORI
        lLinksCount = objLinks.Count
        For lIndex = 1 To lLinksCount
            link = objLinks.Item(lIndex)
            UpdateThread(link)
        Next

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Permette di recuperare i dati caratteristici filettatura da uno shape
    ''' </summary>
    ''' <param name="Shape">Oggetto composto che rappresenta la filettatura</param>
    ''' <returns>True: se riesce a leggere i parametri della filettatura; False: altrimenti.</returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean

        ' Loads every member from the shape as a side effect. Returns True only when
        ' GetHoleData finds its marker.
        GetHoleInformationsByShape = False


        If Me.GetHoleData(objShape) Then
            GetHoleInformationsByShape = True
        End If

    End Function

    ''' <summary>
    ''' Writes seven profile points, indices 0 to 6, into one line component. Variable(1, i)
    ''' takes the X value derived from the diameter, and Variable(2, i) the depth, which is
    ''' negative going into the hole. All lengths are converted to page units first.
    ''' </summary>
    Private Sub setProfileDimensions(ByVal objShape As Object)
        Dim objVariable As Object
        Dim objProfile As Object
        Dim lPointsIndex As Integer
        Dim plcPoints As Object = Nothing
        Dim dblMinX As Double
        Dim dblMaxX As Double
        Dim dblOffset As Double = 0
        Dim myUtils As UnitUtils
        Dim dMaxTmp As Double
        Dim dMinTmp As Double
        Dim dThreadTmp As Double
        Dim dExtrude As Double

        objVariable = objShape.Components(EyeShapeComponentTypes.icShapeComponentTypeVariableComponent).Item(1)
        objProfile = objVariable.Profile
        With objProfile
            'Find the points that change with the width or the minor diameter change.
            For lPointsIndex = 1 To .Components(EyeShapeComponentTypes.icShapeComponentTypeLineComponent).Count
                plcPoints = .Components(EyeShapeComponentTypes.icShapeComponentTypeLineComponent).Item(lPointsIndex)
                ' In VB, And binds tighter than Or. The loop therefore stops at the first line
                ' whose construction is none of On, OnAbsolute or Offset, or at any line with
                ' more than 6 curves. If none matches, the last line is used. With no line
                ' component at all, plcPoints stays Nothing and the writes below fail.
                If plcPoints.Construction <> EyeScalarBTypes.icScalarBTypeOn And _
                   plcPoints.Construction <> EyeScalarBTypes.icScalarBTypeOnAbsolute And _
                   plcPoints.Construction <> EyeScalarBTypes.icScalarBTypeOffset Or _
                    plcPoints.NumberOfCurves > 6 Then
                    Exit For
                End If
            Next lPointsIndex
        End With

        myUtils = New UnitUtils
        If m_bIsImperial Then
            dMaxTmp = myUtils.ConvertUnits(objShape.page, m_dblD, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
            dExtrude = myUtils.ConvertUnits(objShape.page, m_dblP, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
        Else
            dMaxTmp = myUtils.ConvertUnits(objShape.page, m_dblD, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
            dExtrude = myUtils.ConvertUnits(objShape.page, m_dblP, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
        End If
        If m_iUnitLenght = 1 Then
            dMinTmp = myUtils.ConvertUnits(objShape.page, m_dblL, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
            dThreadTmp = myUtils.ConvertUnits(objShape.page, m_dblLF, UnitUtils.ICUnit.icUnitInch, UnitUtils.ICUnit.icUnitThou)
        Else
            dMinTmp = myUtils.ConvertUnits(objShape.page, m_dblL, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
            dThreadTmp = myUtils.ConvertUnits(objShape.page, m_dblLF, UnitUtils.ICUnit.icUnitMillimeter, UnitUtils.ICUnit.icUnitThou)
        End If
        ' Half of the diameter minus one pitch: on an inch page, 0.84 with a 0.0714 pitch gives 0.3843.
        dblMaxX = (dMaxTmp - dExtrude) / 2

        If Not Me.m_dblTaperAngle = 0 Then
            ' Widening over the full depth. A 0.5 depth and a 1.79 degree taper give 0.5
            ' × tan(1.79°) ≈ 0.0156, so point 1 sits at 0.3999.
            dblOffset = dMinTmp * Math.Tan(m_dblTaperAngle * (Math.PI / 180))
        End If

        plcPoints.Variable(1, 0).Value = 0
        plcPoints.Variable(2, 0).Value = 0

        plcPoints.Variable(1, 1).Value = dblMaxX + dblOffset
        plcPoints.Variable(2, 1).Value = 0

        ' Points 2 and 3 coincide with point 1.
        plcPoints.Variable(1, 2).Value = plcPoints.Variable(1, 1).Value
        plcPoints.Variable(2, 2).Value = plcPoints.Variable(2, 1).Value
        plcPoints.Variable(1, 3).Value = plcPoints.Variable(1, 1).Value
        plcPoints.Variable(2, 3).Value = plcPoints.Variable(2, 1).Value
        ' This is an exact comparison of converted values. Points 4 and 5 coincide only when
        ' the thread depth and the hole depth convert to the same number.
        If dMinTmp <> dThreadTmp Then
            If Not Me.m_dblTaperAngle = 0 Then
                ' With the same numbers and a 0.3 thread depth, the offset over the
                ' remaining 0.2 is 0.00625. Point 4 then lands at (0.3843 + 0.00625) × 0.9995 ≈
                ' 0.39035, at depth -0.3.
                dblOffset = (dMinTmp - dThreadTmp) * Math.Tan(m_dblTaperAngle * (Math.PI / 180))
                plcPoints.Variable(1, 4).Value = (dblMaxX + dblOffset) * 0.9995
                plcPoints.Variable(2, 4).Value = -dThreadTmp
            Else
                ' The 0.9995 factor keeps point 4 slightly inside point 5, so the two differ
                ' in X even with no taper.
                plcPoints.Variable(1, 4).Value = dblMaxX * 0.9995
                plcPoints.Variable(2, 4).Value = -dThreadTmp
            End If

            plcPoints.Variable(1, 5).Value = dblMaxX
            plcPoints.Variable(2, 5).Value = -dMinTmp
        Else
            plcPoints.Variable(1, 4).Value = dblMaxX
            plcPoints.Variable(2, 4).Value = -dThreadTmp
            plcPoints.Variable(1, 5).Value = dblMaxX
            plcPoints.Variable(2, 5).Value = -dThreadTmp
        End If

        dblMinX = 0
        ' Point 6 lies at X = 0 at the full depth. dblMinX is always 0 here.
        plcPoints.Variable(1, 6).Value = 0
        plcPoints.Variable(2, 6).Value = -(dMinTmp + dblMinX)

    End Sub

    Private Sub SetHoleData(ByVal objShape As Object)
        Dim objHoleProp As Object

        ' Reuses the first custom component when one exists, so repeated writes never add a
        ' second one.
        If objShape.Components(EyeShapeComponentTypes.icShapeComponentTypeCustomComponent).Count = 0 Then
            objHoleProp = objShape.Components(EyeShapeComponentTypes.icShapeComponentTypeCustomComponent).Add
        Else
            objHoleProp = objShape.Components(EyeShapeComponentTypes.icShapeComponentTypeCustomComponent).Item(1)
        End If

        'Recupero ID
        If m_lngCompID = 0 Then
            m_lngCompID = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 2).Value
            If m_lngCompID = 0 Then
                m_lngCompID = Utils.GenerateUniqueID
            End If
        End If

        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 0).Value = "IronPRO"
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 0).Value = 2009
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 1).Value = "HoleNPT"
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 2).Value = ""

        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 0).Value = 2009
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 1).Value = 1
        ' The ID is stored as a Double, so it round-trips exactly only while it stays within
        ' 2^53.
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 2).Value = CDbl(m_lngCompID)
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 19).Value = m_dblTaperAngle

        If m_bCallout Then
            ' GetHoleData reads slot 6 back twice: as the callout flag, where 3 means callout,
            ' and as the drawing transfer flags.
            objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 6).Value = 3
        Else
            objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 6).Value = 1
        End If
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 6).Value = m_strCallout
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 11).Value = m_dblLF
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 12).Value = m_dblP
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 9).Value = m_dblL
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 7).Value = 0
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 7).Value = ""
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 8).Value = 0
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 10).Value = m_dblD
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 13).Value = m_strNorma
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 14).Value = m_strCodice
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 15).Value = m_strDataFile
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 20).Value = CInt(m_bIsImperial)
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 21).Value = m_iUnitLenght
        objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 22).Value = m_iThreadType

    End Sub

    Private Function GetHoleData(ByVal objShape As Object) As Boolean
        Dim objHoleProp As Object

        If objShape.Components(EyeShapeComponentTypes.icShapeComponentTypeCustomComponent).Count > 0 Then
            objHoleProp = objShape.Components(EyeShapeComponentTypes.icShapeComponentTypeCustomComponent).Item(1)
            ' Slot 1 must hold 1, the marker SetHoleData writes. Without it, or with no custom
            ' component, the function returns False and leaves every member unchanged.
            If objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 1).Value = 1 Then
                'Recupero ID
                m_lngCompID = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 2).Value

                m_dblTaperAngle = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 19).Value
                ' A slot 6 value of 0 or less keeps the transfer flags and callout state from
                ' any earlier load.
                If objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 6).Value > 0 Then
                    m_lDwgTransferFlags = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 6).Value
                    Select Case objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 6).Value
                        Case 3
                            m_bCallout = True
                        Case Else
                            m_bCallout = False
                    End Select
                End If
                m_strCallout = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 6).Value
                m_dblLF = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 11).Value
                m_dblP = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 12).Value
                m_dblL = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 9).Value
                m_dblD = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 10).Value
                m_strNorma = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 13).Value
                m_strCodice = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 14).Value
                m_strDataFile = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentStringVariableBase, 15).Value
                ' SetHoleData stores True as -1 through CInt, and any non-zero value reads
                ' back as True.
                m_bIsImperial = objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 20).Value
                m_iUnitLenght = CInt(objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 21).Value)
                m_iThreadType = CInt(objHoleProp.Variable(EyeVariableComponentVariables.icVariableComponentVariableComponentVariableA, 22).Value)

                Dim dblMajObj As Double
                Dim objProfile As Object
                Dim sVarName As String
                Dim objVariable As Object


                'Find a radius parameter in the hole shape.
                dblMajObj = 0
                objVariable = objShape.Components(EyeShapeComponentTypes.icShapeComponentTypeVariableComponent).Item(1)
                objProfile = objVariable.Profile
                sVarName = "Radius"
                ' Profile parameters override the values just read from the custom component.
                ' A Radius of 10.65 gives a Diameter of 21.3.
                If GetParamInShape(objProfile, sVarName, dblMajObj, "") > 0 Then
                    m_dblD = dblMajObj * 2
                End If

                'Find the Length parameter.
                Dim dblTmp As Double = 0
                sVarName = "Length"
                If GetParamInShape(objProfile, sVarName, dblTmp, "") > 0 Then
                    m_dblL = dblTmp
                    ' Whenever the profile has a Length parameter, the stored thread depth is
                    ' thrown away and set equal to the hole depth. After any reload,
                    ' ThreadDepth therefore equals Depth.
                    m_dblLF = m_dblL
                End If
                GetHoleData = True
            End If
        End If

    End Function

End Class
