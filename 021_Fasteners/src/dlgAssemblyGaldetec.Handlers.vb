Imports interop.ICApiIronCAD
Imports IronCADCOMInterop

Partial Public Class dlgAssemblyGaldetec

    ' The through-plate assembly dialog (Placement.OnDragDropCreateGALDETECComposition): a bolt or
    ' screw, a washer under the head (1), one under the nut (2) and the nut, through the plate
    ' whose straight edge was picked. The assembly sits on the picked edge (its Z the plate's
    ' normal, its X along the edge); the parts stand txtDist (mm) from the edge, on the side
    ' btnRotate chooses, head up or (btnReverse) head down. The parts are numbered as in
    ' dlgAssembly: 0 screw, 1 washer 1, 2 washer 2, 3 nut.

    Private Const SETTINGS_APP As String = "IronPROXT-FastenersComp"
    ''' <summary>
    ''' Generated once, when updateComponent first creates the group shape, and stamped on every
    ''' part as CompUniqueID. Because of this, the parts rebuilt on each later update keep the same
    ''' ID as before.
    ''' </summary>
    Private m_lAssemblyID As Long
    ''' <summary>
    ''' The grip in scene units is the distance between the head-side face, at Z 0, and the nut-side
    ''' face, at Z -m_dGrip. It is set while the dialog loads or by ComboPartsIntersection, and it
    ''' is read by CalcLength, PlacePart and the washer 2 and nut stacking in updateComponent.
    ''' </summary>
    Private m_dGrip As Double
    ''' <summary>
    ''' Either 1 or -1, and it multiplies the distance from the edge. PlacePart and GetIntersections
    ''' both use it, so the axis that is probed for crossed parts stays under the parts.
    ''' </summary>
    Private m_dSide As Double = 1
    ''' <summary>
    ''' When true, PlacePart mirrors each part's height between the two faces and turns the part
    ''' over.
    ''' </summary>
    Private m_bReversed As Boolean

