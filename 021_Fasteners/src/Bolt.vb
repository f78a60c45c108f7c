Imports System.Drawing
Imports Microsoft.Win32
Imports FI = IPROMain.FileINI
Imports UTL = Fasteners.Utils
Imports UU = ICAOCommon.UnitUtils
Imports IR = IronCADCOMInterop
Imports IC = interop.ICApiIronCAD
Imports CX = IPROMain.IPROLicenseEx
Imports CXM = IPROMain.IPROMatchDescriptorEx

Imports System.Runtime.InteropServices

'IL dll non deve essere coinvolta nel passaggio 32bit 64 bit.
Imports ICAOCommon

<Guid("32DEF6D4-00BA-11D5-85CD-00E08110F9CF"), ClassInterface(ClassInterfaceType.None), ProgId("Fasteners.Bolt")>
Partial Public Class Bolt
#Region "Variabili Private"
    Inherits ICAOCommon.IC2DProjectedThreads

    Private m_iBoltType As Bolt.BoltTypes
    Private m_dblD As Double
    Private m_dblL As Double
    Private m_dblK As Double
    Private m_dblDw As Double
    Private m_dblC As Double
    Private m_dblA As Double
    Private m_dblS As Double
    Private m_dblE As Double
    Private m_dblP As Double
    ' PARAMATRI AGGIUNTIVI
    Private m_dblV1 As Double
    Private m_dblV2 As Double
    Private m_dblV3 As Double
    Private m_dblV4 As Double

    'OLD
    Private m_dblDepthHole As Double
    Private m_lngCompID As Long
    ' NUOVE PER UTILIZZARE UNA LIBRERIA
    Private m_iIDNorma As Integer
    Private m_strNorma As String
    Private m_strNormDescr As String
    Private m_strCodice As String
    Private m_strMatCode As String
    Private m_strDataFile As String
    Private m_strFileMaterial As String

    'IPRO-217
    Private m_strDesCode As String
    'IPRO-217

    ' RICAVATE DALLA DESCRIZIONE
    Private m_strPNData As String


    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    Private m_iAutoPartNumber As Integer
    Private m_iPartNameMode As Integer

    Private m_tDCustoms() As tCustomData

    Private m_iHoleStart As Integer  ' Management hole type for first screw
    Private m_iHoleInter As Integer  ' Manage hole type for MEDDLE screw
    Private m_iHoleLast As Integer   ' Manage hole type for LAST screw
    Private m_bHoleLenAsScrew As Boolean ' Manage If hole must have the same lenght
    Private m_iHoleTollID1 As Integer ' Holes Tollerance Type for 1 Screw
    Private m_iHoleTollID2 As Integer ' Holes Tollerance Type for N Screw
    Private m_iHoleTollID3 As Integer ' Holes Tollerance Type for Last Screw
    Private m_strCustomDataComp() As String
    Private m_dblDensity As Double
    Private m_strTexture As String
    Private m_lDwgTransferFlags As Long     'TRANSFER SU DISEGNI

    Private m_strCallout As String          'DISEGNI - IC2DProjectedThread

    Private m_objShapePart As Object
    Private m_cIZElement As IC.IZElement
    ''' <summary>
    ''' Set true only while UpdateParametricalPart runs CreateInPart, so the tag is not
    ''' rewritten during that rebuild.
    ''' </summary>
    Private m_bDontStoreData As Boolean
    Private m_bOnUpdateByTriball As Boolean
    Private m_iUnit As UU.ICUnit

    ''' <summary>
    ''' Must stay identical to the Guid attribute on the class.
    ''' </summary>
    Private Const CLASS_ID As String = "{32DEF6D4-00BA-11D5-85CD-00E08110F9CF}"

#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' This overload and the next take the same arguments in reverse order. Only the next one
    ''' also reads the BOM information.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object, ByVal cIZElement As IC.IZElement)
        ' memorizzo I valori di in di cIZElement + ShapePart
        m_objShapePart = objShapePart
        m_cIZElement = cIZElement
        'leggo le proprietà dello Shape
        GetData(m_objShapePart)
        'Memorizzo il componente
        LoadData()

    End Sub
    Public Sub New(ByVal cIZElement As IC.IZElement, ByVal objShapePart As Object)
        ' memorizzo I valori di in di cIZElement + ShapePart
        m_objShapePart = objShapePart
        m_cIZElement = cIZElement
        'leggo le proprietà dello Shape
        GetData(m_objShapePart)
        'Memorizzo il componente
        LoadData()
        GetBOMInformation()
    End Sub

    Public Sub New(ByVal objShapePart As Object)
        ' verifico che il valore di objShapePart non sia nullo
        Try
            ' fine della funzione se objShapePart è vuoto
            If objShapePart Is Nothing Then
                Exit Try
            End If
            ' memorizzo il pezzo
            m_objShapePart = objShapePart
            'leggo le proprietà e memorizzo il pezzo o esco
            If GetData(m_objShapePart) = False Then
                Exit Try
            End If
            'Memorizzo il componente
            LoadData()
            GetBOMInformation()
        Catch ex As Exception
        End Try
    End Sub

