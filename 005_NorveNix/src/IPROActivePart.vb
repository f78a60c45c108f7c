' Handles the host's double-click and drag-and-drop events for catalogue parts and updates those
' parts from their table rows or from linked Excel cells. Each public entry point first resolves
' the host application object, then checks the licence, then hands off to a Friend worker. For a
' drop, the worker stores the shape in fields and starts a 150 ms timer. The timer handler matches
' key parameters against a hidden grid filled by AddAttributeElementToGrid, may open
' dlgSelectData, and ray-casts to drill holes into the parts behind. The Excel entry points read
' link records from the element's attribute set or its parameter expressions, load each workbook,
' write the cell values, and then re-match the table row through SearchParams and
' UpdateIPROActivePartByRecord.
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports System.Drawing
Imports IPROMain.IPROLic
Imports interop.ICApiIronCAD
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.IO


''' <summary>
''' These attributes register the class for COM under a fixed GUID and the ProgId
''' "NorveNix.IPROActivePart". Because ClassInterfaceType.None is set, no class interface is
''' generated. Existing registrations and host configuration find the class by these values, so they
''' must stay unchanged.
''' </summary>
<Guid("FA748AB7-1C1B-4F4A-B29B-7779DD4C786A")>
<ClassInterface(ClassInterfaceType.None)>
<ProgId("NorveNix.IPROActivePart")>
Public Class IPROActivePart

    ''' <summary>
    ''' The shape being worked on. DropActivePart and UpdateParamsUsingKey store it, and
    ''' OnTimedEvent, GetKeyParameters and UpdateShapeUsingKey read it later. This is how the
    ''' deferred timer tick knows which shape was dropped.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' The element form of m_objShape. It must be set before GetKeyParameters runs, because the
    ''' unit conversion of key values and the BOM writes in UpdateShapeUsingKey go through it.
    ''' </summary>
    Private m_cIZElement As IZElement
    ''' <summary>
    ''' The instance shape of the part under the drop point, or Nothing when the drop landed on
    ''' empty space. OnTimedEvent reads it to apply DropBehavior mode 1.
    ''' </summary>
    Private m_objHitShape As Object
    ''' <summary>
    ''' The host application object, reassigned by every entry point. It supplies the process id for
    ''' the open-dialog check, the dialog precision option and the active document.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp
    ''' <summary>
    ''' The number of decimals used to round key values before they are compared with table cells.
    ''' The timer path takes it from the host's dialog precision. UpdateParamsUsingKey fixes it at
    ''' 3.
    ''' </summary>
    Private m_iPrecision As Integer
    ''' <summary>
    ''' Set only by RefreshExcelDrivedParameters from the drag hook's page. UpdateLibraryElement
    ''' passes it on to the library updater.
    ''' </summary>
    Private m_objPage As Object

    ''' <summary>
    ''' The host calls this on double-click with a late-bound shape. The sub resolves the host
    ''' application and checks the licence. If the licence check fails, the sub returns silently and
    ''' nothing is opened.
    ''' </summary>
    Public Sub DblClick(ByVal objShape As Object, ByVal x As Long, ByVal Y As Long)

        Dim cIPROLic As New IPROMain.IPROLic
        Dim lSerNo As Long
        Dim lSerNoExp As Long
        Dim objApplication As Object
        Dim bLicOK As Boolean
        Dim lTemp As Long

        ' objShape is late-bound, so application and the properties read below are resolved at run
        ' time through COM.
        objApplication = objShape.application
        m_cIZBaseApp = Nothing
        ' The host application may be reachable under either of two property names. Each attempt
        ' swallows its exception, so when the first property is missing the second is tried. The
        ' first non-Nothing result is kept.
        Try
            m_cIZBaseApp = objApplication.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = objApplication.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        ' There are two licence schemes. The add-in build verifies the licence through the host
        ' application object. Any other build reads a licence file from the application folder.
        If cIPROLic.IsIronCADAddinVersion() Then
            cIPROLic.SilentMode = False
            Dim cAddinLicState As IPROMain.IPROLic.LicenseAddinType
            cAddinLicState = cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
            ' Only the two verified states set bLicOK. Every other state falls through Case Else
            ' and leaves the Boolean at its default of False.
            Select Case cAddinLicState
                Case IPROMain.IPROLic.LicenseAddinType.AddinTypeVerified
                    bLicOK = True
                Case IPROMain.IPROLic.LicenseAddinType.AddinTypeVerifiedNoRegistry
                    bLicOK = True
                Case Else
            End Select
        Else
            '-------- License ----------------
            cIPROLic.SilentMode = False
            ' verifyLicense returns one serial value and fills lSerNoExp by reference. The licence
            ' is accepted only when the difference between the two equals the fixed constant
            ' tested just below.
            lSerNo = cIPROLic.verifyLicense(GetAppFolder + "\" + "IronPROXT.lic", "", lSerNoExp)
            lTemp = lSerNo - lSerNoExp
            If lTemp <> 15061985 Then
                bLicOK = False
            Else
                bLicOK = True
            End If
        End If

        If bLicOK Then
            EditActivePart(objShape)
        End If

    End Sub

    ''' <summary>What a double-click does once the licence is found: the selection dialog in edit mode.</summary>
    Friend Sub EditActivePart(ByVal objShape As Object)
        ' objShape is late-bound. Its application object supplies the main window handle used as
        ' the dialog owner.
        Dim objApplication As Object = objShape.application
            Dim lProcessId As Integer
            ' The process id lets GetICOpenWindows check whether any dialog belonging to the host
            ' process is still open. The edit dialog is created only when none is open.
            lProcessId = m_cIZBaseApp.GetProcessID()
            Dim cDialogs As New IPROGetICOpenDialogs.GetICOpenWindows
            If cDialogs.AreAllDialogsClosed(lProcessId) Then

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                Dim hWndIC As Integer
                hWndIC = objApplication.hwnd
                ' The host's window handle is read as an Integer and wrapped so that it can serve
                ' as the IWin32Window owner, which keeps the dialog attached to the host's main
                ' window.
                Dim win_wrap As New Win32HWNDWrapper(New IntPtr(hWndIC))

                Dim dlg As New dlgSelectData
                dlg.Shape = objShape
                ' OnEdit marks edit mode. The drop path in OnTimedEvent creates the same dialog
                ' without setting it.
                dlg.OnEdit = True
                ' Show is non-modal and returns at once, so the sub ends while the dialog stays
                ' open.
                dlg.Show(win_wrap)

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            End If

    End Sub

    ''' <summary>
    ''' Called by the host when a part is dropped. Both arguments are untyped and late-bound. Unlike
    ''' DblClick, this sub checks for open host dialogs before it checks the licence.
    ''' </summary>
    Public Sub DropHook(ByVal objShape, ByVal pDragDropHook)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lSerNo As Long
        Dim lSerNoExp As Long
        Dim bLicOK As Boolean = False
        Dim objApplication As Object
        Dim lProcessId As Integer
        Dim cDialogs As IPROGetICOpenDialogs.GetICOpenWindows

        objApplication = objShape.application

        m_cIZBaseApp = Nothing
        Try
            m_cIZBaseApp = objApplication.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = objApplication.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        ' m_cIZBaseApp is used here without a Nothing check, so one of the two lookups above must
        ' have succeeded.
        lProcessId = m_cIZBaseApp.GetProcessID()
        cDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        ' When a host dialog is still open, the dropped shape is removed from the scene and the
        ' licence is never checked. A drop is therefore either processed fully or undone.
        If Not cDialogs.AreAllDialogsClosed(lProcessId) Then
            'Delete shape
            Dim cDeleteInstance As New ICAOCommon.SceneUtils
            cDeleteInstance.DeleteShape(objShape)
            Exit Sub
        End If

        ' This licence check is the same as in DblClick. Only the two verified add-in states, or a
        ' file result whose difference equals the constant, set bLicOK.
        If cIPROLic.IsIronCADAddinVersion() Then
            cIPROLic.SilentMode = False
            Dim cAddinLicState As IPROMain.IPROLic.LicenseAddinType
            cAddinLicState = cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
            Select Case cAddinLicState
                Case IPROMain.IPROLic.LicenseAddinType.AddinTypeVerified
                    bLicOK = True
                Case IPROMain.IPROLic.LicenseAddinType.AddinTypeVerifiedNoRegistry
                    bLicOK = True
                Case Else
            End Select
        Else
            '-------- License ----------------
            cIPROLic.SilentMode = False
            Dim lTemp As Long
            lSerNo = cIPROLic.verifyLicense(GetAppFolder + "\" + "IronPROXT.lic", "", lSerNoExp)
            lTemp = lSerNo - lSerNoExp
            If lTemp <> 15061985 Then
                bLicOK = False
            Else
                bLicOK = True
            End If
        End If

        ' On a licence failure the dropped shape stays in the scene unchanged, with no catalogue
        ' update and no drilling.
        If bLicOK Then DropActivePart(objShape, pDragDropHook)

    End Sub

    ''' <summary>What a drop does once the licence is found: the catalogue update on the next tick.</summary>
    Friend Sub DropActivePart(ByVal objShape As Object, ByVal pDragDropHook As Object)
        ' The shape goes into a field because the real work happens later, in OnTimedEvent, which
        ' receives only the timer and its event arguments.
        m_objShape = objShape
        m_objHitShape = Nothing

        ' HitElement is the element the drop landed on. part(True) climbs to its part, whose
        ' instance shape is kept for the DropBehavior check.
        If pDragDropHook.HitElement IsNot Nothing Then
            Dim obj
            obj = pDragDropHook.HitElement.part(True)
            m_objHitShape = obj.instanceshape
        End If


            ' A Windows Forms timer raises Tick on the UI thread. Waiting 150 ms lets this hook
            ' return to the host before the dropped shape is read and changed.
            Dim cTimer As New System.Windows.Forms.Timer
            'Timer period
            cTimer.Interval = 150
            'Enable timer.
            cTimer.Enabled = True
            ' The handler is attached after the timer is enabled. This is fine because the first
            ' tick cannot fire until control returns to the message loop.
            AddHandler cTimer.Tick, AddressOf OnTimedEvent

    End Sub

    ''' <summary>
    ''' Runs on the first tick after a drop and does the deferred drop work in this order:
    ''' key-parameter update, optional selection dialog, extension object, then drill holes.
    ''' </summary>
    Private Sub OnTimedEvent(source As Object, e As EventArgs)
        Dim cTimer As System.Windows.Forms.Timer
        cTimer = source
        ' The timer is disabled first so that the handler runs only once per drop.
        cTimer.Enabled = False

        ' The element is resolved now rather than at drop time, from the shape stored by
        ' DropActivePart.
        m_cIZElement = XformShapeToIZElement(m_objShape)

        Dim cOptions As IZBaseAppOptions
        ' The same COM object is cast to its options interface to read the dialog precision.
        ' GetKeyParameters rounds key values to this number of decimals.
        cOptions = m_cIZBaseApp
        m_iPrecision = cOptions.General.DialogPrecision

        Dim strKeyParam() As String = Nothing
        Dim dblKeyValue() As Double = Nothing

        ' The table update is attempted only when the shape has at least one parameter whose notes
        ' say key.
        If GetKeyParameters(strKeyParam, dblKeyValue) Then
            'Update paramaters
            Dim cGrid As New UltraGrid
            Dim cDataSource As UltraDataSource = Nothing
            cDataSource = New UltraDataSource

            cGrid.DataSource = cDataSource
            cDataSource.Band.Columns.Clear()
            cDataSource.Rows.Clear()

            ' Returns False when no table rows can be loaded for the element. In that case the
            ' shape keeps its dropped values.
            If AddAttributeElementToGrid(m_cIZElement, m_objShape, cGrid, Nothing) Then

                UpdateShapeUsingKey(strKeyParam, dblKeyValue, cGrid)

            End If

            cGrid.Dispose()

        End If

        Dim dDropBehavior As Double

        ' DropBehavior is read with GetSetting from the VB program-settings registry area, and Val
        ' turns it into a number. A missing value gives the default "0".
        dDropBehavior = Val(GetSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "0"))


        ' Mode 0 always opens the selection dialog. Mode 1 opens it only when nothing was hit, so
        ' in mode 1 a drop onto another part skips the dialog. Any other value never opens it.
        If (dDropBehavior = 0) Or (dDropBehavior = 1 And m_objHitShape Is Nothing) Then
            'Open DialogSelectData for partnumber
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Dim hWndIC As Integer
            hWndIC = m_objShape.application.hwnd
            Dim win_wrap As New Win32HWNDWrapper(New IntPtr(hWndIC))

            ' This dialog is not put in edit mode. OnEdit stays at its default here, unlike in
            ' EditActivePart.
            Dim dlg As New dlgSelectData
            dlg.Shape = m_objShape
            dlg.Show(win_wrap)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        End If

        'Add Extension Object on element (for IPROEyeMoveCopy)
        AddEDOToElm(m_cIZElement)

        ' The selection dialog is non-modal, so drilling runs right after the dialog appears,
        ' using the shape's current values rather than anything the user picks later.
        CreateHWDrills(m_objShape)
    End Sub

    ''' <summary>
    ''' Collects every parameter whose notes read "key" in any case, with its value taken from page
    ''' units to the table's unit (GetUOM + 1) and rounded to m_iPrecision decimals. For example,
    ''' 12.34567 with precision 3 gives 12.346. Returns False and leaves both arrays Nothing when no
    ''' key parameter exists.
    ''' </summary>
    Private Function GetKeyParameters(ByRef strName() As String, ByRef dblVal() As Double) As Boolean
        Dim bRes As Boolean
        Dim iNumVariables As Integer
        Dim bFoundKey As Boolean
        Dim bIsKey As Boolean

        bRes = False
        iNumVariables = 0
        Dim arrParams As New ArrayList

        'Get all parameters in shape
        ParamUtils.GetParamsInShape((m_objShape), arrParams, False)

        'Get params whose notes are "Key"
        For index = 0 To arrParams.Count - 1
            ' Each entry in the list is a late-bound shape set that exposes its parameters by
            ' position.
            Dim objIntlShapeSet As Object
            objIntlShapeSet = arrParams(index)
            ' Positions on the shape set are 1-based, so the loop runs from 1 to
            ' NumberOfParameters inclusive.
            For i As Integer = 1 To objIntlShapeSet.NumberOfParameters
                Dim idParamPositionLng As Long
                Dim strParamName As String
                idParamPositionLng = objIntlShapeSet.GetParameterAt(i)

                strParamName = objIntlShapeSet.ParameterName(idParamPositionLng)

                ' The notes are lower-cased before the comparison, so "Key", "KEY" and "key" all
                ' mark a key parameter, but "key " with a trailing space does not.
                bIsKey = objIntlShapeSet.ParameterNotes(idParamPositionLng).ToString.ToLower = "key"
                If bIsKey Then
                    ' Both arrays grow by one for each key, so they always have the same length
                    ' and index i pairs a name with its value.
                    Array.Resize(strName, iNumVariables + 1)
                    Array.Resize(dblVal, iNumVariables + 1)
                    strName(iNumVariables) = strParamName
                    ' Math.Round with a digits argument rounds a midpoint to even. With precision
                    ' 2, for example, 0.125 becomes 0.12, so the matching table cell must hold
                    ' 0.12.
                    dblVal(iNumVariables) = Math.Round(New IPROUnits(m_cIZElement).ConvertUnits(Nothing, objIntlShapeSet.ParameterValue(idParamPositionLng), IPROUnits.ICUnit.UNIT_PAGEUNITS, GetUOM(m_cIZElement) + 1), m_iPrecision)
                    iNumVariables += 1
                End If
            Next i
        Next index
        ' With no key parameter, both ByRef arrays stay Nothing and the function returns False.
        ' Callers then skip the grid work entirely.
        bFoundKey = iNumVariables > 0
        If bFoundKey Then
            bRes = True
        End If

        GetKeyParameters = bRes

    End Function

    ''' <summary>
    ''' Finds the grid column of each key parameter, then the first row whose cells equal every key
    ''' value. Every column of that row is then written to the shape according to its descriptor
    ''' tag. Returns True only when a row was found and applied.
    ''' </summary>
    Private Function UpdateShapeUsingKey(ByVal strKeyParam() As String, _
                                     ByVal dblKeyValue() As Double, _
                                     ByVal cGrid As UltraGrid) As Boolean
        Dim bRes As Boolean
        Dim iIndexParam() As Integer
        Dim cDataSource As UltraDataSource
        Dim iRow As Integer

        bRes = False

        ' Each element of the index array starts at 0. A key name that has no Parameter column
        ' keeps 0 as its column index.
        ReDim iIndexParam(strKeyParam.Length)
        cDataSource = cGrid.DataSource
        For i As Integer = 0 To strKeyParam.Length - 1
            For col As Integer = 0 To cDataSource.Band.Columns.Count - 1
                Dim sDescriptor As String
                Dim strColumnKey As String

                ' Each column's Tag holds its descriptor: Parameter, PartNumber, Description or
                ' Custom. Backslashes are removed from the column key before it is compared with
                ' parameter names.
                sDescriptor = CStr(cDataSource.Band.Columns(col).Tag)

                strColumnKey = cDataSource.Band.Columns(col).Key.Replace("\", "")

                If sDescriptor = "Parameter" Then
                    If strColumnKey = strKeyParam(i) Then
                        iIndexParam(i) = col
                        Exit For
                    End If
                End If
            Next
        Next

        iRow = -1
        For index = 0 To cDataSource.Rows.Count - 1
            Dim b As Boolean

            b = True
            For i As Integer = 0 To strKeyParam.Length - 1
                ' The cell (an Object) is compared with the Double using exact equality. A key of
                ' 12.346 matches a cell holding 12.346 but not one holding 12.3456, which is why
                ' the keys are rounded first.
                If cDataSource.Rows(index).GetCellValue(iIndexParam(i)) <> dblKeyValue(i) Then
                    b = False
                    Exit For
                End If
            Next
            If b Then
                iRow = index
                ' The first row that matches all keys wins. Later rows with the same key values
                ' are ignored.
                Exit For
            End If
        Next

        If iRow >= 0 Then
            'Key found - update shape
            Dim bPartNameUsingDescription As Boolean = CBool(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", 0) = 1)

            For lCol As Integer = 0 To cDataSource.Band.Columns.Count - 1
                Dim sDescriptor As String
                Dim strColumnKey As String

                sDescriptor = CStr(cDataSource.Band.Columns(lCol).Tag)

                strColumnKey = cDataSource.Band.Columns(lCol).Key.Replace("\", "")

                If sDescriptor = "Parameter" Then
                    ' A DBNull cell leaves its parameter unchanged. A column whose key names no
                    ' parameter on the shape is skipped, and so is a cell whose text does not
                    ' parse as a number under the current culture.
                    If Not IsDBNull(cDataSource.Rows(iRow).GetCellValue(lCol)) Then
                        If ParamUtils.DoesParameterExist(m_objShape, strColumnKey) Then
                            Dim dParVal As Double

                            If Double.TryParse(cDataSource.Rows(iRow).GetCellValue(lCol), dParVal) Then
                                ' The table's unit to page units, as Utils.updateParameterValue writes a row.
                                ParamUtils.SetLengthParamInShape(m_objShape, strColumnKey, New IPROUnits(m_cIZElement).ConvertUnits(Nothing, dParVal, GetUOM(m_cIZElement) + 1, IPROUnits.ICUnit.UNIT_PAGEUNITS), "")
                            End If
                        End If
                    End If
                ElseIf sDescriptor = "PartNumber" Then
                    ' The part number goes to the BOM of an assembly or of one of the four part
                    ' types. Other element types get only the name. Any exception is swallowed so
                    ' that the remaining columns are still applied.
                    Try
                        Dim strVal As String

                        strVal = ""
                        If Not IsDBNull(cDataSource.Rows(iRow).GetCellValue(lCol)) Then
                            strVal = CStr(cDataSource.Rows(iRow).GetCellValue(lCol))
                        End If

                        If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim cIZAsm As IZAssembly
                            cIZAsm = m_cIZElement
                            cIZAsm.BOMPartNumber = strVal
                        ElseIf m_cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or _
                           m_cIZElement.Type = eZElementType.Z_ELEMENT_PART Or _
                           m_cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or _
                           m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                            Dim cIZPart As IZPart

                            cIZPart = m_cIZElement
                            cIZPart.BOMPartNumber = strVal
                        End If

                        ' Under the default PartNameMode the element name follows the part number.
                        ' An empty cell therefore clears the name.
                        If Not bPartNameUsingDescription Then
                            m_cIZElement.Name = strVal
                        End If
                    Catch ex As Exception

                    End Try

                ElseIf sDescriptor = "Description" Then

                    Dim strVal As String

                    strVal = ""
                    If Not IsDBNull(cDataSource.Rows(iRow).GetCellValue(lCol)) Then
                        strVal = CStr(cDataSource.Rows(iRow).GetCellValue(lCol))
                    End If

                    ' Uses the same type dispatch as for part numbers, but writes to the BOM
                    ' description.
                    If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

                        Dim cIZAsm As IZAssembly
                        cIZAsm = m_cIZElement
                        cIZAsm.BOMDescription = strVal

                    ElseIf m_cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or _
                       m_cIZElement.Type = eZElementType.Z_ELEMENT_PART Or _
                       m_cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or _
                       m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                        Dim cIZPart As IZPart

                        cIZPart = m_cIZElement
                        cIZPart.BOMDescription = strVal
                    End If

                    ' The element name follows the description only when PartNameMode is 1, which
                    ' is the opposite of the part-number rule above.
                    If bPartNameUsingDescription Then
                        m_cIZElement.Name = strVal
                    End If
                ElseIf sDescriptor = "Custom" Then
                    Dim strVal As String
                    strVal = ""
                    If Not IsDBNull(cDataSource.Rows(iRow).GetCellValue(lCol)) Then
                        strVal = CStr(cDataSource.Rows(iRow).GetCellValue(lCol))
                    End If
                    If strVal = "" Then
                        strVal = " "
                    End If
                    Try
                        Dim cIZCustomPropMgr As IZCustomPropMgr

                        'Last parameter - True if public, False if private custom property
                        cIZCustomPropMgr = m_cIZElement.Item(True)

                        'Last parameter - obscures the property
                        cIZCustomPropMgr.AddCustomProp(strColumnKey.Replace("_CUSTOM_", ""), strVal, True)
                    Catch ex As Exception

                    End Try
                End If
            Next lCol

            ' The shape and its page are updated once, after every column has been written, rather
            ' than after each column.
            m_objShape.update()

            'Update shape page
            m_objShape.page.update()


            bRes = True

        End If

        Return bRes
    End Function

    ''' <summary>
    ''' Attaches the extension object named by the ProgId string to the element. The cast to
    ''' IZExtensibility or the add call can throw, and either case returns False. OnTimedEvent
    ''' ignores the result.
    ''' </summary>
    Private Function AddEDOToElm(ByVal cElm As IZElement) As Boolean
        Dim bRes As Boolean
        Try
            Dim cIZExtensibility As IZExtensibility
            cIZExtensibility = cElm
            cIZExtensibility.AddExtensionObject("IPROActivePart.EDOMoveCopy", True)
            bRes = True
        Catch ex As Exception
            bRes = False
        End Try

        Return bRes
    End Function

    ''' <summary>
    ''' Delegates to IPRODrill, which removes the holes that this shape's drilling created.
    ''' </summary>
    Public Sub DeleteHolesCreatedByTShape(ByVal objTShape As Object)
        Dim cIPRODrill As New IPRODrill.IPRODrill
        cIPRODrill.RemoveDrillHolesCreatedByTShape(objTShape)
    End Sub


    ''' <summary>
    ''' Converts the shape to its element, then to the TShape on the same page, and passes both to
    ''' the overload below.
    ''' </summary>
    Public Sub CreateHWDrills(ByVal objShape As Object)
        Dim cIZElm As IZElement
        Dim objTShape As Object
        cIZElm = XformShapeToIZElement(objShape)
        objTShape = XformIZElementToTShape(objShape.page, cIZElm)
        CreateHWDrills(objTShape, cIZElm)
    End Sub

    ''' <summary>
    ''' Casts a ray from the part and converts each element hit into a TShape on the part's page.
    ''' IPRODrill then drills holes into those targets. When nothing is hit, no drilling happens,
    ''' and the cursor is reset to Default either way.
    ''' </summary>
    Public Sub CreateHWDrills(ByVal objTShape As Object, ByVal cIZElm As IZElement)
        Dim objPage As Object
        objPage = objTShape.instanceshape.page
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        Dim cIZElements() As IZElement
        ' The 50 passed here is the ray diameter. RayTest divides it by 2000, which gives a ray
        ' radius of 0.025.
        cIZElements = RayTest(objTShape.instanceshape, cIZElm, 50)
        If cIZElements IsNot Nothing Then
            If cIZElements.Length > 0 Then
                Dim objActPart() As Object = Nothing
                ' ReDim Preserve on a Nothing array simply creates it. Its upper bound is Length -
                ' 1, so it has exactly one slot per element hit.
                ReDim Preserve objActPart(cIZElements.Length - 1)
                'Add drill hole
                For index = 0 To cIZElements.Length - 1
                    Dim objTshapeTmp As Object
                    objTshapeTmp = XformIZElementToTShape(objPage, cIZElements(index))
                    objActPart(index) = objTshapeTmp
                Next index
                Dim cIPRODrill As New IPRODrill.IPRODrill
                cIPRODrill.ApplyDrillHoles(objTShape, objActPart)
            End If
        End If


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Works out the part's origin in global coordinates from the element's transform. It casts a
    ''' ray from there against the shape's normal and collects each distinct element, other than the
    ''' part itself, whose surface normal at the hit points the same way as the shape normal.
    ''' Returns Nothing when no hit qualifies or when the host application cannot be resolved.
    ''' </summary>
    Private Function RayTest(ByVal objActPart As Object, ByVal cIZElement As IZElement, ByVal dDiameter As Double) As IZElement()

        Dim RayTestContext As New ZRayTestContext
        Dim RayTestResultArray As IZArray
        Dim RayTestResult As IZRayTestResult = Nothing
        Dim RayCastDoc As IZSceneDoc
        Dim RayCastDocUtil As IZSceneDocUtility
        Dim MathUtil As IZMathUtility = Nothing
        Dim NewMathPoint As ZMathPoint
        Dim NewMathVector As ZMathVector
        Dim ICShapeNormal As New ICAOCommon.ICVector4d
        Dim ICShapeOrientation As New ICAOCommon.ICVector4d

        Dim arrResultElms() As IZElement = Nothing
        Dim dRayRadius As Double
        ' This starting value is overwritten by the radius derived from dDiameter before the ray
        ' is cast.
        dRayRadius = 0.2
        Dim lHitNum As Long


        'Shape Data
        Dim dx As Double
        Dim dy As Double
        Dim dz As Double
        Dim dNormX As Double, dNormY As Double, dNormZ As Double
        Dim dHitX As Double, dHitY As Double, dHitZ As Double
        Dim dangle1 As Double, dangle2 As Double, dangle3 As Double, dalpha As Double
        Dim daxisx As Double, daxisy As Double, daxisz As Double, dAngle As Double
        Dim lShapeId As Long
        Dim objApp As IZBaseApp
        Dim cSceneElm As IZSceneElement
        Dim aMatrix() As Double = New Double(3) {}

        lShapeId = cIZElement.Id
        cSceneElm = cIZElement

        Dim cMatrix As ZMathMatrix
        ' The element's global transform is turned into a 4D matrix on the part's page. Its
        ' translation gives the part origin dx, dy, dz, which is later compared with hit positions
        ' in page units.
        cMatrix = cSceneElm.GetTransformToGlobal()
        Dim cIrMatrix As ICAOCommon.ICMatrix4d
        cIrMatrix = GetMatrix4dFromArray(cMatrix.Data, objActPart.page)

        cIrMatrix.GetAxisAndAngle(daxisx, daxisy, daxisz, dAngle)
        cIrMatrix.GetTranslation(dx, dy, dz)

        ' Unlike the entry points, this code asks for the second property only inside the Catch.
        ' ZInovateApp is therefore tried only when reading ZIronCADApp throws.
        Try
            MathUtil = objActPart.Application.ZIronCADApp
        Catch ex As Exception
            If MathUtil Is Nothing Then
                MathUtil = objActPart.Application.ZInovateApp
            End If
        End Try

        ' Without a math utility no point or vector can be built, so the function returns Nothing
        ' before casting.
        If MathUtil Is Nothing Then
            Return Nothing
        End If

        aMatrix(0) = dx
        aMatrix(1) = dy
        aMatrix(2) = dz

        ' The point is created from the page-unit array, then its X, Y and Z are overwritten with
        ' the same coordinates converted from page units to UNIT for the ray test.
        NewMathPoint = MathUtil.CreateMathPoint(aMatrix)
        NewMathPoint.X = ConvertFromPageUnitToUnit(objActPart.page, dx, ICAOCommon.UnitUtils.ICUnit.UNIT)
        NewMathPoint.Y = ConvertFromPageUnitToUnit(objActPart.page, dy, ICAOCommon.UnitUtils.ICUnit.UNIT)
        NewMathPoint.Z = ConvertFromPageUnitToUnit(objActPart.page, dz, ICAOCommon.UnitUtils.ICUnit.UNIT)

        'Get direction
        'The normal vector of the shape - we cast the ray along it
        objActPart.GetNormal(dNormX, dNormY, dNormZ)

        aMatrix(0) = dNormX
        aMatrix(1) = dNormY
        aMatrix(2) = dNormZ
        ' The vector is created from the normal here. Its components are then replaced with the
        ' reversed normal below.
        NewMathVector = MathUtil.CreateMathVector(aMatrix)

        ICShapeNormal.SetPosition(dNormX, dNormY, dNormZ)
        GetShapeRotation(objActPart, dangle1, dangle2, dangle3, dalpha)

        ' The ray runs opposite the shape normal. ICShapeNormal keeps the unreversed normal for
        ' the direction check in the loop.
        NewMathVector.X = ICShapeNormal.X * -1
        NewMathVector.Y = ICShapeNormal.Y * -1
        NewMathVector.Z = ICShapeNormal.Z * -1

        ' This cast is very important! getting CreateRayContext form the Scene
        ' without this cast this would not secceed.

        objApp = Nothing
        Try
            ' The application is resolved again, this time through Page.Application, as the object
            ' whose active document performs the ray test.
            objApp = objActPart.Page.Application.ZIronCADApp
        Catch ex As Exception
            If objApp Is Nothing Then
                objApp = objActPart.Page.Application.ZInovateApp
            End If
        End Try

        If objApp Is Nothing Then
            ' Jumping past the assignment to RayTest leaves the return value as Nothing.
            GoTo NothingFound
        End If
        ' The active document is cast to its utility interface, which is the interface that
        ' exposes RayTest.
        RayCastDoc = objApp.activeDoc
        RayCastDocUtil = RayCastDoc
        'We don't need to sort the results
        RayTestContext.SortResults = False
        ' At most 100 hits are returned, unsorted. The loop below does not rely on their order.
        RayTestContext.MaxHitNumber = 100
        'Set the direction to cast the ray
        RayTestContext.RayDirection = NewMathVector
        'Set the point to cast the ray from
        RayTestContext.RayPoint = NewMathPoint


        ' For example, a diameter of 50 gives 50 / 2000 = 0.025, which is half the diameter scaled
        ' down by 1000.
        dRayRadius = dDiameter / 2000
        RayTestContext.RayRadius = dRayRadius

        'Request types of the raycasting test
        RayTestContext.RayTestRequestTypes = 22

        Dim objTShape As Object

        Try
            ' Performing the raycast test using the properties specified above in the ZRayTestContext object.
            ' RayTestResultArray is the array containing the point data where the ray hits. The array is empty when no hits were found.
            RayTestResultArray = RayCastDocUtil.RayTest(RayTestContext)
            If Not RayTestResultArray Is Nothing Then
                ' Count writes the number of hits into lHitNum by reference rather than returning
                ' it.
                RayTestResultArray.Count(lHitNum)
                Debug.Print("*******")
                Dim dMinDist As Double
                dMinDist = 0#
                For dCounter As Integer = 0 To lHitNum - 1
                    RayTestResultArray.Get(dCounter, RayTestResult)
                    objTShape = XformIZElementToTShape(objActPart.application.activePage, RayTestResult.HitElement)
                    GetRayResultGlobalPosition(objActPart.application.activepage, RayTestResult, dHitX, dHitY, dHitZ)
                    Dim cIZDir As ICAOCommon.ICVector4d
                    cIZDir = GetRayResultGlobalDirection(objActPart.application.activepage, RayTestResult)
                    Dim dDist As Double
                    ' This is the straight-line distance in page units from the part origin to the
                    ' hit. A hit exactly at the origin has distance 0 and is skipped.
                    dDist = Math.Sqrt((dx - dHitX) ^ 2 + (dy - dHitY) ^ 2 + (dz - dHitZ) ^ 2)
                    If dDist > 0 Then
                        'Check if directions are aligned
                        If dDist <> dMinDist And ICShapeNormal.GetColinearStatus(cIZDir) = ICAOCommon.ICVector4d.ICColinearStatus.ColinearSameDirection Then
                            Dim cIZvectVert As New ICAOCommon.ICVector4d

                            cIZvectVert.SetPositionFromPoints(dx, dHitX, dy, dHitY, dz, dHitZ)
                            cIZvectVert.Normalize()

                            ' Hits on the part's own element are excluded by Id, so a part never
                            ' drills into itself.
                            If RayTestResult.HitElement.Id <> cIZElement.Id Then
                                dMinDist = dDist

                                Dim bFound As Boolean

                                bFound = False
                                ' Each element is added only once, found by a linear search on Id,
                                ' because one element can be hit several times along the ray.
                                If arrResultElms Is Nothing Then
                                    ReDim Preserve arrResultElms(0)
                                    arrResultElms(0) = RayTestResult.HitElement
                                Else
                                    For index = 0 To arrResultElms.Length - 1
                                        Dim resultElm As IZElement
                                        resultElm = arrResultElms(index)
                                        If resultElm.Id = RayTestResult.HitElement.Id Then
                                            bFound = True
                                            Exit For
                                        End If
                                    Next index
                                    If Not bFound Then
                                        ReDim Preserve arrResultElms(arrResultElms.Length)
                                        arrResultElms(arrResultElms.Length - 1) = RayTestResult.HitElement
                                    End If
                                End If

                            End If
                        End If
                    End If
                    ' Debug.Print compiles only when DEBUG is defined, so this trace of each hit's
                    ' name, scaled position and direction does not appear in release builds.
                    Debug.Print(RayTestResult.HitElement.Name & vbTab & CStr(dHitX * 1000) & vbTab & CStr(dHitY * 1000) & vbTab & CStr(dHitZ * 1000) & vbTab & vbTab & CStr(cIZDir.X) & vbTab & CStr(cIZDir.Y) & vbTab & CStr(cIZDir.Z))
                Next
                Debug.Print("*******")
            End If            ' End if Null
        Catch ex As Exception

        End Try
        ' If an exception is swallowed partway through the loop, the elements collected before it
        ' are still returned.
        RayTest = arrResultElms
NothingFound:


    End Function

    ''' <summary>
    ''' Converts the hit point from UNIT to page units and wraps it in a translation matrix.
    ''' Multiplying by the hit element's global transform and reading back the translation gives the
    ''' hit position in global page coordinates, comparable with the part origin in RayTest.
    ''' </summary>
    Private Sub GetRayResultGlobalPosition(ByVal objPage As Object, ByVal cZrayResult As IZRayTestResult, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        Dim cIPROUnits As New ICAOCommon.UnitUtils
        Dim dTx As Double, dTy As Double, dTz As Double
        Dim cIrMatrix As ICAOCommon.ICMatrix4d
        Dim cSceneElm As IZSceneElement
        Dim cMatrix As ZMathMatrix
        Dim cIrMatrix1 As ICAOCommon.ICMatrix4d

        dTx = cIPROUnits.ConvertUnits(objPage, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.UNIT, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dTy = cIPROUnits.ConvertUnits(objPage, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.UNIT, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dTz = cIPROUnits.ConvertUnits(objPage, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.UNIT, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)

        cIrMatrix = New ICAOCommon.ICMatrix4d
        cIrMatrix.SetTranslation(dTx, dTy, dTz, False)

        cSceneElm = cZrayResult.HitElement

        cMatrix = cSceneElm.GetTransformToGlobal()
        cIrMatrix1 = GetMatrix4dFromArray(cMatrix.Data, objPage)

        ' The order matters: the hit-point translation is multiplied by the element transform, so
        ' the hit point is mapped through the element's placement.
        cIrMatrix.MultiplySelfByMatrix(cIrMatrix1)
        cIrMatrix.GetTranslation(dx, dy, dz)
    End Sub

    ''' <summary>
    ''' Builds the same combined matrix as GetRayResultGlobalPosition, extracts its rotation as an
    ''' axis and angle, and rotates the hit's surface normal by it. The translation has no effect on
    ''' the direction, so the result is the normal expressed in global orientation.
    ''' </summary>
    Private Function GetRayResultGlobalDirection(ByVal objPage As Object, ByVal cZrayResult As IZRayTestResult) As ICAOCommon.ICVector4d
        Dim cIPROUnits As New ICAOCommon.UnitUtils
        Dim dTx As Double, dTy As Double, dTz As Double
        Dim cIrMatrix As ICAOCommon.ICMatrix4d
        Dim cSceneElm As IZSceneElement
        Dim cMatrix As ZMathMatrix
        Dim cIrMatrix1 As ICAOCommon.ICMatrix4d
        Dim cIrVecter As ICAOCommon.ICVector4d
        Dim cIrAxis As ICAOCommon.ICVector4d
        Dim dAngle As Double

        dTx = cIPROUnits.ConvertUnits(objPage, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.UNIT, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dTy = cIPROUnits.ConvertUnits(objPage, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.UNIT, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dTz = cIPROUnits.ConvertUnits(objPage, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.UNIT, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)

        cIrMatrix = New ICAOCommon.ICMatrix4d
        cIrMatrix.SetTranslation(dTx, dTy, dTz, False)

        cIrVecter = New ICAOCommon.ICVector4d
        cIrAxis = New ICAOCommon.ICVector4d
        cIrVecter.SetPosition(cZrayResult.NormalDirection.X, cZrayResult.NormalDirection.Y, cZrayResult.NormalDirection.Z)

        cSceneElm = cZrayResult.HitElement
        cMatrix = cSceneElm.GetTransformToGlobal()
        cIrMatrix1 = GetMatrix4dFromArray(cMatrix.Data, objPage)

        cIrMatrix.MultiplySelfByMatrix(cIrMatrix1)
        cIrMatrix.GetVectorAxisAndAngle(cIrAxis, dAngle)

        ' The vector is rotated in place and returned. RayTest compares it with the shape normal
        ' for colinearity.
        cIrVecter.RotateAboutArbitraryAxis(cIrAxis, dAngle)
        Return cIrVecter
    End Function


    ''' <summary>
    ''' A synchronous, public form of the first half of OnTimedEvent. It sets the same fields, fixes
    ''' the precision at 3 decimals and applies the matching table row. It opens no dialog, adds no
    ''' extension object and drills nothing.
    ''' </summary>
    Public Sub UpdateParamsUsingKey(ByVal objShape As Object)
        m_objShape = objShape
        m_cIZElement = XformShapeToIZElement(m_objShape)

        m_iPrecision = 3

        Dim strKeyParam() As String = Nothing
        Dim dblKeyValue() As Double = Nothing

        If GetKeyParameters(strKeyParam, dblKeyValue) Then
            'Update paramaters
            Dim cGrid As New UltraGrid
            Dim cDataSource As UltraDataSource = Nothing
            cDataSource = New UltraDataSource

            cGrid.DataSource = cDataSource
            cDataSource.Band.Columns.Clear()
            cDataSource.Rows.Clear()

            If AddAttributeElementToGrid(m_cIZElement, m_objShape, cGrid, Nothing) Then

                UpdateShapeUsingKey(strKeyParam, dblKeyValue, cGrid)

            End If

            cGrid.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the element carries the IPROActivePart_DrivedFields attribute set. An
    ''' exception counts as False. Elements whose Excel links exist only in parameter expressions
    ''' also return False.
    ''' </summary>
    Public Shared Function AreThereExcelFilesDefined(ByVal objElement) As Boolean
        Dim bRes As Boolean
        Dim cIZElement As IZElement
        Dim cIZAttrSet As IZAttributeSet

        bRes = False
        cIZElement = objElement
        cIZAttrSet = Nothing

        Try
            cIZAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception
            bRes = False
            Exit Function
        End Try

        If Not cIZAttrSet Is Nothing Then
            bRes = True
        End If
        AreThereExcelFilesDefined = bRes

    End Function

    ''' <summary>
    ''' Turns the link records from GetExcelFile into distinct full paths of workbooks that exist.
    ''' Files that cannot be found are left out, and the result is Nothing when no file is found.
    ''' </summary>
    Public Shared Function GetDefinedExcelFiles(ByVal objElement) As String()

        'Return arra of defined excel files
        Dim cIZElement As IZElement
        Dim lCounter As Integer

        cIZElement = objElement

        Dim strExcel() As String
        Dim arrRes() As String = Nothing

        strExcel = GetExcelFile(cIZElement)
        lCounter = 0

        If Not strExcel Is Nothing Then
            For i As Integer = 0 To strExcel.Length - 1
                Dim arrTemp() As String

                ' Entries for attribute fields that failed to read are Nothing, and VB compares
                ' Nothing as equal to an empty string, so this test skips them as well.
                If strExcel(i) <> "" Then
                    ' A record has seven pipe-separated fields: element id, element name, folder,
                    ' file, sheet, cell and field name. Only the folder and the file are used
                    ' below.
                    arrTemp = strExcel(i).Split("|")
                    Dim strIdElement As String
                    Dim strElementName As String
                    Dim strPath As String
                    Dim strFile As String
                    Dim strSheet As String
                    Dim strCell As String
                    Dim strFilePath As String

                    strIdElement = arrTemp(0)
                    strElementName = arrTemp(1)
                    strPath = arrTemp(2)
                    strFile = arrTemp(3)
                    strSheet = arrTemp(4)
                    strCell = arrTemp(5)

                    strFilePath = arrTemp(6)

                    Dim strTmpPath As String
                    strTmpPath = strPath
                    ' The folder is searched in this order: the stored folder, then the active
                    ' document's folder, then each configured search folder. The first folder that
                    ' contains the file is used.
                    If File.Exists(strPath & "\" & strFile) = False Then
                        Dim strActDocPath As String
                        strActDocPath = System.IO.Path.GetDirectoryName(cIZElement.Application.ActiveDoc.Name)
                        If Directory.Exists(strActDocPath) Then
                            If File.Exists(strActDocPath & "\" & strFile) Then
                                strPath = strActDocPath
                            End If
                        End If

                        If File.Exists(strPath & "\" & strFile) = False Then
                            'File Not found in standard folder
                            'Try the other folders
                            Dim strAppPath As String
                            strAppPath = GetExcelSearchFolders()
                            If strAppPath <> "" Then
                                Dim arrFolders() As String
                                Dim iLen As System.Int32
                                ' Splitting on both CR and LF leaves an empty entry between each
                                ' CR and LF pair. Those entries are skipped by the empty check in
                                ' the loop.
                                arrFolders = strAppPath.Split(New Char() {ControlChars.Cr, ControlChars.Lf})
                                iLen = arrFolders.Length
                                For iFold As Integer = 0 To iLen - 1
                                    If arrFolders(iFold) <> "" Then
                                        If File.Exists(arrFolders(iFold) & "\" & strFile) Then
                                            strPath = arrFolders(iFold)
                                            Exit For
                                        End If
                                    End If
                                Next iFold
                            End If
                        End If

                    End If

                    If File.Exists(strPath & "\" & strFile) Then
                        Dim bAdd As Boolean
                        bAdd = True
                        ' Duplicates are detected by exact, case-sensitive comparison of the full
                        ' path, so two links to the same workbook produce one entry.
                        If lCounter > 0 Then
                            For icont As Integer = 0 To arrRes.Length - 1
                                If arrRes(icont) = strPath & "\" & strFile Then
                                    bAdd = False
                                    Exit For
                                End If
                            Next
                        End If

                        If bAdd Then
                            lCounter += 1
                            ' Array.Resize on a Nothing array creates it, so the first file found
                            ' needs no special case.
                            Array.Resize(arrRes, lCounter)
                            arrRes(lCounter - 1) = strPath & "\" & strFile
                        End If

                    End If
                End If
            Next
        End If

        GetDefinedExcelFiles = arrRes

    End Function

    ''' <summary>
    ''' The host calls this on a drop to set up Excel links. It resolves the application into a
    ''' local variable rather than the field, checks the licence, and passes both objects to
    ''' SetExcelDrivedParameters.
    ''' </summary>
    Public Sub OnDragDropSetExcelDrivedParameters(ByVal pDragDropHook)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lSerNo As Long
        Dim lSerNoExp As Long
        Dim bLicOK As Boolean = False
        Dim objApplication As Object
        Dim cIZBaseApp As IZBaseApp
        Dim lProcessId As Integer
        Dim cDialogs As IPROGetICOpenDialogs.GetICOpenWindows

        objApplication = pDragDropHook.application
        cIZBaseApp = Nothing
        Try
            cIZBaseApp = objApplication.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If cIZBaseApp Is Nothing Then
                cIZBaseApp = objApplication.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        If cIPROLic.IsIronCADAddinVersion() Then
            cIPROLic.SilentMode = False
            Dim cAddinLicState As IPROMain.IPROLic.LicenseAddinType
            cAddinLicState = cIPROLic.VerifyIronCADAddInLicense(cIZBaseApp)
            Select Case cAddinLicState
                Case IPROMain.IPROLic.LicenseAddinType.AddinTypeVerified
                    bLicOK = True
                Case IPROMain.IPROLic.LicenseAddinType.AddinTypeVerifiedNoRegistry
                    bLicOK = True
                Case Else
            End Select
        Else
            '-------- License ----------------
            cIPROLic.SilentMode = False
            Dim lTemp As Long
            lSerNo = cIPROLic.verifyLicense(GetAppFolder + "\" + "IronPROXT.lic", "", lSerNoExp)
            lTemp = lSerNo - lSerNoExp
            If lTemp <> 15061985 Then
                bLicOK = False
            Else
                bLicOK = True
            End If
        End If

        ' The licence object is released before the worker runs. It is no longer needed after the
        ' check.
        cIPROLic = Nothing

        If Not bLicOK Then
            Exit Sub
        End If
        SetExcelDrivedParameters(pDragDropHook, cIZBaseApp, objApplication)
    End Sub

    ''' <summary>What the drop does once the licence is found: the Excel links of the element dropped on.</summary>
    Friend Sub SetExcelDrivedParameters(ByVal pDragDropHook As Object, ByVal cIZBaseApp As IZBaseApp, ByVal objApplication As Object)
        Dim lProcessId As Integer
        Dim cDialogs As IPROGetICOpenDialogs.GetICOpenWindows

        ' Neither application lookup succeeded, so the sub returns without any message.
        If cIZBaseApp Is Nothing Then
            'Error: ICApp not valid
            Exit Sub
        End If

        lProcessId = cIZBaseApp.GetProcessID()
        cDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Like the other drop paths, this one does nothing while a host dialog is open. Unlike
        ' DropHook, it deletes nothing.
        If Not cDialogs.AreAllDialogsClosed(lProcessId) Then
            Exit Sub
        End If

        ' The field is set only after the checks pass, because code reached from the dialog may
        ' use it.
        m_cIZBaseApp = cIZBaseApp

        Try
            Dim bRightButton As Boolean
            Dim objDragged As Object
            bRightButton = pDragDropHook.RightButtonDown

            objDragged = Nothing
            ' A page-level selection takes priority. Its collection is 1-based, so item(1) is the
            ' first selected item. Without a selection, the part under the drop point is used when
            ' the drop hit anything.
            If pDragDropHook.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectedItemsPages).Count > 0 Then
                objDragged = pDragDropHook.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectedItemsPages).item(1)
            Else
                If pDragDropHook.ShapePath.Count > 0 Then
                    objDragged = pDragDropHook.HitElement.Part(True)
                End If
            End If

            If objDragged Is Nothing Then Exit Sub

            ' Only shapes that have at least one parameter can take Excel links. Any other shape
            ' gets a warning box instead of the dialog.
            If IsShapeValid(objDragged) Then

                Dim hWndIC As Integer
                hWndIC = objApplication.hwnd
                Dim win_wrap As New Win32HWNDWrapper(New IntPtr(hWndIC))

                Dim cIZSceneDoc As IZSceneDoc
                Dim cIZElem As IZElement

                cIZSceneDoc = m_cIZBaseApp.ActiveDoc
                ' The dragged TShape is converted to its element in the active document, which is
                ' what the dialog edits.
                cIZElem = XFormTShapeToIZElement(cIZSceneDoc, objDragged)

                Dim cDlg As New dlgSetExcelParams
                cDlg.IZElement = cIZElem
                ' The dialog is modal and its result is not used. It is disposed of as soon as it
                ' closes.
                If cDlg.ShowDialog(win_wrap) = DialogResult.OK Then

                End If
                cDlg.Dispose()

            Else

                MessageBox.Show("Please select an Element having Parameters!", "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counts the parameters on the TShape's instance shape. The shape is valid when
    ''' GetParamsInShape reports more than zero.
    ''' </summary>
    Private Function IsShapeValid(ByVal objTShape As Object) As Boolean
        Dim bRes As Boolean
        Dim objActiveShape As Object
        Dim arrParams As New ArrayList

        bRes = False

        objActiveShape = objTShape.instanceshape
        'Get all parameters in shape
        If ParamUtils.GetParamsInShape(objActiveShape, arrParams, False) > 0 Then
            bRes = True
        End If


        IsShapeValid = bRes

    End Function

    ''' <summary>
    ''' The host calls this on a drop to refresh Excel-linked values. It performs the same
    ''' application lookup and licence check as the set-up path, then hands off to
    ''' RefreshExcelDrivedParameters.
    ''' </summary>
    Public Sub OnDragDropUpdateExcelDrivedParameters(ByVal pDragDropHook)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lSerNo As Long
        Dim lSerNoExp As Long
        Dim bLicOK As Boolean = False
        Dim objApplication As Object
        Dim cIZBaseApp As IZBaseApp

        objApplication = pDragDropHook.application
        cIZBaseApp = Nothing
        Try
            cIZBaseApp = objApplication.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If cIZBaseApp Is Nothing Then
                cIZBaseApp = objApplication.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        If cIPROLic.IsIronCADAddinVersion() Then
            cIPROLic.SilentMode = False
            Dim cAddinLicState As IPROMain.IPROLic.LicenseAddinType
            cAddinLicState = cIPROLic.VerifyIronCADAddInLicense(cIZBaseApp)
            Select Case cAddinLicState
                Case IPROMain.IPROLic.LicenseAddinType.AddinTypeVerified
                    bLicOK = True
                Case IPROMain.IPROLic.LicenseAddinType.AddinTypeVerifiedNoRegistry
                    bLicOK = True
                Case Else
            End Select
        Else
            '-------- License ----------------
            cIPROLic.SilentMode = False
            Dim lTemp As Long
            lSerNo = cIPROLic.verifyLicense(GetAppFolder + "\" + "IronPROXT.lic", "", lSerNoExp)
            lTemp = lSerNo - lSerNoExp
            If lTemp <> 15061985 Then
                bLicOK = False
            Else
                bLicOK = True
            End If
        End If

        cIPROLic = Nothing

        If Not bLicOK Then
            Exit Sub
        End If
        RefreshExcelDrivedParameters(pDragDropHook, cIZBaseApp, objApplication)
    End Sub

    ''' <summary>What the drop does once the licence is found: left updates every element from its Excel links, right lists the linked files.</summary>
    Friend Sub RefreshExcelDrivedParameters(ByVal pDragDropHook As Object, ByVal cIZBaseApp As IZBaseApp, ByVal objApplication As Object)

        If cIZBaseApp Is Nothing Then
            'Error: ICApp not valid
            Exit Sub
        End If

        ' The page is stored so that UpdateLibraryElement, reached through
        ' UpdateParametersDrivedByExcel, can pass it on.
        m_objPage = pDragDropHook.page

        m_cIZBaseApp = cIZBaseApp

        Try
            Dim cIZSceneDoc As IZSceneDoc

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Dim bRightButton As Boolean
            bRightButton = pDragDropHook.RightButtonDown

            Dim hWndIC As Integer
            hWndIC = objApplication.hwnd
            Dim win_wrap As New Win32HWNDWrapper(New IntPtr(hWndIC))

            cIZSceneDoc = cIZBaseApp.ActiveDoc

            Dim cTIZElem As IZElement
            Dim strMessage As String

            cTIZElem = Nothing
            strMessage = ""

            ' A left-button drop walks every top-level child of the document. Each child and its
            ' sub-elements are updated from their Excel links, and messages build up into one
            ' string.
            If Not bRightButton Then
                cTIZElem = cIZSceneDoc.GetFirstChild()
                While cTIZElem IsNot Nothing

                    UpdateExcelDrivedParameters(cTIZElem, strMessage)

                    cTIZElem = cIZSceneDoc.GetNextChild()
                End While

                ' The message dialog is shown non-modally, and only when at least one element
                ' reported a problem.
                If strMessage <> "" Then
                    Dim dlg As New dlgMessages
                    dlg.txtMessage.Text = strMessage
                    dlg.Show(win_wrap)

                End If
            Else
                ' A right-button drop only gathers the link records of every element, without
                ' deduplication, and lists them in a non-modal dialog. No values are changed.
                Dim arrStrFiles() As String

                arrStrFiles = Nothing

                cTIZElem = cIZSceneDoc.GetFirstChild()
                While cTIZElem IsNot Nothing

                    GetExcelControlFiles(cTIZElem, arrStrFiles)

                    cTIZElem = cIZSceneDoc.GetNextChild()
                End While

                If Not arrStrFiles Is Nothing Then
                    Dim cDlg As New dlgListExcel
                    cDlg.IZBaseApp = m_cIZBaseApp
                    cDlg.List = arrStrFiles
                    cDlg.Show(win_wrap)

                End If

            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            ' The document is updated and redrawn once, after the whole walk, rather than once per
            ' element.
            cIZSceneDoc.Update()
            cIZSceneDoc.Redraw()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Updates one element from its Excel links, then recurses into each child when the element is
    ''' an assembly. Each element's messages are appended with a trailing CRLF, so a mixed result
    ''' lists one line per problem.
    ''' </summary>
    Private Sub UpdateExcelDrivedParameters(ByVal cIZelem As IZElement, ByRef strMessages As String)
        Dim cIZSubElm As IZElement
        Dim strMessage As String
        strMessage = ""

        If Not cIZelem Is Nothing Then
            ' A fresh local message string is used per element, so only that element's text is
            ' appended to the shared result.
            UpdateParametersDrivedByExcel(cIZelem, strMessage)

            If strMessage <> "" Then
                strMessages = strMessages & strMessage & vbCrLf
            End If

            If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

                cIZSubElm = cIZelem.GetFirstChild
                While Not cIZSubElm Is Nothing
                    UpdateExcelDrivedParameters(cIZSubElm, strMessages)
                    cIZSubElm = cIZelem.GetNextChild()
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends the element's link records to strList, then recurses into an assembly's children.
    ''' The list grows across the whole walk and is not deduplicated.
    ''' </summary>
    Private Sub GetExcelControlFiles(ByVal cIZelem As IZElement, ByRef strList() As String)
        Dim cIZSubElm As IZElement
        Dim strMessage As String
        strMessage = ""

        If Not cIZelem Is Nothing Then
            Dim arrStrExcelFiles() As String

            arrStrExcelFiles = GetExcelFile(cIZelem)

            If Not arrStrExcelFiles Is Nothing Then
                Dim iAddIndex As Integer
                iAddIndex = 0
                If Not strList Is Nothing Then
                    iAddIndex = strList.Length
                End If
                ' The list is grown by the number of new records, which are copied in at the old
                ' length. With 3 existing records and 2 new ones, the list is resized to 5 and the
                ' copy starts at index 3.
                Array.Resize(strList, iAddIndex + arrStrExcelFiles.Length)
                iAddIndex = strList.Length - arrStrExcelFiles.Length
                If iAddIndex < 0 Then iAddIndex = 0
                Array.Copy(arrStrExcelFiles, 0, strList, iAddIndex, arrStrExcelFiles.Length)

            End If

            If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

                cIZSubElm = cIZelem.GetFirstChild

                While Not cIZSubElm Is Nothing
                    GetExcelControlFiles(cIZSubElm, strList)
                    cIZSubElm = cIZelem.GetNextChild()
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one link record per attribute field of IPROActivePart_DrivedFields, in the same
    ''' seven-field layout as GetExcelInformationsInParameters. Without the attribute set, the
    ''' records come from parameter expressions instead. An exception at the outer level returns
    ''' Nothing.
    ''' </summary>
    Private Shared Function GetExcelFile(ByVal cIZElement As IZElement) As String()
        Dim cIZAttrSet As IZAttributeSet
        Dim cField As IZAttribute
        Dim strRes() As String
        Dim arrStrFiles() As String

        cIZAttrSet = Nothing
        cField = Nothing
        strRes = Nothing
        Try
            cIZAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception

        End Try

        Try
            If cIZAttrSet Is Nothing Then
                'Search in parameters
                arrStrFiles = GetExcelInformationsInParameters(cIZElement)
                GetExcelFile = arrStrFiles
            Else

                Dim strTokens() As Char
                Dim csv() As String
                Dim iCount As Integer

                strTokens = New Char() {"|"c}
                csv = Nothing
                iCount = 0

                ' The array is sized to the attribute count up front. A field that throws, because
                ' it is missing or has fewer than six parts, leaves its slot as Nothing.
                ReDim Preserve strRes(cIZAttrSet.Count - 1)

                For lIndex = 0 To cIZAttrSet.Count - 1
                    Try
                        ' Fields are looked up by name, as Field1, Field2 and so on, not by
                        ' position. The attribute names must therefore run from 1 up without gaps.
                        cField = cIZAttrSet.Item("Field" & (lIndex + 1))
                        Dim strAttr As String
                        strAttr = cField.AttributeValue
                        csv = strAttr.Split(strTokens, StringSplitOptions.None)
                        Dim strPath As String
                        Dim strFile As String
                        Dim strCellIronCAD As String
                        Dim strValue As String
                        Dim strSheetExcel As String
                        Dim strCellExcel As String

                        ' The stored layout is: parameter name, kind (PartNumber, Description or
                        ' Parameter), folder, file, sheet and cell. The record rebuilt below moves
                        ' the element id and name to the front.
                        strCellIronCAD = csv(0)
                        strValue = csv(1)
                        strSheetExcel = csv(4)
                        strCellExcel = csv(5)
                        strPath = csv(2)
                        strFile = csv(3)

                        strRes(lIndex) = cIZElement.Id & "|" & cIZElement.Name & "|" & strPath & "|" & strFile & "|" & strSheetExcel & "|" & strCellExcel & "|Field" & lIndex + 1

                    Catch ex As Exception

                    End Try
                Next


                GetExcelFile = strRes

            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Updates an element from its Excel links. It returns the matched table row index, or -1 when
    ''' no row was matched or nothing could be matched. Problems are appended to strMessage instead
    ''' of being raised.
    ''' </summary>
    Public Function UpdateParametersDrivedByExcel(ByVal cIZElement As IZElement, ByRef strMessage As String) As Integer

        Dim lRes As Integer
        Dim cIZAttrSet As IZAttributeSet
        Dim cField As IZAttribute
        Dim bPartNameUsingDescription As Boolean = CBool(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", 0) = 1)

        lRes = -1

        cIZAttrSet = Nothing
        cField = Nothing
        Try
            cIZAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception

        End Try

        Try
            If cIZAttrSet Is Nothing Then
                'Search in parameters
                Dim arrStrFiles() As String
                ' When the links live only in parameter expressions, the element is selected on
                ' its own and the host's UpdateExcel recalculates it. The selection is cleared
                ' afterwards, and the result stays -1.
                arrStrFiles = GetExcelFilesInParameters(cIZElement)
                If Not arrStrFiles Is Nothing Then
                    Try
                        Dim cSceneDoc As IZSceneDoc
                        cSceneDoc = m_cIZBaseApp.ActiveDoc
                        cSceneDoc.SelectionMgr.RemoveAllFromSelection()
                        cSceneDoc.SelectionMgr.AddElementToSelection(cIZElement, True)
                        Dim cIZDoc As IZSceneDocUtility
                        cIZDoc = m_cIZBaseApp.ActiveDoc
                        cIZDoc.UpdateExcel()
                        cSceneDoc.SelectionMgr.RemoveAllFromSelection()
                    Catch ex As Exception

                    End Try

                End If
            Else

                Dim strTokens() As Char
                Dim csv() As String
                Dim iCount As Integer

                strTokens = New Char() {"|"c}
                csv = Nothing
                iCount = 0
                Dim arrParamsVap() As String
                arrParamsVap = Nothing
                Dim attrIndex As Integer
                attrIndex = 0
                ' Each attribute field is processed independently. A failure inside one field adds
                ' a message and moves on to the next field.
                For lIndex = 0 To cIZAttrSet.Count - 1
                    Try
                        cField = cIZAttrSet.Item("Field" & (lIndex + 1))
                        Dim strAttr As String
                        strAttr = cField.AttributeValue
                        csv = strAttr.Split(strTokens, StringSplitOptions.None)
                        Dim strPath As String
                        Dim strFile As String
                        Dim strCellIronCAD As String
                        Dim strValue As String
                        Dim strSheetExcel As String
                        Dim strCellExcel As String
                        Dim strTmpPath As String

                        strCellIronCAD = csv(0)
                        strValue = csv(1)
                        strSheetExcel = csv(4)
                        strCellExcel = csv(5)
                        strPath = csv(2)
                        strFile = csv(3)

                        ' The stored folder is kept for messages, so they name the path as
                        ' recorded even when the file was found elsewhere.
                        strTmpPath = strPath
                        If File.Exists(strPath & "\" & strFile) = False Then
                            Dim strActDocPath As String
                            strActDocPath = System.IO.Path.GetDirectoryName(cIZElement.Application.ActiveDoc.Name)
                            If Directory.Exists(strActDocPath) Then
                                If File.Exists(strActDocPath & "\" & strFile) Then
                                    strPath = strActDocPath
                                End If
                            End If

                            If File.Exists(strPath & "\" & strFile) = False Then
                                'File Not found in standard folder
                                'Try the other folders
                                Dim strAppPath As String
                                strAppPath = GetExcelSearchFolders()
                                If strAppPath <> "" Then
                                    Dim arrFolders() As String
                                    Dim iLen As System.Int32
                                    arrFolders = strAppPath.Split(New Char() {ControlChars.Cr, ControlChars.Lf})
                                    iLen = arrFolders.Length
                                    For iFold As Integer = 0 To iLen - 1
                                        If arrFolders(iFold) <> "" Then
                                            If File.Exists(arrFolders(iFold) & "\" & strFile) Then
                                                strPath = arrFolders(iFold)
                                                Exit For
                                            End If
                                        End If
                                    Next iFold
                                End If
                            End If
                        End If

                        If File.Exists(strPath & "\" & strFile) = False Then
                            ' A missing file produces a message and this field is skipped. Later
                            ' fields are still processed.
                            strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  - File not found : " & strTmpPath & "\" & strFile & vbCrLf
                        Else
                            Dim cWB As Infragistics.Documents.Excel.Workbook
                            Dim cWS As Infragistics.Documents.Excel.Worksheet
                            cWB = Nothing
                            cWS = Nothing
                            Try
                                ' The workbook is opened read-only while others may keep it open
                                ' for writing, so a file currently open in another program can
                                ' still be read.
                                Using iofr As New System.IO.FileStream(strPath & "\" & strFile _
                                                                     , System.IO.FileMode.Open _
                                                                     , System.IO.FileAccess.Read _
                                                                     , System.IO.FileShare.ReadWrite)
                                cWB = Infragistics.Documents.Excel.Workbook.Load(iofr, Nothing)
                                iofr.Close()
                                End Using
                            Catch ex As Exception
                                strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  - Error opening : " & strTmpPath & "\" & strFile & " - " & ex.Message & vbCrLf
                                ' A workbook that fails to load ends the whole element. The
                                ' remaining fields are skipped, no row search is done, and the
                                ' result is -1, even though earlier fields may already have been
                                ' written.
                                GoTo ExitProc1
                            End Try

                            Try
                                ' A missing sheet adds a message and leaves cWS as Nothing. The
                                ' cell read that follows then fails and adds its own read-error
                                ' message for the same field.
                                cWS = cWB.Worksheets(strSheetExcel)
                            Catch ex As Exception
                                strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  - Sheet : " & strSheetExcel & " not found in : " & strTmpPath & "\" & strFile & vbCrLf
                            End Try

                            Try
                                Dim c As Infragistics.Documents.Excel.WorksheetCell
                                Dim vtVaue As Object
                                c = cWS.GetCell(strCellExcel)
                                vtVaue = c.Value
                                ' The kind stored in the link decides the target. Anything other
                                ' than an assembly is cast to a part, and a cast that fails ends
                                ' up as a read-error message.
                                If strValue = "PartNumber" Then
                                    If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                                        Dim cIZAsm As IZAssembly
                                        cIZAsm = cIZElement
                                        cIZAsm.BOMPartNumber = vtVaue.ToString
                                    Else
                                        Dim cIZPart As IZPart
                                        cIZPart = cIZElement
                                        cIZPart.BOMPartNumber = vtVaue.ToString
                                    End If

                                    If Not bPartNameUsingDescription Then
                                        cIZElement.Name = vtVaue.ToString
                                    End If
                                ElseIf strValue = "Description" Then
                                    If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                                        Dim cIZAsm As IZAssembly
                                        cIZAsm = cIZElement
                                        cIZAsm.BOMDescription = vtVaue.ToString
                                    Else
                                        Dim cIZPart As IZPart
                                        cIZPart = cIZElement
                                        cIZPart.BOMDescription = vtVaue.ToString
                                    End If

                                    If bPartNameUsingDescription Then
                                        cIZElement.Name = vtVaue.ToString
                                    End If
                                ElseIf strValue = "Parameter" Then
                                    Dim cIZSceneElement As IZSceneElement
                                    Dim cIZParameterMgr As IZParameterMgr
                                    cIZSceneElement = cIZElement
                                    cIZParameterMgr = cIZSceneElement.ParameterMgr
                                    Dim cIZParameter As IZParameter
                                    cIZParameter = cIZParameterMgr.GetParameterByName(strCellIronCAD)
                                    ' Only parameters without an expression are overwritten. Val
                                    ' takes the leading number of the cell text, so "12.5mm" gives
                                    ' 12.5 and plain text gives 0.
                                    If cIZParameter.Expression = "" Then
                                        Dim cIPROUnits As New IPROUnits(cIZElement)
                                        Dim dVal As Double
                                        dVal = cIPROUnits.ConvertUnits(Nothing, Val(vtVaue), IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                                        cIZParameter.Value = Val(dVal)

                                        attrIndex += 1
                                        Array.Resize(arrParamsVap, attrIndex)
                                        ' The comma is replaced by a dot because Val in
                                        ' SearchParams reads only a dot as the decimal separator.
                                        ' For example, 12,5 under a comma culture is stored as
                                        ' L|12.5 and read back as 12.5.
                                        ' SearchParams compares the value in the table's unit.
                                        arrParamsVap(attrIndex - 1) = strCellIronCAD & "|" & cIPROUnits.ConvertUnits(Nothing, Val(vtVaue), IPROUnits.ICUnit.UNIT_PAGEUNITS, GetUOM(cIZElement) + 1).ToString.Replace(",", ".")
                                    End If
                                End If

                            Catch ex As Exception
                                strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  Error reading Cell " & strCellExcel & " - Sheet : " & strSheetExcel & " - File : " & strTmpPath & "\" & strFile & vbCrLf
                            End Try

                        End If
                    Catch ex As Exception
                        strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  Error : " & ex.Message & vbCrLf
                    End Try
                Next
                ' A table row is searched only when at least one parameter was written. Links that
                ' set only the part number or description never re-match a row.
                If attrIndex > 0 Then
                    lRes = UpdateElementUsingParameters(cIZElement, arrParamsVap)
                End If
            End If
        Catch ex As Exception
            strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  Error : " & ex.Message & vbCrLf
        End Try

ExitProc1:
        Return lRes

    End Function

    ''' <summary>
    ''' Loads the element's table into a hidden grid and finds the first row whose PartNumber cell
    ''' equals the given string. That row is applied to the element. Returns the row index, or -1.
    ''' </summary>
    Private Function UpdateElementUsingPartNumber(ByVal cIZElement As IZElement, ByVal strPartNumber As String) As Integer
        Dim index As Integer = -1

        Dim cGrid As New UltraGrid
        Dim cDataSource As UltraDataSource = Nothing
        cDataSource = New UltraDataSource

        cGrid.DataSource = cDataSource
        cDataSource.Band.Columns.Clear()
        cDataSource.Rows.Clear()

        If AddAttributeElementToGrid(cIZElement, Nothing, cGrid, Nothing) Then

            index = SearchPartNumber(cGrid, strPartNumber)
            If index >= 0 Then

                UpdateIPROActivePartByRecord(cIZElement, cGrid, index)
            End If
        End If

        cDataSource.Dispose()
        cGrid.Dispose()

        UpdateElementUsingPartNumber = index
    End Function


    ''' <summary>
    ''' Works the same way as UpdateElementUsingPartNumber, but matches on the Description column.
    ''' </summary>
    Private Function UpdateElementUsingDescription(ByVal cIZElement As IZElement, ByVal strDescr As String) As Integer
        Dim index As Integer = -1

        Dim cGrid As New UltraGrid
        Dim cDataSource As UltraDataSource = Nothing
        cDataSource = New UltraDataSource

        cGrid.DataSource = cDataSource
        cDataSource.Band.Columns.Clear()
        cDataSource.Rows.Clear()

        If AddAttributeElementToGrid(cIZElement, Nothing, cGrid, Nothing) Then

            index = SearchDescription(cGrid, strDescr)
            If index >= 0 Then

                UpdateIPROActivePartByRecord(cIZElement, cGrid, index)
            End If
        End If

        cDataSource.Dispose()
        cGrid.Dispose()

        UpdateElementUsingDescription = index
    End Function

    ''' <summary>
    ''' Elements that carry the library attribute set are handed to UpdateLibraryElement, and the
    ''' result stays -1. All other elements are matched to a table row by their name|value pairs,
    ''' and that row is applied.
    ''' </summary>
    Private Function UpdateElementUsingParameters(ByVal cIZElement As IZElement, ByVal strParams() As String) As Integer
        Dim index As Integer = -1

        If IsLibraryPipeElement(cIZElement) Then
            UpdateLibraryElement(cIZElement)
        Else


            Dim cGrid As New UltraGrid
            Dim cDataSource As UltraDataSource = Nothing
            cDataSource = New UltraDataSource

            cGrid.DataSource = cDataSource
            ' An exception while filling or searching the grid is swallowed, so the result stays
            ' -1 and the grid is still disposed of.
            Try

                cDataSource.Band.Columns.Clear()
                cDataSource.Rows.Clear()

                If AddAttributeElementToGrid(cIZElement, Nothing, cGrid, Nothing) Then

                    index = SearchParams(cGrid, strParams)
                    If index >= 0 Then

                        UpdateIPROActivePartByRecord(cIZElement, cGrid, index)
                    End If
                End If

            Catch ex As Exception

            End Try

            cDataSource.Dispose()
            cGrid.Dispose()
        End If

        UpdateElementUsingParameters = index
    End Function


    ''' <summary>
    ''' Uses the first column tagged PartNumber and returns the first row whose cell equals the
    ''' string. Returns -1 when there is no such column or no such row.
    ''' </summary>
    Private Function SearchPartNumber(ByVal cGrid As UltraGrid, ByVal strPartNumber As String) As Integer
        Dim index As Integer
        Dim iRes As Integer
        Dim cDataSource As UltraDataSource

        index = -1
        cDataSource = cGrid.DataSource

        Dim lIndexColumn As Integer

        lIndexColumn = -1

        For col As Integer = 0 To cDataSource.Band.Columns.Count - 1
            Dim sDescriptor As String
            Dim strColumnKey As String

            sDescriptor = CStr(cDataSource.Band.Columns(col).Tag)
            strColumnKey = cDataSource.Band.Columns(col).Key.Replace("\", "")


            If sDescriptor = "PartNumber" Then
                lIndexColumn = col
                Exit For
            End If
        Next


        If lIndexColumn >= 0 Then
            Dim lRow As Integer
            Dim bPartNumber As Boolean
            lRow = -1

            For index = 0 To cDataSource.Rows.Count - 1
                bPartNumber = (cDataSource.Rows(index).GetCellValue(lIndexColumn) = strPartNumber)
                If bPartNumber Then
                    lRow = index
                    Exit For
                End If

            Next
            iRes = lRow
        Else
            iRes = -1

        End If

        SearchPartNumber = iRes
    End Function

    ''' <summary>
    ''' Uses the first column tagged Description and returns the first row whose cell equals the
    ''' string. Returns -1 when there is no such column or no such row.
    ''' </summary>
    Private Function SearchDescription(ByVal cGrid As UltraGrid, ByVal strDescription As String) As Integer
        Dim index As Integer
        Dim iRes As Integer
        Dim cDataSource As UltraDataSource

        index = -1
        cDataSource = cGrid.DataSource

        Dim lIndexColumn As Integer

        lIndexColumn = -1

        For col As Integer = 0 To cDataSource.Band.Columns.Count - 1
            Dim sDescriptor As String
            Dim strColumnKey As String

            sDescriptor = CStr(cDataSource.Band.Columns(col).Tag)
            strColumnKey = cDataSource.Band.Columns(col).Key.Replace("\", "")


            If sDescriptor = "Description" Then
                lIndexColumn = col
                Exit For
            End If
        Next

        If lIndexColumn >= 0 Then
            Dim lRow As Integer
            Dim bDescr As Boolean
            lRow = -1

            For index = 0 To cDataSource.Rows.Count - 1
                bDescr = (cDataSource.Rows(index).GetCellValue(lIndexColumn) = strDescription)
                If bDescr Then
                    lRow = index
                    Exit For
                End If

            Next
            iRes = lRow
        Else
            iRes = -1

        End If

        SearchDescription = iRes
    End Function

    ''' <summary>
    ''' Splits each "name|value" entry, reading the value with Val, so only a dot works as the
    ''' decimal separator. It then returns the first row whose named Parameter columns equal every
    ''' value. For example, {"L|12.5","W|40"} matches the first row with L at 12.5 and W at 40.
    ''' Returns -1 when no row matches.
    ''' </summary>
    Private Function SearchParams(ByVal cGrid As UltraGrid, ByVal strParams() As String) As Integer
        Dim index As Integer
        Dim strParName() As String = Nothing
        Dim strParValue() As Double = Nothing
        Dim strTokens() As Char = New Char() {"|"c}
        Dim csv() As String = Nothing

        Array.Resize(strParName, strParams.Length)
        Array.Resize(strParValue, strParams.Length)
        For k = 0 To strParams.Length - 1
            ' An empty entry leaves its name as Nothing and its value as 0. That name finds no
            ' column, so its index stays 0.
            If strParams(k) <> "" Then
                csv = strParams(k).Split(strTokens, StringSplitOptions.None)
                strParName(k) = csv(0)
                strParValue(k) = Val(csv(1))

            End If
        Next

        Dim iIndexParam() As Integer
        Dim cDataSource As UltraDataSource
        Dim iRes As Integer
        Dim iRow As Integer

        ' The index array has one spare slot. A name with no matching Parameter column keeps index
        ' 0.
        ReDim iIndexParam(strParName.Length)
        cDataSource = cGrid.DataSource
        For i As Integer = 0 To strParName.Length - 1
            For col As Integer = 0 To cDataSource.Band.Columns.Count - 1
                Dim sDescriptor As String
                Dim strColumnKey As String

                sDescriptor = CStr(cDataSource.Band.Columns(col).Tag)

                strColumnKey = cDataSource.Band.Columns(col).Key.Replace("\", "")

                If sDescriptor = "Parameter" Then
                    If strColumnKey = strParName(i) Then
                        iIndexParam(i) = col
                        Exit For
                    End If
                End If
            Next
        Next

        iRow = -1
        For index = 0 To cDataSource.Rows.Count - 1
            Dim b As Boolean

            b = True
            For i As Integer = 0 To strParName.Length - 1
                If cDataSource.Rows(index).GetCellValue(iIndexParam(i)) <> strParValue(i) Then
                    b = False
                    Exit For
                End If
            Next
            If b Then
                iRow = index
                Exit For
            End If
        Next

        iRes = iRow

        SearchParams = iRes
    End Function

    ''' <summary>
    ''' Writes one table row to the element through its parameter manager and BOM properties. The
    ''' element is then updated and the document redrawn. A negative row index does nothing.
    ''' </summary>
    Private Sub UpdateIPROActivePartByRecord(ByVal cIZElement As IZElement, ByVal cGrid As UltraGrid, ByVal iRowFound As Integer)

        If iRowFound >= 0 Then
            Dim cIZSceneElement As IZSceneElement
            Dim cIZParameterMgr As IZParameterMgr
            Dim ICPageUnit As Integer

            cIZSceneElement = cIZElement
            cIZParameterMgr = cIZSceneElement.ParameterMgr

            ' GetUOM + 1 gives the unit the table's lengths are stored in. This is the same offset
            ' the key and Excel paths use when converting.
            ICPageUnit = GetUOM(cIZElement) + 1

            Dim cIPROUnits As IPROUnits

            cIPROUnits = New IPROUnits(cIZElement)

            Dim cDataSource As UltraDataSource
            cDataSource = cGrid.DataSource

            Dim bPartNameUsingDescription As Boolean = CBool(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", 0) = 1)

            Dim cIZDoc As IZSceneDoc

            For lCol As Integer = 0 To cDataSource.Band.Columns.Count - 1
                Dim sDescriptor As String
                Dim strColumnKey As String

                sDescriptor = CStr(cDataSource.Band.Columns(lCol).Tag)

                strColumnKey = cDataSource.Band.Columns(lCol).Key.Replace("\", "")

                If sDescriptor = "Parameter" Then
                    If Not IsDBNull(cDataSource.Rows(iRowFound).GetCellValue(lCol)) Then
                        Dim cIZparam As IZParameter
                        cIZparam = Nothing
                        Try
                            cIZparam = cIZParameterMgr.GetParameterByName(strColumnKey)
                            If Not cIZparam Is Nothing Then
                                ' Parameters driven by an expression are left alone, so formulas
                                ' are not overwritten by table values.
                                If cIZparam.Expression = "" Then
                                    Dim dTmp As Double
                                    Dim dVal As Double
                                    Dim dValRad As Double
                                    dTmp = CDbl(cDataSource.Rows(iRowFound).GetCellValue(lCol))
                                    If cIZparam.Type = eZParamType.Z_PARAMETER_TYPE_LENGTH Then
                                        ' Length cells are converted from the table unit to the
                                        ' system length unit. Angle cells are always read as
                                        ' degrees and converted to the system angle unit. Scalars
                                        ' are written unchanged.
                                        dVal = cIPROUnits.ConvertUnits(Nothing, dTmp, ICPageUnit, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                                        cIZparam.Value = dVal
                                    ElseIf cIZparam.Type = eZParamType.Z_PARAMETER_TYPE_ANGLE Then
                                        dValRad = cIPROUnits.ConvertUnits(Nothing, dTmp, IPROUnits.ICUnit.UNIT_DEGREES, IPROUnits.ICUnit.UNIT_SYSTEM_ANGLE_UNITS)
                                        cIZparam.Value = dValRad
                                    ElseIf cIZparam.Type = eZParamType.Z_PARAMETER_TYPE_SCALAR Then
                                        cIZparam.Value = dTmp
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                ElseIf sDescriptor = "PartNumber" Then
                    Try
                        Dim strVal As String
                        strVal = ""
                        If Not IsDBNull(cDataSource.Rows(iRowFound).GetCellValue(lCol)) Then
                            strVal = CStr(cDataSource.Rows(iRowFound).GetCellValue(lCol))
                        End If

                        If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim cIZAsm As IZAssembly
                            cIZAsm = cIZElement
                            cIZAsm.BOMPartNumber = strVal
                        ElseIf cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or _
                           cIZElement.Type = eZElementType.Z_ELEMENT_PART Or _
                           cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or _
                           cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                            Dim cIZPart As IZPart

                            cIZPart = cIZElement
                            cIZPart.BOMPartNumber = strVal
                        End If

                        If Not bPartNameUsingDescription Then
                            cIZElement.Name = strVal
                        End If

                    Catch ex As Exception

                    End Try

                ElseIf sDescriptor = "Description" Then

                    Dim strVal As String
                    strVal = ""
                    If Not IsDBNull(cDataSource.Rows(iRowFound).GetCellValue(lCol)) Then

                        strVal = CStr(cDataSource.Rows(iRowFound).GetCellValue(lCol))
                    End If

                    If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

                        Dim cIZAsm As IZAssembly
                        cIZAsm = cIZElement
                        cIZAsm.BOMDescription = strVal

                    ElseIf cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or _
                       cIZElement.Type = eZElementType.Z_ELEMENT_PART Or _
                       cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or _
                       cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                        Dim cIZPart As IZPart

                        cIZPart = cIZElement
                        cIZPart.BOMDescription = strVal
                    End If

                    If bPartNameUsingDescription Then
                        cIZElement.Name = strVal
                    End If
                ElseIf sDescriptor = "Custom" Then
                    Dim strVal As String
                    strVal = ""
                    If Not IsDBNull(cDataSource.Rows(iRowFound).GetCellValue(lCol)) Then
                        strVal = CStr(cDataSource.Rows(iRowFound).GetCellValue(lCol))
                    End If
                    ' As in UpdateShapeUsingKey, an empty custom value is written as a single
                    ' space.
                    If strVal = "" Then
                        strVal = " "
                    End If
                    Try
                        Dim cIZCustomPropMgr As IZCustomPropMgr

                        'Last parameter - True if public, False if private custom property
                        cIZCustomPropMgr = cIZElement.Item(True)

                        'Last parameter - obscures the property
                        cIZCustomPropMgr.AddCustomProp(strColumnKey.Replace("_CUSTOM_", ""), strVal, True)
                    Catch ex As Exception

                    End Try

                End If

            Next lCol

            ' Only assemblies and the four part types get an explicit Update. The document is
            ' redrawn and updated afterwards for every element type.
            If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZAsm As IZAssembly
                cIZAsm = cIZElement
                cIZAsm.Update()
            ElseIf cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or _
                cIZElement.Type = eZElementType.Z_ELEMENT_PART Or _
                cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or _
                cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cIZPart As IZPart
                cIZPart = cIZElement
                cIZPart.Update()
            End If

            cIZDoc = cIZElement.Application.ActiveDoc
            cIZDoc.Redraw()
            cIZDoc.Update()
        End If

    End Sub

    ''' <summary>
    ''' An element counts as a library element when it carries the MelneTo attribute set. Any
    ''' error counts as not.
    ''' </summary>
    Private Function IsLibraryPipeElement(ByVal cIZElement As IZElement) As Boolean
        Dim bRes As Boolean
        Dim cIZAttrMgr As IZAttributeMgr
        Dim cIZAttrSet As IZAttributeSet

        bRes = False

        If Not cIZElement Is Nothing Then

            cIZAttrMgr = Nothing
            Try
                cIZAttrMgr = cIZElement.AttributeMgr
                cIZAttrSet = cIZAttrMgr.GetAttributeSet("MelneTo")
                If Not cIZAttrSet Is Nothing Then
                    bRes = True
                    ' The function returns as soon as the set is found. Any exception, such as a
                    ' missing attribute manager, leaves the result False.
                    Return bRes
                End If
            Catch ex As Exception

            End Try
        End If

        IsLibraryPipeElement = bRes
    End Function

    ''' <summary>
    ''' Passes the element and the page stored by RefreshExcelDrivedParameters to the library
    ''' updater.
    ''' </summary>
    Private Sub UpdateLibraryElement(ByVal cIZElement As IZElement)
        Dim cIPROUpdateMelneToElement As New IPROUpdateMelneToElement
        cIPROUpdateMelneToElement.UpdateMelneToElement(cIZElement, m_objPage)
    End Sub

    ''' <summary>
    ''' Collects the distinct workbook paths found in parameter expressions. An expression qualifies
    ''' when it contains lower-case "excel", and the path is the text between its first two double
    ''' quotes. For excel("a.xlsx",...), the quotes are at 6 and 13, and Substring(7, 6) gives
    ''' a.xlsx.
    ''' </summary>
    Private Shared Function GetExcelFilesInParameters(ByVal cIZElement As IZElement) As String()
        Dim cIZParameterMgr As IZParameterMgr
        Dim cIZParameter As IZParameter
        Dim cIZSceneElement As IZSceneElement
        Dim arrStrExcel() As String

        arrStrExcel = Nothing

        cIZSceneElement = cIZElement
        cIZParameterMgr = cIZSceneElement.ParameterMgr
        For lPar As Integer = 0 To cIZParameterMgr.Count - 1
            cIZParameter = cIZParameterMgr.GetParameter(lPar)
            If cIZParameter.Expression <> "" Then
                If cIZParameter.Expression.Contains("excel") Then
                    Dim strCad As String
                    Dim strExcel As String
                    Dim iPos1 As Integer
                    Dim iPos2 As Integer
                    strCad = cIZParameter.Expression
                    iPos1 = strCad.IndexOf(""""c)
                    ' A quote at position 0 is not accepted, because the test is greater than 0,
                    ' not greater than or equal to 0.
                    If iPos1 > 0 Then
                        iPos2 = strCad.IndexOf(""""c, iPos1 + 1)
                        If iPos2 > 0 Then
                            strExcel = strCad.Substring(iPos1 + 1, (iPos2 - iPos1 - 1))
                            'Get file
                            If arrStrExcel Is Nothing Then
                                ReDim Preserve arrStrExcel(0)
                                arrStrExcel(0) = strExcel
                            Else
                                Dim bFound As Boolean = False
                                For i = 0 To arrStrExcel.Length - 1
                                    If arrStrExcel(i) = strExcel Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                                If Not bFound Then
                                    ReDim Preserve arrStrExcel(arrStrExcel.Length)
                                    arrStrExcel(arrStrExcel.Length - 1) = strExcel
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        GetExcelFilesInParameters = arrStrExcel

    End Function

    ''' <summary>
    ''' Builds one seven-field link record per qualifying parameter expression. The first three
    ''' quoted strings are taken as the workbook path, the sheet and the cell. Field numbers count
    ''' only the qualifying parameters, and the records are not deduplicated.
    ''' </summary>
    Private Shared Function GetExcelInformationsInParameters(ByVal cIZElement As IZElement) As String()
        Dim cIZParameterMgr As IZParameterMgr
        Dim cIZParameter As IZParameter
        Dim cIZSceneElement As IZSceneElement
        Dim arrStrExcel() As String

        arrStrExcel = Nothing

        cIZSceneElement = cIZElement
        cIZParameterMgr = cIZSceneElement.ParameterMgr
        Dim lField As Integer
        lField = 0
        For lPar As Integer = 0 To cIZParameterMgr.Count - 1
            cIZParameter = cIZParameterMgr.GetParameter(lPar)
            If cIZParameter.Expression <> "" Then
                If cIZParameter.Expression.Contains("excel") Then
                    Dim strCad As String
                    Dim strExcel As String
                    Dim iPos1 As Integer
                    Dim iPos2 As Integer
                    strCad = cIZParameter.Expression
                    iPos1 = strCad.IndexOf(""""c)
                    If iPos1 > 0 Then
                        iPos2 = strCad.IndexOf(""""c, iPos1 + 1)
                        If iPos2 > 0 Then
                            strExcel = strCad.Substring(iPos1 + 1, (iPos2 - iPos1 - 1))
                            Dim strPath As String = ""
                            Dim strFile As String = ""
                            Dim strSheetIronCAD As String = ""
                            Dim strCellIronCAD As String = ""
                            ' The sheet and cell searches each start after the previous closing
                            ' quote. A missing quoted piece leaves its field as an empty string.
                            iPos1 = strCad.IndexOf(""""c, iPos2 + 1)
                            If iPos1 > 0 Then
                                iPos2 = strCad.IndexOf(""""c, iPos1 + 1)
                                If iPos2 > 0 Then
                                    strSheetIronCAD = strCad.Substring(iPos1 + 1, (iPos2 - iPos1 - 1))
                                End If
                            End If

                            iPos1 = strCad.IndexOf(""""c, iPos2 + 1)
                            If iPos1 > 0 Then
                                iPos2 = strCad.IndexOf(""""c, iPos1 + 1)
                                If iPos2 > 0 Then
                                    strCellIronCAD = strCad.Substring(iPos1 + 1, (iPos2 - iPos1 - 1))
                                End If
                            End If
                            ' The quoted path is split into folder and file name, so the record
                            ' has the same layout as one built from the attribute set.
                            strPath = Path.GetDirectoryName(strExcel)
                            strFile = Path.GetFileName(strExcel)
                            Dim strData As String
                            strData = cIZElement.Id & "|" & cIZElement.Name & "|" & strPath & "|" & strFile & "|" & strSheetIronCAD & "|" & strCellIronCAD & "|Field" & lField + 1
                            lField += 1
                            If arrStrExcel Is Nothing Then
                                ReDim Preserve arrStrExcel(0)
                                arrStrExcel(0) = strData
                            Else
                                ReDim Preserve arrStrExcel(arrStrExcel.Length)
                                arrStrExcel(arrStrExcel.Length - 1) = strData

                            End If
                        End If
                    End If
                End If
            End If
        Next

        GetExcelInformationsInParameters = arrStrExcel

    End Function

End Class
