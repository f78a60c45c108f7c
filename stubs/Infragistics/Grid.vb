' Stands in for Infragistics.Win.UltraWinGrid (Infragistics WinForms): UltraGrid on a
' DataGridView, showing its data source's band, rows and cells, with the active row and cell,
' the selection, the actions and the events the dialogs handle.

Imports System.Drawing.Printing
Imports System.Runtime.CompilerServices
Imports Infragistics.Shared
Imports Infragistics.Win.Layout
Imports Infragistics.Win.UltraWinDataSource

Namespace Infragistics.Win.UltraWinGrid

    Public Enum AllowAddNew
        [Default] = 0
        No
        Yes
        TemplateOnBottom
    End Enum

    Public Enum AllowColMoving
        [Default] = 0
        NotAllowed
        WithinBand
    End Enum

    Public Enum AllowColSwapping
        [Default] = 0
        NotAllowed
        WithinBand
    End Enum

    <Flags>
    Public Enum AllowMultiCellOperation
        [Default] = -1
        None = 0
        Copy = 1
        Paste = 2
        Cut = 4
        Delete = 8
        Undo = 16
        Redo = 32
        All = 63
    End Enum

    Public Enum AutoFitStyle
        None = 0
        ResizeAllColumns
        ExtendLastColumn
    End Enum

    Public Enum CellClickAction
        [Default] = 0
        Edit
        RowSelect
        CellSelect
        EditAndSelectText
    End Enum

    Public Enum EmptyRowStyle
        [Default] = 0
        AlignWithDataRows
        ExtendFirstCell
        HideRowSelector
        PrefixWithEmptyCell
    End Enum

    Public Enum HeaderClickAction
        [Default] = 0
        [Select]
        SortSingle
        SortMulti
        ExternalSortSingle
    End Enum

    Public Enum InvalidValueBehavior
        [Default] = 0
        RetainValueAndFocus
        RevertValue
        RevertValueAndRetainFocus
    End Enum

    Public Enum MultiCellOperation
        Copy = 0
        Cut
        Paste
        Delete
        Undo
        Redo
    End Enum

    Public Enum RowLayoutStyle
        None = 0
        ColumnLayout
        GroupLayout
    End Enum

    Public Enum RowSelectorNumberStyle
        [Default] = 0
        None
        DataRowIndex
        ListIndex
        RowIndex
        VisibleIndex
    End Enum

    Public Enum RowSizing
        [Default] = 0
        Fixed
        Free
        AutoFixed
        AutoFree
        Sychronized
    End Enum

    Public Enum ScrollBounds
        [Default] = 0
        ScrollToLastItem
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        [Default] = 0
        Immediate
        Deferred
    End Enum

    Public Enum SelectType
        [Default] = 0
        None
        [Single]
        Extended
        SingleAutoDrag
        ExtendedAutoDrag
    End Enum

    Public Enum UltraGridAction
        EnterEditMode = 0
        ExitEditMode
        NextCell
        PrevCell
        AboveCell
        BelowCell
        Paste
        Copy
        Cut
        NextRow
        PrevRow
        FirstRowInGrid
        LastRowInGrid
        Undo
        Redo
        DeleteCells
    End Enum

    Public Enum ViewStyleBand
        [Default] = 0
        Horizontal
        Vertical
        OutlookGroupBy
    End Enum

#Region "Event args"

    Public Class AfterSelectChangeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal type As Type)
            Me.Type = type
        End Sub

        Public ReadOnly Property Type As Type
    End Class

    Public Class AfterUltraGridPerformActionEventArgs
        Inherits EventArgs

        Public Sub New(ByVal action As UltraGridAction)
            Me.UltraGridAction = action
        End Sub

        Public ReadOnly Property UltraGridAction As UltraGridAction
    End Class

    Public Class BeforeRowsDeletedEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal rows() As UltraGridRow, ByVal displayPromptMsg As Boolean)
            Me.Rows = rows
            Me.DisplayPromptMsg = displayPromptMsg
        End Sub

        Public ReadOnly Property Rows As UltraGridRow()
        Public Property DisplayPromptMsg As Boolean
    End Class

    Public Class CellDataErrorEventArgs
        Inherits EventArgs

        Public Sub New(ByVal forceExit As Boolean)
            Me.ForceExit = forceExit
        End Sub

        Public ReadOnly Property ForceExit As Boolean
        Public Property RaiseErrorEvent As Boolean = True
        Public Property RestoreOriginalValue As Boolean = True
        Public Property StayInEditMode As Boolean = True
    End Class

    Public Class ClickCellEventArgs
        Inherits EventArgs

        Public Sub New(ByVal cell As UltraGridCell)
            Me.Cell = cell
        End Sub

        Public ReadOnly Property Cell As UltraGridCell
    End Class

    Public Class DoubleClickHeaderEventArgs
        Inherits EventArgs

        Public Sub New(ByVal header As ColumnHeader)
            Me.Header = header
        End Sub

        Public ReadOnly Property Header As ColumnHeader
    End Class

    Public Class DoubleClickRowEventArgs
        Inherits EventArgs

        Public Sub New(ByVal row As UltraGridRow)
            Me.Row = row
        End Sub

        Public ReadOnly Property Row As UltraGridRow
    End Class

    Public Class MultiCellOperationErrorInfo
        Public Sub New(ByVal operation As MultiCellOperation, ByVal exception As Exception)
            Me.Operation = operation
            Me.Exception = exception
        End Sub

        Public ReadOnly Property Operation As MultiCellOperation
        Public ReadOnly Property Exception As Exception
    End Class

    Public Class ErrorEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal errorText As String, ByVal multiCellInfo As MultiCellOperationErrorInfo)
            Me.ErrorText = errorText
            Me.MultiCellOperationErrorInfo = multiCellInfo
        End Sub

        Public Property ErrorText As String
        Public ReadOnly Property MultiCellOperationErrorInfo As MultiCellOperationErrorInfo
    End Class

#End Region

