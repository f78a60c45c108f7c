''' <summary>
''' A shape of IronCAD's automation model seen through its components: its position and anchor
''' as matrices, its sizebox, its history and its other components.
''' </summary>
Public Class ICShape

    ''' <summary>What BoundingBox returns: the sizebox's corners and sizes in the shape's frame.</summary>
    Public Enum ICBoundingBoxIndices
        ICBoundingBoxMinX = 0
        ICBoundingBoxMinY = 1
        ICBoundingBoxMinZ = 2
        ICBoundingBoxMaxX = 3
        ICBoundingBoxMaxY = 4
        ICBoundingBoxMaxZ = 5
        ICBoundingBoxSizeX = 6
        ICBoundingBoxSizeY = 7
        ICBoundingBoxSizeZ = 8
    End Enum

    Private m_objShape As Object

    Public Property Shape() As Object
        Get
            Return m_objShape
        End Get
        Set(ByVal value As Object)
            m_objShape = value
        End Set
    End Property

    ''' <summary>The shape's position, read from it; SetShapePosition writes it back.</summary>
    Public ReadOnly Property Position() As ICPosition
        Get
            Dim cPos As New ICPosition
            cPos.GetPositionFromShape(m_objShape)
            cPos.Shape = m_objShape
            Return cPos
        End Get
    End Property

    ''' <summary>The shape's history (the list of the shapes it is built from).</summary>
    Public ReadOnly Property History() As Object
        Get
            Dim cScene As New SceneUtils
            Return cScene.GetShapeHistory(m_objShape)
        End Get
    End Property

    ''' <summary>The first component of a type, added first when bCreate is True and there is none.</summary>
    Public Function Component(ByVal lType As Integer, Optional ByVal bCreate As Boolean = False) As Object
        Dim objComps As Object = m_objShape.Components(lType)
        If objComps.Count > 0 Then Return objComps.Item(1)
        If bCreate Then Return objComps.Add()
        Return Nothing
    End Function

    ''' <summary>The placement of the shape in its parent (position component).</summary>
    Public ReadOnly Property PositionTransform() As ICMatrix4d
        Get
            Return HostIds.ComponentMatrix(HostIds.PositionComponent(m_objShape))
        End Get
    End Property

    ''' <summary>The anchor of the shape in its own frame (anchor component).</summary>
    Public ReadOnly Property AnchorTransform() As ICMatrix4d
        Get
            Return HostIds.ComponentMatrix(HostIds.AnchorComponent(m_objShape))
        End Get
    End Property

    ''' <summary>
    ''' The transform from the shape's own frame, the frame of its sizebox, to its parent's: the
    ''' shape's position.
    ''' </summary>
    Public Function SizeboxToParentTransform() As ICMatrix4d
        Return PositionTransform
    End Function

    ''' <summary>
    ''' A value of the sizebox in the shape's frame: length along X and width along Y centred on
    ''' the origin, height along Z from the origin up.
    ''' </summary>
    Public Function BoundingBox(ByVal eIndex As ICBoundingBoxIndices) As Double
        Dim objComp As Object = HostIds.SizeboxComponent(m_objShape)
        Dim dL As Double = HostIds.ValueOf(objComp, HostIds.BoxLength, 0)
        Dim dW As Double = HostIds.ValueOf(objComp, HostIds.BoxWidth, 0)
        Dim dH As Double = HostIds.ValueOf(objComp, HostIds.BoxHeight, 0)
        Select Case eIndex
            Case ICBoundingBoxIndices.ICBoundingBoxMinX : Return -dL / 2
            Case ICBoundingBoxIndices.ICBoundingBoxMinY : Return -dW / 2
            Case ICBoundingBoxIndices.ICBoundingBoxMinZ : Return 0
            Case ICBoundingBoxIndices.ICBoundingBoxMaxX : Return dL / 2
            Case ICBoundingBoxIndices.ICBoundingBoxMaxY : Return dW / 2
            Case ICBoundingBoxIndices.ICBoundingBoxMaxZ : Return dH
            Case ICBoundingBoxIndices.ICBoundingBoxSizeX : Return dL
            Case ICBoundingBoxIndices.ICBoundingBoxSizeY : Return dW
            Case Else : Return dH
        End Select
    End Function

End Class
