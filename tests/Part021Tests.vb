Imports System.IO
Imports Microsoft.Win32
Imports ICStandIn
Imports Xunit

''' <summary>
''' 021 fasteners: a bolt, screw, headless screw, washer or nut dropped on a face is built by
''' dlgFasteners' Apply from the shipped norm tables (DataFiles/Norme/UNI/Bolts.ini, Bolts/*.dat,
''' ...); a double-click edits it, the host's PreUpdate follows a length or size change. The drop's
''' licence check refuses (the stand-in), so the runs start right behind it
''' (Placement.PlaceAndShowDialog, each class's OpenEditor).
''' </summary>
Public Class Part021Tests
    Implements IDisposable

    ''' <summary>
    ''' Restore actions for every registry value the constructor overwrites. Each one either puts
    ''' back the earlier value or deletes a value that did not exist before. Dispose runs them
    ''' last-first, so a value written twice ends at its oldest state.
    ''' </summary>
    Private ReadOnly m_saved As New List(Of Action)

    ''' <summary>
    ''' Points the code under test at the repository's own data folders before any test runs, then
    ''' wipes its saved dialog settings. Each test therefore starts from the shipped tables and an
    ''' empty settings list.
    ''' </summary>
    Public Sub New()
        ' Family folder names, in the order of the dialog's tabs. Index 0 is bolts and index 4 is
        ' nuts, which matches the Tabs(i) indices the tests select.
        Dim fam() As String = {"Bolts", "Screws", "ScrewsND", "Washers", "Nuts"}
        Dim lst As New List(Of String())
        ' Each entry is subkey, value name, new value. VB does not escape backslashes, so
        ' "Fasteners\\" keeps both characters literally, and that is the spelling the CodeKey
        ' summary refers to.
        lst.AddRange({({"", "NormeDir", RepoRoot & "/DataFiles/"}), ({"", "PrefsDir", RepoRoot & "/Prefs"}),
                      ({"", "MaterialDir", RepoRoot & "/DataFiles/Materials/"}),
                      ({"Fasteners\\", "Norme#0", "UNI"}), ({"Fasteners\\", "Norme Dir#0", "Norme\UNI\"})})
        ' Writes two values per family, indexed by position. For example, i = 3 gives "Data#3" =
        ' "Washers\" and "File INI#3" = "Washers.ini".
        For i As Integer = 0 To fam.Length - 1
            lst.Add({"Fasteners\\", "Data#" & i, fam(i) & "\"})
            lst.Add({"Fasteners\\", "File INI#" & i, fam(i) & ".ini"})
        Next
        For Each kv In lst
            Dim strSub As String = kv(0), strName As String = kv(1)
            ' GetValue returns Nothing for an absent value. That lets the restore action tell
            ' "delete" apart from "write back".
            Dim strOld As Object = CodeKey(strSub).GetValue(strName)
            CodeKey(strSub).SetValue(strName, kv(2))
            ' strOld, strSub and strName are declared inside the loop body. Each lambda therefore
            ' captures its own iteration's values rather than the last ones.
            m_saved.Add(Sub()
                            ' DeleteValue with False does not throw when the value is already
                            ' gone. A test that never touched it restores cleanly.
                            If strOld Is Nothing Then CodeKey(strSub).DeleteValue(strName, False) Else CodeKey(strSub).SetValue(strName, strOld)
                        End Sub)
        Next
        ' Clears saved dialog settings left by an earlier run. Otherwise the named-setting test
        ' could find a stale entry.
        ClearSettings()
    End Sub

    ''' <summary>
    ''' Closes any dialogs first, then restores the registry, then clears settings again. This keeps
    ''' state from leaking into the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dialogs left open would stay in Application.OpenForms. Editor() takes the last of them,
        ' so a leftover from an earlier test could be picked up instead of the new editor.
        For Each f In Application.OpenForms.OfType(Of Fasteners.dlgFasteners)().ToList()
            f.Dispose()
        Next
        ' Runs in reverse order of saving, so overwrites are undone newest first.
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
        ClearSettings()
    End Sub

    ''' <summary>
    ''' Removes the whole saved-settings section of the fasteners dialog.
    ''' </summary>
    Private Shared Sub ClearSettings()
        Try
            ' DeleteSetting raises an error when the section does not exist (for example, on a
            ' fresh machine). The empty Catch lets that case pass.
            DeleteSetting("IronPROXT-Fasteners")
        Catch
        End Try
    End Sub

    ''' <summary>The suite's keys as the part's code names them (Mono keeps a key opened under another spelling apart).</summary>
    Private Shared Function CodeKey(ByVal strSub As String) As RegistryKey
        ' CreateSubKey opens the key if present and creates it otherwise, returning it writable.
        ' SetValue and DeleteValue need a writable key.
        Return Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\" & strSub)
    End Function

    Private Shared Function OpenScene() As HostDoc
        ' Each call builds a fresh host and document from the same scene file. No test sees
        ' fasteners or holes built by another.
        Return New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
    End Function

    ''' <summary>A drop on the plate's top face, right behind the licence check.</summary>
    Private Shared Function DropOnPlate(ByVal cDoc As HostDoc) As Fasteners.dlgFasteners
        ' The second argument is the licence flag. True here; the licence test passes False and
        ' gets a dialog that refuses to build.
        Return New Fasteners.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Plate", face:="Top"), True)
    End Function

    ''' <summary>The fasteners built (the shapes their data tags as one of the five families).</summary>
    Private Shared Function Built(ByVal cDoc As HostDoc) As List(Of HostShape)
        ' Matches shapes by the code's own fastener test, not by name. Only shapes built by Apply
        ' or OK count, and tests use Single() to demand exactly one.
        Return cDoc.AllElements().Where(Function(s) Fasteners.Utils.isAnIronPROFastener(s)).ToList()
    End Function

    Private Shared Function Prop(ByVal cShape As HostShape, ByVal strName As String) As String
        ' Returns Nothing when the shape has no custom property of that name. An assertion on it
        ' then fails with a clear null rather than an exception.
        Dim p = cShape.CustomProps.FirstOrDefault(Function(c) c.Name = strName)
        Return If(p Is Nothing, Nothing, CStr(p.Value))
    End Function

    ''' <summary>Picks the item whose text is given (NormativeData shows its norm name).</summary>
    Private Shared Sub Pick(ByVal cCombo As ComboBox, ByVal strText As String)
        ' FindStringExact returns -1 for a missing item. The assert message names the combo, so a
        ' table that lacks a size or length shows which list it was missing from.
        Dim i As Integer = cCombo.FindStringExact(strText)
        Assert.True(i >= 0, strText & " not in " & cCombo.Name)
        ' Setting SelectedIndex raises the combo's selection events, so the dialog reacts as to a
        ' user pick. Tests therefore pick norm, then size, then length, in that order.
        cCombo.SelectedIndex = i
    End Sub

    <Fact>
    Public Sub ABoltDroppedOnThePlateIsBuiltFromTheChosenTableRowWithItsBOMData()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        ' A fresh drop opens on tab 0, the bolts tab, so this test needs no tab switch.
        Assert.Equal(0, dlg.TabTypes.SelectedTab.Index)
        Pick(dlg.ComboNormative, "ISO 4014")
        Pick(dlg.ComboMeasure, "M8")
        Pick(dlg.ComboLength, "50")
        Pick(dlg.ComboMaterial, "8.8")

        dlg.btnOk.PerformClick()

        ' Single() fails if OK built nothing or built more than one fastener.
        Dim cBolt As HostShape = Built(cDoc).Single()
        ' The part number is norm, a dash, size "x" length, a dash, and material. Here: "ISO 4014"
        ' + "M8x50" + "8.8".
        Assert.Equal("ISO 4014-M8x50-8.8", cBolt.BOMPartNumber)
        Assert.Equal("Hexagon head bolt ISO 4014 M8x50 8.8", cBolt.BOMDescription)
        Assert.Equal("Zinc plated", Prop(cBolt, "Finish"))
        ' Compared to three decimal places, so round-off in the stored density does not fail the
        ' check.
        Assert.Equal(7850, cBolt.Density, 3)
    End Sub


    ''' <summary>
    ''' Covers tabs 1 to 4; tab 0 is covered by the bolt test above. Washers and nuts pass Nothing
    ''' for the length and get part numbers without an "xL" part, such as "ISO 7089-10-8.8".
    ''' </summary>
    <Theory>
    <InlineData(1, "ISO 4762", "M6", "20", "ISO 4762-M6x20-8.8", "Socket head cap screw ISO 4762 M6x20 8.8")>
    <InlineData(2, "ISO 4026", "M8", "10", "ISO 4026-M8x10-8.8", "Set screw ISO 4026 M8x10 8.8")>
    <InlineData(3, "ISO 7089", "10", Nothing, "ISO 7089-10-8.8", "Plain washer ISO 7089 10 8.8")>
    <InlineData(4, "ISO 4032", "M12", Nothing, "ISO 4032-M12-8.8", "Hexagon nut ISO 4032 M12 8.8")>
    Public Sub EachFamilysTabBuildsItsOwnFastenerFromItsTable(ByVal iTab As Integer, ByVal strNorm As String, ByVal strSize As String,
                                                              ByVal strLength As String, ByVal strPN As String, ByVal strDescr As String)
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(iTab)
        Pick(dlg.ComboNormative, strNorm)
        Pick(dlg.ComboMeasure, strSize)
        ' Only families with a length table get a length pick. Picking one on the washer or nut
        ' tabs would fail in Pick.
        If strLength IsNot Nothing Then Pick(dlg.ComboLength, strLength)

        ' Apply instead of OK keeps the dialog open, so its part-number box can still be read
        ' after the build.
        dlg.btnApply.PerformClick()

        Dim cPart As HostShape = Built(cDoc).Single()
        Assert.Equal(strPN, cPart.BOMPartNumber)
        Assert.Equal(strDescr, cPart.BOMDescription)
        ' The dialog's part-number box must show the same text that was written to the built
        ' shape.
        Assert.Equal(strPN, dlg.txtPN.Text)
    End Sub


    '''<summary>The dialog the last double-click opened (behind its licence check).</summary>
    Private Shared Function Editor() As Fasteners.dlgFasteners
        ' OpenEditor adds a new dialog after the drop's one, so the last open form is the editor.
        ' This relies on Dispose clearing earlier tests' dialogs.
        Return Application.OpenForms.OfType(Of Fasteners.dlgFasteners)().Last()
    End Function

    <Fact>
    Public Sub ADoubleClickedBoltShowsItsDataAndTakesAnotherSizeOnOk()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        Pick(dlg.ComboNormative, "ISO 4014")
        Pick(dlg.ComboMeasure, "M8")
        Pick(dlg.ComboLength, "50")
        dlg.btnOk.PerformClick()
        Dim cBolt As HostShape = Built(cDoc).Single()

        ' The second argument plays the same licence role as in PlaceAndShowDialog.
        Call New Fasteners.Bolt().OpenEditor(cBolt, True)
        Dim dlgEdit As Fasteners.dlgFasteners = Editor()
        ' The editor must read norm, size and length back from the shape's stored data.
        Assert.Equal("ISO 4014", dlgEdit.ComboNormative.Text)
        Assert.Equal("M8", dlgEdit.ComboMeasure.Text)
        Assert.Equal("50", dlgEdit.ComboLength.Text)
        Pick(dlgEdit.ComboMeasure, "M10")
        Pick(dlgEdit.ComboLength, "80")
        dlgEdit.btnOk.PerformClick()

        ' Assert.Same checks reference identity. The edit rebuilds the existing shape in place,
        ' and there is still only one fastener.
        Assert.Same(cBolt, Built(cDoc).Single())
        Assert.Equal("ISO 4014-M10x80-8.8", cBolt.BOMPartNumber)
        ' The custom property follows the new size, as does the part number (M8x50 becomes
        ' M10x80).
        Assert.Equal("M10", Prop(cBolt, "CUSTOM MEASURE"))
    End Sub


    '''<summary>The tab's type button shows the picture of its type, type 1 (the default and each table's): the tab's first option.</summary>
    Private Shared Sub AssertTypePicture(ByVal dlg As Fasteners.dlgFasteners, ByVal iTab As Integer)
        ' Both arrays are indexed by tab number, so btn(iTab) and opt(iTab) belong to the same
        ' family.
        Dim btn() As Infragistics.Win.Misc.UltraDropDownButton = {dlg.dropBtnScrew1, dlg.dropBtnScrew2, dlg.dropBtnScrewND, dlg.dropBtnWasher, dlg.dropBtnNuts}
        Dim opt() As RadioButton = {dlg.OptBolt0, dlg.OptScrew0, dlg.OptScrewND0, dlg.OptWasher0, dlg.OptNut0}
        ' Same compares references. The button must show the very image object of the tab's first
        ' option, not just an equal picture.
        Assert.Same(opt(iTab).Image, btn(iTab).Appearance.Image)
    End Sub

    <Theory>
    <InlineData(1, "ISO 4762", "M6", "20", "M8", "ISO 4762-M8x20-8.8")>
    <InlineData(2, "ISO 4026", "M8", "10", "M10", "ISO 4026-M10x10-8.8")>
    <InlineData(3, "ISO 7089", "10", Nothing, "12", "ISO 7089-12-8.8")>
    <InlineData(4, "ISO 4032", "M12", Nothing, "M8", "ISO 4032-M8-8.8")>
    Public Sub EachFamilysDoubleClickEditsItsOwnFastener(ByVal iTab As Integer, ByVal strNorm As String, ByVal strSize As String,
                                                         ByVal strLength As String, ByVal strNewSize As String, ByVal strPN As String)
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        ' Checked on the fresh drop dialog before any tab switch. Every family's button already
        ' shows type 1 at startup.
        AssertTypePicture(dlg, iTab)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(iTab)
        Pick(dlg.ComboNormative, strNorm)
        Pick(dlg.ComboMeasure, strSize)
        If strLength IsNot Nothing Then Pick(dlg.ComboLength, strLength)
        dlg.btnOk.PerformClick()
        Dim cPart As HostShape = Built(cDoc).Single()

        ' Picks the editor class of the fastener's family by tab. Tab 0 (bolts) has its own test
        ' and is not in this theory's data.
        Select Case iTab
            Case 1 : Call New Fasteners.Screw().OpenEditor(cPart, True)
            Case 2 : Call New Fasteners.ScrewNoHead().OpenEditor(cPart, True)
            Case 3 : Call New Fasteners.Washer().OpenEditor(cPart, True)
            Case 4 : Call New Fasteners.Nut().OpenEditor(cPart, True)
        End Select
        Dim dlgEdit As Fasteners.dlgFasteners = Editor()
        ' The editor must open on the tab of the family being edited.
        Assert.Equal(iTab, dlgEdit.TabTypes.SelectedTab.Index)
        AssertTypePicture(dlgEdit, iTab)
        Assert.Equal(strNorm, dlgEdit.ComboNormative.Text)
        Assert.Equal(strSize, dlgEdit.ComboMeasure.Text)
        Pick(dlgEdit.ComboMeasure, strNewSize)
        ' The length is picked again after the size change. Families that have one then keep it in
        ' the new part number, as in "ISO 4762-M8x20-8.8".
        If strLength IsNot Nothing Then Pick(dlgEdit.ComboLength, strLength)
        dlgEdit.btnOk.PerformClick()

        ' The edited part is the same shape object, and no second fastener appears.
        Assert.Same(cPart, Built(cDoc).Single())
        Assert.Equal(strPN, cPart.BOMPartNumber)
    End Sub


    '''<summary>A bolt dropped and applied from the dialog (ISO 4014, size and length given).</summary>
    Private Shared Function DropBolt(ByVal cDoc As HostDoc, ByVal strSize As String, ByVal strLength As String) As HostShape
        ' Helper for tests that only need an ISO 4014 bolt on the plate. Built(cDoc).Single() also
        ' checks the document held no other fastener.
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        Pick(dlg.ComboNormative, "ISO 4014")
        Pick(dlg.ComboMeasure, strSize)
        Pick(dlg.ComboLength, strLength)
        dlg.btnOk.PerformClick()
        Return Built(cDoc).Single()
    End Function

    '''<summary>The part parameters IPROCode (size number) and IPROLen (length), as a user sets them.</summary>
    Private Shared Sub SetSizeParameters(ByVal cShape As HostShape, ByVal dCode As Double, ByVal dLen As Double)
        ' Adds the parameters component only when absent. Adding it twice would give the shape two
        ' such components.
        If cShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triParameters).Count = 0 Then
            cShape.AddComponent(IronCADCOMInterop.EyeShapeComponentTypes.triParameters)
        End If
        ' Clears first so the shape carries just these two parameters. Handles 1 and 2 identify
        ' them.
        cShape.Params.Clear()
        cShape.Params.Add(New HostParam With {.Handle = 1, .Name = "IPROCode", .Value = dCode})
        cShape.Params.Add(New HostParam With {.Handle = 2, .Name = "IPROLen", .Value = dLen})
    End Sub

    <Fact>
    Public Sub TheHostsRegenerateRebuildsABoltToTheSizeAndLengthOfItsParameters()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = DropBolt(cDoc, "M8", "50")
        ' IPROCode 10 and IPROLen 80 ask for an M10 bolt 80 mm long. The asserts below check that
        ' result.
        SetSizeParameters(cBolt, 10, 80)

        ' Runs the regeneration path the host takes when a part changes, with no dialog involved.
        Program.Regenerate(cBolt)

        Assert.Equal("ISO 4014-M10x80-8.8", cBolt.BOMPartNumber)
        ' Both custom properties follow the parameters: "80" for the length and "M10" for the
        ' size.
        Assert.Equal("80", Prop(cBolt, "CUSTOM LENGTH"))
        Assert.Equal("M10", Prop(cBolt, "CUSTOM MEASURE"))
    End Sub


    <Fact>
    Public Sub ADrawingReadsTheThreadOfABoltAndOfASetScrewInSceneUnits()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = DropBolt(cDoc, "M8", "50")
        ' The thread query fills these ByRef, so they must be declared before the call.
        Dim dIn, dOut, dTaper, dLen, dOff, vx, vy, vz As Double
        Dim bHole, bTaperProj As Boolean

        Dim cThread As New Fasteners.Bolt()
        ' The call returns False when it has no thread to report, so True is asserted first. All
        ' lengths come back in metres: the M8 outer diameter is 0.008.
        Assert.True(cThread.IC2DProjectedThreads_GetProjectedThreadInformation(cBolt, dIn, dOut, dTaper, dLen, dOff, vx, vy, vz, bHole, bTaperProj))
        Assert.Equal(0.008, dOut, 9)
        Assert.Equal(0.00675, dIn, 9)
        ' The thread runs b = 22 from the tip of the 50 mm shank, 28 under the head.
        Assert.Equal(0.022, dLen, 9)
        Assert.Equal(0.028, dOff, 9)
        ' The thread axis points along -z, from the drop face down into the plate.
        Assert.Equal(-1, vz)
        Assert.False(bHole)
        Assert.Equal(1, cThread.IC2DProjectedThreads_ProjectionFlags)

        ' A set screw ISO 4026 M8x10: threaded between its chamfers (0.625 at the top, 1.25 at the point).
        Dim cDoc2 As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc2)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(2)
        Pick(dlg.ComboNormative, "ISO 4026")
        Pick(dlg.ComboMeasure, "M8")
        Pick(dlg.ComboLength, "10")
        dlg.btnOk.PerformClick()
        Dim cND As New Fasteners.ScrewNoHead()
        ' The same ByRef variables are reused, and each is overwritten by this call.
        Assert.True(cND.IC2DProjectedThreads_GetProjectedThreadInformation(Built(cDoc2).Single(), dIn, dOut, dTaper, dLen, dOff, vx, vy, vz, bHole, bTaperProj))
        Assert.Equal(0.008, dOut, 9)
        ' Thread length is the 10 mm screw minus both chamfers: 10 - 0.625 - 1.25 = 8.125 mm,
        ' which is 0.008125 m.
        Assert.Equal(0.01 - 0.000625 - 0.00125, dLen, 9)
        ' The offset is the top chamfer, because the thread starts just below it.
        Assert.Equal(0.000625, dOff, 9)
        Assert.False(bTaperProj)
    End Sub


    ''' <summary>
    ''' Each row gives a family, norm, size, length and the expected thread length in mm. For ISO
    ''' 4014 M10, b stays 26 at both 50 and 100 mm. ISO 4017 is threaded full length. ISO 4762 M8 is
    ''' threaded fully at 25 but only 28 of 40.
    ''' </summary>
    <Theory>
    <InlineData(0, "ISO 4014", "M10", "50", 26)>
    <InlineData(0, "ISO 4014", "M10", "100", 26)>
    <InlineData(0, "ISO 4017", "M10", "25", 25)>
    <InlineData(0, "ISO 4017", "M10", "40", 40)>
    <InlineData(1, "ISO 4762", "M8", "25", 25)>
    <InlineData(1, "ISO 4762", "M8", "40", 28)>
    Public Sub EachStandardsShankIsThreadedItsThreadLengthFromTheTip(ByVal iTab As Integer, ByVal strNorm As String, ByVal strSize As String,
                                                                    ByVal strLength As String, ByVal dThread As Double)
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(iTab)
        Pick(dlg.ComboNormative, strNorm)
        Pick(dlg.ComboMeasure, strSize)
        Pick(dlg.ComboLength, strLength)
        dlg.btnOk.PerformClick()

        ' The body's profile keeps the full diameter from the tip up to the thread's end (b; ISO
        ' 4017 and the short ISO 4762 are threaded up to the head), the plain shank above it.
        Dim cBody As HostShape = Built(cDoc).Single().Descendants(False).First(Function(c) c.Name = "Body")
        ' Item is 1-based: the body's first profile and that profile's first path.
        Dim cPath As HostComponent = cBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1).Profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Item(1)
        ' Radius in metres from the size text: "M10" gives Val("10") / 2000 = 0.005.
        Dim dR As Double = Val(strSize.Substring(1)) / 2000
        ' Among path lines starting at the full radius, the highest second argument is the
        ' thread's end. For ISO 4014 M10x50 that is 26 / 1000 = 0.026.
        Assert.Equal(dThread / 1000, cPath.Curves.Where(Function(c) c.Kind = "line" AndAlso Math.Abs(c.Args(0) - dR) < 0.000000001).Max(Function(c) c.Args(1)), 9)
    End Sub


    ' An upper plate of 15 mm on a lower one of 8 mm, each a part with its body.
    Private Const TwoPlatesScene As String = "<scene name=""Plates"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
        "<element id=""2"" kind=""part"" name=""Lower""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.008"" /></component>" &
        "<element id=""3"" kind=""shape"" name=""Block""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.008"" /></component></element></element>" &
        "<element id=""4"" kind=""part"" name=""Upper""><component type=""position""><var id=""z"" value=""0.008"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.015"" /></component>" &
        "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.015"" normal=""0,0,1"" />" &
        "<element id=""5"" kind=""shape"" name=""Block""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.015"" /></component></element></element>" &
        "</element></scene>"

    <Fact>
    Public Sub ABoltThroughTwoPlatesHasEachHoleAsDeepAsItsPlate()
        ' A unique temp name keeps parallel or repeated runs from sharing a file.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p021-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, TwoPlatesScene)
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        ' The file is deleted right after opening. The document must not need it afterwards.
        File.Delete(strFile)
        ' Dropped on the upper plate's top face, which is at z 8 + 15 = 23 mm. The 50 mm bolt then
        ' reaches through both plates.
        Dim dlg As Fasteners.dlgFasteners = New Fasteners.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Upper", face:="Top"), True)
        Pick(dlg.ComboNormative, "ISO 4014")
        Pick(dlg.ComboMeasure, "M8")
        Pick(dlg.ComboLength, "50")
        ' Both first and last hole use option 1, so each plate gets one hole.
        dlg.OptFirstHole1.Checked = True
        dlg.OptLastHole1.Checked = True
        dlg.btnOk.PerformClick()

        ' The depth each through hole keeps (HoleSimple's data, millimetres), found when the scene regenerates it.
        For Each kv In {({"Upper", 15}), ({"Lower", 8})}
            ' Single() also asserts that each plate got exactly one hole child.
            Dim cHole As HostShape = cDoc.FindByName(CStr(kv(0))).Children.Single(Function(c) c.Name.StartsWith("Hole"))
            ' The expected depth is the plate thickness in millimetres: 15 for Upper, 8 for Lower.
            Assert.Equal(CDbl(kv(1)), CDbl(cHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.SHCT_Generic).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.VARC_Value, 11).Value), 9)
        Next
    End Sub


    ' A 12 mm Cover lying on an 18 mm Base, the Cover's origin at (10, 5) mm.
    Private Const CoverOnBaseScene As String = "<scene name=""Cover"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
        "<element id=""2"" kind=""part"" name=""Base""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.018"" /></component></element>" &
        "<element id=""3"" kind=""part"" name=""Cover""><component type=""position""><var id=""x"" value=""0.01"" /><var id=""y"" value=""0.005"" /><var id=""z"" value=""0.018"" /></component>" &
        "<component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.012"" /></component>" &
        "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.012"" normal=""0,0,1"" /></element></element></scene>"

    ''' <summary>
    ''' The same drop runs in a millimetre scene with a bolt and in an inch scene with a socket
    ''' screw. The expected hole positions are in metres either way, so scene units must not shift
    ''' them.
    ''' </summary>
    <Theory>
    <InlineData(0, "ISO 4014", "50", "mm")>
    <InlineData(1, "ISO 4762", "40", "in")>
    Public Sub AFastenerDroppedAwayFromItsPartsOriginDrillsThatPartAndThePartBelow(ByVal iTab As Integer, ByVal strNorm As String, ByVal strLength As String, ByVal strUnits As String)
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p021-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, CoverOnBaseScene)
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        ' The units change after loading, so the scene geometry stays as written in metres.
        cDoc.Units = strUnits
        ' At Cover-local (-20, 10) mm the face hit under the head comes back within round-off of the ray start.
        Dim dlg As Fasteners.dlgFasteners = New Fasteners.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Cover", face:="Top", point:={-0.02, 0.01, 0.012}), True)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(iTab)
        Pick(dlg.ComboNormative, strNorm)
        Pick(dlg.ComboMeasure, "M10")
        Pick(dlg.ComboLength, strLength)
        dlg.OptFirstHole1.Checked = True
        dlg.OptLastHole1.Checked = True
        dlg.btnOk.PerformClick()

        ' The Cover's first hole and the Base's, each on its top face under the head (global (-10, 15) mm).
        For Each kv In {({"Cover", 0.03}), ({"Base", 0.018})}
            Dim cHole As HostShape = cDoc.FindByName(CStr(kv(0))).Children.Single(Function(c) c.Name.StartsWith("Hole"))
            ' Elements 12 to 14 of the global matrix hold the hole's origin, rounded to 9 places.
            ' Cover: (-0.01, 0.015, 0.03). Base, at its own top face: (-0.01, 0.015, 0.018).
            Assert.Equal({-0.01, 0.015, CDbl(kv(1))}, cHole.GlobalMatrix.Skip(12).Take(3).Select(Function(d) Math.Round(d, 9)))
        Next
    End Sub


    <Fact>
    Public Sub AMetricScrewsTapHoleInAnInchSceneHasItsTablesPitch()
        Dim cDoc As HostDoc = OpenScene()
        ' Inch units check that the thread-table lookup is not done in scene units.
        cDoc.Units = "in"
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(1)
        Pick(dlg.ComboNormative, "ISO 4762")
        Pick(dlg.ComboMeasure, "M10")
        Pick(dlg.ComboLength, "40")
        ' Option 3 for the last hole gives a threaded hole, named with size and pitch.
        dlg.OptLastHole3.Checked = True
        ' The last hole's index (1) picks the pitch column of ThreadDiameters.dat: the coarse one.
        dlg.ToggleToll3.Checked = True
        dlg.ComboToll3.SelectedIndex = 1
        dlg.btnOk.PerformClick()

        ' The M10 row's 1.5 (the first row's 0.5 when the diameter was looked up in inches).
        Dim cHole As HostShape = cDoc.FindByName("Plate").Children.Single(Function(c) c.Name.StartsWith("Hole"))
        ' The name carries size and pitch. A wrong lookup row would show as a different pitch.
        Assert.Equal("Hole M10x1.5", cHole.Name)
    End Sub


    <Fact>
    Public Sub ATriballCopyOfABoltGetsANewIdAndItsMenuEntryDeletesIt()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = DropBolt(cDoc, "M8", "50")
        ' Read before any move, so it can be compared after both move and copy.
        Dim lID As Long = Fasteners.Utils.GetUniqueIDOfComponent(cBolt)
        cDoc.SelectElements({cBolt})

        ' A move keeps the fastener's unique ID.
        cBolt.TriballMove({0.01, 0, 0})
        Assert.Equal(lID, Fasteners.Utils.GetUniqueIDOfComponent(cBolt))
        ' The copy must be registered as a fastener, keep the original's ID unchanged, and get an
        ' ID of its own.
        Dim cCopy As HostShape = cBolt.TriballCopy({0.05, 0, 0})

        Assert.Equal(2, Built(cDoc).Count)
        Assert.Equal(lID, Fasteners.Utils.GetUniqueIDOfComponent(cBolt))
        Assert.NotEqual(lID, Fasteners.Utils.GetUniqueIDOfComponent(cCopy))
        ' The original stays under the same assembly after the copy.
        Assert.Equal("Assembly1", cBolt.Parent.Name)

        ' The copy's popup menu must contain entry 100, and running that entry removes the copy.
        Assert.Contains(cCopy.PopupMenu().Entries, Function(e) e.CommandId = 100)
        cCopy.MenuCommand("100")
        ' Only the original remains, and it is the same object as before.
        Assert.Same(cBolt, Built(cDoc).Single())
    End Sub


    <Fact>
    Public Sub ANutsNewSizeGivenAsANumberIsLookedUpAsItsMetricCode()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(4)
        Pick(dlg.ComboMeasure, "M12")
        dlg.btnOk.PerformClick()
        ' Held as Object because ChangeMeasure takes the shape untyped.
        Dim cNut As Object = Built(cDoc).Single()

        ' A bare number is read as a metric size: "8" finds the M8 row and the nut becomes "ISO
        ' 4032-M8-8.8".
        Assert.True(New Fasteners.Nut().ChangeMeasure(cNut, "8"))
        Assert.Equal("ISO 4032-M8-8.8", CType(cNut, HostShape).BOMPartNumber)
        ' No M7 row exists, so ChangeMeasure returns False and the nut stays M8, as the next line
        ' checks.
        Assert.False(New Fasteners.Nut().ChangeMeasure(cNut, "7"))
        Assert.Equal("ISO 4032-M8-8.8", CType(cNut, HostShape).BOMPartNumber)
    End Sub


    <Theory>
    <InlineData(1, "ISO 4762", "M8", "40", "ISO 4762-M10x40-8.8")>
    <InlineData(2, "ISO 4026", "M8", "16", "ISO 4026-M10x20-8.8")>
    Public Sub AScrewsNewSizeInACmSceneTakesTheRowNearestItsLength(ByVal iTab As Integer, ByVal strNorm As String, ByVal strSize As String,
                                                                    ByVal strLength As String, ByVal strPN As String)
        Dim cDoc As HostDoc = OpenScene()
        ' Centimetre units check that the length lookup after a size change is not thrown off by
        ' scene units.
        cDoc.Units = "cm"
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(iTab)
        Pick(dlg.ComboNormative, strNorm)
        Pick(dlg.ComboMeasure, strSize)
        Pick(dlg.ComboLength, strLength)
        dlg.btnOk.PerformClick()
        Dim cPart As Object = Built(cDoc).Single()

        ' Both rows change to M10. ISO 4762 keeps 40. ISO 4026 goes from 16 to 20, the M10 row
        ' this data expects as nearest.
        Assert.True(If(iTab = 1, New Fasteners.Screw().ChangeMeasure(cPart, "M10"), New Fasteners.ScrewNoHead().ChangeMeasure(cPart, "M10")))

        Assert.Equal(strPN, CType(cPart, HostShape).BOMPartNumber)
    End Sub


    <Fact>
    Public Sub ACustomNutsNewSizeSetsItsParametersFromThatSizesRow()
        ' A temporary norms folder with a trailing "/", so later path concatenations form valid
        ' paths.
        Dim strNorme As String = Path.Combine(Path.GetTempPath(), "Part021Custom" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(strNorme & "Norme/UNI/Customs/Nuts/Data")
        ' Header line names the columns; each row is code, thread height in mm, and part-number
        ' data.
        File.WriteAllLines(strNorme & "Norme/UNI/Customs/Nuts/Data/MyNuts.dat", {"<CODE|TH|PN>", "M8 |6.8|N8", "M12 |10.8|N12"})
        ' The custom BOM line ties "_CustomNuts.ini" to the part-number pattern "CN-<C>", where
        ' <C> becomes the size code.
        File.WriteAllLines(strNorme & "Norme/UNI/Customs/IPRO_BOM.INI", {"_CustomNuts.ini;CN-<C>;Custom nut <C>;1"})
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(4)
        Pick(dlg.ComboMeasure, "M12")
        dlg.btnOk.PerformClick()
        Dim cNut As HostShape = Built(cDoc).Single()
        ' A custom nut of the M12 row: its type stored negative, its parameter Th from the row.
        Dim cVars As Object = cNut.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
        ' Variable 1 holds the nut's type; -1 marks it custom.
        cVars.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 1).Value = -1
        ' Variable 15 holds the data file name. It must match the .dat file written above.
        cVars.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 15).Value = "MyNuts.dat"
        ' Th is in metres: 10.8 mm, the M12 row's value.
        cNut.AddParam("Th", 0.0108, 1)
        ' Redirected only after the nut was built from the shipped tables, so just ChangeMeasure
        ' reads the temporary folder. Dispose restores the value saved by the constructor.
        CodeKey("").SetValue("NormeDir", strNorme)

        Assert.True(New Fasteners.Nut().ChangeMeasure(cNut, "M8"))

        ' The M8 row's 6.8 mm becomes 0.0068 m. Single() also asserts that Th is still the only
        ' parameter.
        Assert.Equal(0.0068, CDbl(cNut.Params.Single().Value), 9)
        ' "CN-<C>" with <C> = M8.
        Assert.Equal("CN-M8", cNut.BOMPartNumber)
        ' Variable 14 holds the size code, which now follows the new row.
        Assert.Equal("M8", CStr(cVars.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 14).Value))
        Directory.Delete(strNorme, True)
    End Sub


    <Fact>
    Public Sub AFlatDomeBlindNutInACmSceneTakesItsDomeFromTheTableInMillimetres()
        ' A table for type 6 (blind nut, flat dome): size |d|-|-|m|s|inner dome height|-|dome d|inner d|total height|-|r|r1|P|part number data.
        Dim strNorme As String = Path.Combine(Path.GetTempPath(), "Part021Dome" & Guid.NewGuid().ToString("N")) & "/"
        ' The type's section "[6]" in Nuts.ini lists the data file, norm, description and material
        ' file.
        Directory.CreateDirectory(strNorme & "Norme/UNI/Nuts")
        File.WriteAllLines(strNorme & "Norme/UNI/Nuts.ini", {"[6]", "Dome.dat|DIN 917|Hexagon cap nuts, low form|Fasteners.mat"})
        ' "<UNIT> MM" declares the table in millimetres. The row's inner dome height is 6, with
        ' fillets r 0.5 and r1 0.3.
        File.WriteAllLines(strNorme & "Norme/UNI/Nuts/Dome.dat", {"<UNIT> MM", "M8 |8|0|0|6.5|13|6|0|12|10|15|0|0.5|0.3|1.25|917-08"})
        Dim cDoc As HostDoc = OpenScene()
        cDoc.Units = "cm"
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        ' Set after the drop but before the nut tab and type are picked. Pick then finds "DIN
        ' 917", which exists only in the temporary tables.
        CodeKey("").SetValue("NormeDir", strNorme)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(4)
        ' Options are 0-based against types: OptNut0 is type 1, so OptNut5 is type 6, the section
        ' written above.
        dlg.OptNut5.Checked = True
        Pick(dlg.ComboNormative, "DIN 917")
        Pick(dlg.ComboMeasure, "M8")
        dlg.btnOk.PerformClick()

        ' The dome's profile: its inner height of 6 mm, its fillets of 0.5 and 0.3 mm.
        Dim cDome As HostShape = Built(cDoc).Single().Descendants(False).Last(Function(c) c.Name = "Body")
        Dim cPath As HostComponent = cDome.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1).Profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Item(1)
        ' A line at x 0 and height 0.006 m is the 6 mm inner height. It stays in metres even in a
        ' cm scene, because the table is read in its own millimetres.
        Assert.Contains(cPath.Curves, Function(c) c.Kind = "line" AndAlso c.Args(0) = 0 AndAlso Math.Abs(c.Args(1) - 0.006) < 0.000000001)
        ' Fillet radii in path order: 0.5 appears twice, then 0.3, all in metres.
        Assert.Equal({0.0005, 0.0005, 0.0003}, cPath.Curves.Where(Function(c) c.Kind = "fillet").Select(Function(c) Math.Round(c.Args(1), 9)))
        Directory.Delete(strNorme, True)
    End Sub


    <Fact>
    Public Sub ACustomNutReloadsItsNormFromTheCustomINI()
        Dim strNorme As String = Path.Combine(Path.GetTempPath(), "Part021Custom" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(strNorme & "Norme/UNI/Customs")
        ' Custom nut line: data file, norm, description, material file.
        File.WriteAllLines(strNorme & "Norme/UNI/Customs/_CustomNuts.ini", {"MyNuts.dat|CN 1|Custom nut|Fasteners.mat"})
        CodeKey("").SetValue("NormeDir", strNorme)
        ' A bare Nut with custom type -1 and a data file, built without any shape.
        Dim cNut As New Fasteners.Nut() With {.IDTypeComponent = -1, .FileData = "MyNuts.dat"}

        ' Looks up FileData in the custom INI of the configured norms folder and fills the norm
        ' and its description.
        Assert.True(cNut.ReloadIniInformations())

        Assert.Equal("CN 1", cNut.Normative)
        Assert.Equal("Custom nut", cNut.NormativeDescription)
        Directory.Delete(strNorme, True)
    End Sub


    <Fact>
    Public Sub CustomTitlesBeyondTheFreeSlotsReachTheCaller()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "Part021Titles" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(strDir)
        ' A BOM line whose fifth field names the titles file.
        File.WriteAllLines(strDir & "IPRO_BOM.INI", {"Nuts.ini;<N>-<C>;Nut <C>;1;Titles.ini"})
        ' Thirty "TitleN=ValueN" lines, more than the array below can hold.
        File.WriteAllLines(strDir & "Titles.ini", Enumerable.Range(1, 30).Select(Function(i) "Title" & i & "=Value" & i))
        ' 26 slots, as a nut read back from its part holds them; the titles go in from slot 3.
        Dim tCustoms(25) As ICAOCommon.tCustomData

        ' Starting at slot 3 with 26 slots, only 23 titles fit. The check below needs 3 + 30 = 33
        ' slots, so GetCustomDefined must grow the ByRef array.
        Assert.True(Fasteners.DataUtils.GetCustomDefined(strDir, "Nuts.ini", 1, tCustoms, 3))

        ' All 30 titles, in file order, from slot 3 on.
        Assert.Equal(Enumerable.Range(1, 30).Select(Function(i) "Title" & i), tCustoms.Skip(3).Take(30).Select(Function(t) t.strTitle))
        Directory.Delete(strDir, True)
    End Sub


    <Fact>
    Public Sub ABoltWithASimpleFirstHoleDrillsThePlateAndKeepsItsHoleChoices()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        Pick(dlg.ComboNormative, "ISO 4014")
        ' No size is picked, so the bolt keeps the dialog's default size.
        dlg.OptFirstHole1.Checked = True
        dlg.OptLastHole2.Checked = True
        dlg.btnOk.PerformClick()
        Dim cBolt As HostShape = Built(cDoc).Single()
        Dim cHole As HostShape = cDoc.FindByName("Plate").Children.Single(Function(c) c.Name.StartsWith("Hole"))
        ' A through hole of the bolt's 6 mm (no tolerance chosen), made by 024's HoleSimple.
        Assert.Equal("HoleSimple", CStr(cHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value))
        ' Variable 10 holds the 6 mm diameter, compared to 6 decimal places.
        Assert.Equal(6, CDbl(cHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 10).Value), 6)

        ' Built from the shape, this Bolt reads the hole choices stored on the part.
        Dim cData As New Fasteners.Bolt(CObj(cBolt))
        Assert.Equal(1, cData.HoleTypeFirst)
        Assert.Equal(0, cData.HoleTypeMiddle)
        ' The last-hole code stored for option 2 is 4; the editor's button carries the same code.
        Assert.Equal(4, cData.HoleTypeLast)
        Call New Fasteners.Bolt().OpenEditor(cBolt, True)
        ' Each hole button's Tag carries the stored code. The editor must restore the same codes
        ' the Bolt reads.
        Assert.Equal(1, CInt(Editor().dropBtnHole1.Tag))
        Assert.Equal(4, CInt(Editor().dropBtnHole3.Tag))
    End Sub


    <Fact>
    Public Sub AScrewWithMiddleAndLastHolesDrillsThePlateOnce()
        ' The plate is the last part the screw reaches: the intermediate holes leave it to the last hole.
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(1)
        Pick(dlg.ComboNormative, "ISO 4762")
        Pick(dlg.ComboMeasure, "M6")
        Pick(dlg.ComboLength, "20")
        dlg.OptInterHole1.Checked = True
        dlg.OptLastHole1.Checked = True
        dlg.btnOk.PerformClick()
        ' Exactly one hole, even though both the intermediate and the last hole are enabled.
        Assert.Single(cDoc.FindByName("Plate").Children.Where(Function(c) c.Name.StartsWith("Hole")))
    End Sub


    ' Three 8 mm plates stacked: Lower, Middle, Upper (its top face at 24 mm).
    Private Const ThreePlatesScene As String = "<scene name=""Plates"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
        "<element id=""2"" kind=""part"" name=""Lower""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.008"" /></component></element>" &
        "<element id=""3"" kind=""part"" name=""Middle""><component type=""position""><var id=""z"" value=""0.008"" /></component><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.008"" /></component></element>" &
        "<element id=""4"" kind=""part"" name=""Upper""><component type=""position""><var id=""z"" value=""0.016"" /></component><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.008"" /></component>" &
        "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.008"" normal=""0,0,1"" /></element>" &
        "</element></scene>"

    ''' <summary>
    ''' An 8 mm bolt at 40 and a socket screw at 30. Both reach past the three plates' 24 mm.
    ''' </summary>
    <Theory>
    <InlineData(0, "ISO 4014", "40")>
    <InlineData(1, "ISO 4762", "30")>
    Public Sub AThreadedFirstHoleLeavesItsPartToTheThreadAndTheMiddleAndLastHolesDrillTheOthers(ByVal iTab As Integer, ByVal strNorm As String, ByVal strLength As String)
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p021-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, ThreePlatesScene)
        Dim cDoc As HostDoc = New HostApp(True).OpenDoc(strFile)
        File.Delete(strFile)
        ' Dropped on the upper plate's top face, at 16 + 8 = 24 mm.
        Dim dlg As Fasteners.dlgFasteners = New Fasteners.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Upper", face:="Top"), True)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(iTab)
        Pick(dlg.ComboNormative, strNorm)
        Pick(dlg.ComboMeasure, "M8")
        Pick(dlg.ComboLength, strLength)
        ' Option 3 for the first hole taps the upper plate. Intermediate and last holes use option
        ' 1.
        dlg.OptFirstHole3.Checked = True
        dlg.OptInterHole1.Checked = True
        dlg.OptLastHole1.Checked = True
        dlg.btnOk.PerformClick()

        ' The upper plate only tapped, the middle one drilled through, the lower one given the last hole.
        For Each kv In {({"Upper", "Hole M8x1.25"}), ({"Middle", "Hole  8"}), ({"Lower", "Hole  8"})}
            ' Each plate must hold exactly one hole, with this name. The two spaces in "Hole  8"
            ' are part of the expected name.
            Assert.Equal({kv(1)}, cDoc.FindByName(kv(0)).Children.Where(Function(c) c.Name.StartsWith("Hole")).Select(Function(c) c.Name))
        Next
    End Sub


    <Fact>
    Public Sub WithoutALicenceTheDropsDialogShowsItButBuildsNothing()
        Dim cDoc As HostDoc = OpenScene()
        ' False refuses the licence: the dialog opens with its expired-licence panel.
        Dim dlg As Fasteners.dlgFasteners = New Fasteners.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Plate", face:="Top"), False)
        Assert.True(dlg.PanelLicExpired.Visible)
        Assert.False(dlg.btnApply.Enabled)
        Assert.False(dlg.btnOk.Enabled)
        ' PerformClick does nothing on a disabled button, so no build runs.
        dlg.btnOk.PerformClick()
        Assert.Empty(Built(cDoc))
    End Sub

    <Fact>
    Public Sub AThreadedBarTakesTheTypedLengthAndABoltTypeWithoutATableBuildsNothing()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        ' Type 2 of bolts has no table, so the norm list stays empty and Apply builds nothing.
        dlg.OptBolt1.Checked = True
        Assert.Equal(0, dlg.ComboNormative.Items.Count)
        dlg.btnApply.PerformClick()
        Assert.Empty(Built(cDoc))

        ' Type 5 is the threaded rod. It takes a typed length instead of a length list and
        ' preselects "DIN 975".
        dlg.OptBolt4.Checked = True
        Assert.True(dlg.txtLength.Visible)
        Assert.False(dlg.ComboLength.Visible)
        Assert.Equal("DIN 975", dlg.ComboNormative.Text)
        Pick(dlg.ComboMeasure, "M10")
        ' A length not limited to table rows: 500 mm appears as "M10x500" in the part number.
        dlg.txtLength.Text = "500"
        dlg.btnOk.PerformClick()

        Dim cBar As HostShape = Built(cDoc).Single()
        Assert.Equal("DIN 975-M10x500-8.8", cBar.BOMPartNumber)
        Assert.Equal("Threaded rod DIN 975 M10x500 8.8", cBar.BOMDescription)
    End Sub


    ''' <summary>
    ''' SetSizeParameters(8, 25) is applied to each family. The screw becomes M8x25, the washer size
    ''' 8 (washer codes have no "M"), and the nut M8; families without a length ignore IPROLen.
    ''' </summary>
    <Theory>
    <InlineData(1, "ISO 4762", "M6", "20", "ISO 4762-M8x25-8.8")>
    <InlineData(3, "ISO 7089", "10", Nothing, "ISO 7089-8-8.8")>
    <InlineData(4, "ISO 4032", "M12", Nothing, "ISO 4032-M8-8.8")>
    Public Sub TheHostsRegenerateRebuildsAScrewWasherOrNutToItsParameters(ByVal iTab As Integer, ByVal strNorm As String, ByVal strSize As String,
                                                                          ByVal strLength As String, ByVal strPN As String)
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(iTab)
        Pick(dlg.ComboNormative, strNorm)
        Pick(dlg.ComboMeasure, strSize)
        If strLength IsNot Nothing Then Pick(dlg.ComboLength, strLength)
        dlg.btnOk.PerformClick()
        Dim cPart As HostShape = Built(cDoc).Single()
        SetSizeParameters(cPart, 8, 25)

        Program.Regenerate(cPart)

        Assert.Equal(strPN, cPart.BOMPartNumber)
    End Sub


    <Fact>
    Public Sub ABoltDroppedOnTheShaftsRimStandsOnTheRimsCentreSizedToItOnAuto()
        Dim cDoc As HostDoc = OpenScene()
        Dim cPlacement As New Fasteners.Placement()
        ' Dropped on an edge rather than a face. The placement records the rim's diameter, 20 mm.
        Dim dlg As Fasteners.dlgFasteners = cPlacement.PlaceAndShowDialog(HostHook.Drop(cDoc, "Shaft", edge:="TopRim"), True)
        Assert.Equal(20, cPlacement.EdgeDiameter, 9)
        Pick(dlg.ComboNormative, "ISO 4014")
        ' Auto picks the largest size not above the 20 mm rim.
        dlg.ToggleAuto.Checked = True
        Assert.Equal("M12", dlg.ComboMeasure.Text)
        ' While Auto is on, the size combo is locked to the chosen size.
        Assert.False(dlg.ComboMeasure.Enabled)
        dlg.btnOk.PerformClick()

        ' Auto also fixed the length at 60 for this rim.
        Assert.Equal("ISO 4014-M12x60-8.8", Built(cDoc).Single().BOMPartNumber)
        Dim dBox() As Double = Built(cDoc).Single().BoundingBox()
        ' The test treats box elements 0 to 2 as the minimum corner and 3 to 5 as the maximum. The
        ' box centre is x = 0.05 m, y = 0, the rim's centre.
        Assert.Equal(0.05, (dBox(0) + dBox(3)) / 2, 9)
        Assert.Equal(0, (dBox(1) + dBox(4)) / 2, 9)
        ' The lowest z of the bolt is 0.09 m.
        Assert.Equal(0.09, dBox(2), 9)
    End Sub


    <Fact>
    Public Sub ATriballCopyOfABoltDrillsItsOwnHoleAndAMovedBoltTakesItsHoleAlong()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        Pick(dlg.ComboNormative, "ISO 4014")
        dlg.OptFirstHole1.Checked = True
        dlg.btnOk.PerformClick()
        Dim cBolt As HostShape = Built(cDoc).Single()
        Dim cPlate As HostShape = cDoc.FindByName("Plate")
        ' A lambda, so each call re-reads the plate's children after every copy or move.
        Dim holes = Function() cPlate.Children.Where(Function(c) c.Name.StartsWith("Hole")).ToList()
        Assert.Single(holes())

        cDoc.SelectElements({cBolt})
        ' Copying 0.05 m along -x must add a second hole under the copy.
        Dim cCopy As HostShape = cBolt.TriballCopy({-0.05, 0, 0})
        Assert.Equal(2, holes().Count)
        ' Element 12 is the hole's global x, which is near -0.05 for the copy's hole.
        Assert.Contains(holes(), Function(h) Math.Abs(h.GlobalMatrix(12) + 0.05) < 0.000001)

        cDoc.SelectElements({cCopy})
        ' Moving the copy 0.02 m along y must take its hole along, not add a third.
        cCopy.TriballMove({0, 0.02, 0})
        Assert.Equal(2, holes().Count)
        ' Element 13 is the global y, which is now near 0.02.
        Assert.Contains(holes(), Function(h) Math.Abs(h.GlobalMatrix(13) - 0.02) < 0.000001)
    End Sub


    <Fact>
    Public Sub ASetScrewWithAThreadedHoleTapsThePlateUnderIt()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(2)
        Pick(dlg.ComboNormative, "ISO 4026")
        Pick(dlg.ComboMeasure, "M8")
        ' Option 1 for the set screw's hole gives a threaded hole in the plate.
        dlg.OptHoleScrewND1.Checked = True
        dlg.btnOk.PerformClick()

        Dim cHole As HostShape = cDoc.FindByName("Plate").Children.Single(Function(c) c.Name.StartsWith("Hole"))
        Assert.Equal("Hole M8x1.25", cHole.Name)
        ' Element 14 is the hole's global z: its origin is at 0.01 m.
        Assert.Equal(0.01, cHole.GlobalMatrix(14), 9)
    End Sub


    <Fact>
    Public Sub ASlottedSetScrewWithADogPointIsAsLongAsItsTableLength()
        ' A table for type 6 (slotted, dog point): size |d|l|dp|n|t|P|chamfer angle|dog length|part number data.
        Dim strNorme As String = Path.Combine(Path.GetTempPath(), "Part021Dog" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(strNorme & "Norme/UNI/ScrewsND")
        File.WriteAllLines(strNorme & "Norme/UNI/ScrewsND.ini", {"[6]", "Dog.dat|ISO 7435|Slotted set screws with long dog point|Fasteners.mat"})
        ' Row: d 6, l 20, dog length 3. The total length must be l, not l plus the dog.
        File.WriteAllLines(strNorme & "Norme/UNI/ScrewsND/Dog.dat", {"<UNIT> MM", "M6 |6|20|4|1|2|1|90|3|7435-06"})
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        ' Set after the drop and before the tab and type are picked. The ScrewsND list is then
        ' read from the temporary folder.
        CodeKey("").SetValue("NormeDir", strNorme)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(2)
        ' OptScrewND5 is type 6, the section written above.
        dlg.OptScrewND5.Checked = True
        Pick(dlg.ComboNormative, "ISO 7435")
        Pick(dlg.ComboMeasure, "M6")
        Pick(dlg.ComboLength, "20")
        dlg.btnOk.PerformClick()

        ' The shank and the dog point below it: together as long as the table's 20 mm.
        Dim cParts As List(Of HostShape) = Built(cDoc).Single().Descendants(False).ToList()
        ' Size(2) is the shape's height.
        Dim dHeight = Function(strName As String) cParts.Single(Function(c) c.Name = strName).Size(2)
        ' The shank plus the dog point (named "Head") must equal 20 mm.
        Assert.Equal(0.02, dHeight("Body") + dHeight("Head"), 9)
        Directory.Delete(strNorme, True)
    End Sub


    <Fact>
    Public Sub AnM10SocketScrewsCounterboreComesFromTheM10Row()
        ' In a scene in inches, as the table is looked up in its own unit (millimetres).
        Dim cDoc As HostDoc = OpenScene()
        cDoc.Units = "in"
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        dlg.TabTypes.SelectedTab = dlg.TabTypes.Tabs(1)
        Pick(dlg.ComboNormative, "ISO 4762")
        Pick(dlg.ComboMeasure, "M10")
        ' Option 2 for the first hole gives a counterbored hole, named "CBHole".
        dlg.OptFirstHole2.Checked = True
        dlg.btnOk.PerformClick()

        ' CDiameters.dat: the M10's 11 mm clearance row, 18 x 10.6 (not the first row's 6.5 x 3.4).
        Dim cVars As Object = cDoc.FindByName("Plate").Children.Single(Function(c) c.Name.StartsWith("CBHole")).Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
        Assert.Equal(18, CDbl(cVars.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 16).Value), 9)
        Assert.Equal(10.6, CDbl(cVars.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 17).Value), 9)
    End Sub


    <Fact>
    Public Sub ANamedSettingSavedFromTheDialogIsAppliedAndDeletedByName()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        Pick(dlg.ComboNormative, "ISO 4017")
        Pick(dlg.ComboMeasure, "M10")
        Pick(dlg.ComboLength, "40")
        ' The name prompt is confirmed with the name it proposes.
        Using tick As New Timer With {.Interval = 50}
            AddHandler tick.Tick, Sub()
                                      For Each f In Application.OpenForms.OfType(Of Holes.dlgSettingName)().ToList()
                                          CType(f.Controls.Find("btnOk", True)(0), Button).PerformClick()
                                      Next
                                  End Sub
            tick.Start()
            dlg.BtnSaveSettings.PerformClick()
        End Using
        ' The proposed name is norm, size "x" length: "ISO 4017 M10x40".
        Pick(dlg.ComboSettings, "ISO 4017 M10x40")

        ' The picks are changed first, so applying the setting must visibly restore all three.
        Pick(dlg.ComboNormative, "ISO 4014")
        Pick(dlg.ComboMeasure, "M6")
        dlg.btnApplySetting.PerformClick()
        Assert.Equal("ISO 4017", dlg.ComboNormative.Text)
        Assert.Equal("M10", dlg.ComboMeasure.Text)
        Assert.Equal("40", dlg.ComboLength.Text)

        ' Deletes the setting selected in ComboSettings. Dispose also clears the stored settings.
        dlg.btnDeleteSetting.PerformClick()
        Assert.Equal(-1, dlg.ComboSettings.FindStringExact("ISO 4017 M10x40"))
    End Sub


    <Fact>
    Public Sub AShankDraggedLongerTakesTheTablesLengthOnRegenerateAndTellsOfTheBasicMode()
        Dim cDoc As HostDoc = OpenScene()
        Dim cBolt As HostShape = DropBolt(cDoc, "M8", "50")
        Dim cBody As HostShape = cBolt.Children.Single(Function(c) c.Name = "Body")
        ' The body's height is the 50 mm shank before the drag.
        Assert.Equal(0.05, cBody.Size(2), 9)
        ' A drag is simulated by setting the body to 63 mm high.
        cBody.Size = {0.008, 0.008, 0.063}

        ' The licence stand-in refuses: the geometry follows, the basic-mode note is shown (and closed here).
        Dim lstShown As New List(Of String)
        ' The basic-mode note is modal, so a timer closes it and records each one seen.
        Using tick As New Timer With {.Interval = 50}
            AddHandler tick.Tick, Sub()
                                      For Each f In Application.OpenForms.OfType(Of Fasteners.dlgToolInBasicMode)().ToList()
                                          lstShown.Add(f.Name)
                                          f.Close()
                                      Next
                                  End Sub
            tick.Start()
            Program.Regenerate(cBolt)
        End Using

        ' Regenerate puts the shank on the table length 60 mm, not the dragged 63.
        Assert.Equal(0.06, cBody.Size(2), 9)
        ' The note must appear exactly once per regenerate.
        Assert.Single(lstShown)
    End Sub

End Class
