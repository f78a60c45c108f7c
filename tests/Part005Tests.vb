Imports System.IO
Imports System.Reflection
Imports ICStandIn
Imports Xunit

''' <summary>
''' 005 active parts: a part whose catalogue table (attribute set "IPROActivePart") sets its
''' parameters, BOM fields and custom properties. The drop, double-click and Excel commands'
''' licence checks refuse (the stand-in), so the runs start right behind them.
''' </summary>
Public Class Part005Tests

    ''' <summary>A plate and a bolt whose table has three rows keyed by Length (30 matches row 1).</summary>
    Friend Const BoltScene As String = "<scene name=""Bolts"" units=""mm""><configuration id=""1"" name=""Default"" default=""true"" active=""true"" />" &
        "<element id=""1"" kind=""assembly"" name=""Assembly1"">" &
        "<element id=""2"" kind=""part"" name=""Plate""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
        "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" /></element>" &
        "<element id=""3"" kind=""part"" name=""Bolt""><component type=""position""><var id=""z"" value=""0.01"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.008"" /><var id=""width"" value=""0.008"" /><var id=""height"" value=""0.02"" /></component>" &
        "<component type=""addon""><var id=""classId"" value=""NorveNix.IPROActivePart"" t=""s"" /></component>" &
        "<component type=""17"" /><parameter handle=""1"" name=""Length"" value=""30"" notes=""key"" /><parameter handle=""2"" name=""Diameter"" value=""5"" />" &
        "<attributes name=""IPROActivePart"">" &
        "<attribute name=""IColumns"" value=""IColumns"" t=""s""><attributes name=""IColumns"">" &
        "<attribute name=""Columns"" value=""PartNumber;\PartNumber\;PartNumber|Description;\Description\;Description|Length;\Length\;Parameter|Diameter;\Diameter\;Parameter|Finish;\_CUSTOM_Finish\;Custom|"" t=""s"" />" &
        "<attribute name=""Positions"" value=""0|1|2|3|4|"" t=""s"" /></attributes></attribute>" &
        "<attribute name=""IRows"" value=""IRows"" t=""s""><attributes name=""IRows"">" &
        "<attribute name=""Row0"" value=""B-20|Bolt M8x20|20|8|Zinc|"" t=""s"" /><attribute name=""Row1"" value=""B-30|Bolt M8x30|30|8|Black|"" t=""s"" />" &
        "<attribute name=""Row2"" value=""B-40|Bolt M10x40|40|10|Zinc|"" t=""s"" /></attributes></attribute>" &
        "<attribute name=""UOM"" value=""0"" t=""i"" /></attributes></element></element></scene>"

    Friend Shared Function OpenScene(Optional ByVal strXml As String = BoltScene) As HostDoc
        ' Each call writes the scene to its own uniquely named temp file, so tests that open
        ' scenes at the same time never share a file. The file is deleted as soon as OpenDoc
        ' returns, so the opened document must not need it afterwards.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, strXml)
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    Private Shared Function CallPrivate(ByVal obj As Object, ByVal strName As String, ParamArray args As Object()) As Object
        ' Only non-public instance methods are looked up. GetMethod returns Nothing for an unknown
        ' name or a public method, and the Invoke on Nothing then throws instead of returning a
        ' value.
        Return obj.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    ''' <summary>An active part as the drop or double-click leaves it before its licence check: it keeps the host.</summary>
    Private Shared Function ActivePartOf(ByVal cDoc As HostDoc) As NorveNix.IPROActivePart
        Dim cPart As New NorveNix.IPROActivePart
        ' The private host field is set by reflection to the document's application. This is the
        ' only state the part gets here, so any member the tests call must work from that
        ' application alone.
        GetType(NorveNix.IPROActivePart).GetField("m_cIZBaseApp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cPart, cDoc.App)
        Return cPart
    End Function

    ''' <summary>The drop's work runs on its timer's first tick: the messages are pumped until the part is renamed.</summary>
    Private Shared Sub WaitForTheTimer(ByVal cBolt As HostShape)
        ' The loop stops as soon as the drop's tick has renamed the bolt away from "Bolt", or
        ' after 5 seconds. If the rename never happens, the test goes on and fails at its
        ' assertions rather than hanging.
        Dim t As DateTime = DateTime.Now
        Do While cBolt.Name = "Bolt" AndAlso (DateTime.Now - t).TotalSeconds < 5
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        ' The rename can come before the rest of the tick's work. About 200 ms more of pumping (20
        ' rounds of 10 ms) lets the remaining messages run before anything is asserted.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    Private Shared Function ParamOf(ByVal cShape As HostShape, ByVal strName As String) As Double
        ' First throws if the shape has no parameter of that name. The stored value is returned
        ' unconverted: an untyped parameter reads as written (8.0 in the mm scene), while the
        ' typed lengths of the inch scenes read in metres (0.008).
        Return CDbl(cShape.Params.First(Function(p) p.Name = strName).Value)
    End Function

    Private Shared Function CustomOf(ByVal cShape As HostShape, ByVal strName As String) As String
        ' A missing custom property gives Nothing instead of an exception, so an assertion on it
        ' fails with a clear value mismatch.
        Dim p As HostProp = cShape.CustomProps.FirstOrDefault(Function(x) x.Name = strName)
        Return If(p Is Nothing, Nothing, CStr(p.Value))
    End Function

    ''' <summary>The catalogue grid of the table editor (a private control).</summary>
    Private Shared Function GridOf(ByVal dlg As NorveNix.dlgSetData) As Infragistics.Win.UltraWinGrid.UltraGrid
        ' The grid is a non-public instance property, read by reflection and cast to the grid
        ' type.
        Return CType(GetType(NorveNix.dlgSetData).GetProperty("ultraGridData", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), Infragistics.Win.UltraWinGrid.UltraGrid)
    End Function

    Private Shared Function OpenForm(Of T As Form)() As T
        ' Returns the first open form of the type, or Nothing. The dialog tests rely on the edit
        ' command leaving its dialog open after the call returns.
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    <Fact>
    Public Sub DropWritesTheCatalogueRowOfTheKeyParameters()
        ' These settings persist between runs and tests, so each drop test sets the drop behaviour
        ' and naming mode it expects. Mode 0 is the one asserted below to rename the part to its
        ' part number.
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "2")
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", "0")
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        Dim cPart As NorveNix.IPROActivePart = ActivePartOf(cDoc)

        ' Length 30 is the key, so the drop is expected to pick Row1 (B-30|Bolt M8x30|30|8|Black)
        ' and copy every column: part number, description, Diameter 8 and the custom Finish.
        cPart.DropActivePart(cBolt, HostHook.Drop(cDoc, "Plate", face:="Top"))
        WaitForTheTimer(cBolt)

        Assert.Equal("B-30", cBolt.BOMPartNumber)
        Assert.Equal("Bolt M8x30", cBolt.BOMDescription)
        Assert.Equal("B-30", cBolt.Name)
        Assert.Equal(8.0, ParamOf(cBolt, "Diameter"))
        Assert.Equal("Black", CustomOf(cBolt, "Finish"))
        ' Besides the data, the drop is expected to attach the move/copy extension object to the
        ' part.
        Assert.Contains("IPROActivePart.EDOMoveCopy", cBolt.Extensions.Keys)
    End Sub

    <Fact>
    Public Sub AKeyValueNoRowHoldsLeavesThePartAndTheDescriptionModeNamesIt()
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "2")
        ' Mode 1 names the part after the row's description, so the same key (Length 30) yields
        ' the name "Bolt M8x30" rather than "B-30".
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", "1")
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        Dim cPart As NorveNix.IPROActivePart = ActivePartOf(cDoc)

        cPart.UpdateParamsUsingKey(cBolt)
        Assert.Equal("Bolt M8x30", cBolt.Name)

        ' No row has a length of 25 (the rows hold 20, 30 and 40). Blanking the part number first
        ' shows the update leaves the part untouched, because the blank is still there afterwards.
        cBolt.Params.First(Function(p) p.Name = "Length").Value = 25.0
        cBolt.BOMPartNumber = ""
        cPart.UpdateParamsUsingKey(cBolt)
        Assert.Equal("", cBolt.BOMPartNumber)
        ' The naming mode goes back to 0 so later tests see the default.
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", "0")
    End Sub

    <Fact>
    Public Sub DoubleClickEditsThePartWithTheRowPicked()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        ActivePartOf(cDoc).EditActivePart(cBolt)

        Dim dlg As NorveNix.dlgSelectData = OpenForm(Of NorveNix.dlgSelectData)()
        Assert.NotNull(dlg)
        ' The combo holds one entry more than the table's three rows. Index n therefore picks
        ' Row(n-1): index 3 is Row2, B-40 with Length 40 and Diameter 10.
        Assert.Equal(4, dlg.ComboCode.Items.Count)
        dlg.ComboCode.SelectedIndex = 3
        dlg.btnOK.PerformClick()

        Assert.Equal("B-40", cBolt.BOMPartNumber)
        Assert.Equal(40.0, ParamOf(cBolt, "Length"))
        Assert.Equal(10.0, ParamOf(cBolt, "Diameter"))
        ' In edit mode the part stays when the dialog closes.
        Assert.NotNull(cDoc.FindByName(cBolt.Name))

        ' Part-number mode 1: the part number typed in the dialog is the one written.
        ActivePartOf(cDoc).EditActivePart(cBolt)
        ' Index 2 picks Row1 (Length 30). In part-number mode 1 the typed "B-30-S" is written
        ' instead of the row's own "B-30".
        dlg = OpenForm(Of NorveNix.dlgSelectData)()
        dlg.ComboCode.SelectedIndex = 2
        dlg.ComboPNMode.SelectedIndex = 1
        dlg.txtPN.Text = "B-30-S"
        dlg.btnOK.PerformClick()
        Assert.Equal("B-30-S", cBolt.BOMPartNumber)
        Assert.Equal(30.0, ParamOf(cBolt, "Length"))
    End Sub

    <Fact>
    Public Sub TheAtCellOfTheRowPickedTakesTheValueTypedInIt()
        ' A fourth row whose length ("@") is typed in the dialog.
        Dim cDoc As HostDoc = OpenScene(BoltScene.Replace("</attributes></attribute><attribute name=""UOM""", "<attribute name=""Row3"" value=""B-X|Bolt M8|@|8|Zinc|"" t=""s"" /></attributes></attribute><attribute name=""UOM"""))
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        ActivePartOf(cDoc).EditActivePart(cBolt)
        Dim dlg As NorveNix.dlgSelectData = OpenForm(Of NorveNix.dlgSelectData)()
        ' Index 4 is Row3, following the offset of one seen in the combo above.
        dlg.ComboCode.SelectedIndex = 4

        ' Row 0 is the length, row 1 the diameter, fixed in every row.
        Dim cGrid As DataGridView = dlg.GridParams
        ' BeginEdit returning False shows the Diameter cell refuses edits, because its value is
        ' fixed in the row.
        cGrid.CurrentCell = cGrid.Rows(1).Cells(1)
        Assert.False(cGrid.BeginEdit(False))
        cGrid.CurrentCell = cGrid.Rows(0).Cells(1)
        ' The Length cell accepts an edit because the picked row holds "@" there. EndEdit commits
        ' 35 before OK reads the grid.
        Assert.True(cGrid.BeginEdit(False))
        cGrid.EditingControl.Text = "35"
        cGrid.EndEdit()
        dlg.btnOK.PerformClick()

        Assert.Equal("B-X", cBolt.BOMPartNumber)
        Assert.Equal(35.0, ParamOf(cBolt, "Length"))
    End Sub

    ''' <summary>The bolt scene in inches (a bolt of 30 x 5 mm), its table still in mm.</summary>
    Private Shared Function InchBoltScene() As String
        ' Three replacements make the inch scene. The units become "in"; Length 30 becomes 0.03
        ' and Diameter 5 becomes 0.005, both with the type attribute. In millimetres that is 30 x
        ' 5. Only the Diameter parameter ends in value="5" />, so no row cell is touched.
        Return BoltScene.Replace("units=""mm""", "units=""in""").Replace("value=""30"" notes", "value=""0.03"" type=""1"" notes").Replace("value=""5"" />", "value=""0.005"" type=""1"" />")
    End Function

    <Fact>
    Public Sub AnInchSceneMeetsItsMillimetreTableInTheTablesUnit()
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "2")
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", "0")
        ' The bolt's length parameters (metres in the file) read in inches; its table is in mm (UOM 0).
        Dim cDoc As HostDoc = OpenScene(InchBoltScene())
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        ' The table is in mm (UOM 0), so the bolt's 0.03 m must be compared as 30 to match Row1.
        ' The row's Diameter of 8 mm is then written back as 0.008 m.
        ActivePartOf(cDoc).DropActivePart(cBolt, HostHook.Drop(cDoc, "Plate", face:="Top"))
        WaitForTheTimer(cBolt)
        Assert.Equal("B-30", cBolt.BOMPartNumber)
        Assert.Equal(0.008, ParamOf(cBolt, "Diameter"), 9)

        ActivePartOf(cDoc).EditActivePart(cBolt)
        Dim dlg As NorveNix.dlgSelectData = OpenForm(Of NorveNix.dlgSelectData)()
        ' The dialog lists the part's parameters in the table's unit, 30 and 8, not in the scene's
        ' inches.
        Assert.Equal({"30", "8"}, dlg.GridParams.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)))
        ' About 300 ms of pumping lets the dialog's timer match the part against the rows before
        ' the combo is read.
        For i As Integer = 1 To 30
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
        ' The dialog's own match of the part against the rows (TimerUpdate).
        Assert.Equal("B-30", dlg.ComboCode.Text)
        ' Index 3 is Row2 (40 x 10 mm), written back as 0.04 m and 0.01 m. The tolerance of 9
        ' digits absorbs rounding in the unit conversion.
        dlg.ComboCode.SelectedIndex = 3
        dlg.btnOK.PerformClick()
        Assert.Equal(0.04, ParamOf(cBolt, "Length"), 9)
        Assert.Equal(0.01, ParamOf(cBolt, "Diameter"), 9)
    End Sub

    <Fact>
    Public Sub AnActiveAssemblyInAnInchSceneGivesItsChildTheRowOfItsMillimetreTable()
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", "0")
        ' Assembly1 gets a table of its own (one row, no parameter); the bolt, 30 x 8 mm, keeps its own.
        Dim cDoc As HostDoc = OpenScene(InchBoltScene().Replace("value=""0.005"" type", "value=""0.008"" type").Replace("name=""Assembly1"">", "name=""Assembly1""><component type=""addon""><var id=""classId"" value=""NorveNix.IPROActivePart"" t=""s"" /></component>" &
            "<attributes name=""IPROActivePart""><attribute name=""IColumns"" value=""IColumns"" t=""s""><attributes name=""IColumns""><attribute name=""Columns"" value=""PartNumber;\PartNumber\;PartNumber|"" t=""s"" />" &
            "<attribute name=""Positions"" value=""0|"" t=""s"" /></attributes></attribute><attribute name=""IRows"" value=""IRows"" t=""s""><attributes name=""IRows""><attribute name=""Row0"" value=""A-1|"" t=""s"" /></attributes></attribute>" &
            "<attribute name=""UOM"" value=""0"" t=""i"" /></attributes>"))
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        ' The assembly's row matches at once (TimerUpdate), and its Apply takes each child to its own row.
        ActivePartOf(cDoc).EditActivePart(cDoc.FindByName("Assembly1"))
        ' Waiting on the bolt's rename shows that applying the assembly's row has reached the
        ' child. The child then takes its own Row1, including the custom Finish.
        WaitForTheTimer(cBolt)
        OpenForm(Of NorveNix.dlgSelectData)().Close()
        Assert.Equal("B-30", cBolt.BOMPartNumber)
        Assert.Equal("Black", CustomOf(cBolt, "Finish"))
    End Sub

    ''' <summary>A material picked in the open drop-down of a dialog's material box: file node, then material.</summary>
    Private Shared Sub PickMaterial(ByVal txtMaterial As Infragistics.Win.UltraWinEditors.UltraTextEditor, ByVal cTree As Infragistics.Win.UltraWinTree.UltraTree, ByVal strFile As String, ByVal strName As String)
        ' The first right-hand button of the material box is a drop-down. Opening it is what fills
        ' and shows the material tree before a node is picked.
        CType(txtMaterial.ButtonsRight(0), Infragistics.Win.UltraWinEditors.DropDownEditorButton).DropDown()
        ' Single throws unless exactly one node has the text, so a duplicate or missing file or
        ' material fails the test at once.
        Dim cFile = cTree.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().Single(Function(n) n.Text = strFile)
        cFile.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().Single(Function(n) n.Text = strName).Selected = True
    End Sub

    <Fact>
    Public Sub AMaterialPickedForAnAssemblyGivesItsPartsTheMaterialsDensity()
        ' The material files give kg/dm3 (CustomProfiles: S235JR and S355JR, 7.85); the parts take kg/m3.
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        ActivePartOf(cDoc).EditActivePart(cDoc.FindByName("Assembly1"))
        Dim dlg As NorveNix.dlgSelectData = OpenForm(Of NorveNix.dlgSelectData)()
        Try
            PickMaterial(dlg.txtMaterial, dlg.TreeMaterial, "CustomProfiles", "S235JR")
        Finally
            ' The dialog is closed in Finally so a failed pick leaves no open form for OpenForm to
            ' find in a later test.
            dlg.Close()
        End Try
        Assert.Equal("S235JR", cBolt.MaterialName)
        Assert.Equal(7850.0, cBolt.Density, 6)

        ' The table editor's pick likewise.
        Dim dlgSet As New NorveNix.dlgSetData
        ' The tests read the filled grid right after Show, so Shape has to be assigned first.
        dlgSet.Shape = cDoc.FindByName("Assembly1")
        dlgSet.Show()
        Try
            PickMaterial(dlgSet.txtMaterial, dlgSet.TreeMaterial, "CustomProfiles", "S355JR")
        Finally
            dlgSet.Dispose()
        End Try
        Assert.Equal("S355JR", cBolt.MaterialName)
        Assert.Equal(7850.0, cBolt.Density, 6)
    End Sub

    <Fact>
    Public Sub ACodeColumnOfAParameterMarksTheRowOfThePartsValueInTheTablesUnit()
        ' Length (30 mm) is the table's first column, the one ComboCode lists; a diameter of 5 mm fits no row.
        Dim strScene As String = InchBoltScene().Replace("Length;\Length\;Parameter|", "").Replace("value=""PartNumber;", "value=""Length;\Length\;Parameter|PartNumber;")
        ' The regex moves each row's third cell to the front so the rows follow the new column
        ' order. For example, value="B-20|Bolt M8x20|20| becomes value="20|B-20|Bolt M8x20|.
        Dim cDoc As HostDoc = OpenScene(Text.RegularExpressions.Regex.Replace(strScene, "value=""(B-\d+\|[^|]*)\|(\d+)\|", "value=""$2|$1|"))
        ActivePartOf(cDoc).EditActivePart(cDoc.FindByName("Bolt"))
        Dim dlg As NorveNix.dlgSelectData = OpenForm(Of NorveNix.dlgSelectData)()
        Try
            ' About 300 ms of pumping lets the dialog's timer try its match before the state is
            ' read.
            For i As Integer = 1 To 30
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Next
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = GetType(NorveNix.dlgSelectData).GetProperty("ultraGridData", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
            ' No row fits (TimerUpdate), and the row of the part's code stays marked in the table.
            Assert.Equal("", dlg.ComboCode.Text)
            ' The selected row has index 1, the row holding 30. It is marked by the part's length
            ' alone, even though the diameter of 5 mm leaves the combo empty.
            Assert.Equal(1, grid.Selected.Rows(0).Index)
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ANewTableInAnInchSceneStartsWithThePartsValuesInMillimetres()
        Dim cDoc As HostDoc = OpenScene(InchBoltScene())
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        ' With every attribute set cleared, the bolt has no table, and the editor has to build one
        ' from the parameters.
        cBolt.AttributeSets.Clear()
        Dim dlg As New NorveNix.dlgSetData
        dlg.Shape = cBolt
        dlg.Show()
        Try
            Dim oDS As Infragistics.Win.UltraWinDataSource.UltraDataSource = GridOf(dlg).DataSource
            Assert.Equal(0, dlg.ComboUOM.SelectedIndex)
            ' The first row starts with the part's own values converted to mm: 0.03 m gives "30"
            ' and 0.005 m gives "5", with the unit combo at index 0.
            Assert.Equal({"30", "5"}, {CStr(oDS.Rows(0).GetCellValue("\Length\")), CStr(oDS.Rows(0).GetCellValue("\Diameter\"))})
        Finally
            dlg.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheTableEditorWritesColumnsAndRowsTheDropReadsBack()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        Dim dlg As New NorveNix.dlgSetData
        dlg.Shape = cBolt
        dlg.Show()
        Try
            Assert.Equal(3, GridOf(dlg).Rows.Count)
            ' Adding a custom column returns True the first time. A second column of the same name
            ' is refused with False.
            Assert.True(dlg.AddCustomColumn("Coating"))
            Assert.False(dlg.AddCustomColumn("Coating"))
            ' The row is inserted after the third row, so it is the fourth row in the data source,
            ' at index 3.
            dlg.InsertRow(GridOf(dlg).Rows(2))
            Dim oDS As Infragistics.Win.UltraWinDataSource.UltraDataSource = GridOf(dlg).DataSource
            Dim oRow = oDS.Rows(3)
            oRow.SetCellValue("\PartNumber\", "B-50")
            oRow.SetCellValue("\Description\", "Bolt M12x50")
            oRow.SetCellValue("\Length\", "50")
            oRow.SetCellValue("\Diameter\", "12")
            oRow.SetCellValue("\_CUSTOM_Coating\", "Wax")
            ' OK writes the grid back into the bolt's attribute sets, and these are read directly
            ' below.
            dlg.btnOk.PerformClick()
        Finally
            dlg.Dispose()
        End Try

        Dim cSet As HostAttributeSet = cBolt.AttributeSets.First(Function(a) a.Name = "IPROActivePart")
        Dim cRows As HostAttributeSet = cSet.Items.First(Function(a) a.Name = "IRows").SubSet
        Assert.Equal(4, cRows.Items.Count)
        ' Cells are joined with "|" in column order, with a trailing "|". The new row has no
        ' Finish, so an empty cell sits between 12 and the appended Coating value "Wax".
        Assert.Equal("B-50|Bolt M12x50|50|12||Wax|", CStr(cRows.Items(3).Value))
        Assert.Contains("Coating;\_CUSTOM_Coating\;Custom|", CStr(cSet.Items.First(Function(a) a.Name = "IColumns").SubSet.Items(0).Value))

        ' The drop now finds the new row by its key.
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", "0")
        ' Length 50 now matches only the new row, so the key update is expected to bring in its
        ' part number and its custom Coating.
        cBolt.Params.First(Function(p) p.Name = "Length").Value = 50.0
        ActivePartOf(cDoc).UpdateParamsUsingKey(cBolt)
        Assert.Equal("B-50", cBolt.BOMPartNumber)
        Assert.Equal("Wax", CustomOf(cBolt, "Coating"))
    End Sub

    <Fact>
    Public Sub UndoTakesACellEditBackAndRedoMakesItAgain()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As New NorveNix.dlgSetData
        dlg.Shape = cDoc.FindByName("Bolt")
        dlg.Show()
        Try
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = GridOf(dlg)
            Dim oDS As Infragistics.Win.UltraWinDataSource.UltraDataSource = grid.DataSource
            ' The third row is Row2, whose Length is 40 before the edit. Leaving edit mode commits
            ' 35 to the data source.
            grid.ActiveCell = grid.Rows(2).Cells("\Length\")
            grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            grid.EditingControl.Text = "35"
            grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
            Assert.Equal("35", CStr(oDS.Rows(2).GetCellValue("\Length\")))

            ' Undo restores the committed value 40, and redo puts the 35 back, each read from the
            ' data source.
            dlg.UndoToolStripMenuItem.PerformClick()
            Assert.Equal("40", CStr(oDS.Rows(2).GetCellValue("\Length\")))
            dlg.RedoToolStripMenuItem.PerformClick()
            Assert.Equal("35", CStr(oDS.Rows(2).GetCellValue("\Length\")))
        Finally
            dlg.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub APartWithoutTableStartsWithItsParametersAndKeepsAtLeastOneRow()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        cBolt.AttributeSets.Clear()
        Dim dlg As New NorveNix.dlgSetData
        dlg.Shape = cBolt
        dlg.Show()
        Try
            Dim oDS As Infragistics.Win.UltraWinDataSource.UltraDataSource = GridOf(dlg).DataSource
            ' A part without a table gets the part number and description columns, followed by one
            ' column per parameter in parameter order. Each column key is wrapped in backslashes.
            Assert.Equal({"\PartNumber\", "\Description\", "\Length\", "\Diameter\"}, Enumerable.Range(0, oDS.Band.Columns.Count).Select(Function(i) oDS.Band.Columns(i).Key).ToArray())
            Assert.Single(GridOf(dlg).Rows)
            Assert.Equal("30", CStr(oDS.Rows(0).GetCellValue("\Length\")))
            ' Deleting the only row still leaves one row; the table never becomes empty.
            dlg.DeleteRow(GridOf(dlg).Rows(0))
            Assert.Single(GridOf(dlg).Rows)
            ' Parameter columns of existing parameters stay; custom ones go.
            Assert.False(dlg.RemoveColumn(GridOf(dlg).DisplayLayout.Bands(0).Columns("\Length\")))
            dlg.AddCustomColumn("Note")
            Assert.True(dlg.RemoveColumn(GridOf(dlg).DisplayLayout.Bands(0).Columns("\_CUSTOM_Note\")))
        Finally
            dlg.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheTableIsImportedFromACsvFileByItsCaptions()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As New NorveNix.dlgSetData
        dlg.Shape = cDoc.FindByName("Bolt")
        dlg.Show()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N") & ".csv")
        Try
            ' The header captions pick the columns. "Part number" maps to \PartNumber\ and
            ' "Length" to \Length\. "Grade" matches no column and becomes the custom column
            ' \_CUSTOM_Grade\.
            File.WriteAllLines(strFile, {"Part number,Length,Diameter,Grade", "C-1,12,4,8.8", "C-2,16,4,10.9"})
            Assert.True(dlg.ImportCSVFile(GridOf(dlg), strFile))
            Dim oDS As Infragistics.Win.UltraWinDataSource.UltraDataSource = GridOf(dlg).DataSource
            ' The two imported rows replace the three existing ones instead of being added to
            ' them.
            Assert.Equal(2, oDS.Rows.Count)
            Assert.Equal("C-2", CStr(oDS.Rows(1).GetCellValue("\PartNumber\")))
            Assert.Equal("16", CStr(oDS.Rows(1).GetCellValue("\Length\")))
            Assert.Equal("10.9", CStr(oDS.Rows(1).GetCellValue("\_CUSTOM_Grade\")))
        Finally
            File.Delete(strFile)
            dlg.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub SettingsKeepTheDropBehaviour()
        ' The setting starts at "0" so that picking index 1 shows up as a change in what is saved.
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "0")
        Dim dlg As New NorveNix.dlgSettings
        dlg.Show()
        dlg.ComboDropBehavior.SelectedIndex = 1
        dlg.btnOk.PerformClick()
        Assert.Equal("1", GetSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", ""))
        ' "2" is restored because the drop tests set and expect that value.
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "2")
    End Sub

    ''' <summary>Links the shape's parameters to workbook cells as the data dialog stores them: one "FieldN" item a link.</summary>
    Private Shared Sub LinkFields(ByVal cShape As HostShape, ParamArray strLinks() As String)
        Dim cSet As New HostAttributeSet With {.Name = "IPROActivePart_DrivedFields"}
        For i As Integer = 0 To strLinks.Length - 1
            cSet.Items.Add(New HostProp With {.Name = "Field" & (i + 1), .Value = strLinks(i)})
        Next
        cShape.AttributeSets.Add(cSet)
    End Sub

    ''' <summary>A workbook with a sheet "Sizes": B1 a part number, B2 a length.</summary>
    Private Shared Function MakeWorkbook(ByVal strFolder As String, ByVal dLength As Double) As String
        Directory.CreateDirectory(strFolder)
        Dim strFile As String = Path.Combine(strFolder, "Sizes.xlsx")
        Dim book As New Infragistics.Documents.Excel.Workbook
        Dim sheet = book.Worksheets.Add("Sizes")
        sheet.Rows(0).Cells(0).Value = "PartNumber"
        sheet.Rows(0).Cells(1).Value = "B-XL"
        sheet.Rows(1).Cells(0).Value = "Length"
        sheet.Rows(1).Cells(1).Value = dLength
        book.Save(strFile)
        Return strFile
    End Function

    <Fact>
    Public Sub TheExcelDialogLinksAParameterToACell()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        Dim dlg As New NorveNix.dlgSetExcelParams
        dlg.IZElement = cBolt
        dlg.Show()
        Try
            Assert.Equal(4, dlg.GridExcelFields.Rows.Count)
            ' The fields grid lists four rows, and its third row is the Length parameter. Columns
            ' 1 to 4 hold folder, file, sheet and cell.
            Assert.Equal("Length", CStr(dlg.GridExcelFields.Rows(2).Cells(0).Value))
            dlg.GridExcelFields.Rows(2).Cells(1).Value = "/data"
            dlg.GridExcelFields.Rows(2).Cells(2).Value = "Sizes.xlsx"
            dlg.GridExcelFields.Rows(2).Cells(3).Value = "Sizes"
            dlg.GridExcelFields.Rows(2).Cells(4).Value = "B2"
            ' A row without its cell is not a link.
            dlg.GridExcelFields.Rows(3).Cells(1).Value = "/data"
            ' Row 3 has only its folder, so OK stores just the complete Length link.
            dlg.btnOk.PerformClick()
        Finally
            dlg.Dispose()
        End Try

        Dim cSet As HostAttributeSet = cBolt.AttributeSets.First(Function(a) a.Name = "IPROActivePart_DrivedFields")
        ' A stored link reads name|kind|folder|file|sheet|cell, the format LinkFields writes by
        ' hand.
        Assert.Equal({"Length|Parameter|/data|Sizes.xlsx|Sizes|B2"}, cSet.Items.Select(Function(a) CStr(a.Value)).ToArray())
        Assert.Contains("IPROActivePart.EDOExcelParams", cBolt.Extensions.Keys)
        ' A complete link, added with the parameters extension, counts as a defined workbook file.
        Assert.True(NorveNix.IPROActivePart.AreThereExcelFilesDefined(cBolt))
    End Sub

    <Fact>
    Public Sub UpdateFromExcelSetsTheLinkedParameterAndItsCatalogueRow()
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameMode", "0")
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N"))
        MakeWorkbook(strFolder, 40)
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        ' The bolt's link reads 40 from B2, and 40 matches Row2 (B-40). The plate's link names a
        ' workbook that is never created, so it must fail.
        LinkFields(cBolt, "Length|Parameter|" & strFolder & "|Sizes.xlsx|Sizes|B2")
        LinkFields(cDoc.FindByName("Plate"), "PartNumber|PartNumber|" & strFolder & "|Missing.xlsx|Sizes|B1")
        Try
            Dim objHook As Object = HostHook.Drop(cDoc)
            ' The hook is passed in as Object, so its application is read late bound.
            ActivePartOf(cDoc).RefreshExcelDrivedParameters(objHook, cDoc.App, objHook.application)

            Assert.Equal("B-40", cBolt.BOMPartNumber)
            Assert.Equal("Bolt M10x40", cBolt.BOMDescription)
            Dim dlg As NorveNix.dlgMessages = OpenForm(Of NorveNix.dlgMessages)()
            Assert.NotNull(dlg)
            ' The message lists the failing file but not the bolt, whose link worked.
            Assert.Contains("Missing.xlsx", dlg.txtMessage.Text)
            Assert.DoesNotContain("Bolt", dlg.txtMessage.Text)
            dlg.Close()

            ' Right: the files the elements are linked to.
            objHook = HostHook.Drop(cDoc, right:=True)
            ActivePartOf(cDoc).RefreshExcelDrivedParameters(objHook, cDoc.App, objHook.application)
            Dim dlgList As NorveNix.dlgListExcel = OpenForm(Of NorveNix.dlgListExcel)()
            Assert.NotNull(dlgList)
            Assert.Contains(dlgList.ListFiles.Items.Cast(Of String)(), Function(f) f.StartsWith("B-40:") AndAlso f.Contains("Sizes.xlsx  [Sizes!B2]"))
            dlgList.Close()
        Finally
            Directory.Delete(strFolder, True)
        End Try
    End Sub

    <Fact>
    Public Sub TheDefinedExcelFilesSkipAMalformedField()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N"))
        Dim strFile As String = MakeWorkbook(strFolder, 40)
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        ' The first field has only two parts and is skipped. The complete one gives the single
        ' file path, built from the folder and the file name with a backslash.
        LinkFields(cBolt, "Length|Parameter", "Length|Parameter|" & strFolder & "|Sizes.xlsx|Sizes|B2")
        Try
            Assert.Equal({strFolder & "\Sizes.xlsx"}, NorveNix.IPROActivePart.GetDefinedExcelFiles(cBolt))
        Finally
            Directory.Delete(strFolder, True)
        End Try
    End Sub

    <Fact>
    Public Sub AFileMovedIsFoundInTheSecondSearchFolder()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N"))
        Dim strOther As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N"))
        MakeWorkbook(strFolder, 40)
        Dim strOld As String = NorveNix.GetExcelSearchFolders()
        ' Search folders are joined with vbCrLf. The first, strOther, is never created, so the
        ' file has to be found through the second folder.
        NorveNix.SetExcelSearchFolders(strOther & vbCrLf & strFolder)
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        LinkFields(cBolt, "Length|Parameter|" & strOther & "|Sizes.xlsx|Sizes|B2")
        Try
            Assert.Equal({strFolder & "\Sizes.xlsx"}, NorveNix.IPROActivePart.GetDefinedExcelFiles(cBolt))
            Dim strMsg As String = ""
            ActivePartOf(cDoc).UpdateParametersDrivedByExcel(cBolt, strMsg)
            ' An empty message means the relocated file was found and read without error.
            Assert.Equal("", strMsg)
            Assert.Equal(40.0, ParamOf(cBolt, "Length"))
            Assert.Equal("B-40", cBolt.BOMPartNumber)
        Finally
            ' The saved folders are put back; a Nothing read earlier is stored as an empty string.
            NorveNix.SetExcelSearchFolders(If(strOld, ""))
            Directory.Delete(strFolder, True)
        End Try
    End Sub

    <Fact>
    Public Sub AddedExcelParametersReadTheirCellsWithTheirUnits()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N"))
        Dim strFile As String = Path.Combine(strFolder, "Params.xlsx")
        Directory.CreateDirectory(strFolder)
        Dim book As New Infragistics.Documents.Excel.Workbook
        Dim sheet = book.Worksheets.Add("Params")
        ' Each row holds name, value and unit. Width is 25 cm, scaled by 0.01 to 0.25 m. Angle is
        ' 30 Deg, scaled by PI()/180 to π/6 rad.
        sheet.Rows(0).Cells(0).Value = "Width" : sheet.Rows(0).Cells(1).Value = 25 : sheet.Rows(0).Cells(2).Value = "cm"
        sheet.Rows(1).Cells(0).Value = "Angle" : sheet.Rows(1).Cells(1).Value = 30 : sheet.Rows(1).Cells(2).Value = "Deg"
        book.Save(strFile)
        Dim cDoc As HostDoc = OpenScene()
        Dim cPlate As HostShape = cDoc.FindByName("Plate")
        Dim cAdd As New NorveNix.GARSAVIKAddExcelParams
        GetType(NorveNix.GARSAVIKAddExcelParams).GetField("m_cIZElement", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cAdd, cPlate)
        Dim dlg As New NorveNix.dlgAddExcelParams
        dlg.ExcelFileName = strFile
        dlg.GARSAVIKAddExcelParams = cAdd
        dlg.Show()
        Try
            Dim grid As DataGridView = FindGrid(dlg.UltraSpreadsheet)
            grid.ClearSelection()
            ' Selecting A1 and C2 spans the name, value and unit cells of both rows, which the
            ' dialog reads as two parameters.
            grid.Rows(0).Cells(0).Selected = True
            grid.Rows(1).Cells(2).Selected = True
            ' Mono's grid does not report a selection set in code: it is told as a drag would.
            grid.GetType().GetMethod("OnSelectionChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {EventArgs.Empty})
            Assert.True(dlg.btnOK.Enabled)
            dlg.btnOK.PerformClick()
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
        Finally
            dlg.Dispose()
            Directory.Delete(strFolder, True)
        End Try

        ' The values are referenced by R1C2 and R2C2, the value column of each row. The unit
        ' factor is appended to the workbook reference in each parameter expression.
        Assert.Equal("excel(""" & strFile & """,""Params"",""R1C2"") * 0.01", cPlate.Params.First(Function(p) p.Name = "Width").Expression)
        Assert.Equal("excel(""" & strFile & """,""Params"",""R2C2"") * PI() / 180", cPlate.Params.First(Function(p) p.Name = "Angle").Expression)
        Assert.Equal(0.25, ParamOf(cPlate, "Width"), 9)
        Assert.Equal(Math.PI / 6, ParamOf(cPlate, "Angle"), 9)
        ' Names that start with a digit or contain a space are rejected as parameter names.
        Assert.False(cAdd.EvaluateParameterName("2Width"))
        Assert.False(cAdd.EvaluateParameterName("Wi dth"))
    End Sub

    <Fact>
    Public Sub TheUpdateMenuReadsAChangedCellIntoItsParameter()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N"))
        Dim strFile As String = MakeWorkbook(strFolder, 40)
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        Dim cAdd As New NorveNix.GARSAVIKAddExcelParams
        GetType(NorveNix.GARSAVIKAddExcelParams).GetField("m_cIZElement", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cAdd, cBolt)
        Try
            ' The cell B2 holds 40 in mm, so the new parameter reads 0.04 m.
            Assert.True(cAdd.CreateParameterOnElement(strFile, "Sizes", "Length", "B2", "mm"))
            Assert.Equal(0.04, ParamOf(cBolt, "Length"), 9)

            ' Rewriting the workbook with 45 changes only the cell. The menu command must read it
            ' again to give 0.045 m.
            MakeWorkbook(strFolder, 45)
            cBolt.AttachExtension("IPROActivePart.EDOUpdateByExcel", False)
            cBolt.MenuCommand("Update parameters from Excel")
            Assert.Equal(0.045, ParamOf(cBolt, "Length"), 9)
        Finally
            Directory.Delete(strFolder, True)
        End Try
    End Sub

    Private Shared Function FindGrid(ByVal c As Control) As DataGridView
        ' The search is depth first over the control tree. It returns the first DataGridView
        ' found, or Nothing when the tree holds none.
        If TypeOf c Is DataGridView Then Return CType(c, DataGridView)
        For Each cc As Control In c.Controls
            Dim g As DataGridView = FindGrid(cc)
            If g IsNot Nothing Then Return g
        Next
        Return Nothing
    End Function

    ''' <summary>The bolt 2 mm above the plate, with the drill shape its holes are made from.</summary>
    Private Shared Function DrillScene() As String
        ' The bolt is raised from z 0.01 to 0.012, 2 mm above the plate's top face at 0.01. A
        ' drill shape 30 mm high is added beneath the bolt, starting at z -0.01.
        Return BoltScene.Replace("<component type=""position""><var id=""z"" value=""0.01"" /></component>", "<component type=""position""><var id=""z"" value=""0.012"" /></component>") _
            .Replace("<component type=""17"" />", "<component type=""17"" /><element id=""4"" kind=""shape"" type=""4"" name=""HWDRILL_1""><component type=""position""><var id=""z"" value=""-0.01"" /></component>" &
                     "<component type=""sizebox""><var id=""length"" value=""0.008"" /><var id=""width"" value=""0.008"" /><var id=""height"" value=""0.03"" /></component><component type=""14""><var id=""1"" value=""0"" /></component></element>")
    End Function

    Private Shared Function HolesIn(ByVal cDoc As HostDoc) As List(Of Double)
        ' A hole's centre x is its bounding box minimum plus 0.004, half of the 8 mm drill.
        ' Rounding to 6 digits removes floating noise so exact comparisons such as 0.02 hold.
        Return cDoc.FindByName("Plate").Children.Where(Function(c) c.Name = "Hole").Select(Function(c) Math.Round(c.BoundingBox()(0) + 0.004, 6)).OrderBy(Function(x) x).ToList()
    End Function

    <Fact>
    Public Sub TheDropDrillsThePartItStandsOnAndTriBallMovesAndCopiesDrillAgain()
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "2")
        Dim cDoc As HostDoc = OpenScene(DrillScene())
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        Dim cPart As NorveNix.IPROActivePart = ActivePartOf(cDoc)
        cPart.DropActivePart(cBolt, HostHook.Drop(cDoc, "Plate", face:="Top"))
        WaitForTheTimer(cBolt)
        ' A single hole sits under the bolt's origin, at x 0.
        Assert.Equal({0.0}, HolesIn(cDoc))

        ' The extension object the drop attached redrills after a move and drills for a copy.
        cBolt.TriballMove({0.02, 0, 0})
        ' A move of 0.02 leaves one hole, at 0.02, so the old hole is removed rather than kept.
        Assert.Equal({0.02}, HolesIn(cDoc))
        cBolt.TriballCopy({-0.05, 0, 0})
        ' A copy moved -0.05 from 0.02 drills a second hole at -0.03 and keeps the original at
        ' 0.02.
        Assert.Equal({-0.03, 0.02}, HolesIn(cDoc))
    End Sub

    <Fact>
    Public Sub TheExtensionMenusOpenTheExcelLinksAndDropThemselvesWithoutExcelParameters()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = cDoc.FindByName("Bolt")
        cBolt.AttachExtension("IPROActivePart.EDOExcelParams", False)
        Dim bShown As Boolean = False
        ' The handler is registered before the menu command because the dialog is shown during the
        ' command. It records that the grid has four rows and then cancels.
        Dialogs.WhenShown(Of NorveNix.dlgSetExcelParams)(Sub(d)
                                                              bShown = d.GridExcelFields.Rows.Count = 4
                                                              d.btnCancel.PerformClick()
                                                          End Sub)
        cBolt.MenuCommand("Excel parameters...")
        Assert.True(bShown)

        cBolt.AttachExtension("IPROActivePart.EDOUpdateByExcel", False)
        Assert.Contains("Update parameters from Excel", cBolt.PopupMenu().Entries.Select(Function(x) x.Text))
        ' The bolt has no workbook links, so this command removes the update extension from the
        ' part.
        cBolt.MenuCommand("Open Excel parameter file")
        Assert.DoesNotContain("IPROActivePart.EDOUpdateByExcel", cBolt.Extensions.Keys)
    End Sub

    <Fact>
    Public Sub Export2DWritesADrawingForEveryCatalogueRow()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Dim strIcd As String = Path.Combine(strFolder, "Bolt.icd")
        ' A one-sheet drawing template named Bolt.icd is written into the output folder. The
        ' listing below skips it by its extension.
        File.WriteAllText(strIcd, "<drawing name=""Bolt"" units=""mm""><sheet label=""Sheet1""><view label=""Front"" scale=""1"" /></sheet></drawing>")
        SaveSetting("IronPROXT-IPROExport2D", "DlgExport", "Type5", "1")
        SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "OutputDir", strFolder)
        SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "UseOutputDir", "0")
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As New NorveNix.dlgSetData
        dlg.Shape = cDoc.FindByName("Bolt")
        dlg.Show()
        ' Each export registers the dialog handler first, then clicks the editor's non-public
        ' export button. The handler forces the export button on, exports, and closes the dialog
        ' if it is still open.
        Dim ExportAndList = Function(ByVal strOut As String) As String()
                                Dialogs.WhenShown(Of NorveNix.dlgExport2D)(Sub(d)
                                                                               d.txtICDFile.Text = strIcd
                                                                               d.btnExport.Enabled = True
                                                                               d.btnExport.PerformClick()
                                                                               If d.Visible Then d.Close()
                                                                           End Sub)
                                CType(GetType(NorveNix.dlgSetData).GetProperty("tsBtnExport2D", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), ToolStripButton).PerformClick()
                                ' The result is the sorted list of output file names, without the
                                ' template.
                                Return Directory.GetFiles(strOut).Select(Function(f) Path.GetFileName(f)).Where(Function(f) Not f.EndsWith(".icd")).OrderBy(Function(f) f).ToArray()
                            End Function
        Try
            ' One drawing a row, named after the row's part number.
            Assert.Equal({"B-20(R2000).DXF", "B-30(R2000).DXF", "B-40(R2000).DXF"}, ExportAndList(strFolder))

            ' Sheets joined, only the joined file kept: a drawing of one sheet has nothing to join, and its file stays.
            Dim strJoined As String = Directory.CreateDirectory(Path.Combine(strFolder, "Joined")).FullName
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "OutputDir", strJoined)
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "ToggleJoin", "1")
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "ExportOnlyJoined", "1")
            ' With joining and joined-only output switched on, a one-sheet drawing has nothing to
            ' join. The same three files are therefore expected in the new folder.
            Assert.Equal({"B-20(R2000).DXF", "B-30(R2000).DXF", "B-40(R2000).DXF"}, ExportAndList(strJoined))
        Finally
            dlg.Dispose()
            ' The export settings are reset in Finally so other tests start with joining off.
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport", "Type5", "0")
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "ToggleJoin", "0")
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "ExportOnlyJoined", "0")
            Directory.Delete(strFolder, True)
        End Try
    End Sub

End Class
