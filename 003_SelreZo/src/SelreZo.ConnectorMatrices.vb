Imports interop.ICApiIronCAD
Imports IronCADCOMInterop

Partial Public Class SelreZo

   ''' <summary>
   ''' Lateral connector near the start end for face iIdx 1..4: 1 is the +X side, 2 the +Y side,
   ''' 3 the -X side and 4 the -Y side, each rotated 90 degrees about its own axis. The result is
   ''' in system units. Any other iIdx leaves the matrix as constructed.
   ''' </summary>
   Private Function getBottomLatMatrix(ByVal iIdx As Integer) As ZMathMatrix

      Dim objMatrix As ICAOCommon.ICMatrix4d = Nothing
      ' The function returns Nothing when m_cIShapeList.Item(0) is Nothing. The list must hold at
      ' least one shape, normally put there by GetIShapeSteels, because Item(0) on an empty
      ' ArrayList throws instead of returning Nothing.
      getBottomLatMatrix = Nothing

      Dim objTemp As Object
      ' Only the first listed shape sets the connector frame. Any further shapes in m_cIShapeList
      ' are not read by these matrix builders.
      objTemp = m_cIShapeList.Item(0)

      If Not (objTemp Is Nothing) Then
         objMatrix = New ICAOCommon.ICMatrix4d
         Dim dblL As Double
         Dim dblW As Double
         Dim dblH As Double
         Dim dblX As Double
         Dim dblY As Double
         Dim dblZ As Double

         Dim dblXanchor As Double
         Dim dblYanchor As Double
         Dim dblZanchor As Double

         ' Sizes and positions come back as raw page values. Each coordinate is passed separately
         ' through ConvertFromPageUnitToUnit with millimetres before it goes into the matrix.
         GetSizeBox(objTemp, dblL, dblW, dblH)
         UTILS.GetShapePosition(objTemp, dblX, dblY, dblZ)
         UTILS.GetShapeAnchorPosition(objTemp, dblXanchor, dblYanchor, dblZanchor)

         ' Offset from the anchor to the sizebox centre. For example, length 100 with anchor X
         ' 20 gives 30.
         Dim deltaX As Double = ((dblL / 2) - dblXanchor)
         ' The same offset for Y uses the width: width 60 with anchor Y 10 gives 20.
         Dim deltaY As Double = ((dblW / 2) - dblYanchor)
         ' This is the rotation axis for the selected face. Each case below picks an axis in the
         ' XY plane that is perpendicular to the direction of its face.
         Dim vector As New ICAOCommon.ICVector4d

         Dim dblX1 As Double
         Dim dblX2 As Double
         Dim dblX3 As Double

         ' Each case turns 90 degrees about its axis. It then moves the origin half the sizebox
         ' across in that face's direction and keeps the other coordinate on the centre line.
         Select Case iIdx
            Case 1
               vector.SetPosition(0, 1, 0)
               Dim angle As Double = 90
               objMatrix.SetRotationAboutArbitraryAxis(vector, angle)
               ' With L 100 and anchor X 20, deltaX is 30 and X is 80. That is L minus the anchor,
               ' the +X side measured from the anchor.
               dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, (deltaX) + (dblL / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               ' Y stays on the centre line, so faces 1 and 3 are centred across the width.
               dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               ' Z is inset from the start end by half the face size (L for faces 1 and 3, W
               ' for 2 and 4).
               dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, (dblZ) + (dblL / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)

               objMatrix.SetTranslation(dblX1, dblX2, dblX3)

            Case 2
               vector.SetPosition(-1, 0, 0)
               Dim angle As Double = 90
               objMatrix.SetRotationAboutArbitraryAxis(vector, angle)
               dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaX, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               ' With W 60 and anchor Y 10, deltaY is 20 and Y is 50. That is W minus the anchor,
               ' the +Y side.
               dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY + (dblW / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, (dblZ) + (dblW / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)

               objMatrix.SetTranslation(dblX1, dblX2, dblX3)

            Case 3
               vector.SetPosition(0, -1, 0)
               Dim angle As Double = 90
               objMatrix.SetRotationAboutArbitraryAxis(vector, angle)
               ' deltaX - L/2 simplifies to minus the anchor X. With anchor 20 this gives -20, the
               ' -X side.
               dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaX - ((dblL / 2)), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, dblZ + (dblL / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)

               objMatrix.SetTranslation(dblX1, dblX2, dblX3)

            Case 4
               vector.SetPosition(1, 0, 0)
               Dim angle As Double = 90
               objMatrix.SetRotationAboutArbitraryAxis(vector, angle)
               dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaX, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               ' deltaY - W/2 simplifies to minus the anchor Y. With anchor 10 this gives -10, the
               ' -Y side.
               dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY - (dblW / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, (dblZ) + (dblW / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)

               objMatrix.SetTranslation(dblX1, dblX2, dblX3)


         End Select

         ' Flattened row by row, i then j, into the 16 values CreateMathMatrix takes.
         ' StoreAttachmentAttr reads connectors back in this same order.
         Dim dblD(15) As Double
         Dim k As Integer = 0
         For i As Integer = 0 To 3
            For j As Integer = 0 To 3
               dblD(k) = objMatrix.Value(i, j)
               k += 1
            Next
         Next

         ' The application object serves as the math utility that wraps the 16 values into a
         ' ZMathMatrix, so m_cIZElement must already be set when any of these builders runs.
         Dim cIZMathU As IZMathUtility = m_cIZElement.Application
         getBottomLatMatrix = cIZMathU.CreateMathMatrix(dblD)

      Else
         'NON DOVREBBE MAI ENTRARE IN QUESTO IF
      End If

   End Function

   ''' <summary>
   ''' Same faces as getBottomLatMatrix, but at the far end: Z is start plus H minus half the
   ''' face size.
   ''' </summary>
   Private Function getTopLatMatrix(ByVal iIdx As Integer) As ZMathMatrix

      Dim objMatrix As ICAOCommon.ICMatrix4d = Nothing
      getTopLatMatrix = Nothing

      Dim objTemp As Object
      ' As in getBottomLatMatrix, only the first shape of m_cIShapeList is used, and the list must
      ' not be empty.
      objTemp = m_cIShapeList.Item(0)

      If Not (objTemp Is Nothing) Then
         objMatrix = New ICAOCommon.ICMatrix4d
         Dim dblL As Double
         Dim dblW As Double
         Dim dblH As Double
         Dim dblX As Double
         Dim dblY As Double
         Dim dblZ As Double

         Dim dblXanchor As Double
         Dim dblYanchor As Double
         Dim dblZanchor As Double

         GetSizeBox(objTemp, dblL, dblW, dblH)
         UTILS.GetShapePosition(objTemp, dblX, dblY, dblZ)
         UTILS.GetShapeAnchorPosition(objTemp, dblXanchor, dblYanchor, dblZanchor)

         ' These X and Y offsets match getBottomLatMatrix, so the top and bottom connectors of one
         ' face line up and differ only in Z.
         Dim deltaX As Double = ((dblL / 2) - dblXanchor)
         Dim deltaY As Double = ((dblW / 2) - dblYanchor)
         Dim vector As New ICAOCommon.ICVector4d

         Dim dblX1 As Double
         Dim dblX2 As Double
         Dim dblX3 As Double

         Select Case iIdx
            Case 1
               vector.SetPosition(0, 1, 0)
               Dim angle As Double = 90
               objMatrix.SetRotationAboutArbitraryAxis(vector, angle)
               ' X is the same as for bottom face 1. With L 100 and anchor X 20 it is 80.
               dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, (deltaX) + (dblL / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               ' H is the sizebox height, which carries the profile length.
               dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, dblZ + dblH - (dblL / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)

               objMatrix.SetTranslation(dblX1, dblX2, dblX3)

            Case 2
               vector.SetPosition(-1, 0, 0)
               Dim angle As Double = 90
               objMatrix.SetRotationAboutArbitraryAxis(vector, angle)
               objMatrix.SetRotationAboutArbitraryAxis(vector, angle)
               dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaX, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY + (dblW / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               ' With Z 0, H 1000 and W 60, the connector sits at 970, which is 30 in from the far
               ' end.
               dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, dblZ + dblH - (dblW / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)

               objMatrix.SetTranslation(dblX1, dblX2, dblX3)

            Case 3
               vector.SetPosition(0, -1, 0)
               Dim angle As Double = 90
               objMatrix.SetRotationAboutArbitraryAxis(vector, angle)
               dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaX - (dblL / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               ' With Z 0, H 1000 and L 100, Z is 950, mirroring the bottom face 3 inset of 50
               ' from the start.
               dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, dblZ + dblH - (dblL / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)

               objMatrix.SetTranslation(dblX1, dblX2, dblX3)

            Case 4
               vector.SetPosition(1, 0, 0)
               Dim angle As Double = 90
               objMatrix.SetRotationAboutArbitraryAxis(vector, angle)
               dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaX, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY - (dblW / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, dblZ + dblH - (dblW / 2), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)

               objMatrix.SetTranslation(dblX1, dblX2, dblX3)


         End Select

         ' The row-by-row order matches getBottomLatMatrix, so both kinds of lateral connector are
         ' read back the same way.
         Dim dblD(15) As Double
         Dim k As Integer = 0
         For i As Integer = 0 To 3
            For j As Integer = 0 To 3
               dblD(k) = objMatrix.Value(i, j)
               k += 1
            Next
         Next

         Dim cIZMathU As IZMathUtility = m_cIZElement.Application
         getTopLatMatrix = cIZMathU.CreateMathMatrix(dblD)

      Else
         'NON DOVREBBE MAI ENTRARE IN QUESTO IF
      End If

   End Function

   ''' <summary>
   ''' Start connector at the centre of the start end. A straight end is rotated 180 degrees
   ''' about X. A tapered end is raised by half of L * tan(angle) for orientations 0 and 2, or W
   ''' * tan(angle) for 1 and 3. For example, W 100 at 45 degrees gives 50.
   ''' </summary>
   Private Function getStartPointMatrix() As ZMathMatrix

      Dim objMatrix As ICAOCommon.ICMatrix4d = Nothing
      getStartPointMatrix = Nothing

      Dim objTemp As Object
      objTemp = m_cIShapeList.Item(0)

      If Not (objTemp Is Nothing) Then

         objMatrix = New ICAOCommon.ICMatrix4d
         Dim dblL As Double
         Dim dblW As Double
         Dim dblH As Double

         Dim dblXorg As Double
         Dim dblYorg As Double
         Dim dblZorg As Double


         Dim dblX As Double
         Dim dblY As Double
         Dim dblZ As Double

         GetSizeBox(objTemp, dblL, dblW, dblH)
         UTILS.GetShapeAnchorPosition(objTemp, dblXorg, dblYorg, dblZorg)
         UTILS.GetShapePosition(objTemp, dblX, dblY, dblZ)

         ' The connector is centred on the section the same way as the lateral ones. With L 100
         ' and anchor X 20 the X offset is 30.
         Dim deltaX As Double = ((dblL / 2) - dblXorg)
         Dim deltaY As Double = ((dblW / 2) - dblYorg)
         Dim dblHtaper As Double
         Dim angle As Double
         Dim vector As New ICAOCommon.ICVector4d

         '
         ' MOD 20150909
         ' per prendere in considerazione il TAPER

         If m_dStartTaperAngle <> 0 Then
            '
            ' ANGLE A1 
            If m_iStartTaperOrientation = 0 Or m_iStartTaperOrientation = 2 Then

               ' Math.Abs makes the rise independent of the taper's sign. With L 100 at 30
               ' degrees, tan gives about 57.7, and the halving below gives about 28.9.
               dblHtaper = dblL * Math.Tan(Math.Abs(m_dStartTaperAngle) * (Math.PI / 180))
               ' Halving gives the rise at the section centre, where the connector sits, halfway
               ' across the tapered face.
               dblHtaper = dblHtaper / 2

               ' Orientations 0 and 2 share the angle 180 plus the taper and differ only in the
               ' sign of the Y axis. A taper of 10 gives 190 degrees.
               If m_iStartTaperOrientation = 0 Then
                  vector.SetPosition(0, 1, 0)
                  angle = (180 + m_dStartTaperAngle)
               Else
                  vector.SetPosition(0, -1, 0)
                  angle = (180 + m_dStartTaperAngle)
               End If

            ElseIf m_iStartTaperOrientation = 1 Or m_iStartTaperOrientation = 3 Then

               '
               ' ANGLE A2 
               dblHtaper = dblW * Math.Tan(Math.Abs(m_dStartTaperAngle) * (Math.PI / 180))
               ' Add 20150918
               dblHtaper = dblHtaper / 2

               ' Orientations 1 and 3 use only minus the taper, with no 180. Their half turn comes
               ' from the SetRotation(2, 180) calls below.
               If m_iStartTaperOrientation = 3 Then
                  vector.SetPosition(1, 0, 0)
                  angle = -m_dStartTaperAngle
               Else
                  vector.SetPosition(-1, 0, 0)
                  angle = (-m_dStartTaperAngle)
               End If

            End If
         Else
            dblHtaper = 0
            vector.SetPosition(1, 0, 0)
            angle = 180
         End If


         Dim vectorOption As New ICAOCommon.ICVector4d
         Dim outangle As Double

         Dim dblX1 As Double
         Dim dblX2 As Double

         Dim dblX3 As Double
         If m_dStartTaperAngle <> 0 Then

            Dim vector1 As New ICAOCommon.ICVector4d
            ' A turn of -90 for orientation 1 and one of 270 for orientation 3 about the same axis
            ' give the same rotation. Both orientations then add the same half turn.
            If m_iStartTaperOrientation = 1 Then
               ' These rotations are applied before the arbitrary-axis rotation below, and
               ' their order fixes the result.
               objMatrix.SetRotation(3, -90, True)
               objMatrix.SetRotation(2, 180, True)
            ElseIf m_iStartTaperOrientation = 3 Then
               objMatrix.SetRotation(3, 270, True)
               objMatrix.SetRotation(2, 180, True)
            ElseIf m_iStartTaperOrientation = 0 Then
            ElseIf m_iStartTaperOrientation = 2 Then
            End If
         End If

         dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaX, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
         dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
         ' Unlike the lateral connectors, the start point has no half-face inset. Only the taper
         ' rise moves it along Z, and with m_dStartTaperAngle 0 it sits exactly at dblZ.
         dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, dblZ + dblHtaper, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)

         ' This runs after any orientation pre-rotation and before SetTranslation. For a straight
         ' end it is the only rotation, 180 degrees about X.
         objMatrix.SetRotationAboutArbitraryAxis(vector, angle, True)

         objMatrix.SetTranslation(dblX1, dblX2, dblX3)

         objMatrix.GetVectorAxisAndAngle(vectorOption, outangle)


         Dim dblD(15) As Double
         Dim k As Integer = 0
         For i As Integer = 0 To 3
            For j As Integer = 0 To 3
               dblD(k) = objMatrix.Value(i, j)
               k += 1
            Next
         Next

         Dim cIZMathU As IZMathUtility = m_cIZElement.Application
         getStartPointMatrix = cIZMathU.CreateMathMatrix(dblD)
      Else
         'NON DOVREBBE MAI ENTRARE IN QUESTO IF
      End If

   End Function
   ''' <summary>
   ''' End connector at the centre of the far end, Z + H minus the taper rise. A straight end
   ''' gets a zero vector with angle 0, i.e. no rotation, opposite to the 180 degrees at the
   ''' start.
   ''' </summary>
   Private Function getEndPointMatrix() As ZMathMatrix

      Dim objMatrix As ICAOCommon.ICMatrix4d = Nothing
      getEndPointMatrix = Nothing

      Dim objTemp As Object
      objTemp = m_cIShapeList.Item(0)

      If Not (objTemp Is Nothing) Then

         objMatrix = New ICAOCommon.ICMatrix4d
         Dim dblL As Double
         Dim dblW As Double
         Dim dblH As Double

         Dim dblXorg As Double
         Dim dblYorg As Double
         Dim dblZorg As Double


         Dim dblX As Double
         Dim dblY As Double
         Dim dblZ As Double

         GetSizeBox(objTemp, dblL, dblW, dblH)
         UTILS.GetShapeAnchorPosition(objTemp, dblXorg, dblYorg, dblZorg)
         UTILS.GetShapePosition(objTemp, dblX, dblY, dblZ)



         ' The centring on the section is the same as at the start, so the start and end
         ' connectors share X and Y and differ only along the profile.
         Dim deltaX As Double = ((dblL / 2) - dblXorg)
         Dim deltaY As Double = ((dblW / 2) - dblYorg)
         Dim dblHtaper As Double
         Dim angle As Double
         Dim vector As New ICAOCommon.ICVector4d

         If m_dEndTaperAngle <> 0 Then
            '
            '    angle a1
            If m_iEndTaperOrientation = 0 Or m_iEndTaperOrientation = 2 Then

               ' The rise is computed as at the start. With W 100 at 45 degrees on orientation 1
               ' or 3 it is 50, and with L 100 at 30 degrees on orientation 0 or 2 it is about
               ' 28.9.
               dblHtaper = dblL * Math.Tan(Math.Abs(m_dEndTaperAngle) * (Math.PI / 180))
               dblHtaper = dblHtaper / 2

               If m_iEndTaperOrientation = 0 Then
                  vector.SetPosition(0, 1, 0)

                  ' Here orientations 0 and 2 use minus the taper. The half turn comes from
                  ' SetRotation(3, 180) below, not from adding 180 to the angle as
                  ' getStartPointMatrix does.
                  angle = (-m_dEndTaperAngle)
               Else
                  vector.SetPosition(0, -1, 0)

                  angle = (-m_dEndTaperAngle)
               End If

            ElseIf m_iEndTaperOrientation = 1 Or m_iEndTaperOrientation = 3 Then
               '
               ' ANGLE A2 
               dblHtaper = dblW * Math.Tan(Math.Abs(m_dEndTaperAngle) * (Math.PI / 180))
               ' Add 20150918
               dblHtaper = dblHtaper / 2

               If m_iEndTaperOrientation = 3 Then

                  vector.SetPosition(1, 0, 0)

                  angle = (-m_dEndTaperAngle)
               Else
                  vector.SetPosition(-1, 0, 0)

                  angle = (-m_dEndTaperAngle)
               End If

            End If


         Else
            dblHtaper = 0

            vector.SetPosition(0, 0, 0)
            angle = 0

         End If

         Dim outangle As Double


         Dim dblX1 As Double
         Dim dblX2 As Double

         Dim dblX3 As Double


         If m_dEndTaperAngle <> 0 Then
            Dim vector1 As New ICAOCommon.ICVector4d
            ' Orientations 1 and 3 get only the -90 or 270 turn here, without the extra
            ' SetRotation(2, 180) the start applies. Orientations 0 and 2 get a half turn instead.
            If m_iEndTaperOrientation = 1 Then

               objMatrix.SetRotation(3, -90, True)

            ElseIf m_iEndTaperOrientation = 3 Then

               objMatrix.SetRotation(3, 270, True)

            ElseIf m_iEndTaperOrientation = 0 Then

               objMatrix.SetRotation(3, 180, True)

            ElseIf m_iEndTaperOrientation = 2 Then
               objMatrix.SetRotation(3, 180, True)
            End If
         End If

         Dim vectorEnd As New ICAOCommon.ICVector4d
         objMatrix.SetRotationAboutArbitraryAxis(vector, angle, True)

         dblX1 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaX, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
         dblX2 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, deltaY, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
         ' With Z 0, H 1000 and a rise of 28.9, the connector sits at about 971.1. The rise is
         ' subtracted here, while it is added at the start.
         dblX3 = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, dblZ + dblH - dblHtaper, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
         objMatrix.SetTranslation(dblX1, dblX2, dblX3)

         objMatrix.GetVectorAxisAndAngle(vectorEnd, outangle)


         Dim dblD(15) As Double
         Dim k As Integer = 0
         For i As Integer = 0 To 3
            For j As Integer = 0 To 3
               dblD(k) = objMatrix.Value(i, j)
               k += 1
            Next
         Next

         Dim cIZMathU As IZMathUtility = m_cIZElement.Application
         getEndPointMatrix = cIZMathU.CreateMathMatrix(dblD)
      Else
         'NON DOVREBBE MAI ENTRARE IN QUESTO IF
      End If

   End Function
   ''' <summary>
   ''' Reads the sizebox of an I-shape. H is the height variable, which holds the profile length.
   ''' </summary>
   Private Sub GetSizeBox(ByVal objISHape As Object, ByRef dl As Double, ByRef dW As Double, ByRef dH As Double)
      ' Only the first sizebox component is read. No unit conversion happens here, because the
      ' callers convert each derived coordinate themselves.
      Dim cIZComponentSizebox As Object = objISHape.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)

      dl = cIZComponentSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxLengthVariable).Value
      dW = cIZComponentSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxWidthVariable).Value
      dH = cIZComponentSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Value

   End Sub

   ''' <summary>
   ''' Returns the first unsuppressed plain shape taller than 1, in scene units. If none is
   ''' found, it returns the last shape visited.
   ''' </summary>
   Private Function GetIShapeSteel() As Object

      Dim objIShape As Object = Nothing

      ' The shape collection is walked from index 1, in the group's own order, so the first
      ' qualifying shape in that order wins.
      For K As Integer = 1 To m_objShapePart.components(EyeShapeComponentTypes.eyeShapeGroupComponent).Item(1).Shapes.count()
         objIShape = m_objShapePart.Components(EyeShapeComponentTypes.eyeShapeGroupComponent).Item(1).Shapes.item(K)
         If objIShape.suppressed = False And objIShape.type = EyeShapeTypes.eyeShape Then
            Dim dblLen As Double
            Dim objCompSizebox As Object = objIShape.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
            dblLen = objCompSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Value
            ' The threshold 1 is compared raw against the height variable. GetIShapeSteels instead
            ' converts 1 mm to scene units first.
            If dblLen > 1 Then
               Exit For
            End If
         End If
      Next


      ' When the group holds no shapes the loop never runs and Nothing is returned.
      Return objIShape

   End Function
   ''' <summary>
   ''' All "_" shapes are listed whether suppressed or not. If none exist, the list holds only
   ''' the first unsuppressed shape taller than 1 mm, and it may stay empty.
   ''' </summary>
   Private Sub GetIShapeSteels()
      ' A new list replaces any earlier one on each call, so the matrix builders see only the
      ' shapes found by the latest pass.
      m_cIShapeList = New ArrayList

      Dim objIShape As Object = Nothing
      Dim iCount As Integer = m_objShapePart.components(EyeShapeComponentTypes.eyeShapeGroupComponent).Item(1).Shapes.count()

      For K As Integer = 1 To iCount
         objIShape = m_objShapePart.Components(EyeShapeComponentTypes.eyeShapeGroupComponent).Item(1).Shapes.item(K)

         If objIShape.type = EyeShapeTypes.eyeShape Then
            ' Deve partire con underscore e non deve essere soppresso
            ' a numero di copie modificato da sempre l'oggetto risulta soppresso.

            Dim strTMP As String = objIShape.name.ToString()
            ' Shapes are added in group order, so the first "_" shape becomes Item(0), the one all
            ' connector matrices are built from.
            If strTMP.StartsWith("_") Then
               m_cIShapeList.Add(objIShape)
            End If

         End If
      Next

      ' Se la lista e' vuota.


      'Add 20171020
      If m_cIShapeList.Count = 0 Then
         ' The shape count is read again for the fallback pass, which walks the same group from
         ' index 1.
         iCount = m_objShapePart.components(EyeShapeComponentTypes.eyeShapeGroupComponent).Item(1).Shapes.count
         ' Prendo tutte le I-Shape non sopresse con altezza maggiore di 1. 
         For K As Integer = 1 To iCount
            objIShape = m_objShapePart.Components(EyeShapeComponentTypes.eyeShapeGroupComponent).Item(1).Shapes.item(K)
            If objIShape.suppressed = False And objIShape.type = EyeShapeTypes.eyeShape Then
               Dim dblLen As Double
               Dim objCompSizebox As Object = objIShape.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
               dblLen = objCompSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Value
               ' Here the height is compared against 1 mm converted to scene units. With a page in
               ' metres, for example, the threshold would be 0.001 rather than 1.
               If dblLen > UTILS.ConvertMMtoScene(m_objShapePart.page, 1) Then
                  m_cIShapeList.Add(objIShape)
                  ' Stopping at the first match leaves the fallback list with exactly one shape.
                  Exit For
               End If
            End If
         Next
      End If


   End Sub

End Class
