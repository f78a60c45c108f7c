' The partial dialog keeps hole sizes consistent with the chosen unit of measure and fills
' counterbore or countersink sizes from standard tables. A unit change repopulates every dimension
' combo through DataUtils, reconverts the part length and shows or hides the metric-only controls.
' The load-settings button fetches a standard diameter and depth, then recalculates the dependent
' counter dimension. Unit index 0 is taken as millimetres and any other index as inches.
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors
Imports IronCAD.ReferenceCounted

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

    Private Sub btnLoadSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadSettings.Click
        LoadCBoreSettings()
    End Sub

    Private Sub LoadCBoreSettings()
        Try
            Dim dblDiam As Double = 0.0#
            Dim dblDepth As Double = 0.0#

            ' Val stops at a comma, so "6,5" would read as 6; replacing the comma first gives 6.5.
            ' When the lookup returns True, dblDiam and dblDepth hold the standard values.
            If DataUtils.getIncassoValue(Val(ComboSTDDim.Text.Replace(",", ".")), dblDiam, dblDepth, OptHoleCSink.Checked, ComboUOM.SelectedIndex) = True Then
                ComboCounterDiameter.Text = dblDiam.ToString.Replace(",", ".")
                ' Only a counterbore takes the looked-up depth; the other hole types get a
                ' diameter and then a derived value below.
                If OptHoleCBore.Checked = True Then ComboCounterDepth.Text = dblDepth.ToString.Replace(",", ".")
                ' inserito il 10-09-2008 per default.
                ErrCBore.SetError(ComboCounterDiameter, "")
                ErrCBore.SetError(ComboCounterDepth, "")
                ' For counter-drill or countersink, the other dimension is recalculated from the
                ' one just set: the diameter when ToggleSetC is enabled and checked, otherwise the
                ' depth.
                If OptHoleCDrill.Checked = True Or OptHoleCSink.Checked = True Then
                    If ToggleSetC.Enabled = True Then
                        If ToggleSetC.Checked = True Then
                            CalcCounterDiam()
                        Else
                            CalcCounterDepth()
                        End If
                    Else
                        CalcCounterDepth()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ComboUOM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboUOM.SelectedIndexChanged
        Try
            ' Tab index 1 takes the thread diameter list; every other tab takes plain hole
            ' diameters.
            If TabType.SelectedIndex = 1 Then DataUtils.populateThreadDiameterCombo(Me.ComboSTDDim, ComboUOM.SelectedIndex) Else DataUtils.populateDiameterCombo(Me.ComboSTDDim, ComboUOM.SelectedIndex)
            DataUtils.populateLenghtCombo(Me.ComboLength, ComboUOM.SelectedIndex)
            DataUtils.populateDiameterGas(Me.comboGasDim, ComboUOM.SelectedIndex)
            DataUtils.populateCBoreDiam(Me.ComboCounterDiameter, OptHoleCSink.Checked, ComboUOM.SelectedIndex)
            DataUtils.populateCBoreLen(Me.ComboCounterDepth, ComboUOM.SelectedIndex)
            DataUtils.populateComboSettings(Me.ComboSettings, ComboUOM.SelectedIndex)
            DataUtils.getTollLabels(Me.ComboToll, ComboUOM.SelectedIndex)
            ' The first tolerance is selected only when the list has items, because setting index
            ' 0 on an empty combo throws.
            If ComboToll.Items.Count > 0 Then Me.ComboToll.SelectedIndex = 0


            ' The part length must be reconverted before it is written, so a through hole shows
            ' the full length in the new unit, rounded to m_iPrecision.
            ConvertLenPartToUOM()
            If ToggleThrough.Checked = True Then ComboLength.Text = Math.Round(m_dblLungPartUOM, m_iPrecision).ToString.Replace(",", ".")

            ' gestione dell'utilizzo dei preferiti.
            If ComboUOM.SelectedIndex = 0 Then
                'apri i preferiti
                ToggleLoadStandardAuto.Visible = True
                ToggleLoadStandardAuto.Enabled = True
                btnLoadSettings.Visible = True
                ToggleGas.Visible = True
                lblDiam.Visible = True
                ' The pitch list is rebuilt as fine then coarse, and index 1 selects coarse.
                ComboPitch.Items.Clear()
                ComboPitch.Items.Add(My.Resources.MSG_FinePitch)
                ComboPitch.Items.Add(My.Resources.MSG_ThickPitch)
                ComboPitch.SelectedIndex = 1
                ' gestione filetto UNC per pollici
                toggleCalloutP.Checked = False
                toggleCalloutP.Enabled = False
                lblThreadPerInch.Visible = False
            Else
                If TabType.SelectedIndex = 1 Then lblThreadPerInch.Visible = True
                'chiudi i preferiti
                ToggleLoadStandardAuto.Visible = False
                ToggleLoadStandardAuto.Enabled = False
                ToggleLoadStandardAuto.Checked = False
                ToggleGas.Visible = False
                ToggleGas.Checked = False
                btnLoadSettings.Visible = False
                lblDiam.Visible = False

                ' gestione filetto UNC per pollici

                toggleCalloutP.Enabled = True
                ' Revalidates the current standard diameter for the new unit and clears the error
                ' marks left on the counter fields.
                ComboSTDDim_Validating(ComboSTDDim, New CancelEventArgs)
                ErrCBore.SetError(ComboCounterDiameter, "")
                ErrCBore.SetError(ComboCounterDepth, "")
                ErrCBore.SetError(ComboCounterAngle, "")

            End If
            ' The first standard dimension is selected after repopulation; if the list is empty,
            ' the error is swallowed by the catch.
            ComboSTDDim.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Converts m_dblLungPart from the document length unit of m_objPage into millimetres or inches
    ''' and caches it in m_dblLungPartUOM. If conversion fails, the previous cached value stays.
    ''' </summary>
    Private Sub ConvertLenPartToUOM()
        Try
            Dim utils As New ICAOCommon.UnitUtils
            If ComboUOM.SelectedIndex = 0 Then
                m_dblLungPartUOM = utils.ConvertUnits(Me.m_objPage, m_dblLungPart, ICAOCommon.UnitUtils.ICUnit.Length, ICAOCommon.UnitUtils.ICUnit.Millimeter)
            Else
                m_dblLungPartUOM = utils.ConvertUnits(Me.m_objPage, m_dblLungPart, ICAOCommon.UnitUtils.ICUnit.Length, ICAOCommon.UnitUtils.ICUnit.Inch)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike ConvertLenPartToUOM, the source here is millimetres, so metric mode is an identity
    ''' conversion. It has no Try, so errors reach the caller.
    ''' </summary>
    Private Function ConvertValToUOM(ByVal dVal As Double) As Double
        Dim utils As New ICAOCommon.UnitUtils
        If ComboUOM.SelectedIndex = 0 Then
            Return utils.ConvertUnits(Me.m_objPage, dVal, ICAOCommon.UnitUtils.ICUnit.Millimeter, ICAOCommon.UnitUtils.ICUnit.Millimeter)
        Else
            Return utils.ConvertUnits(Me.m_objPage, dVal, ICAOCommon.UnitUtils.ICUnit.Millimeter, ICAOCommon.UnitUtils.ICUnit.Inch)
        End If
    End Function

    ''' <summary>
    ''' The color label and combo are usable only while the apply-color toggle is checked.
    ''' </summary>
    Private Sub ToggleApplyColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleApplyColor.CheckedChanged
        ' visibilità dei controlli
        lblHoleColor.Enabled = ToggleApplyColor.Checked
        ComboHoleColor.Enabled = ToggleApplyColor.Checked
    End Sub

End Class
