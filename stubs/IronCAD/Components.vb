' Part of the IronCAD stand-in (see Program.vb): a component of a shape in the old automation API.
' One class plays every component type: it holds variables (Variable(id[, index])), the shapes under
' its owner (Shapes), a profile (Profile), the curves of a path or line component (SetStartPoint,
' AddLineTo, ...: given in page units, kept in metres), and passes parameter-set calls on to its owner.
Public Class HostComponent

    Public Property Owner As HostShape
    Public Property [Type] As Integer
    ''' <summary>Variables by "id" or "id:index", in the order they were first used.</summary>
    Public ReadOnly Vars As New List(Of HostVariable)
    ''' <summary>Curves of a path: each call recorded as its name and arguments.</summary>
    Public ReadOnly Curves As New List(Of HostCurve)
    Private m_profile As HostShape
    Private m_construction As Object = 0

    Public Sub New(owner As HostShape, compType As Integer)
        Me.Owner = owner
        Me.Type = compType
    End Sub

    Public Function FindVariable(id As Integer, Optional index As Integer = 0) As HostVariable
        For Each v In Vars
            If v.Id = id AndAlso v.Index = index Then Return v
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The variable id (index for variable components); made when first used. Assigning to it
    ''' (Variable(id) = value) sets its value.
    ''' </summary>
    Public Property Variable(id As Object, Optional index As Object = 0) As Object
        Get
            Dim i As Integer = CInt(id), k As Integer = If(index Is Nothing, 0, CInt(index))
            Dim v As HostVariable = FindVariable(i, k)
            If v Is Nothing Then
                v = New HostVariable With {.Id = i, .Index = k, .LengthOf = If(Ids.IsLength(Type, i, k), Owner, Nothing)}
                Vars.Add(v)
            End If
            Return v
        End Get
        Set(value As Object)
            CType(Variable(id, index), HostVariable).Value = value
        End Set
    End Property

    Public Function GetDouble(id As Integer, Optional def As Double = 0) As Double
        Dim v As HostVariable = FindVariable(id)
        If v Is Nothing OrElse v.Value Is Nothing Then Return def
        Return v.AsDouble
    End Function

    ''' <summary>Sets a value as the model keeps it (a length in metres).</summary>
    Public Sub SetValue(id As Integer, value As Object)
        CType(Variable(id), HostVariable).ModelValue = value
    End Sub

    Public ReadOnly Property Application As HostApp
        Get
            Return Owner.Application
        End Get
    End Property

    Public ReadOnly Property Page As HostDoc
        Get
            Return Owner.Page
        End Get
    End Property

    ''' <summary>The shapes under the owner; Add creates one of the given type.</summary>
    Public ReadOnly Property Shapes(Optional shapeType As Object = Nothing) As HostShapeList
        Get
            Return New HostShapeList(Owner, If(shapeType Is Nothing OrElse Not IsNumeric(shapeType), -1, CInt(shapeType)))
        End Get
    End Property

    ''' <summary>The profile (sketch) of a profile component, made when first asked for.</summary>
    Public Property Profile As HostShape
        Get
            If m_profile Is Nothing Then
                m_profile = New HostShape(Owner.Doc, "profile", "Profile", -1) With {.Parent = Owner, .HolderComponent = Me}
            End If
            Return m_profile
        End Get
        Set(value As HostShape)
            m_profile = value
        End Set
    End Property

    Public ReadOnly Property HasProfile As Boolean
        Get
            Return m_profile IsNot Nothing
        End Get
    End Property

    Public Property Construction As Object
        Get
            Return m_construction
        End Get
        Set(value As Object)
            m_construction = value
        End Set
    End Property

    Public ReadOnly Property NumberOfCurves As Integer
        Get
            Return Curves.Count
        End Get
    End Property

    Public Sub Record(name As String, ParamArray args() As Object)
        Curves.Add(New HostCurve With {.Kind = name, .Args = args.Select(Function(a) Convert.ToDouble(a)).ToArray()})
    End Sub

    ''' <summary>A length the add-in gives in page units, as the curves keep it (metres).</summary>
    Private Function M(pageValue As Double) As Double
        Return Owner.Doc.ToMetres(pageValue)
    End Function

    Public Sub SetStartPoint(x As Double, y As Double, Optional z As Object = Nothing)
        Record("start", M(x), M(y))
    End Sub

    Public Sub AddLineTo(x As Double, y As Double, Optional z As Object = Nothing)
        Record("line", M(x), M(y))
    End Sub

    Public Sub AddArcTo(x As Double, y As Double, Optional bulge As Double = 0)
        Record("arc", M(x), M(y), bulge)
    End Sub

    Public Sub AddFilletAt(vertex As Double, radius As Double)
        Record("fillet", vertex, M(radius))
    End Sub

    Public Sub AddEllipse(x As Double, y As Double, r1 As Double, Optional r2 As Object = Nothing, Optional angle As Object = Nothing)
        If r2 Is Nothing Then
            Record("circle", M(x), M(y), M(r1))
        Else
            Record("ellipse", M(x), M(y), M(r1), M(CDbl(r2)), If(angle Is Nothing, 0, CDbl(angle)))
        End If
    End Sub

    Public Sub SetMatchPoint(a As Double, b As Double)
        Record("match", a, b)
    End Sub

    ''' <summary>
    ''' Moves a sketch's curves to its point variables (Variable(1, i) x, Variable(2, i) y of point i,
    ''' page units): the points are the vertices in order, a filleted one (AddFilletAt's vertex,
    ''' counted from 1) twice, as the fillet's two ends.
    ''' </summary>
    Public Sub ApplyPoints()
        Dim pts As New List(Of HostCurve)
        For Each cv In Curves
            If cv.Kind = "start" OrElse cv.Kind = "line" OrElse cv.Kind = "arc" Then pts.Add(cv)
            If cv.Kind = "fillet" AndAlso cv.Args(0) >= 1 AndAlso cv.Args(0) <= pts.Count Then pts.Insert(CInt(cv.Args(0)), pts(CInt(cv.Args(0)) - 1))
        Next
        For Each v In Vars
            If (v.Id = 1 OrElse v.Id = 2) AndAlso v.Index < pts.Count AndAlso IsNumeric(v.Value) Then pts(v.Index).Args(v.Id - 1) = M(CDbl(v.Value))
        Next
    End Sub

    ''' <summary>The surface finish of the owner shape.</summary>
    Public ReadOnly Property SurfaceFinish As HostFinish
        Get
            Return Owner.Finish
        End Get
    End Property

    ''' <summary>Inserts a copy of the shape into the owner and returns it (the source stays).</summary>
    Public Function InsertShape(shape As Object, ParamArray more() As Object) As HostShape
        Dim s As HostShape = TryCast(shape, HostShape)
        If s Is Nothing Then Return Nothing
        Return s.CloneTo(Owner, False)
    End Function

    ''' <summary>Inserts a section (a loft's cross-section sketch, n its place) into the owner and returns it.</summary>
    Public Function InsertSection(n As Object) As HostShape
        Record("section", CDbl(n))
        Return Owner.AddChild(Ids.KindOfShapeType(2), "Section " & CStr(n), 2)
    End Function

    Public Sub Update(Optional flag As Object = Nothing)
        Owner.Update(flag)
    End Sub

    ''' <summary>The owner's sheet thickness in page units.</summary>
    Public Property SheetThickness As Double
        Get
            Return Owner.Doc.ToPage(Owner.SheetThickness)
        End Get
        Set(value As Double)
            Owner.SheetThickness = Owner.Doc.ToMetres(value)
        End Set
    End Property

    ' Parameter sets: passed on to the owner shape.
    Public ReadOnly Property NumberOfParameters As Integer
        Get
            Return Owner.NumberOfParameters
        End Get
    End Property

    Public Function GetParameterAt(i As Integer) As Integer
        Return Owner.GetParameterAt(i)
    End Function

    Public Property ParameterName(handle As Integer) As String
        Get
            Return Owner.ParameterName(handle)
        End Get
        Set(value As String)
            Owner.ParameterName(handle) = value
        End Set
    End Property

    Public Property ParameterValue(handle As Integer) As Object
        Get
            Return Owner.ParameterValue(handle)
        End Get
        Set(value As Object)
            Owner.ParameterValue(handle) = value
        End Set
    End Property

    Public Property ParameterExpression(handle As Integer) As String
        Get
            Return Owner.ParameterExpression(handle)
        End Get
        Set(value As String)
            Owner.ParameterExpression(handle) = value
        End Set
    End Property

    Public Property ParameterNotes(handle As Integer) As String
        Get
            Return Owner.ParameterNotes(handle)
        End Get
        Set(value As String)
            Owner.ParameterNotes(handle) = value
        End Set
    End Property

    Public Property ParameterType(handle As Integer) As Integer
        Get
            Return Owner.ParameterType(handle)
        End Get
        Set(value As Integer)
            Owner.ParameterType(handle) = value
        End Set
    End Property

    Public Function CreateNewParameter(paramType As Object, name As String, Optional value As Object = Nothing) As Integer
        Return Owner.CreateNewParameter(paramType, name, value)
    End Function

    Public Sub DeleteParameter(handle As Integer)
        Owner.DeleteParameter(handle)
    End Sub
End Class

''' <summary>One recorded curve call of a path: its kind and arguments.</summary>
Public Class HostCurve
    Public Property Kind As String
    Public Property Args As Double()
End Class

''' <summary>The surface finish of a shape: colour, transparency, texture and its projection.</summary>
Partial Public Class HostFinish
    Public Property SurfaceColor As Integer = &HC0C0C0
    Public Property Transparency As Double
    Public Property TextureFile As String = ""
    Public Property Color As Integer
        Get
            Return SurfaceColor
        End Get
        Set(value As Integer)
            SurfaceColor = value
        End Set
    End Property

    Public Property ProjectionType(Optional i As Integer = 1) As Object
        Get
            Return Projection("type", i)
        End Get
        Set(value As Object)
            SetProjection("type", i, value)
        End Set
    End Property

    Public Property ProjectionWidth(Optional i As Integer = 1) As Object
        Get
            Return Projection("width", i)
        End Get
        Set(value As Object)
            SetProjection("width", i, value)
        End Set
    End Property

    Public Property ProjectionHeight(Optional i As Integer = 1) As Object
        Get
            Return Projection("height", i)
        End Get
        Set(value As Object)
            SetProjection("height", i, value)
        End Set
    End Property

    Public ReadOnly Texture As New Dictionary(Of String, Object)

    Private Function Projection(key As String, i As Integer) As Object
        Dim v As Object = Nothing
        Texture.TryGetValue(key & i, v)
        Return v
    End Function

    Private Sub SetProjection(key As String, i As Integer, value As Object)
        Texture(key & i) = value
    End Sub

    Public Sub CreateTexture(file As String)
        TextureFile = file
    End Sub

    Public Sub RemoveTexture()
        TextureFile = ""
        Texture.Clear()
    End Sub
End Class
