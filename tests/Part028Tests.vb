Imports System.IO
Imports System.Reflection
Imports ICStandIn
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' 028 splined shaft: the dialog builds the shaft from the shipped DIN ISO 14 table as it opens; OK
''' keeps it, closing without OK or Apply takes it away. The drop's licence check refuses (the
''' stand-in), so the dialog is opened right behind it.
''' </summary>
Public Class Part028Tests

    Private Shared Function OpenScene(ByVal cApp As HostApp) As HostDoc
        ' VB strings do not treat backslashes as escapes, so this key name really contains doubled
        ' separators. It is kept as written because Mono keeps the values of each spelling apart
        ' within a process.
        Using k = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            ' Both folders end with "/", so they point at the repository's data files wherever the
            ' suite is checked out.
            k.SetValue("NormeDir", Path.Combine(RepoRoot, "DataFiles") & "/")
            k.SetValue("MaterialDir", Path.Combine(RepoRoot, "DataFiles", "Materials") & "/")
        End Using
        ' This clears the dialog's saved settings so choices from earlier runs cannot preselect
        ' another row. False makes the call do nothing when the key is absent.
        Registry.CurrentUser.DeleteSubKeyTree("Software\VB and VBA Program Settings\IronPROXT-SplinedShaft", False)
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p028-" & Guid.NewGuid().ToString("N") & ".ics")
        ' The plate's face "Top", id 11, lies at z = 0.01 with normal +Z; the drop lands on it.
        File.WriteAllText(strFile, "<scene name=""Shafts"" units=""mm""><element id=""1"" kind=""part"" name=""Plate"">" &
            "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
            "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" /></element></scene>")
        Dim cDoc As HostDoc = cApp.OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    Private Shared Function OpenDialog(ByVal cDoc As HostDoc) As IPROSplinedShaft.dlgSplinedShaft
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        Dim cShaft As New IPROSplinedShaft.IPROSplinedShaft
        ' What the drop keeps before its licence check: the application and the page.
        GetType(IPROSplinedShaft.IPROSplinedShaft).GetField("m_cIZBaseApp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cShaft, objHook.application.ZIronCADApp)
        GetType(IPROSplinedShaft.IPROSplinedShaft).GetField("m_objPage", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cShaft, objHook.page)
        ' The dialog opens without blocking and builds the shaft as it opens, so the form is
        ' already listed when the call returns.
        cShaft.ShowSplinedShaftDialog(objHook)
        Return Application.OpenForms.OfType(Of IPROSplinedShaft.dlgSplinedShaft)().Single()
    End Function

    Private Shared Function Shafts(ByVal cDoc As HostDoc) As List(Of HostShape)
        ' Every part except the plate counts as a shaft.
        Return cDoc.AllElements().Where(Function(s) s.Kind = "part" AndAlso s.Name <> "Plate").ToList()
    End Function

    <Fact>
    Public Sub OkKeepsTheShaftBuiltFromTheTable()
        Dim cDoc As HostDoc = OpenScene(New HostApp(True))
        Dim dlg = OpenDialog(cDoc)
        dlg.btnOk.PerformClick()

        Dim cShaft As HostShape = Assert.Single(Shafts(cDoc))
        Assert.Equal("SSH 6x23x26 L100", cShaft.Name)
        Assert.Equal("Splined shaft 6x23x26 C45", cShaft.BOMDescription)
        Assert.Equal("C45", cShaft.MaterialName)
        Assert.Equal(7850, cShaft.Density, 3)
    End Sub

    <Fact>
    Public Sub TheSectionHasTheRadiiOfTheChosenRow()
        Dim cDoc As HostDoc = OpenScene(New HostApp(True))
        Dim dlg = OpenDialog(cDoc)
        ' Row 2 of the diameter list is the 8x32x36 shaft, as the expected name shows.
        dlg.ComboDiam.SelectedIndex = 2
        dlg.btnOk.PerformClick()

        Dim cShaft As HostShape = Assert.Single(Shafts(cDoc))
        Assert.Equal("SSH 8x32x36 L100", cShaft.Name)
        ' Args(2) of each "arc2" curve is read as its radius. Rounding to 9 places removes float
        ' noise, and Distinct with OrderBy keeps the result independent of how many arcs there are
        ' and their order.
        Dim cSection As HostShape = cShaft.Children.Single().Comps.Single(Function(c) c.HasProfile).Profile
        ' The tip and root arcs of the 8x32x36 row: radii 18 and 16 mm, in the model's metres.
        Assert.Equal({0.016, 0.018}, cSection.Comps.SelectMany(Function(c) c.Curves).Where(Function(c) c.Kind = "arc2").Select(Function(c) Math.Round(c.Args(2), 9)).Distinct().OrderBy(Function(d) d).ToArray())
    End Sub

    <Fact>
    Public Sub ClosingWithoutOkTakesTheShaftAway()
        Dim cDoc As HostDoc = OpenScene(New HostApp(True))
        Dim dlg = OpenDialog(cDoc)
        ' The shaft already exists straight after opening, before any button is pressed.
        Assert.Single(Shafts(cDoc))

        dlg.btnCancel.PerformClick()

        Assert.Empty(Shafts(cDoc))
    End Sub

End Class
