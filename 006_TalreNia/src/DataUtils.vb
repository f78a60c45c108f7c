Imports System.IO

''' <summary>
''' The numbering store, plain tab-separated files in the numbering folder ('#' lines are comments):
''' Projects.dat (name, number), Series.dat (name, start, length, fill character, prefix, postfix),
''' Counters.dat (project, series, last number used) and Numbering.log (date, project, series,
''' number, part number, element or note: one line per number used, reserved or set).
''' </summary>
Friend Module DataUtils

    Friend Const FILE_PROJECTS As String = "Projects.dat"
    Friend Const FILE_SERIES As String = "Series.dat"
    Friend Const FILE_COUNTERS As String = "Counters.dat"
    Friend Const FILE_LOG As String = "Numbering.log"

    Friend Function ReadTable(ByVal strFile As String) As List(Of String())
        Dim rows As New List(Of String())
        Dim strPath As String = GetNumberingFolder() & "\" & strFile
        If File.Exists(strPath) Then
            For Each sLine As String In File.ReadAllLines(strPath, System.Text.Encoding.Default)
                If sLine.Trim <> "" And Not sLine.StartsWith("#") Then
                    rows.Add(sLine.Split(CChar(vbTab)))
                End If
            Next
        End If
        Return rows
    End Function

    Friend Sub WriteTable(ByVal strFile As String, ByVal rows As List(Of String()))
        Dim strFolder As String = GetNumberingFolder()
        If Not Directory.Exists(strFolder) Then Directory.CreateDirectory(strFolder)
        File.WriteAllLines(strFolder & "\" & strFile, rows.Select(Function(r) String.Join(vbTab, r)).ToArray(), System.Text.Encoding.Default)
    End Sub

    ''' <summary>The six fields of a series (empty ones when the series or a field is missing).</summary>
    Friend Function GetSeries(ByVal strSerial As String) As String()
        Dim fields(5) As String
        For i As Integer = 0 To 5
            fields(i) = ""
        Next
        Dim row As String() = ReadTable(FILE_SERIES).FirstOrDefault(Function(r) r(0).Trim = strSerial)
        If row IsNot Nothing Then
            For i As Integer = 0 To Math.Min(5, row.Length - 1)
                fields(i) = row(i).Trim
            Next
        End If
        Return fields
    End Function

    ''' <summary>The first number of a series (1 when it names none).</summary>
    Public Function GetSerialNumberStart(ByVal strSerial As String) As Integer
        Dim strStart As String = GetSeries(strSerial)(1)
        If strStart = "" Then Return 1
        Return CInt(Val(strStart))
    End Function

    ''' <summary>The last number used in the counter of a project and series; -1 when it is unknown.</summary>
    Friend Function ReadCounter(ByVal strProject As String, ByVal strSerial As String) As Integer
        Dim row As String() = ReadTable(FILE_COUNTERS).FirstOrDefault(Function(r) r.Length > 2 AndAlso r(0) = strProject AndAlso r(1) = strSerial)
        If row Is Nothing Then Return -1
        Return CInt(Val(row(2)))
    End Function

    Friend Sub WriteCounter(ByVal strProject As String, ByVal strSerial As String, ByVal lValue As Integer)
        Dim rows As List(Of String()) = ReadTable(FILE_COUNTERS)
        rows.RemoveAll(Function(r) r.Length > 1 AndAlso r(0) = strProject AndAlso r(1) = strSerial)
        rows.Add(New String() {strProject, strSerial, CStr(lValue)})
        WriteTable(FILE_COUNTERS, rows)
    End Sub

    ''' <summary>
    ''' The last number used (0 before the first); -1 once it is the largest number the series'
    ''' length can hold, so no new value can follow.
    ''' </summary>
    Public Function GetSerialNumberCount(ByVal strProject As String, ByVal strSerial As String) As Integer
        Dim lCount As Integer = ReadCounter(strProject, strSerial)
        If lCount < 0 Then Return 0
        Dim lLength As Integer = CInt(Val(GetSeries(strSerial)(2)))
        If lLength > 0 AndAlso lCount >= 10 ^ lLength - 1 Then Return -1
        Return lCount
    End Function

    ''' <summary>The next free number: the one after the last used, never below the series' start.</summary>
    Public Function GetSerialNumberValue(ByVal strProject As String, ByVal strSerial As String) As Integer
        Dim lStart As Integer = GetSerialNumberStart(strSerial)
        Dim lCount As Integer = ReadCounter(strProject, strSerial)
        If lCount + 1 < lStart Then Return lStart
        Return lCount + 1
    End Function

    Friend Sub WriteLog(ByVal strProject As String, ByVal strSerial As String, ByVal lNumber As Integer, ByVal strPartNumber As String, ByVal strNote As String)
        Dim strFolder As String = GetNumberingFolder()
        If Not Directory.Exists(strFolder) Then Directory.CreateDirectory(strFolder)
        File.AppendAllText(strFolder & "\" & FILE_LOG, String.Join(vbTab, New String() {Now.ToString("yyyy-MM-dd HH:mm:ss"), strProject, strSerial, CStr(lNumber), strPartNumber, strNote}) & vbCrLf, System.Text.Encoding.Default)
    End Sub

    ''' <summary>
    ''' Uses the next number of the counter for a part number given to an element (its name is
    ''' logged) or to a note (a String such as "NumberingApp").
    ''' </summary>
    Public Sub IncreaseFileNumbering(ByVal strProject As String, ByVal strSerial As String, ByVal strPartNumber As String, ByVal objUser As Object)
        Dim lNumber As Integer = GetSerialNumberValue(strProject, strSerial)
        Dim strUser As String
        If TypeOf objUser Is interop.ICApiIronCAD.IZElement Then
            strUser = CType(objUser, interop.ICApiIronCAD.IZElement).Name
        Else
            strUser = CStr(objUser)
        End If
        WriteCounter(strProject, strSerial, lNumber)
        WriteLog(strProject, strSerial, lNumber, strPartNumber, strUser)
    End Sub

    ''' <summary>Reserves the next lQuantity numbers: each is logged and the counter moves past them.</summary>
    Public Sub ReserveFileNumbering(ByVal strProject As String, ByVal strSerial As String, ByVal strProjectNumber As String, ByVal lQuantity As Integer)
        Dim lNumber As Integer = GetSerialNumberValue(strProject, strSerial)
        For i As Integer = 0 To lQuantity - 1
            WriteLog(strProject, strSerial, lNumber + i, strProjectNumber & FormatSerial(strSerial, lNumber + i), "Reserved")
        Next
        If lQuantity > 0 Then
            WriteCounter(strProject, strSerial, lNumber + lQuantity - 1)
        End If
    End Sub

    ''' <summary>Sets the last number used of the counter and logs why.</summary>
    Public Sub SetFileNumbering(ByVal strProject As String, ByVal strSerial As String, ByVal lValue As Integer, ByVal strNote As String)
        WriteCounter(strProject, strSerial, lValue)
        WriteLog(strProject, strSerial, lValue, "", strNote)
    End Sub

    Public Sub populateProjectNumberingGrid(ByVal grid As DataGridView)
        FillGrid(grid, ReadTable(FILE_PROJECTS))
    End Sub

    Public Sub populateSerialsNumberingGrid(ByVal grid As DataGridView)
        FillGrid(grid, ReadTable(FILE_SERIES))
    End Sub

    Public Sub SaveProjectData(ByVal grid As DataGridView)
        WriteTable(FILE_PROJECTS, ReadGrid(grid))
    End Sub

    Public Sub SaveSerialsData(ByVal grid As DataGridView)
        WriteTable(FILE_SERIES, ReadGrid(grid))
    End Sub

    ''' <summary>Writes the rows into the grid's rows from the top, adding rows when they run out.</summary>
    Private Sub FillGrid(ByVal grid As DataGridView, ByVal rows As List(Of String()))
        For i As Integer = 0 To rows.Count - 1
            If i >= grid.Rows.Count Then grid.Rows.Add(1)
            For c As Integer = 0 To Math.Min(rows(i).Length, grid.ColumnCount) - 1
                grid.Rows(i).Cells(c).Value = rows(i)(c).Trim
            Next
        Next
        ' The current cell may already be in edit (EditOnEnter) with the value it had before.
        grid.RefreshEdit()
    End Sub

    ''' <summary>The grid's rows with a first cell, in order; empty cells are written empty.</summary>
    Private Function ReadGrid(ByVal grid As DataGridView) As List(Of String())
        grid.EndEdit()
        Dim rows As New List(Of String())
        For Each row As DataGridViewRow In grid.Rows
            If CStr(row.Cells(0).Value) <> "" Then
                Dim fields(grid.ColumnCount - 1) As String
                For c As Integer = 0 To grid.ColumnCount - 1
                    fields(c) = Trim(CStr(row.Cells(c).Value))
                Next
                rows.Add(fields)
            End If
        Next
        Return rows
    End Function

End Module
