Imports System.IO
Imports Microsoft.Win32
Imports ICStandIn
Imports Xunit

''' <summary>
''' 021 bolt assemblies: a bolt, washers and nut dropped on a hole rim of two stacked plates
''' (dlgAssembly), the through-plate assembly (dlgAssemblyGaldetec) and the holes drop. The drops'
''' licence check refuses (the stand-in), so the tries begin right behind it (Placement's
''' ShowCompositionDialog, ShowGaldetecDialog, CreateHolesOnDrop).
''' </summary>
Public Class Part021AssemblyTests
    Implements IDisposable

    ' Two plates of 10 mm, one on the other; the upper one has a 9 mm hole whose rim is picked.
    Private Const PlatesScene As String = "<scene name=""Plates"" units=""mm""><configuration id=""1"" name=""Default"" default=""true"" active=""true"" />" &
        "<element id=""1"" kind=""assembly"" name=""Assembly1"">" &
        "<element id=""2"" kind=""part"" name=""Upper""><component type=""position""><var id=""x"" value=""0"" /><var id=""y"" value=""0"" /><var id=""z"" value=""0"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.1"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
        "<edge id=""11"" name=""HoleRim"" geometry=""circle"" point=""0,0,0.01"" normal=""0,0,1"" radius=""0.0045"" faces=""12"" />" &
        "<face id=""12"" name=""Face"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" /></element>" &
        "<element id=""3"" kind=""part"" name=""Lower""><component type=""position""><var id=""x"" value=""0"" /><var id=""y"" value=""0"" /><var id=""z"" value=""-0.01"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.1"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component></element>" &
        "</element></scene>"

    ' The same plates, the upper one with three 9 mm holes (the first one picked) and a 6 mm one.
    Private Shared ReadOnly HolesScene As String = PlatesScene.Replace("<face id=""12""",
        "<edge id=""13"" name=""Hole2"" geometry=""circle"" point=""0.03,0,0.01"" normal=""0,0,1"" radius=""0.0045"" faces=""12"" />" &
        "<edge id=""14"" name=""Hole3"" geometry=""circle"" point=""0,0.03,0.01"" normal=""0,0,1"" radius=""0.0045"" faces=""12"" />" &
        "<edge id=""15"" name=""Small"" geometry=""circle"" point=""-0.03,0,0.01"" normal=""0,0,1"" radius=""0.003"" faces=""12"" />" &
        "<face id=""12""")

    ' The same plates, the upper one's hole made by a simple hole feature of 11 mm (its size in millimetres).
    Private Shared ReadOnly HoleFeatureScene As String = PlatesScene.Replace("<face id=""12"" name=""Face"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" />",
        "<face id=""12"" name=""Face"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" />" &
        "<element id=""20"" kind=""shape"" type=""10"" name=""Hole  11""><component type=""position""><var id=""z"" value=""0.01"" /></component>" &
        "<component type=""34""><var id=""2"" index=""1"" value=""HoleSimple"" t=""s"" /><var id=""2"" index=""14"" value=""11"" t=""s"" /></component></element>")

    ' The same plates with a third one of 7.5 mm between them.
    Private Shared ReadOnly StackScene As String = PlatesScene.Replace("<var id=""z"" value=""-0.01"" />", "<var id=""z"" value=""-0.0175"" />").Replace("<element id=""3""",
        "<element id=""4"" kind=""part"" name=""Middle""><component type=""position""><var id=""z"" value=""-0.0075"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.1"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.0075"" /></component></element><element id=""3""")

    ' A plate of 10 mm whose upper front edge is picked (faces: the top and the front side).
    Private Const EdgeScene As String = "<scene name=""Edge"" units=""mm""><configuration id=""1"" name=""Default"" default=""true"" active=""true"" />" &
        "<element id=""2"" kind=""part"" name=""Plate""><component type=""position""><var id=""x"" value=""0"" /><var id=""y"" value=""0"" /><var id=""z"" value=""0"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.1"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
        "<edge id=""11"" name=""FrontEdge"" geometry=""line"" point=""-0.05,-0.05,0.01"" end=""0.05,-0.05,0.01"" faces=""12,13"" />" &
        "<face id=""12"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" />" &
        "<face id=""13"" name=""Front"" geometry=""plane"" point=""0,-0.05,0.005"" normal=""0,-1,0"" /></element></scene>"

    Private ReadOnly m_saved As New List(Of Action)
    Private ReadOnly m_files As New List(Of String)

    Public Sub New()
        Dim strData As String = Path.Combine(RepoRoot, "DataFiles") & "/"
        Remember("Software\\Prirevo\\IronPROXT\\", "NormeDir", strData)
        Remember("Software\\Prirevo\\IronPROXT\\", "MaterialDir", strData & "Materials/")
        Remember("Software\\Prirevo\\IronPROXT\\", "PrefsDir", Path.Combine(RepoRoot, "Prefs"))
        For Each kv In {({"Norme#0", "UNI"}), ({"Norme Dir#0", "Norme\UNI\"}), ({"Data#0", "Bolts\"}), ({"Data#1", "Screws\"}), ({"Data#3", "Washers\"}), ({"Data#4", "Nuts\"}),
                        ({"File INI#0", "Bolts.ini"}), ({"File INI#1", "Screws.ini"}), ({"File INI#3", "Washers.ini"}), ({"File INI#4", "Nuts.ini"})}
            Remember("Software\\Prirevo\\IronPROXT\\Fasteners\\", kv(0), kv(1))
        Next
        Remember("Software\Prirevo\IronPROXT\Fasteners", "HoleElaboration", "1")
        ClearSettings()
    End Sub

    Private Sub Remember(ByVal strKey As String, ByVal strName As String, ByVal strValue As String)
        Dim oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(strKey)
        Dim oOld As Object = oKey.GetValue(strName)
        oKey.SetValue(strName, strValue)
        m_saved.Add(Sub()
                        Dim k As RegistryKey = Registry.CurrentUser.CreateSubKey(strKey)
                        If oOld Is Nothing Then k.DeleteValue(strName, False) Else k.SetValue(strName, oOld)
                    End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of Form)().Where(Function(x) TypeOf x Is Fasteners.dlgAssembly OrElse TypeOf x Is Fasteners.dlgAssemblyGaldetec OrElse TypeOf x Is Fasteners.dlgUpdateHoleProgress).ToList()
            f.Dispose()
        Next
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
        ClearSettings()
        For Each f In m_files
            File.Delete(f)
        Next
    End Sub

    Private Shared Sub ClearSettings()
        Try
            DeleteSetting("IronPROXT-FastenersComp")
        Catch
        End Try
    End Sub

    Private Function OpenScene(ByVal strXml As String) As HostDoc
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p021b-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, strXml)
        m_files.Add(strFile)
        Return New HostApp(True).OpenDoc(strFile)
    End Function

    Private Shared Function AssemblyDialog() As Fasteners.dlgAssembly
        Return Application.OpenForms.OfType(Of Fasteners.dlgAssembly)().Single()
    End Function

    Private Shared Function Family(ByVal cShape As HostShape) As Integer
        Return Fasteners.Utils.GetFamilyOfComponent(cShape)
    End Function

    ''' <summary>The drop on the rim of the upper plate's hole, right behind the licence check.</summary>
    Private Shared Function DropOnHole(ByVal cDoc As HostDoc) As Fasteners.dlgAssembly
        Call New Fasteners.Placement().ShowCompositionDialog(HostHook.Drop(cDoc, "Upper", edge:="HoleRim"))
        Return AssemblyDialog()
    End Function

    ' The holes the fasteners drilled into a part (tagged "IronPRO", "Hole...").
    Private Shared Function AutomaticHoles(ByVal cDoc As HostDoc, ByVal strPart As String) As List(Of HostShape)
        Return cDoc.FindByName(strPart).Children.Where(Function(s) s.Name.StartsWith("Hole")).ToList()
    End Function

    <Fact>
    Public Sub ABoltAssemblyDroppedOnAHoleClampsBothPlatesWithWashersAndNut()
        Dim cDoc As HostDoc = OpenScene(PlatesScene)
        Dim dlg As Fasteners.dlgAssembly = DropOnHole(cDoc)
        ' The 9 mm hole takes an M8; the two plates (20 mm) with a washer under the head, one under
        ' the nut and the nut need 30 mm: the bolt is 40 long.
        Assert.Equal("M8", dlg.ComboMeasure.Text)
        dlg.btnCalcLen.PerformClick()
        Assert.Equal("40", dlg.ComboLength.Text)
        dlg.btnOk.PerformClick()

        Dim cAss As HostShape = cDoc.AllElements().Single(Function(s) s.Name = "M8 BoltAssembly")
        Dim lstParts As List(Of HostShape) = cAss.Children.ToList()
        Dim cBolt As HostShape = lstParts.Single(Function(s) Family(s) = 0)
        Dim lstWashers As List(Of HostShape) = lstParts.Where(Function(s) Family(s) = 3).ToList()
        Dim cNut As HostShape = lstParts.Single(Function(s) Family(s) = 4)
        Assert.Equal(2, lstWashers.Count)
        ' Head on the washer on the upper face (z 10 mm), nut under the washer under the lower plate.
        Assert.Equal(0.0116, cBolt.GlobalMatrix(14), 6)
        Assert.Equal(-0.01 - 0.0016 - 0.0068, cNut.GlobalMatrix(14), 6)
        Assert.Equal({0.01, -0.0116}, lstWashers.Select(Function(w) Math.Round(w.GlobalMatrix(14), 6)).OrderByDescending(Function(z) z).ToArray())
        ' OK drilled the plates along the bolt (drilling is on), one hole each: the lower one is
        ' the last part, the upper one between (the intermediate holes leave the last part to
        ' its own); the washer and nut under the lower one are the bolt's own and keep their bore.
        Assert.Single(AutomaticHoles(cDoc, "Lower"))
        Assert.Single(AutomaticHoles(cDoc, "Upper"))
        ' Each hole starts at the face the bolt enters (the top of each plate, 10 mm in its part).
        Assert.All(AutomaticHoles(cDoc, "Lower").Concat(AutomaticHoles(cDoc, "Upper")), Sub(h) Assert.Equal(0.01, h.PositionMatrix(14), 9))
        Assert.Empty(lstWashers.Concat({cNut}).SelectMany(Function(s) s.Children).Where(Function(s) s.Name.StartsWith("Hole")))
    End Sub
    <Fact>
    Public Sub OnTheRimOfAHoleFeatureTheSizeComesFromTheHolesOwnSize()
        ' The feature's 11 mm (the largest size not above it: M10), not the 9 mm of the rim nor
        ' 11 taken for metres (the largest size of the table).
        Assert.Equal("M10", DropOnHole(OpenScene(HoleFeatureScene)).ComboMeasure.Text)
    End Sub

    Private Shared Function GaldetecDrop(ByVal cDoc As HostDoc) As Fasteners.dlgAssemblyGaldetec
        Call New Fasteners.Placement().ShowGaldetecDialog(HostHook.Drop(cDoc, "Plate", edge:="FrontEdge"))
        Return Application.OpenForms.OfType(Of Fasteners.dlgAssemblyGaldetec)().Single()
    End Function

    Private Shared Function Parts(ByVal cDoc As HostDoc, ByVal iFamily As Integer) As List(Of HostShape)
        Return cDoc.AllElements().Where(Function(s) Family(s) = iFamily).ToList()
    End Function

    <Fact>
    Public Sub AThroughPlateAssemblyOnAStraightEdgeStandsInsideThePlateAndClampsIt()
        Dim cDoc As HostDoc = OpenScene(EdgeScene)
        Dim dlg As Fasteners.dlgAssemblyGaldetec = GaldetecDrop(cDoc)
        ' M6 (the first size), 12 mm (2 d) in from the edge; 10 mm plate, two washers and the
        ' nut need 18.4 mm: the bolt is 30 long.
        Assert.Equal("M6", dlg.ComboMeasure.Text)
        Assert.Equal("30", dlg.ComboLength.Text)
        ' The axis 12 mm in from the edge crosses the plate.
        Assert.Equal({"Plate"}, dlg.GetIntersections().Select(Function(t) t.Item1.Name).ToArray())
        ' Apply shows each part's PN and description; Apply then OK leaves one hole, the bolt's.
        dlg.btnApply.PerformClick()
        Assert.Equal("Hexagon nut ISO 4032 M6 8.8", dlg.txtDescrN.Text)
        dlg.btnOk.PerformClick()

        Dim cBolt As HostShape = Parts(cDoc, 0).Single()
        Assert.Equal(-0.038, cBolt.GlobalMatrix(13), 6)
        Assert.Equal(0.0116, cBolt.GlobalMatrix(14), 6)
        Assert.Equal(-0.01 - 0.0016 - 0.0052 + 0.01, Parts(cDoc, 4).Single().GlobalMatrix(14), 6)
        Assert.Equal(2, Parts(cDoc, 3).Count)
        Assert.True(Parts(cDoc, 4).Single().IncludedInBOM)
        Assert.Single(AutomaticHoles(cDoc, "Plate"))
        cBolt.MenuCommand("100")
        Assert.Empty(AutomaticHoles(cDoc, "Plate"))
    End Sub

    <Fact>
    Public Sub WithNoPlateCrossedTheThroughPlateBoltClampsThePlateThicknessMeasuredAtTheEdge()
        ' 150 mm in from the edge the bolt misses the 100 mm plate: the grip is the thickness of
        ' the plate measured at the picked edge (10 mm, the front face's height across the top,
        ' the larger of the edge's faces also when the front one is listed first), as on the
        ' plate itself: the M6 is 30 long.
        SaveSetting("IronPROXT-FastenersComp", "Galdetec", "Distance", "150")
        Dim dlg As Fasteners.dlgAssemblyGaldetec = GaldetecDrop(OpenScene(EdgeScene.Replace("faces=""12,13""", "faces=""13,12""")))
        Assert.Equal("150", dlg.txtDist.Text)
        Assert.Equal("30", dlg.ComboLength.Text)
    End Sub

    <Fact>
    Public Sub ReversedTheHeadIsUnderThePlateAndRotatedThePartsGoToTheOtherSideOfTheEdge()
        Dim cDoc As HostDoc = OpenScene(EdgeScene)
        Dim dlg As Fasteners.dlgAssemblyGaldetec = GaldetecDrop(cDoc)
        dlg.btnReverse.PerformClick()
        dlg.btnRotate.PerformClick()
        dlg.btnOk.PerformClick()

        Dim cBolt As HostShape = Parts(cDoc, 0).Single()
        Assert.Equal(-0.062, cBolt.GlobalMatrix(13), 6)
        Assert.Equal(-0.0016, cBolt.GlobalMatrix(14), 6)
        ' Turned over: its axis points down.
        Assert.Equal(-1, cBolt.GlobalMatrix(10), 6)
        Assert.Equal(0.01 + 0.0016 + 0.0052, Parts(cDoc, 4).Single().GlobalMatrix(14), 6)
    End Sub

    <Fact>
    Public Sub TheHolesDropWithTheRightButtonRemovesTheAutomaticHolesAndDrillsThemAgain()
        Dim cDoc As HostDoc = OpenScene(PlatesScene)
        DropOnHole(cDoc).btnOk.PerformClick()
        Dim lstOld As List(Of HostShape) = AutomaticHoles(cDoc, "Lower")
        Assert.NotEmpty(lstOld)
        ' The assembly is selected (as the dialog leaves it); a right-button drop updates.
        Assert.Single(cDoc.Selection)
        Call New Fasteners.Placement().CreateHolesOnDrop(HostHook.Drop(cDoc, "Lower", face:="Bottom", right:=True))

        Dim lstNew As List(Of HostShape) = AutomaticHoles(cDoc, "Lower")
        Assert.Equal(lstOld.Count, lstNew.Count)
        Assert.Empty(lstOld.Intersect(lstNew))
        Assert.Empty(Application.OpenForms.OfType(Of Fasteners.dlgUpdateHoleProgress)())
    End Sub

    <Fact>
    Public Sub TheCrossedPartsOfAStackAreListedOnceEachAndPickingTheMiddleOneClampsDownToIt()
        Dim cDoc As HostDoc = OpenScene(StackScene)
        Dim dlg As Fasteners.dlgAssembly = DropOnHole(cDoc)
        dlg.dropPartIntersection.PerformClick()
        Dim lv As Infragistics.Win.UltraWinListView.UltraListView = dlg.UltraListViewIntersection
        ' Each part once, with its thickness in mm (the ray also hits each where it leaves it).
        Assert.Equal({"Upper 10", "Middle 7.5", "Lower 10"}, lv.Items.Cast(Of Infragistics.Win.UltraWinListView.UltraListViewItem)().Select(Function(i) i.Text & " " & CStr(i.SubItems(0).Value)).ToArray())
        lv.SelectedItems.Add(lv.Items(1))
        lv.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lv, {EventArgs.Empty})
        dlg.btnOk.PerformClick()

        ' Face at 10 mm, 17.5 mm clamped, a 1.6 mm washer and the 6.8 mm nut under it.
        Assert.Equal(0.01 - 0.0175 - 0.0016 - 0.0068, Parts(cDoc, 4).Single().GlobalMatrix(14), 6)
    End Sub

    <Fact>
    Public Sub CancelBeforeApplyDeletesThePreviewAssembly()
        Dim cDoc As HostDoc = OpenScene(PlatesScene)
        Dim dlg As Fasteners.dlgAssembly = DropOnHole(cDoc)
        Assert.Single(Parts(cDoc, 0))
        dlg.btnCancel.PerformClick()
        Assert.Empty(Parts(cDoc, 0))
        Assert.DoesNotContain(cDoc.AllElements(), Function(s) s.Name = "M8 BoltAssembly")
    End Sub

    <Fact>
    Public Sub ANamedSettingSavedAndAppliedBringsBackItsSizeAndLength()
        Dim cDoc As HostDoc = OpenScene(PlatesScene)
        Dim dlg As Fasteners.dlgAssembly = DropOnHole(cDoc)
        dlg.ToggleAuto.Checked = False
        dlg.ComboMeasure.SelectedItem = "M10"
        dlg.ComboLength.SelectedItem = "60"
        Dialogs.WhenShown(Of Holes.dlgSettingName)(Sub(f)
                                                       f.Controls.Find("txtSettingName", True)(0).Text = "Long M10"
                                                       f.btnOk.PerformClick()
                                                   End Sub)
        dlg.BtnSaveSettings.PerformClick()
        Dim cSetting As Fasteners.dlgAssembly.SettingInfo = dlg.ComboSettings.Items.Cast(Of Fasteners.dlgAssembly.SettingInfo)().Single(Function(i) i.Name = "Long M10")

        dlg.ComboMeasure.SelectedItem = "M6"
        dlg.ComboSettings.SelectedItem = cSetting
        Assert.True(dlg.btnApplySetting.Enabled)
        dlg.btnApplySetting.PerformClick()
        Assert.Equal("M10", dlg.ComboMeasure.Text)
        Assert.Equal("60", dlg.ComboLength.Text)
        Assert.Equal("M10 BoltAssembly", cDoc.AllElements().Single(Function(s) Family(s) = 0).Parent.Name)

        dlg.btnDeleteSetting.PerformClick()
        Assert.DoesNotContain(dlg.ComboSettings.Items.Cast(Of Fasteners.dlgAssembly.SettingInfo)(), Function(i) i.Name = "Long M10")
    End Sub

    <Fact>
    Public Sub TheHolesDropOnAPartThatIsNoFastenerDrillsNothing()
        Dim cDoc As HostDoc = OpenScene(PlatesScene)
        cDoc.Selection.Clear()
        Call New Fasteners.Placement().CreateHolesOnDrop(HostHook.Drop(cDoc, "Lower", face:="Bottom"))
        Assert.Empty(AutomaticHoles(cDoc, "Lower"))
        Assert.Empty(Application.OpenForms.OfType(Of Fasteners.dlgUpdateHoleProgress)())
    End Sub

    <Fact>
    Public Sub OKWithPlaceOnAllHolesLinksTheAssemblyIntoEveryEqualHoleOfTheFace()
        ' The plates away from the origin, at (100, 50) mm.
        Dim cDoc As HostDoc = OpenScene(HolesScene.Replace("<var id=""x"" value=""0"" /><var id=""y"" value=""0"" />", "<var id=""x"" value=""0.1"" /><var id=""y"" value=""0.05"" />"))
        Dim dlg As Fasteners.dlgAssembly = DropOnHole(cDoc)
        Assert.True(dlg.TogglePlaceOnAllHoles.Visible)
        dlg.TogglePlaceOnAllHoles.Checked = True
        dlg.btnOk.PerformClick()

        ' The assembly on the picked hole and two links on the other 9 mm holes, none on the 6 mm.
        Dim lstAss As List(Of HostShape) = cDoc.AllElements().Where(Function(s) s.Name = "M8 BoltAssembly").ToList()
        Assert.Equal(3, lstAss.Count)
        Assert.Equal({"0.1,0.05", "0.1,0.08", "0.13,0.05"}, lstAss.Select(Function(a) Math.Round(a.GlobalMatrix(12), 6) & "," & Math.Round(a.GlobalMatrix(13), 6)).OrderBy(Function(x) x).ToArray())
        Assert.All(lstAss, Sub(a) Assert.Equal(0.01, a.GlobalMatrix(14), 6))
    End Sub

    <Fact>
    Public Sub WithAllMaterialsTheScrewsMaterialGoesToWashersAndNutAndTheGridsToTheirParts()
        Dim cDoc As HostDoc = OpenScene(PlatesScene)
        Dim dlg As Fasteners.dlgAssembly = DropOnHole(cDoc)
        dlg.ToggleAllMaterial.Checked = True
        dlg.ComboMaterialScrew.SelectedItem = "A2-70"
        Assert.Equal("A2-70", dlg.ComboMaterialNut.Text)
        ' The nut's grid shows the preview's data (material, size, norm); a row is added below.
        Assert.Equal("8.8", dlg.GridCustomN.Rows(0).Cells(1).Value)
        Dim cRow As DataGridViewRow = dlg.GridCustomN.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells(0).Value Is Nothing)
        cRow.Cells(0).Value = "Torque"
        cRow.Cells(1).Value = "25 Nm"
        dlg.btnOk.PerformClick()

        Assert.All(cDoc.AllElements().Where(Function(s) Family(s) >= 0), Sub(s) Assert.Equal("A2-70", s.MaterialName))
        Assert.Equal("25 Nm", CStr(Parts(cDoc, 4).Single().CustomProps.Single(Function(p) p.Name = "Torque").Value))
    End Sub

    <Fact>
    Public Sub StoppingTheHolesUpdateLeavesTheRemovedHolesUndrilled()
        Dim cDoc As HostDoc = OpenScene(PlatesScene)
        DropOnHole(cDoc).btnOk.PerformClick()
        Assert.NotEmpty(AutomaticHoles(cDoc, "Lower"))
        ' Stop is pressed as soon as the progress shows: the old holes are gone, none is drilled.
        Dim tm As New Timer With {.Interval = 1}
        AddHandler tm.Tick, Sub()
                                For Each f In Application.OpenForms.OfType(Of Fasteners.dlgUpdateHoleProgress)().ToList()
                                    tm.Stop()
                                    f.btnStop.PerformClick()
                                Next
                            End Sub
        tm.Start()
        Call New Fasteners.Placement().CreateHolesOnDrop(HostHook.Drop(cDoc, "Lower", face:="Bottom", right:=True))
        tm.Dispose()

        Assert.Empty(AutomaticHoles(cDoc, "Lower"))
        Assert.Empty(Application.OpenForms.OfType(Of Fasteners.dlgUpdateHoleProgress)())
    End Sub
End Class
