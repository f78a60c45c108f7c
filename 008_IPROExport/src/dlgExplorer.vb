Public Class dlgExplorer
#Region "VARIABLES"
    ''' <summary>
    ''' Host application object, set through IronCADApp before the form is shown. When it is
    ''' Nothing, the dialog shows no preview, does not launch the exporter and saves no settings on
    ''' close.
    ''' </summary>
    Private m_cIronCADApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Created in Load; runs the recursive *.ics search off the UI thread. Its IsBusy state gates
    ''' the stop button and the Escape confirmation.
    ''' </summary>
    Private m_cBackgroundFinder As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Set through OpenForSelection. It lets the dialog stay open without an application object,
    ''' and Export then only writes the log and closes.
    ''' </summary>
    Private m_CalledToSelectFiles As Boolean
#End Region
    ' Used by File Selection Dialogs:
    Private Declare Function WNetGetConnection Lib "mpr.dll" Alias _
        "WNetGetConnectionA" (ByVal lpszLocalName As String, ByVal _
        lpszRemoteName As String, ByRef cbRemoteName As Int32) As Int32
#Region "CONSTRUCTOR"
    Public Sub New()

        ' setActiveLanguage runs before InitializeComponent, so whatever it selects is already in
        ' effect when the designer code creates the controls.
        setActiveLanguage()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

    ''' <summary>
    ''' Joins the current culture's short date and short time patterns with a space, for example
    ''' "M/d/yyyy h:mm tt" under en-US. It is used as the Format of the last-modified column.
    ''' </summary>
    Private Shared ReadOnly Property DateFormat() As String
        Get
            Return String.Format("{0} {1}", System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern, System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)
        End Get
    End Property

    ''' <summary>
    ''' Custom numeric format for the size column, whose values are whole kilobytes. 1234 shows as
    ''' "1,234 KB", and 0 shows as "0 KB" because of the trailing 0 placeholder. The group separator
    ''' follows the current culture.
    ''' </summary>
    Private Shared ReadOnly Property FileSizeFormat() As String
        Get
            Return "#,###,##0 KB"
        End Get
    End Property

    ''' <summary>
    ''' Write-only; it must be assigned before the form loads, because Load and PopulateTreeFolder
    ''' read it once to decide whether to stay open and whether to add the working-folder root.
    ''' </summary>
    Public WriteOnly Property IronCADApp() As interop.ICApiIronCAD.IZBaseApp
        Set(ByVal value As interop.ICApiIronCAD.IZBaseApp)
            m_cIronCADApp = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only. When True the dialog stays open even without an application object, and Export
    ''' then closes the form after writing the log instead of starting the exporter.
    ''' </summary>
    Public WriteOnly Property OpenForSelection() As Boolean
        Set(ByVal value As Boolean)
            m_CalledToSelectFiles = value
        End Set
    End Property

