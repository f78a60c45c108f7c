' Handles the drop, double-click, selection-modify and update events for parametric component
' shapes. Each event passes a licence gate first. It then reads settings stored in the shape's
' first comment component, looks up the matching row of a data table and writes that row into the
' shape's parameters and sizebox. From these it derives part number, description, name, material
' and custom properties for the bill of materials. State lives in the instance fields between
' calls, so order matters: GetData or UpdateDataInfo fill the naming fields, GetParamsInShape
' fills m_cParamArray, UpdateShapeParamsReadingData and ApplyParameterUsingGrid push values, and
' SetBOMInformations evaluates the schemas and stores everything back through SetData. A drop
' finishes on a timer tick, and the dialogs get this instance through IPROActions so they can call
' back into it.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ICAOCommon
Imports IPROGetICOpenDialogs
Imports interop.ICApiIronCAD
Imports IronCADCOMInterop

''' <summary>
''' Registered for COM under this ProgId and Guid; ClassInterfaceType.None means the runtime
''' generates no class interface for the class itself.
''' </summary>
<ProgId("MelneTo.MelneToActions")> _
<Guid("D6C76B7F-6028-43db-99B8-97D9E00825A5")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class MelneToActions
    Private Property m_strMatNAME As Object
    ''' <summary>
    ''' Set by ModifySelectionAfterLicence, DblClickAfterLicence and DropHook. DropAfterLicence uses
    ''' it as the math utility and for ActiveDoc, so DropHook must have set it before that call.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp = Nothing
    ''' <summary>
    ''' The shape being edited; almost every method and both dialogs act on it. A constructor sets
    ''' it to Nothing when the shape has no comment component.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' Instance shape of the part the member was dropped onto, or Nothing when the drop hit no
    ''' element; OnTimedEvent uses Nothing to decide whether to open the dialog.
    ''' </summary>
    Private m_objHitShape As Object
    Private m_cIZElement As IZElement = Nothing
    Private m_cIZHitElement As IZElement = Nothing
    ''' <summary>
    ''' Snapshot of free parameter values taken at drop time, one entry per parameter as "i;j;name ;
    ''' value". Here i is the position in m_cParamArray and j the 1-based parameter position.
    ''' ResetParameters restores values from it.
    ''' </summary>
    Private m_strOrgParams() As String
    ''' <summary>
    ''' Parameter holders gathered by ParamUtils.GetParamsInShape. Their order must not change
    ''' between GetOriginalParams and ResetParameters, because the entries are matched by index.
    ''' </summary>
    Private m_cParamArray As ArrayList
    Private m_cHitParamArray As ArrayList


    'BOM PROPERTY
    Private m_bAddToBOM As Boolean
    ''' <summary>
    ''' Part number mode, stored in long slot 4: 0 evaluates both schemas, 1 keeps the part number
    ''' as it is, 2 evaluates only the part number schema and 3 only the description schema.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    ''' <summary>
    ''' Density held as MassDensity divided by 1000: GetBOMInformation divides and
    ''' SetBOMInformations multiplies back, so 7850 is held as 7.85.
    ''' </summary>
    Private m_dblDensity As Double
    ''' <summary>
    ''' Naming mode, stored in long slot 8: 1 names the shape after the description, 2 leaves the
    ''' name untouched, and any other value names it after the part number.
    ''' </summary>
    Private m_iPartNameMode As Integer

    'Names convention
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    Private m_strMatCode As String
    Private m_iIDType As Integer
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_strDescrType As String
    Private m_strPNSchema As String
    Private m_strDescrSchema As String
    Private m_strGridPartNumber As String
    ''' <summary>
    ''' Set to the first cell of the matched table row by UpdateShapeParamsReadingData and stored in
    ''' string slot 14.
    ''' </summary>
    Private m_strMainKey As String
    ''' <summary>
    ''' The sub keys are filled in order by populateGridparams with the values resolved from
    ''' bracketed lists in the matched row; they are stored in string slots 18 to 20.
    ''' </summary>
    Private m_strSubKey1 As String
    Private m_strSubKey2 As String
    Private m_strSubKey3 As String

    ''' <summary>
    ''' Custom property title and value pairs; SetBOMInformations(True) writes back only entries
    ''' whose title and value are both non-empty.
    ''' </summary>
    Private m_tDCustoms() As tCustomData

    ''' <summary>
    ''' Folder of the data tables, joined with a backslash to the data file name; stored in string
    ''' slot 3.
    ''' </summary>
    Private m_strNormaDir As String
    Private m_bAutoredState As Boolean
    Private m_bIsConnected As Boolean
    Private m_bRecordNotFound As Boolean
    ''' <summary>
    ''' A negative count turns off rounding of sizebox values in Update and makes schema dimensions
    ''' round to 3 places.
    ''' </summary>
    Private m_iNumOfDecimals As Integer
    ''' <summary>
    ''' Unit in which table values and grid values are expressed; linear parameter values are
    ''' converted between this unit and ICUnit.DefaultUnit whenever they cross between grid and
    ''' shape.
    ''' </summary>
    Private m_iUnit As icaocommon.UnitUtils.ICUnit

    ''' <summary>
    ''' Leaves every field at its default; the shape and application are supplied later by
    ''' ModifySelectionAfterLicence, DblClickAfterLicence or DropHook.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads a shape's stored settings and BOM data. When the shape has no comment component,
    ''' GetData returns False and Shape becomes Nothing, which lets the caller tell it is not such a
    ''' component.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShape = objShapePart
        If GetData(objShapePart) Then
            GetBOMInformation()
            ' GetBOMInformation already tries to resolve the element inside its Try; this second
            ' attempt runs when that one left it Nothing.
            If m_cIZElement Is Nothing Then
                m_cIZElement = XformShapeToIZElement(m_objShape)
            End If
        Else
            m_objShape = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as the one-argument constructor but with an element the caller already resolved, so no
    ''' conversion from the shape happens here.
    ''' </summary>
    Public Sub New(ByVal cIZElement As IZElement, ByVal objShapePart As Object)
        m_cIZElement = cIZElement
        m_objShape = objShapePart
        If GetData(objShapePart) Then
            GetBOMInformation()
        Else
            m_objShape = Nothing
        End If
    End Sub

    Public Property NumOfDecimalInLen() As Integer
        Get
            Return m_iNumOfDecimals
        End Get
        Set(ByVal value As Integer)
            m_iNumOfDecimals = value
        End Set
    End Property

    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = value
        End Set
    End Property

    Public ReadOnly Property Element() As IZElement
        Get
            Return m_cIZElement
        End Get
    End Property

    Public ReadOnly Property Shape() As Object
        Get
            Return m_objShape
        End Get
    End Property

    Public ReadOnly Property ICBaseApp() As Object
        Get
            Return m_cIZBaseApp
        End Get
    End Property

    Public ReadOnly Property HitShape() As Object
        Get
            Return m_objHitShape
        End Get
    End Property

    Public ReadOnly Property HitIZElement() As IZElement
        Get
            Return m_cIZHitElement
        End Get
    End Property

    ''' <summary>
    ''' Folder half of the table path; UpdateShapeParamsReadingData joins it with FileData to locate
    ''' the table.
    ''' </summary>
    Public Property NormativeDir() As String
        Get
            Return m_strNormaDir
        End Get
        Set(ByVal value As String)
            m_strNormaDir = value
        End Set
    End Property

    Public Property AuthoredState() As Boolean
        Get
            Return m_bAutoredState
        End Get
        Set(ByVal value As Boolean)
            m_bAutoredState = value
        End Set

    End Property

    Public Property IsConnected() As Boolean
        Get
            Return m_bIsConnected
        End Get
        Set(ByVal value As Boolean)
            m_bIsConnected = value
        End Set
    End Property

    Public Property KeyCode() As String
        Get
            Return m_strMainKey
        End Get
        Set(ByVal value As String)
            m_strMainKey = value
        End Set
    End Property

    Public Property SubKeyCode1() As String
        Get
            Return m_strSubKey1
        End Get
        Set(ByVal value As String)
            m_strSubKey1 = value
        End Set
    End Property

    Public Property SubKeyCode2() As String
        Get
            Return m_strSubKey2
        End Get
        Set(ByVal value As String)
            m_strSubKey2 = value
        End Set
    End Property

    Public Property SubKeyCode3() As String
        Get
            Return m_strSubKey3
        End Get
        Set(ByVal value As String)
            m_strSubKey3 = value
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

    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal value As Integer)
            m_iAutoPartNumber = value
        End Set
    End Property

    Public Property Density() As Double
        Get
            Return m_dblDensity
        End Get
        Set(ByVal value As Double)
            ' Zero or negative values are ignored and the previous density stays;
            ' SetBOMInformations likewise writes density only when it is above zero.
            If value > 0 Then
                m_dblDensity = value
            End If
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
    ''' An empty value makes UpdateShapeParamsReadingData return at once without a lookup.
    ''' </summary>
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal value As String)
            m_strDataFile = value
        End Set
    End Property

    Public Property FileMaterial() As String
        Get
            Return m_strFileMaterial
        End Get
        Set(ByVal value As String)
            m_strFileMaterial = value
        End Set
    End Property

    Public Property Material() As String
        Get
            Return m_strMatCode
        End Get
        Set(ByVal value As String)
            m_strMatCode = value
        End Set
    End Property

    Public Property IDType() As Integer
        Get
            Return m_iIDType
        End Get
        Set(ByVal value As Integer)
            m_iIDType = value
        End Set
    End Property

    Public Property TypeDescr() As String
        Get
            Return m_strDescrType
        End Get
        Set(ByVal value As String)
            m_strDescrType = value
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
            Return m_strDescription
        End Get
        Set(ByVal value As String)
            m_strDescription = value
        End Set
    End Property

    Public Property SchemaPN() As String
        Get
            Return m_strPNSchema
        End Get
        Set(ByVal value As String)
            m_strPNSchema = value
        End Set
    End Property

    Public Property SchemaDescr() As String
        Get
            Return m_strDescrSchema
        End Get
        Set(ByVal value As String)
            m_strDescrSchema = value
        End Set
    End Property

    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal value As tCustomData())
            m_tDCustoms = value
        End Set
    End Property

    ''' <summary>
    ''' Entry point for modifying a selection. It resolves the base application, refuses while any
    ''' dialog of the process is open, runs the licence check and only then hands over to
    ''' ModifySelectionAfterLicence.
    ''' </summary>
    Public Sub OnDragDropModifySelection(ByVal pDragDropHook As Object)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lError As Long = 0
        Dim lErrorC As Long = 0
        Dim bVerifyLic As Boolean = False
        Dim objApp As Object = pDragDropHook.application
        Dim cIZBaseApp As IZBaseApp = Nothing
        Try
            ' The application object may expose either ZIronCADApp or ZInovateApp; each attempt is
            ' wrapped so that a missing member leaves cIZBaseApp Nothing for the next attempt.
            cIZBaseApp = DirectCast(objApp.ZIronCADApp, IZBaseApp)
        Catch ex As Exception

        End Try
        Try
            If cIZBaseApp Is Nothing Then cIZBaseApp = DirectCast(objApp.ZInovateApp, IZBaseApp)
        Catch ex As Exception

        End Try
        Dim lprocessid As Integer = cIZBaseApp.GetProcessID()

        'Verify if are closed all dialogs
        Dim cOpenedDialogs As New IPROGetICOpenDialogs.GetICOpenWindows()
        ' Returns without any message while another dialog of this process is open.
        If cOpenedDialogs.AreAllDialogsClosed(lprocessid) = False Then
            Exit Sub
        End If

        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False

            ' In the add-in build, only the results LIC_EVAL and LIC_NO set bVerifyLic; any other
            ' result leaves it False and the method returns.
            Select Case cIPROLic.VerifyIronCADAddInLicense(objApp)
                Case IPROMain.IPROLic.LicenseAddinType.LIC_EVAL
                    bVerifyLic = True

                Case IPROMain.IPROLic.LicenseAddinType.LIC_NO
                    bVerifyLic = True
            End Select

        Else
            cIPROLic.SilentMode = False
            ' Outside the add-in build, the licence file in the application folder is checked. It
            ' passes only when the returned code minus lErrorC equals the constant on the next
            ' line.
            lError = cIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lErrorC)
            If lError - lErrorC <> 15061985 Then
                bVerifyLic = False
            Else
                bVerifyLic = True
            End If
        End If
        cIPROLic = Nothing
        If bVerifyLic = False Then Exit Sub

        ModifySelectionAfterLicence(pDragDropHook, cIZBaseApp)
    End Sub

    ''' <summary>
    ''' What OnDragDropModifySelection does once the licence check has passed.
    ''' </summary>
    Friend Sub ModifySelectionAfterLicence(ByVal pDragDropHook As Object, ByVal cIZBaseApp As IZBaseApp)
        Dim objApp As Object
        ' A Nothing application ends the call before any field changes.
        If cIZBaseApp Is Nothing Then Exit Sub
        m_cIZBaseApp = cIZBaseApp

        ' Any exception in the selection handling, such as a shape lacking the expected
        ' components, is swallowed without a message.
        Try
            Dim cPage As Object = pDragDropHook.page
            Dim bItemFound As Boolean = False
            ' A single selected item counts as a bad selection. With two or more items, the first
            ' tube element of the active selection becomes the shape to modify.
            If cPage.SelectedItems(EyeSelectedItemsTypes.eyeActiveSelection).Count > 1 Then
                Dim objItem As Object = cPage.SelectedItems(EyeSelectedItemsTypes.eyeActiveSelection)
                Dim lCount As Integer = objItem.Count
                For i As Integer = 1 To lCount
                    ' Selection items are indexed from 1 to Count.
                    Dim cShape As Object = cPage.SelectedItems(EyeSelectedItemsTypes.eyeActiveSelection).item(i)
                    If IsTubeElement(cShape) Then
                        m_objShape = cShape
                        bItemFound = True
                        Exit For
                    End If
                Next
                If bItemFound Then
                    Dim formDialog As New dlgModify
                    ' The dialog receives the whole active selection, not only the tube element.
                    ' GetData then loads the tube's stored settings into this instance before the
                    ' dialog reads them through IPROActions.
                    formDialog.ActiveSelection = cPage.SelectedItems(EyeSelectedItemsTypes.eyeActiveSelection)
                    'Recupera dati componente
                    GetData(m_objShape)


                    objApp = m_objShape.Application
                    Dim lhWnd As Integer = objApp.hwnd
                    ' The application window handle is wrapped so Show can make it the owner of
                    ' the modeless dialog, which keeps the dialog above that window.
                    Dim window As New Win32HWNDWrapper(lhWnd)

                    formDialog.IPROActions = Me
                    formDialog.Show(window)
                Else
                    MessageBox.Show(My.Resources.SN_BAD_SELECTION, "MelneTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(My.Resources.SN_BAD_SELECTION, "MelneTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Re-reads stored settings and BOM data after an update, then rewrites the BOM fields and name
    ''' without replacing custom properties. The element is resolved again from the given shape,
    ''' replacing any element from an earlier call.
    ''' </summary>
    Public Sub PostUpdate(ByVal objShape As Object)
        'Recupera dati componente
        GetData(objShape)
        m_objShape = objShape

        'Aggiorna i parametri in base ai dati letti
        m_cIZElement = XformShapeToIZElement(objShape)
        System.Diagnostics.Debug.Print(m_cIZElement.Name)
        GetBOMInformation()
        SetBOMInformations(False)
    End Sub

    ''' <summary>
    ''' Sets the post-update action of the first behavior component to eyeUseDelegate; a shape
    ''' without a behavior component is left unchanged.
    ''' </summary>
    Private Sub SetPostUpdateEvent(ByVal objShape As Object)
        If objShape.Components(EyeShapeComponentTypes.eyeBehaviorComponent).Count > 0 Then
            Dim objBehaviorComponent As Object
            objBehaviorComponent = objShape.Components(EyeShapeComponentTypes.eyeBehaviorComponent).Item(1)
            objBehaviorComponent.Variable(EyeBehaviorComponentVariables.eyePostUpdateAction).Value = EyeEventActions.eyeUseDelegate
        End If
    End Sub

    ''' <summary>
    ''' Refreshes a component after its parameters changed. It pushes sizebox-driven parameters into
    ''' the sizebox and copies every parameter into a custom property. It then reloads the BOM
    ''' fields from the element and rewrites them with SetBOMInformations(False) before updating the
    ''' shape.
    ''' </summary>
    Public Sub Update(ByVal objShape As Object)
        Dim cParamArray As New ArrayList
        SetPostUpdateEvent(objShape)

        'Recupera dati componente
        GetData(objShape)

        'Aggiorna i parametri in base ai dati letti
        ParamUtils.GetParamsInShape(objShape, cParamArray, True)

        For i As Integer = 0 To cParamArray.Count - 1
            Dim cPar As Object = cParamArray.Item(i)
            Dim lParCount As Integer = cPar.NumberOfParameters
            For j As Integer = 1 To lParCount
                Dim lParam As Long = cPar.GetParameterAt(j)
                Dim strName As String = cPar.ParameterExpression(lParam).ToString.Trim.ToLower
                ' Only parameters whose expression refers to the sizebox are handled. For example,
                ' expression "Sizebox\Length" lower-cases to "sizebox\length" and its value goes
                ' to eyeSizeboxLength; other names after the prefix match no case and are ignored.
                If strName.StartsWith("sizebox") Then
                    strName = strName.Replace("sizebox\", "")
                    Dim cSizebox As Object = objShape.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
                    Dim dValue As Double = cPar.Parametervalue(lParam)

                    ' With m_iNumOfDecimals 2, a value of 12.3456 becomes 12.35; a negative count
                    ' keeps the full value.
                    If m_iNumOfDecimals >= 0 Then
                        dValue = Math.Round(cPar.Parametervalue(lParam), m_iNumOfDecimals)
                    End If
                    Select Case strName
                        Case "height"
                            cSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeight).Value = dValue
                        Case "width"
                            cSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxWidth).Value = dValue
                        Case "length"
                            cSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxLength).Value = dValue
                    End Select
                End If
            Next
        Next

        m_objShape = objShape
        m_cIZElement = XformShapeToIZElement(objShape)
        System.Diagnostics.Debug.Print(m_cIZElement.Name)
        GetCustomData(m_cIZElement)
        Dim cIZBaseOpt As IZBaseAppOptions
        cIZBaseOpt = m_cIZElement.Application
        Dim lPrecision As Integer
        ' Custom property values are rounded to the application's dialog precision, independent of
        ' m_iNumOfDecimals.
        lPrecision = cIZBaseOpt.General.DialogPrecision
        Dim cIZCustomMgr As IZCustomPropMgr
        cIZCustomMgr = m_cIZElement.CustomPropMgr(True)

        For i As Integer = 0 To cParamArray.Count - 1
            Dim cPar As Object = cParamArray.Item(i)
            Dim lParCount As Integer = cPar.NumberOfParameters
            For j As Integer = 1 To lParCount
                Dim lParam As Long = cPar.GetParameterAt(j)
                Dim strPar As String = cPar.ParameterName(lParam)
                Dim dValue As Double = Math.Round(cPar.Parametervalue(lParam), lPrecision)

                ' Each AddCustomProp failure is ignored on its own, so one bad name does not stop
                ' the remaining parameters.
                Try
                    cIZCustomMgr.AddCustomProp(strPar, dValue)
                Catch ex As Exception

                End Try
            Next
        Next

        Try
            ' Assemblies and parts expose the BOM fields through different interfaces; the Try
            ' covers elements that convert to neither.
            If m_cIZElement.[Type] = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZAsm As IZAssembly
                cIZAsm = DirectCast(m_cIZElement, IZAssembly)
                m_strDescription = cIZAsm.BOMDescription
                m_strPartNumber = cIZAsm.BOMPartNumber
                m_bAddToBOM = cIZAsm.IncludedInBOM
            Else
                Dim cIZPart As IZPart
                cIZPart = DirectCast(m_cIZElement, IZPart)
                m_strDescription = cIZPart.BOMDescription
                m_strPartNumber = cIZPart.BOMPartNumber
                m_bAddToBOM = cIZPart.IncludedInBOM
            End If
        Catch ex As Exception

        End Try

        ' False keeps the custom properties just written instead of replacing them with
        ' m_tDCustoms.
        SetBOMInformations(False)
        objShape.update()
        cParamArray.Clear()
        cParamArray = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same gate as OnDragDropModifySelection, but the file-based licence check runs in
    ''' silent mode. On success, DblClickAfterLicence opens the edit dialog.
    ''' </summary>
    Public Sub DblClick(ByVal objShape As Object, ByVal x As Long, ByVal Y As Long)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lError As Long = 0
        Dim lErrorC As Long = 0
        Dim bVerifyLic As Boolean = False
        Dim objApp As Object = objShape.application

        Dim cIZBaseApp As IZBaseApp = Nothing
        Try
            cIZBaseApp = DirectCast(objApp.ZIronCADApp, IZBaseApp)
        Catch ex As Exception

        End Try
        Try
            If cIZBaseApp Is Nothing Then cIZBaseApp = DirectCast(objApp.ZInovateApp, IZBaseApp)
        Catch ex As Exception

        End Try

        Dim lprocessid As Integer = cIZBaseApp.GetProcessID()

        'Verify if are closed all dialogs
        Dim cOpenedDialogs As New IPROGetICOpenDialogs.GetICOpenWindows()
        If cOpenedDialogs.AreAllDialogsClosed(lprocessid) = False Then
            Exit Sub
        End If

        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False

            Select Case cIPROLic.VerifyIronCADAddInLicense(objApp)
                Case IPROMain.IPROLic.LicenseAddinType.LIC_EVAL
                    bVerifyLic = True

                Case IPROMain.IPROLic.LicenseAddinType.LIC_NO
                    bVerifyLic = True
            End Select

        Else
            cIPROLic.SilentMode = True
            lError = cIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lErrorC)
            If lError - lErrorC <> 15061985 Then
                bVerifyLic = False
            Else
                bVerifyLic = True
            End If
        End If

        If bVerifyLic Then
            DblClickAfterLicence(objShape, cIZBaseApp)
        End If
    End Sub

    ''' <summary>
    ''' What DblClick does once the licence check has passed.
    ''' </summary>
    Friend Sub DblClickAfterLicence(ByVal objShape As Object, ByVal cIZBaseApp As IZBaseApp)
        Dim objApp As Object
            ' Everything the edit dialog reads is loaded here first: application, authored state,
            ' element, parameter list, BOM fields, stored settings and custom properties.
            m_objShape = objShape
            m_cIZBaseApp = cIZBaseApp
            m_bAutoredState = objShape.AuthoredState
            m_cIZElement = XformShapeToIZElement(m_objShape)
            m_cParamArray = New ArrayList
            ' The parameter list is kept in m_cParamArray, so the dialog can call
            ' ApplyParameterUsingGrid with Nothing and reach these holders.
            ParamUtils.GetParamsInShape(m_objShape, m_cParamArray, True)

            'Manage BOM data
            Try
                If m_cIZElement.[Type] = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cIZAsm As IZAssembly
                    cIZAsm = DirectCast(m_cIZElement, IZAssembly)
                    m_strPartNumber = cIZAsm.BOMPartNumber
                    m_strDescription = cIZAsm.BOMDescription
                    m_bAddToBOM = cIZAsm.IncludedInBOM
                Else
                    Dim cIZPart As IZPart
                    cIZPart = DirectCast(m_cIZElement, IZPart)
                    m_strPartNumber = cIZPart.BOMPartNumber
                    m_strDescription = cIZPart.BOMDescription
                    m_bAddToBOM = cIZPart.IncludedInBOM
                End If
            Catch ex As Exception

            End Try


            ' GetData runs after the BOM fields are read and does not touch them, so values from
            ' both sources are kept.
            GetData(m_objShape)

            GetCustomData(m_cIZElement)

            Dim cDialog As New dlgSelectComponent
            objApp = m_objShape.application

            Dim lhWnd As Integer = objApp.hwnd
            Dim cWin32Prg As New Win32HWNDWrapper(lhWnd)

            ' OnEdit True marks an edit of an existing member; the drop path opens the same dialog
            ' with False.
            cDialog.OnEdit = True
            cDialog.IPROActions = Me
            cDialog.Show(cWin32Prg)
    End Sub

    ''' <summary>
    ''' Handles a member just dropped into the scene. When a dialog of the process is open or the
    ''' licence check fails, the dropped shape is deleted, so the scene is left as before the drop.
    ''' </summary>
    Public Sub DropHook(ByVal objShape As Object, ByVal pDragDropHook As Object)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lError As Long = 0
        Dim lErrorC As Long = 0
        Dim bVerifyLic As Boolean = False
        Dim objApp As Object = objShape.application


        Try
            ' Unlike the other entry points, the application goes straight into m_cIZBaseApp,
            ' which DropAfterLicence needs for the math utility and the active document.
            m_cIZBaseApp = DirectCast(objApp.ZIronCADApp, IZBaseApp)
        Catch ex As Exception

        End Try
        Try
            If m_cIZBaseApp Is Nothing Then m_cIZBaseApp = DirectCast(objApp.ZInovateApp, IZBaseApp)
        Catch ex As Exception

        End Try

        Dim lprocessid As Integer = m_cIZBaseApp.GetProcessID()

        'Verify if are closed all dialogs
        Dim cOpenedDialogs As New IPROGetICOpenDialogs.GetICOpenWindows()
        If cOpenedDialogs.AreAllDialogsClosed(lprocessid) = False Then
            'IF ARE OPEN SOME DIALOGS .. delete the member and return
            Dim cSceneUtils As New ICAOCommon.SceneUtils
            cSceneUtils.DeleteShape(objShape)
            Exit Sub
        End If

        If cIPROLic.IsIronCADAddinVersion Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.LIC_EVAL
                    bVerifyLic = True

                Case IPROMain.IPROLic.LicenseAddinType.LIC_NO
                    bVerifyLic = True

            End Select
        Else
            cIPROLic.SilentMode = False
            lError = cIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lErrorC)
            If lError - lErrorC <> 15061985 Then
                bVerifyLic = False
            Else
                bVerifyLic = True
            End If
        End If

        If bVerifyLic Then
            DropAfterLicence(objShape, pDragDropHook)

        Else
            Dim cSceneUtils As New ICAOCommon.SceneUtils
            cSceneUtils.DeleteShape(objShape)
            cSceneUtils = Nothing
        End If
    End Sub

    ''' <summary>
    ''' What DropHook does once the licence check has passed.
    ''' </summary>
    Friend Sub DropAfterLicence(ByVal objShape As Object, ByVal pDragDropHook As Object)
            ' Receives the 16 values of the drop target's matrix from GetFastenerParent, in the
            ' row order that GetMatrix4dFromArray reads them.
            Dim dblCompMtx(15) As Double
            Dim cMatrix4d As New ICAOCommon.ICMatrix4d  'IC Object
            Dim cPointDrop As Object ' the drop target's parent shape (it fills the matrix)
            cPointDrop = pDragDropHook.GetFastenerParent(dblCompMtx)


            'Add code to retrieve drop target assembly's matrix and convert to 4d with T-point
            cMatrix4d = GetMatrix4dFromArray(dblCompMtx, pDragDropHook.Page)

            'Add code to retreive drag-drop point in screen space from the DragDropHook
            Dim cScreenPoint As ICAOCommon.ICVector4d
            cScreenPoint = GetDropPositionInScene(pDragDropHook, cMatrix4d)

            'Add code to transform the drop point to the target T-point
            Dim cdrop(2) As Double
            cdrop(0) = cScreenPoint.X
            cdrop(1) = cScreenPoint.Y
            cdrop(2) = cScreenPoint.Z
            Dim cIZMath As IZMathUtility
            ' The conversion from the base application to IZMathUtility happens at run time and
            ' works only when the application object also implements that interface.
            cIZMath = m_cIZBaseApp

            Dim pointObjICAD As ZMathPoint
            pointObjICAD = cIZMath.CreateMathPoint(cdrop)


            m_objShape = objShape
            ' Cleared first so that a target from an earlier drop on this instance is not reused.
            m_objHitShape = Nothing
            ':::::::::::::::::::::Accesso alla Libreria e inserimento nuova istanza::::::::::::::
            If pDragDropHook.HitElement Is Nothing = False Then
                ' The part returned for the hit element supplies both the instance shape, read by
                ' GetData and GetNormativa below, and the element used as HitIZElement.
                Dim cPart As Object = pDragDropHook.HitElement.part(True)
                m_objHitShape = cPart.instanceshape
                m_cIZHitElement = XFormTShapeToIZElement(m_cIZBaseApp.ActiveDoc, cPart)
            End If

            ' A dropped member always starts in the BOM, on the element as well as in m_bAddToBOM.
            ' UpdateDataInfo may later reset m_bAddToBOM from the AddToBOM setting.
            m_bAddToBOM = True
            m_cIZElement = XformShapeToIZElement(m_objShape)
            If m_cIZElement.[Type] = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZAssy As IZAssembly = m_cIZElement
                cIZAssy.IncludedInBOM = True
            Else
                Dim cIZPart As IZPart = m_cIZElement
                cIZPart.IncludedInBOM = True
            End If

            m_cParamArray = New ArrayList
            ' ReDim to one element leaves index 0 empty; GetOriginalParams appends after it and
            ' ResetParameters skips empty entries.
            ReDim m_strOrgParams(0)
            ParamUtils.GetParamsInShape(m_objShape, m_cParamArray, True)
            GetOriginalParams()
            m_bRecordNotFound = False
            Dim strErrors As String = ""
            ' Dropping onto an existing member copies that member's stored settings into this
            ' instance, so its folder, keys and decimal count carry over. The folder falls back to
            ' the Norma setting and then to "UNI". UpdateDataInfo afterwards recomputes data file,
            ' schemas, modes and material.
            If m_objHitShape Is Nothing = False Then
                GetData(m_objHitShape)
                Dim strNorma As String = GetNormativa(m_objHitShape)
                If strNorma = "" Then
                    strNorma = GetSetting("IronPROXT-MelneTo", "Norma", "Name")
                    If strNorma = "" Then
                        strNorma = "UNI"
                    End If
                End If
                m_strNormaDir = strNorma
            End If
            UpdateDataInfo()

            'Manage parameters and apply parameters
            Dim cResultTimer As New Timer()
            ' The table lookup and dialog run on a Windows Forms timer tick about 150 ms later, on
            ' the UI thread after DropHook has returned. OnTimedEvent disables the timer, so it
            ' fires only once.
            AddHandler cResultTimer.Tick, AddressOf OnTimedEvent
            cResultTimer.Interval = 150
            cResultTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' First tries to find the table row for the member's key parameters and apply it. If that
    ''' fails, the parameters are restored to their drop-time values and the lookup runs again
    ''' without applying, which only refreshes the main key or the error text.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)
        Dim cTimer As Timer = DirectCast(source, Timer)
        cTimer.Enabled = False
        Dim bStatus As Boolean
        Dim strprocessErrors As String = ""
        bStatus = UpdateShapeParamsReadingData(True, strprocessErrors)
        If bStatus = False Then
            ResetParameters()
            strprocessErrors = ""
            UpdateShapeParamsReadingData(False, strprocessErrors)
        End If
        m_objShape.page.update()

        ' A missing DropBehavior setting reads as 0. DropBehavior 0 always opens the selection
        ' dialog, 1 opens it only when the member was not dropped onto an element, and any other
        ' value never opens it.
        Dim strdropBehavior As Object = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "DropBehavior", CStr(0)))

        If strdropBehavior = 0 Or (strdropBehavior = 1 And m_objHitShape Is Nothing) Then
            Dim dlg As New dlgSelectComponent
            Dim lhWnd As Integer = m_objShape.application.hwnd
            Dim cWin32Prg As New Win32HWNDWrapper(lhWnd)

            dlg.OnEdit = False
            dlg.IPROActions = Me
            dlg.Show(cWin32Prg)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the stored settings of the current shape into the fields, discarding any unsaved
    ''' changes to them.
    ''' </summary>
    Public Sub UpdateData()
        GetData(m_objShape)
    End Sub

    ''' <summary>
    ''' Releases the parameter list; after this, ApplyParameterUsingGrid needs an explicit list and
    ''' ResetParameters has nothing to iterate.
    ''' </summary>
    Public Sub TerminateClass()
        If m_cParamArray Is Nothing = False Then
            m_cParamArray.Clear()
            m_cParamArray = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Applies a two-column name and value grid to the shape. A first pass picks out the PartNumber
    ''' and RGB rows, and a second writes every other named row into the matching parameter or
    ''' sizebox. The "MelneTo" attribute set, custom properties and surface colours are then rebuilt
    ''' from the same grid. Returns True only when at least one free parameter was written.
    ''' </summary>
    Public Function ApplyParameterUsingGrid(ByVal cGrid As DataGridView, ByVal cParamArray As ArrayList) As Boolean
        ' Nothing falls back to the list gathered on double-click or drop.
        If cParamArray Is Nothing Then
            cParamArray = m_cParamArray
        End If
        Dim lColor As Integer = -1

        For i As Integer = 0 To cGrid.Rows.Count - 1
            Dim strName As String = cGrid.Rows(i).Cells(0).Value
            Dim strValue As String = cGrid.Rows(i).Cells(1).Value
            System.Diagnostics.Debug.Print(i & "   " & strName & "   " & strValue)

            If strName = "PartNumber" Then
                m_strGridPartNumber = strValue
            End If
            ' An RGB row of "255,128,0" becomes RGB(255,128,0) = 33023. A value with fewer than
            ' three parts leaves lColor at -1, which later resets the finish.
            If strName = "RGB" Then
                'recupera il valore R G B
                If strValue <> "" Then
                    Dim cRGBParts() As String
                    cRGBParts = strValue.Trim.Split(",")
                    If cRGBParts.Length > 2 Then
                        lColor = RGB(Val(cRGBParts(0)), Val(cRGBParts(1)), Val(cRGBParts(2)))
                    End If
                End If
            End If
        Next

        For i As Integer = 0 To cGrid.Rows.Count - 1
            Dim strName As String = cGrid.Rows(i).Cells(0).Value
            ' Empty names come from the unfilled rows of populateGridparams and are skipped; so is
            ' any row whose value is Nothing.
            If strName <> "" And Not strName = "PartNumber" Then
                Dim strValue As String = cGrid.Rows(i).Cells(1).Value
                If strValue Is Nothing Then
                Else    'verifica se il parametro è modificabile altrimenti non aggiorna
                    For j As Integer = 0 To cParamArray.Count - 1
                        Dim cPar As Object = cParamArray.Item(j)
                        Dim lParCount As Integer = cPar.NumberOfParameters
                        For k As Integer = 1 To lParCount
                            Dim lParam As Long = cPar.GetParameterAt(k)
                            Dim strNameComp As String = cPar.ParameterName(lParam)
                            ' Grid names are trimmed before the comparison; parameter names are
                            ' compared as they are.
                            If strNameComp = strName.Trim Then
                                ' A parameter without an expression is free and takes the value
                                ' directly. Val needs a dot, so "21,3" becomes 21.3 first. Only
                                ' linear parameters are converted from m_iUnit to the default
                                ' unit.
                                If cPar.ParameterExpression(lParam) = "" Then
                                    Dim dval As Double
                                    dval = Val(strValue.Replace(",", "."))
                                    If cPar.ParameterType(lParam) = EyeParameterTypes.eyeLinearParameter Then
                                        Dim cUnitConv As New ICAOCommon.UnitUtils
                                        dval = cUnitConv.ConvertUnits(m_objShape.page, dval, m_iUnit, UnitUtils.ICUnit.DefaultUnit)
                                    End If
                                    cPar.ParameterValue(lParam) = dval
                                    ApplyParameterUsingGrid = True
                                Else
                                    ' A driven parameter is not set directly. When its expression
                                    ' points at the sizebox, the value goes to the sizebox
                                    ' variable instead, converted from m_iUnit whatever the
                                    ' parameter type.
                                    Dim dval As Double
                                    dval = Val(strValue.Replace(",", "."))
                                    Dim cUnitConv As New ICAOCommon.UnitUtils
                                    dval = cUnitConv.ConvertUnits(m_objShape.page, dval, m_iUnit, UnitUtils.ICUnit.DefaultUnit)

                                    Dim strParName As String = cPar.ParameterExpression(lParam)
                                    strParName = strParName.ToString.Trim.ToLower
                                    If strParName.StartsWith("sizebox") Then
                                        strParName = strParName.Replace("sizebox\", "")
                                        Dim cSizebox As Object = m_objShape.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
                                        Select Case strParName
                                            Case "height"
                                                cSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeight).Value = dval
                                            Case "width"
                                                cSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxWidth).Value = dval
                                            Case "length"
                                                cSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxLength).Value = dval
                                        End Select
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            End If
        Next
        'Aggiunge i parametri custom al componente
        If m_cIZElement Is Nothing = False Then
            ' The "MelneTo" attribute set is removed and created again, so it holds exactly
            ' the rows of this grid. evaluateSchemaExpression reads <@name> from it.
            Dim cIZAttrMgr As IZAttributeMgr = Nothing
            Try
                cIZAttrMgr = m_cIZElement.AttributeMgr
                Dim cIZAttributeSet As IZAttributeSet
                cIZAttributeSet = cIZAttrMgr.GetAttributeSet("MelneTo")
                If Not cIZAttributeSet Is Nothing Then
                    cIZAttributeSet = Nothing
                    cIZAttrMgr.RemoveAttributeSet("MelneTo")
                End If
            Catch ex As Exception

            End Try

            ' When reading the attribute manager failed, no set is created and the attribute step
            ' is skipped.
            If cIZAttrMgr Is Nothing = False Then
                Dim cIZAttributeSet As IZAttributeSet
                cIZAttributeSet = cIZAttrMgr.CreateAttributeSet("MelneTo")

                If cIZAttributeSet Is Nothing = False Then
                    For i As Integer = 0 To cGrid.Rows.Count - 1
                        Dim strTitle As String = cGrid.Rows(i).Cells(0).Value
                        If strTitle <> "" Then
                            Dim strValue As String = cGrid.Rows(i).Cells(1).Value
                            cIZAttributeSet.Add(strTitle, strValue)
                        End If
                    Next
                End If
            End If

            ' Norma and Material are written first, then one property per named grid row; each add
            ' is guarded on its own.
            Dim cIZCustomMgr As IZCustomPropMgr
            cIZCustomMgr = m_cIZElement.CustomPropMgr(True)
            Try
                cIZCustomMgr.AddCustomProp("Norma", m_strNormaDir)
            Catch ex As Exception

            End Try
            Try
                cIZCustomMgr.AddCustomProp("Material", m_strMatCode)
            Catch ex As Exception

            End Try

            For i As Integer = 0 To cGrid.Rows.Count - 1
                Dim strTitle As String = cGrid.Rows(i).Cells(0).Value
                If strTitle <> "" Then
                    Dim strValue As String = cGrid.Rows(i).Cells(1).Value

                    Try
                        cIZCustomMgr.AddCustomProp(strTitle, strValue)
                    Catch ex As Exception

                    End Try
                End If
            Next


            ' A surface shape is coloured directly, and a solid shape through the surface shapes
            ' in its first group component. lColor above 0 applies the colour and anything else
            ' restores the default finish, so RGB 0,0,0 (value 0) also resets.
            If m_objShape.type = EyeShapeTypes.eyeSurfaceShape Then
                'verifica colori
                If lColor > 0 Then
                    SetSurfaceFinish(m_objShape, lColor)
                Else
                    ResetSurfaceFinish(m_objShape)
                End If
            End If
            If m_objShape.type = EyeShapeTypes.eyeSolidShape Then
                If m_objShape.Components(EyeShapeComponentTypes.eyeGroupComponent).Count > 0 Then
                    Dim objShapes As Object = m_objShape.Components(EyeShapeComponentTypes.eyeGroupComponent).Item(1).Shapes
                    Dim jCount As Integer = objShapes.Count
                    For j As Integer = 1 To jCount
                        Dim cSingleShape As Object = objShapes.Item(j)
                        If cSingleShape.type = EyeShapeTypes.eyeSurfaceShape Then
                            If lColor > 0 Then
                                SetSurfaceFinish(cSingleShape, lColor)
                            Else
                                ResetSurfaceFinish(cSingleShape)
                            End If
                        End If
                        ' Nested parts marked "IronPRO" get the current unit in long slot 50. The
                        ' first shape of their display component is then updated.
                        If IsIronPROPart(cSingleShape) Then
                            setUnitOfMeasureInIronPROPart(cSingleShape)
                            cSingleShape.Components(EyeShapeComponentTypes.eyeDisplayComponent).Item(1).Shapes.item(1).update()
                        End If
                    Next
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Creates a look component when the shape has none, then sets the surface colour of the first
    ''' look component and updates the shape.
    ''' </summary>
    Public Sub SetSurfaceFinish(ByVal objShape As Object, ByVal icolor As Integer)
        If objShape Is Nothing Then Exit Sub
        Dim objLookCollection As Object
        objLookCollection = objShape.Components(EyeShapeComponentTypes.eyeLookComponent)

        Dim objLookComp As Object

        If objLookCollection.Count = 0 Then
            objLookComp = objLookCollection.Add()
        Else
            objLookComp = objLookCollection.Item(1)
        End If

        Dim objSurfaceFinish As Object
        objSurfaceFinish = objLookComp.SurfaceFinish
        objSurfaceFinish.SurfaceColor = icolor

        objShape.Update()
    End Sub

    ''' <summary>
    ''' Restores the default surface finish through ICSurfaceFinish; the shape is not updated here.
    ''' </summary>
    Private Sub ResetSurfaceFinish(ByVal objShape As Object)
        Dim cSurfaceF As New ICAOCommon.ICSurfaceFinish
        cSurfaceF.Shape = objShape
        cSurfaceF.AssignDefaults()
        cSurfaceF = Nothing
    End Sub

    ''' <summary>
    ''' Stores m_iUnit in long slot 50 of the part's first comment component; a part without one is
    ''' left unchanged.
    ''' </summary>
    Private Sub setUnitOfMeasureInIronPROPart(ByVal objPart As Object)
        If objPart.Components(EyeShapeComponentTypes.eyeCommentComponent).Count > 0 Then
            Dim objVarComponent As Object
            objVarComponent = objPart.Components(EyeShapeComponentTypes.eyeCommentComponent).Item(1)
            objVarComponent.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 50).Value = m_iUnit
        End If
    End Sub

    ''' <summary>
    ''' Reads part number, description, BOM flag, custom properties and density from the element
    ''' into the fields. It always returns True; failures are swallowed and leave whatever was read
    ''' before them.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Dim cIZPart As IZPart

        Try
            If m_cIZElement Is Nothing Then
                m_cIZElement = XformShapeToIZElement(m_objShape)
            End If
            ' The element is read through IZPart; if that conversion fails, the remaining reads in
            ' this Try, custom properties included, are skipped.
            cIZPart = m_cIZElement
            m_strDescription = cIZPart.BOMDescription
            m_strPartNumber = cIZPart.BOMPartNumber
            m_bAddToBOM = cIZPart.IncludedInBOM
            Dim cICustoms As IZCustomPropMgr
            cICustoms = m_cIZElement.CustomPropMgr(True)
            ' Starts with 26 slots; with more than 25 properties it grows to Count + 6 slots, so
            ' 30 properties give 36. Unused slots keep empty titles.
            m_tDCustoms = New tCustomData(25) {}
            If cICustoms.Count > 25 Then
                ReDim m_tDCustoms(cICustoms.Count + 5)
            End If
            For i As Integer = 0 To cICustoms.Count - 1
                Dim strTitle As String = ""
                Dim objValue As Object = Nothing
                cICustoms.GetAt(i, strTitle, objValue)
                m_tDCustoms(i).strTitle = strTitle
                ' A Nothing value becomes an empty string, so later comparisons against "" behave
                ' the same for missing values.
                m_tDCustoms(i).strValue = If(objValue Is Nothing, "", objValue.ToString)
            Next

        Catch ex As Exception

        End Try

        Try
            Dim cIZProp As IZPartProperty
            cIZProp = DirectCast(m_cIZElement, IZPartProperty)
            m_dblDensity = cIZProp.MassDensity / 1000
        Catch ex As Exception

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Derives part number, description and shape name from the schemas according to
    ''' m_iAutoPartNumber and m_iPartNameMode. It writes them and the BOM flag to the element and,
    ''' on True, replaces the custom properties with m_tDCustoms. It then stores settings with
    ''' SetData and sets density and material on parts. The schemas read the "MelneTo" attribute
    ''' set, so ApplyParameterUsingGrid must run first when grid values should appear.
    ''' </summary>
    Public Function SetBOMInformations(ByVal bUpdateCustomData As Boolean) As Boolean
        Dim strNewName As String = ""
        If m_iAutoPartNumber <> 1 Then
            ' With schema "<D>-<M>", description type "Pipe" and material "S235", the part number
            ' becomes "Pipe-S235". Mode values above 3 evaluate nothing and leave strNewName
            ' empty.
            If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then  'Schema Part number
                m_strPartNumber = evaluateSchemaExpression(m_strPNSchema)
                strNewName = m_strPartNumber
            End If
            If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then  'Schema Descrizione
                m_strDescription = evaluateSchemaExpression(m_strDescrSchema)
                strNewName = m_strPartNumber
            End If
        Else  'Ridà importanza al PartNumber
            strNewName = m_strPartNumber
        End If

        ' Mode 1 overrides the candidate with the description. An empty candidate leaves the shape
        ' name unchanged, and mode 2 never renames.
        If m_iPartNameMode = 1 Then
            strNewName = m_strDescription
        End If
        If Not strNewName = "" Then
            If Not m_iPartNameMode = 2 Then
                ' The same name is copied to every link of the shape.
                m_objShape.Name = strNewName
                Dim cLinks As Object
                cLinks = m_objShape.Links
                If Not cLinks Is Nothing Then
                    Dim jCount As Integer = cLinks.Count
                    For j As Integer = 1 To jCount
                        cLinks.Item(j).Name = strNewName
                    Next
                End If
            End If
        End If

        Try
            If m_cIZElement.[Type] = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZAsm As IZAssembly
                cIZAsm = DirectCast(m_cIZElement, IZAssembly)
                cIZAsm.BOMDescription = m_strDescription
                cIZAsm.BOMPartNumber = m_strPartNumber
                cIZAsm.IncludedInBOM = m_bAddToBOM
            Else
                Dim cIZPart As IZPart
                cIZPart = DirectCast(m_cIZElement, IZPart)

                cIZPart.BOMDescription = m_strDescription
                cIZPart.BOMPartNumber = m_strPartNumber
                cIZPart.IncludedInBOM = m_bAddToBOM
            End If
        Catch ex As Exception

        End Try
        ' True replaces all custom properties: RemoveAt(1) is called once per existing one. Then
        ' only pairs with both a title and a value are added, and a missing array is first given
        ' 51 empty slots.
        If bUpdateCustomData Then
            If m_tDCustoms Is Nothing Then
                ReDim m_tDCustoms(50)
            End If
            Dim cICustoms As IZCustomPropMgr
            cICustoms = m_cIZElement.CustomPropMgr(True)
            Dim lCustomCount As Integer = cICustoms.Count
            For i As Integer = 1 To lCustomCount
                cICustoms.RemoveAt(1)
            Next

            If Not m_tDCustoms Is Nothing Then
                If m_tDCustoms.Length > 0 Then
                    For i As Integer = 0 To m_tDCustoms.Length - 1
                        If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                            cICustoms.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue)
                        End If
                    Next
                End If
            End If
        End If

        'Aggiorna Shape
        SetData(m_objShape)

        ' Density and material are set only on non-assemblies; MassDensity receives the stored
        ' value times 1000, and only when it is above zero.
        Try
            If m_cIZElement.[Type] <> eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZProp As IZPartProperty
                cIZProp = DirectCast(m_cIZElement, IZPartProperty)
                If m_dblDensity > 0 Then
                    cIZProp.MassDensity = m_dblDensity * 1000
                End If
                cIZProp.SetMaterialName(m_strMatCode)
            End If
        Catch ex As Exception

        End Try
    End Function

    Private Function evaluateSchemaExpression(ByVal strExpr As String) As String
        Dim cReturnValue As String
        cReturnValue = strExpr

        Try
            cReturnValue = cReturnValue.Replace("<D>", m_strDescrType)
            cReturnValue = cReturnValue.Replace("<M>", m_strMatCode)
            cReturnValue = cReturnValue.Replace("<@PN>", m_strGridPartNumber)

            ' "<@DN>x<@S>" with attributes DN = "21,3" and S = "2" gives "21.3x2". A name without
            ' an attribute keeps its placeholder, and the search moves past its '@'.
            Dim lReadIDx As Integer = cReturnValue.IndexOf("@")
            If lReadIDx >= 0 Then
                Dim cIZAttSetElement As IZAttributeSet
                If m_cIZElement Is Nothing = False Then
                    Dim cIZAttrMgr As IZAttributeMgr
                    cIZAttrMgr = m_cIZElement.AttributeMgr
                    cIZAttSetElement = cIZAttrMgr.GetAttributeSet("MelneTo")
                    If Not cIZAttSetElement Is Nothing Then
                        Do
                            Dim lEndIdx As Integer = cReturnValue.IndexOf(">", lReadIDx + 1)
                            Dim strAttrName As String = cReturnValue.Substring(lReadIDx + 1, lEndIdx - (lReadIDx + 1))
                            Dim strAttrValue As String
                            strAttrValue = GetAttributeValue(cIZAttSetElement, strAttrName)
                            If Not strAttrValue Is Nothing Then
                                cReturnValue = cReturnValue.Replace("<@" & strAttrName & ">", strAttrValue.Replace(",", "."))
                            End If
                            ' A replacement can leave the text shorter than the current index:
                            ' "21.3x2" has length 6 while the index is 6. The index then becomes
                            ' 0, so the next search starts at 1 rather than past the end, where
                            ' IndexOf would throw.
                            If lReadIDx >= cReturnValue.Length Then
                                lReadIDx = CInt(lReadIDx = 0)
                            End If
                            lReadIDx = cReturnValue.IndexOf("@", lReadIDx + 1)
                        Loop Until lReadIDx < 0
                    End If
                End If
            End If

            'Manage Shape info
            If cReturnValue.Contains("<SB_") Then
                ' Length, width and height are the X, Y and Z extents of the element's bounding
                ' box; if it cannot be computed, the <SB_...> placeholders stay in the text.
                Dim cBounding As MelneTo.IPROElementBoundingBox = New MelneTo.IPROElementBoundingBox(m_cIZElement)
                If cBounding.CalculateBoundingBox = True Then
                    Dim CDisH As Double = cBounding.DistZ 'Altezza
                    Dim CDisW As Double = cBounding.DistY 'Larghezza
                    Dim CDisL As Double = cBounding.DistX 'Lunghezza

                    If Not m_iNumOfDecimals < 0 Then
                        ' Dimensions are rounded to m_iNumOfDecimals places, with the decimal
                        ' comma of some locales turned into a dot.
                        cReturnValue = cReturnValue.Replace("<SB_L>", Math.Round(CDisL, m_iNumOfDecimals).ToString.Replace(",", "."))
                        cReturnValue = cReturnValue.Replace("<SB_H>", Math.Round(CDisH, m_iNumOfDecimals).ToString.Replace(",", "."))
                        cReturnValue = cReturnValue.Replace("<SB_W>", Math.Round(CDisW, m_iNumOfDecimals).ToString.Replace(",", "."))
                    Else
                        cReturnValue = cReturnValue.Replace("<SB_L>", Math.Round(CDisL, 3).ToString.Replace(",", "."))
                        cReturnValue = cReturnValue.Replace("<SB_H>", Math.Round(CDisH, 3).ToString.Replace(",", "."))
                        cReturnValue = cReturnValue.Replace("<SB_W>", Math.Round(CDisW, 3).ToString.Replace(",", "."))
                    End If
                End If
            End If
        Catch ex As Exception
        End Try


        Return cReturnValue
    End Function

    ''' <summary>
    ''' Returns the attribute's value, or Nothing when the set has no such item or reading it
    ''' throws.
    ''' </summary>
    Private Function GetAttributeValue(ByVal cIZAttrSet As IZAttributeSet, _
                                       ByVal strAttrName As String) As Object
        Dim objReturnValue As Object = Nothing
        Try
            Dim cIZAttribute As IZAttribute
            cIZAttribute = cIZAttrSet.Item(strAttrName)
            If cIZAttribute Is Nothing = False Then
                objReturnValue = cIZAttribute.AttributeValue
            End If
        Catch ex As Exception
        End Try
        Return objReturnValue
    End Function

    ''' <summary>
    ''' Stores the naming fields in the shape's first comment component and creates one if needed.
    ''' String slot 1 holds the "MelneTo" marker checked by IsTubeElement. Slots 0 and 2 are
    ''' never written here.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim objPropertyComp As Object
        If objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Count = 0 Then
            objPropertyComp = objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Add()
        Else
            objPropertyComp = objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Item(1)
        End If

        ' Slot map shared with GetData. Strings: 3 folder, 4 and 5 schemas, 6 description type, 14
        ' main key, 15 data file, 16 material code, 17 material file, 18 to 20 sub keys. Longs: 4
        ' part number mode, 5 ID type, 7 decimals, 8 name mode. A slot change here needs the same
        ' change in GetData.
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 1).Value = "MelneTo"
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 3).Value = m_strNormaDir
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 4).Value = m_strPNSchema
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 5).Value = m_strDescrSchema
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 4).Value = m_iAutoPartNumber
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 5).Value = m_iIDType
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 7).Value = m_iNumOfDecimals
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 8).Value = m_iPartNameMode

        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 6).Value = m_strDescrType
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 14).Value = m_strMainKey
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 15).Value = m_strDataFile
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 16).Value = m_strMatCode
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 17).Value = m_strFileMaterial
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 18).Value = m_strSubKey1
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 19).Value = m_strSubKey2
        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 20).Value = m_strSubKey3
    End Sub

    ''' <summary>
    ''' Reads the slots written by SetData from the first comment component and returns True. A
    ''' shape without a comment component leaves every field unchanged and returns False. The marker
    ''' in slot 1 is not checked, so any shape with a comment component is read.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        Dim bReturnValue As Boolean = False
        If objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Count > 0 Then
            Dim objPropertyComp As Object = objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Item(1)
            m_strNormaDir = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 3).Value
            m_strPNSchema = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 4).Value
            m_strDescrSchema = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 5).Value
            m_iAutoPartNumber = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 4).Value
            m_iIDType = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 5).Value
            m_strDescrType = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 6).Value
            m_iNumOfDecimals = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 7).Value
            m_iPartNameMode = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 8).Value
            m_strMainKey = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 14).Value
            m_strDataFile = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 15).Value
            m_strMatCode = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 16).Value
            m_strFileMaterial = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 17).Value
            m_strSubKey1 = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 18).Value
            m_strSubKey2 = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 19).Value
            m_strSubKey3 = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 20).Value
            ' A shape marked "IronPRO" in string slot 0 gets an empty data file, which makes
            ' UpdateShapeParamsReadingData return at once.
            If objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 0).Value = "IronPRO" Then
                m_strDataFile = ""
            End If
            bReturnValue = True
        End If
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Writes only the decimal count into long slot 7, creating the comment component when missing,
    ''' and leaves the other slots as they are.
    ''' </summary>
    Public Sub StoreNumOfDecimals(ByVal objShape As Object)
        Dim objPropertyComp As Object
        If objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Count = 0 Then
            objPropertyComp = objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Add()
        Else
            objPropertyComp = objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Item(1)
        End If

        objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableLongValue, 7).Value = m_iNumOfDecimals
    End Sub

    ''' <summary>
    ''' Reads only string slot 3 of the first comment component; returns an empty string when the
    ''' shape has none.
    ''' </summary>
    Private Function GetNormativa(ByVal objShape As Object) As String
        Dim strNewNormative As String = ""
        If objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Count > 0 Then
            Dim objPropertyComp As Object = objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Item(1)
            strNewNormative = objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 3).Value
        End If
        Return strNewNormative
    End Function

    ''' <summary>
    ''' Replaces m_tDCustoms with the element's custom properties, sized Count + 1, so one empty
    ''' slot always trails.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As IZElement) As Boolean
        Dim cICustoms As IZCustomPropMgr
        cICustoms = cIZElem.CustomPropMgr(True)
        ReDim m_tDCustoms(cICustoms.Count)
        For i As Integer = 0 To cICustoms.Count - 1
            Dim strTitle As String = ""
            Dim strValue As String = ""
            cICustoms.GetAt(i, strTitle, strValue)
            m_tDCustoms(i).strTitle = strTitle
            m_tDCustoms(i).strValue = strValue
        Next
    End Function

    ''' <summary>
    ''' Finds the first parameter named exactly strParNameToSearch, driven or not, and returns its
    ''' value through dValue; dValue keeps the passed value when nothing matches.
    ''' </summary>
    Private Function GetParameterValue(ByVal strParNameToSearch As String, _
                                       ByVal cParamArray As ArrayList, _
                                       ByRef dValue As Double) As Boolean
        Dim bFound As Boolean = False
        For i As Integer = 0 To cParamArray.Count - 1
            Dim cPar As Object = cParamArray.Item(i)
            Dim lParCount As Integer = cPar.NumberOfParameters
            For j As Integer = 1 To lParCount
                Dim lParam As Long = cPar.GetParameterAt(j)
                Dim strPar As String = cPar.ParameterName(lParam)
                If strPar = strParNameToSearch Then
                    dValue = cPar.ParameterValue(lParam)
                    bFound = True
                    Return bFound
                End If
            Next
        Next
        Return bFound
    End Function

    ''' <summary>
    ''' Writes only the first free parameter with that name. A driven one with the same name is
    ''' passed over and the search continues. Returns False when nothing was written.
    ''' </summary>
    Private Function SetParameterValue(ByVal strParNameToSearch As String, _
                                       ByVal cParamArray As ArrayList, _
                                       ByVal dValue As Double) As Boolean
        Dim bFound As Boolean = False
        For i As Integer = 0 To cParamArray.Count - 1
            Dim cPar As Object = cParamArray.Item(i)
            Dim lParCount As Integer = cPar.NumberOfParameters
            For j As Integer = 1 To lParCount
                Dim lParam As Long = cPar.GetParameterAt(j)
                Dim strPar As String = cPar.ParameterName(lParam)
                If strPar = strParNameToSearch Then
                    If cPar.ParameterExpression(lParam) = "" Then
                        cPar.ParameterValue(lParam) = dValue
                        bFound = True
                        Return bFound
                    End If
                End If
            Next
        Next
        Return bFound
    End Function

    ''' <summary>
    ''' A tube element needs both the "MelneTo" marker in string slot 1 and exactly
    ''' "Pipes\Pipes.ini" in string slot 2.
    ''' </summary>
    Private Function IsTubeElement(ByVal objShapePart As Object) As Boolean
        Dim bReturnValue As Boolean = False
        If objShapePart.Components(EyeShapeComponentTypes.eyeCommentComponent).Count > 0 Then
            Dim objPropertyComp As Object = objShapePart.Components(EyeShapeComponentTypes.eyeCommentComponent).Item(1)
            If objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 1).Value = "MelneTo" Then
                If objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 2).Value = "Pipes\Pipes.ini" Then
                    bReturnValue = True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

        Return bReturnValue
    End Function

    ''' <summary>
    ''' True only when the first comment component holds "IronPRO" in string slot 0.
    ''' </summary>
    Private Function IsIronPROPart(ByVal objShapePart As Object) As Boolean
        Dim bReturnValue As Boolean = False
        If objShapePart.Components(EyeShapeComponentTypes.eyeCommentComponent).Count > 0 Then
            Dim objPropertyComp As Object = objShapePart.Components(EyeShapeComponentTypes.eyeCommentComponent).Item(1)
            If objPropertyComp.Variable(EyeVariableComponentVariables.eyeVariableStringName, 0).Value = "IronPRO" Then
                bReturnValue = True
            Else
                Return False
            End If
        Else
            Return False
        End If

        Return bReturnValue
    End Function

    ''' <summary>
    ''' Finds the data table row that matches the member's key parameters. Notes "key" tie a
    ''' parameter to the column of its own name, and notes "key[Col]" to column Col. A row is taken
    ''' only when every key column matches. With bApplyParams, the row is applied and BOM data
    ''' rebuilt. Returns False and appends a line to strErrors when the table cannot be read or no
    ''' row matches.
    ''' </summary>
    Private Function UpdateShapeParamsReadingData(ByVal bApplyParams As Boolean, _
                                                  Optional ByRef strErrors As String = "") As Boolean
        Dim bReturnValue As Boolean = False

        ' With no data file there is nothing to look up; the result is False with no error text.
        If m_strDataFile = "" Then
            Exit Function
        End If

        Dim gridData As New DataGridView
        Dim strCompleteNorma As String = m_strNormaDir & "\" & m_strDataFile
        ' populateGridData loads the table at folder\file into the grid in m_iUnit; False leads to
        ' the <Error Reading Data> line.
        If DataUtils.populateGridData(strCompleteNorma, gridData, m_iUnit) Then
            Dim iColArray() As Integer = Nothing
            Dim dArrayValue() As Double = Nothing
            Dim bColumnFound As Boolean = False
            Dim ParCount As Integer = 0

            For i As Integer = 0 To m_cParamArray.Count - 1
                Dim cPar As Object = m_cParamArray.Item(i)
                Dim lParCount As Integer = cPar.NumberOfParameters
                For j As Integer = 1 To lParCount
                    Dim lParam As Long = cPar.GetParameterAt(j)
                    Dim strName As String = cPar.ParameterName(lParam)
                    ' A key match records the column index and the parameter value in the table
                    ' unit. A key without a matching column is dropped and does not restrict the
                    ' rows.
                    If cPar.ParameterNotes(lParam).ToString.ToLower = "key" Then
                        bColumnFound = False
                        For l As Integer = 0 To gridData.Columns.Count - 1
                            If strName = gridData.Columns(l).Name.Trim Then
                                ReDim Preserve iColArray(ParCount)
                                ReDim Preserve dArrayValue(ParCount)
                                iColArray(ParCount) = l
                                dArrayValue(ParCount) = ParameterValueInTableUnit(cPar, lParam)
                                Debug.Print("PArametro = " & dArrayValue(ParCount))
                                ParCount = ParCount + 1
                                bColumnFound = True
                                Exit For
                            End If
                        Next
                    Else
                        ' Notes "key[DN]" give column name "DN": the first four characters are cut
                        ' and the "]" removed. The prefix test ignores case; the column name keeps
                        ' its case.
                        If cPar.ParameterNotes(lParam).ToString.ToLower.StartsWith("key[") Then
                            Dim strNotes As String = cPar.ParameterNotes(lParam)
                            strNotes = strNotes.Substring(4)
                            strName = strNotes.Replace("]", "").Trim
                            For l As Integer = 0 To gridData.Columns.Count - 1
                                If strName = gridData.Columns(l).Name.Trim Then
                                    ReDim Preserve iColArray(ParCount)
                                    ReDim Preserve dArrayValue(ParCount)
                                    iColArray(ParCount) = l
                                    dArrayValue(ParCount) = ParameterValueInTableUnit(cPar, lParam)
                                    Debug.Print("PArametro = " & dArrayValue(ParCount))
                                    ParCount = ParCount + 1
                                    bColumnFound = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                Next
            Next
            If Not iColArray Is Nothing Then
                Dim iRowfound As Integer = -1
                ' Rows are tested in table order, and the first complete match is taken.
                For i As Integer = 0 To gridData.Rows.Count - 1
                    bColumnFound = True
                    For j As Integer = 0 To iColArray.Length - 1
                        ' An empty cell matches any key value.
                        If Not (gridData.Rows(i).Cells(iColArray(j)).Value Is Nothing) Then
                            ' A cell "[15;20;25]" matches when the key equals one listed number
                            ' exactly. A plain cell such as "21,3" is read as 21.3 and compared
                            ' with the key rounded to 10 places.
                            If gridData.Rows(i).Cells(iColArray(j)).Value.ToString.StartsWith("[") Then
                                Dim cArrayStr() As String
                                Dim strFind As String = gridData.Rows(i).Cells(iColArray(j)).Value
                                strFind = strFind.Replace("[", "")
                                strFind = strFind.Replace("]", "")
                                cArrayStr = strFind.Split(";")
                                Dim bValueFound As Boolean = False
                                For k As Integer = 0 To cArrayStr.Length - 1
                                    If Val(cArrayStr(k)) = dArrayValue(j) Then
                                        bValueFound = True
                                        Exit For
                                    End If
                                Next
                                If Not bValueFound Then
                                    bColumnFound = False
                                    Exit For
                                End If
                            Else
                                If Not Val(gridData.Rows(i).Cells(iColArray(j)).Value.Replace(",", ".")) = Math.Round(dArrayValue(j), 10) Then
                                    bColumnFound = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If bColumnFound Then
                        iRowfound = i
                        m_strMainKey = gridData.Rows(iRowfound).Cells(0).Value

                        bReturnValue = True

                        ' Order matters here. ApplyParameterUsingGrid rebuilds the "MelneTo"
                        ' attribute set before SetBOMInformations evaluates the schemas, so the
                        ' <@name> placeholders see the values of this row.
                        If bApplyParams Then
                            Dim gridParamUpdate As New DataGridView
                            gridParamUpdate.ColumnCount = 2
                            populateGridparams(gridData, gridParamUpdate, m_cParamArray, iRowfound)
                            ApplyParameterUsingGrid(gridParamUpdate, m_cParamArray)
                            SetBOMInformations(True)

                            gridParamUpdate.Dispose()
                            gridParamUpdate = Nothing
                            Exit For
                        End If
                    End If
                Next
                ' bColumnFound holds the result of the last row tested; when it is False, the
                ' record counts as not found.
                If bColumnFound = False Then
                    bReturnValue = False
                    strErrors = strErrors & m_objShape.name & "  <Record Not Found>" & vbCrLf
                End If
            End If

        Else
            bReturnValue = False
            strErrors = strErrors & m_objShape.name & "  <Error Reading Data> " & strCompleteNorma & vbCrLf
        End If
        'Aggiorna lo Shape in questo modo perchè se venisse eseguito update da ACW
        m_objShape.update()

        gridData.Dispose()
        gridData = Nothing

        Return bReturnValue
    End Function

    ''' <summary>
    ''' Builds the name and value grid for ApplyParameterUsingGrid from row iRowfound. Columns with
    ''' an empty Tag are copied as read-only values. Columns tagged "@" become editable values from
    ''' the current parameter, or from the table when that value is 0 or not found. Remaining list
    ''' values are then resolved to a single number, and the first three fill the sub keys.
    ''' </summary>
    Private Sub populateGridparams(ByVal cGridData As DataGridView, _
                                   ByRef cGridParam As DataGridView, _
                                   ByVal cParamArray As ArrayList, _
                                   ByVal iRowfound As Integer)

        With cGridParam
            ' One row per data column (the grid's own new-row line keeps no value, so the last
            ' column, often RGB, needs a row of its own). Rows that stay unfilled have empty names
            ' and are skipped by ApplyParameterUsingGrid.
            .Rows.Add(cGridData.Columns.Count)
            If iRowfound >= 0 Then
                Dim lRowindex As Integer = 0
                For i As Integer = 0 To cGridData.Columns.Count - 1
                    ' When the cell is Nothing, the name is written but the row index does not
                    ' advance, so the next column overwrites that row.
                    If cGridData.Columns(i).Tag = "" Then
                        .Rows(lRowindex).Cells(0).Value = cGridData.Columns(i).Name
                        If Not (cGridData.Rows(iRowfound).Cells(i).Value Is Nothing) Then   'conversione di valore
                            If cGridData.Rows(iRowfound).Cells(i).Value.ToString.StartsWith("[") = False Then
                                .Rows(lRowindex).Cells(1).Value = cGridData.Rows(iRowfound).Cells(i).Value
                            Else
                                .Rows(lRowindex).Cells(1).Value = cGridData.Rows(iRowfound).Cells(i).Value
                            End If
                            .Rows(lRowindex).Cells(1).ReadOnly = True
                            lRowindex = lRowindex + 1
                        End If
                    ElseIf cGridData.Columns(i).Tag = "@" Then

                        ' The current parameter value, converted to m_iUnit, is preferred over the
                        ' table; a value of 0 with a cell "[15;20;25]" takes 15 instead.
                        Dim dParValue As Double = 0
                        GetParameterValue(cGridData.Columns(i).Name, cParamArray, dParValue)
                        Dim cUnitConv As New ICAOCommon.UnitUtils
                        dParValue = cUnitConv.ConvertUnits(m_objShape.page, dParValue, UnitUtils.ICUnit.DefaultUnit, m_iUnit)
                        If Not (cGridData.Rows(iRowfound).Cells(i).Value Is Nothing) Then   'conversione di valore
                            If cGridData.Rows(iRowfound).Cells(i).Value.startswith("[") Then
                                Dim strParValues As String = cGridData.Rows(iRowfound).Cells(i).Value.replace("[", "")
                                strParValues = strParValues.Replace("]", "")

                                Dim cArrayStr() As String
                                cArrayStr = strParValues.Split(";")
                                If dParValue = 0 Then
                                    dParValue = Val(cArrayStr(0).Replace(",", "."))
                                End If
                                .Rows(lRowindex).Cells(0).Value = cGridData.Columns(i).Name
                                ' Values of "@" columns are rounded to 3 places and stay editable.
                                .Rows(lRowindex).Cells(1).Value = Math.Round(Val(dParValue.ToString.Replace(",", ".")), 3)
                                .Rows(lRowindex).Cells(1).ReadOnly = False
                                lRowindex = lRowindex + 1
                            Else
                                If dParValue = 0 Then
                                    dParValue = cGridData.Rows(iRowfound).Cells(i).Value
                                End If
                                .Rows(lRowindex).Cells(0).Value = cGridData.Columns(i).Name
                                .Rows(lRowindex).Cells(1).Value = Math.Round(Val(dParValue.ToString.Replace(",", ".")), 3)
                                .Rows(lRowindex).Cells(1).ReadOnly = False
                                lRowindex = lRowindex + 1
                            End If
                        End If
                    End If
                Next
                ' iCount counts resolved lists, so the first three fill SubKey1 to SubKey3 in row
                ' order.
                Dim iCount As Integer = 1
                For i As Integer = 0 To cGridParam.Rows.Count - 1
                    If Not (cGridParam.Rows(i).Cells(1).Value Is Nothing) Then
                        ' Only read-only rows can still hold a list here. The value becomes the
                        ' parameter's current value when it is listed, otherwise the first entry,
                        ' as GetParamValue decides.
                        If cGridParam.Rows(i).Cells(1).Value.ToString.StartsWith("[") Then
                            For j As Integer = 0 To cParamArray.Count - 1
                                Dim cPar As Object = cParamArray.Item(j)
                                Dim lParCount As Integer = cPar.NumberOfParameters
                                For k As Integer = 1 To lParCount
                                    Dim lParam As Long = cPar.GetParameterAt(k)
                                    Dim strNameComp As String = cPar.ParameterName(lParam)
                                    If strNameComp = cGridParam.Rows(i).Cells(0).Value.trim Then
                                        If cPar.ParameterExpression(lParam) = "" Then
                                            Dim dval As String = cGridParam.Rows(i).Cells(1).Value.ToString
                                            Dim dVal1 As Double = GetParamValue(dval, ParameterValueInTableUnit(cPar, lParam))

                                            cGridParam.Rows(i).Cells(1).Value = dVal1.ToString.Replace(",", ".")
                                            Select Case iCount
                                                Case 1
                                                    m_strSubKey1 = cGridParam.Rows(i).Cells(1).Value
                                                Case 2
                                                    m_strSubKey2 = cGridParam.Rows(i).Cells(1).Value
                                                Case 3
                                                    m_strSubKey3 = cGridParam.Rows(i).Cells(1).Value
                                            End Select
                                            iCount = iCount + 1
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' A parameter's value as the table has it, read as ApplyParameterUsingGrid writes it: only a
    ''' linear parameter is in page units, any other (a DN) is passed as it is.
    ''' </summary>
    Private Function ParameterValueInTableUnit(ByVal cPar As Object, ByVal lParam As Long) As Double
        Dim dValue As Double = cPar.ParameterValue(lParam)
        If cPar.ParameterType(lParam) = EyeParameterTypes.eyeLinearParameter Then
            dValue = New ICAOCommon.UnitUtils().ConvertUnits(m_objShape.page, dValue, UnitUtils.ICUnit.DefaultUnit, m_iUnit)
        End If
        Return dValue
    End Function

    ''' <summary>
    ''' Returns dCurrentValue when it equals one list entry to 5 decimals, otherwise the first entry
    ''' rounded to 5 places. "[15;20;25]" with 20.000001 returns 20.000001; with 22 it returns 15.
    ''' </summary>
    Private Function GetParamValue(ByVal strValues As String, _
                                   ByVal dCurrentValue As Double) As Double
        strValues = strValues.Replace("[", "")
        strValues = strValues.Replace("]", "")
        Dim cArrayStr() As String
        cArrayStr = strValues.Split(";")
        Dim bFound As Boolean = False
        For i As Integer = 0 To cArrayStr.Length - 1
            If Math.Round(dCurrentValue, 5) = Math.Round(Val(cArrayStr(i)), 5) Then
                bFound = True
                Return dCurrentValue
            End If
        Next
        If Not bFound Then
            Return Math.Round(Val(cArrayStr(0)), 5)
        Else
            Return Math.Round(Val(cArrayStr(0)), 5)
        End If
    End Function

    ''' <summary>
    ''' Copies the 16 values row by row into a 4x4 matrix. Values 12 to 14 are the translation and
    ''' are converted from UnitMeasure to DefaultUnit; the others are used as they are.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d
        Dim dMtx(3, 3) As Double

        Dim cUnitConverter As New ICAOCommon.UnitUtils
        Dim cmtxICAD As New ICAOCommon.ICMatrix4d

        cUnitConverter.Page = objPage

        dMtx(0, 0) = mtx(0)  'rotation
        dMtx(0, 1) = mtx(1)
        dMtx(0, 2) = mtx(2)
        dMtx(0, 3) = mtx(3)

        dMtx(1, 0) = mtx(4)
        dMtx(1, 1) = mtx(5)
        dMtx(1, 2) = mtx(6)
        dMtx(1, 3) = mtx(7)

        dMtx(2, 0) = mtx(8)
        dMtx(2, 1) = mtx(9)
        dMtx(2, 2) = mtx(10)
        dMtx(2, 3) = mtx(11)

        dMtx(3, 0) = cUnitConverter.ConvertUnits(Nothing, mtx(12), UnitUtils.ICUnit.UnitMeasure, UnitUtils.ICUnit.DefaultUnit)  'translation
        dMtx(3, 1) = cUnitConverter.ConvertUnits(Nothing, mtx(13), UnitUtils.ICUnit.UnitMeasure, UnitUtils.ICUnit.DefaultUnit)
        dMtx(3, 2) = cUnitConverter.ConvertUnits(Nothing, mtx(14), UnitUtils.ICUnit.UnitMeasure, UnitUtils.ICUnit.DefaultUnit)
        dMtx(3, 3) = mtx(15)

        cmtxICAD.SetMatrix(dMtx)
        Return cmtxICAD
    End Function

    ''' <summary>
    ''' Returns the drop point. It starts from the hit element's pick point, or the hook's first hit
    ''' point when nothing was hit. It builds a transform from world Z at the origin onto that point
    ''' and the drop normal, post-multiplied by the target matrix. If the product equals the target
    ''' matrix, the point is transformed by it; otherwise the product's translation is used.
    ''' </summary>
    Private Function GetDropPositionInScene(ByVal hook As Object, _
                                            ByVal mtxIC As ICAOCommon.ICMatrix4d) As ICAOCommon.ICVector4d
        ' use the dragdrop hook point and create a matrix with the base 
        ' vectors alligned with the dragdrop hook's normal vector

        ' this method also make sure that only translation is set in the 
        ' returned matrix, that the rotation is ok with the drop normal

        Dim _cresult As New ICAOCommon.ICVector4d

        Dim _ritx, _rity, _ritz As Double
        Dim _raxX, _raxY, _raxZ, _angle As Double

        Dim _dblX, _dblY, _dblZ As Double

        If hook.HitElement Is Nothing = False Then
            _dblX = hook.HitElement.PickPointX()
            _dblY = hook.HitElement.PickPointY()
            _dblZ = hook.HitElement.PickPointZ()
        Else
            _dblX = hook.HitPointX(0)
            _dblY = hook.HitPointY(0)
            _dblZ = hook.HitPointZ(0)
        End If

        _cresult.SetPosition(_dblX, _dblY, _dblZ)

        Dim _cdirDrop As New ICAOCommon.ICVector4d
        ' The normal is read at index ShapePath.Count, while the hit point above uses index 0.
        _cdirDrop.SetPosition(hook.HitNormalX(hook.ShapePath.Count), hook.HitNormalY(hook.ShapePath.Count), hook.HitNormalZ(hook.ShapePath.Count))
        _cdirDrop.Normalize()

        Dim _cvecNormal As New ICAOCommon.ICVector4d
        _cvecNormal.SetPosition(0, 0, 1)    'world
        Dim _coriginFixed As New ICAOCommon.ICVector4d
        _coriginFixed.SetPosition(0, 0, 0)

        Dim _cTransform As New ICAOCommon.ICMatrix4d
        _cTransform.SetRotationFromPtAndVecToPtAndVec(_coriginFixed, _cvecNormal, _cresult, _cdirDrop)
        ' set it post multiplied
        _cTransform.MultiplySelfByMatrix(mtxIC)

        _cTransform.GetTranslation(_ritx, _rity, _ritz)
        _cTransform.GetAxisAndAngle(_raxX, _raxY, _raxZ, _angle)

        If mtxIC.IsMatrixEqual(_cTransform) Then
            ' drop on a face with it's normal vector

            _cresult = mtxIC.MultiplyByPoint(_cresult)
            _cresult.GetPosition(_ritx, _rity, _ritz)

        Else
            ' drop on a face with a different normal vector

        End If

        ' convert back to default units because we will convert again in the update call
        Dim _ptpos As New ICAOCommon.ICVector4d
        Dim cConverter As New ICAOCommon.UnitUtils
        ' Each coordinate is converted from DefaultUnit to UnitMeasure against the active page
        ' before it is returned.
        _ritx = cConverter.ConvertUnits(hook.application.activepage, _ritx, UnitUtils.ICUnit.DefaultUnit, UnitUtils.ICUnit.UnitMeasure)
        _rity = cConverter.ConvertUnits(hook.application.activepage, _rity, UnitUtils.ICUnit.DefaultUnit, UnitUtils.ICUnit.UnitMeasure)
        _ritz = cConverter.ConvertUnits(hook.application.activepage, _ritz, UnitUtils.ICUnit.DefaultUnit, UnitUtils.ICUnit.UnitMeasure)

        _ptpos.SetPosition(_ritx, _rity, _ritz)

        Return _ptpos

    End Function

    ''' <summary>
    ''' Derives data file, schemas, BOM and naming modes, and material for a new member from the
    ''' registry settings and the component's data file. It writes them with
    ''' SetBOMInformations(False). It must run after m_cIZElement is set, because it adds the
    ''' Material custom property to that element.
    ''' </summary>
    Private Sub UpdateDataInfo()
        If m_strNormaDir = "" Then
            m_strNormaDir = GetSetting("IronPROXT-MelneTo", "Norma", "Name")
        End If
        Dim strFileName As String = GetDataFile(m_objShape)

        ' IdxType is taken modulo 100, and anything above 10 becomes 0: 105 gives 5 and 115 gives
        ' 0. IIf evaluates both branches, so the setting is read twice.
        m_iIDType = IIf((Val(GetSetting("IronPROXT-MelneTo", strFileName, "IdxType", 0))) Mod 100 > 10, 0, Val(GetSetting("IronPROXT-MelneTo", strFileName, "IdxType", 0)) Mod 100)
        m_strDataFile = DataUtils.GetDataFileName(m_strNormaDir & "\" & strFileName, m_iIDType)
        ' When no file exists for the chosen ID type, type 0 is tried instead.
        If m_strDataFile = "" Then
            If m_iIDType > 0 Then
                m_iIDType = 0
                m_strDataFile = DataUtils.GetDataFileName(m_strNormaDir & "\" & strFileName, m_iIDType)
            End If
        End If

        ' Missing settings default to AddToBOM 1, PNMode 0, PartNameMode 0 and AuthoredState 1.
        m_bAddToBOM = CBool(Val(GetSetting("IronPROXT-MelneTo", "Dialog", "AddToBOM", CStr(1))))
        m_iAutoPartNumber = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "PNMode", CStr(0)))
        m_iPartNameMode = GetSetting("IronPROXT-MelneTo", "Dialog", "PartNameMode", CStr(0))
        m_bAutoredState = CBool(GetSetting("IronPROXT-MelneTo", "AuthoredState", "State", CStr(1)))
        Dim lIndexPrimaryKey As Integer = Val(GetSetting("IronPROXT-MelneTo", strFileName, "IdxPrimaryKey", 0))


        ' Fills description type, both schemas and the material file name for this ID type.
        DataUtils.GetCompINIFields(m_strNormaDir & "\" & strFileName, m_iIDType, m_strDescrType, m_strPNSchema, m_strDescrSchema, m_strFileMaterial)

        Dim strDirMaterial As String = ""
        Dim strfilename_material As String = GetMaterialFolder()
        Dim iMat_index As Integer = Val(GetSetting("IronPROXT-MelneTo", strFileName, "IdxMaterial", 0))
        ' IdxMaterial selects the entry in the material file that yields the material code and
        ' density.
        DataUtils.GetMaterialInfo(strfilename_material & m_strFileMaterial, iMat_index, m_strMatCode, m_dblDensity, strDirMaterial)

        Dim cICustoms As IZCustomPropMgr
        cICustoms = m_cIZElement.CustomPropMgr(True)

        Try
            cICustoms.AddCustomProp("Material", m_strMatCode)
        Catch ex As Exception

        End Try

        SetBOMInformations(False)
    End Sub

    ''' <summary>
    ''' Restores every free parameter from m_strOrgParams. An entry applies only when list index,
    ''' parameter position and trimmed name all match: "0;2;Diam ; 21.3" sets the second parameter
    ''' of the first holder, named Diam, to 21.3.
    ''' </summary>
    Private Sub ResetParameters()
        For i As Integer = 0 To m_cParamArray.Count - 1
            Dim cPar As Object = m_cParamArray.Item(i)
            Dim lParCount As Integer = cPar.NumberOfParameters
            For j As Integer = 1 To lParCount
                Dim lParam As Long = cPar.GetParameterAt(j)
                Dim strNameComp As String = cPar.ParameterName(lParam)
                If cPar.ParameterExpression(lParam) = "" Then
                    For k As Integer = 0 To m_strOrgParams.Length - 1
                        If Not m_strOrgParams(k) = "" Then
                            Dim strValues() As String = m_strOrgParams(k).Split(";")
                            If Val(strValues(0)) = i And _
                                Val(strValues(1)) = j And _
                                strValues(2).Trim() = strNameComp Then
                                cPar.ParameterValue(lParam) = Val(strValues(3))
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends one entry per free parameter to m_strOrgParams; driven ones are skipped, as
    ''' ResetParameters restores only free ones. The value is written with a dot so Val reads it
    ''' back on any locale.
    ''' </summary>
    Private Sub GetOriginalParams()
        For i As Integer = 0 To m_cParamArray.Count - 1
            Dim cPar As Object = m_cParamArray.Item(i)
            Dim lParCount As Integer = cPar.NumberOfParameters
            For j As Integer = 1 To lParCount
                Dim lParam As Long = cPar.GetParameterAt(j)
                Dim strNameComp As String = cPar.ParameterName(lParam)
                If cPar.ParameterExpression(lParam) = "" Then
                    Dim dCurValue As Double = cPar.ParameterValue(lParam)
                    Debug.Print(strNameComp & " = " & CStr(dCurValue))
                    ' Grows the array by one each time; after the empty entry from
                    ' DropAfterLicence, three free parameters give four entries.
                    ReDim Preserve m_strOrgParams(m_strOrgParams.Length)
                    m_strOrgParams(m_strOrgParams.Length - 1) = i & ";" & j & ";" & strNameComp & " ; " & dCurValue.ToString.Replace(",", ".")
                End If
            Next
        Next
    End Sub
End Class
