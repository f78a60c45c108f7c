' Part of the IronCAD stand-in (see Program.vb): the members of a shape and tree shape that the
' add-ins call late-bound through the old automation API (shape.Components(t).Item(i).Variable(id),
' page, ChildShapes, tsid, ...).
Partial Public Class HostShape

    Public ReadOnly Property Application As HostApp
        Get
            Return Doc.App
        End Get
    End Property

    Public ReadOnly Property Page As HostDoc
        Get
            Return Doc
        End Get
    End Property

    ''' <summary>The components of a type (all of them without a type).</summary>
    Public Function Components(Optional compType As Object = Nothing) As HostComponentList
        Return New HostComponentList(Me, If(compType Is Nothing, -1, CInt(compType)))
    End Function

    Public ReadOnly Property Shapes(Optional shapeType As Object = Nothing) As HostShapeList
        Get
            Return New HostShapeList(Me, If(shapeType Is Nothing OrElse Not IsNumeric(shapeType), -1, CInt(shapeType)))
        End Get
    End Property

    Public ReadOnly Property ChildShapes As HostShapeList
        Get
            Return New HostShapeList(Me, -1)
        End Get
    End Property

    Public ReadOnly Property InstanceShape As HostShape
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property TreeShape As HostShape
        Get
            Return Me
        End Get
    End Property

    Public Property [Type] As Integer
        Get
            Return ShapeType
        End Get
        Set(value As Integer)
            ShapeType = value
        End Set
    End Property

    ''' <summary>0 for the scene's top shape, the element id for the others.</summary>
    Public ReadOnly Property SystemID As Integer
        Get
            Return If(IsRoot, 0, Id)
        End Get
    End Property

    Public ReadOnly Property tsid As Integer
        Get
            Return Id
        End Get
    End Property

    Public ReadOnly Property PersID As Integer
        Get
            Return Id
        End Get
    End Property

    Public Property SystemName As String
        Get
            Return Name
        End Get
        Set(value As String)
            Name = value
        End Set
    End Property

    ''' <summary>The shapes linked with this one (its linked copies and their source).</summary>
    Public ReadOnly Property Links(Optional all As Object = Nothing) As HostList
        Get
            Return New HostList(LinkedElements())
        End Get
    End Property

    Public Function GetParent() As HostShape
        Return Parent
    End Function

    ''' <summary>
    ''' Regenerates the shape (counted; the add-in's own Update is the host's regenerate): the
    ''' sketches of its profiles follow their point variables.
    ''' </summary>
    Public Sub Update(Optional flag As Object = Nothing)
        UpdateCount += 1
        For Each c In Comps.Where(Function(x) x.HasProfile)
            c.Profile.Comps.ForEach(Sub(s) s.ApplyPoints())
        Next
    End Sub

    Public Sub Regenerate()
        UpdateCount += 1
    End Sub

    ''' <summary>Fits the sizebox around the children when they have boxes.</summary>
    Public Sub ResetSizeBox()
        If Children.Count = 0 Then Return
        Dim b() As Double = Nothing
        For Each c In Children
            Dim cb() As Double = c.BoundingBox()
            If cb Is Nothing Then Continue For
            If b Is Nothing Then b = cb Else b = {Math.Min(b(0), cb(0)), Math.Min(b(1), cb(1)), Math.Min(b(2), cb(2)), Math.Max(b(3), cb(3)), Math.Max(b(4), cb(4)), Math.Max(b(5), cb(5))}
        Next
        If b IsNot Nothing Then Size = {b(3) - b(0), b(4) - b(1), b(5) - b(2)}
    End Sub

    ''' <summary>Moves the shape by dx, dy, dz in page units; the scene regenerates after the move.</summary>
    Public Sub Shift(dx As Double, dy As Double, dz As Double, Optional local As Object = Nothing)
        MoveBy({Doc.ToMetres(dx), Doc.ToMetres(dy), Doc.ToMetres(dz)})
        Doc.Update()
    End Sub

    ''' <summary>Moves the shape by d (metres).</summary>
    Public Sub MoveBy(d() As Double)
        Dim c As HostComponent = Component(CompPosition)
        c.SetValue(VarPosX, c.GetDouble(VarPosX) + d(0))
        c.SetValue(VarPosY, c.GetDouble(VarPosY) + d(1))
        c.SetValue(VarPosZ, c.GetDouble(VarPosZ) + d(2))
    End Sub

    ''' <summary>
    ''' Rotates the shape about its own X, Y or Z axis by an angle in radians; the axis is given by
    ''' a position variable id (1 to 3 for the translations, 4 to 6 for the rotations).
    ''' </summary>
    Public Sub Rotate(axis As Object, angleRad As Double)
        Dim k As Integer = (CInt(axis) - 1) Mod 3
        Dim a() As Double = {0, 0, 0}
        a(Math.Max(0, k)) = 1
        PositionMatrix = MathUtil.Multiply(MathUtil.FromAxisAngle(a(0), a(1), a(2), angleRad * 180 / Math.PI, 0, 0, 0), PositionMatrix)
    End Sub

    ''' <summary>The local Z axis in global coordinates.</summary>
    Public Sub GetNormal(ByRef x As Double, ByRef y As Double, ByRef z As Double)
        Dim n() As Double = MathUtil.Normalize(MathUtil.TransformVector(GlobalMatrix, New Double() {0, 0, 1}))
        x = n(0) : y = n(1) : z = n(2)
    End Sub

    Private ReadOnly m_flip As New Dictionary(Of Integer, Boolean)

    Public Property Flip(Optional axis As Integer = 1) As Boolean
        Get
            Return m_flip.ContainsKey(axis) AndAlso m_flip(axis)
        End Get
        Set(value As Boolean)
            m_flip(axis) = value
        End Set
    End Property

    Public Property Mirror(Optional axis As Integer = 1) As Boolean
        Get
            Return Flip(axis + 100)
        End Get
        Set(value As Boolean)
            Flip(axis + 100) = value
        End Set
    End Property

    Public Function LookupTreeShape(id As Object) As HostShape
        Return Doc.FindById(CInt(id))
    End Function

    ''' <summary>Sizebox to parent: the position transform (16 doubles, the translation in page units).</summary>
    Public ReadOnly Property SizeboxToParentTransform As Double()
        Get
            Dim m() As Double = PositionMatrix
            For i As Integer = 12 To 14
                m(i) = Doc.ToPage(m(i))
            Next
            Return m
        End Get
    End Property

    Public ReadOnly Property SurfaceFinish As HostFinish
        Get
            Return Finish
        End Get
    End Property

    Public Property SurfaceColor As Integer
        Get
            Return Finish.SurfaceColor
        End Get
        Set(value As Integer)
            Finish.SurfaceColor = value
        End Set
    End Property

    Public Property Transparency As Double
        Get
            Return Finish.Transparency
        End Get
        Set(value As Double)
            Finish.Transparency = value
        End Set
    End Property

    Public Property TextureFile As String
        Get
            Return Finish.TextureFile
        End Get
        Set(value As String)
            Finish.TextureFile = value
        End Set
    End Property

    Public Property ProjectionType(Optional i As Integer = 1) As Object
        Get
            Return Finish.ProjectionType(i)
        End Get
        Set(value As Object)
            Finish.ProjectionType(i) = value
        End Set
    End Property

    Public Property ProjectionWidth(Optional i As Integer = 1) As Object
        Get
            Return Finish.ProjectionWidth(i)
        End Get
        Set(value As Object)
            Finish.ProjectionWidth(i) = value
        End Set
    End Property

    Public Property ProjectionHeight(Optional i As Integer = 1) As Object
        Get
            Return Finish.ProjectionHeight(i)
        End Get
        Set(value As Object)
            Finish.ProjectionHeight(i) = value
        End Set
    End Property

    Public Property HorizontalRatio As Object
        Get
            Return If(Finish.Texture.ContainsKey("hratio"), Finish.Texture("hratio"), Nothing)
        End Get
        Set(value As Object)
            Finish.Texture("hratio") = value
        End Set
    End Property

    Public Property VerticalRatio As Object
        Get
            Return If(Finish.Texture.ContainsKey("vratio"), Finish.Texture("vratio"), Nothing)
        End Get
        Set(value As Object)
            Finish.Texture("vratio") = value
        End Set
    End Property

    Public Sub SetSlideDirection(a As Double, b As Double, c As Double, d As Double)
        Finish.Texture("slide") = MathUtil.FormatVec({a, b, c, d})
    End Sub

    Public Sub SetUpDirection(a As Double, b As Double, c As Double, Optional d As Object = Nothing)
        Finish.Texture("up") = MathUtil.FormatVec({a, b, c})
    End Sub

    Public Sub RemoveSurFinishFromShapeByCurveID(id As Object)
        Finish.Texture.Remove("curve" & CStr(id))
    End Sub

    ''' <summary>The profile of the shape's first profile component holding one.</summary>
    Public ReadOnly Property Profile As HostShape
        Get
            Dim c As HostComponent = Comps.FirstOrDefault(Function(x) x.HasProfile)
            If c Is Nothing Then c = Component(-2)
            Return c.Profile
        End Get
    End Property

    ''' <summary>A copy of the shape beside it.</summary>
    Public Function Copy(Optional linked As Object = Nothing) As HostShape
        Return CloneTo(If(Parent, Me), False)
    End Function

    Public ReadOnly Property AnalysisData As HostAnalysis
        Get
            Return New HostAnalysis(Me, True)
        End Get
    End Property

    ' Parameter sets of the old API: handles are the parameters' own numbers.
    Public ReadOnly Property NumberOfParameters As Integer
        Get
            Return Params.Count
        End Get
    End Property

    Public Function GetParameterAt(i As Integer) As Integer
        If i < 1 OrElse i > Params.Count Then Return 0
        Return Params(i - 1).Handle
    End Function

    Public Property ParameterName(handle As Integer) As String
        Get
            Return FindParam(handle)?.Name
        End Get
        Set(value As String)
            FindParam(handle).Name = value
        End Set
    End Property

    ''' <summary>
    ''' A length parameter's value in page units (the model keeps metres); others as set. One whose
    ''' expression is sizebox\length, width or height takes that dimension of the shape's sizebox.
    ''' </summary>
    Public Property ParameterValue(handle As Integer) As Object
        Get
            Dim p As HostParam = FindParam(handle)
            If p Is Nothing Then Return Nothing
            Dim k As Integer = Array.IndexOf({"sizebox\length", "sizebox\width", "sizebox\height"}, If(p.Expression, "").Trim().ToLowerInvariant())
            If k >= 0 Then p.Value = If(p.ParamType = Ids.ParamLength, Size(k), Doc.ToPage(Size(k)))
            Return If(IsLengthValue(p.ParamType, p.Value), Doc.ToPage(CDbl(p.Value)), p.Value)
        End Get
        Set(value As Object)
            Dim p As HostParam = FindParam(handle)
            p.Value = If(IsLengthValue(p.ParamType, value), Doc.ToMetres(CDbl(value)), value)
        End Set
    End Property

    Private Shared Function IsLengthValue(paramType As Integer, v As Object) As Boolean
        Return paramType = Ids.ParamLength AndAlso v IsNot Nothing AndAlso Not TypeOf v Is Boolean AndAlso IsNumeric(v)
    End Function

    Public Property ParameterExpression(handle As Integer) As String
        Get
            Return FindParam(handle)?.Expression
        End Get
        Set(value As String)
            FindParam(handle).Expression = value
        End Set
    End Property

    Public Property ParameterNotes(handle As Integer) As String
        Get
            Return FindParam(handle)?.Notes
        End Get
        Set(value As String)
            FindParam(handle).Notes = value
        End Set
    End Property

    Public Property ParameterType(handle As Integer) As Integer
        Get
            Dim p As HostParam = FindParam(handle)
            Return If(p Is Nothing, 0, p.ParamType)
        End Get
        Set(value As Integer)
            FindParam(handle).ParamType = value
        End Set
    End Property

    Public Function CreateNewParameter(paramType As Object, name As String, Optional value As Object = Nothing) As Integer
        Return AddParam(name, If(IsLengthValue(CInt(paramType), value), Doc.ToMetres(CDbl(value)), value), CInt(paramType)).Handle
    End Function

    Public Sub DeleteParameter(handle As Integer)
        Params.RemoveAll(Function(p) p.Handle = handle)
    End Sub

End Class

''' <summary>Mass analysis of a shape: the centre of gravity is the centre of its box (in page units for the old API).</summary>
Public Class HostAnalysis
    Private ReadOnly m_box() As Double

    Public Sub New(s As HostShape, Optional inPageUnits As Boolean = False)
        m_box = If(s.BoundingBox(), New Double() {0, 0, 0, 0, 0, 0})
        If inPageUnits Then m_box = m_box.Select(Function(v) s.Doc.ToPage(v)).ToArray()
    End Sub

    Public ReadOnly Property CenterOfGravityX As Double
        Get
            Return (m_box(0) + m_box(3)) / 2
        End Get
    End Property

    Public ReadOnly Property CenterOfGravityY As Double
        Get
            Return (m_box(1) + m_box(4)) / 2
        End Get
    End Property

    Public ReadOnly Property CenterOfGravityZ As Double
        Get
            Return (m_box(2) + m_box(5)) / 2
        End Get
    End Property
End Class
