Imports System.Runtime.InteropServices
Imports IronCADCOMInterop
Imports interop.ICApiIronCAD
Imports ICAOCommon
Imports ICAOCommon.UnitUtils
Imports ICAOCommon.SceneUtils
Imports ICAOStandard.BearingStandards
Imports IPROMain.IPROLic
Imports IPROGetICOpenDialogs.GetICOpenWindows
Imports System

''' <summary>
''' COM class registered for the host. CLASS_ID below repeats this GUID in braces, and
''' SetShapeBehavior binds shapes to CLASS_ID, so the two must stay identical.
''' </summary>
<Guid("B83D93FF-0BBF-11D5-85DD-00E08110F9CF")> _
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("Cuscinetti.IPBallBearing")> _
Public Class IPBallBearing
#Region "Private member variables"
    Private m_iBearingType As Integer 'Rappresenta il tipo di cuscinetto
    Private m_dblBoreDiameter As Double 'Diametro interno
    Private m_dblOutsideDiameter As Double 'Diametro esterno
    Private m_dblThickness As Double 'Spessore
    Private m_bIsFullDetailed As Boolean 'Indica se la full geometry deve essere creata o meno
    Private m_lngCompID As Long 'ID di inserimento componente
    Private m_iDirection As Integer 'Indica la direzione di inserimento
    Private m_iIDNorma As Integer 'Indica l'ID della norma
    Private m_strNorma As String 'Indica il nome della norma
    Private m_strNormDescr As String 'Indica la descrizione della norma
    Private m_strCodice As String 'Indica il codice
    Private m_strMatCode As String 'Indica il codice del materiale da associare
    Private m_strDataFile As String 'Indica il file di dati del componente
    Private m_strFileMaterial As String 'Indica il file da cui prendere la descrizione del metriale
    Private m_strDesCode As String 'Descrive la tipologia del componenete (IronPRO)
    Private m_strPNData As String 'Identifica l'equivalent nella normativa
    Private m_strPartNumber As String 'Indica il partnumber
    Private m_strDescription As String 'Descrive il componente (al contrario del partnumber che lo identifica)
    Private m_bAddToBOM As Boolean 'Indica se il componente deve essere inserito nella distinta componenti
    Private m_bUsePNPrefix As Boolean 'Indica se bisogna inserire il prefisso di configurazione al partnumber del componente
    Private m_strPNPrefix As String 'Identifica il prefisso al partnumber del componente
    Private m_iAutoPartNumber As Integer 'Indica come inserire il Part Number ed il Description
    Private m_iPartNameMode As Integer 'Selezione modo inserimento nome componente  
    ''' <summary>
    ''' Sized to 50 slots by setBOMInformations and to 26 (or Count + 6) slots by GetBOMInformation.
    ''' Empty titles or values mark unused slots.
    ''' </summary>
    Private m_tDCustoms() As tCustomData  'dati custom per la distinta componenti
    Private m_strCustomDataComp() As String 'dati custom specifici del componente
    Private m_iShapeType As Integer 'Rappresenta il tipo di entità inserita 0->IZPart, 1->IZAssembly
    Private m_objShapeMain As Object 'Rappresenta lo shape principale
    Private m_cIZElement As IZElement 'IZElement da cui prendere i dati del BOM
    Private m_bAuthoredState As Boolean 'Stato dello shape
    Private m_objShapePart As Object 'Shape che descrive la part geometry
    Private m_iUnit As UnitUtils.ICUnit
    ''' <summary>
    ''' Bearing steel in g/cm3, multiplied by 1000 before it is written to MassDensity (kg/m3): 7800.
    ''' </summary>
    Private Const DENSITY As Double = 7.8
    ''' <summary>
    ''' Must equal the Guid attribute on the class. It is what SetShapeBehavior attaches to each
    ''' created shape.
    ''' </summary>
    Private Const CLASS_ID As String = "{B83D93FF-0BBF-11D5-85DD-00E08110F9CF}"
#End Region

#Region "Init and Terminate"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Rebuilds the object from an existing shape. If the shape carries no bearing data, GetData
    ''' leaves the fields at their defaults; both results are ignored here.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        'Setto lo shape principale
        m_objShapeMain = objShapePart

        'Cerco di capire se il dado è inseridto nel file corrente o meno
        GetData(m_objShapeMain)

        'Si prendono i dati del BOM
        GetBOMInformation()
    End Sub

    Public Property UnitOfMeasure() As UnitUtils.ICUnit
        Set(ByVal value As UnitUtils.ICUnit)
            m_iUnit = value
        End Set
        Get
            Return m_iUnit
        End Get
    End Property

    Public Property PartNameMode() As Integer
        Set(ByVal value As Integer)
            m_iPartNameMode = value
        End Set
        Get
            Return m_iPartNameMode
        End Get
    End Property

    Public Property AuthoredState() As Boolean
        Set(ByVal value As Boolean)
            m_bAuthoredState = value
        End Set
        Get
            Return m_bAuthoredState
        End Get
    End Property

    Public Property ShapeType() As Integer
        Set(ByVal value As Integer)
            m_iShapeType = value
        End Set
        Get
            Return m_iShapeType
        End Get
    End Property

    Public ReadOnly Property DiameterInternal() As Double
        Get
            Return (m_dblBoreDiameter)
        End Get
    End Property

    Public ReadOnly Property DiameterExternal() As Double
        Get
            Return (m_dblOutsideDiameter)
        End Get
    End Property

    Public Property IsFullDetailed() As Boolean
        Set(ByVal value As Boolean)
            m_bIsFullDetailed = value
        End Set
        Get
            Return m_bIsFullDetailed
        End Get
    End Property

    Public Property CompUniqueID() As Long
        Set(ByVal value As Long)
            m_lngCompID = value
        End Set
        Get
            Return m_lngCompID
        End Get
    End Property

    'Prendo lo shape principale
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapeMain
        End Get
    End Property

    'Prendo lo IZElement
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property

    Public Property IDTypeComponent() As Integer
        Set(ByVal value As Integer)
            m_iBearingType = value
        End Set
        Get
            Return m_iBearingType
        End Get
    End Property

    Public Property IDNormativa() As Integer
        Set(ByVal value As Integer)
            m_iIDNorma = value
        End Set
        Get
            Return m_iIDNorma
        End Get
    End Property

    Public Property Normative() As String
        Set(ByVal value As String)
            m_strNorma = value
        End Set
        Get
            Return m_strNorma
        End Get
    End Property

    Public Property NormativeDescription() As String
        Set(ByVal value As String)
            m_strNormDescr = value
        End Set
        Get
            Return m_strNormDescr
        End Get
    End Property

    Public Property Code() As String
        Set(ByVal value As String)
            m_strCodice = value
        End Set
        Get
            Return m_strCodice
        End Get
    End Property

    Public Property Material() As String
        Set(ByVal value As String)
            m_strMatCode = value
        End Set
        Get
            Return m_strMatCode
        End Get
    End Property

    Public Property FileData() As String
        Set(ByVal value As String)
            m_strDataFile = value
        End Set
        Get
            Return m_strDataFile
        End Get
    End Property

    Public Property FileMaterial() As String
        Set(ByVal value As String)
            m_strFileMaterial = value
        End Set
        Get
            Return m_strFileMaterial
        End Get
    End Property

    Public Property PartNumber() As String
        Set(ByVal value As String)
            m_strPartNumber = value
        End Set
        Get
            Return m_strPartNumber
        End Get
    End Property

    Public Property Description() As String
        Set(ByVal value As String)
            m_strDescription = value
        End Set
        Get
            Return m_strDescription
        End Get
    End Property

    Public Property AddToBOM() As Boolean
        Set(ByVal value As Boolean)
            m_bAddToBOM = value
        End Set
        Get
            Return m_bAddToBOM
        End Get
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        Set(ByVal value As Boolean)
            m_bUsePNPrefix = value
        End Set
        Get
            Return m_bUsePNPrefix
        End Get
    End Property

    Public Property PrefixPartNumber() As String
        Set(ByVal value As String)
            m_strPNPrefix = value
        End Set
        Get
            Return m_strPNPrefix
        End Get
    End Property

    Public Property PartNumberAuto() As Integer
        Set(ByVal value As Integer)
            m_iAutoPartNumber = value
        End Set
        Get
            Return m_iAutoPartNumber
        End Get
    End Property

    Public Property CustomData() As tCustomData()
        Set(ByVal value As tCustomData())
            m_tDCustoms = value
        End Set
        Get
            Return m_tDCustoms
        End Get
    End Property

    Public Property Direction() As Integer
        Set(ByVal value As Integer)
            m_iDirection = value
        End Set
        Get
            Return m_iDirection
        End Get
    End Property
