' Part of the IronCAD stand-in (see Program.vb): the application. As the old automation object
' ("IronCAD.Application", also what hook.application gives) it answers ZIronCADApp, ActivePage,
' hwnd, ModelBooks, Visible, Quit; in Application.Api.vb it is the smart API's application.
' CreateObject("IronCAD.Application") inside a running host gives an object on that host; in another
' program it starts a host of its own in that process.
<System.Runtime.InteropServices.ProgId("IronCAD.Application")>
Partial Public Class HostApp

    ''' <summary>The host running in this process (the first application made).</summary>
    Public Shared Property Current As HostApp

    Private ReadOnly m_main As HostApp
    Public ReadOnly Docs As New List(Of HostDoc)
    Private m_active As HostDoc
    Private m_frame As Form

    Public Property ApiVersion As String = "19.0"
    Public Property ExitRequested As Boolean
    Public Property Visible As Boolean = True
    Public Property Automation As Boolean
    Public Property SilentMode As Boolean
    Public Property DialogPrecision As Integer = 3
    ''' <summary>Where print jobs write their plain listing (the temp folder by default).</summary>
    Public Property PrintFolder As String = IO.Path.GetTempPath()

    Public Sub New()
        If Current Is Nothing Then
            Current = Me
        Else
            m_main = Current
        End If
    End Sub

    ''' <summary>A host of its own (fresh = True), which becomes the running one; tests start each with one.</summary>
    Public Sub New(fresh As Boolean)
        If fresh OrElse Current Is Nothing Then
            Current = Me
        Else
            m_main = Current
        End If
    End Sub

    ''' <summary>The host this object stands for (itself, or the running one it was created on).</summary>
    Public ReadOnly Property Main As HostApp
        Get
            Return If(m_main, Me)
        End Get
    End Property

    Public Property ActiveDoc_ As HostDoc
        Get
            Return Main.m_active
        End Get
        Set(value As HostDoc)
            Main.m_active = value
        End Set
    End Property

    ''' <summary>A new empty document, made active.</summary>
    Public Function NewDoc(Optional kind As String = "scene", Optional name As String = Nothing) As HostDoc
        Dim h As HostApp = Main
        Dim d As New HostDoc(h, kind, If(name, If(kind = "drawing", "Drawing", "Scene") & (h.Docs.Count + 1)))
        h.Docs.Add(d)
        h.m_active = d
        h.FireDocumentCreated(d)
        Return d
    End Function

    ''' <summary>
    ''' Opens a document: a file in the stand-in's scene format is loaded; a missing or other file
    ''' gives an empty document named after it (a drawing for .icd, else a scene). It becomes active.
    ''' The API's OpenFile and ModelBooks.Add fail on a missing file, as IronCAD's do.
    ''' </summary>
    Public Function OpenDoc(file As String) As HostDoc
        Dim h As HostApp = Main
        Dim d As HostDoc = h.Docs.FirstOrDefault(Function(x) x.Path <> "" AndAlso String.Equals(x.Path, file, StringComparison.OrdinalIgnoreCase))
        If d IsNot Nothing Then
            h.m_active = d
            Return d
        End If
        d = SceneFile.TryLoad(h, file)
        If d Is Nothing Then
            Dim kind As String = If(IO.Path.GetExtension(file).ToLowerInvariant() = ".icd", "drawing", "scene")
            d = New HostDoc(h, kind, IO.Path.GetFileNameWithoutExtension(file))
        End If
        d.Path = file
        h.Docs.Add(d)
        h.m_active = d
        h.FireDocumentOpened(d)
        Return d
    End Function

    Public Sub CloseDoc(d As HostDoc)
        Dim h As HostApp = Main
        h.FireDocumentPreClose(d)
        h.Docs.Remove(d)
        If h.m_active Is d Then h.m_active = h.Docs.LastOrDefault()
        h.FireDocumentClosed(d)
    End Sub

    ''' <summary>The main window: made when first asked for, hidden unless the host is shown.</summary>
    Public ReadOnly Property FrameForm As Form
        Get
            Dim h As HostApp = Main
            If h.m_frame Is Nothing Then
                h.m_frame = New Form With {.Text = "IronCAD (stand-in)", .ShowInTaskbar = False, .Width = 400, .Height = 300}
                Dim unused As IntPtr = h.m_frame.Handle
            End If
            Return h.m_frame
        End Get
    End Property

    ''' <summary>Asks the host to end: its windows close and IronCAD.exe stops.</summary>
    Public Sub RequestExit()
        Dim h As HostApp = Main
        h.ExitRequested = True
        For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            If f IsNot h.m_frame Then f.Close()
        Next
    End Sub

    ' ---- the old automation API's application --------------------------------------------------

    Public ReadOnly Property ZIronCADApp As HostApp
        Get
            Return Main
        End Get
    End Property

    Public ReadOnly Property ZInovateApp As HostApp
        Get
            Return Main
        End Get
    End Property

    Public ReadOnly Property ActivePage As HostDoc
        Get
            Return Main.m_active
        End Get
    End Property

    Public ReadOnly Property hwnd As Integer
        Get
            Return FrameForm.Handle.ToInt32()
        End Get
    End Property

    Public Sub Quit()
        RequestExit()
    End Sub

    Public ReadOnly Property ModelBooks As HostBooks
        Get
            Return New HostBooks(Main)
        End Get
    End Property

End Class

''' <summary>The open documents of the old API: Add opens a file.</summary>
Public Class HostBooks
    Inherits HostList

    Private ReadOnly m_app As HostApp

    Public Sub New(app As HostApp)
        MyBase.New(app.Docs)
        m_app = app
    End Sub

    Public Function Add(file As String, Optional visible As Object = Nothing) As HostDoc
        If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("cannot open " & file, file)
        Return m_app.OpenDoc(file)
    End Function
End Class
