' Represents one roller bearing in the IronCAD scene. It reads a catalogue row for the chosen norm
' and code, converts its sizes to millimetres, builds the geometry as a part or an assembly, and
' writes the BOM fields, part name and custom properties onto the shape. The settings live in
' private fields; SetData stores them in the shape's variable component and GetData reads them
' back, so a saved shape can be opened again. Creation runs Create, CreatePart or CreateAssembly,
' CreateInPart or CreateInAssembly, CreateComponent and then setBOMInformations, which ends with
' SetData. Editing runs DblClick for the licence check, then OpenEditor, which calls GetData,
' LoadData and GetBOMInformation before it shows the dialog.
Option Explicit On
Imports System.Runtime.InteropServices
Imports ICAOCommon
Imports ICAOStandard
Imports Cuscinetti.Utils
Imports IPROMain.IPROLic
Imports IPROGetICOpenDialogs


<Guid("B83D9402-0BBF-11D5-85DD-00E08110F9CF"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("Cuscinetti.IPRollerBearing")> _
Public Class IPRollerBearing

#Region "Members"

    ''' <summary>
    ''' Selects the geometry branch in CreateComponent and GetBearingDimensions: 1 RU, 2 RN, 3 RJ, 4
    ''' RT, 5 TS, 6 SL; 7 only gets dimensions and builds nothing. It is also the key for the
    ''' part-number and custom-property lookups in setBOMInformations.
    ''' </summary>
    Private m_iBearingType As Integer
    ''' <summary>
    ''' Bore, outside diameter and thickness in millimetres. CreateComponent fills them from
    ''' catalogue fields 1 to 3 after unit conversion. SetData persists only the two diameters, so
    ''' the thickness is known only after CreateComponent has run.
    ''' </summary>
    Private m_dblBoreDiameter As Double
    Private m_dblOutsideDiameter As Double
    Private m_dblThickness As Double
    Private m_bIsFullDetailed As Boolean
    ''' <summary>
    ''' Unique component id. CreateInPart and CreateInAssembly generate it only while it is zero, so
    ''' rebuilding a shape keeps its id; SetData stores it as number variable 2.
    ''' </summary>
    Private m_lngCompID As Long
    ''' <summary>
    ''' Create resets this to 0; apart from that, only the Direction property reads or writes it.
    ''' </summary>
    Private m_iDirection As Integer
    ''' <summary>
    ''' Norm id. It selects the library data folder that every catalogue and INI lookup starts from.
    ''' </summary>
    Private m_iIDNorma As Integer
    Private m_strNorma As String
    Private m_strNormDescr As String
    Private m_strCodice As String
    Private m_strMatCode As String
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    Private m_strDesCode As String
    ''' <summary>
    ''' Last field of the catalogue row, trimmed; it replaces the &lt;X&gt; placeholder in part
    ''' numbers, descriptions, name formulas and custom values.
    ''' </summary>
    Private m_strPNData As String
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' Part-number mode used by setBOMInformations: 1 skips the catalogue lookup, so the part
    ''' number and description stay as set; 0 builds both; 2 builds only the part number; 3 builds
    ''' only the description.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    ''' <summary>
    ''' Part-name mode: 1 names the shape after the description, 2 never renames it, and any other
    ''' value uses the name formula or the part number.
    ''' </summary>
    Private m_iPartNameMode As Integer
    ''' <summary>
    ''' Custom property title/value pairs shown to the user. setBOMInformations resizes the array to
    ''' 50 entries; GetBOMInformation resizes it to 26 entries, or to the property count plus 6 when
    ''' there are more than 25.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' Catalogue-row fields that started with '#', with the '#' removed, in "title=value" form;
    ''' setBOMInformations turns each one into a custom property.
    ''' </summary>
    Private m_strCustomDataComp() As String
    ''' <summary>
    ''' 0 means a part and 1 means an assembly; GetData derives it from the existing shape, and
    ''' Create and CreateComponents branch on it.
    ''' </summary>
    Private m_iShapeType As Integer
    ''' <summary>
    ''' Copied onto the shape's AuthoredState at the end of setBOMInformations; GetData reads it
    ''' back from the shape.
    ''' </summary>
    Private m_bAuthoredState As Boolean
    Private m_objShapeMain As Object
    ''' <summary>
    ''' The IZElement view of the main shape, used for BOM fields, custom properties and density.
    ''' CreateComponents clears it before it replaces a shape, so it never points at a deleted one.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Unit in which the catalogue values are written. A value of 0 means no data has been read
    ''' yet, and setBOMInformations then calls LoadData; GetData falls back to millimetres when the
    ''' stored value is 0.
    ''' </summary>
    Private m_iUnit As UnitUtils.ICUnit

    ''' <summary>
    ''' Multiplied by 1000 before it is written as the part mass density, so 7.8 becomes 7800.
    ''' </summary>
    Private Const DENSITY As Double = 7.8

    ''' <summary>
    ''' The same GUID as the class attribute, in brace form; it is passed to SetShapeBehavior to tie
    ''' the shape to this class.
    ''' </summary>
    Private Const CLASS_ID As String = "{B83D9402-0BBF-11D5-85DD-00E08110F9CF}"
#End Region

#Region "Constructors/Destructors"

    ''' <summary>
    ''' Costruttore di default
    ''' </summary>
    Public Sub New()

        ' NOP
    End Sub

    ''' <summary>
    ''' Costruttore
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)

        ' The shape must be stored first, because GetBOMInformation reads m_objShapeMain. The
        ' result of GetData is ignored here: for a shape not tagged as a roller bearing the fields
        ' simply keep their defaults.
        m_objShapeMain = objShapePart

        ' Legge i dati custom
        GetData(m_objShapeMain)

        ' Loads the BOM fields and current custom properties from the element; any failure leaves
        ' them unset, because the method swallows exceptions.
        GetBOMInformation()
    End Sub


#End Region

