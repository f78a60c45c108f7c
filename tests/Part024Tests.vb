Imports System.IO
Imports System.Reflection
Imports ICStandIn
Imports Xunit

''' <summary>
''' 024 holes. The drops' licence checks refuse (the stand-in), so the tries begin right behind
''' them (DropAfterLicence); the double-click edits of the four ordinary holes open the dialog
''' whatever the licence says. The scene: a plate (a 200 x 100 x 20 mm block) with the hole shape
''' the host drops on its top at (50, 0).
''' </summary>
Public Class Part024Tests

    ''' <summary>
    ''' One fixed folder under the temp directory, shared by every test in the class. OpenScene
    ''' empties it on each call, so settings files such as HoleSettings.dat and NPTHoleSettings.dat
    ''' written by one test never reach the next; the settings tests read those files back from
    ''' here.
    ''' </summary>
    Private Shared ReadOnly PrefsDir As String = Path.Combine(Path.GetTempPath(), "p024prefs")

    ''' <summary>A second plate, 10 mm thick, right under the first.</summary>
    Private Const Under As String = "<element id=""7"" kind=""part"" name=""Base""><component type=""position""><var id=""z"" value=""-0.01"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
        "<element id=""8"" kind=""shape"" name=""Block""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component></element></element>"

    Private Shared Function OpenScene(Optional ByVal strMore As String = "") As HostDoc
        ' Closes any plain or NPT hole dialog left open by an earlier test. The helpers below find
        ' the dialog with Single(), which throws on a leftover form. ToList takes a copy first,
        ' because closing a form changes OpenForms while it is being walked.
        For Each f In Application.OpenForms.OfType(Of Form)().Where(Function(x) TypeOf x Is Holes.dlgHoles OrElse TypeOf x Is Holes.dlgHolesNPT).ToList()
            f.Close()
        Next
        ' Points the code under test at the repository's DataFiles folder for its standard tables
        ' and at PrefsDir for its saved settings, before any dialog opens and reads them.
        Using k = SuiteKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("NormeDir", Path.Combine(RepoRoot, "DataFiles") & "/")
            k.SetValue("PrefsDir", PrefsDir)
        End Using
        ' Deleting and recreating the folder leaves it empty, while the path written to the
        ' registry above stays valid.
        If Directory.Exists(PrefsDir) Then Directory.Delete(PrefsDir, True)
        Directory.CreateDirectory(PrefsDir)
        ' Removes the last-used values the plain and NPT dialogs keep in the per-user VB settings,
        ' so each drop starts from its defaults. The False argument makes a missing key no error
        ' on a first run.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\\VB and VBA Program Settings\\IronPROXT-Holes", False)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\\VB and VBA Program Settings\\IronPROXT-HolesNPT", False)
        ' A GUID in the name keeps each scene file apart. The scene is in mm while its values are
        ' in metres: a 200 x 100 x 20 block as the plate, its Top face at z 20, and the type 10
        ' hole shape (id 5) at x 50 on that face. strMore adds extra parts inside the assembly,
        ' after the plate.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p024-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, "<scene name=""Holes"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<element id=""2"" kind=""part"" name=""Plate""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.02"" /></component>" &
            "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.02"" normal=""0,0,1"" />" &
            "<element id=""4"" kind=""shape"" name=""Block""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.02"" /></component></element>" &
            "<element id=""5"" kind=""shape"" type=""10"" name=""Hole""><component type=""position""><var id=""x"" value=""0.05"" /><var id=""z"" value=""0.02"" /></component></element>" &
            "</element>" & strMore & "</element></scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        ' The file is removed as soon as it has been opened; the tests go on with the returned
        ' document only.
        File.Delete(strFile)
        Return cDoc
    End Function

    Private Shared Function Data(ByVal cShape As HostShape, ByVal iKind As Integer, ByVal iSlot As Integer) As Object
        ' FindVariable can find no variable for a slot. The If returns Nothing then, instead of
        ' failing on .Value, so a test can assert on an empty slot. In these tests, kind 2 slots
        ' hold text, such as the tags, and kind 1 slots hold numbers, such as the sizes.
        Dim v = cShape.Component(34).FindVariable(iKind, iSlot)
        Return If(v Is Nothing, Nothing, v.Value)
    End Function

    ''' <summary>Radius and depth of the profile point n (the outline the hole class draws).</summary>
    Private Shared Function ProfilePoint(ByVal cShape As HostShape, ByVal n As Integer) As Double()
        ' Per point n, the sketch keeps the radius as a kind 1 variable and the depth as a kind 2
        ' variable. For a simple hole 10 wide and 15 deep, point 5 reads {5, -15}: half the
        ' diameter, with the depth going down as a negative value.
        Dim cSketch As HostComponent = cShape.Component(14).Profile.Component(3)
        Return {CDbl(cSketch.FindVariable(1, n).Value), CDbl(cSketch.FindVariable(2, n).Value)}
    End Function

    ''' <summary>
    ''' The drop of a hole on the plate, right behind its licence check: the hole dialog. With
    ''' bLicensed the drop is told the licence passed (the presets show).
    ''' </summary>
    Private Shared Function DropHole(ByVal cDoc As HostDoc, Optional ByVal bLicensed As Boolean = False) As Holes.dlgHoles
        ' Builds the hook a drop on the plate's Top face would hand over. The hole shape itself is
        ' already in the scene as id 5.
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        Dim cHoles As New Holes.Holes
        ' The private licence flag is written by reflection because the test starts right behind
        ' the check, which never runs here. Its value decides whether the dialog shows the presets
        ' (see SettingsSavedByNameAreAppliedToTheNextHole).
        GetType(Holes.Holes).GetField("m_bValidLicense", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cHoles, bLicensed)
        ' Hands over the hole already placed, the hook and the application the hook carries, as
        ' the drop would after its check.
        cHoles.DropAfterLicence(cDoc.FindByName("Hole"), objHook, objHook.application.ZIronCADApp)
        ' Single() fails on no dialog as well as on two, so this also asserts that the drop opened
        ' exactly one.
        Return Application.OpenForms.OfType(Of Holes.dlgHoles)().Single()
    End Function

    ''' <summary>Drops a hole and applies the given sizes: the hole the other tests start from.</summary>
    Private Shared Function AppliedHole(ByVal cDoc As HostDoc, ByVal fill As Action(Of Holes.dlgHoles)) As HostShape
        Dim dlg = DropHole(cDoc)
        ' The dialog is closed in Finally even when fill or Apply throws, so the next test's
        ' OpenScene finds no stray form.
        Try
            fill(dlg)
            dlg.btnApply.PerformClick()
        Finally
            dlg.Close()
        End Try
        ' Id 5 is still found after Close because Apply has run;
        ' ClosingTheDialogWithoutApplyRemovesTheDroppedHole shows a drop that is never applied
        ' being removed.
        Return cDoc.FindById(5)
    End Function

    Private Shared Sub Wait(ByVal cond As Func(Of Boolean))
        ' Polls for up to 3 seconds. DoEvents pumps the UI message queue so work queued there,
        ' such as the texture that PostUpdate sets again, can run between checks.
        Dim t As DateTime = DateTime.Now.AddSeconds(3)
        ' On timeout the loop just ends without an error; the assertion after the Wait is what
        ' fails.
        While DateTime.Now < t AndAlso Not cond()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' A plain hole with diameter 10 and length 15, applied: the shape's name, its tags and its
    ''' sizes, the outline's points in page units, and the host sketch in metres.
    ''' </summary>
    <Fact>
    Public Sub ApplySizesAndTagsASimpleHole()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = DropHole(cDoc)
        Try
            dlg.OptHoleSimple.Checked = True
            dlg.ComboSTDDim.Text = "10"
            dlg.ComboLength.Text = "15"
            dlg.btnApply.PerformClick()
            Dim cHole As HostShape = cDoc.FindById(5)
            ' The name is asserted as it stands, with two spaces between "Hole" and the size.
            Assert.Equal("Hole  10", cHole.Name)
            Assert.Equal("IronPRO", Data(cHole, 2, 0))
            Assert.Equal("HoleSimple", Data(cHole, 2, 1))
            ' Numeric slot 10 holds the diameter and slot 11 the length, both in mm.
            Assert.Equal(10.0, CDbl(Data(cHole, 1, 10)))
            Assert.Equal(15.0, CDbl(Data(cHole, 1, 11)))
            ' The outline: radius 5, depth 15 (page units), then the 118 degree drill point; the
            ' host's sketch follows it (metres).
            Assert.Equal({5.0, -15.0}, ProfilePoint(cHole, 5))
            ' The host sketch's curve 5 carries the same point as ProfilePoint 5, in metres: 5 mm
            ' is 0.005 and -15 mm is -0.015.
            Assert.Equal({0.005, -0.015}, cHole.Component(14).Profile.Component(3).Curves(5).Args)
            ' The behaviour is compared as a literal string; NptHoleTakesItsSizeFromTheStandard
            ' checks a different one for the NPT hole.
            Assert.Equal("{88D03352-D7EE-11D4-85A2-00E08110F9CF}", cHole.Behaviour)
        Finally
            dlg.Close()
        End Try
        ' Applied, the hole stays when the dialog closes.
        Assert.NotNull(cDoc.FindById(5))
    End Sub

    <Fact>
    Public Sub ClosingTheDialogWithoutApplyRemovesTheDroppedHole()
        Dim cDoc As HostDoc = OpenScene()
        ' Cancel right after the drop removes the dropped shape, so id 5 is gone from the
        ' document.
        DropHole(cDoc).btnCancel.PerformClick()
        Assert.Null(cDoc.FindById(5))
    End Sub

    <Fact>
    Public Sub WithoutLicenceTheDropOpensNoDialogAndTheNptDropRemovesItsHole()
        Dim cDoc As HostDoc = OpenScene()
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        ' DropHook is the whole drop, licence check included. Its check refuses here, so the plain
        ' hole class opens no dialog and leaves the shape in place.
        Call New Holes.Holes().DropHook(cDoc.FindById(5), objHook)
        Assert.Empty(Application.OpenForms.OfType(Of Holes.dlgHoles)())
        Assert.NotNull(cDoc.FindById(5))
        ' The same hook is reused for the NPT class, whose refused drop removes shape 5, as the
        ' next line shows.
        Call New Holes.HoleNPT().DropHook(cDoc.FindById(5), objHook)
        Assert.Empty(Application.OpenForms.OfType(Of Holes.dlgHolesNPT)())
        Assert.Null(cDoc.FindById(5))
    End Sub

    <Fact>
    Public Sub CounterHolesTakeTheirCounterSizes()
        ' Each pass opens a fresh scene, because each one applies to the same shape id 5.
        For Each strType In {"CBore", "CSink", "CDrill"}
            Dim cDoc As HostDoc = OpenScene()
            Dim cHole As HostShape = AppliedHole(cDoc, Sub(d)
                                                           Select Case strType
                                                               Case "CBore" : d.OptHoleCBore.Checked = True
                                                               Case "CSink" : d.OptHoleCSink.Checked = True
                                                               Case Else : d.OptHoleCDrill.Checked = True
                                                           End Select
                                                           d.ComboSTDDim.Text = "6.6"
                                                           d.ComboLength.Text = "15"
                                                           d.ComboCounterDiameter.Text = "11"
                                                           d.ComboCounterDepth.Text = "6.4"
                                                       End Sub)
            Dim strTag As String = CStr(Data(cHole, 2, 1))
            ' The type tag in text slot 1 follows the option: CBore gives HoleCounterbore, CSink
            ' gives HoleCounterSink, and CDrill gives HoleCounterDrill.
            Assert.Equal(If(strType = "CBore", "HoleCounterbore", If(strType = "CSink", "HoleCounterSink", "HoleCounterDrill")), strTag)
            Assert.Equal(6.6, CDbl(Data(cHole, 1, 10)))
            ' Numeric slot 16 holds the counter diameter, 11, and outline point 1 sits at its
            ' radius, 11 / 2 = 5.5.
            Assert.Equal(11.0, CDbl(Data(cHole, 1, 16)))
            ' The counter's rim: radius 5.5 mm, in page units for all three.
            Assert.Equal(5.5, ProfilePoint(cHole, 1)(0), 6)
        Next
    End Sub

    <Fact>
    Public Sub AThreadedHoleGetsTheThreadTextureAndAPlainOneItsColour()
        Dim cDoc As HostDoc = OpenScene()
        Dim cHole As HostShape = AppliedHole(cDoc, Sub(d)
                                                       ' Tab index 1 is the Thread tab; setting
                                                       ' SelectedIndex stands in for the user's tab switch.
                                                       d.TabType.SelectedIndex = 1
                                                       d.ComboSTDDim.Text = "10"
                                                       d.ComboLength.Text = "20"
                                                       d.txtThreadDepth.Text = "15"
                                                   End Sub)
        Assert.Equal("Hole M10x1.5", cHole.Name)
        ' Numeric slot 12 holds the pitch the Thread tab proposed for size 10, which is 1.5.
        Assert.Equal(1.5, CDbl(Data(cHole, 1, 12)))
        Assert.EndsWith("3iaoftt.jpg", cHole.Finish.TextureFile)
        ' The texture named on the shape must also exist as a file in the repository's Images
        ' folder.
        Assert.True(File.Exists(Path.Combine(RepoRoot, "Images", "3iaoftt.jpg")))
        ' The tapping radius (10 - 1.5) / 2, the thread ends at 15.
        Assert.Equal({4.25, 0.0}, ProfilePoint(cHole, 1))
        ' Point 4's depth is where the thread ends: the thread depth of 15, not the hole length of
        ' 20.
        Assert.Equal(-15.0, ProfilePoint(cHole, 4)(1))

        cDoc = OpenScene()
        cHole = AppliedHole(cDoc, Sub(d)
                                      d.ComboSTDDim.Text = "8"
                                      d.ComboLength.Text = "10"
                                      d.ToggleApplyColor.Checked = True
                                      d.ComboHoleColor.Color = System.Drawing.Color.Red
                                  End Sub)
        ' A plain hole carries no texture; with ToggleApplyColor on, its surface takes the colour
        ' picked, red here, as an RGB value.
        Assert.Equal("", cHole.Finish.TextureFile)
        Assert.Equal(RGB(255, 0, 0), cHole.Finish.SurfaceColor)
        ' Reopened (mm saved) and switched to Thread, the plain 8 proposes the coarse pitch, as a new hole does.
        Call New Holes.HoleSimple().DblClick(cHole, 0, 0)
        With Application.OpenForms.OfType(Of Holes.dlgHoles)().Single()
            .TabType.SelectedIndex = 1
            .btnApply.PerformClick()
            .Close()
        End With
        Assert.Equal("Hole M8x1.25", cHole.Name)
        Assert.Equal({3.375, 0.0}, ProfilePoint(cHole, 1))

        ' Inch on the Thread tab lists the thread sizes with their threads per inch (0.19: 24, 32),
        ' Apply drills the tap size 0.1483 in; reopened (inch saved) the list holds them again.
        cDoc = OpenScene()
        cHole = AppliedHole(cDoc, Sub(d)
                                      d.TabType.SelectedIndex = 1
                                      ' UOM index 1 is inch. For the first thread size, 0.19, the
                                      ' pitch list fills with its threads per inch, 24 and 32,
                                      ' before Apply.
                                      d.ComboUOM.SelectedIndex = 1
                                      Assert.Equal({"24", "32"}, d.ComboPitch.Items.Cast(Of String)())
                                  End Sub)
        Assert.Equal("Hole.19x24", cHole.Name)
        ' The tapping radius in mm from the 0.1483 in tap size: 0.1483 x 25.4 / 2 = 1.88341.
        Assert.Equal(1.88341, ProfilePoint(cHole, 1)(0), 5)
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        ' This reopen goes through DropAfterLicence with the applied hole and no licence flag set;
        ' the pitch list must show the same threads per inch, read back from the inch values saved
        ' on the hole.
        Call New Holes.Holes().DropAfterLicence(cHole, objHook, objHook.application.ZIronCADApp)
        Dim dlg = Application.OpenForms.OfType(Of Holes.dlgHoles)().Single()
        Assert.Equal({"24", "32"}, dlg.ComboPitch.Items.Cast(Of String)())
        ' A kept size as the tab switch writes it back (.375, listed as 0.375): the Thread tab finds it, its TPI follow.
        dlg.TabType.SelectedIndex = 0
        ' The size is typed on the Plain tab as ".375", the way the tab switch writes a kept size.
        ' Back on Thread, the tab has to find it as 0.375 in its list and load that size's threads
        ' per inch, 16 and 24.
        dlg.ComboSTDDim.Text = ".375"
        dlg.TabType.SelectedIndex = 1
        Assert.Equal({"16", "24"}, dlg.ComboPitch.Items.Cast(Of String)())
        dlg.btnApply.PerformClick()
        Assert.Equal("Hole.375x16", cHole.Name)
        dlg.Close()
        ' Inch picked on the Plain tab, then Thread and 0.5: the thread starts as deep as the hole (5 in), as in mm.
        cDoc = OpenScene()
        Dim strPitch As String = ""
        cHole = AppliedHole(cDoc, Sub(d)
                                      d.ComboUOM.SelectedIndex = 1
                                      ' The plain 0.125 the switch picks has no TPI: Thread Pitch keeps a value its check passes.
                                      strPitch = d.txtPitch.Text
                                      d.TabType.SelectedIndex = 1
                                      d.ComboSTDDim.SelectedIndex = d.ComboSTDDim.FindStringExact("0.5")
                                      ' Another TPI picked (20 for 13): Actual D follows it, 0.5 - 0.05, as it follows the pitch in mm.
                                      d.ComboPitch.SelectedIndex = 1
                                      Assert.Equal("0.45", d.lblDReal.Text)
                                  End Sub)
        Assert.True(Val(strPitch) > 0, strPitch)
        Assert.Equal("Hole.5x20", cHole.Name)
        ' The thread starts as deep as the hole, 5 in, which gives point 4 a depth of 5 x 25.4 =
        ' 127 mm below the top.
        Assert.Equal(-127.0, ProfilePoint(cHole, 4)(1), 9)
        ' Plain 0.125, Thread (no TPI: Pitch Infinity) and Plain again: Ok closes without a message.
        dlg = DropHole(OpenScene())
        dlg.ComboUOM.SelectedIndex = 1
        dlg.TabType.SelectedIndex = 1
        ' The plain 0.125 has no threads per inch, so the Thread tab shows Pitch as Infinity.
        ' Going back to Plain must leave nothing that makes Ok raise a message.
        Assert.Equal("Infinity", dlg.txtPitch.Text)
        dlg.TabType.SelectedIndex = 0
        Assert.Empty(Messages(Sub() dlg.btnOk.PerformClick()))
    End Sub

    <Fact>
    Public Sub AnInchThreadedCounterdrillKeepsItsThreadsPerInch()
        Dim cDoc As HostDoc = OpenScene()
        Dim cHole As HostShape = AppliedHole(cDoc, Sub(d)
                                                       d.OptHoleCDrill.Checked = True
                                                       d.TabType.SelectedIndex = 1
                                                       d.ComboUOM.SelectedIndex = 1
                                                   End Sub)
        ' The counterdrill's name carries the prefix CD, with the size and threads per inch
        ' written as in the plain hole's name.
        Assert.Equal("CDHole.19x24", cHole.Name)
        ' Numeric slot 51 keeps the threads per inch (24) for the inch thread.
        Assert.Equal(24, CInt(Data(cHole, 1, 51)))
    End Sub

    <Fact>
    Public Sub AThroughHoleTakesThePartsThicknessAndFollowsItOnUpdate()
        Dim cDoc As HostDoc = OpenScene()
        Dim cHole As HostShape = AppliedHole(cDoc, Sub(d)
                                                       d.ComboSTDDim.Text = "6"
                                                       d.ToggleThrough.Checked = True
                                                   End Sub)
        ' ToggleThrough replaces the length with the plate's thickness, 20, in slot 11.
        Assert.Equal(20.0, CDbl(Data(cHole, 1, 11)))
        ' The plate grows to 30 mm: the host's update makes the hole follow.
        cDoc.FindById(4).Component(Ids.CompSizebox).Variable(Ids.VarHeight).Value = 30
        cDoc.FindById(4).Component(Ids.CompPosition).Variable(Ids.VarPosZ).Value = -10
        Call New Holes.HoleSimple().Update(cHole)
        Assert.Equal(30.0, CDbl(Data(cHole, 1, 11)))
        Assert.Equal(-30.0, ProfilePoint(cHole, 5)(1))
    End Sub

    <Fact>
    Public Sub APartsSizesAlongTheAxesFollowItsTurn()
        Dim cDoc As HostDoc = OpenScene()
        ' The 200 x 100 x 20 plate turned 90 degrees about Z: 100 along X, 200 along Y, 20 along Z,
        ' the through length along the hole's axis.
        cDoc.FindByName("Plate").Rotate(3, Math.PI / 2)
        Dim dX, dY, dZ As Double
        Holes.Utils.GetSizeDim(cDoc.FindByName("Plate"), dX, dY, dZ)
        ' Rounding to 9 places absorbs the floating-point residue a quarter turn by Math.PI / 2
        ' leaves in the extents.
        Assert.Equal({100.0, 200.0, 20.0}, {Math.Round(dX, 9), Math.Round(dY, 9), Math.Round(dZ, 9)})
        ' The through length is taken along the hole's axis (Z), so the turn leaves it at 20.
        Assert.Equal(20.0, Holes.Utils.CalcValueOfThrough(cDoc.FindById(5)), 9)
    End Sub

    <Fact>
    Public Sub PostUpdateAppliesTheThreadTextureAgain()
        Dim cDoc As HostDoc = OpenScene()
        Dim cHole As HostShape = AppliedHole(cDoc, Sub(d)
                                                       d.TabType.SelectedIndex = 1
                                                       d.ComboSTDDim.Text = "10"
                                                       d.ComboLength.Text = "20"
                                                   End Sub)
        cHole.Finish.RemoveTexture()
        ' PostUpdate sets the thread texture again after it was removed. The change can arrive
        ' later, so Wait pumps messages until the texture name is set or 3 seconds pass.
        Call New Holes.HoleSimple().PostUpdate(cHole)
        Wait(Function() cHole.Finish.TextureFile <> "")
        Assert.EndsWith("3iaoftt.jpg", cHole.Finish.TextureFile)

        ' The NPT class's update of a shape without NPT hole data (the plate's block) gives back
        ' the update lock it takes: the next hole's update still runs.
        Call New Holes.HoleNPT().PostUpdate(cDoc.FindById(4))
        cHole.Finish.RemoveTexture()
        Call New Holes.HoleSimple().PostUpdate(cHole)
        Wait(Function() cHole.Finish.TextureFile <> "")
        Assert.EndsWith("3iaoftt.jpg", cHole.Finish.TextureFile)
    End Sub

    <Fact>
    Public Sub TheProjectedThreadGivesTheDrawingTheThreadsSizes()
        Dim cDoc As HostDoc = OpenScene()
        Dim cHole As HostShape = AppliedHole(cDoc, Sub(d)
                                                       d.TabType.SelectedIndex = 1
                                                       d.ComboSTDDim.Text = "10"
                                                       d.ComboLength.Text = "20"
                                                       d.txtThreadDepth.Text = "15"
                                                       d.ToggleCallout.Checked = True
                                                   End Sub)
        Dim cThread As New Holes.HoleSimple
        Dim dIn, dOut, dTaper, dLen, dOffset, x, y, z As Double
        Dim bHole, bTaper As Boolean
        Assert.True(cThread.IC2DProjectedThreads_GetProjectedThreadInformation(cHole, dIn, dOut, dTaper, dLen, dOffset, x, y, z, bHole, bTaper))
        ' The projected sizes are in metres: inner 0.0085 is the tapping diameter, 10 - 1.5 = 8.5
        ' mm; outer 0.01 is the nominal 10 mm; and the length 0.015 is the thread depth of 15.
        Assert.Equal(0.0085, dIn, 9)
        Assert.Equal(0.01, dOut, 9)
        Assert.Equal(0.015, dLen, 9)
        ' The direction points down the hole's axis, -Z, and bHole marks an internal thread.
        Assert.Equal({0.0, 0.0, -1.0}, {x, y, z})
        Assert.True(bHole)
        ' The callout the dialog made (the size; the pitch only when asked for).
        Assert.Equal("M10", Data(cHole, 2, 6))
        Assert.Equal("M10", cThread.IC2DProjectedThreads_Callout)
        ' A plain shape holds no hole data: nothing to project.
        Assert.False(cThread.IC2DProjectedThreads_Initialize(cDoc.FindById(4)))

        ' A threaded counterdrill, counter 12 wide at 120 degrees (the dialog derives its counter
        ' depth, 1.01): the cone down to the tapping radius 4.25 is (6 - 4.25) / tan 60 = 1.01 deep,
        ' so the thread starts 1.01 + 1.01 = 2.02 down its 15.
        cDoc = OpenScene()
        cHole = AppliedHole(cDoc, Sub(d)
                                      d.OptHoleCDrill.Checked = True
                                      d.TabType.SelectedIndex = 1
                                      d.ComboSTDDim.Text = "10"
                                      d.ComboLength.Text = "20"
                                      d.txtThreadDepth.Text = "15"
                                      d.ComboCounterAngle.Text = "120"
                                      d.ComboCounterDiameter.Text = "12"
                                  End Sub)
        Dim cDrill As New Holes.HoleCDrill
        Assert.True(cDrill.IC2DProjectedThreads_GetProjectedThreadInformation(cHole, dIn, dOut, dTaper, dLen, dOffset, x, y, z, bHole, bTaper))
        ' Numeric slot 17 holds the counter depth the dialog derived from diameter 12 and angle
        ' 120: (6 - 4.25) / tan 60 = 1.01.
        Assert.Equal(1.01, CDbl(Data(cHole, 1, 17)))
        ' The offset is read as its share of offset plus length, scaled to the 15 mm thread: 15 x
        ' dOffset / (dLen + dOffset) must come to 2.02 to 3 places.
        Assert.Equal(2.02, 15 * dOffset / (dLen + dOffset), 3)
    End Sub

    <Fact>
    Public Sub SetHoleByParametersRebuildsTheHoleFromItsParameters()
        Dim cDoc As HostDoc = OpenScene()
        Dim cHole As HostShape = AppliedHole(cDoc, Sub(d)
                                                       d.ComboSTDDim.Text = "10"
                                                       d.ComboLength.Text = "15"
                                                   End Sub)
        ' Adds the parameters component before filling it, so SetHoleByParameters finds DiaM and L
        ' on the shape.
        cHole.AddComponent(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Parameters)
        cHole.Params.Add(New HostParam With {.Handle = 1, .Name = "DiaM", .Value = 12.0})
        cHole.Params.Add(New HostParam With {.Handle = 2, .Name = "L", .Value = 25.0})
        ' The rebuild takes diameter 12 and length 25 from the parameters: the name becomes "Hole
        ' 12", numeric slot 10 holds 12, text slot 14 holds "12", and point 5 moves to {6, -25}.
        Call New Holes.HoleSimple().SetHoleByParameters(cHole)
        Assert.Equal("Hole  12", cHole.Name)
        Assert.Equal(12.0, CDbl(Data(cHole, 1, 10)))
        Assert.Equal("12", Data(cHole, 2, 14))
        Assert.Equal({6.0, -25.0}, ProfilePoint(cHole, 5))
    End Sub

    <Fact>
    Public Sub DoubleClickEditsTheHoleOfItsOwnType()
        Dim cDoc As HostDoc = OpenScene()
        Dim cHole As HostShape = AppliedHole(cDoc, Sub(d)
                                                       d.OptHoleCBore.Checked = True
                                                       d.ComboSTDDim.Text = "6.6"
                                                       d.ComboLength.Text = "15"
                                                   End Sub)
        ' The counterbore class's DblClick opens the edit; no licence flag is set. The dialog must
        ' come up with its own option checked and the stored size.
        Call New Holes.HoleCBore().DblClick(cHole, 0, 0)
        Dim dlg = Application.OpenForms.OfType(Of Holes.dlgHoles)().Single()
        Try
            Assert.True(dlg.OptHoleCBore.Checked)
            Assert.Equal(6.6, Val(dlg.ComboSTDDim.Text))
            dlg.ComboLength.Text = "25"
            dlg.btnOk.PerformClick()
        Finally
            dlg.Close()
        End Try
        ' Ok on the edit changes the same shape, which keeps id 5, rather than replacing it.
        Assert.Same(cHole, cDoc.FindById(5))
        Assert.Equal(25.0, CDbl(Data(cHole, 1, 11)))

        ' A threaded countersink keeps its thread depth (15 in a 20 deep hole) through the edit.
        cDoc = OpenScene()
        cHole = AppliedHole(cDoc, Sub(d)
                                      d.OptHoleCSink.Checked = True
                                      d.TabType.SelectedIndex = 1
                                      d.ComboSTDDim.Text = "10"
                                      d.ComboLength.Text = "20"
                                      d.txtThreadDepth.Text = "15"
                                      d.ComboCounterDiameter.Text = "20"
                                  End Sub)
        ' For a threaded countersink, numeric slot 11 holds the thread depth 15 rather than the
        ' hole length 20. The edit must load and save that value unchanged.
        Assert.Equal(15.0, CDbl(Data(cHole, 1, 11)))
        Call New Holes.HoleCSink().DblClick(cHole, 0, 0)
        dlg = Application.OpenForms.OfType(Of Holes.dlgHoles)().Single()
        Try
            Assert.Equal(15.0, Val(dlg.txtThreadDepth.Text))
            dlg.btnOk.PerformClick()
        Finally
            dlg.Close()
        End Try
        Assert.Equal(15.0, CDbl(Data(cHole, 1, 11)))
    End Sub

    ''' <summary>The NPT drop right behind its licence check; its dialog.</summary>
    Private Shared Function DropNpt(ByVal cDoc As HostDoc) As Holes.dlgHolesNPT
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        ' No licence flag is set before this call. It goes straight into the NPT class's
        ' DropAfterLicence with shape 5.
        Call New Holes.HoleNPT().DropAfterLicence(cDoc.FindById(5), objHook, objHook.application.ZIronCADApp)
        Return Application.OpenForms.OfType(Of Holes.dlgHolesNPT)().Single()
    End Function

    <Fact>
    Public Sub AnNptHoleTakesItsSizeFromTheStandard()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = DropNpt(cDoc)
        Try
            Assert.Equal("NPT (ANSI/ASME B1.20.1)", dlg.ComboNormative.Text)
            ' Size index 3 is 1/2. Choosing a size fills the length from the standard, 0.5337 in,
            ' before Apply.
            dlg.comboNPTDim.SelectedIndex = 3
            Assert.Equal("0.5337", dlg.ComboLength.Text)
            dlg.btnApply.PerformClick()
        Finally
            dlg.Close()
        End Try
        Dim cHole As HostShape = cDoc.FindById(5)
        Assert.Equal("Hole NPT1/2", cHole.Name)
        Assert.Equal("HoleNPT", Data(cHole, 2, 1))
        Assert.Equal("1/2", Data(cHole, 2, 14))
        ' Numeric slot 9 holds the length in inches, and slot 19 holds a second value from the
        ' standard's row for 1/2.
        Assert.Equal(0.5337, CDbl(Data(cHole, 1, 9)), 6)
        Assert.Equal(1.7899, CDbl(Data(cHole, 1, 19)), 6)
        ' The profile in page units, as a simple hole's: 0.5337 in deep is 13.55598 mm.
        Assert.Equal(-13.55598, ProfilePoint(cHole, 5)(1), 6)
        Assert.Equal("{A29D69B1-77A0-4aa8-A174-03450CDF6BD2}", cHole.Behaviour)
        Assert.EndsWith("3iaoftt.jpg", cHole.Finish.TextureFile)
    End Sub

    <Fact>
    Public Sub TheNptEditOpensBehindItsLicenceCheckWithTheHolesSize()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = DropNpt(cDoc)
        ' Size index 2 is 3/8, the value the edit must show again later.
        dlg.comboNPTDim.SelectedIndex = 2
        dlg.btnOk.PerformClick()
        Dim cHole As HostShape = cDoc.FindById(5)
        ' Without a licence the double-click does nothing.
        Call New Holes.HoleNPT().DblClick(cHole, 0, 0)
        Assert.Empty(Application.OpenForms.OfType(Of Holes.dlgHolesNPT)())
        ' DblClickAfterLicence opens the edit directly, using the host app. Closing that edit
        ' without Apply leaves the hole in place, unlike closing a fresh drop.
        Call New Holes.HoleNPT().DblClickAfterLicence(cHole, cDoc.App)
        dlg = Application.OpenForms.OfType(Of Holes.dlgHolesNPT)().Single()
        Try
            Assert.Equal("3/8", dlg.comboNPTDim.Text)
        Finally
            dlg.Close()
        End Try
        Assert.NotNull(cDoc.FindById(5))
    End Sub

    <Fact>
    Public Sub SettingsSavedByNameAreAppliedToTheNextHole()
        Dim cDoc As HostDoc = OpenScene()
        ' True sets the licence flag, so the dialog shows the presets needed to save and apply a
        ' setting by name.
        Dim dlg = DropHole(cDoc, True)
        Try
            dlg.OptHoleCBore.Checked = True
            dlg.ComboSTDDim.Text = "9"
            dlg.ComboLength.Text = "30"
            ' BtnSaveSettings opens a name dialog while its click is still running. The 50 ms
            ' timer finds that dialog from its tick, stops itself first so it acts only once,
            ' fills in the name, and presses Ok.
            Using tick As New Timer With {.Interval = 50}
                AddHandler tick.Tick, Sub()
                                          For Each f In Application.OpenForms.OfType(Of Holes.dlgSettingName)().ToList()
                                              tick.Stop()
                                              f.txtSettingName.Text = "M8 socket"
                                              f.btnOk.PerformClick()
                                          Next
                                      End Sub
                tick.Start()
                dlg.BtnSaveSettings.PerformClick()
            End Using
            ' The named setting is written to HoleSettings.dat in PrefsDir, which OpenScene
            ' emptied, so only this save can have put it there.
            Assert.Contains("M8 socket", File.ReadAllText(Path.Combine(PrefsDir, "HoleSettings.dat")))

            dlg.OptHoleSimple.Checked = True
            dlg.ComboSTDDim.Text = "5"
            dlg.ComboSettings.SelectedIndex = dlg.ComboSettings.FindStringExact("M8 socket")
            ' The values are changed first to simple and 5, so the asserts that follow prove that
            ' the setting, not the earlier state, restored CBore, 9 and 30.
            dlg.btnApplySetting.PerformClick()
            Assert.True(dlg.OptHoleCBore.Checked)
            Assert.Equal("9", dlg.ComboSTDDim.Text)
            Assert.Equal("30", dlg.ComboLength.Text)
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TheTablesGiveTheStandardValues()
        Using k = SuiteKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("NormeDir", Path.Combine(RepoRoot, "DataFiles") & "/")
        End Using
        ' ISO metric coarse pitch, G thread, UNC/UNF threads per inch, H7 on 10 mm.
        Assert.Equal(1.5, Holes.DataUtils.getPassoFilettoValue(10, 1))
        Assert.Equal(1.25, Holes.DataUtils.getPassoFilettoValue(10, 0))
        Assert.Equal(1.814, Holes.DataUtils.getPassoFilettoGasValue("1/2", 0))
        Assert.Equal(20.955, Holes.DataUtils.getDiametroFilettatoGasValue("1/2", 0))
        Dim cCombo As New ComboBox
        ' For size 0.5 the threads-per-inch list holds 13 and 20, the same values the inch thread
        ' test picks from.
        Holes.DataUtils.populateComboTreadPerInches(cCombo, 0.5)
        Assert.Equal({"13", "20"}, cCombo.Items.Cast(Of String)().ToArray())
        ' The same combo is filled again. The tolerance labels replace the earlier items, since
        ' exactly three are asserted.
        Assert.True(Holes.DataUtils.getTollLabels(cCombo, 0))
        Assert.Equal({"H7", "H8", "H11"}, cCombo.Items.Cast(Of String)().ToArray())
        Assert.Equal(0.015, Holes.DataUtils.getTollValue(10, 0, 0))
        ' A counterbore for the 6.6 mm clearance hole of M6, and a size between rows taking the next.
        Dim dD, dL As Double
        ' For 6.6 the counterbore table gives 11 x 6.4. A size of 7 falls between rows and takes
        ' the next row, 15 x 8.6, and 40 finds no row, so the call returns False.
        Assert.True(Holes.DataUtils.getIncassoValue(6.6, dD, dL, False, 0))
        Assert.Equal({11.0, 6.4}, {dD, dL})
        Assert.True(Holes.DataUtils.getIncassoValue(7, dD, dL, False, 0))
        Assert.Equal({15.0, 8.6}, {dD, dL})
        Assert.False(Holes.DataUtils.getIncassoValue(40, dD, dL, False, 0))
        Assert.True(Holes.DataUtils.populateComboNorme(cCombo))
        ' After populateComboNorme, the selected standard is the imperial one. Its file gives the
        ' NPT size list, with six entries.
        Dim cNorm = CType(cCombo.SelectedItem, Holes.ThreadNormative)
        Assert.True(cNorm.IsImperial)
        Assert.True(Holes.DataUtils.populateComboNPT(cCombo, cNorm.FileName))
        Assert.Equal(6, cCombo.Items.Count)
    End Sub

    <Fact>
    Public Sub WithAutomaticStandardsASizeChangeLoadsTheCounterboreOfTheTable()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = DropHole(cDoc)
        Try
            dlg.OptHoleCBore.Checked = True
            dlg.ToggleLoadStandardAuto.Checked = True
            dlg.ComboLength.Text = "30"
            ' M10's hole (the row of the 11 mm clearance hole): counterbore 18 x 10.6.
            dlg.ComboSTDDim.SelectedIndex = dlg.ComboSTDDim.FindStringExact("10")
            Assert.Equal(18.0, Val(dlg.ComboCounterDiameter.Text))
            Assert.Equal(10.6, Val(dlg.ComboCounterDepth.Text))
        Finally
            dlg.Close()
        End Try

        ' The last values saved with automatic standards on: the next drop takes the table's
        ' counterbore for the size, not the saved one.
        cDoc = OpenScene()
        ' Writes the dialog's last-used values under the same keys it reads, key names as they
        ' stand. The saved counterbore of 12 x 3 is set together with SetCBoreSTDAuto = 1.
        For Each kv In {({"Type", "2"}), ({"Misura", "10"}), ({"Lenght", "30"}), ({"DiamCbore", "12"}), ({"LenCbore", "3"}), ({"SetCBoreSTDAuto", "1"})}
            SaveSetting("IronPROXT-Holes", "Holes", kv(0), kv(1))
        Next
        dlg = DropHole(cDoc)
        Try
            Assert.Equal(18.0, Val(dlg.ComboCounterDiameter.Text))
            ' The table's 18 wins over the saved 12. The drop has already written 18 to numeric
            ' slot 16 of shape 5, before any Apply.
            Assert.Equal(18.0, CDbl(Data(cDoc.FindById(5), 1, 16)))
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ASizeChangeKeepsApplyOffWhileTheCounterboreIsAsDeepAsTheHole()
        Dim dlg = DropHole(OpenScene())
        Try
            dlg.OptHoleCBore.Checked = True
            dlg.ToggleLoadStandardAuto.Checked = False
            dlg.ToggleSetC.Checked = True
            dlg.ComboLength.Text = "15"
            dlg.ComboCounterDepth.Text = "20"
            ' A counterbore 20 deep in a hole 15 long disables Apply.
            Assert.False(dlg.btnApply.Enabled)
            ' A size typed and left: the counterbore is still deeper than the hole.
            dlg.ComboSTDDim.Text = "10.5"
            ' OnValidating is invoked by reflection, as when the user leaves the field after
            ' typing 10.5. The counterbore is still deeper than the hole, so Apply and Ok both
            ' stay off.
            GetType(Control).GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg.ComboSTDDim, {New System.ComponentModel.CancelEventArgs})
            Assert.False(dlg.btnApply.Enabled)
            Assert.False(dlg.btnOk.Enabled)
            ' A size picked from the list doubles the length past the counterbore: Apply is back.
            dlg.ComboSTDDim.SelectedIndex = dlg.ComboSTDDim.FindStringExact("10")
            ' Picking 10 from the list sets the length to 40, twice the counterbore's 20 and past
            ' it, and Apply comes back on.
            Assert.Equal("40", dlg.ComboLength.Text)
            Assert.True(dlg.btnApply.Enabled)
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DrillingThePartsBelowAddsAThroughHoleToEachPartAlongTheAxis()
        ' The Under part adds a 10 mm base right below the plate, from z -10 to 0, so the hole's
        ' axis runs on into it.
        Dim cDoc As HostDoc = OpenScene(Under)
        Dim cHole As HostShape = AppliedHole(cDoc, Sub(d)
                                                       d.ComboSTDDim.Text = "6"
                                                       d.ToggleThrough.Checked = True
                                                       d.ToggleDrillParts.Checked = True
                                                       d.ComboDrillParts.SelectedIndex = 0
                                                   End Sub)
        Assert.Equal(20.0, CDbl(Data(cHole, 1, 11)))
        ' The base under the plate gets its own through hole where the axis enters it (its top,
        ' 10 mm up in its frame), as deep as the base.
        Dim cBaseHole As HostShape = Assert.Single(cDoc.FindByName("Base").Children.Where(Function(c) c.ShapeType = 10))
        Assert.Equal("HoleSimple", Data(cBaseHole, 2, 1))
        ' Numeric slot 7 is 1 for this through hole in the base and 0 for the blind one below.
        ' Slot 11 is the base's full 10 mm thickness.
        Assert.Equal(1, CInt(Data(cBaseHole, 1, 7)))
        Assert.Equal(10.0, CDbl(Data(cBaseHole, 1, 11)), 6)
        Assert.Equal({0.05, 0.0, 0.01}, cBaseHole.PositionMatrix.Skip(12).Take(3).Select(Function(v) Math.Round(v, 9)).ToArray())
        ' The plate gains no second hole; only the applied hole cHole is there.
        Assert.Empty(cDoc.FindByName("Plate").Children.Where(Function(c) c.ShapeType = 10 AndAlso c IsNot cHole))

        ' A blind hole 25 deep: the base gets the 5 mm left after the plate's 20, with its point.
        cDoc = OpenScene(Under)
        AppliedHole(cDoc, Sub(d)
                              d.ComboSTDDim.Text = "6"
                              d.ComboLength.Text = "25"
                              d.ToggleDrillParts.Checked = True
                              d.ComboDrillParts.SelectedIndex = 0
                          End Sub)
        cBaseHole = Assert.Single(cDoc.FindByName("Base").Children.Where(Function(c) c.ShapeType = 10))
        Assert.Equal(0, CInt(Data(cBaseHole, 1, 7)))
        ' A blind hole 25 deep goes 25 - 20 = 5 mm into the base, and keeps its 118 degree point
        ' in numeric slot 8.
        Assert.Equal(5.0, CDbl(Data(cBaseHole, 1, 11)), 6)
        Assert.Equal(118.0, CDbl(Data(cBaseHole, 1, 8)))

        ' A countersink adds its cone to the depth: 11 mm at 90 degrees over a 6 H7 hole (radius
        ' (6 - 0.012) / 2) is 5.5 - 2.994 = 2.506 deeper, so the base gets 25 + 2.506 - 20.
        cDoc = OpenScene(Under)
        AppliedHole(cDoc, Sub(d)
                              d.OptHoleCSink.Checked = True
                              d.ComboSTDDim.Text = "6"
                              d.ToggleToll.Checked = True
                              d.ComboToll.SelectedIndex = 0
                              d.ComboLength.Text = "25"
                              d.ComboCounterDiameter.Text = "11"
                              d.ComboCounterAngle.Text = "90"
                              d.ToggleDrillParts.Checked = True
                              d.ComboDrillParts.SelectedIndex = 0
                          End Sub)
        cBaseHole = Assert.Single(cDoc.FindByName("Base").Children.Where(Function(c) c.ShapeType = 10))
        ' The countersink's cone adds to the depth the base receives. At 90 degrees, its depth is
        ' 5.5 - 2.994 = 2.506, with 2.994 being half of 6 less the 0.012 H7 allowance. The base
        ' gets 25 + 2.506 - 20 = 7.506.
        Assert.Equal(7.506, CDbl(Data(cBaseHole, 1, 11)), 6)

        ' At 120 degrees the cone is (5.5 - 2.994) / tan 60 = 1.447 deep: 25 + 1.447 - 20 in the base.
        cDoc = OpenScene(Under)
        AppliedHole(cDoc, Sub(d)
                              d.OptHoleCSink.Checked = True
                              d.ComboSTDDim.Text = "6"
                              d.ToggleToll.Checked = True
                              d.ComboToll.SelectedIndex = 0
                              d.ComboLength.Text = "25"
                              d.ComboCounterDiameter.Text = "11"
                              d.ComboCounterAngle.Text = "120"
                              d.ToggleDrillParts.Checked = True
                              d.ComboDrillParts.SelectedIndex = 0
                          End Sub)
        cBaseHole = Assert.Single(cDoc.FindByName("Base").Children.Where(Function(c) c.ShapeType = 10))
        ' At 120 degrees the cone is (5.5 - 2.994) / tan 60 = 1.447 deep, so the base gets 25 +
        ' 1.447 - 20 = 6.447, checked to 3 places.
        Assert.Equal(6.447, CDbl(Data(cBaseHole, 1, 11)), 3)

        ' Two parts picked, the plate and the base: the ray takes an entry and an exit on each,
        ' so the base gets its through hole as with all parts.
        cDoc = OpenScene(Under)
        AppliedHole(cDoc, Sub(d)
                              d.ComboSTDDim.Text = "6"
                              d.ToggleThrough.Checked = True
                              d.ToggleDrillParts.Checked = True
                              ' Index 2 drills only the picked parts, the plate and the base. The
                              ' ray still finds an entry and an exit on each, so the base gets the
                              ' same 10 mm through hole as with all parts.
                              d.ComboDrillParts.SelectedIndex = 2
                          End Sub)
        cBaseHole = Assert.Single(cDoc.FindByName("Base").Children.Where(Function(c) c.ShapeType = 10))
        Assert.Equal(10.0, CDbl(Data(cBaseHole, 1, 11)), 6)
    End Sub

    <Fact>
    Public Sub NptSettingsSavedByNameAreAppliedAndDeleted()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = DropNpt(cDoc)
        Try
            ' Size index 4 is 3/4. The name dialog's Ok takes the name it proposes, made from the
            ' size and the length.
            dlg.comboNPTDim.SelectedIndex = 4
            Using tick As New Timer With {.Interval = 50}
                AddHandler tick.Tick, Sub()
                                          For Each f In Application.OpenForms.OfType(Of Holes.dlgSettingName)().ToList()
                                              tick.Stop()
                                              f.btnOk.PerformClick()
                                          Next
                                      End Sub
                tick.Start()
                dlg.BtnSaveSettings.PerformClick()
            End Using
            ' The name proposed: size and length.
            Assert.Contains("NPT 3/4x0.5457", File.ReadAllText(Path.Combine(PrefsDir, "NPTHoleSettings.dat")))
            ' The size is moved to index 0 before the setting is applied, so the 3/4 asserted next
            ' must come from the setting.
            dlg.comboNPTDim.SelectedIndex = 0
            dlg.ComboSettings.SelectedIndex = dlg.ComboSettings.FindStringExact("NPT 3/4x0.5457")
            dlg.btnApplySetting.PerformClick()
            Assert.Equal("3/4", dlg.comboNPTDim.Text)
            ' Deleting the setting removes it from the list and from NPTHoleSettings.dat, which
            ' then holds no "3/4" at all.
            dlg.btnDeleteSetting.PerformClick()
            Assert.Equal(-1, dlg.ComboSettings.FindStringExact("NPT 3/4x0.5457"))
            Assert.DoesNotContain("3/4", File.ReadAllText(Path.Combine(PrefsDir, "NPTHoleSettings.dat")))
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ApplyChangesTheHolePickedInTheList()
        Dim cDoc As HostDoc = OpenScene()
        ' The host's holes cut (their solid's operation is a subtraction): the list shows those.
        cDoc.FindById(5).Component(14).Variable(1).Value = 1
        Dim cSecond As HostShape = cDoc.FindByName("Plate").AddChild("shape", "Hole", 10)
        cSecond.Component(14).Variable(1).Value = 1
        ' The second hole is placed by its matrix. The translation in elements 12 to 14 puts it at
        ' x -50 on the plate's top, apart from shape 5 at x 50.
        cSecond.PositionMatrix = {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, -0.05, 0, 0.02, 1}
        AppliedHole(cDoc, Sub(d)
                              d.ComboSTDDim.Text = "10"
                              d.ComboLength.Text = "15"
                          End Sub)
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        Dim cHoles As New Holes.Holes
        GetType(Holes.Holes).GetField("m_bValidLicense", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cHoles, True)
        ' The licensed drop opens on cSecond, while shape 5 has already been applied with size 10.
        cHoles.DropAfterLicence(cSecond, objHook, objHook.application.ZIronCADApp)
        Dim dlg = Application.OpenForms.OfType(Of Holes.dlgHoles)().Single()
        Try
            dlg.btnBigDialog.PerformClick()
            dlg.ComboSTDDim.Text = "6"
            ' The new hole joins the list once applied.
            dlg.btnApply.PerformClick()
            ' After Apply, the list holds both holes by name, shape 5 first, then cSecond with its
            ' new size 6.
            Assert.Equal({"Hole  10", "Hole  6"}, dlg.TreeViewHoles.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().Select(Function(n) n.Text).ToArray())
            ' Picking the first hole loads it; the change goes to it alone.
            dlg.TreeViewHoles.Nodes(0).Selected = True
            Assert.Equal("10", dlg.ComboSTDDim.Text)
            dlg.ComboSTDDim.Text = "8"
            dlg.btnApply.PerformClick()
        Finally
            dlg.Close()
        End Try
        Assert.Equal(8.0, CDbl(Data(cDoc.FindById(5), 1, 10)))
        Assert.Equal(6.0, CDbl(Data(cSecond, 1, 10)))
        Assert.NotNull(cDoc.FindById(cSecond.Id))
    End Sub

End Class
