' Stands in for Infragistics.Win.UltraWinDataSource (Infragistics WinForms): UltraDataSource,
' a band of columns and a list of rows, kept in a DataTable that a grid binds to.

Namespace Infragistics.Win.UltraWinDataSource

    ''' <summary>A column of the data source: key, type and flags.</summary>
    Public Class UltraDataColumn
        Friend ReadOnly Column As DataColumn
        Private m_allowDBNull As DefaultableBoolean = DefaultableBoolean.Default
        Private m_readOnly As DefaultableBoolean = DefaultableBoolean.Default

        Friend Sub New(ByVal column As DataColumn)
            Me.Column = column
        End Sub

        Public Property Key As String
            Get
                Return Column.ColumnName
            End Get
            Set(ByVal value As String)
                Column.ColumnName = value
                If Source IsNot Nothing Then Source.OnSchemaChanged()
            End Set
        End Property

        Friend Source As UltraDataSource

        Public ReadOnly Property DataType As Type
            Get
                Return Column.DataType
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return Column.Ordinal
            End Get
        End Property

        Public Property AllowDBNull As DefaultableBoolean
            Get
                Return m_allowDBNull
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_allowDBNull = value
                Column.AllowDBNull = (value <> DefaultableBoolean.False)
            End Set
        End Property

        Public Property [ReadOnly] As DefaultableBoolean
            Get
                Return m_readOnly
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_readOnly = value
                Column.ReadOnly = (value = DefaultableBoolean.True)
                If Source IsNot Nothing Then Source.OnSchemaChanged()
            End Set
        End Property

        Public Property Tag As Object
    End Class

    ''' <summary>The columns of the band.</summary>
    Public Class UltraDataColumnsCollection
        Implements IEnumerable

        Private ReadOnly m_source As UltraDataSource
        Private ReadOnly m_items As New List(Of UltraDataColumn)

        Friend Sub New(ByVal source As UltraDataSource)
            m_source = source
        End Sub

        Public Function Add(ByVal key As String) As UltraDataColumn
            Return Add(key, GetType(String))
        End Function

        Public Function Add(ByVal key As String, ByVal dataType As Type) As UltraDataColumn
            Dim c As New UltraDataColumn(m_source.Table.Columns.Add(key, dataType)) With {.Source = m_source}
            m_items.Add(c)
            m_source.OnSchemaChanged()
            Return c
        End Function

        Public Sub Clear()
            m_items.Clear()
            m_source.Table.Rows.Clear()
            m_source.Table.Columns.Clear()
            m_source.OnSchemaChanged()
        End Sub

        Public Sub Remove(ByVal column As UltraDataColumn)
            If column Is Nothing Then Return
            m_items.Remove(column)
            m_source.Table.Columns.Remove(column.Column)
            m_source.OnSchemaChanged()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraDataColumn
            Get
                Return m_items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraDataColumn
            Get
                ' An unknown key gives Nothing in this stub, and Exists depends on that.
                ' Infragistics' keyed collections throw for a key they do not hold.
                Return m_items.Find(Function(c) String.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function Exists(ByVal key As String) As Boolean
            Return Item(key) IsNot Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The (single) band of the data source.</summary>
    Public Class UltraDataBand
        Private ReadOnly m_source As UltraDataSource
        Private m_readOnly As DefaultableBoolean

        Friend Sub New(ByVal source As UltraDataSource)
            m_source = source
            Columns = New UltraDataColumnsCollection(source)
        End Sub

        Public ReadOnly Property Columns As UltraDataColumnsCollection
        Public Property Key As String = "Band 0"
        Public Property Tag As Object

        Public Property [ReadOnly] As DefaultableBoolean
            Get
                Return m_readOnly
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_readOnly = value
                m_source.OnSchemaChanged()
            End Set
        End Property
    End Class

    ''' <summary>A row of the data source; its cells are read and set by column index or key.</summary>
    Public Class UltraDataRow
        Friend ReadOnly Row As DataRow

        Friend Sub New(ByVal row As DataRow)
            Me.Row = row
        End Sub

        Public ReadOnly Property Index As Integer
            Get
                Return Row.Table.Rows.IndexOf(Row)
            End Get
        End Property

        Public Property Tag As Object

        Default Public Property Item(ByVal column As Object) As Object
            Get
                Return GetCellValue(column)
            End Get
            Set(ByVal value As Object)
                SetCellValue(column, value)
            End Set
        End Property

        ''' <summary>The value of a cell (DBNull when empty); column is an index, a key or an UltraDataColumn.</summary>
        Public Function GetCellValue(ByVal column As Object) As Object
            Return Row(ColumnOf(column))
        End Function

        Public Sub SetCellValue(ByVal column As Object, ByVal value As Object)
            Dim c As DataColumn = ColumnOf(column)
            If value Is Nothing Then
                Row(c) = DBNull.Value
            ElseIf Not TypeOf value Is DBNull AndAlso c.DataType IsNot GetType(Object) AndAlso Not c.DataType.IsInstanceOfType(value) Then
                If TypeOf value Is String AndAlso CStr(value) = "" AndAlso c.DataType IsNot GetType(String) Then
                    Row(c) = DBNull.Value
                Else
                    Row(c) = Convert.ChangeType(value, c.DataType, Globalization.CultureInfo.CurrentCulture)
                End If
            Else
                Row(c) = value
            End If
        End Sub

        Private Function ColumnOf(ByVal column As Object) As DataColumn
            If TypeOf column Is UltraDataColumn Then Return DirectCast(column, UltraDataColumn).Column
            If TypeOf column Is String Then Return Row.Table.Columns(CStr(column))
            Return Row.Table.Columns(CInt(column))
        End Function
    End Class

    ''' <summary>The rows of the data source.</summary>
    Public Class UltraDataRowsCollection
        Implements IEnumerable

        Private ReadOnly m_source As UltraDataSource
        Private ReadOnly m_items As New List(Of UltraDataRow)

        Friend Sub New(ByVal source As UltraDataSource)
            m_source = source
        End Sub

        Public Function Add() As UltraDataRow
            Dim dr As DataRow = m_source.Table.NewRow()
            Dim r As New UltraDataRow(dr)
            m_items.Add(r)
            m_source.Table.Rows.Add(dr)
            Return r
        End Function

        Public Function Add(ByVal cellValues() As Object) As UltraDataRow
            Dim r As UltraDataRow = Add()
            For i As Integer = 0 To Math.Min(cellValues.Length, m_source.Table.Columns.Count) - 1
                r.SetCellValue(i, cellValues(i))
            Next
            Return r
        End Function

        Public Sub Clear()
            m_items.Clear()
            m_source.Table.Rows.Clear()
        End Sub

        ''' <summary>A new empty row at the given index.</summary>
        Public Function Insert(ByVal index As Integer) As UltraDataRow
            Dim dr As DataRow = m_source.Table.NewRow()
            Dim r As New UltraDataRow(dr)
            m_items.Insert(index, r)
            m_source.Table.Rows.InsertAt(dr, index)
            Return r
        End Function

        Public Sub Remove(ByVal row As UltraDataRow)
            m_items.Remove(row)
            m_source.Table.Rows.Remove(row.Row)
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            Remove(m_items(index))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraDataRow
            Get
                Return m_items(index)
            End Get
        End Property

        Friend Function Find(ByVal dr As DataRow) As UltraDataRow
            Return m_items.Find(Function(r) r.Row Is dr)
        End Function

        ''' <summary>Drops the rows whose DataRow left the table (deleted through the grid).</summary>
        Friend Sub Sync()
            m_items.RemoveAll(Function(r) r.Row.RowState = DataRowState.Detached OrElse r.Row.RowState = DataRowState.Deleted)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A data source of one band: columns and rows, bound to grids through its DataTable.</summary>
    Public Class UltraDataSource
        Inherits Component
        Implements IListSource, ISupportInitialize

        Friend ReadOnly Table As New DataTable("Band 0")
        Friend Event SchemaChanged As EventHandler

        Public Sub New()
            Band = New UltraDataBand(Me)
            Rows = New UltraDataRowsCollection(Me)
            AddHandler Table.RowDeleted, Sub(s, e) Rows.Sync()
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Band As UltraDataBand
        Public ReadOnly Property Rows As UltraDataRowsCollection

        Friend Sub OnSchemaChanged()
            RaiseEvent SchemaChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property ContainsListCollection As Boolean Implements IListSource.ContainsListCollection
            Get
                Return False
            End Get
        End Property

        Public Function GetList() As IList Implements IListSource.GetList
            Return CType(Table, IListSource).GetList()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