#Region "Properties"
    Public Property UnitOfMeasure() As UnitUtils.ICUnit

        Get
            ' The unit of the catalogue values; CreateComponent converts from it to millimetres.
            Return m_iUnit
        End Get

        Set(ByVal value As UnitUtils.ICUnit)

            ' Imposta l'unità di misura
            m_iUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Presente autored state
    ''' </summary>
    Public Property AuthoredState() As Boolean

        Get
            ' Written to the shape by setBOMInformations, so setting it only takes effect on the
            ' next BOM update.
            Return m_bAuthoredState
        End Get

        Set(ByVal value As Boolean)

            ' Imposta Autored state
            m_bAuthoredState = value
        End Set
    End Property

    ''' <summary>
    ''' Presente shape type
    ''' </summary>
    Public Property ShapeType() As Integer

        Get
            ' Set this before Create, or before CreateComponents when the shape kind should
            ' change.
            Return m_iShapeType
        End Get

        Set(ByVal value As Integer)

            ' Imposta Shape Type
            m_iShapeType = value
        End Set
    End Property

    ''' <summary>
    ''' Presente partname mode
    ''' </summary>
    Public Property PartNameMode() As Integer

        Get
            ' See m_iPartNameMode for the meaning of 1 and 2.
            Return m_iPartNameMode
        End Get

        Set(ByVal value As Integer)

            ' Imposta name mode
            m_iPartNameMode = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only property. Represents Bore diameter
    ''' </summary>
    Public ReadOnly Property DiameterInternal() As Double

        Get
            ' Millimetres, whatever UnitOfMeasure says.
            Return m_dblBoreDiameter
        End Get


    End Property

    ''' <summary>
    ''' Read-only property. Represents external diameter
    ''' </summary>
    Public ReadOnly Property DiameterExternal() As Double

        Get
            ' Millimetres; a value of 0 makes GetBearingDimensions look up both the outside
            ' diameter and the thickness from the bore.
            Return m_dblOutsideDiameter
        End Get


    End Property

    ''' <summary>
    ''' Property. Represents bearing detailed 
    ''' </summary>
    Public Property IsFullDetailed() As Boolean

        Get
            Return m_bIsFullDetailed
        End Get

        Set(ByVal value As Boolean)
            m_bIsFullDetailed = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Components unique ID 
    ''' </summary>
    Public Property CompUniqueID() As Long

        Get
            ' Zero means not yet assigned; the first creation replaces it with a generated id.
            Return m_lngCompID
        End Get

        Set(ByVal value As Long)
            m_lngCompID = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only property. Return eZPart eZAssembly
    ''' </summary>
    Public ReadOnly Property ShapePart() As Object

        Get
            Return m_objShapeMain
        End Get
    End Property

    ''' <summary>
    ''' Read-only property. Return IZElement
    ''' </summary>
    Public ReadOnly Property IZElementPart() As Object

        Get
            ' Nothing until setBOMInformations or GetBOMInformation has run.
            Return m_cIZElement
        End Get
    End Property

    ''' <summary>
    ''' Property. Represents bearing type 
    ''' </summary>
    Public Property IDTypeComponent() As Integer

        Get
            ' Must be one of the values handled by CreateComponent, or no geometry is built.
            Return m_iBearingType
        End Get

        Set(ByVal value As Integer)
            m_iBearingType = value
        End Set
    End Property

    Public Property IDNormativa() As Integer

        Get
            ' Passed to GetLibraryDataFolder; changing it switches every catalogue path.
            Return m_iIDNorma
        End Get

        Set(ByVal value As Integer)
            m_iIDNorma = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents norm code 
    ''' </summary>
    Public Property Normative() As String

        Get
            Return m_strNorma
        End Get

        Set(ByVal value As String)
            m_strNorma = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents norm code description
    ''' </summary>
    Public Property NormativeDescription() As String

        Get
            Return m_strNormDescr
        End Get

        Set(ByVal value As String)
            m_strNormDescr = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents Ball code 
    ''' </summary>
    Public Property Code() As String

        Get
            Return m_strCodice
        End Get

        Set(ByVal value As String)
            m_strCodice = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents Material code 
    ''' </summary>
    Public Property Material() As String

        Get
            Return m_strMatCode
        End Get

        Set(ByVal value As String)
            m_strMatCode = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents File Data Component 
    ''' </summary>
    Public Property FileData() As String

        Get
            ' File name only; the folder comes from the norm id and the component library folder.
            Return m_strDataFile
        End Get

        Set(ByVal value As String)
            m_strDataFile = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents File Data Material 
    ''' </summary>
    Public Property FileMaterial() As String

        Get
            ' Material file read for the <Mc> and <Md> placeholders.
            Return m_strFileMaterial
        End Get

        Set(ByVal value As String)
            m_strFileMaterial = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents part number 
    ''' </summary>
    Public Property PartNumber() As String

        Get
            Return m_strPartNumber
        End Get

        Set(ByVal value As String)
            m_strPartNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents Description 
    ''' </summary>
    Public Property Description() As String

        Get
            Return m_strDescription
        End Get

        Set(ByVal value As String)
            m_strDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents Add to BOM
    ''' </summary>
    Public Property AddToBOM() As Boolean

        Get
            Return m_bAddToBOM
        End Get

        Set(ByVal value As Boolean)
            m_bAddToBOM = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents Use Prefix part number
    ''' </summary>
    Public Property AddPrefixTOPartNumber() As Boolean

        Get
            Return m_bUsePNPrefix
        End Get

        Set(ByVal value As Boolean)
            m_bUsePNPrefix = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents Prefix part number
    ''' </summary>
    Public Property PrefixPartNumber() As String

        Get
            Return m_strPNPrefix
        End Get

        Set(ByVal value As String)
            ' Added in front of the generated part number only when AddPrefixTOPartNumber is True.
            m_strPNPrefix = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents Automatic part number
    ''' </summary>
    Public Property PartNumberAuto() As Integer

        Get
            ' See m_iAutoPartNumber for the meaning of 0 to 3.
            Return m_iAutoPartNumber
        End Get

        Set(ByVal value As Integer)
            m_iAutoPartNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents array tCustomData
    ''' </summary>
    Public Property CustomData() As tCustomData()

        Get
            ' Returns the field's array itself, so changes made by a caller are seen by this
            ' instance.
            Return m_tDCustoms
        End Get

        Set(ByVal value As tCustomData())
            m_tDCustoms = value
        End Set
    End Property

    ''' <summary>
    ''' Property. Represents Solid direction
    ''' </summary>
    Public Property Direction() As Integer

        Get
            ' Only Create changes it, setting it back to 0.
            Return m_iDirection
        End Get

        Set(ByVal value As Integer)
            m_iDirection = value
        End Set
    End Property
#End Region

