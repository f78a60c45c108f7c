Imports System.IO
Imports System.Reflection
Imports ICStandIn
Imports Xunit

''' <summary>
''' 014 insert: library scenes inserted into the scene or kept as catalogue entries. The drops'
''' licence check refuses (the stand-in), so the tries start right behind it with the application
''' the drop keeps.
''' </summary>
Public Class Part014Tests

    Private Shared Function MakeFile(ByVal strName As String, ByVal strText As String) As String
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p014-" & Guid.NewGuid().ToString("N"), strName)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        File.WriteAllText(strFile, strText)
        Return strFile
    End Function

    Private Shared Function OpenScene(ByVal cApp As HostApp) As HostDoc
        Return cApp.OpenDoc(MakeFile("Base.ics", "<scene name=""Base"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<element id=""2"" kind=""part"" name=""Plate""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
            "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" /></element></element></scene>"))
    End Function

    Private Shared Function LibraryPart() As String
        Return MakeFile("Valve.ics", "<scene name=""Valve"" units=""mm""><element id=""1"" kind=""part"" name=""Valve"" /></scene>")
    End Function

    Private Shared Function InsertOf(ByVal objHook As Object) As IPROInsert.IPROInsert
        Dim cInsert As New IPROInsert.IPROInsert
        GetType(IPROInsert.IPROInsert).GetField("m_cIZBase", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cInsert, objHook.application.ZIronCADApp)
        Return cInsert
    End Function

    Private Shared Sub CloseDialogs()
        For Each f In Application.OpenForms.OfType(Of IPROInsert.dlgInsert)().ToList()
            f.Dispose()
        Next
    End Sub

    Private Shared Function NameVariable(ByVal objShape As Object) As Object
        Return objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 2).Value
    End Function

    <Fact>
    Public Sub ACatalogueEntryHoldsAProxyOfTheLibraryFile()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp)
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate")
        Dim cInsert As IPROInsert.IPROInsert = InsertOf(objHook)
        Dim strFile As String = LibraryPart()
        Try
            cInsert.ShowCatalogEntryDialog(objHook)
            Assert.Single(Application.OpenForms.OfType(Of IPROInsert.dlgInsert)())

            cInsert.CreateCatalogEntry(strFile)

            Dim cEntry = Assert.Single(cApp.Main.CatalogEntries)
            Assert.Equal(strFile, NameVariable(cEntry.Item))
            Assert.Null(cDoc.FindByName("TEMP-Shape"))
        Finally
            CloseDialogs()
        End Try
    End Sub

    <Fact>
    Public Sub InsertingPlacesTheLibraryFileInTheSceneWithItsPath()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp)
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        Dim cInsert As IPROInsert.IPROInsert = InsertOf(objHook)
        Dim strFile As String = LibraryPart()
        Try
            cInsert.ShowInsertDialog(objHook)

            Dim cElement As interop.ICApiIronCAD.IZElement = cInsert.InsertElement(strFile, False)

            Assert.NotNull(cElement)
            Dim objShape As Object = cDoc.FindById(cElement.Id)
            Assert.Equal(strFile, NameVariable(objShape))
        Finally
            CloseDialogs()
        End Try
    End Sub

End Class