#Region "Proprieta"

    Public Property UnitOfMeasure() As UU.ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal Value As UU.ICUnit)
            m_iUnit = Value
        End Set
    End Property

    Public Property HoleLengthAsScrew() As Boolean
        '
        ' Inform user to set the same length for holes, 
        ' taking the length of screw.
        '
        Get
            HoleLengthAsScrew = m_bHoleLenAsScrew
        End Get
        Set(ByVal Value As Boolean)
            m_bHoleLenAsScrew = Value
        End Set
    End Property

    Public Property HoleTypeFirst() As Integer
        '
        ' Manage the Type of hole for first screw
        '
        Get
            HoleTypeFirst = m_iHoleStart
        End Get
        Set(ByVal Value As Integer)
            m_iHoleStart = Value
        End Set
    End Property

    Public Property HoleTypeMiddle() As Integer
        '
        ' Manage the Type of hole for middle screw
        '
        Get
            HoleTypeMiddle = m_iHoleInter
        End Get
        Set(ByVal Value As Integer)
            m_iHoleInter = Value
        End Set
    End Property

    Public Property HoleTypeLast() As Integer
        '
        ' Manage the Type of hole for last screw
        '
        Get
            HoleTypeLast = m_iHoleLast
        End Get
        Set(ByVal Value As Integer)
            m_iHoleLast = Value
        End Set
    End Property

    Public Property HoleTollID1() As Integer
        '
        ' Tolerance type to manage for First SCREW
        '
        Get
            HoleTollID1 = m_iHoleTollID1
        End Get
        Set(ByVal Value As Integer)
            m_iHoleTollID1 = Value
        End Set
    End Property

    Public Property HoleTollID2() As Integer
        '
        ' Tolerance type to manage for Middle SCREW
        '
        Get
            HoleTollID2 = m_iHoleTollID2
        End Get
        Set(ByVal Value As Integer)
            m_iHoleTollID2 = Value
        End Set
    End Property

    Public Property HoleTollID3() As Integer
        '
        ' Tolerance type to manage for Last SCREW
        '
        Get
            HoleTollID3 = m_iHoleTollID3
        End Get
        Set(ByVal Value As Integer)
            m_iHoleTollID3 = Value
        End Set
    End Property

    Public Property Texture() As String
        Get
            Return m_strTexture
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
            ' Zero or negative densities are ignored and the previous value is kept.
            If Value > 0# Then
                m_dblDensity = Value
            End If
        End Set
    End Property

    Public Property PartNameMode() As Integer
        Get
            PartNameMode = m_iPartNameMode
        End Get
        Set(ByVal Value As Integer)
            m_iPartNameMode = Value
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
            Return m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    Public Property IDTypeComponent() As Integer
        ' ID Type Componente
        Get
            ' The enum field is exposed as Integer; any integer is accepted on set.
            Return m_iBoltType
        End Get
        Set(ByVal Value As Integer)
            m_iBoltType = Value
        End Set
    End Property

    Public Property Length() As Double
        Get
            ' An unset unit (0) defaults to millimetres, and the getter stores that default.
            If m_iUnit = 0 Then
                m_iUnit = UU.ICUnit.iMillimeters
            End If
            ' The getter converts from page units into m_iUnit and needs m_objShapePart to be
            ' set. The setter stores the value as given, without that conversion.
            Return Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, m_dblL, m_iUnit)
        End Get
        Set(ByVal Value As Double)
            m_dblL = Value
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

    Public ReadOnly Property HeadLength() As Double
        Get
            Return m_dblK
        End Get
    End Property

    Public Property IDNormativa() As Integer
        ' ID Normativa (Lidos, std Bolt, almeno un riferimento presente)
        Get
            Return m_iIDNorma
        End Get
        Set(ByVal Value As Integer)
            m_iIDNorma = Value
        End Set
    End Property

    Public Property Normative() As String
        ' Sigla Normativa
        Get
            Return m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Public Property NormativeDescription() As String
        Get
            Return m_strNormDescr
        End Get
        Set(ByVal Value As String)
            m_strNormDescr = Value
        End Set
    End Property

    Public Property Code() As String
        ' Codifica Elemento    | Code  | ESo, M10x56
        Get
            Return m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property

    Public Property Material() As String
        ' Materiale    | Code  | ESo, M10x56
        Get
            Return m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property

    Public Property FileData() As String
        ' Nome file dei dati    | Code  | ESo, M10x56
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property FileMaterial() As String
        ' Nome del file Materiali    | Materials.ini  | I materiali, presto in .dat
        Get
            Return m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property

    Public Property PartNumber() As String
        ' Part Number    | BOM   | Piani di montaggio 
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property

    Public Property Description() As String
        ' Descrizione per la distinta base    | BOM   | Piani di montaggio 
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property AddToBOM() As Boolean
        ' l'utente ha indicato che questo componente deve essere inserito nella BOM
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        ' indica se modificare aggiungendo un prefisso Utente al Part Number
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        ' Prefisso da aggiungere (solo se abilitato dall'utente)
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        ' indica se modificare aggiungendo un prefisso Utente al Part Number
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    Public Property CustomData() As tCustomData()
        ' Dati Personalizzati
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal Value() As tCustomData)
            m_tDCustoms = Value
        End Set
    End Property

    Public ReadOnly Property Type() As String
        ' Tipo Componente
        Get
            ' forzato
            Return "Bolt"
        End Get
    End Property

