Partial Public Class dlgAssembly

    ' Handlers the designer's controls raise and the first pieces left without a method; the
    ' custom grids of the screw and of washers 1 and 1A work as those of dlgAssembly.CustomGrids.vb.

#Region "Custom grids of the screw and washers 1 and 1A"
    ' The title and value combos laid over each grid.
    Private Function CustomCombos(ByVal cGrid As DataGridView) As ComboBox()
        If cGrid Is GridCustomW1 Then Return {ComboCustomTitlesW1, ComboCustomValuesW1}
        If cGrid Is GridCustomW1A Then Return {ComboCustomTitlesW1A, ComboCustomValuesW1A}
        Return {ComboCustomTitles, ComboCustomValues}
    End Function

    Private Sub GridCustom_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridCustom.CellEnter, GridCustomW1.CellEnter
        If m_bOnInit = True Then Exit Sub
        Dim cGrid As DataGridView = sender
        Dim aCombo() As ComboBox = CustomCombos(cGrid)
        Try
            ' Column 0 gets the title combo, the value column the values of the row's title.
            Dim cShown As ComboBox = aCombo(If(e.ColumnIndex = 0, 0, 1))
            Dim cHidden As ComboBox = aCombo(If(e.ColumnIndex = 0, 1, 0))
            If e.ColumnIndex <> 0 Then DataUtils.populateComboItems(CStr(cGrid.Rows(e.RowIndex).Cells(e.ColumnIndex - 1).Value), cShown)
            Dim r As Rectangle = cGrid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            cShown.Parent = cGrid.Parent
            cShown.BringToFront()
            cShown.Left = cGrid.Left + r.Left
            cShown.Top = cGrid.Top + r.Top
            cShown.Width = r.Width
            cShown.Tag = cGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)
            cShown.Text = If(cGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing, "", CStr(cGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value))
            cShown.DropDownWidth = CInt(1.5 * cShown.Width)
            cShown.Visible = True
            cHidden.Visible = False
            cHidden.Tag = Nothing
            cGrid.EndEdit()
            cShown.Focus()
        Catch ex As Exception
        End Try
    End Sub

    ' The combo's text goes into the cell it is bound to (its Tag).
    Private Sub ComboCustom_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged, ComboCustomValues.TextChanged, ComboCustomTitlesW1.TextChanged, ComboCustomValuesW1.TextChanged, ComboCustomTitlesW1A.TextChanged, ComboCustomValuesW1A.TextChanged
        If m_bOnInit = True Then Exit Sub
        Dim cCombo As ComboBox = sender
        Dim c As DataGridViewCell = TryCast(cCombo.Tag, DataGridViewCell)
        If c IsNot Nothing Then c.Value = cCombo.Text
    End Sub

    Private Sub GridCustom_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles GridCustom.Scroll, GridCustomW1.Scroll, GridCustomW1A.Scroll
        For Each cCombo As ComboBox In CustomCombos(sender)
            cCombo.Visible = False
        Next
    End Sub

    Private Sub TabData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabData.Click, TabDataW1.Click, TabDataW1A.Click
        Dim cGrid As DataGridView = If(sender Is TabDataW1, GridCustomW1, If(sender Is TabDataW1A, GridCustomW1A, GridCustom))
        For Each cCombo As ComboBox In CustomCombos(cGrid)
            cCombo.Visible = False
        Next
        cGrid.ClearSelection()
    End Sub
#End Region