#Region "Parts"
    ''' <summary>
    ''' Maps part index 0 to 3 (screw, washer 1, washer 2, nut) to its control. A new array is built
    ''' on each call, and any other index throws.
    ''' </summary>
    Private Function CompNormCombo(ByVal iComp As Integer) As ComboBox
        Return {ComboNormativeScrew, ComboNormativeWasher1, ComboNormativeWasher2, ComboNormativeNut}(iComp)
    End Function

    Private Function CompMaterialCombo(ByVal iComp As Integer) As ComboBox
        Return {ComboMaterialScrew, ComboMaterialWasher1, ComboMaterialWasher2, ComboMaterialNut}(iComp)
    End Function

    Private Function CompBOMCheck(ByVal iComp As Integer) As CheckBox
        Return {ToggleBOM, ToggleBOMW1, ToggleBOMW2, ToggleBOMN}(iComp)
    End Function

    ''' <summary>
    ''' Slot 0 is a bolt whenever a bolt type is set. Slots 1 and 2, and any index other than 0 and
    ''' 3, count as washers.
    ''' </summary>
    Private Function CompFamily(ByVal iComp As Integer) As Integer
        Select Case iComp
            Case 0 : Return If(m_iBoltType > 0, ComponentFamily.BOLT, ComponentFamily.SCREW)
            Case 3 : Return ComponentFamily.NUT
            Case Else : Return ComponentFamily.WASHER
        End Select
    End Function

    ''' <summary>
    ''' Slot 0 takes the bolt type when it is nonzero, otherwise the screw type.
    ''' OptType_CheckedChanged zeroes the other type of the two.
    ''' </summary>
    Private Function CompType(ByVal iComp As Integer) As Integer
        Return {If(m_iBoltType > 0, m_iBoltType, m_iScrewType), m_iWasher1Type, m_iWasher2Type, m_iNutType}(iComp)
    End Function

    ''' <summary>
    ''' The trailing backslash lets callers append a family folder or an INI name directly.
    ''' </summary>
    Private Function LibraryFolder() As String
        Dim strFolder As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        If Not strFolder.EndsWith("\") Then strFolder = strFolder & "\"
        Return strFolder
    End Function

    ''' <summary>
    ''' Returns library folder, family folder and the norm's FileDim. When the combo holds no
    ''' NormativeData it returns "", which VerifyMisura treats as not found.
    ''' </summary>
    Private Function CompDataFile(ByVal iComp As Integer) As String
        Dim cNorm As NormativeData = TryCast(CompNormCombo(iComp).SelectedItem, NormativeData)
        If cNorm Is Nothing Then Return ""
        Return LibraryFolder() & Utils.GetLibraryCompFolder(CompFamily(iComp)) & cNorm.FileDim
    End Function

    ' Washer tables key their rows by the thread's number ("8" for M8).
    Private Function CompCode(ByVal iComp As Integer) As String
        ' Screw and nut tables get the size text as it is. A washer size that does not start with
        ' "M" is also passed unchanged.
        If CompFamily(iComp) = ComponentFamily.WASHER And ComboMeasure.Text.StartsWith("M") Then Return ComboMeasure.Text.Substring(1)
        Return ComboMeasure.Text
    End Function

    ''' <summary>
    ''' True only when a size is chosen, the part has a table, and that table has a row for
    ''' CompCode. The check relies on GetDiameterUsingCode returning -1 when the row is missing.
    ''' </summary>
    Private Function VerifyMisura(ByVal iComp As Integer) As Boolean
        If ComboMeasure.Text = "" Then Return False
        Dim strFile As String = CompDataFile(iComp)
        If strFile = "" Then Return False
        Return DataUtils.GetDiameterUsingCode(strFile, CompCode(iComp)) <> -1
    End Function

    ''' <summary>
    ''' Page units to millimetres. It is used wherever a scene length is shown or compared against
    ''' table values in mm.
    ''' </summary>
    Private Function ToMM(ByVal dValue As Double) As Double
        Return Utils.ConvertFromPageUnitToUnit(m_cPlacement.Page, dValue, ICAOCommon.UnitUtils.ICUnit.ic_mm)
    End Function
#End Region

#Region "Lists"
    ''' <summary>
    ''' Selecting index 0 fires ComboNormative_SelectedIndexChanged. For slot 0 that refills the
    ''' sizes, which in turn refills the lengths. When the screw has no norm for its type, sizes and
    ''' lengths are cleared so no size from the previous list survives.
    ''' </summary>
    Private Sub populateComboNormative(ByVal iComp As Integer)
        Dim cCombo As ComboBox = CompNormCombo(iComp)
        DataUtils.populateComboNormative(LibraryFolder() & Utils.GetLibraryINIFile(CompFamily(iComp)), CompType(iComp), cCombo)
        If cCombo.Items.Count > 0 Then
            cCombo.SelectedIndex = 0
        ElseIf iComp = 0 Then
            ComboMeasure.Items.Clear()
            ComboLength.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The list is cleared first, so a missing norm or material file leaves it empty. The earlier
    ''' text is kept if the new list contains it.
    ''' </summary>
    Private Sub populateComboMaterial(ByVal iComp As Integer)
        Dim cCombo As ComboBox = CompMaterialCombo(iComp)
        Dim strOld As String = cCombo.Text
        cCombo.Items.Clear()
        Dim cNorm As NormativeData = TryCast(CompNormCombo(iComp).SelectedItem, NormativeData)
        If cNorm Is Nothing Then Exit Sub
        Dim strFile As String = Utils.GetMaterialFolder() & cNorm.FileMat
        If Not My.Computer.FileSystem.FileExists(strFile) Then Exit Sub
        For Each strLine As String In IO.File.ReadAllLines(strFile, System.Text.Encoding.Default)
            If strLine.Trim = "" Or strLine.StartsWith("#") Then Continue For
            ' Only the text before the first "|" of each line is offered. Blank lines and lines
            ' starting with "#" are skipped.
            cCombo.Items.Add(strLine.Split("|"c)(0).Trim)
        Next
        If cCombo.Items.Count = 0 Then Exit Sub
        Dim ind As Integer = cCombo.FindStringExact(strOld)
        cCombo.SelectedIndex = If(ind < 0, 0, ind)
    End Sub

    ' The nut types of the norm INI (its sections), as the nut list offers them: labelled, those
    ' without a table hidden, as in dlgFasteners.
    Private Sub populateListNuts()
        DataUtils.UpdateUIIconsNut(LibraryFolder() & Utils.GetLibraryINIFile(ComponentFamily.NUT), UltraListViewNuts, Nothing)
    End Sub

    ' The parts the axis crosses below the drop; the grip runs down to the one chosen.
    Private Sub populateComboPartsIntersection()
        ' The combo's indices follow the order of GetIntersections.
        ' ComboPartsIntersection_SelectedIndexChanged relies on this when it looks up the chosen
        ' part again.
        ComboPartsIntersection.Items.Clear()
        For Each t In GetIntersections()
            ' For example, a 10-unit plate on a page in mm shows as "Plate (10)", with the
            ' thickness rounded to 3 decimals.
            ComboPartsIntersection.Items.Add(t.Item1.Name & " (" & Math.Round(ToMM(t.Item3), 3) & ")")
        Next
    End Sub
#End Region

