' Builds and maintains washers and plates as compound shapes in an IronCAD scene. Each part keeps
' its settings in the shape's first variable component, written by SetData and read back by
' GetData, while its dimensions come from one row of a library data file picked by the measure
' code. CreateInPart and ChangeMeasure look up that row, empty the shape's history and rebuild the
' geometry through CreateComponent, then setBOMInformations writes BOM data, custom properties,
' variables, material and texture. Parts already in the scene go through GetData first, then
' LoadData and GetBOMInformation, because both read fields that GetData restores. Option Strict
' Off lets the shape objects held as Object be called late-bound.
Option Strict Off
Option Explicit On
Imports interop.ICApiIronCAD
Imports IronCADCOMInterop

''' <summary>
''' COM-visible class with no generated class interface. CLASS_ID below repeats this Guid in braces
''' for Utils.SetShapeBehavior.
''' </summary>
<System.Runtime.InteropServices.ProgId("Fasteners.Washer"), System.Runtime.InteropServices.Guid("32DEF6E2-00BA-11D5-85CD-00E08110F9CF"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> Public Class Washer
    ''' <summary>
    ''' Washer kinds. The value is stored in number slot 1 of the shape's variables and chooses both
    ''' the columns CreateComponent reads and the geometry it builds. setBOMInformations also passes
    ''' it to the ini lookups.
    ''' </summary>
    Private Enum WasherTypes
        ROSETTA_NORMALE = 1
        ROSETTA_ELASTICA = 2
        ROSETTA_BISELLATA = 3
        ROSETTA_FOROQUADRO = 4 'Quadra se cubica
        PIASTRINA = 5
        PIASTRINA_IPN = 6
        PIASTRINA_UPN = 7
        ROSETTA_CARPENTERIA = 8
    End Enum

    'Dimensioni.
    Private m_iWasherType As WasherTypes
    ''' <summary>
    ''' Kept only as a stored value: SetData writes it to number slot 10 and GetData reads it back
    ''' from there.
    ''' </summary>
    Private m_dblD As Double
    ''' <summary>
    ''' Outer diameter in scene units. For ROSETTA_CARPENTERIA it holds column 4 of the row instead.
    ''' </summary>
    Private m_dblDExt As Double
    ''' <summary>
    ''' Inner diameter in scene units. For both plate kinds and for ROSETTA_CARPENTERIA it holds
    ''' column 1 of the row instead.
    ''' </summary>
    Private m_dblDInt As Double
    ''' <summary>
    ''' Thickness in scene units, also exposed through Thickness. CreateComponent overwrites it on
    ''' every lookup for every known kind.
    ''' </summary>
    Private m_dblSpess As Double
    Private m_dblSpess1 As Double
    ''' <summary>
    ''' Side length for ROSETTA_FOROQUADRO, PIASTRINA and both plate kinds.
    ''' </summary>
    Private m_dblLato As Double
    ''' <summary>
    ''' Used only by the two plate kinds.
    ''' </summary>
    Private m_dblLato1 As Double
    ''' <summary>
    ''' Second thickness for ROSETTA_BISELLATA and the plate kinds.
    ''' </summary>
    Private m_dblSp1 As Double
    Private m_dblSp2 As Double
    ''' <summary>
    ''' Used only by the two plate kinds, where it is read from column 9.
    ''' </summary>
    Private m_dblScan As Double

    'Informazioni per il BOM.
    Private m_lngCompID As Long 'DB Code
    ''' <summary>
    ''' Selects the library data folder through Utils.GetLibraryDataFolder and is stored in number
    ''' slot 5.
    ''' </summary>
    Private m_iIDNorma As Integer
    Private m_strNorma As String
    Private m_strNormDescr As String
    ''' <summary>
    ''' Measure code. It is the key of the data row and the &lt;C&gt; placeholder. CreateInPart
    ''' turns a leading dot into "0.", and ChangeMeasure drops a leading "M" before storing it.
    ''' </summary>
    Private m_strCodice As String
    ''' <summary>
    ''' Material code. It is the key for the density lookup, the &lt;M&gt; placeholder, a fixed
    ''' custom property and the element's material name.
    ''' </summary>
    Private m_strMatCode As String
    ''' <summary>
    ''' File name appended to the data folder and the component folder to form the path of the data
    ''' table.
    ''' </summary>
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    ''' <summary>
    ''' Not used for any lookup here; it is only carried through name slot 2 by GetData and SetData.
    ''' </summary>
    Private m_strDesCode As String
    ''' <summary>
    ''' Last value of the current data row, trimmed. It replaces the &lt;X&gt; placeholder in part
    ''' numbers, descriptions and custom values.
    ''' </summary>
    Private m_strPNData As String

    ''' <summary>
    ''' BOM part number pushed to the element. setBOMInformations rebuilds it from a template only
    ''' in auto modes 0 and 2.
    ''' </summary>
    Private m_strPartNumber As String
    ''' <summary>
    ''' BOM description. setBOMInformations rebuilds it from a template only in auto modes 0 and 3.
    ''' </summary>
    Private m_strDescription As String

    Private m_bAddToBOM As Boolean
    ''' <summary>
    ''' When set, m_strPNPrefix is prepended to the part number only. This happens after the part
    ''' name has been taken, so the name never carries the prefix.
    ''' </summary>
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String

    ''' <summary>
    ''' Template mode for setBOMInformations: 1 keeps the current part number and description, 0
    ''' rebuilds both, 2 only the part number, 3 only the description. Any other value rebuilds
    ''' neither.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    ''' <summary>
    ''' 1 names the part after the description, 2 never renames it, and any other value uses the
    ''' name template or the part number.
    ''' </summary>
    Private m_iPartNameMode As Integer

    ''' <summary>
    ''' Custom property table. setBOMInformations fills slots 0 to 2 with material, measure and
    ''' norm, then the ini-defined entries, then the data-row entries. GetBOMInformation refills it
    ''' from the element.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' "name=value" texts taken from the "#" entries of the data row. They are stored on the shape
    ''' by SetCustomDataFileData and read back in setBOMInformations.
    ''' </summary>
    Private m_strCustomDataComp() As String

    ''' <summary>
    ''' Density from the material file. setBOMInformations multiplies it by 1000 before writing
    ''' MassDensity.
    ''' </summary>
    Private m_dblDensity As Double

    ''' <summary>
    ''' A non-empty value is applied as surface finish; an empty one removes the finish.
    ''' </summary>
    Private m_strTexture As String
    ''' <summary>
    ''' Persisted as a marker text in name slot 10.
    ''' </summary>
    Private m_bIsUnderHeadWasher As Boolean

    ''' <summary>
    ''' Late-bound shape that is built, read and written by every method here.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Element form of the shape, derived lazily from m_objShapePart whenever it is Nothing.
    ''' </summary>
    Private m_cIZElement As IZElement
    ''' <summary>
    ''' Unit of the values in the data table, passed to lookups and conversions. GetData turns a
    ''' stored 0 into millimetres.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit
    ''' <summary>
    ''' Matches the Guid attribute and marks the shape's behaviour once CreateInPart has rebuilt it.
    ''' </summary>
    Private Const CLASS_ID As String = "{32DEF6E2-00BA-11D5-85CD-00E08110F9CF}"

    ''' <summary>
    ''' Used for COM creation. Type, norm, code, data file, unit and BOM settings must be set
    ''' through the properties before Create, because CreateInPart reads them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' GetData must run before LoadData, because LoadData's lookup uses the norm, data file and
    ''' code that GetData restores. Passing the element here spares GetBOMInformation the
    ''' conversion. LoadData and GetBOMInformation run even when GetData finds no washer variables.
    ''' </summary>
    Public Sub New(ByVal cIZElement As IZElement, ByVal objShapePart As Object)
        MyBase.New()
        m_objShapePart = objShapePart
        m_cIZElement = cIZElement
        GetData(m_objShapePart)
        LoadData()

        GetBOMInformation()
    End Sub
    ''' <summary>
    ''' Restores the stored fields and BOM data but not the dimensions or density, since LoadData is
    ''' not called. Any exception is swallowed, leaving a partly filled instance.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        MyBase.New()
        Try
            If Not objShapePart Is Nothing Then
                m_objShapePart = objShapePart
                If GetData(m_objShapePart) Then GetBOMInformation()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            UnitOfMeasure = m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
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
    ''' <summary>
    ''' Zero or negative values are ignored, so the previous density stays.
    ''' </summary>
    Public Property Density() As Double
        Get
            Density = m_dblDensity
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then m_dblDensity = Value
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
    ''' <summary>
    ''' Clearing the element makes the next BOM step derive it again from the new shape instead of
    ''' writing to the old one.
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
    ''' The Object value is assigned to an IZElement field, so with Option Strict Off a value of
    ''' another type fails at run time when set.
    ''' </summary>
    Public Property IZElementPart() As Object
        Get
            IZElementPart = m_cIZElement
        End Get
        Set(ByVal Value As Object)
            m_cIZElement = Value
        End Set
    End Property
    Public Property CompUniqueID() As Long
        Get
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property
    ''' <summary>
    ''' The integer goes into the enum unchecked. A value outside 1 to 8 makes CreateComponent
    ''' change nothing and build no geometry.
    ''' </summary>
    Public Property IDTypeComponent() As Integer
        Get
            IDTypeComponent = m_iWasherType
        End Get
        Set(ByVal Value As Integer)
            m_iWasherType = Value
        End Set
    End Property
    Public Property IDNormativa() As Integer
        Get
            IDNormativa = m_iIDNorma
        End Get
        Set(ByVal Value As Integer)
            m_iIDNorma = Value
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
    Public Property AddToBOM() As Boolean
        Get
            AddToBOM = m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property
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
    Public Property CustomData() As tCustomData()
        Get
            CustomData = m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property
    Public Property IsUnderHeadWasher() As Boolean
        Get
            IsUnderHeadWasher = m_bIsUnderHeadWasher
        End Get
        Set(ByVal Value As Boolean)
            m_bIsUnderHeadWasher = Value
        End Set
    End Property
    ''' <summary>
    ''' Value is in scene units once a lookup has run.
    ''' </summary>
    Public Property Thickness() As Double
        Get
            Thickness = m_dblSpess
        End Get
        Set(ByVal Value As Double)
            m_dblSpess = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the washer when the shape's IPROCode parameter names a measure different from
    ''' m_strCodice. Only the first parameter component is scanned, and if several parameters carry
    ''' that name the last one wins. A missing or zero code leaves the shape unchanged.
    ''' </summary>
    Public Sub PreUpdate(ByVal objShape As Object)
        Dim i, t, j As Integer
        Dim lngVariable As Long
        Dim objValue, objTemp As Object
        Dim strNewMeasure As String
        Dim lngCodeMeasure As Double

        m_objShapePart = objShape
        ' A shape with no parameter component or no parameters is left alone.
        If m_objShapePart.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
            objTemp = m_objShapePart.Components(EyeShapeComponentTypes.triParameters).Item(1)
            If objTemp.NumberOfParameters > 0 Then
                strNewMeasure = ""

                lngCodeMeasure = 0

                t = objTemp.NumberOfParameters

                For i = 1 To t
                    lngVariable = objTemp.GetParameterAt(i)

                    objValue = objTemp.ParameterName(lngVariable)
                    ' Object compared with a string, resolved late-bound as a text comparison.
                    If objValue = "IPROCode" Then
                        objValue = objTemp.ParameterValue(lngVariable)
                        lngCodeMeasure = objValue
                        ' The parameter value is kept as a Double, so a fractional code such as
                        ' 10.6 stays 10.6. The resulting text is compared against the code
                        ' this instance last held, not against the shape's stored code.
                        strNewMeasure = lngCodeMeasure.ToString.Replace(",", ".")
                    End If
                Next i
                ' ToString follows the current culture, so on a comma-decimal system 10.5 would
                ' give "10,5"; the Replace turns it into "10.5". Example: m_strCodice "8" and
                ' parameter 10 give "10", which differs, so the part is rebuilt.
                If lngCodeMeasure > 0 Then
                    If strNewMeasure <> m_strCodice Then
                        'Verifico che la nuova misura sia contenuta nei dati
                        If GetData(objShape) Then
                            m_objShapePart = objShape
                            If GetBOMInformation() Then
                                LoadData()
                                m_strCodice = strNewMeasure
                                CreateInPart(m_objShapePart)
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Takes the clicked part, finds the host application, declines while any of its dialogs are
    ''' open, decides whether the licence is valid and hands over to OpenEditor.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim objCurrentApp As IZBaseApp
        Dim objTempRefNew As IZPart
        Dim lngProcessID As Integer
        Dim lngDateOdierna As Long
        Dim lngDataLicenza As Long
        Dim lic As IPROMain.IPROLic
        Dim AllDialog As IPROGetICOpenDialogs.GetICOpenWindows
        Dim bIsValidLicense As Boolean
        bIsValidLicense = False
        lic = New IPROMain.IPROLic
        lngDateOdierna = 0
        lngDataLicenza = 0


        Dim application As Object
        application = objPart.application
        objCurrentApp = Nothing
        ' Tries the IronCAD application object first and the other one only if that gave nothing.
        ' Both failures are swallowed, and if both fail GetProcessID is called on Nothing and
        ' throws.
        Try
            objCurrentApp = application.ZIronCADApp
        Catch Exp As Exception

        End Try
        Try
            If (objCurrentApp Is Nothing) Then
                objCurrentApp = application.ZInovateApp
            End If
        Catch Exp As Exception

        End Try
        lngProcessID = objCurrentApp.GetProcessID

        'in full mode verifico l'apertura delle Dialog.
        AllDialog = New IPROGetICOpenDialogs.GetICOpenWindows()
        ' Any open dialog of the host process makes the double-click do nothing.
        If Not AllDialog.AreAllDialogsClosed(lngProcessID) Then
            Exit Sub
        End If

        ' In the add-in build only the two trial results listed count as valid, and any other
        ' result leaves the flag False. SilentMode is off here, unlike the file check below.
        If lic.IsIronCADAddinVersion() Then 'IronCAD Add-in
            lic.SilentMode = False
            Select Case lic.VerifyIronCADAddInLicense(objCurrentApp)
                Case IPROMain.IPROLic.LicenseAddinType.IPA_STD_TRIAL
                    bIsValidLicense = True
                Case IPROMain.IPROLic.LicenseAddinType.IPA_PRO_TRIAL
                    bIsValidLicense = True
            End Select
        Else
            lic.SilentMode = True
            ' The licence file in the application folder is checked silently. verifyLicense
            ' returns one number and fills lngDataLicenza, and the licence counts as valid only
            ' when their difference equals the fixed constant below.
            lngDateOdierna = lic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lngDataLicenza)
            If lngDateOdierna - lngDataLicenza <> 15061985 Then
                bIsValidLicense = False
            Else
                bIsValidLicense = True
            End If
        End If

        ' The editor is opened whether the licence is valid or not; the flag only sets
        ' LicenseExpired on the dialog.
        OpenEditor(objPart, bIsValidLicense)
    End Sub

    ''' <summary>
    ''' The double-click's work after the licence check: the fastener's data read back from the
    ''' shape and dlgFasteners opened on it (LicenseExpired when the check failed).
    ''' </summary>
    Friend Sub OpenEditor(ByVal objPart As Object, ByVal bIsValidLicense As Boolean)
        Dim application As Object
        ' The dialog appears only when GetData recognises the washer variables and
        ' GetBOMInformation succeeds; otherwise the double-click shows nothing.
        m_objShapePart = objPart
        If GetData(objPart) Then
            LoadData()
            If GetBOMInformation() Then
                Dim winWrapper As Win32HWNDWrapper
                Dim currentHWND As Integer
                Dim dlgOD As dlgFasteners
                dlgOD = New dlgFasteners
                application = objPart.application
                currentHWND = application.hwnd

                ' The host window handle is wrapped so that it can be passed to Show as the
                ' dialog's owner.
                winWrapper = New Win32HWNDWrapper(New IntPtr(currentHWND))

                ' This instance, already filled by GetData, LoadData and GetBOMInformation, is
                ' what the dialog edits.
                dlgOD.OnEdit = True
                dlgOD.ComponentToEdit = Me
                dlgOD.PartToEdit = objPart
                dlgOD.LicenseExpired = Not bIsValidLicense

                dlgOD.Show(winWrapper)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a new compound shape to the parent's shape history and builds it through CreateInPart.
    ''' The shape is returned even when the data lookup found no row, in which case it stays empty.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        Dim objScene As ICAOCommon.SceneUtils

        objScene = New ICAOCommon.SceneUtils()
        Dim objHistory As Object = objScene.GetShapeHistory(objParent)
        m_objShapePart = objHistory.Shapes(EyeShapeTypes.triCompoundShape).Add()

        CreateInPart(m_objShapePart)
        objScene = Nothing

        Create = m_objShapePart
    End Function
    ''' <summary>
    ''' Rebuilds objShape from the data row for m_strCodice and returns True after the page update.
    ''' When GetComponentData finds no row it returns the default False; the shape's behaviour has
    ''' then already been reset, but its children are untouched.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim strValues() As String = Nothing

        Dim strPath As String 'percorso della cartella che contiene i files dati
        Dim strPartPath As String 'percorso della cartella che contiene i files geometrici
        Dim i As Integer
        Dim objScene As Object
        Dim objHistory As Object
        Dim objShapes As Object
        Dim iShapesCount As Integer

        ' A zero ID means the part has none yet, so a fresh one is generated. An ID already
        ' restored by GetData is kept.
        If m_lngCompID = 0 Then m_lngCompID = Utils.GenerateUniqueID

        ' Behaviour is cleared before rebuilding and set back with CLASS_ID only at the end, after
        ' the geometry and BOM data are in place.
        Utils.ResetShapeBehavior(objShape)
        m_objShapePart = objShape
        strPath = ""
        strPartPath = ""

        'settaggi generali
        strPath = Utils.GetLibraryDataFolder(m_iIDNorma)
        ' The three parts of the path are joined with no separator added here.
        strPartPath = Utils.GetLibraryCompFolder(3)

        ' A code such as ".5" becomes "0.5" before it is used as the row key and stored.
        If m_strCodice.StartsWith(".") Then
            m_strCodice = "0" & m_strCodice
        End If
        If DataUtils.GetComponentData(strPath & strPartPath & m_strDataFile, m_strCodice, 0, m_iUnit, strValues) Then
            'Setto il PNData, ovvero la misura in uso come viene scritta nella tabella di dati
            m_strPNData = strValues(strValues.Length - 1).Trim
            ' The last value becomes m_strPNData. Every value starting with "#" after trimming is
            ' copied with all "#" removed, so "#Finish=Zinc" gives "Finish=Zinc". The array is
            ' emptied first so entries from an earlier row do not linger.
            Dim intCustomData As Integer = 0

            System.Array.Resize(m_strCustomDataComp, 0)

            For i = 0 To strValues.Length - 1
                If strValues(i).Trim.StartsWith("#") Then
                    System.Array.Resize(m_strCustomDataComp, intCustomData + 1)
                    m_strCustomDataComp(intCustomData) = strValues(i).Trim.Replace("#", "")
                    intCustomData = intCustomData + 1
                End If
            Next i

            ' Stored on the shape so that setBOMInformations can read the list back through
            ' GetCustomDataFileData.
            Utils.SetCustomDataFileData(objShape, m_strCustomDataComp)

            objScene = New ICAOCommon.SceneUtils()
            objHistory = objScene.GetShapeHistory(objShape)
            objShapes = objHistory.Shapes
            iShapesCount = objShapes.Count
            ' Children are removed from the last index down to the first, so each removal does not
            ' shift the indexes still to be visited. CreateComponent then builds fresh geometry
            ' into the emptied shape.
            For i = iShapesCount To 1 Step -1
                Dim obj As Object

                obj = objShapes.Item(i)
                If Not obj Is Nothing Then
                    objShapes.remove(obj)
                End If
            Next

            objScene = Nothing

            ' True makes CreateComponent build geometry as well as refresh the dimension fields.
            CreateComponent(strValues, True)

            'Setto la descrizione e il part number
            setBOMInformations(m_objShapePart)

            Utils.SetShapeBehavior(m_objShapePart, CLASS_ID)

            ' Page update runs only after the geometry, BOM data and behaviour are set.
            m_objShapePart.page.update()
            Return True

        End If

    End Function
    ''' <summary>
    ''' Switches an existing washer to another measure. GetData restores the stored fields, the row
    ''' for the new code is looked up, and the shape is emptied and rebuilt as in CreateInPart. It
    ''' returns setBOMInformations' result, or False when the shape has no washer variables or the
    ''' code has no row; it does not reset behaviour, generate an ID, reload density or update the
    ''' page.
    ''' </summary>
    Public Function ChangeMeasure(ByRef objShape As Object, ByVal strNewMeasure As String) As Boolean
        Dim strValues() As String = Nothing

        Dim strPath As String 'percorso della cartella che contiene i files dati
        Dim strPartPath As String 'percorso della cartella che contiene i files geometrici
        Dim i As Integer
        Dim objScene As Object
        Dim objHistory As Object
        Dim objShapes As Object
        Dim iShapesCount As Integer

        'settaggi generali
        If GetData(objShape) Then
            m_objShapePart = objShape
            strPath = ""
            strPartPath = ""
            strPath = Utils.GetLibraryDataFolder(m_iIDNorma)
            strPartPath = Utils.GetLibraryCompFolder(3)
            ' "M10" looks up and stores "10".
            If strNewMeasure.StartsWith("M") Then strNewMeasure = strNewMeasure.Substring(1)
            If DataUtils.GetComponentData(strPath & strPartPath & m_strDataFile, strNewMeasure, 0, m_iUnit, strValues) Then
                'Setto il PNData, ovvero la misura in uso come viene scritta nella tabella di dati
                m_strPNData = strValues(strValues.Length - 1).Trim
                Dim intCustomData As Integer = 0

                System.Array.Resize(m_strCustomDataComp, 0)

                For i = 0 To strValues.Length - 1
                    If strValues(i).Trim.StartsWith("#") Then
                        System.Array.Resize(m_strCustomDataComp, intCustomData + 1)
                        m_strCustomDataComp(intCustomData) = strValues(i).Trim.Replace("#", "")
                        intCustomData = intCustomData + 1
                    End If
                Next i

                Utils.SetCustomDataFileData(objShape, m_strCustomDataComp)

                objScene = New ICAOCommon.SceneUtils()
                objHistory = objScene.GetShapeHistory(objShape)
                objShapes = objHistory.Shapes
                iShapesCount = objShapes.Count
                For i = iShapesCount To 1 Step -1
                    Dim obj As Object

                    obj = objShapes.Item(i)
                    If Not obj Is Nothing Then
                        objShapes.remove(obj)
                    End If
                Next
                objScene = Nothing

                ' The new code is set before CreateComponent and setBOMInformations, so the <C>
                ' placeholder and the variables written by SetData carry it.
                m_strCodice = strNewMeasure
                CreateComponent(strValues, True)

                'Setto la descrizione e il part number
                ChangeMeasure = setBOMInformations(m_objShapePart)

            Else
                'errore nella misura specificata.
                'chiedere se si vuole continuare.
            End If
        Else

        End If
    End Function
    ''' <summary>
    ''' Re-reads the norm name, norm description and data-file name for the current norm ID from the
    ''' library ini. The data folder gets a trailing backslash here before the ini file name is
    ''' appended.
    ''' </summary>
    Public Function ReloadIniInformations() As Boolean
        Dim strPath As String 'percorso della cartella che contiene i files dati
        Dim strPartPath As String

        strPath = ""
        strPartPath = ""
        strPath = Utils.GetLibraryDataFolder(m_iIDNorma)
        If Not strPath.EndsWith("\") Then strPath = strPath + "\"
        strPartPath = Utils.GetLibraryINIFile(3)

        ReloadIniInformations = DataUtils.GetNormeInfoFromIni(strPath & strPartPath, m_strDataFile, m_strNorma, m_strNormDescr)
    End Function
    ''' <summary>
    ''' Writes what the current fields describe onto the shape and its element: part number,
    ''' description and part name from ini templates, BOM flags, custom properties, shape variables
    ''' through SetData, material name, density and texture. It always returns True, and failures in
    ''' the custom-property, material and texture steps are swallowed. Callers run it after
    ''' CreateComponent, so m_strPNData and m_strCodice belong to the row just used.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim strPath As String 'percorso della cartella che contiene i files dati
        Dim strPartPath As String
        Dim strPNData As String
        Dim objTempRefNew As IZPart
        Dim objIZPartProperty As IZPartProperty
        Dim i As Integer

        strPath = ""
        strPartPath = ""
        strPath = Utils.GetLibraryDataFolder(m_iIDNorma)
        m_objShapePart = objShape

        Dim strPartName As String
        strPartName = ""
        strPartPath = Utils.GetLibraryINIFile(3)

        ' In mode 1 the ini is not read at all, and the part name stays empty unless PartNameMode
        ' is 1.
        If m_iAutoPartNumber <> 1 Then
            'Non uso l'auto numerazione
            'allora prendo i valori dall'ini file.
            Dim strDBDescription As String
            Dim strDBPartNumber As String
            strDBDescription = "" : strDBPartNumber = ""

            ' strDBDescription, filled first, is the template for the part number below, and
            ' strDBPartNumber becomes the description.
            If DataUtils.GetPartNumberAndDescription(strPath, strPartPath, m_iWasherType, strDBDescription, strDBPartNumber) Then
                strDBDescription = strDBDescription.Trim.Replace(vbTab, "")

                Dim strPNTypeVite As String
                Dim strTempTypeVite As String
                Dim bIsCalculateTypeName As Boolean
                strPNTypeVite = "" : strTempTypeVite = ""
                bIsCalculateTypeName = False
                ' "Washer <C>@Part <C>" with code "8" gives the part-number template "Washer <C>"
                ' and the part name "Part 8". Without "@", the part name falls back to the
                ' finished part number.
                If strDBDescription.Contains("@") Then
                    Dim token() As Char = {"@"c}
                    Dim strTempDBSTR() As String
                    strTempDBSTR = strDBDescription.Split(token, StringSplitOptions.RemoveEmptyEntries)
                    strDBDescription = strTempDBSTR(0).Trim()
                    bIsCalculateTypeName = True
                    strPartName = strTempDBSTR(1).Trim()
                    strPartName = strPartName.Replace("<C>", m_strCodice)
                    strPartName = strPartName.Replace("<M>", m_strMatCode)
                    strPartName = strPartName.Replace("<N>", m_strNorma)
                    strPartName = strPartName.Replace("<ND>", m_strNormDescr)
                    strPartName = strPartName.Replace("<X>", m_strPNData)
                    strPartName = strPartName.Replace("<Mc>", "")
                    strPartName = strPartName.Replace("<Md>", "")
                End If

                ' Placeholders are replaced one after another. With code "8" and material "A2",
                ' "Washer <C> <M>" becomes "Washer 8 A2"; <Mc> and <Md> are simply removed.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                    m_strPartNumber = strDBDescription
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)
                    m_strPartNumber = m_strPartNumber.Replace("<Mc>", "")
                    m_strPartNumber = m_strPartNumber.Replace("<Md>", "")

                    ' The part name is taken before the prefix is added, so a prefix "W-" gives
                    ' the part number "W-Washer 8 A2" while the name stays "Washer 8 A2".
                    If Not bIsCalculateTypeName Then
                        strPartName = m_strPartNumber
                    End If


                    If m_bUsePNPrefix Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If
                End If

                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                    strDBPartNumber = strDBPartNumber.Trim.Replace(vbTab, "")
                    m_strDescription = strDBPartNumber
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
        End If
        ' The element is derived once and cached for the rest of this call and later ones.
        If m_cIZElement Is Nothing Then
            m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        End If
        objTempRefNew = m_cIZElement

        ' Mode 1 overrides any name built above with the description, even an empty one.
        If m_iPartNameMode = 1 Then
            strPartName = m_strDescription
        End If
        ' An empty name is never written, and mode 2 never writes one.
        If strPartName <> "" Then
            If m_iPartNameMode <> 2 Then Utils.SetPartName(m_cIZElement, strPartName)
        End If
        objTempRefNew.BOMDescription = m_strDescription
        objTempRefNew.BOMPartNumber = m_strPartNumber
        objTempRefNew.IncludedInBOM = m_bAddToBOM

        ' 51 slots when nothing has been allocated yet. GetBOMInformation normally allocates the
        ' array before this runs.
        If m_tDCustoms Is Nothing Then
            ReDim m_tDCustoms(50)
        End If

        ' Reads back the "name=value" list stored on the shape by CreateInPart, ChangeMeasure or
        ' LoadData.
        m_strCustomDataComp = Utils.GetCustomDataFileData(m_objShapePart)

        'Questa potrebbe essere una forzatura perchè trasforma tutte le proprietà non standard in materiale.
        Try
            Dim cZCustomPropMgr As IZCustomPropMgr

            ' Every existing property is removed, highest index first, before the set is rebuilt.
            ' A failure while removing is ignored and the additions still run.
            cZCustomPropMgr = m_cIZElement.CustomPropMgr(True)
            Try
                For i = cZCustomPropMgr.Count - 1 To 0 Step -1
                    cZCustomPropMgr.RemoveAt(i)
                Next
            Catch ex As Exception

            End Try

            ' The three fixed properties always come first, and the same titles fill slots 0 to 2
            ' of the table.
            cZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMatCode, True)
            cZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
            cZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)

            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MATERIAL
            m_tDCustoms(0).strValue = m_strMatCode
            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MEASURE
            m_tDCustoms(1).strValue = m_strCodice
            m_tDCustoms(2).strTitle = My.Resources.CUSTOM_NORME
            m_tDCustoms(2).strValue = m_strNorma
            ' intCustomData is the next free slot. GetCustomDefined receives it with the table,
            ' and the loop below adds one for each non-empty value from slot 3 on.
            Dim intCustomData As Integer = 3


            If DataUtils.GetCustomDefined(strPath, strPartPath, m_iWasherType, m_tDCustoms, intCustomData) Then

                ' Ini-defined values get the same placeholder replacement as the part number.
                For i = 3 To m_tDCustoms.Length - 1
                    If m_tDCustoms(i).strValue <> "" Then
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", m_strCodice)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", m_strMatCode)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", m_strNorma)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<ND>", m_strNormDescr)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<X>", m_strPNData)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Mc>", "")
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Md>", "")

                        intCustomData = intCustomData + 1
                    End If
                Next i
            End If

            If Not m_tDCustoms Is Nothing Then
                If m_tDCustoms.Length > 0 Then
                    For i = 0 To m_tDCustoms.Length - 1
                        ' The three fixed titles and the length title are skipped so they are not
                        ' added twice, and so are entries with an empty title or value.
                        If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MEASURE And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_NORME And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH Then
                            If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                                cZCustomPropMgr.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                            End If
                        End If
                    Next i

                    ' Each "name=value" from the data row goes into the next free slot and onto
                    ' the element: "Finish = Zinc" gives title "Finish" and value "Zinc", and text
                    ' after a second "=" is dropped. A slot past the end of the table throws, and
                    ' the outer Catch then ends the whole block without adding the rest.
                    If Not m_strCustomDataComp Is Nothing Then

                        If m_strCustomDataComp.Length > 0 Then
                            For i = 0 To m_strCustomDataComp.Length - 1
                                If m_strCustomDataComp(i) <> "" Then
                                    Dim arCustomName() As String
                                    arCustomName = m_strCustomDataComp(i).Split("="c)
                                    If arCustomName.Length > 1 Then
                                        If arCustomName(0) <> "" And arCustomName(1) <> "" Then
                                            m_tDCustoms(intCustomData).strTitle = arCustomName(0).Trim
                                            m_tDCustoms(intCustomData).strValue = arCustomName(1).Trim

                                            cZCustomPropMgr.AddCustomProp(arCustomName(0).Trim, arCustomName(1).Trim, True)

                                            intCustomData = intCustomData + 1
                                        End If
                                    End If
                                End If
                            Next i
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        ' Runs even when the custom-property block failed, so the shape variables always reflect
        ' the current fields.
        SetData(m_objShapePart)

        'setting colore materiale.
        'Devo anche prendere da un'altra parte il densità e la texture.

        Try
            'Gestione Proprietà Fisiche
            Dim dblCurrentDensity As Double
            ' The material name is set only when the host's ApiVersion reads as 10 or more; Val
            ' takes the leading number of that text.
            objIZPartProperty = m_cIZElement
            dblCurrentDensity = objIZPartProperty.MassDensity

            Try
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                    objIZPartProperty.SetMaterialName(m_strMatCode, False)
                End If
            Catch ex As Exception

            End Try

            ' A density of 7.85 is written as 7850. Without a positive density the element's
            ' current value is written back unchanged.
            If m_dblDensity > 0 Then
                objIZPartProperty.MassDensity = m_dblDensity * 1000
            Else
                objIZPartProperty.MassDensity = dblCurrentDensity
            End If
        Catch ex As Exception

        End Try
        Try
            'Gestione della Texture
            If m_strTexture <> "" Then
                Utils.SetSurfaceFinish(objTempRefNew, m_strTexture)
            Else
                Utils.RemoveSurfaceFinish(objTempRefNew)
            End If
        Catch ex As Exception
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Turns the row's values into scene-unit dimensions for the current washer kind and, when
    ''' bUpdateGeometry is True, builds the geometry into m_objShapePart through GeometryUtils. Each
    ''' value goes through Val, so non-numeric text gives 0, and ConvertToSceneUnit converts it from
    ''' m_iUnit using the shape's page. An unknown kind changes no field. LoadData calls this with
    ''' False to refresh the fields only.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)

        Select Case m_iWasherType
            Case WasherTypes.ROSETTA_NORMALE
                'Diametri esterni e interni
                m_dblDExt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                'Spessore
                m_dblSpess = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                'crea le due circonferenze
                If bUpdateGeometry Then GeometryUtils.CreaRosettaNormale(m_objShapePart, m_dblDExt, m_dblDInt, m_dblSpess)

            ' Columns differ from ROSETTA_NORMALE: the outer diameter is read from column 5 and
            ' the thickness from column 4.
            Case WasherTypes.ROSETTA_ELASTICA
                'Diametri esterni e interni
                m_dblDExt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                'Spessore
                m_dblSpess = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                Dim dblCut As Double
                Dim dblRound As Double
                ' The cut's width and the corners' radius, lengths converted as the others.
                dblCut = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                dblRound = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)

                'Crea Rosetta.
                If bUpdateGeometry Then GeometryUtils.creaRosettaElastica(m_objShapePart, m_dblDExt, m_dblDInt, m_dblSpess, dblCut, dblRound)


            Case WasherTypes.ROSETTA_BISELLATA
                'diametro esterno
                m_dblDExt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                'diametro interno
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                'spessore
                m_dblSpess = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                'spessore 1
                m_dblSp1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                ' Besides the thickness, the second thickness m_dblSp1 from column 6 goes into the
                ' geometry.
                If bUpdateGeometry Then GeometryUtils.CreaRosettaBisellata(m_objShapePart, m_dblDExt, m_dblDInt, m_dblSpess, m_dblSp1)
            Case WasherTypes.ROSETTA_FOROQUADRO
                'Diametro esterno
                m_dblDExt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                'Lato
                m_dblLato = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                'Spessore
                m_dblSpess = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                If bUpdateGeometry Then GeometryUtils.CreaRosettaForoQuadro(m_objShapePart, m_dblDExt, m_dblLato, m_dblSpess)

            ' Reuses the square-hole geometry, passing the inner diameter where ROSETTA_FOROQUADRO
            ' passes the outer one.
            Case WasherTypes.PIASTRINA
                'diametro interno 
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                'lato
                m_dblLato = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                'spessore
                m_dblSpess = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                If bUpdateGeometry Then GeometryUtils.CreaRosettaForoQuadro(m_objShapePart, m_dblDInt, m_dblLato, m_dblSpess)

            ' Reads the same columns as PIASTRINA_UPN and differs from it only in the last
            ' argument to creaPiastrina, False here and True there.
            Case WasherTypes.PIASTRINA_IPN
                ' lato 0
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                'lato 1
                m_dblLato = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                'lato 2
                m_dblLato1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                'spessore 0
                m_dblSpess = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                'spessore 1
                m_dblSpess1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                'spessore 2
                m_dblSp1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                'spessore 2
                m_dblScan = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                If bUpdateGeometry Then GeometryUtils.creaPiastrina(m_objShapePart, m_dblLato, m_dblLato1, m_dblSpess, m_dblSpess1, m_dblDInt, m_dblSp1, m_dblScan, False)

            Case WasherTypes.PIASTRINA_UPN
                ' lato 0
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                'lato 1
                m_dblLato = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                'lato 2 
                m_dblLato1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                'spessore 0
                m_dblSpess = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                'spessore 1
                m_dblSpess1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                'spessore 2
                m_dblSp1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                'spessore 2
                m_dblScan = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                If bUpdateGeometry Then GeometryUtils.creaPiastrina(m_objShapePart, m_dblLato, m_dblLato1, m_dblSpess, m_dblSpess1, m_dblDInt, m_dblSp1, m_dblScan, True)

            ' The angle from column 7 is passed as read, while every other value is converted as a
            ' length.
            Case WasherTypes.ROSETTA_CARPENTERIA
                'lato 1
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                'lato 2
                m_dblDExt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                'lato 3
                m_dblSpess = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                'lato 4 
                Dim dblLato4 As Double
                dblLato4 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                'lato 5
                Dim dblLato5 As Double
                dblLato5 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                'angolo 1 
                Dim dblAngle1 As Double
                dblAngle1 = Val(strValues(7))
                'spessore da rientrare
                Dim dblShrinkThickness As Double

                dblShrinkThickness = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                'crea Rosetta
                If bUpdateGeometry Then GeometryUtils.CreaRosettaCarpenteria(m_objShapePart, m_dblDExt, m_dblDInt, m_dblSpess, dblLato4, dblLato5, dblAngle1, dblShrinkThickness)
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Refreshes density, m_strPNData, the stored file data and the dimension fields from the row
    ''' for the current code, without touching geometry. It needs GetData first and returns the
    ''' default False when no row is found.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim strValues() As String = Nothing

        Dim strPath As String 'percorso della cartella che contiene i files dati
        Dim strPartPath As String 'percorso della cartella che contiene i files geometrici
        Dim i As Integer
        'settaggi generali
        strPath = Utils.GetLibraryDataFolder(m_iIDNorma)
        strPartPath = Utils.GetLibraryCompFolder(3)

        If DataUtils.GetComponentData(strPath & strPartPath & m_strDataFile, m_strCodice, 0, m_iUnit, strValues) Then
            Dim strMatDataPath As String
            Dim dblCurrentDensity As Double

            strMatDataPath = Utils.GetMaterialFolder()
            ' The material folder gets a trailing backslash before the material file name is
            ' appended.
            If Not strMatDataPath.EndsWith("\") Then strMatDataPath = strMatDataPath & "\"

            dblCurrentDensity = DataUtils.GetMaterialDensity(strMatDataPath & m_strFileMaterial, m_strMatCode, m_strTexture)
            ' A lookup result of zero or less keeps the density already held.
            If dblCurrentDensity > 0 Then
                m_dblDensity = dblCurrentDensity
            End If

            'Setto il PNData, ovvero la misura in uso come viene scritta nella tabella di dati
            m_strPNData = strValues(strValues.Length - 1).Trim
            Dim intCustomData As Integer = 0

            System.Array.Resize(m_strCustomDataComp, 0)

            For i = 0 To strValues.Length - 1
                If strValues(i).Trim.StartsWith("#") Then
                    System.Array.Resize(m_strCustomDataComp, intCustomData + 1)
                    m_strCustomDataComp(intCustomData) = strValues(i).Trim.Replace("#", "")
                    intCustomData = intCustomData + 1
                End If
            Next i

            ' Same "#" extraction as in CreateInPart, stored on the shape so that
            ' setBOMInformations can read it back.
            Utils.SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)
            CreateComponent(strValues, False)
            Return True
        End If

    End Function
    ''' <summary>
    ''' Reads the element's BOM description, part number and inclusion flag, then its custom
    ''' properties, into the fields. It returns True once the BOM values are read, even when reading
    ''' custom properties fails, and the default False when deriving or reading the element throws.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Dim objTempRefNew As IZPart
        Dim i As Integer
        Try
            If m_cIZElement Is Nothing Then
                m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
            End If
            objTempRefNew = m_cIZElement

            m_strDescription = objTempRefNew.BOMDescription
            m_strPartNumber = objTempRefNew.BOMPartNumber
            m_bAddToBOM = objTempRefNew.IncludedInBOM
            Try
                Dim cZCustomPropMgr As IZCustomPropMgr
                Dim strTitle As String
                Dim strValue As String
                cZCustomPropMgr = m_cIZElement.CustomPropMgr(True)
                ' 26 slots, or Count + 6 when there are more than 25 properties; 30 properties
                ' give 36 slots. Unused slots stay empty, and setBOMInformations skips them.
                ReDim m_tDCustoms(25)
                If cZCustomPropMgr.Count > 25 Then
                    ReDim m_tDCustoms(cZCustomPropMgr.Count + 5)
                End If
                For i = 0 To cZCustomPropMgr.Count - 1
                    strTitle = ""
                    Dim strclipboard As Object
                    strclipboard = Nothing
                    ' Properties are read by zero-based index, matching the loop from 0 to Count -
                    ' 1.
                    cZCustomPropMgr.GetAt(i, strTitle, strclipboard)
                    ' A property whose value comes back as Nothing is read as an empty text, and
                    ' the loop goes on with the next property.
                    strValue = Convert.ToString(strclipboard)
                    m_tDCustoms(i).strTitle = strTitle
                    m_tDCustoms(i).strValue = strValue
                Next
            Catch ex As Exception
            End Try
            GetBOMInformation = True

            Exit Function
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Writes the state into the shape's first variable component, adding one when none exists.
    ''' Every slot is read back at the same index by GetData, apart from name 0, which is only
    ''' written, and name 1 and number 0, which GetData checks to recognise a washer. Changing an
    ''' index here therefore needs the same change there.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim val As Object
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            val = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            val = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        val.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        val.Variable(EyeVariableComponentVariables.triName, 1).Value = "Washer"
        val.Variable(EyeVariableComponentVariables.triName, 2).Value = m_strDesCode
        val.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 3
        val.Variable(EyeVariableComponentVariables.triNumber, 1).Value = m_iWasherType
        ' The ID is stored as a Double in a number slot, and GetData converts it back to Long.
        val.Variable(EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)
        val.Variable(EyeVariableComponentVariables.triNumber, 4).Value = m_iAutoPartNumber
        val.Variable(EyeVariableComponentVariables.triNumber, 5).Value = m_iIDNorma
        val.Variable(EyeVariableComponentVariables.triNumber, 10).Value = m_dblD
        val.Variable(EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        val.Variable(EyeVariableComponentVariables.triName, 14).Value = m_strCodice
        val.Variable(EyeVariableComponentVariables.triName, 15).Value = m_strDataFile
        val.Variable(EyeVariableComponentVariables.triName, 16).Value = m_strMatCode
        val.Variable(EyeVariableComponentVariables.triName, 17).Value = m_strFileMaterial
        val.Variable(EyeVariableComponentVariables.triName, 18).Value = m_strNormDescr

        ' CInt(True) is -1 in Visual Basic, and GetData reads any non-zero number back as True.
        val.Variable(EyeVariableComponentVariables.triNumber, 47).Value = CInt(m_bUsePNPrefix)
        val.Variable(EyeVariableComponentVariables.triName, 47).Value = m_strPNPrefix
        val.Variable(EyeVariableComponentVariables.triNumber, 48).Value = m_iPartNameMode
        val.Variable(EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit
        ' The marker text must match the one GetData compares against, spelling included.
        If m_bIsUnderHeadWasher Then
            val.Variable(EyeVariableComponentVariables.triName, 10).Value = "WhasherUnderHead"
        Else
            val.Variable(EyeVariableComponentVariables.triName, 10).Value = ""
        End If
    End Sub
    ''' <summary>
    ''' Restores the fields from the first variable component when name slot 1 is "Washer" and
    ''' number slot 0 is 3. Otherwise, including when the shape has no variable component, it
    ''' returns False and changes nothing. Dimensions are not stored there and come from LoadData.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        Dim val As Object
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            val = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            If val.Variable(EyeVariableComponentVariables.triName, 1).Value = "Washer" And val.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 3 Then
                m_strDesCode = val.Variable(EyeVariableComponentVariables.triName, 2).Value
                m_iWasherType = val.Variable(EyeVariableComponentVariables.triNumber, 1).Value
                m_lngCompID = val.Variable(EyeVariableComponentVariables.triNumber, 2).Value
                m_iIDNorma = val.Variable(EyeVariableComponentVariables.triNumber, 5).Value
                m_iAutoPartNumber = val.Variable(EyeVariableComponentVariables.triNumber, 4).Value
                m_dblD = val.Variable(EyeVariableComponentVariables.triNumber, 10).Value
                m_strNorma = val.Variable(EyeVariableComponentVariables.triName, 13).Value
                m_strCodice = val.Variable(EyeVariableComponentVariables.triName, 14).Value
                m_strDataFile = val.Variable(EyeVariableComponentVariables.triName, 15).Value
                m_strMatCode = val.Variable(EyeVariableComponentVariables.triName, 16).Value
                m_strFileMaterial = val.Variable(EyeVariableComponentVariables.triName, 17).Value
                m_strNormDescr = val.Variable(EyeVariableComponentVariables.triName, 18).Value

                m_bUsePNPrefix = val.Variable(EyeVariableComponentVariables.triNumber, 47).Value
                m_strPNPrefix = val.Variable(EyeVariableComponentVariables.triName, 47).Value
                m_iPartNameMode = val.Variable(EyeVariableComponentVariables.triNumber, 48).Value

                ' The flag follows the shape read: it is set when the slot holds the marker and
                ' cleared otherwise.
                If val.Variable(EyeVariableComponentVariables.triName, 10).Value = "WhasherUnderHead" Then
                    m_bIsUnderHeadWasher = True
                Else
                    m_bIsUnderHeadWasher = False
                End If
                m_iUnit = val.Variable(EyeVariableComponentVariables.triNumber, 50).Value
                ' A unit slot that was never written reads as 0, which is taken as millimetres.
                If m_iUnit = 0 Then
                    m_iUnit = ICAOCommon.UnitUtils.ICUnit.ICU_MM
                End If
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Fills m_tDCustoms from the given element's custom properties, allocating Count + 1 slots and
    ''' writing from slot 1 on.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As IZElement) As Boolean
        Dim cZCustomPropMgr As IZCustomPropMgr
        Dim P As Integer
        Dim strTitle As String
        Dim strValue As String

        cZCustomPropMgr = cIZElem.CustomPropMgr(True)
        ReDim m_tDCustoms(cZCustomPropMgr.Count)

        For P = 1 To cZCustomPropMgr.Count
            strTitle = ""
            strValue = ""
            cZCustomPropMgr.GetAt(P, strTitle, strValue)
            m_tDCustoms(P).strTitle = strTitle
            m_tDCustoms(P).strValue = strValue
        Next P
    End Function
End Class