#Region "Interface IeComponents2"


    ''' <summary>
    ''' Gestisce l'edit del particolare
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

        ' Handles a double-click on the part: finds the host app, waits until no host dialog is
        ' open, checks the licence and opens the editor.
        Dim lErrCode As Long
        Dim lReserved As Long
        Dim app As Object
        Dim objBaseApp As interop.ICApiIronCAD.IZBaseApp
        Dim lLicType As Long
        Dim bStandardLicence As Boolean

        Dim iProcessID As Integer
        Dim cIcOpenWindows As IPROGetICOpenDialogs.GetICOpenWindows


        ' Se una sessione IronCAD ha già una piattaforma aperta imposta la licenza della piattaforma
        Dim cIPROLic As New IPROMain.IPROLic
        'Verifica la licenza utente

        app = objPart.application
        objBaseApp = Nothing

        Try
            ' The host app can appear under either property; a missing property raises an
            ' exception, which is ignored so that the second name can be tried.
            objBaseApp = app.ZIronCADApp
        Catch ex As Exception

        End Try

        Try
            If objBaseApp Is Nothing Then
                objBaseApp = app.ZInovateApp
            End If
        Catch ex As Exception

        End Try


        ' The process id is used to check the host's own open dialogs.
        iProcessID = objBaseApp.GetProcessID

        cIcOpenWindows = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Editing is dropped, without a message, while any dialog of that process is still open.
        If Not cIcOpenWindows.AreAllDialogsClosed(iProcessID) Then
            Exit Sub
        End If

        ' Two licence paths: the add-in build asks the host for its licence with messages shown;
        ' otherwise a licence file in the application folder is checked silently.
        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False
            lLicType = cIPROLic.VerifyIronCADAddInLicense(objBaseApp)
            bStandardLicence = False
            Select Case lLicType
                ' Only these two add-in licence types count as standard; any other type leaves
                ' bStandardLicence False, and the editor opens marked as expired.
                Case LicenseAddinType.IBF_NFRLic, LicenseAddinType.IBF_RentLic

                    bStandardLicence = True

            End Select

        Else
            cIPROLic.SilentMode = True
            lErrCode = cIPROLic.verifyLicense(GetAppFolder() & "\" & "IronPROXT.lic", "", lReserved)
            ' The licence counts as standard only when the returned code minus the reserved output
            ' equals this fixed value; any other result marks it expired.
            If lErrCode - lReserved <> 15061985 Then
                bStandardLicence = False
            Else
                bStandardLicence = True
            End If
        End If


        ' Legge i dati custom
        OpenEditor(objPart, bStandardLicence)
    End Sub

    ''' <summary>The double-click after the licence check: the editor on the bearing (returned when it opened).</summary>
    Friend Function OpenEditor(ByVal objPart As Object, ByVal bStandardLicence As Boolean) As dlgBearings
        ' Returns Nothing when the shape is not a roller bearing or its BOM data can't be read,
        ' and in that case no dialog is shown.
        Dim app As Object
        ' GetData succeeds only for shapes whose variables carry the IPRollerBearing tag and
        ' marker 1, and it fills every persisted field.
        If Not GetData(objPart) Then
            Exit Function
        End If

        ' Imposta la proprietà del nostro ptr alla shape
        m_objShapeMain = objPart
        ' Re-reads the catalogue row, refreshing the sizes, the <X> data and the custom lines
        ' without rebuilding the geometry.
        LoadData()

        ' Carica le proprietà per il BOM
        If Not GetBOMInformation() Then
            Exit Function
        End If

        Dim oForm As New Cuscinetti.dlgBearings
        Dim pParent As Win32HWNDWrapper
        Dim iHwnd As Integer

        app = objPart.application
        ' The host window handle becomes the owner of the dialog, so the dialog stays on top of
        ' the host.
        iHwnd = app.hwnd
        pParent = New Win32HWNDWrapper(CType(iHwnd, IntPtr))

        ' The dialog receives the licence result inverted: a non-standard licence opens it with
        ' LicenseExpired set.
        oForm.LicenseExpired = Not bStandardLicence

        oForm.OnEdit = True
        ' The dialog works on this instance and on the part, so its changes go back through
        ' ComponentToEdit.
        oForm.ComponentToEdit = Me
        oForm.PartToEdit = objPart

        ' Show is non-blocking: the form is returned while it is still open, and the editing
        ' happens later.
        oForm.Show(pParent)
        Return oForm
    End Function


    ''' <summary>
    ''' Creazione della shape a partire dalla parent
    ''' </summary>
    ''' <param name="objParent">La parent della shape</param>
    Public Function Create(ByVal objParent As Object) As Object

        ' m_iShapeType must be set before this call: 0 builds a part and any other value builds an
        ' assembly.
        m_iDirection = 0
        If m_iShapeType = 0 Then
            m_objShapeMain = CreatePart(objParent)
        Else
            m_objShapeMain = CreateAssembly(objParent)
        End If
        Return m_objShapeMain
    End Function

    Private Function CreatePart(ByVal objParent As Object) As Object
        Dim objShapeUtils As New SceneUtils
        Dim objShapeParent As Object
        Dim objShape As Object

        ' The new part is added to the parent's history shape and then filled by CreateInPart; the
        ' result of CreateInPart is ignored.
        objShapeParent = objShapeUtils.GetShapeHistory(objParent)

        ' Crea l'assemby e la geometria
        objShape = objShapeParent.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapePart).Add

        m_objShapeMain = objShape
        CreateInPart(m_objShapeMain)

        objShapeUtils = Nothing

        ' Imposta la shape per l'istanza della classe
        Return m_objShapeMain
    End Function
    Private Function CreateAssembly(ByVal objParent As Object) As Object

        Dim objShape As Object

        ' An assembly goes under the first shape component of the parent rather than under its
        ' history.
        objShape = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentShape).Item(1)
        objShape = objShape.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeAssembly).Add

        ' Imposta la shape per l'istanza della classe
        m_objShapeMain = objShape

        ' Crea l'assemby e la geometria
        CreateInAssembly(m_objShapeMain)

        Return m_objShapeMain
    End Function

    ''' <summary>
    ''' Creazione della shape in ambiente assemblato
    ''' </summary>
    ''' <param name="objShape">La shape</param>
    ''' <returns>True se è stato creato con successo</returns>
    Private Function CreateInAssembly(ByRef objShape As Object) As Boolean
        ' Builds the bearing as an assembly. It returns False when the catalogue has no row for
        ' the code; otherwise it returns the result of setBOMInformations.
        Dim strData() As String
        Dim strFileData As String
        Dim strFileLib As String

        If m_lngCompID = 0 Then
            m_lngCompID = GenerateUniqueID()
        End If

        ' The old behaviour tag is cleared before the rebuild; SetShapeBehavior puts it back once
        ' the geometry exists.
        ResetShapeBehavior(objShape)
        m_objShapeMain = objShape

        ' get Component file
        strFileData = ""
        strFileLib = ""
        ' Catalogue path = norm data folder + component library folder + data file name; the row
        ' is chosen by m_strCodice, and strData receives its fields along with m_iUnit.
        strFileData = GetLibraryDataFolder(m_iIDNorma)
        strFileLib = GetLibraryCompFolder(0)

        If DataUtils.GetComponentData(strFileData & strFileLib & m_strDataFile, m_strCodice, m_iUnit, strData) Then
            ' The last field of the row is what replaces <X> in the part number, description,
            ' name formula and custom values.
            m_strPNData = strData(strData.Length - 1).Trim
            Dim iCount As Integer = 0
            ' Legge i custom data file
            ReDim m_strCustomDataComp(-1)

            For iC As Integer = 0 To strData.Length - 1
                If strData(iC).Trim.StartsWith("#") Then
                    ReDim Preserve m_strCustomDataComp(iCount)
                    ' Replace removes every '#', so a field "#Supplier=ACME" is stored as
                    ' "Supplier=ACME".
                    m_strCustomDataComp(iCount) = strData(iC).Trim.Replace("#", "")
                    iCount += 1
                End If
            Next iC

            ' The custom lines are attached to the shape, so that setBOMInformations can read them
            ' back from the geometry.
            SetCustomDataFileData(objShape, m_strCustomDataComp)

            Dim cIzAssembly As Object

            ' Every child of the first shape component is deleted before the new geometry goes in,
            ' from the last one to the first so that the indices still to visit do not shift.
            cIzAssembly = m_objShapeMain.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentShape).Item(1)

            ' Delete shape
            Dim oshapeUtils As New SceneUtils
            Dim cShapes As Object
            Dim count As Integer

            cShapes = cIzAssembly.Shapes
            count = cShapes.Count

            For index As Integer = count To 1 Step -1
                Dim oShape = cShapes.Item(index)
                If Not IsNothing(oShape) Then
                    oshapeUtils.DeleteShape(oShape)
                End If
            Next
            oshapeUtils = Nothing

            ' La creazione della geometria
            CreateComponent(strData, True)

            ' Aggiorna la vista
            m_objShapeMain.page.update()

            ' Setta il behavior della shape
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)

            Dim oUtility As New UnitUtils
            Dim dblZ As Double


            ' The thickness is converted from millimetres to metres for the triball; for example,
            ' 20 mm gives 0.02.
            dblZ = oUtility.ConvertUnits(m_objShapeMain.page, m_dblThickness, UnitUtils.ICUnit.eUnitMillimeters, UnitUtils.ICUnit.eUnitMeters)
            Utils.SetTriBallPosition(m_objShapeMain, 0, 0, dblZ)

            ' Update the BOM information
            CreateInAssembly = setBOMInformations(m_objShapeMain)

        Else
            'errore di knoledge base caricata
        End If
    End Function

    ''' <summary>
    ''' Creazione della shape in ambiente part
    ''' </summary>
    ''' <param name="objShape">La shape</param>
    ''' <returns>True se è stato creato con successo</returns>
    Private Function CreateInPart(ByRef objShape As Object) As Boolean
        ' Same steps as CreateInAssembly, but the old geometry is deleted from the part's history
        ' shape instead of from an assembly component.
        Dim strData() As String
        Dim strFileData As String
        Dim strFileLib As String

        If m_lngCompID = 0 Then
            m_lngCompID = GenerateUniqueID()
        End If

        ResetShapeBehavior(objShape)
        m_objShapeMain = objShape

        ' get Component file
        strFileData = ""
        strFileLib = ""
        strFileData = GetLibraryDataFolder(m_iIDNorma)
        strFileLib = GetLibraryCompFolder(0)

        ' When no catalogue row is found nothing is built, and the function returns False.
        If DataUtils.GetComponentData(strFileData & strFileLib & m_strDataFile, m_strCodice, m_iUnit, strData) Then
            m_strPNData = strData(strData.Length - 1).Trim
            Dim iCount As Integer = 0
            ' Legge i custom data file
            ReDim m_strCustomDataComp(-1)

            For iC As Integer = 0 To strData.Length - 1
                If strData(iC).Trim.StartsWith("#") Then
                    ReDim Preserve m_strCustomDataComp(iCount)
                    m_strCustomDataComp(iCount) = strData(iC).Trim.Replace("#", "")
                    iCount += 1
                End If
            Next iC

            SetCustomDataFileData(objShape, m_strCustomDataComp)

            Dim cISceneUtils As Object = New SceneUtils
            Dim cIZElement As Object
            Dim cShapes As Object
            Dim count As Integer
            ' Children of the history shape are deleted from the last to the first before the
            ' rebuild.
            cIZElement = cISceneUtils.GetShapeHistory(objShape)
            cShapes = cIZElement.Shapes
            count = cShapes.Count

            For index As Integer = count To 1 Step -1
                Dim oShape = cShapes.Item(index)
                If Not IsNothing(oShape) Then
                    cISceneUtils.DeleteShape(oShape)
                End If
            Next
            cISceneUtils = Nothing

            ' La creazione della geometria
            CreateComponent(strData, True)

            ' Aggiorna la vista
            m_objShapeMain.page.update()

            ' Setta il behavior della shape
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)

            Dim oUtility As New UnitUtils
            Dim dblZ As Double

            ' Same triball placement as the assembly case: at the origin, raised by the thickness
            ' in metres.
            dblZ = oUtility.ConvertUnits(m_objShapeMain.page, m_dblThickness, UnitUtils.ICUnit.eUnitMillimeters, UnitUtils.ICUnit.eUnitMeters)

            Utils.SetTriBallPosition(m_objShapeMain, 0, 0, dblZ)


            ' Update the BOM information
            CreateInPart = setBOMInformations(m_objShapeMain)

        Else
            'errore di knoledge base caricata
        End If
    End Function

    ''' <summary>
    ''' Aggiorna la geometria della shape
    ''' </summary>
    Public Function CreateComponents(ByRef objShape As Object) As Boolean

        ' Rebuilds an existing shape. When the kind of the existing shape (part or assembly)
        ' differs from m_iShapeType, it deletes the shape and creates the other kind in its place,
        ' keeping its position and rotation, and returns True. Otherwise it rebuilds the shape in
        ' place.
        Dim objShapeUtils As New SceneUtils

        If objShape.type = IronCADCOMInterop.EyeShapeTypes.eyeShapePart Then

            ' Se diverso reset delle variabili e cancello lo shape creando l'altro

            If m_iShapeType = 1 Then

                ' Cancella lo shape vecchio
                Dim objShapeParent As Object
                Dim dblX, dblY, dblZ As Double
                Dim dblZRot As Double
                Dim dblXRot As Double
                Dim dblYRot As Double
                Dim dblangle As Double

                ' Azzera il puntatore interno
                m_objShapeMain = Nothing
                ' Azzera il puntatore elemento per il BOM
                m_cIZElement = Nothing
                ' The internal pointers are cleared and the interactor reset before the delete, so
                ' nothing keeps referring to the removed shape.
                Utils.ResetInteractor(objShape.page)
                objShapeParent = objShapeUtils.GetShapeParent(objShape)

                ' Prende posizione e rotazione shape figlio
                Utils.GetShapePosition(objShape, dblX, dblY, dblZ)
                Utils.GetShapeRotation(objShape, dblXRot, dblYRot, dblZRot, dblangle)

                objShapeUtils.DeleteShape(objShape)

                ' objShape is ByRef, so the caller receives the new assembly in place of the
                ' deleted part.
                objShape = CreateAssembly(objShapeParent)

                ' Imposta posizione e rotazione nuova shape
                Utils.SetShapePosition(objShape, dblX, dblY, dblZ)
                Utils.SetShapeRotation(objShape, dblXRot, dblYRot, dblZRot, dblangle)

                CreateComponents = True
                Exit Function
            End If
        Else
            ' Mirror case: an assembly on the scene while a part is wanted.
            If m_iShapeType = 0 Then

                ' Cancella lo shape vecchio
                Dim objShapeParent As Object
                Dim dblX, dblY, dblZ As Double
                Dim dblZRot As Double
                Dim dblXRot As Double
                Dim dblYRot As Double
                Dim dblangle As Double

                ' Azzera il puntatore interno
                m_objShapeMain = Nothing
                ' Azzera il puntatore elemento per il BOM
                m_cIZElement = Nothing
                Utils.ResetInteractor(objShape.page)

                ' Prende parent e posizione e rotazione shape figlio
                objShapeParent = objShapeUtils.GetShapeParent(objShape)
                Utils.GetShapePosition(objShape, dblX, dblY, dblZ)
                Utils.GetShapeRotation(objShape, dblXRot, dblYRot, dblZRot, dblangle)

                objShapeUtils.DeleteShape(objShape)

                ' Crea la nuova shape
                objShape = CreatePart(objShapeParent)

                ' Imposta posizione e rotazione nuova shape
                Utils.SetShapePosition(objShape, dblX, dblY, dblZ)
                Utils.SetShapeRotation(objShape, dblXRot, dblYRot, dblZRot, dblangle)
                CreateComponents = True
                Exit Function
            End If
        End If


        ' Stesso tipo di Shape
        If m_iShapeType = 0 Then
            ' Same kind: the shape is rebuilt in place, and the result of the build is returned.
            CreateComponents = CreateInPart(objShape)
        Else
            CreateComponents = CreateInAssembly(objShape)
        End If


    End Function


