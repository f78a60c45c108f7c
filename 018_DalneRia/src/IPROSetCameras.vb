' Opens a saved-camera window inside the host CAD application after a drag-and-drop event. The
' event first finds the application object, stops while any host dialog is open, and checks a
' licence. It then renders top, front and right views of the active scene to temporary JPEG files,
' recording for each the model origin and the model units per pixel. It also reads the cameras
' stored as attributes on the scene's top element and shows dlgViewCameras with this instance
' attached. SetCamera points the live view at a Camera, SaveCameras rewrites the stored list, and
' ShowCameras must have run for either to reach a page and document.
Option Strict Off
Option Explicit On

Imports IPROGetICOpenDialogs
Imports IPROMain

Imports interop.ICApiIronCAD
Imports ICAOCommon.ICADGeneralFunctions
Imports ICAOCommon
Imports System.Runtime.InteropServices

''' <summary>
''' Registered for COM under a fixed GUID and ProgId; ClassInterfaceType.None means no class
''' interface is generated for it.
''' </summary>
<Guid("B4960ABE-D017-4897-977A-3F83D00231A2"), ClassInterface(ClassInterfaceType.None), ProgId("DalneRia.IPROSetCameras")> _
Public Class IPROSetCameras
    ''' <summary>
    ''' Every scene query goes through this object's ActiveDoc, so it must be set before any method
    ''' here except StartSetCameraTest.
    ''' </summary>
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Late-bound page taken from the drag-and-drop hook; only ShowCameras sets it, and SetCamera
    ''' does nothing while it is Nothing.
    ''' </summary>
    Private m_objPage As Object
    ''' <summary>
    ''' Length unit of the active scene document, read by ShowCameras after the three snapshots are
    ''' taken.
    ''' </summary>
    Private m_iLengthUnit As eZLengthUnit

    ''' <summary>
    ''' Model-space origin of each snapshot in page units; rebuilt by each successful capture and
    ''' left as it was when a capture fails.
    ''' </summary>
    Private m_cPt0Top As ICAOCommon.ICVector4d
    Private m_cPt0Front As ICAOCommon.ICVector4d
    Private m_cPt0Right As ICAOCommon.ICVector4d

    ''' <summary>
    ''' Model page units per image pixel for each snapshot; a view 2000 units wide exported 500
    ''' pixels wide gives 4.
    ''' </summary>
    Private m_dScaleTop As Double
    Private m_dScaleFront As Double
    Private m_dScaleRight As Double

    ''' <summary>
    ''' Temporary JPEG paths of the three snapshots; each is an empty string when its capture
    ''' failed.
    ''' </summary>
    Private m_strImageFileTop As String
    Private m_strImageFileFront As String
    Private m_strImageFileRight As String

    ''' <summary>
    ''' Cameras read back from the scene; Nothing until GetSavedCameras runs, which replaces it with
    ''' a new list every time.
    ''' </summary>
    Private m_cCameraList As ArrayList

    ''' <summary>
    ''' Z values at the two opposite corners of the front snapshot.
    ''' </summary>
    Private m_dZMin As Double
    Private m_dZMax As Double


    Public ReadOnly Property CameraList() As ArrayList
        Get
            ' The list itself is returned, not a copy, so callers that add or remove items change
            ' what this instance holds.
            CameraList = m_cCameraList
        End Get
    End Property


    Public ReadOnly Property StartPointTop() As ICVector4d
        Get
            StartPointTop = m_cPt0Top
        End Get
    End Property

    Public ReadOnly Property StartPointFront() As ICVector4d
        Get
            StartPointFront = m_cPt0Front
        End Get
    End Property

    Public ReadOnly Property StartPointRight() As ICVector4d
        Get
            StartPointRight = m_cPt0Right
        End Get
    End Property

    Public ReadOnly Property ScaleTop() As Double
        Get
            ScaleTop = m_dScaleTop
        End Get
    End Property

    Public ReadOnly Property ScaleRight() As Double
        Get
            ScaleRight = m_dScaleRight
        End Get
    End Property

    Public ReadOnly Property ScaleFront() As Double
        Get
            ScaleFront = m_dScaleFront
        End Get
    End Property

    Public ReadOnly Property ZMin() As Double
        Get
            ' Set only by the front capture or the test setup; stays 0 otherwise, and the same
            ' holds for ZMax.
            ZMin = m_dZMin
        End Get
    End Property

    Public ReadOnly Property ZMax() As Double
        Get
            ZMax = m_dZMax
        End Get
    End Property

    Public ReadOnly Property Page() As Object
        Get
            Page = m_objPage
        End Get
    End Property

    Public ReadOnly Property SceneLengthUnit() As eZLengthUnit
        Get
            SceneLengthUnit = m_iLengthUnit
        End Get
    End Property

    Public ReadOnly Property ImageFileTop() As String
        Get
            ImageFileTop = m_strImageFileTop
        End Get
    End Property

    Public ReadOnly Property ImageFileFront() As String
        Get
            ImageFileFront = m_strImageFileFront
        End Get
    End Property

    Public ReadOnly Property ImageFileRight() As String
        Get
            ImageFileRight = m_strImageFileRight
        End Get
    End Property

    ''' <summary>
    ''' The hook is late-bound and must expose application and page members; any other shape fails
    ''' at run time.
    ''' </summary>
    Public Sub OnDragDropSetCameras(ByVal pDragDropHook)
        Dim oIProMain As IPROMain.IPROLic
        Dim lResult As Long
        Dim lParams As Long
        Dim bIsLicensed As Boolean
        Dim cApplicationObject As Object
        Dim iProcId As Integer
        Dim cGetICOpenDialogs As IPROGetICOpenDialogs.GetICOpenWindows
        Dim ocBaseApp As Object

        bIsLicensed = False
        cApplicationObject = pDragDropHook.application

        ' Two application properties are tried in turn with their errors discarded; the first that
        ' yields an object becomes m_cIZBaseApp.
        Try
            m_cIZBaseApp = CType(cApplicationObject.ZIronCADApp, IZBaseApp)
        Catch exc As Exception
        End Try

        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = CType(cApplicationObject.ZInovateApp, IZBaseApp)
            End If
        Catch exc As Exception
        End Try

        ' Continues only when GetICOpenWindows reports every dialog of the host process closed;
        ' otherwise it returns without a message.
        iProcId = CInt(m_cIZBaseApp.GetProcessID)
        cGetICOpenDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        If (cGetICOpenDialogs.AreAllDialogsClosed(iProcId) = False) Then
            Exit Sub
        End If

        oIProMain = New IPROMain.IPROLic
        ' Add-in builds accept only the Advanced and Pro licence types; any other result leaves
        ' bIsLicensed False, and this code shows no message for it.
        If oIProMain.IsIronCADAddinVersion Then
            oIProMain.SilentMode = False
            Select Case oIProMain.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.SW_LIC_Authorized_Addin_Advanced
                    bIsLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.SW_LIC_Authorized_Addin_Pro
                    bIsLicensed = True
            End Select
        Else
            oIProMain.SilentMode = False
            ' Other builds check a licence file in the application folder; it passes only when the
            ' result minus the returned parameter equals the fixed constant, otherwise the user
            ' gets an error box.
            lResult = oIProMain.verifyLicense(GetAppFolder() + "\IronPROXT.lic", "", lParams)
            If (lResult - lParams) <> 15061985 Then
                bIsLicensed = False
                MsgBox("IronPRO: License not found.", MsgBoxStyle.Critical)
            Else
                bIsLicensed = True
            End If
        End If
        oIProMain = Nothing

        If (bIsLicensed = False) Then
            Exit Sub
        End If

        ShowCameras(pDragDropHook, cApplicationObject)
    End Sub

    ''' <summary>What a passed licence check goes on to: images, saved cameras, the window.</summary>
    Friend Sub ShowCameras(ByVal pDragDropHook As Object, ByVal cApplicationObject As Object)
        ' Stored first so that SetCamera can use it later; an empty scene still stores the page
        ' but shows nothing.
        m_objPage = pDragDropHook.page


        ' An empty scene returns here, so no images are made, no cameras are read and no window
        ' opens.
        If (IsSceneEmpty()) Then
            Exit Sub
        End If

        ' The images are captured before the saved cameras are read. Each capture also sets the
        ' origin and scale fields for its view; the sketch's view buttons switch between the three.
        m_strImageFileTop = CreateSceneTopImage()
        m_strImageFileFront = CreateSceneFrontImage()
        m_strImageFileRight = CreateSceneRigthImage()

        Dim oZSceneDocProperty As IZSceneDocProperty
        oZSceneDocProperty = CType(m_cIZBaseApp.ActiveDoc, IZSceneDocProperty)
        ' Read from the same active document the snapshots were taken from.
        m_iLengthUnit = oZSceneDocProperty.LengthUnit

        ' Saved cameras are reloaded from the scene each time the window opens, replacing any list
        ' read earlier.
        GetSavedCameras()

        ' The host's window handle is wrapped so that the window can be shown with the host as its
        ' owner.
        Dim hWndSW As Integer = cApplicationObject.hwnd
        Dim cIronWin As New Win32HWNDWrapper(New IntPtr(hWndSW))

        Dim cCamera As dlgViewCameras
        cCamera = New dlgViewCameras()
        ' The window is given this instance before it is shown; Show is modeless, so this method
        ' returns while the window is still open.
        cCamera.IPROSetCamera = Me
        cCamera.Show(cIronWin)

    End Sub

    ''' <summary>
    ''' Fills every snapshot field with fixed values and fixed image paths, then opens the window
    ''' modally with no owner. The application object and page are left as they were, so unless an
    ''' earlier ShowCameras set them, SetCamera returns at once and SaveCameras cannot reach a
    ''' scene.
    ''' </summary>
    Public Sub StartSetCameraTest()

        m_cPt0Top = New ICAOCommon.ICVector4d
        m_cPt0Front = New ICAOCommon.ICVector4d
        m_cPt0Right = New ICAOCommon.ICVector4d

        m_cPt0Top.SetPosition(-5586.64, -884.99, 610.0)
        m_cPt0Front.SetPosition(-5498.32, -524.12, 1740.06)
        m_cPt0Right.SetPosition(-2734.23, -408.99, 1625.35)

        m_dZMax = 1740.0
        m_dZMin = -524.0

        m_dScaleFront = 4.05
        m_dScaleRight = 3.64
        m_dScaleTop = 4.16

        m_strImageFileTop = "C:\IronDEV.NET\IronPRO-V18\IPROTestCameraUtils\Viewtop.jpg"
        m_strImageFileRight = "C:\IronDEV.NET\IronPRO-V18\IPROTestCameraUtils\Viewright.jpg"
        m_strImageFileFront = "C:\IronDEV.NET\IronPRO-V18\IPROTestCameraUtils\ViewFront.jpg"

        Dim cCamera As dlgViewCameras
        cCamera = New dlgViewCameras()
        cCamera.IPROSetCamera = Me
        cCamera.ShowDialog()

    End Sub

    ''' <summary>
    ''' True when the scene's top element has no children; a new document with nothing placed gives
    ''' True.
    ''' </summary>
    Private Function IsSceneEmpty() As Boolean

        Dim bResult As Boolean = True

        Dim oZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        oZSceneDoc = m_cIZBaseApp.ActiveDoc

        Dim oZElement As interop.ICApiIronCAD.IZElement
        oZElement = oZSceneDoc.GetTopElement()

        If (oZElement.GetChildrenCount() > 0) Then
            bResult = False
        Else

        End If

        IsSceneEmpty = bResult

    End Function

    ''' <summary>
    ''' Moves the page's active camera to the given Camera, turning its plan position and heights
    ''' into scene coordinates; RotationZ and Distance are not read.
    ''' </summary>
    Public Sub SetCamera(ByVal cCamera As Camera)


        ' Only ShowCameras sets the page, so calls made before it, or after the test setup alone,
        ' have no effect.
        If (m_objPage Is Nothing) Then
            Exit Sub
        End If


        ' Errors anywhere below are discarded, so a failure partway leaves the steps already
        ' applied in place and gives no message.
        Try


            Dim oZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
            oZSceneDoc = m_cIZBaseApp.ActiveDoc

            ' Two handles on the view camera: czCam from the scene document is used only to turn
            ' perspective on, and omCam from the page's active pane receives position, target and
            ' field of view.
            Dim czCam As interop.ICApiIronCAD.IZCamera = oZSceneDoc.CameraMgr.ActiveCamera
            Dim omCam As Object = m_objPage.ActivePane.camera

            Dim cOrt As ICVector4d
            cOrt = New ICVector4d
            ' Up direction is +Z, matching the up vector used for the front and right snapshots.
            cOrt.SetPosition(0.0, 0.0, 1.0)

            Dim oUnit As UnitUtils
            Dim px, py, pz, dx, dy, dz As Double

            oUnit = New UnitUtils
            ' The Camera holds a plan position X/Y and a separate Height; all three go from page
            ' units to scene units before use.
            px = oUnit.ConvertUnits(m_objPage, cCamera.Position.X, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_IRONCADSCENEUNITS)
            py = oUnit.ConvertUnits(m_objPage, cCamera.Position.Y, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_IRONCADSCENEUNITS)
            pz = oUnit.ConvertUnits(m_objPage, cCamera.Height, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_IRONCADSCENEUNITS)

            omCam.SetUpDirection(cOrt.X, cOrt.Y, cOrt.Z)

            omCam.SetPosition(px, py, pz)

            Dim lapx, lapy, lapz, gap As Double

            lapx = oUnit.ConvertUnits(m_objPage, cCamera.LookAt.X, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_IRONCADSCENEUNITS)
            lapy = oUnit.ConvertUnits(m_objPage, cCamera.LookAt.Y, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_IRONCADSCENEUNITS)
            lapz = oUnit.ConvertUnits(m_objPage, cCamera.LookAtZ, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_IRONCADSCENEUNITS)

            ' One system length unit expressed in page units, used only to offset the first target
            ' below.
            gap = oUnit.ConvertUnits(m_objPage, 1.0, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, UnitUtils.ICUnit.UNIT_PAGEUNITS)

            ' The Angle goes to the field of view as it is, with no conversion.
            omCam.FieldOfView = cCamera.Angle
            ' The target is first set one gap along X, then the projection switches to
            ' perspective, then the exact target is set; the final target is the converted LookAt
            ' X/Y with LookAtZ.
            omCam.SetLookAtPoint(lapx + gap, lapy, lapz)

            omCam.cameratype = IronCADCOMInterop.EyeCameraProjectionTypes.triPerspective

            omCam.SetLookAtPoint(lapx, lapy, lapz)

            ' The up direction is set again after the target changes, so the view ends with +Z up.
            omCam.SetUpDirection(cOrt.X, cOrt.Y, cOrt.Z)

            czCam.Perspective = True

            ' Redraws the page so the new camera shows at once.
            m_objPage.update()


        Catch exc As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Replaces every stored camera with the given list. The data lives in the "DalneRia"
    ''' attribute set on the scene's top element, one nested set per camera.
    ''' </summary>
    Public Sub SaveCameras(ByVal cCameraList As ArrayList)

        Dim oZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        oZSceneDoc = m_cIZBaseApp.ActiveDoc

        Dim oZElement As interop.ICApiIronCAD.IZElement
        oZElement = oZSceneDoc.GetTopElement()

        Dim oZAttributeSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim oZAttribute As interop.ICApiIronCAD.IZAttribute

        Try
            ' Errors from the lookup are discarded; a missing set is then created below.
            oZAttributeSet = oZElement.AttributeMgr.GetAttributeSet("DalneRia")
        Catch exc As Exception

        End Try

        If (oZAttributeSet Is Nothing) Then
            oZAttributeSet = oZElement.AttributeMgr.CreateAttributeSet("DalneRia")
        End If

        Dim lAttributeSetCount As Integer
        If oZAttributeSet IsNot Nothing Then
            ' Items are 1-based and deleted from last to first, so that a deletion never shifts
            ' the index of an item still to be visited.
            lAttributeSetCount = oZAttributeSet.Count
            For a As Integer = lAttributeSetCount To 1 Step -1
                Debug.Print(oZAttributeSet.item(a).AttributeName)
                oZAttributeSet.Delete(oZAttributeSet.item(a).AttributeName)
            Next
        End If

        ' Each camera becomes a nested attribute named Camera_ plus its Key, holding its own set
        ' of values.
        For a As Integer = 0 To cCameraList.Count - 1
            Dim cCamera As Camera
            cCamera = cCameraList(a)
            oZAttributeSet.Add("Camera_" + cCamera.Key, Nothing, True)
            oZAttribute = oZAttributeSet.Item("Camera_" + cCamera.Key)
            Dim oZAtrraySet As interop.ICApiIronCAD.IZAttributeSet = oZAttribute.AttributeSet
            ' Numbers are stored as text with any comma turned into a dot, because Val in
            ' GetSavedCameras reads only a dot as the decimal point. Under a comma locale 12.5
            ' prints as 12,5 and is stored as 12.5; Val of 12,5 would give 12. Points are stored
            ' as X ; Y.
            oZAtrraySet.Add("PTD", cCamera.LookAt.X.ToString.Replace(",", ".") + " ; " + cCamera.LookAt.Y.ToString.Replace(",", "."))
            oZAtrraySet.Add("PTO", cCamera.Position.X.ToString.Replace(",", ".") + " ; " + cCamera.Position.Y.ToString.Replace(",", "."))
            oZAtrraySet.Add("LookAtZ", cCamera.LookAtZ.ToString.Replace(",", "."))
            oZAtrraySet.Add("RotationZ", cCamera.RotationZ.ToString.Replace(",", "."))
            oZAtrraySet.Add("Distance", cCamera.Distance.ToString.Replace(",", "."))
            oZAtrraySet.Add("Angle", cCamera.Angle.ToString.Replace(",", "."))
            oZAtrraySet.Add("Height", cCamera.Height.ToString.Replace(",", "."))
            oZAtrraySet.Add("Name", cCamera.Name)
            oZAtrraySet.Add("Key", cCamera.Key)
        Next


    End Sub


    ''' <summary>
    ''' Rebuilds m_cCameraList from the nested sets under DalneRia, in the order the set returns
    ''' them; with no such set the list stays empty.
    ''' </summary>
    Private Sub GetSavedCameras()
        Dim oZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        oZSceneDoc = m_cIZBaseApp.ActiveDoc

        m_cCameraList = New ArrayList

        Dim oZElement As interop.ICApiIronCAD.IZElement
        oZElement = oZSceneDoc.GetTopElement()

        Dim oZAttributeSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim oZAttribute As interop.ICApiIronCAD.IZAttribute

        Try
            oZAttributeSet = oZElement.AttributeMgr.GetAttributeSet("DalneRia")
        Catch exc As Exception

        End Try

        If (oZAttributeSet IsNot Nothing) Then

            ' Each entry is parsed in its own Try, so an entry with a missing attribute, or a
            ' point with no ; separator, is dropped and the rest still load.
            For a As Integer = 1 To oZAttributeSet.Count
                Try
                    Dim cCamera As Camera
                    cCamera = New Camera
                    Debug.Print(oZAttributeSet.item(a).AttributeName)
                    oZAttribute = oZAttributeSet(oZAttributeSet.item(a).AttributeName)
                    Dim oZAtrraySet As interop.ICApiIronCAD.IZAttributeSet = oZAttribute.AttributeSet


                    oZAttribute = oZAtrraySet("PTD")
                    Dim strPT As String = CStr(oZAttribute.AttributeValue)
                    ' Splitting 10.5 ; -3 on ; leaves 10.5 and -3 with spaces around them; Val
                    ' skips spaces and gives 10.5 and -3.
                    Dim strPTSplitted() As String = Split(strPT, ";")
                    Dim pt As New WW.Math.Point2D(Val(strPTSplitted(0)), Val(strPTSplitted(1)))
                    cCamera.LookAt = pt

                    oZAttribute = oZAtrraySet("PTO")
                    strPT = CStr(oZAttribute.AttributeValue)
                    strPTSplitted = Split(strPT, ";")
                    Dim ptO As New WW.Math.Point2D(Val(strPTSplitted(0)), Val(strPTSplitted(1)))
                    cCamera.Position = ptO


                    oZAttribute = oZAtrraySet("LookAtZ")
                    cCamera.LookAtZ = Val(oZAttribute.AttributeValue)

                    oZAttribute = oZAtrraySet("RotationZ")
                    cCamera.RotationZ = Val(oZAttribute.AttributeValue)

                    oZAttribute = oZAtrraySet("Distance")
                    cCamera.Distance = Val(oZAttribute.AttributeValue)

                    oZAttribute = oZAtrraySet("Angle")
                    cCamera.Angle = Val(oZAttribute.AttributeValue)

                    oZAttribute = oZAtrraySet("Height")
                    cCamera.Height = Val(oZAttribute.AttributeValue)

                    oZAttribute = oZAtrraySet("Key")
                    cCamera.Key = CStr(oZAttribute.AttributeValue)

                    oZAttribute = oZAtrraySet("Name")
                    cCamera.Name = CStr(oZAttribute.AttributeValue)

                    m_cCameraList.Add(cCamera)
                Catch exc As Exception

                End Try

            Next
        End If

    End Sub


    ''' <summary>
    ''' Renders a top view of the whole scene to a temporary JPEG, records its origin and scale, and
    ''' then puts the view camera back. Returns the file path, or an empty string if any step fails.
    ''' </summary>
    Private Function CreateSceneTopImage() As String

        Dim strImageExport As String
        strImageExport = ""

        Try

            Dim tPath As String = My.Computer.FileSystem.SpecialDirectories.Temp
            ' A random file name in the temp folder keeps each capture from overwriting the
            ' others; the delete below only matters if that name is already taken.
            Dim _strImageExport As String = System.IO.Path.Combine(tPath, System.IO.Path.GetRandomFileName() + ".jpg")
            strImageExport = _strImageExport


            'Se il file esiste allora elimino.
            If My.Computer.FileSystem.FileExists(_strImageExport) Then
                My.Computer.FileSystem.DeleteFile(_strImageExport)
            End If

            Dim oZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
            oZSceneDoc = m_cIZBaseApp.ActiveDoc


            'salvataggio della vecchia camera attiva.
            Dim ptUp As Object = oZSceneDoc.CameraMgr.ActiveCamera.Up
            Dim ptPout As Object = oZSceneDoc.CameraMgr.ActiveCamera.Position
            Dim ptFocus As Object = oZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
            Dim debFov As Double = oZSceneDoc.CameraMgr.ActiveCamera.FieldOfView
            ' Eye-to-focus distance, kept so that the new eye sits as far from the focus as the
            ' old one: eye (0,0,0) and focus (3,4,0) give 5, so the new eye is at (3,4,5).
            Dim result As Double = Math.Sqrt((ptFocus(0) - ptPout(0)) ^ 2 + (ptFocus(1) - ptPout(1)) ^ 2 + (ptFocus(2) - ptPout(2)) ^ 2)

            Dim focusZ As Double = ptFocus(2) + result

            Dim nPos(2) As Double
            nPos(0) = ptFocus(0)
            nPos(1) = ptFocus(1)
            nPos(2) = focusZ
            oZSceneDoc.CameraMgr.ActiveCamera.Position = nPos

            Dim nNewUpVector(2) As Double
            nNewUpVector(0) = 0.0
            nNewUpVector(1) = 1.0
            nNewUpVector(2) = 0.0
            ' Looking down -Z with +Y up puts model X across the image and Y up it.
            oZSceneDoc.CameraMgr.ActiveCamera.Up = nNewUpVector

            ' Fitting the whole scene into the pane makes the two corners below span all of it.
            oZSceneDoc.WindowMgr.ActivePane.FitGeometry()
            oZSceneDoc.Update()

            Dim x1, y1, z1 As Double
            Dim x2, y2, z2 As Double

            Dim w, h As Integer
            ' Pane size in pixels, then the model points under pixel (0,0) and pixel (w,h), the
            ' opposite corners of the exported image.
            oZSceneDoc.WindowMgr.ActivePane.Render.GetViewExtents(w, h)
            oZSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(0, 0, x1, y1, z1)
            oZSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(w, h, x2, y2, z2)

            ' Multiplies the export size; the scale below divides by the same product, so the two
            ' stay consistent.
            Dim nScale As Integer = 1
            oZSceneDoc.WindowMgr.ActivePane.ExportImage(_strImageExport, eZImageFormat.Z_IMAGE_JPG, w * nScale, h * nScale)

            ' The saved camera is put back before the results are worked out, so after the capture
            ' the user's view returns to its earlier position, target, field of view and up
            ' direction.
            oZSceneDoc.CameraMgr.ActiveCamera.Position = ptPout
            oZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = ptFocus
            oZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = debFov
            oZSceneDoc.CameraMgr.ActiveCamera.Up = ptUp

            Dim oUnit As IPROUnits
            oUnit = New IPROUnits
            ' Only the coordinates that the origin and scale need are converted from system length
            ' units to page units; y1 is not used.
            x1 = oUnit.ConvertUnits(oZSceneDoc, x1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            x2 = oUnit.ConvertUnits(oZSceneDoc, x2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            y2 = oUnit.ConvertUnits(oZSceneDoc, y2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            z1 = oUnit.ConvertUnits(oZSceneDoc, z1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)

            m_cPt0Top = New ICAOCommon.ICVector4d
            ' Origin takes X from corner (0,0), Y from corner (w,h) and Z from corner (0,0).
            m_cPt0Top.SetPosition(x1, y2, z1)

            Dim dLX As Double
            dLX = x2 - x1

            ' Units per pixel along X: x1 = -1000 and x2 = 1000 with w = 500 gives 4.
            m_dScaleTop = dLX / (w * nScale)

            CreateSceneTopImage = strImageExport

        Catch exc As Exception
            strImageExport = ""
            CreateSceneTopImage = strImageExport
        End Try

    End Function

    ''' <summary>
    ''' Builds the side view in the same way as the top view. The eye is placed on X at the target's
    ''' X plus the distance, with +Z as up. The horizontal image axis is Y.
    ''' </summary>
    Private Function CreateSceneRigthImage() As String

        Dim strImageExport As String
        strImageExport = ""

        Try

            Dim tPath As String = My.Computer.FileSystem.SpecialDirectories.Temp
            Dim _strImageExport As String = System.IO.Path.Combine(tPath, System.IO.Path.GetRandomFileName() + ".jpg")
            strImageExport = _strImageExport

            'Se il file esiste allora elimino.
            If My.Computer.FileSystem.FileExists(_strImageExport) Then
                My.Computer.FileSystem.DeleteFile(_strImageExport)
            End If

            Dim oZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
            oZSceneDoc = m_cIZBaseApp.ActiveDoc

            'salvataggio della vecchia camera attiva.
            Dim ptUp As Object = oZSceneDoc.CameraMgr.ActiveCamera.Up
            Dim ptPout As Object = oZSceneDoc.CameraMgr.ActiveCamera.Position
            Dim ptFocus As Object = oZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
            Dim debFov As Double = oZSceneDoc.CameraMgr.ActiveCamera.FieldOfView

            Dim result As Double = Math.Sqrt((ptFocus(0) - ptPout(0)) ^ 2 + (ptFocus(1) - ptPout(1)) ^ 2 + (ptFocus(2) - ptPout(2)) ^ 2)

            ' Despite its name, focusZ holds an X value here: the eye moves to the focus X plus
            ' the distance with Y and Z kept, so it looks along -X.
            Dim focusZ As Double = ptFocus(0) + result

            Dim nPos(2) As Double
            nPos(0) = focusZ
            nPos(1) = ptFocus(1)
            nPos(2) = ptFocus(2)
            oZSceneDoc.CameraMgr.ActiveCamera.Position = nPos

            Dim nNewUpVector(2) As Double
            nNewUpVector(0) = 0.0
            nNewUpVector(1) = 0.0
            nNewUpVector(2) = 1.0
            oZSceneDoc.CameraMgr.ActiveCamera.Up = nNewUpVector

            oZSceneDoc.WindowMgr.ActivePane.FitGeometry()
            oZSceneDoc.Update()

            Dim x1, y1, z1 As Double
            Dim x2, y2, z2 As Double

            Dim w, h As Integer
            oZSceneDoc.WindowMgr.ActivePane.Render.GetViewExtents(w, h)
            oZSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(0, 0, x1, y1, z1)
            oZSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(w, h, x2, y2, z2)

            Dim nScale As Integer = 1
            oZSceneDoc.WindowMgr.ActivePane.ExportImage(_strImageExport, eZImageFormat.Z_IMAGE_JPG, w * nScale, h * nScale)

            oZSceneDoc.CameraMgr.ActiveCamera.Position = ptPout
            oZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = ptFocus
            oZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = debFov
            oZSceneDoc.CameraMgr.ActiveCamera.Up = ptUp

            Dim oUnit As IPROUnits
            oUnit = New IPROUnits
            ' Y and Z of both corners are converted, since this view lays Y across the image and Z
            ' up it.
            y1 = oUnit.ConvertUnits(oZSceneDoc, y1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            y2 = oUnit.ConvertUnits(oZSceneDoc, y2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            z2 = oUnit.ConvertUnits(oZSceneDoc, z2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            z1 = oUnit.ConvertUnits(oZSceneDoc, z1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)

            m_cPt0Right = New ICAOCommon.ICVector4d
            ' Origin is (y1, z2, z1): Y from corner (0,0) and Z from both corners.
            m_cPt0Right.SetPosition(y1, z2, z1)

            Dim dLX As Double
            ' The absolute value keeps the scale positive whichever way Y runs across the image:
            ' y1 = 500, y2 = -700 and w = 300 give 4.
            dLX = Math.Abs(y2 - y1)

            m_dScaleRight = dLX / (w * nScale)

            CreateSceneRigthImage = strImageExport

        Catch exc As Exception
            strImageExport = ""
            CreateSceneRigthImage = strImageExport
        End Try


    End Function

    ''' <summary>
    ''' Sets up the front view. The eye's Y is the target's Y minus the distance,
    ''' with +Z as up. The horizontal image axis is X, and the vertical axis is Z.
    ''' </summary>
    Private Function CreateSceneFrontImage() As String

        Dim strImageExport As String
        strImageExport = ""

        Try

            Dim tPath As String = My.Computer.FileSystem.SpecialDirectories.Temp
            Dim _strImageExport As String = System.IO.Path.Combine(tPath, System.IO.Path.GetRandomFileName() + ".jpg")
            strImageExport = _strImageExport

            'Se il file esiste allora elimino.
            If My.Computer.FileSystem.FileExists(_strImageExport) Then
                My.Computer.FileSystem.DeleteFile(_strImageExport)
            End If

            Dim oZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
            oZSceneDoc = m_cIZBaseApp.ActiveDoc

            'salvataggio della vecchia camera attiva.
            Dim ptUp As Object = oZSceneDoc.CameraMgr.ActiveCamera.Up
            Dim ptPout As Object = oZSceneDoc.CameraMgr.ActiveCamera.Position
            Dim ptFocus As Object = oZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
            Dim debFov As Double = oZSceneDoc.CameraMgr.ActiveCamera.FieldOfView

            Dim result As Double = Math.Sqrt((ptFocus(0) - ptPout(0)) ^ 2 + (ptFocus(1) - ptPout(1)) ^ 2 + (ptFocus(2) - ptPout(2)) ^ 2)

            ' The eye moves to the focus Y minus the distance, keeping X and Z, so it looks along
            ' +Y.
            Dim focusZ As Double = ptFocus(1) - result

            Dim nPos(2) As Double
            nPos(0) = ptFocus(0)
            nPos(1) = focusZ
            nPos(2) = ptFocus(2)
            oZSceneDoc.CameraMgr.ActiveCamera.Position = nPos

            Dim nNewUpVector(2) As Double
            nNewUpVector(0) = 0.0
            nNewUpVector(1) = 0.0
            nNewUpVector(2) = 1.0
            oZSceneDoc.CameraMgr.ActiveCamera.Up = nNewUpVector

            oZSceneDoc.WindowMgr.ActivePane.FitGeometry()
            oZSceneDoc.Update()

            Dim x1, y1, z1 As Double
            Dim x2, y2, z2 As Double

            Dim w, h As Integer
            oZSceneDoc.WindowMgr.ActivePane.Render.GetViewExtents(w, h)
            oZSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(0, 0, x1, y1, z1)
            oZSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(w, h, x2, y2, z2)

            Dim nScale As Integer = 1
            oZSceneDoc.WindowMgr.ActivePane.ExportImage(_strImageExport, eZImageFormat.Z_IMAGE_JPG, w * nScale, h * nScale)

            oZSceneDoc.CameraMgr.ActiveCamera.Position = ptPout
            oZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = ptFocus
            oZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = debFov
            oZSceneDoc.CameraMgr.ActiveCamera.Up = ptUp

            Dim oUnit As IPROUnits
            oUnit = New IPROUnits
            ' X and Z of both corners are converted; Y is not used.
            x1 = oUnit.ConvertUnits(oZSceneDoc, x1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            x2 = oUnit.ConvertUnits(oZSceneDoc, x2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            z2 = oUnit.ConvertUnits(oZSceneDoc, z2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            z1 = oUnit.ConvertUnits(oZSceneDoc, z1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)

            m_cPt0Front = New ICAOCommon.ICVector4d
            ' Origin is (x1, z2, z1): X from corner (0,0) and Z from both corners.
            m_cPt0Front.SetPosition(x1, z2, z1)

            Dim dLX As Double
            ' Absolute width over pixel width: x1 = 200, x2 = -1000 and w = 400 give 3.
            dLX = Math.Abs(x2 - x1)

            m_dScaleFront = dLX / (w * nScale)

            ' ZMin takes the Z at corner (w,h) and ZMax the Z at corner (0,0); apart from the test
            ' setup, only this capture sets them.
            m_dZMin = z2
            m_dZMax = z1

            CreateSceneFrontImage = strImageExport

        Catch exc As Exception
            strImageExport = ""
            CreateSceneFrontImage = strImageExport
        End Try


    End Function

End Class
