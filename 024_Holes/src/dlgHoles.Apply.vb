' Turns the dialog's control values into hole geometry and applies it to the shape in
' m_objShapeHole. ApplyChanges first calls UpdateHole, which picks one of four builders by the
' checked hole option; each builder fills a HoleSimple, HoleCBore, HoleCSink or HoleCDrill object
' from the controls and hands it the shape through UpdateShape. When the drill-parts toggle is on,
' ApplyChanges then works out a total diameter and length and calls MultiHoles.generateMultiHoles
' for the shape and for each of its links. The remaining helpers resize the form to the visible
' groups, pick the option icons, and build a callout string from the callout toggles.
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTree
Imports ICADAPI
Imports ZALRIDOR20.CX_ZALRIDORCommon
Imports ZALRIDOR20.CX_IPRO_Holes
Imports ICADObjectTypeToText
Imports IPROComDBN
Imports ZALRIDOR20.CX_PTLUtils
Imports ZALRIDOR20.CX_IPRO_Dialogs

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

#Region " Private Methods "

    ''' <summary>
    ''' Does nothing when m_objShapeHole is Nothing. The shape update comes first; the part
    ''' generation below runs only while ToggleDrillParts is checked.
    ''' </summary>
    Private Sub ApplyChanges()


        If Not (Me.m_objShapeHole Is Nothing) Then ' se m_objShapeHole e' nulla significa che non ho creato nessun buco
            ' Rebuilds the shape from the current controls before any parts are generated.
            ' UpdateHole returns early without changes when m_bDontUpdateHole or m_bOnStartup is
            ' set.
            UpdateHole()
            Dim objLinks As Object, i As Integer
            Dim HoleDiameter As Double, HoleLength As Double


            Dim nDrillParts As Integer

            ' PRIMA DI TUTTO "RIEMPIO" IL BUCO 

            Me.m_bOnEdit = True

            ' A through hole with drill-parts index 3 gives nDrillParts = 3. A blind hole, or
            ' index 0, gives 100. Both operands of And are evaluated.
            If ComboDrillParts.SelectedIndex > 0 And ToggleThrough.Checked = True Then
                nDrillParts = ComboDrillParts.SelectedIndex ' il numero di parti che fa parte del buco completo
            Else : nDrillParts = 100 'è la condizione che quando sarà a 1 fà la sottrazione della parte intermedia
            End If

            ' ora cancello le precedenti parti del buco
            If ToggleDrillParts.Checked Then

                ' Runs only on the drill-parts path, just before generateMultiHoles is called for
                ' the shape and its links.
                Utils.ResetInteractor(Me.m_objShapeHole.page)

                Dim strStdDim As String
                ' The gas path needs comboGasDim to have a selected item, because
                ' SelectedItem.ToString is called on it. The gas code is passed on as strStdDim.
                If ToggleGas.Checked Then
                    HoleDiameter = getDiametroGasValue(Me.comboGasDim.SelectedItem.ToString, ComboUOM.SelectedIndex)
                    strStdDim = Me.comboGasDim.SelectedItem.ToString()
                Else
                    ' The comma is swapped for a point so that Val reads "12,5" as 12.5. Val stops
                    ' at the first character that is not numeric and returns 0 for empty text. A
                    ' non-gas hole passes an empty standard code.
                    HoleDiameter = Val(ComboSTDDim.Text.Replace(",", "."))
                    strStdDim = ""
                End If


                ' The total length depends on the hole type. Simple uses the length alone.
                ' Counterbore adds the counter depth, e.g. 20 + 5 = 25. Countersink adds the cone
                ' height. Counterdrill adds the cone height and the counter depth.
                If OptHoleSimple.Checked Then
                    HoleLength = Val(ComboLength.Text.Replace(",", "."))
                ElseIf OptHoleCBore.Checked Then
                    HoleLength = Val(ComboLength.Text.Replace(",", ".")) + Val(ComboCounterDepth.Text.Replace(",", "."))

                ElseIf OptHoleCSink.Checked Then
                    'faccio la stessa cosa della fase di disegno e quindi determino l'altezza del cono e la lunghezza totale
                    Dim zLoHole As Double, zHColl As Double
                    ' zLoHole is the radius the cone narrows to. On the plain tab it is half the
                    ' diameter, less the tolerance value when the tolerance toggle is on. On the
                    ' thread tab the pitch is subtracted instead, e.g. (10 - 1.5) / 2 = 4.25.
                    If TabType.SelectedIndex = 0 Then
                        If ToggleToll.Checked Then
                            zLoHole = (HoleDiameter - getTollValue(HoleDiameter, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)) / 2.0
                        Else : zLoHole = HoleDiameter / 2.0
                        End If
                    Else : zLoHole = (HoleDiameter - Val(txtPitch.Text.Replace(",", "."))) / 2.0
                    End If
                    ' The counter angle is in degrees: it is halved and converted to radians
                    ' before the tangent. With D1 = 20, angle 90 and zLoHole = 5, tan(45°) = 1, so
                    ' zHColl = (10 - 5)/1 = 5. An angle of 0 makes the tangent 0 and the division
                    ' infinite.
                    zHColl = (Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2.0 - zLoHole) / Math.Tan(Math.PI / 180 * Val(ComboCounterAngle.Text.Replace(",", ".")) / 2.0)
                    ' The countersink total is the drilled length plus the cone height, e.g. 30 +
                    ' 5 = 35.
                    HoleLength = Val(ComboLength.Text.Replace(",", ".")) + zHColl

                ElseIf OptHoleCDrill.Checked Then
                    'faccio la stessa cosa della fase di disegno e quindi determino l'altezza del cono e la lunghezza totale
                    Dim zLoHole As Double, zHColl As Double
                    ' Same cone radius rule as the countersink branch above.
                    If TabType.SelectedIndex = 0 Then
                        If ToggleToll.Checked Then
                            zLoHole = (HoleDiameter - getTollValue(HoleDiameter, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)) / 2.0
                        Else : zLoHole = HoleDiameter / 2.0
                        End If
                    Else : zLoHole = (HoleDiameter - Val(txtPitch.Text.Replace(",", "."))) / 2.0
                    End If

                    ' Same cone-height formula as the countersink: half the counter diameter minus
                    ' zLoHole, divided by the tangent of half the counter angle.
                    zHColl = (Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2.0 - zLoHole) / Math.Tan(Math.PI / 180 * Val(ComboCounterAngle.Text.Replace(",", ".")) / 2.0)
                    ' Here the counter depth is added as well, e.g. length 30 + cone 5 + counter
                    ' depth 4 = 39.
                    HoleLength = Val(ComboLength.Text.Replace(",", ".")) + zHColl + Val(ComboCounterDepth.Text.Replace(",", "."))

                End If
                ' The value passed as the pitch argument depends on the tab. The thread tab passes
                ' the typed pitch. The plain tab passes the tolerance value when tolerance is
                ' toggled, and 0 otherwise.
                Dim DimPitch As Double = 0
                If TabType.SelectedIndex = 1 Then
                    DimPitch = Val(txtPitch.Text.Replace(",", "."))
                Else
                    If ToggleToll.Checked Then DimPitch = getTollValue(HoleDiameter, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                End If

                ' The colour is packed as "A;R;G;B;Name", e.g. "255;255;0;0;Red" for opaque red.
                ' The four builders below store HoleColor in the same format.
                Dim HoleColor As String = ComboHoleColor.Color.A & ";" & ComboHoleColor.Color.R & ";" & ComboHoleColor.Color.G & ";" & ComboHoleColor.Color.B & ";" & ComboHoleColor.Color.Name

                ' The main shape is split first. The boolean argument after strStdDim is True only
                ' on the thread tab.
                MultiHoles.generateMultiHoles(Me.m_cICParentMatrix, Me.m_objShapeHole, nDrillParts, HoleDiameter, HoleLength, ToggleThrough.Checked, strStdDim, (TabType.SelectedIndex <> 0), DimPitch, ComboToll.SelectedIndex, CInt(Val(ComboBottomAngle.Text)), txtCallout.Text, ComboUOM.SelectedIndex, CInt(Val(ComboPitch.SelectedItem)), ToggleApplyColor.Checked, HoleColor)

                ' Links is walked from 1 to Count, and each linked shape gets the same arguments
                ' as the main shape. An empty collection skips the loop.
                objLinks = Me.m_objShapeHole.Links
                For i = 1 To objLinks.Count ' ottengo i normali ed aggiorno i dati del Links
                    MultiHoles.generateMultiHoles(Me.m_cICParentMatrix, objLinks.Item(i), nDrillParts, HoleDiameter, HoleLength, ToggleThrough.Checked, strStdDim, (TabType.SelectedIndex <> 0), DimPitch, ComboToll.SelectedIndex, CInt(Val(ComboBottomAngle.Text)), txtCallout.Text, ComboUOM.SelectedIndex, CInt(Val(ComboPitch.SelectedItem)), ToggleApplyColor.Checked, HoleColor)
                Next i

                ' Unchecking the toggle means a later ApplyChanges skips part generation. The
                ' builders also stop forcing a through, flat-bottom hole once the toggle is off.
                ToggleDrillParts.Checked = False
                lblDrillParts.Visible = False
                ToggleDrillParts.Visible = False
                ComboDrillParts.Visible = False

            End If


        End If

    End Sub

    ''' <summary>
    ''' Runs the Apply handler with btnApply as the sender, then closes the form in every case.
    ''' </summary>
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click

        btnApply_Click(Me.btnApply, New System.EventArgs)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Sizes the form for one of four cases: plain or other hole type, on the plain or thread tab.
    ''' For example, with GroupData at Top 10 and Height 200 and a StatusStrip of 22, a simple plain
    ''' hole gives 10 + 200 + 22 + 30 = 262.
    ''' </summary>
    Private Sub updateDialogSize()
        If OptHoleSimple.Checked = True And TabType.SelectedIndex = 0 Then
            Me.Height = GroupData.Top + GroupData.Height + StatusStrip.Height + 30
        ElseIf OptHoleSimple.Checked = False And TabType.SelectedIndex = 0 Then
            ' Non-simple holes on the plain tab show the counter group 5 pixels below the data
            ' group and hide the thread group.
            GroupCounter.Visible = True
            GroupThread.Visible = False
            Me.Height = GroupData.Top + GroupData.Height + GroupCounter.Height + StatusStrip.Height + 42
            GroupCounter.Top = GroupData.Top + GroupData.Height + 5
            GroupCounter.BringToFront()
        ElseIf OptHoleSimple.Checked = True And TabType.SelectedIndex = 1 Then
            ' Simple holes on the thread tab show the thread group in that same slot and hide the
            ' counter group.
            GroupThread.Visible = True
            GroupCounter.Visible = False
            Me.Height = GroupData.Top + GroupData.Height + GroupThread.Height + StatusStrip.Height + 42
            GroupThread.Top = GroupData.Top + GroupData.Height + 5
            GroupThread.BringToFront()
        ElseIf OptHoleSimple.Checked = False And TabType.SelectedIndex = 1 Then
            ' When both groups are shown, the counter group sits under the data group and the
            ' thread group sits 5 pixels under the counter group. That is why the height adds both
            ' group heights and a larger margin of 52.
            GroupThread.Visible = True
            GroupCounter.Visible = True
            Me.Height = GroupData.Top + GroupData.Height + GroupThread.Height + GroupCounter.Height + StatusStrip.Height + 52
            GroupCounter.Top = GroupData.Top + GroupData.Height + 5
            GroupThread.Top = GroupCounter.Top + GroupCounter.Height + 5
        End If

        ' The tree panel follows the new form height, e.g. 262 - 22 - 30 = 210.
        PanelTreeView.Height = Me.Height - StatusStrip.Height - 30
    End Sub

    ''' <summary>
    ''' The plain tab uses icon indexes 0 to 2 and the thread tab uses 3 to 5. The through check is
    ''' made last, so a through hole gets index 1 or 4 whatever the bottom setting. For example,
    ''' threaded, conical and through gives 5, then 4. All four options get the same index.
    ''' </summary>
    Private Sub UpdateDialogIcons()
        '-- set all radio button's icons
        Dim iInd As Integer = 0
        If TabType.SelectedIndex = 0 Then 'passante + flat + simple

            iInd = 0
            If ToggleBottomFlat.Checked = False Then iInd = 2 'passante + conical
            If ToggleThrough.Checked = True Then iInd = 1 'normal

        Else ' FILETTATI

            iInd = 3
            If ToggleBottomFlat.Checked = False Then iInd = 5
            If ToggleThrough.Checked = True Then iInd = 4

        End If

        OptHoleSimple.ImageIndex = iInd
        OptHoleCBore.ImageIndex = iInd
        OptHoleCSink.ImageIndex = iInd
        OptHoleCDrill.ImageIndex = iInd

    End Sub

#Region " Callout Management "

    ''' <summary>
    ''' The callout is built as the unit prefix and standard size, then the optional segments in
    ''' this order: pitch, thread depth, length, counter diameter, counter depth. For example,
    ''' metric "8" with pitch "1.25" and length "20.0" gives "M8 x 1.25 x L 20". When ComboUOM is
    ''' not index 0, both the prefix and the size stay empty.
    ''' </summary>
    Private Function elaborateCalloutString() As String
        Dim strRetH As String = ""
        Dim strRetP As String = ""
        Dim sStd As String = ""
        Dim sUOM As String = ""
        Dim strRetTD As String = ""
        Dim strRetD1 As String = ""
        Dim strRetC As String = ""
        '==============================================
        ' |costruzione tag HOLE (H, P, TD, C, D1|
        '==============================================

        If ComboUOM.SelectedIndex = 0 Then
            ' Metric standard sizes get the "M" prefix. Gas sizes get "G" and use the selected
            ' item when one exists, and the typed text otherwise.
            If ToggleGas.Checked = False Then
                sStd = getStringValue(Me.ComboSTDDim.Text)
                sUOM = "M"
            Else
                If comboGasDim.SelectedIndex >= 0 Then
                    sStd = comboGasDim.SelectedItem
                Else : sStd = comboGasDim.Text
                End If
                sUOM = "G"
            End If

        Else : sUOM = ""
        End If

        '------------ L
        If ToggleCalloutH.Checked Then strRetH = " x L " + getStringValue(ComboLength.Text)
        '------------ P
        If toggleCalloutP.Checked And toggleCalloutP.Checked Then strRetP = " x " + getStringValue(Me.txtPitch.Text)
        '------------ TD
        If ToggleCalloutTD.Checked Then

            ' Thread depth is read from txtThreadDepth, not from the pitch box.
            strRetTD = " x td " + getStringValue(txtThreadDepth.Text)

        End If
        '------------ C
        If ToggleCalloutC.Checked And ToggleCalloutC.Enabled Then strRetC = " x c " + getStringValue(ComboCounterDepth.Text)
        ' ------------- D1
        If ToggleCalloutD1.Checked And ToggleCalloutD1.Enabled Then strRetD1 = " x d1 " + getStringValue(ComboCounterDiameter.Text)

        ' Empty segments add nothing, so a callout with no toggles checked is just the unit prefix
        ' and size.
        Return sUOM & sStd & strRetP & strRetTD & strRetH & strRetD1 & strRetC
    End Function

    ''' <summary>
    ''' Drops a decimal part that reads as zero. A comma is looked for first, then a point. "20.0",
    ''' "20,00" and "20." all become "20", while "12.5" and "1,250" are kept unchanged. Text with no
    ''' separator is returned as it is.
    ''' </summary>
    Private Function getStringValue(ByVal strInput As String) As String

        Dim strRet As String = strInput
        Dim loc As Integer = InStr(1, strInput, ",")
        If loc = 0 Then loc = InStr(1, strInput, ".")
        If loc > 0 Then
            If Val(Mid(strInput, loc + 1)) = 0 Then strRet = Mid(strInput, 1, loc - 1)
        End If

        Return strRet

    End Function

#End Region

#Region " Hole Management "

    ''' <summary>
    ''' Exits when m_bDontUpdateHole or m_bOnStartup is set. Otherwise it calls the builder for the
    ''' checked option, or does nothing if none is checked.
    ''' </summary>
    Private Sub UpdateHole()

        If Me.m_bDontUpdateHole = True Then Exit Sub
        If Me.m_bOnStartup = True Then Exit Sub

        If OptHoleSimple.Checked Then
            Me.updateHoleSimple()
        ElseIf OptHoleCBore.Checked Then
            Me.updateHoleCBore()
        ElseIf OptHoleCSink.Checked Then
            Me.updateHoleCSink()
        ElseIf OptHoleCDrill.Checked Then
            Me.updateHoleCDrill()
        End If


    End Sub

    ''' <summary>
    ''' Builds a HoleSimple from the controls and applies it to m_objShapeHole. The three builders
    ''' below follow the same steps and add their counter fields.
    ''' </summary>
    Private Sub updateHoleSimple()

        Dim dblD As Double
        Dim strGasDim As String = ""
        Dim cHole As New HoleSimple

        ' The gas diameter comes from the plain gas table on the plain tab and from the threaded
        ' gas table on the thread tab. Either way it uses the selected unit.
        If ToggleGas.Checked Then
            strGasDim = Me.comboGasDim.SelectedItem
            If TabType.SelectedIndex = 0 Then
                dblD = getDiametroGasValue(strGasDim, ComboUOM.SelectedIndex)
            Else
                dblD = getDiametroFilettatoGasValue(strGasDim, ComboUOM.SelectedIndex)
            End If

            cHole.Code = strGasDim
        Else
            dblD = Val(Me.ComboSTDDim.Text.Replace(",", "."))
            cHole.Code = Me.ComboSTDDim.Text
        End If

        ' Unit index 0 is treated as metric; any other index sets IsImperial.
        If ComboUOM.SelectedIndex = 0 Then
            cHole.IsImperial = False
        Else : cHole.IsImperial = True
        End If

        cHole.CalloutC = ToggleCalloutC.Checked
        cHole.CalloutD1 = ToggleCalloutD1.Checked
        cHole.CalloutH = ToggleCalloutH.Checked
        cHole.CalloutP = toggleCalloutP.Checked
        cHole.CalloutTD = ToggleCalloutTD.Checked

        cHole.isThrough = ToggleThrough.Checked
        cHole.isTypeGAS = ToggleGas.Checked
        cHole.GASValue = strGasDim
        cHole.TaperAngle = 0
        ' The taper angle stays 0 unless the taper toggle is on and the text is not empty.
        If ToggleApplyTaper.Checked And ComboTaperAngle.Text <> "" Then cHole.TaperAngle = Val(Me.ComboTaperAngle.Text.Replace(",", "."))

        ' Thread tab: thread data and the callout are set here. Tolerance and colour are set only
        ' in the Else branch.
        If Me.TabType.SelectedIndex = 1 Then
            cHole.isThread = True
            cHole.ThreadPitch = Val(Me.txtPitch.Text.Replace(",", "."))
            cHole.ThreadPerInch = CInt(Val(ComboPitch.SelectedItem))
            cHole.isCallout = ToggleCallout.Checked
            If cHole.isCallout Then
                cHole.Callout = txtCallout.Text
            Else : cHole.Callout = ""
            End If

            cHole.Diameter = dblD
            cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            ' ThreadDepth is first filled from the pitch box, but both branches below overwrite
            ' it.
            cHole.BottomAngle = Val(Me.ComboBottomAngle.Text.Replace(",", "."))
            cHole.ThreadDepth = Val(Me.txtPitch.Text.Replace(",", "."))
            cHole.ThreadID = ComboPitch.SelectedIndex

            ' A through hole is threaded for its whole depth.
            If cHole.isThrough Then
                cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                cHole.ThreadDepth = cHole.Depth
            Else
                cHole.ThreadDepth = Val(txtThreadDepth.Text.Replace(",", "."))
                cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                ' A thread deeper than the hole is clamped. For example, thread 25 with depth 20
                ' gives 20, and the text box is set back to the length text.
                If cHole.ThreadDepth > cHole.Depth Then
                    cHole.ThreadDepth = cHole.Depth
                    txtThreadDepth.Text = ComboLength.Text
                End If
            End If
        Else
            cHole.isThread = False

            cHole.Diameter = dblD
            cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            ' Plain tab: only here is the tolerance applied, keyed by ComboToll's index, and only
            ' here is the hole colour set.
            cHole.BottomAngle = Val(Me.ComboBottomAngle.Text)

            ' ESSENDO UNA FORATURA NON FILETTATA TOLLERANZE ONLY
            cHole.HToll = 0
            If Me.ToggleToll.Checked Then
                cHole.HToll = getTollValue(dblD, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                cHole.TollID = ComboToll.SelectedIndex
            End If
            cHole.ApplyHoleColor = ToggleApplyColor.Checked
            cHole.HoleColor = ComboHoleColor.Color.A & ";" & ComboHoleColor.Color.R & ";" & ComboHoleColor.Color.G & ";" & ComboHoleColor.Color.B & ";" & ComboHoleColor.Color.Name
        End If

        ' Drill parts force a through hole with a 0 bottom angle, overriding the values set above.
        ' This keeps the shape in line with the parts that ApplyChanges generates.
        If ToggleDrillParts.Checked Then
            cHole.isThrough = True
            cHole.BottomAngle = 0
        End If


        ' Pushes all the gathered values onto the dialog's shape.
        cHole.UpdateShape(Me.m_objShapeHole)

        cHole = Nothing

    End Sub

    ''' <summary>
    ''' Same steps as updateHoleSimple, on a HoleCBore that also carries the counter diameter and
    ''' counter depth.
    ''' </summary>
    Private Sub updateHoleCBore()

        Dim dblD As Double
        Dim strGasDim As String = ""
        Dim cHole As New HoleCBore

        If ToggleGas.Checked Then
            strGasDim = Me.comboGasDim.SelectedItem
            If TabType.SelectedIndex = 0 Then
                dblD = getDiametroGasValue(strGasDim, ComboUOM.SelectedIndex)
            Else
                dblD = getDiametroFilettatoGasValue(strGasDim, ComboUOM.SelectedIndex)
            End If

            cHole.Code = strGasDim
        Else
            dblD = Val(Me.ComboSTDDim.Text.Replace(",", "."))

            cHole.Code = Me.ComboSTDDim.Text
        End If

        If ComboUOM.SelectedIndex = 0 Then
            cHole.IsImperial = False
        Else : cHole.IsImperial = True
        End If


        cHole.CalloutC = ToggleCalloutC.Checked
        cHole.CalloutD1 = ToggleCalloutD1.Checked
        cHole.CalloutH = ToggleCalloutH.Checked
        cHole.CalloutP = toggleCalloutP.Checked
        cHole.CalloutTD = ToggleCalloutTD.Checked

        ' Counter values go through the same comma-to-point conversion as the other lengths.
        cHole.CounterDiameter = Val(Me.ComboCounterDiameter.Text.Replace(",", "."))
        cHole.CounterDepth = Val(Me.ComboCounterDepth.Text.Replace(",", "."))

        cHole.isThrough = ToggleThrough.Checked
        cHole.isTypeGAS = ToggleGas.Checked
        cHole.GASValue = strGasDim
        cHole.TaperAngle = 0
        If ToggleApplyTaper.Checked And ComboTaperAngle.Text <> "" Then cHole.TaperAngle = Val(Me.ComboTaperAngle.Text.Replace(",", "."))

        If Me.TabType.SelectedIndex = 1 Then
            cHole.isThread = True
            cHole.ThreadPitch = Val(Me.txtPitch.Text.Replace(",", "."))
            cHole.ThreadPerInch = CInt(Val(ComboPitch.SelectedItem))

            cHole.isCallout = ToggleCallout.Checked
            If cHole.isCallout Then
                cHole.Callout = txtCallout.Text
            Else : cHole.Callout = ""
            End If

            cHole.Diameter = dblD
            cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            cHole.BottomAngle = Val(Me.ComboBottomAngle.Text.Replace(",", "."))
            cHole.ThreadDepth = Val(Me.txtPitch.Text.Replace(",", "."))
            cHole.ThreadID = ComboPitch.SelectedIndex

            If cHole.isThrough Then
                cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                cHole.ThreadDepth = cHole.Depth
            Else
                cHole.ThreadDepth = Val(txtThreadDepth.Text.Replace(",", "."))
                cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                ' Same clamp of thread depth to hole depth as in the simple builder.
                If cHole.ThreadDepth > cHole.Depth Then
                    cHole.ThreadDepth = cHole.Depth
                    txtThreadDepth.Text = ComboLength.Text
                End If
            End If
        Else
            cHole.isThread = False

            cHole.Diameter = dblD
            cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            cHole.BottomAngle = Val(Me.ComboBottomAngle.Text)

            ' ESSENDO UNA FORATURA NON FILETTATA TOLLERANZE ONLY
            cHole.HToll = 0
            If Me.ToggleToll.Checked Then
                cHole.HToll = getTollValue(dblD, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                cHole.TollID = ComboToll.SelectedIndex
            End If
            cHole.ApplyHoleColor = ToggleApplyColor.Checked
            cHole.HoleColor = ComboHoleColor.Color.A & ";" & ComboHoleColor.Color.R & ";" & ComboHoleColor.Color.G & ";" & ComboHoleColor.Color.B & ";" & ComboHoleColor.Color.Name
        End If

        ' As in the simple builder, drill parts force a through hole with a flat bottom.
        If ToggleDrillParts.Checked Then
            cHole.isThrough = True
            cHole.BottomAngle = 0
        End If


        cHole.UpdateShape(Me.m_objShapeHole)

        cHole = Nothing

    End Sub

    ''' <summary>
    ''' Same steps as updateHoleSimple, on a HoleCSink that carries the counter diameter and counter
    ''' angle instead of a counter depth.
    ''' </summary>
    Private Sub updateHoleCSink()
        Dim dblD As Double
        Dim strGasDim As String = ""
        Dim cHole As New HoleCSink
        '-----------------------------
        If ToggleGas.Checked Then
            strGasDim = Me.comboGasDim.SelectedItem
            If TabType.SelectedIndex = 0 Then
                dblD = getDiametroGasValue(strGasDim, ComboUOM.SelectedIndex)
            Else
                dblD = getDiametroFilettatoGasValue(strGasDim, ComboUOM.SelectedIndex)
            End If

            cHole.Code = strGasDim
        Else
            dblD = Val(Me.ComboSTDDim.Text.Replace(",", "."))
            cHole.Code = Me.ComboSTDDim.Text
        End If
        If ComboUOM.SelectedIndex = 0 Then
            cHole.IsImperial = False
        Else : cHole.IsImperial = True
        End If


        cHole.CalloutC = ToggleCalloutC.Checked
        cHole.CalloutD1 = ToggleCalloutD1.Checked
        cHole.CalloutH = ToggleCalloutH.Checked
        cHole.CalloutP = toggleCalloutP.Checked
        cHole.CalloutTD = ToggleCalloutTD.Checked

        cHole.CounterDiameter = Val(Me.ComboCounterDiameter.Text.Replace(",", "."))
        ' The angle is stored as typed, in degrees. ApplyChanges halves it only for its own
        ' cone-height calculation.
        cHole.CounterAngle = Val(Me.ComboCounterAngle.Text.Replace(",", "."))

        cHole.isThrough = ToggleThrough.Checked
        cHole.isTypeGAS = ToggleGas.Checked
        cHole.GASValue = strGasDim
        cHole.TaperAngle = 0
        If ToggleApplyTaper.Checked And ComboTaperAngle.Text <> "" Then cHole.TaperAngle = Val(Me.ComboTaperAngle.Text.Replace(",", "."))

        If Me.TabType.SelectedIndex = 1 Then
            cHole.isThread = True
            cHole.ThreadPitch = Val(Me.txtPitch.Text.Replace(",", "."))
            cHole.ThreadPerInch = CInt(Val(ComboPitch.SelectedItem))

            cHole.isCallout = ToggleCallout.Checked
            If cHole.isCallout Then
                cHole.Callout = txtCallout.Text
            Else : cHole.Callout = ""
            End If

            cHole.Diameter = dblD
            cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            cHole.BottomAngle = Val(Me.ComboBottomAngle.Text.Replace(",", "."))
            cHole.ThreadDepth = Val(Me.txtPitch.Text.Replace(",", "."))
            cHole.ThreadID = ComboPitch.SelectedIndex

            If cHole.isThrough Then
                cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                cHole.ThreadDepth = cHole.Depth
            Else
                cHole.ThreadDepth = Val(txtThreadDepth.Text.Replace(",", "."))
                cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                ' Same clamp of thread depth to hole depth as in the other builders.
                If cHole.ThreadDepth > cHole.Depth Then
                    cHole.ThreadDepth = cHole.Depth
                    txtThreadDepth.Text = ComboLength.Text
                End If
            End If
        Else
            cHole.isThread = False

            cHole.Diameter = dblD
            cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            cHole.BottomAngle = Val(Me.ComboBottomAngle.Text)

            ' ESSENDO UNA FORATURA NON FILETTATA TOLLERANZE ONLY
            cHole.HToll = 0
            If Me.ToggleToll.Checked Then
                cHole.HToll = getTollValue(dblD, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                cHole.TollID = ComboToll.SelectedIndex
            End If
            cHole.ApplyHoleColor = ToggleApplyColor.Checked
            cHole.HoleColor = ComboHoleColor.Color.A & ";" & ComboHoleColor.Color.R & ";" & ComboHoleColor.Color.G & ";" & ComboHoleColor.Color.B & ";" & ComboHoleColor.Color.Name
        End If

        ' Drill parts override the through flag and bottom angle here as well.
        If ToggleDrillParts.Checked Then
            cHole.isThrough = True
            cHole.BottomAngle = 0
        End If


        cHole.UpdateShape(Me.m_objShapeHole)

        cHole = Nothing
        '-----------------------------

    End Sub

    ''' <summary>
    ''' Same steps as updateHoleSimple, on a HoleCDrill that carries all three counter values:
    ''' diameter, depth and angle. This matches the counterdrill length in ApplyChanges, which adds
    ''' both the cone height and the counter depth.
    ''' </summary>
    Private Sub updateHoleCDrill()

        Dim dblD As Double
        Dim strGasDim As String = ""
        Dim cHole As New HoleCDrill
        '-----------------------------
        If ToggleGas.Checked Then
            strGasDim = Me.comboGasDim.SelectedItem
            If TabType.SelectedIndex = 0 Then
                dblD = getDiametroGasValue(strGasDim, ComboUOM.SelectedIndex)
            Else
                dblD = getDiametroFilettatoGasValue(strGasDim, ComboUOM.SelectedIndex)
            End If

            cHole.Code = strGasDim
        Else
            dblD = Val(Me.ComboSTDDim.Text.Replace(",", "."))
            cHole.Code = Me.ComboSTDDim.Text
        End If
        If ComboUOM.SelectedIndex = 0 Then
            cHole.IsImperial = False
        Else : cHole.IsImperial = True
        End If

        cHole.CalloutC = ToggleCalloutC.Checked
        cHole.CalloutD1 = ToggleCalloutD1.Checked
        cHole.CalloutH = ToggleCalloutH.Checked
        cHole.CalloutP = toggleCalloutP.Checked
        cHole.CalloutTD = ToggleCalloutTD.Checked

        cHole.CounterDiameter = Val(Me.ComboCounterDiameter.Text.Replace(",", "."))
        cHole.CounterDepth = Val(Me.ComboCounterDepth.Text.Replace(",", "."))

        cHole.CounterAngle = Val(Me.ComboCounterAngle.Text.Replace(",", "."))

        cHole.isThrough = ToggleThrough.Checked
        cHole.isTypeGAS = ToggleGas.Checked
        cHole.GASValue = strGasDim
        cHole.TaperAngle = 0
        If ToggleApplyTaper.Checked And ComboTaperAngle.Text <> "" Then cHole.TaperAngle = Val(Me.ComboTaperAngle.Text.Replace(",", "."))

        '-----------------------------------------------------------------------------
        If Me.TabType.SelectedIndex = 1 Then

            cHole.isThread = True
            cHole.ThreadPitch = Val(Me.txtPitch.Text.Replace(",", "."))
            cHole.ThreadPerInch = CInt(Val(ComboPitch.SelectedItem))

            cHole.isCallout = ToggleCallout.Checked
            If cHole.isCallout Then
                cHole.Callout = txtCallout.Text
            Else : cHole.Callout = ""
            End If

            cHole.Diameter = dblD
            cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            cHole.BottomAngle = Val(Me.ComboBottomAngle.Text.Replace(",", "."))
            cHole.ThreadDepth = Val(Me.txtPitch.Text.Replace(",", "."))
            cHole.ThreadID = ComboPitch.SelectedIndex

            If cHole.isThrough Then
                cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                cHole.ThreadDepth = cHole.Depth
            Else
                cHole.ThreadDepth = Val(txtThreadDepth.Text.Replace(",", "."))
                cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                ' Same clamp of thread depth to hole depth as in the other builders.
                If cHole.ThreadDepth > cHole.Depth Then
                    cHole.ThreadDepth = cHole.Depth
                    txtThreadDepth.Text = ComboLength.Text
                End If
            End If
        Else
            cHole.isThread = False

            cHole.Diameter = dblD
            cHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            cHole.BottomAngle = Val(Me.ComboBottomAngle.Text)

            ' ESSENDO UNA FORATURA NON FILETTATA TOLLERANZE ONLY
            cHole.HToll = 0
            If Me.ToggleToll.Checked Then
                cHole.HToll = getTollValue(dblD, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                cHole.TollID = ComboToll.SelectedIndex
            End If
            cHole.ApplyHoleColor = ToggleApplyColor.Checked
            cHole.HoleColor = ComboHoleColor.Color.A & ";" & ComboHoleColor.Color.R & ";" & ComboHoleColor.Color.G & ";" & ComboHoleColor.Color.B & ";" & ComboHoleColor.Color.Name
        End If

        ' Drill parts force a through hole with a flat bottom before the shape is updated.
        If ToggleDrillParts.Checked Then
            cHole.isThrough = True
            cHole.BottomAngle = 0
        End If


        cHole.UpdateShape(Me.m_objShapeHole)

        cHole = Nothing
        '----------------------------------------------------------------
    End Sub

#End Region

#End Region

End Class
