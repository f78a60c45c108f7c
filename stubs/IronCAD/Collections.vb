' Part of the IronCAD stand-in (see Program.vb): the 1-based collections of the old automation API
' (Count, Item(i), Add, Remove, For Each).
Public Class HostList
    Implements IEnumerable

    Protected ReadOnly m_items As List(Of Object)

    Public Sub New(Optional items As IEnumerable = Nothing)
        m_items = New List(Of Object)
        If items IsNot Nothing Then
            For Each o In items
                m_items.Add(o)
            Next
        End If
    End Sub

    Public Overridable ReadOnly Property Count As Integer
        Get
            Return m_items.Count
        End Get
    End Property

    ''' <summary>Item by 1-based index or by name; Nothing when there is none.</summary>
    Default Public Overridable ReadOnly Property Item(index As Object) As Object
        Get
            If TypeOf index Is String AndAlso Not IsNumeric(index) Then
                For Each o In m_items
                    If String.Equals(CallName(o), CStr(index), StringComparison.OrdinalIgnoreCase) Then Return o
                Next
                Return Nothing
            End If
            Dim i As Integer = CInt(index)
            If i < 1 OrElse i > m_items.Count Then Return Nothing
            Return m_items(i - 1)
        End Get
    End Property

    Protected Shared Function CallName(o As Object) As String
        Dim s As HostShape = TryCast(o, HostShape)
        If s IsNot Nothing Then Return s.Name
        Return Nothing
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_items.ToList().GetEnumerator()
    End Function

    Public Function ToArray() As Object()
        Return m_items.ToArray()
    End Function
End Class

''' <summary>The shapes under a shape or component: Add creates a child shape.</summary>
Public Class HostShapeList
    Inherits HostList

    Private ReadOnly m_owner As HostShape
    Private ReadOnly m_type As Integer

    Public Sub New(owner As HostShape, shapeType As Integer)
        MyBase.New(owner.Features)
        m_owner = owner
        m_type = shapeType
    End Sub

    ''' <summary>Creates a child shape of the list's type (or of the given one) under the owner.</summary>
    Public Function Add(Optional shapeType As Object = Nothing, Optional name As Object = Nothing) As HostShape
        Dim t As Integer = If(shapeType Is Nothing OrElse Not IsNumeric(shapeType), m_type, CInt(shapeType))
        Dim s As HostShape = m_owner.AddChild(Ids.KindOfShapeType(t), If(name Is Nothing, "", CStr(name)), t)
        m_items.Add(s)
        Return s
    End Function

    Public Sub Remove(item As Object)
        Dim s As HostShape = TryCast(item, HostShape)
        If s Is Nothing AndAlso IsNumeric(item) Then s = TryCast(Me.Item(CInt(item)), HostShape)
        If s IsNot Nothing Then
            s.Delete()
            m_items.Remove(s)
        End If
    End Sub
End Class

''' <summary>The components of one type on a shape: Add creates one; Item past the end creates it.</summary>
Public Class HostComponentList
    Inherits HostList

    Private ReadOnly m_owner As HostShape
    Private ReadOnly m_type As Integer

    Public Sub New(owner As HostShape, compType As Integer)
        MyBase.New(owner.ComponentsOf(compType))
        m_owner = owner
        m_type = compType
    End Sub

    ''' <summary>A shape always has the components the add-ins ask for: a missing one is made.</summary>
    Default Public Overrides ReadOnly Property Item(index As Object) As Object
        Get
            Dim i As Integer = CInt(index)
            While i > m_items.Count AndAlso m_type >= 0
                m_items.Add(m_owner.AddComponent(m_type))
            End While
            Return MyBase.Item(index)
        End Get
    End Property

    Public Function Add(ParamArray args() As Object) As HostComponent
        Dim c As HostComponent = m_owner.AddComponent(If(m_type < 0 AndAlso args.Length > 0 AndAlso IsNumeric(args(0)), CInt(args(0)), m_type))
        m_items.Add(c)
        Return c
    End Function

    Public Sub Remove(item As Object)
        Dim c As HostComponent = TryCast(item, HostComponent)
        If c Is Nothing AndAlso IsNumeric(item) Then
            Dim i As Integer = CInt(item)
            If i >= 1 AndAlso i <= m_items.Count Then c = CType(m_items(i - 1), HostComponent)
        End If
        If c IsNot Nothing Then
            m_owner.RemoveComponent(c)
            m_items.Remove(c)
        End If
    End Sub
End Class
