Imports System.IO
Imports Microsoft.Win32
Imports ICStandIn
Imports Xunit

''' <summary>
''' 026 O-rings: an O-ring dropped on a circular edge is sized from the shipped table
''' (DataFiles/Norme/UNI/ORings/ISO3601.dat) and built as a part with its BOM data. The licence
''' check of the drop refuses (the stand-in), so the run starts right behind it
''' (Placement.CreateSeeger, 010's, linked).
''' </summary>
Public Class Part026Tests
    Implements IDisposable

    ''' <summary>
    ''' Undo actions for the registry values the constructor overwrites. Dispose runs them from last
    ''' to first.
    ''' </summary>
    Private ReadOnly m_saved As New List(Of Action)

    Public Sub New()
        ' Points the standards, material and preferences folders at the repository's shipped files
        ' for every test, keeping each previous value.
        For Each kv In {({"NormeDir", RepoRoot & "/DataFiles/"}), ({"MaterialDir", RepoRoot & "/DataFiles/Materials/"}), ({"PrefsDir", RepoRoot & "/Prefs"})}
            ' Read before writing, so the undo action below can put the old value back or delete
            ' the name if it did not exist before.
            Dim strOld As Object = CodeKey().GetValue(kv(0))
            ' Copied into a local inside the loop so each lambda captures its own name rather than
            ' the loop variable.
            Dim strName As String = kv(0)
            CodeKey().SetValue(strName, kv(1))
            m_saved.Add(Sub()
                            If strOld Is Nothing Then CodeKey().DeleteValue(strName, False) Else CodeKey().SetValue(strName, strOld)
                        End Sub)
        Next
        ' Each test starts with no stored O-ring settings, and Dispose clears them again.
        ClearSettings()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposes any O-ring or bad-selection dialog a test left open. Later tests find their
        ' dialog with Single, which would fail if two were open.
        For Each f In Application.OpenForms.OfType(Of Form)().Where(Function(x) TypeOf x Is Orings.dlgORings OrElse TypeOf x Is Orings.dlgBadSelection).ToList()
            f.Dispose()
        Next
        ' Reverse order matters if the same name were written twice: the first saved value would
        ' be the last one restored.
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
        ClearSettings()
    End Sub

    Private Shared Sub ClearSettings()
        ' DeleteSetting throws when the section does not exist, which is the normal case for a
        ' test that saved nothing, so the exception is ignored.
        Try
            DeleteSetting("IronPROXT-ORings")
        Catch
        End Try
    End Sub

    Private Shared Function CodeKey() As RegistryKey
        ' CreateSubKey opens the key for writing, and creates it first if it is missing, on every
        ' call.
        Return Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
    End Function

    <Fact>
    Public Sub AnORingDroppedOnTheShaftRimIsSizedFromTheTableAndBuiltWithItsBOMData()
        ' The shipped stub scene has a Shaft part whose TopRim edge is a 20 mm circle inside
        ' Assembly1.
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
        ' CreateSeeger starts behind the drop's licence check and leaves the O-ring dialog open
        ' without blocking the test.
        Call New Orings.Placement().CreateSeeger(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        Dim dlg As Orings.dlgORings = Application.OpenForms.OfType(Of Orings.dlgORings)().Single()
        Assert.Equal("20", dlg.ComboDiamShaft.SelectedItem)
        ' Before any choice the section combo shows 1.8 for the 20 mm shaft. Changing it to 2.65
        ' must update the code combo to 20x2.65.
        Assert.Equal("1.8", dlg.ComboDiamTorus.SelectedItem)
        dlg.ComboDiamTorus.SelectedItem = "2.65"
        Assert.Equal("20x2.65", dlg.ComboCode.SelectedItem)

        dlg.btnOk.PerformClick()

        ' The ring is found among Assembly1's children by the O-ring check, not by name, because
        ' its name comes from the chosen size.
        Dim cRing As HostShape = cDoc.FindByName("Assembly1").Children.Where(Function(s) Orings.Utils.isAnIronPROOring(s)).Single()
        Assert.Equal("O-ring ISO 3601-1 20x2.65", cRing.Name)
        Assert.Equal("OR20x2.65-N70", cRing.BOMPartNumber)
        Assert.Equal("O-ring ISO 3601-1 20x2.65 Nitrile rubber NBR 70", cRing.BOMDescription)
        Assert.Equal("NBR 70", cRing.MaterialName)
        Assert.Equal("Parker", CStr(cRing.CustomProps.Single(Function(p) p.Name = "Supplier").Value))
        Assert.Equal("2.65", CStr(cRing.CustomProps.Single(Function(p) p.Name = "Series").Value))
        Assert.Contains(cRing.Children, Function(c) c.Name = "Body")
    End Sub

    <Fact>
    Public Sub DoubleClickingAnORingEditsItsSizeInPlace()
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
        Call New Orings.Placement().CreateSeeger(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        Application.OpenForms.OfType(Of Orings.dlgORings)().Single().btnOk.PerformClick()
        Dim cRing As HostShape = cDoc.FindByName("Assembly1").Children.Where(Function(s) Orings.Utils.isAnIronPROOring(s)).Single()

        ' The ring is opened for editing directly, without a double-click hook. Its current size,
        ' 20 shaft and 1.8 section, is preselected, and the auto option is hidden while editing.
        Call New Orings.Seeger().EditSeeger(cRing, True)
        Dim dlg As Orings.dlgORings = Application.OpenForms.OfType(Of Orings.dlgORings)().Single()
        Assert.Equal("20", dlg.ComboDiamShaft.SelectedItem)
        Assert.False(dlg.ToggleAuto.Visible)
        Assert.Equal("1.8", dlg.ComboDiamTorus.SelectedItem)
        dlg.ComboDiamTorus.SelectedItem = "3.55"
        dlg.TogglePNPrefix.Checked = True
        dlg.btnOk.PerformClick()

        ' Same object before and after, so the edit changes the existing ring in place.
        Assert.Same(cRing, cDoc.FindByName("Assembly1").Children.Where(Function(s) Orings.Utils.isAnIronPROOring(s)).Single())
        Assert.Equal("O-ring ISO 3601-1 20x3.55", cRing.Name)
        Assert.Equal("OR20x3.55-N70", cRing.BOMPartNumber)
        ' The size changed with the prefix in one Ok: the body is rebuilt too (a 3.55 mm section).
        Assert.Equal(0.00355, cRing.Children.Single(Function(c) c.Name = "Body").Size(2), 7)

        ' A second O-ring, of type 2, picked in the scene while the first one's edit is open: the
        ' dialog turns to it when the mouse comes back, and Apply keeps its type.
        SaveSetting("IronPROXT-ORings", "ORings", "ComponentAct", "2")
        ' The second ring is created with ComponentAct 2 saved, which should give it type 2.
        Call New Orings.Placement().CreateSeeger(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        Application.OpenForms.OfType(Of Orings.dlgORings)().Single().btnOk.PerformClick()
        Dim cSecond As HostShape = cDoc.FindByName("Assembly1").Children.Single(Function(s) Orings.Utils.isAnIronPROOring(s) AndAlso s IsNot cRing)
        Assert.Equal(2, New Orings.Seeger(cSecond).IDTypeComponent)
        Call New Orings.Seeger().EditSeeger(cRing, True)
        dlg = Application.OpenForms.OfType(Of Orings.dlgORings)().Single()
        cDoc.SelectItem(cSecond)
        ' OnMouseEnter is protected on Form, so it is invoked through reflection to act as the
        ' mouse coming back into the dialog after cSecond was selected.
        GetType(Form).GetMethod("OnMouseEnter", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).Invoke(dlg, {EventArgs.Empty})
        dlg.btnApply.PerformClick()
        dlg.Close()
        ' Apply acted on cSecond, and its type must still be 2, not the type of the ring whose
        ' edit was open.
        Assert.Equal(2, New Orings.Seeger(cSecond).IDTypeComponent)
    End Sub

    <Fact>
    Public Sub ApplyWithNothingChangedLeavesTheORingAsItIs()
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
        Call New Orings.Placement().CreateSeeger(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        Application.OpenForms.OfType(Of Orings.dlgORings)().Single().btnOk.PerformClick()
        Dim cRing As HostShape = cDoc.FindByName("Assembly1").Children.Where(Function(s) Orings.Utils.isAnIronPROOring(s)).Single()

        Call New Orings.Seeger().EditSeeger(cRing, True)
        Dim dlg As Orings.dlgORings = Application.OpenForms.OfType(Of Orings.dlgORings)().Single()
        ' Apply with every value left as it was. The name must stay on the default size, 20x1.8.
        dlg.btnApply.PerformClick()

        Assert.Equal("O-ring ISO 3601-1 20x1.8", cRing.Name)
    End Sub

    <Fact>
    Public Sub AnORingDroppedOnABoreIsABoreORingAndGroovesTheBore()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p026-" & Guid.NewGuid().ToString("N") & ".ics")
        ' A plate in Assembly1 with a circular Bore edge of radius 0.01 m, giving a 20 mm bore. It
        ' lies between a cylindrical wall and the planar Top face.
        File.WriteAllText(strFile, "<scene name=""Bore"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1""><element id=""2"" kind=""part"" name=""Plate"">" &
            "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
            "<edge id=""21"" name=""Bore"" geometry=""circle"" point=""0,0,0.01"" normal=""0,0,1"" radius=""0.01"" faces=""23,24"" />" &
            "<face id=""23"" name=""BoreWall"" geometry=""cylinder"" point=""0,0,0"" normal=""0,0,1"" radius=""0.01"" /><face id=""24"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" /></element></element></scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Call New Orings.Placement().CreateSeeger(HostHook.Drop(cDoc, "Plate", edge:="Bore"), True)
        Dim dlg As Orings.dlgORings = Application.OpenForms.OfType(Of Orings.dlgORings)().Single()
        ' Hollow mode 1 asks for a groove. For a bore the part number gains the ORH prefix instead
        ' of OR.
        dlg.ComboHollowMode.SelectedIndex = 1
        dlg.btnOk.PerformClick()

        Assert.Equal("ORH20x1.8-N70", cDoc.FindByName("Assembly1").Children.Single(Function(s) Orings.Utils.isAnIronPROOring(s)).BOMPartNumber)
        ' The O-ring lies in the plate round the bore: its groove is cut there.
        Assert.Single(cDoc.FindByName("Plate").Descendants(False), Function(s) s.Name = "HSeeger 20")
    End Sub

    <Fact>
    Public Sub ADropOnAFlatFaceShowsTheBadSelectionDialogAndBuildsNoORing()
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
        Dim strText As String = Nothing
        ' The drop on a flat face opens a bad-selection dialog. The timer keeps ticking while
        ' CreateSeeger is still inside the call, records the dialog's text and closes it so the
        ' call can return.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f In Application.OpenForms.OfType(Of Orings.dlgBadSelection)().ToList()
                                     strText = f.lblInfo.Text
                                     f.Close()
                                 Next
                             End Sub
        tmr.Start()
        Call New Orings.Placement().CreateSeeger(HostHook.Drop(cDoc, "Plate", face:="Top"), True)
        ' The timer is disposed once the call has returned, so it cannot tick during a later test.
        tmr.Dispose()

        Assert.Equal("Drop the ring on a circular edge (circle or arc) of a shaft or a bore.", strText)
        Assert.Empty(Application.OpenForms.OfType(Of Orings.dlgORings)())
        Assert.Empty(cDoc.FindByName("Assembly1").Children.Where(Function(s) Orings.Utils.isAnIronPROOring(s)))
    End Sub

    <Fact>
    Public Sub TheRefusedDropKeepsNoGrooveAndTheManualPartNumberOverTheSavedSettings()
        ' The saved settings ask for a groove and an automatic part number. The refused-drop entry
        ' point must override both with no groove (index 0) and a manual part number (index 1).
        SaveSetting("IronPROXT-ORings", "ORings", "IDHollowMode", "1")
        SaveSetting("IronPROXT-ORings", "ORings", "PNMode", "0")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
        Call New Orings.Placement().OnDragDropCreateOring(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"))
        Dim dlg As Orings.dlgORings = Application.OpenForms.OfType(Of Orings.dlgORings)().Single()
        Assert.Equal(0, dlg.ComboHollowMode.SelectedIndex)
        Assert.Equal(1, dlg.ComboPNMode.SelectedIndex)
        dlg.btnOk.PerformClick()

        Assert.DoesNotContain(cDoc.FindByName("Shaft").Descendants(False), Function(s) s.Name.StartsWith("HSeeger"))
        ' With the manual part number mode and nothing typed, the ring's part number stays empty.
        Assert.Equal("", cDoc.FindByName("Assembly1").Children.Single(Function(s) Orings.Utils.isAnIronPROOring(s)).BOMPartNumber)
    End Sub

    <Fact>
    Public Sub CancelBeforeApplyDeletesThePreviewORing()
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
        Call New Orings.Placement().CreateSeeger(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        ' The ring exists as a preview before Ok or Apply, so Cancel has something to delete.
        Assert.Single(cDoc.FindByName("Assembly1").Children.Where(Function(s) Orings.Utils.isAnIronPROOring(s)))

        Application.OpenForms.OfType(Of Orings.dlgORings)().Single().btnCancel.PerformClick()

        Assert.Empty(cDoc.FindByName("Assembly1").Children.Where(Function(s) Orings.Utils.isAnIronPROOring(s)))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub AGrooveIsCutIntoAPlainShaftOnceHoweverOftenItIsAppliedAndEditsToTheNewSize(ByVal bInAssembly As Boolean)
        ' The same shaft is built both inside an assembly and as a top-level part, so the groove
        ' must work whether or not the part has a parent assembly.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p026-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, "<scene name=""Groove"" units=""mm"">" & If(bInAssembly, "<element id=""1"" kind=""assembly"" name=""Assembly1"">", "") &
            "<element id=""3"" kind=""part"" name=""Shaft""><component type=""position""><var id=""x"" value=""0.05"" /><var id=""z"" value=""0.01"" /></component>" &
            "<component type=""sizebox""><var id=""length"" value=""0.02"" /><var id=""width"" value=""0.02"" /><var id=""height"" value=""0.08"" /></component>" &
            "<edge id=""21"" name=""TopRim"" geometry=""circle"" point=""0,0,0.08"" normal=""0,0,1"" radius=""0.01"" faces=""23,24"" />" &
            "<face id=""23"" name=""Mantle"" geometry=""cylinder"" point=""0,0,0"" normal=""0,0,1"" radius=""0.01"" /><face id=""24"" name=""End"" geometry=""plane"" point=""0,0,0.08"" normal=""0,0,1"" /></element>" &
            If(bInAssembly, "</element>", "") & "</scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Call New Orings.Placement().CreateSeeger(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        Dim dlg As Orings.dlgORings = Application.OpenForms.OfType(Of Orings.dlgORings)().Single()
        dlg.ComboHollowMode.SelectedIndex = 1
        ' Apply twice and then Ok asks for the groove three times. The Single below checks that
        ' only one groove exists.
        dlg.btnApply.PerformClick()
        dlg.btnApply.PerformClick()
        dlg.btnOk.PerformClick()
        ' The groove geometry is 010's (GeometryUtils, linked), which names it "HSeeger <diameter>".
        Dim cGroove As HostShape = cDoc.FindByName("Shaft").Descendants(False).Single(Function(s) s.Name.StartsWith("HSeeger"))
        ' The groove sits at the rim's height, z = 0.08 in the shaft's frame.
        Assert.Equal(0.08, cGroove.PositionMatrix(14), 6)

        ' The ring is found by the name its default 20x1.8 size gave it.
        Call New Orings.Seeger().EditSeeger(cDoc.FindByName("O-ring ISO 3601-1 20x1.8"), True)
        dlg = Application.OpenForms.OfType(Of Orings.dlgORings)().Single()
        ' An O-ring that still meets the 20 mm shaft (a 25 mm one clears it).
        dlg.ComboDiamShaft.SelectedItem = "18"
        dlg.ComboHollowMode.SelectedIndex = 1
        dlg.btnOk.PerformClick()

        ' After the edit to an 18 mm size, the single groove has been recut and renamed for the
        ' new diameter rather than a second one being added.
        Assert.Equal("HSeeger 18", cDoc.FindByName("Shaft").Descendants(False).Single(Function(s) s.Name.StartsWith("HSeeger")).Name)
    End Sub
End Class
