' Models one camera on a SketcherCtrl canvas and also serves as the canvas's mouse and keyboard
' interactor for inserting and editing cameras. When inserting, mouse moves drag the position
' until the first left click fixes it. Later moves aim the target and the heading. The second left
' click copies this object into a new placed Camera, adds it to the sketcher's CamerasList and
' raises UpdateCameraList. When editing, a button press picks the camera or target handle and
' ProcessMouseMoveOnSelection drags it. Painting and hit testing read the same shared flags:
' m_bPositionSelected, m_bIsSelected, m_bIsOnEdit and m_iPointSelected.
Imports System.Drawing.Drawing2D
Imports System.Math
Public Class Camera
    ''' <summary>
    ''' Canvas that supplies the model/pixel conversions, current standard view, invalidation and
    ''' camera list; nearly every method dereferences it, so it must be set before painting or mouse
    ''' handling.
    ''' </summary>
    Private m_cSketcher As SketcherCtrl
    Private m_strKey As String   ' unique key to manage Mouseevent 
    ''' <summary>
    ''' Camera height; in the XZ and YZ views it becomes the vertical model coordinate used to place
    ''' the symbol and its target.
    ''' </summary>
    Private m_dHeight As Double
    ''' <summary>
    ''' Full field-of-view angle in degrees; drawing uses half of it on each side of the viewing
    ''' axis.
    ''' </summary>
    Private m_dAngle As Double
    Private m_dDist As Double
    ''' <summary>
    ''' Heading in degrees, derived from position and target; drawing rotates the symbol by its
    ''' negative about the camera pixel.
    ''' </summary>
    Private m_dRotZ As Double
    Private m_dLookAtZ As Double
    Private m_strName As String
    Private m_cPT As WW.Math.Point2D   ' posizione telecamera in coordinate modello
    ''' <summary>
    ''' Look-at target point in model coordinates.
    ''' </summary>
    Private m_cPTD As WW.Math.Point2D
    ''' <summary>
    ''' False while the position is still being chosen, true once the first click has fixed it; this
    ''' switches mouse moves from position to target, switches the prompt and enables the preview
    ''' wedge.
    ''' </summary>
    Private m_bPositionSelected As Boolean
    ''' <summary>
    ''' True for cameras stored in the list; DrawCamera then maps the position through the
    ''' view-aware transform instead of the raw model conversion.
    ''' </summary>
    Private m_bIsPlaced As Boolean
    Private m_bIsSelected As Boolean

    ''' <summary>
    ''' Symbol size in pixels: the length of the small wedge legs, the circle diameter and the
    ''' offset of the name label.
    ''' </summary>
    Private m_iDimSymbol As Integer = 20
    Private m_cColor As Color = Color.Blue
    Private m_cFillColor As Color = Color.White
    ''' <summary>
    ''' Edit handle under the mouse: -1 none, 0 camera position, 1 target.
    ''' </summary>
    Private m_iPointSelected As Integer
    Private m_bIsOnEdit As Boolean

    Private m_strPrompt As String

    Event UpdateCameraList()

    Public Sub New()
        m_strKey = Utils.GenerateUniqueString()
    End Sub

    ''' <summary>
    ''' The look-at height starts equal to the camera height.
    ''' </summary>
    Public Sub New(ByVal dHeight As Double, ByVal dAngle As Double)
        m_dHeight = dHeight
        m_dLookAtZ = dHeight
        m_dAngle = dAngle
        m_strKey = Utils.GenerateUniqueString()
    End Sub
    ''' <summary>
    ''' Copies sketcher, colour, height, angle, distance and rotation; LookAtZ is taken from the
    ''' source height, and key, name, points and flags are left for the caller, which
    ''' ProcessMouseButtonUp sets per view.
    ''' </summary>
    Public Sub New(ByVal cCamera As Camera)
        m_cSketcher = cCamera.m_cSketcher
        m_dHeight = cCamera.m_dHeight
        m_cColor = cCamera.m_cColor
        m_dAngle = cCamera.m_dAngle
        m_dDist = cCamera.m_dDist
        m_dRotZ = cCamera.m_dRotZ
        m_dLookAtZ = cCamera.m_dHeight
    End Sub

    Public Sub New(ByVal cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
    End Sub

    Public Property SketcherControl() As SketcherCtrl
        Get
            Return m_cSketcher
        End Get
        Set(ByVal Value As SketcherCtrl)
            m_cSketcher = Value
        End Set
    End Property

    Public Property OnEdit() As Boolean
        Get
            Return m_bIsOnEdit
        End Get
        Set(value As Boolean)
            m_bIsOnEdit = value
        End Set
    End Property

    Public Property IsPlaced() As Boolean
        Get
            Return m_bIsPlaced
        End Get
        Set(value As Boolean)
            m_bIsPlaced = value
        End Set
    End Property

    Public Property Position() As WW.Math.Point2D
        Get
            Return m_cPT
        End Get

        Set(value As WW.Math.Point2D)
            m_cPT = value
        End Set
    End Property

    Public Property LookAt() As WW.Math.Point2D
        Get
            Return m_cPTD
        End Get

        Set(value As WW.Math.Point2D)
            m_cPTD = value
        End Set
    End Property

    Public Property Height() As Double
        Get
            Return m_dHeight
        End Get
        Set(value As Double)
            m_dHeight = value
        End Set
    End Property

    Public Property Angle() As Double
        Get
            Return m_dAngle
        End Get
        Set(value As Double)
            m_dAngle = value
        End Set
    End Property

    Public Property Distance() As Double
        Get
            Return m_dDist
        End Get
        Set(value As Double)
            m_dDist = value
        End Set
    End Property

    Public Property RotationZ() As Double
        Get
            Return m_dRotZ
        End Get
        Set(value As Double)
            m_dRotZ = value

        End Set
    End Property

    Public Property LookAtZ() As Double
        Get
            Return m_dLookAtZ
        End Get
        Set(value As Double)
            m_dLookAtZ = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(value As String)
            m_strName = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return m_strKey
        End Get
        Set(value As String)
            m_strKey = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the start prompt until the position is fixed, then the end prompt.
    ''' </summary>
    Public ReadOnly Property Prompt As String
        Get
            m_strPrompt = My.Resources.PROMPT_CAMERA_PSTART
            If m_bPositionSelected Then m_strPrompt = My.Resources.PROMPT_CAMERA_PEND
            Return m_strPrompt
        End Get
    End Property

    Public Property IsSelected As Boolean
        Get
            Return m_bIsSelected
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bIsSelected = vNewValue
            If m_bIsSelected = True Then
                m_cFillColor = Color.Red
            Else
                m_cFillColor = Color.White
                m_iPointSelected = -1
            End If
            m_cSketcher.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Draws the symbol and, once the position is fixed during insertion, a translucent wedge
    ''' reaching to the target; any exception while drawing that preview is caught and the wedge is
    ''' skipped.
    ''' </summary>
    Public Sub ProcessOnPaint(ByVal g As Graphics)
        DrawCamera(g)
        If m_bPositionSelected Then
            Try
                Dim cPen As New Pen(m_cColor, 2)
                Dim sfCameraPoint As Point = m_cSketcher.ConvertModelPoint2Video(m_cPT)
                Dim dPoint As Point = m_cSketcher.ConvertModelPoint2Video(m_cPTD)
                Dim dDist As Double = Utils.GetPointDistance(sfCameraPoint, dPoint)
                Dim dAngle As Double = m_dAngle / 2
                ' Legs are lengthened so their far ends lie exactly the target distance along the
                ' axis: angle 60 gives half 30, and with 100 px to the target the legs are
                ' 100/cos30 ≈ 115.5 px, ending at (100, ±57.7) before rotation.
                Dim G1ScreenDist As Double = dDist / (Cos(dAngle * System.Math.PI / 180))
                ' Drawing is done in raw pixel coordinates, so any existing transform on the
                ' Graphics is discarded first.
                g.ResetTransform()
                Dim path As GraphicsPath = New GraphicsPath
                ' The wedge is built pointing along +X from the camera pixel and only then rotated
                ' to the heading.
                path.AddLine(sfCameraPoint.X, sfCameraPoint.Y, CSng(sfCameraPoint.X + G1ScreenDist * Cos(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + G1ScreenDist * Sin(dAngle * System.Math.PI / 180)))
                path.AddLine(CSng(sfCameraPoint.X + G1ScreenDist * Cos(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + G1ScreenDist * Sin(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.X + G1ScreenDist * Cos(-dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + G1ScreenDist * Sin(-dAngle * System.Math.PI / 180)))
                path.AddLine(sfCameraPoint.X, sfCameraPoint.Y, CSng(sfCameraPoint.X + G1ScreenDist * Cos(-dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + G1ScreenDist * Sin(-dAngle * System.Math.PI / 180)))
                path.CloseFigure()
                Dim matr As Matrix = g.Transform.Clone    'ruoto la camera
                ' Appending the rotation about the camera pixel turns the whole wedge by -m_dRotZ
                ' degrees without moving its apex.
                matr.RotateAt(-m_dRotZ, New PointF(sfCameraPoint.X, sfCameraPoint.Y), MatrixOrder.Append)
                path.Transform(matr)
                g.DrawPath(cPen, path)
                Dim alphaC As Color = Color.Violet
                Dim solidBrush As New SolidBrush(Color.FromArgb(128, alphaC))
                g.FillPath(solidBrush, path)
                cPen.Dispose()
                path.Dispose()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Placed cameras are positioned through the view-aware mapping, while the camera being
    ''' inserted uses its raw model point.
    ''' </summary>
    Public Sub DrawCamera(ByVal g As Graphics)
        'disegno singola una telecamera a partire dai parametri
        Dim cPen As New Pen(m_cColor, 2)
        Dim sfCameraPoint As Point
        If m_bIsPlaced Then
            sfCameraPoint = TransformCameraPoint2Video(m_cPT)
        Else
            sfCameraPoint = m_cSketcher.ConvertModelPoint2Video(m_cPT)
        End If
        Dim dAngle As Double = m_dAngle / 2
        g.ResetTransform()
        Dim path As GraphicsPath = New GraphicsPath
        ' Wedge of leg length m_iDimSymbol plus a centred circle; angle 90 with size 20 puts the
        ' leg ends at (14.1, ±14.1) from the apex.
        path.AddLine(sfCameraPoint.X, sfCameraPoint.Y, CSng(sfCameraPoint.X + m_iDimSymbol * Cos(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + m_iDimSymbol * Sin(dAngle * System.Math.PI / 180)))  'prima linea
        path.AddLine(CSng(sfCameraPoint.X + m_iDimSymbol * Cos(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + m_iDimSymbol / 1 * Sin(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.X + m_iDimSymbol * Cos(-dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + m_iDimSymbol * Sin(-dAngle * System.Math.PI / 180)))  'seconda linea
        path.AddLine(sfCameraPoint.X, sfCameraPoint.Y, CSng(sfCameraPoint.X + m_iDimSymbol * Cos(-dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + m_iDimSymbol * Sin(-dAngle * System.Math.PI / 180)))  'terza linea
        path.AddEllipse(CSng(sfCameraPoint.X - m_iDimSymbol / 2), CSng(sfCameraPoint.Y - m_iDimSymbol / 2), m_iDimSymbol, m_iDimSymbol)   'cerchio
        Dim matr As Matrix = g.Transform.Clone    'ruoto la camera
        matr.RotateAt(-m_dRotZ, New PointF(sfCameraPoint.X, sfCameraPoint.Y), MatrixOrder.Append)
        path.Transform(matr)
        g.DrawPath(cPen, path)
        Dim solidBrush As New SolidBrush(m_cFillColor)
        g.FillPath(solidBrush, path) 'symbol 
        ' write the name of the camera
        Dim namePoint As Point = sfCameraPoint
        ' Headings strictly between 0 and 180 put the name 20 px below the apex; any other value,
        ' including 0, 180 or negatives, puts it 30 px above.
        If m_dRotZ > 0 And m_dRotZ < 180 Then
            namePoint.Y += m_iDimSymbol
        Else
            namePoint.Y -= (m_iDimSymbol + m_iDimSymbol / 2)
        End If
        Dim myFont As New Font("Verdana", 10, System.Drawing.GraphicsUnit.Point)
        g.DrawString(m_strName, myFont, Brushes.DarkBlue, namePoint, StringFormat.GenericTypographic)
        'set the prolongment of the camera
        If m_bIsSelected Then
            ' A selected camera also shows a blue dot at its position, its full field-of-view
            ' wedge out to the target and a red square on the target.
            Dim cRect As New Rectangle(sfCameraPoint.X - 3, sfCameraPoint.Y - 3, 6, 6)
            g.FillRectangle(Brushes.Blue, cRect)

            ' The target always goes through the view-aware mapping, whether or not the camera is
            ' placed.
            Dim sfCameraLookAt = TransformCameraPoint2Video(m_cPTD)

            Dim dDist As Double = Utils.GetPointDistance(sfCameraPoint, sfCameraLookAt)
            Dim G1ScreenDist As Double = dDist / (Cos(dAngle * System.Math.PI / 180))
            Dim path1 As GraphicsPath = New GraphicsPath
            path1.AddLine(sfCameraPoint.X, sfCameraPoint.Y, CSng(sfCameraPoint.X + G1ScreenDist * Cos(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + G1ScreenDist * Sin(dAngle * System.Math.PI / 180)))
            path1.AddLine(CSng(sfCameraPoint.X + G1ScreenDist * Cos(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + G1ScreenDist * Sin(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.X + G1ScreenDist * Cos(-dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + G1ScreenDist * Sin(-dAngle * System.Math.PI / 180)))
            path1.AddLine(sfCameraPoint.X, sfCameraPoint.Y, CSng(sfCameraPoint.X + G1ScreenDist * Cos(-dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + G1ScreenDist * Sin(-dAngle * System.Math.PI / 180)))
            path1.CloseFigure()
            ' The same rotation matrix is reused so the large wedge shares the symbol's heading.
            path1.Transform(matr)
            g.DrawPath(cPen, path1)

            Dim cRectTarget As New Rectangle(sfCameraLookAt.X - 5, sfCameraLookAt.Y - 5, 10, 10)
            g.FillRectangle(Brushes.Red, cRectTarget)

            Dim alphaC As Color = Color.Violet
            Dim solidBrush1 As New SolidBrush(Color.FromArgb(128, alphaC))
            g.FillPath(solidBrush1, path1)
            cPen.Dispose()
            path.Dispose()
            'disegno gli handle rettangoli gialli 
            If m_bIsOnEdit Then
                ' In edit mode the grabbed handle, camera (0) or target (1), is highlighted with a
                ' yellow square and a red ring.
                If m_iPointSelected = 0 Then
                    cRect = New Rectangle(sfCameraPoint.X - 4, sfCameraPoint.Y - 4, 8, 8)
                    g.FillRectangle(Brushes.Yellow, cRect)
                    cPen = New Pen(Brushes.Red, -1)
                    g.DrawEllipse(cPen, sfCameraPoint.X - 5, sfCameraPoint.Y - 5, 10, 10)
                ElseIf m_iPointSelected = 1 Then
                    cRect = New Rectangle(sfCameraLookAt.X - 5, sfCameraLookAt.Y - 5, 10, 10)
                    g.FillRectangle(Brushes.Yellow, cRect)
                    cPen = New Pen(Brushes.Red, -1)
                    g.DrawEllipse(cPen, sfCameraLookAt.X - 6, sfCameraLookAt.Y - 6, 12, 12)
                End If
            End If
        End If
        matr.Dispose()
        cPen.Dispose()
        path.Dispose()
        solidBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Always reports the event as handled; only a selected camera in edit mode runs the handle hit
    ''' test.
    ''' </summary>
    Public Function ProcessMouseButtonDown(ByVal e As MouseEventArgs) As Boolean
        If m_bIsOnEdit Then
            If IsSelected Then
                ProcessMouseButtonDownOnSelection(e)
                Return True
            Else
                Return True
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' A double click ends the interaction by detaching the interactor from the canvas.
    ''' </summary>
    Public Function ProcessMouseDoubleClick(ByVal e As MouseEventArgs) As Boolean
        m_cSketcher.DisableInteractor()
        m_cSketcher.Invalidate()
        Return True
    End Function

    ''' <summary>
    ''' A right click cancels editing and selection and releases the interactor; in edit mode the
    ''' camera is reselected and the handle hit test repeats; otherwise left clicks drive insertion,
    ''' the first fixing the position and the second creating the camera.
    ''' </summary>
    Public Function ProcessMouseButtonUp(ByVal e As MouseEventArgs) As Boolean
        If e.Button = Windows.Forms.MouseButtons.Right Then
            'disegno 
            m_cSketcher.Invalidate()
            m_bIsOnEdit = False
            m_bIsSelected = False
            m_cSketcher.DisableInteractor()
            m_cSketcher.Invalidate()
            Return True
        End If
        If m_bIsOnEdit Then
            IsSelected = True
            ProcessMouseButtonDownOnSelection(e)
            Return True
        End If
        If e.Button = MouseButtons.Left Then
            If m_bPositionSelected = False Then
                m_bPositionSelected = True
                m_cPT = m_cSketcher.ConvertVideoPoint2Model(e.Location)

            Else
                If m_bIsOnEdit Then
                    m_cSketcher.Invalidate()
                    m_bIsOnEdit = False
                    m_bPositionSelected = False
                    m_bIsSelected = False
                    m_cSketcher.DisableInteractor()
                    Return True
                End If
                'crea una nuova camera
                Dim cNewCamera As New Camera(Me)
                cNewCamera.m_strKey = Utils.GenerateUniqueString()
                cNewCamera.Distance = Utils.GetPointDistance(m_cPTD, m_cPT)
                cNewCamera.RotationZ = Utils.GetAngleBetweenTwoPoints(m_cPT, m_cPTD)
                ' Points are stored so TransformCameraPoint2Video reproduces the clicks: in XZ a
                ' click at (3, 2) gives position (3, h) with Height 2, redrawn at (3, 2); in YZ
                ' the click's X is stored in the point's Y and m_dHeight in its X.
                If m_cSketcher.StandardView = SketcherCtrl.StandardViews.PLAN_XY Then
                    cNewCamera.m_cPT = m_cPT
                    cNewCamera.m_cPTD = m_cPTD
                ElseIf m_cSketcher.StandardView = SketcherCtrl.StandardViews.PLAN_XZ Then
                    cNewCamera.m_cPT.X = m_cPT.X
                    cNewCamera.m_cPT.Y = m_dHeight
                    cNewCamera.Height = m_cPT.Y
                    cNewCamera.m_cPTD.X = m_cPTD.X
                    cNewCamera.m_cPTD.Y = m_dHeight

                ElseIf m_cSketcher.StandardView = SketcherCtrl.StandardViews.PLAN_YZ Then
                    cNewCamera.m_cPT.X = m_dHeight
                    cNewCamera.m_cPT.Y = m_cPT.X
                    cNewCamera.Height = m_cPT.Y
                    cNewCamera.m_cPTD.X = m_dHeight
                    cNewCamera.m_cPTD.Y = m_cPTD.X
                End If
                ' Named from the resource prefix plus the list count plus one, so with two cameras
                ' listed the suffix is 3.
                cNewCamera.m_strName = My.Resources.CMD_CAMERA_NAME & " " & m_cSketcher.CamerasList.Count + 1
                cNewCamera.IsPlaced = True
                m_cSketcher.CamerasList.Add(cNewCamera)
                m_cSketcher.Invalidate()
                ' Resetting the flag returns to choosing a position, so several cameras can be
                ' inserted in a row.
                m_bPositionSelected = False
                RaiseEvent UpdateCameraList()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Ignored while selected; otherwise the cursor moves the position until it is fixed, then
    ''' moves the target while the heading follows.
    ''' </summary>
    Public Function ProcessMouseMove(ByVal e As MouseEventArgs) As Boolean
        If m_bIsSelected Then
            Return True
        End If
        Dim dPt As WW.Math.Point2D = m_cSketcher.ConvertVideoPoint2Model(e.Location)
        If m_bPositionSelected Then
            m_cPTD = dPt
            m_dRotZ = Utils.GetAngleBetweenTwoPoints(m_cPT, m_cPTD)
        Else
            m_cPT = dPt
        End If
        Return True
    End Function

    Public Function ProcessMouseWheel(ByVal e As MouseEventArgs) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Escape returns insertion to the position stage and reports the key as handled; every other
    ''' key is reported as unhandled.
    ''' </summary>
    Public Function ProcessKeyPress(ByVal e As KeyPressEventArgs) As Boolean
        Dim bIsManaged As Boolean
        If e.KeyChar = ChrW(Keys.Escape) Then
            ' aggiorno la canvas
            m_cSketcher.Invalidate()
            ' torno allo stato di inserimento 
            m_bPositionSelected = False
            ' aggiorno la canvas
            m_cSketcher.Invalidate()
            bIsManaged = True
        Else
            bIsManaged = False
            Dim chPressed As Char = Char.ToLower(e.KeyChar)
        End If
        Return bIsManaged
    End Function

    ''' <summary>
    ''' Compares pixel distances from the click to the camera and to the target and picks the nearer
    ''' one if it is under 30 px; equal distances go to the target. For example, 12 px and 40 px
    ''' pick the camera; 35 px and 50 px pick nothing, so the camera is deselected and the
    ''' interactor released.
    ''' </summary>
    Public Function ProcessMouseButtonDownOnSelection(ByVal e As MouseEventArgs) As Boolean
        m_iPointSelected = -1
        If m_bIsSelected Then
            Dim sfCameraPoint As Point = TransformCameraPoint2Video(m_cPT)
            Dim sScreenTarget As Point = TransformCameraPoint2Video(m_cPTD)
            Dim dDist As Integer = CInt(Utils.GetPointDistance(sfCameraPoint, e.Location))
            Dim dTarget As Integer = CInt(Utils.GetPointDistance(sScreenTarget, e.Location))
            If dDist < dTarget Then
                If dDist < 30 Then
                    m_iPointSelected = 0
                    m_bPositionSelected = False
                End If
            Else
                If dTarget < 30 Then
                    m_iPointSelected = 1
                    m_bPositionSelected = True
                End If
            End If
            If m_iPointSelected >= 0 Then
                m_bIsOnEdit = True
                m_cSketcher.Invalidate()
            Else
                m_cSketcher.Invalidate()
                m_bIsOnEdit = False
                m_bIsSelected = False
                m_bPositionSelected = False
                m_cSketcher.DisableInteractor()
                'disegno 
                m_cSketcher.Invalidate()
                m_bPositionSelected = False
                Return True
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Drags the grabbed handle to the cursor in model coordinates and recomputes the heading;
    ''' returns False when the camera is not selected.
    ''' </summary>
    Public Function ProcessMouseMoveOnSelection(ByVal e As MouseEventArgs) As Boolean
        Dim bIsManaged As Boolean = False
        If m_bIsSelected Then
            Dim dPt As WW.Math.Point2D = m_cSketcher.ConvertVideoPoint2Model(e.Location)
            If m_iPointSelected = 0 Then
                'muovo la camera
                m_cPT = dPt
            ElseIf m_iPointSelected = 1 Then
                'muovo il target della camera
                m_cPTD = dPt
            End If
            m_dRotZ = Utils.GetAngleBetweenTwoPoints(m_cPT, m_cPTD)
            'disegno
            m_cSketcher.Invalidate()
            bIsManaged = True
        Else

        End If
        Return bIsManaged
    End Function

    ''' <summary>
    ''' Binds the camera to the canvas it will paint on and receive events from.
    ''' </summary>
    Public Sub ActivateInteractor(ByVal cSketch As SketcherCtrl)
        m_cSketcher = cSketch
    End Sub

    Public Sub DisableInteractor()

    End Sub

    ''' <summary>
    ''' Builds the symbol outline at the view-mapped position and widens it with a 20 px pen, so a
    ''' pixel within about 10 px of the outline counts as a hit.
    ''' </summary>
    Public Function IsElementCloseToPoint(ByVal dPoint As Point) As Boolean
        Dim bIsClose As Boolean
        Dim cPen As New Pen(Color.Black, 20)
        Dim path As GraphicsPath = New GraphicsPath
        path.Transform(m_cSketcher.Transform)
        Dim sfCameraPoint As Point = TransformCameraPoint2Video(m_cPT)
        Dim dAngle As Double = m_dAngle / 2
        Dim path1 As GraphicsPath = New GraphicsPath
        path.AddLine(sfCameraPoint.X, sfCameraPoint.Y, CSng(sfCameraPoint.X + m_iDimSymbol * Cos(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + m_iDimSymbol * Sin(dAngle * System.Math.PI / 180)))    'prima linea
        path.AddLine(CSng(sfCameraPoint.X + m_iDimSymbol * Cos(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + m_iDimSymbol / 1 * Sin(dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.X + m_iDimSymbol * Cos(-dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + m_iDimSymbol * Sin(-dAngle * System.Math.PI / 180)))  'seconda linea
        path.AddLine(sfCameraPoint.X, sfCameraPoint.Y, CSng(sfCameraPoint.X + m_iDimSymbol * Cos(-dAngle * System.Math.PI / 180)), CSng(sfCameraPoint.Y + m_iDimSymbol * Sin(-dAngle * System.Math.PI / 180)))  'terza linea
        path.AddEllipse(CSng(sfCameraPoint.X - m_iDimSymbol / 2), CSng(sfCameraPoint.Y - m_iDimSymbol / 2), m_iDimSymbol, m_iDimSymbol)  'cerchio
        path.Widen(cPen)
        cPen.Dispose()
        If path.IsVisible(dPoint) Then
            bIsClose = True
        Else
            bIsClose = False
        End If
        path.Dispose()
        path1.Dispose()
        Return bIsClose
    End Function

    ''' <summary>
    ''' Keeps the position and the distance to the target, rounded to an integer, and moves the
    ''' target to the new heading: position (0,0) and target (3,4) give distance 5, and 90 degrees
    ''' moves the target to about (0,5).
    ''' </summary>
    Public Sub SetZRotation(ByVal dZRot As Integer)
        Dim dDist As Integer = CInt(Utils.GetPointDistance(m_cPT, m_cPTD))
        m_cPTD.X = m_cPT.X + (dDist * Cos(dZRot * System.Math.PI / 180))
        m_cPTD.Y = m_cPT.Y + (dDist * Sin(dZRot * System.Math.PI / 180))
        m_dRotZ = dZRot
    End Sub

    ''' <summary>
    ''' XY keeps the point as is; XZ pairs its X with the camera height; YZ pairs its Y with the
    ''' camera height; the result then goes through the sketcher's pixel conversion.
    ''' </summary>
    Private Function TransformCameraPoint2Video(ByVal cModelPoint As WW.Math.Point2D) As Point
        Dim cCamPoint As New WW.Math.Point2D
        If m_cSketcher.StandardView = DalneRia.SketcherCtrl.StandardViews.PLAN_XY Then
            cCamPoint.X = cModelPoint.X
            cCamPoint.Y = cModelPoint.Y
        ElseIf m_cSketcher.StandardView = DalneRia.SketcherCtrl.StandardViews.PLAN_XZ Then
            cCamPoint.X = cModelPoint.X
            cCamPoint.Y = m_dHeight
        ElseIf m_cSketcher.StandardView = DalneRia.SketcherCtrl.StandardViews.PLAN_YZ Then
            cCamPoint.X = cModelPoint.Y
            cCamPoint.Y = m_dHeight
        End If
        Return m_cSketcher.ConvertModelPoint2Video(cCamPoint)
    End Function

    ''' <summary>
    ''' Returns the sketcher's model conversion unchanged, whatever the standard view.
    ''' </summary>
    Private Function TrasformVideoPointToCameraPoint(ByVal cScreenSpaceCoordinates As Point) As WW.Math.Point2D
        Dim cModelPoint As WW.Math.Point2D = m_cSketcher.ConvertVideoPoint2Model(cScreenSpaceCoordinates)
        If m_cSketcher.StandardView = DalneRia.SketcherCtrl.StandardViews.PLAN_XY Then
            Return cModelPoint
        ElseIf m_cSketcher.StandardView = DalneRia.SketcherCtrl.StandardViews.PLAN_XZ Then
            Return cModelPoint
        ElseIf m_cSketcher.StandardView = DalneRia.SketcherCtrl.StandardViews.PLAN_YZ Then
            Return cModelPoint
        End If
        Return cModelPoint
    End Function

End Class
