' Handles the sprocket and pulley tabs of the gear dialog and loads the whole dialog from an
' existing shape. Picking a sprocket or pulley type copies its normative record into m_cSprocket
' or m_cPulley, builds the path of that type's INI file under the Norme folder and refills the
' teeth combo. Picking a tooth count reads the matching dimensions from the same file and pushes
' them to the text boxes and preview image. UpdateDialog chooses the tab for the shape's gear
' family, builds the matching component object and sets the combos while m_bDontUpdate is True, so
' the change handlers skip their update steps. The Evaluate...ExpressionCode functions fill code
' templates with current values, and ShowBOMInformations loads the custom property grid and BOM
' fields from m_cIZElement.
Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the user or UpdateDialog picks a sprocket type. The selected item is a
    ''' NormativeDataSprocket whose File is stored first, because the INI path below is built from
    ''' it. Everything up to the m_bDontUpdate check runs even while a shape is being loaded, so the
    ''' lists and labels are always refreshed; only the last two assignments are skipped.
    ''' </summary>
    Private Sub ComboSprocketType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSprocketType.SelectedIndexChanged
        Dim oNormativeData As NormativeDataSprocket
        oNormativeData = ComboSprocketType.SelectedItem
        m_cSprocket.FileData = oNormativeData.File

        Dim strIniFile As String
        Dim strFolder As String
        ' A folder returned without a trailing backslash gets one, so the concatenation yields a
        ' path instead of running the folder name into "Norme".
        strFolder = Utils.GetNormeFolder()
        If strFolder.EndsWith("\") = False Then
            strFolder = strFolder & "\"
        End If
        ' ComboSprocketModel index 0 reads from the Pinion subfolder, any other index from Wheel;
        ' UpdateDialog therefore selects the model before the type.
        If ComboSprocketModel.SelectedIndex = 0 Then
            strIniFile = strFolder & "Norme\Gears\Sprockets\Pinion\" & m_cSprocket.FileData
        Else
            strIniFile = strFolder & "Norme\Gears\Sprockets\Wheel\" & m_cSprocket.FileData
        End If
        ' Chain and plate dimensions, material and density come from the normative record rather
        ' than the INI file; the file only supplies the teeth list and the per-count dimensions.
        m_cSprocket.LarghezzaDenteB1 = oNormativeData.LPlate
        m_cSprocket.LarghezzaDentiTotale = oNormativeData.LTot
        m_cSprocket.PassoCatena = oNormativeData.Pitch
        m_cSprocket.LarghezzaCatena = oNormativeData.LInt
        m_cSprocket.DiametroRulloCatena = oNormativeData.DC
        m_cSprocket.NumeroCorone = oNormativeData.PlateNum
        m_cSprocket.CodeConf = oNormativeData.CodeConf
        m_cSprocket.Description = oNormativeData.Description
        ComboSprocketMaterial.Text = oNormativeData.Material
        m_cSprocket.Material = oNormativeData.Material
        m_cSprocket.Density = oNormativeData.Density

        Dim strValue As String
        ' The current tooth count is captured before the combo is repopulated so the same count
        ' can be chosen again. FindString matches by prefix, so "12" selects the first item
        ' beginning with 12. An empty old value or no match selects the first entry. When the
        ' index changes, ComboSprocketZ_SelectedIndexChanged runs and reads the dimensions for
        ' that count.
        strValue = ComboSprocketZ.SelectedItem
        DataUtils.populateCombo(ComboSprocketZ, strIniFile, 0, m_cSprocket.UnitOfMeasure)
        If strValue <> "" Then
            Dim nIndex As Integer
            nIndex = ComboSprocketZ.FindString(strValue)
            If nIndex >= 0 Then
                ComboSprocketZ.SelectedIndex = nIndex
            Else
                ComboSprocketZ.SelectedIndex = 0
            End If
        Else
            ComboSprocketZ.SelectedIndex = 0
        End If

        ' The unit label follows m_cSprocket.UnitOfMeasure: the millimetre text for icMM, the inch
        ' text for any other unit.
        If (m_cSprocket.UnitOfMeasure = ICAOCommon.UnitUtils.ICUnit.icMM) Then
            Me.lblUOM4.Text = My.Resources.SN_UNITMM
        Else
            Me.lblUOM4.Text = My.Resources.SN_UNITICHES
        End If

        ' While UpdateDialog is loading a shape, the type index and the change flag are left
        ' alone, so the loaded component is not marked as modified.
        If (m_bDontUpdate) Then
            Return
        End If

        ' The stored index is what UpdateDialog later writes back into
        ' ComboSprocketType.SelectedIndex.
        m_cSprocket.IDTypeComponent = ComboSprocketType.SelectedIndex
        m_bUpdateComponent = True
    End Sub

    ''' <summary>
    ''' Reads the dimensions for the chosen tooth count from the current type's INI file. Unlike the
    ''' type handler it returns at once while m_bDontUpdate is True, so during UpdateDialog the
    ''' values already held by m_cSprocket are kept and shown.
    ''' </summary>
    Private Sub ComboSprocketZ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSprocketZ.SelectedIndexChanged
        Dim dValue As Double
        Dim strIniFile As String
        Dim strFolder As String
        If (m_bDontUpdate) Then
            Return
        End If
        strFolder = Utils.GetNormeFolder()
        If strFolder.EndsWith("\") = False Then
            strFolder = strFolder & "\"
        End If
        If ComboSprocketModel.SelectedIndex = 0 Then
            strIniFile = strFolder & "Norme\Gears\Sprockets\Pinion\" & m_cSprocket.FileData
        Else
            strIniFile = strFolder & "Norme\Gears\Sprockets\Wheel\" & m_cSprocket.FileData
        End If
        Dim dDiamEsterno As Double
        Dim dDiamPrimitivo As Double
        Dim dDiametroForo As Double
        Dim dDiametroMozzo As Double
        Dim dLarghezzaTotale As Double
        Dim dLarghezzaCava As Double
        Dim dProfonditaCava As Double
        Dim dForoVite As Double
        ' The item text is normalised to a dot because Val only reads a dot as decimal separator
        ' and stops at the first character it cannot parse: Val("12,5") gives 12, Val("12.5")
        ' gives 12.5.
        dValue = Val(ComboSprocketZ.SelectedItem.ToString.Replace(",", "."))
        ' m_cSprocket is changed only when GetSprocketDimensions returns True; on False the
        ' previous dimensions, tooth count, change flag and text boxes all stay as they were.
        If (DataUtils.GetSprocketDimensions(strIniFile, dValue, dDiamEsterno, dDiamPrimitivo, dDiametroForo, dDiametroMozzo, dLarghezzaTotale, dLarghezzaCava, dProfonditaCava, dForoVite)) Then
            m_cSprocket.NumeroDenti = dValue
            m_cSprocket.DiamEsterno = dDiamEsterno
            m_cSprocket.DiamPrimitivo = dDiamPrimitivo
            m_cSprocket.DiametroMozzo = dDiametroMozzo
            m_cSprocket.DiametroForo = dDiametroForo
            m_cSprocket.LarghezzaTotale = dLarghezzaTotale
            m_cSprocket.LarghezzaCava = dLarghezzaCava
            m_cSprocket.ProfonditaCava = dProfonditaCava
            m_cSprocket.ForoVite = dForoVite
            m_bUpdateComponent = True
            dialogSprocketUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Copies the m_cSprocket values into the text boxes and toggles. Any exception is caught and
    ''' discarded, so controls after the failing one keep their previous contents.
    ''' </summary>
    Private Sub dialogSprocketUpdate()
        Try
            txtSprocketDe.Text = m_cSprocket.DiamEsterno
            txtSprocketDP.Text = m_cSprocket.DiamPrimitivo
            txtSprocketDM.Text = m_cSprocket.DiametroMozzo
            txtSprocketD1.Text = m_cSprocket.DiametroForo
            txtSprocketB.Text = m_cSprocket.LarghezzaDenteB1
            txtSprocketA.Text = m_cSprocket.LarghezzaTotale
            txtSprocketP.Text = m_cSprocket.PassoCatena
            txtSprocketLi.Text = m_cSprocket.LarghezzaCatena
            txtSprocketDr.Text = m_cSprocket.DiametroRulloCatena
            ToggleAuthoredSprocket.Checked = m_cSprocket.AuthoredState
            ToggleFastSprocket.Checked = m_cSprocket.FastMode
            ' The preview depends on model and plate count: pinion images start at index 3, wheel
            ' images at 0, offset by ComboNumCorone.SelectedIndex, which UpdateDialog sets to the
            ' plate count minus one. For two plates a pinion shows image 4 and a wheel image 1.
            If ComboSprocketModel.SelectedIndex = 0 Then
                Me.PicSprocketPreview.Image = ImageListSprocket.Images(ComboNumCorone.SelectedIndex + 3)
            Else
                Me.PicSprocketPreview.Image = ImageListSprocket.Images(ComboNumCorone.SelectedIndex + 0)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills a code template with current sprocket values. Each placeholder &lt;Z&gt;, &lt;P&gt;,
    ''' &lt;L&gt;, &lt;Dp&gt; and &lt;De&gt; is replaced wherever it occurs, and absent placeholders
    ''' leave the text unchanged. Decimal commas become dots, so with 17 teeth and a pitch of 12,7
    ''' the template "&lt;Z&gt;-&lt;P&gt;" becomes "17-12.7".
    ''' </summary>
    Private Function EvaluateSprocketExpressionCode(ByVal strExpr As Object) As String
        Dim nIndex As Integer
        Dim strCode As String
        Dim strValue As String
        strCode = strExpr
        nIndex = InStr(1, strCode, "<Z>")                'CODICE SPROCKET
        If nIndex > 0 Then
            ' Str puts a leading space before a positive number, which Trim removes, and always
            ' writes a dot as decimal separator.
            strValue = Trim(Str(m_cSprocket.NumeroDenti))
            strCode = strCode.Replace("<Z>", strValue.Trim)
        End If
        nIndex = InStr(1, strCode, "<P>")                'CODICE PASSO
        If nIndex > 0 Then
            strValue = m_cSprocket.PassoCatena.ToString.Replace(",", ".")
            strCode = strCode.Replace("<P>", strValue.Trim)
        End If
        nIndex = InStr(1, strCode, "<L>")                'CODICE LARGHEZZA
        If nIndex > 0 Then
            strValue = m_cSprocket.LarghezzaCatena.ToString.Replace(",", ".")
            strCode = strCode.Replace("<L>", strValue.Trim)
        End If
        nIndex = InStr(1, strCode, "<Dp>")                'CODICE DIAMETRO PRIMITIVO
        If nIndex > 0 Then
            strValue = m_cSprocket.DiamPrimitivo.ToString.Replace(",", ".")
            strCode = strCode.Replace("<Dp>", strValue.Trim)
        End If
        nIndex = InStr(1, strCode, "<De>")                'CODICE DIAMETRO ESTERNO
        If nIndex > 0 Then
            strValue = m_cSprocket.DiamEsterno.ToString.Replace(",", ".")
            strCode = strCode.Replace("<De>", strValue.Trim)
        End If
        EvaluateSprocketExpressionCode = strCode
    End Function

    ''' <summary>
    ''' Stores the chosen family in m_cPulley.Type, which becomes a folder name in the pulley INI
    ''' path, refills the type combo and selects its first entry, which in turn runs
    ''' ComboPulleyType_SelectedIndexChanged. There is no m_bDontUpdate check here, so this runs in
    ''' full during UpdateDialog as well.
    ''' </summary>
    Private Sub ComboPulleyFamily_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPulleyFamily.SelectedIndexChanged
        m_cPulley.Type = ComboPulleyFamily.SelectedItem
        DataUtils.populateComboPulleyType(Me.ComboPulleyType, m_cPulley.Type)
        If ComboPulleyType.Items.Count > 0 Then
            Me.ComboPulleyType.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the sprocket type handler: copies the NormativeDataPulley fields into m_cPulley,
    ''' locates the INI file in the subfolder named by the family and rebuilds the teeth list.
    ''' </summary>
    Private Sub ComboPulleyType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPulleyType.SelectedIndexChanged
        Dim oNormativeData As NormativeDataPulley
        oNormativeData = ComboPulleyType.SelectedItem
        m_cPulley.FileData = oNormativeData.File

        Dim strFolder As String
        strFolder = Utils.GetNormeFolder()
        If strFolder.EndsWith("\") = False Then
            strFolder = strFolder & "\"
        End If
        Dim strIniFile As String
        ' With family F and file A.ini the path is <folder>\Norme\Gears\Pulleys\F\A.ini, so
        ' m_cPulley.Type must already hold the family chosen in ComboPulleyFamily.
        strIniFile = strFolder & "Norme\Gears\Pulleys\" & m_cPulley.Type & "\" & m_cPulley.FileData
        m_cPulley.CodeConf = oNormativeData.CodeConf
        m_cPulley.Description = oNormativeData.Description
        m_cPulley.Passo = oNormativeData.PAS
        m_cPulley.LarghezzaCinghia = oNormativeData.LCinghia

        Dim strValue As String
        ' FindStringExact needs the whole item text to match, so a previous count of 12 is kept
        ' only if "12" itself is in the new list; otherwise the first entry is selected.
        strValue = ComboPulleyZ.SelectedItem
        DataUtils.populateCombo(ComboPulleyZ, strIniFile, 0, m_cPulley.UnitOfMeasure)
        If strValue <> "" Then
            Dim nIndex As Integer
            nIndex = ComboPulleyZ.FindStringExact(strValue)
            If nIndex >= 0 Then
                ComboPulleyZ.SelectedIndex = nIndex
            Else
                ComboPulleyZ.SelectedIndex = 0
            End If
        Else
            ComboPulleyZ.SelectedIndex = 0
        End If

        If (m_cPulley.UnitOfMeasure = ICAOCommon.UnitUtils.ICUnit.icMM) Then
            Me.lblUOM5.Text = My.Resources.SN_UNITMM
        Else
            Me.lblUOM5.Text = My.Resources.SN_UNITICHES
        End If

        ' During UpdateDialog only the type index is left unchanged; the lists and unit label
        ' above are still refreshed.
        If (m_bDontUpdate) Then
            Return
        End If
        m_cPulley.IDTypeComponent = ComboPulleyType.SelectedIndex
    End Sub

    ''' <summary>
    ''' Loads the pulley dimensions for the chosen tooth count; like the sprocket handler it does
    ''' nothing while m_bDontUpdate is True.
    ''' </summary>
    Private Sub ComboPulleyZ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPulleyZ.SelectedIndexChanged
        Dim dValue As Double
        Dim strIniFile As String
        Dim strFolder As String
        If (m_bDontUpdate) Then
            Return
        End If
        strFolder = Utils.GetNormeFolder()
        If strFolder.EndsWith("\") = False Then
            strFolder = strFolder & "\"
        End If
        strIniFile = strFolder & "Norme\Gears\Pulleys\" & m_cPulley.Type & "\" & m_cPulley.FileData
        ' Commas become dots before Val, which only reads a dot as decimal separator.
        dValue = Val(ComboPulleyZ.SelectedItem.ToString.Replace(",", "."))
        Dim dDiamPrimitivo As Double
        Dim ddiamEsterno As Double
        Dim dDiametroFlangia As Double
        Dim dDiametroMozzo As Double
        Dim dDiametroIncasso As Double
        Dim dLarghezzaPuleggia As Double
        Dim dLarghezzaTotale As Double
        Dim dDiametroForo As Double
        Dim nNumeroFlange As Integer
        Dim dDensity As Double
        ' Every field, including flange count and density, is taken from the file only on success;
        ' a False result leaves m_cPulley, the change flag and the dialog untouched.
        If (DataUtils.GetPulleyDimensions(strIniFile, dValue, dDiamPrimitivo, ddiamEsterno, dDiametroFlangia, _
                                    dDiametroMozzo, dDiametroIncasso, dLarghezzaPuleggia, dLarghezzaTotale, _
                                    dDiametroForo, nNumeroFlange, dDensity)) Then
            m_cPulley.DiamPrimitivo = dDiamPrimitivo
            m_cPulley.DiamEsterno = ddiamEsterno
            m_cPulley.DiametroFlangia = dDiametroFlangia
            m_cPulley.DiametroMozzo = dDiametroMozzo
            m_cPulley.DiametroIncasso = dDiametroIncasso
            m_cPulley.LarghezzaPuleggia = dLarghezzaPuleggia
            m_cPulley.LarghezzaTotale = dLarghezzaTotale
            m_cPulley.DiametroForo = dDiametroForo
            m_cPulley.NumeroFlangia = nNumeroFlange
            m_cPulley.Density = dDensity
            m_cPulley.NumeroDenti = dValue
            m_bUpdateComponent = True
            dialogPulleyUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Shows the m_cPulley values and discards any exception raised while doing so.
    ''' </summary>
    Private Sub dialogPulleyUpdate()
        Try
            txtPulleyDP.Text = m_cPulley.DiamPrimitivo
            txtPulleyDE.Text = m_cPulley.DiamEsterno
            txtPulleyDF.Text = m_cPulley.DiametroFlangia
            txtPulleyDM.Text = m_cPulley.DiametroMozzo
            txtPulleyD.Text = m_cPulley.DiametroForo
            txtPulleyF.Text = m_cPulley.LarghezzaPuleggia
            txtPulleyL.Text = m_cPulley.LarghezzaTotale
            txtPulleyNF.Text = m_cPulley.NumeroFlangia
            ToggleAuthoredPulley.Checked = m_cPulley.AuthoredState
            ToggleFastPulley.Checked = m_cPulley.FastMode
            ' Teeth, pitch and belt width are joined with hyphens in the current culture's number
            ' format, e.g. 20-5-10; the <T> placeholder produces the same string.
            lblType.Text = m_cPulley.NumeroDenti & "-" & m_cPulley.Passo & "-" & m_cPulley.LarghezzaCinghia
            ' The preview is picked from flange diameter, total width and recess diameter. With a
            ' flange: width and recess give image 1, width alone image 0, no width image 4.
            ' Without a flange: width and recess give image 2, width alone image 5, no width image
            ' 3. The recess is only checked when the total width is positive.
            If m_cPulley.DiametroFlangia > 0 Then
                If m_cPulley.LarghezzaTotale > 0 Then
                    If m_cPulley.DiametroIncasso > 0 Then
                        Me.PicPulleyPreview.Image = Me.ImageListPulley.Images(1)
                    Else
                        Me.PicPulleyPreview.Image = Me.ImageListPulley.Images(0)
                    End If
                Else
                    Me.PicPulleyPreview.Image = Me.ImageListPulley.Images(4)
                End If
            Else
                If m_cPulley.LarghezzaTotale > 0 Then
                    If m_cPulley.DiametroIncasso > 0 Then
                        Me.PicPulleyPreview.Image = Me.ImageListPulley.Images(2)
                    Else
                        Me.PicPulleyPreview.Image = Me.ImageListPulley.Images(5)
                    End If
                Else
                    Me.PicPulleyPreview.Image = Me.ImageListPulley.Images(3)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same substitution scheme as for sprockets, with &lt;Z&gt;, &lt;Dp&gt;, &lt;De&gt;, &lt;B&gt;
    ''' and &lt;T&gt;. &lt;T&gt; is built with &amp; and uses the current culture's formatting,
    ''' matching lblType, while the other numeric placeholders are written with dots.
    ''' </summary>
    Private Function EvaluatePulleyExpressionCode(ByVal strExpr As Object) As String
        Dim nIndex As Integer
        Dim strCode As String
        Dim strValue As String
        strCode = strExpr
        nIndex = InStr(1, strCode, "<Z>")                'CODICE DENTI
        If nIndex > 0 Then
            strValue = Trim(Str(m_cPulley.NumeroDenti))
            strCode = strCode.Replace("<Z>", strValue)
        End If
        nIndex = InStr(1, strCode, "<Dp>")                'CODICE DIAMETRO PRIMITIVO
        If nIndex > 0 Then
            strValue = Trim(m_cPulley.DiamPrimitivo.ToString.Replace(",", "."))
            strCode = strCode.Replace("<Dp>", strValue)
        End If
        nIndex = InStr(1, strCode, "<De>")                'CODICE DIAMETRO ESTERNO
        If nIndex > 0 Then
            strValue = Trim(m_cPulley.DiamEsterno.ToString.Replace(",", "."))
            strCode = strCode.Replace("<De>", strValue)
        End If
        nIndex = InStr(1, strCode, "<B>")                'CODICE LARGHEZZA CINGHIA
        If nIndex > 0 Then
            strValue = Trim(m_cPulley.LarghezzaCinghia.ToString.Replace(",", "."))
            strCode = strCode.Replace("<B>", strValue)
        End If
        nIndex = InStr(1, strCode, "<T>")                'CODICE DI CONFIGURAZIONE
        If nIndex > 0 Then
            strValue = m_cPulley.NumeroDenti & "-" & m_cPulley.Passo & "-" & m_cPulley.LarghezzaCinghia
            strCode = strCode.Replace("<T>", strValue)
        End If
        EvaluatePulleyExpressionCode = strCode
    End Function


    ''' <summary>
    ''' Loads custom properties and BOM fields of m_cIZElement into the dialog and does nothing when
    ''' no element is set. initGridCustom resets the grid to 25 empty rows before the properties are
    ''' copied row by row.
    ''' </summary>
    Private Sub ShowBOMInformations()
        If m_cIZElement Is Nothing Then
            Return
        End If
        'CARICO I PARAMETRI CUSTOM
        Try
            Dim oCustomProp As interop.ICApiIronCAD.IZCustomPropMgr
            oCustomProp = m_cIZElement.GetCustomPropMgr(True)
            initGridCustom()
            For nIndex As Integer = 0 To oCustomProp.Count - 1
                Dim strName As String = ""
                Dim vValue As Object = Nothing
                oCustomProp.GetAt(nIndex, strName, vValue)
                ' Rows are added in blocks of five whenever the index reaches the last row, so a
                ' spare row always follows the one being written: with 25 rows, index 24 grows the
                ' grid to 30.
                If nIndex >= GridCustom.RowCount - 1 Then
                    GridCustom.Rows.Add(5)
                End If
                GridCustom.Rows(nIndex).Cells(0).Value = strName
                GridCustom.Rows(nIndex).Cells(1).Value = vValue
            Next
        Catch ex As Exception
        End Try

        ' Errors from the property manager or the grid are discarded above, and the BOM fields are
        ' still loaded. m_cIZElement is used as an IZPart here for part number, description and
        ' BOM inclusion.
        Dim oPart As interop.ICApiIronCAD.IZPart
        oPart = m_cIZElement

        txtPN.Text = oPart.BOMPartNumber
        txtDescr.Text = oPart.BOMDescription
        Me.ToggleBOM.Checked = oPart.IncludedInBOM
    End Sub

    ''' <summary>
    ''' Sets up the dialog for the shape in m_objShapePart: the family from
    ''' Utils.GetFamilyOfComponent decides which of the five tabs is shown, a new component object
    ''' is built from the shape, and its stored settings are written into the combos. m_bDontUpdate
    ''' stays True while the combos are set and is cleared after the matching dialog...Update call,
    ''' so the handlers neither flag the component as changed nor reread dimensions.
    ''' </summary>
    Private Sub UpdateDialog()
        Dim nFamily As Integer
        nFamily = Utils.GetFamilyOfComponent(m_objShapePart)
        ' m_objShapePart1 is cleared so it holds a shape only when the bevel case sets one.
        m_objShapePart1 = Nothing
        Select Case nFamily
            Case GearFamily.icSPURGEAR
                Me.TabTypes.Tabs(0).Visible = True
                Me.TabTypes.SelectedTab = Me.TabTypes.Tabs(0)
                Me.TabTypes.Tabs(1).Visible = False
                Me.TabTypes.Tabs(2).Visible = False
                Me.TabTypes.Tabs(3).Visible = False
                Me.TabTypes.Tabs(4).Visible = False
                m_cSpur = Nothing
                m_cSpur = New Spur(m_objShapePart)
                m_cIZElement = m_cSpur.IZElementPart
                m_bDontUpdate = True
                ComboSpurType.SelectedIndex = m_cSpur.IDTypeComponent
                Dim nIndex As Integer
                ' Stored numbers are turned into dot-separated text to match the combo items; the
                ' module uses a prefix search and the tooth count an exact one. When nothing
                ' matches the combo keeps its current entry.
                nIndex = ComboSpurM.FindString(m_cSpur.Modulo.ToString.Replace(",", "."))
                If nIndex >= 0 Then
                    ComboSpurM.SelectedIndex = nIndex
                End If
                nIndex = ComboSpurZ.FindStringExact(m_cSpur.NumeroDenti.ToString.Replace(",", "."))
                If nIndex >= 0 Then
                    ComboSpurZ.SelectedIndex = nIndex
                End If
                ComboSpurMaterial.Text = m_cSpur.Material
                ComboPNMode.SelectedIndex = m_cSpur.PartNumberAuto
                ComboPartName.SelectedIndex = m_cSpur.PartNameMode
                dialogSpurUpdate()
                m_bDontUpdate = False
            Case GearFamily.icRACKGEAR
                Me.TabTypes.Tabs(0).Visible = False
                Me.TabTypes.Tabs(1).Visible = True
                Me.TabTypes.SelectedTab = Me.TabTypes.Tabs(1)
                Me.TabTypes.Tabs(2).Visible = False
                Me.TabTypes.Tabs(3).Visible = False
                Me.TabTypes.Tabs(4).Visible = False
                m_cRack = Nothing
                m_cRack = New Rack(m_objShapePart)
                m_cIZElement = m_cRack.IZElementPart
                m_bDontUpdate = True
                ComboRackType.SelectedIndex = m_cRack.IDTypeComponent
                Dim nIndex As Integer
                nIndex = ComboRackM.FindString(m_cRack.Modulo.ToString.Replace(",", "."))
                If nIndex >= 0 Then
                    ComboRackM.SelectedIndex = nIndex
                End If
                Dim strSearch As String
                ' Rack dimensions are looked up by text such as "20 X 12.5", built from thickness
                ' and height with commas turned into dots.
                strSearch = m_cRack.Spessore & " X " & m_cRack.Altezza
                nIndex = ComboRackDIM.FindString(strSearch.Replace(",", "."))
                If nIndex >= 0 Then
                    ComboRackDIM.SelectedIndex = nIndex
                End If
                txtRackLength.Text = m_cRack.Lunghezza.ToString.Replace(",", ".")
                ComboRackMaterial.Text = m_cRack.Material
                ComboPNMode.SelectedIndex = m_cRack.PartNumberAuto
                ComboPartName.SelectedIndex = m_cRack.PartNameMode
                dialogRackUpdate()
                m_bDontUpdate = False
            Case GearFamily.icBEVELGEAR
                Me.TabTypes.Tabs(0).Visible = False
                Me.TabTypes.Tabs(1).Visible = False
                Me.TabTypes.Tabs(2).Visible = True
                Me.TabTypes.SelectedTab = Me.TabTypes.Tabs(2)
                Me.TabTypes.Tabs(3).Visible = False
                Me.TabTypes.Tabs(4).Visible = False
                m_cBevel = Nothing
                m_cBevel = New Bevel(m_objShapePart)
                m_cIZElement = m_cBevel.IZElementPart
                ' When the opened shape is not IsCorona and an associated shape exists, the two
                ' swap: m_objShapePart1 keeps the opened shape and m_objShapePart takes the
                ' associate. When it is IsCorona it stays in m_objShapePart and the associate goes
                ' to m_objShapePart1.
                If m_cBevel.IsCorona = False Then
                    Dim oCorona As Object
                    oCorona = m_cBevel.GetAssociateBevelShape(m_objShapePart)
                    If Not oCorona Is Nothing Then
                        m_objShapePart1 = m_objShapePart
                        m_objShapePart = oCorona
                    End If
                Else
                    m_objShapePart1 = m_cBevel.GetAssociateBevelShape(m_objShapePart)
                End If
                m_bDontUpdate = True
                ComboBevelType.SelectedIndex = m_cBevel.IDTypeComponent
                'BEVEL RATE
                Dim oRatio As DimRatioBevel
                Dim oTempValue As Object
                oRatio = Nothing
                oTempValue = m_cBevel.RapportoTrasmissione
                ' Ratios below 1 are inverted and written back into m_cBevel before matching, so
                ' 0.5 is looked up as 2. Items are compared by exact equality, and no selection is
                ' made when no DimRatioBevel has that Ratio.
                If m_cBevel.RapportoTrasmissione < 1 Then
                    m_cBevel.RapportoTrasmissione = 1 / m_cBevel.RapportoTrasmissione
                End If
                For nIndex As Integer = 0 To ComboBevelRate.Items.Count - 1
                    oRatio = ComboBevelRate.Items(nIndex)
                    If oRatio.Ratio = m_cBevel.RapportoTrasmissione Then
                        ComboBevelRate.SelectedIndex = nIndex
                        Exit For
                    End If
                Next

                Dim nTempIndex As Integer
                nTempIndex = ComboBevelM.FindString(m_cBevel.Modulo.ToString.Replace(",", "."))
                If nTempIndex >= 0 Then
                    ComboBevelM.SelectedIndex = nTempIndex
                End If
                nTempIndex = ComboBevelZ.FindString(m_cBevel.NumeroDenti.ToString.Replace(",", "."))
                If nTempIndex >= 0 Then
                    ComboBevelZ.SelectedIndex = nTempIndex
                End If
                ComboBevelMaterial.Text = m_cBevel.Material
                ComboPNMode.SelectedIndex = m_cBevel.PartNumberAuto
                ComboPartName.SelectedIndex = m_cBevel.PartNameMode
                dialogBevelUpdate()
                m_bDontUpdate = False
            Case GearFamily.icSPROCKET
                Me.TabTypes.Tabs(0).Visible = False
                Me.TabTypes.Tabs(1).Visible = False
                Me.TabTypes.Tabs(2).Visible = False
                Me.TabTypes.SelectedTab = Me.TabTypes.Tabs(3)
                Me.TabTypes.Tabs(3).Visible = True
                Me.TabTypes.Tabs(4).Visible = False
                m_cSprocket = Nothing
                m_cSprocket = New Sprocket(m_objShapePart)
                m_cIZElement = m_cSprocket.IZElementPart
                m_bDontUpdate = True
                ' Order matters: ComboNumCorone drives the preview image, ComboSprocketModel
                ' chooses the Pinion or Wheel folder the type handler reads, and only then is the
                ' type selected. The index is the plate count minus one, so one plate selects
                ' index 0.
                ComboNumCorone.SelectedIndex = m_cSprocket.NumeroCorone - 1
                ComboSprocketModel.SelectedIndex = m_cSprocket.Type
                ComboSprocketType.SelectedIndex = m_cSprocket.IDTypeComponent

                'SET NUMBER OF TEETH IN SPROCKETS COMBO
                Dim nTempIndex As Integer
                ' ComboSprocketZ_SelectedIndexChanged returns early here, so this only moves the
                ' selection; the dimensions shown are those already in m_cSprocket.
                nTempIndex = ComboSprocketZ.FindString(m_cSprocket.NumeroDenti.ToString.Replace(",", "."))
                If nTempIndex >= 0 Then
                    ComboSprocketZ.SelectedIndex = nTempIndex
                End If
                ComboSprocketMaterial.Text = m_cSprocket.Material
                ComboPNMode.SelectedIndex = m_cSprocket.PartNumberAuto
                ComboPartName.SelectedIndex = m_cSprocket.PartNameMode
                dialogSprocketUpdate()
                m_bDontUpdate = False
            Case GearFamily.icPULLEY
                Me.TabTypes.Tabs(0).Visible = False
                Me.TabTypes.Tabs(1).Visible = False
                Me.TabTypes.Tabs(2).Visible = False
                Me.TabTypes.Tabs(3).Visible = False
                Me.TabTypes.SelectedTab = Me.TabTypes.Tabs(4)
                Me.TabTypes.Tabs(4).Visible = True
                m_cPulley = Nothing
                m_cPulley = New Pulley(m_objShapePart)
                m_cIZElement = m_cPulley.IZElementPart
                m_bDontUpdate = True
                Dim nIndex As Integer
                ' The family is selected before the type because its handler sets m_cPulley.Type
                ' and fills ComboPulleyType, which the index below refers to.
                nIndex = ComboPulleyFamily.FindString(m_cPulley.Type)
                If nIndex >= 0 Then
                    ComboPulleyFamily.SelectedIndex = nIndex
                End If
                ComboPulleyType.SelectedIndex = m_cPulley.IDTypeComponent
                'SET NUMBER OF TEETH IN COMBO
                Dim nTempIndex As Integer
                nTempIndex = ComboPulleyZ.FindString(m_cPulley.NumeroDenti.ToString.Replace(",", "."))
                If nTempIndex >= 0 Then
                    ComboPulleyZ.SelectedIndex = nTempIndex
                End If
                ComboPulleyMaterial.Text = m_cPulley.Material
                ComboPNMode.SelectedIndex = m_cPulley.PartNumberAuto
                ComboPartName.SelectedIndex = m_cPulley.PartNameMode
                dialogPulleyUpdate()
                m_bDontUpdate = False
        End Select
        ' Runs for every family and returns early when m_cIZElement is Nothing.
        ShowBOMInformations()
    End Sub

    ''' <summary>
    ''' Prepares GridCustom as a two-column name/value grid with 25 blank rows that users cannot
    ''' extend; Rows.Clear drops the values of any earlier load before ShowBOMInformations fills it.
    ''' </summary>
    Private Sub initGridCustom()
        With Me.GridCustom
            'aggiungo le colonne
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
            .ClearSelection()
            .Refresh()
        End With
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Reloads a material combo from Gears.dat in the material folder and tries to reselect the
    ''' previous material by prefix. When DataUtils.populateComboMaterial returns False the
    ''' selection step is skipped entirely.
    ''' </summary>
    Private Sub populateComboMaterial(ByVal cCombo As System.Windows.Forms.ComboBox)
        Dim strIniFile As String
        strIniFile = Utils.GetMaterialFolder() & "Gears.dat"
        Dim strValue As String
        strValue = cCombo.SelectedItem
        If DataUtils.populateComboMaterial(strIniFile, cCombo) Then
            If strValue <> "" Then
                Dim nIndex As Integer
                nIndex = cCombo.FindString(strValue)
                If nIndex > 0 Then
                    cCombo.SelectedIndex = nIndex
                Else
                    cCombo.SelectedIndex = 0
                End If
            Else
                cCombo.SelectedIndex = 0
            End If
        End If
    End Sub

End Class
