Partial Public Class Bolt

    ''' <summary>
    ''' Loads the state written by SetData. It returns True only for a shape marked as a bolt (name slot 1,
    ''' number slot 0 = 0), and otherwise returns False with all fields unchanged.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count = 0 Then Return False
        Dim objVar As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
        If objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value <> "Bolt" Or objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 0).Value <> 0 Then Return False
        m_strDesCode = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 2).Value
        m_iBoltType = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 1).Value
        m_lngCompID = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value
        m_iAutoPartNumber = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 4).Value
        m_iIDNorma = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 5).Value
        m_dblA = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 9).Value
        m_dblD = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 10).Value
        m_dblL = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 11).Value
        m_dblP = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 12).Value
        m_strNorma = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 13).Value
        m_strCodice = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 14).Value
        m_strDataFile = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 15).Value
        m_strMatCode = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 16).Value
        m_strFileMaterial = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 17).Value
        m_strNormDescr = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 18).Value
        m_iHoleStart = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value
        m_iHoleInter = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value
        m_iHoleLast = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 22).Value
        m_iHoleTollID1 = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 23).Value
        m_bHoleLenAsScrew = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 24).Value
        m_iHoleTollID2 = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 25).Value
        m_iHoleTollID3 = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 26).Value
        m_bUsePNPrefix = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 47).Value
        m_strPNPrefix = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 47).Value
        m_iPartNameMode = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 48).Value
        m_iUnit = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 50).Value
        ' As ScrewNoHead's GetData: a bolt read back is shown in the 2D views as its own thread.
        m_lDwgTransferFlags = 1
        Return True
    End Function
End Class

Partial Public Class Bolt

    ''' <summary>
    ''' Deletes the automatic holes this fastener drilled (they carry its element id), after
    ''' suppressing them all first, as RemoveAutomaticHoles of ScrewNoHead does.
    ''' </summary>
    Public Sub RemoveAllAutomaticHoles()
        If m_cIZElement Is Nothing Then Exit Sub
        Dim objScene As New ICAOCommon.SceneUtils
        Dim iTmpColl As New Collection
        HoleUtils.getCollectionOfHolesUsingID(m_objShapePart.application.activePage.shape.ChildShapes, m_cIZElement.Id, iTmpColl)
        For i As Integer = 1 To iTmpColl.Count
            iTmpColl.Item(i).Suppressed = True
        Next i
        For i As Integer = 1 To iTmpColl.Count
            Try
                objScene.DeleteShape(iTmpColl.Item(i))
            Catch exc As Exception
            End Try
        Next i
        If iTmpColl.Count > 0 Then m_objShapePart.Page.Update()
    End Sub

    ''' <summary>
    ''' Drills the holes again along the axis: the old automatic holes go, then addHoleToPart
    ''' makes them from the stored hole settings (slots 20 to 26).
    ''' </summary>
    Public Sub updateFastenerHole(ByVal bMoved As Boolean)
        If m_objShapePart Is Nothing Or m_cIZElement Is Nothing Then Exit Sub
        RemoveAllAutomaticHoles()
        addHoleToPart(m_objShapePart, m_cIZElement, m_iHoleStart, m_iHoleInter, m_iHoleLast, m_iHoleTollID1, m_iHoleTollID2, m_iHoleTollID3, m_bHoleLenAsScrew)
    End Sub

    Public Sub updateHole(ByVal bMoved As Boolean)
        updateFastenerHole(bMoved)
    End Sub
End Class
