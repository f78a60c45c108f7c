Imports System.IO
Imports System.Reflection
Imports System.Text
Imports IPROPrintExe
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' 001 print manager. The licence stand-in refuses, which disables Print and Select as the code
''' does; the tests enable them as a passed check would and go on from there. Printing goes to the
''' CUPS printer PDF (stubs/printer.sh), which writes its PDFs to ~/PDF.
''' </summary>
Public Class Part001Tests
    Implements IDisposable

    ''' <summary>
    ''' A folder under a new GUID name for each test, holding the files it makes; removed in
    ''' Dispose.
    ''' </summary>
    Private ReadOnly m_strTemp As String
    ''' <summary>
    ''' The TEMP value before the test, put back in Dispose so TEMP is the same after the test as
    ''' before it.
    ''' </summary>
    Private ReadOnly m_strOldTemp As String

    Public Sub New()
        ' %TEMP% is the temp folder that IronCAD.exe and the batch add-in use too (Mono's
        ' SpecialDirectories.Temp follows TEMP when it is set).
        m_strOldTemp = Environment.GetEnvironmentVariable("TEMP")
        ' GetTempPath ends in a separator; trimming it makes TEMP name the same folder without the
        ' trailing slash.
        Environment.SetEnvironmentVariable("TEMP", Path.GetTempPath().TrimEnd("/"c))
        ' The dialog fills its list from PrintList.log when it opens, so each test starts without
        ' one left from an earlier test.
        File.Delete(PrintList)
        m_strTemp = Path.Combine(Path.GetTempPath(), "p001-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_strTemp)
        ' Clear at startup is off by default, so a list written before NewDialog shows up; the
        ' test that turns it on sets it back to "0" itself.
        SaveSetting("IronPROXT-IPROPRint", "Dialog", "ToggleClearAfterPrint", "0")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(PrintList)
        Environment.SetEnvironmentVariable("TEMP", m_strOldTemp)
        ' ChooseFiles is shared, so it is reset here to keep one test's file chooser from
        ' answering in the next test.
        IPROPrintMgr.IPROPrintMgr.ChooseFiles = Nothing
        ' A failure to delete the folder is ignored, so cleanup never makes a test fail.
        Try
            Directory.Delete(m_strTemp, True)
        Catch ex As Exception
        End Try
    End Sub

    Private ReadOnly Property PrintList As String
        Get
            ' This is the folder TEMP was set to in the constructor, so the dialog and the test
            ' use the same list file.
            Return Path.Combine(Path.GetTempPath(), "PrintList.log")
        End Get
    End Property

    Private Function MakeFile(ByVal strName As String, Optional ByVal strText As String = "") As String
        Dim strFile As String = Path.Combine(m_strTemp, strName)
        File.WriteAllText(strFile, strText)
        Return strFile
    End Function

    ''' <summary>A landscape DXF: a 200 x 100 frame, a circle and a text.</summary>
    Private Function MakeDxf(ByVal strName As String) As String
        Dim sb As New StringBuilder
        ' add writes the group codes and values of DXF pairs, one per line, using the invariant
        ' culture so numbers never get a comma as decimal sign.
        Dim add = Sub(pairs As Object()) sb.Append(String.Join(vbLf, pairs.Select(Function(o) Convert.ToString(o, Globalization.CultureInfo.InvariantCulture))) & vbLf)
        add({0, "SECTION", 2, "ENTITIES"})
        Dim corners = {{0, 0}, {200, 0}, {200, 100}, {0, 100}}
        For i As Integer = 0 To 3
            ' Each LINE runs from corner i to corner (i + 1) Mod 4; for i = 3 that is (0, 100)
            ' back to (0, 0), which closes the frame.
            add({0, "LINE", 8, "0", 10, corners(i, 0), 20, corners(i, 1), 30, 0, 11, corners((i + 1) Mod 4, 0), 21, corners((i + 1) Mod 4, 1), 31, 0})
        Next
        ' Centre (100, 50) with radius 30 keeps the circle inside the 200 x 100 frame.
        add({0, "CIRCLE", 8, "0", 10, 100, 20, 50, 30, 0, 40, 30})
        add({0, "TEXT", 8, "0", 10, 10, 20, 10, 30, 0, 40, 8, 1, "IPROPrint"})
        ' The file holds only an ENTITIES section, with no header or tables.
        add({0, "ENDSEC", 0, "EOF"})
        Return MakeFile(strName, sb.ToString())
    End Function

    Private Function NewDialog() As dlgPrintMgr
        Dim dlg As New dlgPrintMgr
        ' Show, not ShowDialog, so the test keeps control; DoEvents then handles pending window
        ' messages before the controls are read.
        dlg.Show()
        Application.DoEvents()
        Return dlg
    End Function

    Private Shared Function CallPrivate(ByVal obj As Object, ByVal strName As String, ParamArray args As Object()) As Object
        ' Only private instance methods are found; the arguments are passed to Invoke as given.
        Return obj.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    Private Shared Function PdfFolder() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
    End Function

    Private Shared Function PdfFiles() As String()
        ' Before the PDF printer has made its folder there are no PDFs, and an empty array keeps
        ' Except in WaitForNewPdf working.
        If Not Directory.Exists(PdfFolder()) Then Return New String() {}
        Return Directory.GetFiles(PdfFolder(), "*.pdf")
    End Function

    ''' <summary>Waits for cups-pdf to write a PDF that was not there before.</summary>
    Private Shared Function WaitForNewPdf(ByVal before As String()) As String
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Polls every 200 ms for up to 30 s; a new file counts only once it is not empty, then a
        ' further 500 ms passes so the writer can finish before the test reads it; Nothing after
        ' the time is up.
        Do While sw.ElapsedMilliseconds < 30000
            Dim strNew = PdfFiles().Except(before).FirstOrDefault()
            If strNew IsNot Nothing AndAlso New FileInfo(strNew).Length > 0 Then
                Threading.Thread.Sleep(500)
                Return strNew
            End If
            Threading.Thread.Sleep(200)
        Loop
        Return Nothing
    End Function

    <Fact>
    Public Sub WindowListsCupsPrintersAndTheDrawingsOfThePrintList()
        ' b.DXF is in upper case, and the test expects it listed, so the extension check ignores
        ' case.
        Dim strIcd = MakeFile("a.icd"), strDxf = MakeFile("b.DXF"), strDwg = MakeFile("c.dwg")
        ' The list holds a comment line, a path padded with spaces, a .txt file and a path never
        ' created; only the three drawings are expected, in list order, with the padding trimmed.
        File.WriteAllLines(PrintList, {"# list", strIcd, "  " & strDxf & "  ", MakeFile("d.txt"), Path.Combine(m_strTemp, "gone.icd"), strDwg})
        Using dlg = NewDialog()
            Assert.Contains("PDF", dlg.ComboPrinters.Items.Cast(Of String)())
            ' A new PrinterSettings names the system's default printer, which the dialog is
            ' expected to select.
            Assert.Equal(New Drawing.Printing.PrinterSettings().PrinterName, dlg.ComboPrinters.SelectedItem)
            Assert.Equal("Online", dlg.lblStatus.Text)
            ' The licence stand-in refuses: Print, Select and Cancel are off.
            Assert.False(dlg.btnPrint.Enabled)
            Assert.False(dlg.btnSelectDrawings.Enabled)
            Assert.False(dlg.btnCancel.Enabled)
            ' Comments, other types and missing files are left out; the icon follows the type.
            Assert.Equal({strIcd, strDxf, strDwg}, dlg.LvFilesToPrint.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
            ' The icon index follows the type: 0 for .icd, 1 for .dxf, 2 for .dwg.
            Assert.Equal({0, 1, 2}, dlg.LvFilesToPrint.Items.Cast(Of ListViewItem)().Select(Function(i) i.ImageIndex))
        End Using
    End Sub

    <Fact>
    Public Sub ASavedIronCADPastTheListFallsBackToTheLastOne()
        ' Only one version key is created, so the saved choice "7" lies past the list; the dialog
        ' must select the last entry and store another choice.
        Registry.LocalMachine.CreateSubKey("Software\IronCAD\New User Settings\IRONCAD 19.0").Close()
        SaveSetting("IronPROXT", "ProductToRun", "SelectedVersion", "7")
        Using dlg = NewDialog()
            Assert.NotEmpty(dlg.ComboApplications.Items)
            Assert.Equal(dlg.ComboApplications.Items.Count - 1, dlg.ComboApplications.SelectedIndex)
        End Using
        Assert.NotEqual("7", GetSetting("IronPROXT", "ProductToRun", "SelectedVersion", ""))
    End Sub

    <Fact>
    Public Sub ClearAtStartupOpensWithAnEmptyListAndKeepsTheFile()
        File.WriteAllLines(PrintList, {MakeFile("a.icd")})
        SaveSetting("IronPROXT-IPROPRint", "Dialog", "ToggleClearAfterPrint", "1")
        Using dlg = NewDialog()
            Assert.True(dlg.ToggleClearAtStartup.Checked)
            Assert.Empty(dlg.LvFilesToPrint.Items)
            ' Unticking before the dialog closes; the setting checked below must then read "0".
            dlg.ToggleClearAtStartup.Checked = False
        End Using
        ' Clearing at startup only empties the view, the list file stays.
        Assert.True(File.Exists(PrintList))
        Assert.Equal("0", GetSetting("IronPROXT-IPROPRint", "Dialog", "ToggleClearAfterPrint", ""))
    End Sub

    <Fact>
    Public Sub SelectAddsTheChosenDrawingsToThePrintListOnce()
        Dim strIcd = MakeFile("a.icd"), strDxf = MakeFile("b.dxf"), strDwg = MakeFile("c.dwg")
        Using dlg = NewDialog()
            ' The refused licence check left the button disabled, and PerformClick does nothing on
            ' a disabled button, so it is enabled by hand.
            dlg.btnSelectDrawings.Enabled = True
            IPROPrintMgr.IPROPrintMgr.ChooseFiles = Function() {strIcd, strDxf}
            dlg.btnSelectDrawings.PerformClick()
            Assert.Equal(2, dlg.LvFilesToPrint.Items.Count)

            IPROPrintMgr.IPROPrintMgr.ChooseFiles = Function() {strDxf, strDwg}
            dlg.btnSelectDrawings.PerformClick()
            ' strDxf chosen a second time is not added again; the new strDwg is appended after the
            ' entries already there.
            Assert.Equal({strIcd, strDxf, strDwg}, dlg.LvFilesToPrint.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))

            ' A cancelled file dialog changes nothing.
            IPROPrintMgr.IPROPrintMgr.ChooseFiles = Function() Nothing
            dlg.btnSelectDrawings.PerformClick()
            Assert.Equal(3, dlg.LvFilesToPrint.Items.Count)
        End Using
        ' Lines starting with "#" are skipped, so a comment line at the top of the written list
        ' does not matter.
        Assert.Equal({strIcd, strDxf, strDwg}, File.ReadAllLines(PrintList).Where(Function(l) Not l.StartsWith("#")))
    End Sub

    <Fact>
    Public Sub ClearListEmptiesTheListAndDeletesThePrintList()
        File.WriteAllLines(PrintList, {MakeFile("a.icd"), MakeFile("b.dxf")})
        Using dlg = NewDialog()
            Assert.Equal(2, dlg.LvFilesToPrint.Items.Count)
            dlg.btnClearList.PerformClick()
            Assert.Empty(dlg.LvFilesToPrint.Items)
        End Using
        ' Checked after the dialog is disposed: Clear list deleted the file, not only the items.
        Assert.False(File.Exists(PrintList))
    End Sub

    <Fact>
    Public Sub PrintsADxfDrawingOnTheCupsPrinter()
        Dim strDxf = MakeDxf("frame.dxf")
        File.WriteAllLines(PrintList, {strDxf})
        Dim before = PdfFiles()
        Using dlg = NewDialog()
            ' Enabled by hand for the same reason as Select; the log line checked below has three
            ' spaces before "of".
            dlg.btnPrint.Enabled = True
            dlg.btnPrint.PerformClick()
            Assert.Contains("Print Completed   of :" & strDxf, dlg.txtLog.Text)
            Assert.DoesNotContain("Error", dlg.txtLog.Text)
        End Using
        Dim strPdf = WaitForNewPdf(before)
        Assert.NotNull(strPdf)
        ' The drawing is wider than high, so the page is printed in landscape.
        Dim box = Text.RegularExpressions.Regex.Match(File.ReadAllText(strPdf, Encoding.ASCII), "MediaBox\s*\[\s*0\s+0\s+([\d.]+)\s+([\d.]+)")
        Assert.True(box.Success)
        Assert.True(Double.Parse(box.Groups(1).Value, Globalization.CultureInfo.InvariantCulture) > Double.Parse(box.Groups(2).Value, Globalization.CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub PrintsIcdDrawingsThroughHiddenIronCADSessionsOfSixDrawings()
        ' As the installers register IronCAD (stubs/setup.sh): its install folder holds Bin\IronCAD.exe.
        Registry.LocalMachine.CreateSubKey("Software\IronCAD\New User Settings\IRONCAD 19.0").Close()
        Using k = Registry.CurrentUser.CreateSubKey("Software\IronCAD\IRONCAD 19.0\Directories")
            k.SetValue("Install", Path.Combine(RepoRoot, "stubs", "IronCAD") & "/")
        End Using
        ' A new eight-character prefix keeps the output files, such as prefix_7_S1.print.txt,
        ' apart from those of earlier runs in the shared temp folder.
        Dim strName = "d" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Seven drawings, each with sheet S1 holding a Front view and an empty sheet S2, so one
        ' more than a session of six takes.
        Dim drawings = Enumerable.Range(1, 7).Select(Function(i) MakeFile(strName & "_" & i & ".icd",
            "<drawing name=""" & strName & "_" & i & """><sheet label=""S1""><view label=""Front"" /></sheet><sheet label=""S2"" /></drawing>")).ToArray()
        File.WriteAllLines(PrintList, drawings)
        Using dlg = NewDialog()
            dlg.btnPrint.Enabled = True
            ' These options are the ones the print record and command file checked below must
            ' reflect, such as the two copies.
            dlg.PrintMethodVecto.Checked = True
            dlg.OptQualityPrecise.Checked = True
            dlg.NumCopies.Value = 2
            dlg.ToggleUseZeroWidhtLine.Checked = True
            dlg.btnPrint.PerformClick()
            For Each strDrawing In drawings
                Assert.Contains("Completed   of " & strDrawing & " Sheet :S2", dlg.txtLog.Text)
                Assert.Contains("Closing   of " & strDrawing, dlg.txtLog.Text)
            Next
        End Using
        ' Each sheet went to the chosen printer (the old API counts printers from 1).
        Dim strPrinted = File.ReadAllText(Path.Combine(Path.GetTempPath(), strName & "_7_S1.print.txt"))
        Assert.Contains("print of sheet S1 on printer 1, 2 copies, method 1, mode 1", strPrinted)
        ' Sessions take six drawings: the second one's command file lists the seventh alone.
        Assert.Equal({"PRINT", "0", "PDF", "1", "1", "2", "False", "False", "True", drawings(6)},
                     File.ReadAllLines(Path.Combine(Path.GetTempPath(), "IPROBatchCommand.dat")))
        ' The batch add-in and the suite's add-in start again with the next IronCAD.
        Using k = Registry.CurrentUser.OpenSubKey("Software\IronCAD\IRONCAD 19.0\Applications\IronPROXT_BAM")
            Assert.Equal(0, k.GetValue("LoadOnStartup"))
        End Using
        Assert.Equal(0, SuiteKey("Software\\Prirevo\\IronPROXT\\").GetValue("DontStartUpAddIn"))
    End Sub

    <Fact>
    Public Sub ADrawingGoneSinceItWasListedIsReportedInTheLog()
        Dim strDwg = MakeFile("gone.dwg")
        File.WriteAllLines(PrintList, {strDwg})
        Using dlg = NewDialog()
            ' The file is deleted after the dialog has listed it, so it is still in the view when
            ' Print runs.
            File.Delete(strDwg)
            dlg.btnPrint.Enabled = True
            dlg.btnPrint.PerformClick()
            Assert.Contains("Error during elaboration of :" & strDwg, dlg.txtLog.Text)
        End Using

        ' An IronCAD session that cannot start (its IronCAD.exe does not run) is reported too.
        Dim strIcd = MakeFile("lost.icd", "<drawing name=""lost""><sheet label=""S1"" /></drawing>")
        File.WriteAllLines(PrintList, {strIcd})
        ' An empty Bin/IronCAD.exe in the test's folder, which the Install value is pointed at, so
        ' starting the session fails.
        Directory.CreateDirectory(Path.Combine(m_strTemp, "Bin"))
        MakeFile("Bin/IronCAD.exe")
        ' (the key under the spelling the dialog reads it by)
        Using k = Registry.CurrentUser.CreateSubKey("Software\\IronCAD\\IRONCAD 19.0\\Directories")
            ' The old Install value is kept and put back in Finally, or removed if there was none,
            ' so later tests see the registry as before.
            Dim objInstall As Object = k.GetValue("Install")
            k.SetValue("Install", m_strTemp & "/")
            Try
                Using dlg = NewDialog()
                    dlg.btnPrint.Enabled = True
                    dlg.btnPrint.PerformClick()
                    ' The start's error (Mono: "Access denied") is the only line.
                    Assert.NotEqual("", dlg.txtLog.Text.Trim())
                End Using
            Finally
                If objInstall Is Nothing Then k.DeleteValue("Install", False) Else k.SetValue("Install", objInstall)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub InfoShowsTheProgramAndItsLicenceFile()
        Dim texts As New List(Of String)
        Using dlg = NewDialog(), tmr As New Timer With {.Interval = 100}
            ' The about box is modal: the timer reads and closes it.
            AddHandler tmr.Tick, Sub()
                                     ' The about box is found by its caption starting with
                                     ' "About"; the timer ticks while the click's modal loop runs.
                                     Dim about = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text.StartsWith("About"))
                                     If about Is Nothing Then Exit Sub
                                     ' Stopped before reading, so no second tick runs on a box
                                     ' being closed.
                                     tmr.Stop()
                                     texts.Add(about.Text)
                                     ' The caption and every control's text are collected, and the
                                     ' assertions below search them.
                                     texts.AddRange(about.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                                     about.Close()
                                 End Sub
            tmr.Start()
            dlg.btnInfo.PerformClick()
            Assert.Contains("About IPROPrintExe", texts)
            Assert.Contains("Version 1.0.0", texts)
            ' The licence path is the application folder joined with a backslash and
            ' IronPROXT.lic.
            Assert.Contains(texts, Function(t) t.Contains(dlg.GetAppFolder() & "\IronPROXT.lic"))
        End Using
    End Sub

    <Fact>
    Public Sub PrinterPropertiesOpenOnlyAPrinterThatCupsKnows()
        Using dlg = NewDialog()
            ' ShowPrinterProperties gives 1 for a printer the system knows and 0 for one it does
            ' not; the second argument is passed as a Long.
            Assert.Equal(1L, CallPrivate(dlg, "ShowPrinterProperties", "PDF", 0L))
            Assert.Equal(0L, CallPrivate(dlg, "ShowPrinterProperties", "NoSuchPrinter", 0L))
            ' Clicking the button must not throw; nothing is asserted about the result.
            dlg.btnPrinterProp.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub APrinterThatIsNotFoundHasAnUnknownStatus()
        Assert.Equal(Printers.PrinterStates.Online, Printers.GetPrinterStatus("PDF"))
        ' An unknown printer name gives Unknown, not an exception.
        Assert.Equal(Printers.PrinterStates.Unknown, Printers.GetPrinterStatus("NoSuchPrinter"))
    End Sub

End Class
