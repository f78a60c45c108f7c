' Records the coordinates of a drop or selection in an IronCAD scene and lists them in a shared
' coordinates dialog. The entry point is OnDragDropGetCoordinates, which resolves the application
' object, checks the licence, then calls GetCoordinatesOfDrop. That method takes one of three
' routes: a Shift-drop with shapes selected goes to EvaluateSelectedElements; a left drop uses the
' picked point; a right drop on a part uses its centre of gravity. Both position helpers fill the
' shared position, rotation and angle fields that the grid row and the optional arrow are built
' from. The dialog and the arrow shape are Shared, so they outlive one drop, and Terminate is what
' clears them.
Option Explicit On

Imports System.Math

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ICAOCommon
Imports interop.ICApiIronCAD

Imports IronCADCOMInterop
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Documents.Excel
Imports Infragistics.Win.UltraWinToolbars
Imports IPROGetICOpenDialogs


''' <summary>
''' Converts one hit into page-unit global coordinates, a rotation axis and an angle, then appends a
''' row to the dialog; one instance keeps the application and page objects from the latest drop.
''' </summary>
Public Class IPROSceneCoordinates

    Private m_cIZApp As IZBaseApp
    Private m_bDisplayArrow As Boolean
    Private m_objPage As Object
    Private m_objICAppl As Object
    Private m_iPrecision As Integer
    ''' <summary>
    ''' Shared across instances, so every instance adds rows to one dialog and moves one arrow until
    ''' Terminate sets these to Nothing.
    ''' </summary>
    Private Shared m_cDlg As dlgCoords
    Private Shared m_objShapeArrow As Object

    ''' <summary>
    ''' Written by setPositionInScene or SetShapePositionInScene and then read when the grid row is
    ''' filled, so those helpers must run before a row is added.
    ''' </summary>
    Private m_cVecPosition As ICVector4d
    Private m_cVecRotation As ICVector4d
    Private m_dRotAngle As Double

