Imports System.IO
Imports System.Reflection
Imports ICStandIn
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' 025 library components: a catalogue drop reads the component's table row into the dropped shape.
''' The drop's licence check refuses (the stand-in), so the try begins right behind it.
''' </summary>
Public Class Part025Tests

    <Fact>
    Public Sub TheDropWritesTheKeyedTableRowToTheShape()
        Using k = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("MelneToDir", Path.Combine(RepoRoot, "DataFiles", "Library") & "/")
            k.SetValue("MaterialDir", Path.Combine(RepoRoot, "DataFiles", "Materials") & "/")
        End Using
        SaveSetting("IronPROXT-MelneTo", "Norma", "Name", "UNI")
        ' No dialog after the drop.
        SaveSetting("IronPROXT-MelneTo", "Dialog", "DropBehavior", "2")
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p025-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, "<scene name=""Pipes"" units=""mm""><element id=""1"" kind=""part"" name=""Pipe"">" &
            "<component type=""sizebox""><var id=""length"" value=""1"" /><var id=""width"" value=""0.02"" /><var id=""height"" value=""0.02"" /></component>" &
            "<component type=""17"" /><component type=""14""><var id=""2"" index=""1"" value=""MelneTo"" t=""s"" /><var id=""2"" index=""2"" value=""Pipes\Pipes.ini"" t=""s"" /></component>" &
            "<parameter handle=""1"" name=""DN"" value=""20"" notes=""key"" /><parameter handle=""2"" name=""D"" value=""0.01"" type=""1"" />" &
            "<parameter handle=""3"" name=""S"" value=""0.001"" type=""1"" /></element></scene>")
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        Dim objHook As Object = HostHook.Drop(cDoc)
        Dim cPipe As HostShape = cDoc.FindByName("Pipe")
        Dim cActions As New MelneTo.MelneToActions
        ' What the drop keeps before its licence check: the application.
        GetType(MelneTo.MelneToActions).GetField("m_cIZBaseApp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cActions, objHook.application.ZIronCADApp)

        cActions.DropAfterLicence(cPipe, objHook)
        Dim t As DateTime = DateTime.Now.AddSeconds(3)
        While DateTime.Now < t AndAlso (cPipe.BOMPartNumber = "" OrElse cPipe.BOMPartNumber.Contains("<"))
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While

        Assert.Equal(26.9, CDbl(cPipe.Params.Single(Function(p) p.Name = "D").Value), 6)
        Assert.Equal("TUBE-26.9x2.6", cPipe.BOMPartNumber)
        Assert.Equal("Steel pipe UNI EN 10255 DN20 S235JR", cPipe.BOMDescription)
        Assert.Equal("S235JR", cPipe.MaterialName)
    End Sub

End Class
