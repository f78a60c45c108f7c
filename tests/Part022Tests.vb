Imports System.IO
Imports Microsoft.Win32
Imports ICStandIn
Imports Xunit

''' <summary>
''' 022 gears: spur gears, racks, bevels, sprockets and pulleys from the shipped tables
''' (DataFiles/Norme/Gears), meshing two spurs, belts round pulleys. The drops' licence checks
''' refuse (the stand-in), so the tries begin right behind them (Placement.CreateGears, ...).
''' </summary>
Public Class Part022Tests
    Implements IDisposable

    Private ReadOnly m_saved As New List(Of Action)

    Public Sub New()
        For Each kv In {({"NormeDir", RepoRoot & "/DataFiles/"}), ({"MaterialDir", RepoRoot & "/DataFiles/Materials/"})}
            Dim strOld As Object = CodeKey().GetValue(kv(0))
            Dim strName As String = kv(0)
            CodeKey().SetValue(strName, kv(1))
            m_saved.Add(Sub()
                            If strOld Is Nothing Then CodeKey().DeleteValue(strName, False) Else CodeKey().SetValue(strName, strOld)
                        End Sub)
        Next
        Registry.CurrentUser.DeleteSubKeyTree("Software\\VB and VBA Program Settings\\IronPROXT-Gears", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of Form)().Where(Function(x) x.GetType().Assembly Is GetType(PROGears.Placement).Assembly).ToList()
            f.Dispose()
        Next
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
    End Sub

    Private Shared Function CodeKey() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
    End Function

    Private Shared Function OpenScene(Optional ByVal strUnits As String = "mm") As HostDoc
        Dim strScene As String = Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics")
        If strUnits = "mm" Then Return New HostApp(True).OpenDoc(strScene)
        ' The same scene in other page units (its lengths stay metres).
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p022-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, File.ReadAllText(strScene).Replace("units=""mm""", "units=""" & strUnits & """"))
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    Private Shared Function Dialog() As PROGears.dlgGears
        Return Application.OpenForms.OfType(Of PROGears.dlgGears)().Single()
    End Function

    Private Shared Function Prop(ByVal cShape As HostShape, ByVal strName As String) As String
        Return CStr(cShape.CustomProps.Single(Function(p) p.Name = strName).Value)
    End Function

    Private Shared Function Named(ByVal cDoc As HostDoc, ByVal strName As String) As HostShape
        Return cDoc.AllElements().Single(Function(s) s.Name = strName)
    End Function

    Private Shared Function Rounded(ByVal d As IEnumerable(Of Double)) As Double()
        Return d.Select(Function(x) Math.Round(x, 6)).ToArray()
    End Function

    ''' <summary>Drops a gear on the plate's top face at (50, 20) mm, right behind the licence check.</summary>
    Private Shared Function DropOnPlate(ByVal cDoc As HostDoc) As PROGears.dlgGears
        Call New PROGears.Placement().CreateGears(HostHook.Drop(cDoc, "Plate", face:="Top", point:={0.05, 0.02, 0.01}))
        Return Dialog()
    End Function

    <Fact>
    Public Sub ASpurDroppedOnThePlateIsBuiltFromTheTableWithItsBOMData()
        Dim cDoc As HostDoc = OpenScene()
        ' The plate 100 mm along X: the hook's parent matrix (metres) places the picked point.
        Dim cPlate As HostShape = Named(cDoc, "Plate")
        cPlate.PositionMatrix = cPlate.PositionMatrix.Select(Function(d, i) If(i = 12, 0.1, d)).ToArray()
        Dim dlg As PROGears.dlgGears = DropOnPlate(cDoc)
        dlg.ComboSpurM.SelectedItem = "2"
        dlg.ComboSpurZ.SelectedItem = "30"
        dlg.btnOk.PerformClick()

        Dim cGear As HostShape = Named(cDoc, "SG-M2-Z30")
        Assert.Equal("Spur gear with hub, 20 deg pressure angle", cGear.BOMDescription)
        Assert.Equal("C45", cGear.MaterialName)
        Assert.Equal(7850, cGear.Density, 3)
        Assert.Equal("60", Prop(cGear, "Pitch diameter"))
        Assert.Equal("64", Prop(cGear, "Outside diameter"))
        ' The toothed body spans the tip diameter and the face width, the hub sits on it, at the picked point.
        Assert.Equal({0.064, 0.064, 0.02}, Rounded(cGear.Children.Single(Function(s) s.Name = "Spur Gear").Size))
        Assert.Equal(0.02, cGear.Children.Single(Function(s) s.Name = "Side Hub").PositionMatrix(14), 6)
        Assert.Equal({0.15, 0.02, 0.01}, Rounded(cGear.GlobalMatrix.Skip(12).Take(3)))
    End Sub


    <Fact>
    Public Sub ASpurWithHollowsInCentimetresCutsThemBetweenTheHubAndTheRoot()
        Dim cDoc As HostDoc = OpenScene("cm")
        Dim dlg As PROGears.dlgGears = DropOnPlate(cDoc)
        dlg.ComboSpurM.SelectedItem = "2"
        dlg.ComboSpurZ.SelectedItem = "30"
        dlg.txtSpurA.Text = "0"
        dlg.txtSpurDM.Text = "30"
        dlg.btnOk.PerformClick()

        ' The first line of the profile runs from the hub radius (15 mm) halfway to the root radius
        ' (27.5 mm): 21.25 mm.
        Dim cHollows As HostShape = Named(cDoc, "SG-M2-Z30").Children.Single(Function(s) s.Name = "Hollows")
        Dim cLine As HostComponent = cHollows.Comps.First(Function(c) c.HasProfile).Profile.Comps.First(Function(c) c.Curves.Count > 0)
        Assert.Equal({0.015, 0.02125}, cLine.Curves.Take(2).Select(Function(c) Math.Round(c.Args(0), 9)).ToArray())
    End Sub
    <Fact>
    Public Sub CancelBeforeApplyDeletesThePreviewGear()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As PROGears.dlgGears = DropOnPlate(cDoc)
        Assert.Single(cDoc.AllElements().Where(Function(s) s.Name = "SG-M1-Z20"))
        dlg.btnCancel.PerformClick()
        Assert.Empty(cDoc.AllElements().Where(Function(s) s.Name.StartsWith("SG-")))
    End Sub

    <Fact>
    Public Sub TheCentreDistanceOfTwoSpursIsHalfTheModuleTimesTheirTeeth()
        Dim cSpur As New PROGears.Spur With {.NumeroDenti = 20, .Modulo = 2}
        Assert.Equal(60, cSpur.CalcInterasse(40), 9)
        Assert.Equal(0.5, cSpur.CalcRapportoTrasmissioneUsingDenti(40), 9)
        Assert.Equal(20, cSpur.CalcDentiRuotaCondotta(40))
        cSpur.Interno = True
        Assert.Equal(-20, cSpur.CalcInterasse(40), 9)
    End Sub

    <Fact>
    Public Sub AStubToothRackHasAnAddendumOfEightTenthsOfItsModule()
        Dim cRack As New PROGears.Rack With {.Modulo = 2, .Ribassato = True}
        Assert.Equal(1.6, cRack.Addendum, 9)
        Assert.Equal(3.7, cRack.AltDente, 9)
    End Sub

    <Fact>
    Public Sub AStubToothSpurHasATipDiameterOfItsPitchDiameterPlusTwiceEightTenthsOfItsModule()
        Dim cSpur As New PROGears.Spur With {.NumeroDenti = 20, .Modulo = 2, .Ribassato = True}
        Assert.Equal(43.2, cSpur.DiamTesta, 9)
    End Sub

    <Fact>
    Public Sub DroppingOnTwoSelectedSpursMovesTheSecondToTheirCentreDistance()
        Dim cDoc As HostDoc = OpenScene()
        DropOnPlate(cDoc).btnOk.PerformClick()
        Call New PROGears.Placement().CreateGears(HostHook.Drop(cDoc, "Plate", face:="Top", point:={0.15, 0.03, 0.01}))
        Dialog().ComboSpurZ.SelectedItem = "40"
        Dialog().btnOk.PerformClick()
        Dim cFirst As HostShape = Named(cDoc, "SG-M1-Z20")
        Dim cSecond As HostShape = Named(cDoc, "SG-M1-Z40")
        cDoc.Selection.Clear()
        cDoc.Selection.AddRange({cFirst, cSecond})

        Call New PROGears.Placement().CreateGears(HostHook.Drop(cDoc, "Plate", face:="Top"))

        ' m (z1 + z2) / 2 = 30 mm along the reference gear's X, the side the second gear lay on.
        Assert.Empty(Application.OpenForms.OfType(Of PROGears.dlgGears)())
        Assert.Equal({0.08, 0.02, 0.01}, Rounded(cSecond.GlobalMatrix.Skip(12).Take(3)))
        Assert.Equal({0.05, 0.02, 0.01}, Rounded(cFirst.GlobalMatrix.Skip(12).Take(3)))
    End Sub

    <Fact>
    Public Sub ASpurDroppedOnAPlacedSpurStartsFromTheSavedSettings()
        Dim cDoc As HostDoc = OpenScene("in")
        Dim dlg As PROGears.dlgGears = DropOnPlate(cDoc)
        dlg.ComboSpurM.SelectedItem = "2"
        dlg.btnOk.PerformClick()

        ' The placed spur's module; the BOM box and the rack's length as for any new part.
        Call New PROGears.Placement().CreateGears(HostHook.Drop(cDoc, "SG-M2-Z20", point:={0, 0.02, 0.02}))
        dlg = Dialog()
        Assert.Equal("2", dlg.txtSpurM.Text)
        Assert.True(dlg.ToggleBOM.Checked)
        ' Its preview meshes with it: m (z1 + z2) / 2 = 40 mm between the centres, the axes parallel.
        Dim cGears As HostShape() = cDoc.AllElements().Where(Function(s) s.Name = "SG-M2-Z20").ToArray()
        Dim dGap As Double() = {12, 13, 14}.Select(Function(i) cGears(1).GlobalMatrix(i) - cGears(0).GlobalMatrix(i)).ToArray()
        Assert.Equal(0.04, Math.Sqrt(dGap.Sum(Function(d) d * d)), 6)
        Assert.Equal(Rounded(cGears(0).GlobalMatrix.Skip(8).Take(3)), Rounded(cGears(1).GlobalMatrix.Skip(8).Take(3)))
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(1)
        Assert.Equal("100", dlg.txtRackLength.Text)
        dlg.btnOk.PerformClick()
        Dim cRack As HostShape = Named(cDoc, "RK-M1")
        Assert.True(cRack.IncludedInBOM)
        Assert.Equal(0.1, cRack.Children.Single(Function(s) s.Name = "SpurGear Rack").Size(0), 6)
    End Sub

    <Fact>
    Public Sub DoubleClickingASpurAndApplyingOtherTeethRebuildsItInPlace()
        Dim cDoc As HostDoc = OpenScene()
        DropOnPlate(cDoc).btnOk.PerformClick()
        Dim cGear As HostShape = Named(cDoc, "SG-M1-Z20")

        Call New PROGears.Spur().EditGear(cGear)
        Dim dlg As PROGears.dlgGears = Dialog()
        Assert.Equal("1", dlg.ComboSpurM.SelectedItem)
        Assert.Equal("20", dlg.ComboSpurZ.SelectedItem)
        dlg.ComboSpurZ.SelectedItem = "40"
        dlg.btnApply.PerformClick()

        Assert.Same(cGear, cDoc.AllElements().Single(Function(s) s.Name.StartsWith("SG-")))
        Assert.Equal("SG-M1-Z40", cGear.Name)
        Assert.Equal("42", Prop(cGear, "Outside diameter"))
        Assert.Equal({0.042, 0.042, 0.01}, Rounded(cGear.Children.Single(Function(s) s.Name = "Spur Gear").Size))
        dlg.btnOk.PerformClick()
        Assert.Same(cGear, Named(cDoc, "SG-M1-Z40"))
    End Sub

    <Fact>
    Public Sub APulleyDroppedOnThePlateIsBuiltFromTheHTDTable()
        Dim cDoc As HostDoc = OpenScene()
        Call New PROGears.Placement().CreatePulley(HostHook.Drop(cDoc, "Plate", face:="Top", point:={0.05, 0.02, 0.01}))
        Dim dlg As PROGears.dlgGears = Dialog()
        Assert.Equal(4, dlg.TabTypes.SelectedTab.Index)
        dlg.ComboPulleyZ.SelectedItem = "24"
        dlg.btnOk.PerformClick()

        Dim cPulley As HostShape = Named(cDoc, "HTD5M-24-15")
        Assert.Equal("HTD 5M timing pulley for 15 mm belts", cPulley.BOMDescription)
        Assert.Equal("24-5M-15", Prop(cPulley, "Type"))
        ' The toothed body of the outside diameter and pulley width, the flanges of the flange table.
        Assert.Equal({0.03706, 0.03706, 0.021}, Rounded(cPulley.Children.Single(Function(s) s.Name = "Pulley").Size))
        Assert.Equal({0.044, 0.044, 0.021}, Rounded(cPulley.Children.Single(Function(s) s.Name = "Flanges").Size))
    End Sub

    ''' <summary>Drops a 24-tooth HTD 5M pulley on the plate at (x, 20) mm and applies it.</summary>
    ''' <summary>A right drop on the plate with the pulleys selected, then Apply and OK in the belt dialog: the belt built.</summary>
    Private Shared Function RightDropBelt(ByVal cDoc As HostDoc, ByVal ParamArray cPulleys() As HostShape) As HostShape
        cDoc.Selection.Clear()
        cDoc.Selection.AddRange(cPulleys)
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top", right:=True)
        Call New PROGears.Placement().CreateBelt(objHook, objHook.application.ZIronCADApp)
        ' Apply on the belt the drop built builds nothing, and shows no Error.
        Dim dlg As PROGears.dlgPulleyBelt = Application.OpenForms.OfType(Of PROGears.dlgPulleyBelt)().Single()
        dlg.btnApply.PerformClick()
        Assert.False(dlg.PanelError.Visible)
        dlg.btnOk.PerformClick()
        Return cDoc.AllElements().Single(Function(s) s.Name.StartsWith("HTD-"))
    End Function

    Private Shared Function DropPulley(ByVal cDoc As HostDoc, ByVal dX As Double) As HostShape
        Call New PROGears.Placement().CreatePulley(HostHook.Drop(cDoc, "Plate", face:="Top", point:={dX, 0.02, 0.01}))
        Dialog().ComboPulleyZ.SelectedItem = "24"
        Dialog().btnOk.PerformClick()
        Dim cPulley As HostShape = cDoc.AllElements().Last(Function(s) s.Name = "HTD5M-24-15")
        cPulley.Name = "Pulley" & dX
        Return cPulley
    End Function

    <Fact>
    Public Sub ARightDropOnTwoSelectedPulleysWrapsABeltRoundThem()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBelt As HostShape = RightDropBelt(cDoc, DropPulley(cDoc, 0.05), DropPulley(cDoc, 0.15))

        ' Two straight spans of the centre distance and half a turn round each pulley (outside
        ' diameter 37.06 mm and 0.2 mm clearance): 2 x 100 + pi x 37.46 = 317.68 mm.
        Assert.Equal("HTD-317.68-5M-15", cBelt.Name)
        Assert.Equal("HTD 5M timing belt 15 mm", cBelt.BOMDescription)
        Assert.Equal({0.05, 0.02, 0.01}, Rounded(cBelt.GlobalMatrix.Skip(12).Take(3)))
    End Sub

    <Fact>
    Public Sub TheToolbarBeltCommandWrapsTheSelectedPulleys()
        Dim cDoc As HostDoc = OpenScene()
        Dim cFirst As HostShape = DropPulley(cDoc, 0.05)
        Dim cSecond As HostShape = DropPulley(cDoc, 0.15)
        cDoc.Selection.Clear()
        cDoc.Selection.AddRange({cFirst, cSecond})

        ' The toolbar command behind its licence check, on the running host.
        Call New PROGears.BeltPulley With {.IZBaseApp = cDoc.Application}.BeltCommandAfterLicence(cDoc.Application)
        Application.OpenForms.OfType(Of PROGears.dlgPulleyBelt)().Single().btnOk.PerformClick()

        Assert.Equal("HTD-317.68-5M-15", cDoc.AllElements().Single(Function(s) s.Name.StartsWith("HTD-")).Name)
    End Sub

    <Fact>
    Public Sub WithoutLicenceTheToolbarBeltCommandBuildsNothing()
        Dim cDoc As HostDoc = OpenScene()
        cDoc.Selection.Clear()
        cDoc.Selection.AddRange({DropPulley(cDoc, 0.05), DropPulley(cDoc, 0.15)})

        cDoc.Application.ClickCommand("PROGears.CmdCreateBelt")

        Assert.Empty(Application.OpenForms.OfType(Of PROGears.dlgPulleyBelt)())
        Assert.Empty(cDoc.AllElements().Where(Function(s) s.Name.StartsWith("HTD-")))
    End Sub

    <Fact>
    Public Sub ARightDropOnOnePulleyAndThePlateAsksForThePulleys()
        Dim cDoc As HostDoc = OpenScene()
        Dim cPulley As HostShape = DropPulley(cDoc, 0.05)
        cDoc.Selection.Clear()
        cDoc.Selection.AddRange({cPulley, Named(cDoc, "Plate")})

        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top", right:=True)
        Call New PROGears.Placement().CreateBelt(objHook, objHook.application.ZIronCADApp)

        ' One pulley carries no belt: the pulley selection dialog opens, not the belt dialog.
        Assert.Single(Application.OpenForms.OfType(Of PROGears.dlgSelectPulleys)())
        Assert.Empty(Application.OpenForms.OfType(Of PROGears.dlgPulleyBelt)())
    End Sub

    <Fact>
    Public Sub ARackFromTheRackTabIsBuiltFromTheTable()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As PROGears.dlgGears = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(1)
        dlg.ComboRackM.SelectedItem = "2"
        ' A new rack starts with a length in its box.
        Assert.Equal("100", dlg.txtRackLength.Text)
        ' A new rack keeps the length typed (not the 100 it gets with none).
        dlg.txtRackLength.Text = "150"
        dlg.btnOk.PerformClick()

        Dim cRack As HostShape = Named(cDoc, "RK-M2")
        Assert.Equal("Straight tooth rack, 20 deg pressure angle", cRack.BOMDescription)
        Assert.Equal("18", Prop(cRack, "Pitch height"))
        Assert.Equal("150", Prop(cRack, "Length"))
        Assert.Equal("20", Prop(cRack, "Thickness"))
        Assert.Equal(0.15, cRack.Children.Single(Function(s) s.Name = "SpurGear Rack").Size(0), 6)
    End Sub

    <Fact>
    Public Sub ASpurDroppedOnAPlacedRackMeetsItsPitchLine()
        For Each strUnits As String In {"mm", "in"}
            Dim cDoc As HostDoc = OpenScene(strUnits)
            Dim dlg As PROGears.dlgGears = DropOnPlate(cDoc)
            dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(1)
            dlg.btnOk.PerformClick()
            Dim cRack As HostShape = Named(cDoc, "RK-M1")
            ' The rack stands 50 mm along the plate; in inches it is turned a quarter about Z too.
            If strUnits = "in" Then cRack.PositionMatrix = {0, 1, 0, 0, -1, 0, 0, 0, 0, 0, 1, 0, 0.05, 0.02, 0.01, 1}
            Call New PROGears.Placement().CreateGears(HostHook.Drop(cDoc, "RK-M1", point:={0.01, 0.005, 0.015}))
            ' The preview's pitch circle (20 mm) on the rack's pitch line (14 mm up): its axis 24 mm up the rack,
            ' 10 mm along it, where it was picked.
            Dim cGear As HostShape = Named(cDoc, "SG-M1-Z20")
            ' The preview's axis from the rack's origin along the rack's local x (axis 0) or y (axis 1).
            Dim fAlongRack = Function(iAxis As Integer) {0, 1, 2}.Sum(Function(i) (cGear.GlobalMatrix(12 + i) - cRack.GlobalMatrix(12 + i)) * cRack.GlobalMatrix(4 * iAxis + i))
            Assert.Equal(0.024, fAlongRack(1), 6)
            Assert.Equal(0.01, fAlongRack(0), 6)
            Dialog().btnCancel.PerformClick()
            ' The rack on a side face (normal +X), its local x straight down; in inches on a face tilted 30 deg about Y.
            cRack.PositionMatrix = If(strUnits = "mm", {0, 0, -1, 0, 0, 1, 0, 0, 1, 0, 0, 0, 0.1, 0.02, 0.05, 1}, {Math.Sqrt(0.75), 0, 0.5, 0, 0, 1, 0, 0, -0.5, 0, Math.Sqrt(0.75), 0, 0.1, 0.02, 0.05, 1})
            Call New PROGears.Placement().CreateGears(HostHook.Drop(cDoc, "RK-M1", point:={0.01, 0.005, 0.015}))
            cGear = Named(cDoc, "SG-M1-Z20")
            Assert.Equal(0.01, fAlongRack(0), 6)
            Dialog().btnCancel.PerformClick()
        Next
        ' A plate spur on an M1.5 rack shows and is named with the rack's module.
        Dim cDoc15 As HostDoc = OpenScene()
        Dim dlgRack As PROGears.dlgGears = DropOnPlate(cDoc15)
        dlgRack.TabTypes.SelectedTab = dlgRack.TabTypes.Tabs(1)
        dlgRack.ComboRackM.SelectedItem = "1.5"
        dlgRack.btnOk.PerformClick()
        Call New PROGears.Placement().CreateGears(HostHook.Drop(cDoc15, "RK-M1.5", point:={0.01, 0.005, 0.015}))
        Dialog().ComboSpurType.SelectedIndex = 1
        Assert.Equal("1.5", Dialog().ComboSpurM.SelectedItem)
        Dialog().btnOk.PerformClick()
        Assert.Single(cDoc15.AllElements().Where(Function(s) s.Name = "SGP-M1.5-Z20"))
    End Sub

    <Fact>
    Public Sub ASprocketFromTheSprocketTabIsBuiltFromTheTable()
        Dim cDoc As HostDoc = OpenScene("in")
        Dim dlg As PROGears.dlgGears = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(3)
        dlg.ComboSprocketZ.SelectedItem = "15"
        dlg.btnOk.PerformClick()

        Dim cSprocket As HostShape = Named(cDoc, "SP08B1-Z15")
        Assert.Equal("61.08", Prop(cSprocket, "Pitch diameter"))
        Assert.Equal("12.7", Prop(cSprocket, "Chain pitch"))
        ' The toothed plate of the outside diameter and tooth width, the hub and its bore.
        Assert.Equal({0.0674, 0.0674, 0.0072}, Rounded(cSprocket.Children.Single(Function(s) s.Name = "Sprocket").Size))
        Assert.Equal({0.042, 0.042, 0.025}, Rounded(cSprocket.Children.Single(Function(s) s.Name = "Side Hub").Size))
        ' The set screw (a scene in inches): an M6 thread (024's hole) from the hub's rim (radius
        ' 21 mm) to the keyway, 21 - 6 - 1.8 = 13.2 mm deep; its outline (metres in the model) of
        ' the tapping radius (6 - 0.5) / 2 = 2.75 mm down to that depth.
        Dim cScrew As HostShape = cSprocket.Children.Single(Function(s) s.ShapeType = 10 AndAlso s.Name.StartsWith("Hole M"))
        Assert.Equal("Hole M6x.5", cScrew.Name)
        Assert.Equal(0.021, cScrew.PositionMatrix(12), 6)
        Dim cOutline As HostComponent = cScrew.Component(14).Profile.Component(3)
        Assert.Equal({0.00275, -0.0132}, Rounded(cOutline.Curves(5).Args))
    End Sub

    <Fact>
    Public Sub DoubleClickingABeltRebuildsItRoundItsMovedPulleys()
        Dim cDoc As HostDoc = OpenScene()
        Dim cFirst As HostShape = DropPulley(cDoc, 0.05)
        Dim cSecond As HostShape = DropPulley(cDoc, 0.15)
        Dim cBelt As HostShape = RightDropBelt(cDoc, cFirst, cSecond)
        cSecond.PositionMatrix = cSecond.PositionMatrix.Select(Function(d, i) If(i = 12, 0.2, d)).ToArray()

        Dim cRebuild As New PROGears.BeltPulley
        GetType(PROGears.BeltPulley).GetField("m_cIZBase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(cRebuild, cDoc.Application.ZIronCADApp)
        cRebuild.RebuildBelt(cBelt)

        ' 50 mm further apart: two straight spans 100 mm longer.
        Assert.Equal("HTD-417.68-5M-15", cBelt.Name)
        Assert.Single(cDoc.AllElements().Where(Function(s) s.Name.StartsWith("HTD-")))

        ' One pulley left carries no outline, and the belt stays a belt that opens on a double-click.
        cSecond.Delete()
        cRebuild.RebuildBelt(cBelt)
        Assert.Equal("{B449749C-3877-4184-90E5-67CFE9012487}", cBelt.Behaviour)
    End Sub

    <Fact>
    Public Sub ABeltRoundThreePulleysCarriesTheLengthOfItsOutline()
        ' A scene in inches: the belt's length stays in the pulley table's millimetres.
        Dim cDoc As HostDoc = OpenScene("in")
        Dim cFirst As HostShape = DropPulley(cDoc, 0.05)
        Dim cSecond As HostShape = DropPulley(cDoc, 0.11)
        Dim cThird As HostShape = DropPulley(cDoc, 0.05)
        cThird.PositionMatrix = cThird.PositionMatrix.Select(Function(d, i) If(i = 13, 0.1, d)).ToArray()

        ' Straight spans along the 60, 80, 100 mm triangle of the centres and a whole turn
        ' round a pulley (37.06 mm and 0.2 mm clearance): 240 + pi x 37.46 = 357.68 mm.
        Assert.Equal("HTD-357.68-5M-15", RightDropBelt(cDoc, cFirst, cSecond, cThird).Name)

        ' Centres (50, 20), (110, 20), (170, 50) mm: the belt turns 26.57 deg round the middle
        ' pulley, between tangent points at -90 and -63.43 deg: 60 + 67.08 + 123.69 + pi x 37.46 = 368.46 mm.
        cDoc = OpenScene()
        cFirst = DropPulley(cDoc, 0.05)
        cSecond = DropPulley(cDoc, 0.11)
        cThird = DropPulley(cDoc, 0.17)
        cThird.PositionMatrix = cThird.PositionMatrix.Select(Function(d, i) If(i = 13, 0.05, d)).ToArray()
        Assert.Equal("HTD-368.46-5M-15", RightDropBelt(cDoc, cFirst, cSecond, cThird).Name)
    End Sub

    <Fact>
    Public Sub ALeftDropAsksForThePulleysThenWrapsTheBelt()
        Dim cDoc As HostDoc = OpenScene()
        Dim cFirst As HostShape = DropPulley(cDoc, 0.05)
        Dim cSecond As HostShape = DropPulley(cDoc, 0.15)
        cDoc.Selection.Clear()
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        Call New PROGears.Placement().CreateBelt(objHook, objHook.application.ZIronCADApp)
        Dim dlgPick As PROGears.dlgSelectPulleys = Application.OpenForms.OfType(Of PROGears.dlgSelectPulleys)().Single()

        ' The user picks the two pulleys and comes back to the dialog, which then enables Next.
        cDoc.Selection.AddRange({cFirst, cSecond})
        Assert.False(dlgPick.btnNext.Enabled)
        ' Under Xvfb (no window manager) the focus follows the pointer: it comes back onto the dialog.
        Cursor.Position = dlgPick.PointToScreen(New Point(4, 4))
        dlgPick.Activate()
        Application.DoEvents()
        Assert.True(dlgPick.btnNext.Enabled)
        dlgPick.btnNext.PerformClick()
        dlgPick.btnOk.PerformClick()
        Application.OpenForms.OfType(Of PROGears.dlgPulleyBelt)().Single().btnOk.PerformClick()

        Assert.Equal("HTD-317.68-5M-15", cDoc.AllElements().Single(Function(s) s.Name.StartsWith("HTD-")).Name)
    End Sub

    <Fact>
    Public Sub DoubleClickingAPulleyAndApplyingOtherTeethRebuildsIt()
        Dim cDoc As HostDoc = OpenScene()
        Dim cPulley As HostShape = DropPulley(cDoc, 0.05)

        Call New PROGears.Pulley().EditPulley(cPulley)
        Dim dlg As PROGears.dlgGears = Dialog()
        Assert.Equal("24", dlg.ComboPulleyZ.SelectedItem)
        dlg.ComboPulleyZ.SelectedItem = "30"
        dlg.btnOk.PerformClick()

        Assert.Equal("HTD5M-30-15", cPulley.Name)
        Assert.Equal({0.04661, 0.04661, 0.021}, Rounded(cPulley.Children.Single(Function(s) s.Name = "Pulley").Size))
    End Sub

    <Fact>
    Public Sub DoubleClickingARackOrASprocketOpensItsTabOnIt()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As PROGears.dlgGears = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(1)
        dlg.ComboRackM.SelectedItem = "2"
        dlg.txtRackLength.Text = "100"
        dlg.btnOk.PerformClick()
        Dim cRack As HostShape = Named(cDoc, "RK-M2")

        Call New PROGears.Rack().EditRack(cRack)
        dlg = Dialog()
        Assert.Equal(1, dlg.TabTypes.SelectedTab.Index)
        Assert.Equal("2", dlg.ComboRackM.SelectedItem)
        dlg.ComboRackM.SelectedItem = "3"
        dlg.btnApply.PerformClick()
        ' A length typed after an Apply is built on the next Apply.
        dlg.txtRackLength.Text = "120"
        dlg.btnApply.PerformClick()
        Assert.Equal(0.12, cRack.Children.Single(Function(s) s.Name = "SpurGear Rack").Size(0), 6)
        dlg.btnOk.PerformClick()
        Assert.Equal("RK-M3", cRack.Name)
        Assert.Equal("27", Prop(cRack, "Pitch height"))

        dlg = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(3)
        dlg.btnOk.PerformClick()
        Dim cSprocket As HostShape = Named(cDoc, "SP08B1-Z12")
        Call New PROGears.Sprocket().EditSprocket(cSprocket)
        dlg = Dialog()
        Assert.Equal(3, dlg.TabTypes.SelectedTab.Index)
        dlg.ComboSprocketZ.SelectedItem = "20"
        dlg.btnOk.PerformClick()
        Assert.Equal("SP08B1-Z20", cSprocket.Name)
    End Sub

    <Fact>
    Public Sub ABevelPairFromTheBevelTabIsBuiltFromTheTable()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As PROGears.dlgGears = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(2)
        dlg.ComboBevelM.SelectedItem = "2"
        dlg.btnOk.PerformClick()

        ' A crown and its pinion (1:1), the pinion's axis at right angles to the crown's.
        Dim cPair As List(Of HostShape) = cDoc.AllElements().Where(Function(s) s.Name = "BG-M2-Z20").ToList()
        Assert.Equal(2, cPair.Count)
        For Each cGear As HostShape In cPair
            Assert.Equal({0.04283, 0.04283, 0.022}, Rounded(cGear.Children.Single(Function(s) s.Name = "Bevel Gear").Size))
        Next
        Dim dAxis1 As Double() = cPair(0).GlobalMatrix.Skip(8).Take(3).ToArray()
        Dim dAxis2 As Double() = cPair(1).GlobalMatrix.Skip(8).Take(3).ToArray()
        Assert.Equal(0, dAxis1(0) * dAxis2(0) + dAxis1(1) * dAxis2(1) + dAxis1(2) * dAxis2(2), 6)

        ' A double-click opens the bevel tab on the crown.
        cPair(0).CustomProps.Add(New HostProp With {.Name = "Supplier", .Value = "ACME"})
        Call New PROGears.Bevel().EditBevel(cPair(0))
        dlg = Dialog()
        Assert.Equal(2, dlg.TabTypes.SelectedTab.Index)
        Assert.Equal("2", dlg.ComboBevelM.SelectedItem)
        ' Another module applied rebuilds the crown, which keeps its own custom property.
        dlg.ComboBevelM.SelectedItem = "3"
        dlg.btnApply.PerformClick()
        Assert.Equal("BG-M3-Z20", cPair(0).Name)
        Assert.Equal("ACME", Prop(cPair(0), "Supplier"))
    End Sub
End Class
