Imports interop.ICApiIronCAD
Imports IronCADCOMInterop

Partial Public Class dlgAssembly

    ' The assembly dialog's helpers, written from their callers (dlgAssembly.FormAndTypeEvents/.ControlChanges/.CustomGrids). The parts
    ' are numbered as at dlgAssembly.FormAndTypeEvents.vb:164: 0 screw, 1 washer 1, 2 washer 2, 3 nut, 4 washer 1A,
    ' 5 washer 2A. Washers 1 and 1A sit under the head, 2 and 2A under the nut.

    Private Const SETTINGS_APP As String = "IronPROXT-FastenersComp"
    ''' <summary>
    ''' Generated once, when updateComponent first creates the assembly group. FillComponent copies
    ''' it into every part's CompUniqueID, so parts rebuilt later carry the same ID as the first
    ''' build.
    ''' </summary>
    Private m_lAssemblyID As Long
    ' Thickness of the parts the bolt goes through (scene units), from the intersection list.
    Private m_dGrip As Double

#Region "Parts of the assembly"
    ''' <summary>
    ''' Maps a part index (0 to 5) to its norm combo. The array order must match CompMaterialCombo,
    ''' CompType and the "IDNormative0".."IDNormative5" keys of the settings. An index outside 0 to
    ''' 5 throws IndexOutOfRangeException.
    ''' </summary>
    Private Function CompNormCombo(ByVal iComp As Integer) As ComboBox
        Return {ComboNormativeScrew, ComboNormativeWasher1, ComboNormativeWasher2, ComboNormativeNut, ComboNormativeWasher1A, ComboNormativeWasher2A}(iComp)
    End Function

    ''' <summary>
    ''' Same numbering as CompNormCombo. ReadSettings and WriteSettings store each part's material
    ''' under "Material" plus this index.
    ''' </summary>
    Private Function CompMaterialCombo(ByVal iComp As Integer) As ComboBox
        Return {ComboMaterialScrew, ComboMaterialWasher1, ComboMaterialWasher2, ComboMaterialNut, ComboMaterialWasher1A, ComboMaterialWasher2A}(iComp)
    End Function

    ' Family of each part (Utils.ComponentFamily): the screw tab holds bolts and screws.
    Private Function CompFamily(ByVal iComp As Integer) As Integer
        ' The screw tab holds either a bolt or a screw. A positive bolt type picks the bolt,
        ' otherwise it is a screw. ReadSettings sets m_iScrewType to 0 whenever a bolt type is
        ' set, so the two never both apply.
        Select Case iComp
            Case 0
                If m_iBoltType > 0 Then Return ComponentFamily.BOLT
                Return ComponentFamily.SCREW
            ' Index 3 is the nut. Every other index (1, 2, 4, 5) falls to WASHER below.
            Case 3
                Return ComponentFamily.NUT
            Case Else
                Return ComponentFamily.WASHER
        End Select
    End Function

    ''' <summary>
    ''' For the screw tab the bolt type wins when it is positive. With m_iBoltType = 2 the result is
    ''' 2. With m_iBoltType = 0 and m_iScrewType = 1 it is 1.
    ''' </summary>
    Private Function CompType(ByVal iComp As Integer) As Integer
        Return {If(m_iBoltType > 0, m_iBoltType, m_iScrewType), m_iWasher1Type, m_iWasher2Type, m_iNutType, m_iWasher1AType, m_iWasher2AType}(iComp)
    End Function

    ' A washer under the head is used only while its tab is enabled (screws without washers
    ' under the head disable tabs 1 and 2).
    Private Function CompActive(ByVal iComp As Integer) As Boolean
        ' The screw is always built. Washers under the nut, and the nut itself, depend only on
        ' their toggle. Washers 1 and 1A also need tabs 1 and 2 enabled. Here And evaluates both
        ' operands, with no side effects.
        Select Case iComp
            Case 0 : Return True
            Case 1 : Return ToggleWasher1Active.Checked And TabTypes.Tabs(1).Enabled
            Case 4 : Return ToggleWasher1AActive.Checked And TabTypes.Tabs(2).Enabled
            Case 2 : Return ToggleWasher2Active.Checked
            Case 5 : Return ToggleWasher2AActive.Checked
            ' Covers index 3, the nut, and any other value.
            Case Else : Return ToggleNutActive.Checked
        End Select
    End Function

    ''' <summary>
    ''' Adds a trailing backslash so callers can append the family folder, INI or table names
    ''' directly, as CompDataFile and populateComboNormative do.
    ''' </summary>
    Private Function LibraryFolder() As String
        Dim strFolder As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        If Not strFolder.EndsWith("\") Then strFolder = strFolder & "\"
        Return strFolder
    End Function

    ' The size as the part's table keys it: washer tables by the thread's number ("8" for M8).
    Private Function CompCode(ByVal iComp As Integer) As String
        ' Example: with ComboMeasure "M8", washers use code "8" while the screw and nut keep "M8".
        ' A size without a leading "M" goes to washers unchanged.
        If CompFamily(iComp) = ComponentFamily.WASHER And ComboMeasure.Text.StartsWith("M") Then Return ComboMeasure.Text.Substring(1)
        Return ComboMeasure.Text
    End Function

    ' The table of a part's chosen norm ("" without one).
    Private Function CompDataFile(ByVal iComp As Integer) As String
        ' TryCast yields Nothing when nothing is selected or the item is not a NormativeData. The
        ' "" result then makes VerifyMisura return False and searchMisuraAuto exit.
        Dim cNorm As NormativeData = TryCast(CompNormCombo(iComp).SelectedItem, NormativeData)
        If cNorm Is Nothing Then Return ""
        ' The path is the library folder, then the family's subfolder, then the norm's dimension
        ' file.
        Return LibraryFolder() & Utils.GetLibraryCompFolder(CompFamily(iComp)) & cNorm.FileDim
    End Function
#End Region

#Region "Lists"
    ' Columns of the intersection list: the part crossed by the axis and its thickness there.
    Private Sub initIntersectionListView()
        ' Details view with one sub-item column. FillIntersections adds each item with exactly one
        ' sub-item value, the thickness in mm.
        With UltraListViewIntersection
            .View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
            .MainColumn.Text = "Part"
            .SubItemColumns.Clear()
            .SubItemColumns.Add("Thickness")
            .Items.Clear()
        End With
    End Sub

    ' The named settings saved with BtnSaveSettings (section "Settings": id = name); the first
    ' entry (id 0) stands for none.
    Private Sub populateComboSettings(ByVal cCombo As ComboBox)
        ' The list is rebuilt from scratch. Entry 0, with an empty name and ID 0, lets index 0
        ' mean that no saved setting is chosen.
        cCombo.Items.Clear()
        cCombo.Items.Add(New SettingInfo("", 0))
        ' GetAllSettings returns Nothing when the section does not exist yet, and the If below
        ' skips the loop in that case. In each row, column 0 is the key (used as the ID) and
        ' column 1 the value (used as the name). A non-numeric key gives ID 0 through Val.
        Dim astrSettings(,) As String = GetAllSettings(SETTINGS_APP, "Settings")
        If astrSettings IsNot Nothing Then
            For i As Integer = 0 To astrSettings.GetUpperBound(0)
                cCombo.Items.Add(New SettingInfo(astrSettings(i, 1), CInt(Val(astrSettings(i, 0)))))
            Next
        End If
        ' After a rebuild nothing is chosen yet, so both buttons start disabled.
        btnApplySetting.Enabled = False
        btnDeleteSetting.Enabled = False
    End Sub

    Private Sub populateComboNormative(ByVal iComp As Integer)
        Dim cCombo As ComboBox = CompNormCombo(iComp)
        Dim iFamily As Integer = CompFamily(iComp)
        ' Fills the combo with the norms that the family's INI lists for this part's current type.
        DataUtils.populateComboNormative(LibraryFolder() & Utils.GetLibraryINIFile(iFamily), CompType(iComp), cCombo)
        If cCombo.Items.Count > 0 Then
            ' Selecting index 0 raises the combo's SelectedIndexChanged. Any exception raised
            ' while that runs is caught and ignored here.
            Try
                cCombo.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf iComp = 0 Then
            ComboMeasure.Items.Clear()
            ComboLength.Items.Clear()
        End If
    End Sub

    ' Materials of the part's norm: rows "material|density|texture" of its material file.
    Private Sub populateComboMaterial(ByVal iComp As Integer)
        Dim cCombo As ComboBox = CompMaterialCombo(iComp)
        ' The previous material name is kept so it can be selected again after the reload.
        Dim strOld As String = cCombo.Text
        cCombo.Items.Clear()
        Dim cNorm As NormativeData = TryCast(CompNormCombo(iComp).SelectedItem, NormativeData)
        If cNorm Is Nothing Then Exit Sub
        ' Material files come from the material folder, not from the library folder used for
        ' dimension tables.
        Dim strFile As String = Utils.GetMaterialFolder() & cNorm.FileMat
        If Not My.Computer.FileSystem.FileExists(strFile) Then Exit Sub
        ' Encoding.Default is the system code page on .NET Framework. Blank lines and lines
        ' starting with "#" are skipped. The name is the text before the first "|", and a line
        ' without "|" is taken whole.
        For Each strLine As String In IO.File.ReadAllLines(strFile, System.Text.Encoding.Default)
            If strLine.Trim = "" Or strLine.StartsWith("#") Then Continue For
            cCombo.Items.Add(strLine.Split("|"c)(0).Trim)
        Next
        If cCombo.Items.Count = 0 Then Exit Sub
        ' With ToggleAllMaterial on, every part other than the screw tries the screw's material.
        ' Example: the screw has "Steel" but the washer list lacks it, so the washer falls to
        ' index 0.
        If iComp <> 0 And ToggleAllMaterial.Checked Then strOld = ComboMaterialScrew.Text
        Dim ind As Integer = cCombo.FindStringExact(strOld)
        ' FindStringExact ignores case. When the name is not found, the first material is taken.
        cCombo.SelectedIndex = If(ind < 0, 0, ind)
    End Sub

    ' Sizes of the screw's table; the size chosen before stays when the new table has it.
    Private Sub populateComboMisure()
        ' Keeps the previous size. Example: M6 was chosen and the new table offers M8 to M16, so
        ' M6 is not found and index 0 (M8) is selected.
        Dim strOld As String = ComboMeasure.Text
        DataUtils.populateComboMisure(CompDataFile(0), ComboMeasure)
        ' With no sizes there can be no lengths either, since the length list is looked up per
        ' size.
        If ComboMeasure.Items.Count = 0 Then
            ComboLength.Items.Clear()
            Exit Sub
        End If
        Dim ind As Integer = ComboMeasure.FindStringExact(strOld)
        ComboMeasure.SelectedIndex = If(ind < 0, 0, ind)
    End Sub

    Private Sub populateComboLength()
        Dim strOld As String = ComboLength.Text
        ' Lengths come from the screw's table for the size currently shown. The previous length is
        ' kept when the new list has it, otherwise the first one is used.
        DataUtils.populateComboLength(CompDataFile(0), ComboMeasure.Text, ComboLength)
        If ComboLength.Items.Count = 0 Then Exit Sub
        Dim ind As Integer = ComboLength.FindStringExact(strOld)
        ComboLength.SelectedIndex = If(ind < 0, 0, ind)
    End Sub

    ' Whether the part's table holds the screw's size.
    Private Function VerifyMisura(ByVal iComp As Integer) As Boolean
        ' updateComponent builds a washer or nut only when this returns True. A part whose norm or
        ' table lacks the screw's size is therefore left out of the assembly.
        If ComboMeasure.Text = "" Then Return False
        Dim strFile As String = CompDataFile(iComp)
        If strFile = "" Then Return False
        ' GetDiameterUsingCode returns -1 when the code is not in the table. CompCode strips the
        ' "M" for washer tables.
        Return DataUtils.GetDiameterUsingCode(strFile, CompCode(iComp)) <> -1
    End Function

    ' On a circular edge the size is the largest of the screw's table that fits the edge.
    Private Sub searchMisuraAuto()
        ' Runs only for a placement on a circular edge, that is, one with a positive EdgeDiameter.
        If m_cPlacement Is Nothing OrElse m_cPlacement.EdgeDiameter <= 0 Then Exit Sub
        Dim strFile As String = CompDataFile(0)
        If strFile = "" Then Exit Sub
        ' Converts the edge diameter from page units to the table's own unit, rounded to 3
        ' decimals, before the table lookup.
        Dim dDiam As Double = Math.Round(Utils.ConvertFromPageUnitToUnit(m_cPlacement.Page, m_cPlacement.EdgeDiameter, DataUtils.GetUnitOfMeasure(strFile)), 3)
        Dim strCode As String = DataUtils.FindCodeUsingDiameter(strFile, dDiam, False)
        Dim ind As Integer = ComboMeasure.FindStringExact(strCode)
        ' If the code found is not among the listed sizes, the current size stays and the combo
        ' stays enabled.
        If ind < 0 Then Exit Sub
        ComboMeasure.SelectedIndex = ind
        ' Disabled so the size stays bound to the edge that was picked.
        ComboMeasure.Enabled = False
    End Sub

    ' Hides the type options whose section the norm INI lacks, family by family.
    Private Sub UpdateUIIcons()
        ' Each of the four families has its own INI in the library folder, and each one is checked
        ' against its family.
        For Each iFamily As Integer In {ComponentFamily.BOLT, ComponentFamily.SCREW, ComponentFamily.WASHER, ComponentFamily.NUT}
            DataUtils.UpdateUIIcons(LibraryFolder() & Utils.GetLibraryINIFile(iFamily), iFamily, Me)
        Next
    End Sub

    Private Sub SetToolTipInfo1()
        ' The tooltip shows the screw's current material, so it has to be called again whenever
        ' that material changes.
        UltraToolTipManager.GetUltraToolTip(ToggleAllMaterial).ToolTipText = "Set the Selected Material (" & ComboMaterialScrew.Text & ") for All the Components"
    End Sub

    Private Sub SetToolTipInfo2()
        ' m_dGrip is in scene units. It is converted to mm and rounded to 3 decimals; without a
        ' placement ToMM returns it unchanged.
        UltraToolTipManager.GetUltraToolTip(btnCalcLen).ToolTipText = "Calculate Length (" & Math.Round(ToMM(m_dGrip), 3) & " mm to clamp)"
    End Sub

    Private Sub SetToolTipInfo5()
        ' Example: "Apply (M8 x 40)".
        UltraToolTipManager.GetUltraToolTip(btnApply).ToolTipText = "Apply (" & ComboMeasure.Text & " x " & ComboLength.Text & ")"
    End Sub
#End Region

#Region "Settings"
    Private Sub getSettings()
        ' The defaults live in section "Fasteners". Hole options in the same section are read
        ' separately by GetHoleSettings.
        ReadSettings("Fasteners")
    End Sub

    Private Sub saveSettings()
        ' The dialog position is stored as text under section "Dialog", apart from the fastener
        ' choices.
        SaveSetting(SETTINGS_APP, "Dialog", "Top", CStr(Me.Top))
        SaveSetting(SETTINGS_APP, "Dialog", "Left", CStr(Me.Left))
        WriteSettings("Fasteners")
    End Sub

    ''' <summary>
    ''' Reads the hole options that WriteSettings stores in section "Fasteners".
    ''' </summary>
    Private Sub GetHoleSettings()
        ReadHoleSettings("Fasteners")
    End Sub

    ' Types, norms, size, length, materials, parts switched on and BOM choices, as WriteSettings
    ' stores them under the section.
    Private Sub ReadSettings(ByVal strSection As String)
        ' S wraps GetSetting so each key needs only a name and a default, and the default applies
        ' when the key is missing. Val turns non-numeric text into 0.
        Dim S = Function(strKey As String, strDefault As String) GetSetting(SETTINGS_APP, strSection, strKey, strDefault)
        ' One Try covers the whole read. An exception stops the remaining keys, leaving their
        ' controls as they were.
        Try
            m_iBoltType = CInt(Val(S("BoltType", "1")))
            m_iScrewType = CInt(Val(S("ScrewType", "0")))
            m_iWasher1Type = CInt(Val(S("Washer1Type", "1")))
            m_iWasher2Type = CInt(Val(S("Washer2Type", "1")))
            m_iWasher1AType = CInt(Val(S("Washer1AType", "1")))
            m_iWasher2AType = CInt(Val(S("Washer2AType", "1")))
            m_iNutType = CInt(Val(S("NutType", "1")))
            ' Keeps the rule that CompFamily and CompType rely on: a positive bolt type means no
            ' screw type.
            If m_iBoltType > 0 Then m_iScrewType = 0
            ' The type pictures are set before the norms, which are loaded for the types just
            ' read.
            SetTypeImages()

            ' Choosing a different index raises the combo's handler through its event. When the
            ' stored index equals the current one, or is out of range, the handler is called
            ' directly. Either way the norm lists reload for the types read above.
            Dim iNorma As Integer = CInt(Val(S("Norme", "0")))
            If iNorma < ComboNorma.Items.Count And iNorma <> ComboNorma.SelectedIndex Then
                ComboNorma.SelectedIndex = iNorma
            Else
                ComboNorma_SelectedIndexChanged(ComboNorma, EventArgs.Empty)
            End If
            ' Each part's norm index is restored only when it is below the item count. A stored
            ' -1, written when nothing was selected, clears the selection.
            For iComp As Integer = 0 To 5
                Dim ind As Integer = CInt(Val(S("IDNormative" & iComp, "0")))
                If ind < CompNormCombo(iComp).Items.Count Then CompNormCombo(iComp).SelectedIndex = ind
            Next
            ' The size is restored before the length, and both are matched by text. A missing or
            ' unknown value keeps what the norm reload selected.
            Dim iMeasure As Integer = ComboMeasure.FindStringExact(S("Measure", ""))
            If iMeasure >= 0 Then ComboMeasure.SelectedIndex = iMeasure
            Dim iLength As Integer = ComboLength.FindStringExact(S("Length", ""))
            If iLength >= 0 Then ComboLength.SelectedIndex = iLength
            ' AllMaterial is restored before the materials. Each material is then matched by name
            ' and is skipped when not found.
            ToggleAllMaterial.Checked = Val(S("AllMaterial", "0")) <> 0
            For iComp As Integer = 0 To 5
                Dim ind As Integer = CompMaterialCombo(iComp).FindStringExact(S("Material" & iComp, ""))
                If ind >= 0 Then CompMaterialCombo(iComp).SelectedIndex = ind
            Next
            ' Defaults: washers 1 and 2 and the nut are on, washers 1A and 2A are off.
            ToggleWasher1Active.Checked = Val(S("Washer1Active", "1")) <> 0
            ToggleWasher2Active.Checked = Val(S("Washer2Active", "1")) <> 0
            ToggleWasher1AActive.Checked = Val(S("Washer1AActive", "0")) <> 0
            ToggleWasher2AActive.Checked = Val(S("Washer2AActive", "0")) <> 0
            ToggleNutActive.Checked = Val(S("NutActive", "1")) <> 0

            ' These arrays are indexed by part number (0 to 5) in CompNormCombo's order.
            ' WriteSettings builds the same arrays, so the "AddToBOM0".."AddToBOM5" keys line up
            ' on both sides.
            Dim aBOM() As CheckBox = {ToggleBOM, ToggleBOMW1, ToggleBOMW2, ToggleBOMN, ToggleBOMW1A, ToggleBOMW2A}
            Dim aPrefix() As CheckBox = {TogglePNPrefix, TogglePNPrefixW1, TogglePNPrefixW2, TogglePNPrefixN, TogglePNPrefixW1A, TogglePNPrefixW2A}
            Dim aPNMode() As ComboBox = {ComboPNMode, ComboPNModeW1, ComboPNModeW2, ComboPNModeN, ComboPNModeW1A, ComboPNModeW2A}
            Dim aPartName() As ComboBox = {ComboPartName, ComboPartNameW1, ComboPartNameW2, ComboPartNameN, ComboPartNameW1A, ComboPartNameW2A}
            Dim aPrefixText() As TextBox = {txtBOMPrefix, txtBOMPrefixW1, txtBOMPrefixW2, txtBOMPrefixN, txtBOMPrefixW1A, txtBOMPrefixW2A}
            For iComp As Integer = 0 To 5
                aBOM(iComp).Checked = Val(S("AddToBOM" & iComp, "1")) <> 0
                aPrefix(iComp).Checked = Val(S("AddPrefix" & iComp, "0")) <> 0
                aPrefixText(iComp).Text = S("PNPrefix" & iComp, "")
                Dim iMode As Integer = CInt(Val(S("PNMode" & iComp, "0")))
                ' Mode indices are checked only against the item count. A missing key gives 0.
                If iMode < aPNMode(iComp).Items.Count Then aPNMode(iComp).SelectedIndex = iMode
                Dim iName As Integer = CInt(Val(S("PartNameMode" & iComp, "0")))
                If iName < aPartName(iComp).Items.Count Then aPartName(iComp).SelectedIndex = iName
            Next
            ' The assembly's own BOM options come last: BOM on by default, expansion index 0.
            ToggleAssBOM.Checked = Val(S("AssAddToBOM", "1")) <> 0
            Dim iExp As Integer = CInt(Val(S("AssExpansion", "0")))
            If iExp < ComboAssExpansion.Items.Count Then ComboAssExpansion.SelectedIndex = iExp
        Catch ex As Exception
        End Try
    End Sub

    Private Sub WriteSettings(ByVal strSection As String)
        ' W stores every value as text through CStr. Booleans go through CInt first, so True is
        ' saved as "-1" and False as "0". The reads test "<> 0", so "-1" comes back as True.
        Dim W = Sub(strKey As String, oValue As Object) SaveSetting(SETTINGS_APP, strSection, strKey, CStr(oValue))
        Try
            ' SelectedIndex is -1 when nothing is chosen, and -1 is what ReadSettings reads back.
            W("Norme", ComboNorma.SelectedIndex)
            W("BoltType", m_iBoltType)
            W("ScrewType", m_iScrewType)
            W("Washer1Type", m_iWasher1Type)
            W("Washer2Type", m_iWasher2Type)
            W("Washer1AType", m_iWasher1AType)
            W("Washer2AType", m_iWasher2AType)
            W("NutType", m_iNutType)
            For iComp As Integer = 0 To 5
                W("IDNormative" & iComp, CompNormCombo(iComp).SelectedIndex)
                W("Material" & iComp, CompMaterialCombo(iComp).Text)
            Next
            W("Measure", ComboMeasure.Text)
            W("Length", ComboLength.Text)
            W("AllMaterial", CInt(ToggleAllMaterial.Checked))
            W("Washer1Active", CInt(ToggleWasher1Active.Checked))
            W("Washer2Active", CInt(ToggleWasher2Active.Checked))
            W("Washer1AActive", CInt(ToggleWasher1AActive.Checked))
            W("Washer2AActive", CInt(ToggleWasher2AActive.Checked))
            W("NutActive", CInt(ToggleNutActive.Checked))
            Dim aBOM() As CheckBox = {ToggleBOM, ToggleBOMW1, ToggleBOMW2, ToggleBOMN, ToggleBOMW1A, ToggleBOMW2A}
            Dim aPrefix() As CheckBox = {TogglePNPrefix, TogglePNPrefixW1, TogglePNPrefixW2, TogglePNPrefixN, TogglePNPrefixW1A, TogglePNPrefixW2A}
            Dim aPNMode() As ComboBox = {ComboPNMode, ComboPNModeW1, ComboPNModeW2, ComboPNModeN, ComboPNModeW1A, ComboPNModeW2A}
            Dim aPartName() As ComboBox = {ComboPartName, ComboPartNameW1, ComboPartNameW2, ComboPartNameN, ComboPartNameW1A, ComboPartNameW2A}
            Dim aPrefixText() As TextBox = {txtBOMPrefix, txtBOMPrefixW1, txtBOMPrefixW2, txtBOMPrefixN, txtBOMPrefixW1A, txtBOMPrefixW2A}
            For iComp As Integer = 0 To 5
                W("AddToBOM" & iComp, CInt(aBOM(iComp).Checked))
                W("AddPrefix" & iComp, CInt(aPrefix(iComp).Checked))
                W("PNPrefix" & iComp, aPrefixText(iComp).Text)
                W("PNMode" & iComp, aPNMode(iComp).SelectedIndex)
                W("PartNameMode" & iComp, aPartName(iComp).SelectedIndex)
            Next
            W("AssAddToBOM", CInt(ToggleAssBOM.Checked))
            W("AssExpansion", ComboAssExpansion.SelectedIndex)

            ' The hole options are written in the same section but read by ReadHoleSettings, not
            ' ReadSettings.
            W("HoleFirst", CInt(m_iHoleStart))
            W("HoleInter", CInt(m_iHoleInter))
            W("HoleLast", CInt(m_iHoleLast))
            W("HoleLengthAsScrew", CInt(m_bHoleLenAsScrew))
            W("Toll1", ComboToll1.SelectedIndex)
            W("Toll2", ComboToll2.SelectedIndex)
            W("Toll3", ComboToll3.SelectedIndex)
            W("TollActive1", CInt(ToggleToll1.Checked))
            W("TollActive2", CInt(ToggleToll2.Checked))
            W("TollActive3", CInt(ToggleToll3.Checked))
            W("Pitch2", ComboPitch2.SelectedIndex)
            W("Pitch3", ComboPitch3.SelectedIndex)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ReadHoleSettings(ByVal strSection As String)
        ' Unlike the S in ReadSettings, this S returns an Integer directly, through Val and CInt.
        Dim S = Function(strKey As String, strDefault As String) CInt(Val(GetSetting(SETTINGS_APP, strSection, strKey, strDefault)))
        ' Each hole type defaults to 1 and the screw-length option to off.
        m_iHoleStart = S("HoleFirst", "1")
        m_iHoleInter = S("HoleInter", "1")
        m_iHoleLast = S("HoleLast", "1")
        m_bHoleLenAsScrew = S("HoleLengthAsScrew", "0") <> 0
        ' An out-of-range index throws ArgumentOutOfRangeException. Tolerances and pitches have
        ' separate Try blocks, so a bad tolerance still lets the pitches load. Within one block, a
        ' failure skips the lines that follow it.
        Try
            ComboToll1.SelectedIndex = S("Toll1", "0")
            ComboToll2.SelectedIndex = S("Toll2", "0")
            ComboToll3.SelectedIndex = S("Toll3", "0")
        Catch ex As Exception
        End Try
        Try
            ComboPitch2.SelectedIndex = S("Pitch2", "1")
            ComboPitch3.SelectedIndex = S("Pitch3", "1")
        Catch ex As Exception
        End Try
        ' The option buttons of each hole take the stored type (their handlers set the drop-down
        ' buttons and the pitch and tolerance controls).
        For Each opt As RadioButton In {OptFirstHole0, OptFirstHole1, OptFirstHole2}
            ' Each button is checked only when the number in its Tag equals the stored type.
            opt.Checked = (Val(opt.Tag) = m_iHoleStart)
        Next
        For Each opt As RadioButton In {OptInterHole0, OptInterHole1, OptInterHole2}
            opt.Checked = (Val(opt.Tag) = m_iHoleInter)
        Next
        ' The last hole offers four types where the first and intermediate holes offer three.
        For Each opt As RadioButton In {OptLastHole0, OptLastHole1, OptLastHole2, OptLastHole3}
            opt.Checked = (Val(opt.Tag) = m_iHoleLast)
        Next
        Try
            ' The image list index equals the hole type. A type outside the list throws, and the
            ' Try leaves the remaining buttons as they were.
            dropBtnHole1.Tag = m_iHoleStart : dropBtnHole1.Appearance.Image = ImageListHoles.Images(m_iHoleStart)
            dropBtnHole2.Tag = m_iHoleInter : dropBtnHole2.Appearance.Image = ImageListHoles.Images(m_iHoleInter)
            dropBtnHole3.Tag = m_iHoleLast : dropBtnHole3.Appearance.Image = ImageListHoles.Images(m_iHoleLast)
        Catch ex As Exception
        End Try
        ' The intermediate hole shows a pitch only for THREAD. The last hole shows one for any
        ' type other than SIMPLE and NOHOLE.
        ComboPitch2.Visible = (m_iHoleInter = HoleType.THREAD)
        ComboPitch3.Visible = (m_iHoleLast <> HoleType.SIMPLE And m_iHoleLast <> HoleType.NOHOLE)
        ' A NOHOLE hole cannot take a tolerance. Its toggle is disabled and stays unchecked
        ' whatever was stored, matching HoleTollID, which returns -1 for NOHOLE.
        ToggleToll1.Enabled = (m_iHoleStart <> HoleType.NOHOLE)
        ToggleToll2.Enabled = (m_iHoleInter <> HoleType.NOHOLE)
        ToggleToll3.Enabled = (m_iHoleLast <> HoleType.NOHOLE)
        ToggleToll1.Checked = ToggleToll1.Enabled And S("TollActive1", "0") <> 0
        ToggleToll2.Checked = ToggleToll2.Enabled And S("TollActive2", "0") <> 0
        ToggleToll3.Checked = ToggleToll3.Enabled And S("TollActive3", "0") <> 0
        ' Each tolerance combo is visible only while its toggle is checked.
        ComboToll1.Visible = ToggleToll1.Checked
        ComboToll2.Visible = ToggleToll2.Checked
        ComboToll3.Visible = ToggleToll3.Checked
        ToggleHole1ScrewLen.Checked = m_bHoleLenAsScrew
    End Sub

    ' The drop-down buttons and pictures show the chosen type of each part.
    Private Sub SetTypeImages()
        ' Bolt type k uses screw image k-1 and screw type k uses image k+3. For example, bolt 1
        ' uses image 0 and screw 0 uses image 3. Washer and nut type k use image k-1. An index
        ' outside a list throws, and the Try leaves the rest as they were.
        Try
            If m_iBoltType > 0 Then
                dropBtnScrew.Tag = CStr(m_iBoltType)
                dropBtnScrew.Appearance.Image = ImageListScrewLat.Images(m_iBoltType - 1)
            Else
                dropBtnScrew.Tag = CStr(m_iScrewType)
                dropBtnScrew.Appearance.Image = ImageListScrewLat.Images(m_iScrewType + 3)
            End If
            ' The large picture follows the screw's drop button.
            PicScrew.Image = dropBtnScrew.Appearance.Image
            dropBtnWasher1.Tag = CStr(m_iWasher1Type) : dropBtnWasher1.Appearance.Image = ImageWasherLat.Images(m_iWasher1Type - 1)
            dropBtnWasher2.Tag = CStr(m_iWasher2Type) : dropBtnWasher2.Appearance.Image = ImageWasherLat.Images(m_iWasher2Type - 1)
            dropBtnWasher1A.Tag = CStr(m_iWasher1AType) : dropBtnWasher1A.Appearance.Image = ImageWasherLat.Images(m_iWasher1AType - 1)
            dropBtnWasher2A.Tag = CStr(m_iWasher2AType) : dropBtnWasher2A.Appearance.Image = ImageWasherLat.Images(m_iWasher2AType - 1)
            dropBtnNut.Tag = CStr(m_iNutType) : dropBtnNut.Appearance.Image = ImageListNutLat.Images(m_iNutType - 1)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Assembly"
    Private Function ToMM(ByVal dValue As Double) As Double
        ' Without a placement there is no page to convert from, so the value is returned as it is.
        If m_cPlacement Is Nothing Then Return dValue
        Return Utils.ConvertFromPageUnitToUnit(m_cPlacement.Page, dValue, ICAOCommon.UnitUtils.ICUnit.ic_mm)
    End Function

    ' Tolerance (or pitch, for a threaded hole) index of a hole, -1 for none.
    Private Function HoleTollID(ByVal iHole As HoleType, ByVal cToggle As CheckBox, ByVal cToll As ComboBox, ByVal cPitch As ComboBox) As Integer
        ' Examples: NOHOLE gives -1. THREAD or THREADBLIND with a pitch combo gives the pitch
        ' index. The first hole passes Nothing for the pitch, so it always takes the tolerance
        ' path. With the tolerance toggle off the result is -1.
        If iHole = HoleType.NOHOLE Then Return -1
        If (iHole = HoleType.THREAD Or iHole = HoleType.THREADBLIND) And cPitch IsNot Nothing Then Return cPitch.SelectedIndex
        If cToggle.Checked Then Return cToll.SelectedIndex
        Return -1
    End Function

    Private Function GridCustomData(ByVal cGrid As DataGridView) As tCustomData()
        ' One entry per grid row, so an empty grid gives a zero-length array. Column 0 is the
        ' title and column 1 the value, the same layout ShowBOM writes.
        Dim tCusData(cGrid.Rows.Count - 1) As tCustomData
        For i As Integer = 0 To cGrid.Rows.Count - 1
            tCusData(i).strTitle = CStr(cGrid.Rows(i).Cells(0).Value)
            tCusData(i).strValue = CStr(cGrid.Rows(i).Cells(1).Value)
        Next
        Return tCusData
    End Function

    ' The part numbers, descriptions and custom data the component got are shown in its tabs.
    Friend Shared Sub ShowBOM(ByVal objComp As Object, ByVal txtPNComp As TextBox, ByVal txtDescrComp As TextBox, ByVal cGrid As DataGridView)
        ' The members are reached late bound. With Nothing (a part that was not built) the tab's
        ' text and grid are left unchanged.
        If objComp Is Nothing Then Exit Sub
        txtPNComp.Text = objComp.PartNumber
        txtDescrComp.Text = objComp.Description
        Dim tCusData() As tCustomData = objComp.CustomData
        If tCusData Is Nothing Then Exit Sub
        Dim iRow As Integer = 0
        For Each t As tCustomData In tCusData
            ' Only pairs with both a title and a value are shown. Rows below the last filled one
            ' are not cleared.
            If t.strTitle = "" Or t.strValue = "" Then Continue For
            ' The grid grows 5 rows at a time. Example: an empty grid with 7 entries gets 5 rows
            ' at entry 0 and 5 more at entry 5, giving 10 rows.
            If iRow >= cGrid.Rows.Count Then cGrid.Rows.Add(5)
            cGrid.Rows(iRow).Cells(0).Value = t.strTitle
            cGrid.Rows(iRow).Cells(1).Value = t.strValue
            iRow += 1
        Next
    End Sub

    ' Norm, size, material and BOM choices of part iComp go onto its component object.
    Private Sub FillComponent(ByVal objComp As Object, ByVal iComp As Integer, ByVal cBOM As CheckBox, ByVal cPrefix As CheckBox, ByVal txtPrefix As TextBox, ByVal cPNMode As ComboBox, ByVal cPartName As ComboBox, ByVal txtPNComp As TextBox, ByVal txtDescrComp As TextBox, ByVal cGrid As DataGridView)
        ' The SelectedItem is used without a check. In this file the screw reaches here only after
        ' updateComponent has found its norm selected, and washers and the nut only after
        ' VerifyMisura has returned True, which requires a norm.
        Dim cNorm As NormativeData = CompNormCombo(iComp).SelectedItem
        objComp.IDNormativa = m_iIDNorma
        objComp.IDTypeComponent = CompType(iComp)
        objComp.FileData = cNorm.FileDim
        objComp.FileMaterial = cNorm.FileMat
        objComp.Normative = cNorm.Name
        objComp.NormativeDescription = cNorm.Description
        objComp.Material = CompMaterialCombo(iComp).Text
        objComp.Code = CompCode(iComp)
        objComp.AddToBOM = cBOM.Checked
        objComp.AddPrefixTOPartNumber = cPrefix.Checked
        objComp.PrefixPartNumber = txtPrefix.Text
        objComp.PartNumberAuto = cPNMode.SelectedIndex
        ' The part number and description come from the tab's text boxes. After creation, ShowBOM
        ' writes back what the component ended with.
        objComp.PartNumber = txtPNComp.Text
        objComp.Description = txtDescrComp.Text
        objComp.PartNameMode = cPartName.SelectedIndex
        ' Every part of one assembly gets the same m_lAssemblyID.
        objComp.CompUniqueID = m_lAssemblyID
        objComp.CustomData = GridCustomData(cGrid)
    End Sub

    ' The automatic holes of the assembly's screw go with it, then every part of the assembly.
    Friend Shared Sub RemoveAssemblyComponents(ByVal objShapeAssembly As Object)
        ' The children are copied to a list first, so shapes are not deleted from the collection
        ' while it is being enumerated.
        Dim oScene As New ICAOCommon.SceneUtils
        Dim lst As New List(Of Object)
        For Each oChild As Object In oScene.GetShapeHistory(objShapeAssembly).Shapes
            lst.Add(oChild)
        Next
        For Each oChild As Object In lst
            ' Any error while removing the automatic holes is ignored, so the shape is still
            ' deleted below.
            Try
                Select Case Utils.GetFamilyOfComponent(oChild)
                    Case ComponentFamily.BOLT
                        Call New Bolt(oChild, Utils.XformShapeToIZElement(oChild)).RemoveAllAutomaticHoles()
                    Case ComponentFamily.SCREW
                        Call New Screw(oChild, Utils.XformShapeToIZElement(oChild)).RemoveAllAutomaticHoles()
                End Select
            Catch ex As Exception
            End Try
            oScene.DeleteShape(oChild)
        Next
    End Sub

    ''' <summary>
    ''' Fills the washer from the tab of part iComp (1, 2, 4 or 5) and creates it in the assembly
    ''' group. The caller places it.
    ''' </summary>
    Private Function AddWasher(ByVal iComp As Integer, ByVal bUnderHead As Boolean) As Washer
        Dim cWasher As New Washer
        Select Case iComp
            Case 1 : FillComponent(cWasher, 1, ToggleBOMW1, TogglePNPrefixW1, txtBOMPrefixW1, ComboPNModeW1, ComboPartNameW1, txtPNW1, txtDescrW1, GridCustomW1)
            Case 2 : FillComponent(cWasher, 2, ToggleBOMW2, TogglePNPrefixW2, txtBOMPrefixW2, ComboPNModeW2, ComboPartNameW2, txtPNW2, txtDescrW2, GridCustomW2)
            Case 4 : FillComponent(cWasher, 4, ToggleBOMW1A, TogglePNPrefixW1A, txtBOMPrefixW1A, ComboPNModeW1A, ComboPartNameW1A, txtPNW1A, txtDescrW1A, GridCustomW1A)
            Case 5 : FillComponent(cWasher, 5, ToggleBOMW2A, TogglePNPrefixW2A, txtBOMPrefixW2A, ComboPNModeW2A, ComboPartNameW2A, txtPNW2A, txtDescrW2A, GridCustomW2A)
        End Select
        cWasher.IsUnderHeadWasher = bUnderHead
        cWasher.Create(m_objShapeAssembly)
        Return cWasher
    End Function

    ''' <summary>
    ''' Builds the assembly at the drop (a new one the first time, the same one rebuilt after):
    ''' washers 1A and 1 on the face, the screw's head on them, the clamped parts below, washers
    ''' 2 and 2A and the nut under them. With bUpdateHole the screw drills its holes.
    ''' </summary>
    Private Sub updateComponent(ByVal bUpdateHole As Boolean)
        ' Nothing is built without a placement, a norm for the screw and a size.
        If m_cPlacement Is Nothing Then Exit Sub
        If CompNormCombo(0).SelectedItem Is Nothing Or ComboMeasure.Text = "" Then Exit Sub
        Dim oScene As New ICAOCommon.SceneUtils
        ' The first call creates a group shape under the placement's parent, positions and rotates
        ' it, and gets a new ID. The grip is then computed once through FillIntersections. Later
        ' calls delete the group's children and rebuild inside the same group, so its position, ID
        ' and grip stay unchanged.
        If m_objShapeAssembly Is Nothing Then
            m_objShapeAssembly = oScene.GetShapeHistory(m_cPlacement.Parent).Shapes(EyeShapeTypes.triGroupShape).Add()
            Utils.SetShapePosition(m_objShapeAssembly, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapeAssembly, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
            m_lAssemblyID = Utils.GenerateUniqueID()
            FillIntersections()
        Else
            RemoveAssemblyComponents(m_objShapeAssembly)
        End If
        ' The element wrapper is taken again on each call because the group may have just been
        ' created.
        m_cIZAss = Utils.XformShapeToIZElement(m_objShapeAssembly)

        ' Parts not built in this call must be Nothing, because CalcLength and ShowBOM test these
        ' fields.
        m_cCompWasher1 = Nothing : m_cCompWasher1A = Nothing : m_cCompWasher2 = Nothing : m_cCompWasher2A = Nothing : m_cCompNut = Nothing
        ' Under the head: washer 1A on the face, washer 1 on it.
        Dim dZ As Double = 0
        ' Each part's origin is at its lower face, so a washer is placed at dZ and dZ then grows
        ' by its thickness. Example: 1A is 1.6 thick and washer 1 is 2, so 1A sits at 0, washer 1
        ' at 1.6, and the screw at 3.6.
        If CompActive(4) AndAlso VerifyMisura(4) Then
            m_cCompWasher1A = AddWasher(4, True)
            Utils.SetShapePosition(m_cCompWasher1A.ShapePart, 0, 0, dZ)
            dZ += m_cCompWasher1A.Thickness
        End If
        If CompActive(1) AndAlso VerifyMisura(1) Then
            m_cCompWasher1 = AddWasher(1, True)
            Utils.SetShapePosition(m_cCompWasher1.ShapePart, 0, 0, dZ)
            dZ += m_cCompWasher1.Thickness
        End If

        If m_iBoltType > 0 Then
            m_cCompScrew = New Bolt
        Else
            m_cCompScrew = New Screw
        End If
        FillComponent(m_cCompScrew, 0, ToggleBOM, TogglePNPrefix, txtBOMPrefix, ComboPNMode, ComboPartName, txtPN, txtDescr, GridCustom)
        ' Val reads the leading number of the length text, for example "40" gives 40.
        m_cCompScrew.Length = Val(ComboLength.Text)
        m_cCompScrew.HoleTypeFirst = m_iHoleStart
        m_cCompScrew.HoleTypeMiddle = m_iHoleInter
        m_cCompScrew.HoleTypeLast = m_iHoleLast
        ' The first hole passes Nothing as its pitch combo, so only its tolerance can be used.
        m_cCompScrew.HoleTollID1 = HoleTollID(m_iHoleStart, ToggleToll1, ComboToll1, Nothing)
        m_cCompScrew.HoleTollID2 = HoleTollID(m_iHoleInter, ToggleToll2, ComboToll2, ComboPitch2)
        m_cCompScrew.HoleTollID3 = HoleTollID(m_iHoleLast, ToggleToll3, ComboToll3, ComboPitch3)
        m_cCompScrew.HoleLengthAsScrew = m_bHoleLenAsScrew
        Dim objScrewShape As Object = m_cCompScrew.Create(m_objShapeAssembly)
        ' The screw sits on top of the washer stack at height dZ, for example 3.6. The anchor set
        ' next, at -3.6 relative to the screw, lands back at z = 0 of the assembly.
        Utils.SetShapePosition(objScrewShape, 0, 0, dZ)
        ' The screw's anchor sits under the washers under its head, on the face: its holes are
        ' drilled from there (HoleUtils.RayTestForHoles).
        Utils.SetShapeAnchorPosition(objScrewShape, 0, 0, -dZ)

        ' Under the clamped parts: washer 2, washer 2A, the nut.
        dZ = -m_dGrip
        ' Below the clamped parts the thickness is subtracted before placing, since origins are at
        ' lower faces. Example: grip 10, washer 2 is 2 thick and the nut 6.5, so washer 2 sits at
        ' -12 and the nut at -18.5.
        If CompActive(2) AndAlso VerifyMisura(2) Then
            m_cCompWasher2 = AddWasher(2, False)
            dZ -= m_cCompWasher2.Thickness
            Utils.SetShapePosition(m_cCompWasher2.ShapePart, 0, 0, dZ)
        End If
        If CompActive(5) AndAlso VerifyMisura(5) Then
            m_cCompWasher2A = AddWasher(5, False)
            dZ -= m_cCompWasher2A.Thickness
            Utils.SetShapePosition(m_cCompWasher2A.ShapePart, 0, 0, dZ)
        End If
        If CompActive(3) AndAlso VerifyMisura(3) Then
            m_cCompNut = New Nut
            FillComponent(m_cCompNut, 3, ToggleBOMN, TogglePNPrefixN, txtBOMPrefixN, ComboPNModeN, ComboPartNameN, txtPNN, txtDescrN, GridCustomN)
            m_cCompNut.Create(m_objShapeAssembly)
            dZ -= m_cCompNut.Thickness
            Utils.SetShapePosition(m_cCompNut.ShapePart, 0, 0, dZ)
        End If

        ' The assembly's own name and BOM data.
        Dim cIZElement As IZElement = m_cIZAss
        ' The name changes only when one was typed, otherwise the group keeps its current name.
        If txtAssUserName.Text <> "" Then cIZElement.Name = txtAssUserName.Text
        m_cIZAss.BOMPartNumber = txtAssPN.Text
        m_cIZAss.BOMDescription = txtAssDescr.Text
        m_cIZAss.IncludedInBOM = ToggleAssBOM.Checked
        ' Index 1 means expanded in the BOM, and every other index means collapsed. The page
        ' update follows so the scene shows the rebuilt parts before any holes are drilled.
        m_cIZAss.SetExpansionStateInBOM(ComboAssExpansion.SelectedIndex = 1, True)
        m_objShapeAssembly.Page.Update()

        ' The family is read back from the created shape, and a new Bolt or Screw is wrapped
        ' around it to drill the holes.
        If bUpdateHole Then
            Select Case Utils.GetFamilyOfComponent(objScrewShape)
                Case ComponentFamily.BOLT
                    Call New Bolt(objScrewShape, Utils.XformShapeToIZElement(objScrewShape)).updateFastenerHole(False)
                Case ComponentFamily.SCREW
                    Call New Screw(objScrewShape, Utils.XformShapeToIZElement(objScrewShape)).updateFastenerHole(False)
            End Select
        End If

        ' Shows what each component ended with. Parts left out in this build are Nothing, so their
        ' tabs keep what they showed before.
        ShowBOM(m_cCompScrew, txtPN, txtDescr, GridCustom)
        ShowBOM(m_cCompWasher1, txtPNW1, txtDescrW1, GridCustomW1)
        ShowBOM(m_cCompWasher2, txtPNW2, txtDescrW2, GridCustomW2)
        ShowBOM(m_cCompWasher1A, txtPNW1A, txtDescrW1A, GridCustomW1A)
        ShowBOM(m_cCompWasher2A, txtPNW2A, txtDescrW2A, GridCustomW2A)
        ShowBOM(m_cCompNut, txtPNN, txtDescrN, GridCustomN)
        Utils.SelectShapeInScene(m_objShapeAssembly)
    End Sub

    ''' <summary>
    ''' The parts the screw's axis crosses below the drop, nearest first: the part, the distance
    ''' to where the axis enters it and the thickness the axis runs through (scene units). The
    ''' assembly's own parts are left out.
    ''' </summary>
    Friend Function GetIntersections() As List(Of Tuple(Of IZElement, Double, Double))
        Dim lst As New List(Of Tuple(Of IZElement, Double, Double))
        ' Gives an empty list until the assembly group exists, which is why updateComponent
        ' creates the group before calling FillIntersections.
        If m_cPlacement Is Nothing Or m_objShapeAssembly Is Nothing Then Return lst
        Dim cBaseApp As IZBaseApp = m_cPlacement.IZBaseApp
        Dim cDocUtility As IZSceneDocUtility = cBaseApp.ActiveDoc
        ' The axis of the assembly (its -Z) from its origin, in metres.
        Dim cAssElement As IZElement = Utils.XformShapeToIZElement(m_objShapeAssembly)
        ' The group's transform to global space is read as a flat array. The code takes the origin
        ' from elements 12 to 14 and the negated Z axis from elements 8 to 10.
        Dim m() As Double = CType(cAssElement, IZSceneElement).GetTransformToGlobal().Data
        Dim dP() As Double = {m(12), m(13), m(14)}
        Dim dD() As Double = {-m(8), -m(9), -m(10)}
        ' The filter passed in drops any element that lies inside the assembly group.
        Return HoleUtils.CrossedParts(cDocUtility, dP, dD, Function(cElement) IsInAssembly(cElement, cAssElement))
    End Function

    ''' <summary>
    ''' Walks up the parent chain until it reaches the assembly element (True) or a missing parent
    ''' (False). A GetParent call that throws also ends the walk with False.
    ''' </summary>
    Private Shared Function IsInAssembly(ByVal cElement As IZElement, ByVal cAssElement As IZElement) As Boolean
        Dim cParent As IZElement = cElement
        While cParent IsNot Nothing
            If cParent Is cAssElement Then Return True
            Try
                cParent = cParent.GetParent()
            Catch ex As Exception
                Return False
            End Try
        End While
        Return False
    End Function

    ' The list of crossed parts; the grip is the thickness of the parts that lie one on the
    ' other from the face down (a gap ends it).
    Private Sub FillIntersections()
        ' The list and the grip are rebuilt from scratch. Each item keeps its unrounded thickness
        ' in scene units in its Tag.
        UltraListViewIntersection.Items.Clear()
        m_dGrip = 0
        Dim dEnd As Double = 0
        Dim bTouching As Boolean = True
        For Each t In GetIntersections()
            Dim cItem As New Infragistics.Win.UltraWinListView.UltraListViewItem(t.Item1.Name, New Object() {Math.Round(ToMM(t.Item3), 3)})
            cItem.Tag = t.Item3
            UltraListViewIntersection.Items.Add(cItem)
            ' Example: A enters at 0 and is 5 thick, giving grip 5 and end 5. B enters at 5.0004
            ' (gap under 0.001 mm) and is 3 thick, giving grip 8. C enters at 12, so the gap ends
            ' the grip and later parts are listed only. A first part not starting at the drop
            ' leaves the grip at 0.
            If bTouching And ToMM(Math.Abs(t.Item2 - dEnd)) < 0.001 Then
                m_dGrip += t.Item3
                dEnd = t.Item2 + t.Item3
            Else
                bTouching = False
            End If
        Next
        ' Refreshes the tooltip with the new grip.
        SetToolTipInfo2()
    End Sub

    ' The shortest length of the table that clamps the grip with the washers and the nut; the
    ' longest when none does.
    Private Sub CalcLength()
        ' Uses the washers and nut of the last build, so it is meaningful only after
        ' updateComponent. Example: grip 10 mm, two 2 mm washers and a 6.5 mm nut need 20.5. From
        ' 16, 20, 25, 30 it picks 25. From 12, 16, 20 none fits, so it picks 20.
        Dim dNeeded As Double = m_dGrip
        For Each cWasher As Washer In {m_cCompWasher1, m_cCompWasher1A, m_cCompWasher2, m_cCompWasher2A}
            If cWasher IsNot Nothing Then dNeeded += cWasher.Thickness
        Next
        If m_cCompNut IsNot Nothing Then dNeeded += m_cCompNut.Thickness
        Dim dNeededMM As Double = Math.Round(ToMM(dNeeded), 3)
        Dim iBest As Integer = -1
        For i As Integer = 0 To ComboLength.Items.Count - 1
            ' Val reads the leading number of each listed length, for example "25" gives 25.
            Dim dLen As Double = Val(ComboLength.Items(i))
            If dLen >= dNeededMM AndAlso (iBest < 0 OrElse dLen < Val(ComboLength.Items(iBest))) Then iBest = i
        Next
        If iBest < 0 Then
            For i As Integer = 0 To ComboLength.Items.Count - 1
                If iBest < 0 OrElse Val(ComboLength.Items(i)) > Val(ComboLength.Items(iBest)) Then iBest = i
            Next
        End If
        ' With an empty length list no index is found and the selection is left as it is.
        If iBest >= 0 Then ComboLength.SelectedIndex = iBest
    End Sub
#End Region
End Class
