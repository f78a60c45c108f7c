''' <summary>
''' Places a new steel against the steel it was dropped on: the new part's landing connector
''' (Placement.LandingAttachPointIndex) is brought face to face onto the dropped-on steel's
''' connector (Placement.OverDropAttachPointIndex), and the two connector names are kept in the Placement
''' so that the dialog's Top buttons can step to the next ones.
''' </summary>
Module SetConnector
    Public Function setConnectorPosition(ByVal objOverDropShape As Object, ByVal objNewPart As Object, ByVal cPlacement As Placement) As Boolean
        Try
            If cPlacement.OverDropAttachPointIndex < 0 Or cPlacement.LandingAttachPointIndex < 0 Then Return False
            Dim cIZOver As interop.ICApiIronCAD.IZConnectorMgr = UTILS.XformShapeToIZElement(objOverDropShape)
            Dim cIZNew As interop.ICApiIronCAD.IZConnectorMgr = UTILS.XformShapeToIZElement(objNewPart)
            If cIZOver Is Nothing Or cIZNew Is Nothing Then Return False
            If cPlacement.OverDropAttachPointIndex >= cIZOver.GetConnectorsCount Or cPlacement.LandingAttachPointIndex >= cIZNew.GetConnectorsCount Then Return False
            cPlacement.OverDropAttachPointName = cIZOver.GetConnectorNameByIndex(cPlacement.OverDropAttachPointIndex)
            cPlacement.LandingAttachPointName = cIZNew.GetConnectorNameByIndex(cPlacement.LandingAttachPointIndex)

            ' Connector transforms are in system units in the part's frame, taken to page units as
            ' the part's position is. The two connectors meet face to face (a steel's end
            ' connectors point out of it, the start one turned half a turn about X):
            ' landing^-1 * half turn about X * over * part
            Dim mLanding As ICAOCommon.ICMatrix4d = GetConnectorMatrix(cIZNew, cPlacement.LandingAttachPointIndex, objNewPart.Page)
            Dim mOver As ICAOCommon.ICMatrix4d = GetConnectorMatrix(cIZOver, cPlacement.OverDropAttachPointIndex, objNewPart.Page)
            Dim cOverShape As New ICAOCommon.ICShape
            cOverShape.Shape = objOverDropShape
            Dim mFaceToFace As New ICAOCommon.ICMatrix4d
            mFaceToFace.SetRotation(1, 180)
            mLanding.Invert()
            mLanding.MultiplySelfByMatrix(mFaceToFace)
            mLanding.MultiplySelfByMatrix(mOver)
            mLanding.MultiplySelfByMatrix(cOverShape.PositionTransform)

            Dim dx, dy, dz, drx, dry, drz, dAngle As Double
            mLanding.GetTranslation(dx, dy, dz)
            mLanding.GetAxisAndAngle(drx, dry, drz, dAngle)
            UTILS.SetShapePosition(objNewPart, dx, dy, dz)
            UTILS.SetShapeRotation(objNewPart, drx, dry, drz, dAngle)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function GetConnectorMatrix(ByVal cConnMgr As interop.ICApiIronCAD.IZConnectorMgr, ByVal iIndex As Integer, ByVal objPage As Object) As ICAOCommon.ICMatrix4d
        Dim cIZMatrix As interop.ICApiIronCAD.IZMathMatrix = cConnMgr.GetConnectorTransformByIndex(iIndex)
        Dim dData() As Double = cIZMatrix.Data
        Dim dValues(3, 3) As Double
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                dValues(i, j) = dData(i * 4 + j)
            Next
        Next
        For j As Integer = 0 To 2
            dValues(3, j) = UTILS.ConvertToSceneUnit(objPage, dValues(3, j), ICAOCommon.UnitUtils.ICUnit.icSystemUnit)
        Next
        Dim cMatrix As New ICAOCommon.ICMatrix4d
        cMatrix.SetMatrix(dValues)
        Return cMatrix
    End Function
End Module
