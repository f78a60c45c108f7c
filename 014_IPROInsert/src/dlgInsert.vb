' Runs a dialog that lets the user pick an .ics file from the user library folder and passes it to
' the IPROInsert object, which inserts or replaces an element or creates a catalog entry. A folder
' tree inside a drop-down popup is filled level by level as nodes expand. Choosing a folder or
' file node fills the models list view, and choosing a list item sets m_strSelectedFile, which
' PlaceElement or CreateCatalogEntry then consumes. Position, sizes, view style, toggles and the
' last file are stored with SaveSetting under the "IronPROXT-IPROInsert" / "Dialog" keys and read
' back on Load. The caller must set the IPROInsert, OnEdit, LibraryFileName and
' OpenToCreateCatalogEntry properties before the form loads, because Load reads them all. The
' m_bOnInit and m_bDontUpdate flags keep handlers from reacting to changes the code makes itself.
Option Strict Off
Option Explicit On
Imports IPROMain
Imports System.Drawing
Imports System.IO

Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors

Public Class dlgInsert

#Region "Win32 API Declarations.."

    ''' <summary>
    ''' Takes the window handle as Integer; it returns focus to the host frame when the dialog
    ''' closes and to the host application before a key is posted.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' Declared with lParam as a by-reference string in VB marshalling; the only caller passes
    ''' Nothing.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, _
            ByVal wMsg As Integer, _
            ByVal wParam As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lParam As String) As Integer

    Private Const WM_KEYUP As Integer = &H101
    ''' <summary>
    ''' The key-down message and F10 virtual-key code posted by btnTriBall_Click; only the key-down
    ''' message is sent.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const VK_F10 As Integer = &H79
#End Region

    ''' <summary>
    ''' True while UpdateDialogAfterTreeSelection runs, so re-entrant calls return at once and the
    ''' list item activations it causes skip UltraListViewModels_ItemActivated.
    ''' </summary>
    Private m_bDontUpdate As Boolean
    ''' <summary>
    ''' True when the dialog edits an existing element. PlaceElement clears it after a replace, so
    ''' later Ok, Apply and Cancel clicks take the new-placement branches.
    ''' </summary>
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' True for most of Load, so ToggleLinkStatus_CheckedChanged neither saves the setting nor
    ''' clears the previous file while Load sets the toggle from the element.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Host object behind every insert, replace, attachment and catalog call; the close handler,
    ''' Load in edit mode and each button dereference it.
    ''' </summary>
    Private m_cIPROInsert As IPROInsert
    ''' <summary>
    ''' Full path of the chosen .ics file. PopulateTreviewNodes shortens it to a library-relative
    ''' path, and UpdateDialogAfterTreeSelection sets it back to a full path when it selects a list
    ''' item.
    ''' </summary>
    Private m_strSelectedFile As String
    ''' <summary>
    ''' Last file handed to InsertElement or ReplaceElement. PlaceElement does nothing while it
    ''' equals m_strSelectedFile and an element exists.
    ''' </summary>
    Private m_strPrevSelectedFile As String
    ''' <summary>
    ''' Switches Load and btnOk_Click to the catalog-entry branch, which hides the placement
    ''' controls.
    ''' </summary>
    Private m_bOpenToCreateCatalogEntry As Boolean

    Public Property OnEdit() As Boolean
        Get
            OnEdit = m_bOnEdit
        End Get
        Set(ByVal newValue As Boolean)
            m_bOnEdit = newValue
        End Set
    End Property

    Public WriteOnly Property IPROInsert() As IPROInsert
        Set(ByVal newValue As IPROInsert)
            m_cIPROInsert = newValue
        End Set
    End Property

    ''' <summary>
    ''' Initial file to select. If it is empty and the dialog is not in edit mode, Load falls back
    ''' to the saved SelectedFile setting. In catalog mode Load ignores it.
    ''' </summary>
    Public WriteOnly Property LibraryFileName() As String
        Set(ByVal newValue As String)
            m_strSelectedFile = newValue
        End Set
    End Property


    Public WriteOnly Property OpenToCreateCatalogEntry() As Boolean
        Set(ByVal newValue As Boolean)
            m_bOpenToCreateCatalogEntry = newValue
        End Set
    End Property

    ''' <summary>
    ''' setActiveLanguage is called before InitializeComponent, so it has already run when the
    ''' designer code builds the controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call Utils.setActiveLanguage()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Saves Top, Left and Width but not Height, because PopulateComboAttachments fixes the height.
    ''' Then it gives focus back to the host frame window and disposes the form. Any exception is
    ''' swallowed, so closing never fails, but Dispose is skipped if reading the frame handle
    ''' throws.
    ''' </summary>
    Private Sub dlgInsert_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim iHwnd As Integer
        SaveSetting("IronPROXT-IPROInsert", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-IPROInsert", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-IPROInsert", "Dialog", "Width", Me.Width)
        'SetFocus to main
        Try
            iHwnd = m_cIPROInsert.IZBase.Frame.HWND
            apiSetFocus(iHwnd)
            Me.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores stored layout and toggles, then takes one of two branches: a normal placement,
    ''' where Ok and Apply stay disabled until a file is chosen, or catalog mode. Both branches
    ''' build the tree and try to reselect the remembered file.
    ''' </summary>
    Private Sub dlgInsert_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iViewType As Integer

        ' Settings come back as strings. Val turns them into numbers, and any nonzero number
        ' checks the toggle; the default 1 checks it on first run.
        ToggleTriBall.Checked = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "TriBall", 1))
        Me.Top = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "Width", Me.Width))
        ' The area of all screens is checked. A position past its right or bottom edge moves to
        ' half the primary screen size, and one before its left or top edge moves back onto it.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        ' Restores the saved link state. In edit mode this is overwritten further down by the
        ' element's own IsLinked.
        ToggleLinkStatus.Checked = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "Linked", 0))

        ' The keys are added in order, so the integer image indexes used on nodes map as 0 root
        ' drive, 1 closed folder, 2 open folder, 3 folder that denied access, 4 .ics file.
        ImageListTree.Images.Clear()
        ImageListTree.Images.Add("0", My.Resources.HD)
        ImageListTree.Images.Add("1", My.Resources.Folder)
        ImageListTree.Images.Add("2", My.Resources.FolderOpen)
        ImageListTree.Images.Add("3", My.Resources.FolderErr)
        ImageListTree.Images.Add("4", My.Resources.ICS)

        m_bOnInit = True

        UltraListViewModels.Width = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "ListView_W", UltraListViewModels.Width))
        UltraListViewModels.Height = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "ListView_H", UltraListViewModels.Height))

        ' The view handlers save the enum's numeric text, which Val turns back into the style.
        ' Tiles is the default when nothing is stored.
        iViewType = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "View", UltraListViewStyle.Tiles))
        UltraListViewModels.View = iViewType

        Dim iTreeWidth As Integer = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "TreeView_W", TreeFolders.Width))
        Dim iTreeHeight As Integer = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "TreeView_H", TreeFolders.Height))
        ' Applies the tree size last saved by PopUpContainerFolders_AfterDropDownResize to the
        ' folder popup.
        PopupContainerFolders.PreferredDropDownSize = New Drawing.Size(iTreeWidth, iTreeHeight)

        ' Icon and item sizes are scaled by 1.4, and the Single values round when converted to
        ' Integer: 1.4 × 87 = 121.8 becomes 122, and 1.4 × 90.5 = 126.7 becomes 127.
        UltraListViewModels.ViewSettingsIcons.ImageSize = New Size(1.4 * 87, 1.4 * 87)
        UltraListViewModels.ViewSettingsIcons.Spacing = New Size(0, 0)
        UltraListViewModels.ViewSettingsIcons.ItemSize = New Size(1.4 * 90.5, 1.4 * 90.5)

        ' Placement mode. TriBall, Apply and Ok stay disabled until UpdateDialogAfterTreeSelection
        ' or UltraListViewModels_ItemActivated records a file.
        If Not m_bOpenToCreateCatalogEntry Then

            btnTriBall.Enabled = False
            btnApply.Enabled = False
            btnOk.Enabled = False

            If Not m_bOnEdit Then
                If m_strSelectedFile = "" Then
                    m_strSelectedFile = GetSetting("IronPROXT-IPROInsert", "Dialog", "SelectedFile", "")
                End If
            Else
                ' In edit mode the current file counts as already placed, so pressing Ok without
                ' picking another file makes PlaceElement do nothing.
                m_strPrevSelectedFile = m_strSelectedFile
                ToggleLinkStatus.Checked = m_cIPROInsert.IsLinked
            End If

            ' The tree root and first level must exist before PopulateTreviewNodes, which looks up
            ' nodes by key starting from the root.
            PopulateTreeFolder()
            If m_strSelectedFile <> "" Then
                ' A file that cannot be reached in the tree, for example one outside the user
                ' library, is dropped, so nothing is preselected.
                If Not PopulateTreviewNodes() Then m_strSelectedFile = ""
            End If
        Else
            ToggleTriBall.Visible = False
            btnTriBall.Visible = False
            btnApply.Visible = False
            btnOk.Enabled = True
            m_strSelectedFile = GetSetting("IronPROXT-IPROInsert", "Dialog", "SelectedFile", "")
            PopulateTreeFolder()
            If m_strSelectedFile <> "" Then
                If Not PopulateTreviewNodes() Then m_strSelectedFile = ""
            End If
        End If

        m_bOnInit = False

    End Sub

    ''' <summary>
    ''' Clearing the previous file makes the next PlaceElement place the same file again, so the new
    ''' link state takes effect. The value is saved as a number, like the other toggles.
    ''' </summary>
    Private Sub ToggleLinkStatus_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToggleLinkStatus.CheckedChanged
        If m_bOnInit Then Exit Sub
        m_strPrevSelectedFile = ""
        SaveSetting("IronPROXT-IPROInsert", "Dialog", "Linked", Val(ToggleLinkStatus.Checked))
    End Sub


    ''' <summary>
    ''' Saves the selection first so the next opening restores it. In placement mode, when m_bOnEdit
    ''' is false (including after PlaceElement cleared it on a replace), the constraint is applied
    ''' to attachments after placing.
    ''' </summary>
    Private Sub btnOk_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btnOk.Click
        SaveSetting("IronPROXT-IPROInsert", "Dialog", "SelectedFile", m_strSelectedFile)

        If Not m_bOpenToCreateCatalogEntry Then
            Call PlaceElement()
            If Not m_bOnEdit Then
                Call m_cIPROInsert.ApplyConstraintToAttachments()
            End If
        Else
            Call m_cIPROInsert.CreateCatalogEntry(m_strSelectedFile)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Places the element and keeps the dialog open. For a new placement it refreshes the
    ''' attachment combos, which also sets the dialog height.
    ''' </summary>
    Private Sub btnApply_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btnApply.Click

        SaveSetting("IronPROXT-IPROInsert", "Dialog", "SelectedFile", m_strSelectedFile)
        Call PlaceElement()
        If Not m_bOnEdit Then
            Call PopulateComboAttachments()
        End If
    End Sub

    Private Sub ToggleTriBall_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting("IronPROXT-IPROInsert", "Dialog", "TriBall", Val(ToggleTriBall.Checked))
    End Sub

    ''' <summary>
    ''' For a new placement where an element already exists, for example after Apply, the attachment
    ''' constraint is applied before closing, as Ok does.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        If Not m_bOnEdit Then
            If Not m_cIPROInsert.IZElement Is Nothing Then
                m_cIPROInsert.ApplyConstraintToAttachments()
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows license information for IronPROXT.lic in the application folder. The version text is
    ''' Major.Minor.Revision, for example 3.1.5, with the build number left out.
    ''' </summary>
    Private Sub btnInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnInfo.Click
        Dim objIPROLic As New IPROMain.IPROLic(m_cIPROInsert.IZBase)

        Call objIPROLic.showInformations((Utils.GetAppFolder & "\IronPROXT.lic"), My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        objIPROLic = Nothing
    End Sub

    ''' <summary>
    ''' Focuses the host application window and posts an F10 key-down to it. PostMessage queues the
    ''' message and returns, so the dialog stays responsive.
    ''' </summary>
    Private Sub btnTriBall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnTriBall.Click
        Dim iHwnd As Integer
        iHwnd = m_cIPROInsert.Page.application.HWND
        apiSetFocus(iHwnd)
        Dim tempRefParam As String = Nothing
        apiPostMessage(iHwnd, WM_KEYDOWN, VK_F10, tempRefParam)   'insert F10 Keyboard input
    End Sub

    ''' <summary>
    ''' IsUpdating skips the change that PopulateComboAttachments makes inside
    ''' BeginUpdate/EndUpdate. The master combo passes m_bOnEdit, while the slave combo always
    ''' passes False.
    ''' </summary>
    Private Sub ComboMasterAttachments_ValueChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboMasterAttachments.ValueChanged
        If Not ComboMasterAttachments.IsUpdating Then
            Call m_cIPROInsert.ChangeMasterAttachment(ComboMasterAttachments.SelectedItem.DataValue, m_bOnEdit)
        End If
    End Sub

    Private Sub ComboSlaveAttachments_ValueChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSlaveAttachments.ValueChanged
        If Not ComboSlaveAttachments.IsUpdating Then
            Call m_cIPROInsert.ChangeSlaveAttachment(ComboSlaveAttachments.SelectedItem.DataValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Details view also auto-fits all columns to their items and shows sort indicators; the other
    ''' views only switch style. Each view button saves the numeric view style.
    ''' </summary>
    Private Sub tsListDetails_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsListDetails.Click
        UltraListViewModels.View = UltraListViewStyle.Details
        UltraListViewModels.ViewSettingsDetails.AutoFitColumns = AutoFitColumns.ResizeAllColumns
        UltraListViewModels.ViewSettingsDetails.ColumnAutoSizeMode = ColumnAutoSizeMode.AllItems
        UltraListViewModels.ViewSettingsDetails.ColumnsShowSortIndicators = True
        SaveSetting("IronPROXT-IPROInsert", "Dialog", "View", CType(UltraListViewModels.View, String))
    End Sub

    Private Sub tsListIcons_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsListIcons.Click
        UltraListViewModels.View = UltraListViewStyle.Icons
        SaveSetting("IronPROXT-IPROInsert", "Dialog", "View", CType(UltraListViewModels.View, String))
    End Sub

    Private Sub tsListTiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsListTiles.Click
        UltraListViewModels.View = UltraListViewStyle.Tiles
        SaveSetting("IronPROXT-IPROInsert", "Dialog", "View", CType(UltraListViewModels.View, String))
    End Sub

#Region "Tree Folders.."

    ''' <summary>
    ''' The combo stands in for the closed popup. Clicking it hides the combo and drops the tree
    ''' down with focus, and DropBtnFolders_ClosedUp shows the combo again.
    ''' </summary>
    Private Sub ComboFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboFolder.Click
        ComboFolder.Visible = False
        DropBtnFolders.DropDown()
        TreeFolders.Focus()
    End Sub

    Private Sub DropBtnFolders_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DropBtnFolders.Click
        DropBtnFolders.DropDown()
        TreeFolders.Focus()
    End Sub

    Private Sub DropBtnFolders_ClosedUp(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DropBtnFolders.ClosedUp
        ComboFolder.Visible = True
    End Sub

    ''' <summary>
    ''' Tree selection can change only while the popup is open. AfterSelect also ignores
    ''' closed-popup selections, so the load path calls UpdateDialogAfterTreeSelection directly.
    ''' </summary>
    Private Sub TreeFolders_BeforeSelect(ByVal eventSender As System.Object, ByVal eventArgs As Infragistics.Win.UltraWinTree.BeforeSelectEventArgs) Handles TreeFolders.BeforeSelect
        If Not DropBtnFolders.IsDroppedDown Then
            eventArgs.Cancel = True
        End If
    End Sub

    Private Sub TreeFolders_AfterSelect(ByVal eventSender As System.Object, ByVal eventArgs As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeFolders.AfterSelect
        Dim cNode As UltraTreeNode
        If Not DropBtnFolders.IsDroppedDown Then Exit Sub
        cNode = eventArgs.NewSelections(0)
        Call UpdateDialogAfterTreeSelection(cNode)
    End Sub

    ''' <summary>
    ''' A file node stands for its parent folder plus that file, and a folder node for the folder
    ''' alone. When the folder holds .ics files, it shows the folder name, fills the list if needed,
    ''' activates the file or the first item, records m_strSelectedFile, enables the buttons and
    ''' closes the popup. Any exception is swallowed.
    ''' </summary>
    Private Sub UpdateDialogAfterTreeSelection(ByVal cNode As UltraTreeNode)

        Try
            If m_bDontUpdate Then Exit Sub
            If TreeFolders.IsUpdating Then Exit Sub

            TreeFolders.BeginUpdate()

            Dim strSelectecFile As String = ""
            Dim cSelDirectoryInfo As DirectoryInfo = Nothing

            Debug.Print("Called TreeFolders_AfterSelect")

            ' Set before any item is activated below, so UltraListViewModels_ItemActivated returns
            ' early and this method fills ComboElement itself.
            m_bDontUpdate = True

            If TypeOf cNode.Tag Is FileInfo Then
                strSelectecFile = cNode.Key
                Debug.Print(strSelectecFile)
                ' File nodes are only ever added under a folder node by PopulateNodesCollection,
                ' so the parent's tag is that folder's DirectoryInfo.
                cSelDirectoryInfo = cNode.Parent.Tag
            ElseIf TypeOf cNode.Tag Is DirectoryInfo Then
                cSelDirectoryInfo = cNode.Tag
            End If

            If cSelDirectoryInfo IsNot Nothing Then

                Dim aFileInfo() As FileInfo = cSelDirectoryInfo.GetFiles("*.ics")

                If aFileInfo.Length > 0 Then

                    If ComboFolder.Items.Count = 0 Then
                        ComboFolder.Items.Add(cSelDirectoryInfo.Name)
                        ComboFolder.SelectedIndex = 0
                    Else
                        ComboFolder.Items.Item(0) = cSelDirectoryInfo.Name
                    End If
                    DropBtnFolders.Text = cSelDirectoryInfo.Name

                    If m_strSelectedFile <> "" Then
                        ' Folder part of the current selection, for example
                        ' "C:\Lib\Pipes\Elbow.ics" gives "C:\Lib\Pipes\". The list is rebuilt only
                        ' when that differs from the chosen folder plus "\" or when the list is
                        ' empty.
                        Dim strFoldername As String = m_strSelectedFile.Replace(IO.Path.GetFileName(m_strSelectedFile), "")
                        If cSelDirectoryInfo.FullName & "\" <> strFoldername Or UltraListViewModels.Items.Count = 0 Then
                            Call populateListView(UltraListViewModels, cSelDirectoryInfo)
                        End If
                    Else
                        Call populateListView(UltraListViewModels, cSelDirectoryInfo)
                    End If

                    If UltraListViewModels.Items.Count > 0 Then
                        ' With a folder chosen, the first item wins. With a file chosen, its item
                        ' is found by the node key, because both tree file nodes and list items
                        ' are keyed by the full path.
                        If strSelectecFile = "" Then
                            Dim cItem As UltraListViewItem = UltraListViewModels.Items(0)
                            cItem.Activate()
                            m_strSelectedFile = cItem.Key
                            ComboElement.Items.Clear()
                            ComboElement.Items.Add(cItem.Text)
                            ComboElement.SelectedIndex = 0
                        Else
                            Dim cItem As UltraListViewItem = UltraListViewModels.Items(strSelectecFile)
                            cItem.Activate()
                            m_strSelectedFile = strSelectecFile
                            ComboElement.Items.Clear()
                            ' Shows the name without extension, the same text populateListView
                            ' stores as the item value.
                            ComboElement.Items.Add(IO.Path.GetFileNameWithoutExtension(strSelectecFile))
                            ComboElement.SelectedIndex = 0
                        End If
                    End If

                    Debug.Print("Selected File:   " & m_strSelectedFile)

                    TreeFolders.ActiveNode = cNode
                    cNode.Selected = True

                    btnTriBall.Enabled = True
                    btnApply.Enabled = True
                    btnOk.Enabled = True

                    ' Closing the popup raises ClosedUp, which makes ComboFolder visible again.
                    DropBtnFolders.CloseUp()

                Else
                    ' For a folder without .ics files, the list, the recorded file and the buttons
                    ' stay as they were; only the tree's active node is set to its first selected
                    ' node.
                    cNode = TreeFolders.SelectedNodes(0)
                    If cNode IsNot Nothing Then
                        TreeFolders.ActiveNode = cNode
                        cNode.Selected = True
                    End If
                End If

            End If
        Catch ex As Exception
        End Try

        ' Reached after the body or a swallowed exception, but not after the two early exits,
        ' which come before BeginUpdate and before the flag is set.
        TreeFolders.EndUpdate()
        m_bDontUpdate = False

    End Sub

    ''' <summary>
    ''' Rebuilds the list with one item per .ics file in the folder. Each item is keyed by its full
    ''' path, and its value is the name with ".ics" removed, so "Elbow.ics" gives "Elbow". It
    ''' returns True only when a folder was given and listing finished; Nothing or an exception
    ''' gives False.
    ''' </summary>
    Private Function populateListView(ByVal cUltraLV As UltraListView, ByVal cDirectoryInfo As DirectoryInfo) As Boolean
        ' Cursor.Current shows the wait cursor during the listing; it is reset to the default at
        ' the end, even after an exception.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        populateListView = False

        If cUltraLV.Items.Count > 0 Then
            Try
                cUltraLV.Items.Clear()
            Catch ex As Exception

            End Try
        End If

        Try
            If cDirectoryInfo IsNot Nothing Then
                Dim aFileInfo() As FileInfo = cDirectoryInfo.GetFiles("*.ics")
                For iIndex As Integer = 0 To aFileInfo.Length - 1
                    Dim strInstancename As String = aFileInfo(iIndex).Name.Replace(".ics", "")
                    Dim tmpPicture As stdole.IPictureDisp
                    Dim bitmapImage As Image = Nothing
                    'get image
                    Try
                        ' The IZBase default member is called with the file's full path. A Nothing
                        ' result or any exception leaves that item without an image, but the item
                        ' is still added.
                        tmpPicture = m_cIPROInsert.IZBase(aFileInfo(iIndex).FullName)
                        If Not IsNothing(tmpPicture) Then
                            bitmapImage = ConvertImage.Convert(tmpPicture)
                        End If
                    Catch ex As Exception
                    End Try

                    'add cataloglist item
                    Dim cItem As Global.Infragistics.Win.UltraWinListView.UltraListViewItem
                    ' The full path as key is what UltraListViewModels_ItemActivated and
                    ' UpdateDialogAfterTreeSelection store in m_strSelectedFile.
                    cItem = New Global.Infragistics.Win.UltraWinListView.UltraListViewItem(aFileInfo(iIndex).FullName)
                    cItem.Value = strInstancename
                    cItem.Appearance.Image = bitmapImage
                    cUltraLV.Items.Add(cItem)
                Next iIndex
                populateListView = True
            End If

        Catch ex As Exception
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Function

    ''' <summary>
    ''' Writes the tree size only when it differs from the stored value. A missing value reads as 0,
    ''' so the first resize always saves. Load applies this size to the popup.
    ''' </summary>
    Private Sub PopUpContainerFolders_AfterDropDownResize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupContainerFolders.AfterDropDownResize
        Dim iWidth As Integer = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "TreeView_W", CStr(0)))
        Dim iHeight As Integer = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "TreeView_H", CStr(0)))

        If iWidth <> Me.TreeFolders.Width Then
            SaveSetting("IronPROXT-IPROInsert", "Dialog", "TreeView_W", Me.TreeFolders.Width)
        End If

        If iHeight <> Me.TreeFolders.Height Then
            SaveSetting("IronPROXT-IPROInsert", "Dialog", "TreeView_H", Me.TreeFolders.Height)
        End If

    End Sub

