Imports System.IO
Imports System.Reflection
Imports ICStandIn
Imports Xunit

''' <summary>
''' 008 export manager and export of selected elements. The licence stand-in refuses both entry
''' points; the tries begin right behind the check: dlgExport3D with the stand-in application, and
''' the explorer in the selection mode 020 opens it in (no check there).
''' </summary>
Public Class Part008Tests
    Implements IDisposable

    ''' <summary>
    ''' A per-test folder under the temp path, made unique by a GUID so that repeated or parallel
    ''' runs never share files. Dispose deletes it and everything below it.
    ''' </summary>
    Private ReadOnly m_strDir As String

    Public Sub New()
        m_strDir = Path.Combine(Path.GetTempPath(), "p008-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_strDir)
        ' Every format off, each one's output folder in the test folder.
        For i As Integer = 0 To 6
            ' Formats are numbered 0 to 6 under the keys Type0 to Type6. Writing "0" for each one
            ' means a test exports exactly the formats it sets to "1" afterwards, whatever an
            ' earlier run left stored.
            SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type" & i, "0")
            ' Each format index has its own settings section. Pointing all seven at OutDir lets
            ' Exported see a file from any format.
            SaveSetting("IronPROXT-IPROExport", "DlgExport" & i, "OutputDir", OutDir)
            ' Turned off for every index. UnsavedSceneExportsToTheOutputFolder turns it back on
            ' for index 5 to check that an unsaved scene still writes into OutDir.
            SaveSetting("IronPROXT-IPROExport", "DlgExport" & i, "UseOutputDir", "0")
        Next
        ' The STEP name and position options and the VRML 2.0 option are reset as well. Only the
        ' tests that check them switch them on.
        For Each k In {"STEPFixNames", "STEPAbsolutePosition", "VRMLExport2"}
            SaveSetting("IronPROXT-IPROExport", "DlgExport", k, "0")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clears the favourite written by ManagerInSelectionModeWritesTheExportLog, so later
        ' explorer runs don't list a folder that Dispose is about to delete.
        SaveSetting("IronPROXT-IPROExplorer", "Dialog", "FavouritesDir", "")
        ' ToList copies the collection first, because disposing a form removes it from
        ' Application.OpenForms while the loop would still be enumerating it.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        ' Errors while deleting are swallowed, so a file still held open or a folder left
        ' unreadable can't fail a test during cleanup.
        Try
            Directory.Delete(m_strDir, True)
        Catch ex As Exception
        End Try
    End Sub

    Private ReadOnly Property OutDir As String
        Get
            ' The folder isn't created here. Exported treats a missing folder as no output, and
            ' ExistingFileGetsTheNextFreeName creates it itself before seeding files.
            Return Path.Combine(m_strDir, "out")
        End Get
    End Property

    ''' <summary>A scene: an assembly at z 50 mm holding the part Shaft at z 10 mm and a second part.</summary>
    Private Function MakeScene(Optional ByVal strPart As String = "Shaft") As String
        ' Position values are in metres although the scene states mm: 0.05 is the assembly's 50 mm
        ' and 0.01 the part's 10 mm.
        Dim strFile As String = Path.Combine(m_strDir, "Demo.ics")
        ' The part name is passed through SecurityElement.Escape so that quotes, ampersands or
        ' angle brackets can't break the attribute. "A/B:1" contains none of these and goes in
        ' unchanged.
        File.WriteAllText(strFile,
            "<scene name=""Demo"" units=""mm"">" &
            "<element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<component type=""position""><var id=""z"" value=""0.05"" /></component>" &
            "<property name=""Customer"">ACME</property><property name=""Revision"">3</property>" &
            "<element id=""2"" kind=""part"" name=""" & Security.SecurityElement.Escape(strPart) & """>" &
            "<component type=""position""><var id=""z"" value=""0.01"" /></component></element>" &
            "<element id=""3"" kind=""part"" name=""Hub"" /></element></scene>")
        Return strFile
    End Function

    ''' <summary>
    ''' With no names given, the selection stays empty; NothingSelectedExportsTheTopElementOnce
    ''' relies on that.
    ''' </summary>
    Private Shared Function OpenScene(ByVal strFile As String, ParamArray selected As String()) As HostApp
        Dim app As New HostApp(True)
        Dim doc As HostDoc = app.OpenDoc(strFile)
        For Each n In selected
            ' Names are looked up with FindByName and added to the selection in the order passed.
            doc.Selection.Add(doc.FindByName(n))
        Next
        Return app
    End Function

    Private Shared Function ShowExport(ByVal app As HostApp) As IPROExport.dlgExport3D
        Dim dlg As New IPROExport.dlgExport3D
        ' The application is assigned before Show, so the form already has it when it is first
        ' displayed.
        dlg.ICBaseApp = app
        dlg.Show()
        ' DoEvents runs the form's pending load and paint messages before the test reads its
        ' controls or clicks Export.
        Application.DoEvents()
        Return dlg
    End Function

    Private Function Exported() As String()
        ' Returns an empty array instead of letting GetFiles throw DirectoryNotFoundException, so
        ' Assert.Empty works when nothing was written.
        If Not Directory.Exists(OutDir) Then Return New String() {}
        Return Directory.GetFiles(OutDir)
    End Function

    <Fact>
    Public Sub ExportSelectedPartToStep()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type2", "1")
        Dim app As HostApp = OpenScene(MakeScene(), "Shaft")
        Dim dlg = ShowExport(app)
        ' With a format on and a part selected, Export must already be enabled without any further
        ' input.
        Assert.True(dlg.btnExport.Enabled)
        dlg.btnExport.PerformClick()

        Dim files = Exported()
        Assert.Single(files)
        ' The file name is built from the selected element's name, not from the scene's.
        Assert.StartsWith("Shaft", Path.GetFileName(files(0)))
        Dim text As String = File.ReadAllText(files(0))
        Assert.Contains("Z_MODEL_STEP", text)
        Assert.Contains("Shaft", text)
        ' A successful export closes and disposes the dialog itself.
        Assert.True(dlg.IsDisposed)
    End Sub

    <Fact>
    Public Sub NothingSelectedExportsTheTopElementOnce()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type1", "1")
        Dim dlg = ShowExport(OpenScene(MakeScene()))
        dlg.btnExport.PerformClick()
        Dim files = Exported()
        ' Nothing is selected: exactly one file shows that the top element is written once, not
        ' once per child part.
        Assert.Single(files)
        Assert.Contains("Z_MODEL_X_T", File.ReadAllText(files(0)))
    End Sub

    <Fact>
    Public Sub LicenceRefusesTheDropAndTheManager()
        Dim app As HostApp = OpenScene(MakeScene(), "Shaft")
        Dim cExport As New IPROExport.IPROExport
        ' The drop is aimed at Assembly1/Shaft. Together with the manager call, this covers both
        ' refused entry points with a real selection present.
        cExport.OnDragDrop_ExportSelectedElements(HostHook.Drop(app.ActiveDoc_, "Assembly1/Shaft"))
        cExport.StartExportManager(app)
        Assert.Empty(Application.OpenForms.OfType(Of IPROExport.dlgExport3D))
        Assert.Empty(Application.OpenForms.OfType(Of IPROExport.dlgExplorer))
        ' Both calls are refused before any work, so no dialog is open and OutDir holds no files.
        Assert.Empty(Exported())
    End Sub

    ''' <summary>An existing file is kept: the export takes the next free "_n" name.</summary>
    <Fact>
    Public Sub ExistingFileGetsTheNextFreeName()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type2", "1")
        Directory.CreateDirectory(OutDir)
        File.WriteAllText(Path.Combine(OutDir, "Shaft.stp"), "old")
        ' With Shaft.stp and Shaft_1.stp taken, the first free name in the "_n" sequence is
        ' Shaft_2.stp.
        File.WriteAllText(Path.Combine(OutDir, "Shaft_1.stp"), "old")
        Dim dlg = ShowExport(OpenScene(MakeScene(), "Shaft"))
        dlg.btnExport.PerformClick()
        Assert.Equal("old", File.ReadAllText(Path.Combine(OutDir, "Shaft.stp")))
        Assert.Contains("Z_MODEL_STEP", File.ReadAllText(Path.Combine(OutDir, "Shaft_2.stp")))
    End Sub

    ''' <summary>An export that fails (a folder holds the file's name) says so.</summary>
    <Fact>
    Public Sub FailedExportIsReported()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type2", "1")
        ' A folder sits at the exact path the STEP file would take, so writing the file fails.
        Directory.CreateDirectory(Path.Combine(OutDir, "Shaft.stp"))
        Dim dlg = ShowExport(OpenScene(MakeScene(), "Shaft"))
        ' The click runs inside Dialogs.Messages. The single text returned is the one report of
        ' the failure.
        Dim texts = Dialogs.Messages(Sub() dlg.btnExport.PerformClick())
        Assert.Single(texts)
    End Sub

    ''' <summary>An unsaved scene (no file name), STEP and STL checked, STL's keep-in-native-folder
    ''' stored on: the toggle stays off for both, and both files go to the output folder.</summary>
    <Fact>
    Public Sub UnsavedSceneExportsToTheOutputFolder()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type2", "1")
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type5", "1")
        SaveSetting("IronPROXT-IPROExport", "DlgExport5", "UseOutputDir", "1")
        Dim app As New HostApp(True)
        ' A new document has never been saved, so it has no file name of its own to derive a
        ' native folder from.
        Dim doc As HostDoc = app.NewDoc()
        doc.Selection.Add(doc.Root.AddChild("part", "Shaft"))
        Dim dlg = ShowExport(app)
        dlg.btnExport.PerformClick()
        ' Two files, one per checked format, both in OutDir even though index 5 has UseOutputDir
        ' stored as "1".
        Assert.Equal(2, Exported().Length)
    End Sub

    ''' <summary>The VRML tab (index 4) exports VRML with the VRML options, VRML 2.0 as ticked.</summary>
    <Fact>
    Public Sub VrmlTabExportsVrmlWithItsOwnOptions()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type4", "1")
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExport2", "1")
        Dim app As HostApp = OpenScene(MakeScene(), "Shaft")
        Dim dlg = ShowExport(app)
        ' Confirms that list position 4 is VRML, so the Type4 setting and the tab index refer to
        ' the same format.
        Assert.Equal("VRML", dlg.ListFormat.Items(4).ToString())
        dlg.btnExport.PerformClick()
        Assert.Contains("Z_MODEL_VRML", File.ReadAllText(Exported().Single()))
        ' The ticked VRMLExport2 setting has reached the application's VRML option object during
        ' the export.
        Assert.True(app.Wrl.VRML20)
    End Sub

    <Fact>
    Public Sub StlTabExportsStl()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type5", "1")
        Dim dlg = ShowExport(OpenScene(MakeScene(), "Shaft"))
        ' As with VRML, list position 5 must be STL to match the Type5 setting.
        Assert.Equal("STL", dlg.ListFormat.Items(5).ToString())
        dlg.btnExport.PerformClick()
        Assert.Contains("Z_MODEL_STEREOLITHOGRAPHY", File.ReadAllText(Exported().Single()))
    End Sub

    ''' <summary>STEP with fixed names and absolute position: the file holds the fixed name, and
    ''' both changes are undone on the live element afterwards.</summary>
    <Fact>
    Public Sub FixedNamesAndAbsolutePositionAreUndone()
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type2", "1")
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPFixNames", "1")
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPAbsolutePosition", "1")
        ' The part is found by id 2 rather than by name, because FindByName reads "/" as a path
        ' separator and "A/B:1" contains one.
        Dim app As HostApp = OpenScene(MakeScene("A/B:1"))
        Dim part As HostShape = app.ActiveDoc_.FindById(2)
        app.ActiveDoc_.Selection.Add(part)
        ' Clone takes a copy, so the later comparison isn't made against the same array the export
        ' may change in place.
        Dim before As Double() = CType(part.PositionMatrix.Clone(), Double())
        Dim dlg = ShowExport(app)
        dlg.btnExport.PerformClick()

        Dim files = Exported()
        Assert.Single(files)
        ' From "A/B:1" the file name drops the separators ("AB1…") while the content replaces them
        ' ("A_B_1").
        Assert.StartsWith("AB1", Path.GetFileName(files(0)))
        Assert.Contains("A_B_1", File.ReadAllText(files(0)))
        Assert.Equal("A/B:1", part.Name)
        Assert.Equal(before, part.PositionMatrix)
        Dim attr As interop.ICApiIronCAD.IZAttributeSet = Nothing
        ' GetAttributeSet may throw for a set that isn't there. Either a throw or Nothing leaves
        ' attr Nothing, and the assertion requires that no "IPRO_NameOrg" set remains.
        Try
            attr = CType(part, interop.ICApiIronCAD.IZElement).AttributeMgr.GetAttributeSet("IPRO_NameOrg")
        Catch ex As Exception
        End Try
        Assert.Null(attr)
    End Sub

    ''' <summary>Selection mode (020's "Select drawings"): the files of a favourite folder are
    ''' added to the list and Export writes them to %TEMP%\Export3D.log, then closes.</summary>
    <Fact>
    Public Sub ManagerInSelectionModeWritesTheExportLog()
        Dim strScenes As String = Path.Combine(m_strDir, "scenes")
        Directory.CreateDirectory(Path.Combine(strScenes, "sub"))
        ' One .ics at the top, one in a subfolder and a .txt beside them: the log must prove both
        ' recursion and the extension filter.
        File.WriteAllText(Path.Combine(strScenes, "one.ics"), "<scene />")
        File.WriteAllText(Path.Combine(strScenes, "sub", "two.ics"), "<scene />")
        File.WriteAllText(Path.Combine(strScenes, "note.txt"), "")
        ' Registers a favourite named Scenes pointing at strScenes, in the form the explorer reads
        ' back.
        SaveSetting("IronPROXT-IPROExplorer", "Dialog", "FavouritesDir", "Scenes<" & strScenes & "|")

        Dim strLog As String = Environ("TEMP") & "\Export3D.log"
        ' An old log is removed so the assertions only see what this run writes.
        If File.Exists(strLog) Then File.Delete(strLog)
        ' StartExportManager returns only after the explorer has closed, so the dialog is driven
        ' from a timer that fires inside its message loop.
        Dim tick As New Timer With {.Interval = 50}
        Dim bDone As Boolean = False
        AddHandler tick.Tick,
            Sub()
                Dim dlg = Application.OpenForms.OfType(Of IPROExport.dlgExplorer).FirstOrDefault()
                ' bDone stops a later tick from entering again while this handler's own DoEvents
                ' loop is pumping messages.
                If dlg Is Nothing OrElse bDone Then Return
                bDone = True
                tick.Stop()
                Dim fav = dlg.TreeFolders.Nodes("Favourites").Nodes(0)
                fav.Selected = True
                dlg.BtnAddFilesToList.PerformClick()
                Dim t0 As Date = Now
                ' Adding files leaves the button disabled until it finishes. Messages are pumped
                ' until it is enabled again, or for at most 20 seconds.
                Do While Not dlg.BtnAddFilesToList.Enabled AndAlso (Now - t0).TotalSeconds < 20
                    Application.DoEvents()
                Loop
                dlg.btnExport.PerformClick()
                ' Closes the dialog if Export didn't already, so StartExportManager returns even
                ' when the export step fails.
                If Not dlg.IsDisposed Then dlg.Close()
            End Sub
        tick.Start()
        Dim cExport As New IPROExport.IPROExport
        cExport.StartExportManager(Nothing)
        tick.Dispose()

        ' Lines starting with "#" are skipped. The two remaining lines must be the two .ics paths,
        ' with note.txt left out.
        Dim lines = File.ReadAllLines(strLog).Where(Function(l) Not l.StartsWith("#")).ToArray()
        Assert.Equal(2, lines.Length)
        Assert.Contains(Path.Combine(strScenes, "one.ics"), lines)
        Assert.Contains(Path.Combine(strScenes, "sub", "two.ics"), lines)
    End Sub

    ''' <summary>A folder search goes on past a subfolder it may not read (as a user other than root).</summary>
    <Fact>
    Public Sub SearchGoesOnPastAnUnreadableSubfolder()
        Dim strScenes As String = Path.Combine(m_strDir, "scenes")
        ' Four readable subfolders, each holding one .ics file named after its folder.
        For Each s In {"a", "b", "c", "d"}
            Directory.CreateDirectory(Path.Combine(strScenes, s))
            File.WriteAllText(Path.Combine(strScenes, s, s & ".ics"), "<scene />")
        Next
        Directory.CreateDirectory(Path.Combine(strScenes, "denied"))
        ' chmod 000 makes the folder unreadable for any user but root; the test depends on a Unix
        ' chmod.
        Process.Start("chmod", "000 " & Path.Combine(strScenes, "denied")).WaitForExit()
        Dim found As New List(Of String)
        ' WorkerReportsProgress must be True, or ReportProgress throws InvalidOperationException.
        ' Found files arrive as a FileInfo array in UserState, and the handler collects their
        ' names.
        Dim bw As New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        AddHandler bw.ProgressChanged, Sub(o, e) found.AddRange(CType(e.UserState, FileInfo()).Select(Function(f) f.Name))
        Try
            ' The private method is called by reflection on a fresh explorer, with the worker and
            ' a new DoWorkEventArgs.
            GetType(IPROExport.dlgExplorer).GetMethod("getICSFIles", BindingFlags.NonPublic Or BindingFlags.Instance).
                Invoke(New IPROExport.dlgExplorer, {New DirectoryInfo(strScenes), bw, New ComponentModel.DoWorkEventArgs(Nothing)})
        Finally
            ' In Finally, the permissions are restored even if the search throws, so Dispose can
            ' delete the folder.
            Process.Start("chmod", "755 " & Path.Combine(strScenes, "denied")).WaitForExit()
        End Try
        ' The names are sorted because the order in which they are reported is not fixed.
        Assert.Equal({"a.ics", "b.ics", "c.ics", "d.ics"}, found.OrderBy(Function(n) n).ToArray())
    End Sub

    ''' <summary>Activating a scene shows its custom properties, read through the DSOFile object
    ''' loaded from the application's bin folder.</summary>
    <Fact>
    Public Sub ExplorerShowsTheDocumentProperties()
        Dim dlg As New IPROExport.dlgExplorer
        dlg.OpenForSelection = True
        dlg.Show()
        Application.DoEvents()
        ' The properties come from MakeScene's scene file: Customer and Revision on Assembly1.
        GetType(IPROExport.dlgExplorer).GetMethod("PopulateGridProperties", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {MakeScene()})
        ' Rows with an empty first cell are skipped, such as a blank trailing row of the grid.
        Dim rows = dlg.GridProperties.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells(0).Value IsNot Nothing).
            Select(Function(r) r.Cells(0).Value.ToString() & "=" & Convert.ToString(r.Cells(1).Value)).ToArray()
        Assert.Equal({"Customer=ACME", "Revision=3"}, rows)
    End Sub

End Class
