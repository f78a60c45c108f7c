' Shows the saved transparency states as a list and passes the user's state actions to a
' SetTransparency object handed in through the write-only property before the form is shown. On
' load it restores its position, size and restore-camera toggle from the registry, pulls the
' position back onto the visible screen area, and fills the list from the saved state strings.
' Double-clicking applies a state, editing a label renames one, and the buttons save, overwrite,
' delete or clear states, with the list rebuilt after each change. On close it writes its layout
' back and calls Terminate with the toggle's value.
Option Strict Off
Option Explicit On

Public Class dlgTransparencyList
    ''' <summary>
    ''' Dereferenced without checks by Activated, Load and every handler, so it must be assigned
    ''' through IPROSetTransparency before the form is shown.
    ''' </summary>
    Private m_cSetTransparency As SetTransparency

    Public Sub New()

        ' This call is required by the designer.

        Call LorraRia.Utils.setActiveLanguage()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public WriteOnly Property IPROSetTransparency() As SetTransparency
        Set(ByVal Value As SetTransparency)
            m_cSetTransparency = Value
        End Set
    End Property

    Private Sub dlgTransparencyList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The current designer value is passed as the default, so when no setting exists yet the
        ' layout stays as designed; Val turns the stored text back into a number.
        Me.Top = Val(GetSetting("IronPROXT-TransparencyList", "Dialog", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("IronPROXT-TransparencyList", "Dialog", "Left", CStr(Me.Left)))
        Me.Width = Val(GetSetting("IronPROXT-TransparencyList", "Dialog", "Width", CStr(Me.Width)))
        Me.Height = Val(GetSetting("IronPROXT-TransparencyList", "Dialog", "Height", CStr(Me.Height)))

        ' Assicura che la finestra non sia al di fuori dello schermo
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            ' The fallback uses half the primary screen's size, e.g. a 1920-pixel-wide primary
            ' screen puts Left at 960.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        ' The bounds are those of all screens together, so a position on a secondary monitor is
        ' kept.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        ' The default of 1 leaves the toggle checked when nothing is stored; any nonzero stored
        ' value checks it.
        ToggleRestoreCamera.Checked = (Val(GetSetting("IronPROXT-TransparencyList", "Dialog", "RestoreCamera", CStr(1))) <> 0)

        ImageList.Images.Clear()
        ' Every list item uses image index 0, so this single image is the icon for all states.
        ImageList.Images.Add("0", My.Resources.IsolateState)

        ' The column must exist before UpdateList adds items.
        initListViewVisibility()
        Call UpdateList()
    End Sub

    Private Sub dlgTransparencyList_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires each time the dialog regains focus, so the two buttons follow whatever
        ' selection was made in the meantime.
        If m_cSetTransparency.SelectionIsActive() Then
            btnSetTransparent.Enabled = True
            btnSetSolid.Enabled = True
        Else
            btnSetTransparent.Enabled = False
            btnSetSolid.Enabled = False
        End If
    End Sub

    ' Save settings in registry
    Private Sub dlgTransparencyList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveSetting("IronPROXT-TransparencyList", "Dialog", "Top", CStr(Me.Top))
        SaveSetting("IronPROXT-TransparencyList", "Dialog", "Left", CStr(Me.Left))
        SaveSetting("IronPROXT-TransparencyList", "Dialog", "Width", CStr(Me.Width))
        SaveSetting("IronPROXT-TransparencyList", "Dialog", "Height", CStr(Me.Height))
        ' Stored as a number so that the Val test on load can read it back.
        SaveSetting("IronPROXT-TransparencyList", "Dialog", "RestoreCamera", CStr(Val(ToggleRestoreCamera.Checked)))

        m_cSetTransparency.Terminate(ToggleRestoreCamera.Checked)
    End Sub

    Private Sub dlgVisibilityList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Keeps the single column 4 pixels narrower than the list; any error during resizing
            ' is ignored.
            If LVStatusVisibility.Columns.Count > 0 Then LVStatusVisibility.Columns(0).Width = LVStatusVisibility.Width - 4
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateList()
        LVStatusVisibility.Items.Clear()
        ' Each entry has the form key|name, e.g. "3|Front" gives key and Tag "3" and displayed
        ' text "Front"; when nothing is returned the list stays empty.
        Dim asStatusName() As String = m_cSetTransparency.GetTransparencyStatesSaved()
        If Not asStatusName Is Nothing Then
            For idx As Integer = 0 To asStatusName.Length - 1
                Dim asSplitName() As String = asStatusName(idx).Split("|"c)
                Dim cItem As ListViewItem = LVStatusVisibility.Items.Add(key:=asSplitName(0), text:=asSplitName(1), imageIndex:=0)
                cItem.Tag = asSplitName(0)
            Next
        End If
        ' After a rebuild nothing is selected, so these buttons stay off until the selection
        ' handler enables them.
        btnDeleteStatus.Enabled = False
        btnSaveState.Enabled = False
        btnDeleteStatus.Enabled = False
    End Sub

    Private Sub initListViewVisibility()
        LVStatusVisibility.Columns.Add(My.Resources.SNVISIBILITYNAME)
        LVStatusVisibility.Columns(0).Width = LVStatusVisibility.Width - 4
        LVStatusVisibility.SelectedItems.Clear()
    End Sub

    Private Sub LVStatusVisibility_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVStatusVisibility.SelectedIndexChanged
        If Not LVStatusVisibility.SelectedItems Is Nothing Then
            ' The buttons are only enabled here; clearing the selection does not disable them
            ' again, only UpdateList does.
            If LVStatusVisibility.SelectedItems.Count > 0 Then
                btnDeleteStatus.Enabled = True
                btnSaveState.Enabled = True
                btnDeleteStatus.Enabled = True
            End If
        End If
    End Sub

    Private Sub LVStatusVisibility_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LVStatusVisibility.MouseDoubleClick
        If Not LVStatusVisibility.SelectedItems Is Nothing Then
            If LVStatusVisibility.SelectedItems.Count > 0 Then
                ' The state is looked up by its key in Tag, not by the displayed text, so it can
                ' still be applied after a rename; the status label then shows the name.
                m_cSetTransparency.ApplyTransparencyState(CStr(LVStatusVisibility.SelectedItems(0).Tag), ToggleRestoreCamera.Checked)
                tsLabel.Text = LVStatusVisibility.SelectedItems(0).Text
            End If
        End If
    End Sub

    Private Sub LVStatusVisibility_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles LVStatusVisibility.AfterLabelEdit
        Dim sNewName As String = e.Label
        ' e.Label is Nothing when the edit leaves the text unchanged, and Nothing compares equal
        ' to "" in VB, so that case is cancelled as well.
        If Not sNewName = "" Then
            Dim sOldName As String = LVStatusVisibility.Items.Item(e.Item).Text
            If Not sOldName = sNewName Then
                ' Renames by key; any result other than True cancels the edit, so the item goes
                ' back to its old text.
                Select Case m_cSetTransparency.RenameTransparencyState(CStr(LVStatusVisibility.Items.Item(e.Item).Tag), sNewName)
                    Case True
                    Case Else
                        e.CancelEdit = True
                End Select
            Else
                e.CancelEdit = True
            End If
        Else
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Despite the handler's name, it is bound to btnSetSolid.
    ''' </summary>
    Private Sub BtnHideUnselected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetSolid.Click
        Call m_cSetTransparency.SetSelectionSolid()
    End Sub

    Private Sub BtnHideSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetTransparent.Click
        Call m_cSetTransparency.SetSelectionTransparent()
    End Sub

    Private Sub btnSaveNewState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveNewState.Click
        ' The current item count is passed to the helper, e.g. 3 when three states are listed; the
        ' rebuild then shows the new entry.
        m_cSetTransparency.SaveNewTransparencyStatus(LVStatusVisibility.Items.Count)
        Call UpdateList()
    End Sub

    Private Sub BtnDeleteAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDeleteAll.Click
        m_cSetTransparency.DeleteAllTransparencyStates()
        Call UpdateList()
    End Sub

    Private Sub btnDeleteStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteStatus.Click
        If Not LVStatusVisibility.SelectedItems Is Nothing Then
            If LVStatusVisibility.SelectedItems.Count > 0 Then
                ' Deletes by key; the rebuild that follows clears the selection and disables the
                ' buttons.
                m_cSetTransparency.DeleteTransparencyState(CStr(LVStatusVisibility.SelectedItems(0).Tag))
                Call UpdateList()
            End If
        End If
    End Sub

    Private Sub btnSaveState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveState.Click
        If Not LVStatusVisibility.SelectedItems Is Nothing Then
            If LVStatusVisibility.SelectedItems.Count > 0 Then
                ' Overwrites the contents of the selected state, identified by its key.
                m_cSetTransparency.UpdateTransparencyStatus(CStr(LVStatusVisibility.SelectedItems(0).Tag))
            Else
                m_cSetTransparency.GetTransparencyStatesSaved()
            End If
        Else
            m_cSetTransparency.GetTransparencyStatesSaved()
        End If
    End Sub

    Private Sub dlgVisibilityList_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseHover, BtnDeleteAll.MouseHover, btnDeleteStatus.MouseHover, btnSaveNewState.MouseHover, btnSaveState.MouseHover, btnSetSolid.MouseHover, btnSetTransparent.MouseHover
        ' Hovering over the form or any of these buttons moves focus to the dialog.
        Focus()
    End Sub

    Private Sub LVStatusVisibility_MouseEnter(sender As Object, e As EventArgs) Handles LVStatusVisibility.MouseEnter

    End Sub
End Class
