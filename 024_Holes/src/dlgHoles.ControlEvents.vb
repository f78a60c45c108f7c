Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree

Partial Public Class dlgHoles
	Inherits System.Windows.Forms.Form

#Region "OPTIONS ANIMATION"

	''' <summary>
	''' Both branches re-run the same counter validation after the tolerance changes. Only the
	''' ComboToll visibility differs between them. The Validating handlers ignore sender, so passing
	''' ComboCounterDiameter to the depth handler has no effect on the result.
	''' </summary>
	Private Sub ToggleToll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleToll.CheckedChanged
		If (ToggleToll.Checked = False) Then
			Call setComboTollVisibility(False)

			' aggiorno i valori del diametro del controforo
			If ToggleSetC.Enabled = True Then
				If ToggleSetC.Checked = True Then
					Call ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
				Else
					Call ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
				End If
			End If
		Else
			Call setComboTollVisibility(True)

			' aggiorno i valori del diametro del controforo
			If ToggleSetC.Enabled = True Then
				If ToggleSetC.Checked = True Then
					Call ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
				Else
					Call ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
				End If
			End If
		End If

		UpdateLabelRealDiameter()
	End Sub

	Private Sub setComboTollVisibility(ByVal bflag As Boolean)
		If (bflag = False) Then
			ComboToll.Visible = False
		Else
			ComboToll.Visible = True
		End If
	End Sub

	Private Sub ToggleApplyTaper_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleApplyTaper.CheckedChanged
		lblTaperAngle.Enabled = ToggleApplyTaper.Checked
		lblG.Enabled = ToggleApplyTaper.Checked
		ComboTaperAngle.Enabled = ToggleApplyTaper.Checked
	End Sub


#End Region

#Region "SECTION CALLOUT"


	Private Sub ToggleCallout_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleCallout.CheckedChanged
		If (ToggleCallout.Checked = True) Then
			txtCallout.Enabled = True
			' The callout is rebuilt whenever it is switched on. Switching it off clears the text
			' so no stale callout remains.
			txtCallout.Text = elaborateCalloutString()
		Else
			txtCallout.Enabled = False
			txtCallout.Text = ""
		End If
	End Sub


	' cambiato tipo di options selezionati
	Private Sub toggleCalloutOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toggleCalloutP.CheckedChanged, ToggleCalloutTD.CheckedChanged, ToggleCalloutC.CheckedChanged, ToggleCalloutD1.CheckedChanged, ToggleCalloutH.CheckedChanged
		' Ignore the toggles while the form is loading, since their values are being set
		' programmatically.
		If m_bOnInit = True Then Exit Sub

		' non devo fare niente
		If (ToggleCallout.Checked = False) Then Exit Sub

		txtCallout.Text = elaborateCalloutString()
	End Sub


#End Region

#Region "APPLY UPGRADE MODIF"

#Region "CONTROFORO"

	Private Sub ComboCounterDiameter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCounterDiameter.SelectedIndexChanged
		Call ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
	End Sub

	Private Sub ComboCounterDiameter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCounterDiameter.TextChanged
	End Sub

	Private Sub ComboCounterDiameter_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboCounterDiameter.Validating
		Dim dblCounterDepth As Double
		Dim dblLenght As Double

		' Plain holes have no counter values to check.
		If (OptHoleSimple.Checked = True) Then Exit Sub

		' Modifica posizione controforo anche lo stesso quando cambio il diametro (valori possibili verificare)
		dblCounterDepth = Val(ComboCounterDepth.Text.Replace(",", "."))
		' solo se è già caricato il valore del contro foro (ultimi controlli da effettuare)
		If (dblCounterDepth > 0) Then
			dblLenght = Val(ComboLength.Text.Replace(",", "."))
			' A counter depth that reaches the hole length doubles the length. For example, depth
			' 6 and length 5 gives length 12.
			If (dblCounterDepth >= dblLenght) Then
				ComboLength.Text = (dblCounterDepth * 2)
			End If
		End If
		If (OptHoleCDrill.Checked = True) Or (OptHoleCSink.Checked = True) Then
			If Me.ToggleSetC.Enabled = True Then
				If Me.ToggleSetC.Checked = True Then
					Call CalcCounterDiam()
				Else
					Call CalcCounterDepth()
				End If
			Else ' se la tecnica è bottom non faccio il reverse
				Call CalcCounterDepth()
			End If
		End If
		' aggiorno la callout del foro
		If (ToggleCallout.Checked = True) Then
			txtCallout.Text = elaborateCalloutString()
		End If
	End Sub

	Private Sub ComboCounterDepth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCounterDepth.SelectedIndexChanged
		Call ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
	End Sub

	''' <summary>
	''' Validates on every keystroke, so errors show while typing.
	''' </summary>
	Private Sub ComboCounterDepth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCounterDepth.TextChanged
		Call ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
	End Sub

	''' <summary>
	''' Also runs on every keystroke through TextChanged. It exits while there is no hole shape or
	''' during startup. A zero or depth-too-large error blocks Apply/OK only for counterbore and
	''' counterdrill. Countersink gets the error icon but keeps its buttons.
	''' </summary>
	Private Sub ComboCounterDepth_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboCounterDepth.Validating
		Dim dblLenght As Double
		Dim dblCounterDepth As Double
		If (m_objShapeHole Is Nothing) Then Exit Sub
		If (m_bOnStartup = True) Then Exit Sub

		dblCounterDepth = Val(ComboCounterDepth.Text.Replace(",", "."))
		' solo se è già caricato il valore del contro foro (ultimi controlli da effettuare)
		If (dblCounterDepth > 0) Then
			dblLenght = Val(ComboLength.Text.Replace(",", "."))
			If (dblCounterDepth >= dblLenght) Then
				' gestione errore
				Call ErrorProvider.SetError(Me.ComboCounterDepth, My.Resources.MSG_CounterDeptGreatherThanDepth)
				If (OptHoleCBore.Checked = True) Or (OptHoleCDrill.Checked = True) Then
					Me.StatusLabel.Text = My.Resources.MSG_CounterDeptGreatherThanDepth
					Me.btnApply.Enabled = False : Me.btnOk.Enabled = False
				End If
			Else

				If (OptHoleCBore.Checked) Then
					If (Val(txtThreadDepth.Text.Replace(",", ".")) <= Val(ComboCounterDepth.Text.Replace(",", "."))) Then
						' For a counterbore, the thread must start below the counter depth. For
						' example, counter depth 4 and thread depth 3 gives 5.
						txtThreadDepth.Text = Val(ComboCounterDepth.Text.Replace(",", ".")) + 1
					End If
				End If

				' se tutto e' ok resetto gli errori
				Call ErrorProvider.SetError(Me.ComboCounterDepth, "")
				Me.btnApply.Enabled = True : Me.btnOk.Enabled = True
				Me.StatusLabel.Text = ""

				If (OptHoleCSink.Checked = True) Then
					' faccio update solo se la tecnica non è bottom
					If Me.ToggleSetC.Enabled = True Then
						' With ToggleSetC checked, CalcCounterDiam is called. Otherwise
						' CalcCounterDepth is called. When ToggleSetC is disabled, only
						' CalcCounterDepth runs.
						If Me.ToggleSetC.Checked = True Then
							Call CalcCounterDiam()
						Else
							Call CalcCounterDepth()
						End If
					Else ' se la tecnica è bottom non faccio il reverse
						Call CalcCounterDepth()
					End If

				End If
				' aggiorno la callout del foro
				If (Me.ToggleCallout.Checked = True) Then
					Me.txtCallout.Text = Me.elaborateCalloutString()
				End If
			End If
		Else
			If (OptHoleCBore.Checked = True) Or (OptHoleCDrill.Checked = True) Then
				Call ErrorProvider.SetError(Me.ComboCounterDepth, My.Resources.MSG_ValueMustBeGreatherThanZero)
				Me.StatusLabel.Text = My.Resources.MSG_ValueMustBeGreatherThanZero
				Me.btnApply.Enabled = False : Me.btnOk.Enabled = False
			End If
		End If
	End Sub

#End Region

#Region "BOX PITCH"

	Private Sub ComboPitch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPitch.SelectedIndexChanged
		Dim dblValue As Double
		Dim dblValue2 As Double

		If (m_bOnInit = True) Then Exit Sub

		If (ComboUOM.SelectedIndex = 0) Then
			If (ToggleGas.Checked = False) Then
				' The metric pitch comes from the table by standard dimension and pitch index. The
				' counter values are then re-validated, since they depend on the pitch.
				txtPitch.Text = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), ComboPitch.SelectedIndex)
				If Me.ToggleSetC.Enabled = True Then
					If Me.ToggleSetC.Checked = True Then
						Call ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
					Else
						Call ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
					End If
				End If
				' modifica per il metrico
				' quando cambio l'unità di misura da mm --> pollici cambio la modalità di visualizzazione del pitch
				' qui faccio il ciclo per riconvertire il valore del pitch dal valore effettivo a quello di visualizzazione.
				' viene valutato il valore inserito rapportato all'unità di misura espresso in popp (che attualmente può essere solo inch o mm

				UpdateLabelRealDiameter()
			Else
				' ricava il valore del pitch dal Gas => funzione speciale di ricerca
				txtPitch.Text = DataUtils.getPassoFilettoGasValue(comboGasDim.SelectedItem.ToString(), ComboPitch.SelectedIndex)
				' in questo caso il diametro reale lo calcolo con il pasos fileto gas ed il diametro standard che rappresenta l'esterno
				' calcolo il diametro interno in seguito a questa modifica
				dblValue = 0
				If (TabType.SelectedIndex = 1) Then
					dblValue = DataUtils.getDiametroFilettatoGasValue(comboGasDim.SelectedItem.ToString(), ComboUOM.SelectedIndex)
				Else
					dblValue = DataUtils.getDiametroGasValue(comboGasDim.SelectedItem.ToString(), ComboUOM.SelectedIndex)
				End If
				' aggiorno il diametro reale
				dblValue2 = Val(txtPitch.Text.Replace(",", "."))
				' For gas threads the real diameter is the gas diameter minus the pitch. The
				' threaded tab uses the threaded gas diameter. For example, 20 and pitch 1.5 show
				' 18.5.
				dblValue = dblValue - dblValue2
				lblDReal.Text = dblValue
			End If
			' aggiunto controllo custom per bloccare la visibilita' delle lettere del pasos
			' se la selezione e' diversa dagli incassi standard
			If (ComboPitch.SelectedIndex = 0) Then
				toggleCalloutP.Checked = True
				' comodità di progettazione
				toggleCalloutP.Enabled = True
			Else
				toggleCalloutP.Checked = False
				' bloccato per evitare distrazione sulla callout
				toggleCalloutP.Enabled = False
			End If
		Else
			' attivo la callout nella modalità pollici
			toggleCalloutP.Enabled = True
			' ---> aggiorno il pitch nella modalità pollici
			' x trasformare il valore in pitch x pollici moltiplicare 1 fratto il valore di pitch selezionato in rapporto, ricordando che già il valore è espresso in valore pitch - 1 / valore perchè la combo è già compilata per 1/19, ecc...
			Try
				' In inch mode the combo holds threads per inch, so the pitch is 1/TPI rounded to
				' 4 places. For example, 20 gives 0.05 and 13 gives 0.0769. Any failure leaves
				' txtPitch as it was.
				txtPitch.Text = Math.Round((1 / Val(ComboPitch.SelectedItem)), 4).ToString
			Catch ex As Exception
			End Try
			UpdateLabelRealDiameter()
		End If

		If ToggleCallout.Checked = True Then
			txtCallout.Text = elaborateCalloutString()
		End If

	End Sub

	Private Sub comboGasDim_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles comboGasDim.SelectedIndexChanged
		' recupera il numero di millimetri
		' trasforma il valore di conversione
		' mostra il valore in mm
		' valore in conversione
		Dim dblValueConv As Double
		If (m_bOnInit = True) Then Exit Sub

		comboGasDim.Text = Trim(comboGasDim.SelectedItem)

		' devo aggiornare in base all'UOM

		If (TabType.SelectedIndex = 1) Then
			' genera il valore di pasos fileto gas -> richiamo la funzione di valore
			txtPitch.Text = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, ComboPitch.SelectedIndex)
			' se attiva la callout aggiorno
			If (ToggleCallout.Checked = True) Then
				txtCallout.Text = elaborateCalloutString()
			End If
		End If

		dblValueConv = 0
		' in questo caso il diametro reale lo calcolo con il pasos fileto gas ed il diametro standard che rappresenta l'esterno
		' calcolo il diametro interno in seguito a questa modifica
		If (TabType.SelectedIndex = 1) Then
			dblValueConv = DataUtils.getDiametroFilettatoGasValue(comboGasDim.SelectedItem.ToString(), ComboUOM.SelectedIndex)
		Else
			dblValueConv = DataUtils.getDiametroGasValue(comboGasDim.SelectedItem.ToString(), ComboUOM.SelectedIndex)
		End If

		' aggiorno il diametro reale
		dblValueConv = dblValueConv - Val(txtPitch.Text.Replace(",", "."))
		lblDReal.Text = dblValueConv


	End Sub

#End Region

#Region "COMBO STD DIM"

	Private Sub ComboSTDDim_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSTDDim.SelectedIndexChanged
		If (m_bOnInit = True) Then Exit Sub
		' The validation is called directly, so selecting from the list takes effect without
		' leaving the control.
		ComboSTDDim.Text = ComboSTDDim.SelectedItem.ToString.Trim
		Call ComboSTDDim_Validating(ComboSTDDim, New System.ComponentModel.CancelEventArgs)
		Call ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
		' The length that check may have doubled is set against the counter depth again.
		Call ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
	End Sub

	''' <summary>
	''' Skipped during init. In mm mode the pitch is refreshed only on the threaded tab. In inch
	''' mode the TPI list is rebuilt for the new dimension and its first entry is selected.
	''' </summary>
	Private Sub ComboSTDDim_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboSTDDim.Validating
		Dim dblIncassoDiam As Double
		Dim dblIncassoDepth As Double
		Dim dblSelectedValue As Double
		If (m_bOnInit = True) Then Exit Sub

		dblSelectedValue = Val(ComboSTDDim.Text.Replace(",", "."))
		If (dblSelectedValue > 0) Then

			dblIncassoDiam = 0 : dblIncassoDepth = 0

			' stampo il valore del pitch corrispondente
			If (ComboUOM.SelectedIndex = 0) Then ' mm
				If (TabType.SelectedIndex = 1) Then
					txtPitch.Text = DataUtils.getPassoFilettoValue(dblSelectedValue, ComboPitch.SelectedIndex)
				End If


				' With automatic standards the counterbore settings are reloaded. Otherwise the
				' current values are only compared against the table below.
				If (ToggleLoadStandardAuto.Checked = True) Then
					Call LoadCBoreSettings()
				Else

					ErrCBore.SetError(ComboCounterDiameter, "")
					ErrCBore.SetError(ComboCounterDepth, "")

					' SE CAMBIA L'INCASSO RICARICO I DATI DEL CONTRO FORO
					If DataUtils.getIncassoValue(dblSelectedValue, dblIncassoDiam, dblIncassoDepth, Me.OptHoleCSink.Checked, ComboUOM.SelectedIndex) = True Then
						If Not dblIncassoDiam = Val(ComboCounterDiameter.Text.Replace(",", ".")) Then
							' segnala diametro differente
							Call ErrCBore.SetError(ComboCounterDiameter, "Value Not Standard")
						End If

						If Not dblIncassoDepth = Val(ComboCounterDepth.Text.Replace(",", ".")) Then
							' segnala controforo non corrispondente
							Call ErrCBore.SetError(ComboCounterDepth, "Value Not Standard")
						End If
					End If
				End If


				' NOTIFICA RESET NORMALE
				Me.ErrorProvider.SetError(Me.ComboSTDDim, "")
				Me.btnApply.Enabled = True : Me.btnOk.Enabled = True

				If Me.ToggleSetC.Enabled = True Then
					If Me.ToggleSetC.Checked = True Then
						Call ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
					Else
						Call ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
					End If
				End If
			Else ' ComboUOM.SelectedIndex <> 0   pollici
				' Inch sizes have their own list of threads per inch, so the pitch list depends on
				' the selected dimension.
				DataUtils.populateComboTreadPerInches(ComboPitch, Val(ComboSTDDim.Text.Replace(",", ".")))
				If ComboPitch.Items.Count > 0 Then
					ComboPitch.SelectedIndex = 0
				End If
				' aggiorno i valori del pitch
				' modifica per il metrico
				' quando cambio l'unità di misura da mm --> pollici cambio la modalità di visualizzazione del pitch
				' qui faccio il ciclo per riconvertire il valore del pitch dal valore effettivo a quello di visualizzazione.
				' viene valutato il valore inserito rapportato all'unità di misura espresso in popp (che attualmente può essere solo inch o mm
				Try
					If ComboPitch.SelectedItem IsNot Nothing Then txtPitch.Text = Math.Round((1 / Val(ComboPitch.SelectedItem)), 4).ToString
				Catch ex As Exception
				End Try

			End If
			' se attiva la callout aggiorno
			If ToggleCallout.Checked = True Then
				txtCallout.Text = elaborateCalloutString()
			End If
			UpdateLabelRealDiameter()
		Else
			' se il valore è minore del limite
			StatusLabel.Text = My.Resources.MSG_ValueMustBeGreatherThanZero
			ErrorProvider.SetError(ComboSTDDim, My.Resources.MSG_ValueMustBeGreatherThanZero)
			' A non-positive or unreadable dimension blocks Apply and OK.
			btnApply.Enabled = False : btnOk.Enabled = False
		End If
	End Sub

#End Region

#Region "COMBO LENGHT"

	Private Sub ComboLength_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLength.SelectedIndexChanged
		Dim dblTemp1 As Double
		Dim dblTemp2 As Double
		Dim dblDiamCounter As Double


		If (m_bOnInit = True) Then Exit Sub

		ComboLength.Text = ComboLength.SelectedItem
		If (ToggleThrough.Checked = False) Then

			' TRAINO UN ERRORE
			Dim dblContrRadius As Double

			dblDiamCounter = Val(ComboSTDDim.Text.Replace(",", "."))
			dblTemp2 = Val(ComboLength.Text.Replace(",", "."))

			' vengono forzati gli update dei dati
			If (OptHoleCBore.Checked = True) Then
				' CInt rounds halves to even. For example, length 5 gives a counter depth of 2,
				' and length 7 gives 4.
				If Val(ComboCounterDepth.Text.Replace(",", ".")) >= dblTemp2 Then ComboCounterDepth.Text = CInt(dblTemp2 / 2)

			ElseIf (OptHoleCSink.Checked = True) Then

				If TabType.SelectedIndex = 0 Then
					If ToggleToll.Checked = True Then
						' aggiorno il raggio del controforo ( e trovo compatibilita'  tra contro foro e drill diam )
						dblContrRadius = (dblDiamCounter - DataUtils.getTollValue(dblDiamCounter, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)) / 2
					Else
						dblContrRadius = dblDiamCounter / 2
					End If
				Else
					dblContrRadius = (dblDiamCounter - Val(txtPitch.Text.Replace(",", "."))) / 2
				End If


				' (Counter radius minus radius) / tan(angle/2). For example, counter diameter 20,
				' dimension 10 and angle 90 give (10 - 5)/1 = 5. A length below 5 then becomes 10.
				dblTemp1 = (Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2 - dblContrRadius) / Math.Tan(System.Math.PI / 180 * Val(ComboCounterAngle.Text.Replace(",", ".")) / 2)

				If (dblTemp1 > dblTemp2) Then
					ComboLength.Text = dblTemp1 * 2
				End If

				If (ComboCounterDepth.Enabled = True) Then
					Call ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
				End If
			ElseIf (OptHoleCDrill.Checked = True) Then
				' controllo se è stata settata la tolleranza
				If (TabType.SelectedIndex = 0) Then

					If ToggleToll.Checked = True Then

						' aggiorno il raggio del controforo ( e trovo compatibilita'  tra contro foro e drill diam )
						dblContrRadius = (dblDiamCounter - DataUtils.getTollValue(dblDiamCounter, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)) / 2
					Else
						dblContrRadius = dblDiamCounter / 2
					End If

				Else
					dblContrRadius = (dblDiamCounter - Val(txtPitch.Text.Replace(",", "."))) / 2
				End If

				dblTemp1 = (Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2 - dblContrRadius) / Math.Tan(System.Math.PI / 180 * Val(ComboCounterAngle.Text) / 2)

				If (dblTemp1 > dblTemp2) Then
					ComboLength.Text = dblTemp1 * 2
				End If

			End If
		Else
			' On through holes the thread depth follows the hole length.
			If (txtThreadDepth.Enabled = True) Then
				txtThreadDepth.Text = ComboLength.Text
			End If
		End If

		' aggiorno la profondita' effettiva pezzo
		If Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM > ConvertValToUOM(0.5) Then
			ToggleDrillParts.Enabled = True
		End If
		UpdateHole()
	End Sub

	Private Sub ComboLength_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLength.TextChanged
		' aggiorno la profondita' effettiva pezzo
		If Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM > ConvertValToUOM(0.5) Then
			ToggleDrillParts.Enabled = True
		End If
	End Sub

	Private Sub ComboLength_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboLength.Validating
		Dim dblIncassoDiam As Double
		Dim dblDiamIncasso As Double

		' verifica sul valore della lunghezza se è maggiore di 0
		If Val(ComboLength.Text.Replace(",", ".")) > 0 Then
			ErrorProvider.SetError(ComboLength, "")
			btnApply.Enabled = True : btnOk.Enabled = True

			If (OptHoleCBore.Checked = True) Then
				If (Val(ComboCounterDepth.Text.Replace(",", ".")) >= Val(ComboLength.Text.Replace(",", "."))) Then
					' Keeps a counterbore shallower than the hole by doubling the length from the
					' counter depth.
					ComboLength.Text = (ComboCounterDepth.Text * 2)
				End If
			ElseIf (OptHoleCSink.Checked = True) Then
				dblIncassoDiam = Val(ComboSTDDim.Text.Replace(",", ".")) / 2
				' 0.017453292519943295 is PI/180, converting degrees to radians.
				dblDiamIncasso = ((Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2) - dblIncassoDiam) / System.Math.Tan(0.017453292519943295 * Val(ComboCounterAngle.Text.Replace(",", ".") / 2))
				If (dblDiamIncasso >= Val(ComboLength.Text.Replace(",", "."))) Then ComboLength.Text = dblDiamIncasso * 2
			ElseIf (OptHoleCDrill.Checked = True) Then
				dblIncassoDiam = Val(ComboSTDDim.Text.Replace(",", ".")) / 2
				dblDiamIncasso = ((Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2) - dblIncassoDiam) / System.Math.Tan(0.017453292519943295 * Val(ComboCounterAngle.Text.Replace(",", ".") / 2))
				dblDiamIncasso = dblDiamIncasso + Val(ComboCounterDepth.Text.Replace(",", "."))
				' solo se la profondita' del contro foro è uguale o maggiore della lunghezza del foro
				If Val(ComboCounterDepth.Text.Replace(",", ".")) >= Val(ComboLength.Text.Replace(",", ".")) Then
					ComboLength.Text = dblDiamIncasso * 2
				End If
			End If


			' se attiva la callout aggiorno
			If (ToggleCallout.Checked = True) Then
				txtCallout.Text = elaborateCalloutString()
			End If

			' aggiorno la profondita' effettiva pezzo
			If Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM > ConvertValToUOM(0.5) Then
				ToggleDrillParts.Enabled = True
			End If

			UpdateHole()
		Else
			StatusLabel.Text = My.Resources.MSG_ValueMustBeGreatherThanZero
			ErrorProvider.SetError(ComboLength, My.Resources.MSG_ValueMustBeGreatherThanZero)
			btnApply.Enabled = False : btnOk.Enabled = False
		End If
	End Sub

#End Region


#Region "ANGULAR OPTION"

	Private Sub ComboBottomAngle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBottomAngle.SelectedIndexChanged
		' Str puts a leading space before positive numbers, so the result is trimmed.
		ComboBottomAngle.Text = Trim(Str(ComboBottomAngle.SelectedItem))
		' aggiunta modifica per controllo angolo
		Call ComboBottomAngle_Validating(ComboBottomAngle, New System.ComponentModel.CancelEventArgs)
	End Sub

	Private Sub ComboBottomAngle_TextUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBottomAngle.TextUpdate
		' aggiunta modifica per controllo angolo
		Call ComboBottomAngle_Validating(ComboBottomAngle, New System.ComponentModel.CancelEventArgs)
	End Sub

	''' <summary>
	''' Limits the angle to 0..180. changePointAngle then turns 180 into 0, so entering 200 ends as
	''' 0 with a flat bottom.
	''' </summary>
	Private Sub ComboBottomAngle_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBottomAngle.Validating
		' in caso l'angolo del bottom sia minore di 0 imposto 0
		If (Val(ComboBottomAngle.Text.Replace(",", ".")) <= 0) Then
			ComboBottomAngle.Text = "0"
		Else

			If (Val(ComboBottomAngle.Text.Replace(",", ".")) >= 180) Then
				ComboBottomAngle.Text = "180"
			End If

		End If

		changePointAngle()


	End Sub

	Private Sub changePointAngle()
		' Abs turns negative input into the same positive angle.
		Dim angles As Double = System.Math.Abs(Val(Me.ComboBottomAngle.Text))

		' reset angolo punta
		If (angles >= 180) Then
			angles -= 180
			ComboBottomAngle.Text = Trim(Str(angles))
			ComboBottomAngle.Refresh()
		End If
		' Zero is the only angle that marks the bottom as flat.
		If (angles = 0) Then

			ComboBottomAngle.Text = "0"
			ToggleBottomFlat.Checked = True
		Else
			ToggleBottomFlat.Checked = False
		End If
	End Sub

	Private Sub ComboTaperAngle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboTaperAngle.SelectedIndexChanged
		ComboTaperAngle.Text = ComboTaperAngle.SelectedItem
	End Sub

	Private Sub ComboTaperAngle_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboTaperAngle.Validating
		Dim dblLine As Double

		dblLine = Val(ComboTaperAngle.Text.Replace(",", "."))

		' devo completare il controllo dell'angolo della conicita''
		If (System.Math.Abs(dblLine) <= 0) Then


			StatusLabel.Text = My.Resources.MSG_ValueMustBeGreatherThanZero
			ErrorProvider.SetError(ComboTaperAngle, My.Resources.MSG_ValueMustBeGreatherThanZero)
			btnApply.Enabled = False : btnOk.Enabled = False

			Exit Sub

		Else
			ErrorProvider.SetError(ComboTaperAngle, "")
			btnApply.Enabled = True : btnOk.Enabled = True
		End If

	End Sub

	Private Sub ComboCounterAngle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCounterAngle.SelectedIndexChanged
		ComboCounterAngle.Text = Trim(Str(ComboCounterAngle.SelectedItem))
		Call ComboCounterAngle_Validating(ComboCounterAngle, New System.ComponentModel.CancelEventArgs)
	End Sub

	''' <summary>
	''' Out-of-range angles are reset to 118 rather than clamped. Only a countersink recalculates
	''' its counter values here.
	''' </summary>
	Private Sub ComboCounterAngle_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboCounterAngle.Validating
		' in caso l'angolo del controforo sia fuori dai limiti imposto 118
		If (Val(ComboCounterAngle.Text) <= 0) Then
			ComboCounterAngle.Text = "118"
		Else

			If (Val(ComboCounterAngle.Text) >= 180) Then
				ComboCounterAngle.Text = "118"
			End If
		End If
		' aggiorno i calcoli quando c'è un cambiamento dell'angolo di inclinazione
		If (OptHoleCSink.Checked) Then
			If Me.ToggleSetC.Enabled = True Then
				If Me.ToggleSetC.Checked = True Then
					Call CalcCounterDiam()
				Else
					Call CalcCounterDepth()
				End If
			Else ' se la tecnica è bottom non faccio il reverse
				Call CalcCounterDepth()
			End If
		End If
	End Sub

#End Region

#Region "TEXTBOX PROPERTIES"

	Private Sub txtThreadDepth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtThreadDepth.TextChanged
		If ToggleCallout.Checked = True Then
			txtCallout.Text = elaborateCalloutString()
		End If
	End Sub

	Private Sub txtThreadDepth_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtThreadDepth.Validating
		If (OptHoleCBore.Checked = True) Or (OptHoleCSink.Checked = True) Or (OptHoleCDrill.Checked = True) Then
			' For counter hole types, a thread that does not pass the counter depth is reset to
			' the full length. For example, length 20, counter depth 5 and thread 4 gives 20.
			If (Val(txtThreadDepth.Text.Replace(",", ".")) <= Val(ComboCounterDepth.Text.Replace(",", "."))) Then
				txtThreadDepth.Text = Val(ComboLength.Text.Replace(",", "."))
			End If
		End If

		' Thread depth is capped at the hole length.
		If (Val(txtThreadDepth.Text.Replace(",", ".")) <= Val(ComboLength.Text.Replace(",", "."))) Then
			If ToggleCallout.Checked = True Then
				txtCallout.Text = elaborateCalloutString()
			End If
		Else
			' riallinea la lunghezza 
			txtThreadDepth.Text = ComboLength.Text
		End If
	End Sub

	Private Sub txtPitch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPitch.TextChanged
		If ToggleCallout.Checked = True Then
			txtCallout.Text = elaborateCalloutString()
		End If
	End Sub

	''' <summary>
	''' An empty pitch is an error without a message box. A non-positive value also shows a message
	''' box.
	''' </summary>
	Private Sub txtPitch_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPitch.Validating
		Dim dblValTemp As Double
		If TabType.SelectedIndex = 0 Then Exit Sub

		' effettuo la verifica solo se non è vuoto

		If Not txtPitch.Text = "" Then
			dblValTemp = Val(txtPitch.Text.Replace(",", "."))
			If (dblValTemp <= 0) Then
				MessageBox.Show(My.Resources.MSG_ValueMustBeGreatherThanZero, "IPROHoles", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				StatusLabel.Text = My.Resources.MSG_ValueMustBeGreatherThanZero
				ErrorProvider.SetError(txtPitch, My.Resources.MSG_ValueMustBeGreatherThanZero)
				btnApply.Enabled = False : btnOk.Enabled = False
				Exit Sub
			End If
			' tutto corretto ripristino gli enable
			ErrorProvider.SetError(txtPitch, "")
			btnApply.Enabled = True : btnOk.Enabled = True

			If (ToggleCallout.Checked = True) Then
				txtCallout.Text = elaborateCalloutString()
			End If
		Else
			' se il campo è vuoto
			StatusLabel.Text = My.Resources.MSG_ValueMustBeGreatherThanZero
			ErrorProvider.SetError(txtPitch, My.Resources.MSG_ValueMustBeGreatherThanZero)
			btnApply.Enabled = False : btnOk.Enabled = False
		End If


	End Sub


#End Region

#End Region

#Region "BUTTONS"

	' bottone per il cancel
	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub
	Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
		' The license file is read from the application folder.
		Dim dlg As New IPROMain.IPROLic(m_cIZBaseApp)
		dlg.showInformations(Utils.GetAppFolder & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
		dlg = Nothing
	End Sub


	Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
		Dim iWinHand As Integer

		' Posts F10 (virtual key 121) as WM_KEYDOWN to the CAD main window after giving it focus.
		iWinHand = m_objShapeHole.application.HWND
		apiSetFocus(iWinHand)
		apiPostMessage(iWinHand, WM_KEYDOWN, 121, "") ' F10 key=121

	End Sub

	''' <summary>
	''' Applies the dialog values to every selected tree node by temporarily pointing m_objShapeHole
	''' at each hole, then restoring the original shape afterwards. ApplyChanges works only on
	''' m_objShapeHole, so this swap is what lets it handle several holes.
	''' </summary>
	Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
		Dim objLocalShape As Object

		Try

			' Avvio l'update della x string span 
			objLocalShape = m_objShapeHole

			'_________________________________________
			' EDIT FOR ENABLE ROTATE MENÙ FOR MULTI SELECTION !!
			If ((PanelTreeView.Visible = True) AndAlso (Not TreeViewHoles.SelectedNodes Is Nothing)) Then

				' ciclo per recuperare ciascun nodo selezionato:

				If (TreeViewHoles.SelectedNodes.Count > 0) Then

					For idx As Integer = 0 To TreeViewHoles.SelectedNodes.Count - 1

						Dim nodeSELECTED As UltraTreeNode = TreeViewHoles.SelectedNodes(idx)

						' The node's Index is used directly as the position in m_HoleArrList, so
						' the tree order must match the list order. Entries that are Nothing are
						' skipped.
						Dim xshape As Object = m_HoleArrList(nodeSELECTED.Index)

						If (xshape Is Nothing = False) Then

							'************************************************************
							m_objShapeHole = xshape

							' Run apply changes
							ApplyChanges()
							'************************************************************
						End If
					Next
				Else

					' USER HAS SELECTED NONE OF HOLES INTO APPLY ONE:

					' Run apply changes
					ApplyChanges()
				End If

			Else

				' Run apply changes
				ApplyChanges()

			End If

			' restore main shape
			m_objShapeHole = objLocalShape

			' RICARICA IL VALORE DELLA TREE VIEW (SE CAMBIO LE PROPRIETà)
			' 1.	aggiornare il form;
			' 2.	aggiornare il valore dell'array list;

			' ricarico il valore dell'combo box (controforo - lunghezza - max diam e length)
			' devo specificare che il valore sta cambiando anche per le combo per non eseguire le azioni nei rami caricati
			m_bOnInit = True

			' update treeview info list here ----------------------

			populateTreeViewHoles()

			' update treeview info list here ----------------------

			' in fase di lettura combo avvengono degli update al valore -> questo giro evitoi che non facciano i loop
			m_bOnInit = False
			' ripristino anche a fine on init per dare conferma che non si è in fase di caricamento

			saveSettings() ' aggiunta per salvataggio impostazioni se cambiate e selezionato 2 fori + autoget


		Catch ex As Exception
			' A failed apply leaves the dialog on its own hole, with its handlers on, and says so.
			m_objShapeHole = objLocalShape
			m_bOnInit = False
			MessageBox.Show(ex.Message, "IPROHoles", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub


#End Region

End Class
