Imports System.IO
Imports Microsoft.Win32
Imports ICStandIn
Imports Xunit

''' <summary>
''' 003 steel profiles: a profile dropped from the shipped library (DataFiles/Library/Profiles) is
''' built as a part of the scene, with its length, BOM data from the group's templates, material
''' and custom properties. The drop's licence check refuses (the stand-in), so the runs start
''' right behind it (Placement.CreateCustomSteel, SelreZo.EditCustomSteel / UpdateCustomSteel).
''' </summary>
Public Class Part003Tests
    Implements IDisposable

    ''' <summary>
    ''' Undo actions for the registry values the constructor changes. Dispose runs them last-first,
    ''' so a value changed twice still ends at the value it had before the class was built.
    ''' </summary>
    Private ReadOnly m_saved As New List(Of Action)

    ''' <summary>
    ''' Points the three directory values at the repository's DataFiles and Prefs folders before any
    ''' run, and queues one restore action for each. Then it clears the saved steel settings, so
    ''' defaults from an earlier run cannot change which profile, length or drop behaviour a run
    ''' gets.
    ''' </summary>
    Public Sub New()
        ' Each entry is a two-string array: the value name, then the folder it is set to.
        For Each kv In {({"MelneToDir", RepoRoot & "/DataFiles/Library/"}), ({"MaterialDir", RepoRoot & "/DataFiles/Materials/"}), ({"PrefsDir", RepoRoot & "/Prefs"})}
            ' The old value is read before it is overwritten, so the restore action can put it
            ' back.
            Dim strOld As Object = CodeKey().GetValue(kv(0))
            ' strOld and strName are declared inside the loop, so each lambda captures its own
            ' pair and not the last iteration's.
            Dim strName As String = kv(0)
            CodeKey().SetValue(strName, kv(1))
            m_saved.Add(Sub()
                            ' When the value did not exist before, restoring means deleting it;
                            ' the False argument keeps DeleteValue from throwing if it is already
                            ' gone.
                            If strOld Is Nothing Then CodeKey().DeleteValue(strName, False) Else CodeKey().SetValue(strName, strOld)
                        End Sub)
        Next
        Try
            ' DeleteSetting throws when the section does not exist, for example on a first run, so
            ' the error is swallowed.
            DeleteSetting("IronPROXT-CustomSteels")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Closes any steel dialog a run left open, for example after a failed assert, then restores
    ''' the registry and clears the settings again. This keeps OpenDialog's Single check valid for
    ''' the next run.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies the open forms first, because disposing a form removes it from OpenForms
        ' while the loop would still be reading it.
        For Each f In Application.OpenForms.OfType(Of SelreZo.dlgCustomSteels).ToList()
            f.Dispose()
        Next
        ' Restores run in reverse order of recording.
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
        Try
            DeleteSetting("IronPROXT-CustomSteels")
        Catch
        End Try
    End Sub

    ''' <summary>The suite's key as the part's code names it (Mono keeps a key opened under another spelling apart).</summary>
    Private Shared Function CodeKey() As RegistryKey
        ' VB strings have no escape sequences, so this path holds doubled backslashes literally;
        ' the key is opened under that exact spelling every time. CreateSubKey creates the key
        ' when it is missing.
        Return Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
    End Function

    ''' <summary>Assembly1 with a 0.4 m square plate (its face Top at z 0.01), and the parts given (XML) beside it.</summary>
    Private Shared Function OpenScene(Optional ByVal strMore As String = "") As HostDoc
        ' A GUID in "N" format makes the temporary scene name unique, so parallel runs never share
        ' a file.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p003-" & Guid.NewGuid().ToString("N") & ".ics")
        ' Sizes are given in metres even though the page unit is mm; the Top face sits at z 0.01,
        ' the plate's height. strMore goes inside Assembly1 after the plate, so any extra parts
        ' are its siblings.
        File.WriteAllText(strFile, "<scene name=""Frame"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<element id=""2"" kind=""part"" name=""Plate""><component type=""sizebox""><var id=""length"" value=""0.4"" /><var id=""width"" value=""0.4"" /><var id=""height"" value=""0.01"" /></component>" &
            "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" /></element>" &
            strMore & "</element></scene>")
        ' The file is deleted as soon as the document is opened; the document is used from then on
        ' without it.
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    ''' <summary>
    ''' Writes every setting a drop reads. DropBehavior "2" builds the steel without opening the
    ''' dialog, both on a face and on empty space, as the runs below rely on. CreateJTAttach "1"
    ''' gives the steel its attachment connectors.
    ''' </summary>
    Private Shared Sub SaveDefaults(ByVal strGroup As String, ByVal strElement As String, ByVal strLength As String)
        SaveSetting("IronPROXT-CustomSteels", "Dialog", "DropBehavior", "2")
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Group", strGroup)
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Element", strElement)
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Length", strLength)
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Decimals", "3")
        SaveSetting("IronPROXT-CustomSteels", "Steels", "MaterialName", "S235JR")
        SaveSetting("IronPROXT-CustomSteels", "Steels", "CreateJTAttach", "1")
    End Sub

    ''' <summary>A profile dropped with the saved defaults on the plate's top face (at the point given).</summary>
    Private Shared Function DropWithDefaults(ByVal cDoc As HostDoc, ByVal strGroup As String, ByVal strElement As String, ByVal strLength As String, Optional ByVal dPoint As Double() = Nothing) As HostShape
        SaveDefaults(strGroup, strElement, strLength)
        ' The drop hits the plate's Top face. A point of Nothing leaves the hit point to the hook.
        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, "Plate", face:="Top", point:=dPoint))
        ' The new steel is taken as Assembly1's last child, so this relies on a drop on the plate
        ' appending the steel there.
        Return cDoc.FindByName("Assembly1").Children.Last()
    End Function

    Private Shared Function Prop(ByVal cShape As HostShape, ByVal strName As String) As String
        ' Single throws when the property is missing or appears twice, so every Prop call also
        ' checks that the property is unique.
        Return CStr(cShape.CustomProps.Single(Function(p) p.Name = strName).Value)
    End Function

    Private Shared Function Section(ByVal cShape As HostShape, ByVal strName As String) As HostShape
        ' A steel's profile sections are children named "_" plus the element name, for example
        ' "_HEA100".
        Return cShape.Children.Single(Function(c) c.Name = strName)
    End Function

    ''' <summary>A 0.4 m square plate 0.01 thick, its bottom at the height given.</summary>
    Private Shared Function Slab(ByVal iId As Integer, ByVal strName As String, ByVal dZ As Double) As String
        ' InvariantCulture writes z with a dot. Under a comma culture, 1.51 would otherwise become
        ' "1,51" in the XML.
        Return "<element id=""" & iId & """ kind=""part"" name=""" & strName & """><component type=""position""><var id=""z"" value=""" & dZ.ToString(Globalization.CultureInfo.InvariantCulture) & """ /></component>" &
            "<component type=""sizebox""><var id=""length"" value=""0.4"" /><var id=""width"" value=""0.4"" /><var id=""height"" value=""0.01"" /></component></element>"
    End Function

    Private Shared Function OpenDialog() As SelreZo.dlgCustomSteels
        ' Single checks that exactly one steel dialog is open; Dispose closing leftovers keeps
        ' this true from run to run.
        Return Application.OpenForms.OfType(Of SelreZo.dlgCustomSteels).Single()
    End Function

    <Fact>
    Public Sub ADropWithTheSavedDefaultsBuildsTheProfileOnTheFace()
        Dim cDoc As HostDoc = OpenScene()

        Dim cSteel As HostShape = DropWithDefaults(cDoc, "HEA", "HEA100", "1500")

        ' The group's templates (see the GetPartNumberAndDescription run) are "<C>-<L>" and "<N>
        ' <C> L=<L> <M>". With HEA, HEA100, 1500 and S235JR they give "HEA100-1500" and "HEA
        ' HEA100 L=1500 S235JR".
        Assert.Equal("HEA100-1500", cSteel.Name)
        Assert.Equal("HEA100-1500", cSteel.BOMPartNumber)
        Assert.Equal("HEA HEA100 L=1500 S235JR", cSteel.BOMDescription)
        Assert.Equal("S235JR", cSteel.MaterialName)
        Assert.Equal(7850, cSteel.Density)
        ' Size(2) is the section's length in metres: 1500 mm gives 1.5.
        Assert.Equal(1.5, Section(cSteel, "_HEA100").Size(2), 6)
        ' Element 14 of the global matrix is the z translation. The steel starts on the plate's
        ' top face at 0.01.
        Assert.Equal(0.01, cSteel.GlobalMatrix(14), 6)
        Assert.Equal("EN 10365", Prop(cSteel, "Standard"))
        Assert.Equal("HEA100", Prop(cSteel, "Measure"))
        ' CreateJTAttach "1" gives two items in the attachments set.
        Assert.Equal(2, cSteel.AttributeSets.Single(Function(a) a.Name = "IPROSteelC_Attachments").Items.Count)
        Assert.Equal("{C0CD8BB4-66E9-4B4E-ACEF-80F70EBCE132}", cSteel.Behaviour)
        ' The build gives the host its prompts back.
        Assert.False(cDoc.App.Main.SilentMode)
    End Sub

    <Fact>
    Public Sub TheDialogOfADropBuildsAPreviewAndOkKeepsItWithTheEntries()
        ' No DropBehavior is saved here (the constructor cleared the section), so this drop opens
        ' the dialog.
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Group", "Tubes")
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Element", "RHS60x40x4")
        Dim cDoc As HostDoc = OpenScene()

        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, "Plate", face:="Top"))
        Dim dlg As SelreZo.dlgCustomSteels = OpenDialog()
        ' A preview steel already sits beside the plate while the dialog is open: two children.
        Assert.Equal(2, cDoc.FindByName("Assembly1").Children.Count)
        dlg.txtLength.Text = "800"
        dlg.ComboMaterial.SelectedItem = "S355JR"
        ' The custom list filled to its last row and applied: the grid grows past the stored list,
        ' and OK still updates the steel.
        dlg.btnApply.PerformClick()
        ' Only empty name cells in rows 0 to 24 are filled, so rows loaded from the group's data
        ' keep their values. Row 24 becomes the Note24 property checked at the end.
        For i As Integer = 0 To 24
            If CStr(dlg.GridCustom.Rows(i).Cells(0).Value) = "" Then
                dlg.GridCustom.Rows(i).Cells(0).Value = "Note" & i
                dlg.GridCustom.Rows(i).Cells(1).Value = "n" & i
            End If
        Next
        dlg.btnApply.PerformClick()
        dlg.btnOk.PerformClick()

        ' OK closes the dialog and leaves no steel dialog open.
        Assert.Empty(Application.OpenForms.OfType(Of SelreZo.dlgCustomSteels))
        Dim cSteel As HostShape = cDoc.FindByName("Assembly1").Children.Last()
        Assert.Equal("RHS60x40x4-800", cSteel.BOMPartNumber)
        ' The Tubes group's description adds the cut angles, start then end: 0/0 with no cuts.
        Assert.Equal("Tube RHS60x40x4 L=800 S355JR cut 0/0", cSteel.BOMDescription)
        Assert.Equal(0.8, Section(cSteel, "_RHS60x40x4").Size(2), 6)
        Assert.Equal("S355JR", cSteel.MaterialName)
        ' OK writes the entered length back to the saved settings, ready for the next drop.
        Assert.Equal("800", GetSetting("IronPROXT-CustomSteels", "Steels", "Length", ""))
        Assert.Equal("n24", Prop(cSteel, "Note24"))
    End Sub

    <Fact>
    Public Sub CancellingTheDialogOfADropRemovesThePreview()
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Group", "HEA")
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Element", "HEA120")
        Dim cDoc As HostDoc = OpenScene()

        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, "Plate", face:="Top"))
        Assert.Equal(2, cDoc.FindByName("Assembly1").Children.Count)
        OpenDialog().btnCancel.PerformClick()

        ' Cancel removes the preview, leaving only the plate.
        Assert.Single(cDoc.FindByName("Assembly1").Children)
    End Sub

    <Fact>
    Public Sub ADoubleClickEditsTheProfileLengthAndStartCut()
        Dim cDoc As HostDoc = OpenScene()
        Dim cSteel As HostShape = DropWithDefaults(cDoc, "Tubes", "RHS60x40x4", "1000")

        Call New SelreZo.SelreZo().EditCustomSteel(cSteel)
        Dim dlg As SelreZo.dlgCustomSteels = OpenDialog()
        ' Editing loads the steel's current length, 1000, into the dialog.
        Assert.Equal("1000", dlg.txtLength.Text)
        dlg.txtLength.Text = "1200"
        ' Enabling the start section with 45 degrees shows up as "cut 45/0" in the description and
        ' as the Start cut angle property.
        dlg.ToggleStartSection.Checked = True
        dlg.txtAngleStart.Text = "45"
        dlg.btnOk.PerformClick()

        Assert.Equal("RHS60x40x4-1200", cSteel.BOMPartNumber)
        Assert.Equal("Tube RHS60x40x4 L=1200 S235JR cut 45/0", cSteel.BOMDescription)
        Assert.Equal(1.2, Section(cSteel, "_RHS60x40x4").Size(2), 6)
        Assert.Equal("45", Prop(cSteel, "Start cut angle"))

        ' A length typed with a decimal comma: 1200 becomes twelve hundred and a half.
        Call New SelreZo.SelreZo().EditCustomSteel(cSteel)
        dlg = OpenDialog()
        ' The decimal comma is read as a decimal separator: 1200,5 mm gives 1.2005 m.
        dlg.txtLength.Text = "1200,5"
        dlg.btnOk.PerformClick()

        Assert.Equal(1.2005, Section(cSteel, "_RHS60x40x4").Size(2), 6)
    End Sub

    <Fact>
    Public Sub ASizeboxEditOfTheSectionUpdatesLengthAndBOMData()
        Dim cDoc As HostDoc = OpenScene()
        Dim cSteel As HostShape = DropWithDefaults(cDoc, "HEA", "HEA100", "1500")
        ' Sizebox values are width, height and length in metres. Setting the length to 2.25 m
        ' directly on the section is what the update has to read back.
        Section(cSteel, "_HEA100").Size = {0.1, 0.096, 2.25}

        ' The update takes the length from the section: 2.25 m gives 2250 in the part number, the
        ' description and the Length property.
        Call New SelreZo.SelreZo().UpdateCustomSteel(cSteel)

        Assert.Equal("HEA100-2250", cSteel.BOMPartNumber)
        Assert.Equal("HEA HEA100 L=2250 S235JR", cSteel.BOMDescription)
        Assert.Equal("2250", Prop(cSteel, "Length"))
    End Sub

    <Fact>
    Public Sub TheSectionComboSwitchesTheActiveSection()
        Dim cDoc As HostDoc = OpenScene()
        Dim cSteel As HostShape = DropWithDefaults(cDoc, "Tubes", "RHS60x40x4", "1000")

        Call New SelreZo.SelreZo().EditCustomSteel(cSteel)
        Dim dlg As SelreZo.dlgCustomSteels = OpenDialog()
        ' Index 1 is the second section, _RHS40x60x4. OK suppresses the first, unsuppresses it,
        ' and gives it the steel's 1 m length.
        dlg.ComboIShapeActive.SelectedIndex = 1
        dlg.btnOk.PerformClick()

        Assert.True(Section(cSteel, "_RHS60x40x4").Suppressed)
        Assert.False(Section(cSteel, "_RHS40x60x4").Suppressed)
        Assert.Equal(1, Section(cSteel, "_RHS40x60x4").Size(2), 6)
    End Sub

    <Fact>
    Public Sub TheSectionComboAppliedToTheAssemblySwitchesEverySteelInIt()
        Dim cDoc As HostDoc = OpenScene()
        Dim cFirst As HostShape = DropWithDefaults(cDoc, "Tubes", "RHS60x40x4", "1000")
        Dim cSecond As HostShape = DropWithDefaults(cDoc, "Tubes", "RHS60x40x4", "2000")

        Call New SelreZo.SelreZo().EditCustomSteel(cFirst)
        Dim dlg As SelreZo.dlgCustomSteels = OpenDialog()
        ' Choosing "apply to assembly" before changing the combo makes the switch reach every
        ' steel in Assembly1. Each keeps its own length, so the second one's section is 2 m.
        dlg.tsApplyConfAss.PerformClick()
        dlg.ComboIShapeActive.SelectedIndex = 1
        dlg.btnOk.PerformClick()

        For Each cSteel In {cFirst, cSecond}
            Assert.True(Section(cSteel, "_RHS60x40x4").Suppressed)
            Assert.False(Section(cSteel, "_RHS40x60x4").Suppressed)
        Next
        Assert.Equal(2, Section(cSecond, "_RHS40x60x4").Size(2), 6)
        ' The apply-to-assembly choice is saved as a dialog setting.
        Assert.Equal("True", GetSetting("IronPROXT-CustomSteels", "Dialog", "ApplyConf2Ass", ""))
    End Sub

    <Fact>
    Public Sub TheSectionComboAppliedToTheSceneSwitchesTheSameProfileOutsideTheAssemblyToo()
        Dim cDoc As HostDoc = OpenScene()
        Dim cFirst As HostShape = DropWithDefaults(cDoc, "Tubes", "RHS60x40x4", "1000")
        SaveDefaults("HEA", "HEA100", "1000")
        ' A drop with no hit part and only a point lands on empty space. DropBehavior "2" from
        ' SaveDefaults builds it without a dialog.
        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, point:={1, 0, 0}))
        SaveDefaults("Tubes", "RHS60x40x4", "2000")
        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, point:={2, 0, 0}))
        ' Both steels are found by the names their part number template gives.
        Dim cOther As HostShape = cDoc.FindByName("HEA100-1000"), cOutside As HostShape = cDoc.FindByName("RHS60x40x4-2000")
        ' A drop on empty space puts the steel under the scene root, outside Assembly1.
        Assert.Same(cDoc.Root, cOutside.Parent)

        Call New SelreZo.SelreZo().EditCustomSteel(cFirst)
        Dim dlg As SelreZo.dlgCustomSteels = OpenDialog()
        dlg.tsApplyConfScene.PerformClick()
        dlg.ComboIShapeActive.SelectedIndex = 1
        dlg.btnOk.PerformClick()

        Assert.True(Section(cOutside, "_RHS60x40x4").Suppressed)
        Assert.False(Section(cOutside, "_RHS40x60x4").Suppressed)
        Assert.Equal(2, Section(cOutside, "_RHS40x60x4").Size(2), 6)
        ' The scene-wide switch reaches only steels of the same profile; the HEA100 keeps its
        ' section.
        Assert.False(Section(cOther, "_HEA100").Suppressed)
        Assert.Equal("True", GetSetting("IronPROXT-CustomSteels", "Dialog", "ApplyConf2Scene", ""))
    End Sub

    <Fact>
    Public Sub ADescriptionNameStaysTheNameAfterARegeneration()
        ' PartNameMode "1" names the part after the BOM description instead of the part number,
        ' and a regeneration keeps it that way.
        SaveSetting("IronPROXT-CustomSteels", "Steels", "PartNameMode", "1")
        Dim cDoc As HostDoc = OpenScene()
        Dim cSteel As HostShape = DropWithDefaults(cDoc, "HEA", "HEA100", "1500")
        Assert.Equal("HEA HEA100 L=1500 S235JR", cSteel.Name)
        ' The length goes from 1.5 m to 2 m, so the regenerated name reads L=2000.
        Section(cSteel, "_HEA100").Size = {0.1, 0.096, 2}

        Call New SelreZo.SelreZo().UpdateCustomSteel(cSteel)

        Assert.Equal("HEA HEA100 L=2000 S235JR", cSteel.Name)
    End Sub

    <Fact>
    Public Sub TheGroupCustomDataIsWrittenWhenTheCustomListIsFull()
        Dim cDoc As HostDoc = OpenScene()
        Dim cSteel As HostShape = DropWithDefaults(cDoc, "HEA", "HEA100", "1")
        ' SelreZo built on the steel, with four user custom entries assigned directly before the
        ' BOM data is written.
        Dim cEdit As New SelreZo.SelreZo(CObj(cSteel))
        cEdit.CustomData = Enumerable.Range(1, 4).Select(Function(i) New ICAOCommon.tCustomData With {.strTitle = "T" & i, .strValue = "V" & i}).ToArray()

        cEdit.setBOMInformations(cSteel)

        ' The user entries are written, and the group's own data file entries (Standard, Supplier)
        ' are written beside them.
        Assert.Equal("V4", Prop(cSteel, "T4"))
        Assert.Equal("EN 10365", Prop(cSteel, "Standard"))
        Assert.Equal("Any", Prop(cSteel, "Supplier"))
    End Sub

    <Fact>
    Public Sub TheBOMTemplatesOfAGroupApplyToItsProfilesOnly()
        Dim strPN As String = "none", strDescr As String = "none"

        ' The group match ignores case: "hea" finds the HEA templates. A group absent from the
        ' shipped BOM file returns False and leaves the ByRef outputs unchanged ("none").
        Assert.True(SelreZo.DataUtils.GetPartNumberAndDescription("hea", "HEA120", strPN, strDescr))
        Assert.Equal("<C>-<L>", strPN)
        Assert.Equal("<N> <C> L=<L> <M>", strDescr)
        strPN = "none"
        Assert.False(SelreZo.DataUtils.GetPartNumberAndDescription("IPE", "IPE100", strPN, strDescr))
        Assert.Equal("none", strPN)
        ' The default material comes from the group's row, S355JR for Tubes. The density comes
        ' from the named materials file.
        Assert.Equal("S355JR", SelreZo.DataUtils.GetDefaultMaterial("Tubes", "RHS60x40x4"))
        Assert.Equal(7.9, SelreZo.DataUtils.GetMaterialDensity(RepoRoot & "/DataFiles/Materials/CustomProfiles.dat", "AISI 304"), 6)

        ' A group whose part number template is left blank keeps its description and family file
        ' in their own columns.
        Dim strLib As String = Path.Combine(Path.GetTempPath(), "p003-" & Guid.NewGuid().ToString("N"))
        ' A temporary library whose only BOM line has an empty third field, the part number
        ' template. If a split dropped empty fields, the description and family file would move
        ' one column to the left.
        Directory.CreateDirectory(Path.Combine(strLib, "Profiles"))
        File.WriteAllText(Path.Combine(strLib, "Profiles", "GARSAVIKLib_BOM.ini"), "IPE;<DEFAULT>;;<N> <C>;IPE.dat;S235JR;CustomProfiles.dat" & vbCrLf)
        File.WriteAllText(Path.Combine(strLib, "Profiles", "IPE.dat"), "Standard=EN 10365" & vbCrLf)
        ' Repoints the library folder. Dispose's restore action from the constructor returns it to
        ' the value it had before the class was built.
        CodeKey().SetValue("MelneToDir", strLib & "/")
        ' Empty array passed ByRef for GetCustomDefined to fill from the family file.
        Dim tCustoms As ICAOCommon.tCustomData() = {}

        Assert.True(SelreZo.DataUtils.GetPartNumberAndDescription("IPE", "IPE100", strPN, strDescr))
        Assert.Equal("", strPN)
        Assert.Equal("<N> <C>", strDescr)
        Assert.True(SelreZo.DataUtils.GetCustomDefined("IPE", "IPE100", tCustoms, 0))
        Assert.Equal("EN 10365", tCustoms.Single(Function(t) t.strTitle = "Standard").strValue)
        Directory.Delete(strLib, True)
    End Sub

    <Fact>
    Public Sub TheLengthButtonMeasuresUpToTheNearestPartAheadOfTheSteel()
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Group", "HEA")
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Element", "HEA100")
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Length", "500")
        ' Roof's bottom is at 1.51 and Attic's at 2.51. The steel starts on the plate top at 0.01.
        Dim cDoc As HostDoc = OpenScene(Slab(3, "Roof", 1.51) & Slab(4, "Attic", 2.51))

        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, "Plate", face:="Top"))
        Dim dlg As SelreZo.dlgCustomSteels = OpenDialog()
        ' The nearest part ahead is Roof: 1.51 - 0.01 = 1.5 m, shown as "1500". The farther Attic
        ' is ignored.
        dlg.btnCalcLen.PerformClick()
        Assert.Equal("1500", dlg.txtLength.Text)
        dlg.btnOk.PerformClick()

        Assert.Equal(1.5, Section(cDoc.FindByName("Assembly1").Children.Last(), "_HEA100").Size(2), 6)
    End Sub

    <Fact>
    Public Sub WithNothingAheadTheLengthButtonKeepsTheLength()
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Group", "HEA")
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Element", "HEA100")
        SaveSetting("IronPROXT-CustomSteels", "Steels", "Length", "500")
        ' Floor lies below the plate, behind the steel's direction, so there is nothing ahead to
        ' measure to.
        Dim cDoc As HostDoc = OpenScene(Slab(3, "Floor", -1))

        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, "Plate", face:="Top"))
        Dim dlg As SelreZo.dlgCustomSteels = OpenDialog()
        dlg.btnCalcLen.PerformClick()

        Assert.Equal("500", dlg.txtLength.Text)
        ' Cancel removes the preview, so Dispose finds no dialog open.
        dlg.btnCancel.PerformClick()
    End Sub

    ''' <summary>A 2 m tube on the plate away from the origin (its end cut as given), then a drop with the saved defaults near its top end.</summary>
    Private Shared Function DropNearTheEnd(ByVal cDoc As HostDoc, ByVal dEndCut As Double, ByRef cPlacement As SelreZo.Placement) As HostShape
        ' A 2000 mm tube placed at (0.1, 0.1) on the plate top, so it runs from z 0.01 to 2.01.
        Dim cOld As HostShape = DropWithDefaults(cDoc, "Tubes", "RHS60x40x4", "2000", {0.1, 0.1, 0.01})
        Dim cOldSteel As New SelreZo.SelreZo(CObj(cOld))
        ' The end cut is set on a SelreZo built over the part, and UpdatePart rebuilds the part
        ' with it.
        cOldSteel.EndTaperAngle = dEndCut
        cOldSteel.EndTaperOrientation = 1
        cOldSteel.UpdatePart(cOld)
        cPlacement = New SelreZo.Placement
        ' The second drop hits the old steel 0.03 m below its top end, with an upward normal.
        ' cPlacement is returned ByRef so callers can read which connector was chosen.
        cPlacement.CreateCustomSteel(HostHook.Drop(cDoc, cOld.Name, point:={0, 0, 1.98}, normal:={0, 0, 1}))
        Return cOld
    End Function

    <Fact>
    Public Sub ADropNearTheEndOfASteelContinuesItFromItsEndConnector()
        Dim cDoc As HostDoc = OpenScene()
        Dim cPlacement As SelreZo.Placement = Nothing

        Dim cOld As HostShape = DropNearTheEnd(cDoc, 0, cPlacement)

        Dim cNew As HostShape = cDoc.FindByName("Assembly1").Children.Last()
        ' The drop builds a new steel; it does not edit the one that was hit.
        Assert.NotSame(cOld, cNew)
        Assert.Equal("IPROSteels_N", cPlacement.OverDropAttachPointName)
        ' The new tube continues from the end connector: 0.06 x 0.04 centred at (0.1, 0.1), from z
        ' 2.01 up 2 m to 4.01.
        Assert.Equal({0.07, 0.08, 2.01, 0.13, 0.12, 4.01}, cNew.BoundingBox().Select(Function(d) Math.Round(d, 6)))
    End Sub

    <Fact>
    Public Sub ADropAtAMitredEndTurnsTheNewSteelByTwiceTheCutWithTheCutsSwapped()
        Dim cDoc As HostDoc = OpenScene()
        Dim cPlacement As SelreZo.Placement = Nothing

        Call DropNearTheEnd(cDoc, 45, cPlacement)

        Dim cNew As HostShape = cDoc.FindByName("Assembly1").Children.Last()
        ' The old end cut of 45 becomes the new steel's start cut, and its end stays uncut: the
        ' cuts are swapped.
        Assert.Equal("45", Prop(cNew, "Start cut angle"))
        Assert.Equal("0", Prop(cNew, "End cut angle"))
        ' its axis (the third row of its rotation) lies across the old one's: a right angle
        Assert.Equal({0.0, -1.0, 0.0}, cNew.GlobalMatrix.Skip(8).Take(3).Select(Function(d) Math.Round(d, 6)))
    End Sub

    <Fact>
    Public Sub AtTheStartTheForwardButtonStepsToTheNewSteelsOwnSideConnector()
        Dim cDoc As HostDoc = OpenScene()
        ' A 2 m tube given a 45 degree start cut, so it has no side connectors at its start.
        Dim cOld As HostShape = DropWithDefaults(cDoc, "Tubes", "RHS60x40x4", "2000", {0.1, 0.1, 0.01})
        Dim cOldSteel As New SelreZo.SelreZo(CObj(cOld))
        cOldSteel.StartTaperAngle = 45
        cOldSteel.StartTaperOrientation = 1
        cOldSteel.UpdatePart(cOld)
        ' DropBehavior "0" opens the dialog for this drop near the old steel's start, with a
        ' downward normal.
        SaveSetting("IronPROXT-CustomSteels", "Dialog", "DropBehavior", "0")
        Dim cPlacement As New SelreZo.Placement
        cPlacement.CreateCustomSteel(HostHook.Drop(cDoc, cOld.Name, point:={0, 0, 0.02}, normal:={0, 0, -1}))
        Dim dlg As SelreZo.dlgCustomSteels = OpenDialog()
        ' The old steel's start cut leaves it no side connectors at its start; the new steel, made
        ' without the cut, has them.
        dlg.ToggleStartSection.Checked = False
        ' Apply builds the preview without the start cut, so it has its own side connectors. Its
        ' box is recorded to show that the step below moves it.
        dlg.btnApply.PerformClick()
        Dim cNew As HostShape = cDoc.FindByName("Assembly1").Children.Last()
        Dim dBox As Double() = cNew.BoundingBox()

        ' The forward button moves the landing to the new steel's side connector B1, which moves
        ' the preview.
        dlg.btnTop2.PerformClick()

        Assert.Equal("IPROSteels_N (B1)", cPlacement.LandingAttachPointName)
        Assert.NotEqual(dBox, cNew.BoundingBox())
        dlg.btnCancel.PerformClick()
    End Sub

    <Fact>
    Public Sub ASteelWithoutConnectorsRegeneratesToo()
        SaveDefaults("HEA", "HEA120", "1000")
        ' CreateJTAttach "0" builds the steel without connectors.
        SaveSetting("IronPROXT-CustomSteels", "Steels", "CreateJTAttach", "0")
        Dim cDoc As HostDoc = OpenScene()
        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, "Plate", face:="Top"))
        Dim cSteel As HostShape = cDoc.FindByName("Assembly1").Children.Last()
        Assert.Empty(cSteel.Connectors)
        Section(cSteel, "_HEA120").Size = {0.12, 0.114, 0.75}
        Dim nUpdates As Integer = cSteel.UpdateCount

        Call New SelreZo.SelreZo().UpdateCustomSteel(cSteel)

        Assert.Equal("HEA120-750", cSteel.BOMPartNumber)
        ' The regeneration still runs: 0.75 m gives 750, and the host's update count rises.
        Assert.True(cSteel.UpdateCount > nUpdates)
    End Sub

    <Fact>
    Public Sub WithDropBehaviourOneOnlyADropOnNothingOpensTheDialog()
        SaveDefaults("HEA", "HEA100", "1")
        ' DropBehavior "1": a drop on a part builds straight away, a drop on empty space opens the
        ' dialog.
        SaveSetting("IronPROXT-CustomSteels", "Dialog", "DropBehavior", "1")
        Dim cDoc As HostDoc = OpenScene()

        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, "Plate", face:="Top"))
        Assert.Empty(Application.OpenForms.OfType(Of SelreZo.dlgCustomSteels))
        Assert.Equal("HEA100-1", cDoc.FindByName("Assembly1").Children.Last().BOMPartNumber)

        Call New SelreZo.Placement().CreateCustomSteel(HostHook.Drop(cDoc, point:={0.5, 0, 0}))
        OpenDialog().btnOk.PerformClick()
        ' OK on the second dialog builds another steel with the same part number, so the name
        ' appears twice.
        Assert.Equal(2, cDoc.AllElements().Where(Function(e) e.Name = "HEA100-1").Count())
    End Sub

End Class
