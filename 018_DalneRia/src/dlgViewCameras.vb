' Hosts a sketcher control that shows the scene's cameras, lets the user place a new camera, and
' edits the camera picked from a list. Each edit to the angle, height, Z rotation or look-at
' height goes into the active Camera, redraws the sketcher and is passed to the IPROSetCameras
' object through SetCamera. The list is saved back through that object when the form closes.
' IPROSetCamera must be set before Load, because Load reads the units, the Z range and the camera
' list from it. Two flags stop handlers from re-entering while the code itself changes control
' text, and the window placement and new-camera defaults are kept with GetSetting/SaveSetting.
Option Strict Off
Option Explicit On

Imports WW.Cad.Model
Imports WW.Math

Public Class dlgViewCameras
    ''' <summary>
    ''' Set only through the write-only property below. Load, the closing handler and the property
    ''' handlers all use it, so it must be assigned before the form loads.
    ''' </summary>
    Private m_cGARSAVIKSetCameras As IPROSetCameras
    Public WriteOnly Property IPROSetCamera() As IPROSetCameras
        Set(ByVal Value As IPROSetCameras)
            m_cGARSAVIKSetCameras = Value
        End Set
    End Property

    ''' <summary>
    ''' The camera being edited: either the one being placed or the one picked in ComboCameraList.
    ''' The property handlers return early while it is Nothing.
    ''' </summary>
    Private m_cActiveCamera As Camera
    ''' <summary>
    ''' True while DisplayPanelCamera fills the new-camera combos. This stops their TextChanged
    ''' handlers from overwriting the camera or saving the defaults again.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Stops the list's selection handler from running during a rename. It also stops the look-at
    ''' handler from writing while the height handler mirrors the height into the look-at combo.
    ''' </summary>
    Private m_bDontUpdate As Boolean

    ''' <summary>
    ''' Win32 SetFocus, used on closing to hand keyboard focus back to the host application's
    ''' window.
    ''' </summary>
    Private Declare Ansi Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

#Region "INITIALIZE_AND_LOAD"
    Public Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub
    Private Sub dlgViewCameras_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Val turns the stored string into a number. When nothing is stored, the current value is
        ' passed as the default, so the designer layout is kept.
        Me.Top = Val(GetSetting("DalneRia", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("DalneRia", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("DalneRia", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("DalneRia", "Dialog", "Height", Me.Height))
        ' Keeps a position saved on a different screen layout from placing the dialog off every
        ' screen.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            ' For example, a Left of 3000 saved on a wider layout, reopened on a single 1920-pixel
            ' screen, moves the dialog to 960. Screen.Bounds is the primary screen.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        ' Shows the wait cursor while the sketcher document, reference images and cameras load;
        ' the default cursor is restored at the end of Load.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.UserMouse, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.UpdateStyles()

        Me.Refresh()

        ' Maps the host's length unit to the sketcher's drawing unit; any other value leaves Units
        ' unchanged. Units also keys the stored default camera height.
        Select Case m_cGARSAVIKSetCameras.SceneLengthUnit
            Case interop.ICApiIronCAD.eZLengthUnit.Z_CENTIMETER
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Centimeters
            Case interop.ICApiIronCAD.eZLengthUnit.Z_MILLERMETER
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Millimeters
            Case interop.ICApiIronCAD.eZLengthUnit.Z_METER
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Meters
            Case interop.ICApiIronCAD.eZLengthUnit.Z_INCH
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Inches
            Case interop.ICApiIronCAD.eZLengthUnit.Z_FOOT
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Feet
            Case interop.ICApiIronCAD.eZLengthUnit.Z_YARD
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Yards
        End Select

        ' Each combo gets exactly two items, min Z then max Z, and its text is set to the
        ' midpoint.
        populateComboH(ComboNewCameraHeight)
        populateComboH(ComboCameraHeight)
        populateComboH(ComboCameraLookAt)

        ' The trackbar ranges are read from the first and last combo items, which is why
        ' populateComboH keeps the items unsorted. TrackLookAt uses the same Z range.
        TrackHeight.Minimum = ComboCameraHeight.Items(0)
        TrackHeight.Maximum = ComboCameraHeight.Items(ComboCameraHeight.Items.Count - 1)
        TrackHeight.Value = ComboCameraHeight.Items(0)

        TrackLookAt.Minimum = ComboCameraHeight.Items(0)
        TrackLookAt.Maximum = ComboCameraHeight.Items(ComboCameraHeight.Items.Count - 1)
        TrackLookAt.Value = ComboCameraHeight.Items(0)

        SketcherCtrl.NewDoc()

        SketcherCtrl.DisableInteractor()

        SketcherCtrl.OpenImageReferenceFiles(m_cGARSAVIKSetCameras)

        ' The list is assigned before UpdateCameraList because the combo is filled from
        ' SketcherCtrl.CamerasList, not from the host object.
        SketcherCtrl.CamerasList = m_cGARSAVIKSetCameras.CameraList
        UpdateCameraList()

        SketcherCtrl.Invalidate()

        SketcherCtrl.FitToScreen()

        SketcherCtrl.Visible = True

        ' Camera selection is the idle mode; other handlers switch back to this command after
        ' placing or cancelling.
        SketcherCtrl.DefaultActiveCommand = commandType.Cmd_ActivateCamera
        SketcherCtrl.SetActiveCommand(commandType.Cmd_ActivateCamera)

        ' The colour is stored as "A;R;G;B". For example, "255;30;30;30" gives an opaque dark
        ' grey. With no setting, the control keeps its own background.
        Dim sColor As String = GetSetting("DalneRia", "Settings", "BackgroundColor", "")
        If sColor <> "" Then
            Dim clColors As String()
            clColors = Split(sColor, ";")
            Dim A As Integer = Val(clColors(0))
            Dim R As Integer = Val(clColors(1))
            Dim G As Integer = Val(clColors(2))
            Dim B As Integer = Val(clColors(3))
            Dim Col As Color = Color.FromArgb(A, R, G, B)
            SketcherCtrl.BackColor = Col
        End If

        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' The timer starts disabled; MouseEnter on the sketcher enables it, and it then refocuses
        ' the sketcher every 1.2 seconds.
        Timer.Interval = 1200
        Timer.Enabled = False
    End Sub
    Private Sub dlgViewCameras_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
    End Sub

    Private Sub dlgViewCameras_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cameras are saved first. Any failure in reading the host window or setting focus is
        ' swallowed, so the window settings below are still written.
        m_cGARSAVIKSetCameras.SaveCameras(Me.SketcherCtrl.CamerasList)
        Try
            Dim i As Integer = m_cGARSAVIKSetCameras.Page.Application.HWND
            apiSetFocus(i)
        Catch ex As Exception
        End Try

        'Save dimensions and position
        SaveSetting("DalneRia", "Dialog", "Top", Me.Top)
        SaveSetting("DalneRia", "Dialog", "Left", Me.Left)
        SaveSetting("DalneRia", "Dialog", "Width", Me.Width)
        SaveSetting("DalneRia", "Dialog", "Height", Me.Height)
    End Sub
    ''' <summary>
    ''' The timer runs only while the pointer is over the sketcher, so it does not pull focus away
    ''' from the panels and combos.
    ''' </summary>
    Private Sub SketcherCtrl_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SketcherCtrl.MouseEnter
        Timer.Enabled = True
    End Sub
    Private Sub SketcherCtrl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SketcherCtrl.MouseLeave
        Timer.Enabled = False
    End Sub
#End Region

#Region "SKETCHER FUNCTION"
    Private Sub tsBtnZoomWin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsZoomWin.Click
        SketcherCtrl.ZoomWindow()
    End Sub

    Private Sub tsBtnZoomFit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsZoomFit.Click
        SketcherCtrl.FitToScreen()
        SketcherCtrl.ZoomDown()
    End Sub

    Private Sub tsBtnZoomUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnZoomUp.Click
        SketcherCtrl.ZoomUp()
    End Sub

    Private Sub tsBtnBtnZoomDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnZoomDown.Click
        SketcherCtrl.ZoomDown()
    End Sub
#End Region

#Region "SELECT FUNCTIONS"
    ''' <summary>
    ''' Stops the focus timer and drops any interactor, returning the sketcher to camera selection.
    ''' </summary>
    Private Sub BtnSELECT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Timer.Enabled = False
        SketcherCtrl.DisableInteractor()
        SketcherCtrl.Invalidate()
        SketcherCtrl.SetActiveCommand(commandType.Cmd_ActivateCamera)
    End Sub
