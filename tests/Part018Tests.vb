Imports System.IO
Imports ICStandIn
Imports Xunit

''' <summary>
''' 018 saved camera views. The drop's licence check refuses (the stand-in), so the window is
''' opened right behind it (ShowCameras); the scene holds one saved camera.
''' </summary>
Public Class Part018Tests

    ''' <summary>A room in mm: a table, a chair, the saved cameras given (Key, Name, "PTO", "PTD").</summary>
    Private Shared Function Scene(ByVal ParamArray cameras()() As String) As String
        ' Scene() with no arguments writes no "DalneRia" attribute set at all, so the camera test
        ' that passes nothing starts with an empty camera list.
        Dim sb As New Text.StringBuilder("<scene name=""Room"" units=""mm""><camera position=""0,-3,1.5"" direction=""0,1,-0.5"" up=""0,0,1"" target=""0,0,0"" fov=""45"" />")
        If cameras.Length > 0 Then
            ' Each camera becomes an attribute named "Camera_" plus its key, wrapping a nested set
            ' of the same name; Saved reads this two-level layout back.
            sb.Append("<attributes name=""DalneRia"">")
            For Each c In cameras
                sb.Append("<attribute name=""Camera_" & c(0) & """><attributes name=""Camera_" & c(0) & """>")
                ' The flat name/value list is paired by grouping on index \ 2: items 0 and 1 give
                ' "PTD" with the target text, 2 and 3 give "PTO" with the origin text. The fixed
                ' values are LookAtZ 40, RotationZ 0, Distance 400, Angle 50 and Height 250.
                For Each kv In {"PTD", c(3), "PTO", c(2), "LookAtZ", "40", "RotationZ", "0", "Distance", "400", "Angle", "50", "Height", "250", "Name", c(1), "Key", c(0)}.Select(Function(v, n) New With {v, n}).GroupBy(Function(x) x.n \ 2)
                    ' Within each pair, First is the attribute name and Last its value; every
                    ' value is written with t="s".
                    sb.Append("<attribute name=""" & kv.First().v & """ value=""" & kv.Last().v & """ t=""s"" />")
                Next
                sb.Append("</attributes></attribute>")
            Next
            sb.Append("</attributes>")
        End If
        ' The Table is 0.3 x 0.2 x 0.1 at the default position. The Chair is 0.06 x 0.06 x 0.12 at
        ' x -0.1, y -0.15; the shifted-room test rewrites exactly these two position values.
        sb.Append("<element id=""1"" kind=""assembly"" name=""Room"">" &
            "<element id=""2"" kind=""part"" name=""Table""><component type=""sizebox""><var id=""length"" value=""0.3"" /><var id=""width"" value=""0.2"" /><var id=""height"" value=""0.1"" /></component></element>" &
            "<element id=""3"" kind=""part"" name=""Chair""><component type=""position""><var id=""x"" value=""-0.1"" /><var id=""y"" value=""-0.15"" /></component>" &
            "<component type=""sizebox""><var id=""length"" value=""0.06"" /><var id=""width"" value=""0.06"" /><var id=""height"" value=""0.12"" /></component></element></element></scene>")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Origin and target are "x ; y" texts. The new-camera test splits its saved PTO and PTD texts
    ''' on ";" the same way.
    ''' </summary>
    Private Shared ReadOnly DOOR() As String = {"K1", "Door", "-300 ; -200", "100 ; -200"}

    Private Shared Function OpenScene(ByVal cApp As HostApp, ByVal strScene As String) As HostDoc
        ' A fresh GUID name keeps tests from sharing a file. The file is deleted as soon as
        ' OpenDoc returns, so the document is used only from memory afterwards.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p018-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, strScene)
        Dim cDoc As HostDoc = cApp.OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    ''' <summary>What the drop does once the licence passed: a host set as the pre-check code sets it.</summary>
    Private Shared Function StartBehindLicence(ByVal objHook As Object) As DalneRia.IPROSetCameras
        Dim cSet As New DalneRia.IPROSetCameras
        ' The private m_cIZBaseApp field is filled by reflection before ShowCameras runs, as the
        ' licence path would fill it. objHook is an Object, so .application and ZIronCADApp are
        ' late-bound calls.
        GetType(DalneRia.IPROSetCameras).GetField("m_cIZBaseApp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(cSet, objHook.application.ZIronCADApp)
        cSet.ShowCameras(objHook, objHook.application)
        Return cSet
    End Function

    ''' <summary>The stored cameras: attribute name, then each value by its name.</summary>
    Private Shared Function Saved(ByVal cDoc As HostDoc) As Dictionary(Of String, Dictionary(Of String, String))
        ' Single throws unless exactly one "DalneRia" set exists, so Saved is only called on
        ' scenes that end up with saved cameras.
        Dim s = cDoc.Root.AttributeSets.Single(Function(a) a.Name = "DalneRia")
        ' ToDictionary throws on a repeated name at either level.
        Return s.Items.ToDictionary(Function(i) i.Name, Function(i) i.SubSet.Items.ToDictionary(Function(x) x.Name, Function(x) CStr(x.Value)))
    End Function

    Private Shared Sub Mouse(ByVal ctl As Control, ByVal strEvent As String, ByVal e As EventArgs)
        ' Control's protected On... handlers are called by reflection. Because the method is
        ' looked up on Control, virtual dispatch still runs the sketch control's own override.
        GetType(Control).GetMethod(strEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, {e})
    End Sub

    <Fact>
    Public Sub DroppedCamerasShowTheSceneMoveTheCameraAndAreSavedOnClose()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp, Scene(DOOR))
        ' Each test finds its window with Single over OpenForms, so every test closes its window
        ' in a Finally to keep the next one from seeing two.
        Dim cSet = StartBehindLicence(HostHook.Drop(cDoc, "Table"))
        Dim dlg = Application.OpenForms.OfType(Of DalneRia.dlgViewCameras)().Single()
        Try
            ' the top, front and right pictures of the scene lie under the sketch
            Assert.True(File.Exists(cSet.ImageFileTop))
            Assert.True(File.Exists(cSet.ImageFileFront))
            Assert.True(File.Exists(cSet.ImageFileRight))
            Assert.Equal(3, dlg.SketcherCtrl.DxfModel.Entities.Count)
            Assert.Equal({"", "Door"}, dlg.ComboCameraList.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
            ' ZMin and ZMax are rounded to 6 places so floating error in the computed range does
            ' not fail the match.
            Assert.Equal({-240.0, 360.0}, {Math.Round(cSet.ZMin, 6), Math.Round(cSet.ZMax, 6)})

            ' Index 0 is the blank entry, so 1 is Door. Its origin -300 ; -200 with Height 250
            ' becomes (-0.3, -0.2, 0.25) m. Its target 100 ; -200 with LookAtZ 40 becomes (0.1,
            ' -0.2, 0.04). Its Angle 50 becomes the field of view.
            dlg.ComboCameraList.SelectedIndex = 1
            Assert.Equal({-0.3, -0.2, 0.25}, cDoc.Camera.Position.Select(Function(v) Math.Round(v, 6)).ToArray())
            Assert.Equal({0.1, -0.2, 0.04}, cDoc.Camera.CenterOfInterest.Select(Function(v) Math.Round(v, 6)).ToArray())
            Assert.Equal(50.0, cDoc.Camera.FieldOfView)
            Assert.True(cDoc.Camera.Perspective)

            ' Editing the height moves the live camera at once: 120 mm becomes 0.12 m in Z.
            dlg.ComboCameraHeight.Text = "120"
            Assert.Equal(0.12, Math.Round(cDoc.Camera.Position(2), 6))

            ' A wider window fits the sketch to its new size: the middle of the sketch still shows
            ' the same point of the pictures.
            Dim ctl = dlg.SketcherCtrl
            ' The centre pixel of the client area is mapped to model coordinates, then compared
            ' after the resize with 0 decimal places, which allows sub-unit drift.
            Dim cMiddle = ctl.ConvertVideoPoint2Model(New Point(ctl.ClientSize.Width \ 2, ctl.ClientSize.Height \ 2))
            dlg.Width += 200
            ' DoEvents lets the resize and layout handlers run before the centre is measured
            ' again.
            Application.DoEvents()
            Dim cNewMiddle = ctl.ConvertVideoPoint2Model(New Point(ctl.ClientSize.Width \ 2, ctl.ClientSize.Height \ 2))
            Assert.Equal(cMiddle.X, cNewMiddle.X, 0)
            Assert.Equal(cMiddle.Y, cNewMiddle.Y, 0)
        Finally
            dlg.Close()
        End Try
        ' The values checked here exist only after Close, so closing the window is what writes the
        ' cameras into the document.
        Dim d = Saved(cDoc)("Camera_K1")
        Assert.Equal("120", d("Height"))
        Assert.Equal("Door", d("Name"))
        Assert.Equal("-300 ; -200", d("PTO"))
    End Sub

    <Fact>
    Public Sub TwoClicksOnTheSketchPlaceANewCameraThatIsSavedBesideTheOthers()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp, Scene(DOOR))
        StartBehindLicence(HostHook.Drop(cDoc, "Table"))
        Dim dlg = Application.OpenForms.OfType(Of DalneRia.dlgViewCameras)().Single()
        Try
            ' btnCamera starts placement. The first mouse-up at pixel (20,20) fixes the position,
            ' and the move and second mouse-up at (60,20) fix the target.
            dlg.btnCamera.PerformClick()
            dlg.ComboNewCameraHeight.Text = "160"
            Mouse(dlg.SketcherCtrl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 20, 20, 0))
            Mouse(dlg.SketcherCtrl, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 60, 20, 0))
            Mouse(dlg.SketcherCtrl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 60, 20, 0))
            Assert.Equal({"", "Door", "Camera 2"}, dlg.ComboCameraList.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
        Finally
            dlg.Close()
        End Try
        Dim cSaved = Saved(cDoc)
        Assert.Equal(2, cSaved.Count)
        Dim d = cSaved.Values.Single(Function(c) c("Name") = "Camera 2")
        Assert.Equal("160", d("Height"))
        ' The new camera's attribute name is "Camera_" plus its own generated Key; it is the only
        ' name other than Camera_K1.
        Assert.Equal("Camera_" & d("Key"), cSaved.Keys.Single(Function(k) k <> "Camera_K1"))
        ' the second click lies to the right of the first: the camera looks along +X
        Dim pto = d("PTO").Split(";"c).Select(Function(v) Val(v)).ToArray()
        ' Val reads the number in each ";" part and skips its spaces. Both clicks were on pixel
        ' row 20, so the Y values match to 6 places.
        Dim ptd = d("PTD").Split(";"c).Select(Function(v) Val(v)).ToArray()
        Assert.True(ptd(0) > pto(0))
        Assert.Equal(pto(1), ptd(1), 6)
    End Sub

    <Fact>
    Public Sub TheFrontViewShowsTheFrontPictureAndACameraPlacedThereTakesHeightAndTargetFromTheClicks()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp, Scene(DOOR))
        StartBehindLicence(HostHook.Drop(cDoc, "Table"))
        Dim dlg = Application.OpenForms.OfType(Of DalneRia.dlgViewCameras)().Single()
        Try
            dlg.tsFront.PerformClick()
            ' Entities are in top, front, right order; after tsFront only the second, the front
            ' picture, is visible.
            Assert.Equal({False, True, False}, dlg.SketcherCtrl.DxfModel.Entities.Select(Function(e) e.Visible).ToArray())
            dlg.btnCamera.PerformClick()
            Mouse(dlg.SketcherCtrl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0))
            Mouse(dlg.SketcherCtrl, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 300, 200, 0))
            Mouse(dlg.SketcherCtrl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 300, 200, 0))
            Dim cPt1 = dlg.SketcherCtrl.ConvertVideoPoint2Model(New Point(100, 100))
            Dim cPt2 = dlg.SketcherCtrl.ConvertVideoPoint2Model(New Point(300, 200))
            ' Door sits at index 0 of CamerasList, so the camera just placed is at index 1.
            Dim cNew = CType(dlg.SketcherCtrl.CamerasList(1), DalneRia.Camera)
            ' the picture's vertical is Z: the first click gives the height, the second the target's X
            Assert.Equal(cPt1.Y, cNew.Height, 6)
            Assert.Equal(cPt1.X, cNew.Position.X, 6)
            Assert.Equal(cPt2.X, cNew.LookAt.X, 6)
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FrontAndRightPicturesLookFromBeforeAndFromTheRightWhereverTheCameraLooked()
        Dim cApp As New HostApp(True)
        ' The table moves to (5, -20) and the chair by the same offset, from (-0.1, -0.15) to
        ' (4.9, -20.15). The camera and its target both move by (10, -20), so the view direction
        ' is unchanged.
        Dim strScene = Scene().Replace("name=""Table"">", "name=""Table""><component type=""position""><var id=""x"" value=""5"" /><var id=""y"" value=""-20"" /></component>").
            Replace("value=""-0.1""", "value=""4.9""").Replace("value=""-0.15""", "value=""-20.15""").
            Replace("position=""0,-3,1.5""", "position=""10,-23,1.5""").Replace("target=""0,0,0""", "target=""10,-20,0""")
        Dim cDoc As HostDoc = OpenScene(cApp, strScene)
        Dim cSet = StartBehindLicence(HostHook.Drop(cDoc, "Table"))
        ' Only the picture layout that cSet computed is checked, so the window is closed right
        ' away.
        Application.OpenForms.OfType(Of DalneRia.dlgViewCameras)().Single().Close()
        ' the pane is 800 x 600 pixels of 1 mm: the front picture's left edge is the top one's, the
        ' right picture's left edge (its Y) lies 100 mm below the top picture's lower edge
        Assert.Equal(Math.Round(cSet.StartPointTop.X, 6), Math.Round(cSet.StartPointFront.X, 6))
        ' The right picture's start X equals the top picture's start Y less 100.
        Assert.Equal(Math.Round(cSet.StartPointTop.Y - 100, 6), Math.Round(cSet.StartPointRight.X, 6))
        Assert.Equal(1.0, cSet.ScaleRight, 6)
    End Sub

    <Fact>
    Public Sub ANewCameraStartsAtTheHeightLastUsedForTheSceneUnits()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp, Scene())
        StartBehindLicence(HostHook.Drop(cDoc, "Table"))
        Dim dlg = Application.OpenForms.OfType(Of DalneRia.dlgViewCameras)().Single()
        Try
            ' The key is "Height_" plus the integer of the sketch's Units. It is written after the
            ' window opens but before btnCamera, and the click reads it into the new-camera box.
            SaveSetting("DalneRia", "Camera", "Height_" & CInt(dlg.SketcherCtrl.Units), "175")
            dlg.btnCamera.PerformClick()
            Assert.Equal("175", dlg.ComboNewCameraHeight.Text)
            Mouse(dlg.SketcherCtrl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 20, 20, 0))
            Mouse(dlg.SketcherCtrl, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 60, 20, 0))
            Mouse(dlg.SketcherCtrl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 60, 20, 0))
            ' Scene() has no saved cameras, so the placed camera is at index 0.
            Assert.Equal(175.0, CType(dlg.SketcherCtrl.CamerasList(0), DalneRia.Camera).Height)
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnEmptySceneOpensNoWindowAndMakesNoPicture()
        Dim cApp As New HostApp(True)
        ' The scene has no elements, and Drop is called with no shape name.
        Dim cDoc As HostDoc = OpenScene(cApp, "<scene name=""Empty"" units=""mm"" />")
        Dim cSet = StartBehindLicence(HostHook.Drop(cDoc))
        Assert.Empty(Application.OpenForms.OfType(Of DalneRia.dlgViewCameras)())
        Assert.Null(cSet.ImageFileTop)
        Assert.Null(cSet.CameraList)
    End Sub

    <Fact>
    Public Sub ASavedCameraThatCannotBeReadIsSkippedAndADeletedOneLeavesTheDocument()
        Dim cApp As New HostApp(True)
        ' K0's origin "-300" has no "; y" part and cannot be read. Door and Window are well
        ' formed.
        Dim cDoc As HostDoc = OpenScene(cApp, Scene({"K0", "Broken", "-300", "100 ; -200"}, DOOR, {"K2", "Window", "50 ; 400", "50 ; 0"}))
        StartBehindLicence(HostHook.Drop(cDoc, "Table"))
        Dim dlg = Application.OpenForms.OfType(Of DalneRia.dlgViewCameras)().Single()
        Try
            Assert.Equal({"", "Door", "Window"}, dlg.ComboCameraList.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
            dlg.ComboCameraList.SelectedIndex = 1
            ' With Door selected, the Delete key on the sketch removes it from the list.
            Mouse(dlg.SketcherCtrl, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Equal({"", "Window"}, dlg.ComboCameraList.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
        Finally
            dlg.Close()
        End Try
        ' After Close, K0 and K1 are both absent: the unreadable camera and the deleted one are
        ' gone, and only the Window camera is stored.
        Assert.Equal({"Camera_K2"}, Saved(cDoc).Keys.ToArray())
    End Sub

End Class
