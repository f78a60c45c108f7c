Imports System.IO
Imports ICStandIn
Imports Xunit
Imports interop.ICApiIronCAD

''' <summary>
''' 004 scene tools (LorraRia.ShapeUtils): each drop's licence check refuses (the stand-in), so the
''' runs start right behind it, on a scene of an assembly with a plate, a shaft and a sub-assembly.
''' </summary>
Public Class Part004Tests

    ''' <summary>
    ''' Element ids used by the runs below: Assembly1 1, Plate 2 (shapes Block 5 and Boss 6), Shaft
    ''' 3 (shape Cylinder 4, placed at x 0.05, z 0.01 m), Sub 7 (parts Pin 8 and Nut 9). The scene
    ''' holds four parts and one active configuration, Default.
    ''' </summary>
    Private Const SCENE As String =
        "<scene name=""Tools"" units=""mm""><configuration id=""1"" name=""Default"" default=""true"" active=""true"" />" &
        "<element id=""1"" kind=""assembly"" name=""Assembly1"">" &
        "<element id=""2"" kind=""part"" name=""Plate""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
        "<element id=""5"" kind=""shape"" name=""Block""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component></element>" &
        "<element id=""6"" kind=""shape"" name=""Boss""><component type=""position""><var id=""z"" value=""0.01"" /></component><component type=""sizebox""><var id=""length"" value=""0.02"" /><var id=""width"" value=""0.02"" /><var id=""height"" value=""0.02"" /></component></element></element>" &
        "<element id=""3"" kind=""part"" name=""Shaft""><component type=""position""><var id=""x"" value=""0.05"" /><var id=""z"" value=""0.01"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.02"" /><var id=""width"" value=""0.02"" /><var id=""height"" value=""0.08"" /></component>" &
        "<element id=""4"" kind=""shape"" name=""Cylinder""><component type=""sizebox""><var id=""length"" value=""0.02"" /><var id=""width"" value=""0.02"" /><var id=""height"" value=""0.08"" /></component></element></element>" &
        "<element id=""7"" kind=""assembly"" name=""Sub""><element id=""8"" kind=""part"" name=""Pin"" /><element id=""9"" kind=""part"" name=""Nut"" /></element>" &
        "</element></scene>"

    ''' <summary>The scene with a 0.1 m wire "Path" along X from the origin.</summary>
    Private Shared ReadOnly WIRE_SCENE As String = SCENE.Replace("<element id=""7"" kind=""assembly""", "<element id=""12"" kind=""wire"" name=""Path""><edge id=""13"" name=""Leg"" geometry=""line"" point=""0,0,0"" end=""0.1,0,0"" /></element><element id=""7"" kind=""assembly""")

    ''' <summary>
    ''' Same temporary-file pattern as elsewhere: a unique name, opened, then deleted while the
    ''' document stays in use.
    ''' </summary>
    Private Shared Function OpenScene(Optional ByVal strXml As String = SCENE) As HostDoc
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p004-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, strXml)
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    Private Shared Sub SelectNames(ByVal cDoc As HostDoc, ParamArray strNames() As String)
        ' The selection is cleared first, so it holds exactly the names given, in that order.
        cDoc.Selection.Clear()
        For Each strName As String In strNames
            cDoc.Selection.Add(cDoc.FindByName(strName))
        Next
    End Sub

    Private Shared Function AppOf(ByVal objHook As Object) As IZBaseApp
        ' Late-bound call on an Object: application and ZIronCADApp are resolved at run time.
        Return objHook.application.ZIronCADApp
    End Function

    <Fact>
    Public Sub CountingPartsCountsThePartsOfEveryAssembly()
        Dim objHook As Object = HostHook.Drop(OpenScene(), "Plate")
        Dim texts = Messages(Sub() Call New LorraRia.ShapeUtils().CountPartsOfScene(objHook, AppOf(objHook)))
        ' The four parts are Plate, Shaft, Pin and Nut; the Sub assembly's parts count, and
        ' assemblies themselves do not.
        Assert.Equal({"The scene holds 4 parts."}, texts)
    End Sub

    Private Shared Function Shape(ByVal cDoc As HostDoc, ByVal strName As String) As HostShape
        Return cDoc.FindByName(strName)
    End Function

    <Fact>
    Public Sub SmoothnessGoesOnTheSelectedPartsAndTheirAssemblies()
        Dim cDoc As HostDoc = OpenScene()
        SelectNames(cDoc, "Plate", "Sub")
        Dim objHook As Object = HostHook.Drop(cDoc)
        ' WhenShown is armed before the call, so the modal smoothness dialog is answered when it
        ' opens (55, then OK).
        WhenShown(Of LorraRia.dlgSetSmoothness)(Sub(d)
                                                    d.txtSmoothness.Value = 55
                                                    d.btnOk.PerformClick()
                                                End Sub)
        Dim texts = Messages(Sub() Call New LorraRia.ShapeUtils().SetSmoothnessOfParts(objHook, AppOf(objHook)))
        ' Selecting Sub brings in its parts Pin and Nut, so three parts get 55. Shaft, not
        ' selected, keeps 0.
        Assert.Equal({"Smoothness set on 3 parts."}, texts)
        Assert.Equal({55, 0, 55, 55}, {"Plate", "Shaft", "Pin", "Nut"}.Select(Function(n) Shape(cDoc, n).FacetSmoothness).ToArray())
    End Sub

    <Fact>
    Public Sub BomLeftDropIncludesRightDropExcludesTheHitPartOrTheSelection()
        Dim cDoc As HostDoc = OpenScene()
        Dim texts = Messages(Sub() Call New LorraRia.ShapeUtils().SetIncludeInBOMOfDrop(HostHook.Drop(cDoc, "Shaft", right:=True)))
        ' A right drop on Shaft with nothing selected excludes only the hit part.
        Assert.Equal({"1 elements excluded from the BOM."}, texts)
        Assert.False(Shape(cDoc, "Shaft").IncludedInBOM)
        Assert.True(Shape(cDoc, "Plate").IncludedInBOM)

        SelectNames(cDoc, "Sub")
        texts = Messages(Sub() Call New LorraRia.ShapeUtils().SetIncludeInBOMOfDrop(HostHook.Drop(cDoc, "Plate", right:=True)))
        ' With Sub selected, the right drop works on the selection, not on the hit Plate: Sub, Pin
        ' and Nut make three elements.
        Assert.Equal({"3 elements excluded from the BOM."}, texts)
        Assert.False(Shape(cDoc, "Nut").IncludedInBOM)

        cDoc.Selection.Clear()
        texts = Messages(Sub() Call New LorraRia.ShapeUtils().SetIncludeInBOMOfDrop(HostHook.Drop(cDoc, "Shaft")))
        ' A left drop includes the hit part again.
        Assert.True(Shape(cDoc, "Shaft").IncludedInBOM)
    End Sub

    <Fact>
    Public Sub HideHidesTheHitPartAndARightDropWithoutHitUnhidesAll()
        Dim cDoc As HostDoc = OpenScene()
        ' A separate empty drop supplies the host application object; the first drop supplies the
        ' hit.
        Dim texts = Messages(Sub() Call New LorraRia.ShapeUtils().SetHiddenStateOfDrop(HostHook.Drop(cDoc, "Shaft"), AppOf(HostHook.Drop(cDoc))))
        Assert.Equal({"1 parts hidden."}, texts)
        Assert.True(Shape(cDoc, "Shaft").Hidden)
        Assert.False(Shape(cDoc, "Plate").Hidden)

        ' A right drop that hits nothing unhides everything.
        Messages(Sub() Call New LorraRia.ShapeUtils().SetHiddenStateOfDrop(HostHook.Drop(cDoc, right:=True), AppOf(HostHook.Drop(cDoc))))
        Assert.False(Shape(cDoc, "Shaft").Hidden)
    End Sub

    <Fact>
    Public Sub HideWithTheRightButtonHidesAllButTheSelection()
        Dim cDoc As HostDoc = OpenScene()
        SelectNames(cDoc, "Pin")
        ' A right drop with Pin selected hides every other part, nested ones included, and leaves
        ' the selection visible.
        Messages(Sub() Call New LorraRia.ShapeUtils().SetHiddenStateOfDrop(HostHook.Drop(cDoc, right:=True), AppOf(HostHook.Drop(cDoc))))
        Assert.False(Shape(cDoc, "Pin").Hidden)
        Assert.True(Shape(cDoc, "Plate").Hidden)
        Assert.True(Shape(cDoc, "Nut").Hidden)
    End Sub

    <Fact>
    Public Sub ResetSizeboxFitsThePartsBoxToItsShapes()
        Dim cDoc As HostDoc = OpenScene()
        Dim texts = Messages(Sub() Call New LorraRia.ShapeUtils().ResetSizeBoxes(HostHook.Drop(cDoc, "Plate"), AppOf(HostHook.Drop(cDoc))))
        Assert.Equal({"1 sizeboxes reset."}, texts)
        ' Block fills 0 to 0.01 and Boss 0.01 to 0.03, so the Plate's box height becomes 0.03.
        Assert.Equal(0.03, Shape(cDoc, "Plate").Size(2), 6)
    End Sub

    <Fact>
    Public Sub ConfigurationFromSelectionIsNamedAfterItAndKeepsTheSuppression()
        Dim cDoc As HostDoc = OpenScene()
        Shape(cDoc, "Nut").Suppressed = True
        SelectNames(cDoc, "Shaft")
        Dim objHook As Object = HostHook.Drop(cDoc)
        Dim cTools As New LorraRia.ShapeUtils()
        cTools.CreateConfigFromSelection(objHook, AppOf(objHook))
        cTools.CreateConfigFromSelection(objHook, AppOf(objHook))
        ' The configuration takes the selection's name; a second one with the same name gets "_1".
        Assert.Equal({"Default", "Shaft", "Shaft_1"}, cDoc.Configurations.Select(Function(c) c.Name).ToArray())
        ' The configuration suppresses everything not selected, Plate (2) and Sub (7), and keeps
        ' Nut (9), which was already suppressed. The scene's own suppression is left as it was.
        Assert.Equal({2, 7, 9}, cDoc.Configurations(1).SuppressedIds.OrderBy(Function(i) i).ToArray())
        Assert.True(Shape(cDoc, "Nut").Suppressed)
        Assert.False(Shape(cDoc, "Plate").Suppressed)
    End Sub

    <Fact>
    Public Sub ConfigurationResetReplacesTheOneOfTheSameName()
        Dim cDoc As HostDoc = OpenScene()
        SelectNames(cDoc, "Shaft")
        Dim objHook As Object = HostHook.Drop(cDoc)
        Dim cTools As New LorraRia.ShapeUtils()
        cTools.CreateConfigResettingExisting(objHook)
        ' The first reset run creates "Shaft" with Plate and Sub suppressed.
        Assert.Equal({2, 7}, cDoc.Configurations(1).SuppressedIds.OrderBy(Function(i) i).ToArray())
        Shape(cDoc, "Nut").Suppressed = True
        ' A second run replaces "Shaft" instead of adding "Shaft_1", and now takes in Nut's
        ' suppression; Default stays active.
        cTools.CreateConfigResettingExisting(objHook)
        Assert.Equal({"Default", "Shaft"}, cDoc.Configurations.Select(Function(c) c.Name).ToArray())
        Assert.Equal({2, 7, 9}, cDoc.Configurations(1).SuppressedIds.OrderBy(Function(i) i).ToArray())
        Assert.True(cDoc.Configurations(0).Active)
    End Sub

    <Fact>
    Public Sub RemoveAddOnTakesTheCodeGeneratorAndTheActivePartOffTheHitPart()
        Dim cDoc As HostDoc = OpenScene()
        Dim cShaft As HostShape = Shape(cDoc, "Shaft")
        cShaft.Extensions("IPROCodeGen.IPROCodeGenEDO") = New Object
        cShaft.Extensions("IPROActivePart.EDOMoveCopy") = New Object
        cShaft.AttributeSets.Add(New HostAttributeSet With {.Name = "IPROActivePart"})
        Dim texts = Messages(Sub() Call New LorraRia.ShapeUtils().RemoveAddOnOfDrop(HostHook.Drop(cDoc, "Shaft")))
        ' Each removed kind has its own count line, joined with an empty line between them and
        ' ending with a line break.
        Assert.Equal({"1 code-generated parts removed." & vbCrLf & vbCrLf & "1 active parts removed." & vbCrLf}, texts)
        Assert.Empty(cShaft.Extensions)
        Assert.Empty(cShaft.AttributeSets)
    End Sub

    <Fact>
    Public Sub NumberingHandsTheSelectionToTheNumberingDialog()
        Dim cDoc As HostDoc = OpenScene()
        SelectNames(cDoc, "Plate", "Sub")
        Dim objHook As Object = HostHook.Drop(cDoc)
        Dim cGiven As Object = Nothing
        WhenShown(Of TalreNia.dlgSetPartNumber)(Sub(d)
                                                    ' Reads the dialog's private field of type
                                                    ' IZElement() by reflection to see what the
                                                    ' numbering dialog was given, then closes it.
                                                    cGiven = d.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).First(Function(f) f.FieldType Is GetType(IZElement())).GetValue(d)
                                                    d.Close()
                                                End Sub)
        Call New LorraRia.ShapeUtils().SetNumberingOfSelection(objHook, AppOf(objHook))
        ' Empty slots in the handed array are skipped before the selected names are compared.
        Assert.Equal({"Plate", "Sub"}, CType(cGiven, IZElement()).Where(Function(e) e IsNot Nothing).Select(Function(e) e.Name).ToArray())
    End Sub

    ''' <summary>Runs the action with the preferences folder at a copy of the shipped Prefs.</summary>
    Private Shared Sub WithPrefs(ByVal act As Action(Of String))
        ' A temporary copy of the shipped Customs files, so saves such as Titles.dat never touch
        ' the repository's Prefs.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "p004prefs-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "Customs"))
        For Each f In Directory.GetFiles(Path.Combine(RepoRoot, "Prefs", "Customs"))
            File.Copy(f, Path.Combine(strDir, "Customs", Path.GetFileName(f)))
        Next
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            Dim objOld As Object = k.GetValue("PrefsDir")
            k.SetValue("PrefsDir", strDir)
            ' PrefsDir is restored and the copy is deleted in Finally, even when the action
            ' throws.
            Try
                act(strDir)
            Finally
                If objOld Is Nothing Then k.DeleteValue("PrefsDir", False) Else k.SetValue("PrefsDir", objOld)
                Directory.Delete(strDir, True)
            End Try
        End Using
    End Sub

    Private Shared Function PropsOf(ByVal cShape As HostShape) As String()
        ' Names are sorted so the comparisons do not depend on insertion order.
        Return cShape.CustomProps.Select(Function(p) p.Name).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Public Sub UpdatingCodeGeneratedPartsGivesThemTheDefaultCustomProperties()
        Dim cDoc As HostDoc = OpenScene()
        Shape(cDoc, "Shaft").Extensions("IPROCodeGen.IPROCodeGenEDO") = New Object
        Shape(cDoc, "Sub").Extensions("IPROCodeGen.IPROCodeGenEDO") = New Object
        Shape(cDoc, "Sub").BOMExpanded = True
        Dim objHook As Object = HostHook.Drop(cDoc)
        Dim texts As List(Of String) = Nothing
        WithPrefs(Sub(d) texts = Messages(Sub() Call New LorraRia.ShapeUtils().UpdateCodeGenPartsOfScene(objHook, objHook.application, AppOf(objHook))))
        ' Only the two code-generated elements are updated. Parts get Finish and assemblies get
        ' Project, from the Customs defaults; Plate gets nothing.
        Assert.Equal({"2 parts updated."}, texts)
        Assert.Equal({"Approved by", "Finish", "Supplier"}, PropsOf(Shape(cDoc, "Shaft")))
        Assert.Equal({"Approved by", "Project", "Supplier"}, PropsOf(Shape(cDoc, "Sub")))
        Assert.Empty(PropsOf(Shape(cDoc, "Plate")))

        ' With the right button every part and assembly gets them; a collapsed assembly counts as a part.
        Shape(cDoc, "Sub").BOMExpanded = False
        ' The right drop updates every part and assembly. Sub, now collapsed, is treated as a
        ' part, so it gains Finish beside the Project it already had.
        WithPrefs(Sub(d) texts = Messages(Sub() Call New LorraRia.ShapeUtils().UpdateCodeGenPartsOfScene(HostHook.Drop(cDoc, right:=True), objHook.application, AppOf(objHook))))
        Assert.Equal({"7 parts updated."}, texts)
        Assert.Equal({"Approved by", "Finish", "Supplier"}, PropsOf(Shape(cDoc, "Plate")))
        Assert.Equal({"Approved by", "Finish", "Project", "Supplier"}, PropsOf(Shape(cDoc, "Sub")))
    End Sub

    <Fact>
    Public Sub FormetalConversionFlagsSteelPartsAndSetsTheirKernel()
        Dim cDoc As HostDoc = OpenScene()
        For Each n In {"Plate", "Shaft"}
            Dim c = Shape(cDoc, n).AddComponent(34)
            ' Component 34 receives a material name at Variable(2, 1): Steel on Plate, Bronze on
            ' Shaft.
            c.Variable(2, 1).Value = If(n = "Plate", "Steel", "Bronze")
        Next
        Dim texts = Messages(Sub() Call New LorraRia.ShapeUtils().ConvertFormetalOfScene(HostHook.Drop(cDoc)))
        Assert.Equal({"Done !"}, texts)
        ' Only the steel part gets the flag 1 at Variable(1, 4). The bronze one stays unset, and
        ' If(..., 0) maps Nothing to 0.
        Assert.Equal(1, CInt(Shape(cDoc, "Plate").Component(34).Variable(1, 4).Value))
        Assert.Equal(0, CInt(If(Shape(cDoc, "Shaft").Component(34).Variable(1, 4).Value, 0)))
        ' The kernel type is set on every part, Nut included, which has no component 34.
        Assert.Equal(1, CInt(Shape(cDoc, "Shaft").KernelType))
        Assert.Equal(1, CInt(Shape(cDoc, "Nut").KernelType))
    End Sub

    <Fact>
    Public Sub JoinMakesOneAssemblyOfTheSelectedAssembliesParts()
        ' The replacements wrap Plate in a new assembly "Other" (id 10) and close it before Shaft.
        Dim cDoc As HostDoc = OpenScene(SCENE.Replace("<element id=""2"" kind=""part"" name=""Plate"">", "<element id=""10"" kind=""assembly"" name=""Other""><element id=""2"" kind=""part"" name=""Plate"">").Replace("<element id=""3"" kind=""part""", "</element><element id=""3"" kind=""part"""))
        SelectNames(cDoc, "Other", "Sub")
        Call New LorraRia.ShapeUtils().JoinSelectedShapes(HostHook.Drop(cDoc))
        Assert.Null(Shape(cDoc, "Other"))
        Assert.Null(Shape(cDoc, "Sub"))
        ' Both selected assemblies are removed, and one new assembly under Assembly1 holds their
        ' parts Plate, Pin and Nut.
        Dim cNew As HostShape = Shape(cDoc, "Assembly1").Children.Single(Function(c) c.Kind = "assembly")
        Assert.Equal({"Nut", "Pin", "Plate"}, cNew.Children.Select(Function(c) c.Name).OrderBy(Function(n) n).ToArray())

        ' A selected part beside the assembly is not joined, so it stays where it was.
        cDoc = OpenScene()
        ' Shaft is a part, not an assembly, so only Sub's contents are joined.
        SelectNames(cDoc, "Sub", "Shaft")
        Call New LorraRia.ShapeUtils().JoinSelectedShapes(HostHook.Drop(cDoc))
        Assert.Null(Shape(cDoc, "Sub"))
        Assert.Equal("Assembly1", Shape(cDoc, "Shaft").Parent.Name)
    End Sub

    <Fact>
    Public Sub SplitMovesTheSelectedShapesIntoANewPart()
        ' Boss is given type 4, the kind of shape the split takes.
        Dim cDoc As HostDoc = OpenScene(SCENE.Replace("kind=""shape"" name=""Boss""", "kind=""shape"" type=""4"" name=""Boss"""))
        SelectNames(cDoc, "Boss")
        Call New LorraRia.ShapeUtils().SplitSelectedShapes(HostHook.Drop(cDoc))
        ' Boss leaves Plate for a new part appended to Assembly1.
        Assert.Equal({"Block"}, Shape(cDoc, "Plate").Children.Select(Function(c) c.Name).ToArray())
        Dim cNew As HostShape = Shape(cDoc, "Assembly1").Children.Last()
        Assert.Equal("part", cNew.Kind)
        Assert.Equal({"Boss"}, cNew.Children.Select(Function(c) c.Name).ToArray())

        ' A selected feature of a type the split does not take stays in its part.
        cDoc = OpenScene(SCENE.Replace("kind=""shape"" name=""Boss""", "kind=""shape"" type=""4"" name=""Boss"""))
        ' Block has no type, so the split leaves it in Plate even though it is selected.
        SelectNames(cDoc, "Boss", "Block")
        Call New LorraRia.ShapeUtils().SplitSelectedShapes(HostHook.Drop(cDoc))
        Assert.Equal({"Block"}, Shape(cDoc, "Plate").Children.Select(Function(c) c.Name).ToArray())
        Assert.Equal({"Boss"}, Shape(cDoc, "Assembly1").Children.Last().Children.Select(Function(c) c.Name).ToArray())
    End Sub

    ''' <summary>The modeless dialog of that type the job left open.</summary>
    Private Shared Function OpenForm(Of T As Form)() As T
        ' Last picks the latest of that type when several are open.
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    <Fact>
    Public Sub VariablesDialogWritesTheGridIntoTheShapesVariableSet()
        Dim cDoc As HostDoc = OpenScene()
        SelectNames(cDoc, "Shaft")
        Call New LorraRia.ShapeUtils().SetVariablesOfSelection(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgVariables)()
        ' The variables grid opens with 401 rows.
        Assert.Equal(401, dlg.GridData.RowCount)
        dlg.GridData.Rows(3).Cells(1).Value = "Len"
        ' A value typed with a decimal comma is stored as 2.5. The grid's row 3 maps to index 3 of
        ' component 43: Variable(2, 3) holds the name and Variable(1, 3) the value.
        dlg.GridData.Rows(3).Cells(2).Value = "2,5"
        dlg.ToggleMirrored.Checked = True
        dlg.btnOk.PerformClick()
        Assert.True(dlg.IsDisposed)
        Dim cSet As HostComponent = Shape(cDoc, "Shaft").Component(43)
        Assert.Equal("Len", CStr(cSet.Variable(2, 3).Value))
        Assert.Equal(2.5, CDbl(cSet.Variable(1, 3).Value))
        ' The mirrored toggle sets Variable(9) of component 4 to 1.
        Assert.Equal(1, CInt(Shape(cDoc, "Shaft").Component(4).Variable(9).Value))
    End Sub

    <Fact>
    Public Sub VariablesDialogRemovesTheSetWhenTheGridIsEmptied()
        Dim cDoc As HostDoc = OpenScene()
        Shape(cDoc, "Shaft").AddComponent(43).Variable(1, 2).Value = 7
        SelectNames(cDoc, "Shaft")
        Call New LorraRia.ShapeUtils().SetVariablesOfSelection(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgVariables)()
        ' An existing value 7 at index 2 of component 43 is loaded into grid row 2.
        Assert.Equal(7, CInt(dlg.GridData.Rows(2).Cells(2).Value))
        dlg.GridData.Rows(2).Cells(2).Value = Nothing
        dlg.btnOk.PerformClick()
        ' Clearing the only value and pressing OK removes component 43 altogether.
        Assert.Null(Shape(cDoc, "Shaft").FindComponent(43))
    End Sub

    <Fact>
    Public Sub ProfileVariablesOpenTheProfileTableDialog()
        Dim cDoc As HostDoc = OpenScene()
        SelectNames(cDoc, "Shaft")
        Call New LorraRia.ShapeUtils().SetProfileVariablesOfSelection(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgProfileVariables)()
        ' The profile table grid has 101 rows. Row 0 maps to component 34's index 0: text at
        ' Variable(2, 0), number at Variable(1, 0).
        Assert.Equal(101, dlg.GridData.RowCount)
        dlg.GridData.Rows(0).Cells(1).Value = "Steel"
        dlg.GridData.Rows(0).Cells(2).Value = "40"
        dlg.btnOk.PerformClick()
        Assert.True(dlg.IsDisposed)
        Dim cTable As HostComponent = Shape(cDoc, "Shaft").Component(34)
        Assert.Equal("Steel", CStr(cTable.Variable(2, 0).Value))
        Assert.Equal(40, CDbl(cTable.Variable(1, 0).Value))
    End Sub

    <Fact>
    Public Sub ParametersDialogReadsAndWritesTheSelectedShapesParameters()
        ' Cylinder gets a component of type 17 and two parameters, listed in handle order: Len,
        ' then Dia.
        Dim cDoc As HostDoc = OpenScene(SCENE.Replace("<element id=""4"" kind=""shape"" name=""Cylinder"">", "<element id=""4"" kind=""shape"" name=""Cylinder""><component type=""17"" /><parameter handle=""1"" name=""Len"" value=""0.08"" /><parameter handle=""2"" name=""Dia"" value=""0.02"" />"))
        SelectNames(cDoc, "Cylinder")
        Call New LorraRia.ShapeUtils().SetParametersOfSelection(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgParams)()
        dlg.btnGetParams.PerformClick()
        Assert.Equal("Len", CStr(dlg.GridParams.Rows(0).Cells(0).Value))
        Assert.Equal("Dia", CStr(dlg.GridParams.Rows(1).Cells(0).Value))
        dlg.GridParams.Rows(1).Cells(1).Value = 0.03
        ' Set writes the parameter at once; the Cancel that follows only closes the dialog and
        ' leaves the value.
        dlg.btnSetParams.PerformClick()
        dlg.btnCancel.PerformClick()
        Assert.Equal(0.03, CDbl(Shape(cDoc, "Cylinder").Params.Single(Function(p) p.Name = "Dia").Value), 6)
    End Sub

    <Fact>
    Public Sub SuppressedManagerListsTheSuppressedPartsAndUnsuppressesTheChosenOne()
        Dim cDoc As HostDoc = OpenScene()
        Shape(cDoc, "Plate").Suppressed = True
        Shape(cDoc, "Nut").Suppressed = True
        Call New LorraRia.ShapeUtils().StartManageSuppressed(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgMgrSuppressed)()
        Dim cNodes = dlg.TreeSuppressed.Nodes(0).Nodes
        ' The suppressed parts appear under the first root node, in scene order.
        Assert.Equal({"Plate", "Nut"}, Enumerable.Range(0, cNodes.Count).Select(Function(i) cNodes(i).Text).ToArray())
        cNodes(1).Selected = True
        ' Only the selected node, Nut, is unsuppressed.
        dlg.btnUnSuppress.PerformClick()
        Assert.False(Shape(cDoc, "Nut").Suppressed)
        Assert.True(Shape(cDoc, "Plate").Suppressed)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub SuppressedManagerWithNothingSuppressedSaysSoAndCloses()
        Dim cDoc As HostDoc = OpenScene()
        Dim texts = Messages(Sub() Call New LorraRia.ShapeUtils().StartManageSuppressed(HostHook.Drop(cDoc)))
        Assert.Equal({"The scene holds no suppressed part."}, texts)
        ' With nothing suppressed, the dialog reports it and no manager window stays visible.
        Assert.Empty(Application.OpenForms.OfType(Of LorraRia.dlgMgrSuppressed)().Where(Function(f) f.Visible))
    End Sub

    <Fact>
    Public Sub ConfigurationByCustomPropertiesShowsThePartsWhoseValuesMatch()
        Dim cDoc As HostDoc = OpenScene()
        For Each kv In {({"Plate", "Acme"}), ({"Nut", "acme ltd"}), ({"Shaft", "Other"})}
            Shape(cDoc, kv(0)).CustomProps.Add(New HostProp With {.Name = "Supplier", .Value = kv(1)})
        Next
        Call New LorraRia.ShapeUtils().StartConfigUsingCustoms(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgConfigUsingCustoms)()
        ' "supp" and "ACME" match the Supplier values of Plate ("Acme") and Nut ("acme ltd")
        ' regardless of case and as part of a longer value; Shaft's "Other" does not match.
        dlg.GridSearch.Rows(0).Cells(1).Value = "supp"
        dlg.GridSearch.Rows(0).Cells(2).Value = "ACME"
        ' OK without a name reports the missing name in the status label and keeps the dialog
        ' open.
        dlg.btnOk.PerformClick()
        Assert.Equal("Enter a configuration name.", dlg.StatusLabel.Text)
        dlg.txtConfigName.Text = "Acme parts"
        dlg.btnOk.PerformClick()
        Assert.True(dlg.IsDisposed)
        Dim cConfig As HostConfig = cDoc.Configurations.Single(Function(c) c.Name = "Acme parts")
        ' The configuration suppresses the parts that do not match, Shaft (3) and Pin (8); the
        ' scene itself is left with nothing suppressed.
        Assert.Equal({3, 8}, cConfig.SuppressedIds.OrderBy(Function(i) i).ToArray())
        Assert.False(cDoc.AllElements().Any(Function(e) e.Suppressed))

        ' An OR condition that becomes the first row, when the row above it is removed, searches
        ' as that condition alone.
        Call New LorraRia.ShapeUtils().StartConfigUsingCustoms(HostHook.Drop(cDoc))
        dlg = OpenForm(Of LorraRia.dlgConfigUsingCustoms)()
        ' Adds a second condition row and makes it OR (index 1) before removing the first row, so
        ' the OR row moves up to first place.
        dlg.tsAddCondition.PerformClick()
        dlg.GridSearch.CurrentCell = dlg.GridSearch.Rows(1).Cells(0)
        dlg.ComboCondition.SelectedIndex = 1
        dlg.GridSearch.Rows(1).Cells(1).Value = "supp"
        dlg.GridSearch.Rows(1).Cells(2).Value = "ACME"
        dlg.GridSearch.CurrentCell = dlg.GridSearch.Rows(0).Cells(2)
        dlg.tsRemoveCondition.PerformClick()
        dlg.txtConfigName.Text = "Acme again"
        dlg.btnOk.PerformClick()
        cConfig = cDoc.Configurations.Single(Function(c) c.Name = "Acme again")
        ' Searching as that single condition gives the same result as the first configuration.
        Assert.Equal({3, 8}, cConfig.SuppressedIds.OrderBy(Function(i) i).ToArray())
    End Sub

    <Fact>
    Public Sub TitlesEditorKeepsTheFirstTitleWhenAnotherRowIsClicked()
        Call New LorraRia.ShapeUtils().StartConfigUsingCustoms(HostHook.Drop(OpenScene()))
        Dim dlg = OpenForm(Of LorraRia.dlgConfigUsingCustoms)()
        Dim strLines() As String = Nothing
        WithPrefs(Sub(d)
                      ' Answers the titles editor when selecting combo item 0 opens it: clicks row
                      ' 2, saves and closes.
                      WhenShown(Of LorraRia.dlgCustoms)(Sub(c)
                                                            c.GridData.CurrentCell = c.GridData.Rows(2).Cells(0)
                                                            c.tsBtnSave.PerformClick()
                                                            c.Close()
                                                        End Sub)
                      dlg.ComboCustomTitles.SelectedIndex = 0
                      ' The file is read inside WithPrefs, before the temporary copy is deleted.
                      strLines = File.ReadAllLines(Path.Combine(d, "Customs", "Titles.dat"))
                  End Sub)
        dlg.Close()
        Assert.Equal({"Norm", "Supplier", "Finish"}, strLines)
    End Sub

    ''' <summary>What the public drop sets before its licence check: the fields it keeps from the hook.</summary>
    Private Shared Function WithFields(Of T)(ByVal obj As T, ParamArray fields() As Object) As T
        ' Arguments come in name/value pairs, hence Step 2. A wrong field name makes GetField
        ' return Nothing, and SetValue then throws.
        For i As Integer = 0 To fields.Length - 1 Step 2
            GetType(T).GetField(CStr(fields(i)), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(obj, fields(i + 1))
        Next
        Return obj
    End Function

    Private Shared Function Hidden(ByVal cDoc As HostDoc) As String()
        ' Only hidden parts and assemblies count, sorted by name; shapes are left out.
        Return cDoc.AllElements().Where(Function(e) e.Hidden AndAlso (e.Kind = "part" OrElse e.Kind = "assembly")).Select(Function(e) e.Name).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Public Sub VisibilityLeftDropIsolatesTheHitPartAndAnEmptyDropStepsBack()
        Dim cDoc As HostDoc = OpenScene()
        Dim cVis = WithFields(New LorraRia.IPROSetVisibility(), "m_cIZBaseApp", AppOf(HostHook.Drop(cDoc)))
        cVis.SetVisibilityOfDrop(HostHook.Drop(cDoc, "Shaft"))
        ' A left drop on Shaft hides every other part and assembly except Assembly1, which
        ' contains Shaft, and selects Shaft.
        Assert.Equal({"Nut", "Pin", "Plate", "Sub"}, Hidden(cDoc))
        Assert.Equal({"Shaft"}, cDoc.Selection.Select(Function(e) e.Name).ToArray())
        ' With Alt the selection itself is hidden.
        Dim cAltHook As HostHook = HostHook.Drop(cDoc)
        cAltHook.AltPressed = True
        cVis.SetVisibilityOfDrop(cAltHook)
        Assert.Contains("Shaft", Hidden(cDoc))

        cDoc.Selection.Clear()
        ' An empty drop with nothing selected steps back one state: first to the isolation, then
        ' to nothing hidden.
        cVis.SetVisibilityOfDrop(HostHook.Drop(cDoc))
        Assert.Equal({"Nut", "Pin", "Plate", "Sub"}, Hidden(cDoc))
        cVis.SetVisibilityOfDrop(HostHook.Drop(cDoc))
        Assert.Equal(New String() {}, Hidden(cDoc))
    End Sub

    <Fact>
    Public Sub VisibilityStatesAreSavedAndAppliedFromTheList()
        Dim cDoc As HostDoc = OpenScene()
        Dim cVis = WithFields(New LorraRia.IPROSetVisibility(), "m_cIZBaseApp", AppOf(HostHook.Drop(cDoc)))
        Shape(cDoc, "Shaft").Hidden = True
        cVis.SetVisibilityOfDrop(HostHook.Drop(cDoc, right:=True))
        Dim dlg = OpenForm(Of LorraRia.dlgVisibilityList)()
        dlg.btnSaveNewState.PerformClick()
        ' Right drop opens the list; saving records the current visibility, with Shaft hidden, as
        ' "State 0".
        Assert.Equal({"State 0"}, dlg.LVStatusVisibility.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
        Shape(cDoc, "Shaft").Hidden = False
        dlg.LVStatusVisibility.Items(0).Selected = True
        ' A double-click is simulated by calling the ListView's protected OnMouseDoubleClick
        ' through reflection; it applies the selected state and hides Shaft again.
        GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg.LVStatusVisibility, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
        Assert.Equal({"Shaft"}, Hidden(cDoc))
        dlg.Close()
    End Sub

    ''' <summary>The scene with every part solid (1.0, as the transparency tool counts).</summary>
    Private Shared Function SolidScene() As HostDoc
        Dim cDoc As HostDoc = OpenScene()
        For Each n In {"Plate", "Shaft", "Pin", "Nut"}
            ' Transparency 1 counts as solid for this tool, and 0.3 as see-through.
            Shape(cDoc, n).Finish.Transparency = 1
        Next
        Return cDoc
    End Function

    Private Shared Function Transparencies(ByVal cDoc As HostDoc) As Double()
        Return {"Plate", "Shaft", "Pin", "Nut"}.Select(Function(n) Shape(cDoc, n).Finish.Transparency).ToArray()
    End Function

    <Fact>
    Public Sub TransparencyLeavesTheHitPartSolidAndAnEmptyDropRestoresAll()
        Dim cDoc As HostDoc = SolidScene()
        Shape(cDoc, "Nut").Finish.Transparency = 0.5
        Dim cTransp As New LorraRia.SetTransparency(AppOf(HostHook.Drop(cDoc)))
        cTransp.OnDragDropSetTransparencyState(HostHook.Drop(cDoc, "Shaft"))
        ' The hit part stays solid and the others go to 0.3, Nut's 0.5 included.
        Assert.Equal({0.3, 1, 0.3, 0.3}, Transparencies(cDoc))
        cDoc.Selection.Clear()
        cTransp.OnDragDropSetTransparencyState(HostHook.Drop(cDoc))
        ' The empty drop restores each part's own earlier value, Nut's 0.5 too, and leaves no
        ' attribute set in the scene.
        Assert.Equal({1, 1, 1, 0.5}, Transparencies(cDoc))
        Assert.Empty(cDoc.AllElements().SelectMany(Function(e) e.AttributeSets))
    End Sub

    <Fact>
    Public Sub TransparencyStatesAreSavedAndAppliedFromTheList()
        Dim cDoc As HostDoc = SolidScene()
        Dim cTransp As New LorraRia.SetTransparency(AppOf(HostHook.Drop(cDoc)))
        cTransp.OnDragDropSetTransparencyState(HostHook.Drop(cDoc, right:=True))
        Dim dlg = OpenForm(Of LorraRia.dlgTransparencyList)()
        ' Opening the list makes every part transparent; the selection is made solid and saved.
        Assert.Equal({0.3, 0.3, 0.3, 0.3}, Transparencies(cDoc))
        SelectNames(cDoc, "Pin")
        ' Pin, the selection, is set solid before the state is saved.
        dlg.btnSetSolid.PerformClick()
        dlg.btnSaveNewState.PerformClick()
        Assert.Equal({"State 0"}, dlg.LVStatusVisibility.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
        dlg.Close()
        cDoc.Selection.Clear()
        cTransp.OnDragDropSetTransparencyState(HostHook.Drop(cDoc))
        ' An empty drop after the list closes brings every part back to solid.
        Assert.Equal({1, 1, 1, 1}, Transparencies(cDoc))

        cTransp.OnDragDropSetTransparencyState(HostHook.Drop(cDoc, right:=True))
        dlg = OpenForm(Of LorraRia.dlgTransparencyList)()
        dlg.LVStatusVisibility.Items(0).Selected = True
        GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg.LVStatusVisibility, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
        ' Applying State 0 restores Pin solid and the rest at 0.3.
        Assert.Equal({0.3, 0.3, 1, 0.3}, Transparencies(cDoc))
        dlg.Close()
    End Sub

    <Fact>
    Public Sub CoordinatesOfAPickedPointGoIntoTheCoordinatesList()
        ' Adds a Top face to Plate; the pick below lands on Shaft.
        Dim cDoc As HostDoc = OpenScene(SCENE.Replace("<element id=""5"" kind=""shape"" name=""Block"">", "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" /><element id=""5"" kind=""shape"" name=""Block"">"))
        Dim objHook As Object = HostHook.Drop(cDoc, "Shaft", point:={0.005, 0.002, 0.08})
        ' Sets the private fields the public drop would have set from the hook.
        Dim cCoords = WithFields(New LorraRia.IPROSceneCoordinates(), "m_cIZApp", AppOf(objHook), "m_objPage", objHook.page, "m_objICAppl", objHook.application)
        cCoords.GetCoordinatesOfDrop(objHook)
        Dim dlg = OpenForm(Of LorraRia.dlgCoords)()
        Dim cRow = dlg.UltraDataSource.Rows(dlg.UltraDataSource.Rows.Count - 1)
        ' The local point is the pick point on the part, the global one the part's placement (x 50,
        ' z 10) plus it, both in the page's millimetres; the row names the part's path.
        Assert.Equal({5.0, 2, 80}, {"LX", "LY", "LZ"}.Select(Function(c) CDbl(cRow(c))).ToArray())
        Assert.Equal({55.0, 2, 90}, {"GX", "GY", "GZ"}.Select(Function(c) CDbl(cRow(c))).ToArray())
        Assert.Equal("Assembly1\Shaft", CStr(cRow("ELM")))
        cCoords.Terminate()
        dlg.Close()
    End Sub

    <Fact>
    Public Sub APickOnASphericalFaceGivesTheSpheresCentre()
        ' Page unit inches. Plate is placed at (0.1016, 0.0508) m, that is (4, 2) in. The sphere's
        ' centre (0.0508, 0.0254, 0.0127) m is (2, 1, 0.5) in.
        Dim cDoc As HostDoc = OpenScene(SCENE.Replace("units=""mm""", "units=""in""").Replace("<element id=""5"" kind=""shape"" name=""Block"">", "<component type=""position""><var id=""x"" value=""0.1016"" /><var id=""y"" value=""0.0508"" /></component><face id=""11"" name=""Ball"" geometry=""sphere"" point=""0.0508,0.0254,0.0127"" radius=""0.005"" /><element id=""5"" kind=""shape"" name=""Block"">"))
        ' The pick is on the sphere's top: 0.0177 is the centre's z plus the 0.005 radius. The
        ' centre, not the pick, goes into the list.
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Ball", point:={0.0508, 0.0254, 0.0177})
        Dim cCoords = WithFields(New LorraRia.IPROSceneCoordinates(), "m_cIZApp", AppOf(objHook), "m_objPage", objHook.page, "m_objICAppl", objHook.application)
        cCoords.GetCoordinatesOfDrop(objHook)
        Dim dlg = OpenForm(Of LorraRia.dlgCoords)()
        Dim cRow = dlg.UltraDataSource.Rows(dlg.UltraDataSource.Rows.Count - 1)
        ' The centre (metres in the smart API, the part's coordinates) in the page's inches, and
        ' through the plate's placement at (4, 2, 0) in.
        Assert.Equal({2.0, 1, 0.5, 6, 3, 0.5}, {"LX", "LY", "LZ", "GX", "GY", "GZ"}.Select(Function(c) CDbl(cRow(c))).ToArray())
        cCoords.Terminate()
        dlg.Close()
    End Sub

    <Fact>
    Public Sub PlacingAlongAWireCopiesTheSelectedPartAlongIt()
        ' The wire is placed at (0.1, 0.05) m and its leg runs 0.1 m along X.
        Dim cDoc As HostDoc = OpenScene(SCENE.Replace("<element id=""7"" kind=""assembly""", "<element id=""12"" kind=""wire"" name=""Path""><component type=""position""><var id=""x"" value=""0.1"" /><var id=""y"" value=""0.05"" /></component><edge id=""13"" name=""Leg"" geometry=""line"" point=""0,0,0"" end=""0.1,0,0"" /></element><element id=""7"" kind=""assembly"""))
        SelectNames(cDoc, "Pin", "Path")
        Call New LorraRia.ShapeUtils().PlaceElementAlongWire(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgShapeAlongWire)()
        dlg.txtNumber.Text = "3"
        ' With three copies and the distribution toggle on, the copies land at the start, the
        ' middle and the end: 0.1, 0.15 and 0.2.
        dlg.ToggleDistribution.Checked = True
        dlg.btnOk.PerformClick()
        ' The original Pin comes first in AllElements, so Skip(1) leaves the three copies.
        ' Elements 12 and 13 are their x and y translations.
        Dim cPins = cDoc.AllElements().Where(Function(e) e.Name = "Pin").ToList()
        Assert.Equal(4, cPins.Count)
        ' The three links sit at the start, the middle and the end of the 0.1 m wire placed at
        ' (0.1, 0.05) (the model's metres).
        Dim dX = cPins.Skip(1).Select(Function(e) e.PositionMatrix(12)).ToArray()
        Assert.Equal({0.1, 0.15, 0.2}, dX.Select(Function(d) Math.Round(d, 6)).ToArray())
        Assert.All(cPins.Skip(1), Sub(e) Assert.Equal(0.05, e.PositionMatrix(13), 6))
    End Sub

    <Fact>
    Public Sub ConfigurationsAreRefusedWhileASheetMetalPartIsUnfolded()
        Dim cDoc As HostDoc = OpenScene(SCENE.Replace("<element id=""7"" kind=""assembly""", "<element id=""12"" kind=""sheetmetal"" name=""Bracket"" /><element id=""7"" kind=""assembly"""))
        ' An unfolded sheet metal part blocks both configuration commands.
        Shape(cDoc, "Bracket").Folded = False
        SelectNames(cDoc, "Shaft")
        Dim objHook As Object = HostHook.Drop(cDoc)
        Call New LorraRia.ShapeUtils().CreateConfigFromSelection(objHook, AppOf(objHook))
        Call New LorraRia.ShapeUtils().CreateConfigResettingExisting(objHook)
        ' No configuration is added and nothing is suppressed.
        Assert.Equal({"Default"}, cDoc.Configurations.Select(Function(c) c.Name).ToArray())
        Assert.False(cDoc.AllElements().Any(Function(e) e.Suppressed))
    End Sub

    <Fact>
    Public Sub JoinWithTheRightButtonCopiesAndKeepsTheSources()
        Dim cDoc As HostDoc = OpenScene()
        SelectNames(cDoc, "Sub")
        ' A right drop copies: Sub stays, and a second assembly with its own Nut appears under
        ' Assembly1.
        Call New LorraRia.ShapeUtils().JoinSelectedShapes(HostHook.Drop(cDoc, right:=True))
        Assert.NotNull(Shape(cDoc, "Sub"))
        Assert.Equal(2, cDoc.AllElements().Count(Function(e) e.Kind = "assembly" AndAlso e.Parent IsNot Nothing AndAlso e.Parent.Name = "Assembly1"))
        Assert.Equal(2, cDoc.AllElements().Count(Function(e) e.Name = "Nut"))
    End Sub

    <Fact>
    Public Sub SplittingEveryShapeOfAPartDeletesTheEmptiedPartButACopyKeepsIt()
        ' Both of Plate's shapes are given type 4, so the split takes them all.
        Dim strXml As String = SCENE.Replace("kind=""shape"" name=""Boss""", "kind=""shape"" type=""4"" name=""Boss""").Replace("kind=""shape"" name=""Block""", "kind=""shape"" type=""4"" name=""Block""")
        Dim cDoc As HostDoc = OpenScene(strXml)
        SelectNames(cDoc, "Block", "Boss")
        ' A right drop copies both shapes and keeps Plate whole.
        Call New LorraRia.ShapeUtils().SplitSelectedShapes(HostHook.Drop(cDoc, right:=True))
        Assert.Equal({"Block", "Boss"}, Shape(cDoc, "Plate").Children.Select(Function(c) c.Name).ToArray())
        Assert.Equal(2, cDoc.AllElements().Count(Function(e) e.Name = "Boss"))

        cDoc = OpenScene(strXml)
        SelectNames(cDoc, "Block", "Boss")
        ' A left drop moves both shapes out; the emptied Plate is deleted.
        Call New LorraRia.ShapeUtils().SplitSelectedShapes(HostHook.Drop(cDoc))
        Assert.Null(Shape(cDoc, "Plate"))
        Assert.Equal({"Block", "Boss"}, Shape(cDoc, "Assembly1").Children.Last().Children.Select(Function(c) c.Name).ToArray())
    End Sub

    ''' <summary>Answers the next file dialog (Mono's form: its file name box, then its accept button).</summary>
    Private Shared Function AllControls(ByVal c As Control) As List(Of Control)
        ' Collects the control and all its descendants, depth first.
        Dim cList As New List(Of Control) From {c}
        For Each x As Control In c.Controls
            cList.AddRange(AllControls(x))
        Next
        Return cList
    End Function

    Private Shared Sub AnswerFileDialog(ByVal strTitle As String, ByVal strFile As String)
        ' The file dialog is modal, so a 50 ms timer, running on the UI thread while the dialog's
        ' message loop runs, finds it by title. It must be armed before the click that opens the
        ' dialog.
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If f.Text = strTitle AndAlso f.Visible Then
                                        ' The timer stops before anything else, so the dialog is
                                        ' answered only once.
                                        tm.Stop()
                                        tm.Dispose()
                                        Dim lstCtl = AllControls(f)
                                        ' The file name box is a plain ComboBox whose text has no
                                        ' "|" or "(", which tells it apart from the filter and
                                        ' folder lists.
                                        lstCtl.OfType(Of ComboBox)().First(Function(x) x.GetType() Is GetType(ComboBox) AndAlso Not x.Text.Contains("|") AndAlso Not x.Text.Contains("(")).Text = strFile
                                        lstCtl.OfType(Of Button)().First(Function(x) x.Text = "Save" OrElse x.Text = "Open").PerformClick()
                                        Return
                                    End If
                                Next
                            End Sub
        tm.Start()
    End Sub

    <Fact>
    Public Sub CoordinatesExportToDxfPointsAndToExcel()
        Dim cDoc As HostDoc = OpenScene()
        Dim objHook As Object = HostHook.Drop(cDoc, "Shaft", point:={0.005, 0.002, 0.08})
        Dim cCoords = WithFields(New LorraRia.IPROSceneCoordinates(), "m_cIZApp", AppOf(objHook), "m_objPage", objHook.page, "m_objICAppl", objHook.application)
        cCoords.GetCoordinatesOfDrop(objHook)
        ' A second pick on Plate adds a second row, so two points are exported.
        cCoords.GetCoordinatesOfDrop(HostHook.Drop(cDoc, "Plate", point:={0.01, 0.0, 0.01}))
        Dim dlg = OpenForm(Of LorraRia.dlgCoords)()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p004-" & Guid.NewGuid().ToString("N") & ".dxf")
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            Dim objOld As Object = k.GetValue("TemplateDir")
            ' Both exports read their templates from the repository's Templates folder. The old
            ' value comes back in Finally.
            k.SetValue("TemplateDir", Path.Combine(RepoRoot, "Templates"))
            Try
                AnswerFileDialog("IPROGetCoordinates - Select DXF file to save", strFile)
                dlg.tsExportTODXF.PerformClick()
                AnswerFileDialog("IPROGetCoordinates - Select XLS file to save", Path.ChangeExtension(strFile, ".xls"))
                dlg.tsExportTOExcel.PerformClick()
            Finally
                If objOld Is Nothing Then k.DeleteValue("TemplateDir", False) Else k.SetValue("TemplateDir", objOld)
            End Try
        End Using
        Dim strLines As String() = File.ReadAllLines(strFile)
        File.Delete(strFile)
        Dim cSheet = Infragistics.Documents.Excel.Workbook.Load(Path.ChangeExtension(strFile, ".xls")).Worksheets(0)
        File.Delete(Path.ChangeExtension(strFile, ".xls"))
        ' The first 6 rows and 10 columns of the sheet are enough to hold both element paths.
        Dim strCells = Enumerable.Range(0, 6).SelectMany(Function(r) Enumerable.Range(0, 10).Select(Function(k) CStr(cSheet.Rows(r).Cells(k).Value))).ToList()
        Assert.Contains("Assembly1\Shaft", strCells)
        Assert.Contains("Assembly1\Plate", strCells)
        ' Each of the two rows writes one POINT entity and one INTERSECTION line.
        Assert.Equal(2, strLines.Count(Function(l) l = "POINT"))
        Assert.Equal(2, strLines.Count(Function(l) l = "INTERSECTION"))
        Assert.Equal({"ENTITIES", "0", "POINT"}, strLines.Skip(3).Take(3).ToArray())
        Assert.Equal({"0", "ENDSEC", "0", "EOF"}, strLines.Skip(strLines.Length - 4).ToArray())
        cCoords.Terminate()
        dlg.Close()
    End Sub

    <Fact>
    Public Sub CoordinatesWithShiftListEverySelectedShape()
        Dim cDoc As HostDoc = OpenScene()
        SelectNames(cDoc, "Shaft", "Pin")
        ' Sub's Variable(1) of 20 and Pin's Variable(2) of 5.25 show up in Pin's global row as 20
        ' and 5.25.
        Shape(cDoc, "Sub").Component(4).Variable(1).Value = 20
        Shape(cDoc, "Pin").Component(4).Variable(2).Value = 5.25
        Dim cHook As HostHook = HostHook.Drop(cDoc, "Plate")
        ' With Shift held, every selected shape is listed instead of the hit Plate, in selection
        ' order.
        cHook.ShiftPressed = True
        Dim cCoords = WithFields(New LorraRia.IPROSceneCoordinates(), "m_cIZApp", AppOf(cHook), "m_objPage", cHook.Page, "m_objICAppl", cHook.Application)
        cCoords.GetCoordinatesOfDrop(cHook)
        Dim dlg = OpenForm(Of LorraRia.dlgCoords)()
        Dim n As Integer = dlg.UltraDataSource.Rows.Count
        Assert.Equal({"Assembly1\Shaft", "Assembly1\Sub\Pin"}, {n - 2, n - 1}.Select(Function(i) CStr(dlg.UltraDataSource.Rows(i)("ELM"))).ToArray())
        ' Global positions in the page's millimetres, through the sub-assembly's own position, to
        ' the host's dialog precision.
        Assert.Equal("50,0,10;20,5.25,0", String.Join(";", {n - 2, n - 1}.Select(Function(i) String.Join(",", {"GX", "GY", "GZ"}.Select(Function(c) CStr(dlg.UltraDataSource.Rows(i)(c)))))))
        cCoords.Terminate()
        dlg.Close()
    End Sub

    <Fact>
    Public Sub ClosingThePlacementDialogByItsCloseBoxRemovesThePreview()
        Dim cDoc As HostDoc = OpenScene(WIRE_SCENE)
        Dim iAssemblies As Integer = cDoc.AllElements().Count(Function(e) e.Kind = "assembly")
        SelectNames(cDoc, "Pin", "Path")
        Call New LorraRia.ShapeUtils().PlaceElementAlongWire(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgShapeAlongWire)()
        dlg.txtNumber.Text = "3"
        dlg.btnApply.PerformClick()
        ' Apply places three copies as a preview: four Pins.
        Assert.Equal(4, cDoc.AllElements().Count(Function(e) e.Name = "Pin"))
        dlg.Close()
        Assert.Equal(1, cDoc.AllElements().Count(Function(e) e.Name = "Pin"))
        ' The close box removes the copies and any assembly made for them.
        Assert.Equal(iAssemblies, cDoc.AllElements().Count(Function(e) e.Kind = "assembly"))
    End Sub

    <Fact>
    Public Sub ThePlacementDialogCancelsWithTheCountBoxCleared()
        Dim cDoc As HostDoc = OpenScene(WIRE_SCENE)
        SelectNames(cDoc, "Pin", "Path")
        Call New LorraRia.ShapeUtils().PlaceElementAlongWire(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgShapeAlongWire)()
        dlg.txtNumber.Text = "3"
        dlg.btnApply.PerformClick()
        dlg.Activate()
        dlg.txtNumber.Focus()
        ' The count box is emptied before Cancel, and the preview copies still go away.
        dlg.txtNumber.Text = ""
        dlg.btnCancel.PerformClick()
        Assert.True(dlg.IsDisposed)
        Assert.Equal(1, cDoc.AllElements().Count(Function(e) e.Name = "Pin"))
    End Sub

    <Fact>
    Public Sub OkWithoutACountKeepsTheIntelliShapeToPlace()
        Dim cDoc As HostDoc = OpenScene(WIRE_SCENE)
        SelectNames(cDoc, "Boss", "Path")
        Call New LorraRia.ShapeUtils().PlaceElementAlongWire(HostHook.Drop(cDoc))
        Dim dlg = OpenForm(Of LorraRia.dlgShapeAlongWire)()
        ' Boss is a shape to place. OK with no count closes the dialog and adds no copies.
        dlg.btnOk.PerformClick()
        Assert.True(dlg.IsDisposed)
        Assert.Equal(1, cDoc.AllElements().Count(Function(e) e.Name = "Boss"))
    End Sub

End Class
