' Part of the IronCAD stand-in (see Program.vb): an element of the scene tree (scene, assembly,
' part, IntelliShape or feature, profile). One object is both the old automation API's shape and
' tree shape (InstanceShape is itself, tsid and SystemID its id) and, in Shape.Api.vb, the element
' of the smart API.
Partial Public Class HostShape

    Public Property Doc As HostDoc
    Public Property Id As Integer
    Public Property Name As String
    ''' <summary>scene, assembly, part, sheetmetal, facet, wire, shape (IntelliShape), feature, profile, pattern.</summary>
    Public Property Kind As String
    ''' <summary>The shape type of the old API (an EyeShapeTypes value).</summary>
    Public Property ShapeType As Integer
    Public Property Parent As HostShape
    ''' <summary>The component that holds a profile shape (Nothing for others).</summary>
    Public Property HolderComponent As HostComponent
    Public ReadOnly Children As New List(Of HostShape)
    Public ReadOnly Comps As New List(Of HostComponent)

    Public Property Suppressed As Boolean
    Public Property Hidden As Boolean
    Public Property AuthoredState As Object = False
    Public Property AutoUpdate As Object = True
    Public Property KernelType As Object = 0
    ''' <summary>A sheet-metal part is folded unless unfolded (flat pattern).</summary>
    Public Property Folded As Boolean = True
    Public Property SheetThickness As Double
    Public Property MaterialName As String = ""
    Public Property Density As Double
    Public ReadOnly Finish As New HostFinish
    Public Property BOMPartNumber As String = ""
    Public Property BOMDescription As String = ""
    Public Property IncludedInBOM As Boolean = True
    Public Property BOMExpanded As Boolean
    Public ReadOnly AttributeSets As New List(Of HostAttributeSet)
    Public ReadOnly CustomProps As New List(Of HostProp)
    Public ReadOnly Params As New List(Of HostParam)
    Public ReadOnly Connectors As New List(Of HostConnector)
    ''' <summary>The edges and faces of the body, as the scene file gives them.</summary>
    Public ReadOnly Edges As New List(Of HostEntity)
    Public ReadOnly Faces As New List(Of HostEntity)
    ''' <summary>Id of the element this one is an internal link (copy) of; 0 for none.</summary>
    Public Property LinkSource As Integer
    Public Property ExternalFile As String = ""
    ''' <summary>Extension data objects the add-ins attached, by their key.</summary>
    Public ReadOnly Extensions As New Dictionary(Of String, Object)
    ''' <summary>How often the shape was regenerated (Update, Regenerate).</summary>
    Public Property UpdateCount As Integer

    Public Sub New(doc As HostDoc, kind As String, name As String, shapeType As Integer)
        Me.Doc = doc
        Me.Kind = kind
        Me.Name = name
        Me.ShapeType = If(shapeType < 0, Ids.ShapeTypeOfKind(kind), shapeType)
    End Sub

    ' ---- tree ----------------------------------------------------------------------------------

    ''' <summary>Creates a child element with a new id; an empty name becomes Kind and the id.</summary>
    Public Function AddChild(kind As String, name As String, Optional shapeType As Integer = -1) As HostShape
        Dim s As New HostShape(Doc, kind, name, shapeType)
        s.Id = Doc.NewId()
        If String.IsNullOrEmpty(s.Name) Then s.Name = Char.ToUpper(kind(0)) & kind.Substring(1) & s.Id
        s.Parent = Me
        Children.Add(s)
        Doc.Register(s)
        Doc.Modified = True
        Return s
    End Function

    ''' <summary>Moves the element under another parent; into another document with new ids there.</summary>
    Public Sub MoveTo(newParent As HostShape)
        If Parent IsNot Nothing Then Parent.Children.Remove(Me)
        Parent = newParent
        newParent.Children.Add(Me)
        If newParent.Doc IsNot Doc Then
            For Each s In Descendants(True)
                s.Doc.Unregister(s)
                s.Doc = newParent.Doc
                s.Id = s.Doc.NewId()
                s.Doc.Register(s)
            Next
        End If
        Doc.Modified = True
    End Sub

    ''' <summary>Removes the element and everything under it from the document.</summary>
    Public Sub Delete()
        If Parent IsNot Nothing Then Parent.Children.Remove(Me)
        For Each s In Descendants(True)
            Doc.Unregister(s)
        Next
        Doc.Modified = True
    End Sub

    Public Iterator Function Descendants(Optional includeSelf As Boolean = False) As IEnumerable(Of HostShape)
        If includeSelf Then Yield Me
        For Each c In Children.ToList()
            For Each d In c.Descendants(True)
                Yield d
            Next
        Next
    End Function

    ''' <summary>Shown: neither the element nor any element holding it is hidden (a hidden assembly hides what it holds).</summary>
    Public ReadOnly Property Shown As Boolean
        Get
            Return Not Hidden AndAlso (Parent Is Nothing OrElse Parent.Shown)
        End Get
    End Property

    Public ReadOnly Property IsRoot As Boolean
        Get
            Return Kind = "scene"
        End Get
    End Property

    ''' <summary>The part this element belongs to (itself for a part); Nothing above parts.</summary>
    Public ReadOnly Property OwnerPart As HostShape
        Get
            Dim s As HostShape = Me
            While s IsNot Nothing
                If s.IsPart Then Return s
                s = s.Parent
            End While
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property IsPart As Boolean
        Get
            Return Kind = "part" OrElse Kind = "sheetmetal" OrElse Kind = "facet" OrElse Kind = "wire"
        End Get
    End Property

    Public ReadOnly Property IsAssembly As Boolean
        Get
            Return Kind = "assembly" OrElse Kind = "scene"
        End Get
    End Property

    ''' <summary>The names from the top down to this element, joined by vbCr (the page's path form).</summary>
    Public ReadOnly Property PathName As String
        Get
            If Parent Is Nothing OrElse IsRoot Then Return Name
            If Parent.IsRoot Then Return Name
            Return Parent.PathName & vbCr & Name
        End Get
    End Property

    ' ---- components ----------------------------------------------------------------------------

    Public Function ComponentsOf(compType As Integer) As List(Of HostComponent)
        If compType < 0 Then Return Comps.ToList()
        If Ids.IsStandardComponent(compType) AndAlso FindComponent(compType) Is Nothing Then AddComponent(compType)
        Return Comps.Where(Function(c) c.Type = compType).ToList()
    End Function

    Public Function AddComponent(compType As Integer) As HostComponent
        Dim c As New HostComponent(Me, compType)
        Comps.Add(c)
        Return c
    End Function

    Public Sub RemoveComponent(c As HostComponent)
        Comps.Remove(c)
    End Sub

    ''' <summary>The first component of the type, made when missing.</summary>
    Public Function Component(compType As Integer) As HostComponent
        Dim c As HostComponent = Comps.FirstOrDefault(Function(x) x.Type = compType)
        If c Is Nothing Then c = AddComponent(compType)
        Return c
    End Function

    Public Function FindComponent(compType As Integer) As HostComponent
        Return Comps.FirstOrDefault(Function(x) x.Type = compType)
    End Function

    ' ---- transforms and sizebox ----------------------------------------------------------------

    Private Function MatrixOf(compType As Integer) As Double()
        Dim c As HostComponent = FindComponent(compType)
        If c Is Nothing Then Return MathUtil.Identity()
        Return MathUtil.FromAxisAngle(c.GetDouble(VarRotX), c.GetDouble(VarRotY), c.GetDouble(VarRotZ, 1), c.GetDouble(VarRotAngle),
                                      c.GetDouble(VarPosX), c.GetDouble(VarPosY), c.GetDouble(VarPosZ))
    End Function

    Private Sub SetMatrixOf(compType As Integer, m() As Double)
        Dim c As HostComponent = Component(compType)
        Dim ax, ay, az, a As Double
        MathUtil.ToAxisAngle(m, ax, ay, az, a)
        c.SetValue(VarPosX, m(12)) : c.SetValue(VarPosY, m(13)) : c.SetValue(VarPosZ, m(14))
        c.SetValue(VarRotX, ax) : c.SetValue(VarRotY, ay) : c.SetValue(VarRotZ, az) : c.SetValue(VarRotAngle, a)
        Doc.Modified = True
    End Sub

    ''' <summary>Local to parent: rotation about the position axis, then the position.</summary>
    Public Property PositionMatrix As Double()
        Get
            Return MatrixOf(CompPosition)
        End Get
        Set(value As Double())
            SetMatrixOf(CompPosition, value)
        End Set
    End Property

    Public Property AnchorMatrix As Double()
        Get
            Return MatrixOf(CompAnchor)
        End Get
        Set(value As Double())
            SetMatrixOf(CompAnchor, value)
        End Set
    End Property

    ''' <summary>Local to global: the position transforms of the element and all above it.</summary>
    Public ReadOnly Property GlobalMatrix As Double()
        Get
            If Parent Is Nothing Then Return PositionMatrix
            Return MathUtil.Multiply(PositionMatrix, Parent.GlobalMatrix)
        End Get
    End Property

    Public Property Size As Double()
        Get
            Dim c As HostComponent = FindComponent(CompSizebox)
            If c Is Nothing Then Return New Double() {0, 0, 0}
            Return New Double() {c.GetDouble(VarLength), c.GetDouble(VarWidth), c.GetDouble(VarHeight)}
        End Get
        Set(value As Double())
            Dim c As HostComponent = Component(CompSizebox)
            c.SetValue(VarLength, value(0)) : c.SetValue(VarWidth, value(1)) : c.SetValue(VarHeight, value(2))
        End Set
    End Property

    ''' <summary>
    ''' The box in global coordinates (min x,y,z, max x,y,z): the sizebox, centred on the anchor in
    ''' length and width and rising from it in height (a drawn shape's outline, Geometry.LocalBox),
    ''' through the global transform; an element without a sizebox takes the box around its children
    ''' (leftOut not). Nothing when there is none.
    ''' </summary>
    Public Function BoundingBox(Optional withChildren As Boolean = True, Optional leftOut As HostShape = Nothing) As Double()
        Dim sz() As Double = Size
        Dim box() As Double = Nothing
        If sz(0) > 0 OrElse sz(1) > 0 OrElse sz(2) > 0 Then
            Dim g() As Double = GlobalMatrix, lb() As Double = Geometry.LocalBox(Me)
            box = New Double() {Double.MaxValue, Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue, Double.MinValue}
            For Each dx In {lb(0), lb(3)}
                For Each dy In {lb(1), lb(4)}
                    For Each dz In {lb(2), lb(5)}
                        Dim p() As Double = MathUtil.TransformPoint(g, New Double() {dx, dy, dz})
                        For k As Integer = 0 To 2
                            box(k) = Math.Min(box(k), p(k)) : box(k + 3) = Math.Max(box(k + 3), p(k))
                        Next
                    Next
                Next
            Next
        End If
        For Each c In Children
            If c.Suppressed OrElse Not withChildren OrElse c Is leftOut Then Continue For
            Dim cb() As Double = c.BoundingBox(True, leftOut)
            If cb Is Nothing Then Continue For
            If box Is Nothing Then
                box = cb
            Else
                For k As Integer = 0 To 2
                    box(k) = Math.Min(box(k), cb(k)) : box(k + 3) = Math.Max(box(k + 3), cb(k + 3))
                Next
            End If
        Next
        Return box
    End Function

    ' ---- behaviour -----------------------------------------------------------------------------

    ''' <summary>The ProgId or {Guid} of the add-in class bound to the shape, or "".</summary>
    Public Property Behaviour As String
        Get
            Dim c As HostComponent = FindComponent(CompAddOn)
            If c Is Nothing Then Return ""
            Dim v As HostVariable = c.FindVariable(VarClassID)
            Return If(v Is Nothing OrElse v.Value Is Nothing, "", CStr(v.Value))
        End Get
        Set(value As String)
            Component(CompAddOn).SetValue(VarClassID, value)
        End Set
    End Property

    ' ---- parameters (smart API's parameter manager and the old API's parameter set) ----------

    Public Function FindParam(handle As Integer) As HostParam
        Return Params.FirstOrDefault(Function(p) p.Handle = handle)
    End Function

    Public Function AddParam(name As String, value As Object, Optional paramType As Integer = 0, Optional expression As String = "") As HostParam
        Dim p As New HostParam With {.Handle = If(Params.Count = 0, 1, Params.Max(Function(x) x.Handle) + 1), .Name = name, .Value = value, .ParamType = paramType, .Expression = If(expression, "")}
        Params.Add(p)
        Doc.Modified = True
        Return p
    End Function

    ' ---- copies --------------------------------------------------------------------------------

    ''' <summary>A deep copy with new ids under the given parent (the same parent by default).</summary>
    Public Function CloneTo(newParent As HostShape, Optional asLink As Boolean = False) As HostShape
        Dim c As HostShape = newParent.AddChild(Kind, Name, ShapeType)
        SceneFile.CopyData(Me, c)
        If asLink Then c.LinkSource = If(LinkSource <> 0, LinkSource, Id)
        For Each ch In Children
            ch.CloneTo(c, asLink)
        Next
        Return c
    End Function

End Class

''' <summary>A named value with a type: custom properties and attributes.</summary>
Public Class HostProp
    Public Property Name As String
    Public Property Value As Object
    Public Property PropType As Integer
    ''' <summary>The attribute's own set (added as a set: IZAttributeSet.Add with vbIsSet).</summary>
    Public Property SubSet As HostAttributeSet
End Class

Public Class HostAttributeSet
    Public Property Name As String
    Public ReadOnly Items As New List(Of HostProp)
End Class

Partial Public Class HostParam
    Public Property Handle As Integer
    Public Property Name As String
    Public Property Value As Object
    Public Property Expression As String = ""
    Public Property ParamType As Integer
    Public Property Notes As String = ""
End Class

Public Class HostConnector
    Public Property Id As Integer
    Public Property Name As String
    Public Property ConnectorType As Integer
    Public Property Matrix As Double() = MathUtil.Identity()
End Class

''' <summary>
''' An edge or face of a body, in the part's coordinates (metres): Geometry is line, circle, arc,
''' plane, cylinder or sphere; Point is a line's start, a circle's centre or a face's point; End a
''' line's end; Normal a circle's axis or a face's normal; Radius a circle's, cylinder's or
''' sphere's radius.
''' </summary>
Public Class HostEntity
    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property Geometry As String = ""
    Public Property Point As Double() = {0, 0, 0}
    Public Property [End] As Double() = {0, 0, 0}
    Public Property Normal As Double() = {0, 0, 1}
    Public Property Radius As Double
    ''' <summary>For an edge: the ids of the faces it bounds.</summary>
    Public Property Faces As Integer() = {}
End Class
