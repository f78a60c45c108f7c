' Part of the IronCAD stand-in (see Program.vb): the drag-and-drop hook a catalogue add-in receives
' (OnDragDropXxx(hook), DropHook(shape, hook)) and the element it was dropped on. Points, normals
' and directions of the hit element are in the coordinates of the hit part; HitPoint/HitNormal(level)
' are in the coordinates of the parent of ShapePath(level) (level 1: the scene's). The hook keeps
' metres; the hit data it gives (HitPoint*, the hit element's Point*, PickPoint*, MajorRadius) are
' in page units, GetFastenerParent's matrix in metres as the smart API's.
Public Class HostHook

    Public Property App As HostApp
    Public Property Doc As HostDoc
    ''' <summary>The element hit (Nothing when the drop fell on empty space).</summary>
    Public Property Target As HostShape
    Public Property Hit As HostHit
    ''' <summary>EyeHitElementTypes: 0 none, 1 vertex, 2 edge, 3 face.</summary>
    Public Property HitElementType As Integer
    ''' <summary>The picked point and the normal there, in the hit part's coordinates.</summary>
    Public Property PickPoint As Double() = {0, 0, 0}
    Public Property PickNormal As Double() = {0, 0, 1}
    Public Property RightButtonDown As Boolean
    Public Property AltPressed As Boolean
    Public Property ShiftPressed As Boolean

    ''' <summary>
    ''' A drop's hook, as IronCAD.exe makes it from its command line: on the element named (name
    ''' or path), on its edge or face (id or name), at a point with a normal (the part's
    ''' coordinates), with the right button; without a target the drop falls on nothing.
    ''' </summary>
    Public Shared Function Drop(doc As HostDoc, Optional target As String = Nothing, Optional edge As String = Nothing, Optional face As String = Nothing,
                                Optional point As Double() = Nothing, Optional normal As Double() = Nothing, Optional right As Boolean = False) As HostHook
        Dim o As New Dictionary(Of String, String)
        If target IsNot Nothing Then o("-on") = target
        If edge IsNot Nothing Then o("-edge") = edge
        If face IsNot Nothing Then o("-face") = face
        If point IsNot Nothing Then o("-point") = MathUtil.FormatVec(point)
        If normal IsNot Nothing Then o("-normal") = MathUtil.FormatVec(normal)
        If right Then o("-right") = "1"
        Return Program.MakeHook(doc.App.Main, doc, o)
    End Function

    Public ReadOnly Property Application As HostApp
        Get
            Return App
        End Get
    End Property

    ''' <summary>The window of the scene dropped on (the host's main window).</summary>
    Public ReadOnly Property hwnd As Integer
        Get
            Return App.hwnd
        End Get
    End Property

    Public ReadOnly Property Page As HostDoc
        Get
            Return Doc
        End Get
    End Property

    Public ReadOnly Property HitElement As HostHit
        Get
            Return Hit
        End Get
    End Property

    ''' <summary>The shapes from the top of the scene down to the part hit.</summary>
    Public ReadOnly Property ShapePath As HostList
        Get
            Dim l As New List(Of HostShape)
            Dim s As HostShape = If(Target Is Nothing, Nothing, If(Target.OwnerPart, Target))
            While s IsNot Nothing AndAlso Not s.IsRoot
                l.Insert(0, s)
                s = s.Parent
            End While
            Return New HostList(l)
        End Get
    End Property

    Private ReadOnly Property PartOfHit As HostShape
        Get
            If Target Is Nothing Then Return Nothing
            Return If(Target.OwnerPart, Target)
        End Get
    End Property

    ''' <summary>From the hit part's coordinates to those of the parent of ShapePath(level).</summary>
    Private Function ToLevel(level As Object) As Double()
        Dim part As HostShape = PartOfHit
        If part Is Nothing Then Return MathUtil.Identity()
        Dim path As HostList = ShapePath
        Dim lv As Integer = If(level Is Nothing, 1, CInt(level))
        lv = Math.Max(1, Math.Min(lv, path.Count))
        Dim top As HostShape = CType(path.Item(lv), HostShape)
        Dim m() As Double = part.GlobalMatrix
        If top.Parent IsNot Nothing Then m = MathUtil.Multiply(m, MathUtil.Invert(top.Parent.GlobalMatrix))
        Return m
    End Function

    Private Function PointAt(level As Object) As Double()
        Return MathUtil.TransformPoint(ToLevel(level), PickPoint)
    End Function

    Private Function NormalAt(level As Object) As Double()
        Return MathUtil.Normalize(MathUtil.TransformVector(ToLevel(level), PickNormal))
    End Function

    Public ReadOnly Property HitPointX(Optional level As Object = Nothing) As Double
        Get
            Return Doc.ToPage(PointAt(level)(0))
        End Get
    End Property

    Public ReadOnly Property HitPointY(Optional level As Object = Nothing) As Double
        Get
            Return Doc.ToPage(PointAt(level)(1))
        End Get
    End Property

    Public ReadOnly Property HitPointZ(Optional level As Object = Nothing) As Double
        Get
            Return Doc.ToPage(PointAt(level)(2))
        End Get
    End Property

    Public ReadOnly Property HitNormalX(Optional level As Object = Nothing) As Double
        Get
            Return NormalAt(level)(0)
        End Get
    End Property

    Public ReadOnly Property HitNormalY(Optional level As Object = Nothing) As Double
        Get
            Return NormalAt(level)(1)
        End Get
    End Property

    Public ReadOnly Property HitNormalZ(Optional level As Object = Nothing) As Double
        Get
            Return NormalAt(level)(2)
        End Get
    End Property

    ''' <summary>
    ''' The shape a fastener dropped here goes into: the parent of the part hit (the scene's top
    ''' shape for a drop on nothing). mtx gets the part's transform to that parent, 16 doubles row
    ''' by row, the translation (elements 12 to 14) in metres.
    ''' </summary>
    Public Function GetFastenerParent(ByRef mtx As Object) As HostShape
        Dim part As HostShape = PartOfHit
        Dim m() As Double = If(part Is Nothing, MathUtil.Identity(), part.PositionMatrix)
        Dim arr As Array = TryCast(mtx, Array)
        If arr Is Nothing OrElse arr.Length < 16 Then
            Dim d(15) As Double
            mtx = d
            arr = d
        End If
        For i As Integer = 0 To 15
            arr.SetValue(m(i), i)
        Next
        If part Is Nothing OrElse part.Parent Is Nothing Then Return Doc.Root
        Return part.Parent
    End Function
