' Decides how much of the gear component must be refreshed after edits in the dialog, then runs
' the refresh for the selected gear type. GetUpdateMode compares the stored object for the current
' type (m_cSpur, m_cRack, m_cBevel, m_cSprocket or m_cPulley) with the dialog's controls. It
' returns 0 when nothing differs, 1 when a type, dimension or fast-mode setting differs, and 2
' when only the authored toggle, material, BOM text or custom data differ. updateComponent passes
' that level to the per-type update routine chosen by the selected tab. It then records the tab in
' m_iGearType, refreshes the BOM display and clears m_bUpdateComponent; these two fields carry
' state between calls.
Imports System
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports IronCAD
Imports IronCAD.Collection
Imports IronCAD.Constants
Imports IronCAD.Tables

Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Within each case the checks run in a fixed order and the first mismatch returns, so every
    ''' level-1 check comes before the level-2 checks. For example, if both the hub diameter and the
    ''' material changed, the result is 1, not 2.
    ''' </summary>
    Private Function GetUpdateMode() As Integer

        ' The flag forces level 1 whatever the field values are; updateComponent clears it once
        ' the update has run.
        If m_bUpdateComponent = True Then
            Return 1
        End If
        ' After a tab switch, the stored values belong to the previously built type, so comparing
        ' fields would be meaningless and level 1 is returned. Because of this, the Select below
        ' only runs when the selected tab equals m_iGearType.
        If Me.TabTypes.SelectedTab.Index <> Me.m_iGearType Then
            Return 1
        End If

        ' The case values match the tab indices used in updateComponent: 0 spur, 1 rack, 2 bevel,
        ' 3 sprocket, 4 pulley.
        Select Case m_iGearType
            Case 0
                ' spur
                ' check the tab components
                If Not m_cSpur.IDTypeComponent = Me.ComboSpurType.SelectedIndex Then
                    Return 1
                End If
                ' Val accepts only a period as the decimal separator and stops at the first other
                ' character, so commas are replaced first. For example, "12,5" becomes "12.5" and
                ' gives 12.5, while Val("12,5") would give 12 and differ from a stored 12.5. An
                ' empty box gives 0.
                If Not m_cSpur.AltezzaTotale = Val(Me.txtSpurA.Text.Replace(",", ".")) Then
                    Return 1
                End If
                If Not m_cSpur.DiametroMozzo = Val(Me.txtSpurDM.Text.Replace(",", ".")) Then
                    Return 1
                End If
                If Not m_cSpur.DiamForo = Val(Me.txtSpurD1.Text.Replace(",", ".")) Then
                    Return 1
                End If
                If Not m_cSpur.Lunghezza = Val(Me.txtSpurB.Text.Replace(",", ".")) Then
                    Return 1
                End If
                ' The transmission ratio is compared only while its text box is enabled; the text
                ' of a disabled box is ignored.
                If Me.txtSpurI.Enabled = True Then
                    If Not m_cSpur.RapportoTrasmissione = Val(Me.txtSpurI.Text.Replace(",", ".")) Then
                        Return 1
                    End If
                End If
                If Not Me.ToggleFastSpur.Checked = m_cSpur.FastMode Then
                    Return 1
                End If

                ' Every check from here down returns 2, so these run only after all level-1 values
                ' above have matched.
                If Not Me.ToggleAuthoredSpur.Checked = m_cSpur.AuthoredState Then
                    ' change the toggle only
                    Return 2
                End If

                If m_cSpur.Material <> Me.ComboSpurMaterial.SelectedItem Then
                    Return 2
                End If

                ' txtPN, txtDescr, txtBOMPrefix and ComboPNMode are shared by all gear types, so
                ' each case compares them with its own stored object.
                If m_cSpur.PartNumber <> Me.txtPN.Text Then
                    Return 2
                End If
                If m_cSpur.Description <> Me.txtDescr.Text Then
                    Return 2
                End If

                If m_cSpur.PrefixPartNumber <> Me.txtBOMPrefix.Text Then
                    Return 2
                End If

                If Not m_cSpur.PartNumberAuto = Me.ComboPNMode.SelectedIndex Then
                    Return 2
                End If

                ' check for the custom data
                Dim customData() As tCustomData = m_cSpur.CustomData
                ' A stored array of Nothing skips the custom data comparison entirely. Otherwise
                ' the loop walks the grid rows, and a row index past the end of the stored array
                ' counts as a change. For example, with 3 stored entries and 4 grid rows it
                ' returns 2 at ind = 3.
                If Not customData Is Nothing Then
                    For ind As Integer = 0 To Me.GridCustom.Rows.Count - 1
                        If ind >= customData.Length Then Return 2
                        ' Or does not short-circuit, so both the title cell and the value cell are
                        ' compared on every row.
                        If Me.GridCustom.Rows(ind).Cells(0).Value <> customData(ind).strTitle Or _
                            Me.GridCustom.Rows(ind).Cells(1).Value <> customData(ind).strValue Then
                            Return 2
                        End If
                    Next
                End If

            Case 1
                ' rack
                If Not m_cRack.IDTypeComponent = Me.ComboRackType.SelectedIndex Then
                    Return 1
                End If

                If Not Val(Me.txtRackB.Text.Replace(",", ".")) = m_cRack.Spessore Then
                    Return 1
                End If
                If Not Val(Me.txtRackHo.Text.Replace(",", ".")) = m_cRack.AltezzaPrimitiva Then
                    Return 1
                End If
                If Not Val(Me.txtRackA.Text.Replace(",", ".")) = m_cRack.Altezza Then
                    Return 1
                End If
                If Not Val(Me.txtRackHd.Text.Replace(",", ".")) = m_cRack.AltDente Then
                    Return 1
                End If
                If Not Val(Me.txtRackB.Text.Replace(",", ".")) = m_cRack.Spessore Then
                    Return 1
                End If
                If Not Val(Me.txtRackLength.Text.Replace(",", ".")) = m_cRack.Lunghezza Then
                    Return 1
                End If

                ' The fast-mode toggle counts as a level-1 change, the same as a dimension.
                If Not Me.ToggleFastRack.Checked = m_cRack.FastMode Then
                    Return 1
                End If


                ' A change to the authored toggle alone gives level 2 for the rack, as it does for
                ' every other type.
                If Not Me.ToggleAuthoredRack.Checked = m_cRack.AuthoredState Then      ' change the toggle only
                    Return 2
                End If


                If m_cRack.Material <> Me.ComboRackMaterial.SelectedItem Then
                    Return 2
                End If


                If m_cRack.PartNumber <> Me.txtPN.Text Then
                    Return 2
                End If
                If m_cRack.Description <> Me.txtDescr.Text Then
                    Return 2
                End If

                If m_cRack.PrefixPartNumber <> Me.txtBOMPrefix.Text Then
                    Return 2
                End If

                If Not m_cRack.PartNumberAuto = Me.ComboPNMode.SelectedIndex Then
                    Return 2
                End If


                ' check for the custom data
                Dim customData() As tCustomData = m_cRack.CustomData
                ' This uses the same custom data rule as the spur case: rows are matched by
                ' position, and extra grid rows count as a change.
                If Not customData Is Nothing Then
                    For ind As Integer = 0 To Me.GridCustom.Rows.Count - 1
                        If ind >= customData.Length Then Return 2
                        If Me.GridCustom.Rows(ind).Cells(0).Value <> customData(ind).strTitle Or _
                            Me.GridCustom.Rows(ind).Cells(1).Value <> customData(ind).strValue Then
                            Return 2
                        End If

                    Next

                End If

            Case 2
                ' bevel

                If Not m_cBevel.IDTypeComponent = Me.ComboBevelType.SelectedIndex Then
                    Return 1
                End If

                ' The tooth count is parsed with Val as a Double and compared numerically with
                ' NumeroDenti, so "20" and "20.0" are equal.
                If Not Val(Me.txtBevelZ.Text.Replace(",", ".")) = m_cBevel.NumeroDenti Then
                    Return 1
                End If
                If Not Val(Me.txtBevelDP.Text.Replace(",", ".")) = m_cBevel.DiamPrimitivo Then
                    Return 1
                End If

                If Not Val(Me.txtBevelDE.Text.Replace(",", ".")) = m_cBevel.DiamTesta Then
                    Return 1
                End If
                If Not Val(Me.txtBevelDM.Text.Replace(",", ".")) = m_cBevel.DiametroMozzo Then
                    Return 1
                End If

                If Not Val(Me.txtBevelD1.Text.Replace(",", ".")) = m_cBevel.DiamForo Then
                    Return 1
                End If

                If Not Val(Me.txtBevelLM.Text.Replace(",", ".")) = m_cBevel.AltezzaMozzo Then
                    Return 1
                End If

                If Not Val(Me.txtBevelA.Text.Replace(",", ".")) = m_cBevel.AltezzaTotale Then
                    Return 1
                End If
                If Not Val(Me.txtBevelF.Text.Replace(",", ".")) = m_cBevel.LarghezzaDentatura Then
                    Return 1
                End If

                If Not Me.ToggleFastBevel.Checked = m_cBevel.FastMode Then
                    Return 1
                End If

                ' Bevel level-2 checks begin here, in the same order as for the other types.
                If Not Me.ToggleAuthoredBevel.Checked = m_cBevel.AuthoredState Then      ' change the toggle only
                    Return 2
                End If

                If m_cBevel.Material <> Me.ComboBevelMaterial.SelectedItem Then
                    Return 2
                End If


                If m_cBevel.PartNumber <> Me.txtPN.Text Then
                    Return 2
                End If
                If m_cBevel.Description <> Me.txtDescr.Text Then
                    Return 2
                End If


                If m_cBevel.PrefixPartNumber <> Me.txtBOMPrefix.Text Then
                    Return 2
                End If

                If Not m_cBevel.PartNumberAuto = Me.ComboPNMode.SelectedIndex Then
                    Return 2
                End If


                ' check for the custom data
                Dim customData() As tCustomData = m_cBevel.CustomData
                ' This uses the same positional custom data comparison as the other cases.
                If Not customData Is Nothing Then
                    For ind As Integer = 0 To Me.GridCustom.Rows.Count - 1
                        If ind >= customData.Length Then Return 2
                        If Me.GridCustom.Rows(ind).Cells(0).Value <> customData(ind).strTitle Or _
                            Me.GridCustom.Rows(ind).Cells(1).Value <> customData(ind).strValue Then
                            Return 2
                        End If

                    Next

                End If

            Case 3
                ' SPROCKET

                If Not Val(Me.ComboSprocketZ.Text.Replace(",", ".")) = m_cSprocket.NumeroDenti Then
                    Return 1
                End If

                If Not Val(Me.txtSprocketDe.Text.Replace(",", ".")) = m_cSprocket.DiamEsterno Then
                    Return 1
                End If

                If Not Val(Me.txtSprocketDP.Text.Replace(",", ".")) = m_cSprocket.DiamPrimitivo Then
                    Return 1
                End If

                If Not Val(Me.txtSprocketDM.Text.Replace(",", ".")) = m_cSprocket.DiametroMozzo Then
                    Return 1
                End If

                If Not Val(Me.txtSprocketD1.Text.Replace(",", ".")) = m_cSprocket.DiametroForo Then
                    Return 1
                End If

                If Not Val(Me.txtSprocketB.Text.Replace(",", ".")) = m_cSprocket.LarghezzaDenteB1 Then
                    Return 1
                End If

                If Not Val(Me.txtSprocketA.Text.Replace(",", ".")) = m_cSprocket.LarghezzaTotale Then
                    Return 1
                End If

                If Not Val(Me.txtSprocketP.Text.Replace(",", ".")) = m_cSprocket.PassoCatena Then
                    Return 1
                End If
                If Not Val(Me.txtSprocketLi.Text.Replace(",", ".")) = m_cSprocket.LarghezzaCatena Then
                    Return 1
                End If

                If Not Val(Me.txtSprocketDr.Text.Replace(",", ".")) = m_cSprocket.DiametroRulloCatena Then
                    Return 1
                End If

                ' The sprocket model is compared by the selected index of ComboSprocketModel
                ' against the stored Type.
                If Not m_cSprocket.Type = Me.ComboSprocketModel.SelectedIndex Then
                    Return 1
                End If
                If Not Me.ToggleFastSprocket.Checked = m_cSprocket.FastMode Then
                    Return 1
                End If

                ' Sprocket level-2 checks start here.
                If Not Me.ToggleAuthoredSprocket.Checked = m_cSprocket.AuthoredState Then
                    ' change the toggle only
                    Return 2
                End If

                If m_cSprocket.Material <> Me.ComboSprocketMaterial.SelectedItem Then
                    Return 2
                End If

                If m_cSprocket.PartNumber <> Me.txtPN.Text Then
                    Return 2
                End If
                If m_cSprocket.Description <> Me.txtDescr.Text Then
                    Return 2
                End If

                If m_cSprocket.PrefixPartNumber <> Me.txtBOMPrefix.Text Then
                    Return 2
                End If

                If Not m_cSprocket.PartNumberAuto = Me.ComboPNMode.SelectedIndex Then
                    Return 2
                End If


                ' check for the custom data
                Dim customData() As tCustomData = m_cSprocket.CustomData
                ' This uses the same positional custom data comparison as the other cases.
                If Not customData Is Nothing Then
                    For ind As Integer = 0 To Me.GridCustom.Rows.Count - 1
                        If ind >= customData.Length Then Return 2
                        If Me.GridCustom.Rows(ind).Cells(0).Value <> customData(ind).strTitle Or _
                            Me.GridCustom.Rows(ind).Cells(1).Value <> customData(ind).strValue Then
                            Return 2
                        End If

                    Next

                End If

            Case 4
                ' puleggia
                If Not Val(Me.txtPulleyDP.Text.Replace(",", ".")) = m_cPulley.DiamPrimitivo Then
                    Return 1
                End If
                If Not Val(Me.txtPulleyDE.Text.Replace(",", ".")) = m_cPulley.DiamEsterno Then
                    Return 1
                End If

                If Not Val(Me.txtPulleyDF.Text.Replace(",", ".")) = m_cPulley.DiametroFlangia Then
                    Return 1
                End If

                If Not Val(Me.txtPulleyDM.Text.Replace(",", ".")) = m_cPulley.DiametroMozzo Then
                    Return 1
                End If
                If Not Val(Me.txtPulleyD.Text.Replace(",", ".")) = m_cPulley.DiametroForo Then
                    Return 1
                End If

                If Not Val(Me.txtPulleyF.Text.Replace(",", ".")) = m_cPulley.LarghezzaPuleggia Then
                    Return 1
                End If

                If Not Val(Me.txtPulleyL.Text.Replace(",", ".")) = m_cPulley.LarghezzaTotale Then
                    Return 1
                End If

                ' The flange count is passed to Val without the comma replacement used for the
                ' other fields.
                If Not Val(Me.txtPulleyNF.Text) = m_cPulley.NumeroFlangia Then
                    Return 1
                End If

                If Not m_cPulley.IDTypeComponent = Me.ComboPulleyType.SelectedIndex Then
                    Return 1
                End If
                If Not Me.ToggleFastPulley.Checked = m_cPulley.FastMode Then
                    Return 1
                End If

                ' Pulley level-2 checks start here.
                If Not Me.ToggleAuthoredPulley.Checked = m_cPulley.AuthoredState Then
                    ' change the toggle only
                    Return 2
                End If

                If m_cPulley.Material <> Me.ComboPulleyMaterial.SelectedItem Then
                    Return 2
                End If

                If m_cPulley.PartNumber <> Me.txtPN.Text Then
                    Return 2
                End If
                If m_cPulley.Description <> Me.txtDescr.Text Then
                    Return 2
                End If

                If m_cPulley.PrefixPartNumber <> Me.txtBOMPrefix.Text Then
                    Return 2
                End If

                If Not m_cPulley.PartNumberAuto = Me.ComboPNMode.SelectedIndex Then
                    Return 2
                End If


                ' check for the custom data
                Dim customData() As tCustomData = m_cPulley.CustomData
                ' This uses the same positional custom data comparison as the other cases.
                If Not customData Is Nothing Then
                    For ind As Integer = 0 To Me.GridCustom.Rows.Count - 1
                        If ind >= customData.Length Then Return 2
                        If Me.GridCustom.Rows(ind).Cells(0).Value <> customData(ind).strTitle Or _
                            Me.GridCustom.Rows(ind).Cells(1).Value <> customData(ind).strValue Then
                            Return 2
                        End If

                    Next

                End If

        End Select

        ' Reached when every check for the current type matched. It is also reached when
        ' m_iGearType is outside 0 to 4, since no case then applies.
        Return 0
    End Function

    ''' <summary>
    ''' Runs the refresh at the level chosen by GetUpdateMode and keeps the shared state consistent
    ''' for the next call.
    ''' </summary>
    Private Sub updateComponent()
        Dim upMode As Integer = GetUpdateMode()
        ' Level 0 exits before anything else, so m_iGearType, the BOM display and
        ' m_bUpdateComponent all stay untouched.
        If upMode = 0 Then Exit Sub

        ' The dispatch uses the selected tab rather than m_iGearType, so after a tab switch, which
        ' forces level 1, the new type's routine receives that level.
        Select Case Me.TabTypes.SelectedTab.Index
            Case 0
                UpdateSpur(upMode)
            Case 1
                UpdateRack(upMode)
            Case 2
                UpdateBevel(upMode)
            Case 3
                UpdateSprocket(upMode)
            Case 4
                UpdatePulley(upMode)
        End Select

        ' This must follow the update so that the next GetUpdateMode call compares the tab against
        ' the type just built. Without it, every later call would see a tab mismatch and return 1.
        Me.m_iGearType = Me.TabTypes.SelectedTab.Index

        ' update the BOM informations (description and part number)
        ShowBOMInformations()
        ' Clearing the flag ends the forced level 1. Otherwise the next call would return 1 even
        ' with no edits.
        Me.m_bUpdateComponent = False
    End Sub


End Class
