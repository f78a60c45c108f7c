' Part of the IronCAD stand-in (see Program.vb): a document, scene or drawing. As the old automation
' API's page it answers shape, SelectedItems, SelectItem, ActivePane, CheckInterference, Sheets;
' in Document.Api.vb it is the smart API's scene and drawing document.
Partial Public Class HostDoc

    Public Property App As HostApp
    ''' <summary>scene or drawing.</summary>
    Public Property Kind As String = "scene"
    Public Property Name As String = "Scene1"
    Public Property Path As String = ""
    Public Property Units As String = "mm"
    Public Property Modified As Boolean
    Public ReadOnly Root As HostShape
    Public ReadOnly Selection As New List(Of HostShape)
    Public ReadOnly Camera As New HostCamera
    Public ReadOnly Configurations As New List(Of HostConfig)
    Public ReadOnly Sheets_ As New List(Of HostSheet)
    Public ReadOnly LinkedScenes As New List(Of String)
    ''' <summary>What was exported or printed from this document, a line each.</summary>
    Public ReadOnly Outputs As New List(Of String)
    Private ReadOnly m_byId As New Dictionary(Of Integer, HostShape)
    Private m_nextId As Integer = 1

    Public Sub New(app As HostApp, Optional kind As String = "scene", Optional name As String = "Scene1")
        Me.App = app
        Me.Kind = kind
        Me.Name = name
        Root = New HostShape(Me, "scene", "Scene", -1)
        Root.Id = 0
        m_byId(0) = Root
        If kind = "drawing" Then Sheets_.Add(New HostSheet(Me) With {.Label = "Sheet1"})
    End Sub

    Public Function NewId() As Integer
        Dim i As Integer = m_nextId
        m_nextId += 1
        Return i
    End Function

    Public Property NextId As Integer
        Get
            Return m_nextId
        End Get
        Set(value As Integer)
            m_nextId = value
        End Set
    End Property

    ''' <summary>
    ''' The page unit (Units: mm, cm, m, in, ft, yd) in metres, as a fraction {numerator,
    ''' denominator}: millimetres and centimetres convert by exact powers of ten. The model is in
    ''' metres; the old automation objects give and take lengths in page units (ToPage, ToMetres).
    ''' </summary>
    Private ReadOnly Property PageUnit As Double()
        Get
            Select Case Units.ToLowerInvariant()
                Case "cm" : Return {1, 100}
                Case "m" : Return {1, 1}
                Case "in" : Return {254, 10000}
                Case "ft" : Return {3048, 10000}
                Case "yd" : Return {9144, 10000}
                Case Else : Return {1, 1000}
            End Select
        End Get
    End Property

    Public Function ToMetres(pageValue As Double) As Double
        Return pageValue * PageUnit(0) / PageUnit(1)
    End Function

    Public Function ToPage(metres As Double) As Double
        Return metres * PageUnit(1) / PageUnit(0)
    End Function

    Public Sub Register(s As HostShape)
        m_byId(s.Id) = s
        If s.Id >= m_nextId Then m_nextId = s.Id + 1
    End Sub

    Public Sub Unregister(s As HostShape)
        m_byId.Remove(s.Id)
        Selection.Remove(s)
    End Sub

    Public Function FindById(id As Integer) As HostShape
        Dim s As HostShape = Nothing
        m_byId.TryGetValue(id, s)
        Return s
    End Function

    ''' <summary>The element with this name, or with this path of names (vbCr, "\" or "/" between).</summary>
    Public Function FindByName(path As String) As HostShape
        Dim parts() As String = path.Split({vbCr, "\", "/"}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length = 0 Then Return Nothing
        If parts.Length = 1 Then Return AllElements().FirstOrDefault(Function(e) String.Equals(e.Name, parts(0), StringComparison.OrdinalIgnoreCase))
        Dim cur As HostShape = Root
        For Each p In parts
            cur = cur.Children.FirstOrDefault(Function(e) String.Equals(e.Name, p, StringComparison.OrdinalIgnoreCase))
            If cur Is Nothing Then Return Nothing
        Next
        Return cur
    End Function

    Public Function AllElements() As IEnumerable(Of HostShape)
        Return Root.Descendants(False)
    End Function

    ''' <summary>Writes a plain file that lists what was exported, and records it.</summary>
    Public Sub WriteOutput(file As String, what As String, Optional elements As IEnumerable(Of HostShape) = Nothing)
        Dim lines As New List(Of String) From {"IronCAD stand-in export", "what: " & what, "document: " & If(Path <> "", Path, Name)}
        If elements IsNot Nothing Then
            For Each e In elements
                lines.Add("element: " & e.Id & " " & e.Name & " (" & e.Kind & ")")
            Next
        End If
        If Not String.IsNullOrEmpty(file) Then
            Dim dir As String = IO.Path.GetDirectoryName(file)
            If dir <> "" AndAlso Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)
            IO.File.WriteAllLines(file, lines)
        End If
        Outputs.Add(what & " -> " & file)
    End Sub

    ''' <summary>
    ''' An image export: a w x h picture (a JPEG, or PNG/BMP by the file's extension) of the export's
    ''' listing and of each element as a coloured box with its name (Outputs names them).
    ''' </summary>
    Public Sub WriteImage(file As String, what As String, w As Integer, h As Integer, Optional elements As IEnumerable(Of HostShape) = Nothing)
        If w <= 0 OrElse w > 4096 Then w = 640
        If h <= 0 OrElse h > 4096 Then h = 480
        Dim shown As List(Of HostShape) = If(elements, Enumerable.Empty(Of HostShape)()).ToList()
        Dim colours() As Drawing.Color = {Drawing.Color.SteelBlue, Drawing.Color.IndianRed, Drawing.Color.SeaGreen, Drawing.Color.Goldenrod}
        Using b As New Drawing.Bitmap(w, h), g As Drawing.Graphics = Drawing.Graphics.FromImage(b), f As New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 10)
            g.Clear(Drawing.Color.White)
            g.DrawString(what & " - " & If(Path <> "", Path, Name), f, Drawing.Brushes.Black, 4, 4)
            Dim i As Integer = 0
            Dim bw As Integer = Math.Max(20, (w - 8) \ 4 - 8)
            For Each e In shown
                Dim x As Integer = 8 + (i Mod 4) * (bw + 8), y As Integer = 28 + (i \ 4) * 56
                Using br As New Drawing.SolidBrush(colours(i Mod colours.Length))
                    g.FillRectangle(br, x, y, bw, 48)
                End Using
                g.DrawString(e.Name, f, Drawing.Brushes.White, x + 2, y + 2)
                i += 1
            Next
            Dim dir As String = IO.Path.GetDirectoryName(file)
            If dir <> "" AndAlso Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)
            ' through a stream: System.Drawing's own file calls would take a backslash literally
            Using fs As New IO.FileStream(file, IO.FileMode.Create)
                Select Case IO.Path.GetExtension(file).ToLowerInvariant()
                    Case ".png" : b.Save(fs, Drawing.Imaging.ImageFormat.Png)
                    Case ".bmp" : b.Save(fs, Drawing.Imaging.ImageFormat.Bmp)
                    Case Else : b.Save(fs, Drawing.Imaging.ImageFormat.Jpeg)
                End Select
            End Using
        End Using
        Outputs.Add(what & " -> " & file & If(shown.Count > 0, ": " & String.Join(", ", shown.Select(Function(e) e.Name)), ""))
    End Sub

    ' ---- the old automation API's page ---------------------------------------------------------

    Public ReadOnly Property Application As HostApp
        Get
            Return App
        End Get
    End Property

    Public ReadOnly Property Shape As HostShape
        Get
            Return Root
        End Get
    End Property

    ''' <summary>The selected shapes (the type filter is not applied: only shapes are selected).</summary>
    Public ReadOnly Property SelectedItems(Optional itemsType As Object = Nothing) As HostList
        Get
            Return New HostList(Selection)
        End Get
    End Property

    ''' <summary>Selects a shape or a path of names; adds for the add actions, else replaces.</summary>
    Public Sub SelectItem(item As Object, Optional action As Object = Nothing)
        Dim s As HostShape = TryCast(item, HostShape)
        If s Is Nothing AndAlso TypeOf item Is String Then s = FindByName(CStr(item))
        Dim add As Boolean = action IsNot Nothing AndAlso IsNumeric(action) AndAlso Ids.SelectAddActions.Contains(CInt(action))
        If Not add Then Selection.Clear()
        If s IsNot Nothing AndAlso Not Selection.Contains(s) Then Selection.Add(s)
    End Sub

    Public Sub ClearSelectedItems()
        Selection.Clear()
    End Sub

    Public ReadOnly Property ActivePane As HostPane
        Get
            Return New HostPane(Me)
        End Get
    End Property

    Public Function CheckInterference(a As Object, b As Object, Optional c As Object = Nothing) As Boolean
        Return Geometry.Interfere(TryCast(a, HostShape), TryCast(b, HostShape))
    End Function

    ''' <summary>
    ''' Regenerates the scene after a change: a shape an add-in bound regenerates through its class
    ''' (PreUpdate, Update, PostUpdate, as -regen), the others by their own Update; an update asked
    ''' for while those calls run regenerates no class.
    ''' </summary>
    Public Sub Update(Optional flag As Object = Nothing)
        Dim bound As List(Of HostShape) = AllElements().Where(Function(e) e.Behaviour <> "" AndAlso Not m_regenerating).ToList()
        For Each e In AllElements().Except(bound)
            e.Update()
        Next
        If bound.Count = 0 Then Return
        m_regenerating = True
        Try
            For Each e In bound.Where(Function(x) FindById(x.Id) Is x)
                Try
                    Program.Regenerate(e)
                Catch ex As Exception
                    Console.Error.WriteLine("IronCAD: regenerate " & e.Name & ": " & If(ex.InnerException, ex).Message)
                End Try
            Next
        Finally
            m_regenerating = False
        End Try
    End Sub

    Private m_regenerating As Boolean

    Public Sub UpdateDisplay(Optional flag As Object = Nothing)
    End Sub

    ''' <summary>The drawing sheets (1-based), or one sheet by index.</summary>
    Public ReadOnly Property Sheets(Optional index As Object = Nothing) As Object
        Get
            Dim l As New HostList(Sheets_)
            If index Is Nothing Then Return l
            Return l.Item(index)
        End Get
    End Property

End Class

Partial Public Class HostCamera
    Public Property Position As Double() = {0, 0, 1}
    Public Property Direction As Double() = {0, 0, -1}
    Public Property Up As Double() = {0, 1, 0}
    Public Property CenterOfInterest As Double() = {0, 0, 0}
    Public Property FieldOfView As Double = 45
    Public Property Scale As Double = 1
    Public Property Near As Double = 0.01
    Public Property Far As Double = 100
    Public Property Perspective As Boolean = True
    Public Property PanoramicMode As Boolean
    Public Property CameraType As Integer

    ' The old API's camera calls.
    Public Sub SetPosition(x As Double, y As Double, z As Double)
        Position = {x, y, z}
    End Sub

    Public Sub SetLookAtPoint(x As Double, y As Double, z As Double)
        CenterOfInterest = {x, y, z}
        Direction = MathUtil.Normalize({x - Position(0), y - Position(1), z - Position(2)})
    End Sub

    Public Sub SetUpDirection(x As Double, y As Double, z As Double)
        Up = {x, y, z}
    End Sub
End Class

''' <summary>The active pane of the old API: its camera.</summary>
Public Class HostPane
    Private ReadOnly m_doc As HostDoc

    Public Sub New(doc As HostDoc)
        m_doc = doc
    End Sub

    Public ReadOnly Property Camera As HostCamera
        Get
            Return m_doc.Camera
        End Get
    End Property
End Class

Partial Public Class HostConfig
    Public Property Id As Integer
    Public Property Name As String
    Public Property IsDefault As Boolean
    Public Property Active As Boolean
    ''' <summary>The elements suppressed when the configuration was created (what it shows).</summary>
    Public ReadOnly SuppressedIds As New List(Of Integer)
End Class

''' <summary>A drawing sheet with its views.</summary>
Partial Public Class HostSheet
    Public ReadOnly Doc As HostDoc
    Public Property Label As String = "Sheet1"
    Public Property ZeroWidthLines As Boolean
    Public ReadOnly Views As New List(Of HostView)

    Public Sub New(doc As HostDoc)
        Me.Doc = doc
    End Sub

    Public Property Name As String
        Get
            Return Label
        End Get
        Set(value As String)
            Label = value
        End Set
    End Property
End Class

Partial Public Class HostView
    Public Property Label As String = "View1"
    Public Property Scale As Double = 1
    Public Property UpdateCount As Integer
End Class