#End Region

#Region "Event Double Click Handler for Component Editing"
    ''' <summary>
    ''' Handles a double-click on a placed bearing. The licence state is worked out first. The
    ''' editor opens only if the shape carries bearing data, the data file lookup has run and the
    ''' BOM read succeeds.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        'Generic IPRO License Manager
        Dim cLicence As New IPROMain.IPROLic
        Dim lValue As Long
        Dim lRetrieveTime As Long
        Dim bTrialversion As Boolean = False

        ' Check license
        Dim objApp As Object
        objApp = objPart.application

        Dim objBaseApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        ' ZIronCADApp is tried first and ZInovateApp second. Exceptions from either lookup are
        ' swallowed.
        Try
            objBaseApp = objApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If objBaseApp Is Nothing Then objBaseApp = objApp.ZInovateApp
        Catch ex As Exception
        End Try

        Dim lProcessID As Integer = CInt(objBaseApp.GetProcessID)
        Dim objOpenICWin As New IPROGetICOpenDialogs.GetICOpenWindows

        ' No editor is opened while another dialog of the same host process is still open.
        If Not objOpenICWin.AreAllDialogsClosed(lProcessID) Then Exit Sub

        If cLicence.IsIronCADAddinVersion Then
            cLicence.SilentMode = False
            Select Case cLicence.VerifyIronCADAddInLicense(objBaseApp)
                ' Both the trial and the dongle results set bTrialversion. Any other result leaves
                ' it False.
                Case IPROMain.IPROLic.LicenseAddinType.IPROAddinTrial : bTrialversion = True
                Case IPROMain.IPROLic.LicenseAddinType.IPROAddinDongle : bTrialversion = True
            End Select
        Else
            cLicence.SilentMode = True
            lValue = cLicence.verifyLicense(Utils.GetAppFolder & "\" & "IronPROXT.lic", "", lRetrieveTime)

            ' bTrialversion is True only when the returned value minus the retrieve time equals
            ' this fixed constant.
            If (lValue - lRetrieveTime) <> 15061985 Then
                bTrialversion = False
            Else
                bTrialversion = True
            End If
        End If

        OpenEditor(objPart, bTrialversion)
    End Sub

    ''' <summary>The double-click after the licence check: the editor on the bearing (returned when it opened).</summary>
    Friend Function OpenEditor(ByVal objPart As Object, ByVal bTrialversion As Boolean) As dlgBearings
        Dim objApp As Object
        ' If the part is succesfully created then 
        If GetData(objPart) Then
            ' GetData has already refreshed the fields from the shape. LoadData then recomputes
            ' the dimensions from the data file without rebuilding geometry, and GetBOMInformation
            ' reads the current BOM values.
            m_objShapeMain = objPart

            'Carico i dati in memoria perché ho bisogno di alcune informazioni
            LoadData()

            'GetBOMInformation and if the operation success then display the Dialog Box
            If GetBOMInformation() Then
                'Creo la finestra per la gestione del componente
                Dim frm As New dlgBearings()

                'Passo l'handle della finestra che si occuperà del rendering
                objApp = objPart.application
                ' The host window handle is wrapped so the dialog is shown owned by the main
                ' window. LicenseExpired is set to the inverse of bTrialversion, so a trial or
                ' dongle result marks the licence as not expired.
                Dim hwnd As Integer = objApp.hwnd
                Dim hWnd1 As New Win32HWNDWrapper(hwnd)

                'Lo passo alla finestra principale
                frm.LicenseExpired = Not bTrialversion
                frm.OnEdit = True
                frm.ComponentToEdit = Me
                frm.PartToEdit = objPart

                'Apro la finestra
                frm.Show(hWnd1)
                Return frm
            End If
        End If
    End Function
#End Region

#Region "Creation"
    ''' <summary>
    ''' Direction is always reset to 0. ShapeType 0 builds a part; any other value builds an
    ''' assembly.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        'Imposto la direzione di inserimento
        m_iDirection = 0

        'Verifico se bisogna inserire una part o un assembly
        If (m_iShapeType = 0) Then
            m_objShapeMain = CreatePart(objParent)
        Else
            m_objShapeMain = CreateAssembly(objParent)
        End If

        'Ritorno lo shape principale
        Return (m_objShapeMain)
    End Function

    ''' <summary>
    ''' Adds a new shape under the history parent of objParent and fills it through CreateInPart.
    ''' m_objShapeMain ends up pointing at the new shape.
    ''' </summary>
    Private Function CreatePart(ByVal objParent As Object) As Object
        Dim cTools As New ICAOCommon.SceneUtils 'SceneUtils
        Dim objNewShapeParent As Object 'Shape padre
        Dim objShape As Object 'Shape creato

        'Recupero lo shape parent
        objNewShapeParent = cTools.GetShapeHistory(objParent)

        'Aggiungo uno shape part in cui metterò i dettagli geometrici
        objShape = objNewShapeParent.Shapes(3).Add
        m_objShapeMain = objShape

        'Creo la parte interna del componente
        CreateInPart(m_objShapeMain)

        'Rilascio la memoria
        cTools = Nothing

        'Ritorno lo shape principale
        Return (m_objShapeMain)
    End Function

    ''' <summary>
    ''' The new shape goes into the first item of the parent's Components(2) collection and is
    ''' filled through CreateInAssembly.
    ''' </summary>
    Private Function CreateAssembly(ByVal objParent As Object) As Object
        Dim objNewShapeParent As Object 'Shape padre
        Dim objShape As Object 'Shape creato

        'Cerco di capire se è inserito un assembly o meno
        objNewShapeParent = objParent.Components(2).Item(1)

        'Aggiungo uno shape part in cui metterò i dettagli geometrici
        objShape = objNewShapeParent.Shapes(1).Add
        m_objShapeMain = objShape

        'Creo la parte interna del componente
        CreateInAssembly(m_objShapeMain)

        'Ritorno lo shape principale
        Return (m_objShapeMain)
    End Function

    ''' <summary>
    ''' Returns False without changing geometry when the code is not found in the data file.
    ''' ResetShapeBehavior has already run by then, and SetShapeBehavior is reached only on success.
    ''' </summary>
    Private Function CreateInAssembly(ByRef objShape As Object) As Boolean
        'Dichiaro le variabili
        Dim strValues() As String = Nothing 'Array con i dati del componente
        Dim strFolderData As String 'Cartella dati
        Dim strFolderComp As String 'Cartella bitmap

        'Genero un ID univoco
        If m_lngCompID = 0 Then
            ' An ID is generated only when none is set. Rebuilding an existing bearing keeps its
            ' ID, which SetData stores in slot (1, 2).
            m_lngCompID = Utils.GenerateUniqueID()
        End If

        'Reset Shape behavior
        Utils.ResetShapeBehavior(objShape)

        'Setto lo shape principale
        m_objShapeMain = objShape

        'Non ho mai letto i dati componente, quindi procedo
        strFolderData = ""
        strFolderComp = ""
        ' The data folder, component folder and file name are joined with no separator inserted.
        ' The last field of the returned record is kept as m_strPNData, which fills the <X> token.
        strFolderData = Utils.GetLibraryDataFolder(m_iIDNorma) 'Riprendo la cartella di lavoro dei dati data l'ID della norma
        strFolderComp = Utils.GetLibraryCompFolder(0) 'Riprendo la cartella di lavoro delle parti geometriche

        'Prendo i dati e verifico che non ci siano stati dei problemi nel recupero dei dati
        'Verifico se il codice è presente nel file selezionato
        If DataUtils.GetComponentData(strFolderData & strFolderComp & m_strDataFile, m_strCodice, m_iUnit, strValues) Then
            'Setto il part number data, che è presente all'interno dell'array
            m_strPNData = strValues(strValues.Length - 1).Trim

            'Processo i custom data in maniera separata
            Dim iCounter As Integer = 0
            ' Starts as an empty array rather than Nothing. A record with no '#' fields therefore
            ' stores an empty custom list.
            ReDim m_strCustomDataComp(-1)
            For j As Integer = 0 To strValues.Length - 1
                ' Fields starting with '#' are custom data. Replace strips every '#', not only the
                ' leading one: "#A#B=1" becomes "AB=1".
                If strValues(j).Trim.StartsWith("#") = True Then
                    ReDim Preserve m_strCustomDataComp(iCounter)
                    m_strCustomDataComp(iCounter) = strValues(j).Trim.Replace("#", "")

                    iCounter += 1
                End If
            Next

            'Aggiungo i custom data
            Utils.SetCustomDataFileData(objShape, m_strCustomDataComp)

            'Cerco di capire se è inserito un assembly o meno
            Dim objNewShapeAssembly As Object 'Shape assieme
            ' Old sub-shapes of the assembly's first component item are removed before the new
            ' geometry is built. Otherwise repeated edits would stack copies.
            objNewShapeAssembly = m_objShapeMain.Components(2).Item(1)

            Dim objSceneTools As New ICAOCommon.SceneUtils 'SceneUtils

            Dim objSubAssemblies As Object 'Sottoassiemi
            Dim iCount As Integer

            'Inizio copia
            objSubAssemblies = objNewShapeAssembly.Shapes

            'Numero sottoassiemi
            iCount = objSubAssemblies.Count

            ' Deletes from the last index down to 1, so each deletion does not shift the indices
            ' still to be visited.
            For i As Integer = iCount To 1 Step -1
                Dim objTmp As Object = objSubAssemblies.Item(i)

                If Not (objTmp Is Nothing) Then
                    'Cancello le sottoparti
                    objSceneTools.DeleteShape(objTmp)
                End If
            Next

            'Rilascio
            objSceneTools = Nothing

            'Creo la parte interna del componente
            CreateComponent(strValues, True)

            'Update the Page
            m_objShapeMain.page.update()

            'Set the shape behavior
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)

            'otto le informazioni BOM
            Dim cUnitUtils As New ICAOCommon.UnitUtils
            Dim dblThickness As Double
            dblThickness = cUnitUtils.ConvertUnits(m_objShapeMain.page, m_dblThickness, UnitUtils.ICUnit.ICUnit_Millimeter, UnitUtils.ICUnit.ICUnit_Page)

            'Posiziono la palla
            Utils.SetTriBallPosition(m_objShapeMain, 0, 0, 0)

            ' The result is whatever setBOMInformations returns, which is True whenever it runs to
            ' the end.
            CreateInAssembly = setBOMInformations(m_objShapeMain)
        Else
            'An Error has occured
        End If
    End Function

    ''' <summary>
    ''' Same sequence as CreateInAssembly, but the children cleared are those of the shape history
    ''' of objShape.
    ''' </summary>
    Private Function CreateInPart(ByRef objShape As Object) As Boolean
        'Dichiaro le variabili
        Dim strValues() As String = Nothing 'Array con i dati del componente
        Dim strFolderData As String 'Cartella dati
        Dim strFolderComp As String 'Cartella bitmap

        'Genero un ID univoco
        If m_lngCompID = 0 Then
            m_lngCompID = Utils.GenerateUniqueID()
        End If

        'Reset Shape behavior
        Utils.ResetShapeBehavior(objShape)

        'Setto lo shape principale
        m_objShapeMain = objShape

        'Non ho mai letto i dati componente, quindi procedo
        strFolderData = ""
        strFolderComp = ""
        strFolderData = Utils.GetLibraryDataFolder(m_iIDNorma) 'Riprendo la cartella di lavoro dei dati data l'ID della norma
        strFolderComp = Utils.GetLibraryCompFolder(0) 'Riprendo la cartella di lavoro delle parti geometriche

        'Prendo i dati e verifico che non ci siano stati dei problemi nel recupero dei dati
        If DataUtils.GetComponentData(strFolderData & strFolderComp & m_strDataFile, m_strCodice, m_iUnit, strValues) Then
            'Setto il part number data, che è presente all'interno dell'array
            m_strPNData = strValues(strValues.Length - 1).Trim

            'Processo i custom data in maniera separata
            Dim iCounter As Integer = 0
            ReDim m_strCustomDataComp(-1)
            For j As Integer = 0 To strValues.Length - 1
                If strValues(j).Trim.StartsWith("#") = True Then
                    ReDim Preserve m_strCustomDataComp(iCounter)
                    m_strCustomDataComp(iCounter) = strValues(j).Trim.Replace("#", "")

                    iCounter += 1
                End If
            Next

            'Aggiungo i custom data
            Utils.SetCustomDataFileData(objShape, m_strCustomDataComp)

            'Elimino lo shape Part in cui vi erano eventualmente i dettagli geometrici
            'Cancello eventuali figli
            Dim objSceneTools As Object 'SceneUtils
            Dim objTmp As Object

            objSceneTools = New ICAOCommon.SceneUtils

            objTmp = objSceneTools.GetShapeHistory(objShape)

            'Prendo le sottoparti
            Dim objSubParts As Object 'Sottoparti
            Dim iCount As Integer

            'Ciclo fra le sottoparti
            objSubParts = objTmp.Shapes

            'Numero sottoparti
            iCount = objSubParts.Count

            ' Deletes back to front for the same reason as in CreateInAssembly: 1-based indices
            ' stay valid as the collection shrinks.
            For i As Integer = iCount To 1 Step -1
                Dim objTmp2 As Object = objSubParts.Item(i)

                If Not (objTmp2 Is Nothing) Then
                    'Cancello le sottoparti
                    objSceneTools.DeleteShape(objTmp2)
                End If
            Next

            'Rilascio
            objSceneTools = Nothing

            'Creo la parte interna del componente
            CreateComponent(strValues, True)

            'Update the Page
            m_objShapeMain.page.update()

            'Set the shape behavior
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)

            'otto le informazioni BOM
            Dim cUnitUtils As New ICAOCommon.UnitUtils
            Dim dblThickness As Double
            dblThickness = cUnitUtils.ConvertUnits(m_objShapeMain.page, m_dblThickness, UnitUtils.ICUnit.ICUnit_Millimeter, UnitUtils.ICUnit.ICUnit_Page)

            'Posiziono la palla
            Utils.SetTriBallPosition(m_objShapeMain, 0, 0, 0)

            CreateInPart = setBOMInformations(m_objShapeMain)
        Else
            'An Error has occured
        End If
    End Function

    ''' <summary>
    ''' When the existing shape's kind differs from ShapeType, the shape is deleted and rebuilt
    ''' under its original parent. Position and rotation are carried over. Otherwise the contents
    ''' are rebuilt in place.
    ''' </summary>
    Public Function CreateComponents(ByRef objShape As Object) As Boolean
        Dim cTools As New ICAOCommon.SceneUtils 'SceneUtils
        Dim objShapeParent As Object

        'Cerco di capire se lo shape principale deve essere per forza un assembly
        If (objShape.type = eyeShapeTypes.eyeShapeTypePart) Then
            'Se imposto un assembly come oggetto principale del cuscinetto
            If (m_iShapeType = 1) Then
                'Assegno gli oggetti core a NULL
                m_objShapeMain = Nothing
                ' Both references are cleared because the shape they point to is about to be
                ' deleted.
                m_cIZElement = Nothing

                'Assegno gli handlers breponse
                Utils.ResetInteractor(objShape.page)

                'Prendo il parent dello shape originale così da essere sicuri del fatto che il parent rimarrà tale 
                'anche in altri metodi, in cui IronCAD fa disastri
                objShapeParent = cTools.GetShapeParent(objShape)

                'Prendo la posizione dell'oggetto corrente
                Dim dblLocX As Double
                Dim dblLocY As Double
                Dim dblLocZ As Double

                ' Position and rotation must be read before DeleteShape, since the shape is gone
                ' afterwards. Rotation is kept as four components X, Y, Z, W.
                Utils.GetShapePosition(objShape, dblLocX, dblLocY, dblLocZ)

                'Prendo la rotazione dell'oggetto corrente
                Dim dblDirX As Double
                Dim dblDirY As Double
                Dim dblDirZ As Double
                Dim dblDirW As Double

                Utils.GetShapeRotation(objShape, dblDirX, dblDirY, dblDirZ, dblDirW)

                'Inserisco un Assembly al posto di un Part
                cTools.DeleteShape(objShape)

                'Creo un assembly
                objShape = CreateAssembly(objShapeParent)

                'Imposto la posizione dell'oggetto corrente
                Utils.SetShapePosition(objShape, dblLocX, dblLocY, dblLocZ)
                Utils.SetShapeRotation(objShape, dblDirX, dblDirY, dblDirZ, dblDirW)

                ' CreateAssembly has already filled the new shape through CreateInAssembly, so
                ' there is nothing left to do here.
                CreateComponents = True
                Exit Function
            End If
            'Se invece l'oggetto è cambiato come componente
        Else
            'Se imposto una part come oggetto principale del cuscinetto
            If (m_iShapeType = 0) Then
                'Assegno gli oggetti core a NULL
                m_objShapeMain = Nothing
                m_cIZElement = Nothing

                'Assegno gli handlers breponse
                Utils.ResetInteractor(objShape.page)

                'Prendo il parent dello shape originale così da essere sicuri del fatto che il parent rimarrà tale 
                'anche in altri metodi, in cui IronCAD fa disastri
                objShapeParent = cTools.GetShapeParent(objShape)

                'Prendo la posizione dell'oggetto corrente
                Dim dblLocX As Double
                Dim dblLocY As Double
                Dim dblLocZ As Double

                Utils.GetShapePosition(objShape, dblLocX, dblLocY, dblLocZ)

                'Prendo la rotazione dell'oggetto corrente
                Dim dblDirX As Double
                Dim dblDirY As Double
                Dim dblDirZ As Double
                Dim dblDirW As Double

                Utils.GetShapeRotation(objShape, dblDirX, dblDirY, dblDirZ, dblDirW)

                'Inserisco un Part al posto di un Assembly
                cTools.DeleteShape(objShape)

                'Creo un part
                objShape = CreatePart(objShapeParent)

                'Imposto la posizione dell'oggetto corrente
                Utils.SetShapePosition(objShape, dblLocX, dblLocY, dblLocZ)
                Utils.SetShapeRotation(objShape, dblDirX, dblDirY, dblDirZ, dblDirW)

                ' CreatePart has already filled the new shape through CreateInPart.
                CreateComponents = True
                Exit Function
            End If
        End If

        ' The shape already has the right kind, so only its contents are rebuilt.
        If (m_iShapeType = 0) Then
            'Creo la parte interna del cuscinetto
            CreateComponents = CreateInPart(objShape)
        Else
            'Creo la parte interna del cuscinetto
            CreateComponents = CreateInAssembly(objShape)
        End If
    End Function

    ''' <summary>
    ''' Writes part number, description, shape name, BOM flag, custom properties and stored settings
    ''' to the shape. Part-number mode: 0 sets both, 2 sets only the part number, 3 sets only the
    ''' description, 1 sets neither. Name mode: 1 uses the description, 2 never renames, any other
    ''' value uses the standard name.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim strFolderData As String 'Cartella dati
        Dim strFolderComp As String 'Cartella bitmap
        Dim strFileINI As String

        'Setto gli indici doi dimensione
        strFolderData = ""
        strFolderComp = ""
        ' strFolderComp stays empty in this method. Material lookups here therefore read the data
        ' folder followed directly by the material file name.
        strFolderData = Utils.GetLibraryDataFolder(m_iIDNorma) 'Riprendo la cartella di lavoro dei dati data l'ID della norma

        'Setto lo shape principale
        m_objShapeMain = objShape
        ' A component made for a BOM-only update has not read its catalogue row yet (unit, sizes, PN data).
        If m_iUnit = 0 Then LoadData()

        Dim strStqStdPN As String = ""   ' Stq Part Number standard
        strFileINI = Utils.GetLibraryINIFile(0) 'Riprendo il nome del file ini


        'Procedo con la parte relativa alla gestione BOM
        Dim cIZElement As IZElement

        If (m_iAutoPartNumber <> 1) Then    'Selezione STQ Part Number manuale 

            Dim strTempDescription As String = ""
            Dim strTempPartNumber As String = ""

            ' Reads the part-number and description templates for article 0 and the current
            ' bearing type. If the read fails, both strings are left as they were.
            If DataUtils.GetPartNumberAndDescription(strFolderData, strFileINI, 0, m_iBearingType, strTempPartNumber, strTempDescription) Then

                strTempPartNumber = strTempPartNumber.Trim().Replace(vbTab, "")

                Dim strMatCodeC As String = ""
                Dim strMatCodeD As String = ""

                Dim bUsedStqStdPN As Boolean = False

                ' Verifica se Part Number indicato come standard stq associat all'Article=0 e Componente=cono
                If strTempPartNumber.Contains("@") Then
                    ' Text after '@' is a separate template for the shape name. For example
                    ' "PN-<C>@STD <C>" with code 6204 gives part number "PN-6204" and name "STD
                    ' 6204".
                    Dim strPNParts() As String = strTempPartNumber.Split(New Char() {"@"c}, StringSplitOptions.RemoveEmptyEntries)
                    strTempPartNumber = strPNParts(0).Trim
                    bUsedStqStdPN = True
                    ' Tokens: <C> code, <M> material code, <N> norm, <ND> norm description, <X>
                    ' the last data-file field. <Mc> and <Md> are only dropped in the name, never
                    ' looked up.
                    strStqStdPN = strPNParts(1).Trim

                    ' Esegue le sostituzioni all'interno dei caratteri spec nello Stq Standard Part Number
                    strStqStdPN = strStqStdPN.Replace("<C>", m_strCodice)
                    strStqStdPN = strStqStdPN.Replace("<M>", m_strMatCode)
                    strStqStdPN = strStqStdPN.Replace("<N>", m_strNorma)
                    strStqStdPN = strStqStdPN.Replace("<ND>", m_strNormDescr)
                    strStqStdPN = strStqStdPN.Replace("<X>", m_strPNData)
                    strStqStdPN = strStqStdPN.Replace("<Mc>", "")
                    strStqStdPN = strStqStdPN.Replace("<Md>", "")
                End If

                If (m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2) Then

                    m_strPartNumber = strTempPartNumber

                    ' Esegue le sostituzioni all'interno del Part Number 
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)


                    ' The material file is read only when the template asks for <Mc> or <Md>. The
                    ' results are kept in strMatCodeC/D and reused for the description.
                    If (m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>")) Then

                        ' Ricerca il codice e la descrizione del materiale nei file materiali
                        DataUtils.GetMaterialInfo(strFolderData & strFolderComp & m_strFileMaterial, m_strMatCode, strMatCodeC, strMatCodeD)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", strMatCodeC)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", strMatCodeD)
                    End If

                    ' Se non è stato trovato lo Stq Standard Part Number imposta il Part Number come Stq Standard 
                    If Not bUsedStqStdPN Then
                        ' Without an '@' part, the shape name is the part number before the prefix
                        ' is added. With prefix "X-" and part number "6204", the BOM gets "X-6204"
                        ' and the shape is named "6204".
                        strStqStdPN = m_strPartNumber
                    End If

                    ' Verifica se è stato indicato un codice prefisso al part number in alternativa alla configurazione StqManager
                    If m_bUsePNPrefix Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If


                End If

                ' Verifica se deve essere inserita nel BOM la descrizione
                If (m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3) Then

                    ' In mode 2 this block is skipped, so the description keeps whatever value it
                    ' already had.
                    strTempDescription = strTempDescription.Trim().Replace(vbTab, "")
                    m_strDescription = strTempDescription

                    ' Esegue le sostituzioni all'interno della descrizione
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                    m_strDescription = m_strDescription.Replace("<X>", m_strPNData)

                    If (m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>")) Then

                        ' Ricerca il codice e la descrizione del materiale nei file materiali
                        If (strMatCodeC = "" And strMatCodeD = "") Then
                            DataUtils.GetMaterialInfo(strFolderData & strFolderComp & m_strFileMaterial, m_strMatCode, strMatCodeC, strMatCodeD)
                        End If
                        m_strDescription = m_strDescription.Replace("<Mc>", strMatCodeC)
                        m_strDescription = m_strDescription.Replace("<Md>", strMatCodeD)

                    End If  'If (m_strDescription.Contains("<Md>")

                End If 'If (m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3)

            End If

        Else    'Selezione STQ Part Number  automatico

        End If

        ' Utilizzo la descrizione quale nome del componente
        If m_iPartNameMode = 1 Then strStqStdPN = m_strDescription

        ' Verifica che il nome dello shape non sia vuoto
        If strStqStdPN <> "" Then

            ' Renaming is skipped in name mode 2 and whenever the chosen name is empty.
            If (Not (m_iPartNameMode = 2)) Then
                m_objShapeMain.name = strStqStdPN

                'Memorizzo il nome in tutti i simboli dei connettori associati alle facce della part
                Dim cInteractors As Object
                ' Each link is given the same name as the shape. The collection is 1-based.
                cInteractors = m_objShapeMain.Links

                If (Not (cInteractors Is Nothing)) Then

                    Dim iNrInteractors As Integer
                    iNrInteractors = cInteractors.Count()

                    For i As Integer = 1 To iNrInteractors
                        cInteractors.Item(i).Name = strStqStdPN
                    Next
                End If

            End If
        End If 'If ( strStqStdPN <> "" ) Then


        ' The shape is cast to its IZElement view. Only assemblies get the BOM expansion state
        ' set.
        cIZElement = Utils.XformShapeToIZElement(m_objShapeMain)
        m_cIZElement = cIZElement
        If (cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
            Dim cIZAssembly As IZAssembly
            cIZAssembly = cIZElement
            cIZAssembly.BOMDescription = m_strDescription
            cIZAssembly.BOMPartNumber = m_strPartNumber
            cIZAssembly.IncludedInBOM = m_bAddToBOM
            cIZAssembly.SetExpansionStateInBOM(True, False)
        Else
            Dim cIZPart As IZPart
            cIZPart = cIZElement
            cIZPart.BOMDescription = m_strDescription
            cIZPart.BOMPartNumber = m_strPartNumber
            cIZPart.IncludedInBOM = m_bAddToBOM
        End If

        'Recupero i CUSTOM DATA associati al componente
        m_strCustomDataComp = Utils.GetCustomDataFileData(m_objShapeMain)

        'Si prendono i custom data
        Try
            'Setto i custom data
            ReDim m_tDCustoms(-1) 'Cancello la ReDim fatta in precedenza
            ' Fifty slots in total. Slots 0 and 1 hold the measure and norm; the rest take the
            ' data-file and '#' entries. An index past 49 throws, and the outer Catch silently
            ' ends this step.
            ReDim m_tDCustoms(49) 'Resetto le tuple custom

            Dim cIZCustomPropMgr As IZCustomPropMgr
            cIZCustomPropMgr = m_cIZElement.CustomProperties(True)

            ' Existing properties are removed back to front. A failure stops the removal, and
            ' properties added afterwards then sit beside what was left.
            Try
                For i As Integer = cIZCustomPropMgr.Count - 1 To 0 Step -1
                    cIZCustomPropMgr.RemoveAt(i)
                Next
            Catch ex As Exception
            End Try

            ' Measure and norm are always the first two custom properties written.
            cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
            cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)

            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MEASURE
            m_tDCustoms(0).strValue = m_strCodice
            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_NORME
            m_tDCustoms(1).strValue = m_strNorma

            Dim iCustomCounter As Integer = 2

            ' Si verifica se sono stati inseriti dei parametri custom direttamente nel file dati.
            If DataUtils.GetCustomDefined(strFolderData, strFileINI, 0, m_iBearingType, m_tDCustoms, iCustomCounter) Then

                ' Scans every slot from 2 on and fills in the tokens. iCustomCounter goes up once
                ' per non-empty value, and it fixes where the '#' entries are appended below.
                For i As Integer = 2 To m_tDCustoms.Length - 1
                    If (m_tDCustoms(i).strValue <> "") Then

                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", m_strCodice)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", m_strMatCode)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", m_strNorma)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<ND>", m_strNormDescr)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<X>", m_strPNData)

                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Mc>", "")
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Md>", "")

                        iCustomCounter += 1

                    End If
                Next
            End If

            If (Not (m_tDCustoms Is Nothing)) Then

                If (m_tDCustoms.Length > 0) Then

                    For i As Integer = 0 To m_tDCustoms.Length - 1

                        ' Measure and norm were already added above. Titles equal to the length
                        ' resource are never written from this array.
                        If (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MEASURE) And _
                            (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_NORME) And _
                            (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH) Then

                            If (m_tDCustoms(i).strTitle <> "") And _
                                (m_tDCustoms(i).strValue <> "") Then

                                cIZCustomPropMgr.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                            End If
                        End If
                    Next

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Siccome ci possono essere piu occorrenze dello stesso nome del Custom Data si deve sostituire 
                    ' prima di tutto tutte le occorrenze e quindi eventualmente aggiungerne di nuove.

                    If Not (m_strCustomDataComp Is Nothing) Then
                        If (m_strCustomDataComp.Length > 0) Then
                            For i As Integer = 0 To m_strCustomDataComp.Length - 1

                                ' Verifica che il valore non sia vuoto
                                If m_strCustomDataComp(i) <> "" Then


                                    ' "Color=Red" gives title Color and value Red. In "A=B=C" the
                                    ' part after the second '=' is dropped. Entries without '=' or
                                    ' with an empty side are skipped.
                                    Dim strValuesTemp() As String = m_strCustomDataComp(i).Split("="c)

                                    If strValuesTemp.Length > 1 Then

                                        'Verifica che tutti i valori siano impostati
                                        If (strValuesTemp(0) <> "") And (strValuesTemp(1) <> "") Then

                                            m_tDCustoms(iCustomCounter).strTitle = strValuesTemp(0).Trim
                                            m_tDCustoms(iCustomCounter).strValue = strValuesTemp(1).Trim

                                            'Try di inserire il nuovo custom data
                                            cIZCustomPropMgr.AddCustomProp(strValuesTemp(0).Trim, strValuesTemp(1).Trim, True)

                                            iCustomCounter += 1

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

        'Setto il data
        SetData(m_objShapeMain)

        'Setto lo stato dello shape
        m_objShapeMain.AuthoredState = m_bAuthoredState

        'Settaggio densità di default
        If cIZElement.Type <> eZElementType.Z_ELEMENT_ASSEMBLY Then
            ' Density is set on parts only. Any failure is ignored, and the part keeps its current
            ' density.
            Try
                Dim cPP As IZPartProperty
                'Convert density from SQ to IP: KG/M3
                cPP = cIZElement
                cPP.MassDensity = DENSITY * 1000
            Catch ex As Exception
            End Try
        End If

        ' Always True once this point is reached. Exceptions raised before the custom-property
        ' block are not caught here.
        Return (True)
    End Function