#End Region

#Region "Tree Models.."

    ''' <summary>
    ''' Works like the folder combo: it hides itself, drops the list view down and focuses it;
    ''' dropBtnModels_ClosedUp restores it.
    ''' </summary>
    Private Sub ComboElement_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboElement.Click
        ComboElement.Visible = False
        dropBtnModels.DropDown()
        UltraListViewModels.Focus()
    End Sub

    Private Sub dropBtnModels_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dropBtnModels.Click
        dropBtnModels.DropDown()
        UltraListViewModels.Focus()
    End Sub

    Private Sub dropBtnModels_ClosedUp(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dropBtnModels.ClosedUp
        ComboElement.Visible = True
    End Sub

    ''' <summary>
    ''' Handles a user choosing a model. It shows the name, keeps that item as the only selection,
    ''' enables the buttons, stores the item key as the selected file and closes the popup.
    ''' Activations during a refill or from UpdateDialogAfterTreeSelection are ignored.
    ''' </summary>
    Private Sub UltraListViewModels_ItemActivated(ByVal eventSender As System.Object, ByVal eventArgs As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs) Handles UltraListViewModels.ItemActivated

        If UltraListViewModels.IsUpdating Then Exit Sub
        If m_bDontUpdate Then Exit Sub
        If eventArgs.Item Is Nothing Then Exit Sub

        Debug.Print("Called UltraListViewModels_ItemActivated")

        Dim cItem As UltraListViewItem
        cItem = eventArgs.Item
        dropBtnModels.Text = cItem.Text
        ComboElement.Items.Clear()
        ComboElement.Items.Add(cItem.Text)
        ComboElement.SelectedIndex = 0
        ComboElement.Visible = True
        Me.UltraListViewModels.SelectedItems.Clear()
        UltraListViewModels.SelectedItems.Add(cItem)

        btnTriBall.Enabled = True
        btnApply.Enabled = True
        btnOk.Enabled = True
        m_strSelectedFile = cItem.Key
        dropBtnModels.CloseUp()
    End Sub

    ''' <summary>
    ''' Same change-only saving as the folder popup, here for the list view size restored in Load.
    ''' </summary>
    Private Sub PopUpContainerModels_AfterDropDownResize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupContainerModels.AfterDropDownResize
        Dim iWidth As Integer = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "ListView_W", CStr(0)))
        Dim iHeight As Integer = Val(GetSetting("IronPROXT-IPROInsert", "Dialog", "ListView_H", CStr(0)))

        If iWidth <> Me.UltraListViewModels.Width Then
            SaveSetting("IronPROXT-IPROInsert", "Dialog", "ListView_W", Me.UltraListViewModels.Width)
        End If

        If iHeight <> Me.UltraListViewModels.Height Then
            SaveSetting("IronPROXT-IPROInsert", "Dialog", "ListView_H", Me.UltraListViewModels.Height)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Clears the tree and adds a root keyed by the library path, plus one child per immediate
    ''' subfolder keyed by its full path and tagged with its DirectoryInfo. Deeper levels are added
    ''' only on expand. If the library cannot be listed, only the root remains.
    ''' </summary>
    Private Sub PopulateTreeFolder()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim strLibraryDirectory As String = Utils.GetUserLibraryFolder
        Dim cNode As UltraTreeNode
        Dim cDirectoryInfo As DirectoryInfo
        Dim cRootNode As UltraTreeNode

        ' clean nodes collection
        TreeFolders.Nodes.Clear()

        ' populate root
        cRootNode = TreeFolders.Nodes.Add(strLibraryDirectory, My.Resources.SN_USERLIBRARY)
        ' Images use indexes into ImageListTree as set up in Load: 0 is the drive, 1 and 2 are the
        ' closed and open folder.
        cRootNode.Override.NodeAppearance.Image = 0
        cRootNode.Override.ExpandedNodeAppearance.Image = 0

        'init all sub-nodes with selected name setting
        Try
            Dim cDirectoryInfoUserFolder As New DirectoryInfo(strLibraryDirectory)
            If cDirectoryInfoUserFolder IsNot Nothing Then
                Dim cSubDirectores() As System.IO.DirectoryInfo = cDirectoryInfoUserFolder.GetDirectories
                For Each cDirectoryInfo In cSubDirectores
                    Dim strKey As String = cDirectoryInfo.FullName
                    cNode = cRootNode.Nodes.Add(cDirectoryInfo.FullName, cDirectoryInfo.Name)
                    cNode.Tag = cDirectoryInfo
                    cNode.Override.NodeAppearance.Image = 1
                    cNode.Override.ExpandedNodeAppearance.Image = 2
                Next
            End If
        Catch ex As Exception
            'no subfolder under root, do nothing
        End Try

        ' Expanding the root raises BeforeExpand, but the root has no DirectoryInfo tag, so
        ' PopulateNodesCollection adds nothing to it.
        cRootNode.Expanded = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Skipped while the tree is updating, because PopulateTreviewNodes then calls
    ''' PopulateNodesCollection itself and its expansions must not populate again.
    ''' </summary>
    Private Sub TreeFolders_BeforeExpand(ByVal eventSender As Object, ByVal eventArgs As CancelableNodeEventArgs) Handles TreeFolders.BeforeExpand
        'POPULATE NODES ON DEMAND
        If TreeFolders.IsUpdating Then Exit Sub

        PopulateNodesCollection(eventArgs.TreeNode)
    End Sub

    ''' <summary>
    ''' A click on a collapsed node anywhere except its expansion indicator expands it, which fills
    ''' its children through BeforeExpand. Clicks on the indicator are left to the tree control.
    ''' </summary>
    Private Sub TreeFolders_MouseUp(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs) Handles TreeFolders.MouseUp
        Dim oTree As UltraTree
        Dim oPoint As Point
        Dim nodeUnderMouse As UltraTreeNode
        Dim clickedExpansionIndicator As ExpansionIndicatorUIElement

        oTree = DirectCast(eventSender, UltraTree)
        oPoint = New Point(eventArgs.X, eventArgs.Y)

        ' find node under mouse..
        nodeUnderMouse = oTree.GetNodeFromPoint(oPoint)

        ' expand node if expansionIndicator clicked
        If Not nodeUnderMouse Is Nothing AndAlso Not nodeUnderMouse.Expanded Then

            ' were we over the expansion indicator?
            clickedExpansionIndicator = Nothing

            ' expand the node if not on expansionindicator
            If Not TypeOf oTree.UIElement.ElementFromPoint(oPoint) Is ExpansionIndicatorUIElement Then
                nodeUnderMouse.Expanded = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills a folder node once, adding subfolders first and then .ics files. Keys already anywhere
    ''' in the tree are skipped. Nodes without a DirectoryInfo tag (root, files) and nodes that
    ''' already have children are left alone.
    ''' </summary>
    Private Sub PopulateNodesCollection(ByVal cParentNode As UltraTreeNode)
        Dim cDirectoryInfoCurrent As DirectoryInfo
        Dim cNewNode As UltraTreeNode

        If TypeOf cParentNode.Tag Is DirectoryInfo Then
            Try
                cDirectoryInfoCurrent = cParentNode.Tag
                If cDirectoryInfoCurrent Is Nothing Then Exit Sub

                ' Because of this check, a filled node is never refreshed; a folder changed on
                ' disk shows new content only after PopulateTreeFolder rebuilds the tree.
                If cParentNode.HasNodes Then Exit Sub
                'loop folders and prepare node objects
                Dim cSubDirectores() As System.IO.DirectoryInfo = cDirectoryInfoCurrent.GetDirectories
                For Each cDirectoryInfoSub As DirectoryInfo In cSubDirectores

                    Dim strKey As String = cDirectoryInfoSub.FullName

                    'add node
                    cNewNode = TreeFolders.GetNodeByKey(strKey)
                    If cNewNode Is Nothing Then
                        cNewNode = cParentNode.Nodes.Add(cDirectoryInfoSub.FullName, cDirectoryInfoSub.Name)
                        cNewNode.Tag = cDirectoryInfoSub
                        cNewNode.Override.NodeAppearance.Image = 1
                        cNewNode.Override.ExpandedNodeAppearance.Image = 2
                    End If
                Next

                ' Has its own Try, so a failure to list files still keeps the subfolders already
                ' added.
                Try
                    Dim aFileInfo() As FileInfo = cDirectoryInfoCurrent.GetFiles("*.ics")
                    If aFileInfo.Length > 0 Then
                        For Each cFileInfo As FileInfo In aFileInfo
                            Dim strKey As String = cFileInfo.FullName
                            cNewNode = TreeFolders.GetNodeByKey(strKey)
                            If cNewNode Is Nothing Then
                                cNewNode = cParentNode.Nodes.Add(cFileInfo.FullName, cFileInfo.Name)
                                cNewNode.Tag = cFileInfo
                                cNewNode.Override.NodeAppearance.Image = 4
                                cNewNode.Override.ExpandedNodeAppearance.Image = 4
                                ' File nodes get no expansion indicator because they never get
                                ' children.
                                cNewNode.Override.ShowExpansionIndicator = ShowExpansionIndicator.Never
                            End If
                        Next
                    End If
                Catch ex As Exception
                    'do nothing..
                End Try

                ' Expands only when something was added; an empty folder stays collapsed.
                If cParentNode.Nodes.Count > 0 Then cParentNode.Expanded = True
            Catch ex As Exception
                ' A folder that refuses listing gets the error image, index 3, as both its normal
                ' and expanded image; other exceptions are ignored.
                If TypeOf ex Is UnauthorizedAccessException Then
                    cParentNode.Override.NodeAppearance.Image = 3
                    cParentNode.Override.ExpandedNodeAppearance.Image = 3
                End If
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Opens the tree down to m_strSelectedFile. For library "C:\Lib" and file
    ''' "C:\Lib\Pipes\Elbow.ics", the parts are "Pipes" and "Elbow.ics". The Pipes node is filled,
    ''' the key grows to the file path, and the file node is found and passed to
    ''' UpdateDialogAfterTreeSelection. The result is True only when a node was reached.
    ''' </summary>
    Private Function PopulateTreviewNodes() As Boolean
        PopulateTreviewNodes = False
        Dim cNode As UltraTreeNode = Nothing
        Dim cDirectoryInfo As DirectoryInfo
        Dim strLibraryDirectory As String = Utils.GetUserLibraryFolder

        ' The trailing separator makes StartsWith match only a whole library folder and leaves no
        ' leading separator after Replace.
        If Not strLibraryDirectory.EndsWith(Path.DirectorySeparatorChar) Then strLibraryDirectory &= Path.DirectorySeparatorChar
        If m_strSelectedFile.StartsWith(strLibraryDirectory) Then

            ' The field stays relative until UpdateDialogAfterTreeSelection stores the full item
            ' key. Load clears it when this function returns False.
            m_strSelectedFile = m_strSelectedFile.Replace(strLibraryDirectory, "")

            Try
                Dim aPECollection As String() = m_strSelectedFile.Split(Path.DirectorySeparatorChar)
                Dim strSubFolder As String = ""
                Dim cRootNode As UltraTreeNode = TreeFolders.Nodes(0)
                If cRootNode IsNot Nothing Then
                    ' BeginUpdate makes TreeFolders_BeforeExpand skip the expansions done by
                    ' PopulateNodesCollection.
                    TreeFolders.BeginUpdate()
                    strSubFolder = strLibraryDirectory & aPECollection(0)
                    cDirectoryInfo = New DirectoryInfo(strSubFolder)
                    ' If a part is missing, the key stops growing, so every later lookup also
                    ' fails and cNode ends as Nothing.
                    For i As Integer = 1 To aPECollection.Length
                        cNode = TreeFolders.GetNodeByKey(strSubFolder)

                        If cNode IsNot Nothing Then
                            PopulateNodesCollection(cNode)
                            If i <= aPECollection.Length - 1 Then
                                strSubFolder &= Path.DirectorySeparatorChar & aPECollection(i)
                            End If
                        End If
                    Next i

                    ' Must come before UpdateDialogAfterTreeSelection, which returns at once while
                    ' the tree is updating.
                    TreeFolders.EndUpdate()

                    If cNode IsNot Nothing Then
                        Call UpdateDialogAfterTreeSelection(cNode)
                        cNode.Selected = True
                        cNode.BringIntoView()
                        PopulateTreviewNodes = True
                        Exit Function
                    End If

                End If
            Catch ex As Exception

            End Try
            TreeFolders.EndUpdate()
        End If

    End Function


    ''' <summary>
    ''' Does nothing when the same file is already placed. Otherwise it inserts when no element
    ''' exists, or replaces the existing one, using the current link toggle. A replace clears
    ''' m_bOnEdit, so the dialog then behaves as a new placement.
    ''' </summary>
    Private Sub PlaceElement()
        If m_strPrevSelectedFile = m_strSelectedFile And Not m_cIPROInsert.IZElement Is Nothing Then Exit Sub

        If m_cIPROInsert.IZElement Is Nothing Then
            Call m_cIPROInsert.InsertElement(m_strSelectedFile, ToggleLinkStatus.Checked)
        Else
            Call m_cIPROInsert.ReplaceElement(m_strSelectedFile, ToggleLinkStatus.Checked)
            m_bOnEdit = False
        End If

        m_strPrevSelectedFile = m_strSelectedFile
    End Sub

    ''' <summary>
    ''' When the host fills the attachment combos, the first entries are selected inside
    ''' BeginUpdate/EndUpdate, so the ValueChanged handlers skip them. Equal minimum and maximum
    ''' then lock the height at 180 with the attachment rows, or at 145 without them; the width
    ''' stays free.
    ''' </summary>
    Private Sub PopulateComboAttachments()
        If m_cIPROInsert.PopulateUltraComboWithAttachments(ComboMasterAttachments, ComboSlaveAttachments) Then
            ComboMasterAttachments.BeginUpdate()
            ComboSlaveAttachments.BeginUpdate()
            ComboMasterAttachments.SelectedIndex = 0
            ComboSlaveAttachments.SelectedIndex = 0
            ComboMasterAttachments.EndUpdate()
            ComboSlaveAttachments.EndUpdate()
            MaximumSize = New Drawing.Size(MaximumSize.Width, 180)
            MinimumSize = New Drawing.Size(MinimumSize.Width, 180)
            Height = 180
        Else
            MaximumSize = New Drawing.Size(MaximumSize.Width, 145)
            MinimumSize = New Drawing.Size(MinimumSize.Width, 145)
            Height = 145
        End If
    End Sub

End Class
