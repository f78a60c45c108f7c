' Drives the spur, rack, bevel and sprocket panels of dlgGears as cascading lists. A type fills
' the module list from a data file under GetNormeFolder()\Norme\Gears, a module fills the teeth or
' size list, and that choice reads sizes into m_cSpur, m_cRack or m_cBevel. Each refill reselects
' the previous text when it is found, otherwise index 0, and setting SelectedIndex can run the
' next handler. While m_bDontUpdate is set, handlers refill lists without writing to the
' components; otherwise a change sets m_bUpdateComponent and a dialog*Update method shows the
' values.
Imports System.ComponentModel
Imports ICAOCommon
Imports PROGears.DataUtils
Imports PROGears.Utils

Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

#Region "Components Dialogs"

#Region "Spur Dialog Methods"

    ''' <summary>
    ''' Chooses a spur standard: stores its data file, code, description, material and density on
    ''' m_cSpur and refills the module list from that file. When a part is under the placement, it
    ''' preselects the module and teeth read from that part's shape. These fields are written even
    ''' while m_bDontUpdate is set; only IDTypeComponent and the unit label wait for it to be clear.
    ''' </summary>
    Private Sub ComboSpurType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSpurType.SelectedIndexChanged
        Dim dati As NormativeDataSpur = ComboSpurType.SelectedItem
        m_cSpur.FileData = dati.File
        Dim fullFilePath As String
        fullFilePath = GetNormeFolder()
        ' A trailing backslash is added only when missing, so the relative part joins the same way
        ' whether or not GetNormeFolder() ends with one; the other list handlers repeat this join.
        If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
        fullFilePath = fullFilePath & "Norme\Gears\Spurs\" & m_cSpur.FileData

        m_cSpur.CodeConf = dati.CodeConf
        m_cSpur.Description = dati.Description
        ComboSpurMaterial.Text = dati.Material
        m_cSpur.Material = dati.Material
        m_cSpur.Density = dati.Density

        Dim sTmp As String
        Dim iIndex As Integer

        ' The current module text is saved before the refill so the same module stays chosen when
        ' the new standard also lists it; an empty text or a module missing from the new file
        ' falls back to the first entry.
        sTmp = CStr(ComboSpurM.SelectedItem)
        DataUtils.populateCombo(ComboSpurM, fullFilePath, 0, m_cSpur.UnitOfMeasure)

        If Not sTmp = "" Then
            iIndex = ComboSpurM.FindStringExact(sTmp)
            If iIndex >= 0 Then
                ComboSpurM.SelectedIndex = iIndex
            Else
                ComboSpurM.SelectedIndex = 0
            End If
        Else
            ComboSpurM.SelectedIndex = 0
        End If

        ' With a part under the placement, the module and teeth of its shape are matched against
        ' the lists. FindString matches by prefix, so the first entry that starts with the text is
        ' chosen, and no match gives index 0.
        If Not (m_cPlacement Is Nothing) Then
            If Not (m_cPlacement.PartOverDrop Is Nothing) Then
                Dim iNumeroDenti As Integer
                iNumeroDenti = m_cSpur.GetTeethNumbers(m_cPlacement.PartOverDrop.instanceshape)

                ' The comma is swapped for a dot so that a module formatted under a decimal-comma
                ' culture, such as 2,5, is searched as 2.5.
                sTmp = m_cSpur.GetModule(m_cPlacement.PartOverDrop.instanceshape).ToString.Replace(",", ".")
                iIndex = ComboSpurM.FindString(sTmp)
                If iIndex >= 0 Then
                    ComboSpurM.SelectedIndex = iIndex
                Else
                    ComboSpurM.SelectedIndex = 0
                End If

                ' The teeth list is touched only when it holds entries, since setting index 0 on
                ' an empty ComboBox throws.
                If ComboSpurZ.Items.Count > 0 Then
                    sTmp = iNumeroDenti.ToString
                    iIndex = ComboSpurZ.FindString(sTmp)
                    If iIndex >= 0 Then
                        ComboSpurZ.SelectedIndex = iIndex
                    Else
                        ComboSpurZ.SelectedIndex = 0
                    End If
                End If
            End If
        End If

        ' IDTypeComponent stores the list position, so it follows the order of the standards in
        ' ComboSpurType.
        If Not m_bDontUpdate Then
            m_cSpur.IDTypeComponent = ComboSpurType.SelectedIndex
            If m_cSpur.UnitOfMeasure = UnitUtils.ICUnit.mm Then
                lblUOM1.Text = My.Resources.SN_UNITMM
            Else
                lblUOM1.Text = My.Resources.SN_UNITICHES
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refills the teeth list for the chosen module, keeping the previous teeth count when it is
    ''' still offered. It then stores module and teeth on m_cSpur and refreshes the panel.
    ''' </summary>
    Private Sub ComboSpurM_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSpurM.SelectedIndexChanged
        ' Val reads only a dot as the decimal separator and stops at the first other character, so
        ' "2,5" would give 2 without the Replace. Text that is not a number gives 0, and the
        ' handler exits on the next line.
        Dim dModule As Double = Val(ComboSpurM.SelectedItem.ToString.Replace(",", "."))
        If dModule <= 0.0F Then Exit Sub

        Dim dati As NormativeDataSpur = ComboSpurType.SelectedItem
        Dim fullFilePath As String
        fullFilePath = GetNormeFolder()
        If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
        fullFilePath = fullFilePath & "Norme\Gears\Spurs\" & m_cSpur.FileData

        Dim sTmp As String
        Dim iIndex As Integer

        ' The previous teeth text is kept across the refill; with no text or no exact match, index
        ' 0 is chosen, which can raise ComboSpurZ_SelectedIndexChanged.
        sTmp = CStr(ComboSpurZ.SelectedItem)
        populateComboZ(ComboSpurZ, fullFilePath, dModule)

        If Not sTmp = "" Then
            iIndex = ComboSpurZ.FindStringExact(sTmp)
            If iIndex >= 0 Then
                ComboSpurZ.SelectedIndex = iIndex
            Else
                ComboSpurZ.SelectedIndex = 0
            End If
        Else
            ComboSpurZ.SelectedIndex = 0
        End If

        If Not m_bDontUpdate Then
            m_cSpur.Modulo = dModule
            ' The teeth count comes from the entry just selected, whether it was restored or is
            ' the first one.
            m_cSpur.NumeroDenti = Val(ComboSpurZ.SelectedItem)
            m_bUpdateComponent = True
            dialogSpurUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Looks up the sizes for the chosen module and teeth count in the standard's file.
    ''' GetSpurDimensions returns four values through its arguments, and only when it reports
    ''' success are they stored on m_cSpur together with module and teeth. A failed lookup leaves
    ''' m_cSpur and the panel unchanged; the whole handler is skipped while m_bDontUpdate is set.
    ''' </summary>
    Private Sub ComboSpurZ_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSpurZ.SelectedIndexChanged
        If Not m_bDontUpdate Then
            Dim dDp As Double
            Dim dDe As Double
            Dim dDf As Double
            Dim dAltDente As Double

            Dim fullFilePath As String
            fullFilePath = GetNormeFolder()

            If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
            fullFilePath = fullFilePath & "Norme\Gears\Spurs\" & m_cSpur.FileData

            Dim dModule As Double = Val(ComboSpurM.SelectedItem.ToString.Replace(",", "."))
            Dim dNumeroDenti As Double = Val(ComboSpurZ.SelectedItem.ToString.Replace(",", "."))

            If DataUtils.GetSpurDimensions(fullFilePath, dModule, dNumeroDenti, dDp, dDe, dDf, dAltDente) Then
                m_cSpur.DiamForo = dDp
                m_cSpur.DiametroMozzo = dDe
                m_cSpur.Lunghezza = dDf
                m_cSpur.AltezzaTotale = dAltDente
                m_cSpur.Modulo = dModule
                m_cSpur.NumeroDenti = dNumeroDenti
                m_bUpdateComponent = True
                dialogSpurUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab runs the validation at once with no event arguments, so txtSpurI_Validating has
    ''' to accept e as Nothing.
    ''' </summary>
    Private Sub txtSpurI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSpurI.KeyDown
        If e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab Then txtSpurI_Validating(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Takes a ratio and sizes the spur from the part under the placement. The ratio is stored on
    ''' m_cSpur, and CalcDentiRuotaCondotta turns the teeth count of that part's shape into a teeth
    ''' count for this spur. The sizes for that count at the shape's module are then read from the
    ''' standard's file.
    ''' </summary>
    Private Sub txtSpurI_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtSpurI.Validating
        Dim rapTr As Double
        Dim numDentiRuotaCond As Integer
        Dim dDp As Double
        Dim dDe As Double
        Dim dDf As Double
        Dim dAltDente As Double

        ' Val gives 0 for empty or non-numeric text such as "abc", which falls to the rejection
        ' branch below.
        rapTr = Val(txtSpurI.Text)

        If rapTr > 0 Then
            ' m_bUpdateComponent is raised only when the ratio differs from the stored one, but
            ' the dimension lookup below still runs either way.
            If Not rapTr = m_cSpur.RapportoTrasmissione Then
                m_bUpdateComponent = True
            End If

            m_cSpur.RapportoTrasmissione = rapTr

            ' Without a placed part, only the ratio is stored and no sizes change.
            If m_cPlacement Is Nothing OrElse m_cPlacement.PartOverDrop Is Nothing Then Exit Sub
            numDentiRuotaCond = m_cSpur.GetTeethNumbers(m_cPlacement.PartOverDrop.instanceshape)
            Dim moduloRuotaCond As Double = m_cSpur.GetModule(m_cPlacement.PartOverDrop.instanceshape)
            Dim passoRuotaCond As Double = moduloRuotaCond * numDentiRuotaCond
            Dim numDentiRuotaCondotta As Integer

            numDentiRuotaCondotta = m_cSpur.CalcDentiRuotaCondotta(numDentiRuotaCond)

            Dim fullFilePath As String
            fullFilePath = GetNormeFolder()
            If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
            fullFilePath = fullFilePath & "Norme\Gears\Spurs\" & m_cSpur.FileData

            If DataUtils.GetSpurDimensions(fullFilePath, moduloRuotaCond, numDentiRuotaCondotta, dDp, dDe, dDf, dAltDente) Then
                m_cSpur.NumeroDenti = numDentiRuotaCondotta
                m_cSpur.Modulo = moduloRuotaCond

                ' OK is enabled only after a successful lookup here; a failed one leaves it as it
                ' was.
                btnOk.Enabled = True

                m_cSpur.DiamForo = dDp
                m_cSpur.DiametroMozzo = dDe
                m_cSpur.Lunghezza = dDf
                m_cSpur.AltezzaTotale = dAltDente
                dialogSpurUpdate()
            Else
                ' When the standard has no entry for the derived teeth count and module, an error
                ' is shown and the box is reset to a ratio of 1, while m_cSpur keeps the ratio
                ' stored above.
                MessageBox.Show(My.Resources.SN_GEARNOTFOUND, "JaldaLia", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Correggi errore inserimento primo tentativo.
                txtSpurI.Text = "1"
            End If
        Else
            ' A ratio of 0 or less cancels validation, so focus stays in the box; from the key
            ' handler e is Nothing and nothing is cancelled.
            If e IsNot Nothing Then e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Copies m_cSpur's values into the panel's text boxes and toggles and picks a preview image.
    ''' Any exception ends the refresh at that point, keeping what was already set.
    ''' </summary>
    Private Sub dialogSpurUpdate()
        Try
            txtSpurDP.Text = m_cSpur.DiamPrimitivo
            txtSpurDE.Text = m_cSpur.DiamTesta
            txtSpurDF.Text = m_cSpur.DiamPiede
            txtSpurH.Text = m_cSpur.AltDente
            txtSpurA.Text = m_cSpur.AltezzaTotale
            txtSpurDM.Text = m_cSpur.DiametroMozzo
            txtSpurD1.Text = m_cSpur.DiamForo
            txtSpurB.Text = m_cSpur.Lunghezza
            txtSpurM.Text = m_cSpur.Modulo
            txtSpurZ.Text = m_cSpur.NumeroDenti
            ToggleAuthoredSpur.Checked = m_cSpur.AuthoredState
            ToggleFastSpur.Checked = m_cSpur.FastMode

            ' With AltezzaTotale 0, image 0 is shown when DiamForo > 0 and image 1 otherwise, and
            ' image 4 overrides both when DiametroMozzo > 0. With AltezzaTotale not 0, image 3 is
            ' shown when DiamForo > 0 and image 2 otherwise. For example, AltezzaTotale 0,
            ' DiamForo 8 and DiametroMozzo 20 give image 4.
            If m_cSpur.AltezzaTotale = 0.0 Then
                If m_cSpur.DiamForo > 0.0 Then
                    PicSpurPreview.Image = ImageListSpur.Images.Item(0)
                Else
                    PicSpurPreview.Image = ImageListSpur.Images.Item(1)
                End If

                If m_cSpur.DiametroMozzo > 0.0 Then
                    PicSpurPreview.Image = ImageListSpur.Images.Item(4)
                End If
            Else
                If m_cSpur.DiamForo > 0.0 Then
                    PicSpurPreview.Image = ImageListSpur.Images.Item(3)
                Else
                    PicSpurPreview.Image = ImageListSpur.Images.Item(2)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "Spur MacroPER Methods"

    ''' <summary>
    ''' Replaces the tokens &lt;Z&gt;, &lt;M&gt;, &lt;Dp&gt; and &lt;De&gt; in an expression with
    ''' NumeroDenti, Modulo, DiamPrimitivo and DiamTesta of m_cSpur, leaving other text unchanged;
    ''' Replace changes every occurrence. For example, "&lt;M&gt;*&lt;Z&gt;" with Modulo 2.5 and
    ''' NumeroDenti 20 becomes "2.5*20".
    ''' </summary>
    Private Function EvaluateSpurExpressionCode(ByVal strExpr As Object) As String
        Dim strTemp As String
        Dim lResult As Integer

        Dim strPER As String = CStr(strExpr)

        lResult = InStr(1, strPER, "<Z>")
        If lResult > 0 Then
            ' Str writes a dot decimal and a leading space for non-negative numbers, which Trim
            ' removes.
            strTemp = Trim(Str(m_cSpur.NumeroDenti))
            strPER = strPER.Replace("<Z>", strTemp)
        End If

        lResult = InStr(1, strPER, "<M>")
        If lResult > 0 Then
            ' ToString follows the current culture, so a decimal comma is turned into a dot to
            ' match what Str produces.
            strTemp = Trim(m_cSpur.Modulo.ToString.Replace(",", "."))
            strPER = strPER.Replace("<M>", strTemp)
        End If

        lResult = InStr(1, strPER, "<Dp>")
        If lResult > 0 Then
            strTemp = Trim(m_cSpur.DiamPrimitivo.ToString.Replace(",", "."))
            strPER = strPER.Replace("<Dp>", strTemp)
        End If

        lResult = InStr(1, strPER, "<De>")
        If lResult > 0 Then
            strTemp = Trim(m_cSpur.DiamTesta.ToString.Replace(",", "."))
            strPER = strPER.Replace("<De>", strTemp)
        End If

        Return strPER

    End Function

#End Region

#End Region

#Region "Rack Dialog Methods"

    ''' <summary>
    ''' Chooses a rack standard: stores its file on m_cRack, refills the module list from it and
    ''' keeps the previous module when it is still offered. Material, code, description, density,
    ''' IDTypeComponent and the unit label are set only while m_bDontUpdate is clear, unlike the
    ''' spur handler, which sets most of them regardless.
    ''' </summary>
    Private Sub ComboRackType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboRackType.SelectedIndexChanged
        Dim dati As NormativeDataRack = ComboRackType.SelectedItem
        m_cRack.FileData = dati.File
        Dim fullFilePath As String
        fullFilePath = GetNormeFolder()
        If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
        fullFilePath = fullFilePath & "Norme\Gears\Racks\" & m_cRack.FileData

        Dim sTmp As String
        Dim iIndex As Integer

        sTmp = CStr(ComboRackM.SelectedItem)
        DataUtils.populateCombo(ComboRackM, fullFilePath, 0, m_cRack.UnitOfMeasure)

        ' A previous module not found in the new list falls back to index 0.
        iIndex = ComboRackM.FindStringExact(sTmp)
        If iIndex >= 0 Then
            ComboRackM.SelectedIndex = iIndex
        Else
            ComboRackM.SelectedIndex = 0
        End If

        If Not m_bDontUpdate Then
            ComboRackMaterial.Text = dati.Material
            m_cRack.CodeConf = dati.CodeConf
            m_cRack.Material = dati.Material
            m_cRack.Density = dati.Density
            m_cRack.Description = dati.Description
            m_cRack.IDTypeComponent = ComboRackType.SelectedIndex
            If m_cRack.UnitOfMeasure = UnitUtils.ICUnit.mm Then
                lblUOM2.Text = My.Resources.SN_UNITMM
            Else
                lblUOM2.Text = My.Resources.SN_UNITICHES
            End If
        End If
    End Sub

    ''' <summary>
    ''' For a positive module, refills the size list from the standard's file and selects its first
    ''' entry. Then, unless m_bDontUpdate is set, it stores the module with the B and H of the
    ''' selected size on m_cRack and refreshes the panel.
    ''' </summary>
    Private Sub ComboRackM_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboRackM.SelectedIndexChanged
        Dim dModule As Double = Val(ComboRackM.SelectedItem.ToString.Replace(",", "."))
        If dModule > 0.0F Then
            Dim dati As NormativeDataRack = ComboRackType.SelectedItem
            Dim fullFilePath As String
            fullFilePath = GetNormeFolder()
            If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
            fullFilePath = fullFilePath & "Norme\Gears\Racks\" & m_cRack.FileData
            Call DataUtils.populateComboRackDim(ComboRackDIM, fullFilePath, dModule)
            ComboRackDIM.SelectedIndex = 0
        End If
        ' This block runs even when the module was not positive; in that case the stored module is
        ' that value and the size is whatever ComboRackDIM already holds.
        If Not m_bDontUpdate Then
            m_cRack.Modulo = dModule
            Dim dimDR As DimDataRack = ComboRackDIM.SelectedItem
            m_cRack.Spessore = dimDR.B
            m_cRack.Altezza = dimDR.H
            m_bUpdateComponent = True
            dialogRackUpdate()
        End If
    End Sub

    ''' <summary>
    ''' For the chosen size, GetRackDimensions supplies dHo. On success, B, H, the module and dHo go
    ''' to m_cRack and the panel is refreshed; a failed lookup changes nothing.
    ''' </summary>
    Private Sub ComboRackDIM_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboRackDIM.SelectedIndexChanged
        If Not m_bDontUpdate Then
            Dim dHo As Double
            Dim fullFilePath As String
            fullFilePath = GetNormeFolder()
            If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
            fullFilePath = fullFilePath & "Norme\Gears\Racks\" & m_cRack.FileData
            Dim dimDR As DimDataRack = ComboRackDIM.SelectedItem
            Dim dModule As Double = Val(ComboRackM.SelectedItem.ToString.Replace(",", "."))
            Dim dB As Double = dimDR.B
            Dim dH As Double = dimDR.H

            If DataUtils.GetRackDimensions(fullFilePath, dModule, dB, dH, dHo) Then
                m_cRack.Spessore = dimDR.B
                m_cRack.Altezza = dimDR.H
                m_cRack.Modulo = dModule
                m_cRack.AltezzaPrimitiva = dHo
                m_bUpdateComponent = True
                dialogRackUpdate()
            End If
        End If
    End Sub

    Private Sub txtRackLength_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtRackLength.TextChanged
        ' A length of 0 or less in m_cRack (until Apply) and in the box puts "100" in the box.
        ' Assigning text equal to the current text raises no TextChanged: this re-enters at most once.
        If m_cRack.Lunghezza <= 0.0 And Val(txtRackLength.Text.Replace(",", ".")) <= 0.0 Then
            txtRackLength.Text = "100"
        End If
        ' The panel refresh runs on every text change, including the one caused by setting "100".
        dialogRackUpdate()
    End Sub

    ''' <summary>
    ''' Copies m_cRack's values into the rack panel; any exception stops the refresh where it
    ''' occurred.
    ''' </summary>
    Private Sub dialogRackUpdate()
        Try
            ' The teeth count shown is Lunghezza divided by Passo, rounded down by Int: Lunghezza
            ' 100 with Passo 6.2832 gives 15.9, shown as 15.
            txtRackZ.Text = Int(m_cRack.Lunghezza / m_cRack.Passo)
            txtRackB.Text = m_cRack.Spessore
            txtRackHo.Text = m_cRack.AltezzaPrimitiva
            txtRackA.Text = m_cRack.Altezza
            txtRackHd.Text = m_cRack.AltDente
            txtRackB.Text = m_cRack.Spessore
            txtRackL.Text = m_cRack.Lunghezza
            ToggleAuthoredRack.Checked = m_cRack.AuthoredState
            ToggleFastRack.Checked = m_cRack.FastMode
        Catch ex As Exception

        End Try
    End Sub

#Region "Rack MacroPER Methods"

    ''' <summary>
    ''' Replaces &lt;Z&gt;, &lt;M&gt;, &lt;Ho&gt;, &lt;A&gt;, &lt;Hd&gt;, &lt;H&gt;, &lt;B&gt; and
    ''' &lt;L&gt; with values from m_cRack. &lt;A&gt; and &lt;H&gt; both give Altezza, and &lt;Z&gt;
    ''' is the same rounded-down count as in dialogRackUpdate. For example, "&lt;L&gt;/&lt;Z&gt;"
    ''' with Lunghezza 100 and Passo 6.2832 becomes "100/15".
    ''' </summary>
    Private Function EvaluateRackExpressionCode(ByVal strExpr As Object) As String
        Dim strTemp As String
        Dim lResult As Integer

        Dim strPER As String = CStr(strExpr)

        lResult = InStr(1, strPER, "<Z>")
        If lResult > 0 Then
            strTemp = Trim(Str(Int(m_cRack.Lunghezza / m_cRack.Passo)))
            strPER = strPER.Replace("<Z>", strTemp)
        End If

        lResult = InStr(1, strPER, "<M>")
        If lResult > 0 Then
            strTemp = Trim(m_cRack.Modulo.ToString.Replace(",", "."))
            strPER = strPER.Replace("<M>", strTemp)
        End If

        lResult = InStr(1, strPER, "<Ho>")
        If lResult > 0 Then
            strTemp = Trim(m_cRack.AltezzaPrimitiva.ToString.Replace(",", "."))
            strPER = strPER.Replace("<Ho>", strTemp)
        End If

        lResult = InStr(1, strPER, "<A>")
        If lResult > 0 Then
            strTemp = Trim(m_cRack.Altezza.ToString.Replace(",", "."))
            strPER = strPER.Replace("<A>", strTemp)
        End If

        lResult = InStr(1, strPER, "<Hd>")
        If lResult > 0 Then
            strTemp = Trim(m_cRack.AltDente.ToString.Replace(",", "."))
            strPER = strPER.Replace("<Hd>", strTemp)
        End If

        ' The order of these replacements does not matter, because "<H>" with its closing bracket
        ' is not part of "<Hd>" or "<Ho>".
        lResult = InStr(1, strPER, "<H>")
        If lResult > 0 Then
            strTemp = Trim(m_cRack.Altezza.ToString.Replace(",", "."))
            strPER = strPER.Replace("<H>", strTemp)
        End If

        lResult = InStr(1, strPER, "<B>")
        If lResult > 0 Then
            strTemp = Trim(m_cRack.Spessore.ToString.Replace(",", "."))
            strPER = strPER.Replace("<B>", strTemp)
        End If

        lResult = InStr(1, strPER, "<L>")
        If lResult > 0 Then
            strTemp = Trim(m_cRack.Lunghezza.ToString.Replace(",", "."))
            strPER = strPER.Replace("<L>", strTemp)
        End If

        Return strPER

    End Function

#End Region

#End Region

#Region "Bevel Dialog Methods"

    ''' <summary>
    ''' Chooses a bevel standard: fills the ratio list from its file and selects the first ratio.
    ''' Code, description, material, density and IDTypeComponent are set only while m_bDontUpdate is
    ''' clear.
    ''' </summary>
    Private Sub ComboBevelType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBevelType.SelectedIndexChanged

        Dim dati As NormativeDataBevel = ComboBevelType.SelectedItem
        Dim fullFilePath As String
        fullFilePath = GetNormeFolder()
        If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
        fullFilePath = fullFilePath & "Norme\Gears\Bevels\" & dati.File

        ' When the index changes, selecting index 0 after the refill runs the rate, module and
        ' teeth handlers in turn, and all of them run after DINFormat is assigned here. The
        ' refill must yield at least one ratio, or setting index 0 throws.
        m_cBevel.DINFormat = dati.DinFormat
        PopulateComboBevelRate(ComboBevelRate, fullFilePath)
        ComboBevelRate.SelectedIndex = 0

        If Not m_bDontUpdate Then
            m_cBevel.CodeConf = dati.CodeConf
            m_cBevel.Description = dati.Description
            ComboBevelMaterial.Text = dati.Material
            m_cBevel.Material = dati.Material
            m_cBevel.Density = dati.Density
            m_cBevel.IDTypeComponent = ComboBevelType.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Each ratio entry names its own data file, which becomes m_cBevel.FileData and the source of
    ''' the module list. The previous module is reselected when that file offers it, otherwise the
    ''' first one is.
    ''' </summary>
    Private Sub ComboBevelRate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBevelRate.SelectedIndexChanged

        Dim dimRB As DimRatioBevel = CType(ComboBevelRate.SelectedItem, DimRatioBevel)
        m_cBevel.FileData = dimRB.File
        Dim fullFilePath As String
        fullFilePath = GetNormeFolder()
        If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
        fullFilePath = fullFilePath & "Norme\Gears\Bevels\" & dimRB.File

        Dim sTmp As String
        Dim iIndex As Integer

        sTmp = CStr(ComboBevelM.SelectedItem)
        DataUtils.populateCombo(ComboBevelM, fullFilePath, 0, m_cBevel.UnitOfMeasure)

        ' The unit label is set before the module selection and regardless of m_bDontUpdate,
        ' unlike the spur and rack labels.
        If m_cBevel.UnitOfMeasure = UnitUtils.ICUnit.mm Then
            lblUOM3.Text = My.Resources.SN_UNITMM
        Else
            lblUOM3.Text = My.Resources.SN_UNITICHES
        End If

        iIndex = ComboBevelM.FindStringExact(sTmp)
        If iIndex >= 0 Then
            ComboBevelM.SelectedIndex = iIndex
        Else
            ComboBevelM.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' For a positive module, refills the teeth list from the ratio's file, keeping the previous
    ''' teeth count when it is offered. Unless m_bDontUpdate is set, it stores the module, the teeth
    ''' and the ratio of the selected DimRatioBevel on m_cBevel. A module of 0 or less changes
    ''' nothing.
    ''' </summary>
    Private Sub ComboBevelM_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBevelM.SelectedIndexChanged
        Dim dModule As Double = Val(ComboBevelM.SelectedItem.ToString.Replace(",", "."))
        If dModule > 0.0F Then
            Dim dimRB As DimRatioBevel = CType(ComboBevelRate.SelectedItem, DimRatioBevel)

            Dim fullFilePath As String
            fullFilePath = GetNormeFolder()
            If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
            fullFilePath = fullFilePath & "Norme\Gears\Bevels\" & dimRB.File

            Dim sTmp As String
            Dim iIndex As Integer

            sTmp = CStr(ComboBevelZ.SelectedItem)
            DataUtils.populateComboZ(ComboBevelZ, fullFilePath, dModule)

            iIndex = ComboBevelZ.FindStringExact(sTmp)
            If iIndex >= 0 Then
                ComboBevelZ.SelectedIndex = iIndex
            Else
                ComboBevelZ.SelectedIndex = 0
            End If

            If Not m_bDontUpdate Then
                m_cBevel.Modulo = dModule
                m_cBevel.NumeroDenti = Val(ComboBevelZ.SelectedItem)
                m_cBevel.RapportoTrasmissione = dimRB.Ratio
                m_bUpdateComponent = True
                dialogBevelUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the sizes for the chosen module and teeth count from the ratio's file through the nine
    ''' output arguments of GetBevelDimensions. On success they are mapped onto m_cBevel according
    ''' to DINFormat and the panel is refreshed; a failed lookup changes nothing.
    ''' </summary>
    Private Sub ComboBevelZ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBevelZ.SelectedIndexChanged

        If Not m_bDontUpdate Then

            Dim dDp As Double
            Dim dDe As Double
            Dim dDf As Double
            Dim dHDente As Double
            Dim dHMozzo As Double
            Dim dDiaForo As Double
            Dim dAltScavo As Double
            Dim dAltN As Double
            Dim dAltInters As Double

            Dim fullFilePath As String
            fullFilePath = GetNormeFolder()
            If Not fullFilePath.EndsWith("\") Then fullFilePath = fullFilePath + "\"
            fullFilePath = fullFilePath & "Norme\Gears\Bevels\" & m_cBevel.FileData

            Dim dModule As Double = Val(ComboBevelM.SelectedItem.ToString.Replace(",", "."))
            Dim dNumeroDenti As Double = Val(ComboBevelZ.SelectedItem.ToString.Replace(",", "."))

            If DataUtils.GetBevelDimensions(fullFilePath, dModule, dNumeroDenti, dDp, dDe, dDf, dHDente, dHMozzo, dDiaForo, dAltScavo, dAltN, dAltInters) Then

                m_cBevel.Modulo = dModule
                m_cBevel.NumeroDenti = dNumeroDenti

                ' Formats 0, 1 and 2 share the first six fields and differ in the heights. With
                ' dHDente 30, dAltScavo 8, dAltN 12 and dAltInters 45, format 0 gives AltezzaScavo
                ' 8, AltezzaMozzo 12 and AltezzaIntersezione 45, format 1 gives 8, 12 and 15, and
                ' format 2 gives 18, 8 and 15. Any other DINFormat stores only the module and
                ' teeth.
                Select Case m_cBevel.DINFormat
                    Case 0 '[HA_DB] Format
                        m_cBevel.DiamPrimitivo = dDp
                        m_cBevel.DiamTesta = dDe
                        m_cBevel.LarghezzaDentatura = dDf
                        m_cBevel.AltezzaTotale = dHDente
                        m_cBevel.DiametroMozzo = dHMozzo
                        m_cBevel.DiamForo = dDiaForo
                        m_cBevel.AltezzaScavo = dAltScavo
                        m_cBevel.AltezzaMozzo = dAltN
                        m_cBevel.AltezzaIntersezione = dAltInters

                    Case 1 '[HA_AV] Format
                        m_cBevel.DiamPrimitivo = dDp
                        m_cBevel.DiamTesta = dDe
                        m_cBevel.LarghezzaDentatura = dDf
                        m_cBevel.AltezzaTotale = dHDente
                        m_cBevel.DiametroMozzo = dHMozzo
                        m_cBevel.DiamForo = dDiaForo
                        m_cBevel.AltezzaScavo = dAltScavo
                        m_cBevel.AltezzaMozzo = dAltN
                        m_cBevel.AltezzaIntersezione = dAltInters - dHDente

                    ' In this format dAltScavo becomes AltezzaMozzo, and AltezzaScavo is dHDente
                    ' less dAltN.
                    Case 2 '[HA_NS] Format
                        m_cBevel.DiamPrimitivo = dDp
                        m_cBevel.DiamTesta = dDe
                        m_cBevel.LarghezzaDentatura = dDf
                        m_cBevel.AltezzaTotale = dHDente
                        m_cBevel.DiametroMozzo = dHMozzo
                        m_cBevel.DiamForo = dDiaForo
                        m_cBevel.AltezzaScavo = dHDente - dAltN
                        m_cBevel.AltezzaMozzo = dAltScavo
                        m_cBevel.AltezzaIntersezione = dAltInters - dHDente
                End Select

                m_bUpdateComponent = True
                dialogBevelUpdate()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies m_cBevel's values into the bevel panel; no preview image is chosen here, and an
    ''' exception stops the refresh where it occurred.
    ''' </summary>
    Private Sub dialogBevelUpdate()
        Try
            txtBevelZ.Text = m_cBevel.NumeroDenti
            txtBevelDP.Text = m_cBevel.DiamPrimitivo
            txtBevelDE.Text = m_cBevel.DiamTesta
            txtBevelDM.Text = m_cBevel.DiametroMozzo
            txtBevelD1.Text = m_cBevel.DiamForo
            txtBevelLM.Text = m_cBevel.AltezzaMozzo
            txtBevelA.Text = m_cBevel.AltezzaTotale
            txtBevelF.Text = m_cBevel.LarghezzaDentatura
            ToggleAuthoredBevel.Checked = m_cBevel.AuthoredState
            ToggleFastBevel.Checked = m_cBevel.FastMode
        Catch ex As Exception

        End Try
    End Sub

#Region "Bevel MacroPER Methods"

    ''' <summary>
    ''' Uses the same tokens and number formatting as EvaluateSpurExpressionCode, with &lt;Z&gt;,
    ''' &lt;M&gt;, &lt;Dp&gt; and &lt;De&gt; taken from m_cBevel.
    ''' </summary>
    Private Function EvaluateBevelExpressionCode(ByVal strExpr As Object) As String
        Dim strTemp As String
        Dim lResult As Integer

        Dim strPER As String = CStr(strExpr)

        lResult = InStr(1, strPER, "<Z>")
        If lResult > 0 Then
            strTemp = Trim(Str(m_cBevel.NumeroDenti))
            strPER = strPER.Replace("<Z>", strTemp)
        End If

        lResult = InStr(1, strPER, "<M>")
        If lResult > 0 Then
            strTemp = Trim(m_cBevel.Modulo.ToString.Replace(",", "."))
            strPER = strPER.Replace("<M>", strTemp)
        End If

        lResult = InStr(1, strPER, "<Dp>")
        If lResult > 0 Then
            strTemp = Trim(m_cBevel.DiamPrimitivo.ToString.Replace(",", "."))
            strPER = strPER.Replace("<Dp>", strTemp)
        End If

        lResult = InStr(1, strPER, "<De>")
        If lResult > 0 Then
            strTemp = Trim(m_cBevel.DiamTesta.ToString.Replace(",", "."))
            strPER = strPER.Replace("<De>", strTemp)
        End If

        Return strPER

    End Function

#End Region

#End Region

#Region "Sprockets Dialog Methods"

    ''' <summary>
    ''' Picks the sprocket list file by model: index 0 reads the pinion file and any other index the
    ''' wheel file. The type list is filled from that file for ComboNumCorone's index plus one, so
    ''' its first entry gives 1 and no selection gives 0.
    ''' </summary>
    Private Sub ComboSprocketModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSprocketModel.SelectedIndexChanged
        Dim fullFilePath As String
        Dim pathFolder As String
        pathFolder = GetNormeFolder()
        If Not pathFolder.EndsWith("\") Then pathFolder = pathFolder + "\"

        If (ComboSprocketModel.SelectedIndex = 0) Then
            fullFilePath = pathFolder & "Norme\Gears\Sprockets\Pinion\Main_Sprockets.ini"
        Else
            fullFilePath = pathFolder & "Norme\Gears\Sprockets\Wheel\Main_PlateWheels.ini"
        End If

        Call DataUtils.populateComboSprocketType(ComboSprocketType, fullFilePath, (ComboNumCorone.SelectedIndex + 1))

        ' While m_bDontUpdate is set, the type list is refilled but nothing is selected and
        ' m_cSprocket is left as it is.
        If Not m_bDontUpdate Then
            ComboSprocketType.SelectedIndex = 0

            m_cSprocket.Type = ComboSprocketModel.SelectedIndex
            m_bUpdateComponent = True
        End If
    End Sub

    ''' <summary>
    ''' A change of ComboNumCorone reruns the model handler so the type list matches the new count.
    ''' The Nothing arguments are harmless because that handler reads only the controls.
    ''' </summary>
    Private Sub ComboNumCorone_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNumCorone.SelectedIndexChanged
        If Not m_bDontUpdate Then
            ComboSprocketModel_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub
#End Region

#End Region

End Class
