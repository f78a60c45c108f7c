' Compares the custom steel dialog with its component object, writes dialog values into that
' object, and fills the dialog back from it. updateComponent first asks GetUpdateMode how much has
' changed and stops when the answer is 0. Otherwise it copies every control into m_cCompToEdit,
' then creates, recreates, updates in place or rebuilds tapers on m_objShapePart, and reloads the
' text fields and grid from the component. updateDialog goes the other way and fills the controls
' from m_cCompToEdit. The event handlers keep the length text in step with the rounding combo,
' drive the steels drop-down and preview image, and save the list view size as user settings.
Imports interop.ICApiIronCAD
Imports SDC_BASE

Partial Public Class dlgCustomSteels
    Inherits System.Windows.Forms.Form

    'oggetto modificabile
    ''' <summary>
    ''' Returns 0 when nothing is to be done, 1 when the part must be recreated, 2 when it is
    ''' updated in place, and 3 when only tapers, connectors and attach points are rebuilt. The
    ''' first check that differs decides. For example, a new length returns 2 before the taper
    ''' checks run, even if a taper changed too.
    ''' </summary>
    Private Function GetUpdateMode() As Integer
        ' Without a group and a steel there is nothing to build, so no mode applies.
        If (ComboGroup.SelectedItem = Nothing Or dropBtnSteels.Text = "") Then Return 0 'Non è stata selezionata la riga quindi non fare nulla
        If m_objShapePart Is Nothing Then Return 1 'se non ho la parte devo crearla

        ' A part with no component object behind it is treated like a missing part and rebuilt.
        If m_cCompToEdit Is Nothing Then Return 1

        If m_cCompToEdit.ProfilGroup <> ComboGroup.SelectedItem Then Return 1
        If m_cCompToEdit.ProfilModelName <> dropBtnSteels.Text Then Return 1
        'verifica se ci sono stati reshape:
        If m_cCompToEdit.Length <> Val(txtLength.Text.Replace(",", ".")) Then Return 2
        Dim iNumOfDec = m_cCompToEdit.NumOfDecimalInLen
        ' A stored -1 means no rounding and matches the last ComboRound item. Any other index is
        ' the number of decimals itself.
        If iNumOfDec = -1 Then
            If Me.ComboRound.SelectedIndex <> Me.ComboRound.Items.Count - 1 Then Return 2
        Else
            If iNumOfDec <> Me.ComboRound.SelectedIndex Then Return 2
        End If

        ' Angles are compared only while their toggle is on. Toggles that disagree with the stored
        ' angle are caught by the checks below.
        If ToggleStartSection.Checked Then
            If m_cCompToEdit.StartTaperAngle <> Val(txtAngleStart.Text.Replace(",", ".")) Then Return 3
        End If
        If ToggleEndSection.Checked Then
            If m_cCompToEdit.EndTaperAngle <> Val(txtAngleEnd.Text.Replace(",", ".")) Then Return 3
        End If
        'VERIFICO IL TOGGLE
        If m_cCompToEdit.StartTaperAngle > 0 And Not ToggleStartSection.Checked Or m_cCompToEdit.StartTaperAngle = 0 And ToggleStartSection.Checked Then
            Return 3
        End If
        If m_cCompToEdit.EndTaperAngle > 0 And Not ToggleEndSection.Checked Or m_cCompToEdit.EndTaperAngle = 0 And ToggleEndSection.Checked Then
            Return 3
        End If

        If m_cCompToEdit.StartTaperOrientation <> Me.ComboOrientStart.SelectedIndex Then Return 3
        If m_cCompToEdit.EndTaperOrientation <> Me.ComboOrientEnd.SelectedIndex Then Return 3
        'Verifica altri eventuali aggiornamenti
        If m_cCompToEdit.CreateConnectors <> ToggleCreateJTAttach.Checked Then Return 3
        ' Only names stored with a leading underscore are compared, after the underscore is
        ' removed, so "_X" is checked against "X". Names without it never trigger an update here,
        ' and any exception just skips the check.
        Try
            Dim strActiveIShapeName As String
            strActiveIShapeName = m_cCompToEdit.ActiveIShapeName
            If m_cCompToEdit.ActiveIShapeName.StartsWith("_") Then
                strActiveIShapeName = m_cCompToEdit.ActiveIShapeName.Substring(1)
                If strActiveIShapeName <> Me.ComboIShapeActive.SelectedItem Then
                    Return 2
                End If
            End If
        Catch ex As Exception

        End Try
        If (m_cCompToEdit.Material) <> Me.ComboMaterial.SelectedItem Then Return 2
        ' (a = b) = False is a plain "differs" test, and it returns 2 when the flag changed.
        If (m_cCompToEdit.AddPrefixTOPartNumber = Me.TogglePNPrefix.Checked) = False Then Return 2
        If (m_cCompToEdit.PartNameMode = Me.ComboPartName.SelectedIndex) = False Then Return 2

        If (m_cCompToEdit.AddToBOM = Me.ToggleBOM.Checked) = False Then Return 2
        If (m_cCompToEdit.PartNumberAuto = Me.ComboPNMode.SelectedIndex) = False Then Return 2
        If (m_cCompToEdit.PartNumber <> Me.txtPN.Text) = True Then Return 2
        If (m_cCompToEdit.Description <> Me.txtDescr.Text) = True Then Return 2
        If m_cCompToEdit.PrefixPartNumber <> txtBOMPrefix.Text Then Return 2
        'aggiona CustomDAta
        Dim structCustomData() As tCustomData
        ' When the component holds no custom data, grid edits are not detected and the result
        ' falls through to 0.
        structCustomData = m_cCompToEdit.CustomData
        If Not structCustomData Is Nothing Then
            ' Rows are compared by position against the stored array. A title or value that
            ' differs at any index, or a grid with more rows than the array, counts as an
            ' in-place update.
            If Me.GridCustom.Rows.Count > structCustomData.Length Then Return 2
            For index As Integer = 0 To Me.GridCustom.Rows.Count - 1
                If Me.GridCustom.Rows(index).Cells(0).Value <> structCustomData(index).strTitle Or Me.GridCustom.Rows(index).Cells(1).Value <> structCustomData(index).strValue Then Return 2
            Next
        End If

        ' Every compared value matches the controls, so nothing needs applying.
        Return 0

    End Function
    ''' <summary>
    ''' Looks only at the start taper toggle, the start orientation and the connector flag. It falls
    ''' through to False when none differ. It compares stored values with the controls, so it must
    ''' run before updateComponent overwrites the component.
    ''' </summary>
    Private Function IsInitalTaperChanged() As Boolean
        If m_cCompToEdit.StartTaperAngle > 0 And Not ToggleStartSection.Checked Or m_cCompToEdit.StartTaperAngle = 0 And ToggleStartSection.Checked Then
            Return True
        End If
        If m_cCompToEdit.StartTaperOrientation <> Me.ComboOrientStart.SelectedIndex Then Return True
        If m_cCompToEdit.CreateConnectors <> ToggleCreateJTAttach.Checked Then Return True
    End Function
    Private Sub updateComponent()
        Dim iUpdateMode = GetUpdateMode()
        ' Mode 0 leaves both the part and the dialog untouched.
        If iUpdateMode = 0 Then Exit Sub

        If m_cCompToEdit Is Nothing Then m_cCompToEdit = New SelreZo
        'leggo i parametri dall'interfaccia
        If m_cCompToEdit IsNot Nothing Then

            ' Read before the writes below. Once CreateConnectors and the taper fields are
            ' overwritten, the comparison would always report no change.
            Dim bInitalTaperChanged As Boolean = IsInitalTaperChanged()
            m_cCompToEdit.CreateConnectors = ToggleCreateJTAttach.Checked

            ' Last combo item maps to -1 (no rounding); any other index is stored as the decimal
            ' count.
            Dim iNumOfDec = Me.ComboRound.SelectedIndex
            If Me.ComboRound.SelectedIndex = Me.ComboRound.Items.Count - 1 Then iNumOfDec = -1
            m_cCompToEdit.NumOfDecimalInLen = iNumOfDec


            Try
                m_cCompToEdit.Length = Val(txtLength.Text.Replace(",", "."))
            Catch ex As Exception

            End Try
            ' An empty or non-positive length, e.g. blank text where Val gives 0, falls back to
            ' 100 mm converted to scene units for the current page.
            If m_cCompToEdit.Length <= 0 Then
                m_cCompToEdit.Length = ConvertMMtoScene(m_objPage, 100)
            End If
            m_cCompToEdit.ProfilGroup = ComboGroup.SelectedItem
            'correggen al aggiornamento del profilo
            m_cCompToEdit.Material = ComboMaterial.SelectedItem

            'leggo i parametri dall'interfaccia
            m_cCompToEdit.ProfilModelName = Me.dropBtnSteels.Text


            Dim sMaterialFolder = GetMaterialFolder()
            ' Ensures the folder ends in a separator so the file name concatenates into a valid
            ' path. Only the file name is kept on the component; density is looked up by material
            ' in that file.
            If Not sMaterialFolder.EndsWith("\") Then sMaterialFolder = sMaterialFolder + "\"
            m_cCompToEdit.FileMaterial = "CustomProfiles.dat"
            Dim strFullPathMaterialFile = sMaterialFolder & "CustomProfiles.dat"
            m_cCompToEdit.Density = GetMaterialDensity(strFullPathMaterialFile, m_cCompToEdit.Material)

            m_cCompToEdit.AddPrefixTOPartNumber = TogglePNPrefix.Checked
            m_cCompToEdit.AddToBOM = ToggleBOM.Checked
            m_cCompToEdit.PartNumberAuto = Me.ComboPNMode.SelectedIndex

            m_cCompToEdit.PartNameMode = Me.ComboPartName.SelectedIndex
            m_cCompToEdit.PartNumber = txtPN.Text

            m_cCompToEdit.Description = txtDescr.Text
            m_cCompToEdit.PrefixPartNumber = txtBOMPrefix.Text
            ' Both branches take the unique ID from the current part. Outside edit mode this
            ' happens only when a part already exists.
            If Not m_bOnEdit Then
                'deve editare l' unica forma rimasta
                If Not m_objShapePart Is Nothing Then
                    m_cCompToEdit.CompUniqueID = GetUniqueIDOfComponent(m_objShapePart)
                End If
            Else
                m_cCompToEdit.CompUniqueID = GetUniqueIDOfComponent(m_objShapePart)
            End If

            ' With the toggle off only the angle is zeroed and the orientation keeps its old
            ' value. Angle 0 is what the rest of the code reads as "no taper".
            If ToggleStartSection.Checked Then
                m_cCompToEdit.StartTaperOrientation = Me.ComboOrientStart.SelectedIndex
                m_cCompToEdit.StartTaperAngle = Val(txtAngleStart.Text.Replace(",", "."))
            Else
                m_cCompToEdit.StartTaperAngle = 0
            End If

            If ToggleEndSection.Checked Then
                m_cCompToEdit.EndTaperOrientation = ComboOrientEnd.SelectedIndex
                m_cCompToEdit.EndTaperAngle = Val(txtAngleEnd.Text.Replace(",", "."))
            Else
                m_cCompToEdit.EndTaperAngle = 0
            End If
            Dim structCustomData() As tCustomData
            'aggiona CustomDAta
            ReDim structCustomData(GridCustom.RowCount)
            If Not structCustomData Is Nothing Then
                For index As Integer = 0 To Me.GridCustom.Rows.Count - 1
                    structCustomData(index).strTitle = Me.GridCustom.Rows(index).Cells(0).Value
                    structCustomData(index).strValue = Me.GridCustom.Rows(index).Cells(1).Value
                Next
            End If
            m_cCompToEdit.CustomData = structCustomData
            'END AGGIORNAMENTO NUOVI PARAMETRI
            If m_objShapePart Is Nothing Then
                ' No part yet: it is created under the placement's parent whatever the mode was.
                m_objShapePart = m_cCompToEdit.Create(m_cPlacement.Parent)
            Else
                ' Recreating can replace the shape and its element, so both references are taken
                ' back from the component and the shape combo is refilled.
                If iUpdateMode = 1 Then
                    'ricrea
                    m_cCompToEdit.CreateInPart(m_objShapePart)
                    m_objShapePart = m_cCompToEdit.ShapePart
                    m_cIZElement = m_cCompToEdit.IZElementPart
                    populateComboShapes()
                ElseIf iUpdateMode = 2 Then
                    'aggiona ma non ricreare
                    m_cCompToEdit.UpdatePart(m_objShapePart)
                ElseIf iUpdateMode = 3 Then
                    'gestisce i tagli
                    m_cCompToEdit.updateTaperReshape()
                    'cancella informazioni sul bom (le riscrive in setBOMInformations in createattachpoints)
                    m_cCompToEdit.setBOMInformations(m_objShapePart)
                    m_cCompToEdit.CreateAttachPoints()
                End If
                ' The connector is moved only when the start taper or the connector flag changed
                ' and the placement has a drop target shape. The result of setConnectorPosition is
                ' ignored.
                If bInitalTaperChanged Then
                    If m_cPlacement IsNot Nothing Then
                        If m_cPlacement.TShapeOverDrop IsNot Nothing Then
                            If setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement) Then
                            End If
                        End If

                    End If

                End If

            End If
            ' Description and part number are read back so the fields show what the component
            ' holds after the update.
            m_cIZElement = m_cCompToEdit.IZElementPart
            txtDescr.Text = m_cCompToEdit.Description
            txtPN.Text = m_cCompToEdit.PartNumber
            'elimina tutte le informazioni dal griid delle info dinamiche
            Dim iR As Integer
            ' Rows are blanked, not removed, so the grid never shrinks and stale entries vanish
            ' before the refill.
            For iR = 0 To GridCustom.Rows.Count - 1
                GridCustom.Rows(iR).Cells(0).Value = ""
                GridCustom.Rows(iR).Cells(1).Value = ""
            Next

            structCustomData = m_cCompToEdit.CustomData
            If Not structCustomData Is Nothing Then
                Dim i As Integer

                ' Only entries with both a title and a value are shown, at the same row index as
                ' in the array, so skipped entries leave blank rows. Reaching the last row adds
                ' five more. For example, with 3 rows, i = 2 grows the grid to 8.
                For i = 0 To structCustomData.Length - 1
                    If structCustomData(i).strTitle <> "" And structCustomData(i).strValue <> "" Then

                        If i >= GridCustom.RowCount - 1 Then GridCustom.Rows.Add(5)
                        GridCustom.Rows(i).Cells(0).Value = structCustomData(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = structCustomData(i).strValue
                    End If
                Next
            End If
            ' Refreshes the part and then its page so the scene shows the new geometry.
            m_objShapePart.update()
            m_objShapePart.page.update()

        End If
    End Sub
    ''' <summary>
    ''' Fills every control from m_cCompToEdit. A group or steel name that is not in the lists is
    ''' flagged through ErrorProvider, and Apply, OK and the TriBall button are disabled.
    ''' </summary>
    Private Sub updateDialog()
        Dim strMsgError As String
        Dim index As Integer
        ' Activating the group's and the steel's profile below sets their default material; the
        ' steel keeps its own.
        Dim strMaterial As String = m_cCompToEdit.Material
        index = Me.ComboGroup.FindStringExact(m_cCompToEdit.ProfilGroup)
        If index >= 0 Then
            ComboGroup.SelectedIndex = index
            btnTriBall.Enabled = True
            btnApply.Enabled = True
            btnOk.Enabled = True
        Else
            'messaggio di errore
            strMsgError = My.Resources.SN_GROUP_NOT_FOUND.Replace("%s", m_cCompToEdit.ProfilGroup)
            ErrorProvider.SetError(Me.ComboGroup, strMsgError)
            ErrorProvider.SetIconAlignment(Me.ComboGroup, ErrorIconAlignment.MiddleLeft)
            btnTriBall.Enabled = False
            btnApply.Enabled = False
            btnOk.Enabled = False
        End If
        Dim bSelected As Boolean = False

        ' The stored steel name is shown even when the list has no matching item.
        dropBtnSteels.Text = m_cCompToEdit.ProfilModelName

        ComboElement.Items.Clear()
        ComboElement.Items.Add(m_cCompToEdit.ProfilModelName)
        ComboElement.SelectedIndex = 0
        Dim uItem As Infragistics.Win.UltraWinListView.UltraListViewItem
        ' Linear search by item text. The first match becomes the only selected item and is
        ' activated.
        For index = 0 To UltraListViewSteels.Items.Count - 1
            uItem = UltraListViewSteels.Items(index)

            If uItem.Text = m_cCompToEdit.ProfilModelName Then
                UltraListViewSteels.SelectedItems.Clear()
                UltraListViewSteels.SelectedItems.Add(uItem)
                uItem.Activate()
                bSelected = True
                Exit For
            End If
        Next
        If bSelected Then
            btnTriBall.Enabled = True
            btnApply.Enabled = True
            btnOk.Enabled = True
        Else
            strMsgError = My.Resources.SN_ELEMENT_NOT_FOUND.Replace("%s", m_cCompToEdit.ProfilModelName)

            ErrorProvider.SetError(dropBtnSteels, strMsgError)
            ErrorProvider.SetIconAlignment(dropBtnSteels, ErrorIconAlignment.MiddleLeft)
            btnTriBall.Enabled = False
            btnApply.Enabled = False
            btnOk.Enabled = False

        End If

        ' The saved material is put back after the group and steel selection. The combo changes
        ' only if that material is in its list; otherwise it keeps its current selection.
        m_cCompToEdit.Material = strMaterial
        index = Me.ComboMaterial.FindStringExact(m_cCompToEdit.Material)
        If index >= 0 Then
            ComboMaterial.SelectedIndex = index
        End If

        Me.ToggleCreateJTAttach.Checked = m_cCompToEdit.CreateConnectors
        ' -1 selects the last item (no rounding), the same mapping updateComponent uses.
        If m_cCompToEdit.NumOfDecimalInLen = -1 Then
            ComboRound.SelectedIndex = Me.ComboRound.Items.Count - 1
        Else
            ComboRound.SelectedIndex = m_cCompToEdit.NumOfDecimalInLen
        End If

        Me.TogglePNPrefix.Checked = m_cCompToEdit.AddPrefixTOPartNumber
        Me.ToggleBOM.Checked = m_cCompToEdit.AddToBOM
        Me.ComboPNMode.SelectedIndex = m_cCompToEdit.PartNumberAuto
        txtBOMPrefix.Text = m_cCompToEdit.PrefixPartNumber
        txtDescr.Text = m_cCompToEdit.Description
        txtPN.Text = m_cCompToEdit.PartNumber
        ' Rounded for display with a dot as separator, so Val reads it back. For example,
        ' 1234.5678 with 2 decimals shows "1234.57".
        If m_cCompToEdit.NumOfDecimalInLen >= 0 Then
            txtLength.Text = Math.Round(m_cCompToEdit.Length, m_cCompToEdit.NumOfDecimalInLen).ToString.Replace(",", ".")
        Else
            txtLength.Text = m_cCompToEdit.Length.ToString.Replace(",", ".")
        End If

        m_cIZElement = m_cCompToEdit.IZElementPart

        'aggiorna syntesi
        Dim structCustomData() As tCustomData
        structCustomData = m_cCompToEdit.CustomData

        If Not structCustomData Is Nothing Then
            Dim i As Integer

            ' Same fill rule as in updateComponent, but here the existing cells are not cleared
            ' first.
            For i = 0 To structCustomData.Length - 1
                If structCustomData(i).strTitle <> "" And structCustomData(i).strValue <> "" Then

                    If i >= GridCustom.RowCount - 1 Then GridCustom.Rows.Add(5)
                    GridCustom.Rows(i).Cells(0).Value = structCustomData(i).strTitle
                    GridCustom.Rows(i).Cells(1).Value = structCustomData(i).strValue
                End If
            Next
        End If

        ' A positive angle switches the toggle on; the orientation is restored only in that case.
        If m_cCompToEdit.StartTaperAngle > 0 Then
            ToggleStartSection.Checked = True
            txtAngleStart.Text = m_cCompToEdit.StartTaperAngle.ToString.Trim
            ComboOrientStart.SelectedIndex = m_cCompToEdit.StartTaperOrientation
        Else
            ToggleStartSection.Checked = False
            txtAngleStart.Text = "0"
        End If

        If m_cCompToEdit.EndTaperAngle > 0 Then
            ToggleEndSection.Checked = True
            txtAngleEnd.Text = m_cCompToEdit.EndTaperAngle.ToString.Trim
            Me.ComboOrientEnd.SelectedIndex = m_cCompToEdit.EndTaperOrientation
        Else
            ToggleEndSection.Checked = False
            txtAngleEnd.Text = "0"
        End If


        ' With the end toggle off, the end orientation on the component is reset to 0. The start
        ' orientation is left as stored.
        If Me.ToggleEndSection.Checked Then
            m_cCompToEdit.EndTaperAngle = Val(txtAngleEnd.Text)
            m_cCompToEdit.EndTaperOrientation = Me.ComboOrientEnd.SelectedIndex
        Else
            m_cCompToEdit.EndTaperOrientation = 0
        End If

    End Sub
    ''' <summary>
    ''' Measures the part with CalcDistance and writes the result using the chosen rounding. A
    ''' distance of 0 or less leaves the text unchanged.
    ''' </summary>
    Private Sub btnCalcLen_Click(sender As Object, e As EventArgs) Handles btnCalcLen.Click
        Dim dist As Double
        Dim iNumOfDec As Integer
        dist = CalcDistance.calcDistance(m_objShapePart)
        iNumOfDec = Me.ComboRound.SelectedIndex
        If Me.ComboRound.SelectedIndex = Me.ComboRound.Items.Count - 1 Then iNumOfDec = -1
        If dist > 0 Then
            If iNumOfDec >= 0 Then
                txtLength.Text = Math.Round(dist, Me.ComboRound.SelectedIndex).ToString.Trim
            Else
                txtLength.Text = dist.ToString.Trim

            End If
            txtLength.Refresh()
        End If

    End Sub
    ''' <summary>
    ''' Shows the angle between the placement's normal and the part's current normal, only when the
    ''' placement has a drop target shape.
    ''' </summary>
    Private Sub btn_Click(sender As Object, e As EventArgs)
        Dim DirX, DirY, DirZ As Double
        If Not m_cPlacement.TShapeOverDrop Is Nothing Then
            Dim dAngle As Double
            Dim v4 As New ICAOCommon.ICVector4d
            m_objShapePart.getnormal(DirX, DirY, DirZ)
            v4.SetPosition(DirX, DirY, DirZ)
            dAngle = m_cPlacement.VecNormal.AngleBetween(v4)
            MessageBox.Show(dAngle)

        End If
    End Sub
    Private Sub ToggleAuthored_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleAuthored.CheckedChanged
        ' Returns at once when there is no part; with a part, the handler does nothing further
        ' either.
        If m_objShapePart Is Nothing Then Exit Sub

    End Sub

    ''' <summary>
    ''' Rewrites the length text from the component's size box length with the new rounding and
    ''' saves the decimal count at once. Since the component now holds the new count,
    ''' GetUpdateMode's rounding check no longer sees a difference.
    ''' </summary>
    Private Sub ComboRound_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboRound.SelectedIndexChanged
        If Not m_objShapePart Is Nothing Then

            Dim dLenght = m_cCompToEdit.getSizeboxLenghtOfComponent()
            Dim iNumOfDec = Me.ComboRound.SelectedIndex
            If Me.ComboRound.SelectedIndex = Me.ComboRound.Items.Count - 1 Then iNumOfDec = -1
            If dLenght > 0 Then
                If iNumOfDec >= 0 Then
                    txtLength.Text = Math.Round(dLenght, iNumOfDec).ToString.Replace(",", ".")
                Else
                    txtLength.Text = dLenght.ToString.Replace(",", ".")
                End If

            End If
            m_cCompToEdit.NumOfDecimalInLen = iNumOfDec
            m_cCompToEdit.StoreNumOfDecimals()
        End If

    End Sub

    Private Sub UltraListViewSteels_ItemActivated(sender As Object, e As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs) Handles UltraListViewSteels.ItemActivated

        ' Ignores activations raised while the list view is updating.
        If UltraListViewSteels.IsUpdating Then Exit Sub
        If e.Item Is Nothing Then Exit Sub
        Dim Item As Infragistics.Win.UltraWinListView.UltraListViewItem = e.Item

        dropBtnSteels.Text = Item.Text
        Me.ComboElement.Items.Clear()
        ComboElement.Items.Add(Item.Text)
        ComboElement.SelectedIndex = 0
        ComboElement.Visible = True
        UltraListViewSteels.SelectedItems.Clear()

        UltraListViewSteels.SelectedItems.Add(Item)
        btnTriBall.Enabled = True
        btnApply.Enabled = True
        btnOk.Enabled = True
        ' A valid pick clears both error markers that updateDialog may have set.
        ErrorProvider.SetError(ComboGroup, "")
        ErrorProvider.SetError(dropBtnSteels, "")
        Try
            ' The previous image is disposed first; Image.FromFile keeps its file open until then.
            If Not PicPreview.Image Is Nothing Then PicPreview.Image.Dispose()
            PicPreview.Image = Nothing
            ' The preview path is the library folder, then Profiles\<group>\<steel>.jpg. When it
            ' is missing, a built-in placeholder image is used.
            Dim sProfilesFolder As String = GetLibraryFolder() & "Profiles\"
            Dim sProfileGroupFolder As String = sProfilesFolder & Me.ComboGroup.SelectedItem & "\"
            Dim sPreviewFileName As String
            sPreviewFileName = sProfileGroupFolder & Item.Text & ".jpg"
            If My.Computer.FileSystem.FileExists(sPreviewFileName) Then
                PicPreview.Image = Image.FromFile(sPreviewFileName)
            Else
                If IsICVellavik() Then
                    PicPreview.Image = My.Resources.PreviewNotFoundPL
                Else
                    PicPreview.Image = My.Resources.PreviewNotFound
                End If

            End If
            ' Refills the material list for the group and steel, then selects the default
            ' material. Errors here and in the preview are swallowed.
            populateComboMaterial(Me.ComboGroup.SelectedItem, Me.dropBtnSteels.Text)
            SetDefaultMaterial(Me.ComboGroup.SelectedItem, Me.dropBtnSteels.Text)
        Catch ex As Exception

        End Try
        ' Closes the drop-down whether or not the preview and materials loaded.
        Me.dropBtnSteels.CloseUp()
    End Sub

    Private Sub PopupContainerSteels_AfterDropDownResize(sender As Object, e As EventArgs) Handles PopupContainerSteels.AfterDropDownResize
        ' Stored size defaults to 0. Each value is written only when it differs from the current
        ' list view size.
        Dim W = CInt(Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "ListView_W", 0)))
        Dim H = CInt(Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "ListView_H", 0)))
        If W <> UltraListViewSteels.Width Then SaveSetting("IronPROXT-CustomSteels", "Dialog", "ListView_W", UltraListViewSteels.Width)
        If H <> UltraListViewSteels.Height Then SaveSetting("IronPROXT-CustomSteels", "Dialog", "ListView_H", UltraListViewSteels.Height)
    End Sub

    Private Sub dropBtnSteels_Click(sender As Object, e As EventArgs) Handles dropBtnSteels.Click
        dropBtnSteels.DropDown()
        UltraListViewSteels.Focus()
    End Sub

    Private Sub ComboElement_Click(sender As Object, e As EventArgs) Handles ComboElement.Click
        ' The combo is hidden while the drop-down is open and shown again in
        ' dropBtnSteels_ClosedUp.
        ComboElement.Visible = False
        dropBtnSteels.DropDown()
        UltraListViewSteels.Focus()

    End Sub

    Private Sub dropBtnSteels_ClosedUp(sender As Object, e As EventArgs) Handles dropBtnSteels.ClosedUp
        ComboElement.Visible = True
    End Sub
End Class
