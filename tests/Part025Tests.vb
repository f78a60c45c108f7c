Imports System.IO
Imports System.Reflection
Imports ICStandIn
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' 025 library components: a catalogue drop reads the component's table row into the dropped shape;
''' a double-click edits it, several selected pipes are re-keyed at once, the host's regenerate keeps
''' sizebox, properties and BOM fields. The licence checks of the drop, the double-click and the
''' re-keying refuse (the stand-in), so those tries begin right behind them.
''' </summary>
Public Class Part025Tests

    ''' <summary>A pipe as the catalogue drops it: its INI in the comment component, DN its key (lengths in metres).</summary>
    Private Shared Function PipeXml(ByVal iId As Integer, ByVal strName As String, Optional ByVal strMore As String = "") As String
        ' The catalogue's model lengths are in metres, so with the default millimetre scene D
        ' reads back as 10 and S as 1 until a table row is written. DN is the only parameter noted
        ' "key", so its value 20 picks the row. The optional extra XML is inserted just before the
        ' element closes, so callers can add components, connectors or child elements.
        Return "<element id=""" & iId & """ kind=""part"" name=""" & strName & """>" &
            "<component type=""sizebox""><var id=""length"" value=""1"" /><var id=""width"" value=""0.02"" /><var id=""height"" value=""0.02"" /></component>" &
            "<component type=""addon""><var id=""classId"" value=""MelneTo.MelneToActions"" t=""s"" /></component><component type=""behavior"" />" &
            "<component type=""17"" /><component type=""34""><var id=""2"" index=""1"" value=""MelneTo"" t=""s"" /><var id=""2"" index=""2"" value=""Pipes\Pipes.ini"" t=""s"" /></component>" &
            "<parameter handle=""1"" name=""DN"" value=""20"" notes=""key"" /><parameter handle=""2"" name=""D"" value=""0.01"" type=""1"" />" &
            "<parameter handle=""3"" name=""S"" value=""0.001"" type=""1"" /><parameter handle=""4"" name=""L"" value=""1"" type=""1"" />" & strMore & "</element>"
    End Function

    ''' <summary>A pipe of a scene in metres, keyed by its outside diameter (a length in the scene's unit), 3 m long.</summary>
    Private Shared Function MetrePipeXml(ByVal iId As Integer, ByVal strName As String) As String
        ' Moves the key from DN to D and lengthens L. The three Replace calls match exact
        ' attribute text from PipeXml, so changing an attribute there quietly stops them from
        ' matching. D is 0.0269 m, which is 26.9 mm, the DN 20 row's outside diameter, so DN
        ' should come back as 20 after the drop.
        Return PipeXml(iId, strName).Replace(" notes=""key""", "").Replace("name=""D"" value=""0.01""", "name=""D"" value=""0.0269"" notes=""key""").Replace("name=""L"" value=""1""", "name=""L"" value=""3""")
    End Function

    ''' <summary>
    ''' A 0.2 × 0.1 × 0.01 m plate whose planar Top face sits at z = 0.01, the height at which a
    ''' dropped pipe is placed.
    ''' </summary>
    Private Const PlateXml As String = "<element id=""1"" kind=""part"" name=""Plate""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
        "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" /></element>"

    ''' <summary>
    ''' Builds a fresh host document for each test. It points the library and material folders at
    ''' the repository's DataFiles, with a trailing slash appended, and resets the dialog and
    ''' rounding settings so earlier tests leave no trace. Length decimals 0 is the reason a later
    ''' test rounds 4200.4 mm to 4200.
    ''' </summary>
    Private Shared Function OpenScene(ByVal strElements As String, Optional ByVal strUnits As String = "mm") As HostDoc
        ' The library and material folders are read from the registry rather than from the
        ' settings store, so both places are written.
        Using k As RegistryKey = SuiteKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("MelneToDir", Path.Combine(RepoRoot, "DataFiles", "Library") & "/")
            k.SetValue("MaterialDir", Path.Combine(RepoRoot, "DataFiles", "Materials") & "/")
        End Using
        SaveSetting("IronPROXT-MelneTo", "Norma", "Name", "UNI")
        SaveSetting("IronPROXT-MelneTo", "Dialog", "PNMode", "0")
        SaveSetting("IronPROXT-MelneTo", "Dialog", "PartNameMode", "0")
        SaveSetting("IronPROXT-MelneTo", "Length", "Decimals", "0")
        ' No dialog after a drop unless a test asks for one.
        SaveSetting("IronPROXT-MelneTo", "Dialog", "DropBehavior", "2")
        ' A GUID in the file name keeps repeated or overlapping runs from sharing a scene file.
        ' The file is deleted as soon as OpenDoc returns.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p025-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, "<scene name=""Pipes"" units=""" & strUnits & """>" & strElements & "</scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    ''' <summary>The drop's work behind its licence check; its timer's tick is waited for.</summary>
    Private Shared Function DropPipe(ByVal cDoc As HostDoc, ByVal cPipe As HostShape, Optional ByVal strOn As String = Nothing) As MelneTo.MelneToActions
        ' With no target shape the face is left Nothing as well. Otherwise the drop lands on the
        ' target's Top face, which is what PlateXml provides.
        Dim objHook As Object = HostHook.Drop(cDoc, strOn, face:=If(strOn Is Nothing, Nothing, "Top"))
        Dim cActions As New MelneTo.MelneToActions
        ' What the drop keeps before its licence check: the application.
        GetType(MelneTo.MelneToActions).GetField("m_cIZBaseApp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cActions, objHook.application.ZIronCADApp)
        ' The count is taken before the drop, so the wait below ends only on an update that this
        ' drop made.
        Dim iUpdates As Integer = cPipe.UpdateCount
        cActions.DropAfterLicence(cPipe, objHook)
        ' The tick reads the table and updates the shape.
        WaitFor(Function() cPipe.UpdateCount > iUpdates)
        Return cActions
    End Function

    ''' <summary>
    ''' Pumps Windows messages so timers and dialogs can run on the test thread. It polls every 20
    ''' ms for up to 5 s and never throws when time runs out; a timeout only makes the caller's
    ''' assertions fail. The ten extra pumps that follow always run, so work queued just after the
    ''' condition turned true still gets processed.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal fDone As Func(Of Boolean))
        Dim t As DateTime = DateTime.Now.AddSeconds(5)
        While DateTime.Now < t AndAlso Not fDone()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>
    ''' Single throws if no form of type T opened within the wait, or if two are open, for example
    ''' one left over from an earlier step.
    ''' </summary>
    Private Shared Function OpenForm(Of T As Form)() As T
        WaitFor(Function() Application.OpenForms.OfType(Of T)().Any())
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ''' <summary>A parameter as the job reads it (005's ParamUtils): a length in the scene's unit.</summary>
    Private Shared Function Param(ByVal cShape As HostShape, ByVal strName As String) As Double
        ' GetParamInShape hands the value back through its ByRef argument. A model D of 0.0269 m
        ' in a millimetre scene comes back as 26.9.
        Dim dValue As Double
        NorveNix.ParamUtils.GetParamInShape(cShape, strName, dValue)
        Return dValue
    End Function

    ''' <summary>
    ''' Single fails the test when the property is missing or appears twice, so the asserts below
    ''' also check that a property is unique.
    ''' </summary>
    Private Shared Function Prop(ByVal cShape As HostShape, ByVal strName As String) As String
        Return CStr(cShape.CustomProps.Single(Function(p) p.Name = strName).Value)
    End Function

    <Fact>
    Public Sub TheDropWritesTheKeyedTableRowToTheShape()
        ' DN 20 is the key. The expected row carries D 26.9, S 2.6 and the material S235JR.
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe"))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")

        DropPipe(cDoc, cPipe)

        Assert.Equal(26.9, Param(cPipe, "D"), 6)
        Assert.Equal("TUBE-26.9x2.6", cPipe.BOMPartNumber)
        Assert.Equal("Steel pipe UNI EN 10255 DN20 S235JR", cPipe.BOMDescription)
        Assert.Equal("S235JR", cPipe.MaterialName)
    End Sub

    <Fact>
    Public Sub InAnInchSceneAPlainNumberKeyIsReadAsWritten()
        ' In an inch scene D converts, so 33.7 mm becomes 33.7 / 25.4 ≈ 1.3268 in. The key DN 25
        ' is a plain number, not a length, so it must still read 25 rather than 25 converted from
        ' millimetres.
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe").Replace("name=""DN"" value=""20""", "name=""DN"" value=""25"""), "in")
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")

        DropPipe(cDoc, cPipe)

        Assert.Equal(25, Param(cPipe, "DN"), 6)
        Assert.Equal(33.7 / 25.4, Param(cPipe, "D"), 6)
        Assert.Equal("TUBE-33.7x3.2", cPipe.BOMPartNumber)
    End Sub

    <Fact>
    Public Sub DoubleClickEditsThePipeWithAnotherKey()
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe"))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")
        DropPipe(cDoc, cPipe)
        ' Added before the edit so the dialog's custom grid lists it and the test can change its
        ' value.
        cPipe.CustomProps.Add(New HostProp With {.Name = "Finish", .Value = "Raw"})

        ' A drop in the past is the only setup. The edit starts right after its licence check and
        ' opens the component dialog without blocking, so OpenForm picks it up.
        Call New MelneTo.MelneToActions().DblClickAfterLicence(cPipe, cDoc.App)
        Dim dlg As MelneTo.dlgSelectComponent = OpenForm(Of MelneTo.dlgSelectComponent)()
        ' The combo starts on the shape's current key, DN 20.
        Assert.Equal("20", dlg.ComboKey.SelectedItem)
        dlg.ComboKey.SelectedItem = "25"
        ' A custom property typed into the dialog's custom grid.
        dlg.GridCustom.Rows(24).Cells(0).Value = "Supplier"
        dlg.GridCustom.Rows(24).Cells(1).Value = "ACME"
        ' And the value of a property the pipe has, edited there.
        dlg.GridCustom.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Finish").Cells(1).Value = "Galvanised"
        dlg.btnOK.PerformClick()

        Assert.Equal(33.7, Param(cPipe, "D"), 6)
        Assert.Equal(3.2, Param(cPipe, "S"), 6)
        Assert.Equal("TUBE-33.7x3.2", cPipe.BOMPartNumber)
        Assert.Equal("TUBE-33.7x3.2", cPipe.Name)
        Assert.Equal("ACME", Prop(cPipe, "Supplier"))
        Assert.Equal("Galvanised", Prop(cPipe, "Finish"))
        Assert.Contains(cPipe, cDoc.AllElements())
    End Sub

    <Fact>
    Public Sub InAMetreSceneTheEditKeepsTheLengthAndTheTableValuesComeInMetres()
        ' Metre scene with D as the key. The asserts after the drop show that the table's
        ' millimetres come in as metres: S 2.6 mm reads 0.0026, and DN is still filled in as 20.
        Dim cDoc As HostDoc = OpenScene(MetrePipeXml(2, "Pipe"), "m")
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")
        DropPipe(cDoc, cPipe)
        Assert.Equal(20, Param(cPipe, "DN"), 6)
        Assert.Equal(0.0026, Param(cPipe, "S"), 9)
        Assert.Equal(3, Param(cPipe, "L"), 9)

        Call New MelneTo.MelneToActions().DblClickAfterLicence(cPipe, cDoc.App)
        ' Ok is pressed with nothing changed, so the checks below make sure an edit that keeps the
        ' row writes D back unchanged (0.0269 m) and keeps the 3 m length instead of resetting it.
        OpenForm(Of MelneTo.dlgSelectComponent)().btnOK.PerformClick()

        Assert.Equal(0.0269, Param(cPipe, "D"), 9)
        Assert.Equal(3, Param(cPipe, "L"), 9)
    End Sub

    ''' <summary>A flange of 005's active parts (bound by its class id), keyed by its D in its own table.</summary>
    Private Const FlangeXml As String = "<element id=""5"" kind=""part"" name=""Flange"">" &
        "<component type=""addon""><var id=""classId"" value=""{FA748AB7-1C1B-4F4A-B29B-7779DD4C786A}"" t=""s"" /></component>" &
        "<component type=""17"" /><parameter handle=""1"" name=""D"" value=""0.0269"" notes=""key"" type=""1"" />" &
        "<attributes name=""IPROActivePart"">" &
        "<attribute name=""IColumns"" value=""IColumns"" t=""s""><attributes name=""IColumns"">" &
        "<attribute name=""Columns"" value=""PartNumber;\PartNumber\;PartNumber|D;\D\;Parameter|"" t=""s"" />" &
        "<attribute name=""Positions"" value=""0|1|"" t=""s"" /></attributes></attribute>" &
        "<attribute name=""IRows"" value=""IRows"" t=""s""><attributes name=""IRows"">" &
        "<attribute name=""Row0"" value=""FL-20|26.9|"" t=""s"" /><attribute name=""Row1"" value=""FL-32|42.4|"" t=""s"" /></attributes></attribute>" &
        "<attribute name=""UOM"" value=""0"" t=""i"" /></attributes></element>"

    <Fact>
    Public Sub ReKeyingTheSelectionChangesEveryPipeAndTheActivePartWithThem()
        ' The flange is placed between the two pipes in the selection, so the re-keying must skip
        ' over a shape that is not a pipe and still handle it.
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe1") & PipeXml(3, "Pipe2") & FlangeXml)
        Dim cPipes() As HostShape = {cDoc.FindByName("Pipe1"), cDoc.FindByName("Pipe2")}
        Dim cFlange As HostShape = cDoc.FindByName("Flange")
        DropPipe(cDoc, cPipes(0))
        DropPipe(cDoc, cPipes(1))
        ' The flange's key D is 0.0269 m = 26.9 mm, which matches its own Row0 (FL-20). Once the
        ' pipes move to DN 32 with D 42.4, the flange should move to Row1 (FL-32).
        cDoc.SelectElements({cPipes(0), cFlange, cPipes(1)})

        ' HostHook.Drop without a target only supplies the hook object that the modify entry point
        ' expects. The selection set on the line above is what gets re-keyed.
        Call New MelneTo.MelneToActions().ModifySelectionAfterLicence(HostHook.Drop(cDoc), cDoc.App)
        Dim dlg As MelneTo.dlgModify = OpenForm(Of MelneTo.dlgModify)()
        ' The preselected key comes from the pipes, DN 20.
        Assert.Equal("20", dlg.ComboKey.SelectedItem)
        dlg.ComboKey.SelectedItem = "32"
        dlg.btnOK.PerformClick()

        For Each cPipe In cPipes
            Assert.Equal(42.4, Param(cPipe, "D"), 6)
            Assert.Equal(3.2, Param(cPipe, "S"), 6)
            Assert.Equal("TUBE-42.4x3.2", cPipe.BOMPartNumber)
        Next
        Assert.Equal(42.4, Param(cFlange, "D"), 6)
        Assert.Equal("FL-32", cFlange.BOMPartNumber)
    End Sub

    <Fact>
    Public Sub InAMetreSceneReKeyingWritesTheTableMillimetresInMetres()
        ' Two metre pipes keyed by D. Both drops must finish before the selection is made, because
        ' each drop waits for its own update tick.
        Dim cDoc As HostDoc = OpenScene(MetrePipeXml(2, "Pipe1") & MetrePipeXml(3, "Pipe2"), "m")
        Dim cPipes() As HostShape = {cDoc.FindByName("Pipe1"), cDoc.FindByName("Pipe2")}
        DropPipe(cDoc, cPipes(0))
        DropPipe(cDoc, cPipes(1))
        ' Their length is their sizebox's, which the re-keying writes.
        cPipes(0).Params.Single(Function(p) p.Name = "L").Expression = "sizebox\length"
        cPipes(1).Params.Single(Function(p) p.Name = "L").Expression = "sizebox\length"
        ' Each pipe's L is now bound to its sizebox length, so the value written to the sizebox is
        ' what L reports after the regenerate.
        cDoc.SelectElements(cPipes)

        Call New MelneTo.MelneToActions().ModifySelectionAfterLicence(HostHook.Drop(cDoc), cDoc.App)
        Dim dlg As MelneTo.dlgModify = OpenForm(Of MelneTo.dlgModify)()
        dlg.ComboKey.SelectedItem = "32"
        ' The length list of the row (an editable sub-key): every selected pipe gets the one chosen.
        dlg.ComboSubKey1.Text = "6000.0"
        dlg.btnOK.PerformClick()

        ' The host's regenerate keeps the new length.
        For Each cPipe In cPipes
            ' The regenerate is run before the checks so they confirm the length survives it and
            ' is not reset from the table.
            Program.Regenerate(cPipe)
            Assert.Equal(0.0424, Param(cPipe, "D"), 9)
            Assert.Equal(6, Param(cPipe, "L"), 9)
            Assert.Equal(6, cPipe.Size(0), 9)
        Next
    End Sub

    <Fact>
    Public Sub TheHostsRegenerateKeepsAStretchedSizeboxWritesThePropertiesAndRenamesAfterTheSchema()
        ' The length is the sizebox's (millimetres in the scene, metres in the model).
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe").Replace("name=""L"" value=""1"" type=""1""", "name=""L"" value=""1"" type=""1"" expression=""sizebox\length"""))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")
        DropPipe(cDoc, cPipe)
        ' The sizebox is stretched to 4.2004 m, which is 4200.4 mm in the scene. The regenerate
        ' rounds it with 0 length decimals to 4200 mm, giving Size(0) = 4.2 and the L property
        ' "4200".
        cPipe.SizeboxEdit({4.2004, 0.02, 0.02})
        ' A part number typed by hand. In the default automatic mode (PNMode 0) the regenerate
        ' must replace it with the schema's value.
        cPipe.BOMPartNumber = "typed"

        Program.Regenerate(cPipe)

        ' Rounded to the pipe's length decimals (none).
        Assert.Equal(4.2, cPipe.Size(0), 9)
        Assert.Equal("4200", Prop(cPipe, "L"))
        Assert.Equal("2.6", Prop(cPipe, "S"))
        ' The pipe's behaviour component has to hand its post-update action to a delegate, because
        ' that is how the regenerate reaches the code that rewrites the part number and the name.
        Assert.Equal(CInt(IronCADCOMInterop.EyeEventActions.eyeUseDelegate), CInt(cPipe.FindComponent(25).FindVariable(IronCADCOMInterop.EyeBehaviorComponentVariables.eyePostUpdateAction).Value))
        ' PostUpdate: the automatic part number comes back from the schema and names the pipe.
        Assert.Equal("TUBE-26.9x2.6", cPipe.BOMPartNumber)
        Assert.Equal("TUBE-26.9x2.6", cPipe.Name)
    End Sub

    <Fact>
    Public Sub WithACustomPartNumberTheRegenerateKeepsTheTypedOne()
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe"))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")
        ' PNMode 1 is in force only while the drop runs and is put back to 0 before the
        ' regenerate. The typed number still survives, which shows the mode is kept on the shape
        ' at drop time and not reread from the settings.
        SaveSetting("IronPROXT-MelneTo", "Dialog", "PNMode", "1")
        DropPipe(cDoc, cPipe)
        SaveSetting("IronPROXT-MelneTo", "Dialog", "PNMode", "0")
        cPipe.BOMPartNumber = "P-100"

        Program.Regenerate(cPipe)

        Assert.Equal("P-100", cPipe.BOMPartNumber)
        Assert.Equal("P-100", cPipe.Name)
    End Sub

    <Fact>
    Public Sub DroppedOnAPartTheDialogCopiesTheParametersAndAnAxesConnectorToIt()
        ' The pipe is placed at z = 0.01 and carries a connector named PipeAxis. The drop lands on
        ' the Plate's Top face.
        Dim cDoc As HostDoc = OpenScene(PlateXml & PipeXml(2, "Pipe", "<component type=""position""><var id=""z"" value=""0.01"" /></component><connector id=""1"" name=""PipeAxis"" type=""0"" />"))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")
        Dim cPlate As HostShape = cDoc.FindByName("Plate")
        ' Set after OpenScene has written 2, which suppresses the dialog, so this drop opens the
        ' dialog. Both 0 and 1 show it.
        SaveSetting("IronPROXT-MelneTo", "Dialog", "DropBehavior", "0")
        DropPipe(cDoc, cPipe, "Plate")
        Dim dlg As MelneTo.dlgSelectComponent = OpenForm(Of MelneTo.dlgSelectComponent)()
        ' The copy button is offered only because the pipe was dropped on another part.
        Assert.True(dlg.btnSetParamsAndAttachment.Visible)

        dlg.btnSetParamsAndAttachment.PerformClick()
        dlg.btnOK.PerformClick()

        Assert.Equal(26.9, Param(cPlate, "D"), 6)
        Assert.Equal(2.6, Param(cPlate, "S"), 6)
        Dim cConnector As HostConnector = cPlate.Connectors.Single()
        Assert.Equal("PipeAxis", cConnector.Name)
        Assert.Equal(CInt(interop.ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES), cConnector.ConnectorType)
        ' The expected 0.01 is the pipe's z position from its XML, which the copied connector
        ' carries over.
        Assert.Equal(0.01, cConnector.Matrix(14), 9)
        Assert.Contains(cPipe, cDoc.AllElements())
    End Sub

    <Fact>
    Public Sub ClosingTheDropsDialogBeforeApplyDeletesThePipe()
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe"))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")
        ' Mode 1 also opens the dialog after the drop. Cancelling it before any Apply removes the
        ' shape that was just dropped.
        SaveSetting("IronPROXT-MelneTo", "Dialog", "DropBehavior", "1")
        DropPipe(cDoc, cPipe)

        OpenForm(Of MelneTo.dlgSelectComponent)().btnCancel.PerformClick()

        Assert.DoesNotContain(cPipe, cDoc.AllElements())
    End Sub

    <Fact>
    Public Sub SettingsKeepTheDropBehaviour()
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe"))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")
        DropPipe(cDoc, cPipe)
        Call New MelneTo.MelneToActions().DblClickAfterLicence(cPipe, cDoc.App)
        Dim dlg As MelneTo.dlgSelectComponent = OpenForm(Of MelneTo.dlgSelectComponent)()

        ' The callback is registered before the click that opens the settings dialog. It first
        ' checks that the stored behaviour (2 from OpenScene) is shown, then saves 1.
        WhenShown(Of MelneTo.dlgSettings)(Sub(s)
                                              Assert.Equal(2, s.ComboDropBehavior.SelectedIndex)
                                              s.ComboDropBehavior.SelectedIndex = 1
                                              s.btnOk.PerformClick()
                                          End Sub)
        dlg.btnSettings.PerformClick()
        ' Cancelling the edit of a pipe dropped earlier keeps the pipe. Only the settings change
        ' is saved.
        dlg.btnCancel.PerformClick()

        Assert.Equal("1", GetSetting("IronPROXT-MelneTo", "Dialog", "DropBehavior", ""))
        Assert.Contains(cPipe, cDoc.AllElements())
    End Sub

    <Fact>
    Public Sub ADropWhoseKeyNoRowHoldsKeepsTheShapesParameters()
        ' No table row holds DN 21. The drop's tick still runs (UpdateCount > 0), but D and S keep
        ' their model values of 0.01 m and 0.001 m, which read 10 and 1 in millimetres.
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe").Replace("name=""DN"" value=""20""", "name=""DN"" value=""21"""))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")

        DropPipe(cDoc, cPipe)

        Assert.True(cPipe.UpdateCount > 0)
        Assert.Equal(10, Param(cPipe, "D"), 6)
        Assert.Equal(1, Param(cPipe, "S"), 6)
        Assert.Contains(cPipe, cDoc.AllElements())
    End Sub

    <Fact>
    Public Sub AParameterNotedKeyOfAColumnIsMatchedToThatColumn()
        ' The key parameter is named Size. Its note key[DN] ties it to the DN column, so the value
        ' 25 picks the DN 25 row, where D is 33.7.
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe").Replace("name=""DN"" value=""20"" notes=""key""", "name=""Size"" value=""25"" notes=""key[DN]"""))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")

        DropPipe(cDoc, cPipe)

        Assert.Equal(33.7, Param(cPipe, "D"), 6)
        Assert.Equal("TUBE-33.7x3.2", cPipe.BOMPartNumber)
    End Sub

    <Fact>
    Public Sub TheDecimalsChosenInTheDialogRoundTheLengthRowAndStayOnTheShape()
        ' L is 1.23456 m = 1234.56 mm. Choosing rounding index 1 should show 1234.6 in the params
        ' grid.
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe").Replace("name=""L"" value=""1""", "name=""L"" value=""1.23456"""))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")
        DropPipe(cDoc, cPipe)
        Call New MelneTo.MelneToActions().DblClickAfterLicence(cPipe, cDoc.App)
        Dim dlg As MelneTo.dlgSelectComponent = OpenForm(Of MelneTo.dlgSelectComponent)()

        dlg.ComboRound.SelectedIndex = 1

        Dim cRow As DataGridViewRow = dlg.GridParams.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "L")
        Assert.Equal("1234.6", CStr(cRow.Cells(1).Value))
        ' The chosen decimals (1) are written on the shape right away, while the dialog is still
        ' open and before any Ok.
        Assert.Equal(1, CInt(cPipe.FindComponent(34).FindVariable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableLongValue, 7).Value))
        ' Cancel is pressed to close the dialog, so the check above shows the value was stored
        ' when the combo changed.
        dlg.btnCancel.PerformClick()
    End Sub

    <Fact>
    Public Sub TheRowsColourPaintsTheSurfacesOfASolidShape()
        ' The pipe is turned into a solid shape with a child shape named Skin. The row's colour
        ' has to end up on Skin's surfaces, not on the part.
        Dim cDoc As HostDoc = OpenScene(PipeXml(2, "Pipe", "<component type=""2"" /><element id=""7"" kind=""shape"" type=""34"" name=""Skin"" />").Replace("kind=""part"" name=""Pipe""", "kind=""shape"" type=""8"" name=""Pipe"""))
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")

        DropPipe(cDoc, cPipe)

        Assert.Equal(26.9, Param(cPipe, "D"), 6)
        Assert.Equal(RGB(128, 128, 128), cDoc.FindByName("Skin").Finish.SurfaceColor)
    End Sub

End Class
