' Fills the retaining ring's dimension fields from one row of string values and, when asked,
' rebuilds its geometry. CreateComponent branches on m_iSeegerType (1 to 6) and reads fixed
' indices of strValues through Val, converting each value to scene units with m_iUnit. It derives
' one diameter from the other by a fixed ratio and H from a half difference. For millimetres or
' centimetres it calls a GeometryUtils builder, some picked by size thresholds; other units use
' GeometryUtilsEng, and types 5 and 6 have no builder there. The attributes and CLASS_ID give the
' class its COM identity.
Imports System.Runtime.InteropServices

''' <summary>What makes the shared Seeger (also linked by 026) the retaining rings: class identity, tags, groove sides and geometry.</summary>
<Guid("85317389-CC1F-11D4-8595-00E08110F9CF"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("Ixtavan.Seeger")> _
Partial Public Class Seeger

    ''' <summary>
    ''' Holds the same GUID as the Guid attribute above, in braces; the two must change together or
    ''' the identities no longer match.
    ''' </summary>
    Private Const CLASS_ID As String = "{85317389-CC1F-11D4-8595-00E08110F9CF}"

    ''' <summary>Tags of a ring's and of its groove's first user-defined component.</summary>
    Private Const PART_CODE As String = "Seeger"
    Private Const HOLLOW_CODE As String = "HSeeger"
    ''' <summary>Types 1, 3 and 5 cut a shaft groove, and 2, 4 and 6 cut a hole groove.</summary>
    Private Shared ReadOnly SHAFT_GROOVE_TYPES() As Integer = {1, 3, 5}
    ''' <summary>
    ''' Together with SHAFT_GROOVE_TYPES this covers exactly the six values that CreateComponent's
    ''' Select Case handles, with no value in both.
    ''' </summary>
    Private Shared ReadOnly HOLE_GROOVE_TYPES() As Integer = {2, 4, 6}

    ''' <summary>
    ''' strValues must reach at least index 12, or the indexing throws; index 0 is never read here.
    ''' Val turns a non-numeric entry into 0. With bUpdateGeometry False only the m_dbl fields are
    ''' refreshed and no shape is built.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)
        '
        ' Test over the component type
        Select Case m_iSeegerType
            ' Type 1 reads its inner diameter from index 9 and derives the outer one, while the
            ' hole types 2, 4 and 6 read the outer diameter from index 6 and derive the inner one.
            Case Is = 1
                '----------------------------
                'Seeger per albero esneo DIN 471
                '
                m_dblD1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                ' For example, m_dblDInt 20 gives m_dblDExt 23.
                m_dblDExt = m_dblDInt * 1.15
                m_dblS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDf = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dblB = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblA = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                ' For example, m_dblD1 20 and m_dblDInt 19 give m_dblH 0.5.
                m_dblH = (m_dblD1 - m_dblDInt) / 2
                m_dblN = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_dblM = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblMS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                ' Only millimetres and centimetres take the GeometryUtils builders; any other unit
                ' falls to the GeometryUtilsEng branch.
                If m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICMillimeters Or m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICCentimeters Then
                    If bUpdateGeometry Then
                        ' D1 is tested against 9 mm and 170 mm, each converted to internal units:
                        ' exactly 9 mm takes the first builder, exactly 170 mm the second, and
                        ' only larger values the third.
                        If m_dblD1 <= Utils.ConvertUnit(m_objShapePart.page, 9, ICAOCommon.UnitUtils.ICUnit.eICMillimeters, ICAOCommon.UnitUtils.ICUnit.eInternalUnit) Then
                            ' Taglia 1-9
                            GeometryUtils.CreaShaftExt1to9(m_objShapePart, m_dblDExt, m_dblDInt, m_dblS, m_dblB, m_dblA, m_dblDf, m_iDirection)
                        ElseIf m_dblD1 > Utils.ConvertUnit(m_objShapePart.page, 9, ICAOCommon.UnitUtils.ICUnit.eICMillimeters, ICAOCommon.UnitUtils.ICUnit.eInternalUnit) And _
                            m_dblD1 <= Utils.ConvertUnit(m_objShapePart.page, 170, ICAOCommon.UnitUtils.ICUnit.eICMillimeters, ICAOCommon.UnitUtils.ICUnit.eInternalUnit) Then
                            ' Taglia 10-170
                            GeometryUtils.CreaShaftExt10to170(m_objShapePart, m_dblDExt, m_dblDInt, m_dblS, m_dblB, m_dblA, m_dblDf, m_iDirection)
                        Else
                            GeometryUtils.CreaShaftExtUp170(m_objShapePart, m_dblDExt, m_dblDInt, m_dblS, m_dblB, m_dblA, m_dblDf, m_iDirection)
                        End If
                    End If
                Else
                    If bUpdateGeometry Then
                        ' The fifth argument is 5% of the inner diameter, so m_dblDInt 20 passes
                        ' 1.0.
                        GeometryUtilsEng.CreateExternal(m_objShapePart, m_dblDInt, m_dblDExt, m_dblS, 0.05 * m_dblDInt, m_iDirection)
                    End If

                End If
            Case Is = 2
                '----------------------------------
                ' Seeger per foro interno DIN 472
                '
                m_dblD1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDExt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                ' The inner diameter is 86% of the outer, so m_dblDExt 50 gives 43.
                m_dblDInt = m_dblDExt * (1 - 0.14)
                m_dblS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDf = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dblB = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                ' H here is half of the index-9 value minus D1, the reverse order of the shaft
                ' types, so it stays positive when that value exceeds D1.
                m_dblH = (Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit) - m_dblD1) / 2
                m_dblN = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_dblM = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblMS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                '
                ' Check if the next is needed for the seeger geometry creation
                If m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICMillimeters Or m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICCentimeters Then
                    If bUpdateGeometry Then
                        ' The test is strict, so D1 of exactly 170 mm goes to CreaHoleUp170,
                        ' unlike type 1 where 170 mm stays in the middle range.
                        If m_dblD1 < Utils.ConvertUnit(m_objShapePart.page, 170, ICAOCommon.UnitUtils.ICUnit.eICMillimeters, ICAOCommon.UnitUtils.ICUnit.eInternalUnit) Then
                            '  Tagli 1-170
                            GeometryUtils.CreaHole1to170(m_objShapePart, m_dblDExt, m_dblDInt, m_dblS, m_dblB, m_dblDf, m_iDirection)
                        Else
                            ' Tagli oltre 170
                            GeometryUtils.CreaHoleUp170(m_objShapePart, m_dblDExt, m_dblDInt, m_dblS, m_dblB, m_dblDf, m_iDirection)
                        End If
                    End If
                Else
                    If bUpdateGeometry Then
                        ' Outside metric units H is recomputed from DExt instead of the index-9
                        ' value, but only when geometry is rebuilt; with bUpdateGeometry False the
                        ' value from above stays.
                        m_dblH = (m_dblDExt - m_dblD1) / 2
                        ' The fifth argument is 3.125% of the inner diameter, so m_dblDInt 32
                        ' passes 1.0.
                        GeometryUtilsEng.CreateInternal(m_objShapePart, m_dblDInt, m_dblDExt, m_dblS, 0.03125 * m_dblDInt, m_iDirection)
                    End If

                End If
            Case Is = 3
                '----------------------------------
                ' Seeger a V per cavo
                '
                m_dblD1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                ' The outer diameter is 1.25 times the inner here, against 1.15 for types 1 and 5.
                m_dblDExt = m_dblDInt * 1.25
                m_dblS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDf = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dblB = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblH = (m_dblD1 - m_dblDInt) / 2
                m_dblN = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_dblM = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblMS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                If m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICMillimeters Or m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICCentimeters Then
                    If bUpdateGeometry Then
                        GeometryUtils.CreaShaftV(m_objShapePart, m_dblDExt, m_dblDInt, m_dblS, m_dblB, m_dblDf, m_iDirection)
                    End If
                Else
                    If bUpdateGeometry Then
                        ' This builder gets DInt * 1.15, not the 1.25-based m_dblDExt set above,
                        ' so its outer diameter differs from the stored field.
                        GeometryUtilsEng.CreateLugExternal(m_objShapePart, m_dblDInt, m_dblDInt * 1.15, m_dblS, 0.05 * m_dblDInt, m_iDirection)
                    End If

                End If

            Case Is = 4
                '----------------------------------
                ' Seeger a V per foro
                m_dblD1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDExt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                ' The inner diameter is 80% of the outer, so m_dblDExt 50 gives 40.
                m_dblDInt = m_dblDExt * (1 - 0.2)
                m_dblS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDf = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dblB = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblH = (Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit) - m_dblD1) / 2
                m_dblN = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_dblM = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblMS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                If m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICMillimeters Or m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICCentimeters Then
                    If bUpdateGeometry Then
                        GeometryUtils.CreaHoleV(m_objShapePart, m_dblDExt, m_dblDInt, m_dblS, m_dblB, m_dblDf, m_iDirection)
                    End If
                Else
                    If bUpdateGeometry Then
                        ' Outside metric units DInt is reset to the type 2 ratio (86%) and H to
                        ' the type 2 formula, so this builds the same shape as type 2; without
                        ' bUpdateGeometry the 80% value and the index-9 H stay.
                        m_dblDInt = m_dblDExt * (1 - 0.14)
                        m_dblH = (m_dblDExt - m_dblD1) / 2
                        GeometryUtilsEng.CreateInternal(m_objShapePart, m_dblDInt, m_dblDExt, m_dblS, 0.03125 * m_dblDInt, m_iDirection)
                    End If

                End If

            Case Is = 5
                '----------------------------------
                ' Seeger K for shaft
                m_dblD1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDInt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblDExt = m_dblDInt * 1.15
                m_dblS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDf = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dblB = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblA = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblH = (m_dblD1 - m_dblDInt) / 2
                m_dblN = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_dblM = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblMS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                If m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICMillimeters Or m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICCentimeters Then
                    If bUpdateGeometry Then
                        ' Types 5 and 6 have no branch for other units, so there the fields are
                        ' set but no geometry is built.
                        GeometryUtils.CreaShaftK(m_objShapePart, m_dblDExt, m_dblDInt, m_dblS, m_dblB, m_dblA, m_dblDf, m_iDirection)
                    End If
                End If

            Case Is = 6
                '----------------------------------
                ' Seeger K for hole
                m_dblD1 = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblDExt = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblDInt = m_dblDExt * (1 - 0.14)
                m_dblS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDf = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dblB = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblH = (Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit) - m_dblD1) / 2
                m_dblN = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_dblM = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblMS = Utils.ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                If m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICMillimeters Or m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICCentimeters Then
                    If bUpdateGeometry Then
                        GeometryUtils.CreaHoleK(m_objShapePart, m_dblDExt, m_dblDInt, m_dblS, m_dblB, m_dblDf, m_iDirection)
                    End If
                End If
            ' Any other type changes nothing, so every m_dbl field keeps the value it had before
            ' the call.
            Case Else
        End Select
    End Sub

End Class