#Region "Properties"
    ''' <summary>
    ''' Add an arrow in scene 
    ''' </summary>
    Property DisplayArrow() As Boolean
        Get
            Return m_bDisplayArrow
        End Get
        Set(ByVal value As Boolean)
            ' Toggling hides or shows an arrow that already exists by suppressing it and
            ' refreshing its page; when there is no arrow yet, only the flag changes and
            ' createArrow uses it at the next drop.
            m_bDisplayArrow = value
            If Not m_objShapeArrow Is Nothing Then
                m_objShapeArrow.suppressed = Not m_bDisplayArrow
                m_objShapeArrow.page.update()
            End If

        End Set
    End Property
    ''' <summary>
    ''' Get the dialog precision
    ''' </summary>
    ReadOnly Property DialogPrecision
        Get
            Return m_iPrecision
        End Get
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Terminate all 
    ''' </summary>
    Public Sub Terminate()
        ' The dialog reference is dropped first, then the temporary arrow is deleted from the
        ' scene, so the next drop builds both again.
        m_cDlg = Nothing
        Dim cSceneUtils As New SceneUtils
        If Not m_objShapeArrow Is Nothing Then cSceneUtils.DeleteShape(m_objShapeArrow)
        m_objShapeArrow = Nothing
        cSceneUtils = Nothing
    End Sub
    ''' <summary>
    ''' This method must be handle in IronCADDragDropEventSink_OnDragDrop event
    ''' from your Imports
    ''' </summary>
    Public Sub OnDragDropGetCoordinates(ByVal pDragDropHook As Object)
        'you can check the Shift,Control etc..if you click on Add-in menu button
        'Then call this method or change it
        Dim cLicUtils As New IPROMain.IPROLic
        Dim lVal As Long = 0
        Dim lErrors As Long = 0
        Dim bLicenseOK As Boolean = False

        ' Keeps the hook's application and page for later calls; createArrow and the dialog parent
        ' window depend on them.
        m_objICAppl = pDragDropHook.application
        m_objPage = pDragDropHook.page
        m_cIZApp = Nothing
        ' Each lookup is wrapped on its own, so a missing property leaves m_cIZApp as Nothing; if
        ' both fail, GetCoordinatesOfDrop does nothing.
        Try
            m_cIZApp = m_objICAppl.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZApp Is Nothing Then
                m_cIZApp = m_objICAppl.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        'need to check license
        If (cLicUtils.IsIronCADAddinVersion) Then
            cLicUtils.SilentMode = False
            'for an addin
            Select Case cLicUtils.VerifyIronCADAddInLicense(m_cIZApp)
                Case IPROMain.IPROLic.LicenseAddinType.NormalAllShapes
                    bLicenseOK = True
                Case IPROMain.IPROLic.LicenseAddinType.FastenersAndSteels
                    bLicenseOK = True
            End Select

        Else
            'standard license
            cLicUtils.SilentMode = False
            ' The licence file is read from the application folder; the check passes only when the
            ' returned value minus the error count equals the fixed constant below.
            lVal = cLicUtils.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lErrors)
            If (lVal - lErrors) <> 15061985 Then
                bLicenseOK = False
            Else
                bLicenseOK = True
            End If
        End If
        cLicUtils = Nothing

        ' When the licence fails the method returns at once, so no coordinates, dialog row or
        ' arrow are produced.
        If Not bLicenseOK Then
            Exit Sub
        End If
        GetCoordinatesOfDrop(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub GetCoordinatesOfDrop(ByVal pDragDropHook As Object)

        ' Without an application object nothing at all happens, not even the dialog.
        If Not (m_cIZApp Is Nothing) Then
            Dim cIZSceneDoc As IZSceneDoc = m_cIZApp.ActiveDoc
            'first get precision of dialog box
            m_iPrecision = m_objPage.application.dialogprecision
            ' A Shift-drop with shapes selected lists every selected shape and returns before the
            ' selection is cleared or the drop point is used.
            If pDragDropHook.ShiftPressed Then
                If m_objPage.SelectedItems(EyeSelectedItemsTypes.eyeSelectionTypeShapes).Count > 0 Then
                    EvaluateSelectedElements(pDragDropHook, m_objPage.SelectedItems(CType(32, EyeSelectedItemsTypes)))
                    Exit Sub
                End If
            End If
            ' The selection is cleared on every ordinary drop, so a later Shift-drop only sees
            ' shapes the user selects after it.
            m_objPage.ClearSelectedItems()

            ' The button is read once and picks the route below: the left button uses the picked
            ' point and the right button uses the part's centre of gravity.
            Dim bRightButtonPressed As Boolean = pDragDropHook.RightButtonDown
            m_cVecPosition = New ICVector4d
            m_cVecRotation = New ICVector4d

            Dim dLocCoordX As Double, dLocCoordY As Double, dLocCoordZ As Double
            Dim dPathMatrix(15) As Double
            Dim cICMatrix As New ICAOCommon.ICMatrix4d

            ' Any error from GetFastenerParent is ignored, and the array still goes through the
            ' same conversion to a matrix.
            Try ' drop in part? take shape parent matrix -  IPRO special!
                pDragDropHook.GetFastenerParent(dPathMatrix)
            Catch ex As Exception : End Try
            ' Builds the parent transform that each position helper below multiplies into, with
            ' its translation turned into page units.
            cICMatrix = GetMatrix4dFromArray(dPathMatrix, pDragDropHook.Page)

            If Not bRightButtonPressed Then  'using left button

                '1. Drop on shape surface
                If pDragDropHook.HitElement IsNot Nothing Then
                    ' A hit on a face gives the exact picked point; without a hit the first entry
                    ' of the hook's hit point arrays is used.
                    dLocCoordX = pDragDropHook.HitElement.PickPointX
                    dLocCoordY = pDragDropHook.HitElement.PickPointY
                    dLocCoordZ = pDragDropHook.HitElement.PickPointZ
                Else ' 2. Do not drop on shape surface
                    dLocCoordX = pDragDropHook.HitPointX(0)
                    dLocCoordY = pDragDropHook.HitPointY(0)
                    dLocCoordZ = pDragDropHook.HitPointZ(0)
                End If

                ' Turns the local point and the hit normal into global position and rotation; the
                ' local values themselves stay for the LX to LZ columns.
                setPositionInScene(pDragDropHook, dLocCoordX, dLocCoordY, dLocCoordZ, cICMatrix)
            Else 'Using Right button
                Dim CGPart 'As IZPart

                ' Drop on part shape
                If pDragDropHook.HitElement IsNot Nothing Then
                    ' The part's centre of gravity replaces the picked point, so a right-drop on a
                    ' part records its centre and not the point clicked.
                    CGPart = pDragDropHook.HitElement.Part(False)
                    dLocCoordX = CGPart.AnalysisData.CenterOfGravityX
                    dLocCoordY = CGPart.AnalysisData.CenterOfGravityY
                    dLocCoordZ = CGPart.AnalysisData.CenterOfGravityZ
                Else ' No drop on part shape
                    dLocCoordX = pDragDropHook.HitPointX(0)
                    dLocCoordY = pDragDropHook.HitPointY(0)
                    dLocCoordZ = pDragDropHook.HitPointZ(0)
                End If
                setPositionInScene(pDragDropHook, dLocCoordX, dLocCoordY, dLocCoordZ, cICMatrix)
            End If
            ' The element column stays empty when nothing was hit.
            Dim stringpath As String = ""
            If Not pDragDropHook.HitElement Is Nothing Then
                ' The face's persistent ID is matched against the body's face IDs below to find
                ' the face that was hit.
                Dim iPersId As Long = pDragDropHook.HitElement.PersID
                Dim CGPart As Object = pDragDropHook.HitElement.Part(True)
                stringpath = GetShapePathName(CGPart.instanceshape)

                'check if spherical face, then use center of face
                Dim lTsid As Long = CGPart.tsid
                Dim cIZSceneDocUtil As IZSceneDocUtility
                cIZSceneDocUtil = cIZSceneDoc
                Dim cIZElement As IZElement
                cIZElement = cIZSceneDocUtil.GetElementById(lTsid)
                Dim cIZSceneElem As IZSceneElement
                cIZSceneElem = cIZElement

                Dim dMatrix As Object
                Dim cIZMathUtil As IZMathUtility
                cIZMathUtil = m_cIZApp
                Dim cIZPart As IZPart = cIZElement
                Dim cIZBody As IZBody = cIZPart.GetBody(True)
                Dim aFaceIds As Object = cIZBody.GetFaceIds()
                Dim bReversed As Boolean = False
                Dim cPtCenter As IZMathPoint = Nothing
                Dim dRadius As Double = 0.0
                Dim bArcSurface As Boolean = False

                Try
                    ' Only the first face whose ID matches is examined; Exit For ends the loop
                    ' after it even when that face is not a sphere.
                    For i As Integer = 0 To UBound(aFaceIds)
                        If iPersId = aFaceIds(i) Then
                            Dim cBodyFace As IZBodyFace
                            cBodyFace = cIZBody
                            ' A hit on a spherical face records the sphere's centre instead of the
                            ' pick point, which overrides the coordinates chosen above.
                            If cBodyFace.SurfaceType(aFaceIds(i)) = eZSurfaceType.Z_SURFACE_SPHERE Then
                                cBodyFace.GetSphereData(aFaceIds(i), bReversed, cPtCenter, dRadius)

                                ' The centre is in system units (metres) and goes to page units,
                                ' for example 0.025 m gives 25 in a scene in mm.
                                Dim cUnits As New IPROUnits(cIZElement)
                                dLocCoordX = cUnits.ConvertUnits(Nothing, cPtCenter.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                                dLocCoordY = cUnits.ConvertUnits(Nothing, cPtCenter.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                                dLocCoordZ = cUnits.ConvertUnits(Nothing, cPtCenter.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)


                                setPositionInScene(pDragDropHook, dLocCoordX, dLocCoordY, dLocCoordZ, cICMatrix)
                            End If
                            ' Any error in this block is swallowed, so the position from the
                            ' earlier branch stays in effect.
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            ' The dialog is created and shown once, parented to the application window through its
            ' handle; later drops reuse it while it stays set.
            If (m_cDlg Is Nothing) Then
                m_cDlg = New dlgCoords()
                m_cDlg.IPROGetCoords = Me
                Dim hwnd As Integer = m_objICAppl.hwnd
                Dim iWin32Handle As Win32HWNDWrapper = New Win32HWNDWrapper(hwnd)
                m_cDlg.Show(iWin32Handle)
            End If


            ' The new row is always the last one, so its index is Count minus 1; the grid row at
            ' that index receives the tag and the selection.
            Dim ultraRow As UltraDataRow = m_cDlg.UltraDataSource.Rows.Add()
            Dim i1 As Integer = (m_cDlg.UltraDataSource.Rows.Count - 1)

            ' The G columns hold the global position after the parent transform, rounded to the
            ' dialog precision.
            ultraRow("GX") = CType(Math.Round(m_cVecPosition.X, m_iPrecision), Object)
            ultraRow("GY") = CType(Math.Round(m_cVecPosition.Y, m_iPrecision), Object)
            ultraRow("GZ") = CType(Math.Round(m_cVecPosition.Z, m_iPrecision), Object)

            ' The L columns hold the point before the parent transform; after a sphere hit this is
            ' the sphere centre.
            ultraRow("LX") = CType(Math.Round(dLocCoordX, m_iPrecision), Object)
            ultraRow("LY") = CType(Math.Round(dLocCoordY, m_iPrecision), Object)
            ultraRow("LZ") = CType(Math.Round(dLocCoordZ, m_iPrecision), Object)

            ultraRow("ELM") = CType(stringpath, Object)
            ' The rotation is stored as "axisX;axisY;axisZ;angle" with commas replaced by dots, so
            ' the text keeps a dot decimal separator on comma-decimal cultures, for example
            ' "0;0;1;1.5707963267949".
            m_cDlg.GridCoords.Rows(i1).Tag = CType(m_cVecRotation.X.ToString.Replace(",", ".") & ";" & m_cVecRotation.Y.ToString.Replace(",", ".") & ";" & m_cVecRotation.Z.ToString.Replace(",", ".") & ";" & m_dRotAngle.ToString.Replace(",", "."), Object)

            ' Activating and selecting the newest row keeps the latest drop highlighted.
            m_cDlg.GridCoords.Rows(i1).Activated = True
            m_cDlg.GridCoords.Rows(i1).Selected = True


            ' The arrow follows only the latest drop, because createArrow reuses one shared shape.
            If m_bDisplayArrow Then
                createArrow(m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)
            End If
        End If
    End Sub
#End Region

#Region "Private methods"
    ''' <summary>
    ''' Evaluate the selected elements (multiple)
    ''' </summary>
    Private Sub EvaluateSelectedElements(ByVal pDragDropHook As Object, ByVal objTShapesSelected As Object)
        ' The selection collection is indexed from 1 to Count, and Nothing entries are skipped.
        Dim iNoShapesSel As Integer = objTShapesSelected.Count
        Dim jj As Integer
        For jj = 1 To iNoShapesSel
            Dim tShape As Object = Nothing
            tShape = objTShapesSelected.Item(jj)
            If Not tShape Is Nothing Then
                Dim stringpath As String = GetShapePathName(tShape.instanceshape)
                Dim dPathMatrix(15) As Double
                Dim cICMatrix As New ICAOCommon.ICMatrix4d

                Try 'drop in part? take shape parent matrix - IPRO special!
                    pDragDropHook.GetFastenerParent(dPathMatrix)
                Catch ex As Exception : End Try
                cICMatrix = GetMatrix4dFromArray(dPathMatrix, pDragDropHook.Page)

                ' New vectors for each shape, so a row never carries values left over from the
                ' previous shape.
                m_cVecPosition = New ICVector4d
                m_cVecRotation = New ICVector4d
                Dim dPosX As Double
                Dim dPosY As Double
                Dim dPosZ As Double
                ' The instance shape's own position goes to the L columns.
                Utils.GetShapePosition(tShape.instanceshape, dPosX, dPosY, dPosZ)
                ' Fills the shared rotation and angle from the shape's normal; the position it
                ' also writes is overwritten just below.
                SetShapePositionInScene(tShape, cICMatrix)

                Dim lTsid As Long = tShape.tsid
                Dim cIZSceneDocUtil As IZSceneDocUtility
                cIZSceneDocUtil = m_cIZApp.ActiveDoc
                Dim cIZElement As IZElement
                cIZElement = cIZSceneDocUtil.GetElementById(lTsid)
                Dim cIZSceneElem As IZSceneElement
                cIZSceneElem = cIZElement

                Dim dModX As Double
                Dim dModY As Double
                Dim dModZ As Double
                Dim dMatrix As IZMathMatrix
                ' The element's global transform gives the translation in system length units,
                ' which are then converted to page units for the G columns.
                dMatrix = cIZSceneElem.GetTransformToGlobal
                dMatrix.GetTranslation(dModX, dModY, dModZ)
                Dim cUnits As New IPROUnits(cIZElement)

                ' Only the position is replaced here; the rotation and angle written in the tag
                ' still come from SetShapePositionInScene.
                m_cVecPosition.X = cUnits.ConvertUnits(Nothing, dModX, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                m_cVecPosition.Y = cUnits.ConvertUnits(Nothing, dModY, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                m_cVecPosition.Z = cUnits.ConvertUnits(Nothing, dModZ, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)

                If (m_cDlg Is Nothing) Then
                    m_cDlg = New dlgCoords()
                    m_cDlg.IPROGetCoords = Me
                    Dim hwnd As Integer = m_objICAppl.hwnd
                    Dim iWin32Handle As Win32HWNDWrapper = New Win32HWNDWrapper(hwnd)
                    m_cDlg.Show(iWin32Handle)
                End If

                ' Each selected shape adds its own row, so the last shape in the selection ends up
                ' as the active row.
                Dim ultraRow As UltraDataRow = m_cDlg.UltraDataSource.Rows.Add()
                Dim i1 As Integer = (m_cDlg.UltraDataSource.Rows.Count - 1)

                ' m_iPrecision was read in GetCoordinatesOfDrop before the Shift branch.
                ultraRow("GX") = CType(Math.Round(m_cVecPosition.X, m_iPrecision), Object)
                ultraRow("GY") = CType(Math.Round(m_cVecPosition.Y, m_iPrecision), Object)
                ultraRow("GZ") = CType(Math.Round(m_cVecPosition.Z, m_iPrecision), Object)

                ' The L columns hold the raw shape position from the page, not a converted
                ' transform.
                ultraRow("LX") = CType(Math.Round(dPosX, m_iPrecision), Object)
                ultraRow("LY") = CType(Math.Round(dPosY, m_iPrecision), Object)
                ultraRow("LZ") = CType(Math.Round(dPosZ, m_iPrecision), Object)

                ultraRow("ELM") = CType(stringpath, Object)
                ' Uses the same dot-separated tag format as a single drop, so both kinds of row
                ' can be read back the same way.
                m_cDlg.GridCoords.Rows(i1).Tag = CType(m_cVecRotation.X.ToString.Replace(",", ".") & ";" & m_cVecRotation.Y.ToString.Replace(",", ".") & ";" & m_cVecRotation.Z.ToString.Replace(",", ".") & ";" & m_dRotAngle.ToString.Replace(",", "."), Object)

                m_cDlg.GridCoords.Rows(i1).Activated = True
                m_cDlg.GridCoords.Rows(i1).Selected = True

            End If
        Next
    End Sub
    ''' <summary>
    ''' Create a shape arrow 
    ''' </summary>
    Public Sub createArrow(ByVal dPosX As Double, ByVal dPosY As Double, ByVal dPosZ As Double, ByVal dRotX As Double, ByVal dRotY As Double, ByVal dRotZ As Double, ByVal dRotAngle As Double)
        ' Sizes the arrow from the camera scale. For a scale of 9, dCurrentZoom is 10 and
        ' dRelativeScale is 9.01 / 11 = 0.819, so dScale is 120 × 0.829 ≈ 99.5, with length 99.5
        ' and head size 24.9.
        Dim dScale As Double
        Dim dRelativeScale As Double
        Dim dZoom As Double
        Dim dCurrentZoom As Double = m_objPage.ActivePane().Camera().FieldOfView
        m_objPage.ActivePane().Camera().FieldOfView = dCurrentZoom
        dZoom = m_objPage.ActivePane.Camera.Scale
        dCurrentZoom = dZoom / 0.9
        dRelativeScale = (dZoom + 0.01) / (dCurrentZoom + 1)
        dScale = 120 * (dRelativeScale + 0.01)
        ' Above a camera scale of 90 the size is multiplied by 5. For a scale of 99 the base size
        ' is about 108.2 and becomes about 541.
        If dZoom > 90 Then dScale = dScale * 5
        Dim dblL As Double = dScale
        Dim dblH As Double = dScale / 4
        ' The arrow part is built once and only moved afterwards, so its size comes from the zoom
        ' at the first drop.
        If (m_objShapeArrow Is Nothing) Then
            'Create Shape
            Dim cSceneUtils As New SceneUtils
            Dim slddoc As Object = cSceneUtils.GetShapeHistory(m_objPage.shape)
            ' Added to the page's shape history as a part, with a fixed name for the temporary
            ' arrow.
            m_objShapeArrow = slddoc.Shapes(EyeShapeTypes.eyeShapeTypePart).Add()
            m_objShapeArrow.Name = "TMPShapeArrow"
            CreateIShapeArrow(m_objShapeArrow, dblH, dblL)
            Dim comps = m_objShapeArrow.Components(EyeShapeComponentTypes.eyeSolidComponent)
            Dim iComp = comps.item(1)
            Dim facefinish = iComp.SurfaceFinish
            ' Colours the first solid component magenta so the marker stands out from the model.
            facefinish.SurfaceColor = RGB(255, 0, 255)
        End If
        ' Rotation is set before position, and both take the axis, angle and page-unit point from
        ' the same drop.
        Utils.SetShapeRotation(m_objShapeArrow, dRotX, dRotY, dRotZ, dRotAngle)
        Utils.SetShapePosition(m_objShapeArrow, dPosX, dPosY, dPosZ)
        m_objShapeArrow.update()
        m_objPage.update()
    End Sub
    ''' <summary>
    ''' Create the arrow shape in ironcad
    ''' </summary>
    Private Function CreateIShapeArrow(ByVal objPart As Object, ByVal dblH As Double, ByVal dblL As Double) As Object
        ' The extrusion is added to the first part component of the new part, so the part needs
        ' that component to exist.
        Dim objChildPart As Object = objPart.Components(EyeShapeComponentTypes.eyePartComponent).Item(1)

        'For Shaft
        Dim objChildShpArrow As Object = objChildPart.Shapes(EyeShapeTypes.eyeShapeTypeExtrusion).Add()
        ' Both the shape and its anchor are set to the origin, so the profile coordinates below
        ' are measured from the arrow part's own origin.
        objChildShpArrow.Name = "TMPShape-Arrow"
        Utils.SetShapePosition(objChildShpArrow, 0, 0, 0)
        Utils.SetShapeAnchorPosition(objChildShpArrow, 0, 0, 0)

        ' The profile of the first linear component is the sketch the outline is drawn in.
        Dim objRadPrf1 As Object = objChildShpArrow.Components(EyeShapeComponentTypes.eyeShapeLinearComponent).Item(1)
        Dim objExtrusionComponentShape As Object = objRadPrf1.Profile
        Utils.SetShapePosition(objExtrusionComponentShape, 0, 0, 0)
        Dim objSldSegArc As Object = objExtrusionComponentShape.Components(EyeShapeComponentTypes.eyeSegmentComponent).Add()

        ' Draws a closed outline on one side of the profile's vertical axis with the tip at the
        ' origin. With H = 25 and L = 100 the points are (0,0), (25,75), (12.5,75), (12.5,325),
        ' (0,325) and back to (0,0), giving a head 3H long and a total length of 3L + H.
        objSldSegArc.SetStartPoint(0, 0)
        Call objSldSegArc.AddLineTo(dblH, dblH * 3)
        Call objSldSegArc.AddLineTo(dblH / 2, dblH * 3)
        Call objSldSegArc.AddLineTo(dblH / 2, dblL * 3 + dblH)
        Call objSldSegArc.AddLineTo(0, dblL * 3 + dblH)
        Call objSldSegArc.AddLineTo(0, 0)

        'Create shaft
        Dim objRadPrf2 As Object = objChildShpArrow.Components(EyeShapeComponentTypes.eyeShapeSolidComponent).Item(1)
        ' Changes the solid's union variable before the update so the new extrusion is built with
        ' that setting.
        objRadPrf2.Variable(EyeSolidComponentVariables.eyeVariableUnion).Value = EyeActivatedEditHandles.eyeNoHandle
        Call objChildShpArrow.Update()
        Call objChildShpArrow.ResetSizeBox()

        Return objChildShpArrow
    End Function

    '''<summary>
    ''' Get matrix4d from array(mtx)
    ''' </summary>
    ''' <param name="mtx">Matrix as array of doubles</param>
    ''' <param name="objPage"> It is Page object or Session object</param> 
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d
        ' Reads the 16-value array row by row into a 4×4 matrix, so index 4 × row + column fills
        ' position (row, column).
        Dim dMtx(3, 3) As Double
        Dim cUnitUtils As New UnitUtils
        Dim cICMatrix As New ICMatrix4d
        cUnitUtils.Page = objPage
        ' The rotation part and the last column are copied unchanged; only the translation in the
        ' bottom row needs unit conversion.
        dMtx(0, 0) = mtx(0) : dMtx(0, 1) = mtx(1) : dMtx(0, 2) = mtx(2) : dMtx(0, 3) = mtx(3)
        dMtx(1, 0) = mtx(4) : dMtx(1, 1) = mtx(5) : dMtx(1, 2) = mtx(6) : dMtx(1, 3) = mtx(7)
        dMtx(2, 0) = mtx(8) : dMtx(2, 1) = mtx(9) : dMtx(2, 2) = mtx(10) : dMtx(2, 3) = mtx(11)
        ' The translation row goes from system length units to page units. With system units in
        ' metres, 0.1 becomes 100 on a page in millimetres.
        dMtx(3, 0) = cUnitUtils.ConvertUnits(Nothing, mtx(12), UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dMtx(3, 1) = cUnitUtils.ConvertUnits(Nothing, mtx(13), UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dMtx(3, 2) = cUnitUtils.ConvertUnits(Nothing, mtx(14), UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        ' The final element is copied as it is, with no unit conversion.
        dMtx(3, 3) = mtx(15)
        cICMatrix.SetMatrix(dMtx)

        Return cICMatrix
    End Function
    ''' <summary>
    ''' Set Shape Position In Scene
    ''' </summary>
    ''' <param name="objTShape"></param>
    ''' <param name="mtxIC"></param>
    Private Sub SetShapePositionInScene(ByVal objTShape As Object, ByVal mtxIC As ICMatrix4d)

        Dim dZVector As ICVector4d
        Dim dZ As Double
        Dim cICmtx As IZMathMatrix
        Dim cICMatrix As ICMatrix4d
        Dim dX As Double
        Dim dY As Double
        Dim dZAxis As ICVector4d
        Dim dZPos As New ICVector4d
        Dim ptObj As ICVector4d
        Dim dRPX As Double
        Dim dRPY As Double
        Dim dRPZ As Double
        ' The shape's current position is the target point that the Z axis is moved onto.
        Utils.GetShapePosition(objTShape.instanceshape, dRPX, dRPY, dRPZ)
        Dim dirZRad As Double
        dZPos.SetPosition(dRPX, dRPY, dRPZ)

        ' The instance shape's normal gives the direction that the Z axis is turned to; it is
        ' normalised so that only its direction counts.
        objTShape.instanceshape.getNormal(dX, dY, dZ)
        dZVector = New ICVector4d
        dZVector.SetPosition(dX, dY, dZ)
        dZVector.Normalize()

        Dim cIZSceneElem As IZSceneElement
        Dim ptIC As ICVector4d
        Dim dVectorX As Double
        Dim dVectorY As Double
        Dim dVectorZ As Double
        Dim dAxisX As Double
        Dim dAxisY As Double
        Dim dAxisZ As Double

        dZAxis = New ICVector4d
        dZAxis.SetPosition(0, 0, 1)
        ptObj = New ICVector4d
        ptObj.SetPosition(0, 0, 0)

        cICMatrix = New ICMatrix4d
        ' Builds the transform that carries the origin and +Z onto the shape point and its normal,
        ' then applies the parent matrix on top.
        cICMatrix.SetRotationFromPtAndVecToPtAndVec(ptObj, dZAxis, dZPos, dZVector)
        ' The translation and the axis and angle are read from this combined matrix.
        cICMatrix.MultiplySelfByMatrix(mtxIC)

        cICMatrix.GetTranslation(dVectorX, dVectorY, dVectorZ)
        cICMatrix.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, dirZRad)

        ' When the combined matrix equals the parent matrix, the position is taken from the parent
        ' matrix applied to the point instead.
        If mtxIC.IsMatrixEqual(cICMatrix) Then
            ptIC = mtxIC.MultiplyByPoint(dZPos)
            ptIC.GetPosition(dVectorX, dVectorY, dVectorZ)
        End If

        ' Writes the results into the shared fields that the caller reads right after this call.
        m_cVecPosition.SetPosition(dVectorX, dVectorY, dVectorZ)
        m_cVecRotation.SetPosition(dAxisX, dAxisY, dAxisZ)

        m_dRotAngle = dirZRad
    End Sub
    ''' <summary>
    ''' Set Position to Shape
    ''' </summary>
    ''' <param name="hook"></param>
    ''' <param name="dPX"></param>
    ''' <param name="dPY"></param>
    ''' <param name="dPZ"></param>
    ''' <param name="mtxIC"></param>
    Private Sub setPositionInScene(ByVal hook As Object, ByVal dPX As Double, ByVal dPY As Double, ByVal dPZ As Double, ByVal mtxIC As ICMatrix4d)

        Dim dZVector As ICVector4d
        Dim dZ As Double
        Dim cICmtx As IZMathMatrix
        Dim cICMatrix As ICMatrix4d
        Dim dX As Double
        Dim dY As Double
        Dim dZAxis As ICVector4d
        Dim dZPos As New ICVector4d
        Dim ptObj As ICVector4d
        Dim dRPX As Double
        Dim dRPY As Double
        Dim dRPZ As Double
        ' The dropped point, already in page units, is the target of the Z-axis mapping.
        dZPos.SetPosition(dPX, dPY, dPZ)

        ' The hit normal is read at the index equal to the shape path count, and normalised below
        ' so that its length does not change the rotation.
        dX = hook.HitNormalX(hook.ShapePath.Count)
        dY = hook.HitNormalY(hook.ShapePath.Count)
        dZ = hook.HitNormalZ(hook.ShapePath.Count)
        dZVector = New ICVector4d
        dZVector.SetPosition(dX, dY, dZ)
        dZVector.Normalize()

        Dim cIZSceneElem As IZSceneElement
        Dim ptIC As ICVector4d
        Dim dVectorX As Double
        Dim dVectorY As Double
        Dim dVectorZ As Double
        Dim dAxisX As Double
        Dim dAxisY As Double
        Dim dAxisZ As Double


        dZAxis = New ICVector4d
        dZAxis.SetPosition(0, 0, 1)
        ptObj = New ICVector4d
        ptObj.SetPosition(0, 0, 0)

        cICMatrix = New ICMatrix4d
        ' Same mapping as in SetShapePositionInScene: origin and +Z onto the dropped point and its
        ' normal, then the parent matrix.
        cICMatrix.SetRotationFromPtAndVecToPtAndVec(ptObj, dZAxis, dZPos, dZVector)
        cICMatrix.MultiplySelfByMatrix(mtxIC)

        Dim dirZRad As Double
        cICMatrix.GetTranslation(dVectorX, dVectorY, dVectorZ)
        cICMatrix.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, dirZRad)

        ' Uses the same fallback as SetShapePositionInScene: when the combined matrix equals the
        ' parent matrix, the point transformed by the parent gives the position.
        If mtxIC.IsMatrixEqual(cICMatrix) Then
            ptIC = mtxIC.MultiplyByPoint(dZPos)
            ptIC.GetPosition(dVectorX, dVectorY, dVectorZ)
        End If

        '************* Fill With Rotation Angles *************************
        m_cVecPosition.SetPosition(dVectorX, dVectorY, dVectorZ)
        ' Axis and angle go to the shared fields and end up in the row tag and in the arrow
        ' rotation.
        m_cVecRotation.SetPosition(dAxisX, dAxisY, dAxisZ)
        m_dRotAngle = dirZRad
    End Sub

    ''' <summary>
    ''' Builds a backslash path by putting ancestor names in front of the shape name.
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String
        Dim strPath As String
        Dim cSceneUtils As New SceneUtils
        strPath = objShape.Name
        Dim objSParent = cSceneUtils.GetShapeParent(objShape)
        ' The immediate parent is always put in front. After that, each parent with SystemID > 0
        ' moves one level up, and the walk stops at the first ancestor whose SystemID is not
        ' positive.
        Do
            strPath = objSParent.Name & "\" & strPath
            ' For shape "Bolt" in "Asm1", where Asm1 has a positive SystemID and its parent has 0,
            ' the result is "Asm1\Bolt", because the loop ends before that parent's name is added.
            If objSParent.SystemID > 0 Then
                objSParent = cSceneUtils.GetShapeParent(objSParent)
            End If
        Loop While objSParent.SystemID > 0
        cSceneUtils = Nothing
        ' The returned path fills the grid's element column.
        Return strPath
    End Function

#End Region

End Class
