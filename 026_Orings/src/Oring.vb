Imports System.Runtime.InteropServices

''' <summary>What makes 010's Seeger (linked) the O-ring: class identity, tags, groove sides, the
''' table's diameters and the ring body. The dialog and callers name it Oring (a project import).</summary>
<Guid("85317389-CC1F-11D4-8595-00E08110F026"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("Orings.Oring")> _
Partial Public Class Seeger

    Private m_dShaftDiam As Double
    Private m_dTorusDiam As Double

    ''' <summary>
    ''' Must match the Guid attribute of this class. It is written to the shape to tie it to this
    ''' class.
    ''' </summary>
    Private Const CLASS_ID As String = "{85317389-CC1F-11D4-8595-00E08110F026}"

    ''' <summary>Tags of an O-ring's and of its groove's first user-defined component.</summary>
    Private Const PART_CODE As String = "ORings"
    Private Const HOLLOW_CODE As String = "HORing"
    ''' <summary>Types 1, 2 and 6 cut a shaft groove, and 3, 4 and 5 cut a hole groove.</summary>
    Private Shared ReadOnly SHAFT_GROOVE_TYPES() As Integer = {1, 2, 6}
    Private Shared ReadOnly HOLE_GROOVE_TYPES() As Integer = {3, 4, 5}

    ''' <summary>Shaft and torus diameters as the table row gives them.</summary>
    Public ReadOnly Property ShaftDiameter() As Double
        Get
            Return m_dShaftDiam
        End Get
    End Property
    Public ReadOnly Property TorusDiameter() As Double
        Get
            Return m_dTorusDiam
        End Get
    End Property

    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)
        '
        ' Table row: code | shaft (inner) diameter | torus (cross-section) diameter | ... | PN data
        m_dblD1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
        m_dblS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
        m_dShaftDiam = Val(strValues(1))
        m_dTorusDiam = Val(strValues(2))
        m_dblDInt = m_dblD1
        m_dblDExt = m_dblD1 + 2 * m_dblS
        ' Groove width and depth used by the hollow: the section plus its squeeze.
        m_dblM = m_dblS * 1.3
        m_dblMS = m_dblM
        m_dblH = m_dblS * 0.8
        If bUpdateGeometry Then
            ' The ring is a circle of the torus diameter spun about the Z axis, lying in the place of
            ' its groove (m_dblH into the shaft, or out of the bore) as 010's rings lie in theirs.
            ' It sits just under the edge it was dropped on, as the ring body of 010 does.
            Dim objSpin As Object = m_objShapePart.Components(CType(23, EyeShapeComponentTypes)).Item(1).Shapes(EyeShapeTypes.eSpin).Add
            objSpin.Name = "Body"
            Utils.InitializeSizebox(objSpin, m_dblDExt / 2, m_dblDExt / 2, m_dblS)
            Utils.SetShapePosition(objSpin, 0, 0, -m_dblS)
            Dim objAccess As Object
            If objSpin.Components(EyeShapeComponentTypes.eAcespines).Count = 0 Then
                objAccess = objSpin.Components(EyeShapeComponentTypes.eAcespines).Add()
            Else
                objAccess = objSpin.Components(EyeShapeComponentTypes.eAcespines).Item(1)
            End If
            Dim objPath As Object = objAccess.Profile.Components(EyeShapeComponentTypes.eAcePolyline).Add()
            Dim dR As Double = If(HOLE_GROOVE_TYPES.Contains(m_iSeegerType), m_dblD1 / 2 + m_dblH - m_dblS, m_dblD1 / 2 - m_dblH)
            objPath.SetStartPoint(dR, m_dblS / 2)
            objPath.AddArcTo(dR + m_dblS, m_dblS / 2, 0.5)
            objPath.AddArcTo(dR, m_dblS / 2, 0.5)
        End If
    End Sub

End Class
