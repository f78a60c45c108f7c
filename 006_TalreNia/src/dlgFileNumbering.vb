' A dialog for editing two grids of numbering data: project names with their numbers, and serial
' definitions with name, start, length, fill character, prefix and postfix. Load restores the
' stored position and size, keeps the window on the screens, builds each grid with 30 blank rows
' and fills it through the populate helpers. Edits and row moves set one change flag per grid. The
' Save button, or a Yes when closing, writes only the grids whose flag is set. Toolbar actions
' work on the grid of the selected tab: index 0 is the project grid, any other index is the
' serials grid.
Option Strict Off           'NOT STRICT
Option Explicit On 

Public Class dlgFileNumbering

    ''' <summary>
    ''' Change flags for the project grid and the serials grid. Save and close use them to decide
    ''' which grid to write and whether to ask the user.
    ''' </summary>
    Private m_bDataProjectChanged As Boolean
    Private m_bDataSerialsChanged As Boolean

    Public Sub New()
        setActiveLanguage()
        InitializeComponent()
    End Sub

#Region "Form"
    Private Sub dlgFileNumbering_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Val parses the stored registry string. When no value is stored, the current property is
        ' the default, so a first run keeps the designer position. Position keys are in the
        ' "Dialog" section, while size keys are in "DialogNumbering".
        Me.Top = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-TalreNia", "DialogNumbering", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-TalreNia", "DialogNumbering", "Height", Me.Height))

        ' The bounds of all screens together are checked. A stored Left beyond the right edge of
        ' every screen becomes half the primary screen width.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            ' With Option Strict Off, the Double from "/" is rounded into the Integer, so a
            ' 1920-pixel-wide screen gives Left = 960.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        ' Only the top-left corner is clamped, so a window can still reach past the right or
        ' bottom edge.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        initGridProject()
        initGridSerials()
        populateProjectNumberingGrid(Me.GridDataProject)
        populateSerialsNumberingGrid(Me.GridDataSeries)
        ' CellValueChanged also fires when code sets cell values, so the populate calls above have
        ' just set both flags. They are reset here so an unedited dialog closes without a prompt.
        m_bDataProjectChanged = False
        m_bDataSerialsChanged = False
    End Sub

    Private Sub dlgFileNumbering_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Position and size are saved before the prompt, so they are stored even when the user
        ' cancels closing.
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-TalreNia", "DialogNumbering", "Width", Me.Width)
        SaveSetting("IronPROXT-TalreNia", "DialogNumbering", "Height", Me.Height)
        If (m_bDataProjectChanged Or m_bDataSerialsChanged) Then
            ' No closes without saving. Cancel keeps the dialog open with its flags and data
            ' unchanged.
            Dim intRes As Integer = MsgBox(My.Resources.SN_WOULDYOUSAVECHANGES, MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel)
            If intRes = MsgBoxResult.Yes Then
                If (m_bDataProjectChanged) Then
                    SaveProjectData(Me.GridDataProject)
                End If
                If (m_bDataSerialsChanged) Then
                    SaveSerialsData(Me.GridDataSeries)
                End If
            ElseIf intRes = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' ResizeEnd fires once when the user finishes moving or resizing, so column widths are
    ''' recomputed from the final grid widths rather than on every intermediate size.
    ''' </summary>
    Private Sub dlgFileNumbering_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ResizeGridProject()
        ResizeGridSerials()
    End Sub

    ''' <summary>
    ''' Writes only the grids that changed, then clears both flags so closing afterwards does not
    ''' prompt again.
    ''' </summary>
    Private Sub tsBtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnSave.Click
        If (m_bDataProjectChanged) Then
            SaveProjectData(Me.GridDataProject)
        End If
        If (m_bDataSerialsChanged) Then
            SaveSerialsData(Me.GridDataSeries)
        End If
        m_bDataProjectChanged = False
        m_bDataSerialsChanged = False
    End Sub
#End Region

