Option Strict Off
Option Explicit On

Partial Public Class dlgFasteners

    ' The dialog's own events: the lists filled from the norm tables (norm -> normative -> size ->
    ' length, material), the type chosen on each tab, and Apply/OK/Cancel, which build the chosen
    ' fastener at the drop point (Placement) or rebuild the one being edited.

#Region "Form Events"

    ''' <summary>
    ''' Load runs with m_bOnInit set to True and clears it at the end, even after a caught error.
    ''' The window position is restored from the keys FormClosing writes, with the current Top and
    ''' Left as defaults, so the first run keeps the designer's position. Val turns stored text that
    ''' is not a number into 0.
    ''' </summary>
    Private Sub dlgFasteners_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_bOnInit = True
        Me.Top = CInt(Val(GetSetting("IronPROXT-Fasteners", "Dialog", "Top", CStr(Me.Top))))
        Me.Left = CInt(Val(GetSetting("IronPROXT-Fasteners", "Dialog", "Left", CStr(Me.Left))))

        ' Without a licence the dialog only shows its data: nothing can be built.
        PanelLicExpired.Visible = m_bLicenseExpired
        ' Apply and OK both reach updateComponent through btnApply_Click, so disabling these two
        ' buttons is enough to stop any fastener being built.
        btnApply.Enabled = Not m_bLicenseExpired
        btnOk.Enabled = Not m_bLicenseExpired

        ' Any exception while the lists are filled shows the init message and disables Apply and
        ' OK, as an expired licence does. The form still opens with whatever had been filled by
        ' then.
        Try
            DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)
            initGridCustom(GridCustom)

            populateComboSettings()

            ' The order of these four items matters. updateComponent passes SelectedIndex as
            ' PartNumberAuto, so index 0 is the automatic mode and 1 to 3 are the custom ones.
            ComboPNMode.Items.Clear()
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            ComboPNMode.SelectedIndex = 0
            ComboPartName.SelectedIndex = 0

            ' Index 0 is fine pitch and 1 is thick, and thick is the default. For a THREAD hole,
            ' updateComponent sends this index as the hole's HoleTollID.
            For Each cCombo As ComboBox In New ComboBox() {ComboPitch1, ComboPitch2, ComboPitch3}
                cCombo.Items.Clear()
                cCombo.Items.Add(My.Resources.MSG_FinePitch)
                cCombo.Items.Add(My.Resources.MSG_ThickPitch)
                cCombo.SelectedIndex = 1
            Next
            ' A tolerance combo gets a selection only when getTollLabels reports success.
            ' Otherwise it stays at SelectedIndex -1.
            For Each cCombo As ComboBox In New ComboBox() {ComboToll1, ComboToll2, ComboToll3}
                If DataUtils.getTollLabels(cCombo, False) Then cCombo.SelectedIndex = 0
            Next

            ' Setting the first toggle fires ToggleHoleAuto_CheckedChanged when the value changes.
            ' That handler also syncs the other two toggles and enables the hole buttons.
            ToggleHoleAuto1.Checked = Utils.IsHoleElaborationActive()
            ToggleHoleAuto2.Checked = ToggleHoleAuto1.Checked
            ToggleHoleAuto3.Checked = ToggleHoleAuto1.Checked

            ' Selecting the first norm starts the cascade of handlers: type icons, normatives,
            ' sizes, then lengths and materials. Only after it do updateDialog, or getSettings and
            ' GetHoleSettings, apply their values, so they overwrite these defaults. With no
            ' norms, nothing further is chosen.
            If DataUtils.populateComboNorme(ComboNorma) AndAlso ComboNorma.Items.Count > 0 Then
                ComboNorma.SelectedIndex = 0
                If m_bOnEdit Then
                    updateDialog()
                Else
                    getSettings()
                    GetHoleSettings()
                    ' A drop on a circular edge (a hole's rim) offers the size that fits it, as
                    ' dlgAssembly does.
                    If m_cPlacement IsNot Nothing AndAlso m_cPlacement.EdgeDiameter > 0 Then
                        ' Auto sizing is offered only for a new drop, never while editing. It is
                        ' skipped when the drop point has no edge diameter.
                        ToggleAuto.Visible = True
                        searchMisuraAuto()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.MSG_INIT_ERROR, "IPROFasteners", MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnApply.Enabled = False
            btnOk.Enabled = False
        End Try
        ' Cleared after the Try as well, so a failed load still ends the init state.
        m_bOnInit = False
    End Sub

    ''' <summary>
    ''' The position is written on every close, whether from OK, Cancel or the window's own close
    ''' box.
    ''' </summary>
    Private Sub dlgFasteners_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting("IronPROXT-Fasteners", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-Fasteners", "Dialog", "Left", Me.Left)
    End Sub

#End Region

#Region "Lists"

    Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged
        ' The norm's index in the list doubles as the id passed to GetLibraryDataFolder. Families
        ' 0 to 4 follow the tab order: bolt, screw, headless screw, washer, nut.
        m_iIDNorma = ComboNorma.SelectedIndex
        ' Only the types the norm's INIs give a table for are offered (UpdateUIIcons hides the rest).
        For iFamily As Integer = 0 To 4
            DataUtils.UpdateUIIcons(Utils.GetLibraryDataFolder(m_iIDNorma) & Utils.GetLibraryINIFile(iFamily), iFamily, Me)
        Next
        populateComboNormative()
    End Sub

    Private Sub TabTypes_SelectedTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles TabTypes.SelectedTabChanged
        ' The array's order must match the tab order, because the tab index picks the button. The
        ' type stored in that button's Tag becomes the current type again when the user returns to
        ' a tab.
        If TabTypes.SelectedTab Is Nothing Then Exit Sub
        ' Each tab keeps the type chosen on it in its drop-down button's Tag.
        Dim dropBtn() As Infragistics.Win.Misc.UltraDropDownButton = {dropBtnScrew1, dropBtnScrew2, dropBtnScrewND, dropBtnWasher, dropBtnNuts}
        m_iIDComponent = Val(dropBtn(TabTypes.SelectedTab.Index).Tag)
        populateComboNormative()
    End Sub

    Private Sub OptTypes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            OptBolt0.CheckedChanged, OptBolt1.CheckedChanged, OptBolt2.CheckedChanged, OptBolt3.CheckedChanged, OptBolt4.CheckedChanged,
            OptBolt5.CheckedChanged, OptBolt6.CheckedChanged, OptBolt7.CheckedChanged, OptBolt8.CheckedChanged, OptBolt9.CheckedChanged,
            OptScrew0.CheckedChanged, OptScrew1.CheckedChanged, OptScrew2.CheckedChanged, OptScrew3.CheckedChanged, OptScrew4.CheckedChanged,
            OptScrew5.CheckedChanged, OptScrew6.CheckedChanged, OptScrew7.CheckedChanged, OptScrew8.CheckedChanged, OptScrew9.CheckedChanged,
            OptScrew10.CheckedChanged, OptScrew11.CheckedChanged, OptScrew12.CheckedChanged, OptScrew13.CheckedChanged, OptScrew14.CheckedChanged,
            OptScrew15.CheckedChanged, OptScrew16.CheckedChanged,
            OptScrewND0.CheckedChanged, OptScrewND1.CheckedChanged, OptScrewND2.CheckedChanged, OptScrewND3.CheckedChanged, OptScrewND4.CheckedChanged,
            OptScrewND5.CheckedChanged, OptScrewND6.CheckedChanged, OptScrewND7.CheckedChanged, OptScrewND8.CheckedChanged,
            OptWasher0.CheckedChanged, OptWasher1.CheckedChanged, OptWasher2.CheckedChanged, OptWasher3.CheckedChanged, OptWasher4.CheckedChanged,
            OptWasher5.CheckedChanged, OptWasher6.CheckedChanged, OptWasher7.CheckedChanged,
            OptNut0.CheckedChanged, OptNut1.CheckedChanged, OptNut2.CheckedChanged, OptNut3.CheckedChanged, OptNut4.CheckedChanged,
            OptNut5.CheckedChanged, OptNut6.CheckedChanged, OptNut7.CheckedChanged, OptNut8.CheckedChanged, OptNut9.CheckedChanged
        ' CheckedChanged fires both for the option losing its check and the one gaining it. Only
        ' the newly checked option goes on, so each pick is handled once.
        Dim thisOption As RadioButton = sender
        If Not thisOption.Checked Then Exit Sub
        ' The option's Tag is the type id (1-based), the INI section and the BOM template's type.
        Dim dropBtn As Infragistics.Win.Misc.UltraDropDownButton
        ' OptScrewND must be tested before OptScrew, because every OptScrewND name also starts
        ' with OptScrew. Nut options fall to the Else branch.
        If thisOption.Name.StartsWith("OptBolt") Then
            dropBtn = dropBtnScrew1
        ElseIf thisOption.Name.StartsWith("OptScrewND") Then
            dropBtn = dropBtnScrewND
        ElseIf thisOption.Name.StartsWith("OptScrew") Then
            dropBtn = dropBtnScrew2
        ElseIf thisOption.Name.StartsWith("OptWasher") Then
            dropBtn = dropBtnWasher
        Else
            dropBtn = dropBtnNuts
        End If
        ' The button keeps the type in its Tag and shows the type's picture, which is what
        ' TabTypes_SelectedTabChanged reads back later.
        dropBtn.Tag = thisOption.Tag
        dropBtn.Appearance.Image = thisOption.Image
        m_iIDComponent = Val(thisOption.Tag)
        ' Bolt type 5 (threaded bar) takes a typed length.
        Dim bTyped As Boolean = (dropBtn Is dropBtnScrew1 AndAlso m_iIDComponent = 5)
        ' Only the bolt tab's type 5 swaps the length list for the text box; any other pick shows
        ' the list again. updateComponent chooses between the typed and the listed length by
        ' txtLength.Visible.
        ComboLength.Visible = Not bTyped
        txtLength.Visible = bTyped
        populateComboNormative()
        dropBtn.CloseUp()
    End Sub

    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged
        Dim cNorm As NormativeData = TryCast(ComboNormative.SelectedItem, NormativeData)
        ' All three lists are cleared first, so a normative without data leaves them empty instead
        ' of showing the previous normative's entries.
        ComboMeasure.Items.Clear()
        ComboLength.Items.Clear()
        ComboMaterial.Items.Clear()
        If cNorm Is Nothing Then Exit Sub
        StatusLabel.Text = cNorm.Description
        StatusLabelDatFile.Text = cNorm.FileDim
        ' Selecting the first size fires ComboMeasure_SelectedIndexChanged, which fills the
        ' lengths.
        If DataUtils.populateComboMisure(DataFilePath(cNorm), ComboMeasure) Then ComboMeasure.SelectedIndex = 0
        If DataUtils.populateComboMaterial(Utils.GetMaterialFolder() & cNorm.FileMat, ComboMaterial) Then ComboMaterial.SelectedIndex = 0
        ' Auto sizing runs again so the size matches the rim in the new table.
        If ToggleAuto.Visible And ToggleAuto.Checked Then searchMisuraAuto()
    End Sub

    Private Sub ToggleAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleAuto.CheckedChanged
        If ToggleAuto.Checked Then
            searchMisuraAuto()
        Else
            ' Unchecking only unlocks the list; the size chosen automatically stays selected.
            ComboMeasure.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' With Auto checked, the largest size of the table whose diameter is not above the rim's
    ''' (in the table's unit) is chosen and the size list is locked.
    ''' </summary>
    Private Sub searchMisuraAuto()
        If Not ToggleAuto.Checked OrElse m_cPlacement Is Nothing OrElse m_cPlacement.EdgeDiameter <= 0 Then Exit Sub
        Dim cNorm As NormativeData = TryCast(ComboNormative.SelectedItem, NormativeData)
        If cNorm Is Nothing Then Exit Sub
        Dim strFile As String = DataFilePath(cNorm)
        ' The rim diameter is converted from page units to the table's unit and rounded to 3
        ' decimals before the search. For example, 10.0004 becomes 10.
        Dim dDiam As Double = Math.Round(Utils.ConvertFromPageUnitToUnit(m_cPlacement.Page, m_cPlacement.EdgeDiameter, DataUtils.GetUnitOfMeasure(strFile)), 3)
        ' When the found code is not in the list, the method returns early and the list keeps its
        ' selection and stays unlocked.
        Dim ind As Integer = ComboMeasure.FindStringExact(DataUtils.FindCodeUsingDiameter(strFile, dDiam, False))
        If ind < 0 Then Exit Sub
        ComboMeasure.SelectedIndex = ind
        ComboMeasure.Enabled = False
    End Sub

    Private Sub ComboMeasure_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboMeasure.SelectedIndexChanged
        Dim cNorm As NormativeData = TryCast(ComboNormative.SelectedItem, NormativeData)
        ComboLength.Items.Clear()
        If cNorm Is Nothing Then Exit Sub
        ' Washers and nuts have no length.
        If m_iIDFamily > 2 Then Exit Sub
        If DataUtils.populateComboLength(DataFilePath(cNorm), ComboMeasure.Text, ComboLength) Then ComboLength.SelectedIndex = 0
    End Sub

    ''' <summary>The table of a normative: norm folder, the family's folder, its data file.</summary>
    Private Function DataFilePath(ByVal cNorm As NormativeData) As String
        ' The path is built from the current m_iIDNorma and m_iIDFamily, so it follows whichever
        ' norm and tab are active when it is called.
        Return Utils.GetLibraryDataFolder(m_iIDNorma) & Utils.GetLibraryCompFolder(m_iIDFamily) & cNorm.FileDim
    End Function

    Private Sub initGridCustom(ByVal cGrid As System.Windows.Forms.DataGridView)
        With cGrid
            ' Rows.Clear comes before adding 25 rows, so a second call does not double them. Users
            ' cannot add rows, so the grid keeps exactly these 25 slots.
            .ColumnCount = 2
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToAddRows = False
            .Rows.Clear()
            .Rows.Add(25)
            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE
        End With
    End Sub

#End Region

#Region "Buttons"

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Only the first tab's drilling toggle is read; ToggleHoleAuto_CheckedChanged keeps all
        ' three equal. Settings are saved even when updateComponent returns without building.
        updateComponent(ToggleHoleAuto1.Checked)
        saveSettings()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' OK is Apply followed by Close, so FormClosing then stores the position as well.
        btnApply_Click(btnApply, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ' TriBall on the fastener built: the host's F10, posted to its window (an empty text for the
    ' string parameter: Mono refuses Nothing).
    Private Sub btnTriBall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        ' There is nothing to move before the first build. The host window gets focus before the
        ' key is posted to it.
        If m_objShapePart Is Nothing Then Exit Sub
        Dim lHWND As Integer = m_objShapePart.application.HWND
        apiSetFocus(lHWND)
        apiPostMessage(lHWND, WM_KEYDOWN, 121, "")
    End Sub

    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cIPROLic As New IPROMain.IPROLic(If(m_cPlacement Is Nothing, Nothing, m_cPlacement.IZBaseApp))
        cIPROLic.showInformations(Utils.GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
    End Sub

    ''' <summary>
    ''' Builds the fastener of the selected tab from the lists: a new one at the drop point the
    ''' first time (the Placement's parent, position and rotation), the same shape afterwards and
    ''' when editing.
    ''' </summary>
    Private Sub updateComponent(ByVal bUpdateHole As Boolean)
        Dim cNorm As NormativeData = TryCast(ComboNormative.SelectedItem, NormativeData)
        ' Without a normative or a size nothing is built.
        If cNorm Is Nothing OrElse ComboMeasure.Text = "" Then Exit Sub

        ' The edited component is reused only when its class matches the tab's family. If a Bolt
        ' is being edited and the nut tab is chosen, a new Nut is made, but because m_objShapePart
        ' is set, it is built into the same shape by CreateInPart.
        Dim cComp As Object = m_cCompToEdit
        Select Case m_iIDFamily
            Case 0 : If Not TypeOf cComp Is Bolt Then cComp = New Bolt()
            Case 1 : If Not TypeOf cComp Is Screw Then cComp = New Screw()
            Case 2 : If Not TypeOf cComp Is ScrewNoHead Then cComp = New ScrewNoHead()
            Case 3 : If Not TypeOf cComp Is Washer Then cComp = New Washer()
            Case Else : If Not TypeOf cComp Is Nut Then cComp = New Nut()
        End Select

        ' With Option Strict Off, these members are resolved at run time on whichever class cComp
        ' holds.
        cComp.IDNormativa = m_iIDNorma
        cComp.IDTypeComponent = m_iIDComponent
        cComp.Normative = cNorm.Name
        cComp.NormativeDescription = cNorm.Description
        cComp.FileData = cNorm.FileDim
        cComp.FileMaterial = cNorm.FileMat
        cComp.Code = ComboMeasure.Text
        cComp.Material = ComboMaterial.Text
        ' The material's density (kg/dm3) and texture, from the normative's material file.
        Dim strTexture As String = ""
        ' GetMaterialDensity returns the density and fills strTexture through its ByRef argument.
        cComp.Density = DataUtils.GetMaterialDensity(Utils.GetMaterialFolder() & cNorm.FileMat, ComboMaterial.Text, strTexture)
        cComp.Texture = strTexture
        If m_iIDFamily <= 2 Then
            If txtLength.Visible Then
                ' The bar's length is not in its table row: it goes to the shape as typed, in the
                ' page's units.
                Dim objPage As Object = If(m_objShapePart Is Nothing, m_cPlacement.Page, m_objShapePart.Page)
                cComp.Length = Utils.MMToPageUnits(objPage, Val(txtLength.Text))
            Else
                ' The table's length, which picks the row.
                cComp.Length = Val(ComboLength.Text)
            End If
        End If
        cComp.AddToBOM = ToggleBOM.Checked
        cComp.AddPrefixTOPartNumber = TogglePNPrefix.Checked
        cComp.PrefixPartNumber = txtBOMPrefix.Text
        ' Math.Max turns a combo with no selection (-1) into mode 0.
        cComp.PartNumberAuto = Math.Max(ComboPNMode.SelectedIndex, 0)
        cComp.PartNameMode = Math.Max(ComboPartName.SelectedIndex, 0)
        cComp.PartNumber = txtPN.Text
        cComp.Description = txtDescr.Text
        cComp.CustomData = GetGridCustomData()
        If m_iIDFamily <= 1 Then
            cComp.HoleTypeFirst = m_iHoleStart
            cComp.HoleTypeMiddle = m_iHoleInter
            cComp.HoleTypeLast = m_iHoleLast
            cComp.HoleLengthAsScrew = m_bHoleLenAsScrew
            ' For a THREAD hole the pitch index goes in; otherwise the tolerance index goes in
            ' when its toggle is on, and -1 when it is off. For example, a threaded first hole
            ' with thick pitch gives 1, and a plain hole with ToggleToll1 off gives -1.
            cComp.HoleTollID1 = If(m_iHoleStart = HoleType.THREAD, ComboPitch1.SelectedIndex, If(ToggleToll1.Checked, ComboToll1.SelectedIndex, -1))
            cComp.HoleTollID2 = If(m_iHoleInter = HoleType.THREAD, ComboPitch2.SelectedIndex, If(ToggleToll2.Checked, ComboToll2.SelectedIndex, -1))
            cComp.HoleTollID3 = If(m_iHoleLast = HoleType.THREAD, ComboPitch3.SelectedIndex, If(ToggleToll3.Checked, ComboToll3.SelectedIndex, -1))
        ElseIf m_iIDFamily = 2 Then
            cComp.HoleType = m_iHoleScrewND
            ' Headless screws take one hole type and a depth; Val of an empty box gives 0.
            cComp.HoleDepth = Val(txtHoleLength.Text)
        End If

        If m_objShapePart Is Nothing Then
            ' The first build creates the shape under the Placement's parent, then moves and turns
            ' it to the drop point. Later builds go into the existing shape, which keeps its
            ' position, so repeated Apply does not add more shapes.
            m_objShapePart = cComp.Create(m_cPlacement.Parent)
            Dim cPos As ICAOCommon.ICVector4d = m_cPlacement.VecPosition
            Dim cRot As ICAOCommon.ICVector4d = m_cPlacement.VecRotation
            Utils.SetShapePosition(m_objShapePart, cPos.X, cPos.Y, cPos.Z)
            Utils.SetShapeRotation(m_objShapePart, cRot.X, cRot.Y, cRot.Z, m_cPlacement.AngleRotation)
        Else
            cComp.CreateInPart(m_objShapePart)
        End If
        ' Keeping the component lets the next Apply reuse the same object when the family is
        ' unchanged.
        m_cCompToEdit = cComp
        m_cIZElement = CType(cComp.IZElementPart, interop.ICApiIronCAD.IZElement)
        ' The holes along the axis (bolts and screws: first, middle and last part; headless screws:
        ' the part they sit in), when drilling is on.
        If bUpdateHole Then
            If m_iIDFamily <= 1 Then
                cComp.updateFastenerHole(False)
            ElseIf m_iIDFamily = 2 Then
                cComp.updateHole()
            End If
        End If
        ' The boxes are read back from the component so they show the part number and description
        ' it holds after building.
        txtPN.Text = cComp.PartNumber
        txtDescr.Text = cComp.Description
    End Sub

    ''' <summary>
    ''' The custom grid row by row (title and value; empty rows stay empty slots, which the
    ''' components fill with the material, size, norm and length and the table's own entries).
    ''' </summary>
    Private Function GetGridCustomData() As tCustomData()
        ' One entry per grid row, 25 with the grid built by initGridCustom, in row order.
        Dim arr(GridCustom.RowCount - 1) As tCustomData
        For i As Integer = 0 To GridCustom.RowCount - 1
            arr(i).strTitle = CStr(GridCustom.Rows(i).Cells(0).Value)
            arr(i).strValue = CStr(GridCustom.Rows(i).Cells(1).Value)
        Next
        Return arr
    End Function

#End Region


#Region "Holes"

    ' The hole chosen for the first, middle and last part (bolts, screws) and for the headless
    ' screw: the option's Tag is the HoleType, its picture goes to the drop-down button.
    Private Sub OptHoles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            OptFirstHole0.CheckedChanged, OptFirstHole1.CheckedChanged, OptFirstHole2.CheckedChanged, OptFirstHole3.CheckedChanged,
            OptInterHole0.CheckedChanged, OptInterHole1.CheckedChanged, OptInterHole2.CheckedChanged,
            OptLastHole0.CheckedChanged, OptLastHole1.CheckedChanged, OptLastHole2.CheckedChanged, OptLastHole3.CheckedChanged,
            OptHoleScrewND0.CheckedChanged, OptHoleScrewND1.CheckedChanged, OptHoleScrewND2.CheckedChanged
        Dim thisOption As RadioButton = sender
        ' This is the same filter as for the types: only the option that became checked is
        ' handled. Its Tag gives the HoleType.
        If Not thisOption.Checked Then Exit Sub
        Dim iType As HoleType = CType(Val(thisOption.Tag), HoleType)
        If thisOption.Name.StartsWith("OptFirstHole") Then
            m_iHoleStart = iType
            dropBtnHole1.CloseUp()
        ElseIf thisOption.Name.StartsWith("OptInterHole") Then
            m_iHoleInter = iType
            dropBtnHole2.CloseUp()
        ElseIf thisOption.Name.StartsWith("OptLastHole") Then
            m_iHoleLast = iType
            dropBtnHole3.CloseUp()
        Else
            m_iHoleScrewND = iType
            dropBtnHoleScrewND.CloseUp()
        End If
        ' The dialog's hole items are refreshed after every hole pick.
        UpdateHoleItesDialog()
    End Sub

    Private Sub ToggleHole1ScrewLen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleHole1ScrewLen.CheckedChanged
        m_bHoleLenAsScrew = ToggleHole1ScrewLen.Checked
    End Sub

    ' One drilling switch for the three tabs' toggles; the hole buttons follow it.
    Private Sub ToggleHoleAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleHoleAuto1.CheckedChanged, ToggleHoleAuto2.CheckedChanged, ToggleHoleAuto3.CheckedChanged
        ' Setting another toggle's Checked re-enters this handler with that toggle as sender. The
        ' inequality test stops further changes once all three agree, which ends the re-entry.
        Dim bOn As Boolean = CType(sender, CheckBox).Checked
        For Each cToggle As CheckBox In New CheckBox() {ToggleHoleAuto1, ToggleHoleAuto2, ToggleHoleAuto3}
            If cToggle.Checked <> bOn Then cToggle.Checked = bOn
        Next
        dropBtnHoleComp0.Enabled = bOn
        dropBtnHoleComp1.Enabled = bOn
        dropBtnHoleComp2.Enabled = bOn
    End Sub

    Private Sub ToggleToll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleToll1.CheckedChanged, ToggleToll2.CheckedChanged, ToggleToll3.CheckedChanged
        ' Each tolerance list is shown only while its toggle is on. updateComponent reads the
        ' toggles, not the lists' visibility.
        ComboToll1.Visible = ToggleToll1.Checked
        ComboToll2.Visible = ToggleToll2.Checked
        ComboToll3.Visible = ToggleToll3.Checked
    End Sub

#End Region


#Region "Named settings"

    ' A named setting is a copy of the dialog's saved state (section "Fasteners", as saveSettings
    ' writes it) in section "Setting<id>", listed in section "Settings" (id = name), as dlgAssembly
    ' keeps its own; the first entry (id 0) stands for none.
    Private Const SETTINGS_APP As String = "IronPROXT-Fasteners"

    Private Sub populateComboSettings()
        ' Entry 0, an empty name with id 0, is the placeholder.
        ComboSettings.Items.Clear()
        ComboSettings.Items.Add(New dlgAssembly.SettingInfo("", 0))
        ' GetAllSettings returns Nothing when the section does not exist, so with no saved
        ' settings only the placeholder remains. Each row is (key, value), meaning (id, name).
        Dim astrSettings(,) As String = GetAllSettings(SETTINGS_APP, "Settings")
        If astrSettings IsNot Nothing Then
            For i As Integer = 0 To astrSettings.GetUpperBound(0)
                ComboSettings.Items.Add(New dlgAssembly.SettingInfo(astrSettings(i, 1), CInt(Val(astrSettings(i, 0)))))
            Next
        End If
        ' A rebuilt list has no selection, so both buttons wait until a real entry is picked.
        btnApplySetting.Enabled = False
        btnDeleteSetting.Enabled = False
    End Sub

    Private Sub CopySettings(ByVal strFrom As String, ByVal strTo As String)
        ' Each key of the source is written to the target. Keys that exist only in the target are
        ' left as they were.
        Dim astr(,) As String = GetAllSettings(SETTINGS_APP, strFrom)
        If astr Is Nothing Then Exit Sub
        For i As Integer = 0 To astr.GetUpperBound(0)
            SaveSetting(SETTINGS_APP, strTo, astr(i, 0), astr(i, 1))
        Next
    End Sub

    Private Sub ComboSettings_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSettings.SelectedIndexChanged
        Dim cInfo As dlgAssembly.SettingInfo = TryCast(ComboSettings.SelectedItem, dlgAssembly.SettingInfo)
        ' The placeholder and no selection both disable Apply and Delete.
        btnApplySetting.Enabled = cInfo IsNot Nothing AndAlso cInfo.ID > 0
        btnDeleteSetting.Enabled = btnApplySetting.Enabled
    End Sub

    Private Sub BtnSaveSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSaveSettings.Click
        ' 024's name prompt; its text box is reached by name (it is Friend there).
        Dim fName As New Holes.dlgSettingName
        Dim txtName As Control = fName.Controls.Find("txtSettingName", True)(0)
        ' The default name is the normative, the size and, when the length list is shown, "x" and
        ' the length. For example, normative N, size M8 and length 40 give "N M8x40"; a threaded
        ' bar gives "N M8".
        txtName.Text = ComboNormative.Text & " " & ComboMeasure.Text & If(ComboLength.Visible, "x" & ComboLength.Text, "")
        If fName.ShowDialog() = DialogResult.OK AndAlso txtName.Text.Trim() <> "" Then
            ' The new id is one above the highest listed. Ids 1 and 4 give 5, so a deleted id is
            ' reused only if it was the highest.
            Dim iID As Integer = 1
            For Each cInfo As dlgAssembly.SettingInfo In ComboSettings.Items
                If cInfo.ID >= iID Then iID = cInfo.ID + 1
            Next
            ' saveSettings runs first so the "Fasteners" section holds the dialog's current state
            ' before it is copied.
            saveSettings()
            CopySettings("Fasteners", "Setting" & iID)
            SaveSetting(SETTINGS_APP, "Settings", CStr(iID), txtName.Text.Trim())
            populateComboSettings()
        End If
        ' A form shown with ShowDialog is not disposed when it closes, hence the explicit Dispose.
        fName.Dispose()
    End Sub

    Private Sub btnApplySetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApplySetting.Click
        Dim cInfo As dlgAssembly.SettingInfo = TryCast(ComboSettings.SelectedItem, dlgAssembly.SettingInfo)
        If cInfo Is Nothing OrElse cInfo.ID <= 0 Then Exit Sub
        ' The named setting is copied over the saved state and then read back. It also becomes
        ' what the next opening of the dialog restores.
        CopySettings("Setting" & cInfo.ID, "Fasteners")
        getSettings()
        GetHoleSettings()
    End Sub

    Private Sub btnDeleteSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteSetting.Click
        Dim cInfo As dlgAssembly.SettingInfo = TryCast(ComboSettings.SelectedItem, dlgAssembly.SettingInfo)
        If cInfo Is Nothing OrElse cInfo.ID <= 0 Then Exit Sub
        ' Errors from DeleteSetting, such as a missing key or section, are ignored, and the list
        ' is rebuilt either way.
        Try
            DeleteSetting(SETTINGS_APP, "Settings", CStr(cInfo.ID))
            DeleteSetting(SETTINGS_APP, "Setting" & cInfo.ID)
        Catch ex As Exception
        End Try
        populateComboSettings()
    End Sub

#End Region

End Class
