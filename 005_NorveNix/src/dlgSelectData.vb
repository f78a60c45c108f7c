' Runs a dialog that lets the user pick one row of a data table attached to a CAD shape and apply
' it: the row's values drive the shape's parameters, BOM part number and description, custom
' properties and name, and a material can be chosen from a tree built from .dat files. Shape must
' be set before the form loads, because Load reads the shape's element, fills the table grid, the
' code combo and the parameter and custom grids, and then starts a one-shot timer. That timer
' finds the first table row whose parameter cells match the shape's current values, then selects
' and applies it. ComboCode index i always stands for table row i-1, with index 0 a blank entry.
' The flags m_bOnInit and m_bDontUpdate silence event handlers while the code changes controls
' itself, and on close a shape never applied (m_bOnEdit False) is deleted from the scene.
Imports IronCADCOMInterop
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinEditors

''' <summary>
''' Cells of parameter columns carry a leading mark. "@" is a free value, "[a;b;c]" a list of
''' options, and "&lt;min;max&gt;" a range whose first and last entries are the limits; anything
''' else is one fixed value. A leading "_" is dropped before the mark is read, and it makes the cell
''' match any value when the shape is checked against the table. UpdateDialogByRow,
''' TimerUpdate_Tick, GridParams_CellEnter and GridParams_CellValidating all read these marks.
''' </summary>
Public Class dlgSelectData

#Region "Declarations"

    ''' <summary>
    ''' Application object of the element, taken in the Shape setter. It is read as IZBaseAppOptions
    ''' for DialogPrecision and passed to the license dialog.
    ''' </summary>
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Element view of m_objShape, used for BOM fields, name, custom properties, material and
    ''' units. It is cast to IZAssembly, IZPart or IZPartProperty according to its Type.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' True only while Load runs; handlers that would react to programmatic changes (code
    ''' selection, grid row activation, cell entry, option list) return at once while it is set.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' False for a newly inserted shape; set True by Apply, OK, Edit, or by a caller through
    ''' OnEdit. While it is still False at close, FormClosed deletes the shape.
    ''' </summary>
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' Raised around code that sets ComboCode itself, so ComboCode_SelectedIndexChanged and the
    ''' grid row events do not reload the dialog from a row.
    ''' </summary>
    Private m_bDontUpdate As Boolean
    ''' <summary>
    ''' The shape as a late-bound object; its page, application, selection, components and
    ''' AuthoredState are all reached through it.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' Reset on Load and set when a parameter cell passes validation or takes a value from the
    ''' option list.
    ''' </summary>
    Private m_bParameterChanged As Boolean
    ''' <summary>
    ''' Windows message codes for key down and key up, used with apiPostMessage to send a key to the
    ''' host window.
    ''' </summary>
    Const WM_KEYDOWN = &H100
    Const WM_KEYUP = &H101
    ''' <summary>
    ''' Win32 SetFocus and PostMessageA, with handles passed as 32-bit integers taken from the host
    ''' application's HWND property. PostMessageA queues the message and returns without waiting for
    ''' it to be handled.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Int32) As Int32
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Int32, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As String) As Int32
#End Region

