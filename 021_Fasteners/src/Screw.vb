' Represents a screw fastener placed in a CAD scene. Its size, standard, code, material, BOM and
' hole settings are kept in fields that the constructors and the editing entry points fill from
' the shape through GetData, LoadData and GetBOMInformation. Create adds a new compound shape
' under a parent and builds it with CreateInPart. PreUpdate runs when the shape changes: it
' reloads the data, answers a resized Body by looking up the matching length in the component's
' data file and reshaping it, and answers the IPROCode and IPROLen parameters. DblClick checks the
' licence and that no host dialogs are open, then OpenEditor shows the editing dialog.
Option Explicit On
Imports System.Runtime.InteropServices

<Guid("32DEF6DE-00BA-11D5-85CD-00E08110F9CF"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("Fasteners.Screw")> _
Partial Public Class Screw
    Inherits ICAOCommon.IC2DProjectedThreads
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Declarations
    Private m_iScrewType As Screw.ScrewTypes
    ''' <summary>
    ''' Read through Diameter and passed to UpdateGamboVite together with the length; nothing here
    ''' converts its unit.
    ''' </summary>
    Private m_dblD As Double
    ''' <summary>
    ''' Screw length in scene page units: PreUpdate writes it through ConvertToSceneUnit, and Length
    ''' converts it back to m_iUnit when read.
    ''' </summary>
    Private m_dblL As Double
    ''' <summary>
    ''' Exposed read-only as HeadLength; nothing in this file writes it.
    ''' </summary>
    Private m_dblK As Double
    Private m_dblDw As Double
    Private m_dblC As Double
    ''' <summary>
    ''' Set from field 3 of the data-file row in PreUpdate and passed with the length to
    ''' UpdateGamboVite.
    ''' </summary>
    Private m_dblA As Double
    Private m_dblS As Double
    Private m_dblE As Double
    Private m_dblP As Double
    Private m_dblV1 As Double
    Private m_dblV2 As Double
    Private m_dblV3 As Double
    Private m_dblV4 As Double
    Private m_dblDepthHole As Double
    ''' <summary>
    ''' Zero counts as no ID yet; Create assigns one through GenerateUniqueID.
    ''' </summary>
    Private m_lngCompID As Long
    ''' <summary>
    ''' Chooses the library data folder through GetLibraryDataFolder when PreUpdate looks up
    ''' lengths.
    ''' </summary>
    Private m_iIDNorma As Integer
    Private m_strNorma As String
    Private m_strNormDescr As String
    ''' <summary>
    ''' Key of the screw size in the data file, such as "M8"; PreUpdate rebuilds the part when the
    ''' IPROCode parameter gives a different one.
    ''' </summary>
    Private m_strCodice As String
    Private m_strMatCode As String
    ''' <summary>
    ''' File name appended to the library data folder and component folder to form the path
    ''' GetComponentData reads.
    ''' </summary>
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    Private m_strDesCode As String
    Private m_strPNData As String
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    Private m_iAutoPartNumber As Integer
    Private m_iPartNameMode As Integer
    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' The data-file row entries that start with "#", stripped of the "#". Each length lookup
    ''' refills it, and SetCustomDataFileData writes it to the part.
    ''' </summary>
    Private m_strCustomDataComp() As String
    Private m_iHoleStart As Integer
    Private m_iHoleInter As Integer
    Private m_iHoleLast As Integer
    Private m_bHoleLenAsScrew As Boolean
    Private m_iHoleTollID1 As Integer
    Private m_iHoleTollID2 As Integer
    Private m_iHoleTollID3 As Integer
    Private m_dblDensity As Double
    Private m_strTexture As String
    Private m_lDwgTransferFlags As Long
    Private m_strCallout As String

    'Object
    Private m_objShapePart As Object
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    Private m_bOnUpdateByTriball As Boolean
    ''' <summary>
    ''' Unit of the data tables; while it is zero, Length falls back to 1.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit

#Region "Constructors"
    ''' <summary>
    ''' Leaves every field at its default, so a caller sets properties and calls Create to obtain a
    ''' shape.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Reads the part's stored data into the fields; unlike the overload that takes the element
    ''' first, it does not read BOM information.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object, ByVal cIZElement As interop.ICApiIronCAD.IZElement)
        m_objShapePart = objShapePart
        m_cIZElement = cIZElement
        GetData(m_objShapePart)
        LoadData()
    End Sub
    ''' <summary>
    ''' Same as the other two-argument constructor, with the arguments swapped and BOM information
    ''' also read.
    ''' </summary>
    Public Sub New(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal objShapePart As Object)
        m_objShapePart = objShapePart
        m_cIZElement = cIZElement
        GetData(m_objShapePart)
        LoadData()
        GetBOMInformation()
    End Sub
    ''' <summary>
    ''' Nothing, or a shape whose data GetData can't read, leaves an empty object. Any exception is
    ''' swallowed, so a failure in LoadData or GetBOMInformation leaves the fields partly filled.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        Try
            If objShapePart Is Nothing Then Exit Sub
            m_objShapePart = objShapePart
            If GetData(m_objShapePart) = True Then
                LoadData()
                GetBOMInformation()
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Properties"
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal RHS As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = RHS
        End Set
    End Property
    Public Property HoleLengthAsScrew() As Boolean
        Get
            Return m_bHoleLenAsScrew
        End Get
        Set(ByVal Value As Boolean)
            m_bHoleLenAsScrew = Value
        End Set
    End Property
    Public Property HoleTypeFirst() As Integer
        Get
            Return m_iHoleStart
        End Get
        Set(ByVal Value As Integer)
            m_iHoleStart = Value
        End Set
    End Property
    Public Property HoleTypeMiddle() As Integer
        Get
            Return m_iHoleInter
        End Get
        Set(ByVal Value As Integer)
            m_iHoleInter = Value
        End Set
    End Property
    Public Property HoleTypeLast() As Integer
        Get
            Return m_iHoleLast
        End Get
        Set(ByVal Value As Integer)
            m_iHoleLast = Value
        End Set
    End Property
    Public Property HoleTollID1() As Integer
        Get
            Return m_iHoleTollID1
        End Get
        Set(ByVal Value As Integer)
            m_iHoleTollID1 = Value
        End Set
    End Property
    Public Property HoleTollID2() As Integer
        Get
            Return m_iHoleTollID2
        End Get
        Set(ByVal Value As Integer)
            m_iHoleTollID2 = Value
        End Set
    End Property
    Public Property HoleTollID3() As Integer
        Get
            Return m_iHoleTollID3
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
            Return m_dblDensity
        End Get
        Set(ByVal Value As Double)
            ' Zero or negative values are ignored and the previous density is kept.
            If Value > 0 Then m_dblDensity = Value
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
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property
    Public Property IDTypeComponent() As Integer
        Get
            IDTypeComponent = m_iScrewType
        End Get
        Set(ByVal Value As Integer)
            m_iScrewType = Value
        End Set
    End Property
    Public Property Length() As Double
        Get
            ' A zero unit is replaced by 1 before converting, and the replacement stays in the
            ' field.
            If m_iUnit = Nothing Then m_iUnit = 1
            ' Converts the stored page-unit length to m_iUnit. The setter stores its value
            ' unconverted, so it takes page units.
            Length = ConvertFromPageUnitToUnit(m_objShapePart.Page, m_dblL, m_iUnit)
        End Get
        Set(ByVal Value As Double)
            m_dblL = Value
        End Set
    End Property
    Public Property Diameter() As Double
        Get
            Diameter = m_dblD
        End Get
        Set(ByVal Value As Double)
            m_dblD = Value
        End Set
    End Property
    Public ReadOnly Property HeadLength() As Double
        Get
            HeadLength = m_dblK
        End Get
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
    Public ReadOnly Property [Type]() As String
        Get
            [Type] = "Screw"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Runs when the shape is updated in the scene. Both GetData and GetBOMInformation must
    ''' succeed, or nothing else happens. The shape becomes this object's part before BOM
    ''' information is read.
    ''' </summary>
    Public Sub PreUpdate(ByVal objShape As Object)
        Dim cBody As Object = Nothing
        ' Read once at the start, so the whole update sees the same state of the Alt key.
        Dim bAltKey As Boolean = My.Computer.Keyboard.AltKeyDown
        If GetData(objShape) = False Then Exit Sub
        'Wire the part
        m_objShapePart = objShape
        If GetBOMInformation() = False Then Exit Sub
        LoadData()
        ' Walks the shapes of the part's first history component looking for the one named "Body".
        ' The Exit For below ends the loop after the first Body, whether or not it was resized.
        Dim hHoles As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory)
        Dim hHole As Object = hHoles.Item(1).Shapes
        Dim Cnt As Integer = hHole.Count
        For i As Integer = 1 To Cnt
            cBody = hHole.Item(i)
            If cBody.Name <> "Body" Then Continue For
            Dim cB As Object = cBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSizeBox).Item(1)
            ' A height given by an expression returns from the whole method, so the parameter
            ' handling below is skipped too.
            If cB.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.triHeight).Expression <> "" Then Exit Sub
            ' The height and the length are compared in the table's unit (the scene's are page units).
            Dim dblH As Double = ConvertFromPageUnitToUnit(objShape.Page, cB.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.triHeight).Value, m_iUnit)
            ' Changes of 0.1 (table units) or less are ignored. A height of 40.05 against a stored
            ' length of 40 leaves the screw as it is.
            If Math.Abs(dblH - ConvertFromPageUnitToUnit(objShape.Page, m_dblL, m_iUnit)) > 0.1 Then
                Dim cSLength As String() = Nothing
                Dim sPath As String = ""
                Dim sFolder As String = ""
                ' The data folder is chosen by standard ID, plus component folder 1; the parameter
                ' path below uses folder 0 for the same kind of lookup.
                sPath = GetLibraryDataFolder(m_iIDNorma)
                sFolder = GetLibraryCompFolder(1)
                ' The height is truncated before the lookup, so a 40.7 height searches for length
                ' 40.
                If DataUtils.GetComponentData(sPath & sFolder & m_strDataFile, m_strCodice, Int(dblH), m_iUnit, cSLength) Then
                    Dim iC As Integer = 0
                    ReDim m_strCustomDataComp(-1)
                    For iLen As Integer = 0 To cSLength.Length - 1
                        ' Entries starting with "#" become the custom data, in row order. The
                        ' array is emptied first so values from an earlier lookup don't remain.
                        If cSLength(iLen).Trim.StartsWith("#") = True Then
                            ReDim Preserve m_strCustomDataComp(iC)
                            m_strCustomDataComp(iC) = cSLength(iLen).Trim.Replace("#", "")
                            iC += 1
                        End If
                    Next
                    SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)
                    ' Fields 3 and 2 of the row hold values in m_iUnit and are converted to page
                    ' units before they are stored.
                    m_dblA = ConvertToSceneUnit(objShape.Page, Val(cSLength(3)), m_iUnit)
                    m_dblL = ConvertToSceneUnit(objShape.Page, Val(cSLength(2)), m_iUnit)
                    ' With Alt held at the start, the truncated dragged height becomes the length
                    ' in place of the table's value; a height of 40.7 gives 40.
                    If bAltKey = True Then
                        m_dblL = ConvertToSceneUnit(objShape.Page, Int(dblH), m_iUnit)
                    End If
                    GeometryUtils.UpdateGamboVite(cBody, m_dblD, m_dblL, m_dblA, m_dblP)
                End If


                ' Whether or not the lookup succeeded, the licence is checked. An add-in build
                ' asks the host for the licence type and accepts two of its types. Otherwise the
                ' licence file in the application folder is verified, and the difference of the
                ' two returned numbers must equal a fixed constant.
                Dim iplicens As New IPROMain.IPROLic
                Dim l1, l2 As Long
                Dim bValidLicense As Boolean = False
                Dim objApp As Object = objShape.application
                Dim obApp As interop.ICApiIronCAD.IZBaseApp = Nothing
                ' The base application object is tried first through ZIronCADApp and then through
                ' ZInovateApp, and each failure is swallowed.
                Try : obApp = objApp.ZIronCADApp : Catch ex As Exception : End Try
                Try
                    If obApp Is Nothing Then obApp = objApp.ZInovateApp
                Catch ex As Exception
                End Try
                If iplicens.IsIronCADAddinVersion Then
                    iplicens.SilentMode = False
                    Select Case iplicens.VerifyIronCADAddInLicense(obApp)
                        Case IPROMain.IPROLic.LicenseAddinType.PowerPLus
                            bValidLicense = True
                        Case IPROMain.IPROLic.LicenseAddinType.ProPro
                            bValidLicense = True
                    End Select
                Else
                    iplicens.SilentMode = True
                    l1 = iplicens.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", l2)
                    If (l1 - l2) <> 15061985 Then
                        bValidLicense = False
                    Else
                        bValidLicense = True
                    End If
                End If
                iplicens = Nothing
                ' With a valid licence, the dialog shows the new length, and the BOM information
                ' is written after it closes; otherwise the basic-mode dialog is shown.
                If bValidLicense = True Then
                    Dim dlg As New dlgInfoLen
                    dlg.lblLenValue.Text = m_dblL.ToString
                    dlg.ShowDialog()
                    setBOMInformations(m_objShapePart)
                    dlg = Nothing
                Else
                    Dim dlg As New dlgToolInBasicMode
                    dlg.ShowDialog()
                    dlg = Nothing
                End If

            End If
            Exit For
        Next

        ' The part's first parameters component, if there is one, may carry IPROCode (a diameter)
        ' and IPROLen (a length).
        If m_objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triParameters).Count > 0 Then
            Dim cParams As Object = m_objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triParameters).Item(1)
            If cParams.NumberOfParameters > 0 Then
                Dim sIPROCode As String = ""
                Dim iIPROCodeDiameter As Double = 0
                Dim dblIPROLen As Double = 0
                For iInt As Integer = 1 To cParams.NumberOfParameters
                    Dim lParID As Long = cParams.GetParameterAt(iInt)
                    Dim sParName As String = cParams.ParameterName(lParID)
                    If sParName = "IPROCode" Then
                        iIPROCodeDiameter = cParams.ParameterValue(lParID)
                        ' A diameter of 8 gives the code "M8" (2.5 gives "M2.5"), which is
                        ' compared with the stored code.
                        sIPROCode = "M" & iIPROCodeDiameter.ToString.Replace(",", ".")
                    End If
                    ' Both names are checked for each parameter, so their order in the component
                    ' doesn't matter; a later duplicate overwrites an earlier one.
                    sParName = cParams.ParameterName(lParID)
                    If sParName = "IPROLen" Then
                        dblIPROLen = cParams.ParameterValue(lParID)
                    End If
                Next
                ' A positive diameter takes precedence. IPROLen is then used only when the code
                ' changed, and CreateInPart rebuilds the part.
                If iIPROCodeDiameter > 0 Then
                    If sIPROCode <> m_strCodice Then
                        m_strCodice = sIPROCode
                        ' The parameter value is stored as it is, without ConvertToSceneUnit.
                        m_dblL = dblIPROLen
                        CreateInPart(m_objShapePart)
                    End If
                    'Len
                Else
                    ' Without a diameter, a positive IPROLen is looked up as a length for the
                    ' current code. This works like a dragged height, but the value is not
                    ' truncated and component folder 0 is used.
                    If dblIPROLen > 0 Then
                        Dim cSLength As String() = Nothing
                        Dim sPath As String = ""
                        Dim sFolder As String = ""
                        sPath = GetLibraryDataFolder(m_iIDNorma)
                        sFolder = GetLibraryCompFolder(0)
                        If DataUtils.GetComponentData(sPath & sFolder & m_strDataFile, m_strCodice, dblIPROLen, m_iUnit, cSLength) Then
                            m_dblA = ConvertToSceneUnit(objShape.Page, Val(cSLength(3)), m_iUnit)
                            m_dblL = ConvertToSceneUnit(objShape.Page, Val(cSLength(2)), m_iUnit)
                            Dim iC As Integer = 0
                            ReDim m_strCustomDataComp(-1)
                            For iLen As Integer = 0 To cSLength.Length - 1
                                If cSLength(iLen).Trim.StartsWith("#") = True Then
                                    ReDim Preserve m_strCustomDataComp(iC)
                                    m_strCustomDataComp(iC) = cSLength(iLen).Trim.Replace("#", "")
                                    iC += 1
                                End If
                            Next
                            SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)
                            ' cBody is the shape the loop above stopped on.
                            GeometryUtils.UpdateGamboVite(cBody, m_dblD, m_dblL, m_dblA, m_dblP)
                        End If
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' x and Y are not used. Nothing happens while any host dialog of the application's process is
    ''' open. The licence check matches the one in PreUpdate, and its result goes to OpenEditor.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

        Dim iplicens As New IPROMain.IPROLic
        Dim l1, l2 As Long
        Dim bValidLicense As Boolean = False
        Dim objApp As Object = objPart.application
        Dim obApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try : obApp = objApp.ZIronCADApp : Catch ex As Exception : End Try
        Try
            If obApp Is Nothing Then obApp = objApp.ZInovateApp
        Catch ex As Exception
        End Try
        ' One of the two lookups above must have returned the application, since its process ID is
        ' read here.
        Dim iID As Integer = obApp.GetProcessID
        Dim clsGetICDialogs As New IPROGetICOpenDialogs.GetICOpenWindows
        If clsGetICDialogs.AreAllDialogsClosed(iID) = False Then
            Exit Sub
        End If
        If iplicens.IsIronCADAddinVersion Then
            iplicens.SilentMode = False
            Select Case iplicens.VerifyIronCADAddInLicense(obApp)
                Case IPROMain.IPROLic.LicenseAddinType.PowerPLus
                    bValidLicense = True
                Case IPROMain.IPROLic.LicenseAddinType.ProPro
                    bValidLicense = True
            End Select
        Else
            iplicens.SilentMode = True
            l1 = iplicens.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", l2)
            If (l1 - l2) <> 15061985 Then
                bValidLicense = False
            Else
                bValidLicense = True
            End If
        End If

        OpenEditor(objPart, bValidLicense)
    End Sub

    ''' <summary>
    ''' The double-click's work after the licence check: the fastener's data read back from the
    ''' shape and dlgFasteners opened on it (LicenseExpired when the check failed).
    ''' </summary>
    Friend Sub OpenEditor(ByVal objPart As Object, ByVal bValidLicense As Boolean)
        Dim objApp As Object
        ' The part is stored before GetData, so it becomes this object's part even if reading
        ' fails.
        m_objShapePart = objPart
        If GetData(objPart) Then
            LoadData()
            If GetBOMInformation() Then
                Dim dlg As New dlgFasteners
                objApp = objPart.application
                ' The host window handle is wrapped so the application window owns the dialog.
                ' Show keeps the dialog modeless, so OpenEditor returns at once.
                Dim hWnd As Integer = objApp.hwnd
                Dim iww As New Win32HWNDWrapper(hWnd)
                dlg.LicenseExpired = Not bValidLicense
                dlg.OnEdit = True
                ' The dialog receives this object as the component to edit, so its changes land on
                ' these fields.
                dlg.ComponentToEdit = Me
                dlg.PartToEdit = objPart
                dlg.Show(iww)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds a new compound shape to the parent's shape history, builds it from the current fields
    ''' with CreateInPart and returns it.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        ' A zero ID counts as unset, so an ID assigned beforehand is kept.
        If m_lngCompID = Nothing Then
            m_lngCompID = GenerateUniqueID()
        End If
        Dim cScene As New ICAOCommon.SceneUtils
        Dim objShapesH As Object = cScene.GetShapeHistory(objParent)
        m_objShapePart = objShapesH.Shapes(IronCADCOMInterop.EyeShapeTypes.triCompoundShape).Add
        CreateInPart(m_objShapePart)
        cScene = Nothing
        Return m_objShapePart
    End Function

End Class
