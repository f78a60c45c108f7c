Imports System.IO
Imports System.Reflection
Imports CalraVia
Imports Xunit

''' <summary>
''' 020 3D export manager (IPROExportExe.exe). The licence stand-in refuses, which disables the
''' format list, tabs, browse and export as the code does; the tries enable them as a passed check
''' would and go on from there. Export runs the IronCAD stand-in (IronCAD.exe) with 013's batch
''' add-in on the EXPORT3D command the dialog writes.
''' </summary>
Public Class Part020Tests
    Implements IDisposable

    Private ReadOnly m_strDir As String

    Public Sub New()
        m_strDir = Path.Combine(Path.GetTempPath(), "p020-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_strDir)
        For i As Integer = 0 To 8
            SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type" & i, "0")
            SaveSetting("IronPROXT-IPROExport", "DlgExport" & i, "OutputDir", OutDir)
            SaveSetting("IronPROXT-IPROExport", "DlgExport" & i, "UseOutputDir", "0")
        Next
        SaveSetting("IronPROXT", "ProductToRun", "SelectedVersion", "-1")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SaveSetting("IronPROXT-IPROExplorer", "Dialog", "FavouritesDir", "")
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        Try
            Directory.Delete(m_strDir, True)
        Catch ex As Exception
        End Try
    End Sub

    Private ReadOnly Property OutDir As String
        Get
            Return Path.Combine(m_strDir, "out")
        End Get
    End Property

    Private Function MakeScene(ByVal strName As String) As String
        Dim strFile As String = Path.Combine(m_strDir, strName)
        File.WriteAllText(strFile,
            "<scene name=""S"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<element id=""2"" kind=""part"" name=""Shaft"" /></element></scene>")
        Return strFile
    End Function

    Private Shared Function CallPrivate(ByVal obj As Object, ByVal strName As String, ParamArray args As Object()) As Object
        Return obj.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    ''' <summary>The dialog as a passed licence check leaves it, listing the files given.</summary>
    Private Shared Function ShowDialog(ParamArray files As String()) As dlgExport3D
        Dim dlg As New dlgExport3D
        dlg.Show()
        Application.DoEvents()
        dlg.ListFormat.Enabled = True
        dlg.TabFormat.Enabled = True
        dlg.BtnBrowse.Enabled = True
        dlg.LvFilesToExport.Items.Clear()
        For Each f In files
            dlg.LvFilesToExport.Items.Add(f, f, 0)
        Next
        Return dlg
    End Function

    ''' <summary>A saved checked format and a listed file do not enable Export again after the refusal.</summary>
    <Fact>
    Public Sub LicenceRefusalDisablesTheControls()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type2", "1")
        Dim dlg As New dlgExport3D
        dlg.Show()
        Application.DoEvents()
        dlg.LvFilesToExport.Items.Add(MakeScene("a.ics"))
        dlg.TabFormat.SelectedIndex = 5
        Assert.False(dlg.ListFormat.Enabled)
        Assert.False(dlg.TabFormat.Enabled)
        Assert.False(dlg.btnExport.Enabled)
        Assert.Equal("License Expired...", dlg.tLblStatus.Text)
    End Sub

    ''' <summary>STEP and STL of a scene through IronCAD.exe and the batch add-in; the report is shown.</summary>
    <Fact>
    Public Sub ExportRunsTheBatchThroughIronCAD()
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\IronCAD\IRONCAD 19.0\Directories")
            k.SetValue("Install", RepoRoot & "/stubs/IronCAD/")
        End Using
        Dim strScene As String = MakeScene("My Part.ics")
        Dim dlg = ShowDialog(strScene)
        dlg.ListFormat.SetItemChecked(2, True)
        dlg.ListFormat.SetItemChecked(5, True)
        dlg.btnExport.Enabled = True
        dlg.btnExport.PerformClick()

        Dim files = Directory.GetFiles(OutDir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
        Assert.Equal(2, files.Length)
        Assert.All(files, Sub(f) Assert.StartsWith("My Part", f))
        Dim texts = Directory.GetFiles(OutDir).Select(Function(f) File.ReadAllText(f)).ToArray()
        Assert.Contains(texts, Function(t) t.Contains("Z_MODEL_STEP"))
        Assert.Contains(texts, Function(t) t.Contains("Z_MODEL_STEREOLITHOGRAPHY"))
        Assert.Contains(strScene, dlg.txtLog.Text)
        ' The batch add-in is switched off again.
        Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\IronCAD\IRONCAD 19.0\Applications\IronPROXT_BAM")
            Assert.Equal(0, CInt(k.GetValue("LoadOnStartup")))
        End Using

        ' An IronCAD.exe that does not run leaves its error in the log (the key under the spelling
        ' the dialog reads it by).
        Directory.CreateDirectory(Path.Combine(m_strDir, "Bin"))
        File.WriteAllText(Path.Combine(m_strDir, "Bin", "IronCAD.exe"), "")
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\IronCAD\\IRONCAD 19.0\\Directories")
            Dim objInstall As Object = k.GetValue("Install")
            k.SetValue("Install", m_strDir & "/")
            Try
                dlg.txtLog.Clear()
                dlg.btnExport.Enabled = True
                dlg.btnExport.PerformClick()
                Assert.NotEqual("", dlg.txtLog.Text.Trim())
            Finally
                If objInstall Is Nothing Then k.DeleteValue("Install", False) Else k.SetValue("Install", objInstall)
            End Try
        End Using
    End Sub

    ''' <summary>The direct export (IronCAD in this process) writes the format checked in the list: VRML at 4.</summary>
    <Fact>
    Public Sub DirectExportWritesTheCheckedFormat()
        Dim dlg = ShowDialog()
        dlg.ListFormat.SetItemChecked(4, True)
        dlg.GetType().GetField("m_strFiles", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(dlg, {MakeScene("v.ics")})
        CallPrivate(dlg, "startExportProcessOLD")
        Assert.Contains("Z_MODEL_VRML", File.ReadAllText(Directory.GetFiles(OutDir).Single()))
    End Sub

    ''' <summary>The command file holds the 9 format blocks in tab order, as 013 reads them.</summary>
    <Fact>
    Public Sub CommandFileHoldsEveryFormatBlock()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPUnit", "2")
        Dim dlg = ShowDialog()
        dlg.ListFormat.SetItemChecked(2, True)
        Dim sw As StreamWriter = CType(CallPrivate(dlg, "CreateExport3DBatchCommand"), StreamWriter)
        sw.Close()
        Dim lines = File.ReadAllLines(My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchCommand.dat")
        File.Delete(My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchCommand.dat")
        ' Header, ACIS 4, Parasolid 4, STEP 6, IGES 8, VRML 22, STL 7, OBJ 12, 3D PDF 3, CATIA 3.
        Assert.Equal(1 + 4 + 4 + 6 + 8 + 22 + 7 + 12 + 3 + 3, lines.Length)
        Assert.Equal("EXPORT3D", lines(0).Trim(ChrW(&HFEFF)))
        Assert.True(CBool(lines(9)))
        Assert.Equal(OutDir, lines(10))
        Assert.Equal(interop.ICApiIronCAD.eZSTEPExportUnit.Z_STEPUnitLngMeter, [Enum].Parse(GetType(interop.ICApiIronCAD.eZSTEPExportUnit), lines(14)))
    End Sub

    <Fact>
    Public Sub FileListFromArgumentsAndFromTheLog()
        Dim dlg = ShowDialog()
        CallPrivate(dlg, "populateLViewFilesToExportUsingArgs", New ObjectModel.ReadOnlyCollection(Of String)({"/a/My?Parts/x.ics;/b/y.ics;", "/c/z.ics"}))
        Assert.Equal({"/a/My Parts/x.ics", "/b/y.ics", "/c/z.ics"}, dlg.LvFilesToExport.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())

        Dim strKept As String = MakeScene("kept.ics")
        Dim strLog As String = Environ("TEMP") & "\Export3D.log"
        File.WriteAllLines(strLog, {"# header", strKept, "  " & strKept & "  ", Path.Combine(m_strDir, "gone.ics")})
        CallPrivate(dlg, "populateLViewFilesToExport")
        Assert.Equal({strKept, strKept}, dlg.LvFilesToExport.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
    End Sub

    ''' <summary>Info shows the about box with the program's title and version.</summary>
    <Fact>
    Public Sub InfoShowsTheProgramAndVersion()
        Dim dlg = ShowDialog()
        Dim strTitle As String = Nothing
        Dim tick As New Timer With {.Interval = 50}
        AddHandler tick.Tick,
            Sub()
                Dim about = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text.StartsWith("About"))
                If about Is Nothing Then Return
                tick.Stop()
                strTitle = String.Join("|", about.Controls.Cast(Of Control).Select(Function(c) c.Text))
                about.Close()
            End Sub
        tick.Start()
        dlg.btnInfo.PerformClick()
        tick.Dispose()
        Assert.Contains("IPROExportExe", strTitle)
    End Sub

    ''' <summary>Options, output folders and the window position come back in the next session.</summary>
    <Fact>
    Public Sub SettingsAreSavedAndRestored()
        Dim dlg = ShowDialog()
        dlg.ListFormat.SelectedIndex = 2
        dlg.txtDir.Text = Path.Combine(m_strDir, "step")
        dlg.ComboStepUnit.SelectedIndex = 3
        dlg.ListFormat.SelectedIndex = 5
        dlg.ToggleSTLInBinary.Checked = True
        dlg.Left = 40
        dlg.Close()

        Dim dlg2 = ShowDialog()
        Assert.Equal(40, dlg2.Left)
        dlg2.ListFormat.SelectedIndex = 2
        Assert.Equal(Path.Combine(m_strDir, "step"), dlg2.txtDir.Text)
        Assert.Equal(3, dlg2.ComboStepUnit.SelectedIndex)
        Assert.True(dlg2.ToggleSTLInBinary.Checked)
        dlg2.ListFormat.SelectedIndex = 5
        Assert.Equal(OutDir, dlg2.txtDir.Text)
    End Sub

    ''' <summary>The textures option is read back under the key it is saved with.</summary>
    <Fact>
    Public Sub TexturesOptionIsKept()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLTextures", "0")
        Dim dlg = ShowDialog()
        dlg.ToggleVRMLTextures.Checked = True
        CallPrivate(dlg, "getDialogSettings", 4)
        Assert.True(dlg.ToggleVRMLTextures.Checked)
        Assert.True(dlg.ComboImgFormat.Enabled)
    End Sub

    ''' <summary>Select drawings opens 008's manager in selection mode; the files it logs are listed.</summary>
    <Fact>
    Public Sub SelectDrawingsListsWhatTheManagerLogged()
        Dim strScenes As String = Path.Combine(m_strDir, "scenes")
        Directory.CreateDirectory(strScenes)
        Dim strScene As String = Path.Combine(strScenes, "one.ics")
        File.WriteAllText(strScene, "<scene />")
        SaveSetting("IronPROXT-IPROExplorer", "Dialog", "FavouritesDir", "Scenes<" & strScenes & "|")
        Dim dlg = ShowDialog()
        dlg.ListFormat.SetItemChecked(0, True)

        Dim tick As New Timer With {.Interval = 50}
        AddHandler tick.Tick,
            Sub()
                Dim exp = Application.OpenForms.OfType(Of IPROExport.dlgExplorer).FirstOrDefault()
                If exp Is Nothing Then Return
                tick.Stop()
                exp.TreeFolders.Nodes("Favourites").Nodes(0).Selected = True
                exp.BtnAddFilesToList.PerformClick()
                Dim t0 As Date = Now
                Do While Not exp.BtnAddFilesToList.Enabled AndAlso (Now - t0).TotalSeconds < 20
                    Application.DoEvents()
                Loop
                exp.btnExport.PerformClick()
                If Not exp.IsDisposed Then exp.Close()
            End Sub
        tick.Start()
        dlg.btnSelectDrawings.PerformClick()
        tick.Dispose()

        Assert.Equal({strScene}, dlg.LvFilesToExport.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        Assert.True(dlg.btnExport.Enabled)
    End Sub

End Class