#End Region

#Region "Private metods"


    ''' <summary>
    ''' Set BOM information
    ''' </summary>
    ''' <param name="objShape">The Shape</param>
    ''' <return>True if done</return>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean

        Dim strFileData As String
        Dim strFileLib As String

        Dim strPartNameFormula As String


        strFileData = ""
        strFileLib = ""
        ' strFileLib stays empty in this method, so the material file path here is the norm data
        ' folder plus the material file name.
        strFileData = GetLibraryDataFolder(m_iIDNorma)

        m_objShapeMain = objShape
        ' A component made for a BOM-only update has not read its catalogue row yet (unit, sizes, PN data).
        If m_iUnit = 0 Then LoadData()

        strPartNameFormula = ""

        'get the formulas
        Dim strFileIni As String
        strFileIni = GetLibraryINIFile(0)

        'get Part Number
        If m_iAutoPartNumber <> 1 Then
            Dim strDescrPart As String = ""
            Dim strPartNameStr As String = ""

            ' Reads the part-number and description templates for family 1 and the current bearing
            ' type from the INI file of the library.
            If DataUtils.GetPartNumberAndDescription(strFileData, strFileIni, 1, m_iBearingType, strPartNameStr, strDescrPart) Then

                strPartNameStr = strPartNameStr.Trim().Replace(vbTab, "")

                Dim strMcode As String = ""
                Dim strMdescr As String = ""
                Dim blnFormulaName As Boolean = False
                ' A template "A@B" splits into the part-number template A and the name formula B.
                ' For example, "RU <C>@<C> <N>" with code "20" and norm "ISO" gives the template
                ' "RU <C>" and the formula "20 ISO".
                If strPartNameStr.Contains("@") Then
                    Dim arrSplitted() As String = strPartNameStr.Split(New Char() {"@"c}, System.StringSplitOptions.RemoveEmptyEntries)
                    strPartNameStr = arrSplitted(0).Trim
                    blnFormulaName = True

                    strPartNameFormula = arrSplitted(1).Trim
                    strPartNameFormula = strPartNameFormula.Replace("<C>", m_strCodice)
                    strPartNameFormula = strPartNameFormula.Replace("<M>", m_strMatCode)
                    strPartNameFormula = strPartNameFormula.Replace("<N>", m_strNorma)
                    strPartNameFormula = strPartNameFormula.Replace("<ND>", m_strNormDescr)
                    strPartNameFormula = strPartNameFormula.Replace("<X>", m_strPNData)
                    ' In the name formula the material placeholders are blanked rather than looked
                    ' up.
                    strPartNameFormula = strPartNameFormula.Replace("<Mc>", "")
                    strPartNameFormula = strPartNameFormula.Replace("<Md>", "")
                End If

                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then

                    m_strPartNumber = strPartNameStr
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)
                    ' The material file is read only when the template actually uses <Mc> or <Md>.
                    If m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>") Then
                        DataUtils.GetMaterialInfo(strFileData & strFileLib & m_strFileMaterial, m_strMatCode, strMcode, strMdescr)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", strMcode)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", strMdescr)
                    End If

                    ' Se non ho una formula name prendo il PN come formula per il nome
                    If Not blnFormulaName Then
                        strPartNameFormula = m_strPartNumber
                    End If

                    If m_bUsePNPrefix Then
                        ' For example, prefix "BR-" and part number "RU 20" give "BR-RU 20".
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If
                End If

                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                    strDescrPart = strDescrPart.Trim().Replace(vbTab, "")
                    m_strDescription = strDescrPart
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                    m_strDescription = m_strDescription.Replace("<X>", m_strPNData)
                    If m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>") Then
                        ' The material lookup made for the part number is reused; it runs again
                        ' only if both values are still empty.
                        If strMcode = "" And strMdescr = "" Then
                            DataUtils.GetMaterialInfo(strFileData & strFileLib & m_strFileMaterial, m_strMatCode, strMcode, strMdescr)
                        End If
                        m_strDescription = m_strDescription.Replace("<Mc>", strMcode)
                        m_strDescription = m_strDescription.Replace("<Md>", strMdescr)
                    End If
                End If

            End If

        Else

        End If


        ' Set Part Name
        If m_iPartNameMode = 1 Then
            ' Mode 1 overrides any formula and names the shape after the description, even when
            ' the description is empty.
            strPartNameFormula = m_strDescription
        End If

        If Not strPartNameFormula = "" Then
            ' The shape is renamed, and so is each of its linked instances, so the whole set
            ' shares one name.
            If Not m_iPartNameMode = 2 Then
                ' Per ora metto il part name semplice
                m_objShapeMain.name = strPartNameFormula

                ' Le sue istanze
                Dim objShapeLinked As Object

                objShapeLinked = m_objShapeMain.Links
                If Not objShapeLinked Is Nothing Then
                    Dim lngCount As Integer

                    lngCount = CInt(objShapeLinked.Count)
                    For index As Integer = 1 To lngCount
                        objShapeLinked.Item(index).Name = strPartNameFormula
                    Next index
                End If

            End If
        End If

        Dim icIzElement As interop.ICApiIronCAD.IZElement
        ' The element type decides whether the BOM fields are written through IZAssembly or
        ' through IZPart.
        icIzElement = XformShapeToIZElement(m_objShapeMain)
        m_cIZElement = icIzElement

        If icIzElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cAssembly As interop.ICApiIronCAD.IZAssembly

            cAssembly = icIzElement
            cAssembly.BOMDescription = m_strDescription
            cAssembly.BOMPartNumber = m_strPartNumber
            cAssembly.IncludedInBOM = m_bAddToBOM
        Else
            Dim cPart As interop.ICApiIronCAD.IZPart
            cPart = icIzElement
            cPart.BOMDescription = m_strDescription
            cPart.BOMPartNumber = m_strPartNumber
            cPart.IncludedInBOM = m_bAddToBOM
        End If


        ' Legge il custom data file posizionato nella geometria
        m_strCustomDataComp = GetCustomDataFileData(m_objShapeMain)

        ' Imposta le propriet custom
        Try
            ReDim m_tDCustoms(-1)
            ' 50 empty slots: slots 0 and 1 hold the code and the norm, and GetCustomDefined fills
            ' the INI-defined customs from slot 2 onward.
            ReDim m_tDCustoms(49)
            ' Recupera la custom properties manager
            Dim cICustomPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
            cICustomPropMgr = m_cIZElement.CustomProp(True)

            ' elimina la vecchie propriet nel caso in cui siano presenti
            Try
                ' Existing properties are removed from the last to the first so that the indices
                ' stay valid; a failure part-way is ignored.
                For lngIndex As Integer = cICustomPropMgr.Count - 1 To 0 Step -1
                    cICustomPropMgr.RemoveAt(lngIndex)
                Next lngIndex
            Catch ex As Exception

            End Try

            ' Trattamento per Normativa e Codice
            ' Per l'abbinamento CAD Custom
            cICustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
            ' Per l'abbinamento CAD Custom
            cICustomPropMgr.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)
            ' Per scrivere nella treeview
            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MEASURE
            m_tDCustoms(0).strValue = m_strCodice
            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_NORME
            m_tDCustoms(1).strValue = m_strNorma

            Dim liIndice As Integer = 2
            ' The loop below substitutes the placeholders in each non-empty defined value and
            ' moves liIndice on, which marks where the custom-data lines are appended further
            ' down.
            If DataUtils.GetCustomDefined(strFileData, strFileIni, 1, m_iBearingType, m_tDCustoms, liIndice) Then
                ' Codice e normativa
                For i As Integer = 2 To m_tDCustoms.Length - 1

                    ' Scambio dei parametri per la custom di ritorno
                    If Not m_tDCustoms(i).strValue = "" Then
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", m_strCodice)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", m_strMatCode)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", m_strNorma)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<ND>", m_strNormDescr)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<X>", m_strPNData)
                        ' As in the name formula, the material placeholders are blanked in custom
                        ' values.
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Mc>", "")
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Md>", "")
                        liIndice += 1
                    End If

                Next i
            End If

            ' Dalla WinCollections (custom manual)
            If Not IsNothing(m_tDCustoms) Then
                If m_tDCustoms.Length > 0 Then
                    ' gestione custom associate
                    For i As Integer = 0 To m_tDCustoms.Length - 1
                        ' Code and norm were already added above, and length is excluded; every
                        ' other entry with both a title and a value becomes a property.
                        If Not m_tDCustoms(i).strTitle = My.Resources.CUSTOM_MEASURE And
                           Not m_tDCustoms(i).strTitle = My.Resources.CUSTOM_NORME And
                           Not m_tDCustoms(i).strTitle = My.Resources.CUSTOM_LENGTH Then
                            If Not m_tDCustoms(i).strTitle = "" And Not m_tDCustoms(i).strValue = "" Then
                                cICustomPropMgr.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                            End If
                        End If
                    Next

                    ' Gestione custom data
                    ' Se abbiamo letto un geometria in cui cè un custom file data assegniamo le custom
                    If Not IsNothing(m_strCustomDataComp) Then
                        If m_strCustomDataComp.Length > 0 Then
                            ' E metto nelle custom
                            For iC As Integer = 0 To m_strCustomDataComp.Length - 1
                                If Not m_strCustomDataComp(iC) = "" Then
                                    ' Divido la linea nei due parametri
                                    Dim arrSplitted() As String = m_strCustomDataComp(iC).Split("=")
                                    If arrSplitted.Length > 1 Then
                                        If Not arrSplitted(0) = "" And Not arrSplitted(1) = "" Then

                                            ' Per scrivere nella treeview
                                            m_tDCustoms(liIndice).strTitle = arrSplitted(0).Trim()
                                            m_tDCustoms(liIndice).strValue = arrSplitted(1).Trim()
                                            ' Per l'abbinamento CAD Custom
                                            cICustomPropMgr.AddCustomProp(arrSplitted(0).Trim(), arrSplitted(1).Trim(), True)
                                            liIndice += 1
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

        ' Persists all fields on the shape, after the BOM update so that the stored sizes and ids
        ' match the new geometry.
        SetData(m_objShapeMain)
        m_objShapeMain.AuthoredState = m_bAuthoredState

        If Not m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Try
                ' set Part density
                Dim cIZPartProperty As interop.ICApiIronCAD.IZPartProperty
                cIZPartProperty = m_cIZElement
                ' Density is set for parts only (7.8 × 1000 = 7800); assemblies are skipped, and
                ' errors are ignored.
                cIZPartProperty.MassDensity = DENSITY * 1000
            Catch ex As Exception
            End Try
        End If

        ' Once this point is reached the result is True, even if the custom-property block failed
        ' silently.
        setBOMInformations = True

    End Function

    ''' <summary>
    ''' For every handled type, catalogue fields 1 to 3 (bore, outside, thickness) are converted
    ''' from m_iUnit to millimetres. When bUpdateGeometry is True, the table dimensions are also
    ''' computed, converted to scene units and passed to the builder for that type.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)

        Dim bearingStandard As New BearingStandards
        Dim dblDimension() As Double = Nothing
        Dim dblDimension_mm() As Double = Nothing


        ' Dimensions come from the built-in bearing collection; the Bearing value set in each case
        ' selects the table used.
        bearingStandard.TypeOfBearing = BearingStandards.BearingTypes.CollectionBuiltInBearings
        Dim utility As New UnitUtils

        Select Case m_iBearingType

            Case 1
                ' Val reads the leading number of the field, so a non-numeric field gives 0.
                m_dblBoreDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblOutsideDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblThickness = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                If bUpdateGeometry Then
                    '  new method with ICAOGeometry method
                    bearingStandard.Bearing = BearingStandards.TypeOfBear.RU
                    GetBearingDimensions(dblDimension, bearingStandard)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimension_mm)
                    ' Index 0 of the dimension array is unused; the builder takes indices 1 to 8,
                    ' and catalogue field 8 goes in as its last argument.
                    BearingsRoller.CreateRU(m_objShapeMain, dblDimension_mm(1), dblDimension_mm(2), dblDimension_mm(3), dblDimension_mm(4), dblDimension_mm(5), dblDimension_mm(6), dblDimension_mm(7), dblDimension_mm(8), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))

                End If


            Case 2
                m_dblBoreDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblOutsideDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblThickness = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                If bUpdateGeometry Then
                    '  new method with ICAOGeometry method
                    bearingStandard.Bearing = BearingStandards.TypeOfBear.RN
                    GetBearingDimensions(dblDimension, bearingStandard)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimension_mm)
                    ' RN uses dimensions 1 to 7; index 6 is the derived value computed in
                    ' GetBearingDimensions.
                    BearingsRoller.CreateRN(m_objShapeMain, dblDimension_mm(1), dblDimension_mm(2), dblDimension_mm(3), dblDimension_mm(4), dblDimension_mm(5), dblDimension_mm(6), dblDimension_mm(7), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If


            Case 3
                m_dblBoreDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblOutsideDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblThickness = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                If bUpdateGeometry Then
                    '  new method with ICAOGeometry method
                    bearingStandard.Bearing = BearingStandards.TypeOfBear.RJ
                    GetBearingDimensions(dblDimension, bearingStandard)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimension_mm)
                    BearingsRoller.CreateRJ(m_objShapeMain, dblDimension_mm(1), dblDimension_mm(2), dblDimension_mm(3), dblDimension_mm(4), dblDimension_mm(5), dblDimension_mm(6), dblDimension_mm(7), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

            Case 4
                m_dblBoreDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblOutsideDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblThickness = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                If bUpdateGeometry Then
                    ' new method with ICAOGeometry method
                    bearingStandard.Bearing = BearingStandards.TypeOfBear.RT
                    GetBearingDimensions(dblDimension, bearingStandard)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimension_mm)
                    BearingsRoller.CreateRT(m_objShapeMain, dblDimension_mm(1), dblDimension_mm(2), dblDimension_mm(3), dblDimension_mm(4), dblDimension_mm(5), dblDimension_mm(6), dblDimension_mm(7), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

            ' Case order in the Select is irrelevant; 6 (SL) and 5 (TS) each pick their own table
            ' and builder.
            Case 6
                m_dblBoreDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblOutsideDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblThickness = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                If bUpdateGeometry Then
                    '  new method with ICAOGeometry method
                    bearingStandard.Bearing = BearingStandards.TypeOfBear.SL
                    GetBearingDimensions(dblDimension, bearingStandard)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimension_mm)
                    BearingsRoller.CreateSL(m_objShapeMain, dblDimension_mm(1), dblDimension_mm(2), dblDimension_mm(3), dblDimension_mm(4), dblDimension_mm(5), dblDimension_mm(6), dblDimension_mm(7), dblDimension_mm(8), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

            Case 5
                m_dblBoreDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblOutsideDiameter = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                m_dblThickness = utility.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, UnitUtils.ICUnit.eUnitMillimeters)
                If bUpdateGeometry Then
                    ' new method with ICAOGeometry method
                    bearingStandard.Bearing = BearingStandards.TypeOfBear.TS_type_B
                    GetBearingDimensions(dblDimension, bearingStandard)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimension_mm)
                    ' TS takes nine dimensions, the most of any type, matching the array of 11
                    ' entries built for it.
                    BearingsRoller.CreateTS(m_objShapeMain, dblDimension_mm(1), dblDimension_mm(2), dblDimension_mm(3), dblDimension_mm(4), dblDimension_mm(5), dblDimension_mm(6), dblDimension_mm(7), dblDimension_mm(8), dblDimension_mm(9), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Fills dblDimensions from the standard table keyed by the bore. Index 1 is the bore, 2 the
    ''' outside diameter and 3 the thickness; the indices from 4 on depend on the bearing type. The
    ''' table must be set up before any lookup.
    ''' </summary>
    Private Sub GetBearingDimensions(ByRef dblDimensions() As Double, ByVal cBearingStandard As ICAOStandard.BearingStandards)

        Dim bDataFound As Boolean
        Dim dblDimension As Double

        cBearingStandard.SetDimensionsTable()

        If m_iBearingType = 1 Or _
           m_iBearingType = 2 Or _
           m_iBearingType = 3 Or _
           m_iBearingType = 4 Or _
           m_iBearingType = 5 Or _
           m_iBearingType = 6 Or _
           m_iBearingType = 7 Then

            ReDim dblDimensions(4)

            ' Bore diameter
            cBearingStandard.BoreDiameter = m_dblBoreDiameter
            dblDimensions(1) = m_dblBoreDiameter

            ' A known outside diameter narrows the lookup. When it is 0 or less, both the outside
            ' diameter and the thickness are taken from the table for the bore.
            If m_dblOutsideDiameter > 0 Then
                ' Outside diameter
                cBearingStandard.OutsideDiameter = m_dblOutsideDiameter
                dblDimensions(2) = m_dblOutsideDiameter

                ' Thickness
                If m_dblThickness > 0 Then
                    cBearingStandard.Thickness = m_dblThickness
                    dblDimensions(3) = m_dblThickness
                Else
                    cBearingStandard.Thickness = Nothing
                    dblDimensions(3) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Thickness, bDataFound)
                End If
            Else
                ' Outside diameter
                cBearingStandard.OutsideDiameter = 0
                dblDimensions(2) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.OutsideDiameter, bDataFound)

                ' Thickness
                dblDimensions(3) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Thickness, bDataFound)
            End If

            ' Types 1 to 4 share the pin surface at index 4; SL, TS and type 7 use index 4 for
            ' other values.
            If m_iBearingType = 1 Or
               m_iBearingType = 2 Or
               m_iBearingType = 3 Or
               m_iBearingType = 4 Then

                ReDim Preserve dblDimensions(5)
                dblDimensions(4) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.O_surface_of_pin, bDataFound)

            End If
        End If

        ' RU
        If m_iBearingType = 1 Then
            ReDim Preserve dblDimensions(9)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.O_of_inner_spacer, bDataFound)
            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_polar_width, bDataFound)
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_outside_dim, bDataFound)
            dblDimensions(8) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_width, bDataFound)
        End If


        ' RN
        If m_iBearingType = 2 Then
            ReDim Preserve dblDimensions(8)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.cartouche_external_diameter, bDataFound)


            ' All checks for RN geometry
            dblDimension = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.O_of_inner_spacer, bDataFound) - m_dblBoreDiameter
            dblDimensions(6) = dblDimensions(2) - dblDimension
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_width, bDataFound)

        End If

        ' RJ
        If m_iBearingType = 3 Then
            ReDim Preserve dblDimensions(8)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.cartouche_external_diameter, bDataFound)
            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_polar_width, bDataFound)
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_outside_dim, bDataFound)
        End If

        ' RT
        If m_iBearingType = 4 Then
            ReDim Preserve dblDimensions(8)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.cartouche_external_diameter, bDataFound)
            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_polar_width, bDataFound)
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_width, bDataFound)
        End If

        ' SL
        If m_iBearingType = 6 Then
            ReDim Preserve dblDimensions(9)
            dblDimensions(4) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.cartouche_external_diameter, bDataFound)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_polar_width, bDataFound)
            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_outside_dim, bDataFound)
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.cartouche_width_in_line_with_mounting, bDataFound)
            ' These two SL values are optional and default to 0 when the table has no entry.
            If Not bDataFound Then dblDimensions(7) = 0
            dblDimensions(8) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.D_lug_width, bDataFound)
            If Not bDataFound Then dblDimensions(8) = 0

        End If

        ' TS
        If m_iBearingType = 5 Then
            ' Array 0 to 10 for TS; indices 4 to 9 are filled here.
            ReDim Preserve dblDimensions(10)
            dblDimensions(4) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_outside_dim, bDataFound)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.flange_width, bDataFound)
            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_width, bDataFound)
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Width_cartouche, bDataFound)
            dblDimensions(8) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.C_flange_dist, bDataFound)
            dblDimensions(9) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.C, bDataFound)
        End If

        'Customization use
        If m_iBearingType = 7 Then
            ' Type 7 gets dimensions up to index 6, but CreateComponent has no case for it.
            ReDim Preserve dblDimensions(7)
            dblDimensions(4) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.V, bDataFound)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Cartouche_outside_dim, bDataFound)
            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.C, bDataFound)
        End If


    End Sub


    ''' <summary>
    ''' Reads the same catalogue row as the create methods and stores the custom lines on the shape,
    ''' but passes False to CreateComponent: only the sizes and the &lt;X&gt; data are refreshed,
    ''' and no geometry is built.
    ''' </summary>
    Private Function LoadData() As Boolean

        Dim strData() As String
        Dim strFileData As String
        Dim strFileLib As String

        ' get Component file
        strFileData = ""
        strFileLib = ""
        strFileData = GetLibraryDataFolder(m_iIDNorma)
        strFileLib = GetLibraryCompFolder(0)

        ' When no row is found for the code, nothing is changed.
        If DataUtils.GetComponentData(strFileData & strFileLib & m_strDataFile, m_strCodice, m_iUnit, strData) Then
            m_strPNData = strData(strData.Length - 1).Trim
            Dim iCount As Integer = 0
            ' Legge i custom data file
            ReDim m_strCustomDataComp(-1)

            For iC As Integer = 0 To strData.Length - 1
                If strData(iC).Trim.StartsWith("#") Then
                    ReDim Preserve m_strCustomDataComp(iCount)
                    m_strCustomDataComp(iCount) = strData(iC).Trim.Replace("#", "")
                    iCount += 1
                End If
            Next iC


            SetCustomDataFileData(m_objShapeMain, m_strCustomDataComp)

            CreateComponent(strData, False)

        End If


    End Function

    ''' <summary>        
    ''' Get BOM information
    ''' </summary>        
    ''' <return>True if done</return>
    Private Function GetBOMInformation() As Boolean

        ' Returns True only when every step succeeds; any exception leaves it False.
        Try

            ' Recupera l'elemento corretto dalla shape
            Dim icIzElement As interop.ICApiIronCAD.IZElement
            icIzElement = XformShapeToIZElement(m_objShapeMain)
            m_cIZElement = icIzElement

            If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cAssembly As interop.ICApiIronCAD.IZAssembly

                cAssembly = m_cIZElement
                m_strDescription = cAssembly.BOMDescription
                m_strPartNumber = cAssembly.BOMPartNumber
                m_bAddToBOM = cAssembly.IncludedInBOM
            Else
                Dim cPart As interop.ICApiIronCAD.IZPart

                cPart = m_cIZElement
                m_strDescription = cPart.BOMDescription
                m_strPartNumber = cPart.BOMPartNumber
                m_bAddToBOM = cPart.IncludedInBOM
            End If

            ' Recupera la custom properties manager
            Dim cICustomPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
            cICustomPropMgr = icIzElement.CustomProp(True)

            ' Aggiorna la collection dei custom
            ' cioè il numero delle custom dipende dal numero dei *ranges) dichiarati nel file ini
            ReDim m_tDCustoms(25)
            ' At least 26 slots; with more than 25 properties the array is sized to the count plus
            ' six spare slots.
            If cICustomPropMgr.Count > 25 Then
                ReDim m_tDCustoms(CInt(cICustomPropMgr.Count + 5))
            End If

            ' Carica la collection delle custom alla stato corrente della geometria
            ' Composizione della collection dei costumi
            For iC As Integer = 0 To cICustomPropMgr.Count - 1
                Dim strTitle As String = ""
                Dim strValue As Object = Nothing

                ' Properties are read with indices 0 to Count−1 and copied into the slots with the
                ' same index.
                cICustomPropMgr.GetAt(iC, strTitle, strValue)

                m_tDCustoms(iC).strTitle = strTitle
                ' A missing value becomes an empty string, so the later empty-value checks treat
                ' it as unset.
                m_tDCustoms(iC).strValue = If(strValue Is Nothing, "", strValue.ToString)

            Next iC

            GetBOMInformation = True

        Catch ex As Exception
        End Try

    End Function


    ''' <summary>
    ''' Legge i dati presenti nelle custom associate
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Boolean

        ' Recupera la custom properties manager
        Dim cICustomPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
        ' Copies the properties into the slots with the same index, from 1 to Count, leaving slot
        ' 0 empty.
        cICustomPropMgr = cIZElem.CustomProp(True)

        ' Inizializza la collection delle custom
        ReDim m_tDCustoms(cICustomPropMgr.Count)

        ' Carica la collection delle custom alla stato corrente della geometria
        ' Composizione della collection dei costumi
        For iC As Integer = 1 To cICustomPropMgr.Count
            Dim strTitle As String = ""
            Dim strValue As String = ""
            cICustomPropMgr.GetAt(iC, strTitle, strValue)

            m_tDCustoms(iC).strTitle = strTitle
            m_tDCustoms(iC).strValue = strValue
        Next iC
    End Function

    ''' <summary>
    ''' Writes the component settings into the shape's first variable component, adding one if none
    ''' exists. GetData reads back the same slots, so slot numbers must match between the two
    ''' methods.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim objComponent As Object

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentVariable).Count = 0 Then
            objComponent = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentVariable).Add
        Else
            objComponent = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentVariable).Item(1)
        End If

        ' Inserisce le variabili in maniera assoluta

        ' Type of the component
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 0).Value = "IronPRO"
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 1).Value = "IPRollerBearing"
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 2).Value = m_strDesCode
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 0).Value = 1

        ' Nel caso di bordature sotto entrambe le forms
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 1).Value = m_iBearingType

        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 2).Value = CDbl(m_lngCompID)
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 3).Value = m_iPartNameMode
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 4).Value = m_iAutoPartNumber
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 5).Value = m_iIDNorma


        ' The diameters are stored as text with ',' replaced by '.', so Val in GetData reads them
        ' whatever the decimal separator; for example, "22,5" becomes "22.5".
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 7).value = m_dblBoreDiameter.ToString.Replace(",", ".")
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 8).value = m_dblOutsideDiameter.ToString.Replace(",", ".")

        ' CInt(True) is −1; GetData assigns the number back to a Boolean, where any non-zero value
        ' reads as True.
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 10).Value = CInt(m_bIsFullDetailed)
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 13).Value = m_strNorma
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 14).Value = m_strCodice
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 15).Value = m_strDataFile
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 16).Value = m_strMatCode
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 17).Value = m_strFileMaterial
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 47).Value = CInt(m_bUsePNPrefix)
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 47).Value = m_strPNPrefix

        ' Aggiunge il tipo di unita misura per la gestione delle properties
        objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 50).Value = m_iUnit


    End Sub

    ''' <summary>
    ''' Restores the fields from the variable component. It returns False, and changes nothing, when
    ''' there is no variable component or the tag does not match. The thickness is not stored, so it
    ''' stays as it was until CreateComponent runs.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        Dim objComponent As Object

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentVariable).Count > 0 Then
            objComponent = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentVariable).Item(1)

            If objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 1).Value _
                    = "IPRollerBearing" And _
               objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 0).Value = 1 Then
                ' Legge le variabili
                ' Type of the component
                m_strDesCode = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 2).Value

                m_iBearingType = CInt(objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 1).Value)

                m_lngCompID = CLng(objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 2).Value)

                m_iIDNorma = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 5).Value

                m_iPartNameMode = CInt(objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 3).Value)
                m_iAutoPartNumber = CInt(objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 4).value)
                m_dblBoreDiameter = Val(objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 7).value)
                m_dblOutsideDiameter = Val(objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 8).value)

                m_bIsFullDetailed = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 10).Value

                m_strNorma = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 13).Value
                m_strCodice = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 14).Value
                m_strDataFile = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 15).Value
                m_strMatCode = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 16).Value
                m_strFileMaterial = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 17).Value

                m_bUsePNPrefix = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 47).Value
                m_strPNPrefix = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableString, 47).Value

                m_iUnit = objComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableNumber, 50).Value

                ' A unit of 0, as from a shape whose slot 50 was never written, falls back to
                ' millimetres.
                If m_iUnit = Nothing Then
                    m_iUnit = UnitUtils.ICUnit.eUnitMillimeters
                End If

                ' Used to update the Partname string.
                m_bAuthoredState = objShape.AuthoredState

                ' set the type of shape
                If objShape.type = IronCADCOMInterop.EyeShapeTypes.eyeShapePart Then
                    m_iShapeType = 0
                Else
                    m_iShapeType = 1
                End If
                GetData = True
            End If
        End If
    End Function

#End Region


End Class
