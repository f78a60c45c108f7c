' Builds and maintains a parametric threaded fastener part inside an IronCAD scene, using a size
' code that is looked up in library data files. The part's identity (type, norm, code, data and
' material files, unit and BOM options) is stored in the shape's first variable component. SetData
' writes it and GetData reads it back, and each edit path calls GetData first to confirm the shape
' is one of these parts. Positive type ids are standard parts whose geometry CreateComponent
' rebuilds from a row of values. Negative ids are custom parts imported from a model file, whose
' scene parameters are overwritten from a parameter data file. CreateInPart and ChangeMeasure both
' finish in setBOMInformations, which writes part number, description, custom properties, material
' and finish and then calls SetData, so the stored state reflects the last completed build.
#Region "Imports"

Imports System.Math
Imports System.IO
Imports System.Runtime.InteropServices

Imports IronCADCOMInterop
Imports IronCADCOMInterop.EyeShapeComponentTypes
Imports IronCADCOMInterop.EyeShapeTypes
Imports IronCADCOMInterop.EyeVariableComponentVariables
Imports interop.ICApiIronCAD
Imports ICAOCommon
Imports ICAOCommon.UnitUtils

#End Region

''' <summary>
''' The Guid is the same value as CLASS_ID, which SetShapeBehavior attaches to every shape built
''' here. ProgId lets COM clients create the class by name, and ClassInterfaceType.None means no
''' automatic class interface is generated for COM.
''' </summary>
<Guid("32DEF6E4-00BA-11D5-85CD-00E08110F9CF"),
ClassInterface(ClassInterfaceType.None),
ProgId("Fasteners.Nut")> Public Class Nut

#Region "Private members"

    'Enumerativi
    Private m_iNutType                          As NutTypes
    'Dati geometrici intagli
    Private m_dblDExt                           As Double
    ''' <summary>
    ''' Inner diameter. It comes from column 5 of the data row for DADO_QUADRO_NORMALE and for
    ''' GHIERE, and is passed on to CreaDadoQuadro and creaGhiera.
    ''' </summary>
    Private m_dblDInt                           As Double
    ''' <summary>
    ''' Nominal diameter from column 1 of the data row, in scene units. It is the only dimension
    ''' persisted in the variable component (number slot 10), and GetData reads it back.
    ''' </summary>
    Private m_dblD                              As Double
    ''' <summary>
    ''' Thickness. Standard types take it from column 4 of the row, custom types from the "Th"
    ''' parameter of their data file. The Thickness property exposes it.
    ''' </summary>
    Private m_dblSpess                          As Double
    ''' <summary>
    ''' Side of the square body: column 5 for DADO_QUADRO_SOTTILE but column 3 for
    ''' DADO_QUADRO_NORMALE.
    ''' </summary>
    Private m_dblBase                           As Double
    Private m_dblAlt                            As Double
    ''' <summary>
    ''' Column 8 for DADO_ESAGONALE_INTAGLI and column 6 for GHIERE.
    ''' </summary>
    Private m_dblScan                           As Double
    ''' <summary>
    ''' For DADO_ESAGONALE_INTAGLI this is derived as thickness minus m_dblLC, so 8 and 6 give 2.
    ''' For GHIERE it is read from column 7.
    ''' </summary>
    Private m_dblScan1                          As Double
    ''' <summary>
    ''' Thread pitch in scene units. Metric rows give the pitch directly. Other units give a count,
    ''' and one inch in page units is divided by that count (see CreateComponent).
    ''' </summary>
    Private m_dblPasso                          As Double
    ''' <summary>
    ''' Slot or hole count from column 10. The Double returned by Val is converted to Integer on
    ''' assignment.
    ''' </summary>
    Private m_intCave                           As Integer
    ''' <summary>
    ''' Column 9 for DADO_ESAGONALE_INTAGLI, where a value above 0 selects the shorter hex body. For
    ''' DADO_ESAGONALE_AUTOFRENANTE it repeats the column 5 outer size.
    ''' </summary>
    Private m_dblDC                             As Double
    ''' <summary>
    ''' Column 7 for DADO_ESAGONALE_INTAGLI. For DADO_ESAGONALE_AUTOFRENANTE it is column 7 minus
    ''' column 4, e.g. 10 minus 8 gives a seat depth of 2.
    ''' </summary>
    Private m_dblLC                             As Double
    'Dati geometrici cieco
    Private m_dCal                              As Double
    ''' <summary>
    ''' Cap height. Each cap type derives it by subtracting one column from another: column 10 minus
    ''' column 4 for DADO_CIECO_CAL_PIATTA, column 9 minus column 4 for DADO_CIECO_CAL_SFERICA, and
    ''' column 10 minus column 11 for DADO_CIECO_CAL_RIPORTATA.
    ''' </summary>
    Private m_hCal                              As Double
    ''' <summary>
    ''' Column 9 for DADO_CIECO_CAL_PIATTA, and column 10 minus column 4 for DADO_CIECO_CAL_SFERICA.
    ''' It is not set for DADO_CIECO_CAL_RIPORTATA.
    ''' </summary>
    Private m_dIntCal                           As Double
    Private m_hCalInt                           As Double
    ''' <summary>
    ''' Column 12 for the flat and spherical caps, and column 13 for DADO_CIECO_CAL_RIPORTATA.
    ''' </summary>
    Private m_rCal                              As Double
    ''' <summary>
    ''' Only DADO_CIECO_CAL_PIATTA (column 13) and DADO_CIECO_CAL_SFERICA set this. The spherical
    ''' case computes it as column 9 minus column 4 minus column 7.
    ''' </summary>
    Private m_r1Cal                             As Double
    'Variabili Funzionali
    Private m_lngCompID                         As Long

    ''' <summary>
    ''' Norm id. Every path lookup passes it to GetLibraryDataFolder to pick the library data
    ''' folder, and it is persisted in number slot 5.
    ''' </summary>
    Private m_iIDNorma                          As Integer
    ''' <summary>
    ''' Substituted for &lt;N&gt; in part number, description and custom values, and written as the
    ''' norm custom property.
    ''' </summary>
    Private m_strNorma                          As String
    Private m_strNormDescr                      As String
    ''' <summary>
    ''' Size code and the key used to find the data row. It is substituted for &lt;C&gt; and written
    ''' as the measure custom property. ChangeMeasure replaces it only after a row for the new size
    ''' is found.
    ''' </summary>
    Private m_strCodice                         As String
    ''' <summary>
    ''' Material code. It is substituted for &lt;M&gt;, passed to SetMaterialName, and used as the
    ''' key into the material file for density and texture.
    ''' </summary>
    Private m_strMatCode                        As String
    ''' <summary>
    ''' File name of the size table. It is appended either to the standard library folder path or,
    ''' for custom types, to the "Customs\...Data\" path.
    ''' </summary>
    Private m_strDataFile                       As String
    Private m_strFileMaterial                   As String
    ''' <summary>
    ''' Read from and written back to name slot 2 of the variable component; no method here assigns
    ''' it any other value.
    ''' </summary>
    Private m_strDesCode                        As String
    ''' <summary>
    ''' Last entry of the current data row, or the text of the last custom parameter. It is
    ''' substituted for &lt;X&gt; in every template.
    ''' </summary>
    Private m_strPNData                         As String
    'BOM
    Private m_strPartNumber                     As String
    Private m_strDescription                    As String
    Private m_bAddToBOM                         As Boolean
    Private m_bUsePNPrefix                      As Boolean
    Private m_strPNPrefix                       As String
    ''' <summary>
    ''' A value of 1 leaves part number and description untouched. 0 fills both from the ini
    ''' templates, 2 fills only the part number, and 3 fills only the description.
    ''' </summary>
    Private m_iAutoPartNumber                   As Integer
    ''' <summary>
    ''' A value of 1 names the part after the description and 2 never renames it. Any other value
    ''' names it after the part-number template.
    ''' </summary>
    Private m_iPartNameMode                     As Integer
    ''' <summary>
    ''' Slots 0 to 2 hold material, measure and norm. Later slots receive the ini-defined properties
    ''' first and then the "Title=Value" entries from the data row.
    ''' </summary>
    Private m_tDCustoms()                       As tCustomData
    ''' <summary>
    ''' "Title=Value" strings taken from data-row entries that start with "#", with the "#" removed.
    ''' They are stored on the shape through SetCustomDataFileData and read back in
    ''' setBOMInformations.
    ''' </summary>
    Private m_strCustomDataComp()               As String

    'Caratteristiche materiali
    Private m_dblDensity                        As Double
    ''' <summary>
    ''' A non-empty value is applied as a surface finish; an empty value removes any finish from the
    ''' part.
    ''' </summary>
    Private m_strTexture                        As String

    'Ghiere
    Private m_bIsUnderHeadWasher                As Boolean
    ''' <summary>
    ''' Only custom builds in CreateInPart fill this and m_dblHoleDist, from "NumOfHoles" and
    ''' "DistOfHoles". A standard build resets both to 0.
    ''' </summary>
    Private m_iNumberOfHoles                    As Integer
    Private m_dblHoleDist                       As Double

    ''' <summary>
    ''' Owner of the part. Standard parts are added to its shape history, and custom models are
    ''' imported under its element. SceneUtils finds it when it is not already set.
    ''' </summary>
    Private m_objShapeParent                    As Object
    Private m_objShapePart                      As Object       'Shape che stiamo processando
    Private m_cIZElement                        As IZElement    'Elemento al quale appartiene lo shape che stiamo processando
    ''' <summary>
    ''' Unit of the data rows. It decides how the pitch is converted and whether ChangeMeasure adds
    ''' the "M" prefix, and it is persisted in number slot 50.
    ''' </summary>
    Private m_iUnit                             As ICUnit


    ''' <summary>
    ''' Behaviour id written on each built shape by SetShapeBehavior; it is the same value as the
    ''' class Guid.
    ''' </summary>
    Private Const CLASS_ID                      As String = "{32DEF6E4-00BA-11D5-85CD-00E08110F9CF}"

#End Region

#Region "Public members"

    ''' <summary>
    ''' Must match the unit of the data files before a build, because CreateComponent converts every
    ''' column with it.
    ''' </summary>
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            UnitOfMeasure = m_iUnit
        End Get
        Set(ByVal Unit As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Unit
        End Set
    End Property

    Public Property Texture() As String
        Get
            Texture = m_strTexture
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
            m_dblDensity = Value
        End Set
    End Property

    Public Property PartNameMode() As Integer
        Get
            Return m_iPartNameMode
        End Get
        Set(ByVal Value As Integer)
            m_iPartNameMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the shape drops the cached element, so the next caller derives it again from the new
    ''' shape with XformShapeToIZElement. CreateInPart relies on this after it adds a new compound
    ''' shape.
    ''' </summary>
    Public Property ShapePart() As Object
        Get
            ShapePart = m_objShapePart
        End Get
        Set(ByVal Value As Object)
            m_objShapePart = Value
            m_cIZElement = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Sets the cached element directly, without the check against the shape that the ShapePart
    ''' setter triggers.
    ''' </summary>
    Public Property IZElementPart() As Object
        Get
            IZElementPart = m_cIZElement
        End Get
        Set(ByVal Value As Object)
            m_cIZElement = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero means no id yet; CreateInPart then generates one before building.
    ''' </summary>
    Public Property CompUniqueID() As Long
        Get
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    ''' <summary>
    ''' The sign picks the build path. Above 0 it is a standard NutTypes value; below 0 it is a
    ''' custom entry whose absolute value indexes the custom ini. CreateInPart compares it with the
    ''' type stored on the shape to decide whether the old shape survives.
    ''' </summary>
    Public Property IDTypeComponent() As Integer
        Get
            IDTypeComponent = m_iNutType
        End Get
        Set(ByVal m_iTipo As Integer)
            m_iNutType = m_iTipo
        End Set
    End Property

    ''' <summary>
    ''' Changing it moves every lookup to another library data folder, so code and data file must
    ''' belong to the same norm.
    ''' </summary>
    Public Property IDNormativa() As Integer
        Get
            IDNormativa = m_iIDNorma
        End Get
        Set(ByVal Normativa As Integer)
            m_iIDNorma = Normativa
        End Set
    End Property

    Public Property Normative() As String
        Get
            Normative = m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Public Property NormativeDescription() As String
        Get
            NormativeDescription = m_strNormDescr
        End Get
        Set(ByVal Value As String)
            m_strNormDescr = Value
        End Set
    End Property

    Public Property Code() As String
        Get
            Code = m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            Material = m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the file name is stored. The folder is added at lookup time from the norm and the type
    ''' sign.
    ''' </summary>
    Public Property FileData() As String
        Get
            FileData = m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property FileMaterial() As String
        Get
            FileMaterial = m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property

    Public Property PartNumber() As String
        Get
            PartNumber = m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Written to IncludedInBOM by setBOMInformations.
    ''' </summary>
    Public Property AddToBOM() As Boolean
        Get
            AddToBOM = m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, the prefix goes in front of the generated BOM part number only, not in front of
    ''' the part name.
    ''' </summary>
    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            AddPrefixTOPartNumber = m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            PrefixPartNumber = m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        Get
            PartNumberAuto = m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the array itself, so entries changed by the caller are seen by
    ''' setBOMInformations.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            CustomData = m_tDCustoms
        End Get
        Set(ByVal tCD As tCustomData())
            m_tDCustoms = tCD
        End Set
    End Property

    Public Property Thickness() As Double
        Get
            Thickness = m_dblSpess
        End Get
        Set(ByVal Value As Double)
            m_dblSpess = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled only by custom builds; it reads 0 after any standard build.
    ''' </summary>
    Public ReadOnly Property NumberOfHoles() As Integer
        Get
            NumberOfHoles = m_iNumberOfHoles
        End Get
    End Property

    Public ReadOnly Property DistanceOfHoles() As Double
        Get
            DistanceOfHoles = m_dblHoleDist
        End Get
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves every field at its default. Callers set type, norm, code, data file, material and
    ''' unit through the properties before calling Create.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Reads the stored state from the shape, then reloads the data row and the BOM fields. Each
    ''' step runs whether or not GetData recognised the shape, and an exception from any of them
    ''' reaches the caller.
    ''' </summary>
    Sub New(ByVal cIZElement As IZElement, ByVal objShapePart As Object)
        m_objShapePart = objShapePart
        m_cIZElement = cIZElement

        GetData(m_objShapePart)
        LoadData()
        GetBOMInformation()

    End Sub

    ''' <summary>
    ''' Resolves the parent first, then reads BOM fields only when GetData recognises the shape.
    ''' Unlike the two-argument constructor it does not call LoadData, and any exception is
    ''' swallowed, leaving a partly filled object.
    ''' </summary>
    Sub New(ByVal objShapePart As Object)

        Try
            If Not objShapePart Is Nothing Then
                With New SceneUtils
                    m_objShapeParent = .GetShapeParent(objShapePart)
                    m_objShapePart = objShapePart

                    If GetData(m_objShapePart) Then
                        GetBOMInformation()
                    End If
                End With
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Double click"

    ''' <summary>
    ''' Reads the requested size from the shape's parameters and, when it differs from the stored
    ''' code, rebuilds the part at that size without opening any dialog.
    ''' </summary>
    Public Sub PreUpdate(ByVal objShape As Object)
        Dim strDesCode          As String
        Dim objComp             As Object
        Dim iParamIndex         As Integer
        Dim iParamCount         As Integer
        Dim lngParamVariableID  As Long
        Dim iCodice             As Double

        m_objShapePart = objShape

        With New SceneUtils
            m_objShapeParent = .GetShapeParent(objShape)
        End With

        ' Only the first parameters component is searched; a shape without one is left untouched.
        If m_objShapePart.Components(triParameters).Count > 0 Then
            objComp = m_objShapePart.Components(triParameters).Item(1)

            If objComp.NumberOfParameters > 0 Then
                strDesCode = ""
                iCodice = 0
                iParamCount = objComp.NumberOfParameters
                For iParamIndex = 1 To iParamCount
                    lngParamVariableID = objComp.GetParameterAt(iParamIndex)
                    ' If more than one parameter is named "IPROCode", the last one read wins.
                    Select Case objComp.ParameterName(lngParamVariableID)
                        Case "IPROCode"
                            iCodice = objComp.ParameterValue(lngParamVariableID)
                            ' The code key is built as "M" followed by the value, e.g. 10 gives
                            ' "M10" and 2.5 "M2.5". A value of 0 or a missing parameter leaves
                            ' iCodice at 0, and nothing is rebuilt.
                            strDesCode = "M" & iCodice.ToString.Replace(",", ".")
                    End Select
                Next

                ' A rebuild needs, in this order: a positive code, a key different from the stored
                ' one, a shape that GetData recognises, and BOM fields that can be read.
                If iCodice > 0 Then
                    'Se la nuova misura è diversa dalla vecchia, la aggiorno
                    If strDesCode <> m_strCodice Then
                        'Controllo che lo shape che abbiamo selezionato sia quello che abbiamo caricato, se no non modifico nulla
                        If GetData(objShape) Then
                            'Carico le informazioni del dado nell'oggetto
                            m_objShapePart = objShape
                            ' LoadData runs while m_strCodice still holds the old code, so
                            ' density, texture and custom data come from the old row. CreateInPart
                            ' reads the new row only after the code has been replaced.
                            If GetBOMInformation() Then
                                LoadData()

                                'Creo componente con la nuova misura senza aggiornare il modello
                                m_strCodice = strDesCode
                                ' With the type unchanged, CreateInPart keeps the shape. A
                                ' standard part has its geometry cleared and rebuilt; a custom
                                ' part gets new parameter values.
                                CreateInPart(m_objShapePart)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles a double-click on the part. It finds the host application object, does nothing while
    ''' any of its dialogs is open, runs the licence check and passes the result to OpenEditor.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim StoredSerial    As Long
        Dim GeneratedSerial As Long
        Dim objCIcApp       As Object
        Dim cIZApp          As IZBaseApp
        Dim iProcID         As Integer
        Dim oWindows        As IPROGetICOpenDialogs.GetICOpenWindows

        'Ottengo il seriale generato a partire dal numero di serie 
        'leggendolo dal file di licenza
        Dim objLic          As IPROMain.IPROLic
        objLic = New IPROMain.IPROLic
        Dim bIsLicensed     As Boolean

        StoredSerial = 00
        GeneratedSerial = 00
        bIsLicensed = False

        ' The application may expose either ZIronCADApp or ZInovateApp. Each is tried in its own
        ' Try, so a missing member only leaves cIZApp as Nothing.
        objCIcApp = objPart.application
        cIZApp = Nothing
        Try
            cIZApp = objCIcApp.ZIronCADApp()
        Catch ex As Exception
        End Try

        Try
            If cIZApp Is Nothing Then
                cIZApp = objCIcApp.ZInovateApp()
            End If
        Catch ex As Exception
        End Try

        ' The process id identifies which application's dialogs AreAllDialogsClosed checks.
        iProcID = cIZApp.GetProcessID()
        oWindows = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Leaves without opening anything when another dialog of the same process is still open.
        If Not oWindows.AreAllDialogsClosed(iProcID) Then
            Exit Sub
        End If

        'Gestione Licenze
        If objLic.IsIronCADAddinVersion = True Then
            ' The add-in check runs with messages enabled and accepts results 1 and 4. The
            ' licence-file check below runs silently and compares the two serials it returns.
            objLic.SilentMode = False

            Dim eAddInType As IPROMain.IPROLic.LicenseAddinType
            eAddInType = objLic.VerifyIronCADAddInLicense(cIZApp)

            Select Case eAddInType
                Case 1
                    bIsLicensed = True
                Case 4
                    bIsLicensed = True
            End Select
        Else
            objLic.SilentMode = True
            StoredSerial = objLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", GeneratedSerial)
            Dim iDiffDate As Long
            iDiffDate = StoredSerial - GeneratedSerial
            If iDiffDate = 15061985 Then
                bIsLicensed = True
            Else
                bIsLicensed = False
            End If
        End If

        ' The editor opens whether or not the check passed; the result only reaches the dialog as
        ' LicenseExpired.
        OpenEditor(objPart, bIsLicensed)
    End Sub

    ''' <summary>
    ''' The double-click's work after the licence check: the fastener's data read back from the
    ''' shape and dlgFasteners opened on it (LicenseExpired when the check failed).
    ''' </summary>
    Friend Sub OpenEditor(ByVal objPart As Object, ByVal bIsLicensed As Boolean)
        Dim objCIcApp As Object
        ' The clicked part becomes the current shape before its stored state is read.
        m_objShapePart = objPart
        ' Nothing happens unless GetData recognises the part.
        If GetData(objPart) Then
            LoadData()

            Dim objTreeShape    As Object
            ' The scene-tree shape for the part is searched among the active page's child shapes
            ' so that its parent can be read.
            objTreeShape = XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes, m_objShapePart)

            Dim objParentItem   As Object
            Dim objTreeItem     As Object
            objParentItem = objTreeShape.parent
            objTreeItem = m_objShapePart.application.activePage
            ' A part inside an assembly takes that parent's instance shape as owner; a part placed
            ' directly on the page takes the page's shape.
            If Not objParentItem Is objTreeItem.shape Then
                m_objShapeParent = objParentItem.instanceshape
            Else
                m_objShapeParent = objTreeItem.shape
            End If

            ' The dialog opens only if the BOM fields could be read from the element.
            If GetBOMInformation() Then
                Dim WndHandle As Win32HWNDWrapper
                Dim dlgFast As New dlgFasteners
                Dim hWnd As Integer

                objCIcApp = objPart.application
                hWnd = objCIcApp.hwnd
                ' The host window handle is wrapped so that the dialog is shown as owned by the
                ' application window.
                WndHandle = New Win32HWNDWrapper(hWnd)

                dlgFast.OnEdit = True

                dlgFast.LicenseExpired = Not bIsLicensed
                ' The dialog receives this object and the part, so its edits come back through
                ' this instance's methods.
                dlgFast.ComponentToEdit = Me
                dlgFast.PartToEdit = objPart
                dlgFast.Show(WndHandle)
            End If
        End If

    End Sub

#End Region

#Region "Create"

    ''' <summary>
    ''' Adds a new part under objParent, builds it, and returns the built shape. For custom types
    ''' that shape is the imported model's instance shape.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        Dim objHistory As Object

        m_objShapeParent = objParent

        With New SceneUtils
            objHistory = .GetShapeHistory(objParent)

            ' Only standard types get an empty compound shape here. For custom types
            ' m_objShapePart stays as it was, and when it is Nothing CreateInPart imports the
            ' model.
            If m_iNutType > 0 Then
                m_objShapePart = objHistory.Shapes(triCompoundShape).Add
            End If

            ' CreateInPart takes the shape ByRef and may replace m_objShapePart, so the value
            ' returned below is read afterwards.
            Call Me.CreateInPart(m_objShapePart)
        End With
        'Return dado creato
        Return m_objShapePart

    End Function

#End Region

#Region "Create Fast"

    ''' <summary>
    ''' Builds or rebuilds the part in objShape according to m_iNutType, after reconciling it with
    ''' the type already stored on the shape, and then writes the BOM data. The standard branch
    ''' clears and regenerates geometry from a data row; the custom branch imports a model when
    ''' needed and sets its parameters.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim iCompTypeID                         As Integer
        Dim objHistory                          As Object
        Dim strValues()                         As String

        ' The unique id is generated once and then kept, so rebuilding a part preserves the id
        ' stored in number slot 2.
        If m_lngCompID = 0 Then
            m_lngCompID = GenerateUniqueID()
        End If

        If Not objShape Is Nothing Then

            'Assegno la parte che sto' modificando
            ResetShapeBehavior(objShape)
            m_objShapePart = objShape
            'Se variazione ricavo componente padre
            If m_objShapeParent Is Nothing Then
                With New SceneUtils
                    m_objShapeParent = .GetShapeParent(m_objShapePart)
                End With
            End If

            'Ricavo il tipo di componente che sto' modificando
            iCompTypeID = Me.GetComponentTypeID(objShape)

            'Se ho aggiornato una misura con un'altra dello stesso tipo 
            'o ho creato un nuovo componente 
            'o ho cambiato tipo di errore
            'allora ho un nuovo componente
            'Ovvero, gestisco caricamento/variazione componente
            If iCompTypeID Then

                ' m_iNutType is the requested type and iCompTypeID the stored one; a stored 0 (no
                ' variable component) skips all three cases. When a custom type is requested over
                ' a stored standard one, e.g. -2 over 3, the shape is deleted so the custom branch
                ' imports a fresh model.
                If m_iNutType < 0 And iCompTypeID > 0 Then
                    ' MODIFICA ISO/CUSTOM -> CUSTOM

                    'Caso: cancello shape, ma mantengo oggetto dado (che ha la parte fisica sempre 
                    'attaccata), azzero solo lo shape del dado
                    With New SceneUtils
                        .DeleteShape(objShape)
                        m_objShapePart = Nothing
                        m_cIZElement = Nothing
                    End With

                End If

                ' When a standard type is requested over a stored custom one, e.g. 3 over -2, the
                ' imported model is deleted. An empty compound shape is then added under the
                ' parent's history for CreateComponent to fill.
                If m_iNutType > 0 And iCompTypeID < 0 Then
                    ' MODIFICA CUSTOM -> ISO

                    'Caso: cancello shape, ma mantengo oggetto dado (che ha la parte fisica sempre 
                    'attaccata), azzero solo lo shape del dado
                    With New SceneUtils
                        .DeleteShape(objShape)
                        m_objShapePart = Nothing
                        m_cIZElement = Nothing
                        objHistory = .GetShapeHistory(m_objShapeParent)
                        m_objShapePart = objHistory.Shapes(triCompoundShape).Add
                        ' Assigning through the property clears m_cIZElement, so the element is
                        ' later derived from the new shape.
                        Me.ShapePart = m_objShapePart   'Ricostruisce automaticamente l'IZElement
                    End With

                End If

                ' Between two custom types, a different id (e.g. -2 over -5) deletes the old model
                ' so it is re-imported, while the same id keeps it and only updates its
                ' parameters. A standard type over a standard type never deletes the shape; its
                ' geometry is cleared further down instead.
                If m_iNutType < 0 And iCompTypeID < 0 Then
                    'MODIFICA CUSTOM -> CUSTOM

                    'Approfittiamo del fatto che gia' che esiste (e ho quindi aperto la maschera) 
                    'per aggiornarlo se sto' passando ad una misura diversa
                    If m_iNutType <> iCompTypeID Then
                        'Caso: cancello shape, ma mantengo oggetto dado (che ha la parte fisica sempre 
                        'attaccata), azzero solo lo shape del dado
                        With New SceneUtils
                            .DeleteShape(objShape)
                            m_objShapePart = Nothing
                            m_cIZElement = Nothing
                        End With
                    End If
                End If
            End If
        End If

        ' The sign of the requested type selects the branch: positive means a row-driven standard
        ' build, negative or zero means the custom import path.
        If m_iNutType > 0 Then  '> 0 Standard     < 0 Custom

            Dim strPath             As String
            Dim strIniFile          As String

            ' Standard data files live under the norm's data folder plus the component folder
            ' returned for 4, the same argument used by every lookup in this class.
            strPath = GetLibraryDataFolder(m_iIDNorma)
            strIniFile = GetLibraryCompFolder(4)

            ' The row is found by the current code in the unit of m_iUnit. When no row matches,
            ' the shape keeps its geometry and no BOM data is written.
            If GetComponentData(strPath & strIniFile & m_strDataFile, m_strCodice, 0, m_iUnit, strValues) Then

                ' The last entry of the row becomes the <X> value for the templates.
                m_strPNData = strValues(strValues.Length - 1).Trim()
                'Inizializzo custom data
                m_iNumberOfHoles = 0
                m_dblHoleDist = 0

                Dim iCustomData     As Integer
                ReDim m_strCustomDataComp(-1)
                iCustomData = 0

                'Riempio array di custom data prelevato da data
                Dim iIntLoop As Integer
                ' Only entries starting with "#" are kept, so "#Finish=Zinc" is stored as
                ' "Finish=Zinc". Every "#" in the entry is removed, not only the first.
                For iIntLoop = 0 To strValues.Length - 1
                    'Non carico le descrizioni
                    If strValues(iIntLoop).Trim().StartsWith("#") Then
                        ReDim Preserve m_strCustomDataComp(iCustomData)
                        m_strCustomDataComp(iCustomData) = strValues(iIntLoop).Trim.Replace("#", "")
                        iCustomData += 1
                    End If
                Next

                'Inizializzo custom data con array di custom data da file
                SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)

                'Pulizia scena dado
                With New SceneUtils
                    Dim objSH       As Object
                    ' All shapes in the part's own history are removed before regeneration, so no
                    ' feature from the previous size remains.
                    objSH = .GetShapeHistory(m_objShapePart)
                    Dim objShapes       As Object
                    Dim objShape1       As Object
                    Dim iCount          As Integer
                    objShapes = objSH.Shapes
                    iCount = objShapes.Count
                    'Al contrario perchè vado a cancellare shapes aggiornando il contatore
                    For iIndex As Integer = iCount To 1 Step -1
                        objShape1 = objShapes.Item(iIndex)
                        If Not objShape1 Is Nothing Then
                            objShapes.remove(objShape1)
                        End If
                    Next
                End With

                'Creo dado
                CreateComponent(strValues, True)

                'Inserisco informazioni di BOM
                setBOMInformations(m_objShapePart)

                ' The shape is tagged with CLASS_ID once geometry and BOM data are in place.
                SetShapeBehavior(m_objShapePart, CLASS_ID)

                'Aggiorno parte/scena
                m_objShapePart.page.update(True)
            End If
        Else
            Dim strPath         As String
            Dim strIniFile      As String
            Dim strCustom       As String
            Dim strDataFile     As String
            Dim strCustomFile   As String
            Dim strFilePath     As String
            Dim strFFile        As String

            ' The folder name is later placed after "Customs\", so the leading backslash that a
            ' custom database path can start with is dropped below.
            strIniFile = GetLibraryCompFolder(4)
            'Mi serve nel caso di database custom da pannella'
            If strIniFile.StartsWith("\") Then strIniFile = strIniFile.Substring(1)

            strPath = GetLibraryDataFolder(m_iIDNorma)
            ' Custom entries are listed in an ini named "_Custom" plus the standard ini name,
            ' inside the "Customs\Nut\" folder.
            strCustom = "Customs\Nut\_Custom" & GetLibraryINIFile(4)
            strCustomFile = strPath & strCustom

            strFFile = ""
            ' The custom type id is negated into a positive index, e.g. -3 reads entry 3. strFFile
            ' then holds the model file to import.
            GetFileNamesFromCustomINI(strCustomFile, -m_iNutType, strFFile, "", "")

            ' Custom size tables sit under "Customs\<component folder>Data\" inside the norm's
            ' data folder.
            strDataFile = strPath & "Customs\" & strIniFile & "Data\" & m_strDataFile
            strFilePath = Path.GetDirectoryName(strFFile)

            ' A model is imported only when there is no shape, which happens on first creation or
            ' after one of the deletions above.
            If Me.m_objShapePart Is Nothing Then
                Dim objPage         As Object
                Dim objCompShape    As IZAssembly
                objPage = Me.m_objShapeParent.page
                objCompShape = Nothing

                ' Inside an assembly the model is added as a child of the parent's element; on the
                ' page itself it is imported into the active document.
                If Not m_objShapeParent Is objPage.shape Then
                    ' The parent is not a page
                    Dim ziParentIZElement   As IZElement
                    ziParentIZElement = XformShapeToIZElement(m_objShapeParent)

                    objCompShape = ziParentIZElement
                End If

                Dim objIZApp            As IZBaseApp
                objIZApp = Nothing
                ' Same application fallback as in DblClick: ZIronCADApp first, then ZInovateApp.
                Try
                    'Recupero il reference a IZapp
                    objIZApp = objPage.application.ZIronCADApp
                Catch ex As Exception
                End Try

                Try
                    If objIZApp Is Nothing Then
                        objIZApp = objPage.application.ZInovateApp
                    End If
                Catch ex As Exception
                End Try

                ' The interactive state is reset before the import starts.
                ResetInteractor(objIZApp)

                Dim ziElement           As IZElement
                ziElement = Nothing
                Dim objSetups           As IZBaseAppSetups
                ' The same application object is used through its setups interface to switch on
                ' silent mode, so import dialogs stay hidden.
                objSetups = objIZApp
                'Disable the Dialog Box
                objSetups.SilentMode = True
                Dim objTempShape        As Object

                If objCompShape Is Nothing Then
                    Dim objSheetElements    As IZSceneDoc
                    objSheetElements = objIZApp.ActiveDoc
                    ziElement = objSheetElements.ImportModel(strFFile, False)
                Else
                    'Import file
                    ziElement = objCompShape.AddChildFromExternalFile(strFFile, False)
                End If

                ' The imported element is mapped back to a scene-tree shape, whose instance shape
                ' becomes the part.
                objTempShape = XformIZElementToTShape(objPage, ziElement)
                m_objShapePart = objTempShape.InstanceShape
                m_cIZElement = ziElement

                ' The setter clears m_cIZElement again, so the check below derives the element
                ' from the shape.
                ShapePart = m_objShapePart
            End If

            If m_cIZElement Is Nothing Then
                m_cIZElement = XformShapeToIZElement(m_objShapePart)
            End If

            Dim objParameterDataFile    As ParameterDataFile
            objParameterDataFile = New ParameterDataFile()
            ' Looks up the current code in the custom data file. If it is not found, no parameters
            ' or BOM data are written.
            If objParameterDataFile.GetParameterData(strDataFile, m_strCodice, -1) Then
                ' The text of the last parameter becomes the <X> value.
                m_strPNData = objParameterDataFile.Parameter(objParameterDataFile.ParameterCount - 1).Text

                'Carico le informazioni dell'oggetto
                m_dblSpess = objParameterDataFile.GetParameterValueByName("Th")
                ' Hole count and distance are read only here, by name, so a data file without them
                ' yields whatever GetParameterValueByName returns for a missing name.
                m_iNumberOfHoles = objParameterDataFile.GetParameterValueByName("NumOfHoles")
                m_dblHoleDist = objParameterDataFile.GetParameterValueByName("DistOfHoles")

                'Carico parametri con i valori personalizzati
                Try
                    Dim scenePart               As IZSceneElement
                    ' The element is used through its scene-element interface to reach the
                    ' parameter manager.
                    scenePart = m_cIZElement
                    Dim paramMgr                As IZParameterMgr

                    paramMgr = scenePart.ParameterMgr
                    Dim paramMgrCount           As Integer

                    Dim iParamIndex             As Integer
                    paramMgrCount = paramMgr.Count

                    'Ciclo per tutti i parametri del dado da modificare 
                    For iParamIndex = 0 To paramMgrCount - 1
                        Dim param               As IZParameter
                        param = paramMgr.GetParameter(iParamIndex)

                        Dim iCustomParamIndex           As Integer
                        Dim objParameterFileParameter   As DataParameter

                        'Ciclo per tutti i parametri letti dal file delle misure
                        'alcuni verranno usati, altri no
                        For iCustomParamIndex = 0 To objParameterDataFile.ParameterCount - 1

                            ' Debug.Print only produces output in builds with DEBUG defined.
                            objParameterFileParameter = objParameterDataFile.Parameter(iCustomParamIndex)

                            'Stampo il confronto tra parametri (per debug)
                            Debug.Print(param.Name.ToUpper() & " ----> " & objParameterFileParameter.Name.ToUpper())

                            'Se ho trovato il parametro tra quelli da leggere dal file
                            If param.Name.ToUpper() = objParameterFileParameter.Name.ToUpper() Then
                                'Se il parametro non contiene una formula

                                If param.Expression = "" Then

                                    ' Angles come in degrees and lengths in millimetres, so 30
                                    ' becomes 0.5236 and 12 becomes 0.012. Parameters of any other
                                    ' type are copied as they are.
                                    If param.Type = eZParamType.Z_PARAMETER_TYPE_ANGLE Then
                                        param.Value = (objParameterFileParameter.Value * Math.PI / 180) ' Conversione in radianti
                                    ElseIf param.Type = eZParamType.Z_PARAMETER_TYPE_LENGTH Then
                                        param.Value = (objParameterFileParameter.Value / 1000) 'Conversione da millimetri
                                    Else
                                        param.Value = (objParameterFileParameter.Value)
                                    End If

                                    'Esco dal loop dei parametri letti dal file delle misure
                                    Exit For
                                End If
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try

                ' An exception inside the parameter loop stops it at that point, but the page is
                ' still updated and the BOM data still written.
                m_objShapePart.page.update(True)

                ' Tags the imported part with CLASS_ID so it is handled like parts built by this
                ' class.
                SetShapeBehavior(m_objShapePart, CLASS_ID)

                'Inserisco informazioni di BOM
                Return setBOMInformations(m_objShapePart)

            Else
            End If

        End If

    End Function

#End Region

#Region "Change Measure"

#Region "Change Measure"

    ''' <summary>
    ''' Switches a recognised part to strNewMeasure. Standard parts get a new data row and
    ''' regenerated geometry; custom parts get new parameter values. It returns False when the shape
    ''' is not recognised or the size is not found, leaving the stored code in place.
    ''' </summary>
    Public Function ChangeMeasure(ByRef objShape As Object, ByVal strNewMeasure As String) As Boolean

        If GetData(objShape) Then
            ' The shape is taken as current only after GetData has recognised it.
            m_objShapePart = objShape
            'Creo dado
            If m_iNutType > 0 Then

                Dim strValues()     As String

                'Carico le informazioni dell'oggetto
                Dim strPath         As String
                Dim strIniFile      As String

                strPath = GetLibraryDataFolder(m_iIDNorma)
                strIniFile = GetLibraryCompFolder(4)
                ' With metric units the size key is looked up with an "M" prefix, like the codes
                ' built in PreUpdate. "8" becomes "M8", while a key that already starts with "M"
                ' is kept. (Metric rows hold the pitch, inch rows threads per inch, as in Bolt.)
                If m_iUnit = ICUnit.icUnitMetric Then
                    If Not strNewMeasure.StartsWith("M") Then
                        strNewMeasure = "M" & strNewMeasure
                    End If
                End If

                ' The lookup uses the prefixed key, so the row must exist in the data file under
                ' that exact text.
                If GetComponentData(strPath & strIniFile & m_strDataFile, strNewMeasure, 0, m_iUnit, strValues) Then
                    ' The last entry of the new row becomes the <X> value.
                    m_strPNData = strValues(strValues.Length - 1).Trim()
                    Dim iCustomData     As Integer
                    ReDim m_strCustomDataComp(-1)
                    iCustomData = 0

                    'Riempio array di custom data
                    Dim iIntLoop        As Integer
                    For iIntLoop = 0 To strValues.Length - 1
                        'Non carico le descrizioni
                        If strValues(iIntLoop).Trim().StartsWith("#") Then
                            ReDim Preserve m_strCustomDataComp(iCustomData)
                            m_strCustomDataComp(iCustomData) = strValues(iIntLoop).Trim.Replace("#", "")
                            iCustomData += 1
                        End If
                    Next

                    'Inizializzo custom data con array di custom data
                    SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)

                    'Pulisco lo shape dall'oggetto dado

                    With New SceneUtils
                        'Cancello solo geometria dado, lascio tutto il resto per lasciare intatto lo sketch
                        Dim objSH As Object
                        ' Clears the history of objShape the same way CreateInPart does, running
                        ' backwards so removals do not shift the remaining indices.
                        objSH = .GetShapeHistory(objShape)
                        Dim objShapes As Object
                        Dim objShape1 As Object
                        Dim iCount As Integer
                        objShapes = objSH.Shapes
                        iCount = objShapes.Count
                        'Al contrario perchè vado a cancellare shapes aggiornando il contatore
                        For iIndex As Integer = iCount To 1 Step -1
                            objShape1 = objShapes.Item(iIndex)
                            If Not objShape1 Is Nothing Then
                                objShapes.remove(objShape1)
                            End If
                        Next
                    End With

                    ' The code is replaced only after the row was found, and before
                    ' setBOMInformations, so the templates use the new size.
                    m_strCodice = strNewMeasure
                    'Creo dado con la nuova misura
                    CreateComponent(strValues, True)

                    'Inserisco informazioni di BOM
                    Return setBOMInformations(m_objShapePart)
                Else
                End If
            Else

                Dim strPath         As String
                Dim strIniFile      As String
                ' Same path rules as the custom branch of CreateInPart: leading backslash dropped,
                ' then placed under "Customs\".
                strIniFile = GetLibraryCompFolder(4)
                'Mi serve nel caso di database custom da pannella'
                If strIniFile.StartsWith("\") Then strIniFile = strIniFile.Substring(1)

                strPath = GetLibraryDataFolder(m_iIDNorma)
                Dim strDataFile     As String
                strDataFile = strPath & "Customs\" & strIniFile & "Data\" & m_strDataFile

                Dim objParameterDataFile As New ParameterDataFile()

                ' The code is replaced only when this lookup succeeds; otherwise the method
                ' returns False and nothing changes.
                If objParameterDataFile.GetParameterData(strDataFile, strNewMeasure, -1) Then
                    m_strCodice = strNewMeasure
                    ' As in CreateInPart, the last parameter's text becomes <X>. Unlike it, only
                    ' Th is refreshed, so hole count and distance keep their earlier values.
                    m_strPNData = objParameterDataFile.Parameter(objParameterDataFile.ParameterCount - 1).Text

                    'Carico le informazioni dell'oggetto
                    m_dblSpess = objParameterDataFile.GetParameterValueByName("Th")

                    'Carico parametri con i valori personalizzati
                    Try
                        Dim scenePart As IZSceneElement
                        ' The element is derived from the shape when none is cached, e.g. after
                        ' the ShapePart setter cleared it.
                        If m_cIZElement Is Nothing Then m_cIZElement = XformShapeToIZElement(m_objShapePart)
                        scenePart = m_cIZElement

                        Dim paramMgr As IZParameterMgr
                        paramMgr = scenePart.ParameterMgr

                        Dim paramMgrCount As Integer
                        Dim iParamIndex As Integer
                        paramMgrCount = paramMgr.Count

                        'Ciclo per tutti i parametri del dado da modificare
                        For iParamIndex = 0 To paramMgrCount - 1
                            Dim param As IZParameter
                            param = paramMgr.GetParameter(iParamIndex)

                            Dim iCustomParamIndex As Integer
                            Dim objParameterFileParameter As DataParameter
                            'Ciclo per tutti i parametri letti dal file delle misure
                            'alcuni verranno usati, altri no
                            For iCustomParamIndex = 0 To objParameterDataFile.ParameterCount - 1

                                objParameterFileParameter = objParameterDataFile.Parameter(iCustomParamIndex)

                                'Stampo il confronto tra parametri
                                Debug.Print(param.Name.ToUpper() & " ----> " & objParameterFileParameter.Name.ToUpper())

                                'Se ho trovato il parametro tra quelli da leggere dal file
                                If param.Name.ToUpper() = objParameterFileParameter.Name.ToUpper() Then
                                    'Se il parametro non contiene una formula

                                    If param.Expression = "" Then

                                        ' Same conversions as CreateInPart: degrees to radians,
                                        ' and lengths divided by 1000.
                                        If param.Type = eZParamType.Z_PARAMETER_TYPE_ANGLE Then
                                            param.Value = (objParameterFileParameter.Value * Math.PI / 180) ' Conversione in radianti
                                        ElseIf param.Type = eZParamType.Z_PARAMETER_TYPE_LENGTH Then
                                            param.Value = (objParameterFileParameter.Value / 1000) 'Conversione da millimetri
                                        Else
                                            param.Value = (objParameterFileParameter.Value)
                                        End If

                                        'Esco dal loop dei parametri letti dal file delle misure
                                        Exit For
                                    End If
                                End If
                            Next

                        Next
                    Catch ex As Exception
                    End Try

                    ' The existing model is kept and only its parameters change, so it is not
                    ' re-tagged with SetShapeBehavior.
                    m_objShapePart.page.update(True)

                    'Inserisco informazioni di BOM
                    Return setBOMInformations(m_objShapePart)

                Else
                End If
            End If
        Else
        End If

    End Function

#End Region

#End Region

#Region "Reload ini informations"

    ''' <summary>
    ''' Re-reads the data-file name, norm and norm description from the standard or the custom ini,
    ''' chosen by the sign of the type.
    ''' </summary>
    Public Function ReloadIniInformations() As Boolean
        Dim strCommonPath As String
        Dim strIniFile As String
        Dim strPartialPath As String

        strCommonPath = ""
        strIniFile = ""
        strPartialPath = ""

        If m_iNutType > 0 Then
            'Standard
            strIniFile = GetLibraryINIFile(4)
            strCommonPath = GetLibraryDataFolder(m_iIDNorma)
            ' A trailing backslash is ensured before the ini file name is appended.
            If Not strCommonPath.EndsWith("\") Then
                strCommonPath = strCommonPath & "\"
            End If
        Else
            'Custom
            strIniFile = "_Custom" & GetLibraryINIFile(4)
            strCommonPath = GetLibraryDataFolder(m_iIDNorma)
            If Not strCommonPath.EndsWith("\") Then
                strCommonPath = strCommonPath & "\"
            End If
            ' Custom ini files live in the "Customs" subfolder of the norm's data folder.
            strCommonPath = strCommonPath & "Customs\"
        End If

        ' The ini path is passed together with the data-file, norm and norm-description fields,
        ' which are the values this lookup concerns.
        Return GetNormeInfoFromIni(strCommonPath & strIniFile, m_strDataFile, m_strNorma, m_strNormDescr)
    End Function

#End Region

#Region "Set BOM Informations"

    ''' <summary>
    ''' Writes part number, description, part name, custom properties, material, density and finish
    ''' to the part, then persists the state with SetData. Failures in the property and material
    ''' steps are swallowed, and it returns True once it reaches the end.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim strPath As String
        Dim strCustomPath As String
        Dim strIniFile As String

        strPath = ""
        strCustomPath = ""
        strIniFile = ""

        ' Standard and custom parts read their templates from different ini files and folders,
        ' chosen by the sign of the type.
        If m_iNutType > 0 Then
            'Standard
            strIniFile = GetLibraryINIFile(4)
            strPath = GetLibraryDataFolder(m_iIDNorma)
        Else
            'Custom
            strIniFile = "_Custom" & GetLibraryINIFile(4)
            strPath = GetLibraryDataFolder(m_iIDNorma) & "Customs\"
        End If

        ' The passed shape becomes the current part; m_cIZElement is not reset here and is derived
        ' only when it is Nothing.
        m_objShapePart = objShape

        Dim strPartNumber   As String = ""

        ' Mode 1 skips template reading entirely, so the fields keep whatever the caller or
        ' GetBOMInformation put there.
        If m_iAutoPartNumber <> 1 Then
            Dim strDescr    As String
            Dim strPN       As String
            Dim strPNFormat As String
            strDescr = ""
            strPN = ""

            ' The absolute value lets custom ids reuse the same lookup, e.g. -3 reads entry 3.
            If GetPartNumberAndDescription(strPath, strIniFile, Math.Abs(m_iNutType), strPN, strDescr) Then
                strPN = strPN.Trim().Replace(vbTab, "")

                strCustomPath = ""
                strPNFormat = ""
                Dim bIsCustom   As Boolean
                bIsCustom = False

                ' Se trovo il carattere @ nella stringa letta dal file allora devo costruire il custom path
                If strPN.Contains("@") Then
                    Dim astrPNParts()  As String

                    astrPNParts = strPN.Split({"@"c}, StringSplitOptions.RemoveEmptyEntries)
                    strPN = astrPNParts(0).Trim()
                    bIsCustom = True
                    strPartNumber = astrPNParts(1).Trim()
                    strPartNumber = strPartNumber.Replace("<C>", m_strCodice)
                    strPartNumber = strPartNumber.Replace("<M>", m_strMatCode)
                    strPartNumber = strPartNumber.Replace("<N>", m_strNorma)
                    strPartNumber = strPartNumber.Replace("<ND>", m_strNormDescr)
                    strPartNumber = strPartNumber.Replace("<X>", m_strPNData)
                    ' <Mc> and <Md> are always replaced by an empty string.
                    strPartNumber = strPartNumber.Replace("<Mc>", "")
                    strPartNumber = strPartNumber.Replace("<Md>", "")
                End If

                ' In modes 0 and 2 the BOM part number is built from the template by filling in
                ' code, material, norm, norm description and row data.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                    m_strPartNumber = strPN
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)
                    m_strPartNumber = m_strPartNumber.Replace("<Mc>", "")
                    m_strPartNumber = m_strPartNumber.Replace("<Md>", "")

                    ' Without "@" the part name follows the filled part number, taken before the
                    ' prefix is added.
                    If bIsCustom = False Then
                        strPartNumber = m_strPartNumber
                    End If

                    ' The prefix is added to the BOM part number only: with prefix "X-", "PN-M8"
                    ' becomes "X-PN-M8", while the part name stays "PN-M8".
                    If m_bUsePNPrefix Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If
                End If

                ' In modes 0 and 3 the description comes from its own template, with tabs stripped
                ' and the same placeholders filled.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                    strDescr = strDescr.Trim().Replace(vbTab, "")
                    m_strDescription = strDescr
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                    m_strDescription = m_strDescription.Replace("<X>", m_strPNData)
                    m_strDescription = m_strDescription.Replace("<Mc>", "")
                    m_strDescription = m_strDescription.Replace("<Md>", "")
                End If
            End If
        Else
            ' nessuna modifica al partnumber
        End If

        ' PREMO IL PART NUMBER NEL PARTNAME SE RICHIESTO
        Dim objPart             As IZPart

        ' The element is derived from the shape when it is not already cached.
        If m_cIZElement Is Nothing Then
            m_cIZElement = XformShapeToIZElement(m_objShapePart)
        End If

        objPart = m_cIZElement

        ' Mode 1 uses the description as the part name, overriding any name built from the
        ' template.
        If m_iPartNameMode = 1 Then
            strPartNumber = m_strDescription
        End If

        ' An empty name never renames the part, and mode 2 never renames it whatever name was
        ' built.
        If strPartNumber <> "" Then
            If Not m_iPartNameMode = 2 Then
                SetPartName(m_cIZElement, strPartNumber)
            End If
        End If

        'Valorize the custom properties
        objPart.BOMDescription = m_strDescription
        objPart.BOMPartNumber = m_strPartNumber
        objPart.IncludedInBOM = m_bAddToBOM

        ' When no caller supplied custom data, 51 empty slots are created to receive the base, ini
        ' and row entries.
        If m_tDCustoms Is Nothing Then
            ReDim m_tDCustoms(50)
        End If

        ' Re-reads the "Title=Value" list stored on the shape by SetCustomDataFileData, so the
        ' list matches what the shape carries.
        m_strCustomDataComp = GetCustomDataFileData(m_objShapePart)

        Dim propMgr                     As IZCustomPropMgr
        Dim i                           As Integer

        Try
            propMgr = m_cIZElement.CustomProps(True)

            Try
                'Il file delle misure potrebbe non contenere dei parametri.
                'Memorizzo quindi quali dati devo salvare per averli tutti

                For i = propMgr.Count - 1 To 0 Step -1
                    'Cancella la proprietà personalizzata
                    propMgr.RemoveAt(i)
                Next
            Catch ex As Exception
            End Try

            'Aggiorno per i custom base
            propMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMatCode, True)
            propMgr.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
            propMgr.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)
            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MATERIAL
            m_tDCustoms(0).strValue = m_strMatCode
            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MEASURE
            m_tDCustoms(1).strValue = m_strCodice
            m_tDCustoms(2).strTitle = My.Resources.CUSTOM_NORME
            m_tDCustoms(2).strValue = m_strNorma

            'Set defaults (data from ini)
            Dim iCustomIndex            As Integer
            ' Ini-defined properties start at slot 3, after the three base slots.
            iCustomIndex = 3
            Dim iCustomDataIndex        As Integer

            ' After the ini defaults are read, each non-empty value from slot 3 on has its
            ' placeholders filled. iCustomIndex counts those slots so the row entries are appended
            ' after them.
            If GetCustomDefined(strPath, strIniFile, m_iNutType, m_tDCustoms, iCustomIndex) Then
                For iCustomDataIndex = 3 To m_tDCustoms.Length - 1
                    If m_tDCustoms(iCustomDataIndex).strValue <> "" Then
                        m_tDCustoms(iCustomDataIndex).strValue = m_tDCustoms(iCustomDataIndex).strValue.Replace("<C>", m_strCodice)
                        m_tDCustoms(iCustomDataIndex).strValue = m_tDCustoms(iCustomDataIndex).strValue.Replace("<M>", m_strMatCode)
                        m_tDCustoms(iCustomDataIndex).strValue = m_tDCustoms(iCustomDataIndex).strValue.Replace("<N>", m_strNorma)
                        m_tDCustoms(iCustomDataIndex).strValue = m_tDCustoms(iCustomDataIndex).strValue.Replace("<ND>", m_strNormDescr)
                        m_tDCustoms(iCustomDataIndex).strValue = m_tDCustoms(iCustomDataIndex).strValue.Replace("<X>", m_strPNData)
                        m_tDCustoms(iCustomDataIndex).strValue = m_tDCustoms(iCustomDataIndex).strValue.Replace("<Mc>", "")
                        m_tDCustoms(iCustomDataIndex).strValue = m_tDCustoms(iCustomDataIndex).strValue.Replace("<Md>", "")

                        iCustomIndex += 1
                    End If
                Next
            End If

            'Aggiorno parte con dati da runtime
            If Not m_tDCustoms Is Nothing Then
                If m_tDCustoms.Length > 0 Then
                    For iCustomDataIndex = 0 To m_tDCustoms.Length - 1
                        ' Base titles and the length title are skipped here because the base ones
                        ' were already added above.
                        If m_tDCustoms(iCustomDataIndex).strTitle <> My.Resources.CUSTOM_MATERIAL And
                            m_tDCustoms(iCustomDataIndex).strTitle <> My.Resources.CUSTOM_MEASURE And
                            m_tDCustoms(iCustomDataIndex).strTitle <> My.Resources.CUSTOM_NORME And
                            m_tDCustoms(iCustomDataIndex).strTitle <> My.Resources.CUSTOM_LENGTH Then

                            ' Only entries with both a title and a value become properties. Each
                            ' add has its own Try, so one rejected property does not stop the
                            ' rest.
                            If m_tDCustoms(iCustomDataIndex).strTitle <> "" And m_tDCustoms(iCustomDataIndex).strValue <> "" Then
                                Try
                                    propMgr.AddCustomProp(m_tDCustoms(iCustomDataIndex).strTitle, m_tDCustoms(iCustomDataIndex).strValue, True)
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Next

                    'Write on scene from runtime data file
                    If Not m_strCustomDataComp Is Nothing Then
                        If m_strCustomDataComp.Length > 0 Then
                            For iCustomDataIndex = 0 To m_strCustomDataComp.Length - 1
                                If m_strCustomDataComp(iCustomDataIndex) <> "" Then
                                    Dim astrCDataList() As String
                                    ' Splits on "=": "Finish=Zinc" gives title "Finish" and value
                                    ' "Zinc". An entry without "=" is skipped, and in "A=B=C" only
                                    ' "A" and "B" are used.
                                    astrCDataList = m_strCustomDataComp(iCustomDataIndex).Split("=")
                                    If astrCDataList.Length > 1 Then
                                        If astrCDataList(0) <> "" And astrCDataList(1) <> "" Then
                                            m_tDCustoms(iCustomIndex).strTitle = astrCDataList(0).Trim()
                                            m_tDCustoms(iCustomIndex).strValue = astrCDataList(1).Trim()
                                            propMgr.AddCustomProp(astrCDataList(0).Trim(), astrCDataList(1).Trim(), True)
                                            iCustomIndex += 1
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

        'Serve per ingabbiare nello shape le propietà custom 
        SetData(m_objShapePart)

        'Property interface.  Used to change material and density
        Dim propPart        As IZPartProperty
        Try
            propPart = m_cIZElement

            'Caratteristiche materiale
            Dim dblCurrentDensity           As Double
            ' The current density is saved first so it can be written back when no density is
            ' known.
            dblCurrentDensity = propPart.MassDensity
            'Nome materiale
            Try
                ' The material name is set only when Val of ApiVersion is 10 or more, e.g. "9.0"
                ' skips it.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                    propPart.SetMaterialName(m_strMatCode, False)
                End If
            Catch ex As Exception
            End Try
            ' A positive density is scaled by 1000, e.g. 7.85 becomes 7850; otherwise the saved
            ' current value is written back unchanged.
            If m_dblDensity > 0 Then
                propPart.MassDensity = m_dblDensity * 1000
            Else
                'Valore Default
                propPart.MassDensity = dblCurrentDensity
            End If
        Catch ex As Exception
        End Try

        'Texture
        Try
            ' A non-empty texture name is applied as the surface finish; an empty one removes the
            ' existing finish.
            If m_strTexture <> "" Then
                SetSurfaceFinish(objPart, m_strTexture)
            Else
                RemoveSurfaceFinish(objPart)
            End If
        Catch ex As Exception
        End Try

        Return True
    End Function

#End Region

#Region "Create component"

    ''' <summary>
    ''' Reads dimensions from the data row at columns specific to each type, converts each to scene
    ''' units and stores them in the fields. When bUpdateGeometry is True it also builds the
    ''' features. Types not listed here, including every negative custom id, leave the fields
    ''' untouched.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)

        Select Case m_iNutType

            ' Hex nut: column 1 is the diameter, 5 the outer size, 4 the thickness and 6 the
            ' pitch.
            Case NutTypes.DADO_ESAGONALE

                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)

                ' For metric data, column 6 is a length in millimetres. Otherwise it is a count,
                ' and the pitch is one inch in page units divided by it: with 25.4 page units per
                ' inch, 20 gives 1.27.
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    CreaDadoEsagonale(m_objShapePart, m_dblDExt, m_dblD, m_dblSpess, m_dblPasso, True)
                End If

            ' Slotted hex nut: column 7 is the hex body height, 8 and 9 are slot dimensions, and
            ' 10 is the slot count.
            Case NutTypes.DADO_ESAGONALE_INTAGLI 'Dado esagonale con intagli ANSI

                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblLC = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblScan = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dblScan1 = m_dblSpess - m_dblLC
                m_dblDC = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_intCave = Val(strValues(10))
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    ' When column 9 is above 0, the hex body is built only to m_dblLC high and the
                    ' slots are cut over that height; otherwise both the body and the slots use
                    ' the full thickness.
                    If m_dblDC > 0 Then
                        CreaDadoEsagonale(m_objShapePart, m_dblDExt, m_dblD, m_dblLC, m_dblPasso, True)
                        creaIntagli(m_objShapePart, m_dblDExt, m_dblD, m_dblDC, m_dblLC, m_dblScan, m_dblScan1, m_intCave)
                    Else
                        CreaDadoEsagonale(m_objShapePart, m_dblDExt, m_dblD, m_dblSpess, m_dblPasso, True)
                        creaIntagli(m_objShapePart, m_dblDExt, m_dblD, m_dblDC, m_dblSpess, m_dblScan, m_dblScan1, m_intCave)
                    End If
                End If

            ' Self-locking nut: column 5 supplies both the hex outer size and the top diameter,
            ' column 9 is a flag for the ring, and column 8 a height for the top part.
            Case NutTypes.DADO_ESAGONALE_AUTOFRENANTE    'Dado esagonale autofrenante
                'Spessore testata = SD
                'Spessore totale = H 
                'Diametro esterno della testata = DC  (dati di input)
                'Profondita' = S
                'Altezza = SE (dati dalla vite che è montata sul dado, quindi non calcolo nemmeno il diametro!)

                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblDC = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                'Profondita' sede rondella elastica
                m_dblLC = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit) - ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                Dim dblSE As Double
                dblSE = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Dim blnConBordo As Boolean
                blnConBordo = (Val(strValues(9)) <> 0)

                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    If blnConBordo Then
                        ' With DC 13, thickness 8 and LC 3, the ring has outer size 10.4, height 9
                        ' and last argument 1. The top part's inner size is 1.2 times the diameter
                        ' here and 0.9 times it without the ring.
                        creaAnello(m_objShapePart, m_dblDC * 0.8, m_dblD, m_dblSpess + (m_dblLC / 3), m_dblLC / 3) ' anello all'inizio
                        CreaDadoEsagonale(m_objShapePart, m_dblDExt, m_dblD, m_dblSpess, m_dblPasso, True)    'Esagono standard
                        creaTopNut(m_objShapePart, m_dblDC, m_dblD * 1.2, m_dblSpess, m_dblLC, dblSE)    'Adattatore per configurazioni standard (Dado autofrenante)
                    Else
                        CreaDadoEsagonale(m_objShapePart, m_dblDExt, m_dblD, m_dblSpess, m_dblPasso, True)    'Esagono standard
                        creaTopNut(m_objShapePart, m_dblDC, m_dblD * 0.9, m_dblSpess, m_dblLC, dblSE)    'Adattatore per configurazioni standard (Dado autofrenante)
                    End If
                End If

            ' Thin square nut: column 5 is the side and column 6 the pitch.
            Case NutTypes.DADO_QUADRO_SOTTILE    'Dado quadro sottile
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblBase = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    CreaDadoQuadroSottile(m_objShapePart, m_dblBase, m_dblD, m_dblSpess, m_dblPasso)
                End If

            ' Normal square nut: column 3 is the side, column 5 the inner diameter and column 6
            ' the pitch.
            Case NutTypes.DADO_QUADRO_NORMALE    'Dado quadro normale
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblBase = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDInt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    CreaDadoQuadro(m_objShapePart, m_dblBase, m_dblDInt, m_dblD, m_dblSpess, m_dblPasso)
                End If

            ' Flat-cap nut: columns 8 to 13 describe the cap, and the pitch moves to column 14.
            Case NutTypes.DADO_CIECO_CAL_PIATTA 'Dado cieco calotta piatta

                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dIntCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                ' Cap height is measured above the hex body: column 10 of 12 with thickness 8
                ' gives 4.
                m_hCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit) - ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_hCalInt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_rCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_r1Cal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(13)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(14)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(14))
                End If

                If bUpdateGeometry Then
                    CreaDadoEsagonale(m_objShapePart, m_dblDExt, m_dblD, m_dblSpess, m_dblPasso, True)
                    creaCalottaPiana(m_objShapePart, m_dblDExt, m_dblSpess, m_dCal, m_dIntCal, m_hCal, m_hCalInt, m_rCal, m_r1Cal)
                End If

            ' Spherical-cap nut: the pitch is in column 11, and several cap sizes are derived by
            ' subtracting the thickness (column 4) from larger columns.
            Case NutTypes.DADO_CIECO_CAL_SFERICA     'Dado cieco calotta sferica

                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dIntCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit) - ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_hCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit) - ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_hCalInt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_rCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                ' Column 9 minus thickness minus column 7: with 14, 8 and 3 the second radius is
                ' 3.
                m_r1Cal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit) - ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit) - ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(11))
                End If

                If bUpdateGeometry Then
                    CreaDadoEsagonale(m_objShapePart, m_dblDExt, m_dblD, m_dblSpess, m_dblPasso, True)
                    creaCalottaSferica(m_objShapePart, m_dblDExt, m_dblD, m_dblSpess, m_dCal, m_hCal, m_hCalInt, m_rCal, m_r1Cal)
                End If


            ' Riportata cap nut: column 11 splits the total height of column 10, giving the outer
            ' cap part (10 minus 11) and the inner part (11 minus 4). The pitch is in column 14.
            Case NutTypes.DADO_CIECO_CAL_RIPORTATA   ' Cieco calotta riportata

                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_hCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit) - ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                m_hCalInt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit) - ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_rCal = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(13)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(14)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(14))
                End If

                If bUpdateGeometry Then
                    CreaDadoEsagonale(m_objShapePart, m_dblDExt, m_dblD, m_dblSpess, m_dblPasso, True)
                    creaCalottaRiportata(m_objShapePart, m_dblDExt, m_dblSpess, m_dCal, m_hCal, m_hCalInt, m_rCal)
                End If

            ' Ring nut: column 3 is the outer diameter, 5 the inner diameter, 6 and 7 the slot
            ' sizes, 8 the pitch, 10 the count and 11 the hole diameter.
            Case NutTypes.GHIERE 'Ghiera

                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDInt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblScan = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblScan1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_intCave = Val(strValues(10))
                Dim dblHole As Double   'Diametro dei fori
                dblHole = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                If bUpdateGeometry Then
                    creaGhiera(m_objShapePart, m_dblDExt, m_dblDInt, m_dblD, m_dblSpess, m_dblScan, m_dblScan1, m_dblPasso, m_intCave, dblHole)
                End If


            ' Flanged nut: column 7 is the flange diameter and 8 its height. Here the hex body is
            ' built with False as its last argument, unlike the other cases, and the flange is
            ' added separately.
            Case NutTypes.DADO_CON_FLANGIA 'Dado con flangia

                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblSpess = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                Dim DiamFlangia As Double
                Dim HFlangia As Double
                DiamFlangia = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                HFlangia = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblPasso = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                Else
                    'Elimino 25.4 dividendo val 1 per il passo
                    m_dblPasso = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                If bUpdateGeometry Then
                    CreaDadoEsagonale(m_objShapePart, m_dblDExt, m_dblD, m_dblSpess, m_dblPasso, False)
                    creaFlangiaDado(m_objShapePart, m_dblD, DiamFlangia, HFlangia)
                End If

        End Select

    End Sub

