' Reads one screw's dimension fields from a string array into the member fields, choosing the
' fields by m_iScrewType, and, when bUpdateGeometry is True, draws the screw on m_objShapePart.
' Each case converts the fields it needs to scene units for the part's page. It then works out the
' value m_dblP from one field, in one of two ways depending on m_iUnit. When drawing is requested,
' every branch draws in the same order: a shank through CreaGamboVite or CreaGamboVite1, then a
' head, then (in most branches) a recess. The member fields keep their new values after the call
' even when nothing is drawn, so the same call also serves as a pure refresh of the stored
' dimensions.
Option Strict Off
Option Explicit On

Imports ICAOCommon.UnitUtils
Imports System.Math
Imports ICAOCommon
Imports ICAOCommon.ConnectionPointUtils

Partial Public Class Screw
    Inherits IC2DProjectedThreads

    'disegna le pseudo head
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)
        ' The positions read from strValues depend on the screw type, so the array layout is tied
        ' to m_iScrewType. No case reads index 0. A type value that matches no Case falls through
        ' End Select untouched: no field is changed and nothing is drawn.
        Select Case m_iScrewType
            'Vite testa cilindrica esagono incassato secondo ISO 4762
            Case ScrewTypes.VT_CILINDRICA_ESAGONOINCASSATO

                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                ' Indexes 5 and 10 are skipped in this case. The positions are not contiguous, so
                ' strValues must reach at least index 11 here or an IndexOutOfRangeException is
                ' raised.
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                ' On metric units the same field goes through the normal conversion. Any other
                ' unit takes the inch branch below.
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    ' In the inch branch the field is treated as a count per inch: one inch in
                    ' page units is divided by it. A field of 20 gives one twentieth of an inch,
                    ' and a field of 13 gives one thirteenth.
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                ' With bUpdateGeometry False, only the fields above are refreshed and no geometry
                ' is created.
                If bUpdateGeometry = True Then

                    'crea goccia e vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea testa
                    CreaTestaCilindrica(m_objShapePart, 0, m_dblS, m_dblK, m_dblV1)

                    'crea l'esagono
                    CreaRecessEsagonale(m_objShapePart, m_dblK, m_dblV2, m_dblV3)

                End If

                ' Nothing follows End Select, so this Exit Sub returns exactly as falling out of
                ' the Select would.
                Exit Sub

            ' Compared with the cylindrical case, this branch reads m_dblS from field 7 instead of
            ' field 4, and field 4 goes to m_dblV1.
            Case ScrewTypes.VT_SVASATA_ESAGONOINCASSATO

                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                ' m_dblV1 is stored exactly as parsed, without ConvertToSceneUnit, so it does not
                ' change with m_iUnit or the page scale. It is handed to CreaTestaSvasata as the
                ' last argument.
                m_dblV1 = Val(strValues(4))
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                ' For this head the recess is given 0 as its second argument, where the
                ' cylindrical branch passes m_dblK.
                If bUpdateGeometry = True Then

                    'crea l'oggetto
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea la testa
                    CreaTestaSvasata(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV1)

                    'crea l'esagono
                    CreaRecessEsagonale(m_objShapePart, 0, m_dblV2, m_dblV3)

                End If

                Exit Sub

            ' This branch never assigns m_dblV1, so that field keeps whatever an earlier call left
            ' in it. CreaTestaBottone does not receive it.
            Case ScrewTypes.VT_BOTTONE_ESAGONOINCASSATO

                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                ' m_dblS comes from field 4 here, as in the first case, while m_dblK comes from
                ' field 6.
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                ' Head and recess both get m_dblK. The recess gets it as its starting value,
                ' matching the cylindrical case.
                If bUpdateGeometry = True Then

                    'crea l'oggetto
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea la testa
                    CreaTestaBottone(m_objShapePart, m_dblS, m_dblD, m_dblK)

                    'crea l'esagono
                    CreaRecessEsagonale(m_objShapePart, m_dblK, m_dblV2, m_dblV3)
                End If

                Exit Sub
            ' This branch uses two locals, dblV32 and dblB2, which are not kept in member fields.
            ' Their values exist only for the drawing calls below.
            Case ScrewTypes.VT_CILINDRICA_INTAGLIO
                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                ' m_dblV1 and m_dblV2 come from fields 11 and 12 here, not from 7 and 9 as in the
                ' hexagon branches.
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                Dim dblV32 As Double = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                ' Reading field 14 means strValues needs at least 15 elements for this type.
                Dim dblB2 As Double = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(14)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                ' CreaGamboVite1 takes dblB2 as an extra second argument that the other branches'
                ' CreaGamboVite does not have. CreateRecessRettangolare is passed both m_dblK and
                ' m_dblS.
                If bUpdateGeometry = True Then

                    'crea goccia e vite
                    CreaGamboVite1(m_objShapePart, m_dblD, dblB2, m_dblL, m_dblA, m_dblP)

                    'crea testa
                    CreaTestaCilindrica1(m_objShapePart, m_dblS, m_dblK, dblV32)

                    'crea il cacciavite
                    CreateRecessRettangolare(m_objShapePart, m_dblK, m_dblV1, m_dblS, m_dblV2)
                End If
                ' Returns right away; the remaining cases are never evaluated because a VB Select
                ' runs only the first matching Case.
                Exit Sub

            ' Same field positions as the hexagon countersunk case, except m_dblV3 comes from
            ' field 10 instead of 11.
            Case ScrewTypes.VT_SVASATA_INTAGLIO
                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                ' As in the other countersunk branches, this value is kept unscaled.
                m_dblV1 = Val(strValues(4))
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If
                ' The recess starts from 0 and also receives m_dblS. This branch ends without Exit
                ' Sub, which behaves the same since End Select is the last statement.
                If bUpdateGeometry = True Then
                    'crea il gambo e la vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea la testa
                    CreaTestaSvasata(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV1)

                    'crea il cacciavite
                    CreateRecessRettangolare(m_objShapePart, 0, m_dblV2, m_dblS, m_dblV3)
                End If

            ' m_dblV4 is read directly from field 12. It is then shared by the head call and the
            ' recess call, where it is the recess's second argument in place of 0.
            Case ScrewTypes.VT_SVASATA_CALOTTA_INTAGLIO

                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV1 = Val(strValues(4))
                ' Fields 11 and 10 go to m_dblV2 and m_dblV3 in that order, the reverse of their
                ' index order.
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblV4 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If
                ' Passing m_dblV4 to both calls keeps the recess start tied to the same value the
                ' head was built with. Editing one call alone would make them disagree.
                If bUpdateGeometry = True Then
                    'crea il gambo e la vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea la testa
                    CreaTestaSvasataCalotta(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV1, m_dblV4)

                    'crea il cacciavite
                    CreateRecessRettangolare(m_objShapePart, m_dblV4, m_dblV2, m_dblS, m_dblV3)
                End If
            ' In this case m_dblK is read from field 12 rather than field 6. Field 6 enters only
            ' through the difference stored in m_dblV4.
            Case ScrewTypes.VT_CILINDRICA_CALOTTA_CROCEPZ

                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                ' m_dblV4 is the converted field 6 minus the converted field 12. With fields 3.3
                ' and 2.5 it is the converted 3.3 less the converted 2.5. If field 12 is larger
                ' than field 6, the result is negative.
                m_dblV4 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit) - _
                            ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If
                ' The recess starts at m_dblK + m_dblV4, putting field 12 and the difference back
                ' together. Its third argument is m_dblV2 divided by 6, so a converted m_dblV2 of
                ' 4.8 passes 0.8.
                If bUpdateGeometry = True Then
                    'crea goccia e vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea testa cilindrica
                    CreaTestaCilindricaCalotta(m_objShapePart, m_dblD, m_dblS, m_dblV4, m_dblK, m_dblV1)

                    'crea il cacciavite
                    CreaRecessTypePz(m_objShapePart, m_dblK + m_dblV4, m_dblV2 / 6, m_dblV3, m_dblV2)
                End If
                Exit Sub
            ' The field layout matches the countersunk hexagon case, with field 10 for m_dblV3 and
            ' a cross recess instead of the hexagon.
            Case ScrewTypes.VT_SVASATA_CROCEPZ

                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV1 = Val(strValues(4))
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                ' The difference is computed as in the cylindrical cross case and stored in
                ' m_dblV4. The drawing calls in this branch do not pass it.
                m_dblV4 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit) - _
                            ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                ' The recess starts from 0 here. Its third argument is again one sixth of m_dblV2.
                If bUpdateGeometry = True Then

                    'crea goccia e vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea la testa
                    CreaTestaSvasata(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV1)

                    'disegna la testa recess
                    CreaRecessTypePz(m_objShapePart, 0, m_dblV2 / 6, m_dblV3, m_dblV2)

                End If

                Exit Sub

            ' Unlike the other cross branches, m_dblV4 here is read straight from field 13 rather
            ' than computed as a difference, so the array must reach index 13.
            Case ScrewTypes.VT_SVASATA_CALOTTA_CROCEPZ
                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV1 = Val(strValues(4))
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblV4 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(13)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If
                ' m_dblV4 goes to both CreaTestaSvasataCalotta and CreaRecessTypePz. It is the
                ' recess's starting value, mirroring the slotted variant of this head.
                If bUpdateGeometry = True Then
                    'crea il gambo e la vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea la testa
                    CreaTestaSvasataCalotta(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV1, m_dblV4)

                    'crea il cacciavite
                    CreaRecessTypePz(m_objShapePart, m_dblV4, m_dblV2 / 6, m_dblV3, m_dblV2)
                End If
            ' This case reads the same positions as VT_CILINDRICA_CALOTTA_CROCEPZ. The only
            ' difference is that the recess is drawn with CreaRecessTypePh.
            Case ScrewTypes.VT_CILINDRICA_CALOTTA_CROCEPH

                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(11)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                ' Same difference as in the other cylindrical cross case. It can be negative when
                ' field 12 exceeds field 6.
                m_dblV4 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit) - _
                            ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If
                ' The recess starts at m_dblK + m_dblV4 and takes m_dblV2 / 6, matching the PZ
                ' branch argument for argument.
                If bUpdateGeometry = True Then
                    'crea goccia e vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea testa cilindrica
                    CreaTestaCilindricaCalotta(m_objShapePart, m_dblD, m_dblS, m_dblV4, m_dblK, m_dblV1)

                    'crea il cacciavite
                    CreaRecessTypePh(m_objShapePart, m_dblK + m_dblV4, m_dblV2 / 6, m_dblV3, m_dblV2)
                End If
                Exit Sub
            ' This branch mirrors VT_SVASATA_CROCEPZ field for field. It swaps only the recess
            ' routine.
            Case ScrewTypes.VT_SVASATA_CROCEPH

                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV1 = Val(strValues(4))
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                ' Stored in m_dblV4 as in the matching PZ branch; the calls below do not use it.
                m_dblV4 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit) - _
                            ConvertToSceneUnit(m_objShapePart.page, Val(strValues(12)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If

                ' The recess starts at 0 under the countersunk head.
                If bUpdateGeometry = True Then

                    'crea goccia e vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea la testa
                    CreaTestaSvasata(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV1)

                    'disegna la testa recess
                    CreaRecessTypePh(m_objShapePart, 0, m_dblV2 / 6, m_dblV3, m_dblV2)

                End If

                Exit Sub

            ' This branch mirrors VT_SVASATA_CALOTTA_CROCEPZ, including m_dblV4 taken directly
            ' from field 13.
            Case ScrewTypes.VT_SVASATA_CALOTTA_CROCEPH
                'recupera i campi
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV1 = Val(strValues(4))
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(10)), m_iUnit)
                m_dblV4 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(13)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(8))
                End If
                ' m_dblV4 is again both the head's last argument and the recess start.
                If bUpdateGeometry = True Then
                    'crea il gambo e la vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'crea la testa
                    CreaTestaSvasataCalotta(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV1, m_dblV4)

                    'crea il cacciavite
                    CreaRecessTypePh(m_objShapePart, m_dblV4, m_dblV2 / 6, m_dblV3, m_dblV2)
                End If
            ' This type uses its own layout. It reads field 5, which the branches above skip, and
            ' takes the value for m_dblP from field 9 instead of 8.
            Case ScrewTypes.VT_TORX_EXTERNAL
                'RECUPERA I VALORI
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                Else
                    ' The inch branch divides by field 9 here. A field of 0 or a non-numeric value
                    ' makes Val return 0 for the divisor.
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(9))
                End If
                ' No recess routine is called for this type. The head call receives m_dblV1,
                ' m_dblV2 and m_dblV3 directly.
                If bUpdateGeometry = True Then
                    'CREA IL VITONE
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)

                    'CREA LA TESTA
                    CreaTestaTorxPlusExternal(m_objShapePart, m_dblS, m_dblK, m_dblV1, m_dblV2, m_dblV3)
                End If
            ' In this layout m_dblK comes from field 5, m_dblS from field 6, and the value for
            ' m_dblP from field 7.
            Case ScrewTypes.VT_TORX_SVASATA
                'RECUPERA I VALORI
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                ' Field 4 is kept unscaled here as well, and it is passed as the last argument to
                ' CreaTestaSvasata, as in the other countersunk heads.
                m_dblV1 = Val(strValues(4))
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                m_dblV3 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(7))
                End If
                ' The recess starts at 0 under the countersunk head, matching the other
                ' countersunk recesses.
                If bUpdateGeometry = True Then
                    'CREA IL VITONE
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    'crea la testa
                    CreaTestaSvasata(m_objShapePart, m_dblS, m_dblK, m_dblD, m_dblV1)
                    'crea recess
                    CreaRecessTorxPlus(m_objShapePart, 0, m_dblV2, m_dblV3)
                End If
            ' The value for m_dblP is read from field 6. m_dblV3 is not assigned in this branch,
            ' so it keeps any earlier value.
            Case ScrewTypes.VT_TORX_CALOTTA
                'recupera i valori
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblV1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblV2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(8)), m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If
                ' CreaCalottaTorx receives m_dblV2 before m_dblV1, while CreaRecessTorxPlus
                ' receives them as m_dblV1, m_dblV2. The recess starts at m_dblK.
                If bUpdateGeometry = True Then
                    'CREA IL VITONE
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    'crea la testa
                    CreaCalottaTorx(m_objShapePart, m_dblS, m_dblK, m_dblV2, m_dblV1)
                    'crea recess
                    CreaRecessTorxPlus(m_objShapePart, m_dblK, m_dblV1, m_dblV2)
                End If

            ' This layout is the shortest one: fields 1 to 5, with m_dblS from field 3 and m_dblK
            ' from field 4.
            Case ScrewTypes.VT_T
                'recupera i valori
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                ' m_dblA ignores the fields and is always the scene-unit conversion of 1 in the
                ' current unit. It is therefore one millimetre or one inch on the page, depending
                ' on m_iUnit.
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, 1, m_iUnit)
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                Else
                    ' The divisor here is field 5. A field of 16 gives one sixteenth of an inch in
                    ' page units.
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(5))
                End If
                ' Only shank and head are drawn. CreaTestaT is passed m_dblD along with m_dblS and
                ' m_dblK.
                If bUpdateGeometry = True Then
                    'CREA IL VITONE
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    'crea la testa
                    CreaTestaT(m_objShapePart, m_dblD, m_dblS, m_dblK)
                End If

            ' m_dblS comes from field 7 and m_dblK from field 5. Fields 4 and 9 feed two locals
            ' that are used only by the flange call.
            Case ScrewTypes.VT_ESAGONALEFLANGIA
                'recupera i valori
                m_dblD = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
                m_dblL = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblA = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                m_dblS = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(7)), m_iUnit)
                m_dblK = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                ' dblF and dblB are declared As Object, so each holds the converted number boxed.
                ' With Option Strict Off they are converted late, when creaFlangiaDado is called.
                Dim dblF As Object = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                Dim dblB As Object = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(9)), m_iUnit)
                ' The value for m_dblP is read from field 6 in this layout. Field 8 is not read.
                If m_iUnit = ICUnit.icMetricUnit Then
                    m_dblP = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(6)), m_iUnit)
                Else
                    m_dblP = InchesToPageUnits(m_objShapePart.page, 1) / Val(strValues(6))
                End If
                ' The head gets 0 as its last argument. The flange call is made after it and
                ' receives m_dblD together with the two locals read above.
                If bUpdateGeometry = True Then
                    'crea il gambo e la vite
                    CreaGamboVite(m_objShapePart, m_dblD, m_dblL, m_dblA, m_dblP)
                    'crea la testa esagonale
                    CreaTestaEsagonale(m_objShapePart, m_dblS, m_dblK, 0)
                    'crea la flangia e anche il dado esagonale
                    creaFlangiaDado(m_objShapePart, m_dblD, dblF, dblB)
                End If
        End Select
    End Sub

End Class
