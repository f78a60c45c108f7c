Imports System.IO
Imports ICStandIn
Imports Xunit

''' <summary>
''' 027 revision manager. The drop's licence check refuses (the stand-in), so the window is opened
''' right behind it; the modal revision dialog is filled and confirmed by a timer, as a user would.
''' </summary>
Public Class Part027Tests

    ''' <summary>
    ''' The scene is written to a temp file whose name carries a GUID in "N" form (32 hex digits, no
    ''' hyphens), so concurrent runs never share a file. It holds one assembly around the part
    ''' "Bracket", element id 2, and its selection lists that id.
    ''' </summary>
    Private Shared Function OpenScene(ByVal cApp As HostApp) As HostDoc
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "p027-" & Guid.NewGuid().ToString("N") & ".ics")
        File.WriteAllText(strFile, "<scene name=""Rev"" units=""mm""><selection ids=""2"" /><element id=""1"" kind=""assembly"" name=""Assembly1"">" &
            "<element id=""2"" kind=""part"" name=""Bracket""><component type=""sizebox""><var id=""length"" value=""0.1"" /><var id=""width"" value=""0.05"" /><var id=""height"" value=""0.01"" /></component></element></element></scene>")
        Dim cDoc As HostDoc = cApp.OpenDoc(strFile)
        ' The file is deleted as soon as OpenDoc returns, so the test relies on OpenDoc having
        ' read the whole scene by then.
        File.Delete(strFile)
        Return cDoc
    End Function

    ''' <summary>Clicks a button of the manager while a timer answers the revision dialog.</summary>
    Private Shared Sub ClickAnswering(ByVal btn As Button, ByVal strDescr As String)
        ' PerformClick on a button that shows a modal dialog does not return until that dialog
        ' closes. A WinForms timer still ticks inside the modal message loop, so it is what finds
        ' and confirms the dialog. The Using block disposes the timer once the click has returned.
        Using tick As New Timer With {.Interval = 50}
            AddHandler tick.Tick, Sub()
                                      ' OpenForms is copied with ToList because confirming the
                                      ' dialog closes it, and that changes the collection being
                                      ' walked.
                                      For Each f In Application.OpenForms.OfType(Of IPRORevisionMgr.dlgNewRevision)().ToList()
                                          ' Stopping before answering keeps ticks that arrive
                                          ' while the OK click is handled from answering again.
                                          tick.Stop()
                                          f.txtDescr.Text = strDescr
                                          f.btnOk.PerformClick()
                                      Next
                                  End Sub
            tick.Start()
            ' This returns only after the timer has confirmed the dialog, so the caller's asserts
            ' see the added or edited revision.
            btn.PerformClick()
        End Using
    End Sub

    Private Shared Function CustomValue(ByVal cDoc As HostDoc, ByVal strName As String) As Object
        ' FirstOrDefault gives Nothing when no custom property has the name, and the next line
        ' turns that into a Nothing value instead of an exception.
        Dim p = cDoc.FindByName("Bracket").CustomProps.FirstOrDefault(Function(c) c.Name = strName)
        Return If(p Is Nothing, Nothing, p.Value)
    End Function

    <Fact>
    Public Sub RevisionsAddedInTheManagerArePublishedAsCustomProperties()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp)
        Dim objHook As Object = HostHook.Drop(cDoc, "Bracket")
        ' SaveSetting writes under the current user's VB and VBA program settings. Both values are
        ' pinned to 0 so settings left by earlier runs cannot change the naming or the column
        ' layout that the asserts below expect.
        SaveSetting("IronPROXT-RevisionMgr", "Setting", "RevisionCountMode", 0)
        SaveSetting("IronPROXT-RevisionMgr", "Setting", "TabOrder", 0)

        ' The manager is shown without blocking: the next line already finds it among the open
        ' forms.
        Call New IPRORevisionMgr.IPRORevisionMgr().OpenRevisionDialog(objHook.application, objHook.application.ZIronCADApp)
        ' Single fails if a manager from another test is still open, which is why the Finally
        ' block closes this one.
        Dim dlg = Application.OpenForms.OfType(Of IPRORevisionMgr.dlgMainRevisionMgr)().Single()
        Try
            Assert.Equal("Bracket", dlg.lblElement.Text)
            ClickAnswering(dlg.btnAdd, "First issue")
            ClickAnswering(dlg.btnAdd, "Holes moved")

            ' Two adds give A, then B, and the published custom properties follow the latest one:
            ' Revision "B" with the description "Holes moved".
            Assert.Equal({"A", "B"}, dlg.ListRevisions.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
            Assert.Equal("B", CustomValue(cDoc, "Revision"))
            Assert.Equal("Holes moved", CustomValue(cDoc, "Revision description"))

            ' Edit acts on the selected row, here the first (A); its description is read from
            ' sub-item 3.
            dlg.ListRevisions.Items(0).Selected = True
            ClickAnswering(dlg.btnEdit, "Released")
            Assert.Equal("Released", dlg.ListRevisions.Items(0).SubItems(3).Text)
        Finally
            dlg.Close()
        End Try
        Assert.Empty(Application.OpenForms.OfType(Of IPRORevisionMgr.dlgMainRevisionMgr)())
    End Sub

    <Fact>
    Public Sub RevisionLettersRunFromAToZThenAAToAZThenBA()
        Dim cApp As New HostApp(True)
        Dim cDoc As HostDoc = OpenScene(cApp)
        Dim cMgr As New IPRORevisionMgr.IPRORevisionMgr
        ' GetNextRevisionName works from the revisions already stored on the element, so each name
        ' must be added before the next one is asked for.
        cMgr.Element = CType(cDoc.FindByName("Bracket"), Object)
        Dim names As New List(Of String)
        ' With 53 names, indexes 0 to 25 are A to Z, 26 to 51 are AA to AZ, and 52 is BA. For
        ' example, index 26 is the 27th name, AA.
        For i As Integer = 1 To 53
            names.Add(cMgr.GetNextRevisionName())
            cMgr.AddNewRevision(names.Last(), "", "", "", Now, Nothing)
        Next
        Assert.Equal("Z", names(25))
        Assert.Equal("AA", names(26))
        Assert.Equal("AZ", names(51))
        Assert.Equal("BA", names(52))
        Assert.Equal(53, names.Distinct().Count())

        cMgr.RemoveAllRevision(False)
        Assert.Empty(cMgr.GetRevisions())
    End Sub

End Class
