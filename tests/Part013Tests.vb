Imports System.IO
Imports System.Text
Imports ICStandIn
Imports IPROBatchAddIn
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' 013 batch add-in. Each job runs as IronCAD.exe runs it: the host (the stand-in, in this process)
''' calls InitSelf, the first document window raises DocumentWithFrameOpened, the add-in reads
''' %TEMP%\IPROBatchCommand.dat, runs the job and calls Exit; the host then calls DeInitSelf. The
''' command files are written line for line as 001 (PRINT) and 020 (EXPORT3D) write them, the others
''' in the order the reader parses.
''' </summary>
Public Class Part013Tests
    Implements IDisposable

    Private Const AppKey As String = "Software\IronCAD\IRONCAD 19.0\Applications\IronPROXT_BAM"
    ''' <summary>
    ''' Scratch folder for one test: xUnit builds a new instance per test, so each test gets its own
    ''' folder. It is also the host's print folder, and Dispose removes it.
    ''' </summary>
    Private ReadOnly m_strDir As String
    ''' <summary>
    ''' One host per test. RunBatch reuses it, so a test that runs two batches (the Import3D one)
    ''' reuses the same host and its open documents.
    ''' </summary>
    Private ReadOnly m_cApp As HostApp

    Public Sub New()
        ' The "N" format gives the GUID as 32 hex digits without dashes, so the folder is p013-
        ' followed by 32 hex digits under %TEMP%.
        m_strDir = Path.Combine(Path.GetTempPath(), "p013-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_strDir)
        ' As the suite's installer registers the add-in server (stubs/setup.sh).
        Using k = Registry.CurrentUser.CreateSubKey(AppKey)
            ' This value is written before HostApp is constructed below, so the host sees the
            ' add-in's ProgID when it starts.
            k.SetValue("ProgID", "IPROBatchAddIn.IPROBatchMgr")
            k.Flush()
        End Using
        m_cApp = New HostApp()
        ' Print logs and PDFs (Bracket_S1.print.txt, Bracket_S1.pdf) land here, where the print
        ' tests read them.
        m_cApp.Main.PrintFolder = m_strDir
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The command file sits in the shared %TEMP%, not in m_strDir, so it needs its own delete.
        ' File.Delete does nothing when the file is already gone.
        File.Delete(CommandFile)
        ' The recursive delete can throw if a file is still held open. The empty Catch keeps
        ' cleanup from failing the test.
        Try
            Directory.Delete(m_strDir, True)
        Catch ex As Exception
        End Try
    End Sub

    Private Shared ReadOnly Property CommandFile As String
        Get
            ' One fixed path shared by every test in this class. RunBatch overwrites it before
            ' each run, and the no-command test deletes it.
            Return Path.Combine(Path.GetTempPath(), "IPROBatchCommand.dat")
        End Get
    End Property

    ''' <summary>
    ''' Intermediate folders are created first, so a relative name such as "out/Bracket.igs" works.
    ''' An existing file of that name is overwritten, and the full path is returned.
    ''' </summary>
    Private Function MakeFile(ByVal strName As String, ByVal strText As String) As String
        Dim strFile As String = Path.Combine(m_strDir, strName)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        File.WriteAllText(strFile, strText)
        Return strFile
    End Function

    Private Function MakeScene() As String
        ' The assembly and part names hold ':' and '/', so the STEP test can check that they come
        ' out as Bracket_Asm and Plate_A.
        Return MakeFile("Bracket.ics", "<scene name=""Bracket"" units=""mm""><element id=""1"" kind=""assembly"" name=""Bracket:Asm"">" &
                        "<element id=""2"" kind=""part"" name=""Plate/A"" /><element id=""3"" kind=""part"" name=""Pin"" /></element></scene>")
    End Function

    ''' <summary>A drawing with two sheets (views at scales 0.5 and 0.25, 0.2) linked to a scene.</summary>
    Private Function MakeDrawing(ByVal strName As String, Optional ByVal strLink As String = "/old/Bracket.ics") As String
        ' An empty strLink leaves out the link element entirely, which gives a drawing with no
        ' linked scene (NoLink.icd).
        Return MakeFile(strName, "<drawing name=""Bracket"" units=""mm"">" &
                        "<sheet label=""S1""><view label=""Front"" scale=""0.5"" /><view label=""Top"" scale=""0.25"" /></sheet>" &
                        "<sheet label=""S2""><view label=""Iso"" scale=""0.2"" /></sheet>" &
                        If(strLink = "", "", "<link path=""" & strLink & """ />") & "</drawing>")
    End Function

    ''' <summary>Writes the command file, starts the add-in as IronCAD.exe does, returns the report.</summary>
    Private Function RunBatch(ByVal lines As IEnumerable(Of String)) As String
        ' With Nothing, no file is written and the add-in finds whatever is in %TEMP%. An empty
        ' sequence writes an empty file, which the add-in does try to parse.
        If lines IsNot Nothing Then File.WriteAllLines(CommandFile, lines, Encoding.Default)
        ' A fresh manager for each run. EnableAddin with the host's version name registers it, as
        ' the EnableAddin test checks.
        Dim cMgr As New IPROBatchMgr()
        cMgr.EnableAddin("IRONCAD 19.0")
        ' The flag is reset so the assertion below proves that this run asked the host to exit,
        ' not an earlier run in the same test.
        m_cApp.Main.ExitRequested = False
        m_cApp.InitServer(cMgr)
        ' The job runs inside this event call. By the time it returns, the add-in has written its
        ' report and requested exit.
        m_cApp.FireDocumentWithFrameOpened(m_cApp.OpenDoc(Path.Combine(m_strDir, "Blank.ics")))
        Assert.True(m_cApp.Main.ExitRequested)
        ' The teardown order follows the host: first DeInitSelf, then removal from the host's
        ' server list. A second RunBatch in the same test then starts with only its new manager.
        cMgr.DeInitSelf()
        m_cApp.Main.Servers.Remove(cMgr)
        ' The add-in writes its report under a fixed name in %TEMP%, next to the command file. The
        ' full text comes back for the Contains checks.
        Return File.ReadAllText(Path.Combine(Path.GetTempPath(), "IPROBatchReport.dat"))
    End Function

    <Fact>
    Public Sub PrintPrintsEverySheetAndExportsItsPdf()
        Dim strDrawing = MakeDrawing("Bracket.icd")
        ' dlgPrintMgr.CreatePrintBatchCommand: printer index, printer name, mode, method, copies,
        ' fit to page, export to PDF, zero-width lines; then the drawings.
        Dim strReport = RunBatch({"PRINT", "0", "PDF", "2", "1", "3", "True", "True", "True", strDrawing})

        ' Each sheet of the two-sheet drawing gets its own print log and its own PDF, named
        ' <drawing>_<sheet>.
        For Each strSheet In {"S1", "S2"}
            Dim strPrint = File.ReadAllText(Path.Combine(m_strDir, "Bracket_" & strSheet & ".print.txt"))
            ' The command's values traced into the log: printer index "0" shows as printer 1,
            ' copies "3" as 3 copies, method "1" and mode "2" pass through, and fit-to-page "True"
            ' shows as fitted.
            Assert.Contains("print of sheet " & strSheet & " on printer 1, 3 copies, method 1, mode 2, fitted", strPrint)
            Assert.Contains("drawing type 19 of sheet " & strSheet, File.ReadAllText(Path.Combine(m_strDir, "Bracket_" & strSheet & ".pdf")))
            ' The report line is matched with its exact spacing, three blanks before "of".
            Assert.Contains("Completed   of " & strDrawing & " Sheet :" & strSheet, strReport)
        Next
        ' The PDF printer took its run-once settings, so the job did not wait for it.
        Assert.False(File.Exists(New Bullzip.PDFPrinterSettings().GetSettingsFileName(True)))
        Assert.DoesNotContain("cannot delete", strReport)
        ' The drawing is closed after printing: no open document still has its path.
        Assert.DoesNotContain(m_cApp.Main.Docs, Function(d) d.Path = strDrawing)
    End Sub

    <Fact>
    Public Sub PrintOfAMissingDrawingReportsItAndWritesNothing()
        ' This file is never created, so opening it fails.
        Dim strDrawing = Path.Combine(m_strDir, "Missing.icd")
        Dim strReport = RunBatch({"PRINT", "0", "PDF", "2", "1", "3", "True", "True", "True", strDrawing})

        Assert.Contains("Impossible to open " & strDrawing, strReport)
        Assert.DoesNotContain("File Opened", strReport)
        ' GetFiles lists only the top-level files of m_strDir, and the command file lives in
        ' %TEMP%. So any print log or PDF would make this non-empty.
        Assert.Empty(Directory.GetFiles(m_strDir))
    End Sub

    <Fact>
    Public Sub Export3DWritesEachCheckedFormat()
        Dim strScene = MakeScene()
        Dim strOut = Path.Combine(m_strDir, "out")
        ' dlgExport3D.CreateExport3DBatchCommand: per format check state (as a number), folder,
        ' keep-in-native-folder flag and options; STEP unit as its enum name.
        Dim lines As New List(Of String) From {"EXPORT3D"}
        ' Each format block starts with its check state ("1" or "0"). Unchecked blocks still carry
        ' their folder and flags, which keeps every later block at the position the reader
        ' expects.
        lines.AddRange({"0", strOut, "False", "15"})
        lines.AddRange({"0", strOut, "False", "27"})
        ' The checked STEP block gives its unit by enum member name. It ends up in the host's
        ' StepSetup.ExportUnit.
        lines.AddRange({"1", strOut, "False", "33", "True", "Z_STEPUnitLngCentimeter"})
        lines.AddRange({"1", strOut, "False", "0", "False", "True", "False", "False"})
        ' Unchecked block: folder, flag, 15 False flags, then four numbers. One line too many or
        ' too few here shifts every block after it.
        lines.AddRange({"0", strOut, "False"}) : lines.AddRange(Enumerable.Repeat("False", 15)) : lines.AddRange({"0", "75", "0", "0"})
        ' The keep-in-native-folder flag is True here, so this output (the STL) goes beside the
        ' scene in m_strDir rather than into strOut.
        lines.AddRange({"1", strOut, "True", "False", "True", "False", "True"})
        lines.AddRange({"1", strOut, "False", "False", "False", "True", "False", "True", "False", "False", "False", "0"})
        lines.AddRange({"0", strOut, "False", "0", strOut, "False"})
        ' The scene paths follow all the format blocks.
        lines.Add(strScene)
        ' An earlier IGES export is kept: the new one takes the next free name.
        MakeFile("out/Bracket.igs", "earlier")

        Dim strReport = RunBatch(lines)

        ' STEP in centimetres with names fit for STEP, IGES as IGES, STL beside the scene, OBJ
        ' naming its material file beside it.
        Assert.Equal(interop.ICApiIronCAD.eZSTEPExportUnit.Z_STEPUnitLngCentimeter, m_cApp.Main.StepSetup.ExportUnit)
        Dim strStep = File.ReadAllText(Path.Combine(strOut, "Bracket.stp"))
        Assert.Contains("model Z_MODEL_STEP of", strStep)
        Assert.Contains("Bracket_Asm (assembly)", strStep)
        Assert.Contains("Plate_A (part)", strStep)
        Assert.Equal("earlier", File.ReadAllText(Path.Combine(strOut, "Bracket.igs")))
        ' Bracket.igs already exists, so the new IGES takes the first free suffix, _1.
        Assert.Contains("model Z_MODEL_IGES of", File.ReadAllText(Path.Combine(strOut, "Bracket_1.igs")))
        Assert.True(File.Exists(Path.Combine(m_strDir, "Bracket.stl")))
        ' ReadAllLines is used so that Contains matches the whole line "mtllib Bracket.mtl".
        Assert.Contains("mtllib Bracket.mtl", File.ReadAllLines(Path.Combine(strOut, "Bracket.obj")))
        Assert.Contains(strScene & " exported as .obj", strReport)
        Assert.False(File.Exists(Path.Combine(strOut, "Bracket.Sat")))
    End Sub

    ''' <summary>One EXPORT2D setting: 24 lines in the order ParseExport2DCMDFile reads them.</summary>
    Private Shared Function Setting2D(ByVal strTypeName As String, ByVal iType As Integer, ByVal strExt As String, ByVal strFolder As String,
                                      ByVal bJoin As Boolean, ByVal strSheets As String, Optional ByVal bOnlyJoined As Boolean = False) As String()
        ' The all-sheets flag at index 5 is derived from the sheet list, so the two cannot
        ' disagree. A list of "" gives "True"; a list of "2" gives "False" and puts "2" at index
        ' 18. bOnlyJoined sits at index 9, extension and folder at 10 and 11, and bJoin at 15.
        Return {strTypeName, "True", CStr(iType), "1", "80", CStr(strSheets = ""), "True", "False", "False", CStr(bOnlyJoined), strExt, strFolder, "False",
                "1", "2", CStr(bJoin), "0", "True", strSheets, "", "False", "True", "Top", "False"}
    End Function

    <Fact>
    Public Sub Export2DWritesSheetsAndJoinsThemIntoEachSettingsFolder()
        Dim strDrawing = MakeDrawing("Bracket.icd")
        Dim strA = Path.Combine(m_strDir, "dxf"), strB = Path.Combine(m_strDir, "dwg"), strC = Path.Combine(m_strDir, "one")
        ' "3" is the number of settings that follow: three blocks of 24 lines, then the drawing.
        Dim lines As New List(Of String) From {"EXPORT2D", "3"}
        lines.AddRange(Setting2D("R2000", 18, "DXF", strA, True, ""))
        lines.AddRange(Setting2D("R2000", 17, "DWG", strB, True, ""))
        ' The sheet list counts positions from 1: "2" selects S2. With bJoin False, this setting
        ' writes no joined file.
        lines.AddRange(Setting2D("R14", 8, "DXF", strC, False, "2"))
        lines.Add(strDrawing)

        Dim strReport = RunBatch(lines)

        ' Per sheet "<drawing>_<sheet>_(<type name>).<ext>"; the joined file of each setting in its
        ' own folder, the sheets side by side (two a row), each a block.
        For Each strFolder In {strA, strB}
            Dim strExt = If(strFolder = strA, "DXF", "DWG")
            Assert.True(File.Exists(Path.Combine(strFolder, "Bracket_S1_(R2000)." & strExt)))
            Assert.True(File.Exists(Path.Combine(strFolder, "Bracket_S2_(R2000)." & strExt)))
            ' The joined file is named <drawing>(<type name>).<ext>, with no sheet label.
            Dim cJoined = WW.Cad.IO.DxfReader.Read(Path.Combine(strFolder, "Bracket(R2000)." & strExt))
            Dim inserts = cJoined.Entities.OfType(Of WW.Cad.Model.Entities.DxfInsert)().ToList()
            Assert.Equal({"Bracket_S1_(R2000)." & strExt, "Bracket_S2_(R2000)." & strExt}, inserts.Select(Function(i) i.Block.Name).OrderBy(Function(n) n))
            ' The two sheet blocks sit side by side: one at X 0, the other shifted along X only.
            Assert.Equal({0.0, 520.0}, inserts.Select(Function(i) i.InsertionPoint.X).OrderBy(Function(x) x))
        Next
        ' A sheet list exports only the sheets named by their position.
        Assert.Equal({"Bracket_S2_(R14).DXF"}, Directory.GetFiles(strC).Select(Function(f) Path.GetFileName(f)))
        Assert.Contains("Sheet: S2 Type: R14", strReport)
        ' The per-setting working folder in %TEMP% (extension plus type name, here DXFR2000) must
        ' be gone after the job.
        Assert.False(Directory.Exists(Path.Combine(Path.GetTempPath(), "IPROExport2D", "DXFR2000")))
    End Sub

    <Fact>
    Public Sub Export2DOfOnlyTheJoinedFileLeavesItForOneSheetAndForThree()
        Dim strOne = MakeFile("One.icd", "<drawing name=""One"" units=""mm""><sheet label=""S1""><view label=""Front"" scale=""0.5"" /></sheet></drawing>")
        Dim strThree = MakeFile("Three.icd", "<drawing name=""Three"" units=""mm""><sheet label=""S1"" /><sheet label=""S2"" /><sheet label=""S3"" /></drawing>")
        Dim strFolder = Path.Combine(m_strDir, "dxf")
        Dim lines As New List(Of String) From {"EXPORT2D", "1"}
        ' Only-joined is True, so neither drawing gets per-sheet files.
        lines.AddRange(Setting2D("R2000", 18, "DXF", strFolder, True, "", True))
        lines.AddRange({strOne, strThree})

        RunBatch(lines)

        ' Exactly two files: even the single-sheet drawing gets a joined file.
        Assert.Equal({"One(R2000).DXF", "Three(R2000).DXF"}, Directory.GetFiles(strFolder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))
        Assert.NotEmpty(WW.Cad.IO.DxfReader.Read(Path.Combine(strFolder, "One(R2000).DXF")).Entities)
        Dim inserts = WW.Cad.IO.DxfReader.Read(Path.Combine(strFolder, "Three(R2000).DXF")).Entities.OfType(Of WW.Cad.Model.Entities.DxfInsert)()
        ' Three blocks, one per sheet, even though the sheets have no views.
        Assert.Equal(3, inserts.Count())
    End Sub

    <Fact>
    Public Sub Import3DMakesAScenePerModelOrOneSceneOfAll()
        Dim strScene = MakeScene()
        Dim strStep = MakeFile("bolt.stp", "ISO-10303-21;")
        Dim strOut = Path.Combine(m_strDir, "imported")

        ' "False" gives one scene per model, each named <model base name>.ics inside strOut,
        ' followed by a flag and then the models.
        RunBatch({"IMPORT3D", "False", strOut, "False", strScene, strStep})
        Assert.Contains("name=""Pin""", File.ReadAllText(Path.Combine(strOut, "Bracket.ics")))
        Assert.Contains("name=""bolt""", File.ReadAllText(Path.Combine(strOut, "bolt.ics")))

        Dim strAll = Path.Combine(m_strDir, "All.ics")
        ' "True" merges all the models into the single scene at strAll.
        RunBatch({"IMPORT3D", "True", strAll, "False", strScene, strStep})
        Dim strText = File.ReadAllText(strAll)
        Assert.Contains("name=""Bracket:Asm""", strText)
        Assert.Contains("name=""bolt""", strText)
    End Sub

    <Fact>
    Public Sub Import3DOfAMissingModelReportsItAndWritesNothing()
        Dim strModel = Path.Combine(m_strDir, "missing.stp")
        Dim strOut = Path.Combine(m_strDir, "imported")

        Dim strReport = RunBatch({"IMPORT3D", "False", strOut, "False", strModel})

        ' The expected path is folder + "\" + model base name + ".ics", built with a literal
        ' backslash.
        Assert.Contains("Unable to create :" & strOut & "\missing.ics", strReport)
        ' GetFiles throws if strOut does not exist, so the output folder must be created even
        ' though the import failed.
        Assert.Empty(Directory.GetFiles(strOut))
    End Sub

    <Fact>
    Public Sub ChangeSourcePointsEachDrawingAtTheSameFileInTheFolderAndClosesIt()
        Dim strDrawing = MakeDrawing("A.icd")
        Dim strNoLink = MakeDrawing("NoLink.icd", "")
        Dim strFolder = Path.Combine(m_strDir, "new")

        ' The folder comes first, then the drawings. Each link keeps its file name:
        ' /old/Bracket.ics becomes <new>\Bracket.ics.
        Dim strReport = RunBatch({"CHANGE_SOURCE", strFolder, strDrawing, strNoLink})

        Assert.Contains("<link path=""" & strFolder & "\Bracket.ics"" />", File.ReadAllText(strDrawing))
        Assert.Contains(strDrawing & " Saved Succesfully", strReport)
        ' A drawing without a link element is reported in the log, and the batch goes on.
        Assert.Contains("No Linked Scene found in " & strNoLink, strReport)
        Assert.DoesNotContain(m_cApp.Main.Docs, Function(d) d.Path = strDrawing OrElse d.Path = strNoLink)
    End Sub

    <Fact>
    Public Sub UpdateSourceReplacesTheLinkedSceneAndClosesTheDrawing()
        Dim strDrawing = MakeDrawing("B.icd")
        Dim strNew = Path.Combine(m_strDir, "Bracket2.ics")

        ' One line per drawing: drawing, old scene and new scene, separated by " ; ".
        Dim strReport = RunBatch({"UPDATE_SOURCE", strDrawing & " ; /old/Bracket.ics ; " & strNew})

        Assert.Contains("<link path=""" & strNew & """ />", File.ReadAllText(strDrawing))
        Assert.Contains("Scene /old/Bracket.ics Replaced with " & strNew, strReport)
        Assert.DoesNotContain(m_cApp.Main.Docs, Function(d) d.Path = strDrawing)
    End Sub

    <Fact>
    Public Sub EnableAddinLoadsTheServerAtTheNextStartAndDeInitSelfStopsIt()
        Dim cMgr As New IPROBatchMgr()
        cMgr.EnableAddin("IRONCAD 19.0")
        ' The registry check uses the bare version "19.0", while EnableAddin takes the full host
        ' name.
        Assert.Contains("IPROBatchAddIn.IPROBatchMgr", AddinLoader.RegisteredServers("19.0"))

        m_cApp.InitServer(cMgr)
        cMgr.DeInitSelf()
        m_cApp.Main.Servers.Remove(cMgr)
        ' DeInitSelf removes the registration that EnableAddin made.
        Assert.DoesNotContain("IPROBatchAddIn.IPROBatchMgr", AddinLoader.RegisteredServers("19.0"))
    End Sub

    <Fact>
    Public Sub WithoutACommandOrWithAnEmptyOneIronCADJustCloses()
        ' Guarantees no command file is left from earlier tests, since RunBatch(Nothing) writes
        ' none.
        File.Delete(CommandFile)
        Dim strReport = RunBatch(Nothing)
        ' With no command file there is no parser message at all, yet RunBatch still requires the
        ' exit request.
        Assert.DoesNotContain("ParseBatchCMDFile", strReport)

        ' An empty command file reaches the parser, which stops and writes its marker into the
        ' report.
        strReport = RunBatch({})
        Assert.Contains("<<IronCAD Stopped in ParseBatchCMDFile>>", strReport)
    End Sub

End Class