#End Region

#Region "IC2DProjectedThread"

    ' IPRO-182
    Public Overrides ReadOnly Property IC2DProjectedThreads_Callout() As String
        Get
            Return m_strCallout
        End Get
    End Property
    ' IPRO-182

    ' necessario a implementare tutto
    Public Overrides Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean
        Try
            ' Outer is the nominal D and inner is D minus the pitch. For example, D 10 and P
            ' 1.5 give an inner diameter of 8.5. Both are converted from millimetres into
            ' system units.
            OuterDiameter = GetValueInSystemUnits(m_dblD)
            InnerDiameter = GetValueInSystemUnits(m_dblD - m_dblP)
        Catch ex As Exception

        End Try
        ' True is returned even when the conversion throws.
        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean
        ' A bolt supplies no hole data, so this always reports failure.
        Return False
    End Function


    Public Overrides Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean
        IsHole = False
        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean
        'IC2DProjectedThreads_GetPositionInformation: Restituisce la posizione del filetto.
        'Il parametro Lenght  è la distanza perpendicolare all'asse Z in cui i disegni devono calcolare la fine filetto
        'Il parametro OffSetDistance è la distanza perpendicolare all'asse Z in cui il disegno calcola l'inizio filetto
        Dim dLength As Double
        Dim dOffSetDistance As Double

        ' The thread ends at L − A and starts at A plus the shape's anchor Z. For example, L
        ' 50 and A 20 give a length of 30 and an offset of 20 plus the anchor.
        dLength = m_dblL - m_dblA
        dOffSetDistance = m_dblA

        dOffSetDistance = dOffSetDistance + Utils.GetShapeAnchorZ(m_objShapePart)

        ' A threaded bar is threaded over its whole length except half a pitch at the start,
        ' and the anchor is not added. For example, L 100 and P 1.5 give an offset of 0.75 and
        ' a length of 99.25.
        If m_iBoltType = BoltTypes.BARRA_FILETTATA Then
            dOffSetDistance = m_dblP / 2
            dLength = m_dblL - dOffSetDistance
        End If

        Length = GetValueInSystemUnits(dLength)
        OffsetDistance = GetValueInSystemUnits(dOffSetDistance)

        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean
        Dim bOk As Boolean = True
        ' Each step runs only when the previous one succeeded. Initialize comes first so that
        ' the later steps read data reloaded from Shape.
        If bOk Then bOk = IC2DProjectedThreads_Initialize(Shape)
        If bOk Then bOk = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If bOk Then bOk = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If bOk Then bOk = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If bOk Then bOk = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If bOk Then bOk = IC2DProjectedThreads_GetIsHole(IsHole)
        If bOk Then bOk = IC2DProjectedThreads_GetTaperProjection(TaperProjection)

        Return bOk
    End Function


    Public Overrides Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean
        'Ritorna un angolo di taper in radianti
        Angle = 0.00
        Return True
    End Function


    Public Overrides Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean
        ' A threaded bar gets no taper projection; every other type does.
        If m_iBoltType = BoltTypes.BARRA_FILETTATA Then
            TaperProjection = False
        Else
            TaperProjection = True
        End If
        Return True
    End Function

    Public Overrides Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean
        VecX = 0.0
        VecY = 0.0
        ' The thread always runs along −Z.
        VecZ = -1.0
        Return True
    End Function

    Public Overrides ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Overrides Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean
        Dim bOK As Boolean = True
        ' A Nothing shape keeps the current shape and still returns True.
        If Shape IsNot Nothing Then
            m_objShapePart = Shape
            bOK = GetData(Shape)
        End If
        Return bOK
    End Function


    Public Overrides ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        Get
            ' The Long flags are narrowed with CInt, which throws for values outside the
            ' Integer range.
            Return CInt(m_lDwgTransferFlags)
        End Get
    End Property

    Private Function GetValueInSystemUnits(ByVal Value As Double) As Double
        Dim cU As New ICAOCommon.UnitUtils

        ' Stored sizes are in page units (as CreateComponent converts the table's rows) and
        ' are converted into the page's system units. This requires m_objShapePart to be set.
        GetValueInSystemUnits = cU.ConvertUnits(m_objShapePart.Page, Value, ICAOCommon.UnitUtils.ICUnit.ic_Meter, _
        ICAOCommon.UnitUtils.ICUnit.iUnited)
        cU = Nothing
    End Function

