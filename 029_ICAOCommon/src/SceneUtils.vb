''' <summary>The shape tree of IronCAD's automation model: a shape's history, its parent, deletion.</summary>
Public Class SceneUtils
    Inherits UnitUtils

    ''' <summary>The history of a shape: its list of shapes (Shapes), which new shapes are added to.</summary>
    Public Function GetShapeHistory(ByVal objShape As Object) As Object
        If objShape Is Nothing Then Return Nothing
        Return objShape.Components(HostIds.HistoryComponentType).Item(1)
    End Function

    ''' <summary>The shape whose history holds this shape (Nothing at the top).</summary>
    Public Function GetShapeParent(ByVal objShape As Object) As Object
        If objShape Is Nothing Then Return Nothing
        Return objShape.Parent
    End Function

    ''' <summary>Removes the shape from its parent's history.</summary>
    Public Sub DeleteShape(ByVal objShape As Object)
        Dim objHistory As Object = GetShapeHistory(GetShapeParent(objShape))
        If objHistory Is Nothing Then Exit Sub
        objHistory.Shapes.Remove(objShape)
    End Sub

End Class