#Region "Constructor"
    Public Sub New()
        setActiveLanguage()
        InitializeComponent()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Write-only and must be set before the form is shown: Load reads m_objShape, m_cIZElement and
    ''' m_cIZBaseApp without checking them for Nothing.
    ''' </summary>
    Public WriteOnly Property Shape() As Object
        Set(ByVal value As Object)
            m_objShape = value
            ' The element and its application are derived once here, so assigning another shape
            ' replaces both.
            m_cIZElement = Utils.XformShapeToIZElement(m_objShape)
            m_cIZBaseApp = m_cIZElement.Application
        End Set
    End Property

    ''' <summary>
    ''' Callers set this True when opening the dialog on a shape that already exists; that skips the
    ''' TriBall start on Load and keeps the shape when the form closes.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            OnEdit = m_bOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property
#End Region

#Region "UI Events"

    Private Sub dlgSelectData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Equal minimum and maximum sizes lock the form to the preview width plus 20 pixels, and
        ' to the designer height, while the table grid is hidden; ToggleGridData_CheckedChanged
        ' widens the limits. Example: a 300-pixel preview gives a 320-pixel form.
        Me.MaximumSize = New System.Drawing.Size(PicPreview.Width + 20, Me.Height)
        Me.MinimumSize = New System.Drawing.Size(PicPreview.Width + 20, Me.Height)

        ' The saved position is clamped to the area of all screens. Past their right edge the form
        ' moves to half the primary screen width, and past their bottom to half its height. Left of
        ' them it snaps to their left edge; above them, to their top.
        Me.Top = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "Top", Me.Top))
        ' The current position is the default when no value is stored. Val turns the stored text
        ' into a number, so a non-numeric entry becomes 0 and is then caught by the screen checks
        ' below.
        Me.Left = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "Left", Me.Left))

        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2.0!
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2.0!

        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        m_bParameterChanged = False

        ' From here to the end of Load, setting controls must not trigger the selection handlers;
        ' the flag is cleared only after all grids are built.
        m_bOnInit = True
        ' The table grid stays hidden until the user checks ToggleGridData and Timer fires, and
        ' the row events are ignored while it is hidden.
        ultraGridData.Visible = False
        btnEdit.Visible = False

        ' Default 1 makes TriBall checked on first use. PartNameMode chooses which field becomes
        ' the element name in ApplySettingsToPROActivePart: 0 part number, 1 description, 2 the
        ' name stays as it is.
        ToggleTriBall.Checked = CBool(Val(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "TriBall", 1)))
        ComboPartName.SelectedIndex = CType(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", 0), Integer)

        ' Item order is the mode number used elsewhere. Mode 0 fills both fields from the table, 1
        ' lets the user type both, 2 fills only the part number and 3 fills only the description.
        ' Selecting 0 raises ComboPNMode_SelectedIndexChanged, which disables both text boxes.
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
        ComboPNMode.SelectedIndex = 0

        ToggleAuthored.Checked = m_objShape.AuthoredState

        ' BOM flag, part number and description start from the element, read as an assembly or as
        ' one of the four part types. Any other type leaves these controls as designed.
        If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cAssy As interop.ICApiIronCAD.IZAssembly
            cAssy = m_cIZElement
            ToggleBOM.Checked = cAssy.IncludedInBOM
            txtPN.Text = cAssy.BOMPartNumber
            txtDescr.Text = cAssy.BOMDescription
        ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
            Dim cPart As interop.ICApiIronCAD.IZPart
            cPart = m_cIZElement
            ToggleBOM.Checked = cPart.IncludedInBOM
            txtPN.Text = cPart.BOMPartNumber
            txtDescr.Text = cPart.BOMDescription
        End If

        ' The spreadsheet buttons appear only when the element carries the
        ' IPROActivePart_DrivedFields attribute set.
        If HasElementDrivedFields() Then
            btnUpdateByExcel.Visible = True
            btnOpenExcel.Visible = True
        End If

        ' A fresh, empty UltraDataSource is bound here. PopulateDataGrid clears and fills it, and
        ' every later method reaches the table through ultraGridData.DataSource.
        Dim dsMgrMain As UltraDataSource = Nothing
        dsMgrMain = New UltraDataSource
        ultraGridData.DataSource = dsMgrMain

        ' Order matters: the material tree must exist before UpdateMaterialInfo searches it, and
        ' the table must be filled before populateComboType and initGridParams read its columns.
        ' initGridParams must also run before UpdateDialogByRow looks up parameter rows by name.
        populateTreeMaterial()
        UpdateMaterialInfo()
        PopulateDataGrid()
        initGridParams()
        initGridCustom()

        ' For a new shape (OnEdit False), btnTriBall_Click runs without a click.
        If Not m_bOnEdit Then
            btnTriBall_Click(Nothing, Nothing)
        End If

        m_bOnInit = False

        ' TimerUpdate fires once on a later message-loop turn, after Load has finished, to match
        ' the shape against the table and apply the match.
        TimerUpdate.Enabled = True

    End Sub

    ''' <summary>
    ''' On each activation the shape is selected again in the scene unless it is already the first
    ''' selected item. Any failure of the late-bound calls is ignored.
    ''' </summary>
    Private Sub dlgSelectData_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        Try
            Dim objPage
            objPage = m_objShape.page
            If objPage.SelectedItems(1).Count > 0 Then
                Dim objSelectedShape As Object
                objSelectedShape = objPage.SelectedItems(1).Item(1)
                If objSelectedShape IsNot m_objShape Then
                    SelectShapeInScene(m_objShape)
                End If
            Else
                SelectShapeInScene(m_objShape)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dlgSelectData_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' Settings are saved first, while the controls still hold their values.
        SaveSettings()
        Dim objPage
        objPage = m_objShape.page
        ' m_bOnEdit still False means nothing was applied to a newly inserted shape, so the shape
        ' is removed from the scene and the interactor is reset.
        If m_bOnEdit = False Then
            Try

                'DO NOT delete shape instruction after SetFocus. IronCad rise an exception if I select scene clicking in white with the shape deleted
                Dim cSceneUtils As New ICAOCommon.SceneUtils
                cSceneUtils.DeleteShape(m_objShape)
                cSceneUtils = Nothing

                ResetInteractor(objPage)

            Catch ex As Exception

            End Try
        End If

        Try
            'set focus to IronCAD main window
            Dim HWND As Integer
            ' Focus goes back to the host's main window, and the interactor is reset again unless
            ' TriBall is checked. Any failure here is ignored.
            HWND = objPage.application.HWND
            apiSetFocus(HWND)

            If Not (ToggleTriBall.Checked) Then ResetInteractor(objPage)

            'release obj for memory leackage
            Me.Dispose()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same reselection as dlgSelectData_Activated, done each time the pointer enters the form.
    ''' Here a missing shape is skipped, but errors from the late-bound calls are not caught.
    ''' </summary>
    Private Sub dlgSelectData_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.MouseEnter
        If Not (m_objShape Is Nothing) Then
            Dim objPage As Object = m_objShape.page
            If objPage.SelectedItems(1).Count > 0 Then
                Dim objSelectedShape As Object = objPage.SelectedItems(1).Item(1)
                If objSelectedShape IsNot m_objShape Then
                    SelectShapeInScene(m_objShape)
                End If
            Else
                SelectShapeInScene(m_objShape)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Showing the table widens the form to three preview widths, allows any width from two preview
    ''' widths up to 1800 pixels, and starts Timer, whose tick makes the grid visible. Example: a
    ''' 300-pixel preview gives a 900-pixel form that can shrink to 600. Hiding restores the fixed
    ''' narrow width.
    ''' </summary>
    Private Sub ToggleGridData_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ToggleGridData.CheckedChanged
        If ToggleGridData.Checked Then
            Me.MaximumSize = New System.Drawing.Size(1800, Me.Height)
            Me.MinimumSize = New System.Drawing.Size(PicPreview.Width * 2, Me.Height)
            Me.Width = PicPreview.Width * 3
            Timer.Enabled = True
            btnEdit.Visible = True
        Else
            ultraGridData.Visible = False
            btnEdit.Visible = False
            Timer.Enabled = False
            Me.MaximumSize = New System.Drawing.Size(PicPreview.Width + 20, Me.Height)
            Me.MinimumSize = New System.Drawing.Size(PicPreview.Width + 20, Me.Height)
        End If
    End Sub

    ''' <summary>
    ''' One-shot: shows the table grid and stops itself.
    ''' </summary>
    Private Sub Timer_Tick(sender As System.Object, e As System.EventArgs) Handles Timer.Tick
        ultraGridData.Visible = True
        Timer.Enabled = False
    End Sub

    Private Sub PicPreview_Click(sender As Object, e As System.EventArgs) Handles PicPreview.Click
        If Not PicPreview.Image Is Nothing Then
            Dim cForm As New dlgPreviewImage

            ' The viewer gets a clone of the image, so it holds its own copy rather than
            ' PicPreview's.
            Dim clonedImage As System.Drawing.Image = PicPreview.Image.Clone()

            cForm.PicPreview.Image = clonedImage
            cForm.ShowDialog()
            cForm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Widens the drop-down list to fit the longest code: each item is measured in the combo's font
    ''' and 15 pixels are added, and the width only ever grows. Example: items measuring 80 and 130
    ''' pixels with a 121-pixel width give 145.
    ''' </summary>
    Private Sub ComboCode_DropDown(sender As Object, e As System.EventArgs) Handles ComboCode.DropDown
        Dim maxW As Integer = ComboCode.DropDownWidth
        Dim g As Graphics = ComboCode.CreateGraphics()
        Dim cboFont As Font = ComboCode.Font
        Dim tempWidth As Integer
        Dim item As String
        For Each item In ComboCode.Items
            tempWidth = g.MeasureString(item, cboFont).Width + 15
            If tempWidth > maxW Then maxW = tempWidth
        Next
        g.Dispose()
        ComboCode.DropDownWidth = maxW
    End Sub

    ''' <summary>
    ''' Index 0, the blank entry, does nothing. Any other index loads table row index-1 into the
    ''' dialog, using grid cell values rather than the shape's for list parameters, then marks that
    ''' row in the grid, clears the status line and hides the option overlay.
    ''' </summary>
    Private Sub ComboCode_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboCode.SelectedIndexChanged

        ' Programmatic selections from SynchComboType, TimerUpdate_Tick and Load return here.
        If m_bDontUpdate Then Exit Sub
        If m_bOnInit Then Exit Sub

        If ComboCode.SelectedIndex > 0 Then
            UpdateDialogByRow(ComboCode.SelectedIndex - 1, False)
            ultraGridData.Selected.Rows.Clear()
            ultraGridData.Selected.Rows.Add(ultraGridData.Rows(ComboCode.SelectedIndex - 1))

            StatusLabel.Text = ""

            GridParams.ClearSelection()
            GridParams.Refresh()
            ComboParamOption.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' m_bOnEdit is made True before Close so that FormClosed keeps the shape; the interactor is
    ''' reset only on that first switch. The form closes before dlgSetData is shown modally, owned
    ''' by the host's main window through Win32HWNDWrapper, and its result is not used.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If Not m_bOnEdit Then
            ResetInteractor(m_objShape.Page)
            m_bOnEdit = True
        End If

        Dim cap As Object = Nothing
        cap = m_objShape.application
        Dim hwnd As Integer = cap.hwnd
        Dim windowWrapper As New Win32HWNDWrapper(hwnd)
        Me.Close()
        Dim cSetData As New dlgSetData
        cSetData.Shape = m_objShape
        If cSetData.ShowDialog(windowWrapper) = Windows.Forms.DialogResult.OK Then
        End If
        cSetData.Dispose()
    End Sub

    ''' <summary>
    ''' Selecting a grid row sets ComboCode to the row index plus 1, and
    ''' ComboCode_SelectedIndexChanged then loads that row. Example: row 2 selects combo item 3.
    ''' </summary>
    Private Sub ultraGridData_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ultraGridData.AfterRowActivate
        If m_bOnInit Then Exit Sub
        If m_bDontUpdate Then Exit Sub

        If Not ultraGridData.Visible Then Exit Sub

        Dim Row As Infragistics.Win.UltraWinGrid.UltraGridRow = ultraGridData.ActiveRow
        ComboCode.SelectedIndex = Row.Index + 1

    End Sub

    ''' <summary>
    ''' Same as row activation, then the row is applied at once through btnApply_Click.
    ''' </summary>
    Private Sub ultraGridData_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles ultraGridData.DoubleClickRow
        If m_bOnInit Then Exit Sub
        If m_bDontUpdate Then Exit Sub

        If Not ultraGridData.Visible Then Exit Sub

        Dim Row As Infragistics.Win.UltraWinGrid.UltraGridRow = ultraGridData.ActiveRow
        ComboCode.SelectedIndex = Row.Index + 1
        btnApply_Click(sender, New System.EventArgs)

    End Sub

    ''' <summary>
    ''' Each text box is enabled and white exactly when the user types its value, and disabled and
    ''' grey when UpdateDialogByRow fills it from the table. Mode 0 fills both, 1 fills neither, 2
    ''' fills the part number and 3 fills the description.
    ''' </summary>
    Private Sub ComboPNMode_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        If ComboPNMode.SelectedIndex = 0 Then
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then
            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then
            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White
        End If
    End Sub

    Private Sub ToggleTriBall_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        ' Stored at once; SaveSettings writes the same value again on close, and Load reads it
        ' back through CBool(Val(...)).
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "TriBall", Val(ToggleTriBall.Checked))
    End Sub

    Private Sub btnTriBall_Click(sender As System.Object, e As System.EventArgs) Handles btnTriBall.Click


        ' Gives the host window focus, then posts it a key-down message with key code 121; no
        ' key-up message is posted.
        Dim apiHwnd As Integer = m_objShape.application.HWND

        apiSetFocus(apiHwnd)

        'call TriBall
        apiPostMessage(apiHwnd, WM_KEYDOWN, 121, Nothing)

    End Sub

    ''' <summary>
    ''' Closing with m_bOnEdit False, as for a new shape never applied, makes FormClosed delete the
    ''' shape. A shape that was applied or opened for editing stays as it is.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'RIMUOVERE QUESTO PER NON SALVARE  le modifiche
        m_cIZElement.SetDirtyFlag(interop.ICApiIronCAD.eZDirtyFlag.Z_DIRTY_GEOMETRY)

        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cIPROLic As New IPROMain.IPROLic(m_cIZBaseApp)
        cIPROLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cIPROLic = Nothing
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        ' Index 0 (no row) applies nothing. Otherwise grid parameters are written to the shape
        ' first, then the table row goes through UpdatePROActivePartByRow, then the dialog
        ' settings are applied. The element is marked dirty for geometry and the shape counts as
        ' edited from then on.
        If ComboCode.SelectedIndex > 0 Then

            UpdateParameters()

            Dim dsMgrMain As UltraDataSource = Nothing
            dsMgrMain = ultraGridData.DataSource
            UpdatePROActivePartByRow(m_objShape, m_cIZElement, dsMgrMain, ComboCode.SelectedIndex - 1, False)

            ' The grid caption becomes the bare element name, without the unit suffix
            ' PopulateDataGrid added.
            ultraGridData.Text = m_cIZElement.Name
            ApplySettingsToPROActivePart()

            m_cIZElement.SetDirtyFlag(interop.ICApiIronCAD.eZDirtyFlag.Z_DIRTY_GEOMETRY)
            m_bOnEdit = True
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click


        ' Same sequence as btnApply_Click but without the caption change, then the form closes;
        ' with no row chosen it only closes.
        If ComboCode.SelectedIndex > 0 Then

            UpdateParameters()

            Dim dsMgrMain As UltraDataSource = Nothing
            dsMgrMain = ultraGridData.DataSource
            UpdatePROActivePartByRow(m_objShape, m_cIZElement, dsMgrMain, ComboCode.SelectedIndex - 1, False)
            ApplySettingsToPROActivePart()

            m_cIZElement.SetDirtyFlag(interop.ICApiIronCAD.eZDirtyFlag.Z_DIRTY_GEOMETRY)
            m_bOnEdit = True

        End If

        Me.Close()

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Writes every named row of GridParams to the shape, from the table's unit to page units. Val
    ''' reads only a dot as the decimal point and stops at the first other character, so "12,5" is
    ''' turned into "12.5" first; without that the value would be 12. A parameter that fails,
    ''' including a row with an empty value, is skipped.
    ''' </summary>
    Private Sub UpdateParameters()
        For iRow As Integer = 0 To GridParams.RowCount - 1
            Dim strParam As String = GridParams.Rows(iRow).Cells(0).Value
            Dim strValue As String = GridParams.Rows(iRow).Cells(1).Value

            ' GetUOM(...)+1 to UNIT_PAGEUNITS is the reverse of the conversion initGridParams uses
            ' for display, so an untouched value goes back as shown, which is already rounded to
            ' DialogPrecision.
            If strParam <> "" Then
                Try
                    ParamUtils.SetParamValueInShape(m_objShape, strParam, New IPROUnits(m_cIZElement).ConvertUnits(Nothing, Val(strValue.Replace(",", ".")), GetUOM(m_cIZElement) + 1, IPROUnits.ICUnit.UNIT_PAGEUNITS))
                Catch ex As Exception

                End Try
            End If
        Next

        ' For an assembly, the shapes of its first part-file component are scanned, and tagged
        ' holes and boss threads are rebuilt from their parameters. The PART024 and PART015
        ' compile constants decide which kinds are handled; with neither defined, the loop changes
        ' nothing. An error anywhere in the scan ends it silently.
        Try
            If m_objShape.type = IronCADCOMInterop.EyeShapeTypes.eAssembly Then
                Dim objParts As Object = m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eComponentType_PartFile)
                If objParts.count > 0 Then
                    Dim objShapes As Object = objParts.Item(1).Shapes
                    For iIndex As Integer = 1 To objShapes.count
                        Dim obj As Object = objShapes.Item(iIndex)
                        Dim nType As Integer = GetIPROHoleType(obj)
                        If nType > 0 Then
#If PART024 Then
                            ' Hole kinds 1 to 4 come from GetIPROHoleType, and each kind is
                            ' rebuilt by its own Holes class.
                            Select Case nType
                                Case 1
                                    Dim hle As New Holes.HoleSimple
                                    hle.SetHoleByParameters(obj)
                                Case 2
                                    Dim hlecb As New Holes.HoleCBore
                                    hlecb.SetHoleByParameters(obj)
                                Case 3
                                    Dim hlecs As New Holes.HoleCSink
                                    hlecs.SetHoleByParameters(obj)
                                Case 4
                                    Dim hlecd As New Holes.HoleCDrill
                                    hlecd.SetHoleByParameters(obj)
                            End Select
#End If
                        End If

#If PART015 Then
                        If isBossThread(obj) Then
                            Dim boss As New BossThread.PShape
                            boss.SetBossByParameters(obj)
                        End If
#End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' True when the shape's first variable component has scripted variable 0 equal to "IronPRO"
    ''' and variable 1 equal to "BossThread". A shape without variable components gives False.
    ''' </summary>
    Private Function isBossThread(objShape As Object) As Boolean
        Dim bRes As Boolean = False

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eComponentType_VariableComponent).Count > 0 Then
            Dim objVar As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eComponentType_VariableComponent).Item(1)
            If objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eScriptedVariable, 0).Value = "IronPRO" Then
                If objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eScriptedVariable, 1).Value = "BossThread" Then
                    bRes = True
                End If
            End If
        End If


        isBossThread = bRes

    End Function

    ''' <summary>
    ''' Reads the same two scripted variables as isBossThread and maps the name in variable 1:
    ''' "HoleSimple" 1, "HoleCounterbore" 2, "HoleCounterSink" 3, "HoleCounterDrill" 4. Any other
    ''' shape or name gives -1, which UpdateParameters skips through its nType &gt; 0 test.
    ''' </summary>
    Private Function GetIPROHoleType(ByVal objShape As Object) As Integer
        Dim nType As Integer = -1
        Dim strBuf As String = ""

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eComponentType_VariableComponent).Count > 0 Then
            Dim objVar As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eComponentType_VariableComponent).Item(1)
            If objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eScriptedVariable, 0).Value = "IronPRO" Then
                strBuf = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eScriptedVariable, 1).Value
                Select Case (strBuf)
                    Case "HoleSimple"
                        nType = 1
                    Case "HoleCounterbore"
                        nType = 2
                    Case "HoleCounterSink"
                        nType = 3
                    Case "HoleCounterDrill"
                        nType = 4
                End Select
            End If
        End If

        GetIPROHoleType = nType
    End Function

    ''' <summary>
    ''' Writes the dialog's settings to the element in three steps, the first two each inside its
    ''' own error guard. The first covers authored state, BOM fields and name, the second covers
    ''' custom properties, and the third pushes the values down an assembly's tree.
    ''' </summary>
    Private Sub ApplySettingsToPROActivePart()
        Dim iVersion As Integer
        Try
            m_objShape.AuthoredState = ToggleAuthored.Checked
            If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cAssy As interop.ICApiIronCAD.IZAssembly
                cAssy = m_cIZElement
                cAssy.IncludedInBOM = ToggleBOM.Checked
                ' In modes 0 and 2 the element's part number is read back into txtPN rather than
                ' written; in modes 1 and 3 txtPN is written. For the description, modes 0 and 3
                ' read back and modes 1 and 2 write.
                If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Then
                    txtPN.Text = cAssy.BOMPartNumber
                Else
                    cAssy.BOMPartNumber = txtPN.Text
                End If
                If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Then
                    txtDescr.Text = cAssy.BOMDescription
                Else
                    cAssy.BOMDescription = txtDescr.Text
                End If

            ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
                Dim cPart As interop.ICApiIronCAD.IZPart
                cPart = m_cIZElement
                cPart.IncludedInBOM = ToggleBOM.Checked
                If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Then
                    txtPN.Text = cPart.BOMPartNumber
                Else
                    cPart.BOMPartNumber = txtPN.Text
                End If
                If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Then
                    txtDescr.Text = cPart.BOMDescription
                Else
                    cPart.BOMDescription = txtDescr.Text
                End If
            End If
            ' The name is set after the part-number and description step, so in modes where a
            ' field is read back the name takes the element's own value. Example: name mode 0 with
            ' PN mode 0 names the element after its BOM part number.
            Select Case ComboPartName.SelectedIndex
                Case 0
                    m_cIZElement.Name = txtPN.Text
                Case 1
                    m_cIZElement.Name = txtDescr.Text
                Case 2

            End Select

        Catch ex As Exception

        End Try

        iVersion = 1

        Try
            Dim cIZCustomMgr As interop.ICApiIronCAD.IZCustomPropMgr
            cIZCustomMgr = m_cIZElement.CustomPropMgr(0)
            ' Every row with a key is written; the blank rows initGridCustom adds fail the
            ' empty-key test. An empty value is stored as one space, which initGridCustom turns
            ' back into an empty cell. Keys starting with "_" never reach the grid, so they are
            ' not rewritten here, and a property that fails is skipped.
            For iRow As Integer = 0 To GridCustom.RowCount - 1
                Dim strKey As String = GridCustom.Rows(iRow).Cells(0).Value
                Dim strValue As String = GridCustom.Rows(iRow).Cells(1).Value
                If strValue = "" Then
                    strValue = " "
                End If
                If strKey <> "" Then
                    Try
                        cIZCustomMgr.AddCustomProp(strKey, strValue, True)
                    Catch ex As Exception

                    End Try
                End If
            Next
        Catch ex As Exception

        End Try

        'add assy evaluation
        If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            EvaluatePROActiveAssembly(m_cIZElement)
        End If

    End Sub

    ''' <summary>
    ''' Pushes BOM and custom values to the children of cIZParent and recurses into every child
    ''' assembly. Parameters are used only in ComboPNMode 0.
    ''' </summary>
    Private Sub EvaluatePROActiveAssembly(ByVal cIZParent As interop.ICApiIronCAD.IZElement)
        ' Children are walked with the parent's GetFirstChild/GetNextChild cursor, and each child
        ' assembly is recursed into right after it is updated, using that child's own cursor. The
        ' PN mode and name mode are read from the dialog on every call, so each level gets the
        ' same choices.
        Dim cIZChild As interop.ICApiIronCAD.IZElement
        Dim bUseParameters As Boolean = False
        cIZChild = cIZParent.GetFirstChild()
        If ComboPNMode.SelectedIndex = 0 Then bUseParameters = True
        UpdateBOMAndCustomsUsingParameters(m_objShape.page, cIZChild, bUseParameters, ComboPartName.SelectedIndex)
        If Not cIZChild Is Nothing AndAlso cIZChild.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            EvaluatePROActiveAssembly(cIZChild)
        End If
        While Not cIZChild Is Nothing
            cIZChild = cIZParent.GetNextChild()
            If Not cIZChild Is Nothing Then
                UpdateBOMAndCustomsUsingParameters(m_objShape.page, cIZChild, bUseParameters, ComboPartName.SelectedIndex)
                If cIZChild.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    EvaluatePROActiveAssembly(cIZChild)
                End If
            End If
        End While

    End Sub

    ''' <summary>
    ''' Stored under the same keys Load reads: position, TriBall flag and name mode. The PN mode is
    ''' not stored and starts at 0 each time.
    ''' </summary>
    Private Sub SaveSettings()

        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "Top", Me.Top)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "Left", Me.Left)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "TriBall", Val(ToggleTriBall.Checked))
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", ComboPartName.SelectedIndex)
    End Sub

    Private Sub PopulateDataGrid()
        ' The caption shows the element name and the table unit, with "%" in SN_UNITOFDATA
        ' replaced by the unit name. Example: element Bracket, unit mm and a resource "unit: %"
        ' give "Bracket   (unit: mm)".
        Dim strUOM As String = GetUOMName(m_cIZElement)
        Dim strUnit As String = My.Resources.SN_UNITOFDATA.Replace("%", strUOM)
        ultraGridData.Text = m_cIZElement.Name & "   (" & strUnit & ")"
        Dim dsMgr As UltraDataSource = Nothing
        dsMgr = ultraGridData.DataSource
        ' Columns and rows are cleared first, so a second call rebuilds the table instead of
        ' appending to it.
        dsMgr.Band.Columns.Clear()
        dsMgr.Rows.Clear()

        ' The layout is a read-only, single-row selection table: clicking selects a whole row,
        ' rows cannot be added or deleted, columns cannot be moved, and the group-by box is
        ' hidden.
        ultraGridData.DisplayLayout.Override.AllowColMoving = AllowColMoving.NotAllowed
        ultraGridData.DisplayLayout.Override.AllowColSwapping = AllowColSwapping.Default
        ultraGridData.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect
        ultraGridData.DisplayLayout.Override.AllowAddNew = AllowAddNew.No
        ultraGridData.DisplayLayout.Override.RowAlternateAppearance.BackColor = Color.LightCyan
        ultraGridData.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns
        ultraGridData.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista
        ultraGridData.DisplayLayout.Override.RowSelectorStyle = Infragistics.Win.HeaderStyle.WindowsVista
        ultraGridData.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        ultraGridData.DisplayLayout.Override.AllowMultiCellOperations = Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.None
        ultraGridData.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.VisibleIndex
        ultraGridData.DisplayLayout.Override.InvalidValueBehavior = Infragistics.Win.UltraWinGrid.InvalidValueBehavior.RetainValueAndFocus
        ultraGridData.DisplayLayout.SelectionOverlayColor = Color.Blue
        ultraGridData.DisplayLayout.SelectionOverlayBorderColor = Color.Black
        ultraGridData.DisplayLayout.SelectionOverlayBorderThickness = 1
        ultraGridData.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select
        ultraGridData.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        ultraGridData.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        ultraGridData.DisplayLayout.MaxColScrollRegions = 1
        ultraGridData.DisplayLayout.MaxRowScrollRegions = 1
        ultraGridData.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        ultraGridData.DisplayLayout.GroupByBox.Hidden = True

        ' AddAttributeElementToGrid fills the table from the element and the preview image.
        ' ComboCode is filled only when it returns True; otherwise ComboCode stays empty and
        ' TimerUpdate_Tick skips selection.
        If AddAttributeElementToGrid(m_cIZElement, m_objShape, ultraGridData, PicPreview.Image) Then
            populateComboType()
        End If


    End Sub

    ''' <summary>
    ''' The key column is the one shown first (visible position 0), and its caption labels the
    ''' combo. A blank item goes first so that combo index i maps to grid row i-1, and the data
    ''' column is kept in ComboCode.Tag for SynchComboType.
    ''' </summary>
    Private Sub populateComboType()
        Dim dsMgr As UltraDataSource = Nothing
        dsMgr = ultraGridData.DataSource
        For iIndC As Integer = 0 To ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
            If ultraGridData.DisplayLayout.Bands(0).Columns(iIndC).Header.VisiblePosition = 0 Then
                lblCode.Text = ultraGridData.DisplayLayout.Bands(0).Columns(iIndC).Header.Caption
                ComboCode.Items.Add("")
                For iIndR As Integer = 0 To ultraGridData.Rows.Count - 1
                    ComboCode.Items.Add(ultraGridData.Rows(iIndR).Cells(iIndC).Text)
                Next
                ComboCode.Tag = dsMgr.Band.Columns(iIndC)
                Exit For
            End If
        Next
        SynchComboType()
    End Sub

    ''' <summary>
    ''' Selects the combo entry equal to the element's current value in the key column and marks the
    ''' matching grid row; with no match the blank entry stays. The value comes from the column's
    ''' Tag: BOM part number or description, parameter, or custom property. Any other tag compares
    ''' the bare column key. m_bDontUpdate keeps ComboCode_SelectedIndexChanged from loading the
    ''' row.
    ''' </summary>
    Private Sub SynchComboType()
        Dim cColumn As UltraDataColumn
        m_bDontUpdate = True
        cColumn = ComboCode.Tag
        ' Column keys may carry "\" and "_CUSTOM_", and every occurrence of both is removed to get
        ' the parameter or property name. Example: "_CUSTOM_Finish" gives "Finish".
        Dim strType As String = cColumn.Key.Replace("\", "")
        strType = strType.Replace("_CUSTOM_", "")
        Select Case cColumn.Tag
            Case "PartNumber"
                If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cAssy As interop.ICApiIronCAD.IZAssembly
                    cAssy = m_cIZElement
                    strType = cAssy.BOMPartNumber
                ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
                    Dim cPart As interop.ICApiIronCAD.IZPart
                    cPart = m_cIZElement
                    strType = cPart.BOMPartNumber
                End If
            Case "Description"
                If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cAssy As interop.ICApiIronCAD.IZAssembly
                    cAssy = m_cIZElement
                    strType = cAssy.BOMDescription
                ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
                    Dim cPart As interop.ICApiIronCAD.IZPart
                    cPart = m_cIZElement
                    strType = cPart.BOMDescription
                End If
            Case "Parameter"
                ' Compared as text in the table's unit, with a decimal comma turned into a dot.
                strType = GetParameterValueInTableUnit(m_objShape, m_cIZElement, strType).ToString.Replace(",", ".")
            Case "Custom"
                Dim cIZCustomMgr As interop.ICApiIronCAD.IZCustomPropMgr
                cIZCustomMgr = m_cIZElement.CustomPropMgr(0)
                strType = cIZCustomMgr.GetValueByName(strType)
        End Select

        ' Items are compared as exact text and the first equal one wins. Example: a key value
        ' "A12" with items "", "A10", "A12" selects index 2 and grid row 1.
        ComboCode.SelectedIndex = 0
        For iInd As Integer = 1 To ComboCode.Items.Count - 1
            If ComboCode.Items(iInd) = strType Then
                ComboCode.SelectedIndex = iInd
                If ComboCode.SelectedIndex > 0 Then
                    ultraGridData.Selected.Rows.Clear()
                    ultraGridData.Selected.Rows.Add(ultraGridData.Rows(ComboCode.SelectedIndex - 1))
                    Exit For
                End If
            End If
        Next


        m_bDontUpdate = False

    End Sub

    ''' <summary>
    ''' Lists the table's parameter columns with their current values in the table's unit, rounded
    ''' to DialogPrecision. All value cells start read-only; UpdateDialogByRow unlocks the variable
    ''' ones.
    ''' </summary>
    Private Sub initGridParams()
        With GridParams
            ' Column 2 is hidden and holds the table column's visible position, so the sort below
            ' puts the parameter rows in the order the table shows them.
            .ColumnCount = 3
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).Width = .Columns(2).MinimumWidth
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            .Columns(0).Name = My.Resources.SN_PARAMETER
            .Columns(1).Name = My.Resources.SN_VALUE

            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True
            .Columns(2).ReadOnly = True
            .Columns(2).Visible = False

            Dim cOptions As interop.ICApiIronCAD.IZBaseAppOptions = m_cIZBaseApp
            Dim nPrecision As Integer = cOptions.General.DialogPrecision
            Dim iRowCounter As Integer = 1
            Dim dsMgrMain As UltraDataSource = ultraGridData.DataSource
            Dim siColOrder(ultraGridData.DisplayLayout.Bands(0).Columns.Count) As Integer
            For iIndexCol As Integer = 0 To ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
                Dim strTitle As String
                strTitle = ultraGridData.DisplayLayout.Bands(0).Columns(iIndexCol).Header.Caption
                Select Case dsMgrMain.Band.Columns(iIndexCol).Tag
                    Case "Parameter"
                        Dim dblValue As Double = GetParameterValue(m_objShape, strTitle)
                        Dim iUOM As Integer = GetUOM(m_cIZElement) + 1
                        Dim cIPROUnits As New IPROUnits(m_cIZElement)
                        Dim dblConvValue As Double = cIPROUnits.ConvertUnits(Nothing, dblValue, IPROUnits.ICUnit.UNIT_PAGEUNITS, iUOM)
                        ' A row is added whenever the counter reaches the row count, so each
                        ' parameter column gets its own row.
                        If iRowCounter >= .Rows.Count Then .Rows.Add(1)
                        .Rows(iRowCounter - 1).Cells(0).Value = strTitle
                        ' Example: 12.3456 mm with DialogPrecision 2 is shown as 12.35.
                        .Rows(iRowCounter - 1).Cells(1).Value = System.Math.Round(dblConvValue, nPrecision)
                        .Rows(iRowCounter - 1).Cells(2).Value = ultraGridData.DisplayLayout.Bands(0).Columns(iIndexCol).Header.VisiblePosition
                        iRowCounter = iRowCounter + 1
                    Case Else

                End Select
            Next

            .Sort(GridParams.Columns(2), System.ComponentModel.ListSortDirection.Ascending)

            GridParams.ClearSelection()
            GridParams.Refresh()
        End With
    End Sub

    ''' <summary>
    ''' 25 blank rows are created first, leaving room to type new properties; another row is added
    ''' only when the counter reaches the row count. A failing property manager leaves just the
    ''' blank rows.
    ''' </summary>
    Private Sub initGridCustom()
        With GridCustom
            .ColumnCount = 2
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            .Rows.Clear()
            .Rows.Add(25)
            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE
            Dim iRowCounter As Integer = 1
            Try
                Dim cIZCustomMgr As interop.ICApiIronCAD.IZCustomPropMgr
                cIZCustomMgr = m_cIZElement.CustomPropMgr(0)
                For iIndexProp As Integer = 0 To cIZCustomMgr.Count - 1
                    Dim strKey As String = ""
                    Dim strValue As String = ""
                    cIZCustomMgr.GetAt(iIndexProp, strKey, strValue)
                    If strValue = " " Then
                        strValue = ""
                    End If
                    If Not strKey.StartsWith("_") Then
                        If iRowCounter >= .Rows.Count Then .Rows.Add(1)
                        .Rows(iRowCounter - 1).Cells(0).Value = strKey
                        .Rows(iRowCounter - 1).Cells(1).Value = strValue
                        iRowCounter = iRowCounter + 1
                    End If
                Next
            Catch ex As Exception

            End Try

            .ClearSelection()
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Loads table row iRowIndex into the dialog column by column, by each data column's Tag.
    ''' Parameters go to the GridParams row with the same name, part number and description go to
    ''' their text boxes when the PN mode fills them, and custom values go to the GridCustom row
    ''' with the same name. A name missing from its grid is skipped. bUseParamvalue True takes list
    ''' values from the shape; False takes them from the grid cell and resets out-of-range values to
    ''' the minimum.
    ''' </summary>
    Public Sub UpdateDialogByRow(ByVal iRowIndex As Integer, ByVal bUseParamvalue As Boolean)
        Dim dsMgr As UltraDataSource = ultraGridData.DataSource
        Dim strType As String
        Dim strColumn As String
        Dim strValue As String
        For iIndex As Integer = 0 To dsMgr.Band.Columns.Count - 1
            strType = dsMgr.Band.Columns(iIndex).Tag
            strColumn = dsMgr.Band.Columns(iIndex).Key.Replace("\", "")
            strColumn = strColumn.Replace("_CUSTOM_", "")
            Select Case strType
                Case "Parameter"
                    For iIndP As Integer = 0 To GridParams.Rows.Count - 1
                        If GridParams.Rows(iIndP).Cells(0).Value = strColumn Then
                            strValue = dsMgr.Rows(iRowIndex).GetCellValue(iIndex)
                            ' A leading "_" is dropped before the mark is read, so "_[1;2]" is
                            ' handled like "[1;2]".
                            If strValue.StartsWith("_") Then
                                strValue = strValue.Substring(1)
                            End If
                            ' The cell keeps the option whose text, trimmed and with a comma
                            ' turned into a dot, equals the current value, and otherwise falls
                            ' back to the first option. Example: "[10;12,5;15]" with value "12.5"
                            ' shows "12,5"; with 13 it shows "10". The marked text goes into the
                            ' cell's Tag for GridParams_CellEnter and GridParams_CellValidating.
                            If strValue.StartsWith("[") Then
                                Dim strBuf As String = strValue
                                strBuf = strBuf.Replace("[", "")
                                strBuf = strBuf.Replace("]", "")
                                Dim separators() As Char = {";"c}
                                Dim strStrs() As String = strBuf.Split(separators)
                                Dim strValueParam As String = GetParameterValueInTableUnit(m_objShape, m_cIZElement, strColumn).ToString.Replace(",", ".")
                                If Not bUseParamvalue Then
                                    strValueParam = GridParams.Rows(iIndP).Cells(1).Value
                                End If
                                If strStrs.Length > 0 Then
                                    Dim bDone As Boolean = False
                                    For iInd As Integer = 0 To strStrs.Length - 1
                                        If strValueParam.Trim = strStrs(iInd).Replace(",", ".").Trim Then
                                            GridParams.Rows(iIndP).Cells(1).Value = strStrs(iInd)
                                            bDone = True
                                            Exit For
                                        End If
                                    Next
                                    If Not bDone Then GridParams.Rows(iIndP).Cells(1).Value = strStrs(0)
                                Else
                                    GridParams.Rows(iIndP).Cells(1).Value = strValueParam
                                End If
                                MoveColumnLockToCells(GridParams.Rows(iIndP).Cells(1))
                                GridParams.Rows(iIndP).Cells(1).ReadOnly = False
                                GridParams.Rows(iIndP).Cells(0).Style.Font = New Font(GridParams.Font, FontStyle.Bold)
                                GridParams.Rows(iIndP).Cells(1).Style.Font = New Font(GridParams.Font, FontStyle.Bold)
                                GridParams.Rows(iIndP).Cells(1).Tag = strValue
                            ElseIf strValue.StartsWith("@") Then
                                MoveColumnLockToCells(GridParams.Rows(iIndP).Cells(1))
                                GridParams.Rows(iIndP).Cells(1).ReadOnly = False
                                GridParams.Rows(iIndP).Cells(0).Style.Font = New Font(GridParams.Font, FontStyle.Bold)
                                GridParams.Rows(iIndP).Cells(1).Style.Font = New Font(GridParams.Font, FontStyle.Bold)
                                If strValue.Length > 1 Then
                                    GridParams.Rows(iIndP).Cells(1).Value = strValue.Substring(1)
                                Else
                                    GridParams.Rows(iIndP).Cells(1).Value = GetParameterValueInTableUnit(m_objShape, m_cIZElement, strColumn).ToString.Replace(",", ".")
                                End If

                                GridParams.Rows(iIndP).Cells(1).Tag = "@"
                            ElseIf strValue.StartsWith("<") Then
                                Dim strBuf As String = strValue
                                strBuf = strBuf.Replace("<", "")
                                strBuf = strBuf.Replace(">", "")
                                Dim separators() As Char = {";"c}
                                Dim strStrs() As String = strBuf.Split(separators)
                                Dim strValueParam As String = GetParameterValueInTableUnit(m_objShape, m_cIZElement, strColumn).ToString.Replace(",", ".")
                                GridParams.Rows(iIndP).Cells(1).Value = strValueParam
                                If Not bUseParamvalue Then
                                    If Val(strValueParam) < Val(strStrs(0).Replace(",", ".")) Or Val(strValueParam) > Val(strStrs(strStrs.Length - 1).Replace(",", ".")) Then
                                        GridParams.Rows(iIndP).Cells(1).Value = strStrs(0).Replace(",", ".")
                                    End If
                                End If
                                GridParams.Rows(iIndP).Cells(0).Style.Font = New Font(GridParams.Font, FontStyle.Bold)
                                GridParams.Rows(iIndP).Cells(1).Style.Font = New Font(GridParams.Font, FontStyle.Bold)
                                MoveColumnLockToCells(GridParams.Rows(iIndP).Cells(1))
                                GridParams.Rows(iIndP).Cells(1).ReadOnly = False
                                GridParams.Rows(iIndP).Cells(1).Tag = strValue
                            Else
                                ' Fixed value: read-only, regular font and an empty Tag, so the
                                ' cell gets no option list and no range check.
                                GridParams.Rows(iIndP).Cells(1).ReadOnly = True
                                GridParams.Rows(iIndP).Cells(1).Value = strValue
                                GridParams.Rows(iIndP).Cells(0).Style.Font = New Font(GridParams.Font, FontStyle.Regular)
                                GridParams.Rows(iIndP).Cells(1).Style.Font = New Font(GridParams.Font, FontStyle.Regular)
                                GridParams.Rows(iIndP).Cells(1).Tag = ""
                            End If
                            Exit For
                        End If
                    Next
                ' Written only in the modes where txtPN is disabled (0 and 2); in the other modes
                ' the user's text is kept. Description works the same way for modes 0 and 3.
                Case "PartNumber"
                    If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Then
                        txtPN.Text = dsMgr.Rows(iRowIndex).GetCellValue(iIndex)
                    End If
                Case "Description"
                    If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Then
                        txtDescr.Text = dsMgr.Rows(iRowIndex).GetCellValue(iIndex)
                    End If
                Case "Custom"
                    ' Only a property already listed in GridCustom is updated; a table column
                    ' whose property is not in the grid changes nothing.
                    For iIndP As Integer = 0 To GridCustom.Rows.Count - 1
                        If GridCustom.Rows(iIndP).Cells(0).Value = strColumn Then
                            GridCustom.Rows(iIndP).Cells(1).Value = dsMgr.Rows(iRowIndex).GetCellValue(iIndex)
                            Exit For
                        End If
                    Next
                Case Else

            End Select
        Next
    End Sub

    Private Sub TreeMaterial_Click(sender As Object, e As System.EventArgs) Handles TreeMaterial.Click

        ' While the material drop-down is open, a click on a node whose DataKey is a positive
        ' number copies its name into txtMaterial and keeps the node in Tag. Top-level file nodes
        ' get no DataKey in populateTreeMaterial.
        If TreeMaterial.SelectedNodes.Count > 0 Then
            Dim cNode As UltraTreeNode
            cNode = TreeMaterial.SelectedNodes(0)
            Dim Btn As DropDownEditorButton = txtMaterial.ButtonsRight(0)
            If Btn.IsDroppedDown Then
                If Val(cNode.DataKey) > 0 Then
                    txtMaterial.Text = cNode.Text
                    txtMaterial.Tag = cNode
                End If
            End If
        End If

    End Sub

    Private Sub txtMaterial_BeforeEditorButtonDropDown(sender As Object, e As BeforeEditorButtonDropDownEventArgs) Handles txtMaterial.BeforeEditorButtonDropDown

        Dim strMaterialName As String = ""

        strMaterialName = txtMaterial.Text

        ' Before the drop-down opens, the tree selection moves to the node whose text equals the
        ' current text, if there is one.
        SearchMaterialByName(strMaterialName)

    End Sub

    Private Sub TreeMaterial_AfterSelect(sender As Object, e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeMaterial.AfterSelect

        ' With the drop-down open, a node with a positive density becomes the material. A part
        ' gets the name and the density times 1000; for an assembly, every part below it does.
        ' Example: a file density of 7,85 is stored as 7.85 and set as 7850. With the drop-down
        ' closed, the selection snaps back to the node kept in txtMaterial.Tag.
        Dim Btn As DropDownEditorButton = txtMaterial.ButtonsRight(0)
        If Btn.IsDroppedDown Then
            If Val(e.NewSelections(0).DataKey) > 0 Then
                txtMaterial.Text = e.NewSelections(0).Text
                txtMaterial.Tag = e.NewSelections(0)

                If m_cIZElement.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Try
                        Dim dblMass As Double
                        Dim dblCenterOfMass As Double
                        Dim varCenterInertiaMatrix As Object = Nothing
                        Dim varCenterProductsMatrix As Object = Nothing

                        Dim cOptions As interop.ICApiIronCAD.IZBaseAppOptions = m_cIZBaseApp
                        Dim nPrecision As Integer = cOptions.General.DialogPrecision
                        Dim cIZPartProperty As interop.ICApiIronCAD.IZPartProperty
                        cIZPartProperty = m_cIZElement
                        cIZPartProperty.SetMaterialName(txtMaterial.Text, False)
                        cIZPartProperty.MassDensity = Val(e.NewSelections(0).DataKey.ToString.Replace(",", ".")) * 1000
                        cIZPartProperty.GetMassProperties(cIZPartProperty.MassDensity, False, 0.001, dblMass, dblCenterOfMass, varCenterInertiaMatrix, varCenterProductsMatrix)
                    Catch ex As Exception

                    End Try
                Else
                    SetDensityInChildrenParts(m_cIZElement, Val(e.NewSelections(0).DataKey.ToString.Replace(",", ".")) * 1000, txtMaterial.Text)
                End If
                Btn.CloseUp()
            End If
        Else
            Dim cNode As UltraTreeNode
            cNode = txtMaterial.Tag
            If Not cNode Is Nothing Then
                cNode.Selected = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets density on parts, sheet-metal parts and facet parts, and recurses through assemblies
    ''' with each assembly's child cursor. The material name is set only when the host's ApiVersion
    ''' is 10 or more. On Error Resume Next is in force on entry and around SetMaterialName.
    ''' </summary>
    Private Sub SetDensityInChildrenParts(ByVal cIZelem As interop.ICApiIronCAD.IZElement, ByVal dblDensity As Double, ByVal strMaterial As String)
        On Error Resume Next
        If Not cIZelem Is Nothing Then

            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
                Dim cPart As interop.ICApiIronCAD.IZPart
                Dim cPartProperty As interop.ICApiIronCAD.IZPartProperty
                cPart = cIZelem
                cPartProperty = cIZelem
                If Val(cIZelem.Application.ApiVersion) >= 10 Then
                    On Error Resume Next
                    cPartProperty.SetMaterialName(strMaterial, False)
                    On Error GoTo 0
                End If
                cPartProperty.MassDensity = dblDensity
            End If

            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cChild As interop.ICApiIronCAD.IZElement
                cChild = cIZelem.GetFirstChild
                While Not cChild Is Nothing
                    SetDensityInChildrenParts(cChild, dblDensity, strMaterial)
                    cChild = cIZelem.GetNextChild
                End While
            End If
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Adds one top-level node per .dat file in the material folder, titled with the file name
    ''' minus its extension, with the file's entries as children. A missing folder leaves the tree
    ''' empty, and a failure while listing files stops the scan silently.
    ''' </summary>
    Private Sub populateTreeMaterial()
        TreeMaterial.Nodes.Clear()
        Dim material_folder As String = GetMaterialFolder()
        If My.Computer.FileSystem.DirectoryExists(material_folder) Then
            Dim DirInfo As New System.IO.DirectoryInfo(material_folder)
            If Not (DirInfo Is Nothing) Then
                Try
                    Dim DatFiles() As System.IO.FileInfo
                    DatFiles = DirInfo.GetFiles("*.dat")
                    For Each DatFile As System.IO.FileInfo In DatFiles
                        Dim strTitle As String = DatFile.Name
                        strTitle = strTitle.Replace(DatFile.Extension, "")
                        Dim cNode As UltraTreeNode = TreeMaterial.Nodes.Add(strTitle)
                        cNode.LeftImages.Add(ImageListMaterial.Images(0))
                        populateMaterialNode(cNode, DatFile.FullName)
                    Next
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each line that does not start with "#" is read as name|density|texture after tabs are
    ''' removed. Example: "Steel | 7,85 | steel.bmp" adds node Steel with DataKey 7.85 and Tag
    ''' steel.bmp. Lines with fewer than three fields are skipped, and a read error is shown in a
    ''' message box.
    ''' </summary>
    Private Sub populateMaterialNode(ByVal cMatNode As UltraTreeNode, ByVal strPathFile As String)

        If My.Computer.FileSystem.FileExists(strPathFile) Then

            Try
                ' Open a file to read from it.
                Dim strLine As String
                Using objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim separators() As Char = {"|"c}
                Do
                    strLine = objReader.ReadLine
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            strLine = strLine.Replace(vbTab, "")
                            Dim strStrs() As String = strLine.Split(separators)
                            If strStrs.Length >= 3 Then
                                Dim cNodeDat As UltraTreeNode = cMatNode.Nodes.Add("", strStrs(0).Trim)
                                cNodeDat.LeftImages.Add(ImageListMaterial.Images(1))
                                ' With the comma turned into a dot, Val reads the density the same
                                ' way whatever the machine's decimal separator.
                                cNodeDat.DataKey = Val(strStrs(1).Trim.Replace(",", "."))
                                cNodeDat.Tag = strStrs(2).Trim
                            End If
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()
                End Using
            Catch colEx As Exception
                MessageBox.Show(colEx.ToString, "NorveNix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Walks the visible nodes from the first one and searches each subtree for a node whose text
    ''' equals the name exactly. The first hit is selected and scrolled into view. An empty tree
    ''' throws on Nodes(0), and the function returns False.
    ''' </summary>
    Private Function SearchMaterialByName(strMaterialName As String) As Boolean
        Dim bRes As Boolean = False
        Try
            Dim cNodeFather As UltraTreeNode
            cNodeFather = TreeMaterial.Nodes(0)
            If Not cNodeFather Is Nothing Then
                Dim cNodeChild As UltraTreeNode = cNodeFather
                Do
                    If Not cNodeChild Is Nothing Then
                        Dim cNode As UltraTreeNode = SearchMaterialeInNodes(cNodeChild, strMaterialName)
                        If Not cNode Is Nothing Then
                            cNode.BringIntoView()
                            If Not TreeMaterial.SelectedNodes Is Nothing Then
                                TreeMaterial.SelectedNodes.Clear()
                            End If
                            cNode.Selected = True
                            bRes = True
                            Exit Do
                        End If
                    End If
                    cNodeChild = cNodeChild.NextVisibleNode
                Loop Until cNodeChild Is Nothing
            End If
        Catch ex As Exception

        End Try

        SearchMaterialByName = bRes
    End Function

    ''' <summary>
    ''' Depth-first search: the node itself, then each child subtree in order. Returns the first
    ''' exact text match, or Nothing when there is none.
    ''' </summary>
    Private Function SearchMaterialeInNodes(ByVal cNode As UltraTreeNode, strMaterialName As String) As UltraTreeNode

        Dim cNodeRes As UltraTreeNode = Nothing

        Try
            If cNode.Text = strMaterialName Then
                cNodeRes = cNode
            Else
                If cNode.Nodes.Count > 0 Then
                    Dim cNodeChild As UltraTreeNode
                    For Each cNodeChild In cNode.Nodes
                        cNodeRes = SearchMaterialeInNodes(cNodeChild, strMaterialName)
                        If Not cNodeRes Is Nothing Then Exit For
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

        SearchMaterialeInNodes = cNodeRes
    End Function


    ''' <summary>
    ''' Assemblies show the inherit-from-children text. Parts and sheet-metal parts show their
    ''' stored material name and select it in the tree; without a name, the material is looked up by
    ''' density, divided by 1000 to match the file values (7850 becomes 7.85). Other element types
    ''' leave txtMaterial unchanged.
    ''' </summary>
    Private Sub UpdateMaterialInfo()
        Dim strTextureCurr As String = ""
        Dim strMaterial As String = ""
        Dim strMaterialName As String = ""

        Dim nPrec As Integer

        If Not m_cIZElement Is Nothing Then
            Dim cOptions As interop.ICApiIronCAD.IZBaseAppOptions
            cOptions = m_cIZElement.Application
            Dim cGeneral As interop.ICApiIronCAD.IZGeneralOptions
            cGeneral = cOptions.General
            nPrec = cGeneral.DialogPrecision
            If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                txtMaterial.Text = My.Resources.SN_INHERIT_FROM_CHILDREN
            ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cIZPartProperty As interop.ICApiIronCAD.IZPartProperty
                Dim dblMassDensity As Double

                cIZPartProperty = m_cIZElement
                Dim bIsPickedMaterial As Boolean
                dblMassDensity = cIZPartProperty.MassDensity / 1000
                cIZPartProperty.GetMaterialName(strMaterialName, bIsPickedMaterial)
                If strMaterialName <> "" Then
                    txtMaterial.Text = strMaterialName
                    SearchMaterialByName(strMaterialName)
                Else
                    txtMaterial.Text = getMaterialNameUsingDensity(dblMassDensity, strTextureCurr)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first child node whose density exactly equals the given value, passing its
    ''' texture out through strTexture, or Nothing when none matches. The children of every node in
    ''' Nodes.All are checked.
    ''' </summary>
    Private Function getMaterialNameUsingDensity(dblMassDensity As Double, Optional ByRef strTexture As String = "") As String
        Dim strRes As String = Nothing
        For Each cNodeFather As UltraTreeNode In TreeMaterial.Nodes.All
            For iIndChild As Integer = 0 To cNodeFather.Nodes.Count - 1
                Dim cNodeChild As UltraTreeNode = cNodeFather.Nodes(iIndChild)
                If Val(cNodeChild.DataKey) = dblMassDensity Then
                    strRes = cNodeChild.Text
                    strTexture = cNodeChild.Tag
                    getMaterialNameUsingDensity = strRes
                    Exit Function
                End If
            Next
        Next

        getMaterialNameUsingDensity = strRes

    End Function

    Private Sub TimerUpdate_Tick(sender As System.Object, e As System.EventArgs) Handles TimerUpdate.Tick
        ' One-shot: disables itself, then finds the first table row that matches the shape's
        ' current parameters, selects it, loads it with the shape's values and applies it. A "@"
        ' or "_" cell always matches. A "<min;max>" cell matches inside the limits, inclusive, and
        ' a "[...]" cell when one option equals the value rounded to DialogPrecision. Any other
        ' cell matches when both round to the same number.
        TimerUpdate.Enabled = False

        Dim dsMgr As UltraDataSource = ultraGridData.DataSource
        Dim iParams As Integer = 0
        Dim nPrecision As Integer
        Dim iMatchRowIndex As Integer = -1
        ' iParams counts the parameter columns, and a row needs that many matching cells. With no
        ' parameter columns, the first row matches at once.
        For iIndex As Integer = 0 To ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
            Dim strColumn As String = ultraGridData.DisplayLayout.Bands(0).Columns(iIndex).Header.Caption
            If dsMgr.Band.Columns(iIndex).Tag = "Parameter" Then
                iParams = iParams + 1
            End If
        Next

        Dim cOptions As interop.ICApiIronCAD.IZBaseAppOptions = m_cIZBaseApp
        nPrecision = cOptions.General.DialogPrecision

        For iIndR As Integer = 0 To ultraGridData.Rows.Count - 1
            Dim iValidParams As Integer = 0
            For iIndex As Integer = 0 To ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
                Dim strColumn As String = ultraGridData.DisplayLayout.Bands(0).Columns(iIndex).Header.Caption
                If dsMgr.Band.Columns(iIndex).Tag = "Parameter" Then
                    Dim dblValue As Double = GetParameterValue(m_objShape, strColumn)
                    Dim iUOM As Integer = GetUOM(m_cIZElement) + 1
                    Dim cIPROUnits As New IPROUnits(m_cIZElement)
                    ' Compared in the table's unit, the one initGridParams shows.
                    Dim dblTableUnitParameterValue As Double = cIPROUnits.ConvertUnits(Nothing, dblValue, IPROUnits.ICUnit.UNIT_PAGEUNITS, iUOM)
                    Dim strValue As Object = dsMgr.Rows(iIndR).GetCellValue(iIndex)
                    ' An empty or DBNull cell counts as neither a match nor a mismatch, so a row
                    ' holding one cannot reach iParams.
                    If Not strValue Is Nothing Then
                        If Not IsDBNull(strValue) Then
                            If strValue.ToString.StartsWith("@") Then
                                iValidParams = iValidParams + 1
                            ElseIf strValue.ToString.StartsWith("_") Then
                                iValidParams = iValidParams + 1
                            ElseIf strValue.ToString.StartsWith("<") Then
                                Dim strBuf As String = strValue.ToString
                                strBuf = strBuf.Replace("<", "")
                                strBuf = strBuf.Replace(">", "")
                                Dim separators() As Char = {";"c}
                                Dim strStrs() As String = strBuf.Split(separators)
                                Dim dblMin As Double = Val(strStrs(0).Replace(",", "."))
                                Dim dblMaz As Double = Val(strStrs(strStrs.Length - 1).Replace(",", "."))
                                ' Example: "<5;20>" accepts 5, 12.5 and 20, but stops the row at
                                ' 20.1.
                                If dblTableUnitParameterValue >= dblMin And dblTableUnitParameterValue <= dblMaz Then
                                    iValidParams = iValidParams + 1
                                Else
                                    Exit For
                                End If
                            ElseIf strValue.ToString.StartsWith("[") Then
                                Dim strBuf As String = strValue.ToString
                                strBuf = strBuf.Replace("[", "")
                                strBuf = strBuf.Replace("]", "")
                                Dim separators() As Char = {";"c}
                                Dim strStrs() As String = strBuf.Split(separators)
                                Dim bValid = False
                                For iInd As Integer = 0 To strStrs.Length - 1
                                    ' Example: "[10;12,5;15]" with a value of 12.4999 and
                                    ' precision 2 matches the 12.5 option.
                                    If Val(strStrs(iInd).Replace(",", ".")) = Math.Round(dblTableUnitParameterValue, nPrecision) Then
                                        bValid = True
                                        Exit For
                                    End If
                                Next
                                If bValid Then
                                    iValidParams = iValidParams + 1
                                Else
                                    Exit For
                                End If
                            Else
                                ' Example: a cell "12,50" and a value of 12.5 match.
                                If Math.Round(dblTableUnitParameterValue, nPrecision) = Math.Round(Val(strValue.ToString.Replace(",", ".")), nPrecision) Then
                                    iValidParams = iValidParams + 1
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            If iValidParams = iParams Then
                iMatchRowIndex = iIndR
                Exit For
            End If
        Next

        If ComboCode.Items.Count > 1 Then
            If iMatchRowIndex >= 0 Then
                ' m_bDontUpdate stops ComboCode_SelectedIndexChanged, because the row must be
                ' loaded with bUseParamvalue True so the shape's own list and range values are
                ' kept rather than the grid's.
                m_bDontUpdate = True
                ComboCode.SelectedIndex = iMatchRowIndex + 1
                m_bDontUpdate = False
                UpdateDialogByRow(ComboCode.SelectedIndex - 1, True)
                ultraGridData.Selected.Rows.Clear()
                ultraGridData.Selected.Rows.Add(ultraGridData.Rows(ComboCode.SelectedIndex - 1))
                StatusLabel.Text = ""
                ComboParamOption.Visible = False
            Else
                ' No match: the blank entry is selected and a not-found message is shown, so the
                ' following btnApply_Click changes nothing.
                ComboCode.SelectedIndex = 0
                StatusLabel.Text = My.Resources.MSG_RECORDNOTFOUND
            End If
        End If

        ' Applying a matched row sets m_bOnEdit True, so closing the form afterwards keeps a newly
        ' inserted shape.
        btnApply_Click(sender, New System.EventArgs)
    End Sub


    Private Sub btnSettings_Click(sender As System.Object, e As System.EventArgs) Handles btnSettings.Click
        Dim cdlg As New dlgSettings
        cdlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Entering a value cell first hides the old option overlay, then reads the cell's Tag. "[...]"
    ''' places ComboParamOption over the cell with its options, selecting the current value or else
    ''' the first option. "&lt;...&gt;" shows the limits in the status line.
    ''' </summary>
    Private Sub GridParams_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridParams.CellEnter
        If m_bOnInit Then Exit Sub
        ComboParamOption.Visible = False
        ComboParamOption.Items.Clear()
        If e.ColumnIndex = 1 Then
            StatusLabel.Text = ""
            If GridParams.Rows(e.RowIndex).Cells(1).Tag <> "" Then
                If GridParams.Rows(e.RowIndex).Cells(1).Tag.ToString.StartsWith("[") Then
                    Dim strBuf As String = GridParams.Rows(e.RowIndex).Cells(1).Tag
                    strBuf = strBuf.Replace("[", "")
                    strBuf = strBuf.Replace("]", "")
                    Dim separators() As Char = {";"c}
                    Dim strStrs() As String = strBuf.Split(separators)
                    For iInd As Integer = 0 To strStrs.Length - 1
                        ComboParamOption.Items.Add(strStrs(iInd))
                    Next

                    ' FindStringExact ignores case. Setting SelectedIndex raises
                    ' ComboParamOption_SelectedIndexChanged, which writes that option into the
                    ' current cell.
                    Dim iItemIndex As Integer = ComboParamOption.FindStringExact(GridParams.Rows(e.RowIndex).Cells(1).Value)
                    If iItemIndex >= 0 Then
                        ComboParamOption.SelectedIndex = iItemIndex
                    Else
                        ComboParamOption.SelectedIndex = 0
                    End If
                    Dim r As System.Drawing.Rectangle = GridParams.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
                    ComboParamOption.BringToFront()
                    ComboParamOption.Left = GridParams.Left + r.Left
                    ComboParamOption.Top = GridParams.Top + r.Top
                    ComboParamOption.Width = r.Width
                    ' The list is 1.5 times the cell width, for example 120 pixels for an 80-pixel
                    ' cell.
                    ComboParamOption.DropDownWidth = ComboParamOption.Width * 1.5
                    ComboParamOption.Visible = True
                ElseIf GridParams.Rows(e.RowIndex).Cells(1).Tag.ToString.StartsWith("<") Then
                    Dim strBuf As String = GridParams.Rows(e.RowIndex).Cells(1).Tag
                    strBuf = strBuf.Replace("<", "")
                    strBuf = strBuf.Replace(">", "")
                    Dim separators() As Char = {";"c}
                    Dim strStrs() As String = strBuf.Split(separators)
                    Dim dblMin As Double = Val(strStrs(0).Replace(",", "."))
                    Dim dblMax As Double = Val(strStrs(strStrs.Length - 1).Replace(",", "."))

                    Dim LimitValues As String = My.Resources.SN_LIMITVALUES
                    LimitValues = LimitValues.Replace("%Min", dblMin.ToString)
                    LimitValues = LimitValues.Replace("%Max", dblMax.ToString)
                    StatusLabel.Text = LimitValues
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the chosen option into the current grid cell as text and marks a parameter change. It
    ''' is also raised when GridParams_CellEnter sets the first selection.
    ''' </summary>
    Private Sub ComboParamOption_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboParamOption.SelectedIndexChanged
        If m_bOnInit Then Exit Sub
        GridParams.CurrentCell.Value = ComboParamOption.SelectedItem.ToString
        m_bParameterChanged = True
    End Sub

    ''' <summary>
    ''' Only cells with a Tag are checked; name cells have none, and VB treats Nothing as equal to
    ''' "". A range cell rejects values outside its limits, cancelling so focus stays, and explains
    ''' in the status line; for example, "&lt;5;20&gt;" rejects 25, with Min 5 and Max 20 in the
    ''' message. A "@" cell accepts anything.
    ''' </summary>
    Private Sub GridParams_CellValidating(sender As System.Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles GridParams.CellValidating

        Dim strParam As String = GridParams.Rows(e.RowIndex).Cells(0).Value
        Dim strType As String = GridParams.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag
        If strType <> "" Then
            If strType.StartsWith("<") Then
                Dim strBuf As String = strType
                strBuf = strBuf.Replace("<", "")
                strBuf = strBuf.Replace(">", "")
                Dim separators() As Char = {";"c}
                Dim strStrs() As String = strBuf.Split(separators)
                Dim dblMin As Double = Val(strStrs(0).Replace(",", "."))
                Dim dblMaz As Double = Val(strStrs(strStrs.Length - 1).Replace(",", "."))
                ' A typed "12,5" is read as 12.5.
                Dim strBufDbl As String = Val(e.FormattedValue.ToString.Replace(",", "."))
                If strBufDbl >= dblMin And strBufDbl <= dblMaz Then
                    StatusLabel.Text = ""
                    m_bParameterChanged = True
                Else
                    e.Cancel = True
                    Dim strMSG As String = My.Resources.SN_WRONG_VALUE
                    strMSG = strMSG.Replace("%Param", strParam)
                    strMSG = strMSG.Replace("%Min", dblMin.ToString)
                    strMSG = strMSG.Replace("%Max", dblMaz.ToString)
                    StatusLabel.Text = strMSG
                End If
            ElseIf strType.StartsWith("@") Then
                m_bParameterChanged = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' The overlay sits at fixed coordinates over a cell, so it is hidden whenever the grid
    ''' scrolls.
    ''' </summary>
    Private Sub GridParams_Scroll(sender As Object, e As System.Windows.Forms.ScrollEventArgs) Handles GridParams.Scroll
        ComboParamOption.Visible = False
    End Sub


    ''' <summary>
    ''' True when the element has an attribute set named IPROActivePart_DrivedFields; a lookup that
    ''' throws counts as absent.
    ''' </summary>
    Private Function HasElementDrivedFields() As Boolean

        Dim cIZAttSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim bRes As Boolean = False
        Try
            cIZAttSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception

        End Try

        If Not cIZAttSet Is Nothing Then
            bRes = True
        End If

        HasElementDrivedFields = bRes
    End Function

    ''' <summary>
    ''' Opens each spreadsheet file defined for the element. A file that fails shows its own error
    ''' box, and the remaining files are still opened.
    ''' </summary>
    Private Sub btnOpenExcel_Click(sender As System.Object, e As System.EventArgs) Handles btnOpenExcel.Click

        Try
            Dim aryExcelFiles() As String = IPROActivePart.GetDefinedExcelFiles(m_cIZElement)
            For iIndex As Integer = 0 To aryExcelFiles.Length - 1
                Try
                    EDOUpdateByExcel.OpenSpreadsheetFile(aryExcelFiles(iIndex))
                Catch ex As Exception
                    MessageBox.Show("Error starting MSExcel:" & vbCrLf & ex.Message, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lets UpdateParametersDrivedByExcel update the element, then reloads the parameter grid and
    ''' the BOM fields from it. The returned index selects combo item iRes+1, which loads that row
    ''' through ComboCode_SelectedIndexChanged, while a negative result selects the blank entry. Any
    ''' message from the update is shown as a warning before the shape and its page are updated.
    ''' </summary>
    Private Sub btnUpdateByExcel_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateByExcel.Click
        Dim ipartActive As New IPROActivePart
        Dim strMsg As String = ""
        Dim iRes As Integer = ipartActive.UpdateParametersDrivedByExcel(m_cIZElement, strMsg)
        UpdateGridParameters()
        m_objShape.AuthoredState = ToggleAuthored.Checked
        If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cAssy As interop.ICApiIronCAD.IZAssembly
            cAssy = m_cIZElement
            ToggleBOM.Checked = cAssy.IncludedInBOM
            txtPN.Text = cAssy.BOMPartNumber
            txtDescr.Text = cAssy.BOMDescription
        ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
            Dim cPart As interop.ICApiIronCAD.IZPart
            cPart = m_cIZElement
            ToggleBOM.Checked = cPart.IncludedInBOM
            txtPN.Text = cPart.BOMPartNumber
            txtDescr.Text = cPart.BOMDescription
        End If

        If ComboCode.Items.Count > 1 Then
            If iRes >= 0 Then
                ComboCode.SelectedIndex = iRes + 1
            Else
                ComboCode.SelectedIndex = 0
                StatusLabel.Text = "Record Not Found !"
            End If
        Else
            StatusLabel.Text = ""
        End If

        If strMsg <> "" Then
            MessageBox.Show(strMsg, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        m_objShape.update()
        m_objShape.page.update()
    End Sub

    ''' <summary>
    ''' Refreshes the value cells from the shape, in the table's unit, rounded to DialogPrecision. A
    ''' decimal comma from the current culture becomes a dot so that list entries compare as text.
    ''' Example: 12.5 in a culture using a decimal comma gives "12,5", then "12.5".
    ''' </summary>
    Private Sub UpdateGridParameters()
        Dim cOptions As interop.ICApiIronCAD.IZBaseAppOptions = m_cIZBaseApp
        Dim nPrecision As Integer = cOptions.General.DialogPrecision

        For iIndR As Integer = 0 To GridParams.RowCount - 1
            Dim strParam As String = GridParams.Rows(iIndR).Cells(0).Value
            Dim dblValue As Double = 0
            If strParam <> "" Then
                Try
                    Dim strExpr As String = ""
                    ' GetParamInShape returns the value in page units. A row whose read or
                    ' conversion fails keeps its old value.
                    ParamUtils.GetParamInShape(m_objShape, strParam, dblValue, strExpr)
                    GridParams.Rows(iIndR).Cells(1).Value = Math.Round(New IPROUnits(m_cIZElement).ConvertUnits(Nothing, dblValue, IPROUnits.ICUnit.UNIT_PAGEUNITS, GetUOM(m_cIZElement) + 1), nPrecision).ToString.Replace(",", ".")
                Catch ex As Exception

                End Try
            End If
        Next

    End Sub

#End Region

End Class
