Imports System.IO
Imports Microsoft.Win32
Imports ICStandIn
Imports Xunit

''' <summary>
''' 010 retaining rings: a ring dropped on a circular edge is sized from the shipped tables
''' (DataFiles/Norme/UNI/Seeger) and built as a part with BOM data, material and custom
''' properties; a double-click edits it; a groove can be cut into the shaft. The licence checks of
''' the drop and the double-click refuse (the stand-in), so the runs start right behind them
''' (Placement.CreateSeeger, Seeger.EditSeeger).
''' </summary>
Public Class Part010Tests
    Implements IDisposable

    ''' <summary>
    ''' Undo actions, one per registry value changed in the constructor. Dispose runs them newest
    ''' first.
    ''' </summary>
    Private ReadOnly m_saved As New List(Of Action)

    Public Sub New()
        ' Points the data, material and preference folders at the repository, so sizing reads the
        ' shipped tables and materials.
        For Each kv In {({"NormeDir", RepoRoot & "/DataFiles/"}), ({"MaterialDir", RepoRoot & "/DataFiles/Materials/"}), ({"PrefsDir", RepoRoot & "/Prefs"})}
            ' The value is read before it is overwritten. Nothing means it didn't exist.
            Dim strOld As Object = CodeKey().GetValue(kv(0))
            Dim strName As String = kv(0)
            CodeKey().SetValue(strName, kv(1))
            ' strOld and strName are declared inside the loop, so each lambda captures its own
            ' pair and restores its own value.
            m_saved.Add(Sub()
                            ' A value that was missing before is deleted. The False argument keeps
                            ' DeleteValue from throwing when it is already gone.
                            If strOld Is Nothing Then CodeKey().DeleteValue(strName, False) Else CodeKey().SetValue(strName, strOld)
                        End Sub)
        Next
        ' Clears saved choices, such as ComponentAct, so an earlier run can't change the type or
        ' size picked.
        ClearSettings()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only dialogs of these two types are disposed, and the list is copied first because
        ' disposing changes OpenForms.
        For Each f In Application.OpenForms.OfType(Of Form)().Where(Function(x) TypeOf x Is Ixtavan.dlgIxtavan OrElse TypeOf x Is Ixtavan.dlgBadSelection).ToList()
            f.Dispose()
        Next
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
        ClearSettings()
    End Sub

    Private Shared Sub ClearSettings()
        Try
            ' DeleteSetting throws when the section doesn't exist; the empty Catch makes clearing
            ' an absent section harmless.
            DeleteSetting("IronPROXT-Ixtavan")
        Catch
        End Try
    End Sub

    ''' <summary>The suite's key as the part's code names it (Mono keeps a key opened under another spelling apart).</summary>
    Private Shared Function CodeKey() As RegistryKey
        ' VB strings have no escape sequences, so the doubled backslashes are kept literally.
        ' CreateSubKey opens the key or creates it.
        Return Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
    End Function

    Private Shared Function OpenScene() As HostDoc
        Return New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
    End Function

    Private Shared Function OpenDialog() As Ixtavan.dlgIxtavan
        ' Single fails on zero or several dialogs, so every caller also checks that exactly one is
        ' open.
        Return Application.OpenForms.OfType(Of Ixtavan.dlgIxtavan)().Single()
    End Function

    ''' <summary>A drop on the shaft's top rim (20 mm), right behind the licence check.</summary>
    Private Shared Function DropOnShaft(ByVal cDoc As HostDoc, Optional ByVal bLicensed As Boolean = True) As Ixtavan.dlgIxtavan
        ' bLicensed goes to CreateSeeger as is; False drives the unlicensed branch of the dialog.
        Call New Ixtavan.Placement().CreateSeeger(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), bLicensed)
        Return OpenDialog()
    End Function

    Private Shared Function Rings(ByVal cDoc As HostDoc) As List(Of HostShape)
        ' Rings are direct children of Assembly1, recognised by isAnIronPROSeeger rather than by
        ' name.
        Return cDoc.FindByName("Assembly1").Children.Where(Function(s) Ixtavan.Utils.isAnIronPROSeeger(s)).ToList()
    End Function

    Private Shared Function Prop(ByVal cShape As HostShape, ByVal strName As String) As String
        ' Single throws when the property is missing or duplicated, which fails the test.
        Return CStr(cShape.CustomProps.Single(Function(p) p.Name = strName).Value)
    End Function

    <Fact>
    Public Sub ARingDroppedOnTheShaftRimIsSizedFromTheTableAndBuiltWithItsBOMData()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Ixtavan.dlgIxtavan = DropOnShaft(cDoc)
        ' The rim's 20 mm diameter selects table size "20".
        Assert.Equal("20", dlg.ComboMeasure.SelectedItem)

        dlg.btnOk.PerformClick()

        Dim cRing As HostShape = Rings(cDoc).Single()
        Assert.Equal("Ring DIN 471 20", cRing.Name)
        Assert.Equal("SG20-67", cRing.BOMPartNumber)
        Assert.Equal("Retaining ring DIN 471 20 Spring steel C67S", cRing.BOMDescription)
        Assert.Equal("C67S", cRing.MaterialName)
        Assert.Equal(7850, cRing.Density, 3)
        Assert.Equal("Phosphated", Prop(cRing, "Finish"))
        Assert.Equal("Seeger-Orbis", Prop(cRing, "Supplier"))
        Assert.Equal("DIN 471", Prop(cRing, "Norm"))
        Dim dPos() As Double = cRing.PositionMatrix
        ' Elements 12 and 14 of the matrix carry the translation: the ring sits at x 50 mm and z
        ' 90 mm.
        Assert.Equal(0.05, dPos(12), 6)
        Assert.Equal(0.09, dPos(14), 6)
    End Sub

    <Fact>
    Public Sub DoubleClickingARingEditsItsSizeInPlace()
        Dim cDoc As HostDoc = OpenScene()
        DropOnShaft(cDoc).btnOk.PerformClick()
        Dim cRing As HostShape = Rings(cDoc).Single()
        cRing.CustomProps.Insert(0, New HostProp With {.Name = "Note"}) ' a property without a value still opens the editor

        Call New Ixtavan.Seeger().EditSeeger(cRing, True)
        Dim dlg As Ixtavan.dlgIxtavan = OpenDialog()
        Assert.Equal("20", dlg.ComboMeasure.SelectedItem)
        ' The automatic toggle is hidden when an existing ring is edited.
        Assert.False(dlg.ToggleAuto.Visible)
        dlg.ComboMeasure.SelectedItem = "25"
        dlg.TogglePNPrefix.Checked = True
        dlg.btnOk.PerformClick()

        ' The same object is still the only ring: edited in place, not replaced.
        Assert.Same(cRing, Rings(cDoc).Single())
        Assert.Equal("Ring DIN 471 25", cRing.Name)
        Assert.Equal("SG25-67", cRing.BOMPartNumber)
        Assert.Equal("25", Prop(cRing, "Measure"))
        ' The size changed with the prefix in one Ok: the body is rebuilt too (DIN 471 25).
        Assert.Equal(0.0137425, cRing.Children.Single(Function(c) c.Name = "Body").Size(0), 7)
    End Sub

    <Fact>
    Public Sub CancelBeforeApplyDeletesThePreviewRing()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Ixtavan.dlgIxtavan = DropOnShaft(cDoc)
        ' The ring exists as a preview while the dialog is still open, before Ok or Apply.
        Assert.Single(Rings(cDoc))

        dlg.btnCancel.PerformClick()

        Assert.Empty(Rings(cDoc))
    End Sub

    <Fact>
    Public Sub ADropOnAFlatFaceShowsTheBadSelectionDialogAndBuildsNoRing()
        Dim cDoc As HostDoc = OpenScene()
        Dim bShown As Boolean = False
        ' The bad-selection dialog blocks CreateSeeger, so a timer closes it from within its
        ' message loop and records that it appeared.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f In Application.OpenForms.OfType(Of Ixtavan.dlgBadSelection)().ToList()
                                     bShown = True
                                     f.Close()
                                 Next
                             End Sub
        tmr.Start()
        Call New Ixtavan.Placement().CreateSeeger(HostHook.Drop(cDoc, "Plate", face:="Top"), True)
        tmr.Dispose()

        Assert.True(bShown)
        Assert.Empty(Application.OpenForms.OfType(Of Ixtavan.dlgIxtavan)())
        Assert.Empty(Rings(cDoc))
    End Sub

    <Fact>
    Public Sub WithoutALicenceTheDialogAsksForAManualPartNumberAndOffersNoGroove()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Ixtavan.dlgIxtavan = DropOnShaft(cDoc, False)
        Assert.False(dlg.ComboHollowMode.Enabled)
        Assert.False(dlg.btnTriBall.Enabled)
        ' Without a licence, groove and placement controls are disabled and the part-number mode
        ' is index 1, a manual entry.
        Assert.Equal(1, dlg.ComboPNMode.SelectedIndex)

        dlg.txtPN.Text = "MY-RING"
        dlg.btnOk.PerformClick()

        Dim cRing As HostShape = Rings(cDoc).Single()
        Assert.Equal("MY-RING", cRing.BOMPartNumber)
        Assert.Equal("C67S", cRing.MaterialName)
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub AGrooveIsCutIntoAPlainShaftOnceHoweverOftenItIsAppliedAndEditsToTheNewSize(ByVal bInAssembly As Boolean)
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p010-" & Guid.NewGuid().ToString("N") & ".ics")
        ' The same shaft is built with or without an enclosing assembly; the edge's radius 0.01
        ' gives the 20 mm diameter.
        File.WriteAllText(strFile, "<scene name=""Groove"" units=""mm"">" & If(bInAssembly, "<element id=""1"" kind=""assembly"" name=""Assembly1"">", "") &
            "<element id=""3"" kind=""part"" name=""Shaft""><component type=""position""><var id=""x"" value=""0.05"" /><var id=""z"" value=""0.01"" /></component>" &
            "<component type=""sizebox""><var id=""length"" value=""0.02"" /><var id=""width"" value=""0.02"" /><var id=""height"" value=""0.08"" /></component>" &
            "<edge id=""21"" name=""TopRim"" geometry=""circle"" point=""0,0,0.08"" normal=""0,0,1"" radius=""0.01"" faces=""23,24"" />" &
            "<face id=""23"" name=""Mantle"" geometry=""cylinder"" point=""0,0,0"" normal=""0,0,1"" radius=""0.01"" /><face id=""24"" name=""End"" geometry=""plane"" point=""0,0,0.08"" normal=""0,0,1"" /></element>" &
            If(bInAssembly, "</element>", "") & "</scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        ' The file is deleted once loaded; the document stays open in memory.
        File.Delete(strFile)
        Call New Ixtavan.Placement().CreateSeeger(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        Dim dlg As Ixtavan.dlgIxtavan = OpenDialog()
        dlg.ComboHollowMode.SelectedIndex = 1
        dlg.btnApply.PerformClick()
        ' Apply twice, then Ok: the Single below requires that repeated applies still leave one
        ' groove.
        dlg.btnApply.PerformClick()
        dlg.btnOk.PerformClick()
        Dim cGroove As HostShape = cDoc.FindByName("Shaft").Descendants(False).Single(Function(s) s.Name.StartsWith("HSeeger"))
        ' The groove lies at z 80 mm, the height of the rim edge in the shaft's coordinates.
        Assert.Equal(0.08, cGroove.PositionMatrix(14), 6)

        ' Edited to a ring that still meets the 20 mm shaft (a 25 mm ring's bore clears it).
        Call New Ixtavan.Seeger().EditSeeger(cDoc.FindByName("Ring DIN 471 20"), True)
        ' Each OpenDialog call finds the same single open editor.
        OpenDialog().ComboMeasure.SelectedItem = "17"
        OpenDialog().btnOk.PerformClick()

        ' The groove follows the edit and now carries size 17.
        Assert.Equal("HSeeger 17", cDoc.FindByName("Shaft").Descendants(False).Single(Function(s) s.Name.StartsWith("HSeeger")).Name)
    End Sub

    <Fact>
    Public Sub InfoShowsTheAboutBoxOfTheRings()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Ixtavan.dlgIxtavan = DropOnShaft(cDoc)
        Dim strTitle As String = Nothing
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f In Application.OpenForms.OfType(Of IPROMain.dlgAbout)().ToList()
                                     strTitle = f.lblTitle.Text
                                     f.Close()
                                 Next
                             End Sub
        tmr.Start()
        ' The About box blocks the click; the timer reads its title and closes it.
        dlg.btnInfo.PerformClick()
        tmr.Dispose()

        Assert.Equal("Ixtavan", strTitle)
    End Sub

    <Fact>
    Public Sub ASavedShaftTypeIsTakenAgainOnAShaftEdge()
        ' A stored ComponentAct of "5" selects the DIN 983 series, giving an SGK number.
        SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "ComponentAct", "5")
        Dim cDoc As HostDoc = OpenScene()
        DropOnShaft(cDoc).btnOk.PerformClick()

        Dim cRing As HostShape = Rings(cDoc).Single()
        Assert.Equal("Ring DIN 983 20", cRing.Name)
        Assert.Equal("SGK20-67", cRing.BOMPartNumber)
    End Sub

    <Fact>
    Public Sub ARingDroppedOnABoreIsABoreRingOfTheBoreSizeAndGroovesTheBore()
        ' The plate 50 mm above the origin: the rim probe is in its coordinates, as its body's faces.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p010-" & Guid.NewGuid().ToString("N") & ".ics")
        ' The plate is 50 mm up, and the bore edge of radius 0.01 gives a 20 mm bore.
        File.WriteAllText(strFile, "<scene name=""Bore"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1""><element id=""2"" kind=""part"" name=""Plate"">" &
            "<component type=""position""><var id=""z"" value=""0.05"" /></component><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
            "<edge id=""21"" name=""Bore"" geometry=""circle"" point=""0,0,0.01"" normal=""0,0,1"" radius=""0.01"" faces=""23,24"" />" &
            "<face id=""23"" name=""BoreWall"" geometry=""cylinder"" point=""0,0,0"" normal=""0,0,1"" radius=""0.01"" /><face id=""24"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" /></element></element></scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Call New Ixtavan.Placement().CreateSeeger(HostHook.Drop(cDoc, "Plate", edge:="Bore"), True)
        ' Hollow mode 1 asks for a groove to be cut, here into the plate.
        OpenDialog().ComboHollowMode.SelectedIndex = 1
        OpenDialog().btnOk.PerformClick()

        Dim cRing As HostShape = Rings(cDoc).Single()
        Assert.Equal("Ring DIN 472 20", cRing.Name)
        ' An SGH number marks the bore type for the same size 20.
        Assert.Equal("SGH20-67", cRing.BOMPartNumber)
        ' The ring (21.5 mm across) reaches into the plate round the bore: its groove is cut there.
        Assert.Single(cDoc.FindByName("Plate").Descendants(False), Function(s) s.Name = "HSeeger 20")
    End Sub

End Class
