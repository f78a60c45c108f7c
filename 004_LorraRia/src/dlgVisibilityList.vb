''' <summary>
''' The form lists the saved visibility states that an IPROSetVisibility object reports, and hands
''' every user action to that object: applying, renaming, saving, deleting and showing or hiding the
''' selection. The caller must set the IPROSetVisibility property before the form loads, because
''' Load calls UpdateList and Activated reads SelectionIsActive through it. The window bounds and
''' the restore-camera toggle are read with GetSetting on load and written with SaveSetting on
''' close, under the "IronPROXT-VisibilityList" section. On close, Terminate is called with the
''' toggle. Each list row keeps its state key in Tag, taken from the first field of an "id|name"
''' string.
''' </summary>
Public Class dlgVisibilityList
    ''' <summary>
    ''' Every handler in the form calls through this field, so it stays Nothing until the property
    ''' below is assigned.
    ''' </summary>
    Private m_cSetVisibility As IPROSetVisibility

    Public Sub New()
        Call Utils.setActiveLanguage()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' The property is write-only and must be assigned before Show, since Load and Activated use
    ''' the field at once.
    ''' </summary>
    Public WriteOnly Property IPROSetVisibility As IPROSetVisibility
        Set(value As IPROSetVisibility)
            m_cSetVisibility = value
        End Set
    End Property

    Private Sub dlgVisibilityList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each default is the current value, so on the first run the designer size and position
        ' are kept; Val turns the stored string back into a number.
        Me.Top = Val(GetSetting("IronPROXT-VisibilityList", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-VisibilityList", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-VisibilityList", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-VisibilityList", "Dialog", "Height", Me.Height))

        ' The bounds of all screens together are checked. A saved Left beyond the right edge of
        ' every screen becomes half the primary screen width.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2.0
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2.0
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        ' A missing value defaults to 1, so the toggle starts checked, and any nonzero stored
        ' value also checks it.
        ToggleRestoreCamera.Checked = Not (Val(GetSetting("IronPROXT-VisibilityList", "Dialog", "RestoreCamera", 1)) = 0)

        ' The image is stored under key "0", and UpdateList passes image index 0, so every row
        ' shows this icon.
        ImageList.Images.Clear()
        ImageList.Images.Add("0", My.Resources.IsolateState)

        ' The column must exist before UpdateList adds items, and its width is taken from the list
        ' width.
        initListViewVisibility()
        UpdateList()
    End Sub

    Private Sub dlgVisibilityList_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        ' The three selection buttons are re-evaluated each time the form regains activation,
        ' because the selection state can change while the dialog is inactive.
        If (m_cSetVisibility.SelectionIsActive) Then
            btnShowSel.Enabled = True
            Me.BtnHideSel.Enabled = True
            Me.BtnHideUnselected.Enabled = True
        Else
            btnShowSel.Enabled = False
            Me.BtnHideSel.Enabled = False
            Me.BtnHideUnselected.Enabled = False
        End If
    End Sub

    Private Sub dlgVisibilityList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        SaveSetting("IronPROXT-VisibilityList", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-VisibilityList", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-VisibilityList", "Dialog", "Width", Me.Width)
        SaveSetting("IronPROXT-VisibilityList", "Dialog", "Height", Me.Height)
        SaveSetting("IronPROXT-VisibilityList", "Dialog", "RestoreCamera", Val(Me.ToggleRestoreCamera.Checked))

        ' Terminate runs after the settings are saved and receives the same toggle value that was
        ' just stored.
        m_cSetVisibility.Terminate(Me.ToggleRestoreCamera.Checked)
    End Sub

    Private Sub dlgVisibilityList_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Try
            ' The guard lets Resize run safely before Load has added the column; the width minus 4
            ' leaves room for the border.
            If (LVStatusVisibility.Columns.Count > 0) Then
                LVStatusVisibility.Columns(0).Width = LVStatusVisibility.Width - 4
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The list is rebuilt from scratch. For example, "3|Front" gives a row with key and Tag "3"
    ''' and text "Front"; a string without '|' makes i(1) throw.
    ''' </summary>
    Public Sub UpdateList()
        LVStatusVisibility.Items.Clear()
        Dim VisibilityStates As String() = m_cSetVisibility.GetVisibilityStatesSaved
        If (Not IsNothing(VisibilityStates)) Then
            For id As Integer = 0 To VisibilityStates.Length - 1
                Dim i() As String = VisibilityStates(id).Split("|"c)
                Dim x As ListViewItem = LVStatusVisibility.Items.Add(i(0), i(1), 0)
                x.Tag = i(0)
            Next
        End If

        ' The row-dependent buttons stay disabled until a row is selected, and the status label
        ' falls back to the current-state caption.
        btnDeleteStatus.Enabled = False
        btnSaveState.Enabled = False
        btnDeleteStatus.Enabled = False
        tsLabel.Text = Me.btnCurrentState.Text
    End Sub

    Private Sub initListViewVisibility()
        Me.LVStatusVisibility.Columns.Add(My.Resources.SNVISIBILITYNAME)
        LVStatusVisibility.Columns(0).Width = LVStatusVisibility.Width - 4

        LVStatusVisibility.SelectedItems.Clear()
    End Sub

    Private Sub LVStatusVisibility_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LVStatusVisibility.SelectedIndexChanged
        ' Selecting a row enables the buttons, but clearing the selection does not disable them
        ' again.
        If (Not IsNothing(LVStatusVisibility.SelectedItems)) Then
            If (LVStatusVisibility.SelectedItems.Count > 0) Then
                btnDeleteStatus.Enabled = True
                btnSaveState.Enabled = True
                btnDeleteStatus.Enabled = True
            End If
        End If
    End Sub

    Private Sub LVStatusVisibility_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LVStatusVisibility.MouseDoubleClick
        If (Not IsNothing(LVStatusVisibility.SelectedItems)) Then
            If (LVStatusVisibility.SelectedItems.Count > 0) Then
                ' The Tag holds the key from the first field, so a renamed row still applies the
                ' same state.
                m_cSetVisibility.ApplyVisibilityState(LVStatusVisibility.SelectedItems(0).Tag, ToggleRestoreCamera.Checked)
                tsLabel.Text = LVStatusVisibility.SelectedItems(0).Text
            End If
        End If
    End Sub

    Private Sub LVStatusVisibility_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles LVStatusVisibility.AfterLabelEdit
        Dim NewName As String = e.Label

        ' When an edit is cancelled, e.Label is Nothing, which VB compares equal to "", so the
        ' edit is cancelled here too.
        If (NewName <> "") Then
            Dim OldName As String = LVStatusVisibility.Items(e.Item).Text
            If (OldName <> NewName) Then
                ' If the model refuses the rename, CancelEdit makes the list keep the old text.
                If (Not m_cSetVisibility.RenameVisibilityState(LVStatusVisibility.Items(e.Item).Tag, NewName)) Then
                    e.CancelEdit = True
                End If
            Else
                e.CancelEdit = True
            End If
        Else
            e.CancelEdit = True
        End If
    End Sub

    Private Sub btnShowSel_Click(sender As Object, e As EventArgs) Handles btnShowSel.Click
        m_cSetVisibility.ShowSelectedElement()
    End Sub

    Private Sub BtnHideUnselected_Click(sender As Object, e As EventArgs) Handles BtnHideUnselected.Click
        m_cSetVisibility.HideUnSelectedElement()
        ' The buttons stay disabled until the next Activated event checks the selection again.
        Me.btnShowSel.Enabled = False
        Me.BtnHideSel.Enabled = False
        Me.BtnHideUnselected.Enabled = False
    End Sub
    Private Sub BtnHideSel_Click(sender As Object, e As EventArgs) Handles BtnHideSel.Click
        m_cSetVisibility.HideSelectedElement()
        Me.btnShowSel.Enabled = False
        Me.BtnHideSel.Enabled = False
        Me.BtnHideUnselected.Enabled = False
    End Sub

    Private Sub btnSaveNewState_Click(sender As Object, e As EventArgs) Handles btnSaveNewState.Click
        ' The current row count is passed to the model; with 3 rows the value passed is 3. The
        ' list is then rebuilt to show the new state.
        m_cSetVisibility.SaveNewVisibilityStatus(LVStatusVisibility.Items.Count)
        UpdateList()
    End Sub

    Private Sub BtnDeleteAll_Click(sender As Object, e As EventArgs) Handles BtnDeleteAll.Click
        m_cSetVisibility.DeleteAllVisibilityStates()
        UpdateList()
    End Sub

    Private Sub btnDeleteStatus_Click(sender As Object, e As EventArgs) Handles btnDeleteStatus.Click
        If (Not IsNothing(LVStatusVisibility.SelectedItems)) Then
            If (LVStatusVisibility.SelectedItems.Count > 0) Then
                m_cSetVisibility.DeleteVisibilityState(LVStatusVisibility.SelectedItems(0).Tag)
                UpdateList()
            End If
        End If
    End Sub

    ''' <summary>
    ''' With a row selected, that state is overwritten. Otherwise only GetListOfVisibleElements is
    ''' called, and the list is not rebuilt.
    ''' </summary>
    Private Sub btnSaveState_Click(sender As Object, e As EventArgs) Handles btnSaveState.Click
        If (Not IsNothing(LVStatusVisibility.SelectedItems)) Then
            If (LVStatusVisibility.SelectedItems.Count > 0) Then
                m_cSetVisibility.UpdateVisibilityStatus(LVStatusVisibility.SelectedItems(0).Tag)
            Else
                m_cSetVisibility.GetListOfVisibleElements()
            End If
        Else
            m_cSetVisibility.GetListOfVisibleElements()
        End If
    End Sub

    Private Sub dlgVisibilityList_MouseHover(sender As Object, e As EventArgs) Handles Me.MouseHover, BtnDeleteAll.MouseHover, BtnHideSel.MouseHover, btnDeleteStatus.MouseHover, btnSaveState.MouseHover, btnSaveNewState.MouseHover, btnShowSel.MouseHover, BtnHideUnselected.MouseHover
        ' Hovering over the form or any of these buttons gives the form focus.
        Me.Focus()
    End Sub

    Private Sub LVStatusVisibility_MouseEnter(sender As Object, e As EventArgs) Handles LVStatusVisibility.MouseEnter

    End Sub

    Private Sub btnCurrentState_Click(sender As Object, e As EventArgs) Handles btnCurrentState.Click
        ' Clearing the selection unmarks the last applied row before the current state is
        ' restored, though the row buttons stay enabled.
        If (Not IsNothing(LVStatusVisibility.SelectedItems)) Then LVStatusVisibility.SelectedItems.Clear()


        m_cSetVisibility.ApplyCurrentVisibilityState(Me.ToggleRestoreCamera.Checked)
        tsLabel.Text = Me.btnCurrentState.Text
    End Sub
End Class
