' Shows a dialog that creates a new parametric bearing in the IronCAD scene, or edits an existing
' one. On load it restores saved choices and the window position. It then fills a chain of
' dependent controls from library data files: standard, normative list, inner diameter, outer
' diameter, code and technical grid. Apply compares the controls with the component in
' m_cCompToEdit and picks a mode: 0 does nothing, 1 rebuilds the geometry, and 2 refreshes only
' BOM and custom data. After that it saves settings and switches to edit mode. The caller sets
' OnEdit, Placement, ComponentToEdit, PartToEdit and LicenseExpired before the form loads, because
' Load reads them all. When the dialog closes while still in create mode, it deletes the shape
' that was built on load.
Imports IronCADCOMInterop

''' <summary>
''' One dialog instance holds one bearing at a time. The shape and its component object live in
''' m_objShapePart and m_cCompToEdit and are replaced together whenever the bearing is rebuilt or
''' the user switches to another bearing.
''' </summary>
Public Class dlgBearings
    Inherits System.Windows.Forms.Form

#Region "Class Member"
    ''' <summary>
    ''' True when an existing bearing is being edited. The caller sets it, and btnApply_Click also
    ''' sets it after the first apply. It decides whether Load reads from the component or builds
    ''' one, and whether closing deletes the shape.
    ''' </summary>
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' Raised for the whole of dlgBearings_Load so the custom-grid editor combos do not write into
    ''' cells while controls are being filled.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Index of the selected entry in ComboNorma. Every library path lookup goes through
    ''' Utils.GetLibraryDataFolder with this value.
    ''' </summary>
    Private m_iIDNorma As Integer
    ''' <summary>
    ''' Bearing family: 0 ball, 1 roller, 2 thrust. It is taken from the Tag of the selected tab
    ''' page.
    ''' </summary>
    Private m_iIDFamily As Integer
    ''' <summary>
    ''' Bearing type within the family, taken from a radio button Tag. It is 1-based, because the
    ''' drop-button image index is always this value minus one.
    ''' </summary>
    Private m_iIDComponent As Integer
    ''' <summary>
    ''' Supplies the page, parent, edge diameter, position and rotation used when a new bearing is
    ''' created and auto-sized.
    ''' </summary>
    Private m_cPlacement As Placement
    ''' <summary>
    ''' The bearing shape in the scene. It stays Nothing until updateComponent creates it in create
    ''' mode.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Element interface of the last component built or loaded. btnInfo_Click needs it to reach the
    ''' host application.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement 'interfaccia alle API di IronCAD
    Private m_bLicenseExpired As Boolean

    ''' <summary>
    ''' Late-bound so it can hold any of the three bearing classes. GetUpdateMode compares the
    ''' controls against it to decide what Apply must do.
    ''' </summary>
    Private m_cCompToEdit As Object
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The language is set before InitializeComponent, so the controls built there are created
    ''' after it.
    ''' </summary>
    Public Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Read by Load to choose between creating and editing, so it must be set before the form is
    ''' shown.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal Value As Boolean)
            m_bOnEdit = Value
        End Set
    End Property
    ''' <summary>
    ''' Needed only in create mode: it gives the parent and transform for the new shape and the edge
    ''' diameter for auto sizing.
    ''' </summary>
    Public WriteOnly Property Placement() As Placement
        Set(ByVal Value As Placement)
            m_cPlacement = Value
        End Set
    End Property
    ''' <summary>
    ''' Edit mode reads every control value back from this object in updateDialog.
    ''' </summary>
    Public WriteOnly Property ComponentToEdit() As Object
        Set(ByVal Value As Object)
            m_cCompToEdit = Value
        End Set
    End Property
    ''' <summary>
    ''' The shape to edit. Activated and FormClosing use it to reselect the shape or delete it.
    ''' </summary>
    Public WriteOnly Property PartToEdit() As Object
        Set(ByVal Value As Object)
            m_objShapePart = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before Load, which hides the data tab and locks the part-number mode when it is
    ''' true.
    ''' </summary>
    Public WriteOnly Property LicenseExpired() As Boolean
        Set(ByVal Value As Boolean)
            m_bLicenseExpired = Value
        End Set
    End Property
#End Region