#End Region

#Region "SET_CAMERA"
    ''' <summary>
    ''' Starts placing a camera. The timer is stopped because its tick would focus the sketcher,
    ''' making PanelCamera lose focus and hide.
    ''' </summary>
    Private Sub BtnSETCAMERA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCamera.Click
        Call SketcherCtrl.ClearSelection()
        Timer.Enabled = False

        m_cActiveCamera = New Camera(180, 45)

        ' Must come after m_cActiveCamera is assigned, since DisplayPanelCamera applies the stored
        ' default angle and height to it. The panel opens 2 pixels to the right of the button.
        DisplayPanelCamera(btnCamera.Location.X + btnCamera.Width + 2, btnCamera.Location.Y)
        SketcherCtrl.ActivateInteractor(m_cActiveCamera)
        SketcherCtrl.SetActiveCommand(commandType.Cmd_PlaceCamera)
    End Sub
    ''' <summary>
    ''' Keeps giving the sketcher keyboard focus while the pointer is over it, so it receives keys
    ''' without a click.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        SketcherCtrl.Focus()
    End Sub
#End Region

#Region "ACTIVE_CAMERA"
    ''' <summary>
    ''' Item 0 is the blank entry, so combo index i maps to CamerasList(i - 1). For example, index 3
    ''' selects CamerasList(2). Index 0 or -1 clears the name and disables the parameter panel.
    ''' </summary>
    Private Sub ComboCameraList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCameraList.SelectedIndexChanged
        Dim oCamera As Camera = Nothing
        ' Set while txtCameraName_Validated rewrites the item text, so renaming does not re-run
        ' the selection.
        If m_bDontUpdate Then Exit Sub
        SketcherCtrl.DisableInteractor()
        SketcherCtrl.SetActiveCommand(commandType.Cmd_ActivateCamera)
        SketcherCtrl.UnselectCamera()

        If ComboCameraList.SelectedIndex > 0 Then
            oCamera = CType(SketcherCtrl.CamerasList(ComboCameraList.SelectedIndex - 1), Camera)
            oCamera.IsSelected = True
            SketcherCtrl.ActiveCamera = oCamera
            m_cActiveCamera = oCamera
            SketcherCtrl.Invalidate()
            ' Lets pending paint messages run so the selection is drawn before the fields are
            ' filled.
            Application.DoEvents()
            txtCameraName.Text = oCamera.Name
            PanelParams.Enabled = True
            ' Filling the fields fires their TextChanged handlers, which write the values back to
            ' the camera and the host.
            UpdateCameraInfo()
        Else
            txtCameraName.Text = ""
            PanelParams.Enabled = False
        End If
        SketcherCtrl.Invalidate()
    End Sub
    Private Sub txtCameraName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCameraName.KeyPress
        ' Tab or Enter commits the name at once, without waiting for the textbox to lose focus.
        If e.KeyChar = Chr(9) Or e.KeyChar = Chr(13) Then
            txtCameraName_Validated(Nothing, Nothing)
        End If
    End Sub
    Private Sub txtCameraName_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCameraName.Validated
        Dim i As Integer
        ' An empty name is ignored, so the camera and the combo keep the old name. Index i already
        ' includes the blank-entry offset, so it matches the active camera's row.
        If txtCameraName.Text <> "" Then
            m_bDontUpdate = True
            i = ComboCameraList.SelectedIndex
            SketcherCtrl.ActiveCamera.Name = txtCameraName.Text
            ComboCameraList.Items.Item(i) = txtCameraName.Text
            SketcherCtrl.Invalidate()
            m_bDontUpdate = False
        End If
    End Sub
#End Region

#Region "CAMERA PROPERTIES"
    Private Sub ComboCameraAngle_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCameraAngle.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub

        ' Commas become dots because Val reads only '.' as the decimal separator. "12,5" parses as
        ' 12.5, whereas Val alone would stop at 12.
        m_cActiveCamera.Angle = Val(ComboCameraAngle.Text.Replace(",", "."))
        SketcherCtrl.Invalidate()
        Try

            ' Errors from the host are swallowed, so the sketcher and the trackbar still update.
            If Not (m_cGARSAVIKSetCameras Is Nothing) Then m_cGARSAVIKSetCameras.SetCamera(m_cActiveCamera)
        Catch ex As Exception
        End Try


        ' The trackbar is clamped, but the camera keeps the typed value. An angle above Maximum
        ' leaves the trackbar at Maximum.
        If m_cActiveCamera.Angle >= TrackAngle.Minimum And m_cActiveCamera.Angle <= TrackAngle.Maximum Then
            TrackAngle.Value = m_cActiveCamera.Angle
        Else
            If m_cActiveCamera.Angle < TrackAngle.Minimum Then
                TrackAngle.Value = TrackAngle.Minimum
            End If
            If m_cActiveCamera.Angle > TrackAngle.Maximum Then
                TrackAngle.Value = TrackAngle.Maximum
            End If
        End If
    End Sub

    Private Sub TrackAngle_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackAngle.Scroll
        ' Writing the combo text fires the TextChanged handler above, so typing and scrolling
        ' share one update path.
        Me.ComboCameraAngle.Text = TrackAngle.Value
    End Sub

    Private Sub ComboCameraHeight_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCameraHeight.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub

        ' Set here so that setting ComboCameraLookAt.Text below only syncs its trackbar and does
        ' not run the look-at write path.
        m_bDontUpdate = True
        m_cActiveCamera.Height = Val(ComboCameraHeight.Text.Replace(",", "."))
        ' When locked, the look-at Z follows the height exactly.
        If ToggleLockToHeight.Checked Then
            m_cActiveCamera.LookAtZ = Val(ComboCameraHeight.Text.Replace(",", "."))
            SketcherCtrl.Invalidate()
            ComboCameraLookAt.Text = ComboCameraHeight.Text
        End If

        Try
            If Not (m_cGARSAVIKSetCameras Is Nothing) Then m_cGARSAVIKSetCameras.SetCamera(m_cActiveCamera)
        Catch ex As Exception
        End Try
        m_bDontUpdate = False


        Try
            If Not (m_cGARSAVIKSetCameras Is Nothing) Then m_cGARSAVIKSetCameras.SetCamera(m_cActiveCamera)
        Catch ex As Exception
        End Try

        Try
            ' Conversion to Integer rounds the height, and values above Maximum clamp to it. A
            ' value below Minimum makes the trackbar throw, which is caught, leaving the trackbar
            ' where it was.
            Dim iTemp As Integer = m_cActiveCamera.Height
            If iTemp <= Me.TrackHeight.Maximum Then
                Me.TrackHeight.Value = iTemp
            Else
                Me.TrackHeight.Value = Me.TrackHeight.Maximum
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TrackHeight_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackHeight.Scroll
        Try
            Me.ComboCameraHeight.Text = TrackHeight.Value
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UDZRotation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UDZRotation.ValueChanged
        If m_cActiveCamera Is Nothing Then Exit Sub
        ' Wraps 360 to 0 and -1 to 359, so stepping past either end cycles round. Setting Value
        ' re-enters this handler with the wrapped angle.
        If UDZRotation.Value = 360 Then
            UDZRotation.Value = 0
        End If
        If UDZRotation.Value = -1 Then
            UDZRotation.Value = 359
        End If

        m_cActiveCamera.SetZRotation(CInt(UDZRotation.Value))
        SketcherCtrl.Invalidate()

        ' TrackRotation works in tenths of a degree: 45 gives 450, and TrackRotation_Scroll
        ' divides by 10 to get 45 back.
        Me.TrackRotation.Value = UDZRotation.Value * 10

        Try
            If Not (m_cGARSAVIKSetCameras Is Nothing) Then m_cGARSAVIKSetCameras.SetCamera(m_cActiveCamera)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TrackRotation_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackRotation.Scroll
        UDZRotation.Value = TrackRotation.Value / 10
    End Sub

    Private Sub ComboCameraLookAt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCameraLookAt.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub

        Try
            ' The trackbar is synced before the flag check, so it follows the look-at even while
            ' the height handler is mirroring.
            Dim iTemp As Integer = m_cActiveCamera.LookAtZ
            If iTemp <= Me.TrackLookAt.Maximum Then
                Me.TrackLookAt.Value = iTemp
            Else
                Me.TrackLookAt.Value = Me.TrackLookAt.Maximum
            End If
        Catch ex As Exception
        End Try

        ' While the height handler mirrors into this combo, it has already set LookAtZ and pushed
        ' the camera, so the write path is skipped.
        If m_bDontUpdate = True Then Exit Sub
        m_cActiveCamera.LookAtZ = Val(ComboCameraLookAt.Text.Replace(",", "."))
        SketcherCtrl.Invalidate()
        m_cGARSAVIKSetCameras.SetCamera(m_cActiveCamera)
        m_cGARSAVIKSetCameras.SetCamera(m_cActiveCamera)
    End Sub
    Private Sub TrackLookAt_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackLookAt.Scroll
        ComboCameraLookAt.Text = TrackLookAt.Value
    End Sub

    Public Sub UpdateCameraList()
        Dim i As Integer
        Dim oCamera As Camera
        ' The blank first item lets index 0 mean no camera. Names follow list order, so each combo
        ' index is the list index plus 1.
        ComboCameraList.Items.Clear()
        ComboCameraList.Items.Add("")

        For i = 0 To SketcherCtrl.CamerasList.Count - 1
            oCamera = CType(SketcherCtrl.CamerasList.Item(i), Camera)
            ComboCameraList.Items.Add(oCamera.Name)
        Next i
    End Sub
#End Region

#Region "PANEL COMBOS"
    ''' <summary>
    ''' The new-camera panel closes as soon as focus leaves it.
    ''' </summary>
    Private Sub PanelCamera_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelCamera.Leave
        HidePanelCamera()
    End Sub
    Private Sub DisplayPanelCamera(ByVal dx As Integer, ByVal dy As Integer)
        m_bOnInit = True
        ' Angle defaults to 45. Height is stored per unit, for example "Height_" & CInt(Units),
        ' and falls back to the combo's current text, which is the Z midpoint from populateComboH.
        ComboNewCameraAngle.Text = Val(GetSetting("DalneRia", "Camera", "FocusAngle", 45))
        Dim sT As String = GetSetting("DalneRia", "Camera", "Height_" & CInt(SketcherCtrl.Units), ComboNewCameraHeight.Text)
        ComboNewCameraHeight.Text = sT

        PanelCamera.Location = New System.Drawing.Point(dx, dy)
        PanelCamera.Visible = True
        PanelCamera.Focus()
        If m_cActiveCamera Is Nothing Then Exit Sub
        m_cActiveCamera.Angle = Val(ComboNewCameraAngle.Text.Replace(",", "."))
        m_cActiveCamera.Height = Val(ComboNewCameraHeight.Text.Replace(",", "."))
        m_bOnInit = False
    End Sub
    Private Sub HidePanelCamera()
        PanelCamera.Visible = False
    End Sub

    ''' <summary>
    ''' Besides updating the camera, saves the typed angle as the default for the next placement.
    ''' </summary>
    Private Sub ComboCameraNewAngle_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNewCameraAngle.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub
        If m_bOnInit Then Exit Sub
        m_cActiveCamera.Angle = Val(ComboNewCameraAngle.Text.Replace(",", "."))
        SaveSetting("DalneRia", "Camera", "FocusAngle", ComboNewCameraAngle.Text.Replace(",", "."))
    End Sub
    Private Sub ComboCameraNewHeigth_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNewCameraHeight.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub
        If m_bOnInit Then Exit Sub
        m_cActiveCamera.Height = Val(ComboNewCameraHeight.Text.Replace(",", "."))
        ' A blank height is not saved, so an empty default is never stored.
        If ComboNewCameraHeight.Text <> "" Then
            SaveSetting("DalneRia", "Camera", "Height_" & CInt(SketcherCtrl.Units), ComboNewCameraHeight.Text.Replace(",", "."))
        End If
    End Sub

    ''' <summary>
    ''' Needs m_cActiveCamera to be set. The two direct calls at the end sync the trackbars and
    ''' apply the height lock even when the text did not change, since TextChanged only fires on a
    ''' change.
    ''' </summary>
    Public Sub UpdateCameraInfo()
        ComboCameraAngle.Text = m_cActiveCamera.Angle
        ComboCameraHeight.Text = m_cActiveCamera.Height
        UDZRotation.Value = CDec(Math.Round(m_cActiveCamera.RotationZ))
        ComboCameraLookAt.Text = m_cActiveCamera.LookAtZ
        ComboCameraHeight_ValueChanged(Nothing, Nothing)
        ComboCameraLookAt_ValueChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' While locked, the look-at controls are disabled. Turning the lock on copies the current
    ''' height into the look-at at once.
    ''' </summary>
    Private Sub ToggleLockToHeight_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleLockToHeight.CheckedChanged
        TrackLookAt.Enabled = Not ToggleLockToHeight.Checked
        ComboCameraLookAt.Enabled = Not ToggleLockToHeight.Checked
        If ToggleLockToHeight.Checked Then
            ComboCameraHeight_ValueChanged(Nothing, Nothing)
        End If
    End Sub