#Region "Toolbar"
    Private Sub tsInsertRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsInsertRow.Click
        Dim grid As DataGridView
        If Me.TabControl.SelectedIndex = 0 Then
            grid = Me.GridDataProject
        Else
            grid = Me.GridDataSeries
        End If
        If grid.CurrentRow Is Nothing Then Return
        If grid.CurrentRow.Index >= 1 Then   'first row is for window mngr
            ' Inserts an empty row at the current index and pushes the current row down one, so a
            ' 30-row grid becomes 31 rows.
            grid.Rows.Insert(grid.CurrentRow.Index)
        End If
    End Sub

    Private Sub tsRemoveRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsRemoveRow.Click
        Dim grid As DataGridView
        If Me.TabControl.SelectedIndex = 0 Then
            grid = Me.GridDataProject
        Else
            grid = Me.GridDataSeries
        End If
        If grid.CurrentRow Is Nothing Then Return
        If grid.CurrentRow.Index >= 1 Then   'first row is for window mngr
            grid.Rows.RemoveAt(grid.CurrentRow.Index)
        End If
    End Sub

    ''' <summary>
    ''' With EditOnEnter, a cell enters edit mode as soon as it gets focus, so CellEndEdit fires
    ''' when the user just leaves a cell. That marks the grid changed even if no value was altered.
    ''' </summary>
    Private Sub GridDataProject_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridDataProject.CellEndEdit
        m_bDataProjectChanged = True
    End Sub

    ''' <summary>
    ''' Also fires for values set by code, including the swaps in tsMoveUp_Click and
    ''' tsMoveDown_Click.
    ''' </summary>
    Private Sub GridDataProject_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridDataProject.CellValueChanged
        m_bDataProjectChanged = True
    End Sub

    Private Sub GridDataSeries_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridDataSeries.CellEndEdit
        m_bDataSerialsChanged = True
    End Sub

    Private Sub GridDataSeries_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridDataSeries.CellValueChanged
        m_bDataSerialsChanged = True
    End Sub

    Private Sub tsMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMoveUp.Click
        Dim grid As DataGridView
        If Me.TabControl.SelectedIndex = 0 Then
            grid = Me.GridDataProject
        Else
            grid = Me.GridDataSeries
        End If
        If grid.CurrentRow Is Nothing Then Return
        If grid.CurrentRow.Index >= 1 Then   'first row is for window mngr
            ' Commits any pending edit so the swap below copies the committed cell values rather
            ' than the values from before editing.
            grid.EndEdit()
            ' The row is moved by swapping cell Value and Tag with the row above, not by moving
            ' row objects. For current index 3, row 2 is buffered, row 3 is copied into row 2, and
            ' the buffer goes into row 3.
            Dim intMoveToRow As Integer = grid.CurrentRow.Index - 1
            Dim objValue() As Object = Nothing
            Dim objTag() As Object = Nothing
            Array.Resize(objValue, grid.CurrentRow.Cells.Count)
            Array.Resize(objTag, grid.CurrentRow.Cells.Count)
            For i As Integer = 0 To grid.CurrentRow.Cells.Count - 1
                objValue(i) = grid.Rows.Item(intMoveToRow).Cells(i).Value
                objTag(i) = grid.Rows.Item(intMoveToRow).Cells(i).Tag
            Next
            Try
                For i As Integer = 0 To grid.CurrentRow.Cells.Count - 1
                    grid.Rows.Item(intMoveToRow).Cells(i).Value = grid.CurrentRow.Cells(i).Value
                    grid.Rows.Item(intMoveToRow).Cells(i).Tag = grid.CurrentRow.Cells(i).Tag
                Next
                For i As Integer = 0 To grid.CurrentRow.Cells.Count - 1
                    grid.Rows.Item(intMoveToRow + 1).Cells(i).Value = objValue(i)
                    grid.Rows.Item(intMoveToRow + 1).Cells(i).Tag = objTag(i)
                Next
                grid.ClearSelection()
                grid.Rows.Item(intMoveToRow).Selected = True
                ' CurrentCell is set only after both copy loops, because those loops read
                ' grid.CurrentRow and moving the current cell changes which row that is. Following
                ' the moved entry lets repeated clicks keep moving it up.
                grid.CurrentCell = grid.Rows.Item(intMoveToRow).Cells(0)
                grid.Refresh()
                grid.Update()
                If Me.TabControl.SelectedIndex = 0 Then
                    m_bDataProjectChanged = True
                Else
                    m_bDataSerialsChanged = True
                End If
            Catch myException As Exception

            End Try
        End If
    End Sub

    Private Sub tsMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMoveDown.Click
        Dim grid As DataGridView
        If Me.TabControl.SelectedIndex = 0 Then
            grid = Me.GridDataProject
        Else
            grid = Me.GridDataSeries
        End If
        If grid.CurrentRow Is Nothing Then Return
        ' Allows index 0 up to the second-to-last row, since the last row has no row below it.
        ' With 30 rows that is indices 0 to 28. Unlike the other toolbar actions, row 0 can take
        ' part here and swaps with row 1.
        If (grid.CurrentRow.Index >= 0 And grid.CurrentRow.Index < grid.Rows.Count - 1) Then
            grid.EndEdit()
            ' Mirror of tsMoveUp_Click: row intMoveToRow is buffered, receives the current row's
            ' values, and the buffer goes into the row above it.
            Dim intMoveToRow As Integer = grid.CurrentRow.Index + 1
            Dim objValue() As Object = Nothing
            Dim objTag() As Object = Nothing
            Array.Resize(objValue, grid.CurrentRow.Cells.Count)
            Array.Resize(objTag, grid.CurrentRow.Cells.Count)
            For i As Integer = 0 To grid.CurrentRow.Cells.Count - 1
                objValue(i) = grid.Rows.Item(intMoveToRow).Cells(i).Value
                objTag(i) = grid.Rows.Item(intMoveToRow).Cells(i).Tag
            Next
            Try
                For i As Integer = 0 To grid.CurrentRow.Cells.Count - 1
                    grid.Rows.Item(intMoveToRow).Cells(i).Value = grid.CurrentRow.Cells(i).Value
                    grid.Rows.Item(intMoveToRow).Cells(i).Tag = grid.CurrentRow.Cells(i).Tag
                Next
                For i As Integer = 0 To grid.CurrentRow.Cells.Count - 1
                    grid.Rows.Item(intMoveToRow - 1).Cells(i).Value = objValue(i)
                    grid.Rows.Item(intMoveToRow - 1).Cells(i).Tag = objTag(i)
                Next
                grid.ClearSelection()
                grid.Rows.Item(intMoveToRow).Selected = True
                ' Selection and current cell follow the moved entry down, so repeated clicks keep
                ' moving the same entry.
                grid.CurrentCell = grid.Rows.Item(intMoveToRow).Cells(0)
                grid.Refresh()
                grid.Update()
                If Me.TabControl.SelectedIndex = 0 Then
                    m_bDataProjectChanged = True
                Else
                    m_bDataSerialsChanged = True
                End If
            Catch myException As Exception

            End Try
        End If
    End Sub
