Imports System.IO
Imports Xunit
Imports TalreNia

Public Class Part006Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder, so the numbering files, counters and log
    ''' of one test never reach another; Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "num006_" & Path.GetRandomFileName())
    ''' <summary>
    ''' Registry values as they stood before the test, keyed by value name; a Nothing entry means
    ''' the value did not exist, and Dispose then deletes it instead of writing it back.
    ''' </summary>
    Private ReadOnly m_old As New Dictionary(Of String, Object)

    ''' <summary>The shipped projects, series and categories in a folder of the test's own.</summary>
    Public Sub New()
        ' The shipped Projects.dat and Series.dat come from Prefs\Numbering and Categories.dat
        ' from Prefs, but all three land in the one test folder, so both registry paths can point
        ' at it.
        Directory.CreateDirectory(m_dir)
        For Each f In {"Projects.dat", "Series.dat"}
            File.Copy(Path.Combine(RepoRoot, "Prefs", "Numbering", f), Path.Combine(m_dir, f))
        Next
        File.Copy(Path.Combine(RepoRoot, "Prefs", "Categories.dat"), Path.Combine(m_dir, "Categories.dat"))
        Using k = NumberingKey()
            For Each v In {"NumberingDir", "PrefsDir"}
                ' RegistryKey.GetValue returns Nothing for a missing name, which is what Dispose
                ' later tells apart from a real value.
                m_old(v) = k.GetValue(v)
                ' Counters.dat and Numbering.log, which the tests read back from the test folder,
                ' are written wherever these two values point.
                k.SetValue(v, m_dir)
            Next
        End Using
        ' The dialog's remembered project and series indexes are reset to the first entries, so
        ' every test starts on Demo project and Parts; the first test shows the dialog writes its
        ' choice back here.
        SaveSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", "0")
        SaveSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", "0")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using k = NumberingKey()
            For Each kv In m_old
                ' DeleteValue with False does not throw when the value is already gone.
                If kv.Value Is Nothing Then k.DeleteValue(kv.Key, False) Else k.SetValue(kv.Key, kv.Value)
            Next
        End Using
        ' The recursive delete also removes the counters and log that the code under test wrote.
        Directory.Delete(m_dir, True)
    End Sub

    ''' <summary>The key as the part spells it: Mono keeps one cache of values per spelling.</summary>
    Private Shared Function NumberingKey() As Microsoft.Win32.RegistryKey
        ' VB does not treat the backslash as an escape, so the doubled and trailing separators
        ' stay in the key name exactly as written; CreateSubKey opens the key if it exists and
        ' creates it otherwise.
        Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
    End Function

    Private Function Lines(f As String) As String()
        ' File.ReadAllLines throws when the file was never written, so an assert on Counters.dat
        ' or Numbering.log also proves the file exists.
        Return File.ReadAllLines(Path.Combine(m_dir, f))
    End Function

    <Fact>
    Public Sub NumbersTheSelectedElementsWithConsecutiveSerialsAndACategory()
        Dim app As New ICStandIn.HostApp(True)
        Dim doc = app.NewDoc()
        Dim asm = doc.Root.AddChild("assembly", "Frame")
        Dim part = asm.AddChild("part", "Plate")
        ' The Nothing entry has to be skipped: only two numbers are handed out, one for the
        ' assembly and one for the part.
        Dim sel As interop.ICApiIronCAD.IZElement() = {asm, part, Nothing}

        ' The dialog steps are registered before the call that shows the dialog, and they run once
        ' it is shown.
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           ' Index 1 is Pump line, whose prefix is 24-200-, and
                                           ' series 0 is Parts; no counter exists yet, so the
                                           ' first free serial is P0001.
                                           d.ComboProject.SelectedIndex = 1
                                           d.ComboSerial.SelectedIndex = 0
                                           Assert.Equal("24-200-P0001", d.txtFileNumber.Text)
                                           d.ComboCategory.SelectedItem = "Sheet metal"
                                           d.btnOk.PerformClick()
                                       End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(sel)

        ' The elements are numbered in selection order: the assembly takes P0001 and the part
        ' takes P0002.
        Assert.Equal("24-200-P0001", asm.BOMPartNumber)
        Assert.Equal("24-200-P0002", part.BOMPartNumber)
        Assert.Equal("Sheet metal", CStr(part.CustomProps.Single(Function(p) p.Name = "Category").Value))
        ' Counters.dat holds one tab-separated line per project and series with the last serial
        ' used; two numbers were handed out, so the value is 2.
        Assert.Equal({"Pump line" & vbTab & "Parts" & vbTab & "2"}, Lines("Counters.dat"))
        Assert.EndsWith(vbTab & "24-200-P0002" & vbTab & "Plate", Lines("Numbering.log")(1))
        ' The chosen project index is saved for the next time the dialog opens.
        Assert.Equal("1", GetSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex"))
    End Sub

    <Fact>
    Public Sub WithoutElementsOneNumberIsUsedForTheApplication()
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           ' With no elements there is nothing to tag, so the
                                           ' category combo is disabled.
                                           Assert.False(d.ComboCategory.Enabled)
                                           ' Index 2 is the Drawings series, and the project stays
                                           ' at index 0, Demo project with prefix 24-100-.
                                           d.ComboSerial.SelectedIndex = 2
                                           d.btnOk.PerformClick()
                                       End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(Nothing)
        ' series Drawings: start 500, five digits, prefix D, postfix -00
        Assert.EndsWith(vbTab & "500" & vbTab & "24-100-D00500-00" & vbTab & "NumberingApp", Lines("Numbering.log").Single())
    End Sub

    <Fact>
    Public Sub ManagesProjectsAndSeriesInTheirGrids()
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           WhenShown(Of dlgFileNumbering)(Sub(f)
                                                                              ' Row 1 is the second shipped project, and row 2 is
                                                                              ' the empty row after the two shipped ones, so the
                                                                              ' edit adds a third project.
                                                                              Assert.Equal("Pump line", f.GridDataProject.Rows(1).Cells(0).Value)
                                                                              f.GridDataProject.Rows(2).Cells(0).Value = "Gearbox"
                                                                              f.GridDataProject.Rows(2).Cells(1).Value = "25-010-"
                                                                              ' Tab 1 holds the series; removing row 2 drops
                                                                              ' Drawings and leaves Parts and Assemblies.
                                                                              f.TabControl.SelectedIndex = 1
                                                                              f.GridDataSeries.CurrentCell = f.GridDataSeries.Rows(2).Cells(0)
                                                                              f.tsRemoveRow.PerformClick()
                                                                              f.tsBtnSave.PerformClick()
                                                                              f.Close()
                                                                          End Sub)
                                           d.btnSetNumbering.PerformClick()
                                           ' After the numbering dialog saves and closes, the
                                           ' combos are reloaded from the saved files: three
                                           ' projects and two series.
                                           Assert.Equal(3, d.ComboProject.Items.Count)
                                           Assert.Equal(2, d.ComboSerial.Items.Count)
                                           d.Close()
                                       End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(Nothing)
        Assert.Equal({"Demo project" & vbTab & "24-100-", "Pump line" & vbTab & "24-200-", "Gearbox" & vbTab & "25-010-"}, Lines("Projects.dat"))
        ' A series line holds name, start, digit count, a fourth field, prefix and postfix,
        ' separated by tabs; an empty postfix still leaves the trailing tab.
        Assert.Equal("Assemblies" & vbTab & "1" & vbTab & "3" & vbTab & "0" & vbTab & "A" & vbTab, Lines("Series.dat")(1))
        Assert.Equal(2, Lines("Series.dat").Length)
    End Sub

    <Fact>
    Public Sub ReservesNumbersAndShowsTheNextFreeOne()
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           WhenShown(Of dlgReserveNumbers)(Sub(r)
                                                                               ' Reserving five from the first free serial 1 takes
                                                                               ' P0001 to P0005, so the next free number is P0006.
                                                                               r.NumQuantity.Value = 5
                                                                               Assert.Equal("24-100-P0001", r.txtFileNumber.Text)
                                                                               Assert.Equal("24-100-P0006", r.txtNumberNext.Text)
                                                                               r.btnOk.PerformClick()
                                                                           End Sub)
                                           d.btnReserveNumbers.PerformClick()
                                           ' After the reservation, the main dialog shows the next
                                           ' free number as well.
                                           Assert.Equal("24-100-P0006", d.txtFileNumber.Text)
                                           d.Close()
                                       End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(Nothing)
        ' Each reserved number gets its own log line ending in Reserved.
        Assert.Equal(5, Lines("Numbering.log").Count(Function(l) l.EndsWith(vbTab & "Reserved")))
        ' The counter now stands at the last reserved serial, 5.
        Assert.Equal(5, DataUtils.GetSerialNumberCount("Demo project", "Parts"))
    End Sub

    <Fact>
    Public Sub SetsTheCounterBackToAChosenValue()
        ' The counter is set to 57 with the note test, so the next free number is 58.
        DataUtils.SetFileNumbering("Demo project", "Parts", 57, "test")
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           Assert.Equal("24-100-P0058", d.txtFileNumber.Text)
                                           WhenShown(Of dlgSetNumber)(Sub(s)
                                                                          ' the range runs from the start to the count, the count preselected
                                                                          Assert.Equal(1D, s.NumQuantity.Minimum)
                                                                          Assert.Equal(57D, s.NumQuantity.Value)
                                                                          Assert.Equal("24-100-P0058", s.txtNumberNext.Text)
                                                                          ' Lowering the counter to 10 makes 11 the next
                                                                          ' number, P0011.
                                                                          s.NumQuantity.Value = 10
                                                                          s.btnOk.PerformClick()
                                                                      End Sub)
                                           d.btnSetNewValue.PerformClick()
                                           Assert.Equal("24-100-P0011", d.txtFileNumber.Text)
                                           d.Close()
                                       End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(Nothing)
        ' The log entry for lowering the counter reads ReducedValue to10, with no space before the
        ' value.
        Assert.EndsWith(vbTab & "ReducedValue to10", Lines("Numbering.log").Last())
    End Sub

    <Fact>
    Public Sub ReservesInTheSeriesChosenInTheNumberingDialog()
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           ' Drawings starts at 500, so its first number has five
                                           ' digits, prefix D and postfix -00.
                                           d.ComboSerial.SelectedIndex = 2
                                           WhenShown(Of dlgReserveNumbers)(Sub(r)
                                                                               Assert.Equal("24-100-D00500-00", r.txtFileNumber.Text)
                                                                               ' Reserving three takes 500, 501 and 502, which
                                                                               ' leaves D00503-00 as the next number and 502 as the
                                                                               ' stored counter.
                                                                               r.NumQuantity.Value = 3
                                                                               r.btnOk.PerformClick()
                                                                           End Sub)
                                           d.btnReserveNumbers.PerformClick()
                                           Assert.Equal("24-100-D00503-00", d.txtFileNumber.Text)
                                           d.Close()
                                       End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(Nothing)
        Assert.Equal({"Demo project" & vbTab & "Drawings" & vbTab & "502"}, Lines("Counters.dat"))
    End Sub

    <Fact>
    Public Sub SetsTheCounterOfTheProjectAndSeriesChosenInTheNumberingDialog()
        ' Pump line and Assemblies start with a counter of 20, which the Set dialog preselects.
        DataUtils.SetFileNumbering("Pump line", "Assemblies", 20, "test")
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           d.ComboProject.SelectedIndex = 1
                                           d.ComboSerial.SelectedIndex = 1
                                           WhenShown(Of dlgSetNumber)(Sub(s)
                                                                          Assert.Equal(20D, s.NumQuantity.Value)
                                                                          ' With 12 chosen the next serial is 13, padded to
                                                                          ' the three digits of Assemblies: A013.
                                                                          s.NumQuantity.Value = 12
                                                                          ' the next number follows the value chosen
                                                                          Assert.Equal("24-200-A013", s.txtNumberNext.Text)
                                                                          s.btnOk.PerformClick()
                                                                      End Sub)
                                           d.btnSetNewValue.PerformClick()
                                           Assert.Equal("24-200-A013", d.txtFileNumber.Text)
                                           d.Close()
                                       End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(Nothing)
        ' After both writes Counters.dat holds a single line for the pair, so the second write
        ' replaced the first instead of appending.
        Assert.Equal({"Pump line" & vbTab & "Assemblies" & vbTab & "12"}, Lines("Counters.dat"))
    End Sub

    <Fact>
    Public Sub ASeriesWithAnEmptyPostfixIsSavedAndNumbersParts()
        Dim app As New ICStandIn.HostApp(True)
        Dim part = app.NewDoc().Root.AddChild("part", "Casting")
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           WhenShown(Of dlgFileNumbering)(Sub(f)
                                                                              f.TabControl.SelectedIndex = 1
                                                                              ' a new series, its postfix cell never edited
                                                                              For c = 0 To 4
                                                                                  f.GridDataSeries.Rows(3).Cells(c).Value = {"Castings", "1", "2", "0", "C"}(c)
                                                                              Next
                                                                              f.tsBtnSave.PerformClick()
                                                                              f.Close()
                                                                          End Sub)
                                           d.btnSetNumbering.PerformClick()
                                           ' Index 3 selects the new series in the reloaded combo.
                                           d.ComboSerial.SelectedIndex = 3
                                           d.btnOk.PerformClick()
                                       End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements({part})
        Assert.Equal("Castings" & vbTab & "1" & vbTab & "2" & vbTab & "0" & vbTab & "C" & vbTab, Lines("Series.dat")(3))
        ' Prefix C plus serial 1 padded to two digits, after the Demo project prefix 24-100-.
        Assert.Equal("24-100-C01", part.BOMPartNumber)
    End Sub

    <Fact>
    Public Sub EditsTheCategoriesFile()
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           WhenShown(Of dlgCategories)(Sub(c)
                                                                           ' Row 0 is the first category; the comment line of
                                                                           ' the file is not a grid row.
                                                                           Assert.Equal("Machined part", c.GridData.Rows(0).Cells(0).Value)
                                                                           ' Row 4 is the empty row after the four shipped
                                                                           ' categories; moving it up places Casting third from
                                                                           ' zero, before Purchased part.
                                                                           c.GridData.Rows(4).Cells(0).Value = "Casting"
                                                                           c.GridData.CurrentCell = c.GridData.Rows(4).Cells(0)
                                                                           c.tsMoveUp.PerformClick()
                                                                           c.tsBtnSave.PerformClick()
                                                                           ' a save into a prefs folder that is gone says so
                                                                           NumberingKey().SetValue("PrefsDir", Path.Combine(m_dir, "gone"))
                                                                           ' The failed save reports exactly one message.
                                                                           Assert.Single(Messages(Sub() c.tsBtnSave.PerformClick()))
                                                                           ' PrefsDir is pointed back at the test folder so the
                                                                           ' reload of the category combo and the final file
                                                                           ' read use the saved file.
                                                                           NumberingKey().SetValue("PrefsDir", m_dir)
                                                                           c.Close()
                                                                       End Sub)
                                           d.btnSetCategory.PerformClick()
                                           Assert.Equal("Casting", d.ComboCategory.Items(3))
                                           d.Close()
                                       End Sub)
        ' An array whose only entry is Nothing, which is not the same as passing Nothing itself.
        TalreNia.TalreNia.ApplyNumberingToElements({Nothing})
        ' the comment line is gone, the new category stands before the one it was moved above
        Assert.Equal({"Machined part", "Sheet metal", "Welded assembly", "Casting", "Purchased part"}, Lines("Categories.dat"))
    End Sub

    <Fact>
    Public Sub SerialsFollowTheSeriesFormatAndItsLimits()
        ' The format is prefix, then the serial padded to the series' digit count, then the
        ' postfix: 42 in Drawings gives D, 00042 and -00.
        Assert.Equal("D00042-00", TalreNia.TalreNia.FormatSerial("Drawings", 42))
        ' Padding never cuts digits off: 12345 keeps all five digits although Assemblies pads to
        ' three.
        Assert.Equal("A12345", TalreNia.TalreNia.FormatSerial("Assemblies", 12345))
        ' An unknown series yields the bare number with no prefix, padding or postfix.
        Assert.Equal("7", TalreNia.TalreNia.FormatSerial("No such series", 7))
        ' the start wins over a lower counter
        DataUtils.SetFileNumbering("Demo project", "Drawings", 3, "test")
        ' A counter of 3 is below the Drawings start of 500, so the value read is 500.
        Assert.Equal(500, DataUtils.GetSerialNumberValue("Demo project", "Drawings"))
        ' a counter at the largest number the length holds reads negative and locks Set new value
        DataUtils.SetFileNumbering("Demo project", "Assemblies", 999, "test")
        Assert.Equal(-1, DataUtils.GetSerialNumberCount("Demo project", "Assemblies"))
        ' A project and series with no counter line reads 0.
        Assert.Equal(0, DataUtils.GetSerialNumberCount("Pump line", "Assemblies"))
        WhenShown(Of dlgSetPartNumber)(Sub(d)
                                           d.ComboSerial.SelectedIndex = 1
                                           ' Demo project with Assemblies is at 999, so Set new
                                           ' value is disabled.
                                           Assert.False(d.btnSetNewValue.Enabled)
                                           ' another project: its own counter, reserve and set enabled again
                                           d.ComboProject.SelectedIndex = 1
                                           Assert.True(d.btnReserveNumbers.Enabled)
                                           ' Pump line has no Assemblies counter, so the numbering
                                           ' starts at 1, padded to A001.
                                           Assert.Equal("24-200-A001", d.txtFileNumber.Text)
                                           d.Close()
                                       End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(Nothing)
    End Sub

End Class
