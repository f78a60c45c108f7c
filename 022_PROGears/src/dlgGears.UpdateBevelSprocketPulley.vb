' Builds or updates gear components in the scene from the dialog's settings: a meshing bevel pair,
' a single sprocket or a single pulley. Two handlers open norm data files in Notepad, and one
' handler sets which part-number and description boxes can be edited. The Update methods share the
' same form state. m_objShapePart is the main shape and m_objShapePart1 is the second bevel, while
' m_cPlacement holds the sketch placement used on first creation. Each Update method clears
' m_bUpdateComponent when it finishes. For the part number and description, each Update method
' overwrites whichever box the current ComboPNMode index locks.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.IO
Imports System.Math
Imports System.ComponentModel

Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up the single m_cBevel object twice, first as the crown and then as its mate with the
    ''' ratio inverted. It creates or updates two shapes, puts the second next to the first, and
    ''' links the two. The ratio is put back at the end. The placement and interference steps run
    ''' only when iUpdateMode is 1; any other mode refreshes BOM data only.
    ''' </summary>
    Private Sub UpdateBevel(ByVal iUpdateMode As Integer)
        Dim strGearMaterialFolder As String
        Dim strGearMaterialFileData As String
        Dim dR1 As Double, dR2 As Double
        Dim dR11 As Double, dR22 As Double
        Dim dRatio As Double
        Dim vecPos As ICAOCommon.ICVector4d, vecRot As ICAOCommon.ICVector4d
        Dim mtxTra As ICAOCommon.ICMatrix4d
        Dim x, y, z, vecX, vecY, vecZ, angle As Double
        Dim x1, y1, z1, vecX1, vecY1, vecZ1, angle1 As Double
        Dim strCodeConfExt As String
        Dim strNormeCatIniFile As String
        Dim strNormeCatFilePath As String
        Dim db As Double
        Dim dd As Double
        Dim ld As Double
        Dim lk As Double
        Dim lm As Double
        Dim re As Double
        Dim ra As Double
        Dim rb As Double
        Dim lambdad As Double
        Dim z0 As Double

        'get values for bevels
        m_cBevel.AuthoredState = ToggleAuthoredBevel.Checked
        m_cBevel.FastMode = ToggleFastBevel.Checked
        m_cBevel.Material = ComboBevelMaterial.SelectedItem

        m_cBevel.IDTypeComponent = ComboBevelType.SelectedIndex

        strGearMaterialFolder = Utils.GetMaterialFolder
        ' Adds a trailing backslash so the file name joins as a path, for example "Materials"
        ' becomes "Materials\Gears.dat".
        If Not strGearMaterialFolder.EndsWith("\") Then strGearMaterialFolder = strGearMaterialFolder & "\"
        strGearMaterialFileData = strGearMaterialFolder & "Gears.dat"

        ' The density is looked up in Gears.dat by the material name shown in the combo.
        m_cBevel.Density = DataUtils.GetMaterialDensity(strGearMaterialFileData, ComboBevelMaterial.SelectedItem)
        m_cBevel.IsCorona = True

        'Condizione per il calcolo dell'altezzaintersezionerassoc quando il cono è la corona
        If (m_cBevel.RapportoTrasmissione > 1) Then
            ' With a ratio above 1, the second tooth-count entry is selected and its handler is
            ' called directly, so m_cBevel picks up that count before the associated height is
            ' read.
            ComboBevelZ.SelectedIndex = 1
            ComboBevelZ_SelectedIndexChanged(Nothing, Nothing)
            strNormeCatFilePath = Utils.GetNormeFolder
            If Not strNormeCatFilePath.EndsWith("\") Then strNormeCatFilePath = strNormeCatFilePath & "\"
            strNormeCatIniFile = strNormeCatFilePath & "Norme\Gears\Bevels\" & m_cBevel.FileData
            ' Commas become dots because Val only parses a dot as the decimal sign, so "1,5" gives
            ' 1.5; a non-numeric start gives 0. The variable z is reused later as the shape's Z
            ' coordinate.
            z0 = Val(ComboBevelM.SelectedItem.ToString.Replace(",", "."))
            z = Val(ComboBevelZ.Items(0).ToString.Replace(",", "."))
            ' The ByRef outputs are used only if the lookup returns True; otherwise
            ' AltezzaIntersezioneAssoc keeps its earlier value.
            If DataUtils.GetBevelDimensions(strNormeCatIniFile, z0, z, db, dd, ld, lk, lm, re, ra, rb, lambdad) Then
                ' Format 0 takes lambdad as is, while formats 1 and 2 subtract lk (lambdad 40 and
                ' lk 5 give 35); any other format leaves the value unchanged.
                If m_cBevel.DINFormat = 0 Then
                    m_cBevel.AltezzaIntersezioneAssoc = lambdad
                ElseIf m_cBevel.DINFormat = 1 Then
                    m_cBevel.AltezzaIntersezioneAssoc = lambdad - lk
                ElseIf m_cBevel.DINFormat = 2 Then
                    m_cBevel.AltezzaIntersezioneAssoc = lambdad - lk
                End If
            End If
        Else
            ' With a ratio of 1 or less, the handler runs on the current selection and the
            ' associated height equals the gear's own intersection height.
            ComboBevelZ_SelectedIndexChanged(Nothing, Nothing)
            m_cBevel.AltezzaIntersezioneAssoc = m_cBevel.AltezzaIntersezione
        End If
        ' This is evaluated after the combo handlers so the configuration code reflects the tooth
        ' count just selected.
        strCodeConfExt = EvaluateBevelExpressionCode(m_cBevel.CodeConf)

        ' The part number is overwritten in modes 0 and 2, or when the box is empty, so user text
        ' in modes 1 and 3 survives.
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "") Then
            If (TogglePNPrefix.Checked) Then
                txtPN.Text = txtBOMPrefix.Text & strCodeConfExt
            Else
                txtPN.Text = strCodeConfExt
            End If
        End If
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "") Then
            txtDescr.Text = m_cBevel.Description
        End If

        m_cBevel.PartNumber = txtPN.Text
        m_cBevel.Description = txtDescr.Text
        m_cBevel.AddToBOM = ToggleBOM.Checked

        'the first time create part with placment from sketch, (the first time the part doesn't exist)
        If (m_objShapePart Is Nothing) Then
            ' On first creation the part takes the sketch placement, and m_cIZElement is stored
            ' only here.
            m_objShapePart = m_cBevel.Create(m_cPlacement.Parent)
            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
            m_cIZElement = m_cBevel.IZElementPart
        Else 'if part exist create it in the same component (to mantain the link with the sketch)
            If (iUpdateMode = 1) Then
                ' Mode 1 rebuilds the geometry inside the existing part; other modes only refresh
                ' BOM fields.
                m_cBevel.CreateInPart(m_objShapePart)
            Else
                m_cBevel.setBOMInformations(m_objShapePart)
            End If
        End If
        ' The crown's heights are captured before the object is switched to the mate. They feed
        ' the offset in mode 1 and the mate's associated height.
        dR1 = m_cBevel.AltezzaIntersezione 'hsb
        dR11 = m_cBevel.AltezzaTotale 'hotb

        m_cBevel.IsCorona = False
        If (m_cBevel.RapportoTrasmissione > 1) Then
            ' Index 0 holds the other tooth count, so the mate is computed with it.
            ComboBevelZ.SelectedIndex = 0
            ComboBevelZ_SelectedIndexChanged(Nothing, Nothing)
        End If

        'create second part
        dRatio = m_cBevel.RapportoTrasmissione
        ' Inverting the ratio turns the same object into the mate, for example 2 becomes 0.5.
        ' dRatio keeps the original for the restore at the end.
        m_cBevel.RapportoTrasmissione = 1 / m_cBevel.RapportoTrasmissione
        dR2 = m_cBevel.AltezzaIntersezione
        dR22 = m_cBevel.AltezzaTotale
        m_cBevel.AltezzaIntersezioneAssoc = dR1

        strCodeConfExt = EvaluateBevelExpressionCode(m_cBevel.CodeConf)

        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "") Then
            If (TogglePNPrefix.Checked) Then
                txtPN.Text = txtBOMPrefix.Text & strCodeConfExt
            Else
                txtPN.Text = strCodeConfExt
            End If
        End If
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "") Then
            txtDescr.Text = m_cBevel.Description
        End If

        m_cBevel.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cBevel.PartNumber = txtPN.Text
        m_cBevel.Description = txtDescr.Text
        m_cBevel.AddToBOM = ToggleBOM.Checked

        vecPos = New ICAOCommon.ICVector4d
        vecRot = New ICAOCommon.ICVector4d
        mtxTra = New ICAOCommon.ICMatrix4d

        ' The first part's placement is read back so the mate can be positioned relative to it.
        Utils.GetShapePosition(m_objShapePart, x, y, z)
        Utils.GetShapeRotation(m_objShapePart, vecX, vecY, vecZ, angle)

        vecPos.X = x
        vecPos.Y = y
        vecPos.Z = z

        vecRot.X = vecX
        vecRot.Y = vecY
        vecRot.Z = vecZ

        ' Rotating by -angle brings the position into the first part's unrotated frame, so the Z
        ' and X offsets below run along its own axes.
        vecPos.RotateAboutArbitraryAxis(vecRot, -angle)

        ' A newly created mate is placed only by the mode 1 block below.
        If m_objShapePart1 Is Nothing Then
            m_objShapePart1 = m_cBevel.Create(m_cPlacement.Parent)
        Else
            If (iUpdateMode = 1) Then
                m_cBevel.CreateInPart(m_objShapePart1)
            Else
                m_cBevel.setBOMInformations(m_objShapePart1)
            End If
        End If

        If (iUpdateMode = 1) Then
            ' The mate is moved by the summed heights of both gears: up along Z by the crown's and
            ' back along X by the mate's, converted to scene units. It is then rotated back by
            ' +angle into world orientation.
            vecPos.Z = vecPos.Z + Utils.ConvertToSceneUnit(m_objShapePart.page, dR11 + dR1, m_cBevel.UnitOfMeasure)
            vecPos.X = vecPos.X - Utils.ConvertToSceneUnit(m_objShapePart.page, dR22 + dR2, m_cBevel.UnitOfMeasure)

            vecPos.RotateAboutArbitraryAxis(vecRot, angle)

            x1 = vecPos.X
            y1 = vecPos.Y
            z1 = vecPos.Z

            ' The matrix starts from the first part's rotation, has a 90-degree rotation applied,
            ' and is turned back into an axis and angle for the mate.
            mtxTra.SetRotationAboutArbitraryAxis(vecRot, angle, False)
            mtxTra.SetRotation(2, 90, True)
            mtxTra.GetAxisAndAngle(vecX1, vecY1, vecZ1, angle1)

            Utils.SetShapePosition(m_objShapePart1, x1, y1, z1)
            Utils.SetShapeRotation(m_objShapePart1, vecX1, vecY1, vecZ1, angle1)

            ' The page is refreshed so the tree lookups and interference checks see the new
            ' positions.
            m_objShapePart.page.update()

            'ricavo le istanze di shape a partire dalle part da passare alla funzione
            Dim shapeFirstChild As Object
            Dim shapeSecondChild As Object

            ' Both parts are mapped to their tree shapes in the active page. Their TSIDs then
            ' cross-link the pair so each bevel records its partner.
            shapeFirstChild = Utils.XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes(), m_objShapePart)

            shapeSecondChild = Utils.XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes(), m_objShapePart1)

            m_cBevel.SetAssociateBevel(m_objShapePart, shapeSecondChild.TSID)
            m_cBevel.SetAssociateBevel(m_objShapePart1, shapeFirstChild.TSID)

            ' The teeth are aligned only when fast mode is off and the DIN format is not 2.
            If (Not m_cBevel.FastMode And Not (m_cBevel.DINFormat = 2)) Then
                Dim i As Double
                Dim m_maxangle As Double

                ' vengono fatto uno 0.5° dentro lcorna e poi 0.5 nella parte dispari
                m_maxangle = 360.0 / m_cBevel.NumeroDenti / 3.0
                i = 0.0

                While (i <= m_maxangle)
                    ' Each interfering check turns the mate by 0.5 degrees, converted to radians.
                    ' The loop stops at the first clear position or at the limit, even if the
                    ' parts still interfere.
                    If (m_objShapePart.Page.CheckInterference(shapeFirstChild, shapeSecondChild)) Then
                        m_objShapePart1.Rotate(CType(3, IronCADCOMInterop.EyePositionAndAnchorComponentVariables), 0.5 * (Math.PI / 180.0))
                    Else
                        Exit While
                    End If
                    i = i + 0.5
                End While
            End If

        End If

        ' The crown's ratio is restored in every mode, so the next update starts again from the
        ' crown.
        m_cBevel.RapportoTrasmissione = dRatio

        m_bUpdateComponent = False
    End Sub

    ''' <summary>
    ''' Builds or updates a single sprocket part from the sprocket controls, following the same
    ''' material, part-number and create-or-update steps as the bevel.
    ''' </summary>
    Private Sub UpdateSprocket(ByVal iUpdateMode As Integer)
        Dim strGearMaterialFolder As String
        Dim strGearMaterialFileData As String
        Dim strCodeConf As String

        ' A sprocket is a single part, so any second shape left from a bevel pair is deleted from
        ' the scene and the reference is cleared.
        If Not m_objShapePart1 Is Nothing Then
            Dim scenutils As New ICAOCommon.SceneUtils
            scenutils.DeleteShape(m_objShapePart1)
            m_objShapePart1 = Nothing
            scenutils = Nothing
        End If

        m_cSprocket.AuthoredState = ToggleAuthoredSprocket.Checked
        m_cSprocket.FastMode = ToggleFastSprocket.Checked

        m_cSprocket.Material = ComboSprocketMaterial.SelectedItem

        m_cSprocket.IDTypeComponent = ComboSprocketType.SelectedIndex

        strGearMaterialFolder = Utils.GetMaterialFolder
        If Not strGearMaterialFolder.EndsWith("\") Then strGearMaterialFolder = strGearMaterialFolder & "\"
        strGearMaterialFileData = strGearMaterialFolder & "Gears.dat"

        ' The density comes from the same Gears.dat lookup, keyed by the sprocket material name.
        m_cSprocket.Density = DataUtils.GetMaterialDensity(strGearMaterialFileData, ComboSprocketMaterial.SelectedItem)

        strCodeConf = EvaluateSprocketExpressionCode(m_cSprocket.CodeConf)

        ' As with the bevel, the part number is replaced in modes 0 and 2, or when empty, and the
        ' description in modes 0 and 3, or when empty.
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "") Then
            If (TogglePNPrefix.Checked) Then
                txtPN.Text = txtBOMPrefix.Text & strCodeConf
            Else
                txtPN.Text = strCodeConf
            End If
        End If
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "") Then
            txtDescr.Text = m_cSprocket.Description
        End If

        m_cSprocket.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cSprocket.PartNumber = txtPN.Text
        m_cSprocket.Description = txtDescr.Text
        m_cSprocket.AddToBOM = ToggleBOM.Checked

        'the first time create part with placment from sketch, (the first time the part doesn't exist)
        If (m_objShapePart Is Nothing) Then
            ' First creation uses the sketch placement; later calls reuse the existing part to
            ' keep its link to the sketch.
            m_objShapePart = m_cSprocket.Create(m_cPlacement.Parent)

            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)

            m_cIZElement = m_cSprocket.IZElementPart
        Else 'if part exist create it in the same component (to mantain the link with the sketch)
            If (iUpdateMode = 1) Then
                m_cSprocket.CreateInPart(m_objShapePart)
            Else
                m_cSprocket.setBOMInformations(m_objShapePart)
            End If
        End If

        m_bUpdateComponent = False
    End Sub

    ''' <summary>
    ''' Builds or updates a single pulley part, using the same sequence as UpdateSprocket but with
    ''' the pulley controls and m_cPulley.
    ''' </summary>
    Private Sub UpdatePulley(ByVal iUpdateMode As Integer)
        Dim strGearMaterialFolder As String
        Dim strGearMaterialFileData As String
        Dim strCodeConf As String

        ' The mate shape from a bevel pair is removed, because a pulley occupies only the main
        ' shape.
        If Not m_objShapePart1 Is Nothing Then
            Dim scenutils As New ICAOCommon.SceneUtils
            scenutils.DeleteShape(m_objShapePart1)
            m_objShapePart1 = Nothing
            scenutils = Nothing
        End If

        m_cPulley.AuthoredState = ToggleAuthoredPulley.Checked
        m_cPulley.FastMode = ToggleFastPulley.Checked

        m_cPulley.Material = ComboPulleyMaterial.SelectedItem

        m_cPulley.IDTypeComponent = ComboPulleyType.SelectedIndex

        strGearMaterialFolder = Utils.GetMaterialFolder
        If Not strGearMaterialFolder.EndsWith("\") Then strGearMaterialFolder = strGearMaterialFolder & "\"
        strGearMaterialFileData = strGearMaterialFolder & "Gears.dat"

        m_cPulley.Density = DataUtils.GetMaterialDensity(strGearMaterialFileData, ComboPulleyMaterial.SelectedItem)

        ' The configuration code is evaluated from the pulley's CodeConf and becomes the automatic
        ' part number.
        strCodeConf = EvaluatePulleyExpressionCode(m_cPulley.CodeConf)

        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "") Then
            If (TogglePNPrefix.Checked) Then
                txtPN.Text = txtBOMPrefix.Text & strCodeConf
            Else
                txtPN.Text = strCodeConf
            End If
        End If
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "") Then
            txtDescr.Text = m_cPulley.Description
        End If

        m_cPulley.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cPulley.PartNumber = txtPN.Text
        m_cPulley.Description = txtDescr.Text
        m_cPulley.AddToBOM = ToggleBOM.Checked

        'the first time create part with placment from sketch, (the first time the part doesn't exist)
        If (m_objShapePart Is Nothing) Then
            m_objShapePart = m_cPulley.Create(m_cPlacement.Parent)

            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)

            m_cIZElement = m_cPulley.IZElementPart
        Else 'if part exist create it in the same component (to mantain the link with the sketch)
            ' As with the other types, mode 1 rebuilds the geometry and other modes only refresh
            ' BOM data.
            If (iUpdateMode = 1) Then
                m_cPulley.CreateInPart(m_objShapePart)
            Else
                m_cPulley.setBOMInformations(m_objShapePart)
            End If
        End If

        m_bUpdateComponent = False
    End Sub


    ''' <summary>
    ''' Each box is locked and greyed exactly when the Update methods overwrite it: mode 0 locks
    ''' both, 1 locks neither, 2 locks the part number and 3 locks the description. Indexes outside
    ''' 0 to 3 leave the boxes as they are.
    ''' </summary>
    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        If (ComboPNMode.SelectedIndex = 0) Then
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf (ComboPNMode.SelectedIndex = 1) Then
            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White
        ElseIf (ComboPNMode.SelectedIndex = 2) Then
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf (ComboPNMode.SelectedIndex = 3) Then
            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White
        End If
    End Sub

    'apre le deinizioni dei gruppi per aprire riquadri interessati problemi firma con parametro
    Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click
        ' Opens the main ini for the selected tab in Notepad, using the "runas" verb, so the user
        ' can edit it.
        Dim strNormeCatFilePath As String
        Dim strNormeCatFileName As String
        Dim ptnfamily As String

        strNormeCatFilePath = Utils.GetNormeFolder
        If Not strNormeCatFilePath.EndsWith("\") Then strNormeCatFilePath = strNormeCatFilePath & "\"

        strNormeCatFileName = strNormeCatFilePath

        ' Tabs 0 to 4 map to spurs, racks, bevels, sprockets and pulleys. Sprocket model 0 uses
        ' the Pinion folder and any other model uses Wheel, while a pulley uses its family name as
        ' a subfolder. On any other tab the path stays a folder, FileExists returns False, and
        ' nothing opens.
        Select Case (TabTypes.SelectedTab.Index)
            Case 0
                strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Spurs\Main_Spurs.ini"
            Case 1
                strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Racks\Main_Racks.ini"
            Case 2
                strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Bevels\Main_Bevels.ini"
            Case 3
                If (ComboSprocketModel.SelectedIndex = 0) Then
                    strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Sprockets\Pinion\Main_Sprockets.ini"
                Else
                    strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Sprockets\Wheel\Main_PlateWheels.ini"
                End If
            Case 4
                ptnfamily = ComboPulleyFamily.SelectedItem
                strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Pulleys\" & ptnfamily & "\Main_Pulleys.ini"
        End Select

        ' Any exception from starting the editor, such as a declined elevation prompt, is caught
        ' and ignored, so the click simply has no effect.
        If My.Computer.FileSystem.FileExists(strNormeCatFileName) Then
            Try
                Dim ps1 As ProcessStartInfo = New ProcessStartInfo("notepad.exe")
                ps1.Arguments = strNormeCatFileName
                ps1.Verb = "runas" ' run as administrator
                Process.Start(ps1)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the data file named by the current component's FileData, chosen the same way as the
    ''' main ini. The pulley subfolder comes from m_cPulley.Type here, not from the family combo.
    ''' </summary>
    Private Sub StatusLabelDatFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabelDatFile.Click
        Dim strNormeCatFilePath As String
        Dim strNormeCatFileName As String
        Dim ptnfamily As String

        strNormeCatFilePath = Utils.GetNormeFolder
        If Not strNormeCatFilePath.EndsWith("\") Then strNormeCatFilePath = strNormeCatFilePath & "\"

        strNormeCatFileName = strNormeCatFilePath

        Select Case (TabTypes.SelectedTab.Index)
            Case 0
                strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Spurs\" & m_cSpur.FileData
            Case 1
                strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Racks\" & m_cRack.FileData
            Case 2
                strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Bevels\" & m_cBevel.FileData
            Case 3
                If (ComboSprocketModel.SelectedIndex = 0) Then
                    strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Sprockets\Pinion\" & m_cSprocket.FileData
                Else
                    strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Sprockets\Wheel\" & m_cSprocket.FileData
                End If
            Case 4
                ptnfamily = ComboPulleyFamily.SelectedItem
                strNormeCatFileName = strNormeCatFileName & "Norme\Gears\Pulleys\" & m_cPulley.Type & "\" & m_cPulley.FileData
        End Select
        ' As in StatusLabel_Click, a missing file or a failed start leaves the click with no
        ' visible effect.
        If My.Computer.FileSystem.FileExists(strNormeCatFileName) Then
            Try
                Dim ps1 As ProcessStartInfo = New ProcessStartInfo("notepad.exe")
                ps1.Arguments = strNormeCatFileName
                ps1.Verb = "runas" 'run as administrator
                Process.Start(ps1)
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
