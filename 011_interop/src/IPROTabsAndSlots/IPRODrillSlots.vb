Imports interop
Imports interop.ICApiIronCAD

Namespace IPROTabsAndSlots
''' <summary>
''' The slots a tab cuts: each DRILL feature of a tab is copied into the parts it meets (those the
''' tab goes through), placed where the DRILL feature stands. The copies carry the attribute set
''' "IPRODrillSlots" (TabID, PartID of the part holding the tab), by which they are removed again.
''' </summary>
Public Class IPRODrillSlots

    Private Const SLOT_SET As String = "IPRODrillSlots"
    Private m_cIZBase As ICApiIronCAD.IZBaseApp

    Public Sub New(ByVal cIZBase As ICApiIronCAD.IZBaseApp)
        m_cIZBase = cIZBase
    End Sub

    ''' <summary>Removes from every part of the active document the slots of this tab set made by the part lPartID.</summary>
    Public Sub RemoveAutomaticSlots(ByVal strTabID As String, ByVal lPartID As Integer)
        Dim cIZDoc As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
        Dim cSlots As New List(Of ICApiIronCAD.IZElement)
        Dim cIZElm As ICApiIronCAD.IZElement = cIZDoc.GetFirstChild
        Do While cIZElm IsNot Nothing
            CollectSlots(cIZElm, strTabID, lPartID, cSlots)
            cIZElm = cIZDoc.GetNextChild
        Loop
        For Each cSlot As ICApiIronCAD.IZElement In cSlots
            cSlot.Remove()
        Next
    End Sub

    Private Sub CollectSlots(ByVal cIZElm As ICApiIronCAD.IZElement, ByVal strTabID As String, ByVal lPartID As Integer, ByVal cSlots As List(Of ICApiIronCAD.IZElement))
        Dim cIZAttSet As ICApiIronCAD.IZAttributeSet = cIZElm.AttributeMgr.GetAttributeSet(SLOT_SET)
        If cIZAttSet IsNot Nothing Then
            If CStr(cIZAttSet.Item("TabID").AttributeValue) = strTabID And CInt(cIZAttSet.Item("PartID").AttributeValue) = lPartID Then cSlots.Add(cIZElm)
        End If
        Dim omni As Object = cIZElm.GetChildren
        If omni Is Nothing Then Exit Sub
        For i As Integer = 0 To omni.length - 1
            CollectSlots(omni(i), strTabID, lPartID, cSlots)
        Next
    End Sub

    ''' <summary>
    ''' Cuts the DRILL feature cIZDrill of the part cIZPart into every other part it meets: a copy of
    ''' the feature in that part, at the same place, as deep as dblDepth (page units) along the face
    ''' normal. Returns the number of slots cut.
    ''' </summary>
    Public Function ApplyDrillsToInterference(ByVal cIZPart As ICApiIronCAD.IZElement, ByVal cVecNormal As ICApiIronCAD.ZMathVector, ByVal cIZDrill As ICApiIronCAD.IZElement, ByVal dblDepth As Double) As Integer
        Dim iNum As Integer = 0
        Dim strTabID As String = ""
        Dim cIZAttSet As ICApiIronCAD.IZAttributeSet = cIZDrill.AttributeMgr.GetAttributeSet("IPROTabsAndSlots")
        If cIZAttSet IsNot Nothing Then strTabID = cIZAttSet.Item("TabID").AttributeValue
        Dim cDrillGlobal As ICApiIronCAD.ZMathMatrix = GetGlobalMatrix(cIZDrill)
        For Each cTarget As ICApiIronCAD.IZElement In GetPartsMet(cIZPart, cIZDrill)
            Dim cIZFeature As ICApiIronCAD.IZFeature = cIZDrill
            Dim iBefore As Integer = cTarget.GetChildrenCount
            cIZFeature.CopyFeatureTo(cTarget)
            Dim omni As Object = cTarget.GetChildren
            If omni.length <= iBefore Then Continue For
            Dim cSlot As ICApiIronCAD.IZElement = omni(omni.length - 1)
            'THE SLOT IS A FEATURE OF ITS OWN, NOT A LINK OF THE TAB'S FEATURE
            Dim cSlotElm As ICApiIronCAD.IZSceneElement = cSlot
            cSlotElm.Unlink()
            cSlot.AttributeMgr.RemoveAttributeSet("IPROTabsAndSlots")
            Try
                Dim ciz As ICApiIronCAD.IZExtensibility = cSlot
                ciz.RemoveExtensionObject("IPROTabsAndSlots.IPROTabsAndSlotsEDO", True)
            Catch ex As Exception
            End Try
            cSlot.SetSuppressState(False)
            If cSlot.Name.StartsWith("||") Then cSlot.Name = cSlot.Name.Replace("||", "")
            Dim cSlotSet As ICApiIronCAD.IZAttributeSet = cSlot.AttributeMgr.CreateAttributeSet(SLOT_SET)
            cSlotSet.Add("TabID", strTabID, False)
            cSlotSet.Add("PartID", cIZPart.Id, False)
            cSlotSet.Add("Depth", dblDepth, False)
            'THE SLOT STANDS WHERE THE DRILL FEATURE STANDS, IN THE FRAME OF THE PART CUT
            Dim cToTarget As ICApiIronCAD.ZMathMatrix = GetGlobalMatrix(cTarget)
            cToTarget.Invert()
            Dim cLocal As New ICApiIronCAD.ZMathMatrix(MatrixData(cDrillGlobal))
            cLocal.MultiplyBy(cToTarget)
            Dim cSElm As ICApiIronCAD.IZSceneElement = cSlot
            cSElm.SetTransformToParent(cLocal)
            iNum += 1
        Next
        Return iNum
    End Function

    ''' <summary>
    ''' Sheet metal thickness of the first sheet metal part (other than cIZPart) the DRILL feature
    ''' meets; 0 when it meets none.
    ''' </summary>
    Public Function GetSMThicknessOfpartToDrill(ByVal cIZPart As ICApiIronCAD.IZElement, ByVal cVecNormal As ICApiIronCAD.ZMathVector, ByVal cIZDrill As ICApiIronCAD.IZElement, ByVal dblDepth As Double) As Double
        For Each cTarget As ICApiIronCAD.IZElement In GetPartsMet(cIZPart, cIZDrill)
            If cTarget.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cIZSM As ICApiIronCAD.IZSheetMetalPart = cTarget
                Dim iUnits As New IPROUnits(cTarget)
                Return iUnits.ConvertUnits(Nothing, cIZSM.Thickness, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            End If
        Next
        Return 0
    End Function

    ''' <summary>The parts of the active document the feature meets; cIZPart and the part holding the feature left out.</summary>
    Private Function GetPartsMet(ByVal cIZPart As ICApiIronCAD.IZElement, ByVal cIZDrill As ICApiIronCAD.IZElement) As List(Of ICApiIronCAD.IZElement)
        Dim cParts As New List(Of ICApiIronCAD.IZElement)
        Dim cIZDoc As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
        Dim cIZCheck As ICApiIronCAD.IZPart = cIZDrill
        Dim lHolderID As Integer = cIZDrill.GetParent.Id
        Dim cIZElm As ICApiIronCAD.IZElement = cIZDoc.GetFirstChild
        Do While cIZElm IsNot Nothing
            Dim bHit As Boolean = False
            Dim omni As Object = Nothing
            cIZCheck.CheckInterference(cIZElm, bHit, omni)
            If bHit Then
                Dim cIZArray As ICApiIronCAD.IZArray = omni
                Dim iNum As Integer = 0
                cIZArray.Count(iNum)
                For i As Integer = 0 To iNum - 1
                    Dim obj As Object = Nothing
                    cIZArray.Get(i, obj)
                    Dim cMet As ICApiIronCAD.IZElement = obj
                    If cMet.Id <> cIZPart.Id And cMet.Id <> lHolderID And Not cParts.Exists(Function(p) p.Id = cMet.Id) Then cParts.Add(cMet)
                Next
            End If
            cIZElm = cIZDoc.GetNextChild
        Loop
        Return cParts
    End Function

    Private Function GetGlobalMatrix(ByVal cIZElm As ICApiIronCAD.IZElement) As ICApiIronCAD.ZMathMatrix
        Dim cSElm As ICApiIronCAD.IZSceneElement = cIZElm
        Dim cMtrx As New ICApiIronCAD.ZMathMatrix(MatrixData(cSElm.GetTransformToParent))
        Dim cParent As ICApiIronCAD.IZElement = cIZElm.GetParent
        Do While cParent IsNot Nothing
            If cParent.Id = 0 Then Exit Do
            cSElm = cParent
            cMtrx.MultiplyBy(cSElm.GetTransformToParent)
            cParent = cParent.GetParent
        Loop
        Return cMtrx
    End Function

    Private Function MatrixData(ByVal cMtrx As ICApiIronCAD.ZMathMatrix) As Double()
        Return CType(cMtrx.Data, Double())
    End Function

End Class
End Namespace