#End Region

#Region "COMBO UTILS"
    ''' <summary>
    ''' Sorting is off so that min stays before max, which the trackbar setup in Load relies on. For
    ''' example, ZMin -50 and ZMax 250 give items -50, 250 and text 100; CInt rounds half to even,
    ''' so 0 and 5 give 2.
    ''' </summary>
    Private Sub populateComboH(ByVal cCombo As ComboBox)
        cCombo.Sorted = False
        cCombo.Items.Clear()
        Dim Min As Integer = Math.Min(m_cGARSAVIKSetCameras.ZMin, m_cGARSAVIKSetCameras.ZMax)
        Dim Max As Integer = Math.Max(m_cGARSAVIKSetCameras.ZMin, m_cGARSAVIKSetCameras.ZMax)
        cCombo.Items.Add(Min)
        cCombo.Items.Add(Max)
        cCombo.Text = CInt((Min + Max) / 2)
    End Sub

    ''' <summary>
    ''' Hovering over the camera list cancels any placement interactor and returns to selection.
    ''' </summary>
    Private Sub ComboCameraList_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCameraList.MouseEnter
        SketcherCtrl.DisableInteractor()
        SketcherCtrl.Invalidate()
        SketcherCtrl.SetActiveCommand(commandType.Cmd_ActivateCamera)
    End Sub
#End Region

#Region "View_CONTROL"
    ''' <summary>
    ''' The Top, Front and Right buttons select cView.cViewZ, cViewY and cViewX respectively.
    ''' </summary>
    Private Sub tsTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsTop.Click
        SketcherCtrl.SetView(cView.cViewZ)
    End Sub

    Private Sub tsFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsFront.Click
        SketcherCtrl.SetView(cView.cViewY)
    End Sub

    Private Sub tsRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsRight.Click
        SketcherCtrl.SetView(cView.cViewX)
    End Sub

#End Region
End Class
