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

    ''' <summary>
    ''' Every call gets its own GUID folder, so Tee.ics ends up beside Valve.ics only because
    ''' WithLibrary writes it into Valve's directory.
    ''' </summary>
    Private Shared Function MakeFile(ByVal strName As String, ByVal strText As String) As String
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p014-" & Guid.NewGuid().ToString("N"), strName)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        File.WriteAllText(strFile, strText)
        Return strFile
    End Function

    ''' <summary>
    ''' The plate is 0.2 by 0.1 by 0.01 with its Top face at z 0.01 facing +z. strConnectors goes
    ''' inside the Plate element.
    ''' </summary>
    Private Shared Function OpenScene(ByVal cApp As HostApp, Optional ByVal strConnectors As String = "") As HostDoc
        Return cApp.OpenDoc(MakeFile("Base.ics", "<scene name=""Base"" units=""mm""><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<element id=""2"" kind=""part"" name=""Plate""><component type=""sizebox""><var id=""length"" value=""0.2"" /><var id=""width"" value=""0.1"" /><var id=""height"" value=""0.01"" /></component>" &
            "<face id=""11"" name=""Top"" geometry=""plane"" point=""0,0,0.01"" normal=""0,0,1"" />" & strConnectors & "</element></element></scene>"))
    End Function

    ''' <summary>Runs the action with the library folder (MelneToDir) at a folder Valves of two models; gives it Valve's path, then closes the dialogs left open.</summary>
    Private Shared Sub WithLibrary(ByVal act As Action(Of String))
        Dim strFile As String = MakeFile(Path.Combine("Valves", "Valve.ics"), "<scene name=""Valve"" units=""mm""><element id=""1"" kind=""part"" name=""Valve"" /></scene>")
        ' Tee.ics is written beside Valve.ics, so the Valves folder lists two models.
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(strFile), "Tee.ics"), "<scene name=""Tee"" units=""mm""><element id=""1"" kind=""part"" name=""Tee"" /></scene>")
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            ' GetValue returns Nothing when the value is absent; in that case Finally deletes the
            ' value instead of restoring it.
            Dim objOld As Object = k.GetValue("MelneToDir")
            ' The value is the parent of Valves with a trailing "/", so Valves appears as a child
            ' of the tree's first node.
            k.SetValue("MelneToDir", Path.GetDirectoryName(Path.GetDirectoryName(strFile)) & "/")
            Try
                act(strFile)
            Finally
                ' Dialogs are closed before the registry is restored, and both happen even when
                ' act throws.
                CloseDialogs()
                ' DeleteValue with False does not throw when the value is already gone.
                If objOld Is Nothing Then k.DeleteValue("MelneToDir", False) Else k.SetValue("MelneToDir", objOld)
            End Try
        End Using
    End Sub

    ''' <summary>The user's pick in the open dialog: the folder Valves in the folder tree, then the list of its models opened.</summary>
    Private Shared Function OpenValves() As IPROInsert.dlgInsert
        ' Single throws unless exactly one dlgInsert is open, so the caller must have opened
        ' exactly one dialog.
        Dim dlg As IPROInsert.dlgInsert = Application.OpenForms.OfType(Of IPROInsert.dlgInsert)().Single()
        dlg.DropBtnFolders.DropDown()
        ' Selecting the Valves node is what fills the model list that the next drop-down shows.
        dlg.TreeFolders.Nodes(0).Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().Single(Function(n) n.Text = "Valves").Selected = True
        dlg.dropBtnModels.DropDown()
        Return dlg
    End Function

    ''' <summary>Valve double-clicked in the list of the folder Valves.</summary>
    Private Shared Function PickValve() As IPROInsert.dlgInsert
        Dim dlg As IPROInsert.dlgInsert = OpenValves()
        dlg.UltraListViewModels.Items.Cast(Of Infragistics.Win.UltraWinListView.UltraListViewItem)().Single(Function(i) i.Text = "Valve").Activate()
        ' Invokes the protected ListView.OnItemActivate through reflection to raise ItemActivate
        ' as a double-click would. Invoke requires the list to be a ListView.
        GetType(ListView).GetMethod("OnItemActivate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg.UltraListViewModels, {EventArgs.Empty})
        Return dlg
    End Function

    Private Shared Function InsertOf(ByVal objHook As Object) As IPROInsert.IPROInsert
        Dim cInsert As New IPROInsert.IPROInsert
        ' Gives the insert object, through its private m_cIZBase field, the same host application
        ' as the drop. The property chain on objHook is resolved at run time.
        GetType(IPROInsert.IPROInsert).GetField("m_cIZBase", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cInsert, objHook.application.ZIronCADApp)
        Return cInsert
    End Function

    Private Shared Sub CloseDialogs()
        ' ToList copies the forms first, because disposing a form removes it from OpenForms while
        ' the loop is running.
        For Each f In Application.OpenForms.OfType(Of IPROInsert.dlgInsert)().ToList()
            f.Dispose()
        Next
    End Sub

    Private Shared Function NameVariable(ByVal objShape As Object) As Object
        ' Items are counted from 1, and Item(1) is the shape's first variable component; the call
        ' returns its name variable's Value.
        Return objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 2).Value
    End Function

    <Fact>
    Public Sub AModelPickedInTheCatalogueDialogMakesAnEntryHoldingItsPath()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp)
        ' No face is given for this drop; the dialog opened on it makes a catalogue entry rather
        ' than an insert.
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate")
        WithLibrary(Sub(strFile)
                        InsertOf(objHook).ShowCatalogEntryDialog(objHook)
                        PickValve().btnOk.PerformClick()

                        Dim cEntry = Assert.Single(cApp.Main.CatalogEntries)
                        Assert.Equal(strFile, NameVariable(cEntry.Item))
                        ' The entry is named after the folder, while its name variable holds the
                        ' model's full path.
                        Assert.Equal("Valves", cEntry.Name)
                        ' No temporary shape named "TEMP-Shape" remains in the scene after the
                        ' entry is made.
                        Assert.Null(cDoc.FindByName("TEMP-Shape"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub AModelPickedInTheInsertDialogIsInsertedOnTheFaceWithItsPath()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp)
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        Dim cInsert As IPROInsert.IPROInsert = InsertOf(objHook)
        WithLibrary(Sub(strFile)
                        cInsert.ShowInsertDialog(objHook)
                        PickValve().btnOk.PerformClick()

                        Dim objShape As Object = cDoc.FindById(cInsert.IZElement.Id)
                        Assert.Equal("Valve", objShape.Name)
                        Assert.Equal(strFile, NameVariable(objShape))
                        ' Index 14 of the 16-value matrix is z, as the connector matrices further
                        ' down show (…, 0.02, 0, 0.01, 1). A value of 0.01 puts the model on the
                        ' Top face.
                        Assert.Equal(0.01, CType(objShape, HostShape).PositionMatrix(14), 6)
                        ' The insert gives the host its prompts back.
                        Assert.False(cApp.Main.SilentMode)
                    End Sub)
    End Sub

    <Fact>
    Public Sub AModelClickedInTheListIsTheOneInsertedAndTheListOpensAgain()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp)
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
        Dim cInsert As IPROInsert.IPROInsert = InsertOf(objHook)
        WithLibrary(Sub(strFile)
                        cInsert.ShowInsertDialog(objHook)
                        Dim dlg As IPROInsert.dlgInsert = OpenValves()
                        ' Not the first model, which the folder's pick chose.
                        Dim cItem = dlg.UltraListViewModels.Items(1)
                        cItem.Activate()
                        ' Activating an item closes the model list, and the list can be dropped
                        ' down again.
                        Assert.False(dlg.dropBtnModels.IsDroppedDown)
                        dlg.dropBtnModels.DropDown()
                        Assert.True(dlg.dropBtnModels.IsDroppedDown)
                        dlg.dropBtnModels.CloseUp()
                        dlg.btnOk.PerformClick()

                        ' The inserted shape takes the clicked item's name, not that of the first
                        ' model.
                        Assert.Equal(cItem.Text, CType(cDoc.FindById(cInsert.IZElement.Id), HostShape).Name)
                    End Sub)
    End Sub

    <Fact>
    Public Sub TheInsertDialogOpensAgainOnTheModelLastChosen()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp)
        WithLibrary(Sub(strFile)
                        ' Both drops happen inside WithLibrary, so the second dialog sees the same
                        ' library and the model chosen first.
                        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top")
                        InsertOf(objHook).ShowInsertDialog(objHook)
                        PickValve().btnOk.PerformClick()
                        ' The next drop's dialog starts on Valve: OK alone inserts it.
                        objHook = HostHook.Drop(cDoc, "Plate", face:="Top")
                        Dim cInsert As IPROInsert.IPROInsert = InsertOf(objHook)
                        cInsert.ShowInsertDialog(objHook)
                        Application.OpenForms.OfType(Of IPROInsert.dlgInsert)().Single().btnOk.PerformClick()

                        Assert.Equal(strFile, NameVariable(cDoc.FindById(cInsert.IZElement.Id)))
                    End Sub)
    End Sub

    <Fact>
    Public Sub AnInsertedModelSnapsOntoTheConnectorNearestTheDrop()
        Dim cApp As New HostApp(True)
        ' Two matching connectors on the Top face at x 0.02 and x 0.18.
        Dim cDoc As HostDoc = OpenScene(cApp, "<connector id=""1"" name=""Pin_M"" matrix=""1,0,0,0,0,1,0,0,0,0,1,0,0.02,0,0.01,1"" />" &
                                              "<connector id=""2"" name=""Pin_M"" matrix=""1,0,0,0,0,1,0,0,0,0,1,0,0.18,0,0.01,1"" />")
        ' The drop point equals the first connector's position, so that connector is the nearest.
        Dim objHook As Object = HostHook.Drop(cDoc, "Plate", face:="Top", point:={0.02, 0, 0.01})
        Dim cInsert As IPROInsert.IPROInsert = InsertOf(objHook)
        WithLibrary(Sub(strFile)
                        ' Valve is rewritten with a Pin_F connector before the dialog lists the
                        ' folder.
                        File.WriteAllText(strFile, "<scene name=""Valve"" units=""mm""><element id=""1"" kind=""part"" name=""Valve""><connector id=""1"" name=""Pin_F"" /></element></scene>")
                        cInsert.ShowInsertDialog(objHook)
                        PickValve().btnOk.PerformClick()

                        ' Index 12 is x; a value of 0.02 means the model snapped to the near
                        ' connector and not to the one at 0.18.
                        Assert.Equal(0.02, CType(cDoc.FindById(cInsert.IZElement.Id), HostShape).PositionMatrix(12), 6)
                    End Sub)
    End Sub

End Class
