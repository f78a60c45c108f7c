' Stand-in for System.Management (WMI), which Mono ships without an implementation. It answers
' the one query the suite makes, "SELECT * FROM Win32_Printer [WHERE Name = "..."]", from the
' printers CUPS knows (libcups): Name, Default, WorkOffline (the printer takes no jobs) and
' PrinterState (Win32 codes: 0 idle, 1024 printing, 4096 stopped, 144 out of paper, 4194432 lid
' open). Other classes give no objects.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class ConnectionOptions
End Class

Public Class ManagementScope
    ''' <summary>
    ''' Path and options are dropped, so neither changes any result here; System.Management keeps
    ''' the path and connects to that WMI namespace.
    ''' </summary>
    Public Sub New(ByVal path As String, ByVal options As ConnectionOptions)
    End Sub
End Class

Public Class ObjectQuery
    Public ReadOnly Property QueryString As String

    Public Sub New(ByVal query As String)
        QueryString = query
    End Sub
End Class

Public Class ManagementBaseObject
    Implements IDisposable

    Private ReadOnly m_props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            ' Only values stored through SetValue exist, so a Win32_Printer property other than
            ' the four CupsPrinters sets throws here, where WMI would return it.
            If Not m_props.ContainsKey(propertyName) Then Throw New ManagementException("Not found")
            Return m_props(propertyName)
        End Get
    End Property

    Friend Sub SetValue(ByVal propertyName As String, ByVal value As Object)
        m_props(propertyName) = value
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class ManagementObject
    Inherits ManagementBaseObject
End Class

Public Class ManagementException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class ManagementObjectCollection
    Implements IEnumerable, IDisposable

    Private ReadOnly m_items As List(Of ManagementObject)

    Friend Sub New(ByVal items As List(Of ManagementObject))
        m_items = items
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_items.Count
        End Get
    End Property

    Public Function GetEnumerator() As ManagementObjectEnumerator
        Return New ManagementObjectEnumerator(m_items)
    End Function

    Private Function GetEnumeratorOfObjects() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Public Class ManagementObjectEnumerator
        Implements IEnumerator

        Private ReadOnly m_items As List(Of ManagementObject)
        Private m_index As Integer = -1

        Friend Sub New(ByVal items As List(Of ManagementObject))
            m_items = items
        End Sub

        Public ReadOnly Property Current As ManagementBaseObject
            Get
                Return m_items(m_index)
            End Get
        End Property

        Private ReadOnly Property CurrentObject As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            m_index += 1
            Return m_index < m_items.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            m_index = -1
        End Sub
    End Class
End Class

Public Class ManagementObjectSearcher
    Implements IDisposable

    Private ReadOnly m_query As ObjectQuery

    ''' <summary>
    ''' The scope is not kept, unlike System.Management, which runs the query in that scope's
    ''' namespace.
    ''' </summary>
    Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
        m_query = query
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        Dim items As New List(Of ManagementObject)
        Dim m As Match = Regex.Match(m_query.QueryString, "^\s*SELECT\s+\*\s+FROM\s+(\w+)\s*(?:WHERE\s+Name\s*=\s*""((?:[^""\\]|\\.)*)"")?\s*$", RegexOptions.IgnoreCase)
        ' WQL that WMI accepts, such as a property list or another WHERE condition, fails here as
        ' an invalid query.
        If Not m.Success Then Throw New ManagementException("Invalid query")
        ' WMI would list the instances of another existing class and reject an unknown one with an
        ' invalid-class error; here both give an empty collection.
        If String.Compare(m.Groups(1).Value, "Win32_Printer", True) = 0 Then
            Dim name As String = Nothing
            If m.Groups(2).Success Then name = Regex.Replace(m.Groups(2).Value, "\\(.)", "$1")
            For Each printer As ManagementObject In CupsPrinters()
                If name Is Nothing OrElse String.Compare(CStr(printer("Name")), name, True) = 0 Then items.Add(printer)
            Next
        End If
        Return New ManagementObjectCollection(items)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    <StructLayout(LayoutKind.Sequential)>
    Private Structure CupsDest
        Public Name As IntPtr
        Public Instance As IntPtr
        Public IsDefault As Integer
        Public NumOptions As Integer
        Public Options As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure CupsOption
        Public Name As IntPtr
        Public Value As IntPtr
    End Structure

    <DllImport("libcups.so.2")>
    Private Shared Function cupsGetDests(ByRef dests As IntPtr) As Integer
    End Function

    <DllImport("libcups.so.2")>
    Private Shared Sub cupsFreeDests(ByVal numDests As Integer, ByVal dests As IntPtr)
    End Sub

    ''' <summary>
    ''' The printers CUPS knows, as Win32_Printer objects.
    ''' </summary>
    Private Shared Function CupsPrinters() As List(Of ManagementObject)
        Dim printers As New List(Of ManagementObject)
        Dim dests As IntPtr = IntPtr.Zero
        Dim count As Integer = cupsGetDests(dests)
        Try
            For i As Integer = 0 To count - 1
                Dim dest As CupsDest = Marshal.PtrToStructure(Of CupsDest)(dests + i * Marshal.SizeOf(GetType(CupsDest)))
                If dest.Instance <> IntPtr.Zero Then Continue For
                Dim options As New Dictionary(Of String, String)
                For k As Integer = 0 To dest.NumOptions - 1
                    Dim opt As CupsOption = Marshal.PtrToStructure(Of CupsOption)(dest.Options + k * Marshal.SizeOf(GetType(CupsOption)))
                    options(Marshal.PtrToStringAnsi(opt.Name)) = Marshal.PtrToStringAnsi(opt.Value)
                Next
                Dim printer As New ManagementObject
                printer.SetValue("Name", Marshal.PtrToStringAnsi(dest.Name))
                printer.SetValue("Default", dest.IsDefault <> 0)
                printer.SetValue("WorkOffline", OptionOf(options, "printer-is-accepting-jobs") = "false")
                printer.SetValue("PrinterState", PrinterState(OptionOf(options, "printer-state"), OptionOf(options, "printer-state-reasons")))
                printers.Add(printer)
            Next
        Finally
            If dests <> IntPtr.Zero Then cupsFreeDests(count, dests)
        End Try
        Return printers
    End Function

    Private Shared Function OptionOf(ByVal options As Dictionary(Of String, String), ByVal name As String) As String
        If options.ContainsKey(name) Then Return options(name)
        Return ""
    End Function

    ''' <summary>
    ''' CUPS's printer-state (3 idle, 4 processing, 5 stopped) and state reasons as a Win32 code.
    ''' </summary>
    Friend Shared Function PrinterState(ByVal state As String, ByVal reasons As String) As UInteger
        If reasons.Contains("media-empty") Then Return 144UI
        If reasons.Contains("door-open") OrElse reasons.Contains("cover-open") Then Return 4194432UI
        Select Case state
            Case "4" : Return 1024UI
            Case "5" : Return 4096UI
        End Select
        Return 0UI
    End Function
End Class
