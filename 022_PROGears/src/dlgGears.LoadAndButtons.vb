' Runs the gears dialog: the caller sets the properties below before showing it, and Load then
' restores the dialog position and the TriBall toggle from saved settings and fills the tabs and
' combos. Load then either creates five new part modules and fills the controls from saved
' settings, or calls UpdateDialog to fill them from an existing part. Apply updates the part,
' switches to edit mode and saves settings. Closing the dialog deletes the part shapes only if the
' dialog is still not in edit mode. Activation keeps the scene selection on the part shape.
Imports ICAOCommon
Imports IPROMain
Imports IPROGetICOpenDialogs
Imports IPROHoles


Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' Runs before InitializeComponent, so the language is set before any control is built.
        setActiveLanguage()
        InitializeComponent()
    End Sub


#Region "Properties"


    ''' <summary>
    ''' Tab index selected at load for a new part; only values of 0 or more select a tab, and this
    ''' overrides the spur tab chosen for a spur drop.
    ''' </summary>
    Public WriteOnly Property SelectTab() As Integer
        Set(ByVal Value As Integer)
            m_iSelectTab = Value
        End Set
    End Property

    ''' <summary>
    ''' Drop information; when its PartOverDrop is a spur shape, Load opens the spur tab and takes
    ''' the spur type from that shape.
    ''' </summary>
    WriteOnly Property Placement() As Placement
        Set(ByVal Value As Placement)
            m_cPlacement = Value
        End Set
    End Property


    ''' <summary>
    ''' Chooses the new-part or edit path in Load. Apply sets it to True, so closing after Apply
    ''' keeps the part shapes in the scene.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Set(ByVal bOnEdit As Boolean)
            m_bOnEdit = bOnEdit
        End Set
        Get
            OnEdit = m_bOnEdit
        End Get
    End Property
    ''' <summary>
    ''' Scene shape the dialog works on; when it is Nothing, the close and activation handlers
    ''' return at once.
    ''' </summary>
    WriteOnly Property PartToEdit() As Object
        Set(ByVal cShapePart As Object)
            m_objShapePart = cShapePart
        End Set
    End Property

#End Region

#Region "Form Events"
    '******************************************************************************
    'Sub :          dlgGears_Load()
    '--
    'Purpose:       inizializes dialog + other actions
    '------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub dlgGears_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Custom title names are loaded into their combo before anything else is filled.
        populateGridComboWithCustomNames(Me.ComboCustomTitles)

        ' Val of the stored text: any nonzero value checks the toggle, and the default of 1 checks
        ' it when nothing has been saved.
        Me.ToggleTriBall.Checked = (Val(GetSetting("IronPROXT-Gears", "Dialog", "TriBall", 1)) <> 0)

        'restore dialog position
        Me.Top = Val(GetSetting("IronPROXT-Gears", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-Gears", "Dialog", "Left", Me.Left))
        ' A saved position beyond the right or bottom edge of every screen, as after a change of
        ' monitor, is replaced by the primary screen's midpoint. For example, a saved Left of 3000
        ' on a single 1920-pixel-wide screen becomes 960.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
        ' The virtual screen can start at negative coordinates when a monitor lies left of or
        ' above the primary. For example, with VirtualScreen.X = -1280, a saved Left of -2000
        ' becomes -1280.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        ' True from here to the end of Load, so it marks only the time while controls are being
        ' filled.
        m_bOnInit = True 'dialog initializing
        Dim sTabDescr As String

        ' Each of the five tabs takes its caption from resources; tab 0 is the spur tab, selected
        ' below for a spur drop.
        sTabDescr = My.Resources.SN_NAME1
        Me.TabTypes.Tabs(0).Text = sTabDescr
        sTabDescr = My.Resources.SN_NAME2
        Me.TabTypes.Tabs(1).Text = sTabDescr
        sTabDescr = My.Resources.SN_NAME3
        Me.TabTypes.Tabs(2).Text = sTabDescr
        sTabDescr = My.Resources.SN_NAME4
        Me.TabTypes.Tabs(3).Text = sTabDescr
        sTabDescr = My.Resources.SN_NAME5
        Me.TabTypes.Tabs(4).Text = sTabDescr

        'init combo boxes
        initGridCustom()

        ' The order of adding fixes each mode's index; index 0, the automatic mode, is selected
        ' next as the default.
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)

        ComboPNMode.SelectedIndex = 0 'AUTO

        ' The same material list goes into the material combo of each of the five part types.
        populateComboMaterial(Me.ComboSpurMaterial)
        populateComboMaterial(Me.ComboRackMaterial)
        populateComboMaterial(Me.ComboBevelMaterial)
        populateComboMaterial(Me.ComboSprocketMaterial)
        populateComboMaterial(Me.ComboPulleyMaterial)

        populateComboSpurType(Me.ComboSpurType)
        populateComboRackType(Me.ComboRackType)
        populateComboBevelType(Me.ComboBevelType)
        populateComboPulleyFamily(Me.ComboPulleyFamily)

        ' Without OnEdit, new part modules are created and the dialog is filled from saved
        ' settings, then on a spur dropped on from that part. With OnEdit, UpdateDialog fills it
        ' from the existing part.
        If Not m_bOnEdit Then
            'init modules
            m_cSpur = New Spur
            m_cRack = New Rack
            m_cBevel = New Bevel
            m_cSprocket = New Sprocket
            m_cPulley = New Pulley

            If Not m_cPlacement Is Nothing Then
                If Not m_cPlacement.PartOverDrop Is Nothing Then
                    If m_cSpur.IsSpurShape(m_cPlacement.PartOverDrop.instanceshape) Then
                        ' The saved settings first, as for any new part; the spur's type follows.
                        getSettings()
                        TabTypes.Tabs(0).Selected = True
                        ' For a spur drop, the module value is entered in the text box rather than
                        ' chosen from its combo.
                        Me.ComboSpurM.Visible = False
                        txtSpurM.Visible = True
                        Me.ComboSpurType.SelectedIndex = m_cSpur.GetIDType(m_cPlacement.PartOverDrop.instanceshape)

                    Else
                        getSettings()
                    End If

                Else
                    getSettings()

                End If

            Else
                getSettings()

            End If

            ' Runs after the spur-drop branch, so a tab index given by the caller wins over the
            ' spur tab.
            If m_iSelectTab >= 0 Then
                TabTypes.Tabs(m_iSelectTab).Selected = True
            End If

            ' Builds the part from the values just loaded into the controls.
            updateComponent()

        Else
            UpdateDialog()
        End If

        If Not m_bOnEdit Then
            ' For a new part, the part shape is selected and a TriBall click is simulated, which
            ' posts a key-down message to the host window.
            SelectShapeInScene(m_objShapePart)
            btnTriBall_Click(Nothing, Nothing)
        End If

        m_bOnInit = False

    End Sub

    '******************************************************************************
    'Sub :          dlgGears_FormClosed()
    '--
    'Purpose:       close/ reset of dialog 
    '------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub dlgGears_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Both the deletion and the focus code below need the shape's page, so nothing can be done
        ' without the shape.
        If m_objShapePart Is Nothing Then
            Exit Sub
        End If

        Dim objPage As Object
        ' Read before the shape reference is cleared, since ResetInteractor and the focus code use
        ' the page afterwards.
        objPage = m_objShapePart.page

        ' Still not in edit mode means Apply was never pressed, so both part shapes are removed.
        ' Any error is ignored, so the close goes on.
        If Not m_bOnEdit Then
            If Not m_objShapePart Is Nothing Then
                Try
                    Dim cSceneUtils As ICAOCommon.SceneUtils
                    cSceneUtils = New SceneUtils

                    cSceneUtils.DeleteShape(m_objShapePart)

                    If Not m_objShapePart1 Is Nothing Then
                        cSceneUtils.DeleteShape(m_objShapePart1)
                    End If

                    cSceneUtils = Nothing

                    m_cPlacement = Nothing
                    Me.m_objShapePart = Nothing
                    ResetInteractor(objPage)
                Catch ex As Exception
                End Try
            End If
        End If

        Try
            Dim myHWND As Integer
            myHWND = objPage.application.HWND
            apiSetFocus(myHWND)

            ' The interactor is left running while TriBall is on, unless the shapes were deleted
            ' above, which already reset it.
            If Not Me.ToggleTriBall.Checked Then
                ResetInteractor(objPage)
            End If

        Catch ex As Exception
        End Try
    End Sub
    '******************************************************************************
    'Sub :          dlgGears_Activated()
    '--
    'Purpose:       checks if entity is selected (else closes dialog)
    '               if more entities are selected, updates dialog
    '------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub dlgGears_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.MouseEnter
        ' Runs on both activation and mouse entry, so the selection is checked each time the user
        ' returns to the dialog.
        If m_objShapePart Is Nothing Then
            Exit Sub
        End If
        VerifySelection()
    End Sub

    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting("IronPROXT-Gears", "Dialog", "TriBall", Val(Me.ToggleTriBall.Checked))
    End Sub


#End Region

#Region "Function"

    ''' <summary>
    ''' In edit mode, picking another gear in the scene switches the dialog to that gear; picking
    ''' anything else reselects the current part. In new-part mode, the part is reselected whenever
    ''' it is not the first selected item. If reselecting throws, the dialog closes.
    ''' </summary>
    Private Sub VerifySelection()
        Dim objItem As Object
        Dim objPage As Object

        If m_objShapePart Is Nothing Then Exit Sub

        objPage = m_objShapePart.application.activepage

        If m_bOnEdit Then
            ' SelectedItems(1) is the page's first selection set, and Item(1) is its first item,
            ' counted from 1.
            If objPage.SelectedItems(1).Count > 0 Then
                objItem = objPage.SelectedItems(1).Item(1)
                ' The second part shape counts as the current part, so selecting it changes
                ' nothing.
                If objItem IsNot m_objShapePart And objItem IsNot Me.m_objShapePart1 Then
                    If isAnIronPROGear(objItem) Then
                        m_objShapePart = objItem
                        ' The gear shape becomes the edited part, and the dialog refills from it.
                        UpdateDialog()
                    Else
                        Try
                            SelectShapeInScene(m_objShapePart)
                        Catch ex As Exception
                            Me.Close()
                        End Try
                    End If
                End If
            Else
                Try
                    SelectShapeInScene(m_objShapePart)
                Catch ex As Exception
                    Me.Close()
                End Try
            End If

        Else

            Try
                ' The check is inside the Try, so a failure while reading the selection also
                ' closes the dialog.
                If objPage.SelectedItems(1).Count = 0 Then
                    SelectShapeInScene(m_objShapePart)
                Else
                    If objPage.SelectedItems(1).Item(1) IsNot m_objShapePart Then
                        SelectShapeInScene(m_objShapePart)
                    End If

                End If
            Catch ex As Exception
                Me.Close()
            End Try

        End If
    End Sub


