' Stands in for Infragistics.Win.UltraWinSpreadsheet (Infragistics WinForms): UltraSpreadsheet
' showing the cells of a workbook's worksheets (a DataGridView and sheet tabs), with the selection,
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

    ''' <summary>Shows the cells of the workbook's active worksheet (columns A, B, ..., rows 1, 2, ...), with a tab per worksheet below.</summary>
    Public Class UltraSpreadsheet
        Inherits UserControl
        Implements ISupportInitialize

        Private m_workbook As Workbook
        Private m_active As Worksheet
        Private ReadOnly m_grid As New SheetGrid(Me)
        Private ReadOnly m_sheets As New TabControl()

        Public Event EditModeEntering(ByVal sender As Object, ByVal e As SpreadsheetEditModeEnteringEventArgs)
        Public Event PerformingAction(ByVal sender As Object, ByVal e As SpreadsheetPerformingActionEventArgs)
        Public Event SelectionChanged(ByVal sender As Object, ByVal e As SpreadsheetSelectionChangedEventArgs)
        ''' <summary>
        ''' Neither this event nor SpreadsheetUserPromptTrigger is ever raised or used in this stub,
        ''' so a handler never runs; UltraSpreadsheet raises UserPromptDisplaying before it shows
        ''' the user a prompt, and a handler can suppress the message.
        ''' </summary>
        Public Event UserPromptDisplaying(ByVal sender As Object, ByVal e As SpreadsheetUserPromptDisplayingEventArgs)

        Public Sub New()
            m_grid.Dock = DockStyle.Fill
            m_sheets.Dock = DockStyle.Bottom
            m_sheets.Alignment = TabAlignment.Bottom
            m_sheets.Height = 24
            Controls.Add(m_grid)
            Controls.Add(m_sheets)
            AddHandler m_sheets.SelectedIndexChanged, Sub(s, e)
                                                          If m_workbook IsNot Nothing AndAlso m_sheets.SelectedIndex >= 0 AndAlso m_sheets.SelectedIndex < m_workbook.Worksheets.Count Then
                                                              ActiveWorksheet = m_workbook.Worksheets(m_sheets.SelectedIndex)
                                                          End If
                                                      End Sub
        End Sub

        ''' <summary>
        ''' These two settings are stored but never read, and the worksheet tabs here offer no way
        ''' to add or delete a worksheet; in UltraSpreadsheet they decide whether the user may add
        ''' or delete worksheets.
        ''' </summary>
        Public Property AllowAddWorksheet As Boolean = True
        Public Property AllowDeleteWorksheet As Boolean = True
        Public Property TextRenderingMode As TextRenderingMode

        Public Property Workbook As Workbook
            Get
                Return m_workbook
            End Get
            Set(ByVal value As Workbook)
                m_workbook = value
                m_sheets.TabPages.Clear()
                If value IsNot Nothing Then
                    For Each ws As Worksheet In value.Worksheets
                        m_sheets.TabPages.Add(ws.Name)
                    Next
                End If
                ActiveWorksheet = If(value IsNot Nothing AndAlso value.Worksheets.Count > 0, value.Worksheets(0), Nothing)
            End Set
        End Property

        ''' <summary>The worksheet shown.</summary>
        Public Property ActiveWorksheet As Worksheet
            Get
                Return m_active
            End Get
            Set(ByVal value As Worksheet)
                If value Is m_active AndAlso value IsNot Nothing Then Return
                m_active = value
                If value IsNot Nothing AndAlso m_workbook IsNot Nothing Then
                    Dim i As Integer = m_workbook.Worksheets.IndexOf(value)
                    If i >= 0 AndAlso i < m_sheets.TabPages.Count AndAlso m_sheets.SelectedIndex <> i Then m_sheets.SelectedIndex = i
                End If
                m_grid.ShowSheet(value)
            End Set
        End Property

        Friend Sub OnGridSelectionChanged(ByVal ranges As List(Of SpreadsheetCellRange))
            RaiseEvent SelectionChanged(Me, New SpreadsheetSelectionChangedEventArgs(New SpreadsheetPane(New SpreadsheetSelection(ranges))))
        End Sub

        Friend Function OnEditModeEntering(ByVal cell As WorksheetCell) As Boolean
            Dim e As New SpreadsheetEditModeEnteringEventArgs(cell)
            RaiseEvent EditModeEntering(Me, e)
            Return Not e.Cancel
        End Function

        Friend Function OnPerformingAction(ByVal action As SpreadsheetAction) As Boolean
            Dim e As New SpreadsheetPerformingActionEventArgs(action)
            RaiseEvent PerformingAction(Me, e)
            Return Not e.Cancel
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The cells of one worksheet, in virtual mode.</summary>
    Friend Class SheetGrid
        Inherits DataGridView

        Private ReadOnly m_owner As UltraSpreadsheet
        Private m_sheet As Worksheet

        Friend Sub New(ByVal owner As UltraSpreadsheet)
            m_owner = owner
            VirtualMode = True
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            RowHeadersWidth = 50
            SelectionMode = DataGridViewSelectionMode.CellSelect
            BackgroundColor = SystemColors.Window
        End Sub

        Friend Sub ShowSheet(ByVal sheet As Worksheet)
            m_sheet = sheet
            Rows.Clear()
            Columns.Clear()
            If sheet Is Nothing Then Return
            Dim nCols As Integer = Math.Max(sheet.UsedColumns() + 3, 26)
            Dim nRows As Integer = Math.Max(sheet.UsedRows() + 10, 50)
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
            If m_sheet Is Nothing Then Return
            Dim row As WorksheetRow = Nothing
            If m_sheet.Rows.Items.TryGetValue(e.RowIndex, row) Then
                Dim cell As WorksheetCell = Nothing
                If row.Cells.Items.TryGetValue(e.ColumnIndex, cell) Then e.Value = cell.Value
            End If
        End Sub

        Protected Overrides Sub OnCellValuePushed(ByVal e As DataGridViewCellValueEventArgs)
            MyBase.OnCellValuePushed(e)
            If m_sheet Is Nothing Then Return
            Dim v As Object = e.Value
            Dim d As Double
            If TypeOf v Is String AndAlso Double.TryParse(CStr(v), d) Then v = d
            If TypeOf v Is String AndAlso CStr(v) = "" Then v = Nothing
            m_sheet.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = v
        End Sub

        Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
            MyBase.OnCellBeginEdit(e)
            If m_sheet Is Nothing OrElse Not m_owner.OnEditModeEntering(m_sheet.Rows(e.RowIndex).Cells(e.ColumnIndex)) Then e.Cancel = True
        End Sub

        ''' <summary>Paste and delete are actions the owner may cancel.</summary>
        Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
            If (e.Control AndAlso e.KeyCode = Keys.V) OrElse e.KeyCode = Keys.Delete Then
                If Not m_owner.OnPerformingAction(If(e.KeyCode = Keys.Delete, SpreadsheetAction.Other, SpreadsheetAction.Paste)) Then Return True
                If e.KeyCode = Keys.Delete AndAlso m_sheet IsNot Nothing Then
                    For Each c As DataGridViewCell In SelectedCells
                        m_sheet.Rows(c.RowIndex).Cells(c.ColumnIndex).Value = Nothing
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
            ' The selected cells are merged into one bounding range, so cells picked apart, such
            ' as B2 and D5, report as the single block B2:D5; UltraSpreadsheet's selection keeps
            ' each selected range separately in CellRanges.
            Dim ranges As New List(Of SpreadsheetCellRange)
            If SelectedCells.Count > 0 Then
                Dim r0 As Integer = Integer.MaxValue, c0 As Integer = Integer.MaxValue, r1 As Integer = -1, c1 As Integer = -1
                For Each c As DataGridViewCell In SelectedCells
                    r0 = Math.Min(r0, c.RowIndex) : r1 = Math.Max(r1, c.RowIndex)
                    c0 = Math.Min(c0, c.ColumnIndex) : c1 = Math.Max(c1, c.ColumnIndex)
                Next
                ranges.Add(New SpreadsheetCellRange(r0, c0, r1, c1))
            End If
            m_owner.OnGridSelectionChanged(ranges)
        End Sub
    End Class

End Namespace
