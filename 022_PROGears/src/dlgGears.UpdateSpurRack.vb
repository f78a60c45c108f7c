' Rebuilds a spur gear or a rack from the dialog's current control values and places it in the
' IronCAD scene. Each update routine first deletes the shape held in m_objShapePart1. It then
' copies the material, density, part number, description, BOM and dimension settings into the
' shared m_cSpur or m_cRack object. Next it either creates a new shape at the stored placement or
' updates the existing m_objShapePart. A spur gear dropped onto another gear or a rack then takes
' that part's module, is moved and rotated to mesh with it, and is turned in small steps until no
' interference is found.
Imports interop.ICApiIronCAD
Imports Wrapper

Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

    'variabili private della classe

#Region "Update"

#Region "frame Spur"

    ''' <summary>
    ''' An iUpdateMode of 1 rebuilds the geometry of an existing part, and any other value refreshes
    ''' only its BOM information. m_cPlacement must be set when no shape exists yet, because
    ''' creation reads its parent, position and rotation.
    ''' </summary>
    Private Sub UpdateSpur(ByVal iUpdateMode As Integer)
        Dim bIsModified As Boolean
        Dim strMatFolder As String
        Dim strMatFile As String
        Dim strPN As String
        Dim nCustom() As tCustomData

        ' The shape in m_objShapePart1 is removed from the scene and released before the gear is
        ' rebuilt.
        If m_objShapePart1 IsNot Nothing Then
            Dim SceneUtils As New ICAOCommon.SceneUtils
            SceneUtils.DeleteShape(m_objShapePart1)
            m_objShapePart1 = Nothing
            SceneUtils = Nothing
        End If

        m_cSpur.IDTypeComponent = ComboSpurType.SelectedIndex

        m_cSpur.AuthoredState = ToggleAuthoredSpur.Checked
        m_cSpur.FastMode = ToggleFastSpur.Checked
        m_cSpur.Material = ComboSpurMaterial.SelectedItem

        strMatFolder = Utils.GetMaterialFolder()

        ' A trailing backslash is added so the file name joins correctly, e.g. Mat becomes Mat\
        ' and then Mat\Gears.dat.
        If Not strMatFolder.EndsWith("\") Then
            strMatFolder = strMatFolder & "\"
        End If

        strMatFile = strMatFolder & "Gears.dat"

        ' The density is looked up in Gears.dat by the name of the selected material.
        m_cSpur.Density = DataUtils.GetMaterialDensity(strMatFile, ComboSpurMaterial.SelectedItem)

        strPN = EvaluateSpurExpressionCode(m_cSpur.CodeConf)

        ' Modes 0 and 2, or an empty box, overwrite the part number with the evaluated code,
        ' preceded by the BOM prefix when that toggle is on. Other modes keep what the user typed.
        ' VB's Or evaluates every operand.
        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "" Then
            If TogglePNPrefix.Checked Then
                txtPN.Text = txtBOMPrefix.Text & strPN
            Else
                txtPN.Text = strPN
            End If
        End If

        ' Modes 0 and 3, or an empty box, reset the description from the gear. The box values are
        ' then written back so the object holds exactly what is shown.
        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "" Then
            txtDescr.Text = m_cSpur.Description
        End If

        m_cSpur.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cSpur.PartNumber = txtPN.Text
        m_cSpur.Description = txtDescr.Text
        m_cSpur.AddToBOM = ToggleBOM.Checked

        Dim nCount As Integer
        Dim i As Integer

        ' The array gets RowCount + 1 slots. The loop fills slot i from grid row i, using column 0
        ' as the title and column 1 as the value.
        ReDim nCustom(0 To GridCustom.RowCount)

        If nCustom IsNot Nothing Then

            nCount = GridCustom.Rows.Count - 1
            For i = 0 To nCount

                nCustom(i).strTitle = GridCustom.Rows(i).Cells(0).Value
                nCustom(i).strValue = GridCustom.Rows(i).Cells(1).Value

            Next
        End If

        m_cSpur.CustomData = nCustom

        ' Dimensions are read from the controls only while txtSpurI is disabled. The comma is
        ' swapped for a dot because Val accepts only a dot as decimal separator and stops at the
        ' first other character: "2,5" would give 2, while "2.5" gives 2.5.
        If txtSpurI.Enabled = False Then
            m_cSpur.Modulo = Val(ComboSpurM.SelectedItem.ToString().Replace(",", "."))
            m_cSpur.NumeroDenti = Val(ComboSpurZ.SelectedItem.ToString().Replace(",", "."))
            m_cSpur.AltezzaTotale = Val(txtSpurA.Text.Replace(",", "."))
            m_cSpur.DiametroMozzo = Val(txtSpurDM.Text.Replace(",", "."))
            m_cSpur.DiamForo = Val(txtSpurD1.Text.Replace(",", "."))
            m_cSpur.Lunghezza = Val(txtSpurB.Text.Replace(",", "."))
            m_cSpur.RapportoTrasmissione = Val(txtSpurI.Text.Replace(",", "."))
        End If


        ' With no shape yet, the gear is created under the placement parent and given the stored
        ' position and rotation, and its element reference is kept in m_cIZElement.
        If (m_objShapePart Is Nothing) Then

            bIsModified = False
            m_objShapePart = m_cSpur.Create(m_cPlacement.Parent)

            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)

            m_cIZElement = m_cSpur.IZElementPart

        Else
            If (iUpdateMode = 1) Then
                m_cSpur.CreateInPart(m_objShapePart)
            Else
                m_cSpur.setBOMInformations(m_objShapePart)

            End If
        End If


        'controllo interferenza
        Dim nTeethNumber As Integer
        Dim nModule As Double
        Dim nDiameter As Double
        Dim nCenterDistance As Double
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim vX As Double
        Dim vY As Double
        Dim vZ As Double
        Dim vA As Double

        Dim ShapeInterf
        Dim nAngle As Double
        Dim nMaxAngle As Double
        Dim cRack As Rack
        Dim nDistance As Double


        ' Meshing is attempted only when the gear was dropped over an existing part. The spur test
        ' runs first, and the rack test is tried only if it fails.
        If (m_cPlacement IsNot Nothing) Then
            If (m_cPlacement.PartOverDrop IsNot Nothing) Then
                'trova la ruota a cui attaccare
                If (m_cSpur.IsSpurShape(m_cPlacement.PartOverDrop.instanceshape) = True) Then
                    'ok l'elemento agganciato è una ruota provo ad agganciarmi
                    nTeethNumber = m_cSpur.GetTeethNumbers(m_cPlacement.PartOverDrop.instanceshape)
                    ' The new gear takes the target gear's module, since meshing gears must share
                    ' it.
                    nModule = m_cSpur.GetModule(m_cPlacement.PartOverDrop.instanceshape)
                    m_cSpur.Modulo = nModule
                    nDiameter = m_cSpur.GetPrimitiveDiameter(m_cPlacement.PartOverDrop.instanceshape)
                    ' The center distance is derived from the target gear's tooth count.
                    nCenterDistance = m_cSpur.CalcInterasse(nTeethNumber)

                    ' The target's rotation is copied first so both gears share an orientation
                    ' before the mesh position is computed.
                    Utils.GetShapeRotation(m_cPlacement.PartOverDrop.instanceshape, vX, vY, vZ, vA)
                    Utils.SetShapeRotation(m_objShapePart, vX, vY, vZ, vA)

                    ' The position is computed from the target shape, the center distance and the
                    ' drop point's X and Y. The geometry is rebuilt and moved there, and the page
                    ' is updated so the interference check sees the new state.
                    m_cSpur.setGearPositionRespectGear(m_cPlacement.PartOverDrop.instanceshape, nCenterDistance, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, x, y, z)
                    m_cSpur.CreateInPart(m_objShapePart)
                    Utils.SetShapePosition(m_objShapePart, x, y, z)
                    m_objShapePart.Page.update()


                    ' The search is skipped if either gear is in fast mode. While the two parts
                    ' interfere, the gear turns 0.1 degree per step (0.1 × π/180 ≈ 0.001745
                    ' radians) and stops at the first clear position. The limit is three tooth
                    ' pitches: 20 teeth give 360/20 × 3 = 54 degrees, about 540 steps. If it still
                    ' interferes at the limit, it stays where the last step left it.
                    If m_cSpur.FastMode = False And m_cSpur.GetFastMode(m_cPlacement.PartOverDrop.instanceshape) = False Then
                        ShapeInterf = Utils.XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes, m_objShapePart)
                        nMaxAngle = 360 / m_cSpur.NumeroDenti * 3
                        For nAngle = 0 To nMaxAngle Step 0.1
                            If m_objShapePart.Page.CheckInterference(ShapeInterf, m_cPlacement.PartOverDrop) Then
                                m_objShapePart.Rotate(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAndAnchor, 0.1 * (Math.PI / 180))
                            Else
                                Exit For
                            End If
                        Next

                    End If

                Else
                    ' When the target is not a gear, it is tested as a rack.
                    cRack = New Rack
                    If (cRack.IsRackShape(m_cPlacement.PartOverDrop.instanceshape)) Then
                        ' Here nModule holds the rack's pitch-line height, and nDistance holds the
                        ' module read from the rack.
                        nModule = cRack.GetPrimitiveHeight(m_cPlacement.PartOverDrop.instanceshape)
                        nDistance = m_cSpur.GetModule(m_cPlacement.PartOverDrop.instanceshape)
                        m_cSpur.Modulo = nDistance

                        'rotate
                        Utils.GetShapeRotation(m_cPlacement.PartOverDrop.instanceshape, vX, vY, vZ, vA)
                        Utils.SetShapeRotation(m_objShapePart, vX, vY, vZ, vA)
                        ' The offset is the pitch-line height plus the gear's pitch radius, e.g. a
                        ' height of 20 and a DiamPrimitivo of 40 give 20 + 40/2 = 40. Unlike the
                        ' gear case, the drop point's Z is passed as well.
                        m_cSpur.setGearPositionRespectRack(m_cPlacement.PartOverDrop.instanceshape, nModule + (m_cSpur.DiamPrimitivo / 2), m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z, x, y, z)
                        m_cSpur.CreateInPart(m_objShapePart)
                        Utils.SetShapePosition(m_objShapePart, x, y, z)
                        m_objShapePart.Page.update()


                        ' This uses the same 0.1-degree stepped rotation and three-pitch limit as
                        ' the gear case, this time checked against the rack.
                        If m_cSpur.FastMode = False And cRack.GetFastMode(m_cPlacement.PartOverDrop.instanceshape) = False Then
                            Dim RackShapeInterf = Utils.XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes, m_objShapePart)
                            Dim nRackAngle As Double
                            Dim nRackMaxAngle As Double = 360 / m_cSpur.NumeroDenti * 3

                            For nRackAngle = 0 To nRackMaxAngle Step 0.1
                                If m_objShapePart.Page.CheckInterference(RackShapeInterf, m_cPlacement.PartOverDrop) Then
                                    m_objShapePart.Rotate(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAndAnchor, 0.1 * (Math.PI / 180))
                                Else
                                    Exit For
                                End If
                            Next

                        End If

                    End If
                End If
            End If


        End If
        ' The flag is cleared after every spur update, whether or not meshing was attempted.
        m_bUpdateComponent = False
    End Sub

    ''' <summary>
    ''' Follows the same flow as UpdateSpur, without custom data or mesh positioning. iUpdateMode
    ''' has the same meaning here.
    ''' </summary>
    Private Sub UpdateRack(ByVal iUpdateMode As Integer)
        Dim strMatFolder As String
        Dim strMatFile As String
        Dim strPN As String

        If m_objShapePart1 IsNot Nothing Then
            Dim SceneUtils As New ICAOCommon.SceneUtils
            SceneUtils.DeleteShape(m_objShapePart1)
            m_objShapePart1 = Nothing
            SceneUtils = Nothing
        End If

        m_cRack.AuthoredState = ToggleAuthoredRack.Checked
        m_cRack.FastMode = ToggleFastRack.Checked
        m_cRack.IDTypeComponent = ComboRackType.SelectedIndex
        m_cRack.Material = ComboRackMaterial.SelectedItem

        strMatFolder = Utils.GetMaterialFolder()

        If Not strMatFolder.EndsWith("\") Then
            strMatFolder = strMatFolder & "\"
        End If

        strMatFile = strMatFolder & "Gears.dat"

        m_cRack.Density = DataUtils.GetMaterialDensity(strMatFile, ComboRackMaterial.SelectedItem)


        ' The values are parsed with the comma replaced by a dot, as in UpdateSpur. They are
        ' stored before the part-number code is evaluated.
        m_cRack.Spessore = Val(txtRackB.Text.Replace(",", "."))
        m_cRack.AltezzaPrimitiva = Val(txtRackHo.Text.Replace(",", "."))
        m_cRack.Altezza = Val(txtRackA.Text.Replace(",", "."))
        m_cRack.Spessore = Val(txtRackB.Text.Replace(",", "."))
        m_cRack.Lunghezza = Val(txtRackLength.Text.Replace(",", "."))

        strPN = EvaluateRackExpressionCode(m_cRack.CodeConf)

        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "" Then
            If TogglePNPrefix.Checked Then
                txtPN.Text = txtBOMPrefix.Text & strPN
            Else
                txtPN.Text = strPN
            End If
        End If


        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "" Then
            txtDescr.Text = m_cRack.Description
        End If

        m_cRack.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cRack.PartNumber = txtPN.Text
        m_cRack.Description = txtDescr.Text
        m_cRack.AddToBOM = ToggleBOM.Checked

        ' With no shape yet, the rack is created and placed at the stored position and rotation.
        ' Otherwise it is rebuilt or has only its BOM data refreshed, depending on iUpdateMode.
        If (m_objShapePart Is Nothing) Then

            m_objShapePart = m_cRack.Create(m_cPlacement.Parent)
            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
            m_cIZElement = m_cRack.IZElementPart

        Else
            If (iUpdateMode = 1) Then
                m_cRack.CreateInPart(m_objShapePart)
            Else
                m_cRack.setBOMInformations(m_objShapePart)

            End If
        End If
        ' The flag is cleared once the rack update is done.
        m_bUpdateComponent = False
    End Sub

#End Region

#End Region

End Class
