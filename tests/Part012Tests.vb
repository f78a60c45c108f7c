Imports System.IO
Imports Microsoft.Win32
Imports Xunit
Imports interop.ICApiIronCAD
Imports ICStandIn
Imports IPROInit
Imports IPROTools

''' <summary>
''' 012_IPROInit as IronCAD starts it: InitSelf on the stand-in host, then each toolbar command
''' clicked by name (OnUpdate first), its dialog driven through its controls.
''' </summary>
Public Class Part012Tests
    Implements IDisposable

    ''' <summary>
    ''' Undo actions, one per SetValue call. Dispose runs them in reverse, so when a test sets the
    ''' same value twice, the action holding the earliest value runs last and that value is the one
    ''' left behind.
    ''' </summary>
    Private ReadOnly m_saved As New List(Of Action)
    ''' <summary>
    ''' Each test instance gets its own folder under the system temp path. The "N" format gives 32
    ''' hex digits with no dashes, so repeated or parallel runs never share files.
    ''' </summary>
    Private ReadOnly m_temp As String = Path.Combine(Path.GetTempPath(), "p012_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_app As HostApp
    Private ReadOnly m_doc As HostDoc
    ''' <summary>
    ''' Kept so a test can call DeInitSelf on the same startup object that InitServer started.
    ''' </summary>
    Private ReadOnly m_suite As IPROStartup

    Public Sub New()
        ' xUnit builds a new instance for every Fact, so each test starts with its own folder, its
        ' own registry overrides and a fresh host.
        Directory.CreateDirectory(m_temp)
        ' The start copies the installer's values into these: each is put back after the test.
        Dim user As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT")
        For Each name In {"NameVersion", "ProductVersion", "PrefsDir", "NormeDir", "MelneToDir", "ArchDir", "IPROUserLibraryDir", "NumberingDir", "TemplateDir"}
            ' Writing each value back to itself records it for restore, even though the test never
            ' changes it, and copies it to every spelling. A value that is absent comes back as
            ' Nothing, so it is deleted from every spelling instead.
            SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", name, user.GetValue(name))
        Next
        ' The trailing backslash is part of the value. The default MaterialDir below points at the
        ' DataFiles folder under the same root.
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "ApplDir", RepoRoot & "\")
        ' "0" leaves the add-in on. The test that stores "1" shows that the start then registers
        ' no commands.
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "DontStartUpAddIn", "0")
        ' Starts with no TMC flag. The shutdown test stores 1 and then 0 to switch the check.
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "TMC_IsOnTMCInstalled", Nothing)
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "MaterialDir", RepoRoot & "/DataFiles/Materials/")
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "AutoUpdateTitleBlock", "0")
        ' Stored as an integer, unlike the string values above.
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT\LiveUpdate", "EnableLiveUpdate", 0)
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT\LiveUpdate", "UpdateFolder", Nothing)
        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "ApplDir", RepoRoot & "\")
        ' The installer's version. The start test lowers it to 18.05.10 to show the user's folder
        ' being replaced.
        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "ProductVersion", "18.06.00")
        ' The value that the start copies into the user key, even over a different user value.
        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "NameVersion", "XT")
        ' The host and the start are made only after the registry is prepared, because InitServer
        ' reads these values.
        m_app = New HostApp(True)
        m_doc = m_app.NewDoc()
        ' Fixed tree: Assembly1 holding Shaft and Bush, plus Plate at the root. The tests look
        ' these up by name, and the active manager test expects exactly these four rows.
        Dim assy As HostShape = m_doc.Root.AddChild("assembly", "Assembly1")
        assy.AddChild("part", "Shaft")
        assy.AddChild("part", "Bush")
        m_doc.Root.AddChild("part", "Plate")
        m_suite = New IPROStartup
        ' Hands the startup object to the host, which starts it the way the class summary
        ' describes. Only from here on can commands be clicked.
        m_app.InitServer(m_suite)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Newest first, so layered SetValue calls unwind back to the values found before the
        ' constructor ran.
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
        ' Deletes the whole folder. Any failure, such as a file still in use, is swallowed so that
        ' cleanup never fails a test.
        Try
            Directory.Delete(m_temp, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sets (or, with Nothing, deletes) a registry value for this test; Dispose puts the old one
    ''' back. Mono keeps one copy of a key per way of spelling its path, so the value is written
    ''' through each spelling the code uses ("a\b", "a\\b", "a\\b\\").
    ''' </summary>
    Private Sub SetValue(root As RegistryKey, key As String, name As String, value As Object)
        ' The old value is read through the spelling given. Nothing means it was absent, and
        ' restoring Nothing then deletes it again.
        Dim old As Object = root.CreateSubKey(key).GetValue(name)
        ' The lambda captures the old value now, before the write below replaces it.
        m_saved.Add(Sub() Write(root, key, name, old))
        Write(root, key, name, value)
    End Sub

    Private Shared Sub Write(root As RegistryKey, key As String, name As String, value As Object)
        ' For "A\B" the three spellings are "A\B", "A\\B" and "A\\B\\". Each one is created if it
        ' is missing.
        For Each spelling In {key, key.Replace("\", "\\"), key.Replace("\", "\\") & "\\"}
            Dim k As RegistryKey = root.CreateSubKey(spelling)
            ' The False argument makes DeleteValue skip a value that is already missing instead of
            ' throwing.
            If value Is Nothing Then k.DeleteValue(name, False) Else k.SetValue(name, value)
        Next
    End Sub

    ''' <summary>A value as the start wrote it (through the code's spelling "a\\b\\").</summary>
    Private Shared Function Read(root As RegistryKey, key As String, name As String) As Object
        ' Reads only the third spelling, the one with doubled separators and a trailing pair,
        ' because that is where the start's writes are checked.
        Return root.CreateSubKey(key.Replace("\", "\\") & "\\").GetValue(name)
    End Function

    Private Function Shape(name As String) As HostShape
        ' Searches only the constructor's document. The tests rely on it giving Nothing for a name
        ' that is gone, for example after a replace.
        Return m_doc.FindByName(name)
    End Function

    Private Sub SelectOnly(ParamArray names() As String)
        ' Cleared first, so that only the named shapes, in the order given, are selected. Several
        ' commands act on that order.
        m_doc.Selection.Clear()
        For Each n In names
            m_doc.Selection.Add(Shape(n))
        Next
    End Sub

    ''' <summary>
    ''' Clicks the command while a timer drives the dialog of type T that it opens (the drive
    ''' closes it); fails when no such dialog opened.
    ''' </summary>
    Private Sub ClickWithDialog(Of T As Form)(command As String, drive As Action(Of T))
        ' The message names the expected form type, so a failure shows which dialog never
        ' appeared.
        Assert.True(Click(command, drive), "no " & GetType(T).Name & " opened")
    End Sub

    ''' <summary>Clicks the command; True when a dialog of type T opened (it is driven, then closed).</summary>
    Private Function Click(Of T As Form)(command As String, drive As Action(Of T)) As Boolean
        Dim driven As Boolean = False
        ' A Tick timer runs on the UI message loop. It fires every 50 ms while the command's
        ' dialog pumps messages, so the driver runs inside the open dialog.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       ' The driven flag limits the work to the first matching
                                       ' form. The Visible check skips forms that were created but
                                       ' never shown.
                                       If TypeOf f Is T AndAlso f.Visible AndAlso Not driven Then
                                           driven = True
                                           ' Stopped before driving, so no further tick can start
                                           ' a second drive while this one pumps messages through
                                           ' its clicks.
                                           timer.Stop()
                                           Try
                                               drive(CType(f, T))
                                           Finally
                                               ' Closes the dialog if the drive left it open or
                                               ' threw. Without this the modal call would never
                                               ' return and the test would hang.
                                               If f.Visible Then f.Close()
                                           End Try
                                           ' Leaves the loop after the one form is handled, since
                                           ' closing it can change Application.OpenForms during
                                           ' the enumeration.
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            ' Blocks while a modal dialog is open and returns once it closes. Exceptions for
            ' disabled or unknown commands pass straight through to the caller.
            m_app.ClickCommand(command)
            ' Processes messages still queued, so a tick that is already due can run before the
            ' result is read.
            Application.DoEvents()
        Finally
            ' Stopped and disposed even when the command throws, so a live timer cannot drive a
            ' dialog opened later in the same test.
            timer.Stop()
            timer.Dispose()
        End Try
        ' False means no visible form of type T showed up during the click. The licence test
        ' asserts exactly that.
        Return driven
    End Function

    Private Function TempFile(name As String, content As String) As String
        Dim f As String = Path.Combine(m_temp, name)
        ' Overwrites any earlier file of the same name. The live-update test relies on this to
        ' rewrite Version.txt.
        File.WriteAllText(f, content)
        Return f
    End Function

    ' ---- the start ------------------------------------------------------------------------------

    <Fact>
    Public Sub StartCopiesTheInstallersValuesAndEveryShippedFolderAndRegistersTheThreads()
        ' The separator style and the trailing "/" are kept, because the assertion compares the
        ' copied string text exactly.
        Dim matDir As String = Path.Combine(m_temp, "Materials") & "/"
        ' The installer's values point into the temp folder, so the shipped files are copied
        ' there.
        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "MaterialDir", matDir)
        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "MelneToDir", m_temp & "/Library/")
        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "NormeDir", m_temp & "/")
        For Each name In {"MaterialDir", "MelneToDir", "NormeDir", "NameVersion"}
            ' The user's copies are deleted, so the start has to fill them from the installer's
            ' values.
            SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", name, Nothing)
        Next

        ' A second host, separate from m_app. Its start writes the user key and copies the shipped
        ' folders.
        Dim app As New HostApp(True)
        app.NewDoc()
        app.InitServer(New IPROStartup)

        Assert.Equal(matDir, Read(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "MaterialDir"))
        Assert.Equal("XT", Read(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "NameVersion"))
        ' Each folder receives its shipped content: Materials.dat directly under MaterialDir,
        ' Profiles under the library folder, and Norme\UNI under NormeDir.
        Assert.True(File.Exists(matDir & "Materials.dat"))
        Assert.True(File.Exists(m_temp & "/Library/Profiles/HEA.dat"))
        Assert.True(File.Exists(m_temp & "/Norme/UNI/Bolts.ini"))
        ' Opened through the doubled-separator spelling. If the key is missing, thread is Nothing
        ' and the next line fails the test.
        Dim thread As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\IronCAD\\IronCAD 19.0\\Tool Settings\\Cosmetic Threads\\{32DEF6D4-00BA-11D5-85CD-00E08110F9CF}")
        Assert.Equal("IronPRO_Bolt", thread.GetValue("Description"))
        ' Clicking a command without an exception shows that the start registered its commands.
        ' Compare the turned-off case, where the same click throws.
        app.ClickCommand("Purge2DStyles")
    End Sub

    <Fact>
    Public Sub StartKeepsTheUsersFolderUnlessTheInstallIsOlderAndMakesNoCommandsWhenTurnedOff()
        Dim other As String = m_temp & "/Other/"
        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "MaterialDir", other)
        ' A user NameVersion that differs from the installer's value "XT".
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "NameVersion", "OLD")
        Dim app As New HostApp(True)
        app.NewDoc()
        app.InitServer(New IPROStartup)
        ' NameVersion is replaced by the installer's value, while MaterialDir keeps the user's
        ' repository folder rather than the installer's "other".
        Assert.Equal("XT", Read(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "NameVersion"))
        Assert.Equal(RepoRoot & "/DataFiles/Materials/", Read(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "MaterialDir"))

        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "ProductVersion", "18.05.10")
        ' After the installer's version is lowered from 18.06.00 to 18.05.10, running the start
        ' again on the same host replaces the user's folder with the installer's.
        app.InitServer(New IPROStartup)
        Assert.Equal(other, Read(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "MaterialDir"))

        ' With DontStartUpAddIn set to "1", no commands are created.
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "DontStartUpAddIn", "1")
        Dim off As New HostApp(True)
        off.NewDoc()
        off.InitServer(New IPROStartup)
        ' An unknown command name raises ArgumentException. Commands that exist but are disabled
        ' raise InvalidOperationException in the other tests.
        Assert.Throws(Of ArgumentException)(Sub() off.ClickCommand("Purge2DStyles"))
    End Sub

    <Fact>
    Public Sub DataFilesReplaceOlderCopiesKeepingABackupAndToOverwriteForcesACopyOnce()
        Dim appDir As String = Path.Combine(m_temp, "App")
        Dim src As String = Path.Combine(appDir, "DataFiles", "Materials")
        Directory.CreateDirectory(src)
        ' The target folder is the user's copy of the materials. The source is the
        ' DataFiles\Materials folder under the fake application folder.
        Dim target As String = Path.Combine(m_temp, "Mat") & "/"
        Directory.CreateDirectory(target)
        File.WriteAllText(Path.Combine(src, "Old.dat"), "new")
        File.WriteAllText(target & "Old.dat", "old")
        ' The copy is two days older than the shipped file, so it is replaced and a backup of it
        ' is kept.
        File.SetLastWriteTimeUtc(target & "Old.dat", Date.UtcNow.AddDays(-2))
        File.WriteAllText(Path.Combine(src, "Mine.dat"), "shipped")
        File.WriteAllText(target & "Mine.dat", "user")
        ' The copy is a day newer than the shipped file, so it is kept.
        File.SetLastWriteTimeUtc(target & "Mine.dat", Date.UtcNow.AddDays(1))
        File.WriteAllText(Path.Combine(src, "Forced.dat"), "shipped")
        File.WriteAllText(target & "Forced.dat", "user")
        ' This copy is also newer, but ToOverwrite.dat names it, so it is copied anyway.
        File.SetLastWriteTimeUtc(target & "Forced.dat", Date.UtcNow.AddDays(1))
        ' The first line starts with "#" and is skipped. Each other line is the full source path
        ' of a file to force.
        File.WriteAllText(Path.Combine(src, "ToOverwrite.dat"), "# forced copies" & vbLf & Path.Combine(src, "Forced.dat") & vbLf)
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "ApplDir", appDir & "\")
        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "ApplDir", appDir & "\")
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "MaterialDir", target)
        ' Both user and installer values point at the same target, so neither folder choice can
        ' redirect the copy.
        SetValue(Registry.LocalMachine, "Software\Prirevo\IronPROXT", "MaterialDir", target)

        Dim app As New HostApp(True)
        app.NewDoc()
        app.InitServer(New IPROStartup)

        Assert.Equal("new", File.ReadAllText(target & "Old.dat"))
        ' The backup is named file name, "_", day-month-year, ".bak". Day and month have no
        ' leading zero, which is why the name is built from plain integers.
        Assert.Equal("old", File.ReadAllText(target & "Old.dat_" & Now.Day & "-" & Now.Month & "-" & Now.Year & ".bak"))
        Assert.Equal("user", File.ReadAllText(target & "Mine.dat"))
        ' The forced copy replaced the newer user file.
        Assert.Equal("shipped", File.ReadAllText(target & "Forced.dat"))
        ' The list is renamed to ToOverwrite.bak after use, so the next start does not force the
        ' same files again.
        Assert.False(File.Exists(Path.Combine(src, "ToOverwrite.dat")))
        Assert.True(File.Exists(Path.Combine(src, "ToOverwrite.bak")))
    End Sub

    ' ---- the commands ---------------------------------------------------------------------------

    <Fact>
    Public Sub SetMaterialGivesTheSelectedPartsAndTheAssemblysPartsTheMaterialPicked()
        ' Selects the assembly and a loose part. The material has to reach the assembly's children
        ' as well as Plate.
        SelectOnly("Assembly1", "Plate")
        ClickWithDialog(Of dlgToolList)("SetMaterial", Sub(d)
                                                           d.lstItems.SelectedItem = "Aluminium 6060"
                                                           d.btnOK.PerformClick()
                                                       End Sub)
        For Each n In {"Shaft", "Bush", "Plate"}
            Assert.Equal("Aluminium 6060", Shape(n).MaterialName)
            ' The density comes with the picked material entry: 2700.0 for this aluminium.
            Assert.Equal(2700.0, Shape(n).Density)
        Next
    End Sub

    <Fact>
    Public Sub CommandsOnTheSelectionAreDisabledWithoutAPartFirst()
        ' Nothing is selected, so each listed command's OnUpdate turns it off and the host refuses
        ' the click.
        m_doc.Selection.Clear()
        For Each c In {"SetMaterial", "IPROCodeGen", "TalreNia", "IPROAddAttachment", "IPROOpenAttachment", "IPROReplaceElms"}
            Assert.Throws(Of InvalidOperationException)(Sub() m_app.ClickCommand(c))
        Next
        ' A feature below a part is not a part itself, so the command stays disabled. Hole1
        ' remains in Shaft for the rest of this test.
        m_doc.Selection.Add(Shape("Shaft").AddChild("feature", "Hole1"))
        Assert.Throws(Of InvalidOperationException)(Sub() m_app.ClickCommand("SetMaterial"))
    End Sub

    <Fact>
    Public Sub CatalogSetPutsTheSelectedPartIntoTheActiveCatalogUnderTheNameGiven()
        SelectOnly("Shaft")
        ClickWithDialog(Of dlgToolTable)("CtlogSet", Sub(d)
                                                         ' Row 0, column 1 holds the name the entry is stored
                                                         ' under.
                                                         d.grid.Rows(0).Cells(1).Value = "Shaft D20"
                                                         d.btnOK.PerformClick()
                                                     End Sub)
        ' Exactly one entry is made, and it holds the Shaft shape itself, not a copy.
        Dim entry As HostCatalogEntry = Assert.Single(m_app.CatalogEntries)
        Assert.Equal("Shaft D20", entry.Name)
        Assert.Same(Shape("Shaft"), entry.Item)
    End Sub

    <Fact>
    Public Sub ExplorerOpensTheDocumentTyped()
        ' The smallest scene the host's file format accepts: one part named Pin.
        Dim file As String = TempFile("Other.ics", "<scene name=""Other"" units=""mm""><element id=""1"" kind=""part"" name=""Pin"" /></scene>")
        ClickWithDialog(Of dlgToolFile)("Explorer", Sub(d)
                                                        d.txtPath.Text = file
                                                        d.btnOK.PerformClick()
                                                    End Sub)
        ' The opened file becomes the host's active document, and its part can be found in it.
        Assert.Equal(file, m_app.ActiveDoc_.Path)
        Assert.NotNull(m_app.ActiveDoc_.FindByName("Pin"))
    End Sub

    <Fact>
    Public Sub InsertAndImportAddTheFileToTheActiveScene()
        ' Insert adds the scene's content into the constructor's document, so Shape finds Pin
        ' there.
        Dim file As String = TempFile("Pin.ics", "<scene name=""Pin"" units=""mm""><element id=""1"" kind=""part"" name=""Pin"" /></scene>")
        ClickWithDialog(Of dlgToolFile)("Insert", Sub(d)
                                                      d.txtPath.Text = file
                                                      d.btnOK.PerformClick()
                                                  End Sub)
        Assert.NotNull(Shape("Pin"))
        ' A STEP file holding only its header line.
        Dim model As String = TempFile("Flange.stp", "ISO-10303-21;")
        ClickWithDialog(Of dlgToolFile)("Import", Sub(d)
                                                      d.txtPath.Text = model
                                                      d.btnOK.PerformClick()
                                                  End Sub)
        ' The imported element is named after the file, "Flange", because the file itself carries
        ' no name.
        Assert.NotNull(Shape("Flange"))
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheSceneAndSaveThenWritesInPlaceWithoutADialogAndIsOffWithoutADocument()
        Dim saved As String = Path.Combine(m_temp, "Saved.ics")
        ' SaveAs asks for the path and gives the document that path.
        ClickWithDialog(Of dlgToolFile)("SaveAs", Sub(d)
                                                      d.txtPath.Text = saved
                                                      d.btnOK.PerformClick()
                                                  End Sub)
        Assert.Contains("Shaft", File.ReadAllText(saved))
        m_doc.Root.AddChild("part", "Washer")
        ' Called without a dialog driver. Save reuses the path set above, and any dialog would
        ' block the test.
        m_app.ClickCommand("Save")
        Assert.Contains("Washer", File.ReadAllText(saved))
        m_app.CloseDoc(m_doc)
        ' With the document closed, Save is disabled and the click throws.
        Assert.Throws(Of InvalidOperationException)(Sub() m_app.ClickCommand("Save"))
    End Sub

    <Fact>
    Public Sub ActiveManagerWritesThePartNumbersAndDescriptionsEdited()
        ClickWithDialog(Of dlgToolTable)("PROActiveMgr", Sub(d)
                                                             ' One row per element of the tree. Row 1 is Shaft,
                                                             ' which means row 0 is Assembly1.
                                                             Assert.Equal(4, d.grid.Rows.Count)
                                                             d.grid.Rows(1).Cells(1).Value = "P-100"
                                                             ' Column 1 is the part number and column 2 the
                                                             ' description.
                                                             d.grid.Rows(1).Cells(2).Value = "Drive shaft"
                                                             d.btnOK.PerformClick()
                                                         End Sub)
        Assert.Equal("P-100", Shape("Shaft").BOMPartNumber)
        Assert.Equal("Drive shaft", Shape("Shaft").BOMDescription)
    End Sub

    <Fact>
    Public Sub CodeGeneratorGivesEachSelectedPartTheNextCode()
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT\CodeGen", "Prefix", "X")
        ' Stored as an integer. The command reads the prefix and the counter from here.
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT\CodeGen", "NextNumber", 7)
        SelectOnly("Shaft", "Bush")
        ClickWithDialog(Of dlgToolTable)("IPROCodeGen", Sub(d) d.btnOK.PerformClick())
        ' Codes follow the selection order, each the prefix plus a five-digit zero-padded number:
        ' 7 gives X00007 and 8 gives X00008.
        Assert.Equal("X00007", IPROCodeGen.IPROCodeGen.GetCode(Shape("Shaft")))
        Assert.Equal("X00008", IPROCodeGen.IPROCodeGen.GetCode(Shape("Bush")))
        ' The counter moves past the two codes handed out, from 7 to 9.
        Assert.Equal(9, Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT\CodeGen").GetValue("NextNumber"))
    End Sub

    <Fact>
    Public Sub ExternalLinksListsTheLinkedPartsAndAChangedFileReplacesIt()
        Dim linked As String = TempFile("Nut.ics", "<scene name=""Nut"" units=""mm""><element id=""1"" kind=""part"" name=""Nut"" /></scene>")
        Dim other As String = TempFile("Nut2.ics", "<scene name=""Nut2"" units=""mm""><element id=""1"" kind=""part"" name=""Nut2"" /></scene>")
        ' The True argument adds Nut as an element linked to its file, which the manager then
        ' lists.
        m_doc.Root.AddFromFile(linked, True)
        ClickWithDialog(Of dlgToolTable)("IPROExternLinkMgr", Sub(d)
                                                                  ' Row 0, column 1 holds the linked file's path.
                                                                  ' Editing it to another file replaces the linked
                                                                  ' content.
                                                                  Assert.Equal(linked, d.grid.Rows(0).Cells(1).Value)
                                                                  d.grid.Rows(0).Cells(1).Value = other
                                                                  d.btnOK.PerformClick()
                                                              End Sub)
        Assert.Null(Shape("Nut"))
        Assert.NotNull(Shape("Nut2"))
    End Sub

    <Fact>
    Public Sub SaveWithLinksCopiesTheLinkedFilesAndTheSceneIntoTheFolder()
        Dim linked As String = TempFile("Nut.ics", "<scene name=""Nut"" units=""mm""><element id=""1"" kind=""part"" name=""Nut"" /></scene>")
        ' The scene holds one linked element to package.
        m_doc.Root.AddFromFile(linked, True)
        Dim folder As String = Path.Combine(m_temp, "Package")
        ClickWithDialog(Of dlgToolFile)("IPROSaveExtLinks", Sub(d)
                                                                d.txtPath.Text = folder
                                                                d.btnOK.PerformClick()
                                                            End Sub)
        Assert.True(File.Exists(Path.Combine(folder, "Nut.ics")))
        ' The linked file keeps its own name, and the unsaved scene is written as Scene1.ics next
        ' to it.
        Assert.Contains("Shaft", File.ReadAllText(Path.Combine(folder, "Scene1.ics")))
    End Sub

    <Fact>
    Public Sub ReplacePutsTheFileInTheSelectedElementsPlace()
        Dim file As String = TempFile("Shaft2.ics", "<scene name=""Shaft2"" units=""mm""><element id=""1"" kind=""part"" name=""Shaft2"" /></scene>")
        SelectOnly("Shaft")
        ClickWithDialog(Of dlgToolFile)("IPROReplaceElms", Sub(d)
                                                               d.txtPath.Text = file
                                                               d.btnOK.PerformClick()
                                                           End Sub)
        Assert.Null(Shape("Shaft"))
        ' The new element takes the old element's place inside Assembly1, not at the root.
        Assert.Equal("Assembly1", Shape("Shaft2").Parent.Name)
    End Sub

    <Fact>
    Public Sub ReplaceKeepsALinkedElementLinked()
        Dim linked As String = TempFile("Nut.ics", "<scene name=""Nut"" units=""mm""><element id=""1"" kind=""part"" name=""Nut"" /></scene>")
        Dim other As String = TempFile("Nut2.ics", "<scene name=""Nut2"" units=""mm""><element id=""1"" kind=""part"" name=""Nut2"" /></scene>")
        m_doc.Root.AddFromFile(linked, True)
        SelectOnly("Nut")
        ClickWithDialog(Of dlgToolFile)("IPROReplaceElms", Sub(d)
                                                               d.txtPath.Text = other
                                                               d.btnOK.PerformClick()
                                                           End Sub)
        ' The replacement stays linked, and ExternalFile now points at the new file.
        Assert.Equal(other, Shape("Nut2").ExternalFile)
        ' The package command still opens its dialog after the replace. Cancelling it writes
        ' nothing.
        ClickWithDialog(Of dlgToolFile)("IPROSaveExtLinks", Sub(d) d.btnCancel.PerformClick())
    End Sub

    <Fact>
    Public Sub KernelManagerKeepsTheKernelPicked()
        Dim key As String = "Software\IronCAD\IRONCAD 19.0\General"
        ' Starts from ACIS, so a stored Parasolid value can only come from the dialog.
        SetValue(Registry.CurrentUser, key, "ModelingKernel", "ACIS")
        ClickWithDialog(Of dlgToolList)("IPROKernelMgr", Sub(d)
                                                             d.lstItems.SelectedItem = "Parasolid"
                                                             d.btnOK.PerformClick()
                                                         End Sub)
        Assert.Equal("Parasolid", Registry.CurrentUser.OpenSubKey(key).GetValue("ModelingKernel"))
    End Sub

    <Fact>
    Public Sub SheetMetalTableWritesTheRowsEditedAndKeepsTheComments()
        Dim prefs As String = Path.Combine(m_temp, "Prefs")
        Directory.CreateDirectory(prefs)
        ' The table format: lines starting with "#" are comments, and each row holds four
        ' "|"-separated fields.
        File.WriteAllText(Path.Combine(prefs, "SheetMetal.dat"), "# table" & vbLf & "Steel|1|1|0.42" & vbLf)
        ' Points the command at the temp copy instead of the repository's table.
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "PrefsDir", prefs)
        ClickWithDialog(Of dlgToolTable)("IPROEditSMTable", Sub(d)
                                                                ' Column 3 is the fourth field of the row: 0.42
                                                                ' becomes 0.45.
                                                                d.grid.Rows(0).Cells(3).Value = "0.45"
                                                                d.grid.Rows.Add("Copper", "2", "2", "0.4")
                                                                d.btnOK.PerformClick()
                                                            End Sub)
        ' The comment stays first, the edited row keeps its place and the added row is appended.
        Assert.Equal({"# table", "Steel|1|1|0.45", "Copper|2|2|0.4"}, File.ReadAllLines(Path.Combine(prefs, "SheetMetal.dat")))
    End Sub

    <Fact>
    Public Sub Create2DSavesTheDrawingBesideTheSceneWithItsTitleBlock()
        Dim scene As String = Path.Combine(m_temp, "Pump.ics")
        ' The scene needs a saved path first, because the drawing is named and placed after it.
        CType(m_doc, IZDoc).SaveAs(scene)
        ' Runs without a dialog and leaves the new drawing as the active document.
        m_app.ClickCommand("2D_TMC")
        Dim drawing As HostDoc = m_app.ActiveDoc_
        Assert.Equal("drawing", drawing.Kind)
        Assert.True(File.Exists(Path.Combine(m_temp, "Pump.icd")))
        ' The drawing takes the scene's base name with .icd. Its title block records that file
        ' name.
        Assert.Contains(New KeyValuePair(Of String, String)("FileName", "Pump.icd"), IPROTitleBlock.TitleBlockEditor.ReadFields(drawing))
    End Sub

    <Fact>
    Public Sub TitleBlockEditorKeepsTheFieldsEditedAndPurgeDropsTheEmptyOnes()
        ' A new empty drawing. AutoUpdateTitleBlock is "0", so the drawing starts with no fields.
        Dim drawing As HostDoc = CType(CType(m_app, IZBaseApp).OpenNewDoc(eZDocType.Z_DRAWING, False, True, ""), HostDoc)
        ClickWithDialog(Of dlgToolTable)("TitleBlock", Sub(d)
                                                           d.grid.Rows.Add("Project", "Pump")
                                                           ' A field with an empty value is still stored, which
                                                           ' is why two fields are counted below.
                                                           d.grid.Rows.Add("Checked", "")
                                                           d.btnOK.PerformClick()
                                                       End Sub)
        Assert.Equal(2, IPROTitleBlock.TitleBlockEditor.ReadFields(drawing).Count)
        ' The purge drops the empty "Checked" field and keeps "Project=Pump".
        m_app.ClickCommand("Purge2DStyles")
        Dim field As KeyValuePair(Of String, String) = Assert.Single(IPROTitleBlock.TitleBlockEditor.ReadFields(drawing))
        Assert.Equal("Pump", field.Value)
    End Sub

    <Fact>
    Public Sub ADrawingsTitleBlockShowsInTheEditorAndSurvivesSaving()
        ' A drawing whose IPRO_TitleBlock attribute set already holds one field.
        Dim file As String = TempFile("Pump.icd", "<drawing name=""Pump"" units=""mm""><sheet label=""Sheet1"" />" &
                                      "<attributes name=""IPRO_TitleBlock""><attribute name=""Project"" value=""Pump"" t=""s"" /></attributes></drawing>")
        m_app.OpenDoc(file)
        ClickWithDialog(Of dlgToolTable)("TitleBlock", Sub(d)
                                                           ' The existing field is loaded into row 0 of the
                                                           ' editor.
                                                           Assert.Equal("Project", d.grid.Rows(0).Cells(0).Value)
                                                           d.grid.Rows.Add("Scale", "1:2")
                                                           d.btnOK.PerformClick()
                                                       End Sub)
        Dim saved As String = Path.Combine(m_temp, "Saved.icd")
        SceneFile.Save(m_app.ActiveDoc_, saved)
        Dim fields = IPROTitleBlock.TitleBlockEditor.ReadFields(m_app.OpenDoc(saved))
        ' After saving and reopening, both fields are there in the order they were added.
        Assert.Equal({"Project=Pump", "Scale=1:2"}, fields.Select(Function(f) f.Key & "=" & f.Value))
    End Sub

    <Fact>
    Public Sub ExportAndExportImageStopAtTheLicenceCheck()
        ' Each drive only closes the form. False shows that no dialog of either type opened during
        ' the click.
        Assert.False(Click(Of IPROExport.dlgExplorer)("Export", Sub(d) d.Close()))
        Assert.False(Click(Of SelraTro.dlgImageMgr)("IPROExportImg", Sub(d) d.Close()))
    End Sub

    <Fact>
    Public Sub NumberingGivesTheSelectedPartsConsecutiveNumbers()
        Dim dir As String = Path.Combine(m_temp, "Numbering")
        Directory.CreateDirectory(dir)
        For Each f In {"Numbering/Projects.dat", "Numbering/Series.dat", "Categories.dat"}
            ' The numbering data is copied from the repository, so the test never changes the
            ' shipped files.
            File.Copy(Path.Combine(RepoRoot, "Prefs", f), Path.Combine(dir, Path.GetFileName(f)))
        Next
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "NumberingDir", dir)
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "PrefsDir", dir)
        SelectOnly("Shaft", "Bush")
        ClickWithDialog(Of TalreNia.dlgSetPartNumber)("TalreNia", Sub(d)
                                                                   ' Index 1 and index 0 choose from the copied project
                                                                   ' and series lists. The number's prefix comes from
                                                                   ' those data files.
                                                                   d.ComboProject.SelectedIndex = 1
                                                                   d.ComboSerial.SelectedIndex = 0
                                                                   d.btnOk.PerformClick()
                                                               End Sub)
        Assert.Equal("24-200-P0001", Shape("Shaft").BOMPartNumber)
        ' Parts are numbered in selection order, and the trailing counter rises by one per part.
        Assert.Equal("24-200-P0002", Shape("Bush").BOMPartNumber)
    End Sub

    <Fact>
    Public Sub TitleBlockFieldMakesAFieldOfTheSelectedTextOnly()
        ' A new drawing that the host makes active. TitleBlockField acts on it.
        Dim drawing As HostDoc = m_app.NewDoc("drawing")
        ' Nothing is selected in the drawing, so the command is disabled.
        Assert.Throws(Of InvalidOperationException)(Sub() m_app.ClickCommand("TitleBlockField"))
        drawing.Selection.Add(drawing.Root.AddChild("text", "Project"))
        m_app.ClickCommand("TitleBlockField")
        ' The field is named after the selected text element.
        Assert.Equal("Project", Assert.Single(IPROTitleBlock.TitleBlockEditor.ReadFields(drawing)).Key)
    End Sub

    <Fact>
    Public Sub ASavedDrawingOpensWithItsTextsForTheNextField()
        ' Two text elements, read back from the file on open.
        Dim drawing As HostDoc = m_app.OpenDoc(TempFile("Frame.icd", "<drawing name=""Frame"" units=""in""><sheet label=""Sheet1"" />" &
                                                        "<element id=""1"" kind=""text"" name=""Title"" /><element id=""2"" kind=""text"" name=""DrawnBy"" /></drawing>"))
        drawing.Selection.Add(drawing.FindByName("Title"))
        m_app.ClickCommand("TitleBlockField")
        SceneFile.Save(drawing, Path.Combine(m_temp, "Saved.icd"))
        m_app.CloseDoc(drawing)
        Dim saved As HostDoc = m_app.OpenDoc(Path.Combine(m_temp, "Saved.icd"))
        ' Cleared so that only DrawnBy is selected for the second field.
        saved.Selection.Clear()
        saved.Selection.Add(saved.FindByName("DrawnBy"))
        m_app.ClickCommand("TitleBlockField")
        ' The field made before saving survives the reopen, and the new one is appended after it.
        Assert.Equal({"Title", "DrawnBy"}, IPROTitleBlock.TitleBlockEditor.ReadFields(saved).Select(Function(f) f.Key))
    End Sub

    <Fact>
    Public Sub AttachmentsAreAddedToTheFirstSelectedPartAndOpenOnlyWhenThereAreSome()
        Dim file As String = TempFile("Datasheet.txt", "bearing data")
        SelectOnly("Shaft", "Plate")
        ' Before any attachment exists, the open command is disabled even though parts are
        ' selected.
        Assert.Throws(Of InvalidOperationException)(Sub() m_app.ClickCommand("IPROOpenAttachment"))
        ClickWithDialog(Of dlgToolFile)("IPROAddAttachment", Sub(d)
                                                                 d.txtPath.Text = file
                                                                 d.btnOK.PerformClick()
                                                             End Sub)
        ' Only the first selected part, Shaft, receives the attachment. Plate stays empty.
        Assert.Equal({file}, IPROAttachment.IPROAttachment.GetAttachments(Shape("Shaft")))
        Assert.Empty(IPROAttachment.IPROAttachment.GetAttachments(Shape("Plate")))
        ClickWithDialog(Of dlgToolList)("IPROOpenAttachment", Sub(d)
                                                                  ' The list shows each attachment's full path. Cancel
                                                                  ' opens nothing.
                                                                  Assert.Equal(file, d.lstItems.Items(0))
                                                                  d.btnCancel.PerformClick()
                                                              End Sub)
    End Sub

    <Fact>
    Public Sub AnAttachmentOpensInTheProgramTheDesktopHasForIt()
        Dim file As String = TempFile("Datasheet.txt", "bearing data")
        ' The attachment is written straight into the IPRO_Attachments set, under Attachment_1,
        ' without going through the add command.
        CType(Shape("Shaft"), IZElement).AttributeMgr.CreateAttributeSet("IPRO_Attachments").Add("Attachment_1", file, False)
        ' The log is written outside this process when the file is opened.
        Dim log As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Opened.log")
        SelectOnly("Shaft")
        ClickWithDialog(Of dlgToolList)("IPROOpenAttachment", Sub(d) d.btnOK.PerformClick())
        Dim waited As Integer = 0
        ' The file is opened outside the test, so the log is polled every 100 ms and waiting stops
        ' after just over 5000 ms.
        Do Until (IO.File.Exists(log) AndAlso IO.File.ReadAllLines(log).Contains(file)) OrElse waited > 5000
            Threading.Thread.Sleep(100) : waited += 100
        Loop
        ' Reports the failure if the log never showed the path in time.
        Assert.Contains(file, IO.File.ReadAllLines(log))
    End Sub

    ' ---- the events and the shutdown ------------------------------------------------------------

    <Fact>
    Public Sub AnOpenedDrawingGetsItsTitleBlockOnlyWhenAutoUpdateIsOn()
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "AutoUpdateTitleBlock", "0")
        ' With AutoUpdateTitleBlock at "0", a newly opened drawing gets no fields.
        Dim plain As HostDoc = CType(CType(m_app, IZBaseApp).OpenNewDoc(eZDocType.Z_DRAWING, False, True, ""), HostDoc)
        Assert.Empty(IPROTitleBlock.TitleBlockEditor.ReadFields(plain))
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "AutoUpdateTitleBlock", "1")
        Dim filled As HostDoc = CType(CType(m_app, IZBaseApp).OpenNewDoc(eZDocType.Z_DRAWING, False, True, ""), HostDoc)
        ' With "1", the drawing is filled on open. Author is taken from the current user name.
        Assert.Contains(New KeyValuePair(Of String, String)("Author", Environment.UserName), IPROTitleBlock.TitleBlockEditor.ReadFields(filled))
    End Sub

    <Fact>
    Public Sub ShutdownLooksForANewerVersionOnlyWhenLiveUpdateIsOnAndNotOnTMC()
        Dim key As String = "Software\Prirevo\IronPROXT\LiveUpdate"
        ' Deleted first, so a value here after shutdown can only come from this test's shutdown.
        SetValue(Registry.CurrentUser, key, "LastCheck", Nothing)
        SetValue(Registry.CurrentUser, key, "EnableLiveUpdate", 1)
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "TMC_IsOnTMCInstalled", 1)
        ' With the TMC flag at 1, shutdown does not look for an update, and LastCheck stays
        ' absent.
        m_suite.DeInitSelf()
        Assert.Null(Registry.CurrentUser.OpenSubKey(key).GetValue("LastCheck"))

        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "TMC_IsOnTMCInstalled", 0)
        ' The same startup object is shut down again. With the flag at 0, the check runs and
        ' LastCheck is written.
        m_suite.DeInitSelf()
        Assert.NotNull(Registry.CurrentUser.OpenSubKey(key).GetValue("LastCheck"))
    End Sub

    <Fact>
    Public Sub LiveUpdateOffersOnlyAVersionNewerThanTheInstalledOne()
        Dim key As String = "Software\Prirevo\IronPROXT\LiveUpdate"
        ' Version.txt and Setup.exe are looked up in this folder.
        SetValue(Registry.CurrentUser, key, "UpdateFolder", m_temp)
        SetValue(Registry.CurrentUser, "Software\Prirevo\IronPROXT", "ProductVersion", "18.06.00")
        TempFile("Setup.exe", "")
        ' The first line is the offered version and the second is the setup file name. A version
        ' equal to the installed 18.06.00 is not offered, and the result is an empty string.
        TempFile("Version.txt", "18.06.00" & vbLf & "Setup.exe")
        Assert.Equal("", IPROLiveUpdate.IPROLUpd.FindUpdate())
        TempFile("Version.txt", "18.10.01" & vbLf & "Setup.exe")
        ' 18.10.01 is newer, so the full path of the setup file inside the folder is returned.
        Assert.Equal(Path.Combine(m_temp, "Setup.exe"), IPROLiveUpdate.IPROLUpd.FindUpdate())
    End Sub

End Class
