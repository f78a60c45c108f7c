' Handles the control events of the bolt-assembly dialog. Slots 1 to 5 stand for washer 1, washer
' 2, nut, washer 1A and washer 2A. Picking a normative for a slot refills its material list, shows
' the description and calls VerifyMisura; a slot whose measure is missing is switched off and its
' "not found" label shown. Changing the measure rechecks all five slots and renames the assembly.
' Apply updates the component and saves settings; OK applies, can copy the assembly onto every
' hole, then closes.
Imports interop.ICApiIronCAD

Partial Public Class dlgAssembly
    Inherits System.Windows.Forms.Form

#Region "Private Fields..."
    'Variables
#End Region

#Region "Private Const"
    'send keystroke
    Private Const WM_KEYDOWN As Int32 = &H100
#End Region


#Region "Control Changes"
    ''' <summary>
    ''' Slot 2 is passed to both populateComboMaterial and VerifyMisura, so the material list and
    ''' the measure check refer to the same washer.
    ''' </summary>
    Private Sub ComboNormativeWasher2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormativeWasher2.SelectedIndexChanged
        populateComboMaterial(2)
        Dim cVal As NormativeData = ComboNormativeWasher2.SelectedItem
        StatusLabel.Text = cVal.Description
        ' Unchecking the toggle raises ToggleWasher2Active_CheckedChanged, which then hides
        ' PicWasher2.
        If Not VerifyMisura(2) Then
            ToggleWasher2Active.Checked = False
            lblMeasureNotFound2.Visible = True
        Else
            lblMeasureNotFound2.Visible = False
        End If
    End Sub

    Private Sub ComboNormativeWasher2A_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormativeWasher2A.SelectedIndexChanged
        populateComboMaterial(5)
        Dim cVal As NormativeData = ComboNormativeWasher2A.SelectedItem
        StatusLabel.Text = cVal.Description
        If Not VerifyMisura(5) Then
            ToggleWasher2AActive.Checked = False
            lblMeasureNotFound2A.Visible = True
        Else
            lblMeasureNotFound2A.Visible = False
        End If
    End Sub

    Private Sub ComboNormativeNut_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormativeNut.SelectedIndexChanged
        populateComboMaterial(3)
        Dim cVal As NormativeData = ComboNormativeNut.SelectedItem
        StatusLabel.Text = cVal.Description
        If Not VerifyMisura(3) Then
            ToggleNutActive.Checked = False
            lblMeasureNotFound3.Visible = True
        Else
            lblMeasureNotFound3.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Checked lets searchMisuraAuto choose the measure; unchecked enables ComboMeasure so the user
    ''' can pick one.
    ''' </summary>
    Private Sub ToggleAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAuto.CheckedChanged
        If ToggleAuto.Checked Then
            searchMisuraAuto()
        Else
            ComboMeasure.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The length list is refilled first so it follows the new measure, then every slot is checked
    ''' against it.
    ''' </summary>
    Private Sub ComboMeasure_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboMeasure.SelectedIndexChanged
        populateComboLength()
        If Not VerifyMisura(1) Then
            ToggleWasher1Active.Checked = False
            lblMeasureNotFound1.Visible = True
        Else
            lblMeasureNotFound1.Visible = False
        End If
        If Not VerifyMisura(2) Then
            ToggleWasher2Active.Checked = False
            lblMeasureNotFound2.Visible = True
        Else
            lblMeasureNotFound2.Visible = False
        End If
        If Not VerifyMisura(3) Then
            ToggleNutActive.Checked = False
            lblMeasureNotFound3.Visible = True
        Else
            lblMeasureNotFound3.Visible = False
        End If
        If Not VerifyMisura(4) Then
            ToggleWasher1AActive.Checked = False
            lblMeasureNotFound1A.Visible = True
        Else
            lblMeasureNotFound1A.Visible = False
        End If
        If Not VerifyMisura(5) Then
            ToggleWasher2AActive.Checked = False
            lblMeasureNotFound2A.Visible = True
        Else
            lblMeasureNotFound2A.Visible = False
        End If
        ' For a measure shown as "M8", name and description both become "M8 BoltAssembly".
        txtAssUserName.Text = ComboMeasure.SelectedItem & " BoltAssembly"
        txtAssDescr.Text = ComboMeasure.SelectedItem & " BoltAssembly"
    End Sub

    ''' <summary>
    ''' The Created guard ignores events raised before the control exists. Setting Checked to False
    ''' here raises this handler again; that second pass sets the picture hidden, and assigning
    ''' False once more changes nothing, so there is no loop.
    ''' </summary>
    Private Sub ToggleWasher1Active_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleWasher1Active.CheckedChanged
        If ToggleWasher1Active.Created Then
            If Not VerifyMisura(1) Then ToggleWasher1Active.Checked = False
            PicWasher1.Visible = ToggleWasher1Active.Checked
        End If
    End Sub

    Private Sub ToggleWasher1AActive_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleWasher1AActive.CheckedChanged
        If ToggleWasher1AActive.Created Then
            If Not VerifyMisura(4) Then ToggleWasher1AActive.Checked = False
            PicWasher1A.Visible = ToggleWasher1AActive.Checked
        End If
    End Sub

    Private Sub ToggleWasher2AActive_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleWasher2AActive.CheckedChanged
        If ToggleWasher2AActive.Created Then
            If Not VerifyMisura(5) Then ToggleWasher2AActive.Checked = False
            PicWasher2A.Visible = ToggleWasher2AActive.Checked
        End If
    End Sub

    Private Sub ToggleWasher2Active_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleWasher2Active.CheckedChanged
        If ToggleWasher2Active.Created Then
            If Not VerifyMisura(2) Then ToggleWasher2Active.Checked = False
            PicWasher2.Visible = ToggleWasher2Active.Checked
        End If
    End Sub

    Private Sub ToggleNutActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleNutActive.CheckedChanged
        If ToggleNutActive.Created Then
            If Not VerifyMisura(3) Then ToggleNutActive.Checked = False
            PicNut.Visible = ToggleNutActive.Checked
        End If
    End Sub

    ''' <summary>
    ''' Tab indexes: 0 screw, 1 washer 1, 2 washer 1A, 3 washer 2A, 4 washer 2, 5 nut; each picture
    ''' opens its part's tab.
    ''' </summary>
    Private Sub PicNut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicNut.Click
        TabTypes.Tabs(5).Selected = True
    End Sub
    Private Sub PicWasher2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicWasher2.Click
        TabTypes.Tabs(4).Selected = True
    End Sub
    Private Sub PicWasher2A_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicWasher2A.Click
        TabTypes.Tabs(3).Selected = True
    End Sub
    Private Sub PicWasher1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicWasher1.Click
        TabTypes.Tabs(1).Selected = True
    End Sub
    Private Sub PicWasher1A_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicWasher1A.Click
        TabTypes.Tabs(2).Selected = True
    End Sub
    Private Sub PicScrew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicScrew.Click
        TabTypes.Tabs(0).Selected = True
    End Sub

    ''' <summary>
    ''' Does nothing when no assembly shape is bound; otherwise focuses the host application's
    ''' window and posts a key-down with key code 121 to it.
    ''' </summary>
    Private Sub btnTriBall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        If (m_objShapeAssembly Is Nothing) Then Exit Sub
        Dim lHWND As Integer = m_objShapeAssembly.application.HWND
        apiSetFocus(lHWND)
        apiPostMessage(lHWND, WM_KEYDOWN, 121, "")
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Apply runs first, so the holes receive copies of the updated assembly.
        btnApply_Click(btnApply, New EventArgs)
        ' Exit Try skips only the hole placement; the dialog still closes. Any exception while
        ' placing is shown to the user, and links already positioned stay where they are.
        Try
            ' Hole placement runs only when the toggle is on, a placement exists and it returns at
            ' least one hole coordinate.
            If Not TogglePlaceOnAllHoles.Checked Then Exit Try
            If m_cPlacement Is Nothing Then Exit Try
            Dim lHoleList As ICAOCommon.ICVector4d() = m_cPlacement.GetHoleCordinates()
            If lHoleList Is Nothing Then Exit Try
            If lHoleList.Length <= 0 Then Exit Try
            Dim cMatrix As ZMathMatrix = New ZMathMatrix()
            Dim zAssElement As IZElement = m_cIZAss
            Dim zAssSceneElement As IZSceneElement = zAssElement
            ' One link is made per hole; for 4 holes CreateLinks is asked for 4 links, and the
            ' loop index picks both the link and its hole.
            Dim cArrayAssembly = zAssSceneElement.CreateLinks(lHoleList.Length, cMatrix)
            For i As Integer = 0 To cArrayAssembly.Length - 1
                'get transform
                Dim cTransform As IZMathMatrix
                ' The source assembly's global transform is fetched again on each pass; its
                ' translation is then set to hole i while its rotation is kept.
                cTransform = zAssSceneElement.GetTransformToGlobal()
                'set position canvas
                setMatrixPosition(cTransform, lHoleList(i))
                Dim cElement As IZElement = cArrayAssembly(i)
                Dim cSceneElement As IZSceneElement = cArrayAssembly(i)
                Dim zParentElement As IZElement = Nothing
                ' If GetParent fails, the error is swallowed and the link gets the global
                ' transform unchanged.
                Try
                    zParentElement = cElement.GetParent()
                Catch ex As Exception
                End Try
                If Not zParentElement Is Nothing Then
                    ' For a link inside an assembly, the transform is combined with the inverse of
                    ' that parent's transform-to-parent. This is meant to give the position
                    ' relative to the parent before it is set.
                    If zParentElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim zSceneParentElement As IZSceneElement = zParentElement
                        Dim zMatrAss As IZMathMatrix = zSceneParentElement.GetTransformToParent()
                        zMatrAss.Invert()
                        cTransform.MultiplyBy(zMatrAss)
                    End If
                End If
                cSceneElement.SetPositionTransform(cTransform)
            Next
        Catch ex As Exception
            ' Any failure during placement ends the loop; links already positioned stay where they
            ' are.
            MessageBox.Show(ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
        ' Reached after success, an early Exit Try or a shown error, so OK always closes the
        ' dialog.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts X, Y and Z in data elements 12, 13 and 14, the translation slots of the 4x4 array. The
    ''' rotation part and the vector's W are not used. The edited array is assigned back through
    ''' Data so the matrix takes it.
    ''' </summary>
    Private Sub setMatrixPosition(ByVal cMatrix As ZMathMatrix, ByVal cPos As ICAOCommon.ICVector4d)
        Dim cMatrixDatas = cMatrix.Data
        cMatrixDatas(12) = cPos.X : cMatrixDatas(13) = cPos.Y : cMatrixDatas(14) = cPos.Z
        cMatrix.Data = cMatrixDatas
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' The edit flag is set before updateComponent, which is passed the auto-hole choice;
        ' settings are saved only after the update.
        m_bOnEdit = True
        updateComponent(ToggleHoleAuto.Checked)
        saveSettings()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' Shows the licence information from IronPROXT.lic in the application folder, with a
        ' version built as major.minor.revision, for example 2.1.5.
        Dim cIPROLic As New IPROMain.IPROLic(m_cPlacement.IZBaseApp)
        cIPROLic.showInformations(Utils.GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cIPROLic = Nothing
    End Sub

    ''' <summary>
    ''' Sets up a two-column name/value grid with both columns filling its width. Users cannot add,
    ''' resize or reorder rows or columns.
    ''' </summary>
    Private Sub initGridCustom(ByVal cGrid As System.Windows.Forms.DataGridView)
        'configuro grid custom
        With cGrid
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
            ' Clearing first means repeat calls still leave exactly 25 empty rows.
            .Rows.Clear()
            .Rows.Add(25)
            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE
            ' No cell starts selected, so nothing is highlighted until the user clicks.
            .ClearSelection()
            .Refresh()
        End With
        On Error GoTo 0
    End Sub
#End Region
End Class
