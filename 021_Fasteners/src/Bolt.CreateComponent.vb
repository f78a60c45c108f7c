' Converts one row of string dimensions into the bolt's scene-unit fields and, when asked,
' rebuilds its shape geometry from them. CreateComponent uses m_iBoltType to choose which columns
' of the row to read. It parses each column with Val, converts it with ConvertToSceneUnit against
' the page of m_objShapePart and m_iUnit, and stores it in the m_dbl fields shared with the rest
' of the partial class. Within each case every field is assigned before any GeometryUtils call
' reads it, and the shank is built before the head and neck parts.
Option Strict Off
Option Explicit On

Imports ICAOCommon.UnitUtils
Imports ICAOCommon.KeyUtils
Partial Public Class Bolt
    Inherits ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' strValues is indexed from 1 and index 0 is never read, so the array must reach the highest
    ''' index a case uses. That is 12 for TONDA_QUADRO and SVASATA_CALOTTA_NASELLO, and a shorter
    ''' array raises IndexOutOfRangeException. When bUpdateGeometry is False only the fields change,
    ''' which lets the stored dimensions be refreshed without redrawing.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)

        ' A bolt type with no matching Case leaves every field as it was and draws nothing.
        Select Case m_iBoltType
            Case BoltTypes.ESAGONALE_NOCOLLARINO
                ' Val reads only the leading number with '.' as the decimal separator whatever the
                ' culture, so "12.5mm" gives 12.5 before the value is converted to scene units.
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDw = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                ' Columns 5 and 7 are skipped by this case; each case has its own column layout,
                ' so the indexes cannot be shared between cases.
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                ' Metric rows hold the pitch as a length, but other rows hold a count per inch.
                ' For a value of 20, the pitch becomes one inch in page units divided by 20, which
                ' is 0.05 inch expressed in page units.
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                ' m_dblDw is read above but is not passed to either geometry call in this case.
                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    ' Passing 0 as the third argument is the only difference from the
                    ' ESAGONALE_COLLARINO drawing, which passes m_dblC in its place.
                    GeometryUtils.CreaTestaEsagonale(m_objShapePart, m_dblS, m_dblK, 0)
                End If

            Case BoltTypes.ESAGONALE_COLLARINO    'Esagona collarino
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblDw = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                ' Column 11 is read only by this hex case and supplies the extra value given to
                ' CreaTestaEsagonale.
                m_dblC = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    GeometryUtils.CreaTestaEsagonale(m_objShapePart, m_dblS, m_dblK, m_dblC)
                End If

            ' With no head, only three dimensions are read, and the pitch comes from column 6
            ' instead of column 8.
            Case BoltTypes.SENZA_TESTA
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)

                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If

                ' Only the shank is built for this type, so no head call follows.
                If bUpdateGeometry Then GeometryUtils.CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

            Case BoltTypes.QUADRO
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                ' Unlike the hex cases, m_dblS comes from column 4 and m_dblE from column 5, the
                ' columns where the hex layout keeps m_dblDw.
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblE = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    GeometryUtils.CreaTestaQuadra(m_objShapePart, m_dblS, m_dblK, m_dblE)
                End If

            Case BoltTypes.BARRA_FILETTATA    'Threaded bar
                ' Only m_dblD and the pitch are read for this type, and the pitch comes from
                ' column 3.
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)

                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(3))
                End If

                ' m_dblL is not assigned in this case, so CreaBarraFilettata receives whatever
                ' value the field already holds from an earlier call or initialisation.
                If bUpdateGeometry Then GeometryUtils.CreaBarraFilettata(m_objShapePart, m_dblD, m_dblL, m_dblP)

            Case BoltTypes.TONDA_NASELLO    'Round head with nib
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                ' m_dblV1 comes from column 11 and m_dblV2 from column 10, the reverse of their
                ' column order. TONDA_QUADRO uses different columns for the same two fields.
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    GeometryUtils.CreaTestaTonda(m_objShapePart, m_dblS, m_dblK)
                    ' CreaNasello receives m_dblD along with the two neck values.
                    GeometryUtils.CreaNasello(m_objShapePart, m_dblV1, m_dblV2, m_dblD)
                End If

            Case BoltTypes.TONDA_QUADRO    'Round head with square neck
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                ' In this layout m_dblV1 comes from column 10 and m_dblV2 from column 12, skipping
                ' column 11.
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    GeometryUtils.CreaTestaTonda(m_objShapePart, m_dblS, m_dblK)
                    GeometryUtils.CreaQuadroSottotesta(m_objShapePart, m_dblV1, m_dblV2)
                End If

            Case BoltTypes.SVASATA_NASELLO    'Countersunk head with nib
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                ' The countersunk layouts take m_dblS from column 7, not from column 9 as the hex
                ' and round head layouts do.
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                ' m_dblV3 is kept as the plain parsed number without ConvertToSceneUnit, so it
                ' does not scale with m_iUnit or the page. It is passed to CreaTestaSvasata and
                ' CreaNasello1 unchanged.
                m_dblV3 = Val(strValues(4))
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    GeometryUtils.CreaTestaSvasata(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV3)
                    ' CreaNasello1 also takes m_dblV3, m_dblD and m_dblK, so it depends on the
                    ' same values that shaped the countersunk head just before it.
                    GeometryUtils.CreaNasello1(m_objShapePart, m_dblV1, m_dblV2, m_dblV3, m_dblD, m_dblK)
                End If

            Case Bolt.BoltTypes.SVASATA_CALOTTA_NASELLO    'Raised countersunk head with nib
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                ' This layout moves m_dblV1 and m_dblV2 to columns 11 and 12 because column 10
                ' holds the extra value m_dblV4.
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_dblV3 = Val(strValues(4))
                m_dblV4 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    ' m_dblV4 is the only addition to the plain countersunk call and is read only
                    ' in this case.
                    GeometryUtils.CreaTestaSvasataCalotta(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV3, m_dblV4)
                    GeometryUtils.CreaNasello1(m_objShapePart, m_dblV1, m_dblV2, m_dblV3, m_dblD, m_dblK)
                End If

            Case BoltTypes.SVASATA_QUADRO    'Countersunk head with square neck
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                ' Here m_dblV1 comes from column 10 and m_dblV2 from column 9, the reverse of the
                ' SVASATA_NASELLO order.
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = Val(strValues(4))
                If m_iUnit = ICUnit.icUnitMetric Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                If bUpdateGeometry Then
                    GeometryUtils.CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    GeometryUtils.CreaTestaSvasata(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV3)
                    ' The square neck is added after the countersunk head, using the same
                    ' CreaQuadroSottotesta call as TONDA_QUADRO.
                    GeometryUtils.CreaQuadroSottotesta(m_objShapePart, m_dblV1, m_dblV2)
                End If
        End Select
    End Sub

End Class
