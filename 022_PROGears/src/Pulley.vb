' Builds and maintains a parametric toothed pulley as a shape in an IronCAD scene, exposed as a
' COM object. The parameters live in private fields set through properties. SetData writes them
' into numbered variables of the shape's first property component and GetData reads them back, so
' the shape itself carries the parameters between sessions. Create or CreateInPart clears the
' shape's history, CreateComponent rebuilds the body and the optional child shapes, and
' setBOMInformations then pushes name, BOM fields, custom properties, material and density before
' calling SetData. An existing part is opened through New(objShape), which runs GetData and then
' GetBOMInformation; DblClick checks open dialogs and the licence before showing the edit dialog.
Option Explicit On
Imports System.Runtime.InteropServices
Imports interop

''' <summary>
''' ClassInterfaceType.None means COM clients reach the members through late binding or explicit
''' interfaces, not through a generated class interface; the Guid here must stay equal to CLASS_ID
''' below.
''' </summary>
<Guid("F22553B3-67EE-4CAC-899E-CA6161742CB0"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("PROGear.Pulley")> _
Public Class Pulley

    ''' <summary>
    ''' The geometry fields are filled either by the properties or by GetData, and are read back by
    ''' the Create* helpers and SetData; lengths are in the unit held in m_iUnit until
    ''' ConvertToSceneUnit turns them into scene units.
    ''' </summary>
    Private m_intZ As Integer
    Private m_dblDe As Double
    Private m_dblDp As Double
    Private m_dblDf As Double
    Private m_dblDm As Double
    Private m_dblD As Double
    Private m_dblF As Double
    Private m_dblL As Double
    Private m_dblDi As Double
    Private m_iNumFlangia As Integer
    Private m_strPasso As String
    Private m_iLargCinghia As Integer
    ''' <summary>
    ''' Although declared Double, it is saved to and loaded from property variable (1, 0), and
    ''' GetIDType returns that same variable as Long.
    ''' </summary>
    Private m_lIDType As Double
    Private m_lngCompID As Long

    Private m_strType As String
    Private m_strPartNumber As String
    Private m_strDescr As String
    Private m_strMaterial As String
    Private m_strDesCode As String
    Private m_strDataFile As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    Private m_iAutoPartNumber As Integer
    Private m_iPartNameMode As Integer
    ''' <summary>
    ''' Custom-property table: GetBOMInformation fills it from the part, and setBOMInformations
    ''' overwrites slots 0 to 4 with the five fixed entries and re-adds every other non-empty slot
    ''' to the part.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    Private m_dblDensity As Double
    Private m_bFastMode As Boolean
    Private m_bAuthoredState As Boolean

    ''' <summary>
    ''' The host shape that all geometry, BOM and property-variable calls act on; several methods
    ''' reassign it, so the last call decides which shape the object refers to.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Cached element view of m_objShapePart; it is set by GetBOMInformation and
    ''' setBOMInformations, and is only valid after one of them has run.
    ''' </summary>
    Private m_cIZElement As ICApiIronCAD.IZElement
    ''' <summary>
    ''' Unit in which the stored dimensions are expressed; GetData falls back to cmm when the saved
    ''' value is 0.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit

    ''' <summary>
    ''' Passed to Utils.SetGearBehavior so the shape is tied to this class; it must match the Guid
    ''' attribute on the class.
    ''' </summary>
    Private Const CLASS_ID = "{F22553B3-67EE-4CAC-899E-CA6161742CB0}" 'PROGears.Pulley

    ''' <summary>
    ''' Leaves every field at its default, so a caller sets the parameters through the properties
    ''' before calling Create or CreateInPart.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads an existing pulley: parameters first from the property variables, then the BOM data
    ''' and custom properties from the element view.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShapePart = objShapePart
        ' GetData must come first, because it reads the stored unit and parameters that later
        ' edits and rebuilds rely on.
        GetData(m_objShapePart)
        GetBOMInformation()
    End Sub

    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get

            Return m_iUnit


        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
        End Set

    End Property

    Public Property Type() As String
        Get
            Return m_strType
        End Get
        Set(ByVal value As String)
            m_strType = value
        End Set
    End Property

    Public Property Passo() As String
        Get
            Return m_strPasso
        End Get
        Set(ByVal value As String)
            m_strPasso = value
        End Set
    End Property

    Public Property LarghezzaCinghia() As Integer
        Get
            Return m_iLargCinghia
        End Get
        Set(ByVal value As Integer)
            m_iLargCinghia = value
        End Set
    End Property

    Public Property NumeroDenti() As Integer
        Get
            Return m_intZ
        End Get
        Set(ByVal value As Integer)
            m_intZ = value
        End Set
    End Property

    Public Property DiamPrimitivo() As Double
        Get
            Return m_dblDp
        End Get
        Set(ByVal value As Double)
            m_dblDp = value
        End Set
    End Property

    Public Property DiamEsterno() As Double
        Get
            Return m_dblDe
        End Get
        Set(ByVal value As Double)
            m_dblDe = value
        End Set
    End Property

    Public Property DiametroMozzo() As Double
        Get
            Return m_dblDm
        End Get
        Set(ByVal value As Double)
            m_dblDm = value
        End Set
    End Property

    Public Property DiametroFlangia() As Double
        Get
            Return m_dblDf
        End Get
        Set(ByVal value As Double)
            m_dblDf = value
        End Set
    End Property

    Public Property DiametroIncasso() As Double
        Get
            Return m_dblDi
        End Get
        Set(ByVal value As Double)
            m_dblDi = value
        End Set
    End Property

    Public Property DiametroForo() As Double
        Get
            Return m_dblD
        End Get
        Set(ByVal value As Double)
            m_dblD = value
        End Set
    End Property

    Public Property LarghezzaTotale() As Double
        Get
            Return m_dblL
        End Get
        Set(ByVal value As Double)
            m_dblL = value
        End Set
    End Property

    Public Property LarghezzaPuleggia() As Double
        Get
            Return m_dblF
        End Get
        Set(ByVal value As Double)
            m_dblF = value
        End Set
    End Property

    Public Property NumeroFlangia() As Integer
        Get
            Return m_iNumFlangia
        End Get
        Set(ByVal value As Integer)
            m_iNumFlangia = value
        End Set
    End Property

    Public Property FastMode() As Boolean
        Get
            Return m_bFastMode
        End Get
        Set(ByVal value As Boolean)
            m_bFastMode = value
        End Set
    End Property

    Public Property AuthoredState() As Boolean
        Get
            Return m_bAuthoredState
        End Get
        Set(ByVal value As Boolean)
            m_bAuthoredState = value
        End Set
    End Property

    ''' <summary>
    ''' Density in kg/dm3; setBOMInformations multiplies it by 1000 before writing it as the part's
    ''' mass density in kg/m3.
    ''' </summary>
    Public Property Density() As Double
        Get
            Return m_dblDensity
        End Get
        Set(ByVal value As Double)
            ' Zero or negative values are ignored and the previous density is kept, so 0 stays the
            ' "not set" state and makes setBOMInformations restore the part's own density.
            If value > 0 Then m_dblDensity = value
        End Set
    End Property

    Public Property PartNameMode() As Integer
        Get
            Return m_iPartNameMode
        End Get
        Set(ByVal value As Integer)
            m_iPartNameMode = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the host shape as last assigned by the constructor, Create, CreateInPart, EditPulley
    ''' or setBOMInformations.
    ''' </summary>
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing until GetBOMInformation or setBOMInformations has run.
    ''' </summary>
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property

    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal value As Long)
            m_lngCompID = value
        End Set

    End Property

    Public Property IDTypeComponent() As Double
        Get
            Return m_lIDType
        End Get
        Set(ByVal value As Double)
            m_lIDType = value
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

    Public Property Material() As String
        Get
            Return m_strMaterial
        End Get
        Set(ByVal value As String)
            m_strMaterial = value
        End Set
    End Property

    Public Property CodeConf() As String
        Get
            Return m_strDesCode
        End Get
        Set(ByVal value As String)
            m_strDesCode = value
        End Set
    End Property

    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal value As String)
            m_strPartNumber = value
        End Set
    End Property


    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal value As String)
            m_strDescr = value
        End Set
    End Property

    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal value As Boolean)
            m_bAddToBOM = value
        End Set
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal value As Boolean)
            m_bUsePNPrefix = value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal value As String)
            m_strPNPrefix = value
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal value As Integer)
            m_iAutoPartNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the whole array replaces the table; only non-empty titles and values outside the
    ''' five fixed ones reach the part when setBOMInformations runs.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal value() As tCustomData)
            m_tDCustoms = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when collection 34 has an item whose variable (2, 1) holds the marker text
    ''' that SetData writes; an empty collection leaves the default False.
    ''' </summary>
    Public Function IsPulleyShape(ByVal objShape As Object) As Boolean
        If objShape.Components(34).Count > 0 Then
            If objShape.Components(34).Item(1).Variable(2, 1).Value = "PROGears.Pulley" Then
                IsPulleyShape = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads variable (1, 1), the same index SetData and GetData use for m_intZ; the result is 0
    ''' when collection 34 is empty.
    ''' </summary>
    Public Function GetTeethNumbers(ByVal objShape As Object) As Integer
        If objShape.Components(34).Count > 0 Then
            Dim objCompProp As Object
            objCompProp = objShape.Components(34).Item(1)
            GetTeethNumbers = objCompProp.Variable(1, 1).Value
        End If
    End Function

    ''' <summary>
    ''' Reads variable (1, 10), the index SetData uses for m_dblDp; the result is 0 when collection
    ''' 34 is empty.
    ''' </summary>
    Public Function GetPrimitiveDiameter(ByVal objShape As Object) As Double
        If objShape.Components(34).Count > 0 Then
            Dim objCompProp As Object
            objCompProp = objShape.Components(34).Item(1)
            GetPrimitiveDiameter = objCompProp.Variable(1, 10).Value
        End If
    End Function

    ''' <summary>
    ''' Reads variable (1, 0), where SetData stores m_lIDType; the result is 0 when the collection
    ''' is empty.
    ''' </summary>
    Public Function GetIDType(ByVal objShape As Object) As Long
        If objShape.Components(34).Count > 0 Then
            Dim objCompProp As Object
            objCompProp = objShape.Components(34).Item(1)
            GetIDType = objCompProp.Variable(1, 0).Value
        End If
    End Function

    ''' <summary>
    ''' Reads variable (1, 30); SetData stores the flag there as CInt(True), which is -1, so any
    ''' nonzero value converts back to True and 0 gives False.
    ''' </summary>
    Public Function GetFastMode(ByVal objShape As Object) As Boolean
        If objShape.Components(34).Count > 0 Then
            Dim objCompProp As Object
            objCompProp = objShape.Components(34).Item(1)
            GetFastMode = objCompProp.Variable(1, 30).Value
        End If
    End Function

    ''' <summary>
    ''' Double-click handler: it gets the host application's base interface, returns quietly while
    ''' any dialog of that process is open, checks the licence, and only on success hands the part
    ''' to EditPulley; x and Y are not used.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim objIPROLic As New IPROMain.IPROLic
        Dim lResult As Long, lTime As Long = 0
        Dim bVerifyLic As Boolean

        Dim appIC As Object
        ' Late-bound access to the application object; each conversion below is wrapped in its own
        ' Try so that a host lacking one interface can still supply the other.
        appIC = objPart.application
        Dim zBaseApp As ICApiIronCAD.IZBaseApp = Nothing
        ' Try to convert the app into Base app
        ' AutoCad doesn't implement zBaseApp, so we get an exception
        Try
            zBaseApp = appIC.ZIronCADApp
        Catch ex As Exception
        End Try

        ' It could be Inovate
        ' OR
        ' The conversion of the app into base app failed.
        ' In both cases we should use the Inovate interface
        Try
            ' Reached when the first conversion threw or returned Nothing; exceptions here are
            ' also swallowed, so zBaseApp keeps whatever the last successful conversion gave.
            If zBaseApp Is Nothing Then
                zBaseApp = appIC.ZInovateApp()
            End If
        Catch ex As Exception
        End Try
        Dim processID As Integer = zBaseApp.GetProcessID()
        Dim icWin As New IPROGetICOpenDialogs.GetICOpenWindows
        ' Keeps a second edit dialog from opening while the host process still shows another
        ' dialog.
        If icWin.AreAllDialogsClosed(processID) = False Then
            Exit Sub
        End If

        ' Add-in builds ask the host for the licence and may show messages (SilentMode False);
        ' other builds check a licence file without showing any.
        If objIPROLic.IsIronCADAddinVersion = True Then
            objIPROLic.SilentMode = False
            ' Only the two listed licence types allow editing; every other result, including
            ' unknown values, leaves bVerifyLic False.
            Select Case objIPROLic.VerifyIronCADAddInLicense(zBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.enumPRO, IPROMain.IPROLic.LicenseAddinType.enumCPRO3D
                    bVerifyLic = True
                Case Else
                    bVerifyLic = False
            End Select

        Else
            objIPROLic.SilentMode = True
            ' The file sits next to the application; lTime is passed by reference and is combined
            ' with the returned value in the next check.
            lResult = objIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lTime)
            ' The licence counts as valid only when the returned value minus lTime equals this
            ' fixed constant exactly.
            If (lResult - lTime) <> 15061985 Then
                bVerifyLic = False
            Else
                bVerifyLic = True
            End If
        End If

        If bVerifyLic = True Then
            EditPulley(objPart)
        End If
    End Sub

    ''' <summary>The double-click after its licence check: dlgGears edits the pulley.</summary>
    Friend Sub EditPulley(ByVal objPart As Object)
        ' Rebinds m_objShapePart to the clicked part, so later calls on this object act on it.
        Dim appIC As Object
            m_objShapePart = objPart
            Dim dlg As New dlgGears


            appIC = objPart.application
            ' The host window handle is wrapped as an IWin32Window so the dialog can be given that
            ' window as its owner.
            Dim lHandle As Integer = appIC.hwnd
            Dim pWin As System.Windows.Forms.IWin32Window = New Win32HWNDWrapper(lHandle)

            dlg.OnEdit = True
            dlg.PartToEdit = objPart
            ' Show is modeless and returns at once; OnEdit and PartToEdit must be set before it so
            ' the dialog opens in edit mode on this part.
            dlg.Show(pWin)

    End Sub

    ''' <summary>
    ''' Adds a new shape of the type numbered 3 to the parent's shape history, builds the pulley in
    ''' it, and returns that shape; the BOM result of CreateInPart is discarded.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        Dim sceneUtils As New ICAOCommon.SceneUtils
        Dim objHistory As Object = sceneUtils.GetShapeHistory(objParent)
        ' Create also sets m_objShapePart here, before CreateInPart assigns the same object again.
        m_objShapePart = objHistory.Shapes(CType(3, IronCADCOMInterop.EyeShapeTypes)).Add()
        Call CreateInPart(m_objShapePart)

        sceneUtils = Nothing
        Return m_objShapePart
    End Function

    ''' <summary>
    ''' Full rebuild of a given shape: reset its behaviour, delete every shape in its history,
    ''' regenerate the geometry, register the gear behaviour, then write BOM data and parameters; it
    ''' returns the result of setBOMInformations.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Call Utils.ResetShapeBehavior(objShape)

        m_objShapePart = objShape
        Dim sceneUtils As Object = New ICAOCommon.SceneUtils

        Dim objHistory As Object = sceneUtils.GetShapeHistory(objShape)
        Dim objShapes As Object = objHistory.Shapes
        Dim iCount As Integer = objShapes.Count
        Dim i As Integer
        ' Deletion runs from the last index down to 1 so that removing an item does not shift the
        ' indices still to be visited; Nothing items are skipped.
        For i = iCount To 1 Step -1
            Dim objS As Object
            objS = objShapes.Item(i)
            If Not objS Is Nothing Then
                sceneUtils.DeleteShape(objS)
            End If
        Next

        sceneUtils = Nothing

        ' Rebuilds the body and optional children from the current field values, so every property
        ' must be set before CreateInPart is called.
        CreateComponent()

        m_objShapePart.Page.Update()
        ' Registering the behaviour with CLASS_ID ties the shape to this class after its geometry
        ' exists.
        Call Utils.SetGearBehavior(m_objShapePart, CLASS_ID)

        ' setBOMInformations also calls SetData, which is how the parameters of a newly created
        ' shape first get stored in it.
        Return setBOMInformations(m_objShapePart)
    End Function

    ''' <summary>
    ''' Writes the part's name, BOM fields and custom properties, stores the parameters with
    ''' SetData, and sets material, density and authored state; it always returns True, since the
    ''' material and density errors are caught.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim strErr As String = ""
        Dim strWar As String = ""
        m_objShapePart = objShape

        Dim strName As String
        ' Name source: m_iPartNameMode 1 uses the description, mode 2 keeps the current name, and
        ' any other value uses the part number; for mode 0 with part number "P-12", the shape and
        ' each of its links are renamed "P-12".
        strName = m_strPartNumber
        If m_iPartNameMode = 1 Then strName = m_strDescr

        ' An empty chosen name leaves the shape and link names unchanged in every mode.
        If strName <> "" Then
            Select Case m_iPartNameMode
                Case 2 'No Name
                Case Else
                    m_objShapePart.Name = strName

                    'ricerca in "Link"
                    Dim objLinks As Object
                    ' Links are renamed one by one with the same text, so each linked item shows
                    ' the same name as the shape.
                    objLinks = m_objShapePart.Links
                    If Not objLinks Is Nothing Then
                        Dim iCountLinks As Integer
                        iCountLinks = objLinks.Count
                        For i As Integer = 1 To iCountLinks
                            Dim col As Object
                            col = objLinks.Item(i)
                            col.Name = strName
                        Next
                    End If

            End Select
        End If

        'Salvo l'oggetto in un IZElement per aggiornare la BOM
        m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        ' The cast assumes the element view also supports IZPart; the BOM description, part number
        ' and inclusion flag are then copied from the fields.
        Dim objIZPart As ICApiIronCAD.IZPart
        objIZPart = CType(m_cIZElement, ICApiIronCAD.IZPart)

        objIZPart.BOMDescription = m_strDescr
        objIZPart.BOMPartNumber = m_strPartNumber
        objIZPart.IncludedInBOM = m_bAddToBOM

        'Custom Property
        If m_tDCustoms Is Nothing Then ReDim m_tDCustoms(25)
        ' Passing True to IZCustomPropMgr asks for the manager, and all its existing entries are
        ' removed before the list is rebuilt.
        Dim objIZCustomPropMgr As ICApiIronCAD.IZCustomPropMgr
        objIZCustomPropMgr = m_cIZElement.IZCustomPropMgr(True)
        'Rimozione di tutte le CustomProperty
        Dim iCount As Integer
        ' The upper bound is computed once when the loop starts, so each pass removes the entry
        ' then at position 1 until all the original entries are gone.
        For iCount = 1 To objIZCustomPropMgr.Count()
            objIZCustomPropMgr.RemoveAt(1)
        Next

        ' costruzione delle nuove CustomProperty
        objIZCustomPropMgr.AddCustomProp(My.Resources.Resources.CUSTOM_TEETH, m_intZ, True)
        objIZCustomPropMgr.AddCustomProp(My.Resources.Resources.CUSTOM_PDIAM, m_dblDp, True)
        objIZCustomPropMgr.AddCustomProp(My.Resources.Resources.CUSTOM_ODIAM, m_dblDe, True)
        ' Type text is tooth count, pitch text and belt width joined by hyphens; for 24 teeth,
        ' "5M" and width 15 it is "24-5M-15".
        objIZCustomPropMgr.AddCustomProp(My.Resources.Resources.CUSTOM_TYPE, m_intZ & "-" & m_strPasso & "-" & m_iLargCinghia, True)
        objIZCustomPropMgr.AddCustomProp(My.Resources.Resources.CUSTOM_MATERIAL, m_strMaterial, True)

        ' Slots 0 to 4 are overwritten with the five fixed entries whatever they held before; the
        ' ReDim above makes sure these slots exist.
        m_tDCustoms(0).strTitle = My.Resources.Resources.CUSTOM_TEETH
        m_tDCustoms(0).strValue = m_intZ
        m_tDCustoms(1).strTitle = My.Resources.Resources.CUSTOM_PDIAM
        m_tDCustoms(1).strValue = m_dblDp
        m_tDCustoms(2).strTitle = My.Resources.Resources.CUSTOM_ODIAM
        m_tDCustoms(2).strValue = m_dblDe
        m_tDCustoms(3).strTitle = My.Resources.Resources.CUSTOM_TYPE
        m_tDCustoms(3).strValue = m_intZ & "-" & m_strPasso & "-" & m_iLargCinghia
        m_tDCustoms(4).strTitle = My.Resources.Resources.CUSTOM_MATERIAL
        m_tDCustoms(4).strValue = m_strMaterial

        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                Dim i As Integer
                For i = 0 To m_tDCustoms.Length - 1
                    ' Skips the five fixed titles so they are not added a second time, then adds
                    ' remaining slots only when both title and value are non-empty; the rest of a
                    ' 26-slot array left at defaults is skipped.
                    If m_tDCustoms(i).strTitle <> My.Resources.Resources.CUSTOM_TEETH And _
                       m_tDCustoms(i).strTitle <> My.Resources.Resources.CUSTOM_PDIAM And _
                       m_tDCustoms(i).strTitle <> My.Resources.Resources.CUSTOM_ODIAM And _
                       m_tDCustoms(i).strTitle <> My.Resources.Resources.CUSTOM_TYPE And _
                       m_tDCustoms(i).strTitle <> My.Resources.Resources.CUSTOM_MATERIAL Then

                        If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                            objIZCustomPropMgr.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                        End If
                    End If
                Next
            End If
        End If

        ' Writes all parameters into the property variables before the material and density step,
        ' so they are saved even if that step fails.
        Call SetData(m_objShapePart)
        Try
            Dim objIZPartProp As ICApiIronCAD.IZPartProperty
            objIZPartProp = CType(m_cIZElement, ICApiIronCAD.IZPartProperty)
            Dim dblSaveDensity As Double
            ' The current density is kept so it can be written back when no positive density was
            ' set.
            dblSaveDensity = objIZPartProp.MassDensity
            Try
                ' Val turns the API version text into a number, and the material name is set only
                ' on version 10 or later; a failure is ignored.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                    objIZPartProp.SetMaterialName(m_strMaterial, False)
                End If
            Catch ex As Exception

            End Try

            ' Example: 7.85 kg/dm3 becomes a mass density of 7850 kg/m3.
            If m_dblDensity > 0 Then
                ' Specific density is in kg/dm3, mass density in kg/m3
                objIZPartProp.MassDensity = m_dblDensity * 1000
            Else
                objIZPartProp.MassDensity = dblSaveDensity
            End If

        Catch ex As Exception
        End Try
        ' Set last, after all edits, from the value GetData read or that was set through
        ' AuthoredState.
        m_objShapePart.AuthoredState = m_bAuthoredState
        Return True
    End Function

    ''' <summary>
    ''' Loads BOM description, part number, inclusion flag, custom properties and material from the
    ''' shape's element view; it returns True when the outer block completes and False if that block
    ''' throws.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Try
            Dim objIZElement As ICApiIronCAD.IZElement
            ' The element view is cached in m_cIZElement for later calls such as the material read
            ' below and IZElementPart.
            objIZElement = Utils.XformShapeToIZElement(m_objShapePart)
            Dim objIZPart As ICApiIronCAD.IZPart
            objIZPart = CType(objIZElement, ICApiIronCAD.IZPart)
            m_cIZElement = objIZElement
            m_strDescr = objIZPart.BOMDescription
            m_strPartNumber = objIZPart.BOMPartNumber
            m_bAddToBOM = objIZPart.IncludedInBOM

            Try
                Dim objCustomPropMgr As ICApiIronCAD.IZCustomPropMgr
                objCustomPropMgr = objIZElement.IZCustomPropMgr(True)
                Dim i As Integer
                ' 26 slots (0 to 25) by default; with more than 25 properties the array becomes
                ' Count + 6 slots, for example 30 properties give ReDim(35), which is 36 slots.
                ReDim m_tDCustoms(25)
                If objCustomPropMgr.Count > 25 Then ReDim m_tDCustoms(objCustomPropMgr.Count + 5)
                For i = 0 To objCustomPropMgr.Count - 1
                    Dim strTitle As String = ""
                    Dim varValue As Object = Nothing
                    ' GetAt uses 0-based indices here and returns title and value by reference;
                    ' each value is stored as text through ToString.
                    objCustomPropMgr.GetAt(i, strTitle, varValue)
                    m_tDCustoms(i).strTitle = strTitle
                    ' A Nothing value throws here, which ends the copy loop; slots already filled
                    ' are kept and the material read below still runs.
                    m_tDCustoms(i).strValue = varValue.ToString
                Next

            Catch ex As Exception

            End Try

            Try
                Dim objIZPartProperty As ICApiIronCAD.IZPartProperty
                objIZPartProperty = CType(m_cIZElement, ICApiIronCAD.IZPartProperty)
                Dim strName As String
                Dim bBom As Boolean
                ' GetMaterialName returns the name by reference; bBom is read but not used.
                objIZPartProperty.GetMaterialName(strName, bBom)
                m_strMaterial = strName
            Catch ex As Exception
            End Try
            Return True
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Builds the pulley body, then adds or refreshes each optional child when its controlling
    ''' value is positive, and deletes any existing child of that name when it is not.
    ''' </summary>
    Private Sub CreateComponent()

        Dim objParentShape As Object
        Dim sceneUtils As New ICAOCommon.SceneUtils
        ' The toothed body is always rebuilt; the returned shape is not used further.
        objParentShape = CreatePulleyIShape(m_objShapePart)

        ' A positive m_dblL gives a hub; at 0 any "Pulley Side Hub" child is deleted. The lookup
        ' text matches the name variable set in CreateMozzoIShape, not the display name "Side
        ' Hub".
        If m_dblL > 0 Then
            CreateMozzoIShape(m_objShapePart)
        Else
            Dim objShape As Object
            objShape = Utils.GetIShapeByVarName(m_objShapePart, "Pulley Side Hub")
            If Not objShape Is Nothing Then
                sceneUtils.DeleteShape(objShape)
            End If
        End If

        ' A positive m_dblD gives a bore; CreateHoleIShape also reads m_dblL to choose the bore
        ' depth.
        If m_dblD > 0 Then
            CreateHoleIShape(m_objShapePart)
        Else
            Dim objShape As Object
            objShape = Utils.GetIShapeByVarName(m_objShapePart, "Pulley Hole")
            If Not objShape Is Nothing Then
                sceneUtils.DeleteShape(objShape)
            End If
        End If

        ' The flange count is also the key CreateFlanges uses to look up the flange dimensions.
        If m_iNumFlangia > 0 Then
            CreateFlanges(m_objShapePart)
        Else
            Dim objShape As Object
            objShape = Utils.GetIShapeByVarName(m_objShapePart, "Pulley Flanges")
            If Not objShape Is Nothing Then
                sceneUtils.DeleteShape(objShape)
            End If
        End If

        ' Recesses only when m_dblDi is positive; their inner edge is at m_dblDm, so they also
        ' depend on that value.
        If m_dblDi > 0 Then
            CreateHollows(m_objShapePart)
        Else
            Dim IObj As Object
            IObj = Utils.GetIShapeByVarName(m_objShapePart, "Pulley Hollows")
            If Not IObj Is Nothing Then
                sceneUtils.DeleteShape(IObj)
            End If
        End If
        ' Authored state is set before the final Update so that it applies to the regenerated
        ' shape.
        m_objShapePart.AuthoredState = m_bAuthoredState
        m_objShapePart.Update()
    End Sub

    ''' <summary>
    ''' Finds or creates the child whose name variable is "Pulley", sizes it from m_dblDe and
    ''' m_dblF, clears its sketch and redraws the profile: a toothed outline, or a plain circle in
    ''' fast mode.
    ''' </summary>
    Private Function CreatePulleyIShape(ByVal objParent As Object) As Object

        Dim objPulleyShape As Object
        ' Lookup is by the name variable written below with index 100, so changing that text would
        ' make each rebuild add a duplicate child.
        objPulleyShape = Utils.GetIShapeByVarName(objParent, "Pulley")

        Dim objShellComp As Object

        Dim bExist As Boolean
        ' A new child is added to the first part component of the parent; it gets a display name,
        ' a property component carrying the lookup name, and an anchor at the origin.
        If objPulleyShape Is Nothing Then
            Dim part As Object = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentPart).Item(1)
            objPulleyShape = part.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeComponent).Add
            objPulleyShape.Name = "Pulley"

            objShellComp = objPulleyShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Add
            objShellComp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentName, 100).Value = "Pulley"

            Call Utils.SetShapeAnchorPosition(objPulleyShape, 0, 0, 0)
            bExist = False

        Else
            bExist = True

        End If

        Dim dblR As Double
        Dim dblY As Double
        ' m_dblDe in the stored unit converted to scene units; it gives both sizebox sides in the
        ' plane, and m_dblF gives the third size.
        dblR = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamEsterno, m_iUnit)
        dblY = Utils.ConvertToSceneUnit(m_objShapePart.page, LarghezzaPuleggia, m_iUnit)

        Call Utils.InitializeSizebox(objPulleyShape, dblR, dblR, dblY)
        Call Utils.SetShapePosition(objPulleyShape, 0, 0, 0)

        Dim objSketchComp As Object = objPulleyShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentFeature).Item(1)
        Dim objProfile As Object = objSketchComp.Profile
        Dim i As Integer

        'se è la prima volta cancello tutti i componenti della Shell
        For i = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Count To 1 Step -1
            ' Every existing block of the profile is removed, from the last index down, so the
            ' sketch is redrawn from nothing on each rebuild.
            objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Remove(i)
        Next
        ' The profile position is reset only for a newly created child, so an existing sketch
        ' keeps its placement.
        If bExist = False Then
            Call Utils.SetShapePosition(objProfile, 0, 0, 0)
        End If

        Dim dblPassoSketchUnit As Double
        Select Case m_strPasso
            Case "3M"
                dblPassoSketchUnit = Utils.ConvertToSceneUnit(m_objShapePart.page, 2.41, ICAOCommon.UnitUtils.ICUnit.cmm)
            Case "5M"
                dblPassoSketchUnit = Utils.ConvertToSceneUnit(m_objShapePart.page, 3.8, ICAOCommon.UnitUtils.ICUnit.cmm)
            Case "8M"
                dblPassoSketchUnit = Utils.ConvertToSceneUnit(m_objShapePart.page, 5.6, ICAOCommon.UnitUtils.ICUnit.cmm)
            Case "14M"
                dblPassoSketchUnit = Utils.ConvertToSceneUnit(m_objShapePart.page, 6.1, ICAOCommon.UnitUtils.ICUnit.cmm)
            Case "20M"
                dblPassoSketchUnit = Utils.ConvertToSceneUnit(m_objShapePart.page, 8.4, ICAOCommon.UnitUtils.ICUnit.cmm)
            Case Else
                dblPassoSketchUnit = Utils.ConvertToSceneUnit(m_objShapePart.page, 1, ICAOCommon.UnitUtils.ICUnit.cmm)
        End Select

        ' A single block holds the whole outline; the scene-converted m_dblDe below is used as the
        ' diameter the teeth are drawn on.
        Dim objBlock As Object = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Add
        ' traslazione del punto di inizio mezzo dp
        Dim dblDp As Double
        dblDp = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamEsterno, m_iUnit)

        ' Full mode draws two arcs per tooth around a circle of radius dblDp / 2, starting at
        ' (dblDp / 2, 0).
        If m_bFastMode = False Then
            Dim dblX As Double
            Dim dblY2 As Double
            Dim dblR2 As Double
            dblX = dblDp / 2
            dblY2 = 0
            Call objBlock.SetStartPoint(dblX, dblY2)

            Dim dblAngle As Double
            ' Angle per tooth in radians (degrees times pi/180); for 20 teeth it is 18 degrees,
            ' about 0.3142 rad. With 0 teeth the division gives infinity, but the loop below then
            ' runs no passes.
            dblAngle = 360 / m_intZ * 0.017453292519943295

            Dim j As Integer

            ' Each pass covers one tooth pitch j: the first arc ends at (j + 0.75) pitches and the
            ' second at (j + 1); for 20 teeth and j = 0 that is 13.5 and then 18 degrees, so the
            ' last pass ends back at the start point.
            For j = 0 To NumeroDenti - 1

                Dim dblAngolo As Double
                dblAngolo = dblAngle * j
                ' The two arcs are given the factors 0.5 and -0.1, with opposite signs, to
                ' AddArcTo.
                dblR2 = dblDp / 2 * Math.Cos(dblAngolo + dblAngle * 0.75)
                dblY2 = dblDp / 2 * Math.Sin(dblAngolo + dblAngle * 0.75)
                Call objBlock.AddArcTo(dblR2, dblY2, 0.5)

                dblR2 = dblDp / 2 * Math.Cos(dblAngolo + dblAngle)
                dblY2 = dblDp / 2 * Math.Sin(dblAngolo + dblAngle)
                Call objBlock.AddArcTo(dblR2, dblY2, -0.1)

            Next
        Else
            ' Fast mode skips the teeth and draws one circle at the origin, with DiamPrimitivo / 2
            ' as the size passed to AddEllipse.
            Call objBlock.SetStartPoint(0, 0)
            Call objBlock.AddEllipse(0, 0, DiamPrimitivo / 2)
        End If

        Dim objPulleyFeature As Object
        objPulleyFeature = objPulleyShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentSolid).Item(1)
        ' Sets the feature's place-on-thread variable to the handles-unknown value, the same
        ' setting every child built in this class gets.
        objPulleyFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableComponentPlaceFeatureOnThread).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandlesUnknown

        objPulleyShape.Update()
        ' The sizebox is reset after Update so that it fits the regenerated solid.
        objPulleyShape.ResetSizeBox()

        Return objPulleyShape
    End Function

    ''' <summary>
    ''' Hub child "Pulley Side Hub": it is sized from m_dblDm and m_dblL and its profile is a single
    ''' circle drawn from the scene-converted m_dblDm.
    ''' </summary>
    Private Function CreateMozzoIShape(ByVal objParent As Object) As Object

        Dim objMozzoShape As Object
        objMozzoShape = Utils.GetIShapeByVarName(objParent, "Pulley Side Hub")

        Dim objShellComp As Object

        Dim bExist As Boolean
        ' Same create-or-reuse pattern as CreatePulleyIShape, with the hub's own lookup name and
        ' display name.
        If objMozzoShape Is Nothing Then
            Dim part As Object = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentPart).Item(1)
            objMozzoShape = part.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeComponent).Add
            objMozzoShape.Name = "Side Hub"

            objShellComp = objMozzoShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Add
            objShellComp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentName, 100).Value = "Pulley Side Hub"

            Call Utils.SetShapeAnchorPosition(objMozzoShape, 0, 0, 0)
            bExist = False

        Else
            bExist = True

        End If

        Dim dblR As Double
        Dim dblY As Double
        dblR = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDm, m_iUnit)
        dblY = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblL, m_iUnit)

        Call Utils.InitializeSizebox(objMozzoShape, dblR, dblR, dblY)
        Call Utils.SetShapePosition(objMozzoShape, 0, 0, 0)

        Dim objSketchComp As Object = objMozzoShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentFeature).Item(1)
        Dim objProfile As Object = objSketchComp.Profile
        Dim i As Integer

        'se è la prima volta cancello tutti i componenti della Shell
        For i = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Count To 1 Step -1
            objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Remove(i)
        Next

        Dim objBlock As Object = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Add
        Call objBlock.SetStartPoint(0, 0)
        ' dblR holds the converted m_dblDm, so AddEllipse is passed half of that value, matching
        ' the sizebox set above.
        Call objBlock.AddEllipse(0, 0, dblR / 2)

        Dim objPulleyFeature As Object
        objPulleyFeature = objMozzoShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentSolid).Item(1)
        objPulleyFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableComponentPlaceFeatureOnThread).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandlesUnknown

        objMozzoShape.Update()
        objMozzoShape.ResetSizeBox()

        Return objMozzoShape
    End Function

    ''' <summary>
    ''' Bore child "Pulley Hole": a circle drawn from the scene-converted m_dblD, extruded to a
    ''' depth that depends on whether a hub exists, and set to subtract from the part.
    ''' </summary>
    Private Function CreateHoleIShape(ByVal objParent As Object) As Object
        Dim objHoleShape As Object
        objHoleShape = Utils.GetIShapeByVarName(objParent, "Pulley Hole")

        Dim objShellComp As Object
        Dim bExist As Boolean
        If objHoleShape Is Nothing Then
            Dim part As Object = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentPart).Item(1)
            objHoleShape = part.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeComponent).Add
            objHoleShape.Name = "Hole"

            objShellComp = objHoleShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Add
            objShellComp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentName, 100).Value = "Pulley Hole"

            Call Utils.SetShapeAnchorPosition(objHoleShape, 0, 0, 0)
            bExist = False
        Else
            bExist = True
        End If

        Dim dblZ As Double
        Dim dblY As Double
        Dim dblD As Double
        ' All three lengths are converted from m_iUnit to scene units before they are used for the
        ' size.
        dblZ = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblL, m_iUnit)
        dblY = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblF, m_iUnit)
        dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblD, m_iUnit)

        Dim dblX As Double
        ' The depth follows the hub length when there is a hub, otherwise the body width; for L =
        ' 30 and F = 20 the bore is 30 deep, and for L = 0 it is 20.
        If m_dblL > 0 Then
            dblX = dblZ
        Else
            dblX = dblY
        End If

        Call Utils.InitializeSizebox(objHoleShape, dblD, dblD, dblX)
        Call Utils.SetShapePosition(objHoleShape, 0, 0, 0)

        Dim objSketchComp As Object = objHoleShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentFeature).Item(1)
        Dim objProfile As Object = objSketchComp.Profile
        Dim i As Integer

        'se è la prima volta cancello tutti i componenti della Shell
        For i = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Count To 1 Step -1
            objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Remove(i)
        Next

        Dim objBlock As Object = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Add
        Call objBlock.SetStartPoint(0, 0)
        ' Bore circle centred on the axis, using half of the converted m_dblD as the size
        ' argument.
        Call objBlock.AddEllipse(0, 0, dblD / 2)

        Dim objPulleyFeature As Object
        objPulleyFeature = objHoleShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentSolid).Item(1)
        objPulleyFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableComponentPlaceFeatureOnThread).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandlesUnknown
        ' Switching the operation to subtraction makes this feature cut the bore out of the pulley
        ' rather than add material.
        objPulleyFeature.Variable(CType(1, IronCADCOMInterop.EyeSolidComponentVariables)) = IronCADCOMInterop.EyeShapeOperationTypes.eyeSubtraction

        objHoleShape.Update()
        objHoleShape.ResetSizeBox()

        Return objHoleShape
    End Function

    ''' <summary>
    ''' Recess child "Pulley Hollows": two rectangular blocks between the m_dblDm and m_dblDi radii,
    ''' one in the first third of the width and one in the last third, set to subtract from the
    ''' body.
    ''' </summary>
    Private Function CreateHollows(ByVal objParent As Object) As Object
        Dim objHollowsShape As Object
        objHollowsShape = Utils.GetIShapeByVarName(objParent, "Pulley Hollows")

        Dim objShellComp As Object
        Dim bExist As Boolean
        If objHollowsShape Is Nothing Then
            Dim part As Object = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentPart).Item(1)
            ' Unlike the body, hub and bore, a new recess child is added with the hollow shape
            ' type.
            objHollowsShape = part.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeComponentHollow).Add
            objHollowsShape.Name = "Hollows"

            objShellComp = objHollowsShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Add
            objShellComp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentName, 100).Value = "Pulley Hollows"

            Call Utils.SetShapeAnchorPosition(objHollowsShape, 0, 0, 0)
            bExist = False
        Else
            bExist = True
        End If

        Dim dblZ As Double
        Dim dblY As Double
        Dim dblX As Double

        ' dblX is the outer diameter of the recess ring (m_dblDi) and dblZ the inner one
        ' (m_dblDm), both in scene units.
        dblX = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDi, m_iUnit)
        dblZ = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDm, m_iUnit)
        dblY = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblF, m_iUnit)

        Call Utils.InitializeSizebox(objHollowsShape, dblX, dblX, dblY)
        Call Utils.SetShapePosition(objHollowsShape, 0, 0, 0)

        Dim objSketchComp As Object = objHollowsShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentFeature).Item(1)
        Dim objProfile As Object = objSketchComp.Profile
        Dim i As Integer

        For i = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Count To 1 Step -1
            objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Remove(i)
        Next
        ' traslazione del punto di inizio alla base del mozzo che è uguale a sketch
        If bExist = False Then
            Call Utils.SetShapePosition(objProfile, 0, 0, 0)
        End If

        Dim objBlock As Object = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Add
        ' First rectangle from radius dblZ / 2 to dblX / 2 and height 0 to dblY / 3; for m_dblDm
        ' 40, m_dblDi 80 and m_dblF 30 that is x 20 to 40, y 0 to 10.
        Call objBlock.SetStartPoint((dblZ / 2), 0)
        Call objBlock.AddLineTo((dblX / 2), 0)
        Call objBlock.AddLineTo((dblX / 2), (dblY / 3))
        Call objBlock.AddLineTo((dblZ / 2), (dblY / 3))
        Call objBlock.AddLineTo((dblZ / 2), 0)

        ' Second rectangle with the same radii from 2/3 of the width up to the full width, giving
        ' y 20 to 30 in the same example, so the middle third is kept.
        objBlock = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Add
        objBlock.SetStartPoint((dblZ / 2), dblY)
        objBlock.AddLineTo((dblX / 2), dblY)
        objBlock.AddLineTo((dblX / 2), (dblY / 3 * 2))
        Call objBlock.AddLineTo((dblZ / 2), (dblY / 3 * 2))
        Call objBlock.AddLineTo((dblZ / 2), dblY)

        Dim objPulleyFeature As Object
        objPulleyFeature = objHollowsShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentSolid).Item(1)
        objPulleyFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableComponentPlaceFeatureOnThread).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandlesUnknown
        ' Subtraction makes both rectangles cut recesses into the body.
        objPulleyFeature.Variable(CType(1, IronCADCOMInterop.EyeSolidComponentVariables)) = IronCADCOMInterop.EyeShapeOperationTypes.eyeSubtraction

        objHollowsShape.Update()
        objHollowsShape.ResetSizeBox()

        Return objHollowsShape
    End Function

    ''' <summary>
    ''' Flange child "Pulley Flanges": two rings, one at each face of the body, using dimensions
    ''' looked up by flange count; it returns the shape, or Nothing when the lookup fails.
    ''' </summary>
    Private Function CreateFlanges(ByVal objParent As Object) As Object

        Dim dblDp_F As Double
        Dim dblD_F As Double
        Dim dblE_F As Double
        Dim dblF_F As Double

        Dim objResult As Object = Nothing
        ' getFlangesDimensions fills the four values by reference; if it returns False nothing is
        ' built or deleted and any existing flange child is kept unchanged.
        If DataUtils.getFlangesDimensions(m_iNumFlangia, dblDp_F, dblD_F, dblE_F, dblF_F) = True Then

            Dim objFlangesShape As Object
            objFlangesShape = Utils.GetIShapeByVarName(objParent, "Pulley Flanges")

            Dim objShellComp As Object

            Dim bExist As Boolean
            If objFlangesShape Is Nothing Then
                Dim part As Object = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeComponentPart).Item(1)
                ' Added with the hollow shape type like the recesses, but its operation is not
                ' switched to subtraction here.
                objFlangesShape = part.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeComponentHollow).Add
                objFlangesShape.Name = "Flanges"

                objShellComp = objFlangesShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Add
                objShellComp.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentName, 100).Value = "Pulley Flanges"

                Call Utils.SetShapeAnchorPosition(objFlangesShape, 0, 0, 0)
                bExist = False

            Else
                bExist = True

            End If

            ' The looked-up dimensions are converted with the same unit as the part's own
            ' dimensions.
            dblDp_F = Utils.ConvertToSceneUnit(m_objShapePart.page, dblDp_F, m_iUnit)
            dblD_F = Utils.ConvertToSceneUnit(m_objShapePart.page, dblD_F, m_iUnit)
            dblE_F = Utils.ConvertToSceneUnit(m_objShapePart.page, dblE_F, m_iUnit)
            dblF_F = Utils.ConvertToSceneUnit(m_objShapePart.page, dblF_F, m_iUnit)

            Dim dblX As Double
            Dim dblY As Double
            ' The sizebox comes from m_dblDf and m_dblF, not from the looked-up dimensions.
            dblX = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDf, m_iUnit)
            dblY = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblF, m_iUnit)

            Call Utils.InitializeSizebox(objFlangesShape, dblX, dblX, dblY)
            Call Utils.SetShapePosition(objFlangesShape, 0, 0, 0)

            Dim objSketchComp As Object = objFlangesShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentFeature).Item(1)
            Dim objProfile As Object = objSketchComp.Profile
            Dim i As Integer

            'se è la prima volta cancello tutti i componenti della Shell
            For i = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Count To 1 Step -1
                objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Remove(i)
            Next
            ' traslazione del punto di inizio alla base del mozzo che è uguale a sketch
            If bExist = False Then
                Call Utils.SetShapePosition(objProfile, 0, 0, 0)
            End If

            Dim objBlock As Object = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Add
            Call objBlock.SetStartPoint((dblD_F / 2), 0)
            ' The outer x reduces to dblDp_F / 2: for dblD_F 10, dblE_F 30 and dblDp_F 50 it is 5
            ' + 10 + 10 = 25. The first ring runs from radius dblD_F / 2 outward and from height 0
            ' to dblF_F.
            Call objBlock.AddLineTo((dblD_F / 2) + (dblE_F - dblD_F) / 2 + (dblDp_F - dblE_F) / 2, 0)
            Call objBlock.AddLineTo((dblD_F / 2) + (dblE_F - dblD_F) / 2 + (dblDp_F - dblE_F) / 2, dblF_F)
            Call objBlock.AddLineTo((dblD_F / 2), dblF_F)
            Call objBlock.AddLineTo((dblD_F / 2), 0)

            objBlock = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentBlock).Add
            ' Second ring mirrors the first at the far face, from dblY - dblF_F to dblY, where
            ' dblY is the converted body width m_dblF.
            Call objBlock.SetStartPoint((dblD_F / 2), dblY)
            Call objBlock.AddLineTo((dblD_F / 2) + (dblE_F - dblD_F) / 2 + (dblDp_F - dblE_F) / 2, dblY)
            Call objBlock.AddLineTo((dblD_F / 2) + (dblE_F - dblD_F) / 2 + (dblDp_F - dblE_F) / 2, dblY - dblF_F)
            Call objBlock.AddLineTo((dblD_F / 2), dblY - dblF_F)
            Call objBlock.AddLineTo((dblD_F / 2), dblY)

            Dim objPulleyFeature As Object
            objPulleyFeature = objFlangesShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentSolid).Item(1)
            objPulleyFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableComponentPlaceFeatureOnThread).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandlesUnknown

            objFlangesShape.Update()
            objFlangesShape.ResetSizeBox()

            objResult = objFlangesShape

        End If
        ' Nothing when the lookup failed; CreateComponent ignores the result.
        Return objResult
    End Function

    ''' <summary>
    ''' Stores every parameter in the shape's first property component, which is added if missing;
    ''' GetData reads the same indices, so the two lists must be changed together.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim objProp As Object
        ' With no property component, one is added; otherwise the first one is reused, so repeated
        ' saves overwrite rather than add more.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Count = 0 Then
            objProp = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Add
        Else
            objProp = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Item(1)
        End If

        ' Group 2 holds text and group 1 holds numbers; (2, 1) is the marker that IsPulleyShape
        ' checks.
        objProp.Variable(2, 0).Value = "IronPRO"
        objProp.Variable(2, 1).Value = "PROGears.Pulley"

        objProp.Variable(2, 2).Value = m_strDesCode
        objProp.Variable(2, 3).Value = m_strType
        objProp.Variable(1, 0).Value = m_lIDType
        objProp.Variable(1, 1).Value = m_intZ
        objProp.Variable(1, 2).Value = m_dblD
        objProp.Variable(1, 3).Value = m_dblDm
        objProp.Variable(1, 4).Value = m_dblL
        objProp.Variable(1, 5).Value = m_dblF
        objProp.Variable(1, 6).Value = m_dblDf
        objProp.Variable(1, 7).Value = m_dblDi
        objProp.Variable(1, 8).Value = m_iNumFlangia
        objProp.Variable(1, 10).Value = m_dblDp
        objProp.Variable(1, 11).Value = m_dblDe
        objProp.Variable(2, 15).Value = m_strPasso
        objProp.Variable(1, 16).Value = m_iLargCinghia
        ' VB converts True to -1, and GetData turns any nonzero value back into True.
        objProp.Variable(1, 30).Value = CInt(m_bFastMode)
        objProp.Variable(1, 34).Value = m_iAutoPartNumber

        objProp.Variable(1, 35).Value = m_iPartNameMode

        ' The enum is saved as its number; GetData treats a stored 0 as "not set".
        objProp.Variable(1, 50).Value = m_iUnit
    End Sub

    ''' <summary>
    ''' Loads parameters from the shape's first property component into the fields; if the shape has
    ''' no property component, every field keeps its current value.
    ''' </summary>
    Public Sub GetData(ByVal objShape As Object)
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Count > 0 Then
            Dim objCompProp As Object
            objCompProp = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentProperty).Item(1)
            m_strDesCode = objCompProp.Variable(2, 2).Value
            m_strType = objCompProp.Variable(2, 3).Value
            ' An empty saved type falls back to "HTD".
            If m_strType = "" Then m_strType = "HTD"

            m_lIDType = objCompProp.Variable(1, 0).Value
            m_intZ = objCompProp.Variable(1, 1).Value
            m_dblD = objCompProp.Variable(1, 2).Value
            m_dblDm = objCompProp.Variable(1, 3).Value
            m_dblL = objCompProp.Variable(1, 4).Value
            m_dblF = objCompProp.Variable(1, 5).Value
            m_dblDf = objCompProp.Variable(1, 6).Value
            m_dblDi = objCompProp.Variable(1, 7).Value
            m_iNumFlangia = objCompProp.Variable(1, 8).Value
            m_dblDp = objCompProp.Variable(1, 10).Value
            m_dblDe = objCompProp.Variable(1, 11).Value
            m_strPasso = objCompProp.Variable(2, 15).Value
            m_iLargCinghia = objCompProp.Variable(1, 16).Value

            ' A nonzero stored value becomes True.
            m_bFastMode = objCompProp.Variable(1, 30).Value

            m_iAutoPartNumber = objCompProp.Variable(1, 34).Value

            m_iPartNameMode = objCompProp.Variable(1, 35).Value

            m_iUnit = objCompProp.Variable(1, 50).Value
            ' A stored 0 falls back to cmm, so the Create* conversions always get a unit.
            If m_iUnit = 0 Then m_iUnit = ICAOCommon.UnitUtils.ICUnit.cmm

            ' Authored state is read from the shape itself rather than from a property variable,
            ' and setBOMInformations and CreateComponent write it back.
            m_bAuthoredState = objShape.AuthoredState
        End If
    End Sub

End Class
