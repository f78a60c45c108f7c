Imports System.IO
Imports Microsoft.Win32
Imports ICStandIn
Imports Xunit

''' <summary>
''' 016 holder rings: a ring dropped on a circular edge is sized from the shipped DIN 3760 table
''' (DataFiles/Norme/UNI/AnelliTenuta) and built with its BOM data; a double-click edits it and
''' Apply rebuilds it. The drop's licence check refuses (the stand-in), so the insert runs start
''' right behind it (Placement.PlaceAndShowDialog); the double-click's check does not block.
''' </summary>
Public Class Part016Tests
    Implements IDisposable

    ''' <summary>
    ''' Undo actions in the order they were made. Dispose runs them last first, so the ANTenuta
    ''' subkey added inside a test is deleted before the constructor's NormeDir and PrefsDir values
    ''' are restored.
    ''' </summary>
    Private ReadOnly m_saved As New List(Of Action)

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards. Each test therefore
    ''' starts with NormeDir on the repository's DataFiles and PrefsDir on its Prefs folder, and the
    ''' old values come back when the test ends.
    ''' </summary>
    Public Sub New()
        ' Each kv is a two-string array, with the value name at index 0 and the value to write at
        ' index 1.
        For Each kv In {({"NormeDir", RepoRoot & "/DataFiles/"}), ({"PrefsDir", RepoRoot & "/Prefs"})}
            ' Read before the overwrite. It is Nothing when the value did not exist, and in that
            ' case the undo deletes the value instead of writing one back.
            Dim strOld As Object = CodeKey().GetValue(kv(0))
            ' A per-iteration local for the closure below to capture.
            Dim strName As String = kv(0)
            CodeKey().SetValue(strName, kv(1))
            ' Restores exactly the state found: it deletes a value that was absent and rewrites
            ' one that was present.
            m_saved.Add(Sub()
                            If strOld Is Nothing Then CodeKey().DeleteValue(strName, False) Else CodeKey().SetValue(strName, strOld)
                        End Sub)
        Next
        ' Clears the dialog's stored settings section, so values saved by an earlier test cannot
        ' preset this one.
        ClearSettings()
    End Sub

    ''' <summary>
    ''' Disposes leftover ring dialogs first, then undoes the registry changes, then clears the
    ''' settings the dialogs may have saved while closing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a snapshot, because disposing a form removes it from Application.OpenForms
        ' during the loop.
        For Each f In Application.OpenForms.OfType(Of AnelliTenuta.dlgHolderRings)().ToList()
            f.Dispose()
        Next
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
        ClearSettings()
    End Sub

    ''' <summary>
    ''' DeleteSetting raises an error when the section does not exist, for example on a first run.
    ''' Swallowing it lets both the constructor and Dispose call this without a check.
    ''' </summary>
    Private Shared Sub ClearSettings()
        Try
            DeleteSetting("IronPROXT-HRings")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the key, or creates it if it is missing, so callers can write even on a
    ''' machine that never had it.
    ''' </summary>
    Private Shared Function CodeKey() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
    End Function

    ''' <summary>
    ''' Unlike Part015 there is no registry setup here, because the constructor has already pointed
    ''' the code at the repository data.
    ''' </summary>
    Private Shared Function OpenScene() As HostDoc
        Return New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
    End Function

    ''' <summary>
    ''' Single throws when no ring dialog is open or when more than one is, so each caller must have
    ''' exactly one showing.
    ''' </summary>
    Private Shared Function OpenDialog() As AnelliTenuta.dlgHolderRings
        Return Application.OpenForms.OfType(Of AnelliTenuta.dlgHolderRings)().Single()
    End Function

    ''' <summary>A drop on the shaft's top rim (20 mm), right behind the licence check.</summary>
    Private Shared Function DropOnShaft(ByVal cDoc As HostDoc) As AnelliTenuta.dlgHolderRings
        Return New AnelliTenuta.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
    End Function

    ''' <summary>
    ''' Counts every shape the library recognises as a holder ring, including a preview ring still
    ''' under an open dialog.
    ''' </summary>
    Private Shared Function Rings(ByVal cDoc As HostDoc) As List(Of HostShape)
        Return cDoc.AllElements().Where(Function(s) AnelliTenuta.UTILS.isAnIronPROHolderRing(s)).ToList()
    End Function

    ''' <summary>
    ''' Single throws if the property is missing or appears twice, which makes a duplicated BOM
    ''' property fail the test.
    ''' </summary>
    Private Shared Function Prop(ByVal cShape As HostShape, ByVal strName As String) As String
        Return CStr(cShape.CustomProps.Single(Function(p) p.Name = strName).Value)
    End Function

    <Fact>
    Public Sub ARingDroppedOnTheShaftRimIsSizedFromTheTableAndBuiltWithItsBOMData()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As AnelliTenuta.dlgHolderRings = DropOnShaft(cDoc)
        ' The 20 mm rim selects the shaft row, and 35 is the ring diameter taken for it, which
        ' gives the 20x35x7 measure below.
        Assert.Equal("20", dlg.ComboDiamShaft.SelectedItem)
        Assert.Equal("35", dlg.ComboDiamRing.SelectedItem)

        dlg.btnOk.PerformClick()

        Dim cRing As HostShape = Rings(cDoc).Single()
        Assert.Equal("Seal DIN 3760 A 20x35x7", cRing.Name)
        Assert.Equal("AT20x35x7", cRing.BOMPartNumber)
        Assert.Equal("Shaft seal DIN 3760 A 20x35x7 Rotary shaft seals, plain outer face", cRing.BOMDescription)
        Assert.Equal("NBR", Prop(cRing, "Elastomer"))
        Assert.Equal("20x35x7", Prop(cRing, "Measure"))
    End Sub

    ''' <summary>A copy of the shipped library whose BOM templates use &lt;X&gt;, the size row's last field (the part number data).</summary>
    Private Shared Function UsePNDataTemplates() As String
        ' A unique folder, ending in a slash as the constructor's NormeDir does, so tests running
        ' in parallel do not share it.
        Dim strNorme As String = Path.Combine(Path.GetTempPath(), "p016-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(strNorme & "Norme/UNI/AnelliTenuta")
        File.Copy(RepoRoot & "/DataFiles/Norme/UNI/AnelliTenuta.ini", strNorme & "Norme/UNI/AnelliTenuta.ini")
        File.Copy(RepoRoot & "/DataFiles/Norme/UNI/AnelliTenuta/DIN3760.dat", strNorme & "Norme/UNI/AnelliTenuta/DIN3760.dat")
        ' Fields are split by ';'. Traced through the asserts, AT<X> gives the part number and
        ' "Seal <X>" after '@' gives the name. In "Shaft seal <N> <X>", <N> becomes "DIN 3760 A"
        ' and <X> becomes 203507.
        File.WriteAllText(strNorme & "Norme/UNI/IPRO_BOM.INI", "AnelliTenuta.ini;AT<X>@Seal <X>;Shaft seal <N> <X>;1" & vbCrLf)
        ' Overrides NormeDir for this test only; the constructor's undo restores it in Dispose.
        CodeKey().SetValue("NormeDir", strNorme)
        Return strNorme
    End Function

    <Fact>
    Public Sub ANewRingFillsThePartNumberDataPlaceholderFromItsRow()
        Dim strNorme As String = UsePNDataTemplates()
        Dim cDoc As HostDoc = OpenScene()

        DropOnShaft(cDoc).btnOk.PerformClick()

        Dim cRing As HostShape = Rings(cDoc).Single()
        Assert.Equal("AT203507", cRing.BOMPartNumber)
        Assert.Equal("Shaft seal DIN 3760 A 203507", cRing.BOMDescription)
        Assert.Equal("Seal 203507", cRing.Name)
        Directory.Delete(strNorme, True)
    End Sub

    ''' <summary>Selecting another ring while one is edited, then changing its BOM data alone, keeps its &lt;X&gt; filled.</summary>
    <Fact>
    Public Sub ARingSelectedWhileEditingKeepsItsPartNumberDataOnABOMChange()
        Dim strNorme As String = UsePNDataTemplates()
        Dim cDoc As HostDoc = OpenScene()
        DropOnShaft(cDoc).btnOk.PerformClick()
        Dim cFirst As HostShape = Rings(cDoc).Single()
        ' A second drop onto the same rim. Choosing ring 40 gives the row whose last field is
        ' 204007.
        Dim dlg As AnelliTenuta.dlgHolderRings = DropOnShaft(cDoc)
        dlg.ComboDiamRing.SelectedItem = "40"
        dlg.btnOk.PerformClick()
        Dim cSecond As HostShape = Rings(cDoc).Single(Function(s) s IsNot cFirst)

        Call New AnelliTenuta.AnTenuta().DblClick(cFirst, 0, 0)
        dlg = OpenDialog()
        ' Selects the other ring while the editor is open on the first one.
        cDoc.SelectItem(cSecond)
        ' Calls the private Activated handler through reflection, as a real re-activation would,
        ' so the dialog takes up the new selection.
        GetType(AnelliTenuta.dlgHolderRings).GetMethod("dlgHRings_Activated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg, {Nothing, EventArgs.Empty})
        dlg.TogglePNPrefix.Checked = True
        dlg.txtBOMPrefix.Text = "X-"
        ' Only the BOM prefix changes here; the size does not.
        dlg.btnApply.PerformClick()

        Assert.Equal("X-AT204007", cSecond.BOMPartNumber)
        ' The first ring, whose editor was opened, is left untouched.
        Assert.Equal("AT203507", cFirst.BOMPartNumber)
        Directory.Delete(strNorme, True)
    End Sub
    <Fact>
    Public Sub DoubleClickingARingAndApplyingAnotherSizeRebuildsItInPlace()
        Dim cDoc As HostDoc = OpenScene()
        DropOnShaft(cDoc).btnOk.PerformClick()
        Dim cRing As HostShape = Rings(cDoc).Single()
        ' Inserted at index 0 so the valueless property is the first one the editor reads.
        cRing.CustomProps.Insert(0, New HostProp With {.Name = "Note"}) ' a property without a value still opens the editor

        Call New AnelliTenuta.AnTenuta().DblClick(cRing, 0, 0)
        Dim dlg As AnelliTenuta.dlgHolderRings = OpenDialog()
        Assert.Equal("35", dlg.ComboDiamRing.SelectedItem)
        dlg.ComboDiamRing.SelectedItem = "40"
        dlg.TogglePNPrefix.Checked = True ' a size changed with BOM data still rebuilds the ring (issue 78)
        dlg.btnApply.PerformClick()

        ' Same object: the ring is rebuilt in place, not deleted and replaced.
        Assert.Same(cRing, Rings(cDoc).Single())
        Assert.Equal("20x40x7", Prop(cRing, "Measure"))
        Assert.Equal(40, New AnelliTenuta.AnTenuta(cRing).RingDiameter, 6)
        ' The ring keeps its automatic part number and name (its own mode, restored by the edit).
        Assert.Equal("AT20x40x7", cRing.BOMPartNumber)
        Assert.Equal("Seal DIN 3760 A 20x40x7", cRing.Name)
        ' OK after Apply must not add a second ring.
        dlg.btnOk.PerformClick()
        Assert.Same(cRing, Rings(cDoc).Single())
    End Sub

    ''' <summary>With two standards libraries, editing a ring of the second shows it, and picking the first moves the ring there.</summary>
    <Fact>
    Public Sub EditingARingOfTheSecondLibraryShowsItAndPickingTheFirstMovesIt()
        ' Two library entries indexed #0 and #1. Only #0 is also given a Data folder and an INI
        ' file.
        Dim cKey As RegistryKey = CodeKey().CreateSubKey("ANTenuta")
        ' Added after the constructor's entries, so it runs before they are restored.
        m_saved.Add(Sub() CodeKey().DeleteSubKeyTree("ANTenuta", False))
        For i As Integer = 0 To 1
            cKey.SetValue("Norme#" & i, {"DIN", "ISO"}(i))
            cKey.SetValue("Norme Dir#" & i, "\Norme\UNI\")
        Next
        cKey.SetValue("Data#0", "AnelliTenuta\")
        cKey.SetValue("File INI#0", "AnelliTenuta.ini")
        cKey.Close()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As AnelliTenuta.dlgHolderRings = DropOnShaft(cDoc)
        ' Builds the ring from the second library, index 1.
        dlg.ComboNorma.SelectedIndex = 1
        dlg.btnOk.PerformClick()
        Dim cRing As HostShape = Rings(cDoc).Single()

        Call New AnelliTenuta.AnTenuta().DblClick(cRing, 0, 0)
        dlg = OpenDialog()
        ' The editor reselects the library the ring was built from.
        Assert.Equal(1, dlg.ComboNorma.SelectedIndex)
        dlg.ComboNorma.SelectedIndex = 0
        dlg.btnOk.PerformClick()

        ' Picking index 0 before OK moves the stored library id to 0.
        Assert.Equal(0, New AnelliTenuta.AnTenuta(cRing).IDNormativa)
    End Sub

    <Fact>
    Public Sub CancelBeforeApplyDeletesThePreviewRing()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As AnelliTenuta.dlgHolderRings = DropOnShaft(cDoc)
        ' The preview ring already exists while the dialog is open.
        Assert.Single(Rings(cDoc))

        dlg.btnCancel.PerformClick()

        Assert.Empty(Rings(cDoc))
    End Sub

    <Fact>
    Public Sub WithoutALicenceTheDropOpensTheDialogWithAManualPartNumberAndNoBOMTabs()
        Dim cDoc As HostDoc = OpenScene()
        Call New AnelliTenuta.Placement().OnDragDropCreateHolderRing(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"))
        Dim dlg As AnelliTenuta.dlgHolderRings = OpenDialog()

        Assert.False(dlg.TabData.Visible)
        ' Index 1 is the manual part-number mode.
        Assert.Equal(1, dlg.ComboPNMode.SelectedIndex)
        Assert.Equal("20", dlg.ComboDiamShaft.SelectedItem)
        Assert.Single(Rings(cDoc))
    End Sub
    <Fact>
    Public Sub ADropOnAFlatFaceBuildsTheFirstSizeAtThePickedPointWithoutAuto()
        Dim cDoc As HostDoc = OpenScene()
        ' The picked point is in metres on the plate's top face.
        Dim dlg As AnelliTenuta.dlgHolderRings = New AnelliTenuta.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Plate", face:="Top", point:={0.02, 0.01, 0.01}), True)

        Assert.False(dlg.ToggleAuto.Visible)
        Assert.True(dlg.ComboDiamShaft.Enabled)
        dlg.btnOk.PerformClick()

        Dim cRing As HostShape = Rings(cDoc).Single()
        ' With no rim to measure, the first table size, 10x22x7, is used.
        Assert.Equal("10x22x7", Prop(cRing, "Measure"))
        Dim dPos() As Double = cRing.GlobalMatrix
        ' Elements 12 and 13 of the matrix hold the x and y translation, which match the picked
        ' point.
        Assert.Equal(0.02, dPos(12), 6)
        Assert.Equal(0.01, dPos(13), 6)
    End Sub

    ''' <summary>A custom titles file longer than the slots left grows the caller's array, with every line in it.</summary>
    <Fact>
    Public Sub TheCustomTitlesBeyondTheCallersSlotsReachItsArray()
        Dim strLib As String = Path.Combine(Path.GetTempPath(), "p016-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(strLib)
        ' The fifth field names the custom titles file, which is read from the same folder.
        File.WriteAllText(strLib & "IPRO_BOM.INI", "AnelliTenuta.ini;AT<C>;Shaft seal <C>;1;SealCustoms.ini" & vbCrLf)
        File.WriteAllText(strLib & "SealCustoms.ini", "Elastomer=NBR" & vbCrLf & "Spring=Steel" & vbCrLf & "Supplier=Acme" & vbCrLf)
        ' Three slots, 0 to 2. Starting at slot 1 leaves room for two titles, but the file holds
        ' three, so the array must grow to at least four.
        Dim tCustoms(2) As ICAOCommon.tCustomData

        Assert.True(AnelliTenuta.DataUtils.GetCustomDefined(strLib, "AnelliTenuta.ini", 1, tCustoms, 1))
        ' Slot 0 is left as it was; the three titles follow in file order.
        Assert.Equal({"Elastomer", "Spring", "Supplier"}, tCustoms.Skip(1).Take(3).Select(Function(t) t.strTitle))
        Directory.Delete(strLib, True)
    End Sub

    ''' <summary>Section A3 (metal case): its 0.6 mm lip stays 0.6 mm in an inch scene, so the profile in metres is the mm scene's (issue 86).</summary>
    <Fact>
    Public Sub AMetalCaseRingInAnInchSceneHasTheProfileOfTheMillimetreScene()
        ' Builds an A3 ring in the given units and flattens every curve argument of its profile.
        ' Rounding to 12 places absorbs floating-point noise from unit conversion.
        Dim fProfile = Function(strUnits As String)
                           Dim cDoc As HostDoc = OpenScene()
                           cDoc.Units = strUnits
                           Dim dlg As AnelliTenuta.dlgHolderRings = DropOnShaft(cDoc)
                           dlg.dropBtnHRing.DropDown()
                           dlg.OptHRing3.Checked = True
                           dlg.btnOk.PerformClick()
                           Return Rings(cDoc).Single().Children(0).Component(15).Profile.Component(3).Curves.SelectMany(Function(c) c.Args).Select(Function(d) Math.Round(d, 12)).ToArray()
                       End Function
        Dim dMM() As Double = fProfile("mm")
        Assert.Equal({0.0169, 0.0006}, dMM.Skip(19).Take(2)) ' 20x35x7: the lip 0.6 mm in from the 17.5 mm rim, 0.6 mm up
        ' The inch scene must give the same metres element by element, not only at the lip.
        Assert.Equal(dMM, fProfile("in"))
    End Sub
End Class
