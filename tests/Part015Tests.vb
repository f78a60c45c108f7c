Imports System.IO
Imports ICStandIn
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' 015 boss thread: dropped on a circular edge the boss dialog opens, told the drop's licence
''' result (without a licence Apply and OK stay disabled; the tries begin behind the checks,
''' PShape.BossDropAfterLicence and PShape.DropAfterLicence); Apply builds the boss on the part, a second Apply updates it. The cosmetic-thread callbacks that 2D drawings call read the boss's data
''' back; 005's update rebuilds it from its parameters.
''' </summary>
Public Class Part015Tests

    Private Shared ReadOnly PrefsDir As String = Path.Combine(Path.GetTempPath(), "p015prefs")

    Private Shared Function OpenScene() As HostDoc
        Using k = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("NormeDir", Path.Combine(RepoRoot, "DataFiles") & "/")
            k.SetValue("PrefsDir", PrefsDir)
        End Using
        Registry.CurrentUser.DeleteSubKeyTree("Software\\VB and VBA Program Settings\\IronPROXT-BossThread1", False)
        Return New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
    End Function

    Private Shared Function OpenDialog(ByVal cDoc As HostDoc, Optional ByVal cBoss As BossThread.PShape = Nothing) As BossThread.dlgBossThread1
        If cBoss Is Nothing Then cBoss = New BossThread.PShape
        cBoss.DropAfterLicence(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        Return Application.OpenForms.OfType(Of BossThread.dlgBossThread1)().Single()
    End Function

    ''' <summary>Fills the dialog: M10 x 1.5, thread 20, run-out 8 x 2, body 12 x 30.</summary>
    Private Shared Sub Fill(ByVal dlg As BossThread.dlgBossThread1)
        dlg.txtDiameter.Text = "10"
        dlg.ComboPitch.Text = "1.5"
        dlg.ComboLength.Text = "20"
        dlg.ComboRunOutDiam.Text = "8"
        dlg.ComboRunOutLength.Text = "2"
        dlg.ComboCylDiam.Text = "12"
        dlg.ComboCylLength.Text = "30"
    End Sub

    Private Shared Function Bosses(ByVal cDoc As HostDoc) As List(Of HostShape)
        Return cDoc.AllElements().Where(Function(s) s.Name = "BossThread").ToList()
    End Function

    Private Shared Function Data(ByVal cShape As HostShape, ByVal iKind As Integer, ByVal iSlot As Integer) As Object
        Return cShape.Component(34).FindVariable(iKind, iSlot).Value
    End Function

    <Fact>
    Public Sub ApplyBuildsTheBossOnTheDroppedPartAndASecondApplyUpdatesIt()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = OpenDialog(cDoc)
        Try
            ' The rim of radius 0.01 m shows as its diameter in the page's millimetres.
            Assert.Equal("20", dlg.txtDiameter.Text)
            Fill(dlg)
            dlg.btnApply.PerformClick()
            Dim cBoss As HostShape = Assert.Single(Bosses(cDoc))
            Assert.Equal("Shaft", cBoss.Parent.Name)
            ' On the rim, 0.08 m up the shaft, its box half the thread's diameter by its length (metres).
            Assert.Equal(0.08, cBoss.PositionMatrix(14), 9)
            Assert.Equal({0.005, 0.005, 0.02}, cBoss.Size.Select(Function(d) Math.Round(d, 9)).ToArray())
            Assert.Equal("IronPRO", Data(cBoss, 2, 0))
            Assert.Equal("BossThread", Data(cBoss, 2, 1))
            Assert.Equal(10.0, CDbl(Data(cBoss, 1, 10)))
            Assert.Equal(1.5, CDbl(Data(cBoss, 1, 12)))
            Assert.Equal(20.0, CDbl(Data(cBoss, 1, 26)))
            Assert.Equal(12.0, CDbl(Data(cBoss, 1, 22)))

            dlg.ComboLength.Text = "25"
            dlg.ComboThreadMode.SelectedIndex = 1
            dlg.btnApply.PerformClick()
            Assert.Same(cBoss, Assert.Single(Bosses(cDoc)))
            Assert.Equal(25.0, CDbl(Data(cBoss, 1, 26)))
            ' The profile follows: its vertices' heights (m), body 30, run-out 2, thread now 25.
            Dim cSketch As HostComponent = cBoss.Component(15).Profile.Component(0)
            Assert.Equal({0, 0, 0.03, 0.03, 0.032, 0.032, 0.057, 0.057, 0.057}, cSketch.Curves.Where(Function(c) c.Kind <> "fillet").Select(Function(c) Math.Round(c.Args(1), 9)).ToArray())
            ' The left-hand thread chosen in the dialog reaches the boss.
            Assert.Equal(1, CInt(Data(cBoss, 1, 18)))
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutLicenceBothDropsOpenTheDialogThatBuildsNothing()
        Dim cDoc As HostDoc = OpenScene()
        For Each strDrop In {"OnDragDropCreateBossThread", "OnDragDropCreateBossThreadType1"}
            CallByName(New BossThread.PShape, strDrop, CallType.Method, HostHook.Drop(cDoc, "Shaft", edge:="TopRim"))
            Dim dlg = Application.OpenForms.OfType(Of BossThread.dlgBossThread1)().Single()
            Try
                Assert.True(dlg.LicenseExpired)
                Fill(dlg)
                Assert.False(dlg.btnApply.Enabled)
                Assert.False(dlg.btnOk.Enabled)
                dlg.btnOk.PerformClick()
                Assert.Empty(Bosses(cDoc))
            Finally
                dlg.Close()
            End Try
        Next
    End Sub

    <Fact>
    Public Sub TheLastPitchAndThePitchListAreTakenFromTheTable()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = OpenDialog(cDoc)
        Try
            dlg.txtDiameter.Text = "12"
            Assert.Equal({"1.75", "1.5", "1.25", "1"}, dlg.ComboPitch.Items.Cast(Of String)().ToArray())
            ' Edit pitch lists every pitch of the table (the call once made with 2 arguments).
            dlg.ToggleEditPitch.Checked = True
            Assert.Equal(16, dlg.ComboPitch.Items.Count)
            dlg.ComboPitch.Text = "1.25"
            dlg.btnApply.PerformClick()
        Finally
            dlg.Close()
        End Try
        ' The pitch saved at Apply is read back by the next dialog.
        Dim dlg2 = OpenDialog(cDoc)
        Try
            Assert.Equal("1.25", dlg2.ComboPitch.Text)
        Finally
            dlg2.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PresetsAreSavedAppliedAndDeleted()
        Dim cDoc As HostDoc = OpenScene()
        If Directory.Exists(PrefsDir) Then Directory.Delete(PrefsDir, True)
        Dim dlg = OpenDialog(cDoc)
        Try
            Fill(dlg)
            Assert.True(BossThread.DataUtils.SaveBossThread1Settings("Small", dlg))
            BossThread.DataUtils.populateComboSettings(dlg.ComboSettings, False)
            Dim cInfo = Assert.Single(dlg.ComboSettings.Items.Cast(Of BossThread.SettingInfo)())
            Assert.Equal("Small", cInfo.Name)

            dlg.ComboLength.Text = "99"
            dlg.ComboSettings.SelectedIndex = 0
            dlg.btnApplySetting.PerformClick()
            Assert.Equal("20", dlg.ComboLength.Text)
            Assert.Equal("1.5", dlg.ComboPitch.Text)

            dlg.btnDeleteSetting.PerformClick()
            Assert.Empty(dlg.ComboSettings.Items)
            Assert.False(dlg.btnApplySetting.Enabled)
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WrongRunOutOrLengthDisablesApply()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = OpenDialog(cDoc)
        Try
            Fill(dlg)
            dlg.ComboRunOutDiam.Text = "10"
            Assert.False(dlg.btnApply.Enabled)
            dlg.ComboRunOutDiam.Text = "8"
            Assert.True(dlg.btnApply.Enabled)
            dlg.ComboRunOutLength.Text = "1"
            Assert.False(dlg.btnOk.Enabled)
        Finally
            dlg.Close()
        End Try

        ' In inches the pitches are threads per inch and the proposals and the 2 mm limit are
        ' millimetres in inches: run-out 0.787 - 4 mm, 0.08 in accepted; the boss in metres.
        cDoc = OpenScene()
        cDoc.Units = "in"
        dlg = OpenDialog(cDoc)
        Try
            Assert.Equal({"9", "14"}, dlg.ComboPitch.Items.Cast(Of String)())
            Assert.Equal(0.62952, Val(dlg.ComboRunOutDiam.Text), 5)
            dlg.ComboRunOutLength.Text = "0.08"
            Assert.True(dlg.btnApply.Enabled)
            dlg.ComboChamfer.SelectedIndex = 1
            dlg.btnApply.PerformClick()
            Dim cBoss As HostShape = Assert.Single(Bosses(cDoc))
            Assert.Equal(0.1, cBoss.Size(2), 9)
            Assert.Equal(0.0009, cBoss.Component(15).Profile.Component(0).Curves.Last().Args(1), 9)
            ' Chamfer on top: the tip lies half a pitch of 1/9 in (then 1/14 in) in from the 0.787 in rim (m).
            Dim fTip = Function() cBoss.Component(15).Profile.Component(0).Curves.Where(Function(c) c.Kind <> "fillet")(7).Args(0)
            Assert.Equal((0.787 - 1 / 9) / 2 * 0.0254, fTip(), 9)
            dlg.ComboPitch.Text = "14"
            dlg.btnApply.PerformClick()
            Assert.Equal((0.787 - 1 / 14) / 2 * 0.0254, fTip(), 9)
            ' No pitch: the tip stays on the rim and the 2D thread's inner diameter is its outer one, as in mm.
            dlg.ComboPitch.Text = ""
            dlg.btnApply.PerformClick()
            Assert.Equal(0.787 / 2 * 0.0254, fTip(), 9)
            Dim dInner, dOuter As Double
            Dim cThreads As New BossThread.PShape
            cThreads.IC2DProjectedThreads_Initialize(cBoss)
            cThreads.IC2DProjectedThreads_GetDiameters(dInner, dOuter)
            Assert.Equal(0.787 * 0.0254, dInner, 9)
            ' The inch table runs to 2 in as the metric one to 48 mm: 1.5 in is offered 6 and 12 TPI.
            dlg.txtDiameter.Text = "1.5"
            Assert.Equal({"6", "12"}, dlg.ComboPitch.Items.Cast(Of String)())
            dlg.btnApply.PerformClick()
            Assert.Equal((1.5 - 1 / 6) / 2 * 0.0254, fTip(), 9)
        Finally
            dlg.Close()
        End Try

        ' Under a decimal comma the 0.787 in rim is proposed as in the point culture (not read as
        ' 787 with a group point), and so is its run-out; the boss takes the rim's radius (m).
        Dim cCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        cDoc = OpenScene()
        cDoc.Units = "in"
        dlg = OpenDialog(cDoc)
        Try
            Assert.Equal("0.787", dlg.txtDiameter.Text)
            Assert.Equal(0.62952, Val(dlg.ComboRunOutDiam.Text.Replace(",", ".")), 5)
            dlg.btnApply.PerformClick()
            Assert.Equal(0.787 / 2 * 0.0254, Assert.Single(Bosses(cDoc)).Size(0), 9)
        Finally
            dlg.Close()
            Threading.Thread.CurrentThread.CurrentCulture = cCulture
        End Try
    End Sub

    <Fact>
    Public Sub TheProjectedThreadIsReadFromTheBoss()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = OpenDialog(cDoc)
        Try
            Fill(dlg)
            dlg.toggleCalloutP.Checked = True
            dlg.btnApply.PerformClick()
        Finally
            dlg.Close()
        End Try
        Dim cShape As HostShape = Bosses(cDoc).Single()

        Dim cThreads As New BossThread.PShape
        Dim dInner, dOuter, dTaper, dLen, dOffset, vx, vy, vz As Double
        Dim bHole, bTaperProj As Boolean
        Assert.True(cThreads.IC2DProjectedThreads_GetProjectedThreadInformation(cShape, dInner, dOuter, dTaper, dLen, dOffset, vx, vy, vz, bHole, bTaperProj))
        ' Page in mm, system unit metres: M10 x 1.5, 20 long after body 30 and run-out 2.
        Assert.Equal(0.01, dOuter, 6)
        Assert.Equal(0.0085, dInner, 6)
        Assert.Equal(0.02, dLen, 6)
        Assert.Equal(0.032, dOffset, 6)
        Assert.False(bHole)
        Assert.Equal(1.0, vz)
        Assert.Equal("M10 x 1.5", cThreads.IC2DProjectedThreads_Callout.Trim())
        ' Read again and again (each drawing view reads it), the callout takes its mode's ending
        ' once and then stays as it is.
        Assert.Equal(cThreads.IC2DProjectedThreads_Callout, cThreads.IC2DProjectedThreads_Callout)

        ' A shape that is no boss thread gives no thread.
        Assert.False(New BossThread.PShape().IC2DProjectedThreads_Initialize(cDoc.FindByName("Shaft")))
    End Sub

    <Fact>
    Public Sub TheFirstDropsBossIsStoredAsTheTypeItsDialogBuilt()
        Dim cDoc As HostDoc = OpenScene()
        Call New BossThread.PShape().BossDropAfterLicence(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        Dim dlg = Application.OpenForms.OfType(Of BossThread.dlgBossThread1)().Single()
        Try
            Fill(dlg)
            dlg.btnApply.PerformClick()
        Finally
            dlg.Close()
        End Try
        Dim cShape As HostShape = Bosses(cDoc).Single()
        Assert.Equal(1, CInt(Data(cShape, 1, 21)))

        Dim dInner, dOuter, dTaper, dLen, dOffset, vx, vy, vz As Double
        Dim bHole, bTaperProj As Boolean
        Assert.True(New BossThread.PShape().IC2DProjectedThreads_GetProjectedThreadInformation(cShape, dInner, dOuter, dTaper, dLen, dOffset, vx, vy, vz, bHole, bTaperProj))
        ' The thread starts above body 30 and run-out 2 (m).
        Assert.Equal(0.02, dLen, 6)
        Assert.Equal(0.032, dOffset, 6)
    End Sub

    <Fact>
    Public Sub TheBossIsRebuiltFromItsParameters()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = OpenDialog(cDoc)
        Try
            Fill(dlg)
            dlg.btnApply.PerformClick()
        Finally
            dlg.Close()
        End Try
        Dim objShape As Object = Bosses(cDoc).Single()
        objShape.Components(17).Add()
        objShape.CreateNewParameter(0, "diam", 16)
        objShape.CreateNewParameter(0, "p", 2)

        Dim cRebuilt As New BossThread.PShape
        cRebuilt.SetBossByParameters(objShape)
        Dim cShape As HostShape = cDoc.AllElements().Single(Function(s) s.Name.StartsWith("BossThread "))
        Assert.Equal(16.0, CDbl(Data(cShape, 1, 10)))
        Assert.Equal(2.0, CDbl(Data(cShape, 1, 12)))
        Assert.Equal("BossThread M16x2", cShape.Name)

        ' In inches p is threads per inch: the inch boss (9 TPI, chamfered, 100 mm) is rebuilt as in mm,
        ' its box 100 mm + 1/18 in, its thread radius (0.787 - 0.1 / 9) / 2 in (m).
        cDoc = OpenScene()
        cDoc.Units = "in"
        dlg = OpenDialog(cDoc)
        dlg.ComboChamfer.SelectedIndex = 1
        dlg.btnApply.PerformClick()
        dlg.Close()
        cShape = Bosses(cDoc).Single()
        Call New BossThread.PShape().SetBossByParameters(cShape)
        Assert.Equal(0.1 + 0.0254 / 18, cShape.Size(2), 9)
        Assert.Equal((0.787 - 0.1 / 9) / 2 * 0.0254, cShape.Component(15).Profile.Component(3).Curves.Last().Args(2), 9)
        ' A boss kept without a pitch is rebuilt without one, as in mm (not with 1/0 in).
        cShape.Component(34).FindVariable(1, 12).Value = 0.0
        Call New BossThread.PShape().SetBossByParameters(cShape)
        Assert.Equal(0.1, cShape.Size(2), 9)

        ' A boss built with a run-out shape of its own on a rim facing X is rebuilt where it was
        ' built (not turned about the origin with its run-out).
        cDoc = OpenScene()
        Dim cBoss As New BossThread.PShape
        cBoss.DropAfterLicence(HostHook.Drop(cDoc, "Shaft", edge:="TopRim", normal:={1.0, 0, 0}), True)
        Application.OpenForms.OfType(Of BossThread.dlgBossThread1)().Single().Close()
        cBoss.Diameter = 10
        cBoss.ThreadPitch = 1.5
        cBoss.Length = 20
        cBoss.CreateRunOut = True
        cBoss.RunOutDiameter = 8
        cBoss.RunOutLength = 5
        cBoss.CreateShape()
        objShape = cDoc.AllElements().Single(Function(s) s.Name.StartsWith("BossThread"))
        Dim dBuilt() As Double = CType(objShape, HostShape).PositionMatrix.Skip(12).Take(3).ToArray()
        objShape.Components(17).Add()
        objShape.CreateNewParameter(0, "Lg", 5)
        objShape.CreateNewParameter(0, "Dg", 8)
        Call New BossThread.PShape().SetBossByParameters(objShape)
        Assert.Equal(dBuilt, CType(objShape, HostShape).PositionMatrix.Skip(12).Take(3).ToArray())
    End Sub

End Class