#Region "Initialization Events and Fuctions Call On LOAD and ACTIVATED and CLOSE Events"
    ''' <summary>
    ''' Win32 key-down message code, posted to the host window by btnTriBall_Click.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    ''' <summary>
    ''' Gives keyboard focus to a window handle, used here on the host application window.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' Queues a message in the target window's queue and returns without waiting for it to be
    ''' handled.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias _
                "PostMessageA" _
                (ByVal hWnd As Integer, ByVal wMsg As Integer, _
                ByVal wParam As Integer, ByVal lParam As String) _
                As Integer

    ''' <summary>
    ''' The order matters: window position first, then grids and the part-number modes, then either
    ''' a new bearing built from saved settings or the edited one read into the controls.
    ''' </summary>
    Private Sub dlgBearings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)
        '
        ToggleTriBall.Checked = Val(GetSetting("IronPROXT-Bearings", "Dialog", "TriBall", 1)) <> 0
        '
        Me.Top = Val(GetSetting("IronPROXT-Bearings", "Dialog", "Top", Me.Top))
        ' A saved position can lie on a monitor that is no longer attached, so it is pulled back
        ' inside the virtual screen.
        Me.Left = Val(GetSetting("IronPROXT-Bearings", "Dialog", "Left", Me.Left))
        ' For example, a saved Left of 5000 on a virtual screen whose right edge is 3840 becomes
        ' half the primary screen width, 960 on a 1920-pixel screen.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = System.Math.Round(My.Computer.Screen.Bounds.Width / 2)
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = System.Math.Round(My.Computer.Screen.Bounds.Height / 2)
        ' The virtual screen can start at negative coordinates when a monitor sits left of or
        ' above the primary one, so the lower bound is its X and Y, not zero.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        '
        m_iIDFamily = 0
        ' Defaults for the first family and first type, used until getSettings or updateDialog
        ' replaces them.
        m_iIDComponent = 1

        Try
            ' Stays true until the end of the Try block; on an exception the catch runs and the
            ' flag is never reset.
            m_bOnInit = True
            initGridCustom()
            initGridTech()

            'con stringa caricate dal file di risorse.
            Me.ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
            ' The items are added in order, and their indices 0 to 3 are what
            ' ComboPNMode_SelectedIndexChanged and the stored PartNumberAuto value use.
            Me.ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            Me.ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            Me.ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            Me.ComboPNMode.SelectedIndex = 0

            'Se la licenza è scaduta.
            If m_bLicenseExpired Then
                ' With an expired license the data tab is hidden and part-number mode 1 is forced,
                ' so description and part number are both typed by hand.
                Me.btnTriBall.Enabled = False
                Me.TabData.Visible = False
                PanelLicExpired.Left = 0
                PanelLicExpired.Visible = True

                Me.ComboPNMode.SelectedIndex = 1
                Me.ComboPartName.Enabled = False

                ' The name put into the message depends on the host flavour. If both checks are
                ' true, the second one wins.
                Dim sAppName As String = "IronPROXT"
                If Utils.IsICMechanical Then
                    sAppName = "IronCAD-Mechanical"
                End If
                If Utils.IsICVellavik Then
                    sAppName = "IC-Vellavik"
                End If
                ' The label text carries a %s placeholder that is replaced with the application
                ' name.
                lblLicExpired.Text = lblLicExpired.Text.Replace("%s", sAppName)
            End If

            ' Everything below the standards combo depends on it, so nothing is filled when no
            ' standard is found.
            If DataUtils.populateComboNorme(Me.ComboNorma) Then
                Me.ComboNorma.SelectedIndex = 0

                ' In create mode the saved choices come first, then the normative list is rebuilt
                ' for the restored family and type.
                If Not (m_bOnEdit) Then
                    Call getSettings()
                    populateComboNormative()
                    ' Called directly because the selection may not change, and then the handler
                    ' that fills the diameters would not run.
                    Call ComboNormative_SelectedIndexChanged(Nothing, Nothing)

                    If Not m_cPlacement Is Nothing Then
                        ' Automatic sizing runs only when the placement was taken from an edge
                        ' with a positive diameter. The toggle is shown only in that case.
                        If Not (m_bOnEdit) And m_cPlacement.EdgeDiameter > 0 Then
                            ToggleAuto.Visible = True
                            searchMisuraAuto()
                        End If
                    End If

                    ' m_objShapePart is still Nothing here, so GetUpdateMode returns 1 and
                    ' updateComponent creates and places the shape.
                    updateComponent()
                Else
                    ' In edit mode nothing is built; the controls are filled from m_cCompToEdit.
                    updateDialog()
                End If
            End If

            Utils.SelectShapeInScene(m_objShapePart)

            ' The TriBall positioning tool is started only for a newly created bearing, and only
            ' when the license is valid.
            If Not (m_bLicenseExpired) And Not (m_bOnEdit) Then
                btnTriBall_Click(Nothing, Nothing)
            End If

            'Visualizza stringa con unità di misura mm/inch
            lblUOM.Text = My.Resources.SN_UOM_MM
            ' The unit label follows the component's unit. mm is kept for any unit other than
            ' inches.
            If m_cCompToEdit.UnitOfMeasure = ICAOCommon.UnitUtils.ICUnit.units_Inches Then
                lblUOM.Text = My.Resources.SN_UOM_INCH
            End If

            ' Reached only when every step above succeeded; an exception skips to the catch
            ' instead.
            m_bOnInit = False
        Catch ex As Exception
            ' Any failure in loading disables every control that could build or change geometry.
            ' Only closing the dialog is left.
            MessageBox.Show(My.Resources.MSG_INIT_ERROR, "IPROBearing", MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnApply.Enabled = False
            btnOk.Enabled = False
            btnTriBall.Enabled = False
            TabTypes.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the scene selection and the dialog in step each time the dialog is activated or the
    ''' mouse enters it. In edit mode, selecting another bearing in the scene switches the dialog to
    ''' that bearing. Selecting anything else puts the selection back on the bearing being edited.
    ''' </summary>
    Private Sub dlgBearings_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.MouseEnter
        If (m_objShapePart Is Nothing) Then Return
        '
        Dim objOldShape As Object
        ' Taken from the shape's application, so this throws if the shape is no longer usable.
        Dim objPage As Object = m_objShapePart.application.activepage
        '
        If (m_bOnEdit) Then
            ' Only the first selected part is looked at.
            If (objPage.SelectedItems(EyeSelectedItemsTypes.eyeSelectedParts).Count > 0) Then
                objOldShape = objPage.SelectedItems(EyeSelectedItemsTypes.eyeSelectedParts).Item(1)
                If (objOldShape Is m_objShapePart) Then
                    'Nulla da fare
                Else
                    If (Utils.isAnIronPROBearing(objOldShape)) Then
                        'Cancello dato in edit e riazzero interfaccia
                        m_objShapePart = objOldShape
                        ' The family number chooses which component class wraps the shape; the
                        ' numbers are the same as in m_iIDFamily.
                        Select Case Utils.GetFamilyOfComponent(m_objShapePart)
                            Case 0 'Bearing Ball
                                m_cCompToEdit = Nothing
                                m_cCompToEdit = New IPBallBearing(m_objShapePart)
                            Case 1 'Bearing Roller
                                m_cCompToEdit = Nothing
                                m_cCompToEdit = New IPRollerBearing(m_objShapePart)
                            Case 2 'Bearing Thrust
                                m_cCompToEdit = Nothing
                                m_cCompToEdit = New IPThrustBearing(m_objShapePart)
                        End Select
                        ' Reloads every control from the newly wrapped component, so unapplied
                        ' changes for the previous bearing are dropped.
                        updateDialog()
                    Else
                        'Oggetto selezionato switchato ma non è un Bearing.. seleziono quello in edit.
                        Try
                            Utils.SelectShapeInScene(m_objShapePart)
                        Catch eSel As Exception
                            Me.Close() 'l'oggetto non esiste più.
                        End Try
                    End If
                End If
            Else
                Try
                    Utils.SelectShapeInScene(m_objShapePart)
                Catch eSel As Exception
                    Me.Close() 'l'oggetto non esiste più.
                End Try
            End If
        Else
            Try
                ' In create mode the new shape is reselected only when it is not already the first
                ' selected part.
                If (objPage.SelectedItems(EyeSelectedItemsTypes.eyeSelectedParts).Count = 0) Then
                    Utils.SelectShapeInScene(m_objShapePart)
                Else
                    If (objPage.SelectedItems(EyeSelectedItemsTypes.eyeSelectedParts).Item(1) Is m_objShapePart) Then
                        'Non faccio nulla per bug icapi che ricorsiva senza fine..
                    Else
                        Utils.SelectShapeInScene(m_objShapePart)
                    End If
                End If
            Catch eSel As Exception
                Me.Close() 'l'oggetto non esiste più.
            End Try
        End If
    End Sub
    ''' <summary>
    ''' In create mode, closing deletes the shape built on load and drops every reference to it.
    ''' Apply sets edit mode, so a bearing that was applied is kept. In both modes focus then goes
    ''' back to the host window.
    ''' </summary>
    Private Sub dlgBearings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not (m_objShapePart Is Nothing) Then
            ' The page is captured before the shape reference is cleared below, because the focus
            ' step after it still needs the page.
            Dim objPage As Object = m_objShapePart.application.activepage
            If Not (m_bOnEdit) Then
                Try
                    Dim cSceneUtils As New ICAOCommon.SceneUtils
                    cSceneUtils.DeleteShape(m_objShapePart)
                    cSceneUtils = Nothing

                    ' The references are cleared so nothing keeps pointing at the deleted shape.
                    m_cCompToEdit = Nothing
                    m_cPlacement = Nothing
                    m_objShapePart = Nothing
                    m_cIZElement = Nothing

                    ' Resets the interactor after the shape is deleted, because the TriBall may
                    ' have been attached to the shape.
                    Utils.ResetInteractor(objPage)
                Catch ex As Exception
                    'Catch exception solo per ridontudanza di sicurezza
                End Try
            End If
            Try
                Dim hWnd As Integer = objPage.application.HWND
                ' Returns keyboard focus to the host window after the dialog closes.
                apiSetFocus(hWnd)

                ' When the TriBall toggle is on, the interactor is left as it is so positioning
                ' can continue after the dialog closes.
                If Not (ToggleTriBall.Checked) Then
                    Utils.ResetInteractor(objPage)
                End If
            Catch ex As Exception
                'Catch exception solo per ridontudanza di sicurezza
            End Try
        End If
    End Sub
#End Region

#Region "Click Events"
    ''' <summary>
    ''' Stores the toggle state immediately. Load reads it back with Val(...) &lt;&gt; 0.
    ''' </summary>
    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting("IronPROXT-Bearings", "Dialog", "TriBall", Val(ToggleTriBall.Checked))
    End Sub
    ''' <summary>
    ''' The component type is restored from the Tag of that family's drop button, so each tab
    ''' remembers its last chosen type. The normative list is then rebuilt for the new family and
    ''' type.
    ''' </summary>
    Private Sub TabTypes_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabTypes.SelectedIndexChanged
        m_iIDFamily = Val(TabTypes.TabPages(TabTypes.SelectedIndex).Tag)
        Select Case m_iIDFamily
            Case 0 'Bearing Ball
                m_iIDComponent = Val(dropBtnBall.Tag)
            Case 1 'Bearing Roller
                m_iIDComponent = Val(dropBtnRoller.Tag)
            Case 2 'Bearing Trust
                m_iIDComponent = Val(dropBtnThrust.Tag)
        End Select
        populateComboNormative()
    End Sub
    ''' <summary>
    ''' Radio events fired while the form is being built are ignored. On a check, the type's icon
    ''' and Tag are copied to the drop button, which is where tab switches and saveSettings read
    ''' them. The normative list is then refilled.
    ''' </summary>
    Private Sub OptBall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptBall1.CheckedChanged, OptBall2.CheckedChanged, OptBall3.CheckedChanged, OptBall4.CheckedChanged, OptBall5.CheckedChanged, OptBall6.CheckedChanged
        Dim objRadio As RadioButton = DirectCast(sender, RadioButton)
        If Not (objRadio.Created) Then Return
        '
        If (objRadio.Checked) Then
            m_iIDComponent = Val(objRadio.Tag)
            dropBtnBall.Appearance.Image = objRadio.Image
            dropBtnBall.Tag = objRadio.Tag
            populateComboNormative()
            Me.dropBtnBall.CloseUp()
        End If
    End Sub
    ''' <summary>
    ''' Same steps as the ball handler, for the roller drop button.
    ''' </summary>
    Private Sub OptRoller_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptRoller1.CheckedChanged, OptRoller2.CheckedChanged, OptRoller3.CheckedChanged, OptRoller4.CheckedChanged, OptRoller5.CheckedChanged, OptRoller6.CheckedChanged
        Dim objRadio As RadioButton = DirectCast(sender, RadioButton)
        If Not (objRadio.Created) Then Return
        '
        If (objRadio.Checked) Then
            m_iIDComponent = Val(objRadio.Tag)
            dropBtnRoller.Appearance.Image = objRadio.Image
            dropBtnRoller.Tag = objRadio.Tag
            populateComboNormative()
            Me.dropBtnRoller.CloseUp()
        End If
    End Sub
    ''' <summary>
    ''' Same steps as the ball handler, for the thrust drop button.
    ''' </summary>
    Private Sub OptThrust_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptThrust1.CheckedChanged, OptThrust2.CheckedChanged, OptThrust3.CheckedChanged, OptThrust4.CheckedChanged
        Dim objRadio As RadioButton = DirectCast(sender, RadioButton)
        If Not (objRadio.Created) Then Return
        '
        If (objRadio.Checked) Then
            m_iIDComponent = Val(objRadio.Tag)
            dropBtnThrust.Appearance.Image = objRadio.Image
            dropBtnThrust.Tag = objRadio.Tag
            populateComboNormative()
            Me.dropBtnThrust.CloseUp()
        End If
    End Sub
    ''' <summary>
    ''' Closing raises FormClosing, which deletes the shape if the bearing was never applied.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Needs m_cIZElement, which is set only after a component has been built or loaded.
    ''' </summary>
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim lic As New IPROMain.IPROLic(m_cIZElement.Application)
        ' The version is passed as major.minor.revision, for example "2.0.5".
        lic.showInformations(Utils.GetAppFolder() + "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        lic = Nothing
    End Sub
    ''' <summary>
    ''' A new standard changes the library folder, so the normative list is refilled and the INI
    ''' tooltip is updated to match.
    ''' </summary>
    Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged
        m_iIDNorma = Me.ComboNorma.SelectedIndex
        populateComboNormative()
        '
        Dim sPathData As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        ' Adds a trailing backslash so file names can be appended, for example "Data" becomes
        ' "Data\".
        If Not (sPathData.EndsWith("\")) Then sPathData = sPathData & "\"
        Dim sIniFile As String = Utils.GetLibraryINIFile(0)
        StatusLabel.ToolTipText = sPathData & sIniFile
        '
    End Sub
    ''' <summary>
    ''' The inner diameters are refilled before the automatic search runs, because the search
    ''' selects an entry from that list.
    ''' </summary>
    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged
        populateComboDiameterInt()
        '
        Dim cNormativeData As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        StatusLabel.Text = cNormativeData.Description
        ' When automatic sizing is on, the edge diameter is matched again against the new list.
        If (ToggleAuto.Visible = True) And (ToggleAuto.Checked = True) Then
            searchMisuraAuto()
        End If
        '
        Try
            Dim sPathData As String = Utils.GetLibraryDataFolder(m_iIDNorma)
            If Not (sPathData.EndsWith("\")) Then sPathData = sPathData & "\"
            Dim sPathComp As String = Utils.GetLibraryCompFolder(0)
            ' The leading backslash is removed so that joining the parts gives a single separator,
            ' for example "Data\" plus "\Comp" gives "Data\Comp\".
            If (sPathComp.StartsWith("\")) Then sPathComp = sPathComp.Substring(1)
            If Not (sPathComp.EndsWith("\")) Then sPathComp = sPathComp & "\"
            Dim sDatFile As String = sPathData & sPathComp & cNormativeData.FileDim
            Dim sIniFile As String = Utils.GetLibraryINIFile(0)
            StatusLabel.ToolTipText = sPathData & sIniFile
            ' The tooltip holds the full data-file path, which StatusLabelDatFile_Click then
            ' opens.
            StatusLabelDatFile.ToolTipText = sDatFile
        Catch ex As Exception
        End Try
        '
    End Sub
    ''' <summary>
    ''' Opens the data file in Notepad with elevation. A failure, such as the user declining the
    ''' elevation prompt, is swallowed.
    ''' </summary>
    Private Sub StatusLabelDatFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StatusLabelDatFile.Click
        If My.Computer.FileSystem.FileExists(StatusLabelDatFile.ToolTipText) Then
            Try
                ' Edit DATA file
                Dim proc As New System.Diagnostics.ProcessStartInfo("notepad.exe")
                proc.Arguments = StatusLabelDatFile.ToolTipText
                proc.Verb = "runas"
                System.Diagnostics.Process.Start(proc)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the INI path the same way as populateComboNormative and opens it elevated if the
    ''' file exists.
    ''' </summary>
    Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click
        Dim sPathData As String = ""
        sPathData = Utils.GetLibraryDataFolder(m_iIDNorma)
        If Not (sPathData.EndsWith("\")) Then sPathData = sPathData & "\"
        Dim sIniFile As String = Utils.GetLibraryINIFile(0)
        If My.Computer.FileSystem.FileExists(sPathData & sIniFile) Then
            Try
                ' Edit INI file
                Dim proc As New System.Diagnostics.ProcessStartInfo("notepad.exe")
                proc.Arguments = sPathData & sIniFile
                proc.Verb = "runas"
                System.Diagnostics.Process.Start(proc)
            Catch ex As Exception

            End Try
        End If
    End Sub



    ''' <summary>
    ''' The cascade has to run in this order: the outer list depends on the inner diameter, and the
    ''' code lookup needs both diameters.
    ''' </summary>
    Private Sub ComboDiamInt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDiamInt.SelectedIndexChanged
        populateComboDiameterExt()
        Me.txtCode.Text = GetCodeValue()
        populateGridTech()
    End Sub
    ''' <summary>
    ''' Only the code and the technical grid depend on the outer diameter.
    ''' </summary>
    Private Sub ComboDiamExt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDiamExt.SelectedIndexChanged
        Me.txtCode.Text = GetCodeValue()
        populateGridTech()
    End Sub
    Private Sub TogglePNPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TogglePNPrefix.CheckedChanged
        txtBOMPrefix.Enabled = TogglePNPrefix.Checked
    End Sub
    ''' <summary>
    ''' Part-number modes: 0 locks both the description and the part number, 1 unlocks both, 2
    ''' unlocks only the description, and 3 unlocks only the part number. Locked boxes are greyed.
    ''' </summary>
    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboPNMode.SelectedIndexChanged

        If ComboPNMode.SelectedIndex = 0 Then
            Me.txtDescr.Enabled = False
            Me.txtPN.Enabled = False
            Me.txtDescr.BackColor = Color.WhiteSmoke
            Me.txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then
            Me.txtDescr.Enabled = True
            Me.txtPN.Enabled = True
            Me.txtDescr.BackColor = Color.White
            Me.txtPN.BackColor = Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then
            Me.txtDescr.Enabled = True
            Me.txtPN.Enabled = False
            Me.txtDescr.BackColor = Color.White
            Me.txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then
            Me.txtDescr.Enabled = False
            Me.txtPN.Enabled = True
            Me.txtDescr.BackColor = Color.WhiteSmoke
            Me.txtPN.BackColor = Color.White
        End If

    End Sub
    ''' <summary>
    ''' Turning automatic sizing on searches again. Turning it off just unlocks the inner diameter
    ''' and keeps the current choice.
    ''' </summary>
    Private Sub ToggleAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAuto.CheckedChanged
        If (Me.ToggleAuto.Checked = True) Then
            searchMisuraAuto()
        Else
            '
            ComboDiamInt.Enabled = True
            '
        End If
    End Sub
    ''' <summary>
    ''' Apply runs first and sets edit mode, so the close that follows keeps the bearing.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        btnApply_Click(btnApply, New System.EventArgs())
        Me.Close()
    End Sub
    ''' <summary>
    ''' Edit mode is set after the update, so later applies compare against the component just built
    ''' and closing no longer deletes the shape.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        updateComponent()
        m_bOnEdit = True
        saveSettings()
    End Sub

#End Region

#Region "Grid Custom Data Editing Control"
    ''' <summary>
    ''' The cell being edited is kept in the combo's Tag, and typed text goes straight into that
    ''' cell unless the form is still loading.
    ''' </summary>
    Private Sub ComboCustomValues_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCustomValues.TextChanged
        If m_bOnInit Then Return
        '
        Dim oCell As System.Windows.Forms.DataGridViewCell = ComboCustomValues.Tag
        If Not (oCell Is Nothing) Then oCell.Value = ComboCustomValues.Text
    End Sub
    ''' <summary>
    ''' Same link as ComboCustomValues, but for the title column.
    ''' </summary>
    Private Sub ComboCustomTitles_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged
        If m_bOnInit Then Return
        '
        Dim oCell As System.Windows.Forms.DataGridViewCell = ComboCustomTitles.Tag
        If Not (oCell Is Nothing) Then oCell.Value = ComboCustomTitles.Text
    End Sub
    Private Sub GridCustomData_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridCustom.Leave
        GridCustom.ClearSelection()
    End Sub
    Private Sub GridCustomData_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridCustom.CellEnter
        If (m_bOnInit) Then Return

    End Sub
