''' <summary>
''' Represents one thrust bearing placed in a CAD scene. It builds the solid from a catalogue row,
''' writes the bearing's bill-of-materials values and custom properties, and stores its settings on
''' the shape so they can be read back for editing. New components go through Create, which picks
''' part or assembly form from ShapeType and then calls CreateInPart or CreateInAssembly; both read
''' the catalogue row, rebuild the geometry through CreateComponent and finish with
''' setBOMInformations. Editing starts at DblClick, which checks for open dialogs and the licence
''' and then hands over to OpenEditor; that reads the stored settings with GetData, refreshes sizes
''' with LoadData and BOM values with GetBOMInformation before showing the dialog. The private
''' fields are the shared state: GetData and SetData must use the same variable slots, and the
''' catalogue fields (norm, code, data file, unit) must be set before any build or LoadData call.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> <System.Runtime.InteropServices.Guid("B83D9405-0BBF-11D5-85DD-00E08110F9CF")> <System.Runtime.InteropServices.ProgId("Cuscinetti.IPThrustBearing")> Public Class IPThrustBearing
    ''' <summary>
    ''' Bearing kind 1 to 4. It selects both the dimension set filled by GetBearingDimensions and
    ''' the BearingsThrust routine called by CreateComponent; any other value builds no geometry and
    ''' leaves the sizes unchanged.
    ''' </summary>
    Private m_iBearingType As Integer
    ''' <summary>
    ''' Sizes in millimetres, converted from the catalogue row by CreateComponent. Only bore and
    ''' outside diameter are stored on the shape by SetData; thickness comes back only when LoadData
    ''' or a build reads the row again.
    ''' </summary>
    Private m_dblBoreDiameter As Double
    Private m_dblOutsideDiameter As Double
    Private m_dblThickness As Double
    Private m_bIsFullDetailed As Boolean
    ''' <summary>
    ''' Assigned from Utils.GenerateUniqueID on the first build while still 0, then kept across
    ''' rebuilds; SetData stores it as a Double.
    ''' </summary>
    Private m_lngCompID As Long
    Private m_iDirection As Integer
    Private m_iIDNorma As Integer
    Private m_strNorma As String
    Private m_strNormDescr As String
    Private m_strCodice As String
    Private m_strMatCode As String
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    Private m_strDesCode As String
    ''' <summary>
    ''' Last field of the catalogue row, trimmed. It is substituted for the &lt;X&gt; placeholder in
    ''' the part number, description, shape name and custom values.
    ''' </summary>
    Private m_strPNData As String
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' 0 fills both part number and description from the library templates, 2 fills only the part
    ''' number, 3 only the description, and 1 leaves both as they are.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    ''' <summary>
    ''' 1 names the shape after the description, 2 leaves the shape name untouched, and any other
    ''' value uses the template name or, failing that, the part number.
    ''' </summary>
    Private m_iPartNameMode As Integer
    ''' <summary>
    ''' Custom properties as title/value pairs. setBOMInformations rebuilds it with 50 entries;
    ''' GetBOMInformation rebuilds it with 26 entries or more.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' Entries of the catalogue row that began with '#', kept as 'Title=Value' text. They are also
    ''' stored on the shape through Utils.SetCustomDataFileData and read back from there by
    ''' setBOMInformations.
    ''' </summary>
    Private m_strCustomDataComp() As String
    ''' <summary>
    ''' 0 builds a part (shape type 3), 1 an assembly. GetData derives it from the type of the
    ''' stored shape.
    ''' </summary>
    Private m_iShapeType As Integer
    Private m_bAuthoredState As Boolean
    ''' <summary>
    ''' The shape this bearing lives in; set by every build path, by OpenEditor and by
    ''' setBOMInformations.
    ''' </summary>
    Private m_objShapeMain As Object
    ''' <summary>
    ''' IZElement view of the shape, refreshed by setBOMInformations and GetBOMInformation and used
    ''' for BOM values, custom properties and density.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Unit the catalogue values are written in. 0 means no catalogue data has been loaded yet,
    ''' which setBOMInformations takes as the cue to call LoadData first.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit
    Private Const DENSITY As Double = 7.8
    ''' <summary>
    ''' Same GUID as the class attribute; it is passed to Utils.SetShapeBehavior after each build to
    ''' link the shape to this class.
    ''' </summary>
    Private Const CLASS_ID As String = "{B83D9405-0BBF-11D5-85DD-00E08110F9CF}"

    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            UnitOfMeasure = m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
        End Set
    End Property

    Public Property AuthoredState() As Boolean
        Get
            AuthoredState = m_bAuthoredState
        End Get
        Set(ByVal Value As Boolean)
            m_bAuthoredState = Value
        End Set
    End Property


    Public Property ShapeType() As Integer
        Get
            ShapeType = m_iShapeType
        End Get
        Set(ByVal Value As Integer)
            m_iShapeType = Value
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
    ''' Bore in millimetres, as last computed by CreateComponent or read back by GetData.
    ''' </summary>
    Public ReadOnly Property DiameterInternal() As Double
        Get
            DiameterInternal = m_dblBoreDiameter
        End Get
    End Property

    ''' <summary>
    ''' Outside diameter in millimetres; may be 0 when the catalogue row had none, in which case the
    ''' built geometry used the standard table value instead.
    ''' </summary>
    Public ReadOnly Property DiameterExternal() As Double
        Get
            DiameterExternal = m_dblOutsideDiameter
        End Get
    End Property

    Public Property IsFullDetailed() As Boolean
        Get
            IsFullDetailed = m_bIsFullDetailed
        End Get
        Set(ByVal Value As Boolean)
            m_bIsFullDetailed = Value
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

    Public ReadOnly Property ShapePart() As Object
        Get
            ShapePart = m_objShapeMain
        End Get
    End Property

    Public ReadOnly Property IZElementPart() As Object
        Get
            IZElementPart = m_cIZElement
        End Get
    End Property

    Public Property IDTypeComponent() As Integer
        Get
            IDTypeComponent = m_iBearingType
        End Get
        Set(ByVal Value As Integer)
            m_iBearingType = Value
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

    ''' <summary>
    ''' Arrays are reference types, so the getter hands out this object's own array and the setter
    ''' keeps the caller's array; changes on either side are shared.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            CustomData = m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property

    Public Property Direction() As Integer
        Get
            Direction = m_iDirection
        End Get
        Set(ByVal Value As Integer)
            m_iDirection = Value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its default. The catalogue fields, bearing type and ShapeType must be
    ''' set through the properties before Create is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Reads the settings stored on an existing shape and then its BOM values. The result of
    ''' GetData is not checked, so an unrecognised shape leaves the catalogue fields at their
    ''' defaults.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        MyBase.New()
        m_objShapeMain = objShapePart
        GetData(m_objShapeMain)
        GetBOMInformation()
    End Sub

    ''' <summary>
    ''' Entry point for a double-click on a placed bearing; x and Y are not used. The editor is
    ''' opened only after every open dialog of the application has been closed.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim oLic As New IPROMain.IPROLic
        Dim lDaysLeft As Long
        Dim lLicDate As Long
        Dim bLic As Boolean = False
        Dim objICApp As Object = objPart.application
        Dim appIC As interop.ICApiIronCAD.IZBaseApp = Nothing
        ' The application object may expose either of two properties. Each attempt's failure is
        ' swallowed so that the second one can be tried.
        Try
            appIC = objICApp.ZIronCADApp
        Catch exIC As Exception
        End Try
        Try
            If appIC Is Nothing Then appIC = objICApp.ZInovateApp
        Catch exI As Exception
        End Try
        ' The process ID limits the dialog check to windows of this application. While any such
        ' dialog is still open, the double-click does nothing.
        Dim iIC As Integer = appIC.GetProcessID()
        Dim AllDlg As New IPROGetICOpenDialogs.GetICOpenWindows
        If AllDlg.AreAllDialogsClosed(iIC) = False Then
            Exit Sub
        End If
        ' Add-in builds accept a premium or standard add-in licence. Other builds check the
        ' licence file silently and accept only when the date returned minus the remaining days
        ' equals a fixed value.
        If oLic.IsIronCADAddinVersion() = True Then
            oLic.SilentMode = False
            Select Case oLic.VerifyIronCADAddInLicense(appIC)
                Case IPROMain.IPROLic.LicenseAddinType.LIC_PREMIUM, IPROMain.IPROLic.LicenseAddinType.LIC_STANDARD
                    bLic = True
            End Select
        Else
            oLic.SilentMode = True
            lLicDate = oLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lDaysLeft)
            If lLicDate - lDaysLeft <> 15061985 Then
                bLic = False
            Else
                bLic = True
            End If
        End If
        ' The editor opens either way; bLic only decides whether the dialog is marked as expired.
        OpenEditor(objPart, bLic)
    End Sub

    ''' <summary>The double-click after the licence check: the editor on the bearing (returned when it opened).</summary>
    Friend Function OpenEditor(ByVal objPart As Object, ByVal bLic As Boolean) As dlgBearings
        ' Nothing is returned, and no editor is shown, when the shape carries no thrust-bearing
        ' data or its BOM values cannot be read.
        If GetData(objPart) Then
            m_objShapeMain = objPart
            ' LoadData reads the catalogue row for the stored code without rebuilding the
            ' geometry, so the sizes, the <X> data and the '#' entries are current before the
            ' dialog reads them.
            LoadData()
            If GetBOMInformation() Then
                Dim frmBerings As New dlgBearings
                Dim objICAp As Object = objPart.application
                Dim hwndI As Integer = objICAp.hwnd
                ' Wrapping the application's window handle makes the modeless dialog owned by the
                ' application window.
                Dim oWin32Window As New Win32HWNDWrapper(CType(hwndI, IntPtr))
                frmBerings.LicenseExpired = Not bLic
                frmBerings.OnEdit = True
                frmBerings.ComponentToEdit = Me
                frmBerings.PartToEdit = objPart
                frmBerings.Show(oWin32Window)
                Return frmBerings
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds a new bearing under objParent and returns the new shape. Direction is reset to 0 for
    ''' every new component.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        m_iDirection = 0
        If m_iShapeType = 0 Then
            m_objShapeMain = CreatePart(objParent)
        Else
            m_objShapeMain = CreateAssembly(objParent)
        End If
        Create = m_objShapeMain
    End Function

    Private Function CreatePart(ByVal objParent As Object) As Object
        Dim objPartCollection As Object
        Dim objPart As Object
        Dim objSceneUtils As New ICAOCommon.SceneUtils
        objPartCollection = objSceneUtils.GetShapeHistory(objParent)
        ' Adds a new shape of type 3 to the parent's shape history; GetData later reads that type
        ' back as ShapeType 0.
        objPart = objPartCollection.Shapes(CType(3, IronCADCOMInterop.EyeShapeTypes)).Add
        m_objShapeMain = objPart
        CreateInPart(m_objShapeMain)
        objSceneUtils = Nothing
        CreatePart = m_objShapeMain
    End Function

    Private Function CreateAssembly(ByVal objParent As Object) As Object
        Dim objMainPartA As Object
        Dim objCompA As Object
        ' The new assembly shape is added under the first type-2 component of the parent.
        objMainPartA = objParent.Components(CType(2, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)
        objCompA = objMainPartA.Shapes(CType(1, IronCADCOMInterop.EyeShapeTypes)).Add
        m_objShapeMain = objCompA
        CreateInAssembly(m_objShapeMain)
        CreateAssembly = m_objShapeMain
    End Function

    ''' <summary>
    ''' Rebuilds the contents of an assembly shape from its catalogue row and returns the result of
    ''' setBOMInformations. Returns False when the row is not found; the shape is then left with its
    ''' behaviour reset and its contents unchanged.
    ''' </summary>
    Private Function CreateInAssembly(ByRef objShape As Object) As Boolean
        Dim strValues() As String = Nothing
        ' An existing ID is kept, so rebuilding a placed bearing keeps its identity.
        If m_lngCompID = 0 Then m_lngCompID = Utils.GenerateUniqueID()
        Utils.ResetShapeBehavior(objShape)
        m_objShapeMain = objShape
        Dim strDataFilePath As String = ""
        Dim strLibraryFolder As String = ""
        strDataFilePath = Utils.GetLibraryDataFolder(m_iIDNorma)
        strLibraryFolder = Utils.GetLibraryCompFolder(0)
        ' The row path joins the data folder for the norm, the component folder and the data file;
        ' the row is the one for m_strCodice, with its values in m_iUnit.
        If DataUtils.GetComponentData(strDataFilePath & strLibraryFolder & m_strDataFile, m_strCodice, m_iUnit, strValues) Then
            m_strPNData = strValues(strValues.Length - 1).Trim
            Dim indCustOldComp As Integer = 0
            ' Emptied first so that '#' entries from an earlier row do not survive; each match
            ' grows the array by one. Example: row entries '#Seal=Yes' and '#Colour=Blue' become
            ' 'Seal=Yes' and 'Colour=Blue'. Replace removes every '#', not only the leading one.
            ReDim Preserve m_strCustomDataComp(-1)
            For j As Integer = 0 To strValues.Length - 1
                If strValues(j).Trim.StartsWith("#") Then
                    ReDim Preserve m_strCustomDataComp(indCustOldComp)
                    m_strCustomDataComp(indCustOldComp) = strValues(j).Trim.Replace("#", "")
                    indCustOldComp += 1
                End If
            Next
            Utils.SetCustomDataFileData(objShape, m_strCustomDataComp)
            ' The assembly's existing children are found under its first type-2 component and all
            ' of them are deleted before the new solid is built.
            Dim objMainComp As Object = m_objShapeMain.Components(CType(2, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)
            Dim SU As New ICAOCommon.SceneUtils
            Dim objItems As Object = objMainComp.Shapes()
            Dim itemCount As Integer = objItems.Count
            ' Deleting from the highest index down keeps the lower indices valid while items are
            ' removed.
            For iIndex As Integer = itemCount To 1 Step -1
                Dim objItem As Object = objItems.Item(iIndex)
                If objItem IsNot Nothing Then
                    SU.DeleteShape(objItem)
                End If
            Next
            SU = Nothing
            ' True makes CreateComponent rebuild the solid as well as recomputing the sizes that
            ' are used below.
            CreateComponent(strValues, True)
            m_objShapeMain.page.update()
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)
            Dim unit As New ICAOCommon.UnitUtils
            ' m_dblThickness is in millimetres after CreateComponent, so it is converted to scene
            ' units before the TriBall is raised by that amount along z.
            Dim dblHeight As Double = unit.ConvertUnits(m_objShapeMain.page, m_dblThickness, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.IC_INTERNAL_UNITS)
            Utils.SetTriBallPosition(m_objShapeMain, 0, 0, dblHeight)
            CreateInAssembly = setBOMInformations(m_objShapeMain)
        Else

        End If
    End Function

    ''' <summary>
    ''' Same steps as CreateInAssembly, except that the existing children are found through the
    ''' shape history of the part itself.
    ''' </summary>
    Private Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim strValues() As String = Nothing
        If m_lngCompID = 0 Then m_lngCompID = Utils.GenerateUniqueID()
        Utils.ResetShapeBehavior(objShape)
        m_objShapeMain = objShape
        Dim strDataFilePath As String = ""
        Dim strLibraryFolder As String = ""
        strDataFilePath = Utils.GetLibraryDataFolder(m_iIDNorma)
        strLibraryFolder = Utils.GetLibraryCompFolder(0)
        If DataUtils.GetComponentData(strDataFilePath & strLibraryFolder & m_strDataFile, m_strCodice, m_iUnit, strValues) Then
            m_strPNData = strValues(strValues.Length - 1).Trim
            Dim indCustOldComp As Integer = 0
            ReDim Preserve m_strCustomDataComp(-1)
            For j As Integer = 0 To strValues.Length - 1
                If strValues(j).Trim.StartsWith("#") Then
                    ReDim Preserve m_strCustomDataComp(indCustOldComp)
                    m_strCustomDataComp(indCustOldComp) = strValues(j).Trim.Replace("#", "")
                    indCustOldComp += 1
                End If
            Next
            Utils.SetCustomDataFileData(objShape, m_strCustomDataComp)
            Dim SU As Object = New ICAOCommon.SceneUtils
            Dim objMainComp As Object = SU.GetShapeHistory(objShape)
            Dim objItems As Object = objMainComp.Shapes()
            Dim itemCount As Integer = objItems.Count
            For iIndex As Integer = itemCount To 1 Step -1
                Dim objItem As Object = objItems.Item(iIndex)
                If objItem IsNot Nothing Then
                    SU.DeleteShape(objItem)
                End If
            Next
            SU = Nothing
            CreateComponent(strValues, True)
            m_objShapeMain.page.update()
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)
            Dim unit As New ICAOCommon.UnitUtils
            Dim dblHeight As Double = unit.ConvertUnits(m_objShapeMain.page, m_dblThickness, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.IC_INTERNAL_UNITS)
            Utils.SetTriBallPosition(m_objShapeMain, 0, 0, dblHeight)
            CreateInPart = setBOMInformations(m_objShapeMain)
        Else

        End If
    End Function

    ''' <summary>
    ''' Applies the current settings to an existing shape. When the shape's kind no longer matches
    ''' ShapeType, the shape is deleted and recreated under the same parent with its position and
    ''' rotation, and objShape is replaced by the new shape; otherwise the contents are rebuilt in
    ''' place.
    ''' </summary>
    Public Function CreateComponents(ByRef objShape As Object) As Boolean
        Dim SU As New ICAOCommon.SceneUtils
        If objShape.type = CType(3, IronCADCOMInterop.EyeShapeTypes) Then
            If m_iShapeType = 1 Then
                ' The fields are cleared and the interactor reset before the old shape is deleted,
                ' so no reference to the deleted shape is kept.
                m_objShapeMain = Nothing
                m_cIZElement = Nothing
                Utils.ResetInteractor(objShape.page)
                Dim objParent As Object = SU.GetShapeParent(objShape)
                Dim x As Double
                Dim y As Double
                Dim z As Double
                Dim xa As Double
                Dim ya As Double
                Dim za As Double
                Dim axisa As Double
                ' Position and rotation are read before deletion and restored on the replacement
                ' shape.
                Utils.GetShapePosition(objShape, x, y, z)
                Utils.GetShapeRotation(objShape, xa, ya, za, axisa)
                SU.DeleteShape(objShape)
                objShape = CreateAssembly(objParent)
                Utils.SetShapePosition(objShape, x, y, z)
                Utils.SetShapeRotation(objShape, xa, ya, za, axisa)
                ' Returns True here, because the new shape was already fully built by
                ' CreateAssembly.
                CreateComponents = True
                Exit Function
            End If
        Else
            If m_iShapeType = 0 Then
                m_objShapeMain = Nothing
                m_cIZElement = Nothing
                Utils.ResetInteractor(objShape.page)
                Dim objParent As Object = SU.GetShapeParent(objShape)
                Dim x As Double
                Dim y As Double
                Dim z As Double
                Dim xa As Double
                Dim ya As Double
                Dim za As Double
                Dim axisa As Double
                Utils.GetShapePosition(objShape, x, y, z)
                Utils.GetShapeRotation(objShape, xa, ya, za, axisa)
                SU.DeleteShape(objShape)
                objShape = CreatePart(objParent)
                Utils.SetShapePosition(objShape, x, y, z)
                Utils.SetShapeRotation(objShape, xa, ya, za, axisa)
                CreateComponents = True
                Exit Function
            End If
        End If
        ' The kind already matches, so the shape is rebuilt in place and the result of the build
        ' is returned.
        If m_iShapeType = 0 Then
            CreateComponents = CreateInPart(objShape)
        Else
            CreateComponents = CreateInAssembly(objShape)
        End If
    End Function

    ''' <summary>
    ''' Writes the shape name, BOM values, custom properties and stored settings of objShape from
    ''' the current fields and the library templates. Returns True unless a call outside its try
    ''' blocks fails.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim strDataFilePath As String = ""
        Dim strLibraryFolder As String = ""
        strDataFilePath = Utils.GetLibraryDataFolder(m_iIDNorma)
        m_objShapeMain = objShape
        ' A component made for a BOM-only update has not read its catalogue row yet (unit, sizes, PN data).
        If m_iUnit = 0 Then LoadData()
        Dim strPartNName As String = ""
        Dim strINIF As String = Utils.GetLibraryINIFile(0)
        If Not m_iAutoPartNumber = 1 Then
            Dim strDescr As String = ""
            Dim strPartNumberLib As String = ""
            ' Templates are looked up in the library INI for category 2 (the value SetData stores
            ' as bearing) and m_iBearingType. When the lookup fails, part number and description
            ' keep their current values.
            If DataUtils.GetPartNumberAndDescription(strDataFilePath, strINIF, 2, m_iBearingType, strPartNumberLib, strDescr) = True Then
                strPartNumberLib = strPartNumberLib.Trim.Replace(vbTab, "")
                Dim tmpSupplier As String = ""
                Dim tmpSupplierCode As String = ""
                Dim bUseAutoName As Boolean = False
                ' A template 'PN@Name' splits into the part number and a separate shape-name
                ' template. Example: '<C>-<M>@TB <C>' with code 51100 and material 100Cr6 gives
                ' part number '51100-100Cr6' and name 'TB 51100'.
                If strPartNumberLib.Contains("@") Then
                    Dim ar1 As String = "@"
                    Dim aStr1() As String
                    Dim sep1() As Char = ar1.ToCharArray
                    aStr1 = strPartNumberLib.Split(sep1, StringSplitOptions.RemoveEmptyEntries)
                    strPartNumberLib = aStr1(0).Trim
                    bUseAutoName = True
                    strPartNName = aStr1(1).Trim
                    'Supplier Name
                    strPartNName = strPartNName.Replace("<C>", m_strCodice)
                    strPartNName = strPartNName.Replace("<M>", m_strMatCode)
                    strPartNName = strPartNName.Replace("<N>", m_strNorma)
                    strPartNName = strPartNName.Replace("<ND>", m_strNormDescr)
                    strPartNName = strPartNName.Replace("<X>", m_strPNData)
                    ' <Mc> and <Md> are dropped from the name; only the part number and
                    ' description look up the material supplier.
                    strPartNName = strPartNName.Replace("<Mc>", "")
                    strPartNName = strPartNName.Replace("<Md>", "")
                End If
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                    m_strPartNumber = strPartNumberLib
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)
                    ' The material file is read only when a supplier placeholder is present.
                    If m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>") Then
                        DataUtils.GetMaterialInfo(strDataFilePath & strLibraryFolder & m_strFileMaterial, m_strMatCode, tmpSupplier, tmpSupplierCode)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", tmpSupplier)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", tmpSupplierCode)
                    End If
                    'PNPREFIX
                    If bUseAutoName = False Then strPartNName = m_strPartNumber
                    If m_bUsePNPrefix = True Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If
                End If
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                    strDescr = strDescr.Trim.Replace(vbTab, "")
                    m_strDescription = strDescr
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                    m_strDescription = m_strDescription.Replace("<X>", m_strPNData)
                    If m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>") Then
                        ' Reuses the supplier values already looked up for the part number, and
                        ' reads them only if neither value was found.
                        If tmpSupplier = "" And tmpSupplierCode = "" Then
                            DataUtils.GetMaterialInfo(strDataFilePath & strLibraryFolder & m_strFileMaterial, m_strMatCode, tmpSupplier, tmpSupplierCode)
                        End If
                        m_strDescription = m_strDescription.Replace("<Mc>", tmpSupplier)
                        m_strDescription = m_strDescription.Replace("<Md>", tmpSupplierCode)
                    End If
                End If
            End If
        End If
        ' PartNameMode 1 overrides any template name with the description; an empty description
        ' leaves the name unchanged.
        If m_iPartNameMode = 1 Then strPartNName = m_strDescription
        If strPartNName <> "" Then
            If Not m_iPartNameMode = 2 Then
                ' The same name is copied to every linked element of the shape.
                m_objShapeMain.name = strPartNName
                Dim objIZElements As Object = m_objShapeMain.Links
                If Not IsNothing(objIZElements) Then
                    Dim iNIZ As Integer = objIZElements.Count
                    For iiz As Integer = 1 To iNIZ
                        objIZElements.Item(iiz).Name = strPartNName
                    Next
                End If
            End If
        End If
        'Set Part Properties
        Dim izMainElement As interop.ICApiIronCAD.IZElement
        Dim zCustom As interop.ICApiIronCAD.IZCustomPropMgr
        ' The IZElement view is cached for GetBOMInformation and for the density step below;
        ' assemblies and parts take the BOM values through different interfaces.
        izMainElement = Utils.XformShapeToIZElement(m_objShapeMain)
        m_cIZElement = izMainElement
        If izMainElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim iZAsm As interop.ICApiIronCAD.IZAssembly = izMainElement
            iZAsm.BOMDescription = m_strDescription
            iZAsm.BOMPartNumber = m_strPartNumber
            iZAsm.IncludedInBOM = m_bAddToBOM
        Else
            Dim iZPart As interop.ICApiIronCAD.IZPart = izMainElement
            iZPart.BOMDescription = m_strDescription
            iZPart.BOMPartNumber = m_strPartNumber
            iZPart.IncludedInBOM = m_bAddToBOM
        End If
        'Set Custom Properties
        m_strCustomDataComp = Utils.GetCustomDataFileData(m_objShapeMain)
        Try
            ' Reset to 50 empty entries: 0 and 1 hold measure and norm, the library definitions
            ' follow from 2, and the '#' entries are appended after them.
            ReDim Preserve m_tDCustoms(-1)
            ReDim Preserve m_tDCustoms(49)
            Dim iCustomCount As Integer
            zCustom = m_cIZElement.CustomProps(True)
            'REMOVE ALL
            Try
                Dim i As Integer
                For i = zCustom.Count - 1 To 0 Step -1
                    zCustom.RemoveAt(i)
                Next i
            Catch ex As Exception
            End Try
            zCustom.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
            zCustom.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)
            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MEASURE
            m_tDCustoms(0).strValue = m_strCodice
            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_NORME
            m_tDCustoms(1).strValue = m_strNorma
            iCustomCount = 2
            ' Placeholders are filled in each non-empty library value from index 2 on, and
            ' iCustomCount counts them so the '#' entries land after the last one. Supplier
            ' placeholders become empty here.
            If DataUtils.GetCustomDefined(strDataFilePath, strINIF, 2, m_iBearingType, m_tDCustoms, iCustomCount) Then
                For cc As Integer = 2 To m_tDCustoms.Length - 1
                    If Not m_tDCustoms(cc).strValue = "" Then
                        m_tDCustoms(cc).strValue = m_tDCustoms(cc).strValue.Replace("<C>", m_strCodice)
                        m_tDCustoms(cc).strValue = m_tDCustoms(cc).strValue.Replace("<M>", m_strMatCode)
                        m_tDCustoms(cc).strValue = m_tDCustoms(cc).strValue.Replace("<N>", m_strNorma)
                        m_tDCustoms(cc).strValue = m_tDCustoms(cc).strValue.Replace("<ND>", m_strNormDescr)
                        m_tDCustoms(cc).strValue = m_tDCustoms(cc).strValue.Replace("<X>", m_strPNData)
                        m_tDCustoms(cc).strValue = m_tDCustoms(cc).strValue.Replace("<Mc>", "")
                        m_tDCustoms(cc).strValue = m_tDCustoms(cc).strValue.Replace("<Md>", "")
                        iCustomCount += 1
                    End If
                Next
            End If
            If Not m_tDCustoms Is Nothing Then
                If m_tDCustoms.Length > 0 Then
                    Dim ii As Integer
                    For ii = 0 To m_tDCustoms.Length - 1
                        ' Measure and norm were already added above and length is excluded, so
                        ' none of them is added twice; entries with an empty title or value are
                        ' skipped.
                        If Not m_tDCustoms(ii).strTitle = My.Resources.CUSTOM_MEASURE And Not m_tDCustoms(ii).strTitle = My.Resources.CUSTOM_NORME And Not m_tDCustoms(ii).strTitle = My.Resources.CUSTOM_LENGTH Then
                            If Not m_tDCustoms(ii).strTitle = "" And Not m_tDCustoms(ii).strValue = "" Then
                                zCustom.AddCustomProp(m_tDCustoms(ii).strTitle, m_tDCustoms(ii).strValue, True)
                            End If
                        End If
                    Next
                    If Not m_strCustomDataComp Is Nothing Then
                        If m_strCustomDataComp.Length > 0 Then
                            For ic As Integer = 0 To m_strCustomDataComp.Length - 1
                                If Not m_strCustomDataComp(ic) = "" Then
                                    ' Only 'Title=Value' with both parts non-empty is kept.
                                    ' Example: 'Seal=Yes' gives title 'Seal' and value 'Yes',
                                    ' while 'Seal=' is skipped; for 'A=B=C' only 'B' is kept as
                                    ' the value.
                                    Dim pCDefin() As String = m_strCustomDataComp(ic).Split("="c)
                                    If pCDefin.Length > 1 Then
                                        If Not pCDefin(0) = "" And Not pCDefin(1) = "" Then
                                            ' The write position follows the library entries. If
                                            ' there are more entries than the 50 slots, the
                                            ' exception ends the custom step and the properties
                                            ' added so far remain.
                                            m_tDCustoms(iCustomCount).strTitle = pCDefin(0).Trim
                                            m_tDCustoms(iCustomCount).strValue = pCDefin(1).Trim
                                            zCustom.AddCustomProp(pCDefin(0).Trim, pCDefin(1).Trim, True)
                                            iCustomCount += 1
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
        'Other Parameters
        SetData(m_objShapeMain)
        m_objShapeMain.AuthoredState = m_bAuthoredState
        ' Mass density 7800 (DENSITY × 1000) is set on parts only. A failure is ignored.
        If Not m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Try
                Dim iZPP As interop.ICApiIronCAD.IZPartProperty = izMainElement
                iZPP.MassDensity = DENSITY * 1000
            Catch ex As Exception
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Converts bore, outside diameter and thickness from row fields 1 to 3 in m_iUnit to
    ''' millimetres. With bUpdateGeometry it also completes the dimension set from the bearing
    ''' standard, converts it to scene units and builds the solid, passing row field 8 as an
    ''' integer. Types outside 1 to 4 change nothing.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)
        Dim dblDimension() As Double = Nothing
        Dim dblDimenForUpdate() As Double = Nothing
        Dim oBearingStd As New ICAOStandard.BearingStandards
        ' The standard object is set for thrust bearings before each case sets its own Bearing
        ' value.
        oBearingStd.TypeOfBearing = ICAOStandard.BearingStandards.BearingTypes.BearingThrust
        Dim SU As New ICAOCommon.UnitUtils
        Select Case m_iBearingType
            Case 1
                ' Val reads a leading number with a period as decimal sign and gives 0 for text
                ' without one, so an empty outside diameter or thickness becomes 0, which
                ' GetBearingDimensions replaces from the standard.
                m_dblBoreDiameter = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                m_dblOutsideDiameter = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                m_dblThickness = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                If bUpdateGeometry Then
                    oBearingStd.Bearing = 1
                    GetBearingDimensions(dblDimension, oBearingStd)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimenForUpdate)
                    ' Index 0 of the converted array is not used; the type 1 builder takes entries
                    ' 1 to 7.
                    BearingsThrust.CreateTA(m_objShapeMain, dblDimenForUpdate(1), dblDimenForUpdate(2), dblDimenForUpdate(3), dblDimenForUpdate(4), dblDimenForUpdate(5), dblDimenForUpdate(6), dblDimenForUpdate(7), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))
                End If
            Case 2
                m_dblBoreDiameter = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                m_dblOutsideDiameter = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                m_dblThickness = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                If bUpdateGeometry Then
                    oBearingStd.Bearing = 2
                    GetBearingDimensions(dblDimension, oBearingStd)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimenForUpdate)
                    ' Type 2 has one more dimension and passes entries 1 to 8.
                    BearingsThrust.CreateTDA(m_objShapeMain, dblDimenForUpdate(1), dblDimenForUpdate(2), dblDimenForUpdate(3), dblDimenForUpdate(4), dblDimenForUpdate(5), dblDimenForUpdate(6), dblDimenForUpdate(7), dblDimenForUpdate(8), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))
                End If
            Case 3
                m_dblBoreDiameter = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                m_dblOutsideDiameter = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                m_dblThickness = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                If bUpdateGeometry Then
                    oBearingStd.Bearing = 3
                    GetBearingDimensions(dblDimension, oBearingStd)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimenForUpdate)
                    BearingsThrust.CreateTP(m_objShapeMain, dblDimenForUpdate(1), dblDimenForUpdate(2), dblDimenForUpdate(3), dblDimenForUpdate(4), dblDimenForUpdate(5), dblDimenForUpdate(6), dblDimenForUpdate(7), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))
                End If
            Case 4
                m_dblBoreDiameter = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                m_dblOutsideDiameter = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                m_dblThickness = SU.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS)
                If bUpdateGeometry Then
                    oBearingStd.Bearing = 4
                    GetBearingDimensions(dblDimension, oBearingStd)
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblDimenForUpdate)
                    ' Type 4 passes entries 1 to 10.
                    BearingsThrust.CreateTS(m_objShapeMain, dblDimenForUpdate(1), dblDimenForUpdate(2), dblDimenForUpdate(3), dblDimenForUpdate(4), dblDimenForUpdate(5), dblDimenForUpdate(6), dblDimenForUpdate(7), dblDimenForUpdate(8), dblDimenForUpdate(9), dblDimenForUpdate(10), m_bIsFullDetailed, m_iShapeType, CInt(Val(strValues(8))))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fills dblDimensions from index 1: bore, outside diameter and thickness, then the values for
    ''' the bearing type looked up in the standard table. Bore and, when known, outside diameter and
    ''' thickness are set on the standard before any lookup.
    ''' </summary>
    Private Sub GetBearingDimensions(ByRef dblDimensions() As Double, ByVal cBearingStandard As ICAOStandard.BearingStandards)
        Dim bVal As Boolean
        ' The table is loaded before any size is set on the standard or read from it.
        cBearingStandard.SetDimensionsTable()
        If m_iBearingType = 1 Or m_iBearingType = 2 Or m_iBearingType = 3 Or m_iBearingType = 4 Then
            ReDim dblDimensions(4)
            'Need in final drawing for outside dia. If the OD
            'value = 0, then check to see if in bearing
            'standards. If not in standards, then just pass
            'a value for OD as BearID value.
            cBearingStandard.BoreDiameter = m_dblBoreDiameter
            dblDimensions(1) = m_dblBoreDiameter
            ' A non-positive outside diameter is set to 0 on the standard, and then both the
            ' outside diameter and the thickness come from the table, even when the row gave a
            ' thickness.
            If m_dblOutsideDiameter > 0 Then
                cBearingStandard.OutsideDiameter = m_dblOutsideDiameter
                dblDimensions(2) = m_dblOutsideDiameter
                'Need in final drawing for outside dia. If the OD
                'value = 0, then check to see if in bearing
                'standards. If not in standards, then just pass
                'a value for OD as BearOD value.
                If m_dblThickness > 0 Then
                    ' With a known outside diameter, thickness is taken from the row when
                    ' positive; otherwise it is looked up with Thickness set to 0.
                    cBearingStandard.Thickness = m_dblThickness
                    dblDimensions(3) = m_dblThickness
                Else
                    cBearingStandard.Thickness = 0
                    dblDimensions(3) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionThickness, bVal)
                End If
            Else
                cBearingStandard.OutsideDiameter = 0
                dblDimensions(2) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionDiameter2, bVal)
                dblDimensions(3) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionThickness, bVal)
            End If

        End If
        ' ReDim Preserve keeps entries 1 to 3, and each type adds its own entries from 4. Types 1
        ' and 3 size the array up to index 8, type 2 up to 9 and type 4 up to 11, one or more
        ' slots beyond what the builders read.
        If m_iBearingType = 1 Then
            ReDim Preserve dblDimensions(8)
            dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionRaceDiameterInner, bVal)
            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionRaceDiameterOuter, bVal)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionBallDiameter, bVal)
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionBallsPerRow, bVal)
        End If
        If m_iBearingType = 2 Then
            ReDim Preserve dblDimensions(9)
            dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionRaceDiameterOuter, bVal)
            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionPitch, bVal)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionBallDiameter, bVal)
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionPitchSeparation, bVal)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionBallsPerRow, bVal)
        End If
        If m_iBearingType = 3 Then
            ReDim Preserve dblDimensions(8)
            dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionBoreDiameterLarge, bVal)
            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionPitch, bVal)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionDiameter1, bVal)
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionBallDiameter, bVal)
        End If
        If m_iBearingType = 4 Then
            ReDim Preserve dblDimensions(11)
            dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionRaceDiameterOuter, bVal)
            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionRaceDiameterInner, bVal)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionBallDiameterTwo, bVal)
            dblDimensions(7) = cBearingStandard.GetDimension(CType(24, ICAOStandard.BearingStandards.BearingDimensions), bVal)
            dblDimensions(8) = cBearingStandard.GetDimension(CType(25, ICAOStandard.BearingStandards.BearingDimensions), bVal)
            dblDimensions(9) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionBallDiameter, bVal)
            dblDimensions(10) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BearingDimensionPartNumbersPerBearing, bVal)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the catalogue row for the current code, refreshes the '#' entries on the shape and
    ''' recomputes the sizes without rebuilding the geometry. m_objShapeMain must be set, since it
    ''' holds the stored entries and gives the page for unit conversion. A missing row leaves every
    ''' field as it was.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim strValues() As String = Nothing
        Dim strDataFilePath As String = ""
        Dim strLibraryFolder As String = ""
        strDataFilePath = Utils.GetLibraryDataFolder(m_iIDNorma)
        strLibraryFolder = Utils.GetLibraryCompFolder(0)
        If DataUtils.GetComponentData(strDataFilePath & strLibraryFolder & m_strDataFile, m_strCodice, m_iUnit, strValues) Then
            m_strPNData = strValues(strValues.Length - 1).Trim
            Dim indCustOldComp As Integer = 0
            ReDim Preserve m_strCustomDataComp(-1)
            For j As Integer = 0 To strValues.Length - 1
                If strValues(j).Trim.StartsWith("#") Then
                    ReDim Preserve m_strCustomDataComp(indCustOldComp)
                    m_strCustomDataComp(indCustOldComp) = strValues(j).Trim.Replace("#", "")
                    indCustOldComp += 1
                End If
            Next
            Utils.SetCustomDataFileData(m_objShapeMain, m_strCustomDataComp)
            CreateComponent(strValues, False)
        Else

        End If
    End Function

    ''' <summary>
    ''' Loads the BOM description, part number, inclusion flag and all custom properties from the
    ''' current shape into the fields. Returns True on success and False when any call throws,
    ''' keeping whatever was read before the failure.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Try
            Dim IZElem As interop.ICApiIronCAD.IZElement
            Dim iZCustom As interop.ICApiIronCAD.IZCustomPropMgr
            IZElem = Utils.XformShapeToIZElement(m_objShapeMain)
            m_cIZElement = IZElem
            'Part properties
            If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim iZAsm As interop.ICApiIronCAD.IZAssembly = m_cIZElement
                m_strDescription = iZAsm.BOMDescription
                m_strPartNumber = iZAsm.BOMPartNumber
                m_bAddToBOM = iZAsm.IncludedInBOM
            Else
                Dim iZPart As interop.ICApiIronCAD.IZPart = m_cIZElement
                m_strDescription = iZPart.BOMDescription
                m_strPartNumber = iZPart.BOMPartNumber
                m_bAddToBOM = iZPart.IncludedInBOM
            End If
            iZCustom = IZElem.CustomProps(True)
            ' 26 entries by default; with more than 25 properties the array gets Count + 6.
            ' Example: 30 properties give 36 entries, of which 0 to 29 are filled.
            ReDim m_tDCustoms(25)
            If iZCustom.Count > 25 Then ReDim m_tDCustoms(iZCustom.Count + 5)
            For ind As Integer = 0 To iZCustom.Count - 1
                Dim strTitle As String = ""
                Dim ValueCust As Object = Nothing
                iZCustom.GetAt(ind, strTitle, ValueCust)
                m_tDCustoms(ind).strTitle = strTitle
                ' A property whose value is Nothing is stored as an empty string.
                m_tDCustoms(ind).strValue = If(ValueCust Is Nothing, "", ValueCust.ToString)
            Next
            GetBOMInformation = True
        Catch ex As Exception
            GoTo errGetBom
        End Try
errGetBom:
    End Function

    ''' <summary>
    ''' Stores the settings in the shape's first variable component (type 34), adding one when there
    ''' is none. Text values go to variable kind 2 and numbers to kind 1, and each slot index must
    ''' match the one GetData reads. Thickness and the '#' entries are not stored here.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim objVariable As Object
        If objShape.Components(CType(34, IronCADCOMInterop.EyeShapeComponentTypes)).Count = 0 Then
            objVariable = objShape.Components(CType(34, IronCADCOMInterop.EyeShapeComponentTypes)).Add
        Else
            objVariable = objShape.Components(CType(34, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)
        End If
        ' Text slots 0 and 1 together with number slot 0 form the signature that GetData checks.
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 0).value = "IronPRO"
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 1).value = "IPThrustBearing"
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 2).value = m_strDesCode
        objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 0).value = 2 'Bearing
        objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 1).value = m_iBearingType
        objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 2).value = CDbl(m_lngCompID)
        objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 3).value = m_iPartNameMode
        objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 4).value = m_iAutoPartNumber
        objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 5).value = m_iIDNorma
        ' Diameters are stored as text with a period decimal sign so that Val in GetData reads
        ' them back under any culture. Example: 12,5 under a comma culture is stored as '12.5' and
        ' read back as 12.5; without the replace Val would give 12.
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 7).value = m_dblBoreDiameter.ToString.Replace(",", ".")
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 8).value = m_dblOutsideDiameter.ToString.Replace(",", ".")
        ' CInt(True) is -1 in Visual Basic, so the flag is stored as -1 or 0, and GetData turns
        ' any non-zero value back into True.
        objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 10).value = CInt(m_bIsFullDetailed)
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 13).value = m_strNorma
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 14).value = m_strCodice
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 15).value = m_strDataFile
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 16).value = m_strMatCode
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 17).value = m_strFileMaterial
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 18).value = m_strNormDescr
        objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 47).value = CInt(m_bUsePNPrefix)
        objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 47).value = m_strPNPrefix
        objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 50).value = m_iUnit
    End Sub

    ''' <summary>
    ''' Loads the fields and returns True only when the shape's first variable component carries the
    ''' thrust-bearing signature written by SetData; otherwise nothing changes and False is
    ''' returned.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        Dim bRead1 As Boolean
        Dim objVariable As Object
        If objShape.Components(CType(34, IronCADCOMInterop.EyeShapeComponentTypes)).Count > 0 Then
            objVariable = objShape.Components(CType(34, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)
            If objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 1).Value = "IPThrustBearing" And objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 0).Value = 2 Then
                m_strDesCode = objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 2).Value
                m_iBearingType = objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 1).Value
                m_lngCompID = objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 2).Value
                m_iIDNorma = objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 5).Value
                m_iAutoPartNumber = objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 4).Value
                m_iPartNameMode = objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 3).Value
                m_dblBoreDiameter = Val(objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 7).value)
                m_dblOutsideDiameter = Val(objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 8).value)
                m_bIsFullDetailed = objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 10).Value
                m_strNorma = objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 13).value
                m_strCodice = objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 14).value
                m_strDataFile = objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 15).value
                m_strMatCode = objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 16).value
                m_strFileMaterial = objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 17).value
                m_strNormDescr = objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 18).value
                m_bUsePNPrefix = objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 47).value
                m_strPNPrefix = objVariable.Variable(CType(2, IronCADCOMInterop.EyeVariableComponentVariables), 47).value
                m_iUnit = objVariable.Variable(CType(1, IronCADCOMInterop.EyeVariableComponentVariables), 50).value
                ' Shapes stored without a unit fall back to millimetres, so a row read after this
                ' is converted from millimetres.
                If m_iUnit = 0 Then m_iUnit = ICAOCommon.UnitUtils.ICUnit.IC_MILLIMETERS
                m_bAuthoredState = objShape.AuthoredState
                ' Shape type 3, which CreatePart adds, is the part form; any other type is treated
                ' as an assembly.
                If objShape.type = CType(3, IronCADCOMInterop.EyeShapeTypes) Then
                    m_iShapeType = 0
                Else
                    m_iShapeType = 1
                End If
                bRead1 = True
            End If
        End If
        GetData = bRead1
    End Function

    ''' <summary>
    ''' Copies the element's custom properties into m_tDCustoms at indices 1 to Count, leaving index
    ''' 0 empty.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Boolean
        Dim strTitle As String = ""
        Dim strValue As String = ""
        Dim iZCustom As interop.ICApiIronCAD.IZCustomPropMgr
        iZCustom = cIZElem.CustomProps(True)
        ReDim m_tDCustoms(iZCustom.Count)
        For iCustom As Integer = 1 To iZCustom.Count
            iZCustom.GetAt(iCustom, strTitle, strValue)
            m_tDCustoms(iCustom).strTitle = strTitle
            m_tDCustoms(iCustom).strValue = strValue
        Next iCustom
    End Function

End Class