#End Region

#Region "Load data"
    ''' <summary>
    ''' Reads the data line for the current code to set density, texture, PN data and custom data,
    ''' and recomputes dimensions without rebuilding geometry. Density is only replaced when the
    ''' material file gives a value above 0. It returns True once the data line is found.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim strPath As String
        Dim strIniFile As String
        Dim strValues() As String

        ' Uses the same folder and data-file path as the standard branch of CreateInPart, whatever
        ' the type's sign.
        strPath = GetLibraryDataFolder(m_iIDNorma)
        strIniFile = GetLibraryCompFolder(4)

        If GetComponentData(strPath & strIniFile & m_strDataFile, m_strCodice, 0, m_iUnit, strValues) Then

            'Caratteristiche materiale
            Dim strTexturePath      As String
            strTexturePath = GetMaterialFolder()
            ' A trailing backslash is ensured before the material file name is appended.
            If Not strTexturePath.EndsWith("\") Then
                strTexturePath = strTexturePath & "\"
            End If

            Dim dblDensity          As Double
            dblDensity = GetMaterialDensity(strTexturePath & m_strFileMaterial, m_strMatCode, m_strTexture)
            If dblDensity > 0 Then
                m_dblDensity = dblDensity
            End If

            m_strPNData = strValues(strValues.Length - 1).Trim()
            'Inizializzo custom data
            Dim iCustomData     As Integer
            ' Starting from an empty array means a row without "#" entries stores an empty list on
            ' the shape.
            ReDim m_strCustomDataComp(-1)
            iCustomData = 0
            'Riempio array di custom data prelevato da data
            Dim iIntLoop        As Integer
            For iIntLoop = 0 To strValues.Length - 1
                'Non carico le descrizioni
                If strValues(iIntLoop).Trim().StartsWith("#") Then
                    ReDim Preserve m_strCustomDataComp(iCustomData)
                    m_strCustomDataComp(iCustomData) = strValues(iIntLoop).Trim.Replace("#", "")
                    iCustomData += 1
                End If
            Next
            'Inizializzo custom data con array di custom data da file
            Call SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)

            CreateComponent(strValues, False)
            Return True
        End If
    End Function

