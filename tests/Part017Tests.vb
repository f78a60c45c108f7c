Imports System.IO
Imports Microsoft.Win32
Imports ICStandIn
Imports Xunit

''' <summary>
''' 017 bearings: a bearing dropped on a circular edge is sized from the shipped tables
''' (DataFiles/Norme/UNI/Bearings.ini and Bearings/*.dat), built as spin-profile rings (and rolling
''' elements when detailed) with BOM data, custom properties and density; a double-click edits it.
''' The licence checks refuse (the stand-in), so the runs start right behind them
''' (Placement.PlaceAndShowDialog with a valid licence, the dialog opened as DblClick opens it).
''' </summary>
Public Class Part017Tests
    Implements IDisposable

    Private ReadOnly m_saved As New List(Of Action)

    Public Sub New()
        For Each kv In {({"", "NormeDir", RepoRoot & "/DataFiles/"}), ({"", "PrefsDir", RepoRoot & "/Prefs"}),
                        ({"Bearings\\", "Norme#0", "UNI"}), ({"Bearings\\", "Norme Dir#0", "Norme\UNI\"}),
                        ({"Bearings\\", "Data#0", "Bearings\"}), ({"Bearings\\", "File INI#0", "Bearings.ini"})}
            Dim strSub As String = kv(0), strName As String = kv(1)
            Dim strOld As Object = CodeKey(strSub).GetValue(strName)
            CodeKey(strSub).SetValue(strName, kv(2))
            m_saved.Add(Sub()
                            If strOld Is Nothing Then CodeKey(strSub).DeleteValue(strName, False) Else CodeKey(strSub).SetValue(strName, strOld)
                        End Sub)
        Next
        ClearSettings()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of Cuscinetti.dlgBearings)().ToList()
            f.Dispose()
        Next
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
        ClearSettings()
    End Sub

    Private Shared Sub ClearSettings()
        Try
            DeleteSetting("IronPROXT-Bearings")
        Catch
        End Try
    End Sub

    ''' <summary>The suite's keys as the part's code names them (Mono keeps a key opened under another spelling apart).</summary>
    Private Shared Function CodeKey(ByVal strSub As String) As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\" & strSub)
    End Function

    Private Shared Function OpenScene() As HostDoc
        Return New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
    End Function

    ''' <summary>A drop on the shaft's top rim (20 mm), right behind the licence check.</summary>
    Private Shared Function DropOnShaft(ByVal cDoc As HostDoc) As Cuscinetti.dlgBearings
        Return New Cuscinetti.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
    End Function

    Private Shared Function Bearings(ByVal cDoc As HostDoc) As List(Of HostShape)
        Return cDoc.FindByName("Assembly1").Children.Where(Function(s) s.Name <> "Plate" AndAlso s.Name <> "Shaft").ToList()
    End Function

    Private Shared Function Prop(ByVal cShape As HostShape, ByVal strName As String) As String
        Dim p = cShape.CustomProps.FirstOrDefault(Function(c) c.Name = strName)
        Return If(p Is Nothing, Nothing, CStr(p.Value))
    End Function

    Private Shared Function Names(ByVal cShape As HostShape) As String()
        Return cShape.Children.Select(Function(c) c.Name).ToArray()
    End Function

    <Fact>
    Public Sub ABallBearingDroppedOnTheShaftRimIsSizedFromTheTableAndBuiltWithItsBOMData()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Cuscinetti.dlgBearings = Nothing
        Assert.Empty(Messages(Sub() dlg = DropOnShaft(cDoc)))
        Assert.Equal("20", dlg.ComboDiamInt.SelectedItem)
        Assert.Equal("6204", dlg.txtCode.Text)

        dlg.btnOk.PerformClick()

        Dim cBearing As HostShape = Bearings(cDoc).Single()
        Assert.Equal("BB6204", cBearing.Name)
        Assert.Equal("BB6204", cBearing.BOMPartNumber)
        Assert.Equal("Deep groove ball bearing ISO 15 62 6204", cBearing.BOMDescription)
        Assert.Equal(7800, cBearing.Density, 3)
        Assert.Equal("6204", Prop(cBearing, "Measure"))
        Assert.Equal("Bearing works", Prop(cBearing, "Supplier"))
        Assert.Equal("Open", Prop(cBearing, "Seal"))
        Assert.Equal({"Inside Ring", "Outside Ring"}, Names(cBearing))
        Dim dPos() As Double = cBearing.PositionMatrix
        Assert.Equal(0.05, dPos(12), 6)
        Assert.Equal(0.09, dPos(14), 6)
        Assert.Equal(0, Cuscinetti.Utils.GetFamilyOfComponent(cBearing))
    End Sub

    <Fact>
    Public Sub ClosingTheDropDialogWithoutApplyRemovesThePreview()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Cuscinetti.dlgBearings = Nothing
        Messages(Sub() dlg = DropOnShaft(cDoc))
        Assert.Single(Bearings(cDoc))
        dlg.btnCancel.PerformClick()
        Assert.Empty(Bearings(cDoc))
    End Sub

    <Fact>
    Public Sub ADoubleClickedBallBearingTakesAnotherSizeOnApply()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Cuscinetti.dlgBearings = Nothing
        Messages(Sub() dlg = DropOnShaft(cDoc))
        dlg.btnOk.PerformClick()
        Dim cBearing As HostShape = Bearings(cDoc).Single()
        cBearing.CustomProps.Insert(0, New HostProp With {.Name = "Note"}) ' a property without a value still opens the editor

        Dim dlgEdit As Cuscinetti.dlgBearings = Nothing
        Assert.Empty(Messages(Sub() dlgEdit = New Cuscinetti.IPBallBearing().OpenEditor(cBearing, True)))
        Assert.Equal("6204", dlgEdit.txtCode.Text)
        dlgEdit.ComboDiamInt.SelectedItem = "25"
        dlgEdit.TogglePNPrefix.Checked = True ' a size changed with BOM data still rebuilds the bearing (issue 78)
        dlgEdit.btnOk.PerformClick()

        Assert.Same(cBearing, Bearings(cDoc).Single())
        Assert.Equal("BB6205", cBearing.Name)
        Assert.Equal(0.0125, cBearing.Children(0).Children(0).Component(3).Profile.Component(3).Curves(0).Args(0), 9) ' the bore's radius
        Assert.Equal("6205", Prop(cBearing, "Measure"))
        Assert.Equal({"Inside Ring", "Outside Ring"}, Names(cBearing))
    End Sub

    ''' <summary>Thrust bearings read their own templates (family 2) and the custom titles file of their row.</summary>
    <Fact>
    Public Sub ADetailedSphericalRollerThrustBearingIsBuiltWithItsOwnTemplates()
        SaveSetting("IronPROXT-Bearings", "Bearings", "Family", "2")
        SaveSetting("IronPROXT-Bearings", "Bearings", "Component3", "4")
        SaveSetting("IronPROXT-Bearings", "Bearings", "ComponentAct", "4")
        SaveSetting("IronPROXT-Bearings", "Bearings", "Detailed3", "1")
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Cuscinetti.dlgBearings = Nothing
        Assert.Empty(Messages(Sub() dlg = DropOnShaft(cDoc)))
        dlg.btnOk.PerformClick()

        Dim cBearing As HostShape = Bearings(cDoc).Single()
        Assert.Equal("TS51104", cBearing.BOMPartNumber)
        Assert.Equal(7800, cBearing.Density, 3)
        Assert.Equal("Spherical roller thrust bearing ISO 104 511 51104", cBearing.BOMDescription)
        Assert.Equal("Bearing works", Prop(cBearing, "Supplier"))
        Assert.Equal({"BottomRing", "TopRing", "Rollers"}, Names(cBearing))
        Assert.Equal(2, Cuscinetti.Utils.GetFamilyOfComponent(cBearing))
    End Sub

    <Fact>
    Public Sub ARollerBearingGetsTheCustomPropertiesOfItsOwnRow()
        SaveSetting("IronPROXT-Bearings", "Bearings", "Family", "1")
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Cuscinetti.dlgBearings = Nothing
        Assert.Empty(Messages(Sub() dlg = DropOnShaft(cDoc)))
        dlg.btnOk.PerformClick()

        Dim cBearing As HostShape = Bearings(cDoc).Single()
        Assert.Equal("RBNU204", cBearing.BOMPartNumber)
        Assert.Equal(7800, cBearing.Density, 3)
        Assert.Equal("Bearing works", Prop(cBearing, "Supplier"))
        Assert.Equal("Polyamide", Prop(cBearing, "Cage"))
    End Sub

    ''' <summary>The N and the tapered roller bearings (types 2 and 5) have an inner and an outer ring of their own.</summary>
    <Fact>
    Public Sub TheNAndTheTaperedRollerBearingsHaveTheirOwnOuterRing()
        SaveSetting("IronPROXT-Bearings", "Bearings", "Component2", "2")
        SaveSetting("IronPROXT-Bearings", "Bearings", "ComponentAct", "2")
        Dim cDoc As HostDoc = OpenScene()
        Dim cBearing As HostShape = DropAndOk(cDoc, "1")
        Assert.Equal("RNNU204", cBearing.BOMPartNumber)
        Assert.Equal({"InsideRing", "OutsideRing"}, Names(cBearing))

        ' The tapered bearing's cup: its face slopes at the table's 14 degree contact angle over
        ' the cup's width (11.2 mm) from its small bore (38.9 mm), in metres.
        SaveSetting("IronPROXT-Bearings", "Bearings", "Component2", "5")
        SaveSetting("IronPROXT-Bearings", "Bearings", "ComponentAct", "5")
        cDoc = OpenScene()
        cBearing = DropAndOk(cDoc, "1")
        Assert.Equal("RTNU204", cBearing.BOMPartNumber)
        Dim cCup = cBearing.Children(1).Children(0).Component(3).Profile.Component(3).Curves
        Assert.Equal(0.01945 + Math.Tan(14 * Math.PI / 180) * 0.0112, cCup(3).Args(0), 9)
    End Sub

    ''' <summary>Opens the thrust bearing's editor (licensed), picks another bore and applies.</summary>
    Private Shared Sub ApplyThrustBore(ByVal cBearing As HostShape, ByVal strBore As String)
        Dim dlgEdit As Cuscinetti.dlgBearings = Nothing
        Assert.Empty(Messages(Sub() dlgEdit = New Cuscinetti.IPThrustBearing().OpenEditor(cBearing, True)))
        dlgEdit.ComboDiamInt.SelectedItem = strBore
        dlgEdit.btnApply.PerformClick()
        dlgEdit.Close()
    End Sub

    Private Shared Function DropAndOk(ByVal cDoc As HostDoc, ByVal strFamily As String) As HostShape
        SaveSetting("IronPROXT-Bearings", "Bearings", "Family", strFamily)
        Dim dlg As Cuscinetti.dlgBearings = Nothing
        Messages(Sub() dlg = DropOnShaft(cDoc))
        dlg.btnOk.PerformClick()
        Return Bearings(cDoc).Last()
    End Function

    <Fact>
    Public Sub ADoubleClickedRollerBearingBecomesAnAssemblyOfAnotherSize()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBearing As HostShape = DropAndOk(cDoc, "1")
        Assert.Equal("RBNU204", cBearing.BOMPartNumber)
        cBearing.CustomProps.Insert(0, New HostProp With {.Name = "Note"}) ' a property without a value still opens the editor

        Dim dlgEdit As Cuscinetti.dlgBearings = Nothing
        Assert.Empty(Messages(Sub() dlgEdit = New Cuscinetti.IPRollerBearing().OpenEditor(cBearing, True)))
        dlgEdit.ComboDiamInt.SelectedItem = "25"
        dlgEdit.ComboShapeType.SelectedIndex = 1
        dlgEdit.btnOk.PerformClick()

        Dim cNew As HostShape = Bearings(cDoc).Single()
        Assert.Equal("RBNU205", cNew.BOMPartNumber)
        Assert.Equal("assembly", cNew.Kind)
        Assert.Equal(1, Cuscinetti.Utils.GetFamilyOfComponent(cNew))
    End Sub

    <Fact>
    Public Sub ADoubleClickedThrustBearingTakesAnotherSizeOnApply()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBearing As HostShape = DropAndOk(cDoc, "2")
        Assert.Equal("TB51104", cBearing.BOMPartNumber)
        cBearing.CustomProps.Insert(0, New HostProp With {.Name = "Note"}) ' a property without a value still opens the editor

        ApplyThrustBore(cBearing, "25")

        Assert.Equal("TB51105", Bearings(cDoc).Single().BOMPartNumber)
        Assert.Equal("51105", Prop(Bearings(cDoc).Single(), "Measure"))
    End Sub

    ''' <summary>A double direction thrust bearing (type 2) in an inch scene has the middle ring of the mm scene, in metres.</summary>
    <Fact>
    Public Sub ADoubleDirectionThrustBearingInAnInchSceneHasTheMillimetreMiddleRing()
        SaveSetting("IronPROXT-Bearings", "Bearings", "Component3", "2")
        SaveSetting("IronPROXT-Bearings", "Bearings", "ComponentAct", "2")
        Dim cDoc As HostDoc = OpenScene()
        cDoc.Units = "in"
        Dim cBearing As HostShape = DropAndOk(cDoc, "2")
        Assert.Equal("TD51104", cBearing.BOMPartNumber)
        ' The groove arc of the middle ring's lower face, as in the mm scene (inside the 0.01-0.0175 m ring).
        Dim cCurves = cBearing.Children(1).Children(0).Component(3).Profile.Component(3).Curves
        Assert.Equal(0.0142022655737, cCurves(1).Args(0), 9)
        Assert.Equal(0.0155477344263, cCurves(2).Args(0), 9)

        ' Edited to bore 25 (TD51105): the bottom ring's groove (bulge times chord) stays above its lower face.
        ApplyThrustBore(cBearing, "25")
        Assert.Equal("TD51105", Bearings(cDoc).Single().BOMPartNumber)
        cCurves = Bearings(cDoc).Single().Children(0).Children(0).Component(3).Profile.Component(3).Curves
        Assert.InRange(cCurves(2).Args(1) - cCurves(4).Args(2) * (cCurves(3).Args(0) - cCurves(4).Args(0)), 0.0, cCurves(2).Args(1))
        ' The washer's fillets fit its walls: r no larger than the wall's height.
        Assert.InRange(cCurves(7).Args(1), 0.0, cCurves(2).Args(1))
    End Sub

    ''' <summary>A double row ball bearing (type 4) of bore 40, outside 80 and thickness 23 is built 30.2 mm thick in an inch scene too.</summary>
    <Fact>
    Public Sub AWideDoubleRowBallBearingInAnInchSceneIsBuiltWithItsMillimetreThickness()
        Dim strNorme As String = Path.Combine(Path.GetTempPath(), "p017-" & Guid.NewGuid().ToString("N")) & "/"
        My.Computer.FileSystem.CopyDirectory(Path.Combine(RepoRoot, "DataFiles", "Norme"), strNorme & "Norme")
        File.AppendAllText(strNorme & "Norme/UNI/Bearings/Ball62.dat", "4208|40|80|23|30.7|24|9500|0.54|9|#Seal=Open|4208" & vbLf)
        CodeKey("").SetValue("NormeDir", strNorme)
        SaveSetting("IronPROXT-Bearings", "Bearings", "Component1", "4")
        SaveSetting("IronPROXT-Bearings", "Bearings", "ComponentAct", "4")
        Dim cDoc As HostDoc = OpenScene()
        cDoc.Units = "in"
        Dim dlg As Cuscinetti.dlgBearings = Nothing
        Messages(Sub() dlg = DropOnShaft(cDoc))
        dlg.ComboDiamInt.SelectedItem = "40"
        Assert.Equal("4208", dlg.txtCode.Text)
        dlg.btnOk.PerformClick()
        Directory.Delete(strNorme, True)

        Dim cBearing As HostShape = Bearings(cDoc).Single()
        Assert.Equal("BD4208", cBearing.BOMPartNumber)
        ' The outside ring's profile rises from 0 to the thickness, in metres.
        Assert.Equal(0.0302, cBearing.Children(1).Children(0).Component(3).Profile.Component(3).Curves(2).Args(1), 9)
    End Sub

    ''' <summary>A bearing built as a part is one of the suite's bearings: selecting it while another is edited moves the editor to it.</summary>
    <Fact>
    Public Sub SelectingAnotherBearingPartWhileEditingMovesTheEditorToIt()
        Dim cDoc As HostDoc = OpenScene()
        Dim cFirst As HostShape = DropAndOk(cDoc, "0")
        Dim dlgEdit As Cuscinetti.dlgBearings = Nothing
        Messages(Sub() dlgEdit = New Cuscinetti.IPBallBearing().OpenEditor(cFirst, True))
        dlgEdit.ComboDiamInt.SelectedItem = "25"
        dlgEdit.btnOk.PerformClick()
        Dim cSecond As HostShape = DropAndOk(cDoc, "0")
        Assert.Equal("part", cSecond.Kind)

        Messages(Sub() dlgEdit = New Cuscinetti.IPBallBearing().OpenEditor(cFirst, True))
        Assert.Equal("6205", dlgEdit.txtCode.Text)
        cDoc.SelectItem(cSecond)
        Dim miActivated = GetType(Cuscinetti.dlgBearings).GetMethod("dlgBearings_Activated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        miActivated.Invoke(dlgEdit, {Nothing, EventArgs.Empty})
        Assert.Equal("6204", dlgEdit.txtCode.Text)
        Assert.False(Cuscinetti.Utils.isAnIronPROBearing(cDoc.FindByName("Shaft")))
    End Sub

    ''' <summary>A change of the BOM data alone keeps the bearing's stored row (sizes, unit) and custom data.</summary>
    <Fact>
    Public Sub APrefixAloneIsAddedToThePartNumberAndTheStoredSizesStay()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBearing As HostShape = DropAndOk(cDoc, "0")
        Dim dlgEdit As Cuscinetti.dlgBearings = Nothing
        Messages(Sub() dlgEdit = New Cuscinetti.IPBallBearing().OpenEditor(cBearing, True))
        dlgEdit.TogglePNPrefix.Checked = True
        dlgEdit.txtBOMPrefix.Text = "X-"
        dlgEdit.btnOk.PerformClick()

        Assert.Equal("X-BB6204", cBearing.BOMPartNumber)
        Assert.Equal("Open", Prop(cBearing, "Seal"))
        Dim cStored As New Cuscinetti.IPBallBearing(cBearing)
        Assert.Equal(20, cStored.DiameterInternal)
        Assert.Equal(47, cStored.DiameterExternal)
        Assert.Equal(ICAOCommon.UnitUtils.ICUnit.iMILLIMETERS, cStored.UnitOfMeasure)
    End Sub

    ''' <summary>Dropped on a flat face there is no diameter to match: the saved size goes at the picked point, unturned.</summary>
    <Fact>
    Public Sub ABearingDroppedOnAFaceTakesTheSavedSizeAtThePickedPoint()
        SaveSetting("IronPROXT-Bearings", "Bearings", "IDDiamInt", "1")
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Cuscinetti.dlgBearings = Nothing
        Messages(Sub() dlg = New Cuscinetti.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Plate", face:="Top", point:={0.02, 0.01, 0.01}), True))
        Assert.False(dlg.ToggleAuto.Visible)
        dlg.btnOk.PerformClick()

        Dim cBearing As HostShape = Bearings(cDoc).Single()
        Assert.Equal("BB6201", cBearing.BOMPartNumber)
        Dim dPos() As Double = cBearing.PositionMatrix
        Assert.Equal(0.02, dPos(12), 6)
        Assert.Equal(0.01, dPos(13), 6)
        Assert.Equal(0.01, dPos(14), 6)
        Assert.Equal(1, dPos(10), 6)
    End Sub

End Class
