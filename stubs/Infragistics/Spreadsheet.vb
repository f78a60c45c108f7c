' Stands in for Infragistics.Win.UltraWinSpreadsheet (Infragistics WinForms): UltraSpreadsheet
' on a DataGridView showing the cells of a workbook's active worksheet, with the selection,
' edit and action events the dialogs handle.

Imports Infragistics.Documents.Excel

Namespace Infragistics.Win.UltraWinSpreadsheet

    Public Enum SpreadsheetUserPromptTrigger
        SaveLargeWorkbook = 0
        InvalidValue
        Other
    End Enum

    Public Enum SpreadsheetAction
        EnterEditMode = 0
        Paste
        Other
    End Enum

    ''' <summary>A rectangle of cells (row and column indexes, first to last).</summary>
    Public Class SpreadsheetCellRange
        Public Sub New(ByVal firstRow As Integer, ByVal firstColumn As Integer, ByVal lastRow As Integer, ByVal lastColumn As Integer)
            Me.FirstRow = firstRow
            Me.FirstColumn = firstColumn
            Me.LastRow = lastRow
            Me.LastColumn = lastColumn
        End Sub

        Public ReadOnly Property FirstRow As Integer
        Public ReadOnly Property FirstColumn As Integer
        Public ReadOnly Property LastRow As Integer
        Public ReadOnly Property LastColumn As Integer

        Public ReadOnly Property IsSingleCell As Boolean
            Get
                Return FirstRow = LastRow AndAlso FirstColumn = LastColumn
            End Get
        End Property
    End Class

    Public Class SpreadsheetSelection
        Friend Sub New(ByVal ranges As List(Of SpreadsheetCellRange))
            CellRanges = ranges.AsReadOnly()
        End Sub

        Public ReadOnly Property CellRanges As IList(Of SpreadsheetCellRange)

        Public ReadOnly Property ActiveCell As SpreadsheetCellRange
            Get
                Return If(CellRanges.Count > 0, CellRanges(0), Nothing)
            End Get
        End Property
    End Class

    Public Class SpreadsheetPane
        Friend Sub New(ByVal selection As SpreadsheetSelection)
            Me.Selection = selection
        End Sub

        Public ReadOnly Property Selection As SpreadsheetSelection
    End Class

    Public Class SpreadsheetSelectionChangedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal pane As SpreadsheetPane)
            Me.Pane = pane
        End Sub

        Public ReadOnly Property Pane As SpreadsheetPane
    End Class

    Public Class SpreadsheetEditModeEnteringEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal cell As WorksheetCell)
            Me.Cell = cell
        End Sub

        Public ReadOnly Property Cell As WorksheetCell
    End Class

    Public Class SpreadsheetPerformingActionEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal action As SpreadsheetAction)
            Me.Action = action
        End Sub

        Public ReadOnly Property Action As SpreadsheetAction
    End Class

    Public Class SpreadsheetUserPromptDisplayingEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal trigger As SpreadsheetUserPromptTrigger, ByVal message As String)
            Me.Trigger = trigger
            Me.Message = message
        End Sub

        Public ReadOnly Property Trigger As SpreadsheetUserPromptTrigger
        Public ReadOnly Property Message As String
        Public Property DisplayMessage As Boolean = True
    End Class

    ''' <summary>Shows the cells of the workbook's active worksheet (columns A, B, ..., rows 1, 2, ...).</summary>
    Public Class UltraSpreadsheet
        Inherits DataGridView

        Private m_workbook As Workbook
        Private m_active As Worksheet

        Public Event EditModeEntering(ByVal sender As Object, ByVal e As SpreadsheetEditModeEnteringEventArgs)
        Public Event PerformingAction(ByVal sender As Object, ByVal e As SpreadsheetPerformingActionEventArgs)
        Public Shadows Event SelectionChanged(ByVal sender As Object, ByVal e As SpreadsheetSelectionChangedEventArgs)
        Public Event UserPromptDisplaying(ByVal sender As Object, ByVal e As SpreadsheetUserPromptDisplayingEventArgs)

        Public Sub New()
            VirtualMode = True
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            RowHeadersWidth = 50
            SelectionMode = DataGridViewSelectionMode.CellSelect
            BackgroundColor = SystemColors.Window
        End Sub

        Public Property AllowAddWorksheet As Boolean = True
        Public Property AllowDeleteWorksheet As Boolean = True
        Public Property TextRenderingMode As TextRenderingMode

        Public Property Workbook As Workbook
            Get
                Return m_workbook
            End Get
            Set(ByVal value As Workbook)
                m_workbook = value
                ActiveWorksheet = If(value IsNot Nothing AndAlso value.Worksheets.Count > 0, value.Worksheets(0), Nothing)
            End Set
        End Property

        Public Property ActiveWorksheet As Worksheet
            Get
                Return m_active
            End Get
            Set(ByVal value As Worksheet)
                m_active = value
                ShowSheet()
            End Set
        End Property

        Private Sub ShowSheet()
            Rows.Clear()
            Columns.Clear()
            If m_active Is Nothing Then Return
            Dim nCols As Integer = Math.Max(m_active.UsedColumns() + 3, 26)
            Dim nRows As Integer = Math.Max(m_active.UsedRows() + 10, 50)
            For c As Integer = 0 To nCols - 1
                Dim col As New DataGridViewTextBoxColumn()
                col.HeaderText = WorksheetCell.ColumnName(c)
                col.SortMode = DataGridViewColumnSortMode.NotSortable
                col.Width = 80
                Columns.Add(col)
            Next
            RowCount = nRows
            For r As Integer = 0 To nRows - 1
                Rows(r).HeaderCell.Value = (r + 1).ToString()
            Next
        End Sub

        Protected Overrides Sub OnCellValueNeeded(ByVal e As DataGridViewCellValueEventArgs)
            MyBase.OnCellValueNeeded(e)
            If m_active Is Nothing Then Return
            Dim row As WorksheetRow = Nothing
            If m_active.Rows.Items.TryGetValue(e.RowIndex, row) Then
                Dim cell As WorksheetCell = Nothing
                If row.Cells.Items.TryGetValue(e.ColumnIndex, cell) Then e.Value = cell.Value
            End If
        End Sub

        Protected Overrides Sub OnCellValuePushed(ByVal e As DataGridViewCellValueEventArgs)
            MyBase.OnCellValuePushed(e)
            If m_active Is Nothing Then Return
            Dim v As Object = e.Value
            Dim d As Double
            If TypeOf v Is String AndAlso Double.TryParse(CStr(v), d) Then v = d
            If TypeOf v Is String AndAlso CStr(v) = "" Then v = Nothing
            m_active.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = v
        End Sub

        Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
            MyBase.OnCellBeginEdit(e)
            If m_active Is Nothing Then e.Cancel = True : Return
            Dim ee As New SpreadsheetEditModeEnteringEventArgs(m_active.Rows(e.RowIndex).Cells(e.ColumnIndex))
            RaiseEvent EditModeEntering(Me, ee)
            If ee.Cancel Then e.Cancel = True
        End Sub

        ''' <summary>Paste and delete are actions the owner may cancel.</summary>
        Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
            If (e.Control AndAlso e.KeyCode = Keys.V) OrElse e.KeyCode = Keys.Delete Then
                Dim pe As New SpreadsheetPerformingActionEventArgs(If(e.KeyCode = Keys.Delete, SpreadsheetAction.Other, SpreadsheetAction.Paste))
                RaiseEvent PerformingAction(Me, pe)
                If pe.Cancel Then Return True
                If e.KeyCode = Keys.Delete AndAlso m_active IsNot Nothing Then
                    For Each c As DataGridViewCell In SelectedCells
                        m_active.Rows(c.RowIndex).Cells(c.ColumnIndex).Value = Nothing
                    Next
                    Invalidate()
                    Return True
                End If
            End If
            Return MyBase.ProcessDataGridViewKey(e)
        End Function

        ''' <summary>The selection as one range from its first to its last cell.</summary>
        Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
            MyBase.OnSelectionChanged(e)
            Dim ranges As New List(Of SpreadsheetCellRange)
            If SelectedCells.Count > 0 Then
                Dim r0 As Integer = Integer.MaxValue, c0 As Integer = Integer.MaxValue, r1 As Integer = -1, c1 As Integer = -1
                For Each c As DataGridViewCell In SelectedCells
                    r0 = Math.Min(r0, c.RowIndex) : r1 = Math.Max(r1, c.RowIndex)
                    c0 = Math.Min(c0, c.ColumnIndex) : c1 = Math.Max(c1, c.ColumnIndex)
                Next
                ranges.Add(New SpreadsheetCellRange(r0, c0, r1, c1))
            End If
            RaiseEvent SelectionChanged(Me, New SpreadsheetSelectionChangedEventArgs(New SpreadsheetPane(New SpreadsheetSelection(ranges))))
        End Sub

    End Class

End Namespace
