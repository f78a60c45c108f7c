' Probes the geometry around a selected edge by adding a temporary shape at the edge point,
' extending it one way and then the other, and asking the page whether it interferes with
' m_objTShapeToDrill. verifyIntersectEdge turns those hit counts into the m_bOnCounterPart and
' m_bInner flags. getDirection reads those flags to choose the probe size and stores in
' m_iDirection which side was hit, so it depends on verifyIntersectEdge having set the flags. Each
' probe is deleted through SceneUtils before the method returns. GetIDAssociatedCylinder finds the
' child of the target that a given groove touches.
Imports ICAOCommon

Partial Public Class Grooves
    Inherits IC2DProjectedThreads

#Region "Memeber variables Grooves"

#End Region

#Region "Grooves private methods"
    Private Function verifyIntersectEdge() As Boolean
        Dim objTreeShapeCyl As Object
        Dim objShape1 As Object
        Dim objShape2 As Object
        Dim ITemp As New SceneUtils
        Dim iCount As Integer

        ' The probe is added under the first item of a component collection of the target's
        ' instance shape, and DeleteShape removes it at the end.
        objShape1 = m_objTShapeToDrill.InstanceShape.Components(CType(23, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)
        objShape2 = objShape1.Shapes(CType(6, IronCADCOMInterop.EyeShapeTypes)).Add
        ' Rotation is cleared, the probe is placed at the selected edge point with a zero anchor,
        ' and only then is it rotated by m_drX, m_drY, m_drZ and m_drAngle.
        Call SetShapeRotation(objShape2, 0, 0, 0, 0)
        Call SetShapePosition(objShape2, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
        Call SetShapeAnchorPosition(objShape2, 0, 0, 0)
        Call SetShapeRotation(objShape2, m_drX, m_drY, m_drZ, m_drAngle)
        Call CreateTmpShape(objShape2, m_D, 1)

        ' If the tree shape cannot be obtained, no probe is counted, iCount stays 0 and the
        ' outcome is read as m_bOnCounterPart.
        objTreeShapeCyl = XFormShapeToTreeShape(objShape2.Page.Shape.ChildShapes, objShape2)

        If objTreeShapeCyl IsNot Nothing Then
            If objShape2.Page.CheckInterference(m_objTShapeToDrill, objTreeShapeCyl) Then
                iCount = 1

            End If

            Call SetShapePosition(objShape2, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
            Call SetShapeAnchorPosition(objShape2, 0, 0, 0)
            Call SetShapeRotation(objShape2, m_drX, m_drY, m_drZ, m_drAngle)
            ' The second probe uses sign -1, and the tree shape found above is reused rather than
            ' fetched again.
            Call CreateTmpShape(objShape2, m_D, -1)
            If objShape2.Page.CheckInterference(m_objTShapeToDrill, objTreeShapeCyl) Then
                iCount = iCount + 1
            End If
        End If


        ' No hits set m_bOnCounterPart and two hits set m_bInner; neither flag is cleared here, so
        ' any earlier value stays. A hit on one side only is probed again with a smaller size.
        If iCount = 0 Then
            m_bOnCounterPart = True
        ElseIf iCount = 2 Then
            m_bInner = True
        Else
            iCount = 0


            Call SetShapeRotation(objShape2, m_drX, m_drY, m_drZ, m_drAngle)
            Call SetShapePosition(objShape2, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
            Call SetShapeAnchorPosition(objShape2, 0, 0, 0)
            ' For example, with m_D = 30 the retry probe uses 20.
            Call CreateTmpShape(objShape2, m_D - 10, 1)

            objTreeShapeCyl = XFormShapeToTreeShape(objShape2.Page.Shape.ChildShapes, objShape2)

            If objTreeShapeCyl IsNot Nothing Then
                If objShape2.Page.CheckInterference(m_objTShapeToDrill, objTreeShapeCyl) Then
                    iCount = 1
                End If

                Call SetShapePosition(objShape2, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                Call SetShapeAnchorPosition(objShape2, 0, 0, 0)
                Call CreateTmpShape(objShape2, m_D - 10, -1)

                If objShape2.Page.CheckInterference(m_objTShapeToDrill, objTreeShapeCyl) Then
                    iCount = iCount + 1
                End If
            End If


            ' Retry mapping: no hits set both flags, one hit sets only m_bInner, and two hits
            ' clear both flags.
            If iCount = 0 Then
                m_bOnCounterPart = True
                m_bInner = True
            ElseIf iCount = 1 Then
                m_bInner = True
            ElseIf iCount = 2 Then
                m_bOnCounterPart = False
                m_bInner = False
            End If
        End If
        ITemp.DeleteShape(objShape2)
        ITemp = Nothing
    End Function
    Private Function getDirection() As Boolean
        Dim objTreeShapeCyl As Object
        Dim objShape1 As Object
        Dim objShape2 As Object
        Dim ITemp As New SceneUtils


        ' The -1 side is always probed first in each block.
        m_iDirection = -1

        objShape1 = m_objTShapeToDrill.InstanceShape.Components(CType(23, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)
        objShape2 = objShape1.Shapes(CType(6, IronCADCOMInterop.EyeShapeTypes)).Add
        Call SetShapePosition(objShape2, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
        Call SetShapeAnchorPosition(objShape2, 0, 0, 0)
        Call SetShapeRotation(objShape2, m_drX, m_drY, m_drZ, m_drAngle)

        ' And binds tighter than Or, so this block runs when exactly one flag is set, using m_D -
        ' 10. The block below runs when both flags match and uses m_D, so exactly one block runs.
        If m_bOnCounterPart And Not m_bInner Or Not m_bOnCounterPart And m_bInner Then
            Call CreateTmpShape(objShape2, m_D - 10, m_iDirection)

            objTreeShapeCyl = XFormShapeToTreeShape(objShape2.Page.Shape.ChildShapes, objShape2)

            If objTreeShapeCyl IsNot Nothing Then
                ' A hit on the -1 side stores 1, and a hit only on the 1 side stores -1. The
                ' function returns True as soon as either side hits.
                If objShape2.Page.CheckInterference(m_objTShapeToDrill, objTreeShapeCyl) Then
                    getDirection = True 'We need to exit verify all
                    m_iDirection = 1
                    ITemp.DeleteShape(objShape2)
                    ITemp = Nothing
                    Exit Function
                Else
                    m_iDirection = 1


                    Call SetShapePosition(objShape2, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                    Call SetShapeAnchorPosition(objShape2, 0, 0, 0)

                    Call CreateTmpShape(objShape2, m_D - 10, m_iDirection)
                    If objShape2.Page.CheckInterference(m_objTShapeToDrill, objTreeShapeCyl) Then
                        getDirection = True 'We need to exit verify all
                        m_iDirection = -1
                        ITemp.DeleteShape(objShape2)
                        ITemp = Nothing
                        Exit Function
                    End If
                End If
            End If
        End If

        ' This reset lets the second block probe the -1 side first. When the first block ran and
        ' missed, it also leaves -1 as the final value.
        m_iDirection = -1
        If m_bOnCounterPart And m_bInner Or Not m_bOnCounterPart And Not m_bInner Then
            Call CreateTmpShape(objShape2, m_D, m_iDirection)

            objTreeShapeCyl = XFormShapeToTreeShape(objShape2.Page.Shape.ChildShapes, objShape2)

            If objTreeShapeCyl IsNot Nothing Then

                If objShape2.Page.CheckInterference(m_objTShapeToDrill, objTreeShapeCyl) Then
                    getDirection = True 'We need to exit verify all
                    m_iDirection = 1
                    ITemp.DeleteShape(objShape2)
                    ITemp = Nothing
                    Exit Function
                Else
                    m_iDirection = 1

                    Call SetShapePosition(objShape2, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                    Call SetShapeAnchorPosition(objShape2, 0, 0, 0)
                    Call CreateTmpShape(objShape2, m_D, m_iDirection)

                    If objShape2.Page.CheckInterference(m_objTShapeToDrill, objTreeShapeCyl) Then
                        getDirection = True 'We need to exit verify all
                        m_iDirection = -1
                        ITemp.DeleteShape(objShape2)
                        ITemp = Nothing
                        Exit Function
                    End If
                End If
            End If
        End If
        ' This point is reached only when no probe hit, so the result is False. m_iDirection is -1
        ' after the first block, but 1 after misses in the second block.
        ITemp.DeleteShape(objShape2)
        ITemp = Nothing
    End Function


    ''' <summary>
    ''' The groove is converted once to a tree shape under the target. Children are then tested in
    ''' index order from 1, and the SystemID of the first one that interferes is returned. If none
    ''' interferes, the result is 0.
    ''' </summary>
    Private Function GetIDAssociatedCylinder(ByVal objGroove As Object) As Long
        Dim lCount As Integer
        Dim IShape As Object
        Dim objShape As Object

        objShape = XFormShapeToTreeShape(m_objTShapeToDrill.ChildShapes, objGroove)
        For lCount = 1 To m_objTShapeToDrill.ChildShapes.Count
            IShape = m_objTShapeToDrill.ChildShapes.Item(lCount)

            ' Children named TMP_Cylinder are skipped, so a probe left under the target is never
            ' reported.
            If IShape.InstanceShape.Name <> "TMP_Cylinder" Then
                If IShape.InstanceShape.Page.CheckInterference(IShape, objShape) Then
                    GetIDAssociatedCylinder = IShape.InstanceShape.SystemID
                    Exit For
                End If
            End If
        Next lCount
    End Function
#End Region
End Class
