' Manages the bolt-assembly dialog's lifetime and the choices that define the assembly. On load it
' restores the saved TriBall state and window position and pulls the position back inside the
' screen area. It then fills every combo and grid, applies the default standard and measure, and
' checks that each washer and nut slot has a matching measure. The radio-button handlers keep the
' chosen part type in an m_i…Type or m_iHole… field and in the matching drop button's Tag, refresh
' its preview image, and call populateComboNormative with a slot number. The slots are 0 screw or
' bolt, 1 washer1, 2 washer2, 3 nut, 4 washer1A and 5 washer2A. On close, a shape the dialog
' created (m_bOnEdit False) is deleted from the scene.
Option Strict Off
Option Explicit On

Partial Public Class dlgAssembly
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"

    Private Sub dlgAssembly_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Val of the stored string decides the state, so any nonzero value means checked, and the
        ' default "1" makes TriBall checked on first run. Setting Checked here raises
        ' ToggleTriBall_CheckedChanged if the state changes, which writes the value back.
        ToggleTriBall.Checked = (Val(GetSetting("IronPROXT-FastenersComp", "Dialog", "TriBall", CStr(1))) <> 0)
        ' Top and Left fall back to the designer position when no value is stored.
        Me.Top = CInt(Val(GetSetting("IronPROXT-FastenersComp", "Dialog", "Top", CStr(Me.Top))))
        Me.Left = CInt(Val(GetSetting("IronPROXT-FastenersComp", "Dialog", "Left", CStr(Me.Left))))

        ' The bound is the sum of all screen sizes. For example, two 1920x1080 screens side by
        ' side give 3840 by 2160, so a stored Left of 4000 is reset to half the primary screen
        ' width (960).
        Dim iTotalWindowWidth As Integer = 0
        Dim iTotalWindowHeight As Integer = 0

        For iCounter_screen As Integer = 0 To System.Windows.Forms.Screen.AllScreens.Length - 1
            iTotalWindowWidth += System.Windows.Forms.Screen.AllScreens(iCounter_screen).Bounds.Width
            iTotalWindowHeight += System.Windows.Forms.Screen.AllScreens(iCounter_screen).Bounds.Height
        Next
        ' Only the top-left corner is tested, so a window that starts inside the bound but extends
        ' past it is not moved.
        If Me.Left > iTotalWindowWidth Then
            Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
        End If
        If Me.Top > iTotalWindowHeight Then
            Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
        End If

        ' A position left of or above every screen is moved to their left or top edge.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If
        ' The option to place on all holes appears only when the dialog received a placement with
        ' a positive edge diameter; otherwise it keeps its designer settings.
        If Not (m_cPlacement Is Nothing) Then
            If m_cPlacement.EdgeDiameter > 0 Then
                TogglePlaceOnAllHoles.Visible = True
                TogglePlaceOnAllHoles.Enabled = True
            End If
        End If
        ' If any step below throws, the user sees an error, and Apply, OK, TriBall and the
        ' settings group are disabled, so the dialog stays open but can no longer build the
        ' assembly.
        Try
            ' While m_bOnEdit is False, dlgAssembly_FormClosing deletes m_objShapeAssembly.
            ' m_bOnInit stays True until just before the measure checks near the end.
            m_bOnEdit = False
            m_bOnInit = True

            ' There is one custom-title combo per component grid: the base grid and the W1, W1A,
            ' W2, W2A and N grids, matching the initGridCustom calls below.
            DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)   'popola le combo
            DataUtils.populateGridComboWithCustomNames(ComboCustomTitlesW1) 'popola le combo
            DataUtils.populateGridComboWithCustomNames(ComboCustomTitlesW1A) 'popola le combo
            DataUtils.populateGridComboWithCustomNames(ComboCustomTitlesW2) 'popola le combo
            DataUtils.populateGridComboWithCustomNames(ComboCustomTitlesW2A) 'popola le combo
            DataUtils.populateGridComboWithCustomNames(ComboCustomTitlesN)  'popola le combo
            ' The hole-component drop button is usable only while hole elaboration is active.
            ToggleHoleAuto.Checked = Utils.IsHoleElaborationActive()                    'condizione di visualizzazione fori
            dropBtnHoleComp.Enabled = ToggleHoleAuto.Checked
            Call initIntersectionListView()


            ' Choosing index 0 needs getTollLabels to have added at least one entry; an empty
            ' combo throws and sends control to the Catch.
            DataUtils.getTollLabels(ComboToll1, False)
            DataUtils.getTollLabels(ComboToll2, False)
            DataUtils.getTollLabels(ComboToll3, False)
            ComboToll1.SelectedIndex = 0
            ComboToll2.SelectedIndex = 0
            ComboToll3.SelectedIndex = 0

            ' Each pitch combo holds fine then thick, so index 1 selects the thick pitch by
            ' default.
            ComboPitch2.Items.Add(My.Resources.MSG_FinePitch)
            ComboPitch2.Items.Add(My.Resources.MSG_ThickPitch)
            ComboPitch3.Items.Add(My.Resources.MSG_FinePitch)
            ComboPitch3.Items.Add(My.Resources.MSG_ThickPitch)
            ComboPitch2.SelectedIndex = 1
            ComboPitch3.SelectedIndex = 1

            populateComboSettings(ComboSettings)   'popola la combo di selezione settings

            initGridCustom(GridCustom)                               'griglia
            initGridCustom(GridCustomW1)                               'griglia
            initGridCustom(GridCustomW2)                               'griglia
            initGridCustom(GridCustomW1A)                               'griglia
            initGridCustom(GridCustomW2A)                               'griglia
            initGridCustom(GridCustomN)                               'griglia

            ' The add order fixes each mode's index: 0 auto, 1 custom, 2 custom1, 3 custom2. All
            ' six part-number combos use the same order and start on auto.
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)    'popola combo scelta codice
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            ComboPNMode.SelectedIndex = 0

            ComboPNModeW1.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)  'popola combo scelta codice
            ComboPNModeW1.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNModeW1.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNModeW1.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            ComboPNModeW1.SelectedIndex = 0

            ComboPNModeW1A.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)  'popola combo scelta codice
            ComboPNModeW1A.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNModeW1A.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNModeW1A.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            ComboPNModeW1A.SelectedIndex = 0


            ComboPNModeW2.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)  'popola combo scelta codice
            ComboPNModeW2.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNModeW2.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNModeW2.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            ComboPNModeW2.SelectedIndex = 0

            ComboPNModeW2A.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)  'popola combo scelta codice
            ComboPNModeW2A.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNModeW2A.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNModeW2A.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            ComboPNModeW2A.SelectedIndex = 0

            ComboPNModeN.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)  'popola combo scelta codice
            ComboPNModeN.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNModeN.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNModeN.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            ComboPNModeN.SelectedIndex = 0

            ' Settings, hole settings, the automatic measure, the default names and
            ' updateComponent run only when populateComboNorme reports success. Otherwise those
            ' fields keep their initial values.
            If DataUtils.populateComboNorme(ComboNorma) Then
                ComboNorma.SelectedIndex = 0  'seleziona la normativa di default
                getSettings()          'rende visibili solo le voci di materiali presenti e non visibile le immagini ed il tasto OK
                GetHoleSettings()

                ' When placing from an edge, the first hole is forced to NOHOLE. Its icon is taken
                ' from ImageListHoles at the enum's value, and ToggleAuto is revealed so the
                ' measure can be searched automatically.
                If Not (m_cPlacement Is Nothing) AndAlso m_cPlacement.EdgeDiameter > 0 Then
                    m_iHoleStart = HoleType.NOHOLE
                    dropBtnHole1.Appearance.Image = ImageListHoles.Images(m_iHoleStart)
                    dropBtnHole1.Tag = m_iHoleStart
                    ToggleAuto.Visible = True
                    searchMisuraAuto()
                End If
                ' Names are built from the current measure. For example, a measure shown as "M8"
                ' gives "M8 BoltAssembly". With no measure selected the result is " BoltAssembly".
                txtAssUserName.Text = ComboMeasure.SelectedItem & " BoltAssembly" 'default
                txtAssDescr.Text = ComboMeasure.SelectedItem & " BoltAssembly" 'default
                txtAssPN.Text = ""
                updateComponent(False)
            End If
            Utils.SelectShapeInScene(m_objShapeAssembly)
            ' The TriBall click handler is called directly with Nothing for sender and arguments,
            ' so it has to work without them.
            btnTriBall_Click(Nothing, Nothing)
            SetToolTipInfo1()
            SetToolTipInfo2()
            SetToolTipInfo5()

            ' The init flag is cleared before the checks below, so the toggle changes they make
            ' happen outside the initialisation phase.
            m_bOnInit = False

            ' VerifyMisura takes slot 1 washer1, 2 washer2, 3 nut, 4 washer1A and 5 washer2A, the
            ' same numbering as populateComboNormative. A failed check unchecks that part's Active
            ' toggle and shows its "not found" label. A passing check only hides the label and
            ' never re-checks the toggle.
            If Not VerifyMisura(1) Then
                ToggleWasher1Active.Checked = False
                lblMeasureNotFound1.Visible = True
            Else
                lblMeasureNotFound1.Visible = False
            End If

            If Not VerifyMisura(2) Then
                ToggleWasher2Active.Checked = False
                lblMeasureNotFound2.Visible = True
            Else
                lblMeasureNotFound2.Visible = False
            End If

            If Not VerifyMisura(3) Then
                ToggleNutActive.Checked = False
                lblMeasureNotFound3.Visible = True
            Else
                lblMeasureNotFound3.Visible = False
            End If

            If Not VerifyMisura(4) Then
                ToggleWasher1AActive.Checked = False
                lblMeasureNotFound1A.Visible = True
            Else
                lblMeasureNotFound1A.Visible = False
            End If

            If Not VerifyMisura(5) Then
                ToggleWasher2AActive.Checked = False
                lblMeasureNotFound2A.Visible = True
            Else
                lblMeasureNotFound2A.Visible = False
            End If

            UpdateUIIcons()
        Catch ex As Exception
            MessageBox.Show(My.Resources.MSG_INIT_ERROR, "IPROFasteners", MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnApply.Enabled = False
            btnOk.Enabled = False
            btnTriBall.Enabled = False
            GroupSettings.Enabled = False
        End Try
    End Sub

    Private Sub dlgAssembly_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Without an assembly shape there is nothing in the scene to clean up or refocus.
        If m_objShapeAssembly Is Nothing Then Exit Sub
        Dim oPage As Object
        oPage = m_objShapeAssembly.page
        ' On any close while m_bOnEdit is False, the shape is removed, the placement is dropped
        ' and the page interactor is reset. Errors are ignored so that closing always completes.
        If m_bOnEdit = False Then
            Try
                Dim oSceneUtils As New ICAOCommon.SceneUtils
                oSceneUtils.DeleteShape(m_objShapeAssembly)
                oSceneUtils = Nothing
                m_cPlacement = Nothing
                Utils.ResetInteractor(oPage)
            Catch ex As Exception
            End Try
        End If
        ' If the command is aborted, the focus lags the next time an IronCAD part is created.
        Try
            ' The host window is found through late-bound calls on the page object. If TriBall is
            ' off, the interactor is reset a second time. Any failure is ignored.
            Dim iHWND As Integer = oPage.application.HWND
            apiSetFocus(iHWND)
            If ToggleTriBall.Checked = False Then
                Utils.ResetInteractor(oPage)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This runs on activation and on mouse enter. When nothing is selected on the page, it selects
    ''' the assembly shape again so it stays the active selection. If the selection cannot be read,
    ''' the dialog closes.
    ''' </summary>
    Private Sub dlgAssembly_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.MouseEnter
        If m_objShapeAssembly Is Nothing Then Exit Sub
        Dim oPage As Object
        oPage = m_objShapeAssembly.page
        Try
            If (oPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.triShape).Count = 0) Then
                Utils.SelectShapeInScene(m_objShapeAssembly)
            End If
        Catch ex As Exception
            Me.Close()
        End Try
    End Sub

#End Region
    
    Private Sub ToggleTriBall_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        ' Val of a Boolean gives -1 for True and 0 for False, so "-1" or "0" is stored.
        ' dlgAssembly_Load treats any nonzero value as checked.
        SaveSetting("IronPROXT-FastenersComp", "Dialog", "TriBall", CStr(Val(ToggleTriBall.Checked)))
    End Sub


    Private Sub ComboSettings_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSettings.SelectedIndexChanged
        ' The selected item is assumed to be a SettingInfo. Apply and Delete are enabled only for
        ' an ID greater than 0.
        Dim oInfo As SettingInfo = ComboSettings.SelectedItem
        Dim ID As Integer = oInfo.ID
        If ID > 0 Then
            btnApplySetting.Enabled = True
            btnDeleteSetting.Enabled = True
        Else
            btnApplySetting.Enabled = False
            btnDeleteSetting.Enabled = False
        End If
    End Sub

    Private Sub OptBolts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptBolt0.CheckedChanged, OptBolt3.CheckedChanged, OptBolt1.CheckedChanged
        Try
            ' Checking Created skips events raised before the control's handle exists, such as
            ' Checked being set while the form is built.
            Dim thisOption As System.Windows.Forms.RadioButton = sender
            If thisOption.Created = True Then
                If thisOption.Checked Then
                    ' Bolt images come first in ImageListScrewLat, at Tag - 1, so Tag "1" uses
                    ' image 0. Setting m_iScrewType to 0 leaves only the bolt type nonzero.
                    Dim iIndex As Integer = Val(thisOption.Tag)
                    dropBtnScrew.Appearance.Image = ImageListScrewLat.Images(iIndex - 1)
                    PicScrew.Image = ImageListScrewLat.Images(iIndex - 1)
                    dropBtnScrew.Tag = thisOption.Tag
                    m_iBoltType = Val(thisOption.Tag)
                    m_iScrewType = 0

                    PicWasher1.Visible = True

                    TabTypes.Tabs(1).Enabled = True
                    TabTypes.Tabs(2).Enabled = True

                    ' Slot 0 refills the screw/bolt standards for the new type.
                    populateComboNormative(0)
                End If
                ' This also runs when an option is being unchecked, since switching options raises
                ' the event for both buttons. The third first-hole option always returns to hole
                ' image 2 for bolts.
                OptFirstHole2.Image = ImageListHoles.Images(2)
                Call dropBtnScrew.CloseUp()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OptScrews_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptScrew0.CheckedChanged, OptScrew1.CheckedChanged, OptScrew2.CheckedChanged, OptScrew3.CheckedChanged, OptScrew4.CheckedChanged, OptScrew5.CheckedChanged, OptScrew6.CheckedChanged, OptScrew7.CheckedChanged, OptScrew8.CheckedChanged, OptScrew9.CheckedChanged, OptScrew10.CheckedChanged, OptScrew11.CheckedChanged, OptScrew12.CheckedChanged, OptScrew13.CheckedChanged, OptScrew14.CheckedChanged, OptScrew16.CheckedChanged
        Try
            Dim thisOption As System.Windows.Forms.RadioButton = sender
            If thisOption.Created = True Then
                If thisOption.Checked Then ' TRUE
                    ' Screw images follow the bolt images, offset by 3. For example, Tag "0" uses
                    ' image 3 and Tag "2" uses image 5. m_iBoltType is then cleared so only the
                    ' screw type is nonzero.
                    Dim iIndex As Integer = (Val(thisOption.Tag) + 3)
                    dropBtnScrew.Appearance.Image = ImageListScrewLat.Images.Item(iIndex)
                    dropBtnScrew.Tag = thisOption.Tag
                    PicScrew.Image = ImageListScrewLat.Images(iIndex)

                    m_iScrewType = Val(thisOption.Tag)
                    m_iBoltType = 0

                    ' For screw types 1, 3, 4, 7, 10, 13 and 17, the third first-hole option shows
                    ' hole image 2, both washer previews are shown and tabs 1 and 2 are enabled.
                    ' All other types show image 3, hide the washers and disable those tabs. The
                    ' first-hole button's icon changes only if that option (Tag 2) is the current
                    ' choice.
                    If m_iScrewType = 1 Or m_iScrewType = 3 Or m_iScrewType = 4 Or m_iScrewType = 7 Or m_iScrewType = 10 Or m_iScrewType = 13 Or m_iScrewType = 17 Then
                        OptFirstHole2.Image = ImageListHoles.Images(2)
                        If Val(dropBtnHole1.Tag) = 2 Then
                            dropBtnHole1.Appearance.Image = ImageListHoles.Images(2)
                        End If
                        PicWasher1.Visible = True
                        PicWasher1A.Visible = True
                        TabTypes.Tabs(1).Enabled = True
                        TabTypes.Tabs(2).Enabled = True
                    Else
                        OptFirstHole2.Image = ImageListHoles.Images(3)
                        If Val(dropBtnHole1.Tag) = 2 Then
                            dropBtnHole1.Appearance.Image = ImageListHoles.Images(3)
                        End If
                        PicWasher1.Visible = False
                        PicWasher1A.Visible = False
                        TabTypes.Tabs(1).Enabled = False
                        TabTypes.Tabs(2).Enabled = False
                    End If

                    populateComboNormative(0)

                End If
            End If
            ' CloseUp runs for the option being unchecked as well as the one being checked.
            dropBtnScrew.CloseUp()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OptWashers1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptWasher1_0.CheckedChanged, OptWasher1_1.CheckedChanged, OptWasher1_2.CheckedChanged, OptWasher1_7.CheckedChanged
        Try
            Dim thisOption As System.Windows.Forms.RadioButton = sender
            If thisOption.Created = True Then
                If thisOption.Checked Then
                    Dim iIndex As Integer
                    ' The washer image is at Tag - 1, so Tag "1" uses image 0. The type is stored
                    ' before the images, so it is already updated if an image lookup throws and
                    ' the handler exits silently.
                    iIndex = (Val(thisOption.Tag) - 1)
                    m_iWasher1Type = Val(thisOption.Tag)
                    dropBtnWasher1.Appearance.Image = ImageWasherLat.Images.Item(iIndex)
                    PicWasher1.Image = ImageWasherLat.Images(iIndex)
                    dropBtnWasher1.Tag = thisOption.Tag
                    Call dropBtnWasher1.CloseUp()

                    ' Slot 1 is washer1; the matching measure check runs from
                    ' ComboNormativeWasher1_SelectedIndexChanged.
                    populateComboNormative(1)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OptWashers1A_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptWasher1A_0.CheckedChanged, OptWasher1A_1.CheckedChanged, OptWasher1A_2.CheckedChanged, OptWasher1A_7.CheckedChanged
        Try
            Dim thisOption As System.Windows.Forms.RadioButton = sender
            If thisOption.Created = True Then
                If thisOption.Checked Then
                    Dim iIndex As Integer
                    ' Same as washer1, but for the washer1A slot (populateComboNormative slot 4)
                    ' and its own drop button and preview.
                    iIndex = (Val(thisOption.Tag) - 1)
                    m_iWasher1AType = Val(thisOption.Tag)
                    dropBtnWasher1A.Appearance.Image = ImageWasherLat.Images.Item(iIndex)
                    PicWasher1A.Image = ImageWasherLat.Images(iIndex)
                    dropBtnWasher1A.Tag = thisOption.Tag
                    Call dropBtnWasher1A.CloseUp()

                    populateComboNormative(4)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OptWashers2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptWasher2_0.CheckedChanged, OptWasher2_1.CheckedChanged, OptWasher2_2.CheckedChanged, OptWasher2_7.CheckedChanged
        Try
            Dim thisOption As System.Windows.Forms.RadioButton = sender
            If thisOption.Created = True Then
                If thisOption.Checked Then
                    Dim iIndex As Integer
                    ' Same as washer1, but for the washer2 slot (populateComboNormative slot 2).
                    iIndex = (Val(thisOption.Tag) - 1)
                    m_iWasher2Type = Val(thisOption.Tag)
                    dropBtnWasher2.Appearance.Image = ImageWasherLat.Images.Item(iIndex)
                    PicWasher2.Image = ImageWasherLat.Images(iIndex)
                    dropBtnWasher2.Tag = thisOption.Tag
                    Call dropBtnWasher2.CloseUp()

                    populateComboNormative(2)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OptWashers2A_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptWasher2A_0.CheckedChanged, OptWasher2A_1.CheckedChanged, OptWasher2A_2.CheckedChanged, OptWasher2A_7.CheckedChanged
        Try
            Dim thisOption As System.Windows.Forms.RadioButton = sender
            If thisOption.Created = True Then
                If thisOption.Checked Then
                    Dim iIndex As Integer
                    ' Same as washer1, but for the washer2A slot (populateComboNormative slot 5).
                    iIndex = (Val(thisOption.Tag) - 1)
                    m_iWasher2AType = Val(thisOption.Tag)
                    dropBtnWasher2A.Appearance.Image = ImageWasherLat.Images.Item(iIndex)
                    PicWasher2A.Image = ImageWasherLat.Images(iIndex)
                    dropBtnWasher2A.Tag = thisOption.Tag
                    Call dropBtnWasher2A.CloseUp()

                    populateComboNormative(5)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OptNut_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptNut0.CheckedChanged, OptNut1.CheckedChanged, OptNut2.CheckedChanged, OptNut4.CheckedChanged, OptNut5.CheckedChanged, OptNut6.CheckedChanged, OptNut7.CheckedChanged, OptNut8.CheckedChanged, OptNut9.CheckedChanged
        Try
            Dim thisOption As System.Windows.Forms.RadioButton = sender
            If thisOption.Created = True Then
                If thisOption.Checked Then
                    Dim iIndex As Integer
                    iIndex = (Val(thisOption.Tag) - 1)
                    m_iNutType = Val(thisOption.Tag)
                    ' An image lookup failure is caught here on its own, so the Tag, the CloseUp
                    ' and the slot 3 standards still update even when ImageListNutLat has no image
                    ' at Tag - 1.
                    Try
                        dropBtnNut.Appearance.Image = ImageListNutLat.Images.Item(iIndex)
                        PicNut.Image = ImageListNutLat.Images.Item(iIndex)
                    Catch ex As Exception
                    End Try
                    dropBtnNut.Tag = thisOption.Tag
                    Call dropBtnNut.CloseUp()

                    populateComboNormative(3)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OptFirstHole_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptFirstHole0.CheckedChanged, OptFirstHole1.CheckedChanged, OptFirstHole2.CheckedChanged
        Dim thisOption As System.Windows.Forms.RadioButton = sender
        If thisOption.Created = True Then
            If thisOption.Checked Then
                ' The button shows the option's own image rather than an image-list index. These
                ' hole handlers have no Try, so exceptions reach the caller.
                dropBtnHole1.Appearance.Image = thisOption.Image
                dropBtnHole1.Tag = thisOption.Tag
                m_iHoleStart = Val(thisOption.Tag)
                dropBtnHole1.CloseUp()
            End If
        End If
    End Sub

    Private Sub OptInterHole_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptInterHole0.CheckedChanged, OptInterHole1.CheckedChanged, OptInterHole2.CheckedChanged
        Dim thisOption As System.Windows.Forms.RadioButton = sender
        If thisOption.Created = True Then
            If thisOption.Checked Then
                dropBtnHole2.Appearance.Image = thisOption.Image
                dropBtnHole2.Tag = thisOption.Tag
                m_iHoleInter = Val(thisOption.Tag)
                ' The pitch combo is shown only for a threaded intermediate hole. NOHOLE disables
                ' the tolerance toggle and hides both combos. Any other type re-enables the toggle
                ' but does not show ComboToll2 again.
                If m_iHoleInter = HoleType.THREAD Then
                    ComboPitch2.Visible = True
                Else
                    ComboPitch2.Visible = False
                End If
                If m_iHoleInter = HoleType.NOHOLE Then
                    ToggleToll2.Enabled = False
                    ComboToll2.Visible = False
                    ComboPitch2.Visible = False
                Else
                    ToggleToll2.Enabled = True
                End If

                dropBtnHole2.CloseUp()
            End If
        End If
    End Sub

    Private Sub OptLastHole_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptLastHole0.CheckedChanged, OptLastHole1.CheckedChanged, OptLastHole2.CheckedChanged, OptLastHole3.CheckedChanged
        Dim thisOption As System.Windows.Forms.RadioButton = sender
        If thisOption.Created = True Then
            If thisOption.Checked Then
                dropBtnHole3.Appearance.Image = thisOption.Image
                dropBtnHole3.Tag = thisOption.Tag
                m_iHoleLast = Val(thisOption.Tag)
                ' Pitch is shown for every last-hole type except SIMPLE. The NOHOLE test must stay
                ' after this one: for NOHOLE this line first shows the pitch combo, and the next
                ' block hides it again.
                If m_iHoleLast = HoleType.SIMPLE Then
                    ComboPitch3.Visible = False
                Else
                    ComboPitch3.Visible = True
                End If

                If m_iHoleLast = HoleType.NOHOLE Then
                    ToggleToll3.Enabled = False
                    ComboToll3.Visible = False
                    ComboPitch3.Visible = False
                Else
                    ToggleToll3.Enabled = True
                End If
                dropBtnHole3.CloseUp()
            End If
        End If
    End Sub

    Private Sub ComboNormativeScrew_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNormativeScrew.SelectedIndexChanged
        ' Measures are refilled before materials. The automatic measure search runs only when
        ' ToggleAuto is both visible and checked, and it is made visible only for edge placements
        ' in dlgAssembly_Load.
        populateComboMisure()
        populateComboMaterial(0)
        Dim oInfo As NormativeData = CType(ComboNormativeScrew.SelectedItem, NormativeData)
        StatusLabel.Text = oInfo.Description
        If ToggleAuto.Visible And ToggleAuto.Checked Then
            searchMisuraAuto()
        End If
    End Sub
    Private Sub ComboNormativeWasher1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNormativeWasher1.SelectedIndexChanged
        ' Changing the washer standard refills its materials, shows the standard's description,
        ' then checks the measure again. If no measure matches, the washer is switched off and its
        ' "not found" label is shown.
        populateComboMaterial(1)
        Dim oInfo As NormativeData = CType(ComboNormativeWasher1.SelectedItem, NormativeData)
        StatusLabel.Text = oInfo.Description

        If Not VerifyMisura(1) Then
            ToggleWasher1Active.Checked = False
            lblMeasureNotFound1.Visible = True
        Else
            lblMeasureNotFound1.Visible = False
        End If
    End Sub


    Private Sub ComboNormativeWasher1A_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNormativeWasher1A.SelectedIndexChanged
        ' Same as washer1, but for the washer1A slot (4), with its own toggle and label.
        populateComboMaterial(4)
        Dim oInfo As NormativeData = CType(ComboNormativeWasher1A.SelectedItem, NormativeData)
        StatusLabel.Text = oInfo.Description

        If Not VerifyMisura(4) Then
            ToggleWasher1AActive.Checked = False
            lblMeasureNotFound1A.Visible = True
        Else
            lblMeasureNotFound1A.Visible = False
        End If
    End Sub

End Class
