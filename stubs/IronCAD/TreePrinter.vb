' Part of the IronCAD stand-in (see Program.vb): prints a document's element tree with each
' element's data (and the document's attribute sets), as IronCAD.exe does when it ends.
Public Module TreePrinter

    Public Sub Print(d As HostDoc, w As IO.TextWriter)
        d.SyncLinks()
        w.WriteLine(d.Kind & " """ & d.Name & """" & If(d.Path <> "", " file " & d.Path, "") & If(d.Modified, " (modified)", ""))
        If d.Kind = "drawing" Then
            For Each s In d.Sheets_
                w.WriteLine("  sheet """ & s.Label & """" & If(s.ZeroWidthLines, " zero-width lines", "") & String.Concat(s.Views.Select(Function(v) " | view " & v.Label & " scale " & Fn(v.Scale) & If(v.UpdateCount > 0, " updated " & v.UpdateCount, ""))))
            Next
            For Each l In d.LinkedScenes
                w.WriteLine("  linked scene " & l)
            Next
        Else
            Dim c As HostCamera = d.Camera
            w.WriteLine("  camera position (" & Fv(c.Position) & ") direction (" & Fv(c.Direction) & ") up (" & Fv(c.Up) & ") fov " & Fn(c.FieldOfView) & " scale " & Fn(c.Scale))
            For Each cf In d.Configurations
                w.WriteLine("  configuration " & cf.Id & " """ & cf.Name & """" & If(cf.IsDefault, " default", "") & If(cf.Active, " active", "") & If(cf.SuppressedIds.Count > 0, " suppresses " & String.Join(",", cf.SuppressedIds), ""))
            Next
        End If
        If d.Selection.Count > 0 Then w.WriteLine("  selection: " & String.Join(", ", d.Selection.Select(Function(e) e.Name & " #" & e.Id)))
        For Each e In d.Root.Children
            PrintElement(e, w, "  ")
        Next
        For Each a In d.DocAttributeSets
            w.WriteLine("  attributes " & a.Name & ": " & String.Join(", ", a.Items.Select(Function(x) x.Name & "=" & Show(x.Value))))
        Next
        For Each o In d.Outputs
            w.WriteLine("  output " & o)
        Next
    End Sub

    Private Sub PrintElement(s As HostShape, w As IO.TextWriter, ind As String)
        Dim line As String = ind & "#" & s.Id & " " & s.Name & " [" & s.Kind & " type " & s.ShapeType & "]"
        Dim p() As Double = s.PositionMatrix
        Dim ax, ay, az, a As Double
        MathUtil.ToAxisAngle(p, ax, ay, az, a)
        line &= " at (" & Fv({p(12), p(13), p(14)}) & ")"
        If a <> 0 Then line &= " rotated " & Fn(Math.Round(a, 9)) & " about (" & Fv({Math.Round(ax, 9), Math.Round(ay, 9), Math.Round(az, 9)}) & ")"
        Dim sz() As Double = s.Size
        If sz.Any(Function(x) x <> 0) Then line &= " size " & Fv(sz)
        If s.Suppressed Then line &= " suppressed"
        If s.Hidden Then line &= " hidden"
        w.WriteLine(line)
        Dim i2 As String = ind & "    "
        Dim b() As Double = s.BoundingBox()
        If b IsNot Nothing Then w.WriteLine(i2 & "box (" & Fv({b(0), b(1), b(2)}) & ") - (" & Fv({b(3), b(4), b(5)}) & ")")
        If s.MaterialName <> "" OrElse s.Density <> 0 Then w.WriteLine(i2 & "material " & s.MaterialName & " density " & Fn(s.Density))
        If s.BOMPartNumber <> "" OrElse s.BOMDescription <> "" OrElse Not s.IncludedInBOM OrElse s.BOMExpanded Then
            w.WriteLine(i2 & "BOM part number """ & s.BOMPartNumber & """ description """ & s.BOMDescription & """" & If(s.IncludedInBOM, "", " not in BOM") & If(s.BOMExpanded, " expanded", ""))
        End If
        If s.Finish.SurfaceColor <> &HC0C0C0 OrElse s.Finish.Transparency <> 0 OrElse s.Finish.TextureFile <> "" Then
            w.WriteLine(i2 & "finish colour " & s.Finish.SurfaceColor.ToString("X6") & " transparency " & Fn(s.Finish.Transparency) & If(s.Finish.TextureFile <> "", " texture " & s.Finish.TextureFile, ""))
        End If
        If s.SheetThickness <> 0 Then w.WriteLine(i2 & "sheet thickness " & Fn(s.SheetThickness))
        If s.Behaviour <> "" Then w.WriteLine(i2 & "behaviour " & s.Behaviour)
        If s.LinkSource <> 0 Then w.WriteLine(i2 & "link of #" & s.LinkSource)
        If s.ExternalFile <> "" Then w.WriteLine(i2 & "external file " & s.ExternalFile)
        If s.UpdateCount > 0 Then w.WriteLine(i2 & "regenerated " & s.UpdateCount & " time(s)")
        For Each c In s.Comps
            If Ids.IsStandardComponent(c.Type) AndAlso c.Vars.Count = 0 AndAlso c.Curves.Count = 0 AndAlso Not c.HasProfile Then Continue For
            PrintComponent(c, w, i2)
        Next
        For Each a2 In s.AttributeSets
            w.WriteLine(i2 & "attributes " & a2.Name & ": " & ShowSet(a2))
        Next
        For Each pr In s.CustomProps
            w.WriteLine(i2 & "property " & pr.Name & " = " & Show(pr.Value))
        Next
        For Each pa In s.Params
            w.WriteLine(i2 & "parameter " & pa.Name & " = " & Show(pa.Value) & If(pa.Expression <> "", " (" & pa.Expression & ")", "") & If(pa.Notes <> "", " notes " & pa.Notes, ""))
        Next
        For Each cn In s.Connectors
            w.WriteLine(i2 & "connector " & cn.Id & " " & cn.Name & " at (" & Fv({cn.Matrix(12), cn.Matrix(13), cn.Matrix(14)}) & ")")
        Next
        For Each e In s.Edges
            w.WriteLine(i2 & "edge " & e.Id & " " & e.Name & " " & e.Geometry & " point (" & Fv(e.Point) & ")" & If(e.Geometry = "line", " end (" & Fv(e.End) & ")", " normal (" & Fv(e.Normal) & ")") & If(e.Radius <> 0, " radius " & Fn(e.Radius), ""))
        Next
        For Each e In s.Faces
            w.WriteLine(i2 & "face " & e.Id & " " & e.Name & " " & e.Geometry & " point (" & Fv(e.Point) & ") normal (" & Fv(e.Normal) & ")" & If(e.Radius <> 0, " radius " & Fn(e.Radius), ""))
        Next
        For Each k In s.Extensions.Keys
            w.WriteLine(i2 & "extension " & k & " " & s.Extensions(k).GetType().FullName)
        Next
        For Each ch In s.Children
            PrintElement(ch, w, ind & "  ")
        Next
    End Sub

    Private Sub PrintComponent(c As HostComponent, w As IO.TextWriter, ind As String)
        Dim tn As String = Ids.ComponentNames().Where(Function(kv) kv.Value = c.Type).Select(Function(kv) kv.Key).FirstOrDefault()
        Dim vn As Dictionary(Of String, Integer) = Ids.VariableNames(c.Type)
        Dim vars As String = String.Join(" ", c.Vars.Select(Function(v) If(vn.Where(Function(kv) kv.Value = v.Id).Select(Function(kv) kv.Key).FirstOrDefault(), CStr(v.Id)) &
            If(v.Index <> 0, "[" & v.Index & "]", "") & "=" & Show(v.ModelValue) & If(v.Expression <> "", "(" & v.Expression & ")", "") & If(v.Lock, "!", "")))
        w.WriteLine(ind & "component " & If(tn, CStr(c.Type)) & If(vars <> "", ": " & vars, ""))
        For Each cv In c.Curves
            w.WriteLine(ind & "  " & cv.Kind & " " & Fv(cv.Args))
        Next
        If c.HasProfile Then
            w.WriteLine(ind & "  profile " & c.Profile.Name)
            For Each pc In c.Profile.Comps
                PrintComponent(pc, w, ind & "    ")
            Next
        End If
    End Sub

    ' Numbers as printed: 12 significant digits.
    Private Function Fn(d As Double) As String
        Return d.ToString("G12", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Fv(a() As Double) As String
        Return String.Join(",", a.Select(Function(d) Fn(d)))
    End Function

    ''' <summary>The attributes of a set; one added as a set shows its own set in braces.</summary>
    Private Function ShowSet(a As HostAttributeSet) As String
        Return String.Join(", ", a.Items.Select(Function(x) x.Name & "=" & Show(x.Value) & If(x.SubSet Is Nothing, "", " {" & ShowSet(x.SubSet) & "}")))
    End Function

    Private Function Show(v As Object) As String
        If v Is Nothing Then Return "(none)"
        If TypeOf v Is Double Then Return Fn(CDbl(v))
        If TypeOf v Is String Then Return """" & CStr(v) & """"
        If TypeOf v Is Byte() Then Return CType(v, Byte()).Length & " bytes"
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
