Imports System.IO
Imports ICStandIn
Imports Xunit

''' <summary>
''' 019 drill: drill shapes (DRILL*, HWDRILL*) become "Hole" copies in the parts they cross. The
''' drop's licence check refuses (the stand-in), so the runs start right behind it.
''' </summary>
Public Class Part019Tests

    Private Shared Function OpenScene(ByVal strPlateName As String, Optional ByVal strMoreParts As String = "", Optional ByVal strPlateFeatures As String = "") As HostDoc
        ' Writes a temporary scene to disk: one assembly holding the named part (0.2 by 0.1 by
        ' 0.01, with any extra features inside it), any further parts, and a "Drills" part with
        ' two drill shapes. One drill is DRILL_1 at x 0.05; the other is DRILL+2 at x -0.05.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p019-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, "<scene name=""Drill"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<element id=""2"" kind=""part"" name=""" & strPlateName & """><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" & strPlateFeatures & "</element>" & strMoreParts &
            "<element id=""3"" kind=""part"" name=""Drills"">" &
            DrillXml(4, "DRILL_1", 0.05) & DrillXml(5, "DRILL+2", -0.05) &
            "</element></element></scene>")
        ' The file is deleted right after opening, so the test relies on OpenDoc having read all
        ' of it already.
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    ''' <summary>
    ''' Each drill is a 0.01 by 0.01 by 0.03 box positioned at z -0.01. InvariantCulture keeps the
    ''' decimal point in the XML; a comma culture would otherwise write "-0,05".
    ''' </summary>
    Private Shared Function DrillXml(ByVal nId As Integer, ByVal strName As String, ByVal dX As Double) As String
        Return "<element id=""" & nId & """ kind=""shape"" type=""4"" name=""" & strName & """>" &
            "<component type=""position""><var id=""x"" value=""" & dX.ToString(Globalization.CultureInfo.InvariantCulture) & """ /><var id=""z"" value=""-0.01"" /></component>" &
            "<component type=""sizebox""><var id=""length"" value=""0.01"" /><var id=""width"" value=""0.01"" /><var id=""height"" value=""0.03"" /></component><component type=""14""><var id=""1"" value=""0"" /></component></element>"
    End Function

    ''' <summary>
    ''' Keeps only children named exactly "Hole" and returns each one's ID data. The count is what
    ''' the tests check.
    ''' </summary>
    Private Shared Function HolesIn(ByVal cDoc As HostDoc, ByVal strPart As String) As List(Of String)
        Dim holes As New List(Of String)
        For Each cChild In cDoc.FindByName(strPart).Children
            If cChild.Name = "Hole" Then holes.Add(New IPRODrill.IPRODrill().GetIDData(cChild))
        Next
        Return holes
    End Function

    ''' <summary>What the drop does before its licence check: it keeps the hook's application.</summary>
    Private Shared Function DrillOf(ByVal objHook As Object) As IPRODrill.IPRODrill
        ' The field name must match the private field of IPRODrill, or GetField yields Nothing and
        ' SetValue fails. The hook is late-bound, so application.ZIronCADApp is resolved only at
        ' run time.
        Dim cDrill As New IPRODrill.IPRODrill
        GetType(IPRODrill.IPRODrill).GetField("m_cIZBaseApp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(cDrill, objHook.application.ZIronCADApp)
        Return cDrill
    End Function

    <Fact>
    Public Sub DrillingTheSceneInsertsAHoleForEachDrillCrossingAPart()
        Dim cDoc As HostDoc = OpenScene("Plate")
        Dim objHook As Object = HostHook.Drop(cDoc)
        Dim cDrill As IPRODrill.IPRODrill = DrillOf(objHook)

        cDrill.StartDrillElaboration(objHook)

        ' Both drills cross the plate, one at each side of its centre, so the plate gets two
        ' holes.
        Assert.Equal(2, HolesIn(cDoc, "Plate").Count)

        ' A new drop is taken on the same document for the removal. Afterwards none of the plate's
        ' holes remain.
        cDrill.RemoveDrillHolesOfSelection(HostHook.Drop(cDoc))
        Assert.Empty(HolesIn(cDoc, "Plate"))
    End Sub

    <Fact>
    Public Sub CancellingWhileTheHolesAreAppliedLeavesThePartsOwnFeaturesAsTheyWere()
        ' The plate gets its own feature, "Pocket" (id 7), so the test can check that cancelling
        ' leaves it untouched.
        Dim cDoc As HostDoc = OpenScene("Plate", strPlateFeatures:="<element id=""7"" kind=""shape"" type=""10"" name=""Pocket"" />")
        Dim objHook As Object = HostHook.Drop(cDoc)
        Dim cDrill As IPRODrill.IPRODrill = DrillOf(objHook)

        ' Cancel is clicked as the status turns to applying the holes, the drills being collected.
        Using cPoster As New Control
            ' Creating the control gives it a window handle, which BeginInvoke needs. The posted
            ' lambda runs only once messages are pumped, after the status dialog has opened.
            cPoster.CreateControl()
            cPoster.BeginInvoke(Sub()
                                    ' Single throws if no status dialog is open, or more than one.
                                    Dim dlg = Application.OpenForms.OfType(Of IPRODrill.dlgDrillStatus).Single()
                                    AddHandler dlg.tsLblStatus.TextChanged, Sub()
                                                                               ' Cancel is clicked only when the status shows the
                                                                               ' applying-holes text from the resources, so
                                                                               ' collecting the drills has finished first.
                                                                               If dlg.tsLblStatus.Text = IPRODrill.My.Resources.SN_APPLYHOLES Then dlg.btnCancel.PerformClick()
                                                                           End Sub
                                End Sub)
            cDrill.StartDrillElaboration(objHook)
        End Using

        Assert.Empty(HolesIn(cDoc, "Plate"))
        ' StartsWith finds the feature even if it was renamed. The Equal check then proves its
        ' name came back unchanged.
        Dim cPocket As HostShape = cDoc.FindByName("Plate").Children.Single(Function(c) c.Name.StartsWith("Pocket"))
        Assert.Equal("Pocket", cPocket.Name)
        Assert.False(cPocket.Suppressed)
    End Sub

    <Fact>
    Public Sub DrillingASelectedAssemblyDrillsEveryPartTheDrillsCross()
        ' Cover sits at z 0.01 with height 0.005 and the same footprint as the plate, so the
        ' drills cross both parts.
        Dim cDoc As HostDoc = OpenScene("Plate", "<element id=""6"" kind=""part"" name=""Cover""><component type=""position""><var id=""z"" value=""0.01"" /></component>" &
            "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.005"" /></component></element>")
        cDoc.SelectElements({cDoc.FindByName("Assembly1")})

        Dim objHook As Object = HostHook.Drop(cDoc)
        DrillOf(objHook).StartDrillElaboration(objHook)

        Assert.Equal(2, HolesIn(cDoc, "Plate").Count)
        Assert.Equal(2, HolesIn(cDoc, "Cover").Count)
    End Sub

    <Fact>
    Public Sub APartNamedWithAnUnderscoreTakesOnlyPlusDrills()
        ' With an underscore in the part's name, only DRILL+2 gives a hole, and DRILL_1 is left
        ' out.
        Dim cDoc As HostDoc = OpenScene("_Plate")

        Dim objHook As Object = HostHook.Drop(cDoc)
        DrillOf(objHook).StartDrillElaboration(objHook)

        Assert.Single(HolesIn(cDoc, "_Plate"))
    End Sub

    <Fact>
    Public Sub TheApiDrillsAndRemovesTheHolesOfOneContainer()
        Dim cDoc As HostDoc = OpenScene("Plate")
        Dim objPage As Object = HostHook.Drop(cDoc).Page
        ' ChildShapes are indexed from 1. Plate and Drills follow the XML order, since no extra
        ' parts are given.
        Dim objAssembly As Object = objPage.shape.ChildShapes.Item(1)
        Dim objPlate As Object = objAssembly.ChildShapes.Item(1)
        Dim objDrills As Object = objAssembly.ChildShapes.Item(2)
        ' No application field is set here: the API calls work from the shapes they are given.
        Dim cDrill As New IPRODrill.IPRODrill

        ' The target array names the plate and ends with Nothing.
        cDrill.ApplyDrillHoles(objDrills, New Object() {objPlate, Nothing})
        Assert.Equal(2, HolesIn(cDoc, "Plate").Count)

        ' Removal is called with the drills' container, and every hole it made in the plate goes.
        cDrill.RemoveDrillHolesCreatedByTShape(objDrills)
        Assert.Empty(HolesIn(cDoc, "Plate"))
    End Sub

End Class