#End Region

#Region "UPDATE COMPONENT"

    Public Sub PreUpdate(ByVal objShape As Object)

        Dim objShapeIsHistory As Object = Nothing
        Dim bAutomaticMode As Boolean = False

        ' The Alt key state is read once, when the update starts. Holding Alt makes a resized
        ' bolt keep the dragged height instead of the catalogue length.
        bAutomaticMode = My.Computer.Keyboard.AltKeyDown()

        ' GetData failing means the shape is not handled as a Bolt, and nothing below runs.
        If GetData(objShape) Then
            'Ok il pezzo è confermato come Bolt
            m_objShapePart = objShape
            If GetBOMInformation() Then
                ' IPRO-182 calcolo il din prima del parametrico
                ' Reloadata le informazioni di forma e reimposto il pezzo come nuovo.
                ' il Parametrico può modificarne la lunghezza e la tipologia di componente
                ' verifico se è parametrico (ho almeno una parametrica associata
                If m_objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triParameters).Count > 0 Then
                    UpdateParametricalPart()
                Else
                    ' Non è parametrico quindi memorizzo nuovamente i dati 
                    ' e li inserisco nel pezzo
                    LoadData()

                    ' aggiorno anche i parametri Flanged
                    Dim objHistory As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory)
                    ' Only the shapes of the first history item are scanned for the Body
                    ' shape.
                    Dim objShapes As Object = objHistory.Item(1).Shapes
                    Dim i As Integer
                    For i = 1 To objShapes.Count

                        objShapeIsHistory = objShapes.Item(i)

                        If objShapeIsHistory.Name = "Body" Then
                            Dim objSizebox As Object = objShapeIsHistory.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSizeBox).Item(1)
                            ' The height is handled only when no expression is bound to it.
                            ' Otherwise the expression owns the height and this branch is
                            ' skipped.
                            If objSizebox.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.triHeight).Expression = "" Then

                                ' The height and the length are compared in the table's unit (the scene's are page units).
                                Dim dblHeightUpdate As Double = Utils.ConvertFromPageUnitToUnit(objShape.page, objSizebox.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.triHeight).Value, m_iUnit)

                                ' Differences of 0.1 or less count as no resize, so small
                                ' rounding in the sizebox never triggers a rebuild. For
                                ' example, 40.05 against 40 is ignored.
                                If Math.Abs(dblHeightUpdate - Utils.ConvertFromPageUnitToUnit(objShape.page, m_dblL, m_iUnit)) > 0.1 Then
                                    If m_iBoltType = BoltTypes.BARRA_FILETTATA Then
                                        ' A threaded bar takes the dragged height truncated to
                                        ' a whole number, for example 57.8 becomes 57. Its
                                        ' geometry is rebuilt directly, without a catalogue
                                        ' lookup.
                                        m_dblL = Utils.ConvertToSceneUnit(objShape.page, Int(dblHeightUpdate), m_iUnit)
                                        'IPRO-171 La geometria della Barra filettata viene aggiornata in automatico
                                        GeometryUtils.UpdateBarraFilettata(objShapeIsHistory, m_dblD, m_dblL, m_dblP)
                                    Else
                                        'IPRO-187
                                        Dim sValues() As String = Nothing
                                        Dim strLibraryFolder As String = ""
                                        Dim strRelativeFolder As String = ""
                                        ' The data file path is the norm's data folder, then
                                        ' the common component folder (index 0), then
                                        ' m_strDataFile.
                                        strLibraryFolder = Utils.GetLibraryDataFolder(m_iIDNorma)
                                        ' IPRO-232 + presuntivmente anche per ipro-171 
                                        ' ho Modifica il path del file per avere il codice comune
                                        strRelativeFolder = Utils.GetLibraryCompFolder(0)

                                        ' The row is looked up by code and by the truncated
                                        ' height. When no row matches, the shape and length
                                        ' stay as they were, but the licence step below still
                                        ' runs.
                                        If DataUtils.GetComponentData(strLibraryFolder & strRelativeFolder & m_strDataFile, m_strCodice, Int(dblHeightUpdate), m_iUnit, sValues) Then
                                            'IPRO-199
                                            m_strPNData = sValues(sValues.Length - 1).Trim
                                            'IPRO-199

                                            Dim iNCustom As Integer = 0

                                            ' The list is emptied first so custom fields from
                                            ' the previous size never survive. Fields starting
                                            ' with "#" are kept with every "#" removed, for
                                            ' example "#Coating" becomes "Coating".
                                            Array.Resize(m_strCustomDataComp, 0)
                                            For iValue As Integer = 0 To sValues.Length - 1
                                                If sValues(iValue).Trim.StartsWith("#") Then
                                                    Array.Resize(m_strCustomDataComp, iNCustom + 1)
                                                    m_strCustomDataComp(iNCustom) = sValues(iValue).Trim.Replace("#", "")
                                                    iNCustom = iNCustom + 1
                                                End If
                                            Next
                                            Utils.SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)


                                            ' ripristino la Parametria
                                            'IPRO-226 ++
                                            '19-10-2021 il codice era (ii=1) al contrario di quello dei capicorda
                                            m_dblA = Utils.ConvertToSceneUnit(objShape.page, Val(sValues(3)), m_iUnit)
                                            m_dblL = Utils.ConvertToSceneUnit(objShape.page, Val(sValues(2)), m_iUnit)
                                            'IPRO-226 - -
                                            If bAutomaticMode Then m_dblL = Utils.ConvertToSceneUnit(objShape.page, Int(dblHeightUpdate), m_iUnit)
                                            GeometryUtils.UpdateGamboVite(objShapeIsHistory, m_dblD, m_dblL, m_dblA, m_dblP)
                                        End If
                                        'IPRO-187
                                    End If


                                    ' GRAFICO
                                    'Scrittura La dentro
                                    Dim objLic As New IPROMain.IPROLic
                                    Dim lngLicLVl As Long = 0
                                    Dim lngGG As Long = 0
                                    Dim bLicFinal As Boolean = False
                                    Dim objIronCADApp As Object = objShape.application
                                    Dim cZApp As IC.IZBaseApp = Nothing
                                    'ZIronCADApp
                                    Try 'ZInovateApp
                                        ' The application object may expose either ZIronCADApp
                                        ' or ZInovateApp. Each attempt has its own Try so that
                                        ' a failure of the first falls through to the second.
                                        ' cZApp can still be Nothing afterwards.
                                        cZApp = objIronCADApp.ZIronCADApp
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If cZApp Is Nothing Then cZApp = objIronCADApp.ZInovateApp()
                                    Catch ex As Exception
                                    End Try
                                    ' The add-in build checks the licence against the running
                                    ' application. Any other build reads IronPROXT.lic in the
                                    ' application folder, without prompting.
                                    If objLic.IsIronCADAddinVersion() Then
                                        'OK ALla ricerca Addin
                                        objLic.SilentMode = False
                                        ' Only AddinEration and AddinTrial give full mode; any
                                        ' other result leaves basic mode.
                                        Select Case objLic.VerifyIronCADAddInLicense(cZApp)
                                            Case IPROMain.IPROLic.LicenseAddinType.AddinEration
                                                bLicFinal = True
                                            Case IPROMain.IPROLic.LicenseAddinType.AddinTrial
                                                bLicFinal = True

                                        End Select

                                    Else
                                        objLic.SilentMode = True
                                        lngLicLVl = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", , lngGG)
                                        ' Full mode is granted only when the returned level
                                        ' minus the day count equals this fixed value.
                                        If (lngLicLVl - lngGG) = 15061985 Then
                                            bLicFinal = True
                                        Else
                                            bLicFinal = False
                                        End If
                                    End If
                                    objLic = Nothing

                                    ' The geometry was already updated above. Full mode also
                                    ' shows the new length and rewrites the BOM data; basic
                                    ' mode only shows its dialog and leaves the BOM untouched.
                                    If bLicFinal Then
                                        ' Modifica IDNorma sia per bullonI che per Dadi
                                        Dim dlgI As New dlgInfoLen
                                        ' m_dblL is shown here in scene units, not converted
                                        ' to m_iUnit.
                                        dlgI.lblLenValue.Text = m_dblL.ToString()
                                        dlgI.ShowDialog()
                                        ' Modifica della BOM
                                        setBOMInformations(m_objShapePart)
                                        dlgI = Nothing
                                    Else
                                        ' Solo grafico
                                        Dim dlgB As New dlgToolInBasicMode
                                        dlgB.ShowDialog()
                                        dlgB = Nothing
                                    End If

                                End If
                            End If
                            ' Only the first shape named Body is handled, even when its height
                            ' did not change.
                            Exit For
                        End If

                    Next
                End If
            End If
        End If
    End Sub


    Private Sub UpdateParametricalPart()
        ' seleziono il name tramite la parametrica
        If m_objShapePart.Components(IR.EyeShapeComponentTypes.triParameters).Count > 0 Then
            Dim objParametrics As Object = m_objShapePart.Components(IR.EyeShapeComponentTypes.triParameters).Item(1)
            ' verifico che vi siano parametri inseriti nella parametrica
            If objParametrics.NumberOfParameters > 0 Then
                Dim strIPROCode As String = ""
                Dim dblIPROCode As Double = 0.0
                Dim dblIPROLen As Double = 0.0
                Dim i1 As Integer
                Dim lParamID As Long
                ' ricerco il Codice negli attributi della parametrica
                For i1 = 1 To objParametrics.NumberOfParameters
                    lParamID = objParametrics.GetParameterAt(i1)
                    If objParametrics.ParameterName(lParamID) = "IPROCode" Then
                        dblIPROCode = CDbl(objParametrics.ParameterValue(lParamID))

                        ' IPRO-199
                        If m_iUnit = UU.ICUnit.iMillimeters Then
                            ' A metric code is "M" followed by the value, for example 10 gives
                            ' "M10".
                            strIPROCode = "M" & CStr(dblIPROCode)
                        Else ' Se l'unità di misura sono Pollici
                            ' For inches, the fractional part is scaled by 10^7, padded and
                            ' cut to four digits. For example, 0.25 gives "2500000", then
                            ' "2500", then code "0.2500". Inch codes always switch to norm ID
                            ' 2 and the BTAnsi_2.dat data file.
                            Dim sActualLegth As String = Math.Round((dblIPROCode - Int(dblIPROCode)) * 10000000).ToString("0000000")
                            If sActualLegth.Length < 4 Then sActualLegth = sActualLegth.PadRight(4, "0"c)
                            strIPROCode = CStr(Int(dblIPROCode)) & "." & sActualLegth.Substring(0, 4)

                            m_iIDNorma = 2 'IPRO-186
                            m_strDataFile = "BTAnsi_2.dat" 'IPRO-186
                        End If

                        ' IPRO-199
                    End If
                    If objParametrics.ParameterName(lParamID) = "IPROLen" Then
                        dblIPROLen = CDbl(objParametrics.ParameterValue(lParamID))
                    End If
                Next

                ' se ho trovato dei dati
                If dblIPROCode > 0 Then
                    ' confronto i dati del pezzo con quelli inseriti 
                    Dim dblL As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, m_dblL, m_iUnit)
                    ' The part is rebuilt only when the code or the length differs. The early
                    ' Return leaves m_bDontStoreData untouched.
                    If strIPROCode <> m_strCodice Or dblL <> dblIPROLen Then
                        ' modifico il pezzo
                        m_strCodice = strIPROCode
                        m_dblL = dblIPROLen
                        ' evita che il Tag venga aggiornsto
                        m_bDontStoreData = True
                        CreateInPart(m_objShapePart)
                    Else
                        Return
                    End If
                    ' metto la variabile come libero
                    m_bDontStoreData = False
                End If
            End If
        End If
    End Sub
#End Region

End Class