End Class

''' <summary>The element a drop hit: the part, and the edge or face with its geometry.</summary>
Public Class HostHit
    Public Property Hook As HostHook
    Public Property Element As HostShape
    Public Property Entity As HostEntity
    ''' <summary>An EyeGeometryTypes value.</summary>
    Public Property GeometryType As Integer
    ''' <summary>The radius of the circle or cylinder hit, in metres (MajorRadius gives it in page units).</summary>
    Public Property Radius As Double

    Public ReadOnly Property MajorRadius As Double
        Get
            Return Hook.Doc.ToPage(Radius)
        End Get
    End Property

    ''' <summary>The part hit (both arguments give the part that owns the element).</summary>
    Public ReadOnly Property Part(Optional topLevel As Object = Nothing) As HostShape
        Get
            Return If(Element.OwnerPart, Element)
        End Get
    End Property

    Public ReadOnly Property Id As Integer
        Get
            Return If(Entity Is Nothing, Element.Id, Entity.Id)
        End Get
    End Property

    Public ReadOnly Property PersID As Integer
        Get
            Return Id
        End Get
    End Property

    Private ReadOnly Property Pt As Double()
        Get
            Return If(Entity Is Nothing, Hook.PickPoint, Entity.Point)
        End Get
    End Property

    Private ReadOnly Property Nm As Double()
        Get
            Return If(Entity Is Nothing, Hook.PickNormal, Entity.Normal)
        End Get
    End Property

    ''' <summary>A line's direction, a face's normal.</summary>
    Private ReadOnly Property Dir As Double()
        Get
            If Entity IsNot Nothing AndAlso Entity.Geometry = "line" Then
                Return MathUtil.Normalize({Entity.End(0) - Entity.Point(0), Entity.End(1) - Entity.Point(1), Entity.End(2) - Entity.Point(2)})
            End If
            Return Nm
        End Get
    End Property

    Public ReadOnly Property PointX As Double
        Get
            Return Hook.Doc.ToPage(Pt(0))
        End Get
    End Property

    Public ReadOnly Property PointY As Double
        Get
            Return Hook.Doc.ToPage(Pt(1))
        End Get
    End Property

    Public ReadOnly Property PointZ As Double
        Get
            Return Hook.Doc.ToPage(Pt(2))
        End Get
    End Property

    Public ReadOnly Property PickPointX As Double
        Get
            Return Hook.Doc.ToPage(Hook.PickPoint(0))
        End Get
    End Property

    Public ReadOnly Property PickPointY As Double
        Get
            Return Hook.Doc.ToPage(Hook.PickPoint(1))
        End Get
    End Property

    Public ReadOnly Property PickPointZ As Double
        Get
            Return Hook.Doc.ToPage(Hook.PickPoint(2))
        End Get
    End Property

    Public ReadOnly Property NormalX As Double
        Get
            Return Nm(0)
        End Get
    End Property

    Public ReadOnly Property NormalY As Double
        Get
            Return Nm(1)
        End Get
    End Property

    Public ReadOnly Property NormalZ As Double
        Get
            Return Nm(2)
        End Get
    End Property

    Public ReadOnly Property DirectionX As Double
        Get
            Return Dir(0)
        End Get
    End Property

    Public ReadOnly Property DirectionY As Double
        Get
            Return Dir(1)
        End Get
    End Property

    Public ReadOnly Property DirectionZ As Double
        Get
            Return Dir(2)
        End Get
    End Property
End Class
