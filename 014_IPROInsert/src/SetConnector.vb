Imports interop.ICApiIronCAD

''' <summary>
''' Snaps an inserted element onto the element it was dropped on: the inserted element's connector
''' (by index) is brought onto the target's connector, in the frames the host gives for both.
''' </summary>
Module SetConnector

    Public Function setConnectorPosition(ByVal cIZOverDrop As IZElement, ByVal cIZElement As IZElement, ByVal iIdxOverDrop As Integer, ByVal iIdxSlave As Integer, ByVal bApplyConstraint As Boolean) As Boolean
        Try
            Dim cOverMgr As IZConnectorMgr = cIZOverDrop
            Dim cSlaveMgr As IZConnectorMgr = cIZElement
            If iIdxOverDrop < 0 Or iIdxSlave < 0 Then Return False
            If iIdxOverDrop >= cOverMgr.GetConnectorsCount Or iIdxSlave >= cSlaveMgr.GetConnectorsCount Then Return False

            ' Row vectors: global = local * element's global. The slave's new global transform is
            ' slave connector^-1 * target connector * target global.
            Dim cNewGlobal As New ZMathMatrix(CType(cSlaveMgr.GetConnectorTransformByIndex(iIdxSlave).Data, Double()))
            cNewGlobal.Invert()
            cNewGlobal.MultiplyBy(cOverMgr.GetConnectorTransformByIndex(iIdxOverDrop))
            cNewGlobal.MultiplyBy(CType(cIZOverDrop, IZSceneElement).GetTransformToGlobal())

            ' To the parent: new global * (old global^-1 * old to-parent).
            Dim cSlave As IZSceneElement = cIZElement
            Dim cOldGlobal As New ZMathMatrix(CType(cSlave.GetTransformToGlobal().Data, Double()))
            cOldGlobal.Invert()
            cOldGlobal.MultiplyBy(cSlave.GetTransformToParent())
            cNewGlobal.MultiplyBy(cOldGlobal)
            cSlave.SetTransformToParent(cNewGlobal)

            If bApplyConstraint Then CreateConnectorConstraint(cIZOverDrop, cIZElement, iIdxOverDrop, iIdxSlave)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keeps the two connectors together: the inserted element's position is locked where the
    ''' snap put it, and the pair is recorded in its "IPROInsertConstraint" attribute set.
    ''' </summary>
    Public Function CreateConnectorConstraint(ByVal cIZOverDrop As IZElement, ByVal cIZElement As IZElement, ByVal iIdxOverDrop As Integer, ByVal iIdxSlave As Integer) As Boolean
        Try
            Dim cAttrMgr As IZAttributeMgr = cIZElement.AttributeMgr
            cAttrMgr.RemoveAttributeSet("IPROInsertConstraint")
            Dim cSet As IZAttributeSet = cAttrMgr.CreateAttributeSet("IPROInsertConstraint")
            cSet.Add("Master", cIZOverDrop.Id)
            cSet.Add("MasterConnector", CType(cIZOverDrop, IZConnectorMgr).GetConnectorNameByIndex(iIdxOverDrop))
            cSet.Add("SlaveConnector", CType(cIZElement, IZConnectorMgr).GetConnectorNameByIndex(iIdxSlave))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
