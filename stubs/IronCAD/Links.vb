' Part of the IronCAD stand-in (see Program.vb): internal links. The members of a link group (an
' element and the elements that are links of it) hold the same features: what was added to,
' changed in or removed from one member is brought to the others when the model is next looked at
' (the children read through the API, a link's attributes reached, a save, a printed tree), each
' member keeping its own ids and its own transform. A feature of a link is a link of the source's
' feature, as CreateLinks makes it.
Imports System.Xml.Linq

Partial Public Class HostDoc

    ''' <summary>Each member's features (Signature) as they were when last brought in line, by its id.</summary>
    Private ReadOnly m_linkSeen As New Dictionary(Of Integer, String)
    Private m_linking As Boolean

    ''' <summary>
    ''' Brings every link group in line with the member changed since the last time (the first such
    ''' member; with none changed, a member seen before, else the source), as a loaded or new link
    ''' takes the features of its source.
    ''' </summary>
    Public Sub SyncLinks()
        If m_linking Then Return
        m_linking = True
        Try
            For Each key In m_byId.Values.Where(Function(e) e.LinkSource <> 0).Select(Function(e) e.LinkSource).Distinct().ToList()
                Dim members As List(Of HostShape) = m_byId.Values.Where(Function(e) e.Id = key OrElse e.LinkSource = key).OrderBy(Function(e) e.Id <> key).ToList()
                Dim sigs As List(Of String) = members.Select(Function(m) Signature(m)).ToList()
                Dim master As Integer = Enumerable.Range(0, members.Count).Where(Function(i) m_linkSeen.ContainsKey(members(i).Id) AndAlso m_linkSeen(members(i).Id) <> sigs(i)).DefaultIfEmpty(-1).First()
                If master < 0 Then master = Math.Max(0, members.FindIndex(Function(m) m_linkSeen.ContainsKey(m.Id)))
                For i As Integer = 0 To members.Count - 1
                    If sigs(i) <> sigs(master) Then
                        Mirror(members(master), members(i))
                        sigs(i) = Signature(members(i))
                    End If
                    m_linkSeen(members(i).Id) = sigs(i)
                Next
            Next
        Finally
            m_linking = False
        End Try
    End Sub

    ''' <summary>The features of a member: each descendant's data, with where it stands under the member.</summary>
    Private Function Signature(m As HostShape) As String
        Dim all As List(Of HostShape) = m.Descendants(False).ToList()
        Return String.Join(vbLf, all.Select(Function(d) all.IndexOf(d.Parent) & " " & Data(d)))
    End Function

    ''' <summary>An element's own data as the members compare it: a link by its source, the source by itself.</summary>
    Private Function Data(d As HostShape) As String
        Dim x As New XElement("element", New XAttribute("kind", d.Kind), New XAttribute("name", d.Name), New XAttribute("type", d.ShapeType))
        SceneFile.WriteData(d, x)
        x.SetAttributeValue("linkOf", If(d.LinkSource <> 0, d.LinkSource, d.Id))
        Return x.ToString(SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' Gives dst the children of src, place by place: a child of another kind goes, a missing one is
    ''' made, one whose data differ takes src's (its extension objects kept where src has them too).
    ''' </summary>
    Private Sub Mirror(src As HostShape, dst As HostShape)
        Dim i As Integer = 0
        While i < dst.Children.Count
            If i < src.Children.Count AndAlso dst.Children(i).Kind = src.Children(i).Kind Then i += 1 Else dst.Children(i).Delete()
        End While
        For Each s In src.Children.Skip(dst.Children.Count).ToList()
            dst.AddChild(s.Kind, s.Name, s.ShapeType)
        Next
        For i = 0 To src.Children.Count - 1
            Dim s As HostShape = src.Children(i), d As HostShape = dst.Children(i)
            If Data(s) <> Data(d) Then
                Dim r As Integer = If(s.LinkSource <> 0, s.LinkSource, s.Id)
                Dim x As New XElement("element")
                SceneFile.WriteData(s, x)
                x.Elements("extension").Where(Function(e) d.Extensions.ContainsKey(e.Attribute("progId").Value)).Remove()
                For Each k In d.Extensions.Keys.Where(Function(p) Not s.Extensions.ContainsKey(p)).ToList()
                    d.Extensions.Remove(k)
                Next
                d.Name = s.Name : d.ShapeType = s.ShapeType
                d.Comps.Clear() : d.AttributeSets.Clear() : d.CustomProps.Clear() : d.Params.Clear() : d.Connectors.Clear() : d.Edges.Clear() : d.Faces.Clear()
                SceneFile.ReadData(x, d)
                d.LinkSource = If(r = d.Id, 0, r)
            End If
            Mirror(s, d)
        Next
    End Sub

End Class

Partial Public Class HostShape

    ''' <summary>The children as the add-ins read them: the link groups brought in line first.</summary>
    Public ReadOnly Property Features As List(Of HostShape)
        Get
            Doc.SyncLinks()
            Return Children
        End Get
    End Property

End Class