#Region "INIT UI"
    ''' <summary>
    ''' Runs once per dialog: restores bounds, builds the image lists and list columns, wires the
    ''' worker and fills the tree. The tree is built only here, so later favourite changes live in
    ''' memory until FormClosed saves them.
    ''' </summary>
    Private Sub dlgExplorer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form closes only when there is no application object and it was not opened for
        ' selection. Closing inside Load ends the form before it is ever shown.
        If m_cIronCADApp Is Nothing And m_CalledToSelectFiles = False Then
            Me.WindowState = FormWindowState.Minimized
            Me.Close()
            Exit Sub
        End If
        ' Bounds are kept in the per-user Visual Basic settings store under this application and
        ' section name. Each read defaults to the current designer value, and Val turns a
        ' non-numeric string into 0.
        Me.Top = Val(GetSetting("IronPROXT-IPROExport", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-IPROExport", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-IPROExport", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-IPROExport", "Dialog", "Height", Me.Height))
        ' The position is clamped to the area of all screens. A saved Left beyond the right edge
        ' of every screen becomes half the primary screen width. A window saved on a monitor to
        ' the right of the primary screen stays there.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        ' Top follows the same rule: a value below the bottom of the combined screens becomes half
        ' the primary screen height.
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        ' A Left or Top beyond the virtual screen's origin is pulled back to it. When a monitor
        ' sits left of the primary one, X is negative, so negative coordinates are kept.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        'populate listview 
        ImageListListView.Images.Clear()
        ' List view image positions are 0 for a folder and 1 and 2 for the two scene-file icons.
        ' The item builders set Appearance.Image by these positions, so the order of these Add
        ' calls must not change.
        ImageListListView.Images.Add("0", My.Resources.Folder)
        ImageListListView.Images.Add("1", My.Resources.ICS)
        ImageListListView.Images.Add("2", My.Resources.ICD)

        ' Tree image positions used as integers elsewhere: 0 fixed drive, 1 network drive, 2
        ' unreachable network drive, 3 and 4 closed and open folder, 5 unreadable folder, 6
        ' recent-files folder, 7 working-folder root, 8 favourites root, 9 favourite folder, 10
        ' unavailable favourite, 12 scene file, 13 chronology root.
        ImageListTree.Images.Clear()
        ImageListTree.Images.Add("0", My.Resources.HD)
        ImageListTree.Images.Add("1", My.Resources.NETHD)
        ImageListTree.Images.Add("2", My.Resources.NETHDErr)
        ImageListTree.Images.Add("3", My.Resources.Folder)
        ImageListTree.Images.Add("4", My.Resources.FolderOpen)
        ImageListTree.Images.Add("5", My.Resources.FolderErr)
        ImageListTree.Images.Add("6", My.Resources.FolderChrono)
        ImageListTree.Images.Add("7", My.Resources.ICS)
        ImageListTree.Images.Add("8", My.Resources.Fav)
        ImageListTree.Images.Add("9", My.Resources.FolderFav)
        ImageListTree.Images.Add("10", My.Resources.FavErr)
        ImageListTree.Images.Add("11", My.Resources.ICD)
        ImageListTree.Images.Add("12", My.Resources.ICS)
        ImageListTree.Images.Add("13", My.Resources.Chrono)
        ImageListTree.Images.Add("14", My.Resources.Home)

        ' The columns are rebuilt from scratch. The order they are added below (size, type, date,
        ' folder) gives SubItems indexes 0 to 3, which every item builder fills.
        lvwFiles.SubItemColumns.Clear()

        Dim oSubitemColumns As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = Nothing

        lvwFiles.MainColumn.Text = My.Resources.SN_FILENAME
        lvwFiles.ViewSettingsDetails.SubItemColumnsVisibleByDefault = True
        lvwFiles.ItemSettings.SubItemsVisibleInToolTipByDefault = True
        lvwFiles.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        lvwFiles.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Extended

        ' Holds whole kilobytes computed with Math.Ceiling; the column is right-aligned and
        ' formatted with FileSizeFormat.
        oSubitemColumns = lvwFiles.SubItemColumns.Add(My.Resources.SN_FILESIZE)
        oSubitemColumns.DataType = GetType(Long)
        oSubitemColumns.Format = FileSizeFormat
        oSubitemColumns.SubItemAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        oSubitemColumns = lvwFiles.SubItemColumns.Add(My.Resources.SN_FILETYPE)
        oSubitemColumns.DataType = GetType(String)

        oSubitemColumns = lvwFiles.SubItemColumns.Add(My.Resources.SN_LASTDATE)
        oSubitemColumns.Text = My.Resources.SN_LASTDATE
        oSubitemColumns.DataType = GetType(Date)
        oSubitemColumns.Format = DateFormat

        oSubitemColumns = lvwFiles.SubItemColumns.Add(My.Resources.SN_FOLDER)
        oSubitemColumns.DataType = GetType(String)
        oSubitemColumns.Width = 400
        lvwFiles.ShowGroups = False
        lvwFiles.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        ' Every column, the main one and each sub-item column, gets its own
        ' FileSystemSortComparer. Sorting by any header then keeps folders ahead of files and
        ' empty cells first.
        lvwFiles.MainColumn.SortComparer = New FileSystemSortComparer(lvwFiles.MainColumn)

        For iIndex As Integer = 0 To lvwFiles.SubItemColumns.Count - 1
            Dim subItemColumn As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = lvwFiles.SubItemColumns(iIndex)
            subItemColumn.SortComparer = New FileSystemSortComparer(subItemColumn)
        Next iIndex

        ' Initialize DataGridView for File's properties
        InitGridProperties()

        ' ONLY the first time populate the tree 
        ' and initialize Favourite files
        '
        m_cBackgroundFinder = New System.ComponentModel.BackgroundWorker
        ' Progress reports carry the found files, not a percentage. Cancellation is requested by
        ' the stop button or by Escape and checked in getICSFIles.
        m_cBackgroundFinder.WorkerReportsProgress = True
        m_cBackgroundFinder.WorkerSupportsCancellation = True
        AddHandler m_cBackgroundFinder.DoWork, AddressOf backgroundFinder_DoWork
        AddHandler m_cBackgroundFinder.ProgressChanged, AddressOf backgroundFinder_ProgressChanged
        AddHandler m_cBackgroundFinder.RunWorkerCompleted, AddressOf backgroundFinder_RunWorkerCompleted

        ' Builds the tree roots. It must run after the image lists are filled, because nodes refer
        ' to images by index.
        PopulateTreeFolder()
    End Sub
    ' Background directory find file to populate listview
    '
    Public Sub backgroundFinder_DoWork(ByVal sender As Object, _
                                       ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Do not access the form's BackgroundWorker reference directly.
        ' Instead, use the reference provided by the sender parameter.
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

        ' Extract the argument.
        Dim arg As Infragistics.Win.UltraWinTree.SelectedNodesCollection = CType(e.Argument, Infragistics.Win.UltraWinTree.SelectedNodesCollection)

        Dim nods As Infragistics.Win.UltraWinTree.UltraTreeNode

        ' Walks each selected tree node. A node tagged with a FileInfo reports that one file, and
        ' a DirectoryInfo is searched recursively. An exception that escapes getICSFIles ends the
        ' run and reaches RunWorkerCompleted as e.Error.
        For Each nods In TreeFolders.SelectedNodes
            Application.DoEvents()
            getICSFIles(nods.Tag, bw, e)
        Next
        ' RunWorkerCompleted does not read Result; it decides from Cancelled, Error and the list's
        ' item count.
        e.Result = True
    End Sub
    ' iterate other IronCAD files *.ics and folder in passed directory cPathFileInfo
    ' each files communicated with ProgressChanged
    '
    Private Function getICSFIles(ByVal cPathFileInfo As Object, _
                                  ByVal worker As System.ComponentModel.BackgroundWorker, _
                                  ByVal e As System.ComponentModel.DoWorkEventArgs) As Integer
        ' A node whose Tag is Nothing, such as the Chronology root, adds nothing. Every path
        ' returns 0.
        If cPathFileInfo Is Nothing Then Exit Function

        ' Cancellation is checked at the start of every call, so after CancelAsync each remaining
        ' recursive call returns at once without reporting. Setting e.Cancel makes
        ' RunWorkerCompleted see Cancelled.
        If worker.CancellationPending Then
            e.Cancel = True
        Else
            ' Chooses the branch by the runtime type name of the tag, so only an exact FileInfo
            ' goes here; any other tag is cast to DirectoryInfo.
            If TypeName(cPathFileInfo) = "FileInfo" Then
                ' In this case just one file must be reported
                Dim aFileInfo(0) As System.IO.FileInfo
                Dim pFileInfo As System.IO.FileInfo
                pFileInfo = cPathFileInfo
                aFileInfo(0) = pFileInfo
                ' The file count doubles as the progress value. ProgressChanged treats a positive
                ' value as "has files" and reads the array from UserState.
                worker.ReportProgress(aFileInfo.Length, aFileInfo)
            Else
                Dim directoryInfo As System.IO.DirectoryInfo = CType(cPathFileInfo, System.IO.DirectoryInfo)
                Dim subdirectories As System.IO.DirectoryInfo() = Nothing
                ' Get the subdirectories directly contained in this directory.
                ' If any directories were found, recurse into them.
                Try
                    ' Subfolders are searched before this folder's own files, so results arrive
                    ' depth-first: a folder's files are reported after those of all its
                    ' descendants.
                    subdirectories = directoryInfo.GetDirectories
                    If Not (subdirectories Is Nothing) Then
                        For Each item As System.IO.DirectoryInfo In subdirectories
                            ' A subfolder that cannot be read is skipped; its siblings are still searched.
                            Try
                                getICSFIles(item, worker, e)
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                Catch ex As Exception
                End Try
                Dim aFileInfo() As System.IO.FileInfo
                ' GetFiles is outside the Try. Inside the recursion, the Try around each subfolder
                ' swallows a failure here; for a top-level selected node, the error ends the whole
                ' run. Empty arrays are still reported, and ProgressChanged ignores them.
                aFileInfo = directoryInfo.GetFiles("*.ics")
                If Not (aFileInfo Is Nothing) Then
                    worker.ReportProgress(aFileInfo.Length, aFileInfo)
                End If
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Runs on the UI thread for each batch reported by getICSFIles and appends one list item per
    ''' file.
    ''' </summary>
    Public Sub backgroundFinder_ProgressChanged(ByVal sender As Object, _
                                                ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim nIndex As Integer
        ' The bar only shows activity: it moves one step per batch and wraps back to 1 at Maximum,
        ' because the total number of batches is unknown.
        If tsProgressBar.Value < tsProgressBar.Maximum Then
            tsProgressBar.Value += 1
        Else
            tsProgressBar.Value = 1
        End If
        ' ProgressPercentage carries the batch size, so an empty folder's batch of 0 adds nothing.
        If e.ProgressPercentage > 0 Then
            Dim aFileInfo() As System.IO.FileInfo = CType(e.UserState, System.IO.FileInfo())
            If Not (aFileInfo Is Nothing) Then
                Dim appendItems(aFileInfo.Length - 1) As Infragistics.Win.UltraWinListView.UltraListViewItem
                For nIndex = 0 To aFileInfo.Length - 1
                    Dim oFileInfo As System.IO.FileInfo = aFileInfo(nIndex)
                    ' Indexes 0 to 3 are filled below, in the column order set in Load: size,
                    ' type, date, folder.
                    Dim subItems(lvwFiles.SubItemColumns.Count) As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                    For lnI As Integer = 0 To subItems.Length - 1
                        subItems(lnI) = New Infragistics.Win.UltraWinListView.UltraListViewSubItem
                    Next
                    ' Rounds up to whole kilobytes: 1500 bytes gives 1500/1024 = 1.46, shown as 2
                    ' KB, while an empty file shows 0 KB.
                    subItems(0).Value = Math.Ceiling(oFileInfo.Length / 1024)
                    subItems(1).Value = "IronCAD Scene"
                    subItems(2).Value = oFileInfo.LastWriteTime
                    subItems(3).Value = oFileInfo.DirectoryName
                    Dim listViewItem As New Infragistics.Win.UltraWinListView.UltraListViewItem(oFileInfo.Name, subItems)
                    listViewItem.Tag = oFileInfo
                    ' The key is the full path, and btnExport writes each item's key to the log
                    ' and to the command row.
                    listViewItem.Key = oFileInfo.FullName
                    listViewItem.Appearance.Image = 1
                    appendItems(nIndex) = listViewItem
                Next
                lvwFiles.Items.AddRange(appendItems)
                ' Shows the running total of list items, including items listed before this search
                ' began.
                tLblCountIcd.Text = lvwFiles.Items.Count
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after the search ends, whether it finished, was cancelled or failed.
    ''' </summary>
    Public Sub backgroundFinder_RunWorkerCompleted(ByVal sender As Object, _
                                                   ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If e.Cancelled = True Then

        ElseIf Not (e.Error Is Nothing) Then
            ' Shows the exception that escaped getICSFIles; items already reported stay in the
            ' list.
            MessageBox.Show(e.Error.Message)
        Else
            ' Update UI for a successful operation

        End If
        ' Enable Export button if Files Found
        If lvwFiles.Items.Count > 0 Then
            ' This handler only enables Export. Export is disabled in the handlers that remove or
            ' clear items.
            btnExport.Enabled = True
        End If
        ' Restores the idle UI so another search can start. The Add button was disabled while the
        ' worker ran, because BackgroundWorker throws InvalidOperationException when
        ' RunWorkerAsync is called while it is busy.
        btnStopSearch.Visible = False
        tsProgressBar.Visible = False
        tsProgressBar.Value = 0
        BtnAddFilesToList.Enabled = True
    End Sub
#End Region
#Region "FORM BUTTONS"
    ''' <summary>
    ''' Results are appended to the list, so repeated searches add up in it.
    ''' </summary>
    Private Sub BtnAddFilesToList_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles BtnAddFilesToList.Click
        ' Find file Background
        BtnAddFilesToList.Enabled = False
        btnStopSearch.Visible = True
        tsProgressBar.Visible = True
        ' DoWork walks TreeFolders.SelectedNodes as they are when it runs.
        m_cBackgroundFinder.RunWorkerAsync(TreeFolders.SelectedNodes)
    End Sub
    ' Stop background Search
    Private Sub btnStopSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopSearch.Click
        ' CancelAsync only sets CancellationPending. The search stops at the next getICSFIles
        ' call, and RunWorkerCompleted then hides the stop button.
        If m_cBackgroundFinder.IsBusy Then
            m_cBackgroundFinder.CancelAsync()
        End If
    End Sub
    ' Stop background Search with ESC
    Private Sub dlgExplorer_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Key code 27 is Escape. Confirmation is asked only while a search is running; otherwise
        ' the key does nothing here.
        If e.KeyValue = 27 Then
            If m_cBackgroundFinder.IsBusy Then
                Dim cMesg As String = My.Resources.SN_STOPSEARCH
                If MessageBox.Show(cMesg, "IPROExport ", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    m_cBackgroundFinder.CancelAsync()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Nothing is saved when the dialog ran without an application object, so selection-only use
    ''' leaves stored bounds and favourites unchanged.
    ''' </summary>
    Private Sub dlgExplorer_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Save Favorites and main dialog Size and position
        ' 
        If m_cIronCADApp Is Nothing Then
            Exit Sub
        End If
        SaveSetting("IronPROXT-IPROExport", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-IPROExport", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-IPROExport", "Dialog", "Width", Me.Width)
        SaveSetting("IronPROXT-IPROExport", "Dialog", "Height", Me.Height)
        ' Search the favorites
        Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim sSaveString As String = ""
        Dim oFavNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        oFavNode = TreeFolders.Nodes("Favourites")
        ' Favourites are stored as name<path| for each child node, so two favourites give
        ' "Parts<C:\Work\Parts|Lib<D:\Lib|". PopulateTreeFolder splits on | and on the first <, so
        ' names must contain neither character.
        If Not (oFavNode Is Nothing) Then
            If oFavNode.Nodes.Count > 0 Then
                Dim eNodes As Infragistics.Win.UltraWinTree.NodeEnumerator
                eNodes = oFavNode.Nodes.GetEnumerator
                Dim oDirInfo As System.IO.DirectoryInfo
                '
                ' Iterate all subnodes present and store their name and path
                While eNodes.MoveNext
                    oNode = eNodes.Current
                    ' Every direct child is expected to carry a DirectoryInfo. Names come from the
                    ' node text, which users can edit on loaded favourite nodes, so renames are
                    ' saved.
                    oDirInfo = CType(oNode.Tag, System.IO.DirectoryInfo)
                    sSaveString = sSaveString & oNode.Text & "<" & oDirInfo.FullName & "|"
                End While
            End If
            ' Stored under a different application name than the window bounds; PopulateTreeFolder
            ' reads this same name. When the root exists but has no children, an empty string is
            ' written, which clears the saved favourites.
            SaveSetting("IronPROXT-IPROExplorer", "Dialog", "FavouritesDir", sSaveString)
        End If
    End Sub
#End Region
#Region "TREE SEARCH AREA"
    ''' <summary>
    ''' Selecting a node fills its children and sets which favourite buttons apply.
    ''' </summary>
    Private Sub TreeFolders_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeFolders.AfterSelect
        ' Ignores selections made while the tree is inside BeginUpdate, such as the one
        ' PopulateNodesCollection(DirectoryInfo) makes on the node it reveals.
        If TreeFolders.IsUpdating Then
            Exit Sub
        End If
        If TreeFolders.SelectedNodes.Count = 0 Then
            Exit Sub
        End If
        ' Only a selection of exactly one new node is handled; an extended selection leaves the
        ' children and buttons as they were.
        Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode = CType(IIf(e.NewSelections.Count = 1, e.NewSelections(0), Nothing), Infragistics.Win.UltraWinTree.UltraTreeNode)
        If oNode Is Nothing Then
            Exit Sub
        End If
        ' File nodes and the hidden TEMP_NODE have an empty key, so they are never populated. Root
        ' nodes have a key but no Tag, and PopulateNodesCollection returns early for them.
        If Not oNode.Key = "" Then
            PopulateNodesCollection(oNode)
        End If

        Try
            ' A file node leaves the buttons unchanged.
            If TypeName(oNode.Tag) = "FileInfo" Then
                Exit Sub
            End If
            Dim oDirInfo As System.IO.DirectoryInfo = CType(oNode.Tag, System.IO.DirectoryInfo)

            ' Adding to favourites is allowed only under a drive root. Folders under Favourites,
            ' Chronology or the working folder cannot be added from there.
            If oNode.RootNode.Key = "Favourites" Or oNode.RootNode.Key = "Chronology" Or oNode.RootNode.Key = "WorkingDir" Then
                tBtnAddToFavourites.Enabled = False
            Else
                tBtnAddToFavourites.Enabled = True
            End If
            ' Remove applies only to nodes below the Favourites root, never to the root itself.
            If oNode.RootNode.Key = "Favourites" Then
                If oNode.RootNode Is oNode Then
                    tBtnRemoveFavourite.Enabled = False
                Else
                    tBtnRemoveFavourite.Enabled = True
                End If
            Else
                tBtnRemoveFavourite.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills a node's children just before it opens, so folders load lazily. Drive nodes always
    ''' show an expander, so their first expand is what loads them.
    ''' </summary>
    Private Sub TreeFolders_BeforeExpand(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.CancelableNodeEventArgs) Handles TreeFolders.BeforeExpand
        If TreeFolders.IsUpdating Then
            Exit Sub
        End If
        If Not e.TreeNode.Key = "" Then
            PopulateNodesCollection(e.TreeNode)
        End If
    End Sub

    ''' <summary>
    ''' A click anywhere on a collapsed node's row expands it, which raises BeforeExpand and loads
    ''' the node's children.
    ''' </summary>
    Private Sub TreeFolders_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeFolders.MouseUp
        Dim tree As Infragistics.Win.UltraWinTree.UltraTree = CType(sender, Infragistics.Win.UltraWinTree.UltraTree)

        ' Check for a node at the current cursor position
        Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode = tree.GetNodeFromPoint(New Point(e.X, e.Y))

        If node IsNot Nothing AndAlso _
            node.Expanded = False Then
            Dim expansion As Infragistics.Win.UltraWinTree.ExpansionIndicatorUIElement = Nothing

            ' Make sure we didn't click on the expansion indicator. If we
            ' did, the UltraTree will expand the node for us.
            If Not TypeOf tree.UIElement.ElementFromPoint(New Point(e.X, e.Y)) Is Infragistics.Win.UltraWinTree.ExpansionIndicatorUIElement Then
                ' We clicked on a node, but not the expansion indicator. Expand
                ' the node.
                node.Expanded = True
            End If
        End If
    End Sub
#End Region
#Region "LVWFILES AREA"
    ''' <summary>
    ''' Activating a scene item shows its path in the status strip and fills the preview and the
    ''' custom-property grid.
    ''' </summary>
    Private Sub lvwFiles_ItemActivated(ByVal sender As Object, _
                                       ByVal e As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs) Handles lvwFiles.ItemActivated
        Dim oFileInfo As System.IO.FileInfo = Nothing
        If lvwFiles.IsUpdating Then
            Exit Sub
        End If
        ' EndsWith is case-sensitive here, so only names ending in lower-case .ics are shown, and
        ' folder items are ignored.
        If e.Item.Text.EndsWith(".ics") Then
            oFileInfo = CType(e.Item.Tag, System.IO.FileInfo)
            If Not oFileInfo Is Nothing Then
                tLblFileSelected.Text = oFileInfo.FullName
                PopulateGridProperties(oFileInfo.FullName)
            End If
        End If
    End Sub
    ' If cancel key is pressed remove Item from list
    Private Sub lvwFiles_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwFiles.KeyDown
        ' Key code 46 is Delete. Selected items are removed from the last index down: each removal
        ' shrinks SelectedItems, and counting down keeps the remaining indexes valid.
        If e.KeyValue = 46 Then
            For iIndex As Integer = lvwFiles.SelectedItems.Count - 1 To 0 Step -1
                Dim item As Infragistics.Win.UltraWinListView.UltraListViewItem = lvwFiles.SelectedItems(iIndex)
                Try
                    lvwFiles.BeginUpdate()
                    lvwFiles.Items.Remove(item)
                    lvwFiles.EndUpdate()
                Catch ex As Exception

                End Try
            Next
            tLblCountIcd.Text = CStr(lvwFiles.Items.Count)
            If lvwFiles.Items.Count = 0 Then
                btnExport.Enabled = False
            End If
        End If
    End Sub
#End Region
#Region "FILES TOOLBAR"
    ''' <summary>
    ''' Empties the list and resets the count and the Export button to their no-files state.
    ''' </summary>
    Private Sub BtnClearList_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles BtnClearList.Click
        lvwFiles.BeginUpdate()
        lvwFiles.Items.Clear()
        lvwFiles.EndUpdate()
        tLblCountIcd.Text = CStr(0)
        btnExport.Enabled = False
    End Sub
    Private Sub BtnRemove_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles BtnRemove.Click
        ' Removes the selected items for the toolbar button, counting down for the same reason as
        ' the Delete key handler.
        Dim iTotIndex As Integer = lvwFiles.SelectedItems.Count - 1
        For iIndex As Integer = iTotIndex To 0 Step -1
            Dim item As Infragistics.Win.UltraWinListView.UltraListViewItem = lvwFiles.SelectedItems(iIndex)
            Try
                lvwFiles.BeginUpdate()
                lvwFiles.Items.Remove(item)
                lvwFiles.EndUpdate()
            Catch ex As Exception

            End Try
        Next
        tLblCountIcd.Text = CStr(lvwFiles.Items.Count)
        If lvwFiles.Items.Count = 0 Then
            btnExport.Enabled = False
        End If
    End Sub

    Private Sub BtnInfo_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles BtnInfo.Click
        Dim oLicense As New IPROMain.IPROLic(m_cIronCADApp)
        ' Show Lic information

        oLicense.showInformations(GetAppFolder() & "\IronPROXT.lic", _
                                      My.Application.Info.Title, _
                                      CStr(My.Application.Info.Version.Major) & "." & _
                                      CStr(My.Application.Info.Version.Minor) & "." & _
                                      CStr(My.Application.Info.Version.Revision))
        oLicense = Nothing
    End Sub

    Private Sub tBtnProperty_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles tBtnProperty.Click
        ' Shows or hides the property panel, then makes the list end 5 pixels above whichever
        ' control now lies below it.
        PanelProperties.Visible = tBtnProperty.Checked
        If tBtnProperty.Checked Then
            lvwFiles.Height = (PanelProperties.Top - 5) - lvwFiles.Top
        Else
            lvwFiles.Height = (btnExport.Top - 5) - lvwFiles.Top
        End If

    End Sub
    ''' <summary>
    ''' Groups are rebuilt on every toggle; AssignItemsToGroups clears them first and stops there
    ''' when grouping is off.
    ''' </summary>
    Private Sub tBtnShowGroups_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles tBtnShowGroups.Click
        'Examine the current state of the ShowGroups button
        lvwFiles.ShowGroups = tBtnShowGroups.Checked
        AssignItemsToGroups(lvwFiles.MainColumn)
    End Sub
#End Region
#Region "PROPERTIES PANEL"
    ' it could happen only with visible True
    Private Sub tbtnCloseProperties_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) Handles tbtnCloseProperties.Click
        ' Setting Checked in code does not raise Click, so the handler is called directly to hide
        ' the panel and resize the list.
        tBtnProperty.Checked = False
        Me.tBtnProperty_Click(Nothing, Nothing)
    End Sub
#End Region
#Region "FAVORITES AREA"
    ' Add To tree Favorites Folder the current Directory Node
    Private Sub tBtnAddToFavourites_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) Handles tBtnAddToFavourites.Click
        If Not (TreeFolders.SelectedNodes.Count > 0) Then
            Exit Sub
        End If
        Dim olvwFavNode As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing, _
            oFavNode As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing, _
            oNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeFolders.SelectedNodes.Item(0)
        If oNode Is Nothing Then
            Exit Sub
        End If
        oFavNode = TreeFolders.Nodes("Favourites")
        If oFavNode Is Nothing Then
            Exit Sub
        End If
        ' For a file node the Tag is a FileInfo, the cast fails, and the empty Catch leaves
        ' Favourites unchanged.
        Try
            Dim oFromDir As System.IO.DirectoryInfo = CType(oNode.Tag, System.IO.DirectoryInfo)
            ' A new DirectoryInfo for the same path becomes the favourite's Tag; FormClosed reads
            ' its FullName when saving.
            Dim oToDir As New System.IO.DirectoryInfo(oFromDir.FullName)

            olvwFavNode = oFavNode.Nodes.Add(oNode.Text)
            olvwFavNode.Override.NodeAppearance.Image = 9
            olvwFavNode.Override.ExpandedNodeAppearance.Image = 9
            olvwFavNode.Tag = oToDir
        Catch ex As Exception

        End Try
    End Sub
    ' Remove the current Directory Node from tree Favorites Folder
    Private Sub tBtnRemoveFavourite_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) Handles tBtnRemoveFavourite.Click
        If Not (TreeFolders.SelectedNodes.Count > 0) Then
            Exit Sub
        End If
        Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeFolders.SelectedNodes.Item(0)
        If oNode Is Nothing Then
            Exit Sub
        End If
        Dim oFavNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeFolders.Nodes("Favourites")
        If oFavNode Is Nothing Then
            Exit Sub
        End If
        Try
            ' Remove acts on the Favourites root's own children. The button then stays disabled
            ' until AfterSelect enables it for another favourite.
            oFavNode.Nodes.Remove(oNode)
            tBtnRemoveFavourite.Enabled = False
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "DOCUMENTS EXPOERTATION"
    '
    ' Save file list in an external log file that would be read from the processing Export
    ' file where name and extension or only files selected are saved with a ";" delimiter
    '
    Private Sub btnExport_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnExport.Click

        Dim Path As String
        Dim FileName As Object
        ' Define the path and file name.
        Path = Environ("TEMP")
        ' The log is %TEMP%\Export3D.log. It is overwritten on each export because append is
        ' False, and it is written in the system's default ANSI code page.
        FileName = Path & "\Export3D.log"
        ' The writer is created outside the Try, so a failure to create the log file propagates
        ' out of the click handler.
        Dim [of] As New System.IO.StreamWriter(CStr(FileName), False, System.Text.Encoding.Default)
        Try
            ' Header lines start with #; every later line is one item key.
            [of].WriteLine("#")
            [of].WriteLine("# IRonPRO-Export3DManager- vers. " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString)
            [of].WriteLine("# IronPROXT      - by Prirevo Srl - www.ironpro.example - ")
            [of].WriteLine("# ")
            [of].WriteLine("# List Of 3DFiles to Export")
            ' Building a single row is easier than working on every single file
            Dim cRow As String = ""
            ' Check single items selected in listview
            '
            For nIndex = 0 To lvwFiles.Items.Count - 1
                ' With ToggleOnlySelection checked, only selected items are written; otherwise
                ' every item is. Each key goes both to its own log line and to the
                ' semicolon-joined command row.
                If ToggleOnlySelection.Checked Then
                    If lvwFiles.Items(nIndex).IsSelected Then
                        ' Row to pass for command line interface
                        cRow = cRow & lvwFiles.Items(nIndex).Key & ";"
                        ' Row to save the log File
                        [of].WriteLine(lvwFiles.Items(nIndex).Key)
                    End If
                Else
                    ' Row to pass for command line interface
                    cRow = cRow & lvwFiles.Items(nIndex).Key & ";"
                    ' Row to save the log File
                    [of].WriteLine(lvwFiles.Items(nIndex).Key)
                End If
            Next
            [of].Flush()
            [of].Close()
            ' Avoid to launch exported exe when only session activation has been checked
            If Not m_cIronCADApp Is Nothing Then
                ' Exported could not save space
                cRow = cRow.Replace(" ", "?")
                ' The executable is looked for in the Bin subfolder of GetAppFolder, and a
                ' backslash is added when the folder lacks one.
                Dim cCommand As String = GetAppFolder()
                If Not (cCommand.EndsWith("\")) Then
                    cCommand = cCommand & "\"
                End If
                cCommand = cCommand & "Bin\" & "IPROExportExe.exe "

                Dim lReturn As Long ' Initialize variables.
                ' cRow had its spaces replaced by ?, so "C:\My Parts\a.ics;C:\b.ics;" is passed as
                ' "C:\My?Parts\a.ics;C:\b.ics;" and stays one argument. Shell starts the exporter
                ' with focus and does not wait, so the dialog stays open.
                lReturn = Shell(cCommand & cRow, AppWinStyle.NormalFocus, False)
            Else
                ' if IronCAD is not present just close IPROExport
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "POPULATE UI ELEMENTS"
    ''' <summary>
    ''' Rebuilds every root, in this order: Chronology with its recent-folders child, the working
    ''' folder when an application object exists, Favourites, then one node for each usable drive.
    ''' </summary>
    Private Sub PopulateTreeFolder()
        Me.Cursor = Cursors.WaitCursor
        TreeFolders.Nodes.Clear()
        Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode, _
            cMyWorkingDir As String
        Dim oFolderChrono As Infragistics.Win.UltraWinTree.UltraTreeNode
        ' Add the chronology working folder node to the root of the treeview
        oFolderChrono = TreeFolders.Nodes.Add("Chronology", My.Resources.ID_Chronology)
        oFolderChrono.Override.NodeAppearance.Image = 13
        oFolderChrono.Override.ExpandedNodeAppearance.Image = 13
        'Populate the chronological nodes collection
        ' storing last opened files
        oFolderChrono = oFolderChrono.Nodes.Add("Recently Opened Files", My.Resources.ID_RecentryOpenedFiles)
        oFolderChrono.Override.NodeAppearance.Image = 6
        oFolderChrono.Override.ExpandedNodeAppearance.Image = 6
        ' Searching for ICD and ICS files in recorded chronology
        Dim cChrono(1) As String
        ' Check if and only if IRonCAD running
        Dim cAppVer As String = ""
        ' Without an application object an empty version string is passed, and
        ' GetRecentlyOpenedFiles is still called.
        If Not (m_cIronCADApp Is Nothing) Then
            cAppVer = m_cIronCADApp.ApiVersion
        End If
        ' GetRecentlyOpenedFiles fills cChrono with file paths and returns their count. Each
        ' distinct folder becomes one child, so three recent files in C:\Work give a single
        ' C:\Work node.
        If GetRecentlyOpenedFiles(cChrono, cAppVer) > 0 Then
            Dim pDirInfo As System.IO.DirectoryInfo
            Dim cDirInfoNodeKey As String = ""
            For lnI As Integer = 0 To UBound(cChrono)
                cDirInfoNodeKey = System.IO.Path.GetDirectoryName(cChrono(lnI))
                If Not (cDirInfoNodeKey = "") Then
                    Try
                        pDirInfo = New System.IO.DirectoryInfo(cDirInfoNodeKey)
                        ' GetNodeByKey searches the whole tree. The ROF prefix keeps these keys
                        ' apart from the same folder's node in the drive tree, which is keyed by
                        ' the bare path.
                        oNode = TreeFolders.GetNodeByKey("ROF" & pDirInfo.FullName)
                        If oNode Is Nothing Then
                            oNode = oFolderChrono.Nodes.Add("ROF" & cDirInfoNodeKey, cDirInfoNodeKey)
                            oNode.Override.NodeAppearance.Image = 3
                            oNode.Override.ExpandedNodeAppearance.Image = 3
                            oNode.Tag = pDirInfo
                        End If
                    Catch ex As Exception

                    End Try
                End If

            Next
        End If
        If Not (m_cIronCADApp Is Nothing) Then
            ' Initialize a variable of type IZBaseAppOptions and set its value equal to your
            ' reference to the ICAdApp object. Then you can obtain an IZDirectoriesOptions
            ' object under which you will find the Working property.
            Dim IronCADOptions As interop.ICApiIronCAD.IZBaseAppOptions = m_cIronCADApp
            Dim IronCADDirectories As interop.ICApiIronCAD.IZDirectoriesOptions = IronCADOptions.Directories
            cMyWorkingDir = IronCADDirectories.Working
            If Not cMyWorkingDir = "" Then
                oFolderChrono = TreeFolders.Nodes.Add("WorkingDir", My.Resources.ID_ICWorkingDir)
                oFolderChrono.Override.NodeAppearance.Image = 7
                oFolderChrono.Override.ExpandedNodeAppearance.Image = 7
                Try
                    Dim oFromDir As New System.IO.DirectoryInfo(cMyWorkingDir)
                    oNode = TreeFolders.GetNodeByKey(oFromDir.FullName)
                    If oNode Is Nothing Then
                        ' The working folder's child is keyed WorkingDir plus the path. Its
                        ' subfolders get the WKDIR prefix in PopulateNodesCollection.
                        oNode = oFolderChrono.Nodes.Add("WorkingDir" & cMyWorkingDir, cMyWorkingDir)
                        oNode.Override.NodeAppearance.Image = 3
                        oNode.Override.ExpandedNodeAppearance.Image = 3
                        oNode.Tag = oFromDir
                    End If
                Catch ex As Exception

                End Try
            End If

        End If

        ' Add Favourites as last root child of package
        Dim oFolderFav As Infragistics.Win.UltraWinTree.UltraTreeNode
        ' Add the favourites node to the root of the treeview
        oFolderFav = TreeFolders.Nodes.Add("Favourites", My.Resources.ID_Favourites)
        oFolderFav.Override.NodeAppearance.Image = 8
        oFolderFav.Override.ExpandedNodeAppearance.Image = 8
        '
        '
        Dim cFavDir As String = GetSetting("IronPROXT-IPROExplorer", "Dialog", "FavouritesDir", "")
        If Not (cFavDir = "") Then
            Dim cDataRow As String = "", _
                cFavDirName As String = "", _
                cFavDirPath As String = ""
            Dim aFavDir() As String, _
                iSepIndex As Integer
            ' The trailing | yields a final empty element, which the empty-row check skips.
            aFavDir = cFavDir.Split("|"c)
            For inItem As Integer = 0 To UBound(aFavDir)
                cDataRow = aFavDir(inItem)
                If Not (cDataRow = "") Then
                    aFavDir(inItem).IndexOf("<")
                    iSepIndex = aFavDir(inItem).IndexOf("<")
                    ' IndexOf must be greater than 0, so an entry with no < or with nothing before
                    ' it is ignored.
                    If iSepIndex > 0 Then
                        cFavDirName = aFavDir(inItem).Substring(0, iSepIndex)
                        cFavDirPath = aFavDir(inItem).Substring(iSepIndex + 1)
                        Try
                            ' The first two characters name the drive, such as D: for D:\Lib. For
                            ' a UNC path like \\srv\share the prefix \\ is not a valid drive name,
                            ' so DriveInfo throws and the Catch adds the favourite with the
                            ' unavailable image 10.
                            Dim oDriveInfo As System.IO.DriveInfo = _
                                  New System.IO.DriveInfo(cFavDirPath.Substring(0, 2))

                            If Not (oDriveInfo Is Nothing) Then
                                ' A favourite whose drive is not ready, or whose folder no longer
                                ' exists, gets no node; FormClosed then saves the list without it.
                                If oDriveInfo.IsReady Then
                                    If My.Computer.FileSystem.DirectoryExists(cFavDirPath) Then
                                        Dim oFromDir As New System.IO.DirectoryInfo(cFavDirPath)
                                        '
                                        ' Add the favourite folder node
                                        oNode = oFolderFav.Nodes.Add("FAV" & cFavDirPath, cFavDirName)
                                        ' Loaded favourites are keyed FAV plus the path and allow
                                        ' label editing, so users can rename them.
                                        oNode.Override.NodeAppearance.Image = 9
                                        oNode.Override.ExpandedNodeAppearance.Image = 9
                                        oNode.Override.LabelEdit = Infragistics.Win.DefaultableBoolean.[True]
                                        oNode.Tag = oFromDir
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' Manage disconnected network path in favorites
                            Dim oFromDir As New System.IO.DirectoryInfo(cFavDirPath)
                            ' Add the favourite folder node
                            oNode = oFolderFav.Nodes.Add("FAV" & cFavDirPath, cFavDirName)
                            ' Nodes added in the Catch get the unavailable image and keep the
                            ' default label-edit setting.
                            oNode.Override.NodeAppearance.Image = 10
                            oNode.Override.ExpandedNodeAppearance.Image = 10
                            oNode.Tag = oFromDir
                        End Try

                    End If
                End If
            Next
            ' Favourites open expanded only when the saved string was not empty.
            oFolderFav.Expanded = True
        End If

        'Populate FileTree with Drives
        Dim drives() As IO.DriveInfo = IO.DriveInfo.GetDrives
        Dim nImage As Integer
        Dim nDrive As IO.DriveInfo
        Dim cLabel As String
        For Each nDrive In drives
            ' -1 marks drive types that get no icon here, such as optical drives, and these get no
            ' node.
            nImage = -1
            cLabel = nDrive.Name
            If nDrive.DriveType = IO.DriveType.Fixed Then
                nImage = 0
            ElseIf nDrive.DriveType = IO.DriveType.Network Then
                nImage = 1
                ' WNetGetConnection copies the drive's remote name into this 100-character buffer,
                ' and cMaxLen passes the buffer size.
                Dim cRemoteName As String = Space(100)
                Dim cPcName As String
                Dim cPortName As String
                Dim bConnected As Boolean
                Dim _
                       sDrive As String = nDrive.Name.Substring(0, 2), _
                       cMaxLen As Integer = 100

                ' Fill the buffer variable
                WNetGetConnection(sDrive, cRemoteName, cMaxLen)

                ' The server name runs from index 2 to the next backslash. For \\srv\share the
                ' backslash search from index 2 returns 5, Substring(2, 3) gives srv, and drive
                ' Z:\ is labelled \\srv (Z:).
                cPcName = cRemoteName.Trim.Substring(2, cRemoteName.Trim.IndexOf("\", 2) - 2)
                cPortName = ""
                cLabel = "\\" & cPcName & " (" & nDrive.Name.Substring(0, nDrive.Name.Length - 1) & ")"
                ' A server that does not answer the ping gets the error image and a Disconnected
                ' suffix, which PopulateNodesCollection(DirectoryInfo) checks before it expands
                ' that drive.
                bConnected = IsDriveReady(cPcName)
                If Not (bConnected) Then
                    nImage = 2
                    cLabel = cLabel & " <<Disconnected>>"
                End If

            ElseIf nDrive.DriveType = IO.DriveType.Ram Or nDrive.DriveType = IO.DriveType.Removable Then
                nImage = 0
            End If
            If Not nImage < 0 Then
                oNode = TreeFolders.Nodes.Add(nDrive.Name, cLabel)
                oNode.Override.NodeAppearance.Image = nImage
                oNode.Override.ExpandedNodeAppearance.Image = nImage
                ' The expander is always shown, although the children are not loaded yet;
                ' BeforeExpand fills them on first use.
                oNode.Override.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.Always
                oNode.Tag = New System.IO.DirectoryInfo(nDrive.Name)
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Pings the server name once and returns True only for a Success reply. Any exception, such as
    ''' a name that cannot be resolved, gives False.
    ''' </summary>
    Private Function IsDriveReady(ByVal serverName As String) As Boolean

        Dim bReady As Boolean = False
        ' Ping timeout in milliseconds
        Dim bytesToSend As Integer = 2
        'SEND PING
        Dim pingSender As New System.Net.NetworkInformation.Ping()
        Dim options As New System.Net.NetworkInformation.PingOptions()
        options.DontFragment = True
        Dim address As String = serverName
        '' The string to send (!! also unicode), must be just 32 characters
        Dim data As String = "aaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaa"

        Dim buffer() As Byte = System.Text.Encoding.ASCII.GetBytes(data)

        Dim pingReply As System.Net.NetworkInformation.PingReply = Nothing

        Try
            ' The second argument of Send is the timeout in milliseconds, so bytesToSend sets a 2
            ' ms reply window. The buffer is the 32-byte payload.
            pingReply = pingSender.Send(address, bytesToSend, buffer, options)

            If pingReply.Status = System.Net.NetworkInformation.IPStatus.Success Then
                bReady = True
            End If
        Catch ex As Exception

        End Try
        Return bReady
    End Function
    ''' <summary>
    ''' Loads a node's subfolders and *.ics files once, with keys chosen so that no folder key
    ''' repeats across the tree, then expands the node.
    ''' </summary>
    Private Sub PopulateNodesCollection(ByVal cParentNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        Try
            Dim nod As Infragistics.Win.UltraWinTree.UltraTreeNode
            Dim pDirInfo As System.IO.DirectoryInfo = CType(cParentNode.Tag, System.IO.DirectoryInfo)
            ' Roots such as Chronology and Favourites carry no Tag and are left as they are.
            If pDirInfo Is Nothing Then
                Return
            End If
            Me.tLblStatus.Text = pDirInfo.FullName
            ' Children are loaded only once. A node that already has a child is never scanned
            ' again, so later changes on disk do not appear.
            If cParentNode.HasNodes Then
                Return
            End If
            Dim aDirSubInfo As System.IO.DirectoryInfo() = pDirInfo.GetDirectories
            Dim pDirSubInfo As System.IO.DirectoryInfo, _
                aFileSubInfo() As System.IO.FileInfo
            For Each pDirSubInfo In aDirSubInfo
                Dim cKey As String = pDirSubInfo.FullName
                ' Subfolders get a FAV prefix under Favourites and a WKDIR prefix under the
                ' working folder, matched by the root's displayed text. The same folder can then
                ' appear there and in the drive tree without a key clash.
                If cParentNode.RootNode.Text = My.Resources.ID_Favourites Then
                    cKey = "FAV" & cKey
                ElseIf cParentNode.RootNode.Text = My.Resources.ID_ICWorkingDir Then
                    cKey = "WKDIR" & cKey
                End If
                nod = TreeFolders.GetNodeByKey(cKey)
                If nod Is Nothing Then
                    If cParentNode.RootNode.Text = My.Resources.ID_Favourites Then
                        nod = cParentNode.Nodes.Add("FAV" & pDirSubInfo.FullName, pDirSubInfo.Name)
                    ElseIf cParentNode.RootNode.Text = My.Resources.ID_ICWorkingDir Then
                        nod = cParentNode.Nodes.Add("WKDIR" & pDirSubInfo.FullName, pDirSubInfo.Name)
                    Else
                        nod = cParentNode.Nodes.Add(pDirSubInfo.FullName, pDirSubInfo.Name)
                    End If
                    nod.Tag = pDirSubInfo
                    nod.Override.NodeAppearance.Image = 3
                    nod.Override.ExpandedNodeAppearance.Image = 4
                Else
                    ' Under a drive root, an existing node with this bare key can only be the one
                    ' held by the hidden TEMP_NODE. Its clone, with any children already loaded,
                    ' is added here, and the temporary root is removed.
                    If Not (cParentNode.RootNode.Text = My.Resources.ID_Favourites) And Not (cParentNode.RootNode.Text = My.Resources.ID_ICWorkingDir) Then
                        Dim oCloneNode = nod.Clone()
                        TreeFolders.Nodes.Remove(nod.RootNode)
                        cParentNode.Nodes.Add(oCloneNode)
                    End If
                End If
            Next
            ' Scene files become leaf nodes with no key and no expander; the empty key keeps
            ' AfterSelect and BeforeExpand from populating them.
            aFileSubInfo = pDirInfo.GetFiles("*.ics")
            If Not (aFileSubInfo Is Nothing) Then
                Dim oFileInfo As System.IO.FileInfo
                For Each oFileInfo In aFileSubInfo
                    nod = cParentNode.Nodes.Add()
                    nod.Text = oFileInfo.Name
                    nod.Tag = oFileInfo
                    nod.Override.NodeAppearance.Image = 12
                    nod.Override.ExpandedNodeAppearance.Image = 12
                    nod.Override.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.Never
                Next
            End If
        Catch ex As Exception
            ' A folder the user may not read gets the error image, and any error's message
            ' replaces the path in the status label.
            If TypeOf ex Is UnauthorizedAccessException Then
                cParentNode.Override.NodeAppearance.Image = 5
                cParentNode.Override.ExpandedNodeAppearance.Image = 5
            End If
            Me.tLblStatus.Text = ex.Message
        End Try
        ' First level Drivers
        If cParentNode.Nodes.Count > 0 Then
            ' Expanding raises BeforeExpand, which calls back into this method and returns at the
            ' HasNodes check.
            cParentNode.Expanded = True
        End If
    End Sub
    ' Find The File and Populate the treeview fill the first node found and append all ghost node
    ' just like windows explorer does.
    Private Sub PopulateNodesCollection(ByVal cDirInfo As System.IO.DirectoryInfo)
        Try
            Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode, _
                pDirInfo As System.IO.DirectoryInfo, _
                cParentFullPath As String = "", _
                cRootNodeText As String = "", _
                cNodesToScan As String = ""
            ' For example, D:\Proj\Sub splits into D:, Proj and Sub, and the root key becomes D:\,
            ' matching the drive node's key.
            cNodesToScan = cDirInfo.FullName
            Dim oToken As String()
            oToken = cNodesToScan.Split("\"c)
            cParentFullPath = ""
            cRootNodeText = oToken(0) & "\" ' Windows work with disk just UpperCase
            Dim oRootNode As Infragistics.Win.UltraWinTree.UltraTreeNode, _
                oTempNode As Infragistics.Win.UltraWinTree.UltraTreeNode
            oRootNode = TreeFolders.GetNodeByKey(cRootNodeText)
            ' Drives that PopulateTreeFolder labelled Disconnected are not touched.
            If Not oRootNode Is Nothing Then
                ' No update if the driver is disconnected
                If Not oRootNode.Text.Contains("Disconnected") Then
                    TreeFolders.BeginUpdate()
                    ' Create FakeNode to expand treeview in a first level
                    cParentFullPath = oToken(0) & "\" & oToken(1)
                    pDirInfo = New System.IO.DirectoryInfo(cParentFullPath)
                    ' A keyless root is inserted just after the drive root to hold the first-level
                    ' folder, here D:\Proj. It is hidden with ItemHeight 0 and removed once the
                    ' drive tree reaches that folder.
                    oTempNode = TreeFolders.Nodes.Add("", "TEMP_NODE")
                    oTempNode.Reposition(TreeFolders.Nodes, oRootNode.Index + 1)
                    oNode = oTempNode.Nodes.Add(pDirInfo.FullName, pDirInfo.Name)
                    oNode.Tag = pDirInfo
                    oNode.Override.NodeAppearance.Image = 3
                    oNode.Override.ExpandedNodeAppearance.Image = 4
                    PopulateNodesCollection(oNode)
                    cParentFullPath = cParentFullPath & "\"

                    oTempNode.Expanded = True
                    oTempNode.Override.ItemHeight = 0
                    ' Each deeper path is looked up by its bare key and populated in turn, so
                    ' D:\Proj\Sub is found among D:\Proj's children. The last node found is
                    ' selected and scrolled into view.
                    For i As Integer = 2 To oToken.Length - 1
                        cParentFullPath = cParentFullPath & oToken(i)
                        oNode = TreeFolders.GetNodeByKey(cParentFullPath)
                        If Not (oNode Is Nothing) Then
                            PopulateNodesCollection(oNode)
                            cParentFullPath = cParentFullPath & "\"
                        End If
                    Next
                    oNode.Selected = True
                    oNode.BringIntoView()
                    TreeFolders.EndUpdate()
                End If
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
        TreeFolders.EndUpdate()
    End Sub
    ''' <summary>
    ''' Prepares the two-column name/value grid used by PopulateGridProperties: read-only, with no
    ''' headers, columns sharing the width and the name column shaded.
    ''' </summary>
    Private Sub InitGridProperties()
        With GridProperties
            .ColumnCount = 2
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = False
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .ReadOnly = True
            .ClearSelection()
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Shows the host application's preview of the file and lists its custom document properties as
    ''' name/value rows.
    ''' </summary>
    Private Sub PopulateGridProperties(ByVal strFileName As String)
        ' Show a preview of ics file selected
        If Not m_cIronCADApp Is Nothing And Not (strFileName = "") Then
            ' The preview is requested only when an application object exists and a file name is
            ' given.
            Try
                ' The application object's default member is called with the file name and returns
                ' an OLE picture. The converted picture is assigned to PicPreview, and a Nothing
                ' result hides the preview.
                Dim pic As stdole.IPictureDisp = m_cIronCADApp(strFileName)
                If Not pic Is Nothing Then
                    PicPreview.Visible = True
                    PicPreview.Image = ConvertImage.Convert(pic)
                Else
                    PicPreview.Visible = False
                End If
            Catch ex As Exception

            End Try
        End If
        With GridProperties
            .ColumnCount = 2
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = False
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            ' Rows are cleared and 25 blank rows are added on each call, so values from a previous
            ' file never remain.
            .Rows.Clear()
            .Rows.Add(25)
            .ReadOnly = True
        End With
        If Not (strFileName = "") Then
            Dim iIndex As Integer = 0
            Dim cStartPath As String = ""
            Dim cFilePathDwgToOpen As String = ""
            Try
                Dim appFolder As String = GetAppFolder()

                If Not appFolder.EndsWith("\") Then
                    appFolder = appFolder + "\"
                End If

                Dim oDsoFile As Object
                Dim oAssem As System.Reflection.Assembly
                ' The property reader is loaded by path from the bin subfolder and used late-bound
                ' through Object, so its members are resolved at run time.
                oAssem = System.Reflection.Assembly.LoadFrom(appFolder & "bin\Interop.Dsofile.dll")
                oDsoFile = oAssem.CreateInstance("DSOFile.OleDocumentPropertiesClass")
                oDsoFile.Open(strFileName, False, 2)
                Dim oStruct As Object
                iIndex = 0
                For Each oStruct In oDsoFile.CustomProperties
                    ' Properties with Type 0 are skipped. Each other property fills the next row,
                    ' and a row is added once the 25 ready-made rows are used up.
                    If oStruct.Type <> 0 Then
                        If iIndex > GridProperties.Rows.Count - 1 Then
                            GridProperties.Rows.Add(1)
                        End If
                        GridProperties.Rows(iIndex).Cells(0).Value = oStruct.Name
                        GridProperties.Rows(iIndex).Cells(1).Value = oStruct.Value
                        iIndex = iIndex + 1
                    End If
                Next
                oDsoFile.Close()
                oDsoFile = Nothing
                oAssem = Nothing
            Catch ex As Exception
                ' A failure to load the reader, open the file or read a property is shown in a
                ' message box; rows filled before the error stay.
                MsgBox("The item could not be read!" & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.Critical)
            End Try
        End If
        With GridProperties
            .ClearSelection()
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds the groups from nothing. Each item joins the group named by the upper-cased first
    ''' letter of its text, so bracket.ics joins B and an empty name joins a single-space group. The
    ''' groups are then sorted by their tags.
    ''' </summary>
    Private Sub AssignItemsToGroups(ByVal column As Infragistics.Win.UltraWinListView.UltraListViewColumnBase)
        lvwFiles.Groups.Clear()
        'Exit if the ShowGroups property is not set to True
        If lvwFiles.ShowGroups = False Then
            Exit Sub
        End If
        'For each item in the listview, create the group based on the column (if necessary), and
        'assign the item to the correct group
        Dim nIndex As Integer
        For nIndex = 0 To lvwFiles.Items.Count - 1
            Dim item As Infragistics.Win.UltraWinListView.UltraListViewItem = lvwFiles.Items(nIndex)

            Dim itemValue As Object = Nothing
            itemValue = item.Text


            Dim groupKey As String = String.Empty
            Dim tagValue As Object = Nothing
            'Determine the appropriate groupkey from the first letter of the item text

            groupKey = CType(itemValue, String)
            groupKey = CType(IIf(groupKey.Length > 0, groupKey.Substring(0, 1), " "), String)
            groupKey = groupKey.ToUpper()

            item.Group = Me.GetGroup(groupKey, tagValue)
        Next nIndex
        'Sort the groups collection
        Me.lvwFiles.Groups.Sort(New GroupByValueSortComparer())
    End Sub
    ''' <summary>
    ''' Returns the group for a key, creating it on first use. A null or empty key becomes a space,
    ''' and the tag defaults to the key, so GroupByValueSortComparer orders groups by key text.
    ''' </summary>
    Private Function GetGroup(ByVal key As String, ByVal tagValue As Object) As Infragistics.Win.UltraWinListView.UltraListViewGroup
        'Key cannot be null or empty
        If key Is Nothing OrElse key.Length = 0 Then
            key = " "
        End If
        'If the tagValue is null, use the key as the default
        If tagValue Is Nothing Then
            tagValue = key
        End If

        If Not (Me.lvwFiles.Groups.Exists(key)) Then
            Me.lvwFiles.Groups.Add(key)
        End If

        Dim group As Infragistics.Win.UltraWinListView.UltraListViewGroup = Me.lvwFiles.Groups(key)
        ' Tag is set again on every call, even for an existing group.
        group.Tag = tagValue

        Return group
    End Function
    ''' <summary>
    ''' Recursively appends the *.ics files of a folder and all its subfolders to the list without
    ''' clearing it; subfolders are added before the folder's own files.
    ''' </summary>
    Private Sub PopulateListViewDrawings(ByVal cDirectoryInfo As System.IO.DirectoryInfo)
        If cDirectoryInfo Is Nothing Then
            Return
        End If

        Try
            ' Each recursive call nests its own BeginUpdate and EndUpdate pair and regroups the
            ' list. DoEvents lets the window repaint between subfolders.
            Me.lvwFiles.BeginUpdate()
            Me.Cursor = Cursors.WaitCursor
            ' Retrieve the subdirectories. Lines to avoid error in files access,like 
            ' system folder windows
            Dim subdirectories As System.IO.DirectoryInfo() = Nothing
            Try
                ' GetDirectories and GetFiles share one Try, so an unreadable folder adds nothing,
                ' while the caller's loop still reads that folder's siblings.
                subdirectories = cDirectoryInfo.GetDirectories()
                If Not (subdirectories Is Nothing) Then
                    For Each subdirectory As System.IO.DirectoryInfo In subdirectories
                        Application.DoEvents()
                        PopulateListViewDrawings(subdirectory)
                    Next
                End If
                'Retrieve the files from this directory and store them in the listview
                Dim aFiles() As System.IO.FileInfo
                Dim nI As Integer

                aFiles = cDirectoryInfo.GetFiles("*.ics")

                ' The label first shows this folder's count, then the total number of items in the
                ' list.
                tLblCountIcd.Text = "0"
                If Not (aFiles Is Nothing) Then
                    Dim listViewItems(aFiles.Length - 1) As Infragistics.Win.UltraWinListView.UltraListViewItem

                    tLblCountIcd.Text = aFiles.Length.ToString

                    For nI = 0 To aFiles.Length - 1
                        Dim oFileInfo As System.IO.FileInfo = aFiles(nI)

                        Dim subItems(lvwFiles.SubItemColumns.Count) As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                        For lnI As Integer = 0 To subItems.Length - 1
                            subItems(lnI) = New Infragistics.Win.UltraWinListView.UltraListViewSubItem
                        Next
                        subItems(0).Value = Math.Ceiling(oFileInfo.Length / 1024)
                        subItems(1).Value = "IronCAD Scene"
                        subItems(2).Value = oFileInfo.LastWriteTime
                        subItems(3).Value = oFileInfo.DirectoryName
                        Dim listViewItem As New Infragistics.Win.UltraWinListView.UltraListViewItem(oFileInfo.Name, subItems)
                        listViewItem.Tag = oFileInfo
                        ' Image 2 is the second scene-file icon in the list view image list.
                        ' Unlike items from the background search, these items have no Key set.
                        listViewItem.Appearance.Image = 2
                        listViewItems(nI) = listViewItem
                    Next

                    Me.lvwFiles.Items.AddRange(listViewItems)
                    tLblCountIcd.Text = lvwFiles.Items.Count
                End If
            Catch ex As Exception
                ' i can't read directory
            End Try

            Me.AssignItemsToGroups(Me.lvwFiles.MainColumn)
        Finally
            Me.Cursor = Cursors.Default
            Me.lvwFiles.EndUpdate(True)
        End Try
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Replaces the list with one folder's direct contents, subfolders before files, then regroups.
    ''' </summary>
    Private Sub PopulateListView(ByVal cDirectoryInfo As System.IO.DirectoryInfo)
        If cDirectoryInfo Is Nothing Then
            Return
        End If

        Try
            Me.lvwFiles.BeginUpdate()
            Me.Cursor = Cursors.WaitCursor
            ' Clearing first makes the list show only this folder, whereas
            ' PopulateListViewDrawings appends.
            Me.lvwFiles.Items.Clear()

            ' Retrieve the subdirectories. Lines to avoid error in files access,like 
            ' system folder windows
            Dim subdirectories As System.IO.DirectoryInfo() = Nothing
            Try
                subdirectories = cDirectoryInfo.GetDirectories()
                If Not (subdirectories Is Nothing) Then
                    Dim listViewItemsFolder(subdirectories.Length - 1) As Infragistics.Win.UltraWinListView.UltraListViewItem
                    Dim nI As Integer = 0
                    For Each subdirectory As System.IO.DirectoryInfo In subdirectories
                        Dim subItems(lvwFiles.SubItemColumns.Count) As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                        For lnI As Integer = 0 To subItems.Length - 1
                            subItems(lnI) = New Infragistics.Win.UltraWinListView.UltraListViewSubItem
                        Next
                        ' Folder items have no size, and FileSystemSortComparer puts Nothing
                        ' before any number. Their type column holds the localised folder label.
                        subItems(0).Value = Nothing
                        subItems(1).Value = My.Resources.ID_FolderName
                        subItems(2).Value = subdirectory.LastWriteTime
                        Dim listViewItem As New Infragistics.Win.UltraWinListView.UltraListViewItem(subdirectory.Name, subItems)

                        ' Image 0 is the folder icon, and the DirectoryInfo tag makes the comparer
                        ' keep folders ahead of files.
                        listViewItem.Appearance.Image = 0
                        listViewItem.Tag = subdirectory
                        listViewItemsFolder(nI) = listViewItem
                        nI = nI + 1
                    Next
                    Me.lvwFiles.Items.AddRange(listViewItemsFolder)
                End If

                'Retrieve the files
                Dim aFiles() As System.IO.FileInfo

                aFiles = cDirectoryInfo.GetFiles("*.ics")
                If Not (aFiles Is Nothing) Then
                    Dim listViewItemsArray(aFiles.Length - 1) As Infragistics.Win.UltraWinListView.UltraListViewItem
                    Dim nI As Integer = 0
                    For Each file As System.IO.FileInfo In aFiles
                        Dim subItems(lvwFiles.SubItemColumns.Count) As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                        For lnI As Integer = 0 To subItems.Length - 1
                            subItems(lnI) = New Infragistics.Win.UltraWinListView.UltraListViewSubItem
                        Next
                        subItems(0).Value = Math.Ceiling(file.Length / 1024)
                        subItems(1).Value = "IronCAD Scene"
                        subItems(2).Value = file.LastWriteTime
                        Dim listViewItem As New Infragistics.Win.UltraWinListView.UltraListViewItem(file.Name, subItems)
                        listViewItem.Tag = file
                        listViewItem.Appearance.Image = 1
                        listViewItemsArray(nI) = listViewItem
                        nI = nI + 1
                    Next
                    Me.lvwFiles.Items.AddRange(listViewItemsArray)
                End If

                'Retrieve the files
                aFiles = cDirectoryInfo.GetFiles("*.ics")
                tLblCountIcd.Text = "0"
                If Not (aFiles Is Nothing) Then
                    Dim listViewItemsIcd(aFiles.Length - 1) As Infragistics.Win.UltraWinListView.UltraListViewItem
                    Dim nI As Integer = 0
                    tLblCountIcd.Text = aFiles.Length.ToString
                    For Each file As System.IO.FileInfo In aFiles
                        Dim subItems(lvwFiles.SubItemColumns.Count) As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                        For lnI As Integer = 0 To subItems.Length - 1
                            subItems(lnI) = New Infragistics.Win.UltraWinListView.UltraListViewSubItem
                        Next
                        subItems(0).Value = Math.Ceiling(file.Length / 1024)
                        subItems(1).Value = "IronCAD Scene"
                        subItems(2).Value = file.LastWriteTime
                        Dim listViewItem As New Infragistics.Win.UltraWinListView.UltraListViewItem(file.Name, subItems)
                        listViewItem.Tag = file
                        listViewItem.Appearance.Image = 2
                        listViewItemsIcd(nI) = listViewItem
                        nI = nI + 1
                    Next
                    Me.lvwFiles.Items.AddRange(listViewItemsIcd)
                End If
            Catch ex As Exception
                ' I can't read the directory allow an exception unacccess to disk
            End Try

            Me.AssignItemsToGroups(Me.lvwFiles.MainColumn)
        Finally
            Me.Cursor = Cursors.Default
            Me.lvwFiles.EndUpdate(True)
        End Try

    End Sub
#End Region
#Region "COMPARATORS"
    ''' <summary>
    ''' Sorts list items for one column. Folders (DirectoryInfo tag) come before files (FileInfo
    ''' tag) in any column; otherwise items are compared by the column's value, with Nothing first,
    ''' through IComparable.CompareTo.
    ''' </summary>
    Public Class FileSystemSortComparer
        Implements System.Collections.IComparer

        ''' <summary>
        ''' The column this comparer was built for; it decides whether the main text or a sub-item
        ''' value is compared.
        ''' </summary>
        Private column As Infragistics.Win.UltraWinListView.UltraListViewColumnBase
        Public Sub New(ByVal column As Infragistics.Win.UltraWinListView.UltraListViewColumnBase)
            Me.column = column
        End Sub

        Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim xItem As Infragistics.Win.UltraWinListView.UltraListViewItem = DirectCast(x, Infragistics.Win.UltraWinListView.UltraListViewItem)
            Dim yItem As Infragistics.Win.UltraWinListView.UltraListViewItem = DirectCast(y, Infragistics.Win.UltraWinListView.UltraListViewItem)
            'If they are the same instance, they are equal
            If xItem Is yItem Then
                Return 0
            End If
            'If the x item is a directory and the y item is not, then x is less than y


            If TypeOf xItem.Tag Is System.IO.DirectoryInfo AndAlso TypeOf yItem.Tag Is System.IO.FileInfo Then
                ' A folder compared with a file returns -1 before any value is read, so folders
                ' stay ahead of files in every column.
                Return -1
            End If

            'If the y item is a directory and the x item is not, then x is greater
            'than y
            If TypeOf yItem.Tag Is System.IO.DirectoryInfo AndAlso TypeOf xItem.Tag Is System.IO.FileInfo Then
                Return 1
            End If

            'Otherwise use the base comparer to compare the two items


            'Resolve the value that we are sorting on
            Dim xResolvedValue As Object = Nothing
            Dim yResolvedValue As Object = Nothing

            Dim xIComparable As System.IComparable
            Dim yIComparable As System.IComparable
            Dim iReturn As Integer = 0
            Dim mainColumn As Infragistics.Win.UltraWinListView.UltraListViewMainColumn = Nothing
            Dim subItemColumn As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = Nothing
            ' ListView control's columns come in two flavors (both are derived from UltraListViewColumnBase):
            '
            ' 1. UltraListViewMainColumn - You would only ever have one of these
            ' 2. UltraListViewSubItemColumn - You can have 0 or more of these
            '
            ' First, determine whether the column that we are sorting on is a 
            ' subitem column or the main column. If it's a main column then it
            ' does not have a SubItemIndex integer.
            '
            If TypeOf Me.column Is Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn Then
                'Convert the column to the subitem column
                subItemColumn = CType(Me.column, Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn)
                'Resolve the cell value that we are currently sorting on
                xResolvedValue = xItem.SubItems(subItemColumn).Value
                yResolvedValue = yItem.SubItems(subItemColumn).Value
            End If

            ' Comparing on the main column uses each item's Value, which is the file or folder
            ' name.
            If TypeOf Me.column Is Infragistics.Win.UltraWinListView.UltraListViewMainColumn Then
                'Resolve the cell value that we are currently sorting on
                xResolvedValue = xItem.Value
                yResolvedValue = yItem.Value
            End If

            'Check for nothing values, as nulls are not sortable
            If xResolvedValue Is Nothing And yResolvedValue Is Nothing Then
                ' Nothing sorts first, and two folder items, both without a size, compare as 0.
                Return 0
            ElseIf xResolvedValue Is Nothing And Not (yResolvedValue Is Nothing) Then
                Return -1
            ElseIf yResolvedValue Is Nothing And Not (xResolvedValue Is Nothing) Then
                Return 1
            End If
            'Compare the two items
            xIComparable = CType(xResolvedValue, System.IComparable)
            yIComparable = CType(yResolvedValue, System.IComparable)
            ' Sizes come from Math.Ceiling as numbers, so 2 and 10 compare numerically, with 2
            ' first, rather than as text.
            If Not (xIComparable Is Nothing) And Not (yIComparable Is Nothing) Then
                iReturn = xIComparable.CompareTo(yIComparable)
            End If
            Return iReturn
        End Function
    End Class
    ''' <summary>
    ''' Orders list groups by their Tag values. GetGroup sets each tag to the group's key string, so
    ''' groups sort by String.CompareTo, with A before B.
    ''' </summary>
    Public Class GroupByValueSortComparer
        Implements System.Collections.IComparer

        'Compares two listview groups and determines sort order.
        Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim xGroup As Infragistics.Win.UltraWinListView.UltraListViewGroup = DirectCast(x, Infragistics.Win.UltraWinListView.UltraListViewGroup)
            Dim yGroup As Infragistics.Win.UltraWinListView.UltraListViewGroup = DirectCast(y, Infragistics.Win.UltraWinListView.UltraListViewGroup)
            'If they are the same instance, they are equal
            If xGroup Is yGroup Then
                Return 0
            End If

            'Get the tag values for the x and y groups.  Use IComparable
            Dim xIComparable As System.IComparable = CType(xGroup.Tag, System.IComparable)
            Dim yIComparable As System.IComparable = CType(yGroup.Tag, System.IComparable)

            'Compare the two groups
            If Not (xIComparable Is Nothing) And Not (yIComparable Is Nothing) Then
                Return xIComparable.CompareTo(yIComparable)
            Else
                ' When either tag is Nothing or not IComparable, the pair counts as equal.
                Return 0
            End If
        End Function
    End Class
#End Region

End Class
