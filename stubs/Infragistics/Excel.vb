' Stands in for Infragistics.Documents.Excel (Infragistics Documents): a workbook of worksheets,
' rows and cells in memory, read from and written to .xls/.xlsx files through NPOI.

Imports System.IO
Imports System.Text.RegularExpressions
Imports NPOI.SS.UserModel

Namespace Infragistics.Documents.Excel

    Public Enum CellReferenceMode
        A1 = 0
        R1C1
    End Enum

    Public Enum WorkbookFormat
        Excel97To2003 = 0
        Excel2007
    End Enum

    ''' <summary>
    ''' This class is empty in this stub, and every Load overload that takes it passes it on to
    ''' nothing, so a load option has no effect. In Infragistics, these options configure how a
    ''' workbook is loaded.
    ''' </summary>
    Public Class WorkbookLoadOptions
    End Class

    ''' <summary>A cell of a worksheet: its value (Nothing when empty).</summary>
    Public Class WorksheetCell
        Friend Sub New(ByVal row As WorksheetRow, ByVal columnIndex As Integer)
            Me.Row = row
            Me.ColumnIndex = columnIndex
        End Sub

        Friend ReadOnly Row As WorksheetRow
        Public ReadOnly Property ColumnIndex As Integer
        Public Property Value As Object

        Public ReadOnly Property RowIndex As Integer
            Get
                Return Row.Index
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Row.Worksheet
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return If(Value Is Nothing, "", Value.ToString())
        End Function

        ''' <summary>The address of a cell, as "R5C3" or "C5", with the sheet name before a "!" when asked.</summary>
        Public Shared Function GetCellAddressString(ByVal row As WorksheetRow, ByVal columnIndex As Integer, ByVal cellReferenceMode As CellReferenceMode, ByVal includeWorksheetName As Boolean) As String
            Dim s As String
            If cellReferenceMode = CellReferenceMode.R1C1 Then
                s = "R" & (row.Index + 1) & "C" & (columnIndex + 1)
            Else
                s = ColumnName(columnIndex) & (row.Index + 1)
            End If
            If includeWorksheetName Then s = row.Worksheet.Name & "!" & s
            Return s
        End Function

        ''' <summary>
        ''' Both relative-reference flags are ignored in this stub, so the address never carries "$"
        ''' markers. Infragistics uses these flags and writes an absolute reference for a column or
        ''' row whose flag is False.
        ''' </summary>
        Public Shared Function GetCellAddressString(ByVal row As WorksheetRow, ByVal columnIndex As Integer, ByVal cellReferenceMode As CellReferenceMode, ByVal includeWorksheetName As Boolean, ByVal useRelativeColumn As Boolean, ByVal useRelativeRow As Boolean) As String
            Return GetCellAddressString(row, columnIndex, cellReferenceMode, includeWorksheetName)
        End Function

        Friend Shared Function ColumnName(ByVal index As Integer) As String
            Dim s As String = ""
            Dim n As Integer = index + 1
            While n > 0
                Dim m As Integer = (n - 1) Mod 26
                s = ChrW(AscW("A"c) + m) & s
                n = (n - 1) \ 26
            End While
            Return s
        End Function
    End Class

    ''' <summary>The cells of a row, made when first asked for.</summary>
    Public Class WorksheetCellCollection
        Implements IEnumerable

        Private ReadOnly m_row As WorksheetRow
        Friend ReadOnly Items As New SortedDictionary(Of Integer, WorksheetCell)

        Friend Sub New(ByVal row As WorksheetRow)
            m_row = row
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As WorksheetCell
            Get
                Dim c As WorksheetCell = Nothing
                If Not Items.TryGetValue(index, c) Then
                    c = New WorksheetCell(m_row, index)
                    Items(index) = c
                End If
                Return c
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.Values.GetEnumerator()
        End Function
    End Class

    Public Class WorksheetRow
        Friend Sub New(ByVal sheet As Worksheet, ByVal index As Integer)
            Worksheet = sheet
            Me.Index = index
            Cells = New WorksheetCellCollection(Me)
        End Sub

        Public ReadOnly Property Worksheet As Worksheet
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Cells As WorksheetCellCollection

        Public Function GetCellValue(ByVal columnIndex As Integer) As Object
            Return Cells(columnIndex).Value
        End Function

        Public Sub SetCellValue(ByVal columnIndex As Integer, ByVal value As Object)
            Cells(columnIndex).Value = value
        End Sub
    End Class

    Public Class WorksheetRowCollection
        Implements IEnumerable

        Private ReadOnly m_sheet As Worksheet
        Friend ReadOnly Items As New SortedDictionary(Of Integer, WorksheetRow)

        Friend Sub New(ByVal sheet As Worksheet)
            m_sheet = sheet
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As WorksheetRow
            Get
                Dim r As WorksheetRow = Nothing
                If Not Items.TryGetValue(index, r) Then
                    r = New WorksheetRow(m_sheet, index)
                    Items(index) = r
                End If
                Return r
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.Values.GetEnumerator()
        End Function
    End Class

    ''' <summary>A worksheet: rows of cells.</summary>
    Public Class Worksheet
        Friend Sub New(ByVal book As Workbook, ByVal name As String)
            Workbook = book
            Me.Name = name
            Rows = New WorksheetRowCollection(Me)
        End Sub

        Public ReadOnly Property Workbook As Workbook
        Public Property Name As String
        Public ReadOnly Property Rows As WorksheetRowCollection

        Public ReadOnly Property Index As Integer
            Get
                Return Workbook.Worksheets.IndexOf(Me)
            End Get
        End Property

        ''' <summary>The cell at an address ("B3", "$B$3", "R3C2", optionally "Sheet!" before it).</summary>
        Public Function GetCell(ByVal address As String) As WorksheetCell
            Dim a As String = address.Trim()
            Dim bang As Integer = a.LastIndexOf("!"c)
            If bang >= 0 Then a = a.Substring(bang + 1)
            a = a.Replace("$", "").ToUpperInvariant()
            Dim m As Match = Regex.Match(a, "^R(\d+)C(\d+)$")
            If m.Success Then Return Rows(CInt(m.Groups(1).Value) - 1).Cells(CInt(m.Groups(2).Value) - 1)
            m = Regex.Match(a, "^([A-Z]+)(\d+)$")
            If Not m.Success Then Throw New ArgumentException("Invalid cell address: " & address)
            Dim col As Integer = 0
            For Each ch As Char In m.Groups(1).Value
                col = col * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return Rows(CInt(m.Groups(2).Value) - 1).Cells(col - 1)
        End Function

        ''' <summary>
        ''' This stub ignores the reference mode: the other overload accepts both the A1 and R1C1
        ''' forms whatever mode is passed. Infragistics reads the address by the mode given.
        ''' </summary>
        Public Function GetCell(ByVal address As String, ByVal cellReferenceMode As CellReferenceMode) As WorksheetCell
            Return GetCell(address)
        End Function

        ''' <summary>The number of columns in use (last used column + 1).</summary>
        Friend Function UsedColumns() As Integer
            Dim n As Integer = 0
            For Each r As WorksheetRow In Rows
                For Each c As WorksheetCell In r.Cells
                    If c.Value IsNot Nothing Then n = Math.Max(n, c.ColumnIndex + 1)
                Next
            Next
            Return n
        End Function

        Friend Function UsedRows() As Integer
            Dim n As Integer = 0
            For Each r As WorksheetRow In Rows
                For Each c As WorksheetCell In r.Cells
                    If c.Value IsNot Nothing Then n = Math.Max(n, r.Index + 1) : Exit For
                Next
            Next
            Return n
        End Function
    End Class

    Public Class WorksheetCollection
        Implements IEnumerable

        Private ReadOnly m_book As Workbook
        Private ReadOnly m_items As New List(Of Worksheet)

        Friend Sub New(ByVal book As Workbook)
            m_book = book
        End Sub

        Public Function Add(ByVal name As String) As Worksheet
            Dim s As New Worksheet(m_book, name)
            m_items.Add(s)
            Return s
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Worksheet
            Get
                Return m_items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Worksheet
            Get
                Dim s As Worksheet = m_items.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If s Is Nothing Then Throw New InvalidOperationException("Worksheet not found: " & name)
                Return s
            End Get
        End Property

        Public Function Exists(ByVal name As String) As Boolean
            Return m_items.Exists(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function IndexOf(ByVal sheet As Worksheet) As Integer
            Return m_items.IndexOf(sheet)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A workbook; Load reads and Save writes .xls (BIFF8) or .xlsx through NPOI.</summary>
    Public Class Workbook
        Public Sub New()
            Worksheets = New WorksheetCollection(Me)
        End Sub

        Public Sub New(ByVal format As WorkbookFormat)
            Me.New()
            CurrentFormat = format
        End Sub

        Public ReadOnly Property Worksheets As WorksheetCollection
        Public Property CurrentFormat As WorkbookFormat = WorkbookFormat.Excel2007
        Public Property CellReferenceMode As CellReferenceMode

        Public Shared Function Load(ByVal fileName As String) As Workbook
            Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Return Load(fs)
            End Using
        End Function

        Public Shared Function Load(ByVal fileName As String, ByVal options As WorkbookLoadOptions) As Workbook
            Return Load(fileName)
        End Function

        Public Shared Function Load(ByVal stream As Stream, ByVal options As WorkbookLoadOptions) As Workbook
            Return Load(stream)
        End Function

        ''' <summary>Reads every sheet's cell values (a formula gives its last computed result).</summary>
        Public Shared Function Load(ByVal stream As Stream) As Workbook
            ' NPOI may close the stream it reads, so it reads a copy.
            Dim ms As New MemoryStream()
            stream.CopyTo(ms)
            ms.Position = 0
            ' Only cell values are kept here. A formula is replaced by its cached result, an empty
            ' string becomes Nothing, and formats, styles and column widths are dropped. A
            ' workbook loaded by Infragistics keeps its formulas and formatting.
            Dim wb As IWorkbook = WorkbookFactory.Create(ms)
            Dim book As New Workbook(If(TypeOf wb Is NPOI.HSSF.UserModel.HSSFWorkbook, WorkbookFormat.Excel97To2003, WorkbookFormat.Excel2007))
            For i As Integer = 0 To wb.NumberOfSheets - 1
                Dim s As ISheet = wb.GetSheetAt(i)
                Dim ws As Worksheet = book.Worksheets.Add(s.SheetName)
                Dim e As IEnumerator = s.GetRowEnumerator()
                While e.MoveNext()
                    Dim r As IRow = DirectCast(e.Current, IRow)
                    For Each c As ICell In r.Cells
                        Dim v As Object = ReadValue(c, c.CellType)
                        If v IsNot Nothing Then ws.Rows(r.RowNum).Cells(c.ColumnIndex).Value = v
                    Next
                End While
            Next
            Return book
        End Function

        Private Shared Function ReadValue(ByVal c As ICell, ByVal t As CellType) As Object
            Select Case t
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(c) Then Return c.DateCellValue
                    Return c.NumericCellValue
                Case CellType.String
                    Dim s As String = c.StringCellValue
                    Return If(s = "", Nothing, s)
                Case CellType.Boolean
                    Return c.BooleanCellValue
                Case CellType.Formula
                    Return ReadValue(c, c.CachedFormulaResultType)
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>Writes the workbook; the file's extension (.xls or .xlsx) chooses the format.</summary>
        Public Sub Save(ByVal fileName As String)
            If Path.GetExtension(fileName).Equals(".xls", StringComparison.OrdinalIgnoreCase) Then
                CurrentFormat = WorkbookFormat.Excel97To2003
            ElseIf Path.GetExtension(fileName).StartsWith(".xls", StringComparison.OrdinalIgnoreCase) Then
                CurrentFormat = WorkbookFormat.Excel2007
            End If
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Save(fs)
            End Using
        End Sub

        Public Sub Save(ByVal stream As Stream)
            Dim wb As IWorkbook
            If CurrentFormat = WorkbookFormat.Excel97To2003 Then
                wb = New NPOI.HSSF.UserModel.HSSFWorkbook()
            Else
                wb = New NPOI.XSSF.UserModel.XSSFWorkbook()
            End If
            ' This stub writes every DateTime with this one fixed number format and writes no
            ' other cell formatting. Infragistics saves each cell's own format and style.
            Dim dateStyle As ICellStyle = wb.CreateCellStyle()
            dateStyle.DataFormat = wb.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm:ss")
            If Worksheets.Count = 0 Then Worksheets.Add("Sheet1")
            For Each ws As Worksheet In Worksheets
                Dim s As ISheet = wb.CreateSheet(ws.Name)
                For Each r As WorksheetRow In ws.Rows
                    Dim row As IRow = Nothing
                    For Each c As WorksheetCell In r.Cells
                        If c.Value Is Nothing OrElse TypeOf c.Value Is DBNull Then Continue For
                        If row Is Nothing Then row = s.CreateRow(r.Index)
                        Dim cell As ICell = row.CreateCell(c.ColumnIndex)
                        Dim v As Object = c.Value
                        If TypeOf v Is Boolean Then
                            cell.SetCellValue(CBool(v))
                        ElseIf TypeOf v Is DateTime Then
                            cell.SetCellValue(CDate(v))
                            cell.CellStyle = dateStyle
                        ElseIf TypeOf v Is String OrElse TypeOf v Is Char Then
                            cell.SetCellValue(v.ToString())
                        ElseIf IsNumeric(v) AndAlso Not TypeOf v Is String Then
                            cell.SetCellValue(Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture))
                        Else
                            cell.SetCellValue(v.ToString())
                        End If
                    Next
                Next
            Next
            Dim ms As New MemoryStream()
            wb.Write(ms)
            Dim bytes() As Byte = ms.ToArray()
            stream.Write(bytes, 0, bytes.Length)
            stream.Flush()
        End Sub
    End Class

End Namespace
