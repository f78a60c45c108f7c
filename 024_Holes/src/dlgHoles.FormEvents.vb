' Event handlers for the hole dialog, which places or edits a hole shape in a CAD scene. Load
' finds the part under the hole, fills every combo for the current unit, then either loads an
' existing hole for editing or applies saved settings and builds a new one. Shared fields carry
' state between handlers: m_objShapeHole is the hole being worked on, m_bOnInit makes the tree
' selection handler return early while controls are filled, and m_bOnEdit decides whether
' FormClosing deletes the hole. Tab, hole-type and toggle handlers enable or hide dependent
' controls and call each other directly to resync the dialog. CalcCounterDepth and CalcCounterDiam
' derive one countersink dimension from the other through the counter angle.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.math
Imports Infragistics.Win.UltraWinTree
Imports IronCADCOMInterop

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

    Private Sub dlgHoles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim oSceneUtils As New ICAOCommon.SceneUtils
        Dim iIndex As Integer
        Dim oPart As Object
        Dim oICUnit As ICAOCommon.UnitUtils
        Dim dblUnitsPerInch As Double


        ' Any nonzero stored value checks the toggle, and the default of 1 leaves it checked the
        ' first time the dialog opens.
        ToggleTriBall.Checked = Val(GetSetting("IronPROXT-Holes", "Dialog", "TriBall", 1))
        Me.Top = Val(GetSetting("IronPROXT-Holes", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-Holes", "Dialog", "Left", Me.Left))


        ' A saved position can fall outside the current screens, so it is pulled back inside the
        ' bounds of all screens together.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y


        Try


            ' The tree shape that matches the hole is looked up among the page's child shapes;
            ' when none is found Load returns at once, before any combo is filled or any flag is
            ' set.
            oPart = Utils.XFormShapeToTreeShape(m_objShapeHole.application.activePage.shape.ChildShapes, m_objShapeHole)
            If oPart Is Nothing Then Exit Sub

            ' The part to drill is the instance shape of the parent of that tree shape; the page
            ' is kept for unit conversion and for the guards in the Activated and MouseEnter
            ' handlers.
            m_objPartToDrill = oPart.parent.instanceshape
            m_objPage = m_objShapeHole.application.activepage

            m_iPrecision = m_objShapeHole.application.DialogPrecision
            ' Only a new hole on a custom steel part is shifted along the third axis, by 0.0001
            ' meters converted to document units; an edited hole is left where it is.
            If isAnIronPROCustomSteel(m_objPartToDrill) Then
                If Not m_bOnEdit Then
                    oICUnit = New ICAOCommon.UnitUtils
                    dblUnitsPerInch = oICUnit.ConvertUnits(m_objPage, 0.0001, ICAOCommon.UnitUtils.ICUnit.Meter, ICAOCommon.UnitUtils.ICUnit.Document)
                    m_objShapeHole.shift(0, 0, dblUnitsPerInch)
                End If
            End If


            ' The through height is measured on the hole shape and then converted to the dialog
            ' unit into m_dblLungPartUOM, which ToggleThrough uses as the through length. Any
            ' exception in these steps is swallowed and loading goes on.
            m_dblLungPart = GetThroughHoleHeight(m_objShapeHole)



            ConvertLenPartToUOM()

        Catch ex As Exception

        End Try

        ' m_bOnInit stays True while the combos and the tree are filled, so
        ' TreeViewHoles_AfterSelect does nothing during that time.
        m_bOnInit = True
        m_bOnStartup = True

        ' The unit index must be set before the populate calls, because each of them fills its
        ' list for that unit; 1 is the inch unit, in which pitch is shown per inch.
        ComboUOM.SelectedIndex = GetSetting("IronPROXT-Holes", "Holes", "UOM", 0)


        'popolo i combo per i fori
        populateDiameterCombo(ComboSTDDim, ComboUOM.SelectedIndex)
        populateLenghtCombo(ComboLength, ComboUOM.SelectedIndex)

        'popolo combo per gas
        populateDiameterGas(comboGasDim, ComboUOM.SelectedIndex)

        'popolo combo per i DC
        populateCBoreDiam(ComboCounterDiameter, OptHoleCSink.Checked, ComboUOM.SelectedIndex)
        populateCBoreLen(ComboCounterDepth, ComboUOM.SelectedIndex)
        populateCounterAngle(ComboCounterAngle)

        'popolo combo filo foro
        populateComboSettings(ComboSettings, ComboUOM.SelectedIndex)


        'popolo combo parti trapanate
        ComboDrillParts.Items.Add(My.Resources.MSG_AllParts)
        ' Index 0 is the all-parts entry and indices 1 to 10 are the counts; Str gives a leading
        ' space for positive numbers, so the entries read " 1" to " 10".
        For iIndex = 1 To 10
            ComboDrillParts.Items.Add(Str(iIndex))
        Next

        ComboPitch.Items.Clear()
        ComboPitch.Items.Add(My.Resources.MSG_FinePitch)
        ComboPitch.Items.Add(My.Resources.MSG_ThickPitch)
        ComboBottomAngle.SelectedIndex = 1
        ComboTaperAngle.SelectedIndex = 0

        ' The tolerance list depends on the unit and may be empty, so the first entry is selected
        ' only when one exists.
        getTollLabels(ComboToll, ComboUOM.SelectedIndex)
        If ComboToll.Items.Count > 0 Then ComboToll.SelectedIndex = 0

        ComboCounterAngle.SelectedIndex = 0
        ComboDrillParts.SelectedIndex = 0

        populateTreeViewHoles()

        If m_bOnEdit Then
            'USI DA EDIT APRI OPZIONI PER MODIFICA...
            Dim oIndexHoleType As Integer
            ' getHoleType gives 1 to 4 for simple, counterbore, countersink and counterdrill; any
            ' other value leaves the controls as they were populated.
            oIndexHoleType = getHoleType(m_objShapeHole)
            ' Held True while the edit routines set controls, so handlers they trigger see the
            ' dialog as initialising.
            m_bOnInit = True
            Select Case oIndexHoleType
                Case 1 'Simple
                    initEditHoleSimple()
                Case 2 'CBore
                    initEditHoleCBore()
                Case 3 'C sink
                    initEditHoleCsink()
                Case 4 'C Drill
                    initEditHoleCDrill()
            End Select
            ' A plain mm hole proposes the coarse pitch for the Thread tab, as a new hole does.
            If TabType.SelectedIndex = 0 And ComboUOM.SelectedIndex = 0 Then ComboPitch.SelectedIndex = 1

            UpdateDialogSize()
            ' An edited hole cannot be spread across several parts, so the drill-parts controls
            ' are hidden.
            ToggleDrillParts.Visible = False
            ComboDrillParts.Visible = False
            lblDrillParts.Visible = False

            'CBORE
            ErrCBore.SetError(Me.ComboCounterDiameter, "")
            ErrCBore.SetError(Me.ComboCounterDepth, "")
            ErrCBore.SetError(Me.ComboCounterAngle, "")

            UpdateLabelRealDiameter()

            m_bOnInit = False

        Else

            ' Cleared before getSettings, so handlers triggered by the loaded settings run
            ' normally.
            m_bOnInit = False

            'Leggiamo le impostazioni correnti e le mettiamo nei vari control
            'Se le dimensioni in inch ATTENZIONE CHE L'UOM è DI TUTTA L'APPLICAZIONE!

            getSettings()


            ' impongo sempre ve thix
            If ComboPitch.Items.Count > 1 Then ComboPitch.SelectedIndex = 1

            ' The callout-P toggle starts cleared and disabled, and the callout handler is called
            ' with Nothing to bring the callout controls in line with it.
            toggleCalloutP.Checked = False
            toggleCalloutP.Enabled = False
            ToggleCallout_CheckedChanged(Nothing, Nothing)

            If ComboUOM.SelectedIndex = 1 Then
                Try
                    ' In the inch unit the selected pitch entry is read as a count per inch and
                    ' its reciprocal, rounded to 4 places, becomes the pitch: 20 gives 0.05.
                    If ComboPitch.SelectedItem IsNot Nothing Then txtPitch.Text = Math.Round(1 / (Val(ComboPitch.SelectedItem)), 4)
                Catch exErr As Exception

                End Try
            End If
            ' Called with sender Nothing, the handler matches no option, so it only resizes the
            ' dialog and, in inches, clears the counter error markers.
            OptHoleType_CheckedChanged(Nothing, Nothing)

            If Not OptHoleSimple.Checked Then
                If Not ToggleLoadStandardAuto.Checked Then

                Else
                    ' For a hole with a head, the counterbore settings are loaded only when
                    ' automatic standard loading is on.
                    LoadCBoreSettings()
                End If
            End If

            m_bOnStartup = False
            ' UpdateHole runs only after every control has been filled from the saved settings.
            UpdateHole()

            SelectShapeInScene(m_objShapeHole)

        End If

        ' Cleared on both paths, including the edit path, which never clears it earlier.
        m_bOnStartup = False

        oSceneUtils = Nothing

        ' With an expired license the settings group is hidden, the expiry panel takes its place
        ' and the application name replaces the %s in the message.
        If m_bLicenseExpired Then
            GroupSettings.Visible = False

            PanelLicExpired.Left = 0
            PanelLicExpired.Visible = True
            btnBigDialog.Enabled = False
            btnTriBall.Enabled = False
            Dim sIronAppName As String = "IronPROXT"
            If IsICMechanical() Then
                sIronAppName = "IronCAD-Mechanical"
            ElseIf IsICVellavik() Then
                sIronAppName = "IC-Vellavik"
            End If
            lblLicExpired.Text = lblLicExpired.Text.Replace("%s", sIronAppName)

        ElseIf Not m_bOnEdit Then
            ' A new hole with a valid license starts with the TriBall action, as if its button
            ' were clicked.
            btnTriBall_Click(Nothing, Nothing)
        End If

        StatusLabel.Text = ""

    End Sub

    Private Sub dlgHoles_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim oSceneUtils As ICAOCommon.SceneUtils
        Dim oPage As Object
        Dim objApp As Object
        Dim iHwnd As Integer

        ' When the hole is already gone there is nothing to delete or refocus.
        If m_objShapeHole Is Nothing Then Exit Sub

        ' The page is read before the hole reference can be cleared, because refocusing below
        ' needs it.
        oPage = m_objShapeHole.page

        ' While m_bOnEdit is False the hole is treated as unconfirmed and is suppressed and
        ' deleted; choosing a hole in the tree sets m_bOnEdit and stops this deletion.
        If Not m_bOnEdit Then
            ' cancello TUTTO
            If m_objShapeHole IsNot Nothing Then
                Try
                    oSceneUtils = New ICAOCommon.SceneUtils
                    m_objShapeHole.suppressed = True
                    oSceneUtils.DeleteShape(m_objShapeHole)

                    m_objShapeHole = Nothing
                    oSceneUtils = Nothing
                    ResetInteractor(oPage)
                Catch ex As Exception
                End Try
            End If

        End If


        Try
            ' Focus goes back to the application window; the interactor is reset unless the
            ' TriBall toggle is checked, so on the new-hole path it can be reset twice.
            objApp = oPage.application
            iHwnd = objApp.HWND
            apiSetFocus(iHwnd)
            If Not ToggleTriBall.Checked Then
                ResetInteractor(oPage)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub dlgHoles_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If m_objShapeHole Is Nothing Then Exit Sub
        If m_objPage Is Nothing Then Exit Sub

        Dim vOneInch As Object
        Dim bOneInch As Boolean = True

        Dim iPrevSelectedIndex As Integer

        Dim vInitElev As Object
        Dim bVInitElev As Boolean
        Dim bToggleSuppress As Boolean


        Dim bDimsExpr As Boolean

        Dim iCurrentMouseDownCount As Integer

    End Sub

    ''' <summary>
    ''' Runs when the pointer enters the form or the OK or Apply button.
    ''' </summary>
    Private Sub dlgHoles_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, btnOk.MouseEnter, btnApply.MouseEnter
        If m_objShapeHole Is Nothing Then Exit Sub
        If m_objPage Is Nothing Then Exit Sub
        Try

            If m_bOnEdit Then
                If m_objShapeHole IsNot Nothing Then
                    ' In edit mode an empty scene selection is replaced by the hole, keeping the
                    ' hole selected in the scene; errors from the scene calls are ignored.
                    If m_objPage.SelectedItems(EyeSelectedItemsTypes.eyeAllSelectedItems).Count = 0 Then
                        SelectShapeInScene(m_objShapeHole)
                    End If
                End If
            End If


        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting("IronPROXT-Holes", "Dialog", "TriBall", Val(ToggleTriBall.Checked))

    End Sub


    Private Sub TreeViewHoles_AfterSelect(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeViewHoles.AfterSelect
        ' Selection changes made while controls are being filled are ignored.
        If m_bOnInit Then Exit Sub
        ' A call with e set to Nothing, as from the key handler, counts as a selection.
        If e Is Nothing OrElse e.NewSelections.Count > 0 Then
            SelectHoleUsingNode()
            ' From here on the dialog edits an existing hole, which also keeps FormClosing from
            ' deleting it.
            m_bOnEdit = True
        End If

    End Sub

    Private Sub TreeViewHoles_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeViewHoles.KeyDown
        Dim oSceneUtils As New ICAOCommon.SceneUtils

        ' Delete or Backspace removes the current hole only while the tree lists more than one
        ' hole, so the last one cannot be removed here.
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
            If Me.TreeViewHoles.Nodes.Count > 1 Then

                oSceneUtils.DeleteShape(m_objShapeHole)


                populateTreeViewHoles()

                If Me.TreeViewHoles.Nodes.Count > 0 Then
                    ' After the tree is rebuilt the last node is selected and loaded through the
                    ' selection handler.
                    Me.TreeViewHoles.Nodes(Me.TreeViewHoles.Nodes.Count - 1).Selected = True
                    TreeViewHoles_AfterSelect(Me.TreeViewHoles, Nothing)
                End If

            End If
        End If
        oSceneUtils = Nothing
    End Sub

    Private Sub btnBigDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBigDialog.Click
        PanelTreeView.Location = New Point(0, 0)
        ' The tree panel spans the form height minus the status strip and a 30-pixel margin, and
        ' the tree fills the panel below its own top offset.
        PanelTreeView.Height = Me.Height - StatusStrip.Height - 30

        TreeViewHoles.Height = PanelTreeView.Height - TreeViewHoles.Location.Y

        PanelHole.Location = New Point(PanelTreeView.Size.Width + 5, 0)
        PanelTreeView.Visible = True
        ' The form widens to fit the tree panel, a 5-pixel gap and the hole panel side by side.
        Me.Width = PanelTreeView.Size.Width + PanelHole.Size.Width + 5

        btnBigDialog.Visible = False
    End Sub

    Private Sub btnReduceDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReduceDialog.Click
        PanelTreeView.Visible = False
        PanelHole.Location = New Point(0, 0)
        Me.Width = PanelHole.Size.Width + 5

        btnBigDialog.Visible = True

        ' The scene selection is cleared and then set to the hole alone.
        m_objShapeHole.Page.ClearSelectedItems()

        SelectShapeInScene(m_objShapeHole)
    End Sub

    Private Sub ClickOnTypeTab(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabType.SelectedIndexChanged

        UpdateDialogIcons()

        UpdateDialogSize()

        ' Held True while the diameter lists are rebuilt for the chosen tab.
        m_bOnInit = True

        If TabType.SelectedIndex = 0 Then 'Se è standard

            ComboPitch.Visible = False
            If ToggleToll.Checked Then
                ComboToll.Visible = True
            End If
            lblDiam.Text = "d"

            ' Commas become periods because Val reads only a period as the decimal mark; the typed
            ' diameter is saved before the list is rebuilt and written back afterwards, so
            ' switching tabs keeps it.
            Dim dblStdDim As Double = Val(ComboSTDDim.Text.Replace(",", "."))

            ' popolo i combo per i fori
            populateDiameterCombo(ComboSTDDim, ComboUOM.SelectedIndex)

            populateDiameterGas(comboGasDim, ComboUOM.SelectedIndex)
            ComboSTDDim.Text = Trim(Str(dblStdDim))

            ' Called again so the gas toggle's visibility and label rules apply to the standard
            ' tab.
            ToggleGas_CheckedChanged(ToggleGas, New System.EventArgs)


            If ComboUOM.SelectedIndex = 0 Then
                ' Automatic standard loading is offered only in millimetres.
                ToggleLoadStandardAuto.Visible = True
            Else
                ToggleLoadStandardAuto.Visible = False
            End If


            ToggleApplyColor.Enabled = True
            ' The color controls follow the apply-color toggle on the standard tab and are
            ' disabled on the thread tab.
            lblHoleColor.Enabled = ToggleApplyColor.Checked
            ComboHoleColor.Enabled = ToggleApplyColor.Checked

        Else 'se è a filetto

            lblHoleColor.Enabled = False
            ComboHoleColor.Enabled = False

            ToggleApplyColor.Enabled = False

            ComboPitch.Visible = True
            ComboToll.Visible = False
            lblDiam.Text = "M"

            Dim dblStdDim As Double = Val(ComboSTDDim.Text.Replace(",", "."))

            ' popolo i combo per i fori
            populateThreadDiameterCombo(ComboSTDDim, ComboUOM.SelectedIndex)

            populateThreadDiameterGas(comboGasDim, ComboUOM.SelectedIndex)

            ComboSTDDim.Text = Trim(Str(dblStdDim))


            ' Thread depth starts equal to the hole length, in either unit.
            txtThreadDepth.Text = ComboLength.Text.Replace(",", ".")
            If ComboUOM.SelectedIndex = 0 Then

                ' In millimetres the pitch comes from the standard table for the diameter and the
                ' selected pitch entry.
                txtPitch.Text = getpassofilettovalue(Val(ComboSTDDim.Text.Replace(",", ".")), ComboPitch.SelectedIndex)

                ToggleGas_CheckedChanged(ToggleGas, New System.EventArgs)

                ToggleLoadStandardAuto.Visible = True
                lblThreadPerInch.Visible = False
            Else
                lblThreadPerInch.Visible = True
                Try
                    ' In inches the pitch is the rounded reciprocal of the selected count per
                    ' inch, as in Load.
                    txtPitch.Text = Math.Round(1 / (Val(ComboPitch.SelectedItem)), 4)
                Catch exErr As Exception

                End Try
            End If

        End If

        ' The real-diameter label is refreshed once both tab branches have set the diameter and
        ' pitch.
        UpdateLabelRealDiameter()

        m_bOnInit = False


    End Sub


    Private Sub OptHoleType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles OptHoleCBore.CheckedChanged, OptHoleCDrill.CheckedChanged, OptHoleCSink.CheckedChanged, OptHoleSimple.CheckedChanged

        UpdateDialogSize()

        ' This handler runs for whichever option raised the event, including one being cleared, so
        ' a branch can run even when its option is no longer checked.
        If sender Is OptHoleCBore Then

            ' The countersink flag passed here chooses which counter diameter list is loaded.
            populateCBoreDiam(ComboCounterDiameter, OptHoleCSink.Checked, ComboUOM.SelectedIndex)

            PicCountertPreview.Image = ImageListHead.Images(0)

            lblCounterAngle.Enabled = False
            lblB.Enabled = False
            ComboCounterAngle.Enabled = False
            ToggleSetC.Visible = False

            lblCouterDiam.Enabled = True
            lblD1.Enabled = True
            ComboCounterDiameter.Enabled = True
            ComboCounterDepth.Enabled = True


        ElseIf sender Is OptHoleCSink Then
            populateCBoreDiam(ComboCounterDiameter, OptHoleCSink.Checked, ComboUOM.SelectedIndex)


            ToggleSetC.Visible = True


            lblCounterAngle.Enabled = True
            lblB.Enabled = True
            ComboCounterAngle.Enabled = True
            ' The countersink image and which counter field is input are left to ToggleSetC.
            ToggleSetC_CheckedChanged(ToggleSetC, New System.EventArgs)

        ElseIf sender Is OptHoleCDrill Then

            ToggleSetC.Visible = False

            lblCounterAngle.Enabled = True
            lblB.Enabled = True
            ComboCounterAngle.Enabled = True

            lblD1.Enabled = True
            lblCouterDiam.Enabled = True
            ComboCounterDiameter.Enabled = True
            ComboCounterDepth.Enabled = True

            lblC.Enabled = True
            lblCounterDepth.Enabled = True

            PicCountertPreview.Image = ImageListHead.Images(1)
        End If

        'CBORE
        If ComboUOM.SelectedIndex = 1 Then
            ErrCBore.SetError(Me.ComboCounterDiameter, "")
            ErrCBore.SetError(Me.ComboCounterDepth, "")
            ErrCBore.SetError(Me.ComboCounterAngle, "")
        End If

    End Sub
    Private Sub ToggleThrough_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
     ToggleThrough.CheckedChanged


        UpdateDialogIcons()

        If ToggleThrough.Checked Then
            ErrorProvider.SetError(ComboLength, "")
            ' Checking the flat bottom fires its handler, which enables the thread depth; the
            ' thread depth is disabled after that, so this order must stay.
            ToggleBottomFlat.Checked = True
            ToggleBottomFlat.Enabled = False
            ComboBottomAngle.Enabled = False

            ToggleDrillParts.Checked = False
            ComboDrillParts.Visible = True
            ToggleDrillParts.Enabled = True
            lblDrillParts.Visible = True


            lblThreadDepth.Enabled = False
            lblTD.Enabled = False
            txtThreadDepth.Enabled = False


            ' A through hole's length is the part length rounded to the dialog precision, with a
            ' period as the decimal mark, and the thread depth follows it.
            ComboLength.Text = (Math.Round(m_dblLungPartUOM, m_iPrecision)).ToString.Replace(",", ".")
            txtThreadDepth.Text = ComboLength.Text

            ComboLength.Enabled = False


        Else
            ToggleBottomFlat.Enabled = True
            ComboBottomAngle.Enabled = True

            ComboLength.Enabled = True
            ComboDrillParts.Visible = False
            lblDrillParts.Visible = False

            ' Drilling several parts is offered when the blind depth exceeds the part by more than
            ' ConvertValToUOM(0.5), or equals it with a pointed bottom. Otherwise the toggle is
            ' cleared and disabled.
            If Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM > ConvertValToUOM(0.5) Then
                ToggleDrillParts.Enabled = True

            ElseIf Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM = 0 And Val(ComboBottomAngle.Text) > 0 Then
                ToggleDrillParts.Enabled = True

            Else
                ToggleDrillParts.Checked = False
                ToggleDrillParts.Enabled = False
            End If
            ' Thread depth can be edited only on the thread tab and only for a blind hole.
            If TabType.SelectedIndex = 1 Then
                lblThreadDepth.Enabled = True
                lblTD.Enabled = True
                txtThreadDepth.Enabled = True
            End If
        End If

    End Sub
    Private Sub ToggleBottomFlat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleBottomFlat.CheckedChanged

        UpdateDialogIcons()
        lblThreadDepth.Enabled = True
        txtThreadDepth.Enabled = True

        If ToggleBottomFlat.Checked Then
            ' A flat bottom forces the angle to 0; when the flat bottom is cleared a zero angle is
            ' replaced with 118.
            ComboBottomAngle.Text = "0"
            ComboBottomAngle.Enabled = False
        Else
            ComboBottomAngle.Enabled = True
            If Val(ComboBottomAngle.Text) = 0 Then
                ComboBottomAngle.Text = "118"
            End If
        End If

    End Sub
    Private Sub ToggleSetC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        ToggleSetC.CheckedChanged

        ' For countersinks, a checked and enabled ToggleSetC makes the depth the input and
        ' computes the diameter; otherwise the diameter is the input and the depth is computed.
        ' Counterbores always take both values as input.
        If Not OptHoleCBore.Checked Then
            If ToggleSetC.Checked And ToggleSetC.Enabled Then
                PicCountertPreview.Image = ImageListHead.Images(3)
                lblD1.Enabled = False
                lblCouterDiam.Enabled = False
                ComboCounterDiameter.Enabled = False
                ComboCounterDepth.Enabled = True
                lblC.Enabled = True
                lblCounterDepth.Enabled = True


                CalcCounterDiam()
            Else
                PicCountertPreview.Image = ImageListHead.Images(2)
                lblD1.Enabled = True
                lblCouterDiam.Enabled = True
                ComboCounterDiameter.Enabled = True

                ComboCounterDepth.Enabled = False
                lblC.Enabled = False
                lblCounterDepth.Enabled = False
                CalcCounterDepth()
            End If
        Else
            PicCountertPreview.Image = ImageListHead.Images(0)
            lblD1.Enabled = True
            lblCouterDiam.Enabled = True
            ComboCounterDiameter.Enabled = True

            ComboCounterDepth.Enabled = True
            lblC.Enabled = True
            lblCounterDepth.Enabled = True
        End If

    End Sub

    Private Sub CalcCounterDepth()
        Dim dblPitch As Double = 0

        ' Radii are used: half the standard diameter, or half the gas diameter when gas is on.
        Dim dblDiam As Double = Val(ComboSTDDim.Text.Replace(",", ".")) / 2
        Dim dblCounterDiam As Double
        Dim dblCounterAngle As Double
        Dim dblCounterDepth As Double

        If ToggleGas.Checked Then
            Dim oDiam As String = comboGasDim.SelectedItem
            dblDiam = getDiametroGasValue(oDiam, ComboUOM.SelectedIndex) / 2

        End If

        ' On the thread tab the pitch is the thread pitch; on the standard tab it is the tolerance
        ' value, and only when tolerance is on.
        If TabType.SelectedIndex = 1 Then

            If ToggleGas.Checked Then
                dblPitch = getPassoFilettoGasValue(comboGasDim.SelectedItem, ComboPitch.SelectedIndex)
            Else
                dblPitch = getPassoFilettoValue(dblDiam * 2, ComboPitch.SelectedIndex)
            End If

        Else
            If ToggleToll.Checked Then
                dblPitch = getTollValue(dblDiam * 2, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
            End If
        End If

        ' The standard tab adds half the value to the radius and the thread tab subtracts half the
        ' pitch, so a thread uses its inner radius.
        If TabType.SelectedIndex = 0 Then
            dblDiam = dblDiam + (dblPitch / 2)
        Else
            dblDiam = dblDiam - (dblPitch / 2)
        End If

        ErrCBore.SetError(Me.ComboCounterDiameter, "")
        ErrCBore.SetError(Me.ComboCounterDepth, "")

        dblCounterDiam = Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2
        dblCounterAngle = Val(ComboCounterAngle.Text.Replace(",", "."))

        ' Depth is the radial step divided by the tangent of half the angle, rounded to 3 places.
        ' For example, d 10 with no tolerance, a counter diameter of 20 and 90 degrees gives (10 -
        ' 5) / 1 = 5; an M10 with pitch 1.5 gives (10 - 4.25) / 1 = 5.75.
        dblCounterDepth = Math.Abs(Math.Round((dblCounterDiam - dblDiam) / Math.Tan(PI / 180 * dblCounterAngle / 2), 3))

        ComboCounterDepth.Text = dblCounterDepth.ToString.Replace(",", ".")

    End Sub

    Private Sub CalcCounterDiam()

        Dim dblPitch As Double = 0

        Dim dblDiam As Double = Val(ComboSTDDim.Text.Replace(",", ".")) / 2
        Dim dblCounterDepth As Double = Val(ComboCounterDepth.Text.Replace(",", "."))
        Dim dblCounterAngle As Double
        Dim dblCounterDiam As Double


        If ToggleGas.Checked Then
            Dim oDiam As String = comboGasDim.SelectedItem
            dblDiam = getDiametroGasValue(oDiam, ComboUOM.SelectedIndex) / 2

        End If

        If TabType.SelectedIndex = 1 Then

            If ToggleGas.Checked Then
                dblPitch = getPassoFilettoGasValue(comboGasDim.SelectedItem, ComboPitch.SelectedIndex)
            Else
                dblPitch = getPassoFilettoValue(dblDiam * 2, ComboPitch.SelectedIndex)
            End If

        Else
            If ToggleToll.Checked Then
                dblPitch = getTollValue(dblDiam * 2, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
            End If
        End If

        If TabType.SelectedIndex = 0 Then
            dblDiam = dblDiam + (dblPitch / 2)
        Else
            dblDiam = dblDiam - (dblPitch / 2)
        End If

        ErrCBore.SetError(Me.ComboCounterDiameter, "")
        ErrCBore.SetError(Me.ComboCounterDepth, "")

        dblCounterAngle = Val(ComboCounterAngle.Text.Replace(",", "."))

        ' The inverse of CalcCounterDepth: depth times the tangent of half the angle gives the
        ' radial step, which is added to the hole radius and doubled. For example, depth 5, 90
        ' degrees and radius 5 give (5 + 5) * 2 = 20, formatted to m_iPrecision places.
        dblCounterDiam = (dblCounterDepth * Math.Tan(PI / 180 * dblCounterAngle / 2))
        ComboCounterDiameter.Text = FormatNumber((dblCounterDiam + dblDiam) * 2, m_iPrecision)


    End Sub

    Private Sub ToggleGas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleGas.CheckedChanged

        If ToggleGas.Checked Then
            ComboSTDDim.Visible = False

            ' Gas sizes carry no tolerance, so tolerance is cleared, disabled and hidden.
            setComboTollVisibility(False)


            comboGasDim.Visible = True

            ToggleToll.Checked = False
            ToggleToll.Enabled = False

            If TabType.SelectedIndex = 1 Then
                lblDiam.Text = "G"
            End If


            ' With no selection (-1) or the first entry the first gas size is selected, and the
            ' gas handler is called directly so the dependent values follow.
            If comboGasDim.SelectedIndex <= 0 And comboGasDim.Items.Count > 0 Then
                comboGasDim.SelectedIndex = 0
            End If

            comboGasDim_SelectedIndexChanged(Nothing, Nothing)

        Else
            ComboSTDDim.Visible = True
            comboGasDim.Visible = False
            If TabType.SelectedIndex = 0 Then
                ToggleToll.Enabled = True
            End If
            If TabType.SelectedIndex = 0 And ToggleToll.Checked Then
                setComboTollVisibility(True)
                ComboToll.Visible = True
            End If
            If TabType.SelectedIndex = 1 Then
                lblDiam.Text = "M"
            Else
                lblDiam.Text = "d"
            End If


            ' A missing or non-positive standard diameter is replaced by the entry at index 1
            ' before validation.
            If Val(ComboSTDDim.Text.Replace(",", ".")) <= 0 Then
                ComboSTDDim.SelectedIndex = 1
            End If

            ComboSTDDim_Validating(Nothing, Nothing)

        End If

        'CALLOUT

        If ToggleCallout.Checked Then
            ' The callout text is rebuilt because it depends on the diameter kind just chosen.
            txtCallout.Text = elaborateCalloutString()
        End If


    End Sub

End Class
