''' <summary>
''' The position of a shape in its parent: a point and a rotation (axis and angle in degrees) and
''' the mirror flag, as the shape's position component holds them. Values are read with
''' GetPositionFromShape (or ICShape.Position) and written back with SetShapePosition.
''' </summary>
Public Class ICPosition

    ''' <summary>What Zero resets.</summary>
    <Flags()>
    Public Enum ICZeroParameters
        eyeZeroPosition = 1
        eyeZeroRotation = 2
        ''' <summary>
        ''' Value 3 sets both bits, so Zero clears position and rotation together; Zero_ICS has the
        ''' same value and acts identically.
        ''' </summary>
        eZeroAll = 3
        Zero_ICS = 3
    End Enum

    ''' <summary>
    ''' Only SetShapePosition reads this field, while GetPositionFromShape reads from its own
    ''' argument and leaves it unchanged, so a caller that reads one shape can write the values to
    ''' another by setting Shape in between.
    ''' </summary>
    Private m_objShape As Object
    Private m_dPosX As Double
    Private m_dPosY As Double
    Private m_dPosZ As Double
    Private m_dRotX As Double
    Private m_dRotY As Double
    ''' <summary>
    ''' The rotation axis starts as (0, 0, 1) with angle 0, which is no turn about a non-zero Z
    ''' axis; Zero and GetPositionFromShape fall back to this same axis.
    ''' </summary>
    Private m_dRotZ As Double = 1
    Private m_dRotAngle As Double
    Private m_lMirror As Integer

    ''' <summary>The shape SetShapePosition writes to (setting it reads nothing).</summary>
    Public Property Shape() As Object
        Get
            Return m_objShape
        End Get
        Set(ByVal value As Object)
            m_objShape = value
        End Set
    End Property

    Public Property PosX() As Double
        Get
            Return m_dPosX
        End Get
        Set(ByVal value As Double)
            m_dPosX = value
        End Set
    End Property

    Public Property PosY() As Double
        Get
            Return m_dPosY
        End Get
        Set(ByVal value As Double)
            m_dPosY = value
        End Set
    End Property

    Public Property PosZ() As Double
        Get
            Return m_dPosZ
        End Get
        Set(ByVal value As Double)
            m_dPosZ = value
        End Set
    End Property

    Public Property RotX() As Double
        Get
            Return m_dRotX
        End Get
        Set(ByVal value As Double)
            m_dRotX = value
        End Set
    End Property

    Public Property RotY() As Double
        Get
            Return m_dRotY
        End Get
        Set(ByVal value As Double)
            m_dRotY = value
        End Set
    End Property

    Public Property RotZ() As Double
        Get
            Return m_dRotZ
        End Get
        Set(ByVal value As Double)
            m_dRotZ = value
        End Set
    End Property

    Public Property RotAngle() As Double
        Get
            Return m_dRotAngle
        End Get
        Set(ByVal value As Double)
            m_dRotAngle = value
        End Set
    End Property

    Public Property Mirror() As Integer
        Get
            Return m_lMirror
        End Get
        Set(ByVal value As Integer)
            m_lMirror = value
        End Set
    End Property

    ''' <summary>Resets the position, the rotation or both (the default).</summary>
    Public Sub Zero(Optional ByVal eWhat As ICZeroParameters = ICZeroParameters.eZeroAll)
        ' Each flag is tested on its own bit, so eyeZeroRotation (2) And 1 gives 0 and the
        ' position is kept.
        If (eWhat And ICZeroParameters.eyeZeroPosition) <> 0 Then
            m_dPosX = 0 : m_dPosY = 0 : m_dPosZ = 0
        End If
        If (eWhat And ICZeroParameters.eyeZeroRotation) <> 0 Then
            ' The axis is reset to the Z axis rather than to a zero vector, matching the field's
            ' initial values.
            m_dRotX = 0 : m_dRotY = 0 : m_dRotZ = 1 : m_dRotAngle = 0
            ' Mirror counts as part of the rotation: it is cleared by eyeZeroRotation and kept by
            ' eyeZeroPosition alone.
            m_lMirror = 0
        End If
    End Sub

    ''' <summary>Reads the values from the shape's position component.</summary>
    Public Sub GetPositionFromShape(ByVal objShape As Object)
        Dim objComp As Object = HostIds.PositionComponent(objShape)
        ' The third argument is 0 here and 1 only for RotZ, the same values the fields start with.
        m_dPosX = HostIds.ValueOf(objComp, HostIds.PosX, 0)
        m_dPosY = HostIds.ValueOf(objComp, HostIds.PosY, 0)
        m_dPosZ = HostIds.ValueOf(objComp, HostIds.PosZ, 0)
        m_dRotX = HostIds.ValueOf(objComp, HostIds.RotX, 0)
        m_dRotY = HostIds.ValueOf(objComp, HostIds.RotY, 0)
        m_dRotZ = HostIds.ValueOf(objComp, HostIds.RotZ, 1)
        m_dRotAngle = HostIds.ValueOf(objComp, HostIds.RotAngle, 0)
        ' CInt rounds the Double to the nearest integer, with halves going to the even one, so 0.5
        ' gives 0 and 1.5 gives 2.
        m_lMirror = CInt(HostIds.ValueOf(objComp, HostIds.Mirror, 0))
    End Sub

    ''' <summary>Writes the values to the position component of Shape.</summary>
    Public Sub SetShapePosition()
        ' The target is whatever Shape holds now, so Shape must be set before this call;
        ' ICShape.Position sets it to the shape it read from.
        Dim objComp As Object = HostIds.PositionComponent(m_objShape)
        objComp.Variable(HostIds.PosX).Value = m_dPosX
        objComp.Variable(HostIds.PosY).Value = m_dPosY
        objComp.Variable(HostIds.PosZ).Value = m_dPosZ
        objComp.Variable(HostIds.RotX).Value = m_dRotX
        objComp.Variable(HostIds.RotY).Value = m_dRotY
        objComp.Variable(HostIds.RotZ).Value = m_dRotZ
        objComp.Variable(HostIds.RotAngle).Value = m_dRotAngle
        objComp.Variable(HostIds.Mirror).Value = m_lMirror
    End Sub

End Class
