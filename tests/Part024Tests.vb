Imports System.IO
Imports ICStandIn
Imports Xunit

''' <summary>
''' 024 holes. The drops' licence checks refuse (the stand-in), so the tries begin right behind
''' them (DropAfterLicence); the double-click edits open the dialog whatever the licence says.
''' </summary>
Partial Public Class Part024Tests

    Private Shared ReadOnly PrefsDir As String = Path.Combine(Path.GetTempPath(), "p024prefs")

    ''' <summary>A plate 200 x 100 x 20 mm (a block) with a hole shape dropped on its top at (50, 0).</summary>
    Private Shared Function OpenScene(Optional ByVal strMore As String = "") As HostDoc
        Using k = SuiteKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("NormeDir", Path.Combine(RepoRoot, "DataFiles") & "/")
            k.SetValue("PrefsDir", PrefsDir)
        End Using
        Directory.CreateDirectory(PrefsDir)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\\VB and VBA Program Settings\\IronPROXT-Holes", False)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\\VB and VBA Program Settings\\IronPROXT-HolesNPT", False)
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p024-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, "<scene name=""Holes"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<element id=""2"" kind=""part"" name=""Plate""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.02"" /></component>" &
            "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.02"" normal=""0,0,1"" />" &
            "<element id=""4"" kind=""shape"" name=""Block""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.02"" /></component></element>" &
            "<element id=""5"" kind=""shape"" type=""10"" name=""Hole""><component type=""position""><var id=""x"" value=""0.05"" /><var id=""z"" value=""0.02"" /></component></element>" &
            "</element>" & strMore & "</element></scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Return cDoc
    End Function

    ''' <summary>A second plate, 10 mm thick, right under the first.</summary>
    Private Const Under As String = "<element id=""7"" kind=""part"" name=""Base""><component type=""position""><var id=""z"" value=""-0.01"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
        "<element id=""8"" kind=""shape"" name=""Block""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component></element></element>"

    Private Shared Function Data(ByVal cShape As HostShape, ByVal iKind As Integer, ByVal iSlot As Integer) As Object
        Dim v = cShape.Component(34).FindVariable(iKind, iSlot)
        Return If(v Is Nothing, Nothing, v.Value)
    End Function

    ''' <summary>The drop of a hole on the plate, right behind its licence check: the hole dialog.</summary>
    Private Shared Function DropHole(ByVal cDoc As HostDoc) As Holes.dlgHoles
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        Call New Holes.Holes().DropAfterLicence(cDoc.FindByName("Hole"), objHook, objHook.application.ZIronCADApp)
        Return Application.OpenForms.OfType(Of Holes.dlgHoles)().Single()
    End Function

    <Fact>
    Public Sub ApplySizesAndTagsASimpleHole()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg = DropHole(cDoc)
        Try
            dlg.OptHoleSimple.Checked = True
            dlg.TabType.SelectedIndex = 0
            dlg.ComboSTDDim.Text = "10"
            dlg.ComboLength.Text = "15"
            dlg.btnApply.PerformClick()
            Dim cHole As HostShape = cDoc.FindById(5)
            Assert.Equal("IronPRO", Data(cHole, 2, 0))
            Assert.Equal("HoleSimple", Data(cHole, 2, 1))
            Assert.Equal(10.0, CDbl(Data(cHole, 1, 10)))
            Assert.Equal(15.0, CDbl(Data(cHole, 1, 11)))
            Assert.Equal("{88D03352-D7EE-11D4-85A2-00E08110F9CF}", cHole.Behaviour)
        Finally
            dlg.Close()
        End Try
    End Sub

End Class
