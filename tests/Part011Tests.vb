Imports System.IO
Imports ICStandIn
Imports Xunit
Imports IPROTabsAndSlots

''' <summary>
''' 011 tabs and slots: tab models of &lt;MelneToDir&gt;Tabs placed along a straight edge of a sheet
''' metal part, their DRILL features cut as slots into the parts they meet. The drops' and the
''' menu's licence checks refuse (the stand-in), so the runs start right behind them.
''' </summary>
Public Class Part011Tests

    Private Shared Function OpenScene(Optional ByVal strMore As String = "") As HostDoc
        ' The plate and the walls 50 mm off the origin in X: the edge's points are in the plate's coordinates.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p011-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, "<scene name=""Tabs"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<element id=""2"" kind=""sheetmetal"" name=""Plate"" sheetThickness=""0.002""><component type=""position""><var id=""x"" value=""0.05"" /></component><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.002"" /></component>" &
            "<edge id=""21"" name=""Front"" geometry=""line"" point=""-0.1,-0.05,0.002"" end=""0.1,-0.05,0.002"" faces=""12,11"" />" &
            "<edge id=""22"" name=""Corner"" geometry=""circle"" point=""0.1,0.05,0"" normal=""0,0,1"" radius=""0.001"" faces=""11"" />" &
            "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.002"" normal=""0,0,1"" /><face id=""12"" name=""Side"" geometry=""plane"" point=""0,-0.05,0.001"" normal=""0,-1,0"" /></element>" &
            "<element id=""3"" kind=""sheetmetal"" name=""Wall"" sheetThickness=""0.003""><component type=""position""><var id=""x"" value=""0.05"" /><var id=""y"" value=""-0.051"" /><var id=""z"" value=""-0.05"" /></component>" &
            "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.002"" /><var id=""height"" value=""0.1"" /></component></element>" &
            "<element id=""4"" kind=""sheetmetal"" name=""Wall2"" sheetThickness=""0.003""><component type=""position""><var id=""x"" value=""1.05"" /><var id=""y"" value=""-0.051"" /><var id=""z"" value=""-0.05"" /></component>" &
            "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.002"" /><var id=""height"" value=""0.1"" /></component></element>" &
            strMore & "</element></scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    ''' <summary>What the drop does before its licence check: it keeps the hook's application.</summary>
    Private Shared Function TabsOf(ByVal objHook As Object) As IPROTabsAndSlots.IPROTabsAndSlots
        Dim cTabs As New IPROTabsAndSlots.IPROTabsAndSlots
        GetType(IPROTabsAndSlots.IPROTabsAndSlots).GetField("m_cIZBase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(cTabs, objHook.application.ZIronCADApp)
        Return cTabs
    End Function

    Private Shared Function OpenDialog() As dlgTabsAndSlots
        Return Application.OpenForms.OfType(Of dlgTabsAndSlots)().LastOrDefault()
    End Function

    Private Shared Function TabFeatures(ByVal cDoc As HostDoc, Optional ByVal strPart As String = "Plate") As List(Of HostShape)
        Return cDoc.FindByName("Assembly1/" & strPart).Children.Where(Function(c) TabIdOf(c) <> "").ToList()
    End Function

    Private Shared Function TabIdOf(ByVal cElm As interop.ICApiIronCAD.IZElement) As String
        Dim cSet As interop.ICApiIronCAD.IZAttributeSet = cElm.AttributeMgr.GetAttributeSet("IPROTabsAndSlots")
        Return If(cSet Is Nothing, "", CStr(cSet.Item("TabID").AttributeValue))
    End Function

    Private Shared Function Slots(ByVal cDoc As HostDoc, Optional ByVal strWall As String = "Wall") As List(Of HostShape)
        Return cDoc.FindByName("Assembly1/" & strWall).Children.Where(Function(c) c.AttributeSets.Any(Function(a) a.Name = "IPRODrillSlots")).ToList()
    End Function

    ''' <summary>The PartID of each slot in the wall: the part whose tab cut it.</summary>
    Private Shared Function PartIDs(ByVal cDoc As HostDoc, ByVal strWall As String) As Integer()
        Return Slots(cDoc, strWall).Select(Function(c) CInt(c.AttributeSets.First(Function(a) a.Name = "IPRODrillSlots").Items.First(Function(i) i.Name = "PartID").Value)).ToArray()
    End Function

    ''' <summary>Drops on the front edge and picks Tab20 in the dialog.</summary>
    Private Shared Function DropTab20(ByVal cDoc As HostDoc) As dlgTabsAndSlots
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", edge:="Front")
        TabsOf(objHook).CreateTabsAndSlots(objHook)
        Dim dlg As dlgTabsAndSlots = OpenDialog()
        Assert.NotNull(dlg)
        dlg.lvTabs.Items.OfType(Of Infragistics.Win.UltraWinListView.UltraListViewItem)().First(Function(i) CStr(i.Value) = "Tab20").Selected = True
        Return dlg
    End Function

    Private Shared Function TabStarts(ByVal cDoc As HostDoc) As Double()
        Return cDoc.FindByName("Assembly1/Plate").Children.Where(Function(f) f.Name = "Tab").Select(Function(f) Math.Round(f.PositionMatrix(12), 4)).OrderBy(Function(x) x).ToArray()
    End Function

    ''' <summary>
    ''' Drops Tab20 on the front edge with the dialog: copies, mode 0, OK. With bLink the plate gets a
    ''' linked copy over Wall2 before OK, holding the tabs placed (a link holds its part's features).
    ''' Returns the link's id.
    ''' </summary>
    Private Shared Function CreateTabs(ByVal cDoc As HostDoc, ByVal iCopies As Integer, Optional ByVal bLink As Boolean = False) As Integer
        Dim dlg As dlgTabsAndSlots = DropTab20(cDoc)
        dlg.cmbMode.SelectedIndex = 0
        dlg.txtCopies.Value = iCopies
        Dim iLink As Integer = 0
        If bLink Then
            dlg.btnApply.PerformClick()
            Dim cMove As New interop.ICApiIronCAD.ZMathMatrix
            cMove.SetTranslation(1, 0, 0)
            iLink = CType(cDoc.FindByName("Assembly1/Plate"), interop.ICApiIronCAD.IZSceneElement).CreateLinks(1, cMove)(0).Id
        End If
        dlg.btnOK.PerformClick()
        Return iLink
    End Function

    ''' <summary>Edits the first tab set of the part (its double-click's dialog) to iCopies copies, OK.</summary>
    Private Shared Sub EditCopies(ByVal cDoc As HostDoc, ByVal iCopies As Integer, Optional ByVal strPart As String = "Plate")
        Dim cTabs As New IPROTabsAndSlots.IPROTabsAndSlots
        cTabs.EditTabs(TabFeatures(cDoc, strPart).First())
        Dim dlg As dlgTabsAndSlots = OpenDialog()
        dlg.txtCopies.Value = iCopies
        dlg.btnOK.PerformClick()
    End Sub

    <Fact>
    Public Sub DroppingATabOnAnEdgePlacesTheCopiesAndCutsTheirSlots()
        Dim cDoc As HostDoc = OpenScene()
        CreateTabs(cDoc, 3)
        Dim cFeatures As List(Of HostShape) = TabFeatures(cDoc)
        Assert.Equal(6, cFeatures.Count)
        Dim strTabID As String = cFeatures.Select(Function(f) TabIdOf(f)).Distinct().Single()
        Assert.NotEqual("", strTabID)
        Assert.Equal(New Double() {-0.1, -0.01, 0.08}, TabStarts(cDoc))
        Assert.Equal(New Integer() {2, 2, 2}, PartIDs(cDoc, "Wall"))
        ' A drop on a round edge of the part is refused and leaves its tabs as they were.
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", edge:="Corner")
        Assert.Equal({"Drop the tab on a straight edge of a part."}, Dialogs.Messages(Sub() TabsOf(objHook).CreateTabsAndSlots(objHook)))
        Assert.DoesNotContain(cDoc.FindByName("Assembly1/Plate").Children, Function(c) c.Name.StartsWith("||") OrElse c.Suppressed)
    End Sub

    ''' <summary>The slots are cut for the part and for its linked copy, each under its own id.</summary>
    <Fact>
    Public Sub DroppingATabOnALinkedPartCutsTheSlotsOfThePartAndOfItsLink()
        Dim cDoc As HostDoc = OpenScene()
        Dim iLink As Integer = CreateTabs(cDoc, 3, True)
        Assert.Equal(New Integer() {2, 2, 2}, PartIDs(cDoc, "Wall"))
        Assert.Equal(New Integer() {iLink, iLink, iLink}, PartIDs(cDoc, "Wall2"))
    End Sub

    ''' <summary>A link of the plate in the scene file (no body of its own), over a wall of its own.</summary>
    Private Const PlateUpAndWallUp As String = "<element id=""5"" kind=""sheetmetal"" name=""PlateUp"" linkOf=""2"" sheetThickness=""0.002""><component type=""position""><var id=""x"" value=""0.05"" /><var id=""z"" value=""0.5"" /></component></element>" &
        "<element id=""6"" kind=""sheetmetal"" name=""WallUp""><component type=""position""><var id=""x"" value=""0.05"" /><var id=""y"" value=""-0.051"" /><var id=""z"" value=""0.45"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.002"" /><var id=""height"" value=""0.1"" /></component></element>"

    ''' <summary>A link the scene file holds has its part's tabs: each cuts the wall beside it under its own id, edited and deleted with the part's.</summary>
    <Fact>
    Public Sub ALinkFromTheSceneFileCutsItsOwnWallThroughCreateEditAndDelete()
        Dim cDoc As HostDoc = OpenScene(PlateUpAndWallUp)
        CreateTabs(cDoc, 4)
        Assert.Equal(New Integer() {2, 2, 2, 2}, PartIDs(cDoc, "Wall"))
        Assert.Equal(New Integer() {5, 5, 5, 5}, PartIDs(cDoc, "WallUp"))
        EditCopies(cDoc, 2)
        Assert.Equal(New Integer() {2, 2}, PartIDs(cDoc, "Wall"))
        Assert.Equal(New Integer() {5, 5}, PartIDs(cDoc, "WallUp"))
        TabFeatures(cDoc).First().MenuCommand("Delete Tabs")
        Assert.Empty(Slots(cDoc, "WallUp"))
        Assert.Empty(CType(cDoc.FindByName("Assembly1/PlateUp"), interop.ICApiIronCAD.IZElement).GetChildren)
    End Sub

    <Fact>
    Public Sub EditingATabSetChangesItsNumberOfCopies()
        Dim cDoc As HostDoc = OpenScene()
        CreateTabs(cDoc, 3)
        Dim cTab As HostShape = TabFeatures(cDoc).First()
        Dim cTabs As New IPROTabsAndSlots.IPROTabsAndSlots
        cTabs.EditTabs(cTab)
        Dim dlg As dlgTabsAndSlots = OpenDialog()
        Assert.True(dlg.OnEdit)
        Assert.Equal(3D, dlg.txtCopies.Value)
        dlg.txtCopies.Value = 2
        dlg.btnOK.PerformClick()
        Assert.Equal(4, TabFeatures(cDoc).Count)
        Assert.Equal(2, Slots(cDoc).Count)
        Assert.DoesNotContain(cDoc.FindByName("Assembly1/Plate").Children, Function(c) c.Name.StartsWith("||"))
    End Sub

    <Fact>
    Public Sub EditingTheTabsOfALinkedPartCutsTheSlotsOfBoth()
        Dim cDoc As HostDoc = OpenScene()
        Dim iLink As Integer = CreateTabs(cDoc, 3, True)
        EditCopies(cDoc, 2)
        Assert.Equal(New Integer() {2, 2}, PartIDs(cDoc, "Wall"))
        Assert.Equal(New Integer() {iLink, iLink}, PartIDs(cDoc, "Wall2"))
        Assert.DoesNotContain(cDoc.FindByName("Assembly1/Plate").Children, Function(c) c.Name.StartsWith("||"))
    End Sub

    ''' <summary>The edit begun on the link's tab holds in both members: two tabs each, none left suppressed, each wall cut under its own part's id.</summary>
    <Fact>
    Public Sub EditingTheTabsFromTheLinksTabCutsTheSlotsOfBoth()
        Dim cDoc As HostDoc = OpenScene(PlateUpAndWallUp)
        CreateTabs(cDoc, 4)
        EditCopies(cDoc, 2, "PlateUp")
        Assert.Equal(New Integer() {2, 2}, PartIDs(cDoc, "Wall"))
        Assert.Equal(New Integer() {5, 5}, PartIDs(cDoc, "WallUp"))
        For Each strPart In {"Plate", "PlateUp"}
            Assert.Equal(4, TabFeatures(cDoc, strPart).Count)
            Assert.DoesNotContain(TabFeatures(cDoc, strPart), Function(c) c.Name.StartsWith("||") OrElse c.Suppressed)
        Next
    End Sub

    <Fact>
    Public Sub DeletingFromTheTabMenuRemovesTheTabsAndTheirSlots()
        Dim cDoc As HostDoc = OpenScene()
        CreateTabs(cDoc, 2)
        Dim cTab As HostShape = TabFeatures(cDoc).First()
        cTab.MenuCommand("Delete Tabs")
        Assert.Empty(TabFeatures(cDoc))
        Assert.Empty(Slots(cDoc))
    End Sub

    <Fact>
    Public Sub DeletingTheTabsOfALinkedPartRemovesTheSlotsOfBoth()
        Dim cDoc As HostDoc = OpenScene()
        CreateTabs(cDoc, 2, True)
        TabFeatures(cDoc).First().MenuCommand("Delete Tabs")
        Assert.Empty(TabFeatures(cDoc))
        Assert.Empty(Slots(cDoc))
        Assert.Empty(Slots(cDoc, "Wall2"))
    End Sub

    <Fact>
    Public Sub UpdatingAllSlotsCutsThemAgain()
        Dim cDoc As HostDoc = OpenScene()
        CreateTabs(cDoc, 2)
        For Each cSlot In Slots(cDoc)
            CType(cSlot, interop.ICApiIronCAD.IZElement).Remove()
        Next
        Dim objHook As Object = HostHook.Drop(cDoc)
        TabsOf(objHook).UpdateAllSlots(objHook)
        Assert.Equal(2, Slots(cDoc).Count)
        Assert.Equal(4, TabFeatures(cDoc).Count)
    End Sub

    ''' <summary>The update ends with the tabs of the part it updated shown again, not those of its link.</summary>
    <Fact>
    Public Sub UpdatingALinkedPartShowsItsTabsAgainAndCutsTheSlotsOfBoth()
        Dim cDoc As HostDoc = OpenScene()
        Dim iLink As Integer = CreateTabs(cDoc, 2, True)
        Dim objHook As Object = HostHook.Drop(cDoc)
        TabsOf(objHook).UpdateAllSlots(objHook)
        Assert.Equal(New Integer() {2, 2}, PartIDs(cDoc, "Wall"))
        Assert.Equal(New Integer() {iLink, iLink}, PartIDs(cDoc, "Wall2"))
        Assert.DoesNotContain(cDoc.FindByName("Assembly1/Plate").Children, Function(c) c.Name.StartsWith("||") OrElse c.Suppressed)
    End Sub

    <Fact>
    Public Sub TheRefusedLicenceLeavesThePartUntouched()
        Dim cDoc As HostDoc = OpenScene()
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", edge:="Front")
        Dim cTabs As New IPROTabsAndSlots.IPROTabsAndSlots
        cTabs.OnDragDropCreateTabsAndSlots(objHook)
        Assert.Null(OpenDialog())
        Assert.Empty(cDoc.FindByName("Assembly1/Plate").Children)
    End Sub

    ''' <summary>Fixed distance: as many tabs as fit before the end offset (none runs into it).</summary>
    <Fact>
    Public Sub FixedDistanceKeepsTheTabsBeforeTheEndOffset()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As dlgTabsAndSlots = DropTab20(cDoc)
        dlg.cmbMode.SelectedIndex = 1
        dlg.txtDistance.Text = "30"
        dlg.txtStartOffset.Text = "0"
        dlg.txtEndOffset.Text = "95"
        dlg.btnApply.PerformClick()
        ' free length 105 mm, tabs 20 mm every 30 mm: starts at 0, 30, 60 (a 4th would end at 110)
        Assert.Equal(New Double() {-0.1, -0.07, -0.04}, TabStarts(cDoc))
        Assert.Equal(3D, dlg.txtCopies.Value)
        dlg.btnCancel.PerformClick()
        Assert.Empty(cDoc.FindByName("Assembly1/Plate").Children)
    End Sub

    ''' <summary>The tab height taken from the sheet metal part its slot goes into, written to the profile's H.</summary>
    <Fact>
    Public Sub TheTabHeightComesFromTheSheetMetalPartMet()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As dlgTabsAndSlots = DropTab20(cDoc)
        dlg.btnThickness.PerformClick()
        Assert.Equal("3", dlg.txtTabHeight.Text)
        Dim cTab As interop.ICApiIronCAD.IZExtrudeFeature = cDoc.FindByName("Assembly1/Plate").Children.First(Function(f) f.Name = "Tab")
        Dim cProfile As interop.ICApiIronCAD.IZSceneElement = cTab.CrossSection
        Dim cParams As interop.ICApiIronCAD.IZParameterMgr = cProfile.ParameterMgr
        Dim dH As Double = Enumerable.Range(0, cParams.Count).Select(Function(j) cParams.GetParameter(j)).First(Function(p) p.Name = "H").Value
        Assert.Equal(0.003, dH, 6)
        dlg.btnCancel.PerformClick()
    End Sub

    ''' <summary>Centred (the middle tab on the middle of the edge), centred and stretched (one tab as long as the edge between the offsets), custom positions from the end.</summary>
    <Fact>
    Public Sub TheCentredStretchedAndCustomModesPlaceTheTabsByTheirRules()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As dlgTabsAndSlots = DropTab20(cDoc)
        dlg.cmbMode.SelectedIndex = 3
        dlg.txtCopies.Value = 3
        dlg.txtDistance.Text = "50"
        dlg.btnApply.PerformClick()
        Assert.Equal(New Double() {-0.06, -0.01, 0.04}, TabStarts(cDoc))

        dlg.cmbMode.SelectedIndex = 4
        dlg.txtStartOffset.Text = "10"
        dlg.txtEndOffset.Text = "30"
        dlg.btnApply.PerformClick()
        Assert.Equal(New Double() {-0.09}, TabStarts(cDoc))
        Dim cTab As interop.ICApiIronCAD.IZExtrudeFeature = cDoc.FindByName("Assembly1/Plate").Children.First(Function(f) f.Name = "Tab")
        Dim cProfile As interop.ICApiIronCAD.IZSceneElement = cTab.CrossSection
        Dim cParams As interop.ICApiIronCAD.IZParameterMgr = cProfile.ParameterMgr
        Assert.Equal(0.16, Enumerable.Range(0, cParams.Count).Select(Function(j) cParams.GetParameter(j)).First(Function(p) p.Name = "L").Value, 6)

        dlg.cmbMode.SelectedIndex = 5
        dlg.cmbCustomStart.SelectedIndex = 2
        dlg.txtCustomDistances.Text = "10;30"
        dlg.btnApply.PerformClick()
        ' from the end of the 200 mm edge: the 20 mm tab flush with the end, less 10, then less 30
        Assert.Equal(New Double() {0.04, 0.07}, TabStarts(cDoc))
        dlg.btnCancel.PerformClick()
    End Sub

    ''' <summary>Custom positions and the inverted direction are kept with the tabs and read back by the edit.</summary>
    <Fact>
    Public Sub CustomPositionsAreKeptWithTheTabsForTheEdit()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As dlgTabsAndSlots = DropTab20(cDoc)
        dlg.cmbMode.SelectedIndex = 5
        dlg.cmbCustomStart.SelectedIndex = 0
        dlg.txtCustomDistances.Text = "10.5;20"
        dlg.chkInvert.Checked = True
        dlg.btnOK.PerformClick()

        Dim cTabs As New IPROTabsAndSlots.IPROTabsAndSlots
        cTabs.EditTabs(TabFeatures(cDoc).First())
        dlg = OpenDialog()
        Assert.Equal(5, dlg.cmbMode.SelectedIndex)
        Assert.Equal("10.5;20", dlg.txtCustomDistances.Text)
        Assert.True(dlg.chkInvert.Checked)
        Assert.Equal(New Double() {-0.0895, -0.0695}, TabStarts(cDoc))
        dlg.btnCancel.PerformClick()
    End Sub

    ''' <summary>With parts selected in the tree only those are updated.</summary>
    <Fact>
    Public Sub UpdatingAllSlotsTakesOnlyTheSelectedParts()
        Dim cDoc As HostDoc = OpenScene()
        CreateTabs(cDoc, 2)
        For Each cSlot In Slots(cDoc)
            CType(cSlot, interop.ICApiIronCAD.IZElement).Remove()
        Next
        cDoc.SelectElements({cDoc.FindByName("Assembly1/Wall")})
        Dim objHook As Object = HostHook.Drop(cDoc)
        TabsOf(objHook).UpdateAllSlots(objHook)
        Assert.Empty(Slots(cDoc))

        cDoc.SelectElements({cDoc.FindByName("Assembly1/Plate")})
        objHook = HostHook.Drop(cDoc)
        TabsOf(objHook).UpdateAllSlots(objHook)
        Assert.Equal(2, Slots(cDoc).Count)
    End Sub

End Class