#Region "Norm, materials, holes"
    ' Another norm folder: every part's norms are listed again.
    Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged
        m_iIDNorma = ComboNorma.SelectedIndex
        For iComp As Integer = 0 To 5
            Try
                populateComboNormative(iComp)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ' With "all materials" on, the screw's material is taken by every part whose list holds it.
    Private Sub ComboMaterialScrew_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboMaterialScrew.SelectedIndexChanged
        If ToggleAllMaterial.Checked Then SetAllMaterials()
        SetToolTipInfo1()
    End Sub

    Private Sub ToggleAllMaterial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAllMaterial.CheckedChanged
        If ToggleAllMaterial.Checked Then SetAllMaterials()
    End Sub

    Private Sub SetAllMaterials()
        For iComp As Integer = 1 To 5
            Dim ind As Integer = CompMaterialCombo(iComp).FindStringExact(ComboMaterialScrew.Text)
            If ind >= 0 Then CompMaterialCombo(iComp).SelectedIndex = ind
        Next
    End Sub

    Private Sub ToggleHole1ScrewLen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleHole1ScrewLen.CheckedChanged
        m_bHoleLenAsScrew = ToggleHole1ScrewLen.Checked
    End Sub

    ' The add-in's drilling switch (read back by Utils.IsHoleElaborationActive): the hole
    ' choices are offered only while it is on.
    Private Sub ToggleHoleAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleHoleAuto.CheckedChanged
        dropBtnHoleComp.Enabled = ToggleHoleAuto.Checked
        If m_bOnInit Then Exit Sub
        My.Computer.Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT\Fasteners").SetValue("HoleElaboration", If(ToggleHoleAuto.Checked, "1", "0"))
    End Sub

    ' A hole's tolerance list is shown while its tolerance is on.
    Private Sub ToggleToll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleToll1.CheckedChanged, ToggleToll2.CheckedChanged, ToggleToll3.CheckedChanged
        If sender Is ToggleToll1 Then ComboToll1.Visible = ToggleToll1.Checked
        If sender Is ToggleToll2 Then ComboToll2.Visible = ToggleToll2.Checked
        If sender Is ToggleToll3 Then ComboToll3.Visible = ToggleToll3.Checked
    End Sub
#End Region

#Region "Length from the parts crossed"
    ' Lists the parts the axis crosses under the drop and opens the list.
    Private Sub dropPartIntersection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dropPartIntersection.Click
        FillIntersections()
        If UltraListViewIntersection.Items.Count > 0 Then dropPartIntersection.DropDown()
    End Sub

    ' The part picked in the list is the last one clamped: the grip runs down to it, then the
    ' length is worked out and the assembly rebuilt.
    Private Sub UltraListViewIntersection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraListViewIntersection.Click
        If UltraListViewIntersection.SelectedItems.Count = 0 Then Exit Sub
        Dim iLast As Integer = UltraListViewIntersection.Items.IndexOf(UltraListViewIntersection.SelectedItems(0))
        Dim lst = GetIntersections()
        If iLast < 0 Or iLast >= lst.Count Then Exit Sub
        m_dGrip = lst(iLast).Item2 + lst(iLast).Item3
        SetToolTipInfo2()
        dropPartIntersection.CloseUp()
        btnCalcLen_Click(btnCalcLen, EventArgs.Empty)
    End Sub

    Private Sub btnCalcLen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalcLen.Click
        CalcLength()
        updateComponent(False)
        SetToolTipInfo5()
    End Sub
#End Region

#Region "Named settings"
    Private Sub BtnSaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSaveSettings.Click
        ' 024's name prompt; its text box is reached by name (it is Friend there).
        Dim fName As New Holes.dlgSettingName
        Dim txtName As Control = fName.Controls.Find("txtSettingName", True)(0)
        txtName.Text = ComboMeasure.Text & "x" & ComboLength.Text & " " & ComboNormativeScrew.Text
        If fName.ShowDialog() = DialogResult.OK Then
            Dim strName As String = txtName.Text.Trim()
            If strName <> "" Then
                Dim iID As Integer = 1
                For Each cInfo As SettingInfo In ComboSettings.Items
                    If cInfo.ID >= iID Then iID = cInfo.ID + 1
                Next
                SaveSetting(SETTINGS_APP, "Settings", CStr(iID), strName)
                WriteSettings("Setting" & iID)
                populateComboSettings(ComboSettings)
            End If
        End If
        fName.Dispose()
    End Sub

    Private Sub btnApplySetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplySetting.Click
        Dim cInfo As SettingInfo = TryCast(ComboSettings.SelectedItem, SettingInfo)
        If cInfo Is Nothing OrElse cInfo.ID <= 0 Then Exit Sub
        ReadSettings("Setting" & cInfo.ID)
        ReadHoleSettings("Setting" & cInfo.ID)
        updateComponent(False)
    End Sub

    Private Sub btnDeleteSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSetting.Click
        Dim cInfo As SettingInfo = TryCast(ComboSettings.SelectedItem, SettingInfo)
        If cInfo Is Nothing OrElse cInfo.ID <= 0 Then Exit Sub
        Try
            DeleteSetting(SETTINGS_APP, "Settings", CStr(cInfo.ID))
            DeleteSetting(SETTINGS_APP, "Setting" & cInfo.ID)
        Catch ex As Exception
        End Try
        populateComboSettings(ComboSettings)
    End Sub
#End Region
End Class
