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

    Private ReadOnly m_saved As New List(Of Action)

    Public Sub New()
        Dim fam() As String = {"Bolts", "Screws", "ScrewsND", "Washers", "Nuts"}
        Dim lst As New List(Of String())
        lst.AddRange({({"", "NormeDir", RepoRoot & "/DataFiles/"}), ({"", "PrefsDir", RepoRoot & "/Prefs"}),
                      ({"", "MaterialDir", RepoRoot & "/DataFiles/Materials/"}),
                      ({"Fasteners\\", "Norme#0", "UNI"}), ({"Fasteners\\", "Norme Dir#0", "Norme\UNI\"})})
        For i As Integer = 0 To fam.Length - 1
            lst.Add({"Fasteners\\", "Data#" & i, fam(i) & "\"})
            lst.Add({"Fasteners\\", "File INI#" & i, fam(i) & ".ini"})
        Next
        For Each kv In lst
            Dim strSub As String = kv(0), strName As String = kv(1)
            Dim strOld As Object = CodeKey(strSub).GetValue(strName)
            CodeKey(strSub).SetValue(strName, kv(2))
            m_saved.Add(Sub()
                            If strOld Is Nothing Then CodeKey(strSub).DeleteValue(strName, False) Else CodeKey(strSub).SetValue(strName, strOld)
                        End Sub)
        Next
        ClearSettings()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of Fasteners.dlgFasteners)().ToList()
            f.Dispose()
        Next
        For i As Integer = m_saved.Count - 1 To 0 Step -1
            m_saved(i)()
        Next
        ClearSettings()
    End Sub

    Private Shared Sub ClearSettings()
        Try
            DeleteSetting("IronPROXT-Fasteners")
        Catch
        End Try
    End Sub

    ''' <summary>The suite's keys as the part's code names them (Mono keeps a key opened under another spelling apart).</summary>
    Private Shared Function CodeKey(ByVal strSub As String) As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\" & strSub)
    End Function

    Private Shared Function OpenScene() As HostDoc
        Return New HostApp(True).OpenDoc(Path.Combine(RepoRoot, "stubs", "IronCAD", "Scene.ics"))
    End Function

    ''' <summary>A drop on the plate's top face, right behind the licence check.</summary>
    Private Shared Function DropOnPlate(ByVal cDoc As HostDoc) As Fasteners.dlgFasteners
        Return New Fasteners.Placement().PlaceAndShowDialog(HostHook.Drop(cDoc, "Plate", face:="Top"), True)
    End Function

    ''' <summary>The fasteners built: the elements the fastener classes bound their behaviour to.</summary>
    Private Shared Function Built(ByVal cDoc As HostDoc) As List(Of HostShape)
        Return cDoc.AllElements().Where(Function(s) If(s.Behaviour, "") <> "").ToList()
    End Function

    Private Shared Function Prop(ByVal cShape As HostShape, ByVal strName As String) As String
        Dim p = cShape.CustomProps.FirstOrDefault(Function(c) c.Name = strName)
        Return If(p Is Nothing, Nothing, CStr(p.Value))
    End Function

    ''' <summary>Picks the item whose text is given (NormativeData shows its norm name).</summary>
    Private Shared Sub Pick(ByVal cCombo As ComboBox, ByVal strText As String)
        Dim i As Integer = cCombo.FindStringExact(strText)
        Assert.True(i >= 0, strText & " not in " & cCombo.Name)
        cCombo.SelectedIndex = i
    End Sub

    <Fact>
    Public Sub ABoltDroppedOnThePlateIsBuiltFromTheChosenTableRowWithItsBOMData()
        Dim cDoc As HostDoc = OpenScene()
        Dim dlg As Fasteners.dlgFasteners = DropOnPlate(cDoc)
        Assert.Equal(0, dlg.TabTypes.SelectedTab.Index)
        Pick(dlg.ComboNormative, "ISO 4014")
        Pick(dlg.ComboMeasure, "M8")
        Pick(dlg.ComboLength, "50")
        Pick(dlg.ComboMaterial, "8.8")

        dlg.btnOk.PerformClick()

        Dim cBolt As HostShape = Built(cDoc).Single()
        Assert.Equal("ISO 4014-M8x50-8.8", cBolt.BOMPartNumber)
        Assert.Equal("Hexagon head bolt ISO 4014 M8x50 8.8", cBolt.BOMDescription)
        Assert.Equal("Zinc plated", Prop(cBolt, "Finish"))
    End Sub

End Class