#Region "Layout"

    Public Class GroupByBox
        Public Property Hidden As Boolean
    End Class

    Public Class EmptyRowSettings
        Public Property Style As EmptyRowStyle
        Public Property ShowEmptyRows As Boolean
    End Class

    ''' <summary>Default behaviour of the grid's bands; applied to the DataGridView where it has a counterpart.</summary>
    Public Class UltraGridOverride
        Private ReadOnly m_grid As UltraGrid
        Private m_allowAddNew As AllowAddNew
        Private m_allowDelete As DefaultableBoolean
        Private m_cellClickAction As CellClickAction
        Private m_rowSizing As RowSizing
        Private m_selectTypeRow As SelectType
        Private m_allowColMoving As AllowColMoving
        Private ReadOnly m_rowAlternateAppearance As New Appearance

        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
            AddHandler m_rowAlternateAppearance.Changed, Sub(s, e) m_grid.AlternatingRowsDefaultCellStyle.BackColor = m_rowAlternateAppearance.BackColor
        End Sub

        Public Property AllowAddNew As AllowAddNew
            Get
                Return m_allowAddNew
            End Get
            Set(ByVal value As AllowAddNew)
                m_allowAddNew = value
                m_grid.AllowUserToAddRows = (value = AllowAddNew.Yes OrElse value = AllowAddNew.TemplateOnBottom)
            End Set
        End Property

        Public Property AllowDelete As DefaultableBoolean
            Get
                Return m_allowDelete
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_allowDelete = value
            End Set
        End Property

        Public Property AllowColMoving As AllowColMoving
            Get
                Return m_allowColMoving
            End Get
            Set(ByVal value As AllowColMoving)
                m_allowColMoving = value
                m_grid.AllowUserToOrderColumns = (value <> AllowColMoving.NotAllowed)
            End Set
        End Property

        Public Property CellClickAction As CellClickAction
            Get
                Return m_cellClickAction
            End Get
            Set(ByVal value As CellClickAction)
                m_cellClickAction = value
                m_grid.SelectionMode = If(value = CellClickAction.RowSelect, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.RowHeaderSelect)
            End Set
        End Property

        Public Property RowSizing As RowSizing
            Get
                Return m_rowSizing
            End Get
            Set(ByVal value As RowSizing)
                m_rowSizing = value
                m_grid.AllowUserToResizeRows = (value <> RowSizing.Fixed AndAlso value <> RowSizing.AutoFixed)
            End Set
        End Property

        Public Property SelectTypeRow As SelectType
            Get
                Return m_selectTypeRow
            End Get
            Set(ByVal value As SelectType)
                m_selectTypeRow = value
                m_grid.MultiSelect = (value <> SelectType.Single AndAlso value <> SelectType.SingleAutoDrag)
            End Set
        End Property

        Public ReadOnly Property RowAlternateAppearance As Appearance
            Get
                Return m_rowAlternateAppearance
            End Get
        End Property

        ''' <summary>
        ''' AllowColSwapping, AllowRowLayoutColMoving, HeaderClickAction, HeaderStyle,
        ''' InvalidValueBehavior and RowSelectorStyle are only stored and change nothing in this
        ''' stub. Columns are also made NotSortable in OnColumnAdded and OnSchemaChanged, so a
        ''' sorting header click action sorts nothing here, unlike Infragistics.
        ''' </summary>
        Public Property AllowColSwapping As AllowColSwapping
        Public Property AllowMultiCellOperations As AllowMultiCellOperation = AllowMultiCellOperation.Default
        Public Property AllowRowLayoutColMoving As GridBagLayoutAllowMoving
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property InvalidValueBehavior As InvalidValueBehavior
        ''' <summary>Numbers shown in the row selectors (the row's position from 1).</summary>
        Public Property RowSelectorNumberStyle As RowSelectorNumberStyle
            Get
                Return m_rowSelectorNumberStyle
            End Get
            Set(ByVal value As RowSelectorNumberStyle)
                m_rowSelectorNumberStyle = value
                If value <> RowSelectorNumberStyle.None AndAlso value <> RowSelectorNumberStyle.Default Then m_grid.RowHeadersWidth = Math.Max(m_grid.RowHeadersWidth, 44)
                m_grid.Invalidate()
            End Set
        End Property

        Private m_rowSelectorNumberStyle As RowSelectorNumberStyle
        Public Property RowSelectorStyle As HeaderStyle
    End Class

    ''' <summary>The grid's surface: finds what lies under a point.</summary>
    Public Class UltraGridUIElement
        Inherits UIElement

        Private ReadOnly m_grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
        End Sub

        ''' <summary>The element at a point (client co-ordinates): a cell, a column header or a row selector.</summary>
        Public Function ElementFromPoint(ByVal point As Point) As UIElement
            Dim hit As DataGridView.HitTestInfo = m_grid.HitTest(point.X, point.Y)
            Select Case hit.Type
                Case DataGridViewHitTestType.Cell
                    Dim c As UltraGridCell = m_grid.CellOf(m_grid.BaseRows(hit.RowIndex).Cells(hit.ColumnIndex))
                    Return New UIElement(c, c.Row, c.Column)
                Case DataGridViewHitTestType.ColumnHeader
                    Return New UIElement(m_grid.ColumnOf(m_grid.Columns(hit.ColumnIndex)))
                Case DataGridViewHitTestType.RowHeader
                    Return New UIElement(m_grid.RowOf(m_grid.BaseRows(hit.RowIndex)))
                Case DataGridViewHitTestType.None
                    Return Nothing
            End Select
            Return New UIElement()
        End Function
    End Class

    ''' <summary>The layout of the grid: its bands and the settings of the whole grid.</summary>
    Public Class UltraGridLayout
        Private ReadOnly m_grid As UltraGrid
        Private m_autoFitStyle As AutoFitStyle
        Private m_borderStyle As UIElementBorderStyle

        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
            Bands = New BandsCollection(grid)
            Override = New UltraGridOverride(grid)
            UIElement = New UltraGridUIElement(grid)
        End Sub

        Public ReadOnly Property Bands As BandsCollection
        Public ReadOnly Property Override As UltraGridOverride
        Public ReadOnly Property UIElement As UltraGridUIElement
        Public ReadOnly Property GroupByBox As New GroupByBox
        Public ReadOnly Property EmptyRowSettings As New EmptyRowSettings

        Public Property AutoFitStyle As AutoFitStyle
            Get
                Return m_autoFitStyle
            End Get
            Set(ByVal value As AutoFitStyle)
                m_autoFitStyle = value
                m_grid.AutoSizeColumnsMode = If(value = AutoFitStyle.ResizeAllColumns, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            End Set
        End Property

        Public Property BorderStyle As UIElementBorderStyle
            Get
                Return m_borderStyle
            End Get
            Set(ByVal value As UIElementBorderStyle)
                m_borderStyle = value
                m_grid.BorderStyle = If(value = UIElementBorderStyle.None, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        ''' <summary>
        ''' CaptionVisible, the scroll-region limits, ScrollBounds, ScrollStyle, the selection
        ''' overlay settings and ViewStyleBand are only stored and never reach the DataGridView,
        ''' whereas Infragistics uses them to lay out and scroll the grid.
        ''' </summary>
        Public Property CaptionVisible As DefaultableBoolean
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public Property SelectionOverlayBorderColor As Color
        Public Property SelectionOverlayBorderThickness As Integer
        Public Property SelectionOverlayColor As Color
        Public Property ViewStyleBand As ViewStyleBand
    End Class

    ''' <summary>The bands of the grid: the one band of its data source.</summary>
    Public Class BandsCollection
        Implements IEnumerable

        Private ReadOnly m_band As UltraGridBand

        Friend Sub New(ByVal grid As UltraGrid)
            m_band = New UltraGridBand(grid)
        End Sub

        ''' <summary>
        ''' The count is always one, and Item accepts only index 0, whereas Infragistics keeps one
        ''' band for each level of a hierarchical data source.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return 1
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridBand
            Get
                If index <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return m_band
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New UltraGridBand() {m_band}.GetEnumerator()
        End Function
    End Class

    Public Class RowLayoutColumnInfo
        Private ReadOnly m_column As UltraGridColumn
        Private m_parentGroup As UltraGridGroup

        Friend Sub New(ByVal column As UltraGridColumn)
            m_column = column
        End Sub

        Public Property ParentGroup As UltraGridGroup
            Get
                Return m_parentGroup
            End Get
            Set(ByVal value As UltraGridGroup)
                m_parentGroup = value
                m_column.ApplyHidden()
            End Set
        End Property
    End Class

    ''' <summary>The header of a column or group.</summary>
    Public Class HeaderBase
        Public Overridable Property Caption As String
    End Class

    Public Class ColumnHeader
        Inherits HeaderBase

        Friend Sub New(ByVal column As UltraGridColumn)
            Me.Column = column
            AddHandler Appearance.Changed, Sub(s, e)
                                               If column.GridColumn.DataGridView IsNot Nothing Then column.GridColumn.DataGridView.InvalidateColumn(column.GridColumn.Index)
                                           End Sub
        End Sub

        Public ReadOnly Property Column As UltraGridColumn

        ''' <summary>The header's look; its image is drawn left of the caption.</summary>
        Public ReadOnly Property Appearance As New Appearance

        Public Overrides Property Caption As String
            Get
                Return Column.GridColumn.HeaderText
            End Get
            Set(ByVal value As String)
                Column.GridColumn.HeaderText = value
            End Set
        End Property

        Public Property VisiblePosition As Integer
            Get
                Return Column.GridColumn.DisplayIndex
            End Get
            Set(ByVal value As Integer)
                If Column.GridColumn.DataGridView IsNot Nothing Then
                    Column.GridColumn.DisplayIndex = Math.Max(0, Math.Min(value, Column.GridColumn.DataGridView.Columns.Count - 1))
                End If
            End Set
        End Property
    End Class

    Public Class GroupHeader
        Inherits HeaderBase
    End Class

    ''' <summary>A column of the grid, on a DataGridView column.</summary>
    Public Class UltraGridColumn
        Friend ReadOnly GridColumn As DataGridViewColumn
        Private m_hidden As Boolean

        Friend Sub New(ByVal column As DataGridViewColumn)
            GridColumn = column
            Header = New ColumnHeader(Me)
            RowLayoutColumnInfo = New RowLayoutColumnInfo(Me)
        End Sub

        Public ReadOnly Property Header As ColumnHeader
        Public ReadOnly Property RowLayoutColumnInfo As RowLayoutColumnInfo

        Public ReadOnly Property Key As String
            Get
                Return If(String.IsNullOrEmpty(GridColumn.DataPropertyName), GridColumn.Name, GridColumn.DataPropertyName)
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return GridColumn.Index
            End Get
        End Property

        Public Property Width As Integer
            Get
                Return GridColumn.Width
            End Get
            Set(ByVal value As Integer)
                GridColumn.Width = value
            End Set
        End Property

        Public Property Hidden As Boolean
            Get
                Return m_hidden
            End Get
            Set(ByVal value As Boolean)
                m_hidden = value
                ApplyHidden()
            End Set
        End Property

        Public Property Tag As Object

        Friend Sub ApplyHidden()
            Dim g As UltraGridGroup = RowLayoutColumnInfo.ParentGroup
            GridColumn.Visible = Not (m_hidden OrElse (g IsNot Nothing AndAlso g.Hidden))
        End Sub
    End Class

    ''' <summary>The columns of the band, in the order of the DataGridView's columns.</summary>
    Public Class ColumnsCollection
        Implements IEnumerable

        Private ReadOnly m_grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_grid.Columns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridColumn
            Get
                Return m_grid.ColumnOf(m_grid.Columns(index))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridColumn
            Get
                For Each c As DataGridViewColumn In m_grid.Columns
                    Dim gc As UltraGridColumn = m_grid.ColumnOf(c)
                    If String.Equals(gc.Key, key, StringComparison.OrdinalIgnoreCase) Then Return gc
                Next
                Throw New ArgumentException("Key not found: " & key)
            End Get
        End Property

        Public Function Exists(ByVal key As String) As Boolean
            For Each c As DataGridViewColumn In m_grid.Columns
                If String.Equals(m_grid.ColumnOf(c).Key, key, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim l As New List(Of UltraGridColumn)
            For Each c As DataGridViewColumn In m_grid.Columns
                l.Add(m_grid.ColumnOf(c))
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    ''' <summary>A group of columns; hiding it hides its columns.</summary>
    Public Class UltraGridGroup
        Private ReadOnly m_band As UltraGridBand
        Private m_hidden As Boolean

        Friend Sub New(ByVal band As UltraGridBand, ByVal key As String, ByVal caption As String)
            m_band = band
            Me.Key = key
            Header.Caption = caption
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Header As New GroupHeader

        Public Property Hidden As Boolean
            Get
                Return m_hidden
            End Get
            Set(ByVal value As Boolean)
                m_hidden = value
                For Each c As UltraGridColumn In m_band.Columns
                    If c.RowLayoutColumnInfo.ParentGroup Is Me Then c.ApplyHidden()
                Next
            End Set
        End Property
    End Class

    Public Class GroupsCollection
        Implements IEnumerable

        Private ReadOnly m_band As UltraGridBand
        Private ReadOnly m_items As New List(Of UltraGridGroup)

        Friend Sub New(ByVal band As UltraGridBand)
            m_band = band
        End Sub

        Public Function Add(ByVal key As String) As UltraGridGroup
            Return Add(key, key)
        End Function

        Public Function Add(ByVal key As String, ByVal caption As String) As UltraGridGroup
            Dim g As New UltraGridGroup(m_band, key, caption)
            m_items.Add(g)
            m_band.Grid.UpdateHeaderHeight()
            Return g
        End Function

        Public Sub Clear()
            m_items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridGroup
            Get
                Return m_items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridGroup
            Get
                Dim g As UltraGridGroup = m_items.Find(Function(x) String.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase))
                If g Is Nothing Then Throw New ArgumentException("Key not found: " & key)
                Return g
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The band of the grid: its columns and groups.</summary>
    Public Class UltraGridBand
        Friend ReadOnly Grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            Me.Grid = grid
            Columns = New ColumnsCollection(grid)
            Groups = New GroupsCollection(Me)
        End Sub

        Public ReadOnly Property Columns As ColumnsCollection
        Public ReadOnly Property Groups As GroupsCollection
        ''' <summary>
        ''' RowLayoutStyle is only stored; headers draw group captions whenever any group exists,
        ''' whatever this style says.
        ''' </summary>
        Public Property RowLayoutStyle As RowLayoutStyle
        Public ReadOnly Property Key As String = "Band 0"
        Public ReadOnly Property Index As Integer = 0
    End Class

#End Region

#Region "Rows and cells"

    ''' <summary>A cell of the grid, on a DataGridView cell.</summary>
    Public Class UltraGridCell
        Inherits SubObjectBase

        Private ReadOnly m_grid As UltraGrid
        Friend ReadOnly GridCell As DataGridViewCell

        Friend Sub New(ByVal grid As UltraGrid, ByVal cell As DataGridViewCell)
            m_grid = grid
            GridCell = cell
        End Sub

        Public ReadOnly Property Row As UltraGridRow
            Get
                Return m_grid.RowOf(GridCell.OwningRow)
            End Get
        End Property

        Public ReadOnly Property Column As UltraGridColumn
            Get
                Return m_grid.ColumnOf(GridCell.OwningColumn)
            End Get
        End Property

        ''' <summary>The value of the cell; a value set is converted to the column's type and written to the data source.</summary>
        Public Property Value As Object
            Get
                Return GridCell.Value
            End Get
            Set(ByVal value As Object)
                Dim t As Type = GridCell.ValueType
                If value IsNot Nothing AndAlso Not TypeOf value Is DBNull AndAlso t IsNot Nothing AndAlso t IsNot GetType(Object) AndAlso Not t.IsInstanceOfType(value) Then
                    If TypeOf value Is String AndAlso CStr(value) = "" Then
                        value = DBNull.Value
                    Else
                        value = Convert.ChangeType(value, t, Globalization.CultureInfo.CurrentCulture)
                    End If
                End If
                Dim drv As DataRowView = TryCast(GridCell.OwningRow.DataBoundItem, DataRowView)
                Dim prop As String = GridCell.OwningColumn.DataPropertyName
                If drv IsNot Nothing AndAlso Not String.IsNullOrEmpty(prop) Then
                    drv(prop) = If(value, DBNull.Value)
                    drv.EndEdit()
                    m_grid.InvalidateCell(GridCell)
                Else
                    GridCell.Value = value
                End If
            End Set
        End Property

        ''' <summary>The text shown (while editing, the text in the editor).</summary>
        Public ReadOnly Property Text As String
            Get
                If IsInEditMode AndAlso m_grid.EditingControl IsNot Nothing Then Return m_grid.EditingControl.Text
                Dim v As Object = GridCell.FormattedValue
                Return If(v Is Nothing, "", v.ToString())
            End Get
        End Property

        Public ReadOnly Property IsInEditMode As Boolean
            Get
                Return m_grid.IsCurrentCellInEditMode AndAlso m_grid.CurrentCell Is GridCell
            End Get
        End Property

        Public Property SelStart As Integer
            Get
                Dim tb As TextBoxBase = m_grid.EditTextBox(Me)
                Return If(tb Is Nothing, 0, tb.SelectionStart)
            End Get
            Set(ByVal value As Integer)
                Dim tb As TextBoxBase = m_grid.EditTextBox(Me)
                If tb IsNot Nothing Then tb.SelectionStart = Math.Min(value, tb.TextLength)
            End Set
        End Property

        Public Property SelLength As Integer
            Get
                Dim tb As TextBoxBase = m_grid.EditTextBox(Me)
                Return If(tb Is Nothing, 0, tb.SelectionLength)
            End Get
            Set(ByVal value As Integer)
                Dim tb As TextBoxBase = m_grid.EditTextBox(Me)
                If tb IsNot Nothing Then tb.SelectionLength = value
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Return GridCell.Selected
            End Get
            Set(ByVal value As Boolean)
                GridCell.Selected = value
            End Set
        End Property

        Public Property Activated As Boolean
            Get
                Return m_grid.CurrentCell Is GridCell
            End Get
            Set(ByVal value As Boolean)
                If value Then m_grid.ActiveCell = Me
            End Set
        End Property
    End Class

    Public Class CellsCollection
        Implements IEnumerable

        Private ReadOnly m_row As UltraGridRow

        Friend Sub New(ByVal row As UltraGridRow)
            m_row = row
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_row.GridRow.Cells.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridCell
            Get
                Return m_row.Grid.CellOf(m_row.GridRow.Cells(index))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridCell
            Get
                Return Item(m_row.Grid.DisplayLayout.Bands(0).Columns(key).Index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal column As UltraGridColumn) As UltraGridCell
            Get
                Return Item(column.Index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim l As New List(Of UltraGridCell)
            For i As Integer = 0 To Count - 1
                l.Add(Item(i))
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    ''' <summary>A row of the grid, on a DataGridView row; the Tag stays with the row.</summary>
    Public Class UltraGridRow
        Inherits SubObjectBase

        Friend ReadOnly Grid As UltraGrid
        Friend ReadOnly GridRow As DataGridViewRow

        Friend Sub New(ByVal grid As UltraGrid, ByVal row As DataGridViewRow)
            Me.Grid = grid
            GridRow = row
            Cells = New CellsCollection(Me)
        End Sub

        Public ReadOnly Property Cells As CellsCollection

        Public ReadOnly Property Index As Integer
            Get
                Return GridRow.Index
            End Get
        End Property

        ''' <summary>The row's Tag; for a bound row it stays with the data row while the grid rebuilds its rows.</summary>
        Public Overrides Property Tag As Object
            Get
                Dim drv As DataRowView = TryCast(GridRow.DataBoundItem, DataRowView)
                If drv Is Nothing Then Return GridRow.Tag
                Dim t As Object = Nothing
                Grid.RowTags.TryGetValue(drv.Row, t)
                Return t
            End Get
            Set(ByVal value As Object)
                Dim drv As DataRowView = TryCast(GridRow.DataBoundItem, DataRowView)
                If drv Is Nothing Then
                    GridRow.Tag = value
                Else
                    Grid.RowTags.Remove(drv.Row)
                    If value IsNot Nothing Then Grid.RowTags.Add(drv.Row, value)
                End If
            End Set
        End Property

        Public ReadOnly Property ListObject As Object
            Get
                Return GridRow.DataBoundItem
            End Get
        End Property

        Public ReadOnly Property Band As UltraGridBand
            Get
                Return Grid.DisplayLayout.Bands(0)
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return GridRow.Selected
            End Get
            Set(ByVal value As Boolean)
                GridRow.Selected = value
            End Set
        End Property

        ''' <summary>True when the row is the active row; setting it makes the row active.</summary>
        Public Property Activated As Boolean
            Get
                Return Grid.CurrentRow Is GridRow
            End Get
            Set(ByVal value As Boolean)
                If value Then Grid.ActivateRow(GridRow)
            End Set
        End Property

        Public Property Hidden As Boolean
            Get
                Return Not GridRow.Visible
            End Get
            Set(ByVal value As Boolean)
                GridRow.Visible = Not value
            End Set
        End Property

        Public Function Delete(ByVal displayPrompt As Boolean) As Boolean
            Return Grid.DeleteRows(New UltraGridRow() {Me}, displayPrompt)
        End Function
    End Class

    ''' <summary>The data rows of the grid (without the add-row).</summary>
    Public Class RowsCollection
        Implements IEnumerable

        Private ReadOnly m_grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Dim n As Integer = m_grid.BaseRows.Count
                If m_grid.AllowUserToAddRows AndAlso n > 0 Then n -= 1
                Return n
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridRow
            Get
                If index < 0 OrElse index >= Count Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return m_grid.RowOf(m_grid.BaseRows(index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim l As New List(Of UltraGridRow)
            For i As Integer = 0 To Count - 1
                l.Add(Item(i))
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    ''' <summary>The selected rows; adding a row selects it.</summary>
    Public Class SelectedRowsCollection
        Implements IEnumerable

        Private ReadOnly m_grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
        End Sub

        Private Function List() As List(Of UltraGridRow)
            Dim l As New List(Of UltraGridRow)
            For Each r As DataGridViewRow In m_grid.SelectedRows
                If Not r.IsNewRow Then l.Add(m_grid.RowOf(r))
            Next
            l.Sort(Function(a, b) a.Index.CompareTo(b.Index))
            Return l
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridRow
            Get
                Return List()(index)
            End Get
        End Property

        Public Sub Add(ByVal row As UltraGridRow)
            row.Selected = True
        End Sub

        Public Sub Clear()
            For Each r As DataGridViewRow In m_grid.SelectedRows
                r.Selected = False
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    ''' <summary>The selected cells, by row then column.</summary>
    Public Class SelectedCellsCollection
        Implements IEnumerable

        Private ReadOnly m_grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
        End Sub

        Private Function List() As List(Of UltraGridCell)
            Dim l As New List(Of UltraGridCell)
            For Each c As DataGridViewCell In m_grid.SelectedCells
                l.Add(m_grid.CellOf(c))
            Next
            l.Sort(Function(a, b) If(a.GridCell.RowIndex <> b.GridCell.RowIndex, a.GridCell.RowIndex.CompareTo(b.GridCell.RowIndex), a.GridCell.ColumnIndex.CompareTo(b.GridCell.ColumnIndex)))
            Return l
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_grid.SelectedCells.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridCell
            Get
                Return List()(index)
            End Get
        End Property

        Public Sub Clear()
            For Each c As DataGridViewCell In m_grid.SelectedCells
                c.Selected = False
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    Public Class SelectedColumnsCollection
        Implements IEnumerable

        Private ReadOnly m_grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_grid.SelectedColumns.Count
            End Get
        End Property

        ''' <summary>The header of a selected column.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As ColumnHeader
            Get
                Return m_grid.ColumnOf(m_grid.SelectedColumns(index)).Header
            End Get
        End Property

        Public Sub Clear()
            For Each c As DataGridViewColumn In m_grid.SelectedColumns
                c.Selected = False
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim l As New List(Of UltraGridColumn)
            For Each c As DataGridViewColumn In m_grid.SelectedColumns
                l.Add(m_grid.ColumnOf(c))
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    Public Class Selected
        Friend Sub New(ByVal grid As UltraGrid)
            Rows = New SelectedRowsCollection(grid)
            Cells = New SelectedCellsCollection(grid)
            Columns = New SelectedColumnsCollection(grid)
        End Sub

        Public ReadOnly Property Rows As SelectedRowsCollection
        Public ReadOnly Property Cells As SelectedCellsCollection
        Public ReadOnly Property Columns As SelectedColumnsCollection
    End Class

#End Region

    ''' <summary>The grid: a DataGridView bound to its data source (an UltraDataSource, a DataTable, ...).</summary>
    Public Class UltraGrid
        Inherits DataGridView

        Private m_dataSource As Object
        Private ReadOnly m_rows As New ConditionalWeakTable(Of DataGridViewRow, UltraGridRow)
        Private ReadOnly m_cells As New ConditionalWeakTable(Of DataGridViewCell, UltraGridCell)
        Private ReadOnly m_columns As New ConditionalWeakTable(Of DataGridViewColumn, UltraGridColumn)
        Private m_lastActiveRow As DataGridViewRow
        Friend ReadOnly RowTags As New ConditionalWeakTable(Of DataRow, Object)
        Private m_editControl As Control
        Private m_mouseDown As Boolean
        Private m_editRequest As Boolean
        Private m_pendingClick As UltraGridCell
        ' The cell edits the grid makes (an edit, a paste, a cut or delete: a step each), as
        ' {row, column name, old value, new value}, for Undo and Redo.
        Private ReadOnly m_undo As New Stack(Of List(Of Object()))
        Private ReadOnly m_redo As New Stack(Of List(Of Object()))
        Private m_editOld As Object

        Public Event AfterEnterEditMode As EventHandler
        Public Event AfterExitEditMode As EventHandler
        Public Event AfterPerformAction(ByVal sender As Object, ByVal e As AfterUltraGridPerformActionEventArgs)
        Public Event AfterRowActivate As EventHandler
        Public Event AfterSelectChange(ByVal sender As Object, ByVal e As AfterSelectChangeEventArgs)
        Public Event BeforeRowsDeleted(ByVal sender As Object, ByVal e As BeforeRowsDeletedEventArgs)
        Public Event CellDataError(ByVal sender As Object, ByVal e As CellDataErrorEventArgs)
        Public Event ClickCell(ByVal sender As Object, ByVal e As ClickCellEventArgs)
        Public Event DoubleClickHeader(ByVal sender As Object, ByVal e As DoubleClickHeaderEventArgs)
        Public Event DoubleClickRow(ByVal sender As Object, ByVal e As DoubleClickRowEventArgs)
        Public Event [Error](ByVal sender As Object, ByVal e As ErrorEventArgs)

        Public Sub New()
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            ' Editing starts through F2, PerformAction(EnterEditMode) or an Edit click action.
            EditMode = DataGridViewEditMode.EditProgrammatically
            RowHeadersWidth = 24
            BackgroundColor = SystemColors.Window
            DisplayLayout = New UltraGridLayout(Me)
            Rows = New RowsCollection(Me)
            Selected = New Selected(Me)
        End Sub

        Public ReadOnly Property DisplayLayout As UltraGridLayout
        Public Shadows ReadOnly Property Rows As RowsCollection
        Public ReadOnly Property Selected As Selected

        Friend ReadOnly Property BaseRows As DataGridViewRowCollection
            Get
                Return MyBase.Rows
            End Get
        End Property

        ''' <summary>The data source; an UltraDataSource is shown through its table, one grid column per data column.</summary>
        Public Shadows Property DataSource As Object
            Get
                Return m_dataSource
            End Get
            Set(ByVal value As Object)
                Dim old As UltraDataSource = TryCast(m_dataSource, UltraDataSource)
                If old IsNot Nothing Then RemoveHandler old.SchemaChanged, AddressOf OnSchemaChanged
                m_dataSource = value
                Dim uds As UltraDataSource = TryCast(value, UltraDataSource)
                If uds IsNot Nothing Then
                    AutoGenerateColumns = False
                    AddHandler uds.SchemaChanged, AddressOf OnSchemaChanged
                    OnSchemaChanged(uds, EventArgs.Empty)
                Else
                    AutoGenerateColumns = True
                    MyBase.DataSource = value
                End If
            End Set
        End Property

        ''' <summary>Keeps one grid column per data column (found through its Tag), then binds the table again.</summary>
        Private Sub OnSchemaChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim uds As UltraDataSource = DirectCast(sender, UltraDataSource)
            Me.ReadOnly = (uds.Band.ReadOnly = DefaultableBoolean.True)
            Dim keep As New List(Of DataGridViewColumn)
            Dim i As Integer = 0
            For Each dc As UltraDataColumn In uds.Band.Columns
                Dim gc As DataGridViewColumn = Nothing
                For Each c As DataGridViewColumn In Columns
                    If c.Tag Is dc Then gc = c : Exit For
                Next
                If gc Is Nothing Then
                    gc = If(dc.DataType Is GetType(Boolean), CType(New DataGridViewCheckBoxColumn(), DataGridViewColumn), New DataGridViewTextBoxColumn())
                    gc.Tag = dc
                    gc.HeaderText = dc.Key
                    gc.ValueType = dc.DataType
                    gc.SortMode = DataGridViewColumnSortMode.NotSortable
                    Columns.Insert(Math.Min(i, Columns.Count), gc)
                End If
                gc.Name = dc.Key
                gc.DataPropertyName = dc.Key
                gc.ReadOnly = (dc.ReadOnly = DefaultableBoolean.True)
                keep.Add(gc)
                i += 1
            Next
            For Each c As DataGridViewColumn In New List(Of DataGridViewColumn)(Columns.Cast(Of DataGridViewColumn)())
                If Not keep.Contains(c) Then Columns.Remove(c)
            Next
            MyBase.DataSource = Nothing
            MyBase.DataSource = uds.Table
        End Sub

        Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
            e.Column.SortMode = DataGridViewColumnSortMode.NotSortable
            MyBase.OnColumnAdded(e)
        End Sub

        ''' <summary>Draws a column header: its group's caption above it (when columns are grouped) and its appearance image left of its caption.</summary>
        Protected Overrides Sub OnCellPainting(ByVal e As DataGridViewCellPaintingEventArgs)
            MyBase.OnCellPainting(e)
            If e.Handled OrElse e.RowIndex <> -1 OrElse e.ColumnIndex < 0 Then Return
            Dim col As UltraGridColumn = ColumnOf(Columns(e.ColumnIndex))
            Dim img As Image = col.Header.Appearance.GetImage(Nothing)
            Dim grouped As Boolean = DisplayLayout.Bands(0).Groups.Count > 0
            If img Is Nothing AndAlso Not grouped Then Return
            e.PaintBackground(e.CellBounds, False)
            Dim font As Font = If(e.CellStyle.Font, Me.Font)
            Dim b As Rectangle = e.CellBounds
            If grouped Then
                Dim top As New Rectangle(b.Left, b.Top, b.Width, b.Height \ 2)
                b = New Rectangle(b.Left, b.Top + b.Height \ 2, b.Width, b.Height - b.Height \ 2)
                e.Graphics.DrawLine(SystemPens.ControlDark, b.Left, b.Top, b.Right, b.Top)
                Dim g As UltraGridGroup = col.RowLayoutColumnInfo.ParentGroup
                If g IsNot Nothing Then
                    ' The caption is centred over the neighbouring columns of the same group.
                    Dim span As Rectangle = GroupSpan(col, g)
                    Dim st As Drawing2D.GraphicsState = e.Graphics.Save()
                    e.Graphics.SetClip(top)
                    TextRenderer.DrawText(e.Graphics, g.Header.Caption, font, New Rectangle(span.Left, top.Top, span.Width, top.Height), e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.EndEllipsis)
                    e.Graphics.Restore(st)
                End If
            End If
            Dim x As Integer = b.Left + 3
            If img IsNot Nothing Then
                Dim sz As Integer = Math.Min(16, b.Height - 4)
                e.Graphics.DrawImage(img, x, b.Top + (b.Height - sz) \ 2, sz, sz)
                x += sz + 3
            End If
            TextRenderer.DrawText(e.Graphics, CStr(If(e.Value, "")), font, New Rectangle(x, b.Top, Math.Max(0, b.Right - x - 2), b.Height), e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            e.Handled = True
        End Sub

        ''' <summary>The header area of the displayed columns next to a column that share its group.</summary>
        Private Function GroupSpan(ByVal col As UltraGridColumn, ByVal g As UltraGridGroup) As Rectangle
            Dim shown As New List(Of DataGridViewColumn)
            For Each c As DataGridViewColumn In Columns
                If c.Visible Then shown.Add(c)
            Next
            shown.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Dim i As Integer = shown.IndexOf(col.GridColumn)
            Dim first As Integer = i, last As Integer = i
            While first > 0 AndAlso ColumnOf(shown(first - 1)).RowLayoutColumnInfo.ParentGroup Is g
                first -= 1
            End While
            While last < shown.Count - 1 AndAlso ColumnOf(shown(last + 1)).RowLayoutColumnInfo.ParentGroup Is g
                last += 1
            End While
            Dim r As Rectangle = GetCellDisplayRectangle(col.GridColumn.Index, -1, False)
            Dim left As Integer = r.Left, right As Integer = r.Right
            For k As Integer = first To i - 1
                left -= shown(k).Width
            Next
            For k As Integer = i + 1 To last
                right += shown(k).Width
            Next
            Return New Rectangle(left, r.Top, right - left, r.Height)
        End Function

        ''' <summary>Grouped columns get headers of two lines (group caption, column caption).</summary>
        Friend Sub UpdateHeaderHeight()
            If DisplayLayout Is Nothing OrElse DisplayLayout.Bands(0).Groups.Count = 0 Then Return
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ColumnHeadersHeight = 2 * (Font.Height + 6)
        End Sub

        Protected Overrides Sub OnRowPostPaint(ByVal e As DataGridViewRowPostPaintEventArgs)
            MyBase.OnRowPostPaint(e)
            Dim st As RowSelectorNumberStyle = DisplayLayout.Override.RowSelectorNumberStyle
            ' Each style other than None and Default draws the same number here, the row's
            ' position from 1, whereas Infragistics numbers rows by the index that the chosen
            ' style names.
            If st = RowSelectorNumberStyle.None OrElse st = RowSelectorNumberStyle.Default OrElse Not RowHeadersVisible Then Return
            Dim r As New Rectangle(e.RowBounds.Left + 12, e.RowBounds.Top, RowHeadersWidth - 14, e.RowBounds.Height)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), Font, r, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Right)
        End Sub

        Friend Function RowOf(ByVal r As DataGridViewRow) As UltraGridRow
            If r Is Nothing Then Return Nothing
            Return m_rows.GetValue(r, Function(k) New UltraGridRow(Me, k))
        End Function

        Friend Function CellOf(ByVal c As DataGridViewCell) As UltraGridCell
            If c Is Nothing Then Return Nothing
            Return m_cells.GetValue(c, Function(k) New UltraGridCell(Me, k))
        End Function

        Friend Function ColumnOf(ByVal c As DataGridViewColumn) As UltraGridColumn
            If c Is Nothing Then Return Nothing
            Return m_columns.GetValue(c, Function(k) New UltraGridColumn(k))
        End Function

        ''' <summary>The active cell (the DataGridView's current cell).</summary>
        Public Property ActiveCell As UltraGridCell
            Get
                Return CellOf(CurrentCell)
            End Get
            Set(ByVal value As UltraGridCell)
                If value Is Nothing Then
                    CurrentCell = Nothing
                Else
                    CurrentCell = value.GridCell
                End If
            End Set
        End Property

        ''' <summary>The active row (the row of the current cell).</summary>
        Public Property ActiveRow As UltraGridRow
            Get
                Return RowOf(CurrentRow)
            End Get
            Set(ByVal value As UltraGridRow)
                If value IsNot Nothing Then ActivateRow(value.GridRow)
            End Set
        End Property

        Friend Sub ActivateRow(ByVal r As DataGridViewRow)
            If CurrentRow Is r Then Return
            For Each c As DataGridViewCell In r.Cells
                If c.Visible Then
                    CurrentCell = c
                    Exit For
                End If
            Next
        End Sub

        Friend Function EditTextBox(ByVal cell As UltraGridCell) As TextBoxBase
            If Not cell.IsInEditMode Then Return Nothing
            Return TryCast(If(EditingControl, m_editControl), TextBoxBase)
        End Function

        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            If CurrentRow IsNot m_lastActiveRow Then
                m_lastActiveRow = CurrentRow
                If CurrentRow IsNot Nothing Then RaiseEvent AfterRowActivate(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
            MyBase.OnSelectionChanged(e)
            ' The type reported is UltraGridRow whenever any row is selected and UltraGridCell
            ' otherwise, never UltraGridColumn, whereas Infragistics reports the kind of object
            ' whose selection changed.
            RaiseEvent AfterSelectChange(Me, New AfterSelectChangeEventArgs(If(SelectedRows.Count > 0, GetType(UltraGridRow), GetType(UltraGridCell))))
        End Sub

        Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
            m_editControl = e.Control
            MyBase.OnEditingControlShowing(e)
            RaiseEvent AfterEnterEditMode(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
            Dim s As New List(Of Object())
            KeepEdit(s, MyBase.Rows(e.RowIndex).Cells(e.ColumnIndex), m_editOld)
            KeepStep(s)
            MyBase.OnCellEndEdit(e)
            m_editControl = Nothing
            RaiseEvent AfterExitEditMode(Me, EventArgs.Empty)
        End Sub

        ''' <summary>ClickCell comes after the MouseUp handlers have run; Edit click actions start editing.</summary>
        Protected Overrides Sub OnCellClick(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellClick(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex >= MyBase.Rows.Count Then Return
            Dim c As UltraGridCell = CellOf(MyBase.Rows(e.RowIndex).Cells(e.ColumnIndex))
            If m_mouseDown Then
                m_pendingClick = c
            Else
                RaiseClickCell(c)
            End If
        End Sub

        Private Sub RaiseClickCell(ByVal c As UltraGridCell)
            RaiseEvent ClickCell(Me, New ClickCellEventArgs(c))
            Dim a As CellClickAction = DisplayLayout.Override.CellClickAction
            ' Only Edit and EditAndSelectText start editing on a click; Default leaves the cell
            ' out of edit mode here, whereas Infragistics resolves Default to an editing click
            ' action.
            If (a = CellClickAction.Edit OrElse a = CellClickAction.EditAndSelectText) AndAlso CurrentCell Is c.GridCell AndAlso Not IsCurrentCellInEditMode Then
                StartEdit(a = CellClickAction.EditAndSelectText)
            End If
        End Sub

        ''' <summary>Edit mode starts only here (the DataGridView would also start it on a click).</summary>
        Private Function StartEdit(ByVal selectAll As Boolean) As Boolean
            m_editRequest = True
            Try
                Return BeginEdit(selectAll)
            Finally
                m_editRequest = False
            End Try
        End Function

        Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
            If Not m_editRequest Then e.Cancel = True : Return
            m_editOld = MyBase.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            MyBase.OnCellBeginEdit(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            m_mouseDown = True
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            Try
                MyBase.OnMouseUp(e)
            Finally
                m_mouseDown = False
            End Try
            Dim c As UltraGridCell = m_pendingClick
            m_pendingClick = Nothing
            If c IsNot Nothing Then RaiseClickCell(c)
        End Sub

        Protected Overrides Sub OnCellDoubleClick(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellDoubleClick(e)
            If e.RowIndex >= 0 Then RaiseEvent DoubleClickRow(Me, New DoubleClickRowEventArgs(RowOf(MyBase.Rows(e.RowIndex))))
        End Sub

        Protected Overrides Sub OnColumnHeaderMouseDoubleClick(ByVal e As DataGridViewCellMouseEventArgs)
            MyBase.OnColumnHeaderMouseDoubleClick(e)
            If e.ColumnIndex >= 0 Then RaiseEvent DoubleClickHeader(Me, New DoubleClickHeaderEventArgs(ColumnOf(Columns(e.ColumnIndex)).Header))
        End Sub

        ''' <summary>A value the cell's type does not take: CellDataError decides whether it stays, then Error.</summary>
        Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
            e.ThrowException = False
            ' ForceExit is always False in this stub, whereas Infragistics sets it when the cell
            ' is being forced out of edit mode.
            Dim ce As New CellDataErrorEventArgs(False)
            RaiseEvent CellDataError(Me, ce)
            If ce.RestoreOriginalValue Then CancelEdit()
            e.Cancel = ce.StayInEditMode AndAlso Not ce.RestoreOriginalValue
            If ce.RaiseErrorEvent Then
                RaiseEvent [Error](Me, New ErrorEventArgs(If(e.Exception IsNot Nothing, e.Exception.Message, ""), Nothing))
            End If
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.F2 AndAlso Not IsCurrentCellInEditMode AndAlso CurrentCell IsNot Nothing Then
                MyBase.OnKeyDown(e)
                If Not e.Handled Then PerformAction(UltraGridAction.EnterEditMode)
                e.Handled = True
                Return
            End If
            If e.KeyCode = Keys.Delete AndAlso Not IsCurrentCellInEditMode AndAlso SelectedRows.Count > 0 AndAlso DisplayLayout.Override.AllowDelete <> DefaultableBoolean.False Then
                MyBase.OnKeyDown(e)
                If Not e.Handled Then DeleteSelectedRows(True)
                e.Handled = True
                Return
            End If
            If e.Control AndAlso e.KeyCode = Keys.V AndAlso Not IsCurrentCellInEditMode Then
                MyBase.OnKeyDown(e)
                If Not e.Handled Then PerformAction(UltraGridAction.Paste)
                e.Handled = True
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Public Function PerformAction(ByVal action As UltraGridAction) As Boolean
            Return PerformAction(action, False, False)
        End Function

        ''' <summary>Does one of the grid's actions on the active cell; True when it was done.</summary>
        Public Function PerformAction(ByVal action As UltraGridAction, ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
            Dim done As Boolean = False
            Dim cur As DataGridViewCell = CurrentCell
            Select Case action
                Case UltraGridAction.EnterEditMode
                    If cur IsNot Nothing Then done = IsCurrentCellInEditMode OrElse StartEdit(False)
                Case UltraGridAction.ExitEditMode
                    done = Not IsCurrentCellInEditMode OrElse EndEdit()
                Case UltraGridAction.NextCell
                    done = MoveTo(cur, 0, 1)
                Case UltraGridAction.PrevCell
                    done = MoveTo(cur, 0, -1)
                Case UltraGridAction.AboveCell, UltraGridAction.PrevRow
                    done = MoveTo(cur, -1, 0)
                Case UltraGridAction.BelowCell, UltraGridAction.NextRow
                    done = MoveTo(cur, 1, 0)
                Case UltraGridAction.FirstRowInGrid
                    If Rows.Count > 0 Then ActivateRow(MyBase.Rows(0)) : done = True
                Case UltraGridAction.LastRowInGrid
                    If Rows.Count > 0 Then ActivateRow(MyBase.Rows(Rows.Count - 1)) : done = True
                Case UltraGridAction.Copy
                    Dim d As DataObject = GetClipboardContent()
                    If d IsNot Nothing Then Clipboard.SetDataObject(d) : done = True
                Case UltraGridAction.Paste
                    done = PasteFromClipboard()
                Case UltraGridAction.Cut
                    Dim d As DataObject = GetClipboardContent()
                    If d IsNot Nothing Then Clipboard.SetDataObject(d) : done = ClearSelectedCells()
                Case UltraGridAction.DeleteCells
                    done = ClearSelectedCells()
                Case UltraGridAction.Undo
                    done = UndoStep(m_undo, m_redo, True)
                Case UltraGridAction.Redo
                    done = UndoStep(m_redo, m_undo, False)
            End Select
            RaiseEvent AfterPerformAction(Me, New AfterUltraGridPerformActionEventArgs(action))
            Return done
        End Function

        ''' <summary>Empties the selected cells (the active one without a selection) that may be edited.</summary>
        Private Function ClearSelectedCells() As Boolean
            Dim cells As New List(Of DataGridViewCell)
            For Each c As DataGridViewCell In SelectedCells
                cells.Add(c)
            Next
            If cells.Count = 0 AndAlso CurrentCell IsNot Nothing Then cells.Add(CurrentCell)
            If IsCurrentCellInEditMode Then EndEdit()
            Dim done As Boolean = False
            Dim s As New List(Of Object())
            For Each c In cells
                If c.ReadOnly Then Continue For
                Dim old As Object = c.Value
                c.Value = DBNull.Value
                KeepEdit(s, c, old)
                done = True
            Next
            KeepStep(s)
            Return done
        End Function

        Private Sub KeepEdit(ByVal s As List(Of Object()), ByVal c As DataGridViewCell, ByVal old As Object)
            If Not Equals(If(old, DBNull.Value), If(c.Value, DBNull.Value)) Then s.Add({c.RowIndex, c.OwningColumn.Name, old, c.Value})
        End Sub

        ''' <summary>A step of edits goes on the undo stack; what was undone can no longer be redone.</summary>
        Private Sub KeepStep(ByVal s As List(Of Object()))
            If s.Count = 0 Then Return
            m_undo.Push(s)
            m_redo.Clear()
        End Sub

        ''' <summary>Takes the last step back (its old values) or again (its new values) and moves it to the other stack.</summary>
        Private Function UndoStep(ByVal from As Stack(Of List(Of Object())), ByVal [to] As Stack(Of List(Of Object())), ByVal back As Boolean) As Boolean
            If IsCurrentCellInEditMode Then EndEdit()
            If from.Count = 0 Then Return False
            Dim s As List(Of Object()) = from.Pop()
            For i As Integer = 0 To s.Count - 1
                Dim d() As Object = s(If(back, s.Count - 1 - i, i))
                If CInt(d(0)) < MyBase.Rows.Count AndAlso Columns.Contains(CStr(d(1))) Then CellOf(MyBase.Rows(CInt(d(0))).Cells(CStr(d(1)))).Value = If(back, d(2), d(3))
            Next
            [to].Push(s)
            Return True
        End Function

        ''' <summary>Ends the edit of the active cell: its value goes to the data source.</summary>
        Public Sub UpdateData()
            ' This only ends the cell edit. A data row still in edit stays uncommitted, whereas
            ' Infragistics UpdateData commits the pending row changes to the data source.
            If IsCurrentCellInEditMode Then EndEdit()
        End Sub

        Private Function MoveTo(ByVal cur As DataGridViewCell, ByVal dRow As Integer, ByVal dCol As Integer) As Boolean
            If cur Is Nothing Then Return False
            Dim r As Integer = cur.RowIndex
            Dim c As Integer = cur.ColumnIndex
            Do
                c += dCol
                If c >= Columns.Count Then c = 0 : r += 1
                If c < 0 Then c = Columns.Count - 1 : r -= 1
                r += dRow
                If r < 0 OrElse r >= Rows.Count OrElse c < 0 Then Return False
                If Columns(c).Visible AndAlso MyBase.Rows(r).Visible Then Exit Do
                If dCol = 0 AndAlso Not MyBase.Rows(r).Visible Then Continue Do
                If dCol = 0 Then Return False
            Loop
            If IsCurrentCellInEditMode Then EndEdit()
            CurrentCell = MyBase.Rows(r).Cells(c)
            Return True
        End Function

        ''' <summary>Pastes tab-separated lines from the clipboard from the top-left selected (or active) cell on.</summary>
        Private Function PasteFromClipboard() As Boolean
            ' Only None is checked, and only before a paste, so Default and any mix of flags allow
            ' pasting. Copy, cut, delete, undo and redo run whatever the flags say. In
            ' Infragistics, Default resolves to no multi-cell operations and each operation checks
            ' its own flag.
            If DisplayLayout.Override.AllowMultiCellOperations = AllowMultiCellOperation.None Then Return False
            Dim text As String = Clipboard.GetText()
            If String.IsNullOrEmpty(text) Then Return False
            Dim start As DataGridViewCell = CurrentCell
            If SelectedCells.Count > 0 Then start = Selected.Cells(0).GridCell
            If start Is Nothing Then Return False
            Dim lines As New List(Of String)(text.Replace(vbCr, "").Split(ChrW(10)))
            If lines.Count > 0 AndAlso lines(lines.Count - 1) = "" Then lines.RemoveAt(lines.Count - 1)
            Dim s As New List(Of Object())
            Try
                If start.RowIndex + lines.Count > Rows.Count Then
                    Throw New InvalidOperationException("The paste needs more rows than the grid has.")
                End If
                If IsCurrentCellInEditMode Then EndEdit()
                For i As Integer = 0 To lines.Count - 1
                    Dim parts() As String = lines(i).Split(ChrW(9))
                    For j As Integer = 0 To parts.Length - 1
                        Dim ci As Integer = start.ColumnIndex + j
                        If ci >= Columns.Count Then Exit For
                        Dim c As DataGridViewCell = MyBase.Rows(start.RowIndex + i).Cells(ci)
                        Dim old As Object = c.Value
                        CellOf(c).Value = parts(j)
                        KeepEdit(s, c, old)
                    Next
                Next
                Return True
            Catch ex As Exception
                Dim ee As New ErrorEventArgs(ex.Message, New MultiCellOperationErrorInfo(MultiCellOperation.Paste, ex))
                RaiseEvent [Error](Me, ee)
                Return False
            Finally
                KeepStep(s)
            End Try
        End Function

        ''' <summary>Deletes the selected rows from the data source, after BeforeRowsDeleted (and the prompt it leaves on).</summary>
        Public Function DeleteSelectedRows(ByVal displayPrompt As Boolean) As Boolean
            Dim l As New List(Of UltraGridRow)
            For Each r As UltraGridRow In Selected.Rows
                l.Add(r)
            Next
            If l.Count = 0 AndAlso ActiveRow IsNot Nothing Then l.Add(ActiveRow)
            If l.Count = 0 Then Return False
            Return DeleteRows(l.ToArray(), displayPrompt)
        End Function

        Public Sub DeleteSelectedRows()
            DeleteSelectedRows(True)
        End Sub

        Friend Function DeleteRows(ByVal rows() As UltraGridRow, ByVal displayPrompt As Boolean) As Boolean
            Dim e As New BeforeRowsDeletedEventArgs(rows, displayPrompt)
            RaiseEvent BeforeRowsDeleted(Me, e)
            If e.Cancel Then Return False
            If e.DisplayPromptMsg Then
                If MessageBox.Show(FindForm(), "Delete " & rows.Length & " row(s)?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return False
            End If
            If IsCurrentCellInEditMode Then CancelEdit()
            For Each r As UltraGridRow In rows
                Dim drv As DataRowView = TryCast(r.GridRow.DataBoundItem, DataRowView)
                If drv IsNot Nothing Then
                    drv.Row.Delete()
                    ' AcceptChanges removes the deleted row from the table at once, along with any
                    ' other pending changes in that table. Deleting through a bound grid normally
                    ' leaves the row in the Deleted state until the data source accepts its
                    ' changes.
                    drv.Row.Table.AcceptChanges()
                ElseIf r.GridRow.DataGridView Is Me AndAlso DataSource Is Nothing Then
                    MyBase.Rows.Remove(r.GridRow)
                End If
            Next
            Return True
        End Function

        ''' <summary>Prints the grid (after the print dialog).</summary>
        Public Sub Print()
            ' The printed pages hold only the visible columns' raw cell values as plain text in
            ' equal-width columns, with no appearances, header images or group captions.
            ' Infragistics prints from the grid's display layout.
            Using doc As PrintDocument = GridPrinter.CreateDocument(Me)
                Using dlg As New PrintDialog()
                    dlg.Document = doc
                    If dlg.ShowDialog(FindForm()) = DialogResult.OK Then doc.Print()
                End Using
            End Using
        End Sub

        Public Sub PrintPreview()
            Using doc As PrintDocument = GridPrinter.CreateDocument(Me)
                Using dlg As New PrintPreviewDialog()
                    dlg.Document = doc
                    dlg.ShowDialog(FindForm())
                End Using
            End Using
        End Sub

        ''' <summary>The visible columns' captions and each row's cell texts, for the exporters.</summary>
        Friend Function GetTable(ByRef captions As List(Of String)) As List(Of Object())
            captions = New List(Of String)
            Dim cols As New List(Of DataGridViewColumn)
            For Each c As DataGridViewColumn In Columns
                If c.Visible Then cols.Add(c)
            Next
            cols.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            For Each c As DataGridViewColumn In cols
                captions.Add(c.HeaderText)
            Next
            Dim rowsOut As New List(Of Object())
            For i As Integer = 0 To Rows.Count - 1
                Dim r As DataGridViewRow = MyBase.Rows(i)
                If Not r.Visible Then Continue For
                Dim v(cols.Count - 1) As Object
                For j As Integer = 0 To cols.Count - 1
                    v(j) = r.Cells(cols(j).Index).Value
                Next
                rowsOut.Add(v)
            Next
            Return rowsOut
        End Function
    End Class

    ''' <summary>Draws a grid's captions and cells as a table on printed pages.</summary>
    Friend Class GridPrinter
        Private ReadOnly m_captions As List(Of String)
        Private ReadOnly m_rows As List(Of Object())
        Private ReadOnly m_font As Font
        Private m_next As Integer

        Private Sub New(ByVal grid As UltraGrid)
            m_rows = grid.GetTable(m_captions)
            m_font = grid.Font
        End Sub

        Friend Shared Function CreateDocument(ByVal grid As UltraGrid) As PrintDocument
            Dim p As New GridPrinter(grid)
            Dim doc As New PrintDocument()
            doc.DocumentName = If(grid.FindForm() IsNot Nothing, grid.FindForm().Text, grid.Name)
            AddHandler doc.BeginPrint, Sub(s, e) p.m_next = 0
            AddHandler doc.PrintPage, AddressOf p.PrintPage
            Return doc
        End Function

        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim b As Rectangle = e.MarginBounds
            Dim n As Integer = Math.Max(1, m_captions.Count)
            Dim w As Single = CSng(b.Width / n)
            Dim h As Single = m_font.GetHeight(e.Graphics) + 4
            Dim y As Single = b.Top
            Using bold As New Font(m_font, FontStyle.Bold)
                For j As Integer = 0 To m_captions.Count - 1
                    e.Graphics.DrawString(m_captions(j), bold, Brushes.Black, New RectangleF(b.Left + j * w, y, w, h))
                Next
            End Using
            y += h
            e.Graphics.DrawLine(Pens.Black, b.Left, y, b.Right, y)
            While m_next < m_rows.Count AndAlso y + h <= b.Bottom
                Dim r() As Object = m_rows(m_next)
                For j As Integer = 0 To r.Length - 1
                    e.Graphics.DrawString(If(r(j) Is Nothing, "", r(j).ToString()), m_font, Brushes.Black, New RectangleF(b.Left + j * w, y, w, h))
                Next
                y += h
                m_next += 1
            End While
            e.HasMorePages = m_next < m_rows.Count
        End Sub
    End Class

End Namespace
