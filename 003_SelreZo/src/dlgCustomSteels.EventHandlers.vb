' Event handlers and helpers for a dialog that places and edits a custom steel part in IronCAD.
' The two Top buttons step the over-drop or landing attach point to the next numbered connector,
' wrapping back to the first, and then reposition the part through SetConnector. verifySelection
' keeps the scene selection in step with m_objShapePart and can switch the dialog to another steel
' while editing. The option handlers enable or disable the matching inputs. getSettings and
' saveSettings load and store the dialog state under the "IronPROXT-CustomSteels" registry key.
' Apply runs UpdateComponent, switches the dialog into edit mode and saves the settings, and OK
' runs Apply and then closes.
Imports System.Text.RegularExpressions
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinListView

Partial Public Class dlgCustomSteels
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"

    ''' <summary>
    ''' TOP CLICK
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnTop1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTop1.Click
        ' Any exception while stepping connectors is swallowed, so the placement keeps whatever
        ' indices were set before the failure.
        Try
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'go to one connector backward 
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If m_cPlacement.AttachedToStart Then
                'overdrop is attached to the bottom of the landing
                'set landing Index to zero
                m_cPlacement.LandingAttachPointIndex = 0
                ' The default of 1 covers an over-drop that is not yet on a bottom connector: the
                ' search then starts at the first, "IPROSteels_N (B1)".
                Dim nBack As Integer = 1 'take the next one
                ' The prefix "IPROSteels_N (B" is 15 characters long, so Substring(15) yields the
                ' number and the closing bracket. For example, "IPROSteels_N (B2)" gives "2)", Val
                ' reads 2 and stops at the bracket, and nBack becomes 3.
                If m_cPlacement.OverDropAttachPointName.StartsWith("IPROSteels_N (B") Then
                    nBack = Val(m_cPlacement.OverDropAttachPointName.Substring(15)) + 1
                End If
                Dim strConnector As String = "IPROSteels_N (B" & nBack & ")"
                Dim index = GetConnectorIndexByName(m_cPlacement.IZElementOverDrop, strConnector)
                ' A negative index means no connector has that name, which happens once the last
                ' number is passed, so the search wraps back to B1.
                If index < 0 Then
                    nBack = 1
                    strConnector = "IPROSteels_N (B" & nBack & ")"
                    index = GetConnectorIndexByName(m_cPlacement.IZElementOverDrop, strConnector)
                End If
                'set new OverDrop connector over
                m_cPlacement.OverDropAttachPointIndex = index
                'now update
                SetConnector.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)
            End If
            ' Same stepping as above for an end attachment, using the top connector series
            ' "IPROSteels_N (T…)". The landing index is reset to 0 here as well.
            If m_cPlacement.AttachedToEnd Then
                m_cPlacement.LandingAttachPointIndex = 0
                Dim nBack As Integer = 1 'take the next one
                If m_cPlacement.OverDropAttachPointName.StartsWith("IPROSteels_N (T") Then
                    ' "IPROSteels_N (T" also has 15 characters, so "IPROSteels_N (T4)" yields 4
                    ' and moves to T5.
                    nBack = Val(m_cPlacement.OverDropAttachPointName.Substring(15)) + 1
                End If
                Dim strConnector As String = "IPROSteels_N (T" & nBack & ")"
                Dim index = GetConnectorIndexByName(m_cPlacement.IZElementOverDrop, strConnector)
                If index < 0 Then
                    nBack = 1
                    strConnector = "IPROSteels_N (T" & nBack & ")"
                    index = GetConnectorIndexByName(m_cPlacement.IZElementOverDrop, strConnector)
                End If
                'set new OverDrop connector over
                m_cPlacement.OverDropAttachPointIndex = index
                'now update
                SetConnector.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' TOP ORIGIN
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnTop2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTop2.Click
        ' Steps the landing element (m_cIZElement) instead of the over-drop element. The over-drop
        ' index is pinned first: 0 for a start attachment and 1 for an end attachment.
        Try
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'go to one connector Forward 
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            If m_cPlacement.AttachedToStart Then
                'overdrop is attached to the bottom of the landing
                'set overdrop Index to zero
                m_cPlacement.OverDropAttachPointIndex = 0
                Dim nBack As Integer = 1 'take the next one
                ' With a landing on "IPROSteels_N (B1)", Val("1)") is 1, so the next candidate is
                ' B2. If B2 does not exist, the search falls back to B1.
                If m_cPlacement.LandingAttachPointName.StartsWith("IPROSteels_N (B") Then
                    nBack = Val(m_cPlacement.LandingAttachPointName.Substring(15)) + 1
                End If
                Dim strConnector As String = "IPROSteels_N (B" & nBack & ")"
                Dim index = GetConnectorIndexByName(m_cIZElement, strConnector)
                If index < 0 Then
                    nBack = 1
                    strConnector = "IPROSteels_N (B" & nBack & ")"
                    index = GetConnectorIndexByName(m_cIZElement, strConnector)
                End If
                'set new landing connector
                m_cPlacement.LandingAttachPointIndex = index
                'now update
                SetConnector.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)
            End If
            If m_cPlacement.AttachedToEnd Then
                'overdrop is attached to the top of the landing
                m_cPlacement.OverDropAttachPointIndex = 1
                ' In this branch the landing is searched in the bottom connector series, the same
                ' as in the start branch.
                Dim nBack As Integer = 1 'take the next one
                If m_cPlacement.LandingAttachPointName.StartsWith("IPROSteels_N (B") Then
                    nBack = Val(m_cPlacement.LandingAttachPointName.Substring(15)) + 1
                End If
                Dim strConnector As String = "IPROSteels_N (B" & nBack & ")"
                Dim index = GetConnectorIndexByName(m_cIZElement, strConnector)
                If index < 0 Then
                    nBack = 1
                    strConnector = "IPROSteels_N (B" & nBack & ")"
                    index = GetConnectorIndexByName(m_cIZElement, strConnector)
                End If
                'set new landing connector
                m_cPlacement.LandingAttachPointIndex = index
                'now update
                SetConnector.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' VERIFY SELECTION
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub verifySelection()
        ' Keeps the scene selection consistent with the part the dialog works on. Any failure
        ' closes the dialog, because it cannot keep working without its shape.
        Try
            If m_objShapePart Is Nothing Then Exit Sub
            Dim objSel As Object
            ' The page is read late-bound from the shape, so the selection calls below resolve at
            ' run time through COM.
            Dim objPage As Object = m_objShapePart.page
            If m_bOnEdit Then
                If objPage.SelectedItems(CType(1, IronCADCOMInterop.EyeSelectedItemsTypes)).Count > 0 Then
                    ' Item(1) is the first selected item, since the selection collection is
                    ' indexed from 1.
                    objSel = objPage.SelectedItems(CType(1, IronCADCOMInterop.EyeSelectedItemsTypes)).Item(1)
                    ' While editing, picking a different IronPRO steel retargets the dialog.
                    ' m_objShapePart is replaced, a new SelreZo is built from it, and updateDialog
                    ' refreshes the controls.
                    If Not objSel Is m_objShapePart Then
                        If isAnIronPROSteel(objSel) Then
                            m_objShapePart = objSel
                            m_cCompToEdit = Nothing
                            m_cCompToEdit = New SelreZo(m_objShapePart)
                            updateDialog()
                        Else
                            Try
                                ' The user selected something that is not an IronPRO steel, so the
                                ' current part is selected again. If that fails, the dialog
                                ' closes.
                                SelectShapeInScene(m_objShapePart)
                            Catch ex As Exception
                                Me.Close()
                            End Try
                        End If
                    End If
                Else
                    Try
                        ' An empty selection while editing also puts the current part back into
                        ' the selection.
                        SelectShapeInScene(m_objShapePart)
                    Catch ex As Exception
                        Me.Close()
                    End Try
                End If
            Else
                Try
                    ' Outside edit mode, the current part is selected whenever the selection is
                    ' empty or its first item is a different object.
                    If objPage.SelectedItems(CType(1, IronCADCOMInterop.EyeSelectedItemsTypes)).Count = 0 Then
                        SelectShapeInScene(m_objShapePart)
                    Else
                        If Not objPage.SelectedItems(CType(1, IronCADCOMInterop.EyeSelectedItemsTypes)).Item(1) Is m_objShapePart Then SelectShapeInScene(m_objShapePart)
                    End If
                Catch ex As Exception
                    Me.Close()
                End Try
            End If
        Catch ex As Exception
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' ABORT
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' INFO
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' The license helper is built from the application object of the landing element.
        Dim cLic As New IPROMain.IPROLic(m_cIZElement.Application)

        cLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & _
                                     My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)

        cLic = Nothing

    End Sub

    ''' <summary>
    ''' CHANGE GROUP
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboGroup.SelectedIndexChanged
        ' The previous preview bitmap is disposed before it is cleared, so its resources are
        ' released when the group changes.
        If PicPreview.Image IsNot Nothing Then PicPreview.Image.Dispose()
        PicPreview.Image = Nothing
        ' The list view is refilled from the newly chosen group, and the first entry is activated
        ' so that a steel is current.
        DataUtils.populateListView(UltraListViewSteels, ComboGroup.SelectedItem)
        If UltraListViewSteels.Items.Count > 0 Then
            Dim item As UltraListViewItem = UltraListViewSteels.Items(0)
            item.Activate()
        End If

        ' Choosing a group makes a valid choice possible, so the action buttons are enabled and
        ' the error marks on the group and steel controls are cleared.
        btnTriBall.Enabled = True
        btnApply.Enabled = True
        btnOk.Enabled = True

        ErrorProvider.SetError(ComboGroup, "")
        ErrorProvider.SetError(dropBtnSteels, "")

    End Sub

    ''' <summary>
    ''' TOGGLE THE PREFIX
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TogglePNPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TogglePNPrefix.CheckedChanged
        txtBOMPrefix.Enabled = TogglePNPrefix.Checked
    End Sub

    ''' <summary>
    ''' Offset PART NUMBER MODE
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        ' SelectedIndex 0 disables both fields, 1 enables both, 2 enables only the description and
        ' 3 enables only the part number. WhiteSmoke marks a disabled field, and any other index
        ' leaves both fields as they are.
        If ComboPNMode.SelectedIndex = 0 Then
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then
            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then
            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White
        End If
    End Sub
    ''' <summary>
    ''' TOGGLE START SECTION
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToggleStartSection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleStartSection.CheckedChanged

        lblAngleS.Enabled = ToggleStartSection.Checked
        ComboOrientStart.Enabled = ToggleStartSection.Checked
        txtAngleStart.Enabled = ToggleStartSection.Checked

    End Sub
    ''' <summary>
    ''' TOGGLE END SECTION
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToggleEndSection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleEndSection.CheckedChanged

        lblAngleE.Enabled = ToggleEndSection.Checked
        ComboOrientEnd.Enabled = ToggleEndSection.Checked
        txtAngleEnd.Enabled = ToggleEndSection.Checked

    End Sub
    ''' <summary>
    ''' OK
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' OK reuses the Apply logic in full, including saving the settings, before it closes the
        ' dialog.
        btnApply_Click(btnApply, New EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' UPDATE
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' The component is updated before the edit flag is set, so the flag is raised only after
        ' the part exists.
        UpdateComponent()

        ' From here on verifySelection treats the dialog as editing, which lets a newly selected
        ' steel retarget it.
        m_bOnEdit = True
        saveSettings()
    End Sub
    ''' <summary>
    ''' SELECT COMBO BOX
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboCustomValues_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomValues.TextChanged
        ' m_bOnInit blocks write-backs while the dialog fills its controls, so loading text into
        ' the combo does not overwrite grid cells.
        If m_bOnInit Then Exit Sub

        ' The combo's Tag holds the grid cell it currently edits, and the typed text is copied
        ' straight into that cell. A Tag of Nothing means no cell is bound.
        Dim cell As DataGridViewCell = CType(Me.ComboCustomValues.Tag, DataGridViewCell)
        If cell IsNot Nothing Then cell.Value = ComboCustomValues.Text


    End Sub
    ''' <summary>
    ''' SELECT COMBO CUSTOM TITLES
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboCustomTitles_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged
        If m_bOnInit Then Exit Sub

        ' Same write-back as the values combo, aimed at the cell stored in the titles combo's Tag.
        Dim cell As DataGridViewCell = CType(Me.ComboCustomTitles.Tag, DataGridViewCell)
        If cell IsNot Nothing Then cell.Value = ComboCustomTitles.Text

    End Sub
    ''' <summary>
    ''' DESELECT INFO GRID
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridCustomData_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridCustom.Leave
        ' Clearing the selection on leave stops a highlighted cell from staying visible after
        ' focus moves elsewhere.
        GridCustom.ClearSelection()
    End Sub
    ''' <summary>
    ''' Trirectangle tool
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        ' The host application's window is focused and then sent a key-down message with key code
        ' 121, so the host handles it as a keystroke of its own.
        Dim HWnDParent As Integer = m_objShapePart.application.HWND
        apiSetFocus(HWnDParent)
        apiPostMessage(HWnDParent, WM_KEYDOWN, 121, "")
    End Sub
#End Region

    ''' <summary>
    ''' Sets up a fixed grid of 25 rows and two filled columns, with name entries in the shaded
    ''' first column and values in the second. Users cannot add, reorder or resize rows or columns.
    ''' </summary>
    Private Sub initGridCustom()

        With GridCustom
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
            ' Rows are cleared first, so calling this again still leaves exactly 25 rows.
            .Rows.Add(25)

            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE

            .ClearSelection()
            .Refresh()

        End With

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Builds the full path of the material file inside the material folder and fills ComboMaterial
    ''' from it. The first entry is selected only when DataUtils reports success.
    ''' </summary>
    Private Sub populateComboMaterial(ByVal strFileMaterial As String)
        Dim strMaterial As String = GetMaterialFolder()

        ' Adds a separating backslash only when the folder path lacks one, so the path never ends
        ' up with a doubled separator.
        If Not strMaterial.EndsWith("\") Then strMaterial = strMaterial & "\"

        strMaterial = strMaterial & strFileMaterial

        If DataUtils.populateComboMaterial(strMaterial, ComboMaterial) Then ComboMaterial.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Get last settings
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getSettings()
        ' Everything runs inside one Try, so an exception at any step stops the remaining values
        ' from loading and leaves those controls as they are.
        Try
            'at first time, get group listed and find the selected
            Dim strGroup As String = GetSetting("IronPROXT-CustomSteels", "Steels", "Group", "")
            Dim strItem As String = GetSetting("IronPROXT-CustomSteels", "Steels", "Element", "")

            Dim index As Integer = -1
            ' The group is chosen before the steel because setting SelectedIndex raises
            ' ComboGroup_SelectedIndexChanged. That handler fills the list view that the element
            ' search below relies on.
            index = ComboGroup.FindStringExact(strGroup)
            If index >= 0 Then
                ComboGroup.SelectedIndex = index
            Else
                ' A stored group that is no longer listed falls back to the first group, when any
                ' group exists.
                If ComboGroup.Items.Count > 0 Then
                    ComboGroup.SelectedIndex = 0
                End If
            End If

            ' The stored element name is shown even if it is not found in the list below.
            ' ComboElement holds just that one entry.
            dropBtnSteels.Text = strItem
            ComboElement.Items.Clear()
            ComboElement.Items.Add(strItem)
            ComboElement.SelectedIndex = 0

            If strItem <> "" Then
                ' Looks for an exact text match and makes that item the only selected and the
                ' active one. The loop stops at the first match.
                For i As Integer = 0 To UltraListViewSteels.Items.Count - 1
                    Dim item As UltraListViewItem = UltraListViewSteels.Items(i)
                    If item.Text = strItem Then
                        'select this 
                        UltraListViewSteels.SelectedItems.Clear()
                        UltraListViewSteels.SelectedItems.Add(item)
                        item.Activate()
                        Exit For
                    End If
                Next
            Else
                'select the first
                Dim item As UltraListViewItem = UltraListViewSteels.Items(0)
                UltraListViewSteels.SelectedItems.Clear()
                UltraListViewSteels.SelectedItems.Add(item)
                item.Activate()
                dropBtnSteels.Text = item.Text
                ComboElement.Items.Clear()
                ComboElement.Items.Add(item.Text)
                ComboElement.SelectedIndex = 0
            End If

            'we need a list with datagridview header 
            Dim strValue As Object = GetSetting("IronPROXT-CustomSteels", "Steels", "MaterialName", "")
            index = -1
            ' The material is found with FindString, a prefix match, unlike the exact match used
            ' for the group. A name missing from the list falls back to the first material.
            index = ComboMaterial.FindString(strValue)
            If index >= 0 Then ComboMaterial.SelectedIndex = index Else If ComboMaterial.Items.Count > 0 Then ComboMaterial.SelectedIndex = 0


            ' Booleans are stored as numbers. Val turns the stored text into a number, and any
            ' nonzero value checks the box.
            TogglePNPrefix.Checked = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "AddPrefix", 0))
            ToggleBOM.Checked = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "AddToBOM", 1))
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "PNMode", 0))

            txtBOMPrefix.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "PNPrefix", "")
            txtLength.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "Length", "100")
            ' SelectedIndex receives the stored text through implicit conversion, and the default
            ' is index 3.
            ComboRound.SelectedIndex = GetSetting("IronPROXT-CustomSteels", "Steels", "Decimals", 3)
            ToggleStartSection.Checked = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperOn", 0))
            ToggleEndSection.Checked = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperOn", 0))
            ComboOrientStart.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDStartTaperOrient", 0))
            ComboOrientEnd.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDEndTaperOrient", 0))
            txtAngleStart.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperAngle", "45")
            txtAngleEnd.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperAngle", "45")
            ToggleCreateJTAttach.Checked = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "CreateJTAttach", 0))

            ComboPartName.SelectedIndex = GetSetting("IronPROXT-CustomSteels", "Steels", "PartNameMode", 0)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the dialog position, the list view mode and every option to the registry, so
    ''' getSettings can restore them next time. Exceptions are swallowed, so a failure skips the
    ''' remaining writes.
    ''' </summary>
    Private Sub saveSettings()

        Try
            SaveSetting("IronPROXT-CustomSteels", "Dialog", "Top", Me.Top)
            SaveSetting("IronPROXT-CustomSteels", "Dialog", "Left", Me.Left)
            SaveSetting("IronPROXT-CustomSteels", "Dialog", "View", UltraListViewSteels.View)


            ' SelectedItem.ToString throws when nothing is selected. The Catch then skips every
            ' setting after this line.
            SaveSetting("IronPROXT-CustomSteels", "Steels", "Group", ComboGroup.SelectedItem.ToString)
            SaveSetting("IronPROXT-CustomSteels", "Steels", "Element", dropBtnSteels.Text)
            SaveSetting("IronPROXT-CustomSteels", "Steels", "MaterialName", ComboMaterial.SelectedItem.ToString)

            ' Only a positive length is stored. Text such as "0" or "abc" gives Val 0, so "100" is
            ' stored instead.
            If Val(txtLength.Text) > 0.0# Then
                SaveSetting("IronPROXT-CustomSteels", "Steels", "Length", txtLength.Text)
            Else
                SaveSetting("IronPROXT-CustomSteels", "Steels", "Length", "100")
            End If

            ' CInt(True) is -1 in VB. On reload, Val("-1") is nonzero, so the box is checked
            ' again.
            SaveSetting("IronPROXT-CustomSteels", "Steels", "AddPrefix", CInt(TogglePNPrefix.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "AddToBOM", CInt(ToggleBOM.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "PNMode", ComboPNMode.SelectedIndex)
            SaveSetting("IronPROXT-CustomSteels", "Steels", "PNPrefix", txtBOMPrefix.Text)

            SaveSetting("IronPROXT-CustomSteels", "Steels", "CreateJTAttach", CInt(ToggleCreateJTAttach.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "StartTaperOn", CInt(ToggleStartSection.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "EndTaperOn", CInt(ToggleEndSection.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "Decimals", ComboRound.SelectedIndex)
            SaveSetting("IronPROXT-CustomSteels", "Steels", "IDStartTaperOrient", ComboOrientStart.SelectedIndex)
            SaveSetting("IronPROXT-CustomSteels", "Steels", "IDEndTaperOrient", ComboOrientEnd.SelectedIndex)

            SaveSetting("IronPROXT-CustomSteels", "Steels", "PartNameMode", ComboPartName.SelectedIndex)

            ' An angle that reads as zero is not stored, so the last nonzero angle stays in the
            ' registry. For example, a blank start angle leaves a stored "30" in place.
            If Val(txtAngleStart.Text) <> 0.0# Then SaveSetting("IronPROXT-CustomSteels", "Steels", "StartTaperAngle", txtAngleStart.Text)
            If Val(txtAngleEnd.Text) <> 0.0# Then SaveSetting("IronPROXT-CustomSteels", "Steels", "EndTaperAngle", txtAngleEnd.Text)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' GET TAPER SETTINGS
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getTaperSettings()

        ' Reloads only the taper orientation and angle fields, with defaults 0 and "45". The other
        ' options are left untouched.
        Try

            ComboOrientStart.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDStartTaperOrient", 0))
            ComboOrientEnd.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDEndTaperOrient", 0))

            txtAngleStart.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperAngle", "45")
            txtAngleEnd.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperAngle", "45")

        Catch ex As Exception

        End Try


    End Sub

End Class
