Namespace Global.ICAOStandard

    ''' <summary>
    ''' Dimension tables of standard rolling bearings, in millimetres: deep groove ball bearings
    ''' (series 60, 62, 63), cylindrical roller bearings (NU 2, NU 3), tapered roller bearings
    ''' (302) and thrust ball bearings (511, 512 single direction; 522 double direction). A row is
    ''' found by its bore, outside diameter and width (the last two only when set above 0); the
    ''' inner dimensions the shape builders need (ring shoulders, rolling elements, fillets) come
    ''' from the row. Without a row they are worked out from bore, outside diameter and width.
    ''' </summary>
    Public Class BearingStandards

        ''' <summary>The bearing families.</summary>
        Public Enum BearingTypes
            FloatingBearing = 1
            CollectionBuiltInBearings = 2
            BearingThrust = 3
        End Enum

        ''' <summary>The roller bearing kinds (the roller family's type numbers).</summary>
        Public Enum TypeOfBear
            RU = 1
            RN = 2
            RJ = 3
            RT = 4
            TS_type_B = 5
            SL = 6
        End Enum

        ''' <summary>
        ''' The dimensions. The three families name them in their own ways; the names of one
        ''' dimension share its value (outside diameter, width). The roller and thrust names are
        ''' the labels the families give the builders' values (see GetDimension).
        ''' </summary>
        Public Enum BearingDimensions
            ' ball bearings
            Bearings_Dimension3 = 3
            Bearings_Dimension4 = 4
            Bearings_Dimension5 = 5
            Bearings_Dimension7 = 7
            Bearings_Dimension9 = 9
            Bearings_Dimension10 = 10
            Bearings_Dimension11 = 11

            ' thrust bearings
            BearingDimensionBallDiameter = 14
            BearingDimensionBallDiameterTwo = 15
            BearingDimensionBallsPerRow = 16
            BearingDimensionBoreDiameterLarge = 17
            BearingDimensionDiameter1 = 18
            BearingDimensionRaceDiameterInner = 21
            BearingDimensionRaceDiameterOuter = 22
            BearingDimensionPartNumbersPerBearing = 20
            BearingDimensionPitch = 24
            BearingDimensionPitchSeparation = 25

            ' outside diameter
            OutsideDiameter = 19
            Bearings_DiameterMax = 19
            BearingDimensionDiameter2 = 19

            ' width (height)
            Thickness = 23
            Bearings_Thickness = 23
            BearingDimensionThickness = 23

            ' roller bearings
            O_surface_of_pin = 30
            O_of_inner_spacer = 31
            cartouche_external_diameter = 32
            Cartouche_polar_width = 33
            Cartouche_outside_dim = 34
            Cartouche_width = 35
            cartouche_width_in_line_with_mounting = 36
            D_lug_width = 37
            flange_width = 38
            Width_cartouche = 39
            C_flange_dist = 40
            C = 41
            V = 42
        End Enum

        ' d, D, B, r, ball diameter: deep groove ball bearings 60.., 62.., 63..
        Private Const BALL_TABLE As String =
            "10,26,8,0.3,4.762;12,28,8,0.3,4.762;15,32,9,0.3,4.762;17,35,10,0.3,4.762;20,42,12,0.6,6.35;" &
            "25,47,12,0.6,6.35;30,55,13,1,7.144;35,62,14,1,7.938;40,68,15,1,7.938;45,75,16,1,8.731;50,80,16,1,8.731;" &
            "10,30,9,0.6,4.762;12,32,10,0.6,5.953;15,35,11,0.6,5.953;17,40,12,0.6,6.747;20,47,14,1,7.938;" &
            "25,52,15,1,7.938;30,62,16,1,9.525;35,72,17,1.1,11.112;40,80,18,1.1,12.7;45,85,19,1.1,12.7;50,90,20,1.1,12.7;" &
            "10,35,11,0.6,6.35;12,37,12,1,6.747;15,42,13,1,7.144;17,47,14,1,8.731;20,52,15,1.1,9.525;" &
            "25,62,17,1.1,11.5;30,72,19,1.1,12.303;35,80,21,1.5,14.288;40,90,23,1.5,15.081;45,100,25,1.5,17.462;50,110,27,2,19.05;" &
            "8,22,7,0.3,3.969"

        ' d, D, B, F (inner raceway), E (outer raceway), r1, r3: cylindrical roller bearings NU 2.., NU 3..
        Private Const ROLLER_TABLE As String =
            "20,47,14,26.5,41.5,1,0.6;25,52,15,31.5,46.5,1,0.6;30,62,16,37.5,55.5,1,0.6;35,72,17,44,64,1.1,0.6;" &
            "40,80,18,49.5,71.5,1.1,1.1;45,85,19,54.5,76.5,1.1,1.1;50,90,20,59.5,81.5,1.1,1.1;60,110,22,72,100,1.5,1.5;" &
            "20,52,15,27.5,45.5,1.1,0.6;25,62,17,34,54,1.1,1.1;30,72,19,40.5,62.5,1.1,1.1;40,90,23,52,80,1.5,1.5;50,110,27,65,97,2,2"

        ' d, D, T, B (cone width), C (cup width), r1, r3, contact angle: tapered roller bearings 302..
        Private Const TAPER_TABLE As String =
            "15,35,11.75,11,10,0.6,0.6,10.76;17,40,13.25,12,11,1,1,12.96;20,47,15.25,14,12,1,1,12.96;" &
            "25,52,16.25,15,13,1,1,14.04;30,62,17.25,16,14,1,1,14.04;35,72,18.25,17,15,1.5,1.5,14.04;" &
            "40,80,19.75,18,16,1.5,1.5,14.04;45,85,20.75,19,16,1.5,1.5,15.64;50,90,21.75,20,17,1.5,1.5,15.64"

        ' d, D, T, d1 (shaft washer outside), D1 (housing washer bore), r, ball diameter, balls:
        ' thrust ball bearings 511.., 512..
        Private Const THRUST_TABLE As String =
            "10,24,9,24,11,0.3,4.762,10;12,26,9,26,13,0.3,4.762,11;15,28,9,28,16,0.3,4.762,12;17,30,9,30,18,0.3,4.762,13;" &
            "20,35,10,35,21,0.3,5.556,13;25,42,11,42,26,0.6,6.35,14;30,47,11,47,32,0.6,6.35,16;35,52,12,52,37,0.6,6.35,18;" &
            "40,60,13,60,42,0.6,7.938,16;45,65,14,65,47,0.6,7.938,17;50,70,14,70,52,0.6,7.938,19;" &
            "10,26,11,26,12,0.6,5.556,10;12,28,11,28,14,0.6,5.556,11;15,32,12,32,17,0.6,6.35,11;17,35,12,35,19,0.6,6.35,12;" &
            "20,40,14,40,22,0.6,7.144,13;25,47,15,47,27,0.6,7.938,14;30,52,16,52,32,0.6,7.938,16;35,62,18,62,37,1,9.525,16;" &
            "40,68,19,68,42,1,10.319,16;45,73,20,73,47,1,10.319,17;50,78,22,78,52,1,11.112,17"

        ' d (central washer bore), D, T, B (central washer), D1 (housing washer bore), r1, r3, ball diameter, balls:
        ' double direction thrust ball bearings 522..
        Private Const THRUST_DOUBLE_TABLE As String =
            "10,32,22,5,17,0.6,0.3,6.35,11;15,40,26,6,22,0.6,0.3,7.144,12;20,47,28,7,27,0.6,0.3,7.938,13;" &
            "25,52,29,7,32,0.6,0.3,7.938,15;30,62,34,8,37,1,0.3,9.525,15;30,68,36,9,42,1,0.6,10.319,15;" &
            "35,73,37,9,47,1,0.6,10.319,16;40,78,39,9,52,1,0.6,11.112,16"

        Private m_eTypeOfBearing As BearingTypes = BearingTypes.FloatingBearing
        Private m_iBearing As Integer = 1
        Private m_dBore As Double
        Private m_dOutside As Double
        Private m_dThickness As Double
        Private m_dTable()() As Double

        Public Property TypeOfBearing() As BearingTypes
            Get
                Return m_eTypeOfBearing
            End Get
            Set(ByVal value As BearingTypes)
                m_eTypeOfBearing = value
            End Set
        End Property

        ''' <summary>The kind within the family (for rollers a TypeOfBear).</summary>
        Public Property Bearing() As Integer
            Get
                Return m_iBearing
            End Get
            Set(ByVal value As Integer)
                m_iBearing = value
            End Set
        End Property

        Public Property BoreDiameter() As Double
            Get
                Return m_dBore
            End Get
            Set(ByVal value As Double)
                m_dBore = value
            End Set
        End Property

        ''' <summary>0: taken from the table (the smallest row with the bore).</summary>
        Public Property OutsideDiameter() As Double
            Get
                Return m_dOutside
            End Get
            Set(ByVal value As Double)
                m_dOutside = value
            End Set
        End Property

        ''' <summary>0: taken from the table.</summary>
        Public Property Thickness() As Double
            Get
                Return m_dThickness
            End Get
            Set(ByVal value As Double)
                m_dThickness = value
            End Set
        End Property

        ''' <summary>Chooses the table of TypeOfBearing and Bearing.</summary>
        Public Sub SetDimensionsTable()
            Dim strTable As String
            Select Case m_eTypeOfBearing
                Case BearingTypes.CollectionBuiltInBearings
                    strTable = If(m_iBearing = TypeOfBear.TS_type_B, TAPER_TABLE, ROLLER_TABLE)
                Case BearingTypes.BearingThrust
                    strTable = If(m_iBearing = 2, THRUST_DOUBLE_TABLE, THRUST_TABLE)
                Case Else
                    strTable = BALL_TABLE
            End Select
            m_dTable = strTable.Split(";"c).Select(Function(r) r.Split(","c).Select(Function(c) Double.Parse(c, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToArray()
        End Sub

        ''' <summary>
        ''' A dimension of the bearing with the set bore (and outside diameter and width when set).
        ''' bFound is False when the table has no such bearing; the value is then worked out from
        ''' the set sizes (0 for a lubrication groove or hole).
        ''' </summary>
        Public Function GetDimension(ByVal eDimension As BearingDimensions, ByRef bFound As Boolean) As Double
            If m_dTable Is Nothing Then SetDimensionsTable()
            Dim row As Double() = FindRow()
            bFound = row IsNot Nothing
            If row Is Nothing Then row = Estimate()
            Dim dD As Double = row(1), dB As Double = row(2)

            Select Case eDimension
                Case BearingDimensions.OutsideDiameter : Return dD
                Case BearingDimensions.Thickness : Return dB
            End Select

            Select Case m_eTypeOfBearing
                Case BearingTypes.CollectionBuiltInBearings
                    Return RollerDimension(eDimension, row, bFound)
                Case BearingTypes.BearingThrust
                    Return ThrustDimension(eDimension, row)
                Case Else
                    Return BallDimension(eDimension, row)
            End Select
        End Function

        ' ball bearings: 4 inner ring shoulder, 3 outer ring shoulder, 5 fillet, 9 ball, 10 second
        ' fillet, 11 swivel angle (degrees), 7 ring width at the ball row
        Private Function BallDimension(ByVal eDimension As BearingDimensions, ByVal row As Double()) As Double
            Dim dPitch As Double = (row(0) + row(1)) / 2
            Dim dBall As Double = row(4)
            Select Case eDimension
                Case BearingDimensions.Bearings_Dimension4 : Return Math.Round(dPitch - dBall / 2, 3)
                Case BearingDimensions.Bearings_Dimension3 : Return Math.Round(dPitch + dBall / 2, 3)
                Case BearingDimensions.Bearings_Dimension5 : Return row(3)
                Case BearingDimensions.Bearings_Dimension9 : Return dBall
                Case BearingDimensions.Bearings_Dimension10 : Return row(3) / 2
                Case BearingDimensions.Bearings_Dimension11 : Return 15
                Case BearingDimensions.Bearings_Dimension7 : Return Math.Round(row(2) * 0.8, 3)
            End Select
            Return 0
        End Function

        ' roller bearings: O_surface_of_pin roller diameter, O_of_inner_spacer inner raceway,
        ' cartouche_external_diameter inner ring rib, Cartouche_polar_width outer ring rib,
        ' Cartouche_outside_dim fillet r1, Cartouche_width fillet r3; tapered: flange_width cone
        ' width, Width_cartouche cup width, C_flange_dist cup small bore, C contact angle (degrees)
        Private Function RollerDimension(ByVal eDimension As BearingDimensions, ByVal row As Double(), ByVal bFound As Boolean) As Double
            Dim d As Double = row(0), dD As Double = row(1), dB As Double = row(2)
            If m_iBearing = TypeOfBear.TS_type_B Then
                Select Case eDimension
                    Case BearingDimensions.flange_width : Return row(3)
                    Case BearingDimensions.Width_cartouche : Return row(4)
                    Case BearingDimensions.Cartouche_outside_dim : Return row(5)
                    Case BearingDimensions.Cartouche_width : Return row(6)
                    Case BearingDimensions.C : Return row(7)
                    Case BearingDimensions.C_flange_dist : Return Math.Round(dD - 0.3 * (dD - d), 3)
                End Select
                Return 0
            End If
            Dim dF As Double = row(3), dE As Double = row(4)
            Dim dRoller As Double = (dE - dF) / 2
            Select Case eDimension
                Case BearingDimensions.O_surface_of_pin : Return dRoller
                Case BearingDimensions.O_of_inner_spacer : Return dF
                Case BearingDimensions.cartouche_external_diameter : Return Math.Round(dF + 0.8 * dRoller, 3)
                Case BearingDimensions.Cartouche_polar_width : Return Math.Round(dE - 0.8 * dRoller, 3)
                Case BearingDimensions.Cartouche_outside_dim : Return row(5)
                Case BearingDimensions.Cartouche_width : Return row(6)
                Case BearingDimensions.V : Return dRoller
                Case BearingDimensions.C : Return row(6)
                Case BearingDimensions.cartouche_width_in_line_with_mounting
                    ' lubrication groove of the outer ring
                    Return If(bFound, Math.Round(dB / 4, 1), 0)
                Case BearingDimensions.D_lug_width
                    ' lubrication hole
                    Return If(bFound, If(dD <= 62, 2.5, 3.5), 0)
            End Select
            Return 0
        End Function

        ' thrust bearings: RaceDiameterInner shaft washer outside, RaceDiameterOuter housing washer
        ' bore, BallDiameter fillet r1, BallsPerRow ball diameter (the values the builders take
        ' under these names); double direction: Pitch central washer, PitchSeparation fillet r3
        Private Function ThrustDimension(ByVal eDimension As BearingDimensions, ByVal row As Double()) As Double
            Dim dT As Double = row(2)
            If m_iBearing = 2 Then
                Select Case eDimension
                    Case BearingDimensions.BearingDimensionRaceDiameterOuter : Return row(4)
                    Case BearingDimensions.BearingDimensionPitch : Return row(3)
                    Case BearingDimensions.BearingDimensionBallDiameter : Return row(5)
                    Case BearingDimensions.BearingDimensionPitchSeparation : Return row(6)
                    Case BearingDimensions.BearingDimensionBallsPerRow : Return row(7)
                    Case BearingDimensions.BearingDimensionPartNumbersPerBearing : Return row(8)
                End Select
                Return 0
            End If
            Select Case eDimension
                Case BearingDimensions.BearingDimensionRaceDiameterInner : Return row(3)
                Case BearingDimensions.BearingDimensionRaceDiameterOuter : Return row(4)
                Case BearingDimensions.BearingDimensionBallDiameter : Return row(5)
                Case BearingDimensions.BearingDimensionBallsPerRow : Return row(6)
                Case BearingDimensions.BearingDimensionBallDiameterTwo : Return row(6)
                Case BearingDimensions.BearingDimensionPartNumbersPerBearing : Return row(7)
                Case BearingDimensions.BearingDimensionBoreDiameterLarge : Return row(4)
                Case BearingDimensions.BearingDimensionPitch : Return Math.Round(row(3) - (row(3) - row(4)) / 2 + row(6) / 2, 3)
                Case BearingDimensions.BearingDimensionPitchSeparation : Return Math.Round(dT - row(6), 3)
                Case BearingDimensions.BearingDimensionDiameter1 : Return Math.Round((dT - row(6) * 0.6) / 2, 3)
            End Select
            Return 0
        End Function

        Private Function FindRow() As Double()
            For Each row As Double() In m_dTable
                If Math.Abs(row(0) - m_dBore) > 0.001 Then Continue For
                If m_dOutside > 0 AndAlso Math.Abs(row(1) - m_dOutside) > 0.001 Then Continue For
                If m_dThickness > 0 AndAlso Math.Abs(row(2) - m_dThickness) > 0.001 Then Continue For
                Return row
            Next
            Return Nothing
        End Function

        ''' <summary>A row worked out from the set sizes, like the table rows.</summary>
        Private Function Estimate() As Double()
            Dim d As Double = m_dBore
            Dim dD As Double = If(m_dOutside > 0, m_dOutside, Math.Round(d * 1.9 + 10))
            Dim dB As Double = If(m_dThickness > 0, m_dThickness, Math.Round((dD - d) * 0.5))
            Dim dSection As Double = (dD - d) / 2
            Dim r As Double = If(dD <= 35, 0.3, If(dD <= 62, 0.6, 1.0))
            Select Case m_eTypeOfBearing
                Case BearingTypes.CollectionBuiltInBearings
                    If m_iBearing = TypeOfBear.TS_type_B Then
                        Return {d, dD, dB, Math.Round(dB * 0.92, 3), Math.Round(dB * 0.8, 3), r, r, 14}
                    End If
                    Return {d, dD, dB, Math.Round(d + dSection * 0.48, 3), Math.Round(dD - dSection * 0.4, 3), r, r}
                Case BearingTypes.BearingThrust
                    If m_iBearing = 2 Then
                        ' At most 0.49 of the height B: CreateTDA puts two balls and three equal gaps in B. The washers' r at most 0.04 B: it rounds their walls, 0.047 B high.
                        Return {d, dD, dB, Math.Round(dB * 0.25, 3), Math.Round(dD - dSection * 1.4, 3), Math.Round(Math.Min(r, dB * 0.04), 3), r / 2, Math.Round(Math.Min(dSection * 0.65, dB * 0.49), 3), 12}
                    End If
                    Return {d, dD, dB, dD, Math.Round(d + 1, 3), r, Math.Round(dSection * 0.75, 3), 12}
                Case Else
                    Return {d, dD, dB, r, Math.Round(dSection * 0.6, 3)}
            End Select
        End Function

    End Class

End Namespace