#End Region

#Region "Geometry"
    ''' <summary>
    ''' Fields 1 to 3 are bore, outside diameter and thickness in m_iUnit, converted to millimetres.
    ''' Field 8 is passed as an integer to every builder. With bUpdateGeometry False only the
    ''' dimension fields are refreshed. Types outside 1 to 6 do nothing.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)
        'Creo uno standard che manipolerà i dati del cuscinetto
        Dim cStandard As ICAOStandard.BearingStandards
        Dim dblOuterDimensions() As Double = Nothing
        Dim dblScenaDimensions() As Double = Nothing

        'Setto la posizione del cuscinetto FLOATING
        cStandard = New ICAOStandard.BearingStandards
        cStandard.TypeOfBearing = ICAOStandard.BearingStandards.BearingTypes.FloatingBearing

        Dim cConverter As New ICAOCommon.UnitUtils
        Select Case m_iBearingType
            Case 1
                ' Disegna il flat per la forcella in base al prodotto di selezione
                m_dblBoreDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblOutsideDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblThickness = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)

                ' Exact comparison on the converted millimetre values. Only the 8 / 16 / 5
                ' combination gets the outside diameter nudged to 16.00000000001.
                If m_dblBoreDiameter = 8 And m_dblThickness = 5 And m_dblOutsideDiameter = 16 Then
                    '608 - DE Ritocco per dado nel component editor:
                    m_dblOutsideDiameter = 16.00000000001
                End If

                If (bUpdateGeometry = True) Then
                    cStandard.Bearing = 1
                    GetBearingDimensions(dblOuterDimensions, cStandard)

                    ' Slot 0 of the dimension arrays is never filled; the builders read from slot
                    ' 1.
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblOuterDimensions, dblScenaDimensions)

                    'Creo il cuscinetto DG
                    BearingsBall.CreateBC(m_objShapeMain, dblScenaDimensions(1), dblScenaDimensions(2), dblScenaDimensions(3), _
                                                       dblScenaDimensions(4), dblScenaDimensions(5), dblScenaDimensions(6), dblScenaDimensions(7), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))
                End If

            Case 2
                ' Disegna il cuscinetto (non standard) Articolazione sferica DOMM-M-W
                m_dblBoreDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblOutsideDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblThickness = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)

                If (bUpdateGeometry = True) Then
                    cStandard.Bearing = 3
                    GetBearingDimensions(dblOuterDimensions, cStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblOuterDimensions, dblScenaDimensions)

                    'Creo il cuscinetto DG
                    BearingsBall.CreateBA(m_objShapeMain, dblScenaDimensions(1), dblScenaDimensions(2), dblScenaDimensions(3), _
                        dblScenaDimensions(4), dblScenaDimensions(5), dblScenaDimensions(6), _
                        dblScenaDimensions(7), dblScenaDimensions(8), dblScenaDimensions(9), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))

                End If

            Case 3
                ' Disegna il cuscinetto (non standard) Ruota guida in acciaio a gola profonda GRA 30/OC
                m_dblBoreDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblOutsideDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblThickness = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)

                If (bUpdateGeometry = True) Then
                    cStandard.Bearing = 5
                    GetBearingDimensions(dblOuterDimensions, cStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblOuterDimensions, dblScenaDimensions)

                    'Creo il cuscinetto DG
                    BearingsBall.CreateBZ(m_objShapeMain, dblScenaDimensions(1), dblScenaDimensions(2), dblScenaDimensions(3), _
                        dblScenaDimensions(4), dblScenaDimensions(5), dblScenaDimensions(6), _
                        dblScenaDimensions(7), dblScenaDimensions(8), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))

                End If

            Case 4
                ' Disegna la testa snodata (non standard) Tipo KK
                m_dblBoreDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblOutsideDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblThickness = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)

                Dim dblThickness2 As Double = 0

                ' For bore 40, outside 80 and thickness 23 or more, 23 is used for the table
                ' lookup. When geometry is built, 30.2 then replaces slot 3 and m_dblThickness.
                ' Without a rebuild, m_dblThickness stays 23.
                If m_dblBoreDiameter = 40 And m_dblOutsideDiameter = 80 And m_dblThickness >= 23 Then
                    m_dblThickness = 23
                    dblThickness2 = 30.2
                End If

                If (bUpdateGeometry = True) Then
                    cStandard.Bearing = 6
                    GetBearingDimensions(dblOuterDimensions, cStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblOuterDimensions, dblScenaDimensions)

                    If (dblThickness2 > 0) Then
                        dblScenaDimensions(3) = Utils.ConvertMMtoScene(m_objShapeMain.page, dblThickness2)
                        m_dblThickness = dblThickness2
                    End If

                    'Creo il cuscinetto DG
                    BearingsBall.CreateBK(m_objShapeMain, dblScenaDimensions(1), dblScenaDimensions(2), dblScenaDimensions(3), _
                        dblScenaDimensions(4), dblScenaDimensions(5), dblScenaDimensions(6), _
                        dblScenaDimensions(7), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))

                End If

            Case 5
                ' Disegna il cuscinetto (non standard) Ruota guida in acciaio a gola piana GR
                m_dblBoreDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblOutsideDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblThickness = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)

                If bUpdateGeometry Then
                    cStandard.Bearing = 7
                    GetBearingDimensions(dblOuterDimensions, cStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblOuterDimensions, dblScenaDimensions)

                    'Creo il cuscinetto GG
                    BearingsBall.CreateBG(m_objShapeMain, dblScenaDimensions(1), dblScenaDimensions(2), dblScenaDimensions(3), _
                        dblScenaDimensions(4), dblScenaDimensions(5), dblScenaDimensions(6), _
                        dblScenaDimensions(7), dblScenaDimensions(8), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))

                End If

            Case 6
                ' Disegna il supporto Riq SWFK 30
                m_dblBoreDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblOutsideDiameter = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)
                m_dblThickness = cConverter.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.ICUnit_Millimeter)

                If bUpdateGeometry Then
                    cStandard.Bearing = 8
                    GetBearingDimensions(dblOuterDimensions, cStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblOuterDimensions, dblScenaDimensions)

                    BearingsBall.CreateBS(m_objShapeMain, dblScenaDimensions(1), dblScenaDimensions(2), dblScenaDimensions(3), _
                        dblScenaDimensions(4), dblScenaDimensions(5), dblScenaDimensions(6), _
                        dblScenaDimensions(7), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Fills slots 1 to 7 for types 1 to 7 (slot 0 unused). Slot 5 takes Dimension3 and slot 4
    ''' takes Dimension4. Types 2, 3 and 5 extend the array to 9 with slot 8. Type 7 extends it to
    ''' 10 with slots 8 and 9.
    ''' </summary>
    Private Sub GetBearingDimensions(ByRef dblDimensions() As Double, _
                                          ByVal cBearingStandard As ICAOStandard.BearingStandards)


        ' The table is set up before any diameter or thickness is assigned to the standard.
        cBearingStandard.SetDimensionsTable()

        Dim bOk As Boolean

        If (m_iBearingType = 1) Or (m_iBearingType = 2) Or (m_iBearingType = 3) Or (m_iBearingType = 4) Or (m_iBearingType = 5) Or (m_iBearingType = 6) Or (m_iBearingType = 7) Then

            ReDim dblDimensions(8)
            cBearingStandard.BoreDiameter = m_dblBoreDiameter
            dblDimensions(1) = m_dblBoreDiameter

            ' A non-positive outside diameter takes both the diameter and the thickness from the
            ' table, even when a thickness was given. A non-positive thickness alone takes only
            ' the thickness from the table.
            If (m_dblOutsideDiameter > 0) Then

                cBearingStandard.OutsideDiameter = m_dblOutsideDiameter
                dblDimensions(2) = m_dblOutsideDiameter

                If (m_dblThickness > 0) Then

                    cBearingStandard.Thickness = m_dblThickness
                    dblDimensions(3) = m_dblThickness

                Else
                    cBearingStandard.Thickness = 0
                    dblDimensions(3) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Thickness, bOk)
                End If

            Else
                cBearingStandard.OutsideDiameter = 0
                dblDimensions(2) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_DiameterMax, bOk)

                dblDimensions(3) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Thickness, bOk)

            End If

            dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension4, bOk)
            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension3, bOk)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension5, bOk)
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension9, bOk)

        End If

        If (m_iBearingType = 2) Then

            ReDim Preserve dblDimensions(9)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension10, bOk)

        End If

        If (m_iBearingType = 3) Then

            ReDim Preserve dblDimensions(9)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension11, bOk)

        End If

        If (m_iBearingType = 5) Then

            ReDim Preserve dblDimensions(9)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension11, bOk)

        End If

        If (m_iBearingType = 7) Then

            ReDim Preserve dblDimensions(10)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension7, bOk)
            dblDimensions(9) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension11, bOk)

        End If

    End Sub

#End Region

#Region "Data Retrieving Methods"
    'Questo metodo viene chiamato quando un componente già inserito viene selezionato dall'utente
    'Il metodo va a fare il riempimento della finestra setup con i dati chiedendoli al componente ed ai dati in esso contenuti
    Private Function LoadData() As Boolean
        'Dichiaro le variabili
        Dim strValues() As String = Nothing 'Array con i dati dei componenti
        Dim strFolderData As String 'Cartella dati
        Dim strFolderComp As String 'Cartella bitmap

        'Tento di prendere i dati fra quelli salvati all'interno del componente
        strFolderData = ""
        strFolderComp = ""
        ' Reloads the record for the stored code and refreshes the custom data stored on the
        ' shape. Dimensions are recomputed with no geometry rebuild. On a failed lookup nothing
        ' changes, and the function returns False.
        strFolderData = Utils.GetLibraryDataFolder(m_iIDNorma) 'Riprendo la cartella di lavoro dei dati data l'ID della norma
        strFolderComp = Utils.GetLibraryCompFolder(0) 'Riprendo la cartella di lavoro delle parti geometriche

        'Prendo i dati e verifico che non ci siano stati dei problemi nel recupero dei dati
        'Verifico se il codice è presente nel file selezionato
        If DataUtils.GetComponentData(strFolderData & strFolderComp & m_strDataFile, m_strCodice, m_iUnit, strValues) Then
            'Setto il part number data, che è presente all'interno dell'array
            m_strPNData = strValues(strValues.Length - 1).Trim

            'Processo i custom data in maniera separata
            Dim iCounter As Integer = 0
            ReDim m_strCustomDataComp(-1)
            For j As Integer = 0 To strValues.Length - 1
                If strValues(j).Trim.StartsWith("#") = True Then
                    ReDim Preserve m_strCustomDataComp(iCounter)
                    m_strCustomDataComp(iCounter) = strValues(j).Trim.Replace("#", "")

                    iCounter += 1
                End If
            Next

            'Aggiungo i custom data
            Utils.SetCustomDataFileData(m_objShapeMain, m_strCustomDataComp)

            'Creo il componente
            CreateComponent(strValues, False)
        End If
    End Function

    'Queste funzioni servono per prendere/mettere i dati all'interno dello shape generico
    Private Function GetBOMInformation() As Boolean
        'Riprendo informazioni principali dal BOM
        Try
            ' Returns True only when every read succeeds; any exception makes it return False. A
            ' property with no value is stored as an empty string.
            Dim cIZElement As IZElement
            cIZElement = Utils.XformShapeToIZElement(m_objShapeMain)
            m_cIZElement = cIZElement
            If (m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                Dim cIZAssembly As IZAssembly
                cIZAssembly = m_cIZElement
                m_strDescription = cIZAssembly.BOMDescription
                m_strPartNumber = cIZAssembly.BOMPartNumber
                m_bAddToBOM = cIZAssembly.IncludedInBOM
            Else
                Dim cIZPart As IZPart
                cIZPart = m_cIZElement
                m_strDescription = cIZPart.BOMDescription
                m_strPartNumber = cIZPart.BOMPartNumber
                m_bAddToBOM = cIZPart.IncludedInBOM
            End If

            'Ricerco i custom data
            Dim cIZCustomPropMgr As IZCustomPropMgr
            cIZCustomPropMgr = cIZElement.CustomProperties(True)

            ' 26 slots by default. With more than 25 properties the array is sized Count + 6, so
            ' every property fits.
            ReDim m_tDCustoms(25) 'Resetto le tuple custom che tengo di default
            If (cIZCustomPropMgr.Count > 25) Then
                ReDim m_tDCustoms(cIZCustomPropMgr.Count + 5) 'Resetto le tuple custom che tengo di default
            End If

            For i As Integer = 0 To cIZCustomPropMgr.Count - 1
                Dim strName As String = ""
                Dim objValue As Object = Nothing
                cIZCustomPropMgr.GetAt(i, strName, objValue)

                m_tDCustoms(i).strTitle = strName
                m_tDCustoms(i).strValue = If(objValue Is Nothing, "", objValue.ToString)
            Next

            'Ho concluso senza errori la lettura del BOM
            Return (True)

        Catch ex As Exception
            Exit Function
        End Try
    End Function

    'Metto i dati all'interno dello shape generico
    Private Sub SetData(ByVal objShape As Object)
        Dim objCustom As Object 'Customizzazione prelevata dallo shape

        ' The bearing's settings live in the shape's Components(34) entry. The first item is
        ' reused when there is one, otherwise a new one is added. The slot numbers below must
        ' match the ones GetData reads back.
        If (objShape.Components(34).Count = 0) Then
            objCustom = objShape.Components(34).Add
        Else
            'Creo/apro il componente "Custom" presente all'interno dello shape
            objCustom = objShape.Components(34).Item(1)
        End If

        'Inserisco i parametri per IronPRO
        objCustom.Variable(2, 0).Value = "IronPRO"
        ' GetData recognises a shape as one of these bearings only when this string and
        ' Variable(1, 0) = 0 are both present. Changing either value stops existing shapes from
        ' being read back.
        objCustom.Variable(2, 1).Value = "IPBallBearing"
        objCustom.Variable(2, 2).Value = m_strDesCode

        '1 - Descrizione Componente
        objCustom.Variable(1, 0).Value = 0
        '2 - TipoComponente
        objCustom.Variable(1, 1).Value = m_iBearingType
        '3 - IDComponente BearingsBall
        objCustom.Variable(1, 2).Value = CDbl(m_lngCompID)
        '4 - Modo inserimento nome componente
        objCustom.Variable(1, 3).Value = m_iPartNameMode
        ' Slot (1, 4) holds the part-number mode and slot (1, 3) the name mode. GetData reads the
        ' same slots.
        objCustom.Variable(1, 4).Value = m_iAutoPartNumber
        '5 - ID Normativa
        objCustom.Variable(1, 5).Value = m_iIDNorma

        '7 - Diametro interno
        objCustom.Variable(2, 7).value = m_dblBoreDiameter.ToString.Replace(",", ".")
        '8 - Diametro esterno
        objCustom.Variable(2, 8).value = m_dblOutsideDiameter.ToString.Replace(",", ".")

        'Rendering
        '10 - Indico se bisogna rendere la full geometry
        objCustom.Variable(1, 10).Value = CInt(m_bIsFullDetailed)
        '13 - Normativa
        objCustom.Variable(2, 13).Value = m_strNorma
        '14 - Codice Componente
        objCustom.Variable(2, 14).Value = m_strCodice
        '15 - File dati componente
        objCustom.Variable(2, 15).Value = m_strDataFile
        '16 - Materiale del componente
        objCustom.Variable(2, 16).Value = m_strMatCode
        '17 - File materiale del componente
        objCustom.Variable(2, 17).Value = m_strFileMaterial

        '47 - Prefisso al part number
        objCustom.Variable(1, 47).Value = CInt(m_bUsePNPrefix)
        ' The prefix flag and the prefix text share index 47, one in the numeric bank and one in
        ' the string bank.
        objCustom.Variable(2, 47).Value = m_strPNPrefix

        '50 È l'unità di misura.
        objCustom.Variable(1, 50).Value = m_iUnit
    End Sub

    'Mi posso prendere i dati dallo shape generico
    Private Function GetData(ByVal objShape As Object) As Boolean
        Dim objCustom As Object 'Customizzazione prelevata dallo shape

        'Bisogna ora capire in che modo prendere i dati
        If (objShape.Components(34).Count > 0) Then
            'Prendo la customizzazione
            objCustom = objShape.Components(34).Item(1)

            'Cerco di recuperare i parametri
            If (objCustom.Variable(2, 1).Value = "IPBallBearing" And objCustom.Variable(1, 0).Value = 0) Then
                m_strDesCode = objCustom.Variable(2, 2).Value

                '2 - TipoComponente
                m_iBearingType = objCustom.Variable(1, 1).Value
                '3 - IDComponente BearingsBall
                m_lngCompID = objCustom.Variable(1, 2).Value
                '5 - ID Normativa
                m_iIDNorma = objCustom.Variable(1, 5).Value
                m_iAutoPartNumber = objCustom.Variable(1, 4).Value
                '4 - Modo inserimento nome componente
                m_iPartNameMode = objCustom.Variable(1, 3).Value

                '7 - Diametro interno
                m_dblBoreDiameter = Val(objCustom.Variable(2, 7).value)
                '8 - Diametro esterno
                m_dblOutsideDiameter = Val(objCustom.Variable(2, 8).value)

                'Rendering
                '10 - Indico se bisogna rendere la full geometry
                m_bIsFullDetailed = objCustom.Variable(1, 10).Value
                '13 - Normativa
                m_strNorma = objCustom.Variable(2, 13).Value
                '14 - Codice Componente
                m_strCodice = objCustom.Variable(2, 14).Value
                '15 - File dati componente
                m_strDataFile = objCustom.Variable(2, 15).Value
                '16 - Materiale del componente
                m_strMatCode = objCustom.Variable(2, 16).Value
                '17 - File materiale del componente
                m_strFileMaterial = objCustom.Variable(2, 17).Value

                m_bUsePNPrefix = objCustom.Variable(1, 47).Value
                '47 - Prefisso al part number da aggiungere
                m_strPNPrefix = objCustom.Variable(2, 47).Value

                m_iUnit = objCustom.Variable(1, 50).Value
                ' A zero unit slot falls back to millimetre, so Val'd data-file values are then
                ' read as millimetres.
                If (m_iUnit = 0) Then
                    m_iUnit = UnitUtils.ICUnit.ICUnit_Millimeter
                End If

                m_bAuthoredState = objShape.AuthoredState

                ' The shape type comes from the actual host shape, not from the stored data. A
                ' part gives 0, anything else gives 1.
                If (objShape.type = eyeShapeTypes.eyeShapeTypePart) Then
                    m_iShapeType = 0
                Else
                    m_iShapeType = 1
                End If

                'Ho concluso senza errori la lettura dei dati
                Return (True)
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills m_tDCustoms from slot 1 up to Count, so the array is sized Count and slot 0 is left
    ''' empty.
    ''' </summary>
    Private Function GetCustomData( ByVal cIZElem As IZElement ) As Boolean
        Dim cIZCustomPropMgr As IZCustomPropMgr
        Dim i As Integer

        cIZCustomPropMgr = cIZElem.CustomProperties( True )
        ReDim m_tDCustoms( cIZCustomPropMgr.Count )
        For i = 1 To cIZCustomPropMgr.Count
            Dim strName As String = ""
            Dim strValue As String = ""
            cIZCustomPropMgr.GetAt( i , strName , strValue )
            m_tDCustoms( i ).strTitle = strName
            m_tDCustoms( i ).strValue = strValue
        Next
    End Function
#End Region
End Class
