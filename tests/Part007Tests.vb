Imports System.IO
Imports System.Reflection
Imports Xunit
Imports SelraTro

Public Class Part007Tests
    Implements IDisposable

    Private ReadOnly m_app As New ICStandIn.HostApp(True)
    Private ReadOnly m_doc As ICStandIn.HostDoc
    ''' <summary>
    ''' Kept in a field so Dispose can close the window even when an assert fails partway.
    ''' </summary>
    Private m_dlg As dlgImageMgr

    ''' <summary>A scene with an assembly of two parts and a part beside it.</summary>
    Public Sub New()
        m_doc = m_app.NewDoc()
        Dim asm = m_doc.Root.AddChild("assembly", "Frame")
        asm.AddChild("part", "Plate")
        asm.AddChild("part", "Rib")
        m_doc.Root.AddChild("part", "Shaft")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_dlg IsNot Nothing Then m_dlg.Close()
    End Sub

    ''' <summary>
    ''' Export image as the host starts it (the licence refuses, no window), then the window as the
    ''' code right behind the check opens it.
    ''' </summary>
    Private Function OpenImageManager() As dlgImageMgr
        Dim cap As New IPROCaptureScene
        cap.StartApplication(m_app)
        Assert.Empty(Application.OpenForms.OfType(Of dlgImageMgr)())
        ' The window is built directly, with the host application and the capture object that the
        ' licence-refused start left behind.
        m_dlg = New dlgImageMgr With {.ICApplication = m_app, .ImageManager = cap}
        ' The capture object's private picture box field is set by reflection to the window's box,
        ' so the captured image shows in this window; Show comes last so the box is wired before
        ' the window loads.
        GetType(IPROCaptureScene).GetField("m_cPictureBox", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cap, m_dlg.PicBox)
        m_dlg.Show()
        Return m_dlg
    End Function

    Private Function Pixel(dlg As dlgImageMgr, x As Integer, y As Integer) As Color
        Return CType(dlg.PicBox.Image, Bitmap).GetPixel(x, y)
    End Function

    <Fact>
    Public Sub TheDropIsRefusedWithoutALicence()
        Dim cap As New IPROCaptureScene
        ' Without a licence a dropped element opens no window and exports nothing.
        cap.OnDragDropCaptureScene(ICStandIn.HostHook.Drop(m_doc, "Shaft"))
        Assert.Empty(Application.OpenForms.OfType(Of dlgImageMgr)())
        Assert.Empty(m_doc.Outputs)
    End Sub

    <Fact>
    Public Sub CapturesTheSceneAtTheWorkingAreaSizeAndKeepsTheCamera()
        ' The field of view is read before the capture so the test can check that the capture puts
        ' the camera back.
        Dim fov As Double = CType(m_doc, interop.ICApiIronCAD.IZSceneDoc).CameraMgr.ActiveCamera.FieldOfView
        Dim dlg = OpenImageManager()
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Assert.Equal(New Size(area.Width, area.Height), dlg.PicBox.Image.Size)
        Assert.StartsWith("image Z_IMAGE_JPG " & area.Width & "x" & area.Height & " -> ", m_doc.Outputs.Single())
        ' The export lists the scene elements in tree order: the assembly, its two parts, then the
        ' part beside it.
        Assert.EndsWith(": Frame, Plate, Rib, Shaft", m_doc.Outputs.Single())
        Assert.Equal(fov, CType(m_doc, interop.ICApiIronCAD.IZSceneDoc).CameraMgr.ActiveCamera.FieldOfView)
        ' The status line shows the captured size as width x height.
        Assert.Equal(area.Width & " x " & area.Height, dlg.lblStatus.Text)
    End Sub

    <Fact>
    Public Sub CapturesADrawingSheetAt300DpiAndPaintsItAsJpg()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "paint007_" & Path.GetRandomFileName())
        Directory.CreateDirectory(strDir)
        ' With a .icd document open, the sheet is exported as a JPG at 300 dpi instead of the
        ' scene being imaged.
        Dim drw = m_app.OpenDoc(Path.Combine(strDir, "Pump.icd"))
        Dim dlg = OpenImageManager()
        Assert.Equal(New Size(640, 906), dlg.PicBox.Image.Size)
        Assert.StartsWith("drawing Z_TD_EXPORT_JPG of sheet Sheet1 (0 views, 300 dpi) -> ", drw.Outputs.Single())
        Dim strPaint As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Paint")
        ' The Paint folder is listed first so the one new file can be picked out afterwards; a
        ' missing folder counts as empty.
        Dim before = If(Directory.Exists(strPaint), Directory.GetFiles(strPaint), {})
        dlg.tsPaint.PerformClick()
        Dim opened = Directory.GetFiles(strPaint).Except(before).Single()
        Assert.EndsWith("Pump.jpg", opened)
        File.Delete(opened)
        Directory.Delete(strDir, True)
    End Sub

    <Fact>
    Public Sub CapturesTheSelectionAloneThenShowsAllAgain()
        Dim dlg = OpenImageManager()
        m_doc.Selection.Add(m_doc.FindByName("Plate"))
        dlg.tsSelection.PerformClick()
        ' Selecting Plate exports it together with its parent assembly, but not its sibling Rib or
        ' the part Shaft, and no element is left hidden afterwards.
        Assert.EndsWith(": Frame, Plate", m_doc.Outputs.Last())
        Assert.DoesNotContain(m_doc.AllElements(), Function(e) e.Hidden)
        ' nothing selected: no export, nothing shown
        Dim n As Integer = m_doc.Outputs.Count
        dlg.tsSelection.PerformClick()
        Assert.Equal(n, m_doc.Outputs.Count)
        Assert.Null(dlg.PicBox.Image)
        Assert.Equal("Nothing captured", dlg.lblStatus.Text)
    End Sub

    <Fact>
    Public Sub ACaptureThatFailsLeavesNoReleasedPictureShown()
        Dim dlg = OpenImageManager()
        ' nothing selected: the pictures are released and none is exported
        Assert.False(dlg.ImageManager.GenerateSelectedExportedImage())
        Assert.Null(dlg.PicBox.Image)
    End Sub

    <Fact>
    Public Sub CapturesPartsOfDifferentAssembliesWithoutWhatTheirSiblingsHold()
        Dim stand = m_doc.Root.AddChild("assembly", "Stand")
        stand.AddChild("part", "Leg")
        stand.AddChild("assembly", "Feet").AddChild("part", "Foot")
        Dim dlg = OpenImageManager()
        m_doc.Selection.AddRange({m_doc.FindByName("Plate"), m_doc.FindByName("Leg")})
        dlg.tsSelection.PerformClick()
        ' Plate and Leg sit in different assemblies; each is exported with its own parent, while
        ' Rib and the Feet assembly with Foot are left out.
        Assert.EndsWith(": Frame, Plate, Stand, Leg", m_doc.Outputs.Last())
    End Sub

    <Fact>
    Public Sub CapturesTheHostWindowFromTheScreen()
        Dim dlg = OpenImageManager()
        ' The screen capture takes the host frame's bounds, so 320 by 200 sets the picture size.
        m_app.FrameForm.SetBounds(10, 10, 320, 200)
        dlg.tsScreen.PerformClick()
        Assert.Equal(New Size(320, 200), dlg.PicBox.Image.Size)
    End Sub

    <Fact>
    Public Sub EachAdjustmentChangesThePicture()
        Dim dlg = OpenImageManager()
        ' the first element's box (steel blue) covers (20, 70)
        Dim org As Color = Pixel(dlg, 20, 70)
        Assert.True(org.B > 150 And org.R < 120)
        ' Blue at 0 removes nearly all of the blue channel and leaves red within 3 of the captured
        ' value.
        dlg.trkBlue.Value = 0
        Assert.True(Pixel(dlg, 20, 70).B < 20)
        Assert.Equal(org.R, Pixel(dlg, 20, 70).R, 3)
        ' Brightness 150 raises red by more than 100 over the captured value.
        dlg.trkBrightness.Value = 150
        Assert.True(Pixel(dlg, 20, 70).R > org.R + 100)
        dlg.optGrey.Checked = True
        Dim grey As Color = Pixel(dlg, 20, 70)
        ' Grey makes the three channels equal within 2.
        Assert.Equal(grey.R, grey.G, 2) : Assert.Equal(grey.G, grey.B, 2)
        dlg.optSepia.Checked = True
        Dim sepia As Color = Pixel(dlg, 20, 70)
        ' Sepia orders the channels red, then green, then blue.
        Assert.True(sepia.R > sepia.G And sepia.G > sepia.B)
        ' gamma alone, on the colours as captured
        dlg.optColour.Checked = True
        dlg.trkBlue.Value = 100
        dlg.trkBrightness.Value = 100
        ' With blue and brightness back at 100, blue returns to within 3 of the captured value, so
        ' each adjustment is worked out from the captured picture and not stacked on the last one.
        Assert.Equal(org.B, Pixel(dlg, 20, 70).B, 3)
        dlg.trkGamma.Value = 250
        ' Gamma 250 darkens red by more than 20.
        Assert.True(Pixel(dlg, 20, 70).R < org.R - 20)
    End Sub

    <Fact>
    Public Sub CropsTheDraggedRectangle()
        Dim dlg = OpenImageManager()
        dlg.PicBox.Dock = DockStyle.None
        ' Without docking, and with the box sized to the image, mouse coordinates map one to one
        ' onto image pixels.
        dlg.PicBox.Size = dlg.PicBox.Image.Size
        Dim raise As Action(Of String, MouseButtons, Integer, Integer) =
            Sub(name, b, x, y) GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg.PicBox, {New MouseEventArgs(b, 1, x, y, 0)})
        raise("OnMouseDown", MouseButtons.Left, 10, 30)
        ' A drag from (10, 30) to (110, 80) marks a 100 by 50 rectangle.
        raise("OnMouseMove", MouseButtons.Left, 110, 80)
        dlg.tsCrop.PerformClick()
        Assert.Equal(New Size(100, 50), dlg.PicBox.Image.Size)
        ' the blue box now starts at the corner; later adjustments start from the cropped picture
        Assert.True(Pixel(dlg, 5, 5).B > 150)
        ' Changing red after the crop keeps the 100 by 50 size, so the adjustment works on the
        ' cropped picture.
        dlg.trkRed.Value = 0
        Assert.Equal(New Size(100, 50), dlg.PicBox.Image.Size)
    End Sub

    <Fact>
    Public Sub SavesThePictureInTheFormatOfTheChosenExtension()
        Dim file As String = Path.Combine(Path.GetTempPath(), "capture007_" & Path.GetRandomFileName() & ".png")
        Dim dlg = OpenImageManager()
        dlg.optGrey.Checked = True
        WhenShown(Of Form)(Sub(f)
                               Dim ctl = AllControls(f)
                               ' The file name combo is found by its default text Scene1 and given
                               ' the .png path.
                               ctl.OfType(Of ComboBox)().First(Function(c) c.Text = "Scene1").Text = file
                               ' The ampersand is stripped because it marks the button's mnemonic.
                               ctl.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                           End Sub, Function(f) f.Text = "SelraTro - Select Image file to save")
        dlg.tsSave.PerformClick()
        Assert.Equal("Saved", dlg.lblStatus.Text)
        Using img = Image.FromFile(file)
            ' The .png extension alone selects PNG, and the grey option still holds in the saved
            ' file.
            Assert.Equal(Imaging.ImageFormat.Png, img.RawFormat)
            Dim c As Color = CType(img, Bitmap).GetPixel(20, 70)
            Assert.Equal(c.R, c.B, 2)
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub CopiesThePictureToTheClipboard()
        Dim dlg = OpenImageManager()
        dlg.tsCopy.PerformClick()
        Assert.Equal("Copied to the clipboard", dlg.lblStatus.Text)
        Assert.True(Clipboard.ContainsImage())
    End Sub

    <Fact>
    Public Sub OpensThePictureInThePaintProgram()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "paint007_" & Path.GetRandomFileName())
        Dim strPaint As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Paint")
        Directory.CreateDirectory(strDir)
        ' With a .ics scene document open, the picture sent to Paint is named after the document.
        m_app.OpenDoc(Path.Combine(strDir, "Pump.ics"))
        Dim dlg = OpenImageManager()
        Dim before = If(Directory.Exists(strPaint), Directory.GetFiles(strPaint), {})
        dlg.tsPaint.PerformClick()
        Dim opened = Directory.GetFiles(strPaint).Except(before).Single()
        Assert.EndsWith("Pump.jpg", opened)
        ' The file opened in Paint has the same size as the picture shown.
        Assert.Equal(dlg.PicBox.Image.Size, Image.FromFile(opened).Size)
        ' the copy beside the document is gone after the wait
        Assert.Empty(Directory.GetFiles(strDir))
        File.Delete(opened)
        Directory.Delete(strDir)
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        ' Walks the tree depth-first, yielding each control before its children.
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

End Class