#End Region

#Region "Get Data"

    ''' <summary>
    ''' Copies BOM fields and all custom properties from the element into the class fields, so the
    ''' editor shows what the part currently holds.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean

        Try
            ' The element is derived from the shape when none is cached.
            If m_cIZElement Is Nothing Then
                m_cIZElement = XformShapeToIZElement(m_objShapePart)
            End If

            Dim objPart     As IZPart
            objPart = m_cIZElement

            m_strDescription = objPart.BOMDescription
            m_strPartNumber = objPart.BOMPartNumber
            m_bAddToBOM = objPart.IncludedInBOM

            Dim propMgr As IZCustomPropMgr
            Dim i   As Integer
            Dim strName As String
            Dim varValue As Object

            Try
                propMgr = m_cIZElement.CustomProps(True)
                ' set it to an large number
                ReDim m_tDCustoms(25)
                ' 26 slots are allocated first. With more than 25 properties, e.g. 30, the array
                ' is resized to 36 slots.
                If propMgr.Count > 25 Then
                    ReDim m_tDCustoms(propMgr.Count + 5)
                End If

                For i = 0 To propMgr.Count - 1
                    strName = ""
                    varValue = Nothing
                    propMgr.GetAt(i, strName, varValue)
                    m_tDCustoms(i).strTitle = strName
                    ' A property whose value is Nothing is kept with an empty value.
                    m_tDCustoms(i).strValue = If(varValue Is Nothing, "", varValue.ToString)
                Next

            Catch ex As Exception
            End Try

            ' Returns True even when reading the custom properties failed. Only a failure in the
            ' BOM part leaves the result False.
            Return True
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the type id stored in number slot 1 of the first variable component. It returns 0
    ''' when the shape is Nothing or has no variable component.
    ''' </summary>
    Private Function GetComponentTypeID(ByVal objShape As Object) As Integer

        If objShape Is Nothing Then


        ElseIf objShape.Components(triVariable).Count > 0 Then

            'Prendo codice tipo componente
            Dim objVarComponent As Object
            objVarComponent = objShape.Components(triVariable).Item(1)
            Return objVarComponent.Variable(triNumber, 1).Value
        End If

    End Function

    ''' <summary>
    ''' Writes the persisted layout: name slots 0 to 2 and 13 to 18 and 47, and number slots 0 to 2,
    ''' 4, 5, 10, 47, 48 and 50. GetData reads the same indices, so a slot moved in one must move in
    ''' the other.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim objVariableComponent As Object

        If objShape.Components(triVariable).Count = 0 Then
            'Aggiungo variabili funzionali
            objVariableComponent = objShape.Components(triVariable).Add
        Else
            objVariableComponent = objShape.Components(triVariable).Item(1)
        End If

        ' Name slot 1 holding "Nut" and number slot 0 holding 4 are the markers GetData checks
        ' before it trusts a shape.
        objVariableComponent.Variable(triName, 0).Value = "IronPRO"
        objVariableComponent.Variable(triName, 1).Value = "Nut"
        objVariableComponent.Variable(triName, 2).Value = m_strDesCode

        objVariableComponent.Variable(triNumber, 0).Value = 4
        objVariableComponent.Variable(triNumber, 1).Value = m_iNutType
        ' The id is stored as a Double in a number slot and read back into a Long by GetData.
        objVariableComponent.Variable(triNumber, 2).Value = CDbl(m_lngCompID)

        'Variabili invariabili
        objVariableComponent.Variable(triNumber, 4).Value = m_iAutoPartNumber
        objVariableComponent.Variable(triNumber, 5).Value = m_iIDNorma
        'Variabili variabili
        objVariableComponent.Variable(triNumber, 10).Value = m_dblD

        objVariableComponent.Variable(triName, 13).Value = m_strNorma
        objVariableComponent.Variable(triName, 14).Value = m_strCodice
        objVariableComponent.Variable(triName, 15).Value = m_strDataFile
        objVariableComponent.Variable(triName, 16).Value = m_strMatCode
        objVariableComponent.Variable(triName, 17).Value = m_strFileMaterial
        objVariableComponent.Variable(triName, 18).Value = m_strNormDescr
        'BOM
        objVariableComponent.Variable(triNumber, 47).Value = CInt(m_bUsePNPrefix)
        objVariableComponent.Variable(triName, 47).Value = m_strPNPrefix
        objVariableComponent.Variable(triNumber, 48).Value = m_iPartNameMode
        ' Storing the unit lets later edits convert rows the same way the first build did.
        objVariableComponent.Variable(triNumber, 50).Value = m_iUnit

    End Sub
#End Region

    ''' <summary>
    ''' Loads the persisted state from the first variable component when it carries the markers.
    ''' When the shape has no variable component or the markers differ, it returns False and leaves
    ''' every field unchanged.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        Dim objVariableComponent As Object

        If objShape.Components(triVariable).Count > 0 Then
            'Carica codice tipo componente
            objVariableComponent = objShape.Components(triVariable).Item(1)

            ' Both markers must match, so a shape tagged by another fastener class with a
            ' different name or number is rejected.
            If objVariableComponent.Variable(triName, 1).Value = "Nut" And objVariableComponent.Variable(triNumber, 0).Value = 4 Then

                m_strDesCode = objVariableComponent.Variable(triName, 2).Value
                ' The stored type is loaded here, so a later CreateInPart compares the requested
                ' type with itself unless the caller changes it in between.
                m_iNutType = objVariableComponent.Variable(triNumber, 1).Value
                m_lngCompID = objVariableComponent.Variable(triNumber, 2).Value

                m_iIDNorma = objVariableComponent.Variable(triNumber, 5).Value
                'Carico parametri funzionali statici
                m_iAutoPartNumber = objVariableComponent.Variable(triNumber, 4).Value
                'Carico parametri funzionali variabili
                m_dblD = objVariableComponent.Variable(triNumber, 10).Value

                m_strNorma = objVariableComponent.Variable(triName, 13).Value
                m_strCodice = objVariableComponent.Variable(triName, 14).Value
                m_strDataFile = objVariableComponent.Variable(triName, 15).Value
                m_strMatCode = objVariableComponent.Variable(triName, 16).Value
                m_strFileMaterial = objVariableComponent.Variable(triName, 17).Value
                m_strNormDescr = objVariableComponent.Variable(triName, 18).Value  'Record
                'BOM 
                m_bUsePNPrefix = objVariableComponent.Variable(triNumber, 47).Value
                m_strPNPrefix = objVariableComponent.Variable(triName, 47).Value
                m_iPartNameMode = objVariableComponent.Variable(triNumber, 48).Value
                'Unità
                m_iUnit = objVariableComponent.Variable(triNumber, 50).Value
                ' A shape saved without a unit is treated as millimetres (as ScrewNoHead does).
                If m_iUnit = ICUnit.IC_NONE Then m_iUnit = ICUnit.icUnitMetric

                Return True
            End If
        End If
    End Function

#Region "Get CustomData"

    ''' <summary>
    ''' Copies the element's custom properties into m_tDCustoms, sized Count plus 1. It uses indices
    ''' 1 to Count for both GetAt and the array, so slot 0 stays empty.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As IZElement) As Boolean
        Dim propMgr     As IZCustomPropMgr
        Dim i           As Integer
        Dim strName     As String
        Dim varValue    As String

        propMgr = cIZElem.CustomProps(True)
        ReDim m_tDCustoms(propMgr.Count)

        For i = 1 To propMgr.Count
            strName = ""
            varValue = ""
            propMgr.GetAt(i, strName, varValue)
            m_tDCustoms(i).strTitle = strName
            m_tDCustoms(i).strValue = varValue
        Next
    End Function

#End Region

#Region "Enumerati"

    ''' <summary>
    ''' Standard types: their positive values select the CreateComponent cases and are stored in
    ''' number slot 1. Custom parts use negative ids outside this list.
    ''' </summary>
    Private Enum NutTypes
        DADO_ESAGONALE = 1
        DADO_ESAGONALE_INTAGLI = 2
        DADO_ESAGONALE_AUTOFRENANTE = 3
        DADO_QUADRO_SOTTILE = 4
        DADO_QUADRO_NORMALE = 5
        DADO_CIECO_CAL_PIATTA = 6
        DADO_CIECO_CAL_SFERICA = 7
        DADO_CIECO_CAL_RIPORTATA = 8
        GHIERE = 9
        DADO_CON_FLANGIA = 10
    End Enum
#End Region

End Class
