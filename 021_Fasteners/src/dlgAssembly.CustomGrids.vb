' Lets the user edit the custom data grids of the assembly dialog through floating ComboBoxes
' instead of the grid's own cell editors. For each grid there is a titles combo for column 0 and a
' values combo for the other columns. On CellEnter the matching combo is moved over the cell, its
' Tag is set to that cell, and it is loaded with the cell's text. For the grids whose TextChanged
' handlers appear here, each keystroke or selection in the combo is copied back into the cell held
' in its Tag. Scrolling a grid or clicking its tab hides both combos, and every handler that tests
' m_bOnInit does nothing while that flag is True.
Imports ICADObject
Imports GARSAVIK.GARSAVIKHoles
Imports System.Math

Partial Public Class dlgAssembly
    Inherits System.Windows.Forms.Form

#Region "Handlers for DataGrid Custom1"

    ''' <summary>
    ''' Entering a cell of GridCustomW1A moves a combo over it: the titles combo for column 0, the
    ''' values combo for any other column, and hides the other combo.
    ''' </summary>
    Private Sub GridCustomDataW1A_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridCustomW1A.CellEnter
        ' While m_bOnInit is True, entering a cell leaves both combos untouched.
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim r As Rectangle
        Dim strTitle As String
        ' The empty Catch discards any exception, so a failure part way through can leave a combo
        ' moved but not shown, or shown with stale text.
        Try
            ' Bind ComboBox to this cell
            r = GridCustomW1A.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            If (e.ColumnIndex = 0) Then
                ' The combo is re-parented to the grid's container so it can be drawn on top of
                ' the grid rather than inside it.
                ComboCustomTitlesW1A.Parent = GridCustomW1A.Parent
                ComboCustomTitlesW1A.BringToFront()
                ' GetCellDisplayRectangle is relative to the grid, so adding the grid's own Left
                ' and Top converts it into the container's coordinates.
                ComboCustomTitlesW1A.Left = GridCustomW1A.Left + r.Left
                ComboCustomTitlesW1A.Top = GridCustomW1A.Top + r.Top
                ComboCustomTitlesW1A.Width = r.Width
                ' Tag is assigned before Text, so a TextChanged handler that reads Tag targets
                ' this newly entered cell and not the previous one.
                ComboCustomTitlesW1A.Tag = GridCustomW1A.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If (GridCustomW1A.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing) Then
                    ComboCustomTitlesW1A.Text = CStr(GridCustomW1A.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Else
                    ' An empty cell (Value Nothing) shows as empty text in the combo.
                    ComboCustomTitlesW1A.Text = ""
                End If
                ' Widens the drop-down list beyond the cell: a 101 pixel cell gives 151.5, which
                ' CInt rounds to the even value 152.
                ComboCustomTitlesW1A.DropDownWidth = CInt(1.5 * ComboCustomTitlesW1A.Width)

                ' To show the new Combo
                ComboCustomTitlesW1A.Visible = True
                ' Hiding the values combo and dropping its Tag detaches it from the cell it was
                ' last bound to.
                ComboCustomValuesW1A.Visible = False
                ComboCustomValuesW1A.Tag = Nothing
                ' Commits any edit still open in the grid's own editor before focus moves to the
                ' combo.
                GridCustomW1A.EndEdit()

                ' To edit a cell right at first click
                ComboCustomTitlesW1A.Focus()
            Else
                ' The title is read from the cell just left of the entered one; column 0 never
                ' reaches this branch, so the index is at least 0.
                strTitle = CStr(GridCustomW1A.Rows(e.RowIndex).Cells(e.ColumnIndex - 1).Value)
                ' The title and the values combo go to DataUtils.populateComboItems before the
                ' combo is positioned and its Text set.
                Call DataUtils.populateComboItems(strTitle, ComboCustomValuesW1A)

                ComboCustomValuesW1A.Parent = GridCustomW1A.Parent
                ComboCustomValuesW1A.BringToFront()
                ComboCustomValuesW1A.Left = GridCustomW1A.Left + r.Left
                ComboCustomValuesW1A.Top = GridCustomW1A.Top + r.Top
                ComboCustomValuesW1A.Width = r.Width
                ComboCustomValuesW1A.Tag = GridCustomW1A.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If (GridCustomW1A.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing) Then
                    ComboCustomValuesW1A.Text = CStr(GridCustomW1A.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Else
                    ComboCustomValuesW1A.Text = ""
                End If
                ComboCustomValuesW1A.DropDownWidth = CInt(1.5 * ComboCustomValuesW1A.Width)

                ' To show the new Combo
                ComboCustomValuesW1A.Visible = True
                ComboCustomTitlesW1A.Visible = False
                ComboCustomTitlesW1A.Tag = Nothing
                GridCustomW1A.EndEdit()

                ' To edit a cell right at first click
                ComboCustomValuesW1A.Focus()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the values combo's current text into the grid cell it was bound to on CellEnter.
    ''' </summary>
    Private Sub ComboCustomValuesW2A_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomValuesW2A.TextChanged
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim c As DataGridViewCell
        c = ComboCustomValuesW2A.Tag
        ' Tag is Nothing while the combo is unbound, for example after the titles combo took over,
        ' so no cell is changed then.
        If (Not c Is Nothing) Then
            c.Value = ComboCustomValuesW2A.Text
        End If
    End Sub

    ''' <summary>
    ''' Same write-back for the titles combo of GridCustomW2A, which targets only column 0 cells.
    ''' </summary>
    Private Sub ComboCustomTitlesW2A_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitlesW2A.TextChanged
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim c As DataGridViewCell
        c = ComboCustomTitlesW2A.Tag
        If (Not c Is Nothing) Then
            c.Value = ComboCustomTitlesW2A.Text
        End If
    End Sub

    ''' <summary>
    ''' The combos are placed only on CellEnter, so after a scroll they would cover the wrong cell;
    ''' hiding them avoids that.
    ''' </summary>
    Private Sub GridCustomW2A_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles GridCustomW2A.Scroll
        ComboCustomTitlesW2A.Visible = False
        ComboCustomValuesW2A.Visible = False
    End Sub

    ''' <summary>
    ''' Clicking the tab hides both combos and clears the grid selection, so re-entering a cell
    ''' raises CellEnter again and re-binds a combo.
    ''' </summary>
    Private Sub TabDataW2A_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabDataW2A.Click
        ComboCustomTitlesW2A.Visible = False
        ComboCustomValuesW2A.Visible = False
        GridCustomW2A.ClearSelection()
    End Sub

    ''' <summary>
    ''' Same cell-to-combo binding as for GridCustomW1A, applied to GridCustomW2A and its two
    ''' combos.
    ''' </summary>
    Private Sub GridCustomDataW2A_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridCustomW2A.CellEnter
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim r As Rectangle
        Dim strTitle As String
        Try
            ' Bind ComboBox to this cell
            r = GridCustomW2A.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            If (e.ColumnIndex = 0) Then
                ComboCustomTitlesW2A.Parent = GridCustomW2A.Parent
                ComboCustomTitlesW2A.BringToFront()
                ComboCustomTitlesW2A.Left = GridCustomW2A.Left + r.Left
                ComboCustomTitlesW2A.Top = GridCustomW2A.Top + r.Top
                ComboCustomTitlesW2A.Width = r.Width
                ' Because Tag is set first, the Text assignment below fires
                ' ComboCustomTitlesW2A_TextChanged, which writes the same text straight back into
                ' this cell; a Nothing value is stored back as an empty string.
                ComboCustomTitlesW2A.Tag = GridCustomW2A.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If (GridCustomW2A.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing) Then
                    ComboCustomTitlesW2A.Text = CStr(GridCustomW2A.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Else
                    ComboCustomTitlesW2A.Text = ""
                End If
                ComboCustomTitlesW2A.DropDownWidth = CInt(1.5 * ComboCustomTitlesW2A.Width)

                ' To show the new Combo
                ComboCustomTitlesW2A.Visible = True
                ComboCustomValuesW2A.Visible = False
                ' With its Tag cleared, ComboCustomValuesW2A_TextChanged finds Nothing and stops
                ' writing into the previously bound cell.
                ComboCustomValuesW2A.Tag = Nothing
                GridCustomW2A.EndEdit()

                ' To edit a cell right at first click
                ComboCustomTitlesW2A.Focus()
            Else
                ' For any column above 0 the title comes from the column immediately to its left,
                ' e.g. entering column 1 reads column 0.
                strTitle = CStr(GridCustomW2A.Rows(e.RowIndex).Cells(e.ColumnIndex - 1).Value)
                Call DataUtils.populateComboItems(strTitle, ComboCustomValuesW2A)

                ComboCustomValuesW2A.Parent = GridCustomW2A.Parent
                ComboCustomValuesW2A.BringToFront()
                ComboCustomValuesW2A.Left = GridCustomW2A.Left + r.Left
                ComboCustomValuesW2A.Top = GridCustomW2A.Top + r.Top
                ComboCustomValuesW2A.Width = r.Width
                ComboCustomValuesW2A.Tag = GridCustomW2A.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If (GridCustomW2A.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing) Then
                    ' Fires ComboCustomValuesW2A_TextChanged, which echoes the value back into the
                    ' same cell.
                    ComboCustomValuesW2A.Text = CStr(GridCustomW2A.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Else
                    ComboCustomValuesW2A.Text = ""
                End If
                ComboCustomValuesW2A.DropDownWidth = CInt(1.5 * ComboCustomValuesW2A.Width)

                ' To show the new Combo
                ComboCustomValuesW2A.Visible = True
                ComboCustomTitlesW2A.Visible = False
                ' Clearing the titles combo's Tag stops its TextChanged handler from changing the
                ' title cell while the value is edited.
                ComboCustomTitlesW2A.Tag = Nothing
                GridCustomW2A.EndEdit()

                ' To edit a cell right at first click
                ComboCustomValuesW2A.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Global Handlers for DataGrid Custom"
    ''' <summary>
    ''' Copies the values combo text into the GridCustomW2 cell held in its Tag, skipping during
    ''' initialisation and when unbound.
    ''' </summary>
    Private Sub ComboCustomValuesW2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomValuesW2.TextChanged
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim c As DataGridViewCell
        c = ComboCustomValuesW2.Tag
        If (Not c Is Nothing) Then
            c.Value = ComboCustomValuesW2.Text
        End If
    End Sub

    ''' <summary>
    ''' Copies the titles combo text into the GridCustomW2 title cell held in its Tag, under the
    ''' same init and Nothing checks.
    ''' </summary>
    Private Sub ComboCustomTitlesW2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitlesW2.TextChanged
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim c As DataGridViewCell
        c = ComboCustomTitlesW2.Tag
        If (Not c Is Nothing) Then
            c.Value = ComboCustomTitlesW2.Text
        End If
    End Sub

    ''' <summary>
    ''' Hides both GridCustomW2 combos because their position is fixed to the cell entered before
    ''' the scroll.
    ''' </summary>
    Private Sub GridCustomW2_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles GridCustomW2.Scroll
        ComboCustomTitlesW2.Visible = False
        ComboCustomValuesW2.Visible = False
    End Sub

    ''' <summary>
    ''' Hides both combos and clears the selection of GridCustomW2 when its tab is clicked.
    ''' </summary>
    Private Sub TabDataW2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabDataW2.Click
        ComboCustomTitlesW2.Visible = False
        ComboCustomValuesW2.Visible = False
        GridCustomW2.ClearSelection()
    End Sub

    ''' <summary>
    ''' Binds ComboCustomTitlesW2 or ComboCustomValuesW2 to the entered cell of GridCustomW2 by
    ''' column, using the same steps as the other grids.
    ''' </summary>
    Private Sub GridCustomDataW2_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridCustomW2.CellEnter
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim r As Rectangle
        Dim strTitle As String
        Try
            ' Bind ComboBox to this cell
            r = GridCustomW2.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            If (e.ColumnIndex = 0) Then
                ComboCustomTitlesW2.Parent = GridCustomW2.Parent
                ComboCustomTitlesW2.BringToFront()
                ComboCustomTitlesW2.Left = GridCustomW2.Left + r.Left
                ComboCustomTitlesW2.Top = GridCustomW2.Top + r.Top
                ComboCustomTitlesW2.Width = r.Width
                ComboCustomTitlesW2.Tag = GridCustomW2.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If (GridCustomW2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing) Then
                    ComboCustomTitlesW2.Text = CStr(GridCustomW2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Else
                    ComboCustomTitlesW2.Text = ""
                End If
                ComboCustomTitlesW2.DropDownWidth = CInt(1.5 * ComboCustomTitlesW2.Width)

                ' To show the new Combo
                ComboCustomTitlesW2.Visible = True
                ComboCustomValuesW2.Visible = False
                ' Unbinding the values combo here means its TextChanged handler leaves every cell
                ' alone until a value cell is entered again.
                ComboCustomValuesW2.Tag = Nothing
                GridCustomW2.EndEdit()

                ' To edit a cell right at first click
                ComboCustomTitlesW2.Focus()
            Else
                ' The value column's title is the cell to its left in the same row; CStr turns a
                ' Nothing value into an empty string.
                strTitle = CStr(GridCustomW2.Rows(e.RowIndex).Cells(e.ColumnIndex - 1).Value)
                Call DataUtils.populateComboItems(strTitle, ComboCustomValuesW2)

                ComboCustomValuesW2.Parent = GridCustomW2.Parent
                ComboCustomValuesW2.BringToFront()
                ComboCustomValuesW2.Left = GridCustomW2.Left + r.Left
                ComboCustomValuesW2.Top = GridCustomW2.Top + r.Top
                ComboCustomValuesW2.Width = r.Width
                ComboCustomValuesW2.Tag = GridCustomW2.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If (GridCustomW2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing) Then
                    ComboCustomValuesW2.Text = CStr(GridCustomW2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Else
                    ComboCustomValuesW2.Text = ""
                End If
                ComboCustomValuesW2.DropDownWidth = CInt(1.5 * ComboCustomValuesW2.Width)

                ' To show the new Combo
                ComboCustomValuesW2.Visible = True
                ComboCustomTitlesW2.Visible = False
                ComboCustomTitlesW2.Tag = Nothing
                ' Closes any grid edit in progress so the combo alone holds the input.
                GridCustomW2.EndEdit()

                ' To edit a cell right at first click
                ComboCustomValuesW2.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Class Variables"

    ''' <summary>
    ''' Hole kinds with fixed integer values from 0 for NOHOLE to 5 for THREADBLIND, so casts
    ''' between this enum and Integer give these numbers.
    ''' </summary>
    Private Enum HoleType
        NOHOLE = 0
        SIMPLE = 1
        CBORE = 2
        CSINK = 3
        THREAD = 4
        THREADBLIND = 5
    End Enum

#End Region

#Region "Inner Class"

    ''' <summary>
    ''' Pairs a display name with an integer ID; because ToString returns the name, a list control
    ''' holding these objects shows the name while the ID stays with the item.
    ''' </summary>
    Public Class SettingInfo
        Dim m_strName As String
        Dim m_IId As Integer

        ''' <summary>
        ''' Stores both values as given; neither is checked, so an empty or Nothing name and any ID
        ''' are accepted.
        ''' </summary>
        Public Sub New(ByVal strName As String, ByVal iId As Integer)
            m_strName = strName
            m_IId = iId
        End Sub

        Public Property Name As String
            Get
                Return m_strName
            End Get
            Set(ByVal value As String)
                m_strName = value
            End Set
        End Property

        Public Property ID As Integer
            Get
                Return m_IId
            End Get
            Set(ByVal value As Integer)
                m_IId = value
            End Set
        End Property

        ''' <summary>
        ''' Returning the name is what a ComboBox or ListBox shows for the item when no
        ''' DisplayMember is set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_strName
        End Function
    End Class
#End Region


    ''' <summary>
    ''' Binds ComboCustomTitlesN to column 0 or ComboCustomValuesN to any other column of
    ''' GridCustomN, placed over the entered cell and focused.
    ''' </summary>
    Private Sub GridCustomDataN_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridCustomN.CellEnter
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim r As Rectangle
        Dim strTitle As String
        Try
            ' Bind ComboBox to this cell
            r = GridCustomN.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            If (e.ColumnIndex = 0) Then
                ComboCustomTitlesN.Parent = GridCustomN.Parent
                ComboCustomTitlesN.BringToFront()
                ComboCustomTitlesN.Left = GridCustomN.Left + r.Left
                ComboCustomTitlesN.Top = GridCustomN.Top + r.Top
                ComboCustomTitlesN.Width = r.Width
                ComboCustomTitlesN.Tag = GridCustomN.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If (GridCustomN.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing) Then
                    ComboCustomTitlesN.Text = CStr(GridCustomN.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Else
                    ComboCustomTitlesN.Text = ""
                End If
                ComboCustomTitlesN.DropDownWidth = CInt(1.5 * ComboCustomTitlesN.Width)

                ' To show the new Combo
                ComboCustomTitlesN.Visible = True
                ComboCustomValuesN.Visible = False
                ComboCustomValuesN.Tag = Nothing
                GridCustomN.EndEdit()

                ' To edit a cell right at first click
                ComboCustomTitlesN.Focus()
            Else
                ' Reads the row's title from the cell to the left; a Nothing value becomes an
                ' empty string through CStr.
                strTitle = CStr(GridCustomN.Rows(e.RowIndex).Cells(e.ColumnIndex - 1).Value)
                Call DataUtils.populateComboItems(strTitle, ComboCustomValuesN)

                ComboCustomValuesN.Parent = GridCustomN.Parent
                ComboCustomValuesN.BringToFront()
                ComboCustomValuesN.Left = GridCustomN.Left + r.Left
                ComboCustomValuesN.Top = GridCustomN.Top + r.Top
                ComboCustomValuesN.Width = r.Width
                ' Tag is set before Text so ComboCustomValuesN_TextChanged writes the loaded text
                ' back into this cell.
                ComboCustomValuesN.Tag = GridCustomN.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If (GridCustomN.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing) Then
                    ComboCustomValuesN.Text = CStr(GridCustomN.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                Else
                    ComboCustomValuesN.Text = ""
                End If
                ComboCustomValuesN.DropDownWidth = CInt(1.5 * ComboCustomValuesN.Width)

                ' To show the new Combo
                ComboCustomValuesN.Visible = True
                ComboCustomTitlesN.Visible = False
                ' Dropping the titles combo's Tag keeps its TextChanged handler from overwriting
                ' the title cell while a value is edited.
                ComboCustomTitlesN.Tag = Nothing
                GridCustomN.EndEdit()

                ' To edit a cell right at first click
                ComboCustomValuesN.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the values combo text into the GridCustomN cell held in its Tag; nothing happens
    ''' during initialisation or when the Tag is Nothing.
    ''' </summary>
    Private Sub ComboCustomValuesN_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomValuesN.TextChanged
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim c As DataGridViewCell
        c = ComboCustomValuesN.Tag
        If (Not c Is Nothing) Then
            c.Value = ComboCustomValuesN.Text
        End If
    End Sub

    ''' <summary>
    ''' Writes the titles combo text into the GridCustomN column 0 cell held in its Tag, under the
    ''' same two checks.
    ''' </summary>
    Private Sub ComboCustomTitlesN_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitlesN.TextChanged
        If m_bOnInit = True Then
            Exit Sub
        End If
        Dim c As DataGridViewCell
        c = ComboCustomTitlesN.Tag
        If (Not c Is Nothing) Then
            c.Value = ComboCustomTitlesN.Text
        End If
    End Sub

    ''' <summary>
    ''' Hides both GridCustomN combos on scroll, since their position is computed only when a cell
    ''' is entered.
    ''' </summary>
    Private Sub GridCustomN_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles GridCustomN.Scroll
        ComboCustomTitlesN.Visible = False
        ComboCustomValuesN.Visible = False
    End Sub

    ''' <summary>
    ''' Clicking the tab hides both combos and clears the selection, so the next cell entered fires
    ''' CellEnter and gets a freshly placed combo.
    ''' </summary>
    Private Sub TabDataN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabDataN.Click
        ComboCustomTitlesN.Visible = False
        ComboCustomValuesN.Visible = False
        GridCustomN.ClearSelection()
    End Sub

End Class
