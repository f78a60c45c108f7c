' Dialog state is kept in the per-user settings store through the Visual Basic SaveSetting and
' GetSetting calls, with every key under one application name. The dialog position goes in a
' "Dialog" section and everything else in a "Holes" section. saveSettings writes the controls'
' state and getSettings reads the same keys back, so a key name changed on one side must change on
' the other. Check states are written as CInt (-1 or 0) or as Boolean text and read back with
' CBool, and numeric text is stored with dot decimals. initEditHoleSimple fills the same controls
' from an existing hole shape instead, and keeps m_bDontUpdateHole True while it does so.
Imports ZENLELIX.IPROGetICOpenDialogs
Imports Infragistics.Win
Imports System.Math
Imports ZENLELIX.IPROMain

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form


#Region "UTILS"


    ''' <summary>
    ''' Errors jump to the handler at the end, which only resets error handling. A write that fails
    ''' therefore ends the method there, and every later key keeps whatever value it last had in the
    ''' store.
    ''' </summary>
    Private Sub saveSettings()

        On Error GoTo ErrorHandler
        ' The position is kept in its own "Dialog" section, apart from the hole options.
        SaveSetting("IronPROXT-Holes", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-Holes", "Dialog", "Left", Me.Left)

        'Holes
        SaveSetting("IronPROXT-Holes", "Holes", "UOM", ComboUOM.SelectedIndex)

        ' The hole type is stored as "1" to "4" for simple, counterbore, countersink and
        ' counterdrill, the same codes getSettings maps back. If no option is checked, nothing is
        ' written and the previous type stays stored.
        If OptHoleSimple.Checked Then
            SaveSetting("IronPROXT-Holes", "Holes", "Type", "1")
        Else
            If OptHoleCBore.Checked Then
                SaveSetting("IronPROXT-Holes", "Holes", "Type", "2")
            Else
                If OptHoleCSink.Checked Then
                    SaveSetting("IronPROXT-Holes", "Holes", "Type", "3")
                Else
                    If OptHoleCDrill.Checked Then SaveSetting("IronPROXT-Holes", "Holes", "Type", "4")
                End If
            End If
        End If

        ' Tab index 1 is the threaded layout, as initEditHoleSimple and getSettings both treat it.
        SaveSetting("IronPROXT-Holes", "Holes", "Thread", TabType.SelectedIndex)
        ' CInt(True) is -1 and CInt(False) is 0, and CBool on the read side turns any non-zero
        ' text back into True.
        SaveSetting("IronPROXT-Holes", "Holes", "TypeGas", CInt(ToggleGas.Checked))
        ' Blank text is not written, so an empty field keeps the last stored size rather than
        ' erasing it.
        If ComboSTDDim.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "Misura", ComboSTDDim.Text)
        End If

        If comboGasDim.SelectedIndex >= 0 Then
            ' The selected item is stored as text, and getSettings restores it by an exact string
            ' match against the list. Its string form must therefore equal the listed text.
            SaveSetting("IronPROXT-Holes", "Holes", "MisuraGAS", comboGasDim.SelectedItem)
        End If
        ' Only the toggle state is written here. The tolerance value below is stored just when an
        ' item is selected.
        SaveSetting("IronPROXT-Holes", "Holes", "Toll", CInt(ToggleToll.Checked))
        If ComboToll.SelectedIndex >= 0 Then
            SaveSetting("IronPROXT-Holes", "Holes", "TollVal", ComboToll.SelectedItem)
        End If
        If ComboLength.Text <> "" Then
            ' This key name must match the one read in getSettings character for character.
            SaveSetting("IronPROXT-Holes", "Holes", "Lenght", ComboLength.Text)
        End If
        ' A through hole makes getSettings ignore the stored bottom angle and flat flag.
        SaveSetting("IronPROXT-Holes", "Holes", "Through", CInt(ToggleThrough.Checked))
        ' Text is read here, so a typed angle is stored as well as a picked one.
        If ComboBottomAngle.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "AngleEnd", ComboBottomAngle.Text)
        End If

        ' The flat-bottom flag is stored regardless of the through setting. getSettings reads it
        ' only for holes that are not through.
        SaveSetting("IronPROXT-Holes", "Holes", "FlatAngle", CInt(ToggleBottomFlat.Checked))
        SaveSetting("IronPROXT-Holes", "Holes", "DrillParts", CInt(ToggleDrillParts.Checked))
        If ComboCounterDiameter.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "DiamCbore", ComboCounterDiameter.Text)
        End If
        If ComboCounterDepth.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "LenCbore", ComboCounterDepth.Text)
        End If
        If ComboCounterAngle.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "AngCsink", ComboCounterAngle.Text)
        End If
        If txtThreadDepth.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "ThreadDepth", txtThreadDepth.Text)
        End If
        ' The pitch list position is stored as an index, while the pitch value itself goes in as
        ' text below.
        SaveSetting("IronPROXT-Holes", "Holes", "PitchID", ComboPitch.SelectedIndex)
        If txtPitch.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "Pitch", txtPitch.Text)
        End If
        ' Each callout toggle is stored as -1 or 0 and decides whether that item joins the
        ' callout.
        SaveSetting("IronPROXT-Holes", "Holes", "Callout", CInt(ToggleCallout.Checked))
        If txtCallout.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "CalloutString", txtCallout.Text)
        End If
        SaveSetting("IronPROXT-Holes", "Holes", "LenInCallout", CInt(ToggleCalloutH.Checked))
        SaveSetting("IronPROXT-Holes", "Holes", "LenBDInCallout", CInt(ToggleCalloutTD.Checked))
        SaveSetting("IronPROXT-Holes", "Holes", "PitchInCallout", CInt(toggleCalloutP.Checked))
        SaveSetting("IronPROXT-Holes", "Holes", "D1InCallout", CInt(ToggleCalloutD1.Checked))
        SaveSetting("IronPROXT-Holes", "Holes", "CInCallout", CInt(ToggleCalloutC.Checked))
        SaveSetting("IronPROXT-Holes", "Holes", "ApplyAngSformo", CInt(ToggleApplyTaper.Checked))

        If ComboTaperAngle.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "AngSformoValue", ComboTaperAngle.Text)
        End If
        SaveSetting("IronPROXT-Holes", "Holes", "SetC", CInt(ToggleSetC.Checked))
        ' CStr(True) gives "True" rather than -1, and CBool accepts both forms when reading.
        SaveSetting("IronPROXT-Holes", "Holes", "SetCBoreSTDAuto", CStr(ToggleLoadStandardAuto.Checked))

        ' The Boolean is passed straight in and stored as its text form, "True" or "False".
        SaveSetting("IronPROXT-Holes", "Holes", "ApplyColor", ToggleApplyColor.Checked)
        ' The colour is serialized as "A;R;G;B;Name", so opaque red becomes "255;255;0;0;Red".
        ' getSettings splits this on ";" to rebuild it.
        SaveSetting("IronPROXT-Holes", "Holes", "HoleColor", ComboHoleColor.Color.A & ";" & ComboHoleColor.Color.R & ";" & ComboHoleColor.Color.G & ";" & ComboHoleColor.Color.B & ";" & ComboHoleColor.Color.Name)

        On Error GoTo 0
        Exit Sub
ErrorHandler:
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' The order matters: the type, tab, gas and through states are set first because later
    ''' branches read ToggleThrough, ToggleGas and TabType. Any error skips every remaining step.
    ''' </summary>
    Private Sub getSettings()
        On Error GoTo ErrorHandler
        Dim strHoleColor As String
        ' The stored text is compared as a number against the codes saveSettings writes. Any other
        ' number falls back to the simple hole.
        Select Case GetSetting("IronPROXT-Holes", "Holes", "Type", CStr(1))
            Case 1
                OptHoleSimple.Checked = True
            Case 2
                OptHoleCBore.Checked = True
            Case 3
                OptHoleCSink.Checked = True
            Case 4
                OptHoleCDrill.Checked = True
            Case Else
                OptHoleSimple.Checked = True
        End Select
        TabType.SelectedIndex = CInt(GetSetting("IronPROXT-Holes", "Holes", "Thread", CStr(0)))
        ToggleGas.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "TypeGas", CStr(0)))
        ToggleThrough.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "Through", CStr(0)))
        ' A through hole takes the part length when one is known, so m_dblLungPartUOM 25.4567 at
        ' precision 2 gives "25.46". The bottom is forced flat at angle "0" whatever was saved.
        If ToggleThrough.Checked Then
            If m_dblLungPart > 0 Then
                ComboLength.Text = Math.Round(m_dblLungPartUOM, m_iPrecision).ToString.Replace(",", ".")
            Else
                ' Passing the current text as the default means a missing key leaves the field
                ' unchanged.
                ComboLength.Text = GetSetting("IronPROXT-Holes", "Holes", "Lenght", ComboLength.Text).Replace(",", ".")
            End If
            ComboBottomAngle.Text = "0"
            ToggleBottomFlat.Checked = True
        Else
            ComboLength.Text = GetSetting("IronPROXT-Holes", "Holes", "Lenght", ComboLength.Text).Replace(",", ".")
            ComboBottomAngle.Text = GetSetting("IronPROXT-Holes", "Holes", "AngleEnd", ComboBottomAngle.Text).Replace(",", ".")
            ToggleBottomFlat.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "FlatAngle", CStr(0)))
        End If
        ComboCounterDiameter.Text = GetSetting("IronPROXT-Holes", "Holes", "DiamCbore", ComboCounterDiameter.Text).Replace(",", ".")
        ComboCounterDepth.Text = GetSetting("IronPROXT-Holes", "Holes", "LenCbore", ComboCounterDepth.Text).Replace(",", ".")
        ComboCounterAngle.Text = GetSetting("IronPROXT-Holes", "Holes", "AngCsink", ComboCounterAngle.Text).Replace(",", ".")
        ComboSTDDim.Text = GetSetting("IronPROXT-Holes", "Holes", "Misura", ComboSTDDim.Text).Replace(",", ".")
        ' The gas size is restored only in gas mode. A stored size not found in the list leaves
        ' the selection as it was.
        If ToggleGas.Checked Then
            Dim strGas As String = GetSetting("IronPROXT-Holes", "Holes", "MisuraGAS", "").Replace(",", ".")
            Dim idx As Integer = comboGasDim.FindStringExact(strGas)
            If idx >= 0 Then
                comboGasDim.SelectedIndex = idx
            End If
        End If

        ' The tolerance value is reapplied only when the tolerance toggle comes back on, again by
        ' exact text match.
        ToggleToll.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "Toll", CStr(0)))
        If ToggleToll.Checked Then
            Dim strToll As String = GetSetting("IronPROXT-Holes", "Holes", "TollVal", "").Replace(",", ".")
            Dim idx As Integer = ComboToll.FindStringExact(strToll)
            If idx >= 0 Then
                ComboToll.SelectedIndex = idx
            End If
        End If

        ' The comma-to-dot replacement normalizes values stored under a comma-decimal culture, so
        ' "1,25" becomes "1.25".
        txtThreadDepth.Text = GetSetting("IronPROXT-Holes", "Holes", "ThreadDepth", txtThreadDepth.Text).Replace(",", ".")
        txtPitch.Text = GetSetting("IronPROXT-Holes", "Holes", "Pitch", txtPitch.Text).Replace(",", ".")

        ToggleCallout.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "Callout", CStr(0)))

        ' The callout string is free text, so it is restored without decimal normalization.
        txtCallout.Text = GetSetting("IronPROXT-Holes", "Holes", "CalloutString", "")

        ToggleCalloutH.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "LenInCallout", CStr(0)))
        ToggleCalloutTD.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "LenBDInCallout", CStr(0)))

        ToggleCalloutD1.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "D1InCallout", CStr(0)))
        ToggleCalloutC.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "CInCallout", CStr(0)))
        toggleCalloutP.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "PitchInCallout", CStr(0)))
        ToggleApplyTaper.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "ApplyAngSformo", CStr(0)))
        ComboTaperAngle.Text = GetSetting("IronPROXT-Holes", "Holes", "AngSformoValue", "").Replace(",", ".")
        ToggleSetC.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "SetC", CStr(0)))

        ' A blank size after loading falls back to the first list entry. With an empty list,
        ' setting index 0 raises an error that ends the method.
        If ComboSTDDim.Text = "" Then
            ComboSTDDim.SelectedIndex = 0
        End If

        If ComboLength.Text = "" Then
            ComboLength.SelectedIndex = 0
        End If


        'L'impostazione automatica del dettaglio di cbore
        ToggleLoadStandardAuto.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "SetCBoreSTDAuto", CStr(0)))

        'Colori dei fori
        ToggleApplyColor.Checked = CBool(GetSetting("IronPROXT-Holes", "Holes", "ApplyColor", CStr(0)))

        ' The default is empty, so a colour that was never saved leaves the picker at its current
        ' colour.
        strHoleColor = GetSetting("IronPROXT-Holes", "Holes", "HoleColor", "")

        If strHoleColor <> "" Then
            Dim sTemp() As String
            sTemp = Split(strHoleColor, ";")
            ' Val returns 0 for non-numeric text. A string with fewer than four parts raises an
            ' index error, and the handler then skips the tab-dependent disabling below.
            Dim A As Integer = Val(sTemp(0))
            Dim R As Integer = Val(sTemp(1))
            Dim G As Integer = Val(sTemp(2))
            Dim B As Integer = Val(sTemp(3))
            ' FromArgb accepts only 0 to 255 for each component. The name, when present, is shown
            ' as the picker text.
            ComboHoleColor.Color = Color.FromArgb(A, R, G, B)
            If sTemp.Length > 4 Then
                If sTemp(4) <> "" Then
                    ComboHoleColor.Text = sTemp(4)
                End If
            End If
        End If

        ' Colour options are disabled on the threaded tab, and initEditHoleSimple likewise applies
        ' colour only to plain holes.
        If TabType.SelectedIndex = 1 Then
            lblHoleColor.Enabled = False
            ComboHoleColor.Enabled = False
            ToggleApplyColor.Enabled = False
        End If

        On Error GoTo 0
        Exit Sub
ErrorHandler:
        On Error GoTo 0
    End Sub

#End Region




    ''' <summary>
    ''' GetHoleInformationsByShape fills objHole from m_objShapeHole. When it returns False, no
    ''' control is touched and only the flag is toggled.
    ''' </summary>
    Private Sub initEditHoleSimple()
        Dim objHole As New HoleSimple
        m_bDontUpdateHole = True
        Dim res As Boolean = objHole.GetHoleInformationsByShape(m_objShapeHole)


        If res Then
            ' UOM index 0 is metric and index 1 is imperial.
            If objHole.IsImperial Then
                ComboUOM.SelectedIndex = 1
            Else
                ComboUOM.SelectedIndex = 0
            End If

            OptHoleSimple.Checked = True
            ToggleThrough.Checked = objHole.isThrough

            ' Grouping is turned off and a comma decimal becomes a dot, matching the dot-only text
            ' written elsewhere.
            ComboLength.Text = FormatNumber(objHole.Depth, m_iPrecision, , , TriState.False).Replace(",", ".")


            ' A threaded hole selects the thread tab and restores size, depth, pitch and callout
            ' options. A plain hole instead restores diameter, tolerance and colour.
            If objHole.isThread Then
                TabType.SelectedIndex = 1
                ToggleGas.Checked = objHole.isTypeGAS

                If ToggleGas.Checked Then
                    Dim idx As Integer = comboGasDim.FindStringExact(objHole.Code)
                    If idx >= 0 Then
                        comboGasDim.SelectedIndex = idx
                    End If
                Else
                    ' When the hole carries no standard code, its diameter is used as the size
                    ' text.
                    If objHole.Code = "" Then
                        objHole.Code = objHole.Diameter
                    End If
                    ComboSTDDim.Text = objHole.Code
                End If
                txtThreadDepth.Text = FormatNumber(objHole.ThreadDepth, m_iPrecision, , , TriState.False).Replace(",", ".")

                If objHole.IsImperial = False Then

                    'Caricamento del passo
                    If Not ToggleGas.Checked Then
                        ' The metric pitch list is chosen by comparison. A pitch at or below the
                        ' value DataUtils returns for index 0 selects entry 0 and enables the
                        ' pitch callout. So a returned "1,5" (1.5) with pitch 1.25 picks entry 0,
                        ' while pitch 1.75 picks entry 1 with the callout cleared and disabled.
                        Dim stepfillet As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 0)
                        Dim stepfillet2 As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 1)
                        If objHole.ThreadPitch <= Val(stepfillet.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                            toggleCalloutP.Checked = True
                            toggleCalloutP.Enabled = True
                        Else
                            ComboPitch.SelectedIndex = 1
                            toggleCalloutP.Checked = False
                            toggleCalloutP.Enabled = False
                        End If
                    Else
                        ' In gas mode both outcomes leave the pitch callout checked and enabled,
                        ' and only the list entry differs.
                        Dim stepfillet As String = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)
                        Dim stepfillet2 As String = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)
                        If objHole.ThreadPitch <= Val(stepfillet.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                            toggleCalloutP.Checked = True
                            toggleCalloutP.Enabled = True
                        Else
                            ComboPitch.SelectedIndex = 1
                            toggleCalloutP.Checked = True
                            toggleCalloutP.Enabled = True
                        End If

                    End If
                    ' The exact pitch is shown as text with a dot decimal, independent of the list
                    ' choice.
                    txtPitch.Text = objHole.ThreadPitch.ToString.Replace(",", ".")
                Else

                    ' The threads-per-inch list is rebuilt for the current diameter before the
                    ' hole's value is matched. No match leaves the list selection unchanged.
                    DataUtils.populateComboTreadPerInches(Me.ComboPitch, Val(ComboSTDDim.Text.Replace(",", ".")))
                    Dim index As Integer = ComboPitch.FindStringExact(objHole.ThreadPerInch)

                    If index >= 0 Then
                        ComboPitch.SelectedIndex = index
                    End If
                    ' The imperial pitch is shown to 4 decimals using FormatNumber's default
                    ' grouping and culture.
                    txtPitch.Text = FormatNumber(objHole.ThreadPitch, 4)

                End If



                txtCallout.Text = objHole.Callout

                ' The callout toggle is only switched on here, never off, so an empty callout
                ' keeps its previous state.
                If objHole.Callout <> "" Then
                    ToggleCallout.Checked = True
                End If

                ToggleCalloutTD.Checked = objHole.CalloutTD
                ToggleCalloutH.Checked = objHole.CalloutH
                ToggleCalloutD1.Checked = objHole.CalloutD1
                ToggleCalloutC.Checked = objHole.CalloutC


            Else
                ' Plain holes use tab 0.
                TabType.SelectedIndex = 0
                'Fori normali
                ToggleGas.Checked = objHole.isTypeGAS

                If ToggleGas.Checked Then
                    Dim idx As Integer = comboGasDim.FindStringExact(objHole.Code)
                    If idx >= 0 Then
                        comboGasDim.SelectedIndex = idx
                    End If
                Else
                    ComboSTDDim.Text = objHole.Diameter.ToString.Replace(",", ".")
                End If


                If ComboToll.Items.Count > 0 Then

                    ' TollID is applied only if it is a valid index into the tolerance list. The
                    ' toggle turns on for a non-zero HToll.
                    If ComboToll.Items.Count > objHole.TollID Then
                        ComboToll.SelectedIndex = objHole.TollID
                    End If

                    If objHole.HToll <> 0 Then
                        ToggleToll.Checked = True
                    End If
                End If

                'Applicazione colore ai fori
                ToggleApplyColor.Checked = objHole.ApplyHoleColor
                ' The hole colour uses the same "A;R;G;B;Name" format that getSettings parses.
                If objHole.HoleColor <> "" Then
                    Dim sTemp() As String
                    sTemp = Split(objHole.HoleColor, ";")
                    Dim A As Integer = Val(sTemp(0))
                    Dim R As Integer = Val(sTemp(1))
                    Dim G As Integer = Val(sTemp(2))
                    Dim B As Integer = Val(sTemp(3))
                    ComboHoleColor.Color = Color.FromArgb(A, R, G, B)
                    If sTemp.Length > 4 Then
                        If sTemp(4) <> "" Then
                            ComboHoleColor.Text = sTemp(4)
                        End If
                    End If
                End If
            End If

            ComboTaperAngle.Text = objHole.TaperAngle.ToString.Replace(",", ".")

            ' A non-zero taper switches the taper toggle on, while zero leaves it as it was.
            If objHole.TaperAngle <> 0 Then
                ToggleApplyTaper.Checked = True
            End If

            ' A bottom angle of 0 means a flat bottom, and the angle box is disabled so no angle
            ' is entered.
            If objHole.BottomAngle = 0 Then
                ToggleBottomFlat.Checked = True
                ComboBottomAngle.Enabled = False
            Else
                ComboBottomAngle.Text = CStr(objHole.BottomAngle)
                ToggleBottomFlat.Checked = False
                ComboBottomAngle.Enabled = True
            End If
        End If

        ' The flag is cleared only after every control assignment, including when the shape
        ' yielded no data.
        objHole = Nothing
        m_bDontUpdateHole = False

    End Sub
End Class