#End Region

#Region "Toggle Auto- Custom"
    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        'Necessario forzare il focus dell'applicazione
        Dim iHAppMain As Integer = m_objShapePart.application.HWND
        apiSetFocus(iHAppMain)
        'key to attivate MyselfTriBall
        'Questa cosa attiva in OnKeyDown della classe TriBall che è sottoscritta agli eventi fi IroNCAD
        apiPostMessage(iHAppMain, WM_KEYDOWN, Keys.F10, "")
    End Sub
#End Region

#Region "Grid Interface Basic Functions"
    ''' <summary>
    ''' Builds 25 fixed title/value rows of free text. Users cannot add rows, and updateComponent
    ''' copies these rows into the component's custom data.
    ''' </summary>
    Private Sub initGridCustom()
        'Sono campi stringa liberi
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

            'adding rows
            .Rows.Clear()
            .Rows.Add(25)

            'load first column with headers of custom data
            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE

            .ClearSelection()
            .Refresh()
        End With
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Four fixed rows of label, unit and value. Only the value column is filled later, by
    ''' PopulateGridTech, and the grid is read-only and disabled.
    ''' </summary>
    Private Sub initGridTech()
        With GridTech
            .ColumnCount = 3
            .ColumnHeadersVisible = False
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .Columns(1).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .EditMode = DataGridViewEditMode.EditProgrammatically

            'adding rows
            .Rows.Clear()
            .Rows.Add(4)

            'load first column with headers of custom data
            .Rows(0).Cells(0).Value = My.Resources.SN_TECH1
            .Rows(1).Cells(0).Value = My.Resources.SN_TECH2
            .Rows(2).Cells(0).Value = My.Resources.SN_TECH3
            .Rows(3).Cells(0).Value = My.Resources.SN_TECH4
            ' The first two rows are in newtons and the last two in revolutions per minute.
            .Rows(0).Cells(1).Value = "N"
            .Rows(1).Cells(1).Value = "N"
            .Rows(2).Cells(1).Value = "RPM"
            .Rows(3).Cells(1).Value = "RPM"

            .ClearSelection()
            .ReadOnly = True
            .Enabled = False
            .Refresh()
        End With
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Fills ComboNormative from the library INI, filtered by family and type, and selects the
    ''' first entry when any is found. When the selection changes, this runs the diameter cascade.
    ''' </summary>
    Private Sub populateComboNormative()
        Dim sPathData As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        Dim sIniFile As String = Utils.GetLibraryINIFile(0)
        If Not (sPathData.EndsWith("\")) Then sPathData = sPathData & "\"
        If (sIniFile.StartsWith("\")) Then sIniFile = sIniFile.Substring(1)
        Dim sFileINI As String = sPathData & sIniFile
        If DataUtils.populateComboNormative(sFileINI, m_iIDFamily, m_iIDComponent, ComboNormative) Then
            Me.ComboNormative.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the inner diameters from the dimension file and keeps the previous choice by prefix
    ''' match. For example, "25" is kept if the new list has it, and falls back to the first entry
    ''' if it does not. A short value such as "2" would match the first item starting with "2".
    ''' </summary>
    Private Sub populateComboDiameterInt()
        Dim sPathData As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        Dim sPathComp As String = Utils.GetLibraryCompFolder(0)
        If Not (sPathData.EndsWith("\")) Then sPathData = sPathData & "\"
        If (sPathComp.StartsWith("\")) Then sPathComp = sPathComp.Substring(1)
        If Not (sPathComp.EndsWith("\")) Then sPathComp = sPathComp & "\"
        Dim cNormativeData As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        Dim sDatFile As String = sPathData & sPathComp & cNormativeData.FileDim
        '
        Dim sSelItem As String = ""
        If (Not (ComboDiamInt.SelectedItem Is Nothing)) Then
            sSelItem = ComboDiamInt.SelectedItem.ToString
        End If
        If DataUtils.populateComboShaftDiameter(sDatFile, ComboDiamInt) Then
            If Not (sSelItem = "") Then
                Dim iIndex As Integer = ComboDiamInt.FindString(sSelItem)
                If iIndex < 0 Then
                    ComboDiamInt.SelectedIndex = 0
                Else
                    ComboDiamInt.SelectedIndex = iIndex
                End If
            Else
                ComboDiamInt.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' The outer diameters are filtered by the inner diameter selected now, so this must run after
    ''' that selection is made.
    ''' </summary>
    Private Sub populateComboDiameterExt()
        Dim sPathData As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        Dim sPathComp As String = Utils.GetLibraryCompFolder(0)
        If Not (sPathData.EndsWith("\")) Then sPathData = sPathData & "\"
        If (sPathComp.StartsWith("\")) Then sPathComp = sPathComp.Substring(1)
        If Not (sPathComp.EndsWith("\")) Then sPathComp = sPathComp & "\"
        Dim cNormativeData As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        Dim sDatFile As String = sPathData & sPathComp & cNormativeData.FileDim
        '
        Dim sSelItem As String = ""
        If (Not (ComboDiamExt.SelectedItem Is Nothing)) Then
            sSelItem = ComboDiamExt.SelectedItem.ToString
        End If
        If DataUtils.populateComboTorusDiameter(sDatFile, ComboDiamInt.SelectedItem, ComboDiamExt) Then
            If Not (sSelItem = "") Then
                Dim iIndex As Integer = ComboDiamExt.FindString(sSelItem)
                If iIndex < 0 Then
                    ComboDiamExt.SelectedIndex = 0
                Else
                    ComboDiamExt.SelectedIndex = iIndex
                End If
            Else
                ComboDiamExt.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up the bearing code for the selected inner and outer diameters. The outer index is
    ''' passed to the lookup as well.
    ''' </summary>
    Private Function GetCodeValue() As String
        'Utilizzo questo sistema con DB da file csv con ";"
        Dim sPathData As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        Dim sPathComp As String = Utils.GetLibraryCompFolder(0)
        If Not (sPathData.EndsWith("\")) Then sPathData = sPathData & "\"
        If (sPathComp.StartsWith("\")) Then sPathComp = sPathComp.Substring(1)
        If Not (sPathComp.EndsWith("\")) Then sPathComp = sPathComp & "\"
        Dim cNormativeData As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        Dim sDatFile As String = sPathData & sPathComp & cNormativeData.FileDim

        Return DataUtils.FindCodeUsingDiameters(sDatFile, ComboDiamInt.SelectedItem, ComboDiamExt.SelectedItem, ComboDiamExt.SelectedIndex)
    End Function
    ''' <summary>
    ''' The technical values are looked up by the code in txtCode, so GetCodeValue must have run
    ''' first.
    ''' </summary>
    Private Sub populateGridTech()
        Dim sPathData As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        Dim sPathComp As String = Utils.GetLibraryCompFolder(0)
        If Not (sPathData.EndsWith("\")) Then sPathData = sPathData & "\"
        If (sPathComp.StartsWith("\")) Then sPathComp = sPathComp.Substring(1)
        If Not (sPathComp.EndsWith("\")) Then sPathComp = sPathComp & "\"
        Dim cNormativeData As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        Dim sDatFile As String = sPathData & sPathComp & cNormativeData.FileDim
        '
        DataUtils.PopulateGridTech(sDatFile, Me.txtCode.Text, GridTech)
        GridTech.ClearSelection()
    End Sub
#End Region

#Region "Search for Auto Diameter Function"

    ''' <summary>
    ''' On a match the inner diameter is locked and the toggle checked. Without a match the first
    ''' diameter is selected and unlocked. Changing Checked runs ToggleAuto_CheckedChanged, which
    ''' can call this method once more.
    ''' </summary>
    Private Sub searchMisuraAuto()
        If (getMisuraAuto(True)) Then
            ComboDiamInt.Enabled = False
            ToggleAuto.Checked = True
        Else
            ComboDiamInt.SelectedIndex = 0
            ComboDiamInt.Enabled = True
            ToggleAuto.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Converts the placement edge diameter from page units into the data file's unit, rounds it to
    ''' 5 decimals, and asks the data file for the matching shaft diameter. The result must equal a
    ''' combo item exactly. For example, an edge of 1 inch against a millimetre file becomes 25.4.
    ''' </summary>
    Private Function getMisuraAuto(ByVal bMode As Boolean) As Boolean
        Dim sDiametroFound As String
        Dim sPathData As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        Dim sPathComp As String = Utils.GetLibraryCompFolder(0)
        If Not (sPathData.EndsWith("\")) Then sPathData = sPathData & "\"
        If (sPathComp.StartsWith("\")) Then sPathComp = sPathComp.Substring(1)
        If Not (sPathComp.EndsWith("\")) Then sPathComp = sPathComp & "\"
        Dim cNormativeData As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        Dim sDatFile As String = sPathData & sPathComp & cNormativeData.FileDim
        Dim eDBUnit As ICAOCommon.UnitUtils.ICUnit = DataUtils.GetUnitOfMeasure(sDatFile)
        '
        getMisuraAuto = False
        Dim dDim As Double = System.Math.Round(Utils.ConvertFromPageUnitToUnit(m_cPlacement.Page, m_cPlacement.EdgeDiameter, eDBUnit), 5)
        sDiametroFound = DataUtils.FindShaftDiameter(sDatFile, dDim, bMode)
        If Not (sDiametroFound = "") Then
            ' Exact match only: finding the text in the file is not enough, it must also be an
            ' item in the current list.
            Dim iIndex As Integer = Me.ComboDiamInt.FindStringExact(sDiametroFound)
            If Not (iIndex < 0) Then
                Me.ComboDiamInt.SelectedIndex = iIndex
                getMisuraAuto = True
            End If
        End If
    End Function
#End Region

#Region "Save and read settings and check for property changed"
    ''' <summary>
    ''' Each assignment can fire that control's handlers, so the order follows the cascade:
    ''' standard, family, types, then the list selections. A saved index beyond a list's length
    ''' throws, and the catch then leaves every later setting at its current value.
    ''' </summary>
    Private Sub getSettings()
        Try
            'Impostazioni comuni
            Me.ComboNorma.SelectedIndex = Val(GetSetting("IronPROXT-Bearings", "Bearings", "Norme", 0))
            Me.TabTypes.SelectedIndex = Val(GetSetting("IronPROXT-Bearings", "Bearings", "Family", 0))
            Me.dropBtnBall.Tag = GetSetting("IronPROXT-Bearings", "Bearings", "Component1", "1")
            ' The image index is the type Tag minus one, so a Tag of "3" shows image 2.
            Me.dropBtnBall.Appearance.Image = Val(Me.dropBtnBall.Tag) - 1
            Me.dropBtnRoller.Tag = GetSetting("IronPROXT-Bearings", "Bearings", "Component2", "1")
            Me.dropBtnRoller.Appearance.Image = Val(Me.dropBtnRoller.Tag) - 1
            Me.dropBtnThrust.Tag = GetSetting("IronPROXT-Bearings", "Bearings", "Component3", "1")
            Me.dropBtnThrust.Appearance.Image = Val(Me.dropBtnThrust.Tag) - 1
            Me.m_iIDComponent = CInt(GetSetting("IronPROXT-Bearings", "Bearings", "ComponentAct", "1"))

            Me.ToggleDetailed1.Checked = Val(GetSetting("IronPROXT-Bearings", "Bearings", "Detailed1", 0)) <> 0
            Me.ToggleDetailed2.Checked = Val(GetSetting("IronPROXT-Bearings", "Bearings", "Detailed2", 0)) <> 0
            Me.ToggleDetailed3.Checked = Val(GetSetting("IronPROXT-Bearings", "Bearings", "Detailed3", 0)) <> 0

            ' Restored as plain indices, so they only make sense for the same list content as when
            ' they were saved.
            Me.ComboNormative.SelectedIndex = Val(GetSetting("IronPROXT-Bearings", "Bearings", "IDNormative", 0))
            Me.ComboDiamInt.SelectedIndex = Val(GetSetting("IronPROXT-Bearings", "Bearings", "IDDiamInt", 0))
            Me.ComboDiamExt.SelectedIndex = Val(GetSetting("IronPROXT-Bearings", "Bearings", "IDDiamExt", 0))

            Me.TogglePNPrefix.Checked = Val(GetSetting("IronPROXT-Bearings", "Bearings", "AddPrefix", 0)) <> 0
            Me.ToggleBOM.Checked = Val(GetSetting("IronPROXT-Bearings", "Bearings", "AddToBOM", 1)) <> 0
            Me.ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-Bearings", "Bearings", "PNMode", 0))
            Me.txtBOMPrefix.Text = GetSetting("IronPROXT-Bearings", "Bearings", "PNPrefix", "")
            Me.ComboPartName.SelectedIndex = GetSetting("IronPROXT-Bearings", "Bearings", "SetPartNameMode", 0)

            Me.ToggleAuthored.Checked = GetSetting("IronPROXT-Bearings", "Bearings", "AuthoredState", 1)
            Me.ComboShapeType.SelectedIndex = Val(GetSetting("IronPROXT-Bearings", "Bearings", "ShapeType", 0))

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same keys as getSettings. Booleans go through CInt, so True is stored as -1, and
    ''' reading back with &lt;&gt; 0 turns it into true again.
    ''' </summary>
    Private Sub saveSettings()
        Try
            SaveSetting("IronPROXT-Bearings", "Dialog", "Top", Me.Top)
            SaveSetting("IronPROXT-Bearings", "Dialog", "Left", Me.Left)
            '
            SaveSetting("IronPROXT-Bearings", "Bearings", "Norme", Me.ComboNorma.SelectedIndex)
            SaveSetting("IronPROXT-Bearings", "Bearings", "Family", m_iIDFamily)

            SaveSetting("IronPROXT-Bearings", "Bearings", "ComponentAct", m_iIDComponent)
            SaveSetting("IronPROXT-Bearings", "Bearings", "IDNormative", Me.ComboNormative.SelectedIndex)
            SaveSetting("IronPROXT-Bearings", "Bearings", "Component1", Me.dropBtnBall.Tag)
            SaveSetting("IronPROXT-Bearings", "Bearings", "Component2", Me.dropBtnRoller.Tag)
            SaveSetting("IronPROXT-Bearings", "Bearings", "Component3", Me.dropBtnThrust.Tag)
            '
            SaveSetting("IronPROXT-Bearings", "Bearings", "Detailed1", CInt(Me.ToggleDetailed1.Checked))
            SaveSetting("IronPROXT-Bearings", "Bearings", "Detailed2", CInt(Me.ToggleDetailed2.Checked))
            SaveSetting("IronPROXT-Bearings", "Bearings", "Detailed3", CInt(Me.ToggleDetailed3.Checked))

            SaveSetting("IronPROXT-Bearings", "Bearings", "IDDiamInt", Me.ComboDiamInt.SelectedIndex)
            SaveSetting("IronPROXT-Bearings", "Bearings", "IDDiamExt", Me.ComboDiamExt.SelectedIndex)
            '
            SaveSetting("IronPROXT-Bearings", "Bearings", "AddPrefix", CInt(Me.TogglePNPrefix.Checked))
            SaveSetting("IronPROXT-Bearings", "Bearings", "AddToBOM", CInt(Me.ToggleBOM.Checked))
            SaveSetting("IronPROXT-Bearings", "Bearings", "PNMode", Me.ComboPNMode.SelectedIndex)
            SaveSetting("IronPROXT-Bearings", "Bearings", "PNPrefix", Me.txtBOMPrefix.Text)

            SaveSetting("IronPROXT-Bearings", "Bearings", "SetPartNameMode", Me.ComboPartName.SelectedIndex)
            SaveSetting("IronPROXT-Bearings", "Bearings", "ShapeType", Me.ComboShapeType.SelectedIndex)
            SaveSetting("IronPROXT-Bearings", "Bearings", "AuthoredState", CInt(Me.ToggleAuthored.Checked))

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns 1 to rebuild the geometry, 2 to refresh only BOM and custom data, or 0 when nothing
    ''' changed. The geometry checks run first, so any of them wins over BOM changes. Without a
    ''' shape or component the result is always 1.
    ''' </summary>
    Private Function GetUpdateMode() As Integer
        'Default is 1 because recreate bearing.
        If (m_objShapePart Is Nothing) Then Return 1
        If (m_cCompToEdit Is Nothing) Then Return 1

        Dim bNewDetailedMode As Boolean
        Select Case m_iIDFamily
            Case 0 'ball
                bNewDetailedMode = Me.ToggleDetailed1.Checked
            Case 1 ' roll
                bNewDetailedMode = Me.ToggleDetailed2.Checked
            Case 2 'trust
                bNewDetailedMode = Me.ToggleDetailed3.Checked
        End Select

        Dim cNormativeData As NormativeData
        Dim sFileComp As String

        'Se passo al tipo dettagliato devo rigenerare
        If (m_cCompToEdit.isfulldetailed <> bNewDetailedMode) Then Return 1

        'Se cambia tipo di shape type ricreo
        If (m_cCompToEdit.ShapeType <> Me.ComboShapeType.SelectedIndex) Then Return 1

        'Se cambia normativa.
        cNormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        ' The normative's dimension file is compared with the file stored on the component.
        sFileComp = cNormativeData.FileDim
        If (m_cCompToEdit.IDNormativa <> m_iIDNorma) Then Return 1

        'Se cambiano qualcosa del componente lo ricreo
        If (m_cCompToEdit.IDTypeComponent <> m_iIDComponent) Then Return 1
        If (m_cCompToEdit.FileData <> sFileComp) Then Return 1
        If (m_cCompToEdit.Code <> Me.txtCode.Text) Then Return 1
        If (m_cCompToEdit.Normative <> cNormativeData.Name) Then Return 1
        ' A different material file needs only a data update, not new geometry.
        If (m_cCompToEdit.FileMaterial <> cNormativeData.FileMat) Then Return 2

        'Se cambiano qualcosa delle impostazioni basic devo solo updatare
        'Dati DB PN / BOM 
        If (m_cCompToEdit.AddPrefixTOPartNumber <> TogglePNPrefix.Checked) Then Return 2
        If (m_cCompToEdit.AddToBOM <> ToggleBOM.Checked) Then Return 2
        If (m_cCompToEdit.PartNumberAuto <> Me.ComboPNMode.SelectedIndex) Then Return 2
        If (m_cCompToEdit.PartNumber <> Me.txtPN.Text) Then Return 2
        If (m_cCompToEdit.Description <> Me.txtDescr.Text) Then Return 2
        If (m_cCompToEdit.PrefixPartNumber <> Me.txtBOMPrefix.Text) Then Return 2
        If (m_cCompToEdit.PartNameMode <> Me.ComboPartName.SelectedIndex) Then Return 2
        If (m_cCompToEdit.authoredstate <> Me.ToggleAuthored.Checked) Then Return 2

        'Se cambiano qualcosa delle impostazioni custom devo solo uptare
        '*********** GRID  CUSTOM DATA *********************
        Dim tCusData() As tCustomData = m_cCompToEdit.CustomData()
        ' When the grid has more rows than the stored array, the data counts as changed. Otherwise
        ' each row's title and value are compared in order.
        If Not (tCusData Is Nothing) Then
            If (GridCustom.Rows.Count > tCusData.Length) Then Return 2
            For iRowIndexGrid As Integer = 0 To GridCustom.Rows.Count - 1
                If (GridCustom.Rows(iRowIndexGrid).Cells(0).Value <> tCusData(iRowIndexGrid).strTitle) Or
                    (GridCustom.Rows(iRowIndexGrid).Cells(1).Value <> tCusData(iRowIndexGrid).strValue) Then
                    Return 2
                End If
            Next
        End If

        'E` tutto identico al componente in edit non cambiato nulla.
        Return 0
    End Function
    ''' <summary>
    ''' Builds a fresh component object from the controls, then creates, rebuilds or only updates
    ''' BOM data, as GetUpdateMode says. It then writes the resulting description, part number and
    ''' custom data back into the controls, and the new object replaces m_cCompToEdit.
    ''' </summary>
    Private Sub updateComponent()
        Dim iUpdMode As Integer = GetUpdateMode()

        If (iUpdMode = 0) Then Exit Sub

        Dim cNormativeData As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        Dim sFileComp As String = cNormativeData.FileDim
        Dim objComp As Object
        Dim bDetailed As Boolean
        '
        objComp = Nothing
        ' The family chooses the bearing class and which detailed toggle applies. Any other value
        ' leaves objComp as Nothing and the method does nothing.
        Select Case m_iIDFamily
            Case 0
                objComp = New IPBallBearing()
                bDetailed = Me.ToggleDetailed1.Checked
            Case 1
                objComp = New IPRollerBearing
                bDetailed = Me.ToggleDetailed2.Checked
            Case 2
                objComp = New IPThrustBearing
                bDetailed = Me.ToggleDetailed3.Checked
        End Select

        '
        If Not (objComp Is Nothing) Then
            objComp.IDNormativa = m_iIDNorma
            objComp.IDTypeComponent = m_iIDComponent
            objComp.FileData = sFileComp
            objComp.FileMaterial = cNormativeData.FileMat
            objComp.AddPrefixTOPartNumber = TogglePNPrefix.Checked
            objComp.AddToBOM = ToggleBOM.Checked
            objComp.Code = Me.txtCode.Text
            objComp.PartNumberAuto = Me.ComboPNMode.SelectedIndex
            objComp.isfulldetailed = bDetailed
            objComp.Normative = cNormativeData.Name
            objComp.NormativeDescription = cNormativeData.Description
            objComp.PartNumber = Me.txtPN.Text
            objComp.Description = Me.txtDescr.Text
            objComp.PrefixPartNumber = Me.txtBOMPrefix.Text
            objComp.authoredstate = ToggleAuthored.Checked
            objComp.ShapeType = Me.ComboShapeType.SelectedIndex

            'HO RICREATO IL COMPONENTE E LO POPOLO
            If Not (m_bOnEdit) Then
                ' Reusing the unique ID of the existing shape ties the new component object to
                ' that shape rather than to a new one.
                If Not m_objShapePart Is Nothing Then
                    objComp.CompUniqueID = Utils.GetUniqueIDOfComponent(m_objShapePart)
                End If
            Else
                objComp.CompUniqueID = Utils.GetUniqueIDOfComponent(m_objShapePart)
            End If

            objComp.PartNameMode = Me.ComboPartName.SelectedIndex

            '*********** GRID  CUSTOM DATA *********************
            Dim tCusData() As tCustomData = New tCustomData(GridCustom.Rows.Count) {}
            If Not (tCusData Is Nothing) Then
                For iRowIndexGrid As Integer = 0 To GridCustom.Rows.Count - 1
                    tCusData(iRowIndexGrid).strTitle = GridCustom.Rows(iRowIndexGrid).Cells(0).Value
                    tCusData(iRowIndexGrid).strValue = GridCustom.Rows(iRowIndexGrid).Cells(1).Value
                Next
            End If
            objComp.CustomData = tCusData

            '*********** PARTE PER SHAPE *********************
            '
            If m_objShapePart Is Nothing Then
                'Crea Componente e Lo piazzo
                m_objShapePart = objComp.Create(m_cPlacement.Parent)
                '
                If Not (m_objShapePart Is Nothing) Then
                    ' Position and rotation are applied only if Create returned a shape.
                    Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
                    Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
                End If
            Else
                ' Mode 1 rebuilds the geometry inside the same shape, so its place in the scene is
                ' kept.
                If (iUpdMode = 1) Then
                    'devo ricreare lo shape nello stesso punto
                    objComp.CreateComponents(m_objShapePart)
                Else 'update Mode =2
                    'Aggiorno solo i dati di custom e di BOM (nome e pn) 
                    objComp.setBOMInformations(m_objShapePart)
                End If
            End If
            ' Refreshed after every build so btnInfo_Click uses the current element.
            m_cIZElement = CType(objComp.IZElementPart, interop.ICApiIronCAD.IZElement)
            '
            txtDescr.Text = objComp.Description
            txtPN.Text = objComp.PartNumber

            Dim aActualCustomTextData() As tCustomData = objComp.CustomData()
            '
            If Not (aActualCustomTextData Is Nothing) Then
                For iTableIndex As Integer = 0 To aActualCustomTextData.Length - 1
                    If (aActualCustomTextData(iTableIndex).strTitle <> "") And
                     (aActualCustomTextData(iTableIndex).strValue <> "") Then
                        ' When the index reaches the last grid row, five more rows are added. For
                        ' example, with 25 rows an index of 24 grows the grid to 30 rows.
                        If (iTableIndex >= (GridCustom.RowCount - 1)) Then GridCustom.Rows.Add(5)
                        GridCustom.Rows(iTableIndex).Cells(0).Value = aActualCustomTextData(iTableIndex).strTitle
                        GridCustom.Rows(iTableIndex).Cells(1).Value = aActualCustomTextData(iTableIndex).strValue
                    End If
                Next
            End If
            ' Redraws the page so the changed bearing appears at once.
            m_objShapePart.page.update()

            m_cCompToEdit = Nothing
            m_cCompToEdit = objComp

            objComp = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The reverse of updateComponent: the family comes from the shape, and every control is set
    ''' from m_cCompToEdit. Standards and lists are refreshed before their selections are restored,
    ''' because each selection must exist in the freshly filled list.
    ''' </summary>
    Private Sub updateDialog()
        Dim objComp As Object
        Dim iTypeComp As Integer = Utils.GetFamilyOfComponent(m_objShapePart)
        '
        Select Case iTypeComp
            Case 0 'ball
                objComp = CType(m_cCompToEdit, IPBallBearing)
                m_iIDComponent = objComp.IDTypeComponent
                dropBtnBall.Tag = m_iIDComponent
                dropBtnBall.Appearance.Image = m_iIDComponent - 1
                ToggleDetailed1.Checked = objComp.isfulldetailed
            Case 1 ' roller
                objComp = CType(m_cCompToEdit, IPRollerBearing)
                m_iIDComponent = objComp.IDTypeComponent
                dropBtnRoller.Tag = m_iIDComponent
                dropBtnRoller.Appearance.Image = m_iIDComponent - 1
                ToggleDetailed2.Checked = objComp.isfulldetailed
            Case 2 'trust
                objComp = CType(m_cCompToEdit, IPThrustBearing)
                m_iIDComponent = objComp.IDTypeComponent
                dropBtnThrust.Tag = m_iIDComponent
                dropBtnThrust.Appearance.Image = m_iIDComponent - 1
                ToggleDetailed3.Checked = objComp.isfulldetailed

            ' An unknown family leaves every control unchanged.
            Case Else
                objComp = Nothing
        End Select

        If Not (objComp Is Nothing) Then
            ComboPartName.SelectedIndex = objComp.PartNameMode
            m_iIDNorma = objComp.IDNormativa
            ' Setting the tab runs TabTypes_TabIndexChanged, which sets m_iIDFamily and rebuilds
            ' the normative list.
            TabTypes.SelectedIndex = iTypeComp
            populateComboNormative()
            ComboNormative_SelectedIndexChanged(Nothing, Nothing)

            ' The stored normative is found by its exact name. If it is not found, the first entry
            ' stays selected.
            Dim ind As Integer = ComboNormative.FindStringExact(objComp.Normative)
            If Not (ind < 0) Then ComboNormative.SelectedIndex = ind

            Me.txtCode.Text = objComp.Code

            ' A decimal comma is turned into a dot to match the list text, for example 12,5
            ' becomes "12.5". The match is by prefix.
            ind = ComboDiamInt.FindString(objComp.DiameterInternal.ToString().Replace(",", "."))
            If Not (ind < 0) Then ComboDiamInt.SelectedIndex = ind

            ind = ComboDiamExt.FindString(objComp.Diameterexternal.ToString().Replace(",", "."))
            If Not (ind < 0) Then ComboDiamExt.SelectedIndex = ind

            TogglePNPrefix.Checked = objComp.AddPrefixTOPartNumber()
            ToggleBOM.Checked = objComp.AddToBOM()
            ComboPNMode.SelectedIndex = objComp.PartNumberAuto()
            ComboShapeType.SelectedIndex = objComp.ShapeType()
            txtBOMPrefix.Text = objComp.PrefixPartNumber()
            txtDescr.Text = objComp.Description()
            txtPN.Text = objComp.PartNumber()

            m_cIZElement = objComp.IZElementPart
            Me.ToggleAuthored.Checked = objComp.authoredstate

            '*********** GRID  CUSTOM DATA *********************
            Dim objData() As tCustomData = objComp.CustomData()
            '
            If Not (objData Is Nothing) Then
                For i As Integer = 0 To objData.Length - 1
                    ' Only pairs with both a title and a value are written, each into the grid row
                    ' with the same index.
                    If ((objData(i).strTitle <> "") And (objData(i).strValue <> "")) Then
                        GridCustom.Rows(i).Cells(0).Value = objData(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = objData(i).strValue
                    End If
                Next
            End If

        End If
    End Sub
#End Region

End Class