#End Region

#Region "Project"
    ''' <summary>
    ''' Builds a two-column grid (name, number) with sorting and column reordering off. Because
    ''' AllowUserToAddRows is False, only code adds or removes rows, and 30 blank rows are created
    ''' here before the grid is populated.
    ''' </summary>
    Private Sub initGridProject()
        Dim grid As DataGridView = Me.GridDataProject
        grid.Columns.Clear()
        grid.ColumnCount = 2
        grid.ColumnHeadersVisible = True
        grid.RowHeadersVisible = True
        grid.RowHeadersWidth = 22
        grid.AllowUserToOrderColumns = False
        grid.AllowUserToResizeColumns = True
        grid.AllowUserToResizeRows = False
        grid.AllowUserToAddRows = False
        grid.SelectionMode = DataGridViewSelectionMode.CellSelect
        grid.EditMode = DataGridViewEditMode.EditOnEnter
        grid.Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
        grid.Columns.Item(1).SortMode = DataGridViewColumnSortMode.NotSortable
        grid.Columns.Item(0).HeaderText = My.Resources.SN_PROJECTNAME
        grid.Columns.Item(1).HeaderText = My.Resources.SN_PROJECTNUMBER

        grid.Rows.Clear()
        ' Creates the fixed set of blank rows that the populate call in Load writes into and the
        ' toolbar actions work on.
        grid.Rows.Add(30)
        ResizeGridProject()
        grid.ClearSelection()
        grid.Refresh()
        ' Clears only the local reference; the grid itself stays on the form.
        grid = Nothing
    End Sub

    Private Sub ResizeGridProject()
        Dim grid As DataGridView = Me.GridDataProject
        ' The Double from grid.Width / 10 is rounded to an Integer before multiplying, so a width
        ' of 413 gives 41 and column 0 becomes 205. Column 1 fills what is left.
        Dim intWidth As Integer = grid.Width / 10
        grid.Columns.Item(0).Width = intWidth * 5
        grid.Columns.Item(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid = Nothing
    End Sub
#End Region

#Region "Serials"
    ''' <summary>
    ''' Six columns: name, start, length, fill character, prefix and postfix. Only the first two
    ''' have sorting explicitly turned off. As with the project grid, 30 fixed blank rows are
    ''' created for populating.
    ''' </summary>
    Private Sub initGridSerials()
        Dim grid As DataGridView = Me.GridDataSeries
        grid.Columns.Clear()
        grid.ColumnCount = 6
        grid.ColumnHeadersVisible = True
        grid.RowHeadersVisible = True
        grid.RowHeadersWidth = 22
        grid.AllowUserToOrderColumns = False
        grid.AllowUserToResizeColumns = True
        grid.AllowUserToResizeRows = False
        grid.AllowUserToAddRows = False
        grid.SelectionMode = DataGridViewSelectionMode.CellSelect
        grid.EditMode = DataGridViewEditMode.EditOnEnter
        grid.Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
        grid.Columns.Item(1).SortMode = DataGridViewColumnSortMode.NotSortable
        grid.Columns.Item(0).HeaderText = My.Resources.SN_SERIALSNAME
        grid.Columns.Item(1).HeaderText = My.Resources.SN_SERIALSSTART
        grid.Columns.Item(2).HeaderText = My.Resources.SN_SERIALSLENGTH
        grid.Columns.Item(3).HeaderText = My.Resources.SN_SERIALSFILLCHAR
        grid.Columns.Item(4).HeaderText = My.Resources.SN_SERIAL_PREFIX
        grid.Columns.Item(5).HeaderText = My.Resources.SN_SERIAL_POSTFIX
        ' Columns 1 to 5 are Fill columns with the default FillWeight, so they share the width
        ' left after column 0 and the 22-pixel row header equally.
        grid.Columns.Item(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns.Item(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns.Item(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns.Item(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns.Item(5).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        grid.Rows.Clear()
        grid.Rows.Add(30)
        ResizeGridSerials()

        grid.ClearSelection()
        grid.Refresh()
        grid = Nothing
    End Sub

    ''' <summary>
    ''' Column 0 gets half the grid width, using the same rounding as ResizeGridProject. Setting
    ''' Fill again on columns 1 to 5 makes them share the rest, so a 600-pixel grid gives column 0
    ''' 300 pixels and the others split the remainder.
    ''' </summary>
    Private Sub ResizeGridSerials()
        Dim grid As DataGridView = Me.GridDataSeries
        Dim intWidth As Integer = grid.Width / 10
        grid.Columns.Item(0).Width = intWidth * 5
        grid.Columns.Item(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns.Item(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns.Item(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns.Item(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns.Item(5).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid = Nothing
    End Sub
#End Region

End Class
