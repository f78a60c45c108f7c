Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinTabControl

Partial Public Class dlgFasteners
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Private Function"


    ''' <summary>
    ''' Fills the dialog from m_cCompToEdit, building it from m_objShapePart only when none was set.
    ''' The family is read from the shape part, so a preset component of another family makes
    ''' DirectCast throw InvalidCastException. A family with no Case leaves the dialog untouched.
    ''' Tab index follows the family: bolt 0, screw 1, SCREWNOHEAD 2, washer 3, nut 4.
    ''' </summary>
    Private Sub updateDialog()

        Dim iType As ComponentFamily
        iType = GetFamilyOfComponent(m_objShapePart)

        ' No Try surrounds this Select, so an exception inside a branch, such as an out-of-range
        ' SelectedIndex or a failed cast, goes to the caller. The dialog is then only partly
        ' filled, and every control set before the failing statement keeps its new value.
        Select Case iType
            Case ComponentFamily.BOLT
                '---
                TabTypes.Tabs.Item(0).Visible = True
                ' Tab 0 is shown just before it is selected here, so the selection is never made
                ' on a hidden tab. The tabs of the other families are hidden only afterwards.
                TabTypes.SelectedTab = TabTypes.Tabs.Item(0)
                ' Tab 1 is neither shown nor hidden here, so it keeps the visibility it already
                ' had.
                TabTypes.Tabs.Item(2).Visible = False
                TabTypes.Tabs.Item(3).Visible = False
                TabTypes.Tabs.Item(4).Visible = False
                '---
                If m_cCompToEdit Is Nothing Then m_cCompToEdit = New Bolt(m_objShapePart)
                ' cComp gives typed access to the component for every read below. All values shown
                ' in the dialog come from it, not from the registry settings that getSettings
                ' restores.
                Dim cComp As Bolt = DirectCast(m_cCompToEdit, Bolt)
                ' m_iIDComponent is the value saveSettings later writes as ComponentAct. The value
                ' 5 selects the manual-length path further down.
                m_iIDComponent = cComp.IDTypeComponent
                ' m_iIDNorma is kept until the material step, where it is used as the ComboNorma
                ' index.
                m_iIDNorma = cComp.IDNormativa
                ' Type IDs are one-based here: ID 1 selects image 0.
                dropBtnScrew1.Appearance.Image = getBoltImage(m_iIDComponent - 1)
                ' The Tag now holds an Integer, while getSettings stores the registry text there.
                ' Both are saved as Component1 by saveSettings, and the image lookup subtracts one
                ' either way.
                dropBtnScrew1.Tag = m_iIDComponent
                ' Must run before SyncComboNormative, which only searches the items now in
                ' ComboNormative.
                populateComboNormative()
                '--- Normative
                Dim iFound As Integer = SyncComboNormative(cComp.Normative, cComp.FileData)
                ' When SyncComboNormative returns -1, ComboNormative keeps the selection it had
                ' after being filled, so the normative shown may differ from the component's.
                If iFound >= 0 Then ComboNormative.SelectedIndex = iFound
                '--- Measure
                iFound = ComboMeasure.FindStringExact(cComp.Code)
                ' FindStringExact needs the whole item text to match the component code. With no
                ' match, the measure selection is left as it was.
                If iFound >= 0 Then ComboMeasure.SelectedIndex = iFound
                '---Length
                If m_iIDComponent <> 5 Then
                    ' Length text is built with the current culture, so a decimal comma is turned
                    ' into a dot to match the list, e.g. 12,5 becomes "12.5". FindString matches
                    ' the first item that begins with the text, not the whole item.
                    iFound = ComboLength.FindString(cComp.Length.ToString.Replace(",", "."))
                    ' Because the match is by prefix, a length of 12 searched as "12" selects an
                    ' item such as "120" if that item lies before "12" in the list. A length with
                    ' no matching item leaves the previous selection.
                    If iFound >= 0 Then ComboLength.SelectedIndex = iFound
                Else
                    ' Component ID 5 is the case that getSettings also routes to the text box. The
                    ' length is shown as typed text with the same comma-to-dot change, and the
                    ' hole component button is hidden along with the list.
                    txtLength.Text = cComp.Length.ToString.Replace(",", ".")
                    ComboLength.Visible = False
                    txtLength.Visible = True
                    dropBtnHoleComp0.Visible = False

                End If
                '--- Material
                ComboNorma.SelectedIndex = m_iIDNorma
                iFound = ComboMaterial.FindStringExact(cComp.Material)
                If iFound >= 0 Then ComboMaterial.SelectedIndex = iFound
                '---
                TogglePNPrefix.Checked = cComp.AddPrefixTOPartNumber
                ToggleBOM.Checked = cComp.AddToBOM
                ' PartNumberAuto, and PartNameMode below, are likewise taken as SelectedIndex
                ' values without a count check.
                ComboPNMode.SelectedIndex = cComp.PartNumberAuto
                txtBOMPrefix.Text = cComp.PrefixPartNumber
                txtDescr.Text = cComp.Description
                txtPN.Text = cComp.PartNumber
                ' The part element is held in m_cIZElement as the IronCAD API element interface.
                ' CType raises InvalidCastException if the object cannot be viewed as an
                ' IZElement.
                m_cIZElement = CType(cComp.IZElementPart, interop.ICApiIronCAD.IZElement)
                ComboPartName.SelectedIndex = cComp.PartNameMode
                Dim arrTemp As tCustomData() = cComp.CustomData
                ' When CustomData is Nothing, the grid is left as it was. Rows are never cleared
                ' before being written, so rows past the last written entry keep their earlier
                ' contents.
                If Not (arrTemp Is Nothing) Then
                    ' i runs over every array entry, including skipped ones, so the grid row used
                    ' always equals the entry's position in CustomData.
                    For i As Integer = 0 To arrTemp.Length - 1
                        ' VB string equality treats Nothing as "", so entries with a missing title
                        ' or value are skipped too; both halves of Or are always evaluated.
                        If arrTemp(i).strTitle = "" Or arrTemp(i).strValue = "" Then Continue For
                        ' Adds five rows as soon as index i reaches the grid's last row, so row i
                        ' exists before it is written; e.g. with RowCount 1 and i = 0 the grid
                        ' grows to 6 rows. Rows are addressed by the array index, so a skipped
                        ' entry leaves its row unchanged rather than closing the gap.
                        If i >= (GridCustom.RowCount - 1) Then GridCustom.Rows.Add(5)
                        ' Cell 0 takes the title and cell 1 the value of entry i.
                        GridCustom.Rows(i).Cells(0).Value = arrTemp(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = arrTemp(i).strValue
                    Next
                End If
                '---
                m_iHoleStart = cComp.HoleTypeFirst
                m_iHoleInter = cComp.HoleTypeMiddle
                m_iHoleLast = cComp.HoleTypeLast
                m_bHoleLenAsScrew = cComp.HoleLengthAsScrew

                ' The image list is indexed by the numeric value of HoleType, so its images must
                ' stay in enum order.
                dropBtnHole1.Appearance.Image = ImageListHoles.Images.Item(CInt(m_iHoleStart))
                ' The Tag stores the HoleType value itself, matching what UpdateHoleItesDialog
                ' puts there.
                dropBtnHole1.Tag = m_iHoleStart
                dropBtnHole2.Appearance.Image = ImageListHoles.Images.Item(CInt(m_iHoleInter))
                dropBtnHole2.Tag = m_iHoleInter
                dropBtnHole3.Appearance.Image = ImageListHoles.Images.Item(CInt(m_iHoleLast))
                dropBtnHole3.Tag = m_iHoleLast

                ToggleHole1ScrewLen.Checked = m_bHoleLenAsScrew

                ' All three auto toggles mirror one state, and the hole component buttons are
                ' enabled only when it is active.
                ToggleHoleAuto1.Checked = IsHoleElaborationActive()
                ToggleHoleAuto2.Checked = ToggleHoleAuto1.Checked
                ToggleHoleAuto3.Checked = ToggleHoleAuto1.Checked

                ' For component ID 5 this button was hidden above; setting Enabled does not show
                ' it again.
                dropBtnHoleComp0.Enabled = ToggleHoleAuto1.Checked
                dropBtnHoleComp1.Enabled = ToggleHoleAuto1.Checked
                dropBtnHoleComp2.Enabled = ToggleHoleAuto1.Checked
                '-----
                If cComp.HoleTollID1 >= 0 Then
                    ' A NOHOLE start hole gets its tolerance unchecked, hidden and disabled, so
                    ' saveSettings later writes TollActive as 0.
                    If m_iHoleStart = HoleType.NOHOLE Then
                        ToggleToll1.Checked = False
                        ComboToll1.Visible = False
                        ' SelectedIndex = 0 needs at least one item in the combo, otherwise it
                        ' throws ArgumentOutOfRangeException.
                        ComboToll1.SelectedIndex = 0
                        ToggleToll1.Enabled = False
                    ElseIf m_iHoleStart = HoleType.THREAD Then
                        ' In the THREAD branch, ToggleToll1 and ComboToll1 are not touched and
                        ' keep their earlier state. Likewise, ComboPitch1 is never hidden in the
                        ' other branches here.
                        ComboPitch1.Visible = True
                        ' The Count test keeps the index in range. An ID equal to or beyond the
                        ' item count leaves the previous pitch selection.
                        If ComboPitch1.Items.Count > cComp.HoleTollID1 Then ComboPitch1.SelectedIndex = cComp.HoleTollID1
                    Else
                        ToggleToll1.Checked = True
                        ComboToll1.Visible = True
                        If ComboToll1.Items.Count > cComp.HoleTollID1 Then ComboToll1.SelectedIndex = cComp.HoleTollID1
                    End If
                Else
                    ' A negative ID means no tolerance: the toggle is cleared and the combo
                    ' hidden. For the start hole, ToggleToll1 stays enabled, unlike the middle and
                    ' last holes.
                    ToggleToll1.Checked = False
                    ComboToll1.Visible = False
                    ' Index 0 is selected even though the combo is hidden, so saveSettings will
                    ' store 0 as HoleToll.
                    ComboToll1.SelectedIndex = 0
                End If
                ' The middle hole follows the start-hole rules, using HoleTollID2, ComboPitch2,
                ' ComboToll2 and ToggleToll2.
                If cComp.HoleTollID2 >= 0 Then
                    If m_iHoleInter = HoleType.NOHOLE Then
                        ToggleToll2.Checked = False
                        ComboToll2.Visible = False
                        ComboToll2.SelectedIndex = 0
                        ToggleToll2.Enabled = False
                    ElseIf m_iHoleInter = HoleType.THREAD Then
                        ComboPitch2.Visible = True
                        If ComboPitch2.Items.Count > cComp.HoleTollID2 Then ComboPitch2.SelectedIndex = cComp.HoleTollID2
                    Else
                        ToggleToll2.Checked = True
                        ComboToll2.Visible = True
                        If ComboToll2.Items.Count > cComp.HoleTollID2 Then ComboToll2.SelectedIndex = cComp.HoleTollID2
                    End If
                Else
                    ToggleToll2.Checked = False
                    ComboToll2.Visible = False
                    ComboToll2.SelectedIndex = 0
                    ' Here a negative ID also disables ToggleToll2, which the start hole does not
                    ' do.
                    ToggleToll2.Enabled = False
                End If

                ' The last hole uses the same three-way rule. UpdateHoleItesDialog shows
                ' ComboPitch3 for every type except SIMPLE and NOHOLE, but this code makes it
                ' visible only in the THREAD branch.
                If cComp.HoleTollID3 >= 0 Then
                    If m_iHoleLast = HoleType.NOHOLE Then
                        ToggleToll3.Checked = False
                        ComboToll3.Visible = False
                        ComboToll3.SelectedIndex = 0
                        ToggleToll3.Enabled = False
                    ElseIf m_iHoleLast = HoleType.THREAD Then
                        ComboPitch3.Visible = True
                        If ComboPitch3.Items.Count > cComp.HoleTollID3 Then ComboPitch3.SelectedIndex = cComp.HoleTollID3
                    Else
                        ToggleToll3.Checked = True
                        ComboToll3.Visible = True
                        If ComboToll3.Items.Count > cComp.HoleTollID3 Then ComboToll3.SelectedIndex = cComp.HoleTollID3
                    End If
                Else
                    ' A negative ID for the last hole disables ToggleToll3 before unchecking it.
                    ToggleToll3.Enabled = False
                    ToggleToll3.Checked = False
                    ComboToll3.Visible = False
                    ComboToll3.SelectedIndex = 0
                End If
            ' The screw branch mirrors the bolt branch with these differences: it keeps tab 0
            ' visible and uses dropBtnScrew2 and getScrewImage. It always matches length in the
            ' list, with no manual mode, and it sets the hole auto toggles before loading the hole
            ' fields.
            Case ComponentFamily.SCREW
                '---
                TabTypes.Tabs.Item(0).Visible = True
                ' Tab 0 stays visible next to tab 1, which is the one selected.
                TabTypes.Tabs.Item(1).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs.Item(1)
                TabTypes.Tabs.Item(2).Visible = False
                TabTypes.Tabs.Item(3).Visible = False
                TabTypes.Tabs.Item(4).Visible = False
                '---
                If m_cCompToEdit Is Nothing Then m_cCompToEdit = New Screw(m_objShapePart)
                Dim cComp As Screw = DirectCast(m_cCompToEdit, Screw)
                m_iIDComponent = cComp.IDTypeComponent
                m_iIDNorma = cComp.IDNormativa
                dropBtnScrew2.Appearance.Image = getScrewImage(m_iIDComponent - 1)
                dropBtnScrew2.Tag = m_iIDComponent
                populateComboNormative()
                '--- Normative
                Dim iFound As Integer = SyncComboNormative(cComp.Normative, cComp.FileData)
                If iFound >= 0 Then ComboNormative.SelectedIndex = iFound
                '--- Measure
                iFound = ComboMeasure.FindStringExact(cComp.Code)
                If iFound >= 0 Then ComboMeasure.SelectedIndex = iFound
                '--- Length
                iFound = ComboLength.FindString(cComp.Length.ToString.Replace(",", "."))
                If iFound >= 0 Then ComboLength.SelectedIndex = iFound
                '--- Material
                iFound = ComboMaterial.FindStringExact(cComp.Material)
                If iFound >= 0 Then ComboMaterial.SelectedIndex = iFound
                '-----
                ComboNorma.SelectedIndex = m_iIDNorma
                TogglePNPrefix.Checked = cComp.AddPrefixTOPartNumber
                ToggleBOM.Checked = cComp.AddToBOM
                ComboPNMode.SelectedIndex = cComp.PartNumberAuto
                ComboPartName.SelectedIndex = cComp.PartNameMode
                txtBOMPrefix.Text = cComp.PrefixPartNumber
                txtDescr.Text = cComp.Description
                txtPN.Text = cComp.PartNumber
                m_cIZElement = CType(cComp.IZElementPart, interop.ICApiIronCAD.IZElement)
                Dim arrTemp As tCustomData() = cComp.CustomData
                If Not (arrTemp Is Nothing) Then
                    For i As Integer = 0 To arrTemp.Length - 1
                        If arrTemp(i).strTitle = "" Or arrTemp(i).strValue = "" Then Continue For
                        If i >= (GridCustom.RowCount - 1) Then GridCustom.Rows.Add(5)
                        GridCustom.Rows(i).Cells(0).Value = arrTemp(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = arrTemp(i).strValue
                    Next
                End If

                ToggleHoleAuto1.Checked = IsHoleElaborationActive()
                ToggleHoleAuto2.Checked = ToggleHoleAuto1.Checked
                ToggleHoleAuto3.Checked = ToggleHoleAuto1.Checked

                dropBtnHoleComp0.Enabled = ToggleHoleAuto1.Checked
                dropBtnHoleComp1.Enabled = ToggleHoleAuto1.Checked
                dropBtnHoleComp2.Enabled = ToggleHoleAuto1.Checked
                '---
                m_iHoleStart = cComp.HoleTypeFirst
                m_iHoleInter = cComp.HoleTypeMiddle
                m_iHoleLast = cComp.HoleTypeLast
                m_bHoleLenAsScrew = cComp.HoleLengthAsScrew

                dropBtnHole1.Appearance.Image = ImageListHoles.Images.Item(CInt(m_iHoleStart))
                dropBtnHole1.Tag = m_iHoleStart
                dropBtnHole2.Appearance.Image = ImageListHoles.Images.Item(CInt(m_iHoleInter))
                dropBtnHole2.Tag = m_iHoleInter
                dropBtnHole3.Appearance.Image = ImageListHoles.Images.Item(CInt(m_iHoleLast))
                dropBtnHole3.Tag = m_iHoleLast

                ToggleHole1ScrewLen.Checked = m_bHoleLenAsScrew

                '-----
                If cComp.HoleTollID1 >= 0 Then
                    If m_iHoleStart = HoleType.NOHOLE Then
                        ToggleToll1.Checked = False
                        ComboToll1.Visible = False
                        ComboToll1.SelectedIndex = 0
                        ToggleToll1.Enabled = False
                    ElseIf m_iHoleStart = HoleType.THREAD Then
                        ComboPitch1.Visible = True
                        If ComboPitch1.Items.Count > cComp.HoleTollID1 Then ComboPitch1.SelectedIndex = cComp.HoleTollID1
                    Else
                        ToggleToll1.Checked = True
                        ComboToll1.Visible = True
                        If ComboToll1.Items.Count > cComp.HoleTollID1 Then ComboToll1.SelectedIndex = cComp.HoleTollID1
                    End If
                Else
                    ToggleToll1.Checked = False
                    ComboToll1.Visible = False
                    ComboToll1.SelectedIndex = 0
                End If
                If cComp.HoleTollID2 >= 0 Then
                    If m_iHoleInter = HoleType.NOHOLE Then
                        ToggleToll2.Checked = False
                        ComboToll2.Visible = False
                        ComboToll2.SelectedIndex = 0
                        ToggleToll2.Enabled = False
                    ElseIf m_iHoleInter = HoleType.THREAD Then
                        ComboPitch2.Visible = True
                        If ComboPitch2.Items.Count > cComp.HoleTollID2 Then ComboPitch2.SelectedIndex = cComp.HoleTollID2
                    Else
                        ToggleToll2.Checked = True
                        ComboToll2.Visible = True
                        If ComboToll2.Items.Count > cComp.HoleTollID2 Then ComboToll2.SelectedIndex = cComp.HoleTollID2
                    End If
                Else
                    ToggleToll2.Checked = False
                    ComboToll2.Visible = False
                    ComboToll2.SelectedIndex = 0
                    ToggleToll2.Enabled = False
                End If
                If cComp.HoleTollID3 >= 0 Then
                    If m_iHoleLast = HoleType.NOHOLE Then
                        ToggleToll3.Checked = False
                        ComboToll3.Visible = False
                        ComboToll3.SelectedIndex = 0
                        ToggleToll3.Enabled = False
                    ElseIf m_iHoleLast = HoleType.THREAD Then
                        ComboPitch3.Visible = True
                        If ComboPitch3.Items.Count > cComp.HoleTollID3 Then ComboPitch3.SelectedIndex = cComp.HoleTollID3
                    Else
                        ToggleToll3.Checked = True
                        ComboToll3.Visible = True
                        If ComboToll3.Items.Count > cComp.HoleTollID3 Then ComboToll3.SelectedIndex = cComp.HoleTollID3
                    End If
                Else
                    ToggleToll3.Enabled = False
                    ToggleToll3.Checked = False
                    ComboToll3.Visible = False
                    ComboToll3.SelectedIndex = 0
                End If

            ' A headless screw has one hole, kept in m_iHoleScrewND together with a depth, instead
            ' of three hole types with tolerances. Only tab 2 stays visible.
            Case ComponentFamily.SCREWNOHEAD
                '---
                TabTypes.Tabs.Item(2).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs.Item(2)
                TabTypes.Tabs.Item(0).Visible = False
                TabTypes.Tabs.Item(1).Visible = False
                TabTypes.Tabs.Item(3).Visible = False
                TabTypes.Tabs.Item(4).Visible = False
                '---
                If m_cCompToEdit Is Nothing Then m_cCompToEdit = New ScrewNoHead(m_objShapePart)
                Dim cComp As ScrewNoHead = DirectCast(m_cCompToEdit, ScrewNoHead)
                m_iIDComponent = cComp.IDTypeComponent
                m_iIDNorma = cComp.IDNormativa
                ' getScrewNDImage also takes the one-based type ID less one.
                dropBtnScrewND.Appearance.Image = getScrewNDImage(m_iIDComponent - 1)
                dropBtnScrewND.Tag = m_iIDComponent
                ' The combo is filled before SyncComboNormative for the same reason as in the bolt
                ' branch.
                populateComboNormative()
                '--- Normative
                Dim iFound As Integer = SyncComboNormative(cComp.Normative, cComp.FileData)
                If iFound >= 0 Then ComboNormative.SelectedIndex = iFound
                '--- Measure
                iFound = ComboMeasure.FindStringExact(cComp.Code)
                If iFound >= 0 Then ComboMeasure.SelectedIndex = iFound
                '--- Length
                iFound = ComboLength.FindString(cComp.Length.ToString.Replace(",", "."))
                If iFound >= 0 Then ComboLength.SelectedIndex = iFound
                '--- Material
                iFound = ComboMaterial.FindStringExact(cComp.Material)
                If iFound >= 0 Then ComboMaterial.SelectedIndex = iFound
                '-----
                ComboNorma.SelectedIndex = m_iIDNorma
                TogglePNPrefix.Checked = cComp.AddPrefixTOPartNumber
                ToggleBOM.Checked = cComp.AddToBOM
                ComboPNMode.SelectedIndex = cComp.PartNumberAuto
                ComboPartName.SelectedIndex = cComp.PartNameMode
                txtBOMPrefix.Text = cComp.PrefixPartNumber
                txtDescr.Text = cComp.Description
                txtPN.Text = cComp.PartNumber
                m_cIZElement = CType(cComp.IZElementPart, interop.ICApiIronCAD.IZElement)
                Dim arrTemp As tCustomData() = cComp.CustomData
                If Not (arrTemp Is Nothing) Then
                    For i As Integer = 0 To arrTemp.Length - 1
                        If arrTemp(i).strTitle = "" Or arrTemp(i).strValue = "" Then Continue For
                        If i >= (GridCustom.RowCount - 1) Then GridCustom.Rows.Add(5)
                        GridCustom.Rows(i).Cells(0).Value = arrTemp(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = arrTemp(i).strValue
                    Next
                End If
                ToggleHoleAuto1.Checked = IsHoleElaborationActive()
                ToggleHoleAuto2.Checked = ToggleHoleAuto1.Checked
                ToggleHoleAuto3.Checked = ToggleHoleAuto1.Checked

                dropBtnHoleComp0.Enabled = ToggleHoleAuto1.Checked
                dropBtnHoleComp1.Enabled = ToggleHoleAuto1.Checked
                dropBtnHoleComp2.Enabled = ToggleHoleAuto1.Checked
                '---
                m_iHoleScrewND = cComp.HoleType
                ' HoleDepth goes into the text box without the comma-to-dot change used for
                ' Length.
                txtHoleLength.Text = cComp.HoleDepth
                ' The same image rule as for the three holes applies: the HoleType value is the
                ' ImageListHoles index.
                dropBtnHoleScrewND.Appearance.Image = ImageListHoles.Images.Item(CInt(m_iHoleScrewND))
                dropBtnHoleScrewND.Tag = m_iHoleScrewND
                ' The depth box is editable only for THREADBLIND holes; the stored depth is still
                ' written into it for every hole type.
                If m_iHoleScrewND = HoleType.THREADBLIND Then
                    lblLenHole.Enabled = True
                    txtHoleLength.Enabled = True
                Else
                    lblLenHole.Enabled = False
                    txtHoleLength.Enabled = False
                End If
            ' Washers have no length, hole types or hole auto toggles, so those controls keep
            ' whatever state they already had. Only the normative, measure, material, part-number
            ' fields and custom data are loaded.
            Case ComponentFamily.WASHER
                '---
                TabTypes.Tabs.Item(3).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs.Item(3)
                TabTypes.Tabs.Item(0).Visible = False
                TabTypes.Tabs.Item(1).Visible = False
                TabTypes.Tabs.Item(2).Visible = False
                TabTypes.Tabs.Item(4).Visible = False
                '---
                If m_cCompToEdit Is Nothing Then m_cCompToEdit = New Washer(m_objShapePart)
                Dim cComp As Washer = DirectCast(m_cCompToEdit, Washer)
                m_iIDComponent = cComp.IDTypeComponent
                m_iIDNorma = cComp.IDNormativa

                ' The washer image uses the same one-based ID less one.
                dropBtnWasher.Appearance.Image = getWasherImage(m_iIDComponent - 1)
                dropBtnWasher.Tag = m_iIDComponent
                populateComboNormative()
                '--- Normative
                Dim iFound As Integer = SyncComboNormative(cComp.Normative, cComp.FileData)
                If iFound >= 0 Then ComboNormative.SelectedIndex = iFound
                '--- Measure
                iFound = ComboMeasure.FindStringExact(cComp.Code)
                If iFound >= 0 Then ComboMeasure.SelectedIndex = iFound
                '--- Material
                iFound = ComboMaterial.FindStringExact(cComp.Material)
                If iFound >= 0 Then ComboMaterial.SelectedIndex = iFound
                '-----
                ComboNorma.SelectedIndex = m_iIDNorma
                TogglePNPrefix.Checked = cComp.AddPrefixTOPartNumber
                ComboPartName.SelectedIndex = cComp.PartNameMode
                ToggleBOM.Checked = cComp.AddToBOM
                ComboPNMode.SelectedIndex = cComp.PartNumberAuto
                txtBOMPrefix.Text = cComp.PrefixPartNumber
                txtDescr.Text = cComp.Description
                txtPN.Text = cComp.PartNumber
                m_cIZElement = CType(cComp.IZElementPart, interop.ICApiIronCAD.IZElement)
                Dim arrTemp As tCustomData() = cComp.CustomData
                If Not (arrTemp Is Nothing) Then
                    For i As Integer = 0 To arrTemp.Length - 1
                        If arrTemp(i).strTitle = "" Or arrTemp(i).strValue = "" Then Continue For
                        If i >= (GridCustom.RowCount - 1) Then GridCustom.Rows.Add(5)
                        GridCustom.Rows(i).Cells(0).Value = arrTemp(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = arrTemp(i).strValue
                    Next
                End If
            ' Nuts load the same subset of fields as washers, with tab 4 as the only visible tab.
            Case ComponentFamily.NUT
                '---
                TabTypes.Tabs.Item(4).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs.Item(4)
                TabTypes.Tabs.Item(0).Visible = False
                TabTypes.Tabs.Item(1).Visible = False
                TabTypes.Tabs.Item(2).Visible = False
                TabTypes.Tabs.Item(3).Visible = False
                '---
                If m_cCompToEdit Is Nothing Then m_cCompToEdit = New Nut(m_objShapePart)
                Dim cComp As Nut = DirectCast(m_cCompToEdit, Nut)
                m_iIDComponent = cComp.IDTypeComponent
                m_iIDNorma = cComp.IDNormativa

                ' The Tag holds the ID that saveSettings writes as Component5.
                dropBtnNuts.Appearance.Image = getNutImage(m_iIDComponent - 1)
                dropBtnNuts.Tag = m_iIDComponent
                populateComboNormative()
                '--- Normative
                Dim iFound As Integer = SyncComboNormative(cComp.Normative, cComp.FileData)
                If iFound >= 0 Then ComboNormative.SelectedIndex = iFound
                '--- Measure
                iFound = ComboMeasure.FindStringExact(cComp.Code)
                If iFound >= 0 Then ComboMeasure.SelectedIndex = iFound
                '--- Material
                iFound = ComboMaterial.FindStringExact(cComp.Material)
                If iFound >= 0 Then ComboMaterial.SelectedIndex = iFound
                '-----
                ComboNorma.SelectedIndex = m_iIDNorma
                TogglePNPrefix.Checked = cComp.AddPrefixTOPartNumber
                ToggleBOM.Checked = cComp.AddToBOM
                ComboPNMode.SelectedIndex = cComp.PartNumberAuto
                ComboPartName.SelectedIndex = cComp.PartNameMode
                txtBOMPrefix.Text = cComp.PrefixPartNumber
                txtDescr.Text = cComp.Description
                txtPN.Text = cComp.PartNumber
                m_cIZElement = CType(cComp.IZElementPart, interop.ICApiIronCAD.IZElement)
                Dim arrTemp As tCustomData() = cComp.CustomData
                If Not (arrTemp Is Nothing) Then
                    For i As Integer = 0 To arrTemp.Length - 1
                        ' The grid is filled as in the other branches: rows are indexed by entry
                        ' position, five are added at a time, and skipped entries leave their rows
                        ' untouched.
                        If arrTemp(i).strTitle = "" Or arrTemp(i).strValue = "" Then Continue For
                        If i >= (GridCustom.RowCount - 1) Then GridCustom.Rows.Add(5)
                        GridCustom.Rows(i).Cells(0).Value = arrTemp(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = arrTemp(i).strValue
                    Next
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Returns the index of the first entry whose FileDim equals strDataFile and whose Name equals
    ''' strNormative, or -1 when none does. Both must match, so an entry with the same name under
    ''' another data file is not picked. Every item must be a NormativeData or the cast throws
    ''' InvalidCastException.
    ''' </summary>
    Private Function SyncComboNormative(ByVal strNormative As String, ByVal strDataFile As String) As Integer
        ' -1 is returned when no item matches, and the callers test for it before setting
        ' SelectedIndex.
        Dim iRes As Integer = -1
        ' The scan runs in item order, so the earliest match wins. An empty combo returns -1 at
        ' once.
        For i As Integer = 0 To ComboNormative.Items.Count - 1
            Dim cNorm As NormativeData = CType(ComboNormative.Items.Item(i), NormativeData)
            ' The data file is compared first, so any item from another file is skipped before its
            ' name is looked at.
            If strDataFile <> cNorm.FileDim Then Continue For
            If strNormative = cNorm.Name Then
                ' For example, if items 3 and 7 both match on file and name, Exit For stops at 3,
                ' and 3 is returned.
                iRes = i
                Exit For
            End If
        Next
        Return iRes
    End Function
#End Region
End Class
