' Draws two colored arrow markers in the 3D scene and handles the steel dialog's list-view,
' configuration-scope, settings and material controls. createArrowD and createArrowL each build
' their arrow once through CreateIShapeArrow and cache it in a form field. On every later call
' they only rotate, place and refresh it. The active-shape combo suppresses every shape of the
' edited component except the selected one, and may push that choice to the assembly or the scene.
' Which of those happens depends on three mutually exclusive menu items whose state is saved to
' the registry. The material helpers fill ComboMaterial from a group file or a fallback list and
' pick a default.
Imports IronCADCOMInterop
Imports Infragistics.Win
Imports IPROMain.IPROFamily


Partial Public Class dlgCustomSteels
    Inherits System.Windows.Forms.Form

    Public Sub createArrowD(ByVal dPosX As Double, ByVal dPosY As Double, ByVal dPosZ As Double, _
                       ByVal dRotX As Double, ByVal dRotY As Double, ByVal dRotZ As Double, ByVal dRotAngle As Double)
        Dim delta As Double
        Dim adelta As Double
        Dim scale As Double
        Dim dL As Double
        Dim dW As Double
        Dim ZoomCam As Double

        ZoomCam = m_objPage.ActivePane.Camera.FieldOfView
        m_objPage.ActivePane.Camera.FieldOfView = ZoomCam
        ' Arrow size follows the camera scale. With scale 9: ZoomCam = 10, delta = 9.01 / 11 ≈
        ' 0.819 and adelta = 120 × 0.829 ≈ 99.5, so dW ≈ 99.5 and dL ≈ 24.9. delta approaches 0.9
        ' as scale grows, so adelta stays near 108 until the scale passes 90, where it jumps
        ' fivefold (scale 100 gives about 541).
        scale = m_objPage.ActivePane.Camera.Scale
        ZoomCam = scale / 0.9
        delta = ((scale + 0.01) / (ZoomCam + 1))
        adelta = (120 * (delta + 0.01))
        If scale > 90 Then
            adelta = adelta * 5
        End If
        dW = adelta
        dL = adelta / 4
        ' The arrow is built only on the first call and kept in m_objShapeArrowDrop, so its size
        ' is fixed by the camera scale at that moment. Later calls reuse it and only rotate, move
        ' and redraw it, whatever the zoom.
        If m_objShapeArrowDrop Is Nothing Then
            Dim t As New ICAOCommon.SceneUtils()
            Dim objShapeHistory = t.GetShapeHistory(m_objPage.shape)
            m_objShapeArrowDrop = objShapeHistory.Shapes(EyeShapeTypes.EyeCylinderShape).Add
            m_objShapeArrowDrop.Name = "TMPShapeArrow"
            ' dL goes in as the head size and dW as the shaft length, in that order.
            CreateIShapeArrow(m_objShapeArrowDrop, dL, dW)
            Dim components As Object
            Dim comp1 As Object
            Dim surface_finish As Object
            ' Colors the first explicit component magenta, which sets this arrow apart from the
            ' green one made by createArrowL.
            components = m_objShapeArrowDrop.Components(EyeShapeComponentTypes.EyeExplicitShapeComponents)
            comp1 = components.item(1)
            surface_finish = comp1.SurfaceFinish
            surface_finish.SurfaceColor = RGB(255, 0, 255)
        End If
        ' Rotation is applied before position. The shape and the page are then both updated so the
        ' change shows.
        SetShapeRotation(m_objShapeArrowDrop, dRotX, dRotY, dRotZ, dRotAngle)
        SetShapePosition(m_objShapeArrowDrop, dPosX, dPosY, dPosZ)
        m_objShapeArrowDrop.update(True)
        m_objPage.update(True)
    End Sub
    ''' <summary>
    ''' Same steps as createArrowD, except that it caches its own arrow in m_objShapeArrowLand and
    ''' colors it green. Both arrows get the same name, and any change to the sizing rule must be
    ''' made in both methods.
    ''' </summary>
    Public Sub createArrowL(ByVal dPosX As Double, ByVal dPosY As Double, ByVal dPosZ As Double, _
                       ByVal dRotX As Double, ByVal dRotY As Double, ByVal dRotZ As Double, ByVal dRotAngle As Double)
        Dim delta As Double
        Dim adelta As Double
        Dim scale As Double
        Dim dL As Double
        Dim dW As Double
        Dim ZoomCam As Double

        ZoomCam = m_objPage.ActivePane.Camera.FieldOfView
        m_objPage.ActivePane.Camera.FieldOfView = ZoomCam
        scale = m_objPage.ActivePane.Camera.Scale
        ZoomCam = scale / 0.9
        delta = ((scale + 0.01) / (ZoomCam + 1))
        adelta = (120 * (delta + 0.01))
        If scale > 90 Then
            adelta = adelta * 5
        End If
        dW = adelta
        dL = adelta / 4
        If m_objShapeArrowLand Is Nothing Then
            Dim t As New ICAOCommon.SceneUtils()
            Dim objShapeHistory = t.GetShapeHistory(m_objPage.shape)
            m_objShapeArrowLand = objShapeHistory.Shapes(EyeShapeTypes.EyeCylinderShape).Add
            m_objShapeArrowLand.Name = "TMPShapeArrow"
            CreateIShapeArrow(m_objShapeArrowLand, dL, dW)
            Dim components As Object
            Dim comp1 As Object
            Dim surface_finish As Object
            components = m_objShapeArrowLand.Components(EyeShapeComponentTypes.EyeExplicitShapeComponents)
            comp1 = components.item(1)
            surface_finish = comp1.SurfaceFinish
            surface_finish.SurfaceColor = RGB(0, 255, 0)
        End If
        SetShapeRotation(m_objShapeArrowLand, dRotX, dRotY, dRotZ, dRotAngle)
        SetShapePosition(m_objShapeArrowLand, dPosX, dPosY, dPosZ)
        m_objShapeArrowLand.update(True)
        m_objPage.update(True)
    End Sub
    ''' <summary>
    ''' Adds a solid feature to objPart and sketches its profile as one closed polyline. The callers
    ''' here ignore the returned shape.
    ''' </summary>
    Private Function CreateIShapeArrow(ByVal objPart As Object, ByVal dblH As Double, ByVal dblL As Double)
        Dim obj As Object
        Dim icomp As Object
        Dim contour
        Dim line As Object
        obj = objPart.Components(EyeShapeComponentTypes.EyeFeatureShapeComponents).Item(1)
        Dim objShape As Object
        objShape = obj.Shapes(EyeShapeTypes.EyeSolidShapeType).Add
        objShape.Name = "TMPShape-Arrow"
        ' Position object shape
        SetShapePosition(objShape, 0, 0, 0)
        SetShapeAnchorPosition(objShape, 0, 0, 0)
        ' Create the shape components
        ' Handle profile component
        icomp = objShape.Components(EyeShapeComponentTypes.EyeProfileEditComponent).Item(1)
        Dim obj1
        obj1 = icomp.Profile
        SetShapePosition(obj1, 0, 0, 0)
        line = obj1.Components(CType(3, EyeShapeComponentTypes)).Add
        ' With dblH = 24.9 and dblL = 99.5 the outline runs (0,0), (24.9,74.6), (12.4,74.6),
        ' (12.4,323.3), (0,323.3) and back to the origin. That is a head widening from the origin
        ' to half-width dblH over height 3·dblH, then a shaft of half-width dblH/2, all on one
        ' side of x = 0.
        line.SetStartPoint(0, 0)
        line.AddLineTo(dblH, dblH * 3)
        line.AddLineTo(dblH / 2, dblH * 3)
        line.AddLineTo(dblH / 2, dblL * 3 + dblH)
        line.AddLineTo(0, dblL * 3 + dblH)
        line.AddLineTo(0, 0)
        contour = objShape.Components(CType(14, EyeShapeComponentTypes)).Item(1)
        contour.Variable(EyeSolidComponentVariables.EyeSolidEditDirection).Value = EyeActivatedEditHandles.SolidStartHandle
        ' The solid is updated only after the edit-direction variable is set, and ResetSizeBox
        ' then refits its size box to the new geometry.
        objShape.Update(True)
        objShape.ResetSizeBox()
        Return objShape
    End Function
    ''' <summary>
    ''' Details view auto-fits every column to all items and shows sort arrows; the icon and tile
    ''' handlers below only switch the view style.
    ''' </summary>
    Private Sub tsListDetails_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles tsListDetails.Click
        Me.UltraListViewSteels.View = UltraWinListView.UltraListViewStyle.Details
        Me.UltraListViewSteels.ViewSettingsDetails.AutoFitColumns = UltraWinListView.AutoFitColumns.ResizeAllColumns
        Me.UltraListViewSteels.ViewSettingsDetails.ColumnAutoSizeMode = UltraWinListView.ColumnAutoSizeMode.AllItems
        Me.UltraListViewSteels.ViewSettingsDetails.ColumnsShowSortIndicators = True
    End Sub
    Private Sub tsListIcons_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles tsListIcons.Click
        Me.UltraListViewSteels.View = CType(3, UltraWinListView.UltraListViewStyle)
    End Sub
    Private Sub tsListTiles_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles tsListTiles.Click
        Me.UltraListViewSteels.View = CType(1, UltraWinListView.UltraListViewStyle)
    End Sub
    Private Sub ComboIShapeActive_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboIShapeActive.SelectedIndexChanged
        Dim i As Integer
        Dim idxSelezionato As Integer
        Dim obj As Object

        ' Only the shape at the selected index is unsuppressed, and it takes the value in
        ' txtLength as its size-box depth; every other shape is suppressed. With no selection
        ' (-1), all shapes end up suppressed.
        idxSelezionato = Me.ComboIShapeActive.SelectedIndex
        For i = 0 To m_cCompToEdit.ISHapeList.Count - 1
            obj = m_cCompToEdit.ISHapeList.Item(i)
            If idxSelezionato = i Then
                obj.suppressed = False
                m_cCompToEdit.ActiveIShapeName = obj.name.ToString
                Dim sizebox As Object
                sizebox = obj.Components(EyeShapeComponentTypes.EyeSizeboxComponent).Item(1)
                ' Commas become periods because Val reads only a period as the decimal separator:
                ' "12,5" gives 12.5 instead of 12.
                sizebox.Variable(EyeSizeboxComponentVariables.EyeSizeboxComponentDepth).Value = Val(txtLength.Text.Replace(",", "."))
                obj.update(True)
            Else
                obj.suppressed = True
            End If
        Next
        m_cCompToEdit.ShapePart.update(True)
        m_cCompToEdit.ShapePart.page.update(True)
        ' The change spreads to the assembly or scene only when there is more than one shape to
        ' choose from. With the part option checked, nothing beyond the part is changed.
        If (ComboIShapeActive.Items.Count > 1) Then
            If tsApplyConfAss.Checked Then
                m_cCompToEdit.ApplyConfigToAssembly()
            ElseIf tsApplyConfScene.Checked Then
                m_cCompToEdit.ApplyConfigToScene()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The three menu items act as one choice: each handler checks itself, unchecks the other two
    ''' and saves all three flags.
    ''' </summary>
    Private Sub tsApplyConfPart_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles tsApplyConfPart.Click
        Me.tsApplyConfPart.Checked = True
        Me.tsApplyConfAss.Checked = False
        Me.tsApplyConfScene.Checked = False
        saveConfSettings()
    End Sub
    Private Sub tsApplyConfAss_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles tsApplyConfAss.Click
        Me.tsApplyConfAss.Checked = True
        Me.tsApplyConfPart.Checked = False
        Me.tsApplyConfScene.Checked = False
        saveConfSettings()
    End Sub
    Private Sub tsApplyConfScene_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles tsApplyConfScene.Click
        Me.tsApplyConfScene.Checked = True
        Me.tsApplyConfPart.Checked = False
        Me.tsApplyConfAss.Checked = False
        saveConfSettings()
    End Sub
    Private Sub saveConfSettings()
        ' Each flag is stored as Boolean text under the Dialog section, which dlgSettings also
        ' uses.
        SaveSetting("IronPROXT-CustomSteels", "Dialog", "ApplyConf2Part", Me.tsApplyConfPart.Checked)
        SaveSetting("IronPROXT-CustomSteels", "Dialog", "ApplyConf2Ass", Me.tsApplyConfAss.Checked)
        SaveSetting("IronPROXT-CustomSteels", "Dialog", "ApplyConf2Scene", Me.tsApplyConfScene.Checked)
    End Sub

    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettings.Click
        Dim frm As New dlgSettings
        frm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Sets the component's material to the group's default and brings ComboMaterial in line with
    ''' it. FindString picks the first item starting with that text; if none matches, the first item
    ''' is selected. An empty default leaves both untouched, and any exception is ignored silently.
    ''' </summary>
    Private Sub SetDefaultMaterial(ByVal strGroup As String, ByVal strProfilName As String)
        Try
            Dim strDefaultMaterial As String = GetDefaultMaterial(strGroup, strProfilName)
            If strDefaultMaterial <> "" Then
                ' assegno il materiale 
                m_cCompToEdit.Material = strDefaultMaterial
                If ComboMaterial.SelectedItem <> m_cCompToEdit.Material Then
                    ' cerco il materiale corretto nella combo
                    Dim iIdx As Integer = ComboMaterial.FindString(m_cCompToEdit.Material)
                    If iIdx >= 0 Then
                        ComboMaterial.SelectedIndex = iIdx
                    Else
                        If ComboMaterial.Items.Count > 0 Then
                            ComboMaterial.SelectedIndex = 0
                        End If
                    End If
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub populateComboMaterial(ByVal strGroup As String, ByVal strProfilName As String)
        Try
            ' An empty group file name means there is no mapping for this group and profile. In
            ' that case the other overload loads the component's own material file instead.
            Dim strGroupMaterialFile As String = GetGroupMaterialFile(strGroup, strProfilName)
            If strGroupMaterialFile <> "" Then
                Dim strFolderMat As String = GetMaterialFolder()
                ' Ensures a path separator between the folder and the file name.
                If Not (strFolderMat.EndsWith("\")) Then
                    strFolderMat = strFolderMat & "\"
                End If
                Dim strMaterialFile As String = strFolderMat & strGroupMaterialFile
                ' The first entry is selected only when DataUtils reports success. Errors from any
                ' step are shown in a message box rather than passed to the caller.
                If DataUtils.populateComboMaterial(strMaterialFile, ComboMaterial) Then
                    ' seleziono il primo 
                    ComboMaterial.SelectedIndex = 0
                End If

            Else
                ' vuol dire che non c'è corrispondenza quindi carico tutti i materiali previsti 
                ' popolo la combo
                populateComboMaterial(m_cCompToEdit.FileMaterial)
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

End Class
