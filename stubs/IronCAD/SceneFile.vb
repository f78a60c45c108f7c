' Part of the IronCAD stand-in (see Program.vb): the stand-in's own scene file, plain XML of the
' model (IronCAD's .ics/.icd formats are not read). A <scene> holds the camera, configurations,
' selection and the element tree; a <drawing> its sheets, views, linked scenes, its own attribute
' sets (the title block), selection and elements (texts, ...). Lengths are in metres, angles in
' degrees. See README.md for an example.
Imports System.Xml

Public Module SceneFile

    Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>Loads a scene or drawing file; Nothing when the file is missing or not in this format.</summary>
    Public Function TryLoad(app As HostApp, file As String) As HostDoc
        If String.IsNullOrEmpty(file) OrElse Not IO.File.Exists(file) Then Return Nothing
        Dim x As XDocument
        Try
            x = XDocument.Load(file)
        Catch ex As XmlException
            Return Nothing
        End Try
        Dim r As XElement = x.Root
        If r.Name.LocalName <> "scene" AndAlso r.Name.LocalName <> "drawing" Then Return Nothing
        Dim d As New HostDoc(app, r.Name.LocalName, If(Attr(r, "name"), IO.Path.GetFileNameWithoutExtension(file)))
        d.Path = file
        d.Units = If(Attr(r, "units"), "mm")
        d.Sheets_.Clear()
        For Each e In r.Elements()
            Select Case e.Name.LocalName
                Case "camera"
                    Dim c As HostCamera = d.Camera
                    c.Position = Vec(e, "position", c.Position) : c.Direction = Vec(e, "direction", c.Direction)
                    c.Up = Vec(e, "up", c.Up) : c.CenterOfInterest = Vec(e, "target", c.CenterOfInterest)
                    c.FieldOfView = Dbl(e, "fov", c.FieldOfView) : c.Scale = Dbl(e, "scale", c.Scale)
                    c.Perspective = Bool(e, "perspective", c.Perspective)
                Case "configuration"
                    d.Configurations.Add(New HostConfig With {.Id = CInt(Dbl(e, "id", 0)), .Name = Attr(e, "name"), .IsDefault = Bool(e, "default", False), .Active = Bool(e, "active", False)})
                Case "element"
                    ReadElement(e, d.Root)
                Case "sheet"
                    Dim s As New HostSheet(d) With {.Label = Attr(e, "label"), .ZeroWidthLines = Bool(e, "zeroWidthLines", False)}
                    For Each v In e.Elements("view")
                        s.Views.Add(New HostView With {.Label = Attr(v, "label"), .Scale = Dbl(v, "scale", 1)})
                    Next
                    d.Sheets_.Add(s)
                Case "link"
                    d.LinkedScenes.Add(Attr(e, "path"))
                Case "attributes"
                    If d.Kind = "drawing" Then d.DocAttributeSets.Add(ReadAttributeSet(e)) Else d.Root.AttributeSets.Add(ReadAttributeSet(e))
            End Select
        Next
        Dim sel As XElement = r.Element("selection")
        If sel IsNot Nothing Then
            For Each i In Attr(sel, "ids").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim s As HostShape = d.FindById(CInt(i))
                If s IsNot Nothing Then d.Selection.Add(s)
            Next
        End If
        ' A link has its source's body, as CreateLinks copies it.
        For Each s In d.AllElements().Where(Function(e) e.LinkSource <> 0 AndAlso e.LinkSource <> e.Id AndAlso d.FindById(e.LinkSource) IsNot Nothing).ToList()
            s.Edges.Clear() : s.Edges.AddRange(d.FindById(s.LinkSource).Edges)
            s.Faces.Clear() : s.Faces.AddRange(d.FindById(s.LinkSource).Faces)
        Next
        d.SyncLinks()
        d.Modified = False
        Return d
    End Function

    Private Sub ReadElement(x As XElement, parent As HostShape)
        Dim kind As String = If(Attr(x, "kind"), "part")
        Dim s As New HostShape(parent.Doc, kind, Attr(x, "name"), If(Attr(x, "type") Is Nothing, -1, CInt(Attr(x, "type"))))
        s.Id = CInt(Attr(x, "id"))
        s.Parent = parent
        parent.Children.Add(s)
        parent.Doc.Register(s)
        ReadData(x, s)
        For Each c In x.Elements("element")
            ReadElement(c, s)
        Next
    End Sub

    ''' <summary>Reads an element's own data (not its children) from its XML.</summary>
    Public Sub ReadData(x As XElement, s As HostShape)
        s.Suppressed = Bool(x, "suppressed", False)
        s.Hidden = Bool(x, "hidden", False)
        s.MaterialName = If(Attr(x, "material"), "")
        s.Density = Dbl(x, "density", 0)
        s.BOMPartNumber = If(Attr(x, "partNumber"), "")
        s.BOMDescription = If(Attr(x, "description"), "")
        s.IncludedInBOM = Bool(x, "inBOM", True)
        s.BOMExpanded = Bool(x, "bomExpanded", False)
        s.SheetThickness = Dbl(x, "sheetThickness", 0)
        s.LinkSource = CInt(Dbl(x, "linkOf", 0))
        s.ExternalFile = If(Attr(x, "file"), "")
        If Attr(x, "color") IsNot Nothing Then s.Finish.SurfaceColor = Convert.ToInt32(Attr(x, "color"), 16)
        s.Finish.Transparency = Dbl(x, "transparency", 0)
        s.Finish.TextureFile = If(Attr(x, "texture"), "")
        For Each e In x.Elements()
            Select Case e.Name.LocalName
                Case "component"
                    ReadComponent(e, s)
                Case "attributes"
                    s.AttributeSets.Add(ReadAttributeSet(e))
                Case "property"
                    s.CustomProps.Add(New HostProp With {.Name = Attr(e, "name"), .Value = ReadValue(e), .PropType = CInt(Dbl(e, "type", 0))})
                Case "parameter"
                    s.Params.Add(New HostParam With {.Handle = CInt(Attr(e, "handle")), .Name = Attr(e, "name"), .Value = ReadValue(e),
                                 .Expression = If(Attr(e, "expression"), ""), .ParamType = CInt(Dbl(e, "type", 0)), .Notes = If(Attr(e, "notes"), "")})
                Case "connector"
                    s.Connectors.Add(New HostConnector With {.Id = CInt(Attr(e, "id")), .Name = Attr(e, "name"), .ConnectorType = CInt(Dbl(e, "type", 0)), .Matrix = Vec(e, "matrix", MathUtil.Identity(), 16)})
                Case "extension"
                    s.AttachExtension(Attr(e, "progId"), True)
                Case "edge", "face"
                    Dim en As New HostEntity With {.Id = CInt(Attr(e, "id")), .Name = If(Attr(e, "name"), ""), .Geometry = If(Attr(e, "geometry"), ""),
                        .Point = Vec(e, "point", {0, 0, 0}), .End = Vec(e, "end", {0, 0, 0}), .Normal = Vec(e, "normal", {0, 0, 1}), .Radius = Dbl(e, "radius", 0),
                        .Faces = Vec(e, "faces", {}, -1).Select(Function(f) CInt(f)).ToArray()}
                    If e.Name.LocalName = "edge" Then s.Edges.Add(en) Else s.Faces.Add(en)
            End Select
        Next
    End Sub

    Private Sub ReadComponent(x As XElement, s As HostShape)
        Dim names As Dictionary(Of String, Integer) = Ids.ComponentNames()
        Dim t As String = Attr(x, "type")
        Dim c As HostComponent = s.AddComponent(If(names.ContainsKey(t), names(t), CInt(t)))
        Dim vn As Dictionary(Of String, Integer) = Ids.VariableNames(c.Type)
        For Each v In x.Elements("var")
            Dim id As String = Attr(v, "id")
            Dim hv As HostVariable = c.Variable(If(vn.ContainsKey(id), vn(id), CInt(id)), CInt(Dbl(v, "index", 0)))
            hv.ModelValue = ReadValue(v)
            If Attr(v, "expression") IsNot Nothing Then hv.Expression = Attr(v, "expression") : hv.ModelValue = ReadValue(v)
            hv.Lock = Bool(v, "lock", False)
        Next
        For Each cv In x.Elements("curve")
            c.Curves.Add(New HostCurve With {.Kind = Attr(cv, "kind"), .Args = Vec(cv, "args", {}, -1)})
        Next
        If Attr(x, "construction") IsNot Nothing Then c.Construction = ReadValue(x, "construction")
        Dim p As XElement = x.Element("profile")
        If p IsNot Nothing Then
            c.Profile.Name = Attr(p, "name")
            ReadData(p, c.Profile)
        End If
    End Sub

    ' ---- saving --------------------------------------------------------------------------------

    Public Sub Save(d As HostDoc, file As String)
        d.SyncLinks()
        Dim r As New XElement(d.Kind, New XAttribute("name", d.Name), New XAttribute("units", d.Units))
        If d.Kind = "drawing" Then
            For Each s In d.Sheets_
                Dim xs As New XElement("sheet", New XAttribute("label", s.Label))
                If s.ZeroWidthLines Then xs.Add(New XAttribute("zeroWidthLines", "true"))
                For Each v In s.Views
                    xs.Add(New XElement("view", New XAttribute("label", v.Label), New XAttribute("scale", Num(v.Scale))))
                Next
                r.Add(xs)
            Next
            For Each l In d.LinkedScenes
                r.Add(New XElement("link", New XAttribute("path", l)))
            Next
            For Each a In d.DocAttributeSets
                r.Add(WriteAttributeSet(a))
            Next
        Else
            Dim c As HostCamera = d.Camera
            r.Add(New XElement("camera", New XAttribute("position", FormatVec(c.Position)), New XAttribute("direction", FormatVec(c.Direction)),
                  New XAttribute("up", FormatVec(c.Up)), New XAttribute("target", FormatVec(c.CenterOfInterest)),
                  New XAttribute("fov", Num(c.FieldOfView)), New XAttribute("scale", Num(c.Scale)), New XAttribute("perspective", If(c.Perspective, "true", "false"))))
            For Each cf In d.Configurations
                r.Add(New XElement("configuration", New XAttribute("id", cf.Id), New XAttribute("name", cf.Name),
                      New XAttribute("default", If(cf.IsDefault, "true", "false")), New XAttribute("active", If(cf.Active, "true", "false"))))
            Next
            For Each a In d.Root.AttributeSets
                r.Add(WriteAttributeSet(a))
            Next
        End If
        If d.Selection.Count > 0 Then r.Add(New XElement("selection", New XAttribute("ids", String.Join(" ", d.Selection.Select(Function(e) e.Id)))))
        For Each e In d.Root.Children
            r.Add(WriteElement(e))
        Next
        Dim settings As New XmlWriterSettings With {.Indent = True, .IndentChars = "  ", .Encoding = New Text.UTF8Encoding(False)}
        Using w As XmlWriter = XmlWriter.Create(file, settings)
            Call New XDocument(New XDeclaration("1.0", "utf-8", Nothing), r).Save(w)
        End Using
        IO.File.AppendAllText(file, vbLf)
        d.Path = file
        d.Modified = False
    End Sub

    Private Function WriteElement(s As HostShape) As XElement
        Dim x As New XElement("element", New XAttribute("id", s.Id), New XAttribute("kind", s.Kind), New XAttribute("name", s.Name))
        If s.ShapeType <> Ids.ShapeTypeOfKind(s.Kind) Then x.Add(New XAttribute("type", s.ShapeType))
        WriteData(s, x)
        For Each c In s.Children
            x.Add(WriteElement(c))
        Next
        Return x
    End Function

    ''' <summary>Writes an element's own data (not its children) into its XML.</summary>
    Public Sub WriteData(s As HostShape, x As XElement)
        If s.Suppressed Then x.Add(New XAttribute("suppressed", "true"))
        If s.Hidden Then x.Add(New XAttribute("hidden", "true"))
        If s.MaterialName <> "" Then x.Add(New XAttribute("material", s.MaterialName))
        If s.Density <> 0 Then x.Add(New XAttribute("density", Num(s.Density)))
        If s.BOMPartNumber <> "" Then x.Add(New XAttribute("partNumber", s.BOMPartNumber))
        If s.BOMDescription <> "" Then x.Add(New XAttribute("description", s.BOMDescription))
        If Not s.IncludedInBOM Then x.Add(New XAttribute("inBOM", "false"))
        If s.BOMExpanded Then x.Add(New XAttribute("bomExpanded", "true"))
        If s.SheetThickness <> 0 Then x.Add(New XAttribute("sheetThickness", Num(s.SheetThickness)))
        If s.LinkSource <> 0 Then x.Add(New XAttribute("linkOf", s.LinkSource))
        If s.ExternalFile <> "" Then x.Add(New XAttribute("file", s.ExternalFile))
        If s.Finish.SurfaceColor <> &HC0C0C0 Then x.Add(New XAttribute("color", s.Finish.SurfaceColor.ToString("X6")))
        If s.Finish.Transparency <> 0 Then x.Add(New XAttribute("transparency", Num(s.Finish.Transparency)))
        If s.Finish.TextureFile <> "" Then x.Add(New XAttribute("texture", s.Finish.TextureFile))
        For Each c In s.Comps
            ' A shape's standard components are made when asked for: empty ones say nothing.
            If Ids.IsStandardComponent(c.Type) AndAlso c.Vars.Count = 0 AndAlso c.Curves.Count = 0 AndAlso Not c.HasProfile Then Continue For
            x.Add(WriteComponent(c))
        Next
        For Each a In s.AttributeSets
            x.Add(WriteAttributeSet(a))
        Next
        For Each p In s.CustomProps
            Dim xp As New XElement("property", New XAttribute("name", p.Name))
            WriteValue(xp, p.Value)
            If p.PropType <> 0 Then xp.Add(New XAttribute("type", p.PropType))
            x.Add(xp)
        Next
        For Each p In s.Params
            Dim xp As New XElement("parameter", New XAttribute("handle", p.Handle), New XAttribute("name", If(p.Name, "")))
            WriteValue(xp, p.Value)
            If p.Expression <> "" Then xp.Add(New XAttribute("expression", p.Expression))
            If p.ParamType <> 0 Then xp.Add(New XAttribute("type", p.ParamType))
            If p.Notes <> "" Then xp.Add(New XAttribute("notes", p.Notes))
            x.Add(xp)
        Next
        For Each c In s.Connectors
            x.Add(New XElement("connector", New XAttribute("id", c.Id), New XAttribute("name", If(c.Name, "")), New XAttribute("type", c.ConnectorType), New XAttribute("matrix", FormatVec(c.Matrix))))
        Next
        For Each k In s.Extensions.Keys
            x.Add(New XElement("extension", New XAttribute("progId", k)))
        Next
        For Each en In s.Edges.Select(Function(e) Tuple.Create("edge", e)).Concat(s.Faces.Select(Function(e) Tuple.Create("face", e)))
            Dim e As HostEntity = en.Item2
            Dim xe As New XElement(en.Item1, New XAttribute("id", e.Id))
            If e.Name <> "" Then xe.Add(New XAttribute("name", e.Name))
            xe.Add(New XAttribute("geometry", e.Geometry), New XAttribute("point", FormatVec(e.Point)))
            If e.Geometry = "line" Then xe.Add(New XAttribute("end", FormatVec(e.End)))
            If e.Geometry <> "line" Then xe.Add(New XAttribute("normal", FormatVec(e.Normal)))
            If e.Radius <> 0 Then xe.Add(New XAttribute("radius", Num(e.Radius)))
            If e.Faces.Length > 0 Then xe.Add(New XAttribute("faces", String.Join(",", e.Faces)))
            x.Add(xe)
        Next
    End Sub

    Private Function WriteComponent(c As HostComponent) As XElement
        Dim tn As String = Ids.ComponentNames().Where(Function(kv) kv.Value = c.Type).Select(Function(kv) kv.Key).FirstOrDefault()
        Dim x As New XElement("component", New XAttribute("type", If(tn, CStr(c.Type))))
        If Not (TypeOf c.Construction Is Integer AndAlso CInt(c.Construction) = 0) Then WriteValue(x, c.Construction, "construction")
        Dim vn As Dictionary(Of String, Integer) = Ids.VariableNames(c.Type)
        For Each v In c.Vars
            Dim n As String = vn.Where(Function(kv) kv.Value = v.Id).Select(Function(kv) kv.Key).FirstOrDefault()
            Dim xv As New XElement("var", New XAttribute("id", If(n, CStr(v.Id))))
            If v.Index <> 0 Then xv.Add(New XAttribute("index", v.Index))
            WriteValue(xv, v.ModelValue)
            If v.Expression <> "" Then xv.Add(New XAttribute("expression", v.Expression))
            If v.Lock Then xv.Add(New XAttribute("lock", "true"))
            x.Add(xv)
        Next
        For Each cv In c.Curves
            x.Add(New XElement("curve", New XAttribute("kind", cv.Kind), New XAttribute("args", FormatVec(cv.Args))))
        Next
        If c.HasProfile Then
            Dim p As New XElement("profile", New XAttribute("name", c.Profile.Name))
            WriteData(c.Profile, p)
            x.Add(p)
        End If
        Return x
    End Function

    ''' <summary>Copies an element's own data to another element (for copies and links).</summary>
    Public Sub CopyData(src As HostShape, dst As HostShape)
        Dim x As New XElement("element")
        WriteData(src, x)
        ReadData(x, dst)
    End Sub

    ' ---- values ----------------------------------------------------------------------------------

    ''' <summary>A value with its type: t="s" string, "i" integer, "b" boolean, none a number, absent Nothing.</summary>
    ''' <summary>An attribute set; an attribute added as a set holds its own set inside.</summary>
    Private Function ReadAttributeSet(e As XElement) As HostAttributeSet
        Dim a As New HostAttributeSet With {.Name = Attr(e, "name")}
        For Each i In e.Elements("attribute")
            Dim p As New HostProp With {.Name = Attr(i, "name"), .Value = ReadValue(i), .PropType = CInt(Dbl(i, "type", 0))}
            If i.Element("attributes") IsNot Nothing Then p.SubSet = ReadAttributeSet(i.Element("attributes"))
            a.Items.Add(p)
        Next
        Return a
    End Function

    Private Function WriteAttributeSet(a As HostAttributeSet) As XElement
        Dim xa As New XElement("attributes", New XAttribute("name", a.Name))
        For Each i In a.Items
            Dim xi As New XElement("attribute", New XAttribute("name", i.Name))
            WriteValue(xi, i.Value)
            If i.PropType <> 0 Then xi.Add(New XAttribute("type", i.PropType))
            If i.SubSet IsNot Nothing Then xi.Add(WriteAttributeSet(i.SubSet))
            xa.Add(xi)
        Next
        Return xa
    End Function

    Private Sub WriteValue(x As XElement, v As Object, Optional name As String = "value")
        If v Is Nothing Then Return
        Dim t As String = Nothing
        Dim s As String
        If TypeOf v Is String Then
            t = "s" : s = CStr(v)
        ElseIf TypeOf v Is Boolean Then
            t = "b" : s = If(CBool(v), "true", "false")
        ElseIf TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Long OrElse TypeOf v Is Byte OrElse v.GetType().IsEnum Then
            t = "i" : s = Convert.ToInt64(v).ToString(Inv)
        ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
            s = Num(Convert.ToDouble(v))
        ElseIf TypeOf v Is Byte() Then
            t = "y" : s = Convert.ToBase64String(CType(v, Byte()))
        Else
            t = "s" : s = Convert.ToString(v, Inv)
        End If
        x.Add(New XAttribute(name, s))
        If t IsNot Nothing Then x.Add(New XAttribute(If(name = "value", "t", name & "Type"), t))
    End Sub

    Private Function ReadValue(x As XElement, Optional name As String = "value") As Object
        Dim s As String = Attr(x, name)
        If s Is Nothing Then Return Nothing
        Select Case Attr(x, If(name = "value", "t", name & "Type"))
            Case "s" : Return s
            Case "b" : Return s = "true"
            Case "i" : Return CInt(Long.Parse(s, Inv))
            Case "y" : Return Convert.FromBase64String(s)
            Case Else : Return Double.Parse(s, Inv)
        End Select
    End Function

    Private Function Attr(x As XElement, name As String) As String
        Dim a As XAttribute = x.Attribute(name)
        Return If(a Is Nothing, Nothing, a.Value)
    End Function

    Private Function Dbl(x As XElement, name As String, def As Double) As Double
        Dim s As String = Attr(x, name)
        Return If(s Is Nothing, def, Double.Parse(s, Inv))
    End Function

    Private Function Bool(x As XElement, name As String, def As Boolean) As Boolean
        Dim s As String = Attr(x, name)
        Return If(s Is Nothing, def, s = "true" OrElse s = "1")
    End Function

    Private Function Vec(x As XElement, name As String, def() As Double, Optional n As Integer = 3) As Double()
        Dim s As String = Attr(x, name)
        If s Is Nothing Then Return def
        If n < 0 Then
            If s = "" Then Return New Double() {}
            n = s.Split(","c).Length
        End If
        Return ParseVec(s, n)
    End Function

End Module
