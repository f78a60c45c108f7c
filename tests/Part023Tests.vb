Imports System.IO
Imports System.Reflection
Imports ICStandIn
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' 023 grooves: dropped on a circular edge of a cylinder, the dialog takes the groove's sizes from
''' the shipped DIN 509 tables and Apply cuts the groove into the part; a double-click reopens it
''' for edit, the host's Update follows the cylinder's diameter. The drop's licence check refuses
''' (the stand-in), so the drop is taken up right behind it.
''' </summary>
Public Class Part023Tests

    ''' <summary>A shaft: a cylinder of diameter 20, 30 long, on a collar of diameter 30, 50 high (scene in mm, file in metres); its shoulder edge at z = 50.</summary>
    Private Const SHAFT As String = "<element id=""2"" kind=""part"" name=""Shaft"">" &
        "<edge id=""21"" name=""Shoulder"" geometry=""circle"" point=""0,0,0.05"" normal=""0,0,1"" radius=""0.01"" />" &
        "<face id=""24"" name=""End"" geometry=""plane"" point=""0,0,0.05"" normal=""0,0,1"" />" &
        "<element id=""4"" kind=""shape"" type=""23"" name=""Collar""><component type=""sizebox""><var id=""length"" value=""0.03"" /><var id=""width"" value=""0.03"" /><var id=""height"" value=""0.05"" /></component></element>" &
        "<element id=""3"" kind=""shape"" type=""23"" name=""Cylinder""><component type=""position""><var id=""z"" value=""0.05"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.02"" /><var id=""width"" value=""0.02"" /><var id=""height"" value=""0.03"" /></component></element></element>"

    Private Shared Function OpenScene(Optional ByVal strPart As String = SHAFT) As HostDoc
        Using k = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("NormeDir", Path.Combine(RepoRoot, "DataFiles") & "/")
        End Using
        Registry.CurrentUser.DeleteSubKeyTree("Software\\VB and VBA Program Settings\\IronPROXT-Groove", False)
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p023-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, "<scene name=""Grooves"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" & strPart & "</element></scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    ''' <summary>The drop as it goes on once the licence check has passed.</summary>
    Private Shared Sub DropBehindLicence(ByVal objHook As Object)
        Dim cGroove As New LanteVo.Grooves
        GetType(LanteVo.Grooves).GetField("m_cIZApp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cGroove, objHook.application.ZIronCADApp)
        cGroove.OnDropLicensed(objHook)
    End Sub

    Private Shared Function OpenDialog(ByVal cDoc As HostDoc, Optional ByVal strPart As String = "Shaft", Optional ByVal strEdge As String = "Shoulder") As LanteVo.dlgGroove
        DropBehindLicence(HostHook.Drop(cDoc, strPart, edge:=strEdge))
        Return Application.OpenForms.OfType(Of LanteVo.dlgGroove)().Single()
    End Function

    Private Shared Function Grooves(ByVal cDoc As HostDoc) As List(Of HostShape)
        Return cDoc.AllElements().Where(Function(s) s.Name.StartsWith("Groove")).ToList()
    End Function

    Private Shared Function Data(ByVal cShape As HostShape, ByVal iKind As Integer, ByVal iSlot As Integer) As Object
        Return cShape.Component(34).FindVariable(iKind, iSlot).Value
    End Function

    ''' <summary>The radii the groove's cut profile runs between (metres).</summary>
    Private Shared Function ProfileRadii(ByVal cShape As HostShape) As Double()
        Dim x = cShape.Comps.Where(Function(c) c.HasProfile).SelectMany(Function(c) c.Profile.Comps).SelectMany(Function(c) c.Curves).Where(Function(c) c.Kind <> "fillet").Select(Function(c) c.Args(0)).ToList()
        Return {Math.Round(x.Min(), 6), Math.Round(x.Max(), 6)}
    End Function

    <Fact>
    Public Sub ApplyCutsTheFormEGrooveFromTheTableIntoTheShaft()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = OpenDialog(cDoc)
        Try
            Assert.Equal("DIN 509", dlg.ComboNormative.Text)
            Assert.Equal("E", dlg.ComboType.Text)
            dlg.btnApply.PerformClick()

            Dim cGroove As HostShape = Assert.Single(Grooves(cDoc))
            Assert.Equal("Shaft", cGroove.Parent.Name)
            Assert.Equal("Groove DIN 509 E 0.6x0.3", cGroove.Name)
            Assert.Equal("Grooves", Data(cGroove, 2, 1))
            Assert.Equal(20.0, CDbl(Data(cGroove, 1, 10)))
            Assert.Equal(2.5, CDbl(Data(cGroove, 1, 13)))
            Assert.Equal(3, CInt(Data(cGroove, 1, 9)))
            ' The model in metres: at the shoulder 50 mm up, as wide as b 2.5 mm.
            Assert.Equal(0.05, cGroove.PositionMatrix(14), 9)
            Assert.Equal(0.0025, cGroove.Size(2), 9)
            ' On a shaft: outer, a ring cut t 0.3 deep under radius 10.
            Assert.Equal(0, CInt(Data(cGroove, 1, 5)))
            Assert.Equal({0.0097, 0.016}, ProfileRadii(cGroove))
        Finally
            dlg.Close()
        End Try
    End Sub

    ''' <summary>Drops and applies the table's form E groove; the dialog is closed again.</summary>
    Private Shared Function ApplyGroove(ByVal cDoc As HostDoc) As HostShape
        Dim dlg = OpenDialog(cDoc)
        dlg.btnOk.PerformClick()
        Return Assert.Single(Grooves(cDoc))
    End Function

    <Fact>
    Public Sub DoubleClickOpensTheGrooveForEditAndApplyRebuildsIt()
        Dim cDoc As HostDoc = OpenScene()
        Dim cGroove As HostShape = ApplyGroove(cDoc)

        Dim cEdit As New LanteVo.Grooves
        cEdit.DblClick(cGroove, 0, 0)
        Dim dlg = Application.OpenForms.OfType(Of LanteVo.dlgGroove)().Single()
        Try
            Assert.True(cEdit.OnEdit)
            Assert.Equal(2.5, Val(dlg.txtB.Text))
            dlg.txtB.Text = "3"
            dlg.btnApply.PerformClick()
            Assert.Same(cGroove, Assert.Single(Grooves(cDoc)))
            Assert.Equal(3.0, CDbl(Data(cGroove, 1, 13)))
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UpdateFollowsTheCylindersNewDiameter()
        Dim cDoc As HostDoc = OpenScene()
        Dim cGroove As HostShape = ApplyGroove(cDoc)
        cDoc.FindByName("Cylinder").Size = New Double() {0.1, 0.1, 0.08}

        Dim cHost As New LanteVo.Grooves
        cHost.Update(cGroove)

        ' Diameter 100 takes the DIN 509 E row 80-500: r 1, t 0.4, b 4.
        Assert.Equal(100.0, CDbl(Data(cGroove, 1, 10)))
        Assert.Equal(4.0, CDbl(Data(cGroove, 1, 13)))
        Assert.Equal("Groove DIN 509 E 1x0.4", cGroove.Name)
    End Sub

    <Fact>
    Public Sub TheDrawingCalloutIsReadBackFromTheGroove()
        Dim cDoc As HostDoc = OpenScene()
        Dim cGroove As HostShape = ApplyGroove(cDoc)
        Dim cThreads As New LanteVo.Grooves
        Dim dIn, dOut, dTaper, dLen, dOff, vx, vy, vz As Double
        Dim bHole, bTaper As Boolean

        Assert.True(cThreads.IC2DProjectedThreads_GetProjectedThreadInformation(CType(cGroove, Object), dIn, dOut, dTaper, dLen, dOff, vx, vy, vz, bHole, bTaper))
        Assert.Equal("DIN 509 E 0.6x0.3", cThreads.IC2DProjectedThreads_Callout)
        Assert.False(bHole)
    End Sub

    <Fact>
    Public Sub ADropOnAFaceTellsOfTheBadSelection()
        Dim cDoc As HostDoc = OpenScene()
        Dim bShown As Boolean
        Using tick As New Timer With {.Interval = 50}
            AddHandler tick.Tick, Sub()
                                      For Each f In Application.OpenForms.OfType(Of LanteVo.dlgBadSelection)().ToList()
                                          tick.Stop()
                                          bShown = True
                                          f.Close()
                                      Next
                                  End Sub
            tick.Start()
            DropBehindLicence(HostHook.Drop(cDoc, "Shaft", face:="End"))
        End Using
        Assert.True(bShown)
        Assert.Empty(Grooves(cDoc))
    End Sub

    <Fact>
    Public Sub OnACounterpartTheChamferATakesThePlaceOfTheGroove()
        Dim cDoc As HostDoc = OpenScene()
        Dim cGroove As HostShape = ApplyGroove(cDoc)
        ' The groove is told it sits on the counterpart (slot 6 of its data).
        cGroove.Component(34).FindVariable(1, 6).Value = -1

        Dim cEdit As New LanteVo.Grooves
        cEdit.DblClick(cGroove, 0, 0)
        Dim dlg = Application.OpenForms.OfType(Of LanteVo.dlgGroove)().Single()
        Try
            Assert.True(cEdit.OnCounterPart)
            ' Form F: the chamfer a of the row 18-80 (the table's last field).
            dlg.ComboType.SelectedIndex = 1
            Assert.True(dlg.PanelA.Visible)
            Assert.Equal(0.1, Val(dlg.txtA.Text))
            dlg.btnApply.PerformClick()
            Assert.Same(cGroove, Assert.Single(Grooves(cDoc)))
            Assert.StartsWith("Groove DIN 509 F 0.1x45", cGroove.Name)
            Assert.Equal(0.1, CDbl(Data(cGroove, 1, 16)))
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ADin76GrooveOnAStudIsOuterAndCutsTheTablesDepth()
        ' A stud of diameter 10 on a body of diameter 16; its shoulder edge at z = 20.
        Dim cDoc As HostDoc = OpenScene("<element id=""2"" kind=""part"" name=""Stud"">" &
            "<edge id=""21"" name=""Shoulder"" geometry=""circle"" point=""0,0,0.02"" normal=""0,0,1"" radius=""0.005"" />" &
            "<element id=""3"" kind=""shape"" type=""23"" name=""Body""><component type=""sizebox""><var id=""length"" value=""0.016"" /><var id=""width"" value=""0.016"" /><var id=""height"" value=""0.02"" /></component></element>" &
            "<element id=""4"" kind=""shape"" type=""23"" name=""Thread""><component type=""position""><var id=""z"" value=""0.02"" /></component>" &
            "<component type=""sizebox""><var id=""length"" value=""0.01"" /><var id=""width"" value=""0.01"" /><var id=""height"" value=""0.025"" /></component></element></element>")
        Dim dlg = OpenDialog(cDoc, "Stud")
        Try
            dlg.ComboNormative.Text = "DIN 76"
            dlg.btnApply.PerformClick()

            ' The outer row 10-12: b 5.2, t 2.3 across the diameter, so the ring is cut from radius 3.85.
            Dim cGroove As HostShape = Assert.Single(Grooves(cDoc))
            Assert.Equal(0, CInt(Data(cGroove, 1, 5)))
            Assert.Equal(5.2, CDbl(Data(cGroove, 1, 13)))
            Assert.Equal({0.00385, 0.011}, ProfileRadii(cGroove))
            ' Out from the thread's rim the cut keeps the width b 5.2: its outer edge runs from 0 up
            ' to 5.2 (not to c 3.7).
            Dim dOuter = cGroove.Comps.Where(Function(c) c.HasProfile).SelectMany(Function(c) c.Profile.Comps).SelectMany(Function(c) c.Curves).Where(Function(c) c.Kind <> "fillet" AndAlso Math.Round(c.Args(0), 6) = 0.011)
            Assert.Equal({0.0, 0.0, 0.0052}, dOuter.Select(Function(c) Math.Round(Math.Abs(c.Args(1)), 6)).OrderBy(Function(d) d))
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AGrooveInABoreIsInner()
        ' A plate 10 thick with a bore of diameter 20 through it; the bore's edge on the top face.
        Dim cDoc As HostDoc = OpenScene("<element id=""2"" kind=""part"" name=""Plate"">" &
            "<component type=""sizebox""><var id=""length"" value=""0.1"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
            "<edge id=""21"" name=""Bore"" geometry=""circle"" point=""0,0,0.01"" normal=""0,0,1"" radius=""0.01"" faces=""23"" />" &
            "<face id=""23"" name=""BoreWall"" geometry=""cylinder"" point=""0,0,0"" normal=""0,0,1"" radius=""0.01"" /></element>")
        Dim dlg = OpenDialog(cDoc, "Plate", "Bore")
        Try
            dlg.btnApply.PerformClick()

            ' The inner profile runs from the axis out past the bore by t 0.3.
            Dim cGroove As HostShape = Assert.Single(Grooves(cDoc))
            Assert.NotEqual(0, CInt(Data(cGroove, 1, 5)))
            Assert.Equal({0.0, 0.0103}, ProfileRadii(cGroove))
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TheTableReadersKeepToTheirRows()
        Using k = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("NormeDir", Path.Combine(RepoRoot, "DataFiles") & "/")
        End Using
        ' Grooves.ini line 5: the standard, its table and its form.
        Dim cNorm As LanteVo.NormativeData = LanteVo.DataUtils.getNormaInfo(5)
        Assert.Equal("DIN 76", cNorm.Name)
        Assert.Equal("DIN76_AB.dat", cNorm.FileData)
        Assert.Equal(5, cNorm.Form)

        ' A/B: half-open ranges, so diameter 10 takes the row 10-12; inner grooves read ci and bi.
        Dim dR, dT, dB, dC, dP As Double
        Assert.True(LanteVo.DataUtils.GetParametersOfFormAB("DIN76_AB.dat", False, 10, dR, dT, dB, dC, dP))
        Assert.Equal({1.5, 0.8, 2.3, 3.7, 5.2}, {dP, dR, dT, dC, dB})
        Assert.True(LanteVo.DataUtils.GetParametersOfFormAB("DIN76_AB.dat", True, 10, dR, dT, dB, dC, dP))
        Assert.Equal({4.8, 6.0}, {dC, dB})
        ' No row covers diameter 16.
        Assert.False(LanteVo.DataUtils.GetParametersOfFormAB("DIN76_AB.dat", False, 16, dR, dT, dB, dC, dP))

        ' The counterpart's chamfer a is the row's last field.
        Dim dA As Double
        Assert.True(LanteVo.DataUtils.GetParameterA("DIN509_F.dat", 20, dA))
        Assert.Equal(0.1, dA)
    End Sub

    <Fact>
    Public Sub TheStandardsPastABlankLineAreListed()
        ' A standards file with a blank line between its two standards.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "p023-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "Norme", "Grooves"))
        File.WriteAllLines(Path.Combine(strDir, "Norme", "Grooves", "Grooves.ini"), {"1|DIN 509|DIN509_E.dat|E|1", "", "5|DIN 76|DIN76_AB.dat|A-B|5"})
        Using k = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("NormeDir", strDir & "/")
        End Using
        Try
            Dim cCombo As New ComboBox
            Assert.True(LanteVo.DataUtils.populateComboNormative(cCombo))
            Assert.Equal({"DIN 509", "DIN 76"}, cCombo.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray())
            Assert.True(LanteVo.DataUtils.populateComboTypes(cCombo, "DIN 76"))
            Assert.Equal(1, cCombo.Items.Count)
        Finally
            Using k = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
                k.SetValue("NormeDir", Path.Combine(RepoRoot, "DataFiles") & "/")
            End Using
            Directory.Delete(strDir, True)
        End Try
    End Sub

End Class