#End Region




#Region "Controls"

    '************************************************************************************************************************************
    '*   CONTROLS EVENTS
    '************************************************************************************************************************************


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Apply sets edit mode before the close, so closing by OK keeps the part in the scene.
        btnApply_Click(btnApply, New System.EventArgs)
        Me.Close()
    End Sub
    '******************************************************************************
    'Sub :          btnApply_Click()
    '--
    'Purpose:      executes command
    '------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' The part is updated before edit mode is set. saveSettings runs last, so the saved
        ' settings match what was applied.
        updateComponent()
        m_bOnEdit = True
        saveSettings()
    End Sub
    '******************************************************************************
    'Sub :          btnCancel_Click()
    '--
    'Purpose:      closes the dialog
    '------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    '******************************************************************************
    'Sub :          btnInfo_Click()
    '--
    'Purpose:      information form
    '------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------
    '******************************************************************************
    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cLic As IPROLic
        cLic = New IPROLic(m_cIZElement.Application)
        cLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cLic = Nothing
    End Sub

    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        ' Uses the part shape's application, so the part shape must be set even when Load calls
        ' this with Nothing arguments.
        Dim lPageHWND As Integer = m_objShapePart.application.HWND
        apiSetFocus(lPageHWND)
        ' Focus goes to the host window first, so the posted key-down with code 121 is handled by
        ' that window.
        apiPostMessage(lPageHWND, WM_KEYDOWN, 121, "")
    End Sub


#End Region


End Class
