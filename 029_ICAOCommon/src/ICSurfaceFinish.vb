''' <summary>The surface finish (look) a shape has of its own.</summary>
Public Class ICSurfaceFinish

    Private m_objShape As Object

    Public Property Shape() As Object
        Get
            Return m_objShape
        End Get
        Set(ByVal value As Object)
            m_objShape = value
        End Set
    End Property

    ''' <summary>Removes the shape's own looks, so it shows the default finish again.</summary>
    Public Sub AssignDefaults()
        If m_objShape Is Nothing Then Exit Sub
        Dim objLooks As Object = m_objShape.Components(HostIds.LookComponentType)
        For i As Integer = objLooks.Count To 1 Step -1
            objLooks.Remove(i)
        Next
    End Sub

End Class
