' Provides a WinForms control that renders a DXF model through a GDI renderer and lets the user
' pan, zoom and pick camera markers drawn over it. One model-to-screen matrix, rebuilt by
' CalculateTo2DTransform from the model bounds, the zoom factor and a screen-space pan offset,
' drives drawing and every screen/model coordinate conversion. Mouse and key events go first to an
' active window-zoom rectangle, then to the selected camera in camera-activation mode, then to the
' current interactor. Reference bitmaps are added to the model as DXF images, and the parent
' dialog's camera combo box and status labels are kept in step with the selection.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports WW.Cad.Base
Imports WW.Cad.Drawing
Imports WW.Cad.Drawing.GDI
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Objects
Imports WW.Drawing
Imports WW.Math
Imports WW.Math.Geometry

Public Class SketcherCtrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Replaced wholesale by NewDoc; the renderer's drawables must be rebuilt with CreateDrawables
    ''' whenever this or its entities change.
    ''' </summary>
    Private m_cModel As DxfModel
    ''' <summary>
    ''' Recreated with a white-background config by SetView, ScaleReferenceImage and the image
    ''' loaders, so the red-foreground config from the constructor lasts only until one of those
    ''' runs.
    ''' </summary>
    Private m_cGDIGraphics3D As GDIGraphics3D
    ''' <summary>
    ''' Model-space rectangle that CalculateTo2DTransform fits into the client area; set from
    ''' measured entities, camera positions or the unit-based default in UpdateBound.
    ''' </summary>
    Private m_cModelBounds As Bounds3D
    ''' <summary>
    ''' Always identity here; it is multiplied onto the view matrix before the renderer gets it.
    ''' </summary>
    Private m_cModelTransform As Matrix4D = Matrix4D.Identity
    ''' <summary>
    ''' Pan offset in screen pixels, applied after zoom so a pixel delta can be added to it
    ''' directly.
    ''' </summary>
    Private m_cVecTranslation As Vector3D = Vector3D.Zero
    Private m_cPointLastMouseLocation As Point
    ''' <summary>
    ''' Anchor for middle-button panning; moved to the cursor after each pan step so offsets stay
    ''' incremental.
    ''' </summary>
    Private m_cPointMouseClickLocation As Point
    Private m_cPointMouseLastClickPosition As Point
    ''' <summary>
    ''' Zoom about the client centre; 1.0 means the model bounds just fill the client area minus a
    ''' 5-pixel margin.
    ''' </summary>
    Private m_dZoomFactor As Double = 1.0
    Private m_bMouseDown As Boolean
    ''' <summary>
    ''' GDI copy of the 2D affine part of the view matrix, disposed and rebuilt on each
    ''' recalculation.
    ''' </summary>
    Private m_cTransform As Drawing2D.Matrix
    Private m_cLastCenterPoint As Vector3D = Vector3D.Zero
    Private m_cDragOffset As New PointF(0, 0)
    Private m_iActiveCommand As commandType
    Private m_iActiveViewCommand As commandView
    Private m_iDefaultCommand As commandType
    Private m_strImageReferenceFile As String
    Private m_dImageReferenceScale As Double
    Private m_cCamerasArray As ArrayList
    Private m_cWinZoom As WinZoom
    Private WithEvents m_cCameraInteractor As Camera
    Private m_strMessagePrompt As String
    ''' <summary>
    ''' The most recently added reference image; ScaleReferenceImage only ever scales this one.
    ''' </summary>
    Private m_cImageRef As DxfImage
    Private m_cActiveCamera As Camera
    Private m_bEditingCamera As Boolean
    Private m_iStandardView As Integer
    ''' <summary>
    ''' InitializeComponent runs before the renderer exists, so any resize it triggers finds
    ''' m_cGDIGraphics3D as Nothing and CalculateTo2DTransform does nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' All painting goes through OnPaint with double buffering, which avoids flicker when the
        ' whole model is redrawn on every pan step.
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserMouse, True)
        SetStyle(ControlStyles.UserPaint, True)
        UpdateStyles()
        DoubleBuffered = True
        ' The starting renderer uses the control's back color and draws every entity in red.
        Dim cConfig As New GraphicsConfig(BackColor)
        cConfig.FixedForegroundColor = Color.Red
        m_cGDIGraphics3D = New GDIGraphics3D(cConfig)
        m_cModel = New DxfModel
        ' These initial 1000 × 1000 bounds match what UpdateBound gives for centimetres, the unit
        ' set two lines below.
        m_cModelBounds = New Bounds3D(0, 0, 0, 1000, 1000, 0)
        m_cGDIGraphics3D.CreateDrawables(m_cModel)
        m_cModel.Header.InsUnits = DrawingUnits.Centimeters
        m_cWinZoom = New WinZoom(Me)
        m_cCamerasArray = New ArrayList
        ' Must exist before CalculateTo2DTransform runs, because that method disposes the old
        ' matrix unconditionally.
        m_cTransform = New Drawing2D.Matrix
        CalculateTo2DTransform()
    End Sub

    Public Property Units() As DrawingUnits
        Get
            Return m_cModel.Header.InsUnits
        End Get
        Set(ByVal Value As DrawingUnits)
            m_cModel.Header.InsUnits = Value
            ' Changing units resets the bounds to the default extent for the new unit; the view
            ' matrix picks this up the next time it is recalculated.
            UpdateBound()
        End Set
    End Property

    Public WriteOnly Property DefaultActiveCommand() As commandType
        Set(ByVal Value As commandType)
            m_iDefaultCommand = Value
        End Set
    End Property

    Public ReadOnly Property ActiveCommand() As commandType
        Get
            Return m_iActiveCommand
        End Get
    End Property

    Public ReadOnly Property ActiveViewCommand() As commandView
        Get
            Return m_iActiveViewCommand
        End Get
    End Property

    ''' <summary>
    ''' Visible height in unzoomed pixels; a 600-pixel control at zoom 2 gives 300.
    ''' </summary>
    Public ReadOnly Property ScreenHeight() As Double
        Get
            Return Height / m_dZoomFactor
        End Get
    End Property

    ''' <summary>
    ''' Items are cast to Camera, so the list may hold only Camera objects.
    ''' </summary>
    Public Property CamerasList() As ArrayList
        Get
            Return m_cCamerasArray
        End Get
        Set(ByVal cNewCamerasList As ArrayList)
            If Not m_cCamerasArray Is Nothing Then
                m_cCamerasArray.Clear()
            End If
            m_cCamerasArray = cNewCamerasList
            ' Each camera is bound back to this control through SketcherControl.
            For Z As Integer = 0 To m_cCamerasArray.Count - 1
                Dim cOpening As Camera = CType(m_cCamerasArray(Z), Camera)
                cOpening.SketcherControl = Me
            Next
        End Set
    End Property

    Public Property ActiveCamera() As Camera
        Get
            Return m_cActiveCamera
        End Get
        Set(ByVal Value As Camera)
            m_cActiveCamera = Value
        End Set
    End Property

    Public ReadOnly Property ZoomLevel() As Double
        Get
            Return m_dZoomFactor
        End Get
    End Property

    Public ReadOnly Property Transform() As Drawing2D.Matrix
        Get
            Return m_cTransform
        End Get
    End Property

    Public ReadOnly Property DxfModel() As DxfModel
        Get
            Return m_cModel
        End Get
    End Property

    Public ReadOnly Property GDIGraphics() As GDIGraphics3D
        Get
            Return m_cGDIGraphics3D
        End Get
    End Property

    Public ReadOnly Property LastClickPosition() As Point
        Get
            Return m_cPointMouseLastClickPosition
        End Get
    End Property

    Public ReadOnly Property MessagePrompt() As String
        Get
            Return m_strMessagePrompt
        End Get
    End Property

    Public ReadOnly Property StandardView() As Integer
        Get
            Return m_iStandardView
        End Get
    End Property

    ''' <summary>
    ''' Updates the status labels at once so the prompt matches the new command.
    ''' </summary>
    Public Sub SetActiveCommand(ByVal iActiveCommand As commandType)
        m_iActiveCommand = iActiveCommand
        DisplayCommandPrompt()
    End Sub

    ''' <summary>
    ''' Returns early when the view command is unchanged.
    ''' </summary>
    Public Sub SetActiveViewCommand(ByVal iActiveCommand As commandView)
        If iActiveCommand = m_iActiveViewCommand Then Exit Sub
        m_iActiveViewCommand = iActiveCommand
    End Sub

    ''' <summary>
    ''' The previous interactor is disabled before the switch, so at most one receives events.
    ''' Passing Nothing only disables it; any other object must be a Camera or the cast throws.
    ''' </summary>
    Public Sub ActivateInteractor(ByVal cInteractor As Object)
        If m_cCameraInteractor IsNot Nothing Then
            m_cCameraInteractor.DisableInteractor()
        End If
        ' The field is declared WithEvents, so assigning it also moves the UpdateCameraList
        ' handler to the new camera.
        m_cCameraInteractor = CType(cInteractor, Camera)
        If cInteractor IsNot Nothing Then
            m_cCameraInteractor.ActivateInteractor(Me)
        End If
    End Sub

    ''' <summary>
    ''' Returns the control to its idle state: no interactor, no selected cameras and the default
    ''' command with its prompt.
    ''' </summary>
    Public Sub DisableInteractor()
        If m_cCameraInteractor IsNot Nothing Then
            m_cCameraInteractor.DisableInteractor()
        End If
        m_cCameraInteractor = Nothing
        ClearSelection()
        m_iActiveCommand = m_iDefaultCommand
        DisplayCommandPrompt()
        SetActiveCommand(m_iDefaultCommand)
    End Sub

    ''' <summary>
    ''' Resets pan and zoom, then frames the union of the model's measured entity bounds and the
    ''' camera positions; with no entities only the camera bounds are used, and if they fail the
    ''' sentinel test below the previous bounds stay.
    ''' </summary>
    Public Sub FitToScreen()
        m_cVecTranslation = Vector3D.Zero
        m_dZoomFactor = 1.0
        Dim cPmin As New Point3D(9999999999, 9999999999, 0)
        Dim cPmax As New Point3D(-9999999999, -9999999999, 0)
        ' Camera bounds are gathered first so they can be merged with the entity bounds below.
        Dim cBounds As Bounds3D = getCameraBounds()
        ' A fresh Bounds3D is needed because BoundingBox adds to the bounds it is given.
        If m_cModel.Entities.Count > 0 Then
            m_cModelBounds = New Bounds3D
        End If
        If m_cModel.Entities.Count > 0 Then
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
            ' The union is taken only when the camera bounds differ from the sentinel extremes
            ' that getCameraBounds starts from.
            If cBounds.Min <> cPmax And cBounds.Max <> cPmin Then
                Dim X1 As Double = Math.Min(cBounds.Corner1.X, m_cModelBounds.Corner1.X)
                Dim Y1 As Double = Math.Min(cBounds.Corner1.Y, m_cModelBounds.Corner1.Y)
                Dim X2 As Double = Math.Max(cBounds.Corner2.X, m_cModelBounds.Corner2.X)
                Dim Y2 As Double = Math.Max(cBounds.Corner2.Y, m_cModelBounds.Corner2.Y)
                m_cModelBounds = New Bounds3D(X1, Y1, 0, X2, Y2, 0)
            End If
        Else
            ' With no entities, the camera bounds replace the model bounds under the same sentinel
            ' test.
            If cBounds.Min <> cPmax And cBounds.Max <> cPmin Then
                m_cModelBounds = cBounds
            End If
        End If
        If Not m_cModel Is Nothing Then
            ' The returned matrix omits m_cModelTransform, which is identity here, so assigning it
            ' gives the same result as the assignment inside the call.
            Dim p As Matrix4D = CalculateTo2DTransform()
            m_cGDIGraphics3D.To2DTransform = p
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Each step multiplies or divides the zoom by 1.1 about the client centre, so two steps up
    ''' from 1.0 give 1.21.
    ''' </summary>
    Public Sub ZoomUp()
        m_dZoomFactor *= 1.1
        ApplyZoom()
    End Sub

    Public Sub ZoomDown()
        m_dZoomFactor /= 1.1
        ApplyZoom()
    End Sub

    ''' <summary>
    ''' Arms the rubber-band zoom; until it finishes, mouse events and painting go to WinZoom rather
    ''' than to any interactor.
    ''' </summary>
    Public Sub ZoomWindow()
        m_cWinZoom.IsActive = True
    End Sub

    ''' <summary>
    ''' Shows one standard view by making the entity at index iView the only visible one of the
    ''' first three; these line up with the top, front and right images in the order
    ''' OpenImageReferenceFiles adds them. iView must be a valid entity index.
    ''' </summary>
    Public Sub SetView(ByVal iView As Integer)
        m_iStandardView = iView
        ' With three or fewer entities visibility is left alone and only the view is refitted.
        If m_cModel.Entities.Count > 2 Then
            m_cModel.Entities(0).Visible = False
            m_cModel.Entities(1).Visible = False
            m_cModel.Entities(2).Visible = False
            m_cModel.Entities(iView).Visible = True
        End If
        ' A new renderer is built so the changed visibility appears in the drawables.
        m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
        m_cGDIGraphics3D.CreateDrawables(m_cModel)
        CalculateTo2DTransform()
        FitToScreen()
        ' After fitting, the view is zoomed out one step (1 / 1.1) to leave a margin around the
        ' visible image.
        m_dZoomFactor /= 1.1
        ApplyZoom()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Uses the inverse of the renderer's full transform, so the result is in model coordinates,
    ''' matching what ConvertModelPoint2Video maps forward.
    ''' </summary>
    Public Function ConvertVideoPoint2Model(ByVal cScreenSpaceCoordinates As Point2D) As Point2D
        Dim m As Matrix4D = m_cGDIGraphics3D.To2DTransform.GetInverse()
        Return CType(m.TransformTo2D(cScreenSpaceCoordinates), Point2D)
    End Function

    Public Function ConvertVideoPoint2Model(ByVal cScreenSpaceCoordinates As Point) As Point2D
        Dim m As Matrix4D = m_cGDIGraphics3D.To2DTransform.GetInverse()
        Return CType(m.TransformTo2D(cScreenSpaceCoordinates), Point2D)
    End Function

    ''' <summary>
    ''' Forward mapping through the renderer's current transform, converted to an integer screen
    ''' Point.
    ''' </summary>
    Public Function ConvertModelPoint2Video(ByVal cModelPoint As Point2D) As Point
        Return CType(m_cGDIGraphics3D.To2DTransform.Transform(cModelPoint), Point)
    End Function

    ''' <summary>
    ''' Drops cameras and model, resets the view and frames the default extent for the model's
    ''' units; returns True on every path that completes.
    ''' </summary>
    Public Function NewDoc() As Boolean
        ClearSelection()
        m_cCamerasArray.Clear()
        m_cVecTranslation = Vector3D.Zero
        m_dZoomFactor = 1.0
        m_cModel = New DxfModel
        m_cGDIGraphics3D.CreateDrawables(m_cModel)
        ' A unitless new model is given millimetres, so UpdateBound produces a 10000 × 10000
        ' default extent.
        If (m_cModel.Header.InsUnits = DrawingUnits.Unitless) Then
            m_cModel.Header.InsUnits = DrawingUnits.Millimeters
        End If
        ' Bounds must be set before FitToScreen, which keeps them when there are no entities to
        ' measure.
        UpdateBound()
        FitToScreen()

        Return True
    End Function

    Public Sub UpdateDrawing()
        m_cGDIGraphics3D.CreateDrawables(m_cModel)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Deselects every camera but leaves m_cActiveCamera as it is.
    ''' </summary>
    Public Sub ClearSelection()
        For Each o As Camera In m_cCamerasArray
            o.IsSelected = False
        Next
    End Sub

    ''' <summary>
    ''' Resizing recomputes the view transform for the new client size.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        CalculateTo2DTransform()
        Invalidate()
    End Sub

    ''' <summary>
    ''' A middle-button double click restores the fitted view.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        If (e.Button = MouseButtons.Middle) Then
            FitToScreen()
        End If
    End Sub

    ''' <summary>
    ''' All three location fields take the press point; the pan anchor and last click are later read
    ''' by panning and LastClickPosition.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        m_cPointLastMouseLocation = e.Location
        m_cPointMouseClickLocation = e.Location
        m_cPointMouseLastClickPosition = e.Location

        m_bMouseDown = True

        ' An armed window zoom takes the press and no interactor sees it.
        If m_cWinZoom.IsActive Then
            m_cWinZoom.ProcessMouseButtonDown(e)
            Invalidate()
        Else
            ' In camera-activation mode the active camera becomes the interactor and handles the
            ' press as a selection; it is dropped if that press deselected it, and the general
            ' interactor dispatch is skipped.
            If m_iActiveCommand = commandType.Cmd_ActivateCamera Then
                If Not m_cActiveCamera Is Nothing Then
                    Me.ActivateInteractor(m_cActiveCamera)
                    m_cActiveCamera.ProcessMouseButtonDownOnSelection(e)
                    If Not m_cActiveCamera.IsSelected Then
                        m_cActiveCamera = Nothing
                    End If
                    Exit Sub
                End If
            End If
            ' Other presses go to the current interactor, with a repaint only when it reports a
            ' change.
            If Not m_cCameraInteractor Is Nothing Then
                If m_cCameraInteractor.ProcessMouseButtonDown(e) Then
                    Invalidate()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The window zoom is applied only when WinZoom reports a finished rectangle; otherwise the
    ''' rubber band is repainted.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        m_bMouseDown = False
        If m_cWinZoom.IsActive Then
            If m_cWinZoom.ProcessMouseButtonUp(e) Then
                ApplyZoomWindow()
            Else
                Invalidate()
            End If
        Else
            ' Middle-button releases end a pan and are not passed on.
            If e.Button <> MouseButtons.Middle Then
                If Not m_cCameraInteractor Is Nothing Then
                    If m_cCameraInteractor.ProcessMouseButtonUp(e) Then
                        Invalidate()
                    End If
                End If

                ' A right click ends camera editing and deselects all cameras.
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    m_bEditingCamera = False
                    ClearSelection()
                End If

                ' A left release in camera-activation mode covers three cases: a still-selected
                ' active camera keeps editing, a deselected one ends editing and resets the
                ' interactor, and with no active camera the click point is used to pick the
                ' nearest camera.
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If m_iActiveCommand = commandType.Cmd_ActivateCamera Then
                        If Not m_cActiveCamera Is Nothing Then
                            ' The camera is reactivated as interactor before the release is
                            ' forwarded, so it receives the event even if another interactor was
                            ' current.
                            If m_cActiveCamera.IsSelected Then
                                Me.ActivateInteractor(m_cActiveCamera)
                                m_cActiveCamera.ProcessMouseButtonUp(e)
                                m_bEditingCamera = True
                                updateCameraList()
                            Else
                                updateCameraList()
                                m_bEditingCamera = False
                                m_cActiveCamera = Nothing
                                DisableInteractor()
                            End If
                        Else
                            ' Editing restarts only if SelectClosedCamera found a camera near the
                            ' click and set m_cActiveCamera.
                            m_bEditingCamera = False
                            m_cActiveCamera = Nothing
                            SelectClosedCamera(e.Location)
                            If Not m_cActiveCamera Is Nothing Then
                                updateCameraList()
                                m_bEditingCamera = True
                            End If
                        End If
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Scans cameras in list order and stops at the first close to the point, which becomes
    ''' selected and active; cameras before it are deselected and those after it keep their state.
    ''' With no hit every camera is deselected and the combo box shows no camera.
    ''' </summary>
    Private Function SelectClosedCamera(ByVal cPoint As Point) As Boolean
        Dim bFound As Boolean = False
        For Z As Integer = 0 To m_cCamerasArray.Count - 1
            Dim cOpening As Camera = CType(m_cCamerasArray(Z), Camera)
            If cOpening.IsElementCloseToPoint(cPoint) Then
                cOpening.IsSelected = True
                m_cActiveCamera = cOpening
                updateCameraList()
                bFound = True
                Return bFound
            Else
                cOpening.IsSelected = False
            End If
        Next
        ' Reached only when no camera matched, so this moves the combo box to index 0.
        updateCameraList()

        Return bFound
    End Function

    ''' <summary>
    ''' Mirrors the selection into the parent dialog's combo box, where index 0 means no camera and
    ''' camera Z sits at Z + 1; only the first selected camera is shown.
    ''' </summary>
    Private Sub updateCameraList()
        Dim cForm As dlgViewCameras = CType(Me.ParentForm, dlgViewCameras)
        For Z As Integer = 0 To m_cCamerasArray.Count - 1
            Dim cOpening As Camera = CType(m_cCamerasArray(Z), Camera)
            If cOpening.IsSelected Then
                Try
                    ' Errors raised by the dialog while updating are swallowed so a mouse event
                    ' never fails here.
                    cForm.ComboCameraList.SelectedIndex = Z + 1
                    cForm.UpdateCameraInfo()
                Catch ex As Exception
                End Try
                Exit Sub
            End If
        Next
        Try
            cForm.ComboCameraList.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike ClearSelection, this also drops the active camera and repaints.
    ''' </summary>
    Public Sub UnselectCamera()
        m_cActiveCamera = Nothing
        For Each o As Camera In m_cCamerasArray
            o.IsSelected = False
        Next
        Invalidate()
    End Sub

    ''' <summary>
    ''' Dispatches by the same priority as OnMouseDown; a left drag on the active camera in
    ''' activation mode is handled as a selection drag and nothing else runs.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If m_cWinZoom.IsActive Then
            m_cWinZoom.ProcessMouseMove(e)
            Invalidate()
        Else
            If m_iActiveCommand = commandType.Cmd_ActivateCamera Then
                If Not m_cActiveCamera Is Nothing Then
                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        Me.ActivateInteractor(m_cActiveCamera)
                        m_cActiveCamera.ProcessMouseMoveOnSelection(e)
                        Exit Sub
                    End If
                End If
            End If
            If Not m_cCameraInteractor Is Nothing Then
                If m_cCameraInteractor.ProcessMouseMove(e) Then
                    Invalidate()
                End If
            End If
            ' Middle-button drags pan: the pixel offset since the last anchor is added to the pan
            ' vector, so moving from (100, 100) to (110, 95) adds (10, -5).
            If e.Button = MouseButtons.Middle Then
                If Not m_bMouseDown Then
                Else
                    Invalidate()
                    Dim xOffset As Integer = e.X - m_cPointMouseClickLocation.X
                    Dim yOffset As Integer = e.Y - m_cPointMouseClickLocation.Y
                    m_cVecTranslation += New Vector3D(xOffset, yOffset, 0)
                    CalculateTo2DTransform()
                    Invalidate()
                    ' Moving the anchor makes the next offset relative to this position instead of
                    ' the press point.
                    m_cPointMouseClickLocation = e.Location
                End If

            Else
                ' Any other move shows the model coordinates under the cursor, rounded to two
                ' decimals, in the parent dialog's status bar.
                Dim cPointTemp As Point2D = ConvertVideoPoint2Model(New Point2D(e.X, e.Y))
                m_cPointLastMouseLocation = e.Location
                Try
                    Dim R As dlgViewCameras = CType(Me.ParentForm, dlgViewCameras)
                    R.TsLblActiveCoord.Text = "X: " & CStr(Math.Round(cPointTemp.X, 2)) & "  Y: " & CStr(Math.Round(cPointTemp.Y, 2))
                    DisplayCommandPrompt()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the localized command name and prompt for the status bar; failures reading resources
    ''' or the parent dialog are ignored.
    ''' </summary>
    Private Sub DisplayCommandPrompt()
        Try
            Dim strTemp As String = My.Resources.CMD_None
            Dim strPrompt As String = ""
            ' The interactor's own prompt is the default, and camera-activation mode replaces it.
            If Not m_cCameraInteractor Is Nothing Then strPrompt = m_cCameraInteractor.Prompt

            Select Case m_iActiveCommand
                Case commandType.Cmd_None
                    strTemp = My.Resources.CMD_None
                Case commandType.Cmd_PlaceCamera
                    strTemp = My.Resources.CMD_PlaceCamera
                Case commandType.Cmd_ActivateCamera
                    strTemp = My.Resources.CMD_ActivateCamera
                    strPrompt = My.Resources.PROMPT_SELECT_CAMERA
                    ' Once a camera is active the prompt asks for its points instead of for a
                    ' camera.
                    If Not m_cActiveCamera Is Nothing Then
                        strPrompt = My.Resources.PROMPT_SELECT_CAMERA_POINTS
                    End If
            End Select

            Dim R As dlgViewCameras = CType(Me.ParentForm, dlgViewCameras)
            R.tsLblActiveCmd.Text = strTemp
            R.tsLblPrompt.Text = strPrompt
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Zooms about the cursor. The matrix from before the zoom change maps the cursor into the
    ''' model, the new matrix maps that model point back to screen, and the difference is added to
    ''' the pan offset so the model point stays under the cursor.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        Dim cTemp2DTransform As Matrix4D = CalculateTo2DTransform()

        ' Scrolling toward the user (negative delta) zooms in by 1.1 and the other way zooms out;
        ' a zero delta leaves the zoom unchanged.
        Dim iSign As Integer = Math.Sign(e.Delta)
        If iSign < 0 Then
            m_dZoomFactor *= 1.1
        ElseIf iSign > 0 Then
            m_dZoomFactor /= 1.1
        End If

        Dim cPoint1 As New Point3D(e.X, e.Y, 0)
        Dim cInverse As Matrix4D = cTemp2DTransform.GetInverse()
        Dim cPoint2 As Point3D = cInverse.Transform(cPoint1)

        ' Recomputed with the new zoom but the old pan offset.
        Dim cTempTransform As Matrix4D = CalculateTo2DTransform()
        Dim cPoint3 As Point3D = cTempTransform.Transform(cPoint2)

        ' Example in a 400 × 300 client with no pan: zooming to 1.1 moves the point under (300,
        ' 150) to (310, 150), so (-10, 0) is added and it returns to 300.
        m_cVecTranslation += cPoint1 - cPoint3
        CalculateTo2DTransform()
        Invalidate()
    End Sub

    ''' <summary>
    ''' The interactor sees each key first; Escape then ends it whatever it returned.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If Not m_cCameraInteractor Is Nothing Then
            If m_cCameraInteractor.ProcessKeyPress(e) Then
                Invalidate()
            End If
        End If

        If e.KeyChar = Chr(27) Then ' escape key
            DisableInteractor()
            Invalidate()
            SetActiveCommand(m_iDefaultCommand)
        End If
    End Sub

    ''' <summary>
    ''' Delete removes every selected camera and resets the active camera, interactor, command and
    ''' the dialog's list and combo box.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Delete Then
            ' Iterating backwards keeps removals from shifting indices not yet visited.
            For I As Integer = m_cCamerasArray.Count - 1 To 0 Step -1
                ' ArrayList items are typed Object, so IsSelected is resolved at run time.
                If m_cCamerasArray.Item(I).IsSelected = True Then
                    m_cCamerasArray.RemoveAt(I)
                End If
            Next
            Invalidate()
            m_cActiveCamera = Nothing
            DisableInteractor()
            Invalidate()
            SetActiveCommand(m_iDefaultCommand)
            Dim cForm As dlgViewCameras = CType(Me.ParentForm, dlgViewCameras)
            cForm.UpdateCameraList()
            cForm.ComboCameraList.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Layers are drawn in order: model, then all camera markers, then either the zoom rectangle or
    ''' the interactor overlay, never both.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        m_cGDIGraphics3D.Draw(e.Graphics, ClientRectangle)
        If Me.m_cCamerasArray.Count > 0 Then
            For Each o As Camera In m_cCamerasArray
                o.DrawCamera(e.Graphics)
            Next
        End If

        If m_cWinZoom.IsActive Then
            m_cWinZoom.ProcessOnPaint(e.Graphics)
        Else
            If Not m_cCameraInteractor Is Nothing Then
                m_cCameraInteractor.ProcessOnPaint(e.Graphics)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads up to three reference images (top, front, right), each placed at its start point and
    ''' scaled by its own factor. Only the top image affects the return value; failures loading
    ''' front or right are swallowed.
    ''' </summary>
    Public Function OpenImageReferenceFiles(ByVal cSetCamera As IPROSetCameras) As Boolean
        Dim bOK As Boolean = False
        ' An empty file name skips that view.
        If Not cSetCamera.ImageFileTop = "" Then
            Try
                'Create a dxf image based on the bitmaps
                Dim bmp1 As Bitmap = New Bitmap(cSetCamera.ImageFileTop)
                ' The bitmap is opened only to read its pixel size for the image definition and is
                ' disposed right after.
                Dim dxfImage1 As New DxfImageDef(m_cModel)
                dxfImage1.Filename = cSetCamera.ImageFileTop
                dxfImage1.Size = New Size2D(bmp1.Width, bmp1.Height)
                ' With a 1 × 1 default pixel size, each pixel spans the length of the image's axis
                ' vectors, which ScaleReferenceImage sets.
                dxfImage1.DefaultPixelSize = New Size2D(1, 1)
                dxfImage1.ImageIsLoaded = True
                m_cModel.Images.Add(dxfImage1)
                bmp1.Dispose()
                bmp1 = Nothing
                'add the image to the model
                m_cImageRef = New Entities.DxfImage
                ' The entity refers to the definition added to the model's image table above.
                m_cImageRef.ImageDef = dxfImage1
                m_cImageRef.InsertionPoint = New Point3D(cSetCamera.StartPointTop.X, cSetCamera.StartPointTop.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()
                m_cModel.Entities.Add(m_cImageRef)
                m_cVecTranslation = Vector3D.Zero
                m_dZoomFactor = 1.0
                ' The renderer is rebuilt and the bounds remeasured so the new image is drawn and
                ' framed.
                m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New Bounds3D()
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
                CalculateTo2DTransform()
                Invalidate()
                ' Scales m_cImageRef, the image just added, and refits the view again.
                ScaleReferenceImage(cSetCamera.ScaleTop)
                bOK = True

            Catch ex As Exception
            End Try
        End If
        If Not cSetCamera.ImageFileFront = "" Then
            Try
                'Create a dxf image based on the bitmaps
                Dim bmp1 As Bitmap = New Bitmap(cSetCamera.ImageFileFront)
                Dim dxfImage1 As New DxfImageDef(m_cModel)
                dxfImage1.Filename = cSetCamera.ImageFileFront
                dxfImage1.Size = New Size2D(bmp1.Width, bmp1.Height)
                dxfImage1.DefaultPixelSize = New Size2D(1, 1)
                dxfImage1.ImageIsLoaded = True
                m_cModel.Images.Add(dxfImage1)
                bmp1.Dispose()
                bmp1 = Nothing
                'add the image to the model
                m_cImageRef = New Entities.DxfImage
                m_cImageRef.ImageDef = dxfImage1
                m_cImageRef.InsertionPoint = New Point3D(cSetCamera.StartPointFront.X, cSetCamera.StartPointFront.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()
                ' Front and right images start hidden; SetView chooses which standard image is
                ' visible.
                m_cImageRef.Visible = False
                m_cModel.Entities.Add(m_cImageRef)
                m_cVecTranslation = Vector3D.Zero
                m_dZoomFactor = 1.0
                m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New Bounds3D()
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
                CalculateTo2DTransform()
                Invalidate()
                ScaleReferenceImage(cSetCamera.ScaleFront)

            Catch ex As Exception
            End Try
        End If
        If Not cSetCamera.ImageFileRight = "" Then
            Try
                'Create a dxf image based on the bitmaps
                Dim bmp1 As Bitmap = New Bitmap(cSetCamera.ImageFileRight)
                Dim dxfImage1 As New DxfImageDef(m_cModel)
                dxfImage1.Filename = cSetCamera.ImageFileRight
                dxfImage1.Size = New Size2D(bmp1.Width, bmp1.Height)
                dxfImage1.DefaultPixelSize = New Size2D(1, 1)
                dxfImage1.ImageIsLoaded = True
                m_cModel.Images.Add(dxfImage1)
                bmp1.Dispose()
                bmp1 = Nothing
                'add the image to the model
                m_cImageRef = New Entities.DxfImage
                m_cImageRef.ImageDef = dxfImage1
                m_cImageRef.InsertionPoint = New Point3D(cSetCamera.StartPointRight.X, cSetCamera.StartPointRight.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()
                m_cImageRef.Visible = False
                m_cModel.Entities.Add(m_cImageRef)
                m_cVecTranslation = Vector3D.Zero
                m_dZoomFactor = 1.0
                m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New Bounds3D()
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
                CalculateTo2DTransform()
                Invalidate()
                ScaleReferenceImage(cSetCamera.ScaleRight)

            Catch ex As Exception
            End Try
        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Loads one reference image at a given insertion point and scale; returns True and records the
    ''' file name only if every step succeeds.
    ''' </summary>
    Public Function OpenImageReferenceFile(ByVal strFile As String, ByVal cPtIns As ICAOCommon.ICVector4d, ByVal dScale As Double) As Boolean
        Dim bOK As Boolean = False
        If Not strFile = "" Then
            Try
                'Create a dxf image based on the bitmaps
                Dim bmp1 As Bitmap = New Bitmap(strFile)
                Dim dxfImage1 As New DxfImageDef(m_cModel)
                dxfImage1.Filename = strFile
                dxfImage1.Size = New Size2D(bmp1.Width, bmp1.Height)
                dxfImage1.DefaultPixelSize = New Size2D(1, 1)
                dxfImage1.ImageIsLoaded = True
                m_cModel.Images.Add(dxfImage1)
                bmp1.Dispose()
                bmp1 = Nothing
                'add the image to the model
                m_cImageRef = New Entities.DxfImage
                m_cImageRef.ImageDef = dxfImage1
                m_cImageRef.InsertionPoint = New Point3D(cPtIns.X, cPtIns.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()
                m_cModel.Entities.Add(m_cImageRef)
                m_cVecTranslation = Vector3D.Zero
                m_dZoomFactor = 1.0
                m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New Bounds3D()
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
                CalculateTo2DTransform()
                Invalidate()
                ScaleReferenceImage(dScale)
                m_strImageReferenceFile = strFile
                bOK = True

            Catch ex As Exception
            End Try
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Loads one reference image aligned to a scene box: its origin goes to BoundPoint1, a closed
    ''' red rectangle outlines the box, and the scale stretches the image width across the box.
    ''' </summary>
    Public Function OpenImageReferenceFile(ByVal strFile As String, ByVal SceneBoundingBox As GARSAVIKElementBoundingBox) As Boolean
        Dim bOK As Boolean = False
        If Not strFile = "" Then
            Try
                'Create a dxf image based on the bitmaps
                Dim bmp1 As Bitmap = New Bitmap(strFile)
                Dim dxfImage1 As New DxfImageDef(m_cModel)
                dxfImage1.Filename = strFile
                dxfImage1.Size = New Size2D(bmp1.Width, bmp1.Height)
                dxfImage1.DefaultPixelSize = New Size2D(1, 1)
                dxfImage1.ImageIsLoaded = True
                m_cModel.Images.Add(dxfImage1)
                bmp1.Dispose()
                bmp1 = Nothing
                'add the image to the model
                m_cImageRef = New Entities.DxfImage
                m_cImageRef.ImageDef = dxfImage1
                ' Only the X and Y of the box corners are used; the image and outline lie in the Z
                ' = 0 plane.
                m_cImageRef.InsertionPoint = New Point3D(SceneBoundingBox.BoundPoint1.X, SceneBoundingBox.BoundPoint1.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()
                m_cModel.Entities.Add(m_cImageRef)
                ' The four vertices go around the rectangle spanned by BoundPoint1 and
                ' BoundPoint2.
                Dim dxfLwPoly As New DxfLwPolyline
                dxfLwPoly.Color = Entities.EntityColors.Red
                dxfLwPoly.Closed = True
                dxfLwPoly.Vertices.Add(New Point2D(SceneBoundingBox.BoundPoint1.X, SceneBoundingBox.BoundPoint1.Y))
                dxfLwPoly.Vertices.Add(New Point2D(SceneBoundingBox.BoundPoint2.X, SceneBoundingBox.BoundPoint1.Y))
                dxfLwPoly.Vertices.Add(New Point2D(SceneBoundingBox.BoundPoint2.X, SceneBoundingBox.BoundPoint2.Y))
                dxfLwPoly.Vertices.Add(New Point2D(SceneBoundingBox.BoundPoint1.X, SceneBoundingBox.BoundPoint2.Y))
                m_cModel.Entities.Add(dxfLwPoly)
                m_cVecTranslation = Vector3D.Zero
                m_dZoomFactor = 1.0
                m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New Bounds3D()
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
                CalculateTo2DTransform()
                Invalidate()
                ' Model units per pixel: a box from X = 0 to X = 500 with a 1000-pixel-wide image
                ' gives 0.5.
                Dim dWidth As Double = SceneBoundingBox.BoundPoint2.X - SceneBoundingBox.BoundPoint1.X
                Dim dScale As Double = dWidth / dxfImage1.Size.X
                ScaleReferenceImage(dScale)
                m_strImageReferenceFile = strFile
                bOK = True
            Catch ex As Exception
            End Try

        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Sets both axis vectors of the latest reference image to length dScaleValue, so each pixel
    ''' covers that many model units, then resets pan and zoom and reframes the model. Any
    ''' exception, including when no image has been loaded, is swallowed.
    ''' </summary>
    Public Sub ScaleReferenceImage(ByVal dScaleValue As Double)
        Try
            m_cImageRef.XAxis = New Vector3D(dScaleValue, 0.0, 0.0)
            m_cImageRef.YAxis = New Vector3D(0.0, dScaleValue, 0.0)
            m_cVecTranslation = Vector3D.Zero
            m_dZoomFactor = 1.0
            m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
            m_cGDIGraphics3D.CreateDrawables(m_cModel)
            m_cModelBounds = New Bounds3D()
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
            CalculateTo2DTransform()
            Invalidate()
            ' The scale is recorded only after all the steps above succeed.
            m_dImageReferenceScale = dScaleValue
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the model-to-screen matrix, installs it on the renderer and returns it without
    ''' m_cModelTransform. Read right to left: the model bounds map into the client area with a
    ''' 5-pixel margin and Y flipped, then the zoom applies about the client centre, then the pan
    ''' offset in pixels.
    ''' </summary>
    Private Function CalculateTo2DTransform() As Matrix4D
        Dim to2d As Matrix4D
        Dim bOk As Boolean = False
        ' Image boundary offset in pixels
        Dim iOffset As Double = 5
        ' Stays identity when the model or bounds are missing, and the GDI matrix is then built
        ' from it.
        Dim m As Matrix4D = Matrix4D.Identity
        ' Does nothing until the constructor has created the renderer.
        If Not m_cGDIGraphics3D Is Nothing Then
            If Not m_cModel Is Nothing And Not m_cModelBounds Is Nothing Then
                Dim cenY As Double = Me.ClientSize.Height / 2
                Dim cenX As Double = Me.ClientSize.Width / 2
                ' Corner1 maps to the bottom-left inset corner and Corner2 to the top-right, which
                ' turns model Y-up into screen Y-down. With zoom 1.1 in a 400 × 300 client, a
                ' point 100 pixels right of centre moves to 110 pixels right of centre.
                m = Transformation4D.Translation(m_cVecTranslation) * Transformation4D.Translation(cenX, cenY, 0) * Transformation4D.Scaling(m_dZoomFactor) * Transformation4D.Translation(-cenX, -cenY, 0) * DxfUtil.GetScaleTransform(m_cModelBounds.Corner1, m_cModelBounds.Corner2, m_cModelBounds.Center, New Point3D(iOffset, Me.ClientSize.Height - iOffset, 0), New Point3D(Me.ClientSize.Width - iOffset, iOffset, 0), New Point3D(Me.ClientSize.Width / 2, Me.ClientSize.Height / 2, 0))
                m_cGDIGraphics3D.To2DTransform = m * m_cModelTransform
                to2d = m
            End If

            ' The previous GDI matrix is disposed before it is replaced.
            m_cTransform.Dispose()
            '' Set gdi transform to correct the pixel misalignment for gdi
            m_cTransform = New Drawing2D.Matrix(CSng(m.M00), CSng(m.M01), CSng(m.M10), CSng(m.M11), CSng(m.M03), CSng(m.M13))
        End If

        Return to2d
    End Function

    ''' <summary>
    ''' Applies a zoom-factor change made by ZoomUp or ZoomDown.
    ''' </summary>
    Private Sub ApplyZoom()
        CalculateTo2DTransform()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Zooms so the dragged rectangle fills the client area and centres it there; a rectangle with
    ''' a near-zero width or height is ignored.
    ''' </summary>
    Private Sub ApplyZoomWindow()
        Dim cSize As Vector2D = m_cWinZoom.Corner2 - m_cWinZoom.Corner1
        If MathUtil.AreApproxEqual(cSize.X, 0) Or MathUtil.AreApproxEqual(cSize.Y, 0) Then
            Exit Sub
        End If
        Dim to2d As Matrix4D = CalculateTo2DTransform()

        ' The smaller ratio keeps the whole rectangle visible: a 100 × 50 rectangle in a 400 × 300
        ' client gives min(4, 6) = 4.
        Dim scaleFactor As Double = Math.Min(ClientSize.Width / cSize.X, ClientSize.Height / cSize.Y)
        m_dZoomFactor *= scaleFactor
        Dim cWinZoomCenter As Point3D = CType((m_cWinZoom.Corner1 + 0.5 * cSize), Point3D)
        ' The rectangle centre is mapped into the model with the matrix from before the zoom
        ' change.
        Dim cWorldCenter As Point3D = to2d.GetInverse().Transform(cWinZoomCenter)
        Dim Temp2DTransform As Matrix4D = CalculateTo2DTransform()
        Temp2DTransform.TransformTo2D(cWorldCenter)
        Dim cScreenCenter As Point3D = Temp2DTransform.Transform(cWorldCenter)
        ' The pan offset moves by the gap between the client centre and where that model point now
        ' lands, which places it at the centre.
        m_cVecTranslation += New Point3D(Me.ClientSize.Width * 0.5, Me.ClientSize.Height * 0.5, 0) - cScreenCenter
        CalculateTo2DTransform()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Sets default bounds for an empty drawing: a square from the origin with side 10 × a per-unit
    ''' factor. Millimetres, centimetres and metres each give a 10 m square (10000, 1000 and 10
    ''' units); inches, feet and yards give 10000, 1000 and 10; other units give 1000.
    ''' </summary>
    Private Sub UpdateBound()
        Dim dFactor As Double = 100.0

        Select Case m_cModel.Header.InsUnits
            Case DrawingUnits.Millimeters
                dFactor = 1000.0
            Case DrawingUnits.Centimeters
                dFactor = 100.0
            Case DrawingUnits.Meters
                dFactor = 1.0
            Case DrawingUnits.Inches
                dFactor = 1000.0
            Case DrawingUnits.Feet
                dFactor = 100.0
            Case DrawingUnits.Yards
                dFactor = 1.0
        End Select

        m_cModelBounds = New Bounds3D(0, 0, 0, 10 * dFactor, 10 * dFactor, 0)
    End Sub

    ''' <summary>
    ''' Refreshes the parent dialog's camera list when the current camera interactor raises
    ''' UpdateCameraList.
    ''' </summary>
    Private Sub m_cCameraInteractor_UpdateCameraList() Handles m_cCameraInteractor.UpdateCameraList
        Dim cForm As dlgViewCameras = CType(Me.ParentForm, dlgViewCameras)
        cForm.UpdateCameraList()
    End Sub

    ''' <summary>
    ''' Returns the rectangle around all camera positions, starting from large sentinel extremes
    ''' that FitToScreen tests against.
    ''' </summary>
    Public Function getCameraBounds() As Bounds3D
        Dim cPmin As New Point3D(9999999999, 9999999999, 0)
        Dim cPmax As New Point3D(-9999999999, -9999999999, 0)
        For Each o As Camera In m_cCamerasArray
            Dim cCam As Point2D = o.Position
            If cCam.X < cPmin.X Then cPmin.X = cCam.X
            If cCam.Y < cPmin.Y Then cPmin.Y = cCam.Y
            If cCam.X > cPmax.X Then cPmax.X = cCam.X
            If cCam.Y > cPmax.Y Then cPmax.Y = cCam.Y
        Next
        ' A single camera, or cameras at one point, gets a 40-unit square around it: a camera at
        ' (100, 50) gives (80, 30) to (120, 70).
        If Point3D.AreApproxEqual(cPmin, cPmax) Then
            cPmax.X += 20
            cPmax.Y += 20
            cPmin.X -= 20
            cPmin.Y -= 20
        End If
        Return New Bounds3D(cPmin, cPmax)
    End Function

End Class