#Region "Dialog"
    ''' <summary>
    ''' m_bOnInit is raised while the lists cascade, so VerifyParts and the crossed-part handler do
    ''' nothing until everything is filled. The part types are read before ComboNorma is selected,
    ''' because filling the norm lists uses CompType. Any exception disables Apply and OK.
    ''' </summary>
    Private Sub dlgAssemblyGaldetec_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The setting defaults to "1", so TriBall starts checked.
        ToggleTriBall.Checked = (Val(GetSetting(SETTINGS_APP, "Galdetec", "TriBall", "1")) <> 0)
        m_bOnInit = True
        Try
            For Each cCombo As ComboBox In {ComboPNMode, ComboPNModeW1, ComboPNModeW2, ComboPNModeN}
                cCombo.Items.Clear()
                cCombo.Items.AddRange(New Object() {My.Resources.SN_PARTNUMBER_AUTO, My.Resources.SN_PARTNUMBER_CUSTOM, My.Resources.SN_PARTNUMBER_CUSTOM1, My.Resources.SN_PARTNUMBER_CUSTOM2})
                cCombo.SelectedIndex = 0
            Next
            For iComp As Integer = 0 To 3
                ' Every part is added to the BOM unless a stored setting says otherwise.
                CompBOMCheck(iComp).Checked = Val(GetSetting(SETTINGS_APP, "Galdetec", "AddToBOM" & iComp, "1")) <> 0
            Next
            For Each cGrid As DataGridView In {GridCustom, GridCustomW1, GridCustomW2, GridCustomN}
                cGrid.ColumnCount = 2
                cGrid.AllowUserToAddRows = False
                cGrid.RowHeadersVisible = False
                ' Each grid gets a fixed 25 blank rows, because rows cannot be added.
                ' FillComponent copies all of them.
                cGrid.Rows.Add(25)
                cGrid.Columns(0).Name = My.Resources.CUSTOM_NAME
                cGrid.Columns(1).Name = My.Resources.CUSTOM_VALUE
            Next
            DataUtils.getTollLabels(ComboToll1, False)
            DataUtils.getTollLabels(ComboToll2, False)
            DataUtils.getTollLabels(ComboToll3, False)
            ComboPitch2.Items.AddRange(New Object() {My.Resources.MSG_FinePitch, My.Resources.MSG_ThickPitch})
            ComboPitch3.Items.AddRange(New Object() {My.Resources.MSG_FinePitch, My.Resources.MSG_ThickPitch})
            ' Index 1 is the second entry added, MSG_ThickPitch.
            ComboPitch2.SelectedIndex = 1
            ComboPitch3.SelectedIndex = 1

            ' The bolt type defaults to 1, so a bolt is the default. The screw type is read only
            ' when the bolt type is 0, which keeps one of the two at zero.
            m_iBoltType = CInt(Val(GetSetting(SETTINGS_APP, "Galdetec", "BoltType", "1")))
            m_iScrewType = If(m_iBoltType > 0, 0, CInt(Val(GetSetting(SETTINGS_APP, "Galdetec", "ScrewType", "1"))))
            m_iWasher1Type = CInt(Val(GetSetting(SETTINGS_APP, "Galdetec", "Washer1Type", "1")))
            m_iWasher2Type = CInt(Val(GetSetting(SETTINGS_APP, "Galdetec", "Washer2Type", "1")))
            m_iNutType = CInt(Val(GetSetting(SETTINGS_APP, "Galdetec", "NutType", "1")))
            ' Hole types are not stored and start as SIMPLE at each opening.
            m_iHoleStart = HoleType.SIMPLE
            m_iHoleInter = HoleType.SIMPLE
            m_iHoleLast = HoleType.SIMPLE
            ' Selecting index 0 runs ComboNorma_SelectedIndexChanged, which fills all four norm
            ' lists, then the sizes and lengths.
            If DataUtils.populateComboNorme(ComboNorma) AndAlso ComboNorma.Items.Count > 0 Then
                ComboNorma.SelectedIndex = 0
                ' The stored size is restored only if the new size list offers it.
                Dim iMeasure As Integer = ComboMeasure.FindStringExact(GetSetting(SETTINGS_APP, "Galdetec", "Measure", ""))
                If iMeasure >= 0 Then ComboMeasure.SelectedIndex = iMeasure
                populateListNuts()
                ' Without a stored value, the distance is twice the thread number. For example,
                ' "M8" gives 2 × 8 = 16 mm.
                txtDist.Text = GetSetting(SETTINGS_APP, "Galdetec", "Distance", CStr(2 * Val(ComboMeasure.Text.TrimStart("M"c))))
                txtAssUserName.Text = ComboMeasure.Text & " BoltAssembly"
                txtAssDescr.Text = ComboMeasure.Text & " BoltAssembly"
                ' True passes the m_bOnInit guard, now that every list is filled.
                VerifyParts(True)
                ' This first call creates the group shape. GetIntersections returns nothing until
                ' the shape exists, so this call must come before the grip loop.
                updateComponent(False)
                ' The grip: the parts lying one on the other under the head, else the plate
                ' thickness measured at the drop.
                m_dGrip = 0
                Dim dEnd As Double = 0
                ' Item2 is where the axis enters a part and Item3 its thickness. A part counts
                ' only if it starts within 0.001 mm of where the previous one ended. For example,
                ' parts at 0 (10 thick) and 10 (5 thick) give a grip of 15; if the second part
                ' started at 12, the grip would stop at 10.
                For Each t In GetIntersections()
                    If ToMM(Math.Abs(t.Item2 - dEnd)) >= 0.001 Then Exit For
                    m_dGrip += t.Item3
                    dEnd = t.Item2 + t.Item3
                Next
                ' The placement's Thickness is in mm and is converted to scene units.
                If m_dGrip = 0 And m_cPlacement.Thickness > 0 Then m_dGrip = Utils.ConvertToSceneUnit(m_cPlacement.Page, m_cPlacement.Thickness, ICAOCommon.UnitUtils.ICUnit.ic_mm)
                ' Washer and nut thicknesses come from the parts the first update built, and the
                ' second update rebuilds the parts with the length that was picked.
                CalcLength()
                updateComponent(False)
                populateComboPartsIntersection()
            End If
            ' Selects the preview assembly in the scene.
            If m_objShapeAssembly IsNot Nothing Then Utils.SelectShapeInScene(m_objShapeAssembly)
        Catch ex As Exception
            btnApply.Enabled = False
            btnOk.Enabled = False
        End Try
        m_bOnInit = False
    End Sub

    Private Sub dlgAssemblyGaldetec_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' With no shape there is nothing to delete or reset.
        If m_objShapeAssembly Is Nothing Then Exit Sub
        ' The page is taken before the shape is deleted and cleared, because the interactor reset
        ' below needs it.
        Dim oPage As Object = m_objShapeAssembly.page
        ' An assembly never applied is the preview: it goes.
        If Not m_bOnEdit Then
            Try
                ' Errors are swallowed so the dialog always closes.
                Call New ICAOCommon.SceneUtils().DeleteShape(m_objShapeAssembly)
                m_objShapeAssembly = Nothing
            Catch ex As Exception
            End Try
        End If
        Try
            ' The interactor is reset only when TriBall is not kept.
            If Not ToggleTriBall.Checked Then Utils.ResetInteractor(oPage)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Setting m_bOnEdit makes FormClosing keep the parts.
        m_bOnEdit = True
        ' Holes are drilled only when hole elaboration is active.
        updateComponent(Utils.IsHoleElaborationActive())
        SaveSetting(SETTINGS_APP, "Galdetec", "BoltType", CStr(m_iBoltType))
        SaveSetting(SETTINGS_APP, "Galdetec", "ScrewType", CStr(m_iScrewType))
        SaveSetting(SETTINGS_APP, "Galdetec", "Washer1Type", CStr(m_iWasher1Type))
        SaveSetting(SETTINGS_APP, "Galdetec", "Washer2Type", CStr(m_iWasher2Type))
        SaveSetting(SETTINGS_APP, "Galdetec", "NutType", CStr(m_iNutType))
        SaveSetting(SETTINGS_APP, "Galdetec", "Measure", ComboMeasure.Text)
        SaveSetting(SETTINGS_APP, "Galdetec", "Distance", txtDist.Text)
        For iComp As Integer = 0 To 3
            ' CInt(True) is -1, and Load tests Val(...) <> 0, so a checked box reads back as
            ' checked.
            SaveSetting(SETTINGS_APP, "Galdetec", "AddToBOM" & iComp, CStr(CInt(CompBOMCheck(iComp).Checked)))
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Apply runs first, so m_bOnEdit is true when FormClosing runs and the parts stay.
        btnApply_Click(btnApply, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting(SETTINGS_APP, "Galdetec", "TriBall", CStr(CInt(ToggleTriBall.Checked)))
    End Sub

    Private Sub btnTriBall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        If m_objShapeAssembly Is Nothing Then Exit Sub
        ' Focuses the application window that owns the assembly and posts it a key-down. This does
        ' nothing before the preview exists.
        Dim lHWND As Integer = m_objShapeAssembly.application.HWND
        apiSetFocus(lHWND)
        apiPostMessage(lHWND, WM_KEYDOWN, 121, "")
    End Sub

    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cIPROLic As New IPROMain.IPROLic(m_cPlacement.IZBaseApp)
        ' The version is shown as major.minor.revision, without the build number.
        cIPROLic.showInformations(Utils.GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
    End Sub
#End Region

#Region "Choices"
    Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged
        ' The combo index itself is used as the norm ID, so the order of ComboNorma must match the
        ' library's norm numbering.
        m_iIDNorma = ComboNorma.SelectedIndex
        For iComp As Integer = 0 To 3
            populateComboNormative(iComp)
        Next
    End Sub

    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNormativeScrew.SelectedIndexChanged, ComboNormativeWasher1.SelectedIndexChanged, ComboNormativeWasher2.SelectedIndexChanged, ComboNormativeNut.SelectedIndexChanged
        ' The part index is the sender's position in this array, in the same order as
        ' CompNormCombo.
        Dim iComp As Integer = Array.IndexOf({ComboNormativeScrew, ComboNormativeWasher1, ComboNormativeWasher2, ComboNormativeNut}, sender)
        ' Only the screw's norm drives the size list; washers and nuts are checked against that
        ' size in VerifyParts. The old size is kept if the new table has it.
        If iComp = 0 Then
            Dim strOld As String = ComboMeasure.Text
            DataUtils.populateComboMisure(CompDataFile(0), ComboMeasure)
            Dim ind As Integer = ComboMeasure.FindStringExact(strOld)
            If ComboMeasure.Items.Count > 0 Then ComboMeasure.SelectedIndex = If(ind < 0, 0, ind)
        End If
        populateComboMaterial(iComp)
        Dim cNorm As NormativeData = TryCast(CompNormCombo(iComp).SelectedItem, NormativeData)
        If cNorm IsNot Nothing Then StatusLabel.Text = cNorm.Description
        ' This does nothing while loading, because of the m_bOnInit guard.
        VerifyParts()
    End Sub

    Private Sub ComboMeasure_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboMeasure.SelectedIndexChanged
        Dim strOld As String = ComboLength.Text
        ' Lengths come from the screw table for the chosen size. The old length is kept if it is
        ' offered, otherwise the first length is used.
        DataUtils.populateComboLength(CompDataFile(0), ComboMeasure.Text, ComboLength)
        Dim ind As Integer = ComboLength.FindStringExact(strOld)
        If ComboLength.Items.Count > 0 Then ComboLength.SelectedIndex = If(ind < 0, 0, ind)
        VerifyParts()
        ' A size change overwrites any name or description typed for the assembly.
        txtAssUserName.Text = ComboMeasure.Text & " BoltAssembly"
        txtAssDescr.Text = ComboMeasure.Text & " BoltAssembly"
    End Sub

    ' A part whose table lacks the size is switched off and its label shown (once every list
    ' is filled: not while the dialog loads).
    Private Sub VerifyParts(Optional ByVal bLoaded As Boolean = False)
        ' Load passes True after the lists are filled; other calls during load are skipped.
        If m_bOnInit And Not bLoaded Then Exit Sub
        Dim aToggle() As CheckBox = {Nothing, ToggleWasher1Active, ToggleWasher2Active, ToggleNutActive}
        Dim aLabel() As Label = {Nothing, lblMeasureNotFound1, lblMeasureNotFound2, lblMeasureNotFound3}
        ' The screw (index 0) is never checked. A missing size unchecks the part's toggle, but a
        ' size that is found again does not re-check it.
        For iComp As Integer = 1 To 3
            Dim bFound As Boolean = VerifyMisura(iComp)
            If Not bFound Then aToggle(iComp).Checked = False
            aLabel(iComp).Visible = Not bFound
        Next
    End Sub

    Private Sub OptType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptBolt0.CheckedChanged, OptBolt1.CheckedChanged, OptBolt3.CheckedChanged, OptScrew0.CheckedChanged, OptScrew1.CheckedChanged, OptScrew2.CheckedChanged, OptScrew3.CheckedChanged, OptScrew4.CheckedChanged, OptScrew5.CheckedChanged, OptScrew6.CheckedChanged, OptScrew7.CheckedChanged, OptScrew8.CheckedChanged, OptScrew9.CheckedChanged, OptScrew10.CheckedChanged, OptScrew11.CheckedChanged, OptScrew12.CheckedChanged, OptScrew13.CheckedChanged, OptScrew14.CheckedChanged, OptWasher1_0.CheckedChanged, OptWasher1_1.CheckedChanged, OptWasher1_2.CheckedChanged, OptWasher1_7.CheckedChanged, OptWasher2_0.CheckedChanged, OptWasher2_1.CheckedChanged, OptWasher2_2.CheckedChanged, OptWasher2_7.CheckedChanged
        ' Two events fire per switch, one for the option unchecked and one for the option checked,
        ' so the unchecked one is ignored. Tag holds the type number.
        Dim opt As RadioButton = sender
        If Not opt.Checked Then Exit Sub
        Dim iType As Integer = CInt(Val(opt.Tag))
        If opt.Name.StartsWith("OptBolt") Then
            ' A bolt and a screw type are exclusive, which keeps CompFamily and CompType
            ' consistent.
            m_iBoltType = iType : m_iScrewType = 0
            populateComboNormative(0) : dropBtnScrew.Tag = opt.Tag : dropBtnScrew.CloseUp()
        ElseIf opt.Name.StartsWith("OptScrew") Then
            m_iScrewType = iType : m_iBoltType = 0
            populateComboNormative(0) : dropBtnScrew.Tag = opt.Tag : dropBtnScrew.CloseUp()
        ElseIf opt.Name.StartsWith("OptWasher1_") Then
            m_iWasher1Type = iType
            populateComboNormative(1) : dropBtnWasher1.Tag = opt.Tag : dropBtnWasher1.CloseUp()
        Else
            m_iWasher2Type = iType
            populateComboNormative(2) : dropBtnWasher2.Tag = opt.Tag : dropBtnWasher2.CloseUp()
        End If
    End Sub

    Private Sub UltraListViewNuts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraListViewNuts.Click
        If UltraListViewNuts.SelectedItems.Count = 0 Then Exit Sub
        ' The item's Tag is the nut type. Only the nut's norm list is refilled.
        m_iNutType = CInt(UltraListViewNuts.SelectedItems(0).Tag)
        dropBtnNut.Tag = m_iNutType
        dropBtnNut.CloseUp()
        populateComboNormative(3)
    End Sub

    Private Sub OptHole_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptFirstHole0.CheckedChanged, OptFirstHole1.CheckedChanged, OptFirstHole2.CheckedChanged, OptInterHole0.CheckedChanged, OptInterHole1.CheckedChanged, OptInterHole2.CheckedChanged, OptLastHole0.CheckedChanged, OptLastHole1.CheckedChanged, OptLastHole2.CheckedChanged, OptLastHole3.CheckedChanged
        Dim opt As RadioButton = sender
        If Not opt.Checked Then Exit Sub
        ' Tag holds the HoleType value. The drop button takes both the Tag and the image of the
        ' chosen option.
        Dim iType As HoleType = CInt(Val(opt.Tag))
        If opt.Name.StartsWith("OptFirst") Then
            m_iHoleStart = iType : dropBtnHole1.Tag = opt.Tag : dropBtnHole1.Appearance.Image = opt.Image : dropBtnHole1.CloseUp()
        ElseIf opt.Name.StartsWith("OptInter") Then
            m_iHoleInter = iType : dropBtnHole2.Tag = opt.Tag : dropBtnHole2.Appearance.Image = opt.Image : dropBtnHole2.CloseUp()
            ' The middle pitch list is shown only for THREAD. For that type updateComponent passes
            ' the pitch index instead of a tolerance.
            ComboPitch2.Visible = (iType = HoleType.THREAD)
        Else
            m_iHoleLast = iType : dropBtnHole3.Tag = opt.Tag : dropBtnHole3.Appearance.Image = opt.Image : dropBtnHole3.CloseUp()
            ' The last pitch list is shown for every type except SIMPLE and NOHOLE, but
            ' updateComponent reads the pitch only for THREAD and THREADBLIND.
            ComboPitch3.Visible = (iType <> HoleType.SIMPLE And iType <> HoleType.NOHOLE)
        End If
    End Sub

    Private Sub ToggleToll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleToll1.CheckedChanged, ToggleToll2.CheckedChanged, ToggleToll3.CheckedChanged
        ' One handler serves all three toggles, so all three lists are refreshed together.
        ComboToll1.Visible = ToggleToll1.Checked
        ComboToll2.Visible = ToggleToll2.Checked
        ComboToll3.Visible = ToggleToll3.Checked
    End Sub

    Private Sub ToggleHole1ScrewLen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleHole1ScrewLen.CheckedChanged
        ' The value is passed to the screw as HoleLengthAsScrew at the next rebuild.
        m_bHoleLenAsScrew = ToggleHole1ScrewLen.Checked
    End Sub

    Private Sub ComboPartsIntersection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPartsIntersection.SelectedIndexChanged
        ' During load, or with no selection, nothing happens.
        If m_bOnInit Or ComboPartsIntersection.SelectedIndex < 0 Then Exit Sub
        ' The list is read again because the parts may have moved since the combo was filled. The
        ' index check covers a list that has since become shorter.
        Dim lst = GetIntersections()
        If ComboPartsIntersection.SelectedIndex >= lst.Count Then Exit Sub
        Dim t = lst(ComboPartsIntersection.SelectedIndex)
        ' The grip runs to the far face of the chosen part: an entry of 10 with a thickness of 5
        ' gives 15.
        m_dGrip = t.Item2 + t.Item3
        ' Same as pressing the button: pick a length, then rebuild.
        btnCalcLen_Click(btnCalcLen, EventArgs.Empty)
    End Sub

    Private Sub btnCalcLen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalcLen.Click
        CalcLength()
        updateComponent(False)
    End Sub

    ' The parts go to the other side of the edge.
    Private Sub btnRotate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRotate.Click
        ' The parts stand on the other side of the edge, and GetIntersections probes that side
        ' too.
        m_dSide = -m_dSide
        updateComponent(False)
    End Sub

    ' Head and nut change faces.
    Private Sub btnReverse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReverse.Click
        ' Every part is placed again with its height mirrored; see PlacePart.
        m_bReversed = Not m_bReversed
        updateComponent(False)
    End Sub

    ' A typed distance moves the parts when the box is left (Validated came again on closing,
    ' which validates every control, and rebuilt the parts OK had just drilled with).
    Private Sub txtDist_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist.Leave
        ' Non-numeric text reads as 0 through Val, which puts the parts on the edge.
        If Not m_bOnInit Then updateComponent(False)
    End Sub
#End Region

#Region "Assembly"
    ' The shortest table length that clamps the grip with the washers and the nut.
    Private Sub CalcLength()
        ' Thicknesses come from the washers and nut built by the last updateComponent; parts
        ' switched off are Nothing there and add nothing.
        Dim dNeeded As Double = m_dGrip
        For Each cWasher As Washer In {m_cCompWasher1, m_cCompWasher2}
            If cWasher IsNot Nothing Then dNeeded += cWasher.Thickness
        Next
        If m_cCompNut IsNot Nothing Then dNeeded += m_cCompNut.Thickness
        Dim dNeededMM As Double = Math.Round(ToMM(dNeeded), 3)
        Dim iBest As Integer = -1
        ' Val reads the leading number of each item. The shortest length that reaches the needed
        ' value wins. For example, 27.4 needed with lengths 25, 30 and 35 gives 30.
        For i As Integer = 0 To ComboLength.Items.Count - 1
            Dim dLen As Double = Val(ComboLength.Items(i))
            If dLen >= dNeededMM AndAlso (iBest < 0 OrElse dLen < Val(ComboLength.Items(iBest))) Then iBest = i
        Next
        ' When no length is long enough, the longest is taken: 40 needed with the same list gives
        ' 35.
        If iBest < 0 Then
            For i As Integer = 0 To ComboLength.Items.Count - 1
                If iBest < 0 OrElse Val(ComboLength.Items(i)) > Val(ComboLength.Items(iBest)) Then iBest = i
            Next
        End If
        If iBest >= 0 Then ComboLength.SelectedIndex = iBest
    End Sub

    ''' <summary>
    ''' objComp is late-bound, so the Washer, Screw, Bolt and Nut objects all take the same
    ''' properties by name. The norm selection is cast without a check: updateComponent tests slot
    ''' 0, and VerifyMisura tests the other slots before calling this.
    ''' </summary>
    Private Sub FillComponent(ByVal objComp As Object, ByVal iComp As Integer, ByVal cBOM As CheckBox, ByVal cPrefix As CheckBox, ByVal txtPrefix As TextBox, ByVal cPNMode As ComboBox, ByVal txtPNComp As TextBox, ByVal txtDescrComp As TextBox, ByVal cGrid As DataGridView)
        Dim cNorm As NormativeData = CompNormCombo(iComp).SelectedItem
        objComp.IDNormativa = m_iIDNorma
        objComp.IDTypeComponent = CompType(iComp)
        objComp.FileData = cNorm.FileDim
        objComp.FileMaterial = cNorm.FileMat
        objComp.Normative = cNorm.Name
        objComp.NormativeDescription = cNorm.Description
        objComp.Material = CompMaterialCombo(iComp).Text
        ' The code matches the row VerifyMisura found, which for washers is the size without its
        ' "M".
        objComp.Code = CompCode(iComp)
        objComp.AddToBOM = cBOM.Checked
        objComp.AddPrefixTOPartNumber = cPrefix.Checked
        objComp.PrefixPartNumber = txtPrefix.Text
        objComp.PartNumberAuto = cPNMode.SelectedIndex
        objComp.PartNumber = txtPNComp.Text
        objComp.Description = txtDescrComp.Text
        ' All parts of one assembly share the group's ID.
        objComp.CompUniqueID = m_lAssemblyID
        Dim tCusData(cGrid.Rows.Count - 1) As tCustomData
        For i As Integer = 0 To cGrid.Rows.Count - 1
            tCusData(i).strTitle = CStr(cGrid.Rows(i).Cells(0).Value)
            tCusData(i).strValue = CStr(cGrid.Rows(i).Cells(1).Value)
        Next
        objComp.CustomData = tCusData
    End Sub

    ' A part at height dZ on the head side's axis (scene units), txtDist from the edge; turned
    ' over about the edge's direction when reversed.
    Private Sub PlacePart(ByVal objShape As Object, ByVal dZ As Double)
        ' For example, with a grip of 10, washer 1 at Z 0 moves to -10. A 3-thick nut at -13 moves
        ' to 3 and is turned 180° about X, which swaps head and nut between the faces.
        Dim dDist As Double = Utils.ConvertToSceneUnit(m_cPlacement.Page, Val(txtDist.Text), ICAOCommon.UnitUtils.ICUnit.ic_mm)
        If m_bReversed Then
            ' The side sign multiplies the distance from the edge, so btnRotate moves the part
            ' across the edge.
            Utils.SetShapePosition(objShape, 0, m_dSide * dDist, -m_dGrip - dZ)
            Utils.SetShapeRotation(objShape, 1, 0, 0, 180)
        Else
            Utils.SetShapePosition(objShape, 0, m_dSide * dDist, dZ)
        End If
    End Sub

    Private Sub updateComponent(ByVal bUpdateHole As Boolean)
        ' Without a placement there is no scene to build in. Without a screw norm or size there is
        ' no screw to build.
        If m_cPlacement Is Nothing Then Exit Sub
        If CompNormCombo(0).SelectedItem Is Nothing Or ComboMeasure.Text = "" Then Exit Sub
        Dim oScene As New ICAOCommon.SceneUtils
        If m_objShapeAssembly Is Nothing Then
            ' The group is created only once, at the placement's position and rotation. Later
            ' calls empty it and rebuild every part, keeping its ID.
            m_objShapeAssembly = oScene.GetShapeHistory(m_cPlacement.Parent).Shapes(EyeShapeTypes.triGroupShape).Add()
            Utils.SetShapePosition(m_objShapeAssembly, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapeAssembly, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
            m_lAssemblyID = Utils.GenerateUniqueID()
        Else
            dlgAssembly.RemoveAssemblyComponents(m_objShapeAssembly)
        End If
        m_cIZAss = Utils.XformShapeToIZElement(m_objShapeAssembly)
        ' The parts are reset so CalcLength and ShowBOM see only the parts built in this pass.
        m_cCompWasher1 = Nothing : m_cCompWasher2 = Nothing : m_cCompNut = Nothing

        ' Washer 1 sits on the head face at Z 0, and the screw stands on top of it.
        Dim dZ As Double = 0
        If ToggleWasher1Active.Checked AndAlso VerifyMisura(1) Then
            m_cCompWasher1 = New Washer
            FillComponent(m_cCompWasher1, 1, ToggleBOMW1, TogglePNPrefixW1, txtBOMPrefixW1, ComboPNModeW1, txtPNW1, txtDescrW1, GridCustomW1)
            m_cCompWasher1.IsUnderHeadWasher = True
            ' Thickness is read only after Create has built the washer.
            PlacePart(m_cCompWasher1.Create(m_objShapeAssembly), dZ)
            dZ += m_cCompWasher1.Thickness
        End If
        If m_iBoltType > 0 Then m_cCompScrew = New Bolt Else m_cCompScrew = New Screw
        FillComponent(m_cCompScrew, 0, ToggleBOM, TogglePNPrefix, txtBOMPrefix, ComboPNMode, txtPN, txtDescr, GridCustom)
        m_cCompScrew.Length = Val(ComboLength.Text)
        m_cCompScrew.HoleTypeFirst = m_iHoleStart
        m_cCompScrew.HoleTypeMiddle = m_iHoleInter
        m_cCompScrew.HoleTypeLast = m_iHoleLast
        m_cCompScrew.HoleTollID1 = If(ToggleToll1.Checked, ComboToll1.SelectedIndex, -1)
        ' -1 means no tolerance. A threaded middle hole takes the pitch index instead.
        m_cCompScrew.HoleTollID2 = If(m_iHoleInter = HoleType.THREAD, ComboPitch2.SelectedIndex, If(ToggleToll2.Checked, ComboToll2.SelectedIndex, -1))
        m_cCompScrew.HoleTollID3 = If(m_iHoleLast = HoleType.THREAD Or m_iHoleLast = HoleType.THREADBLIND, ComboPitch3.SelectedIndex, If(ToggleToll3.Checked, ComboToll3.SelectedIndex, -1))
        m_cCompScrew.HoleLengthAsScrew = m_bHoleLenAsScrew
        Dim objScrewShape As Object = m_cCompScrew.Create(m_objShapeAssembly)
        PlacePart(objScrewShape, dZ)

        ' Washer 2 and the nut hang downward from the nut-side face. Each part is created before
        ' its thickness is read, and then it is placed by the new dZ.
        dZ = -m_dGrip
        If ToggleWasher2Active.Checked AndAlso VerifyMisura(2) Then
            m_cCompWasher2 = New Washer
            FillComponent(m_cCompWasher2, 2, ToggleBOMW2, TogglePNPrefixW2, txtBOMPrefixW2, ComboPNModeW2, txtPNW2, txtDescrW2, GridCustomW2)
            Dim objShape As Object = m_cCompWasher2.Create(m_objShapeAssembly)
            dZ -= m_cCompWasher2.Thickness
            PlacePart(objShape, dZ)
        End If
        If ToggleNutActive.Checked AndAlso VerifyMisura(3) Then
            m_cCompNut = New Nut
            FillComponent(m_cCompNut, 3, ToggleBOMN, TogglePNPrefixN, txtBOMPrefixN, ComboPNModeN, txtPNN, txtDescrN, GridCustomN)
            Dim objShape As Object = m_cCompNut.Create(m_objShapeAssembly)
            dZ -= m_cCompNut.Thickness
            PlacePart(objShape, dZ)
        End If

        Dim cIZElement As IZElement = m_cIZAss
        ' An empty name keeps the shape's current name.
        If txtAssUserName.Text <> "" Then cIZElement.Name = txtAssUserName.Text
        m_cIZAss.BOMPartNumber = txtAssPN.Text
        m_cIZAss.BOMDescription = txtAssDescr.Text
        m_cIZAss.IncludedInBOM = ToggleAssBOM.Checked
        ' Index 1 of the expansion list means the assembly is expanded in the BOM.
        m_cIZAss.SetExpansionStateInBOM(ComboAssExpansion.SelectedIndex = 1, True)
        ' The page is updated before the holes, so the new geometry is there to drill through.
        m_objShapeAssembly.Page.Update()
        If bUpdateHole Then
            ' The wrapper is rebuilt from the created shape's actual family, so that its hole
            ' update runs on it.
            If Utils.GetFamilyOfComponent(objScrewShape) = ComponentFamily.BOLT Then
                Call New Bolt(objScrewShape, Utils.XformShapeToIZElement(objScrewShape)).updateFastenerHole(False)
            Else
                Call New Screw(objScrewShape, Utils.XformShapeToIZElement(objScrewShape)).updateFastenerHole(False)
            End If
        End If
        ' Parts switched off are passed as Nothing.
        dlgAssembly.ShowBOM(m_cCompScrew, txtPN, txtDescr, GridCustom)
        dlgAssembly.ShowBOM(m_cCompWasher1, txtPNW1, txtDescrW1, GridCustomW1)
        dlgAssembly.ShowBOM(m_cCompWasher2, txtPNW2, txtDescrW2, GridCustomW2)
        dlgAssembly.ShowBOM(m_cCompNut, txtPNN, txtDescrN, GridCustomN)
    End Sub

    ' The parts the assembly's axis (its -Z at the parts' offset) crosses, nearest first: the
    ' part, where the axis enters it and the thickness there (scene units).
    Friend Function GetIntersections() As List(Of Tuple(Of IZElement, Double, Double))
        Dim lst As New List(Of Tuple(Of IZElement, Double, Double))
        ' Before the first updateComponent there is no group, so the list is empty.
        If m_cPlacement Is Nothing Or m_objShapeAssembly Is Nothing Then Return lst
        Dim cBaseApp As IZBaseApp = m_cPlacement.IZBaseApp
        Dim cDocUtility As IZSceneDocUtility = cBaseApp.ActiveDoc
        Dim cAssElement As IZElement = Utils.XformShapeToIZElement(m_objShapeAssembly)
        ' Of the group's global transform, elements 12–14 are taken as the origin, 4–6 as local Y
        ' and 8–10 as local Z.
        Dim m() As Double = CType(cAssElement, IZSceneElement).GetTransformToGlobal().Data
        ' The offset is converted to the system unit and carries the side sign, matching where
        ' PlacePart stands the parts.
        Dim dDist As Double = m_dSide * New ICAOCommon.UnitUtils().ConvertUnits(m_cPlacement.Page, Val(txtDist.Text), ICAOCommon.UnitUtils.ICUnit.ic_mm, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemUnit)
        Dim dP() As Double = {m(12) + m(4) * dDist, m(13) + m(5) * dDist, m(14) + m(6) * dDist}
        Dim dD() As Double = {-m(8), -m(9), -m(10)}
        ' CrossedParts is given a test that recognises fastener shapes, together with the start
        ' point and the downward direction.
        Return HoleUtils.CrossedParts(cDocUtility, dP, dD, Function(cElement) Utils.isAnIronPROFastener(Utils.XformIZElementToTShape(m_objShapeAssembly.Page, cElement)))
    End Function

#End Region
End Class
