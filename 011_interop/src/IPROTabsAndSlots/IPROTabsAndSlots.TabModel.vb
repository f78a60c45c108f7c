Imports interop

Namespace IPROTabsAndSlots
Partial Public Class IPROTabsAndSlots

    ''' <summary>
    ''' Loads the tab model strName of the library (&lt;MelneToDir&gt;Tabs\strName.ics) onto the part
    ''' the tabs were dropped on: the features of its part are copied into the part and become the
    ''' first tab of a new tab set (a new TabID). A model loaded before is removed first.
    ''' </summary>
    Public Function LoadTabModel(ByVal strName As String) As Boolean
        Dim strFile As String = GetLibraryFolder() & "Tabs\" & strName & ".ics"
        If Not System.IO.File.Exists(strFile) Then Return False
        If m_cTabs IsNot Nothing AndAlso m_cTabs.Count > 0 Then DiscardPlacement()
        Dim cIZSDoc As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
        Dim cIZModel As ICApiIronCAD.IZElement = cIZSDoc.ImportModel(strFile, False)
        If cIZModel Is Nothing Then Return False
        'THE FEATURES OF THE MODEL'S PART
        Dim cIZSource As ICApiIronCAD.IZElement = cIZModel
        If cIZModel.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then cIZSource = cIZModel.GetFirstChild
        Dim omni As Object = cIZSource.GetChildren
        Dim cFeatures As New List(Of ICApiIronCAD.IZElement)
        For i As Integer = 0 To omni.length - 1
            Dim cIZFeature As ICApiIronCAD.IZFeature = omni(i)
            Dim iBefore As Integer = m_cIZElement.GetChildrenCount
            cIZFeature.CopyFeatureTo(m_cIZElement)
            Dim omniNew As Object = m_cIZElement.GetChildren
            If omniNew.length > iBefore Then cFeatures.Add(omniNew(omniNew.length - 1))
        Next
        cIZModel.Remove()
        If cFeatures.Count = 0 Then Return False
        m_strTabID = Guid.NewGuid.ToString
        m_strTabModelName = strName
        m_cTabFeatures = cFeatures.ToArray
        m_cTabs = New ArrayList
        m_cTabs.Add(m_cTabFeatures)
        m_bNoAutoSlotInTabs = Not cFeatures.Exists(Function(f) f.Name.ToUpper.Contains("DRILL"))
        VerifyExistingParameters()
        GetParameters()
        Return True
    End Function

    ''' <summary>
    ''' Writes the tab sizes back to the profile parameters of the tab features, the reverse of
    ''' GetParameters: H (less the height reduction; not on SMDRILL features), L (the stretched
    ''' length in the centred and stretched mode), R, RH, TH, TL. Parameters an expression drives
    ''' stay as they are.
    ''' </summary>
    Public Sub ApplyParameters()
        If m_cTabs Is Nothing OrElse m_cTabs.Count = 0 Then Exit Sub
        Dim iUnits As New IPROUnits(m_cIZElement)
        For Each cElms As ICApiIronCAD.IZElement() In m_cTabs
            For i As Integer = 0 To cElms.Length - 1
                Try
                    Dim cIZExtrudeFeature As ICApiIronCAD.IZExtrudeFeature = cElms(i)
                    Dim cIZProfile As ICApiIronCAD.IZProfile = cIZExtrudeFeature.CrossSection
                    Dim cSElm As ICApiIronCAD.IZSceneElement = cIZProfile
                    Dim cIZParamMMgr As ICApiIronCAD.IZParameterMgr = cSElm.ParameterMgr
                    For j As Integer = 0 To cIZParamMMgr.Count - 1
                        Dim cIZParam As ICApiIronCAD.IZParameter = cIZParamMMgr.GetParameter(j)
                        If cIZParam.Expression <> "" Then Continue For
                        Dim dblValue As Double = Double.NaN
                        Select Case cIZParam.Name.ToUpper
                            Case "H"
                                If Not cElms(i).Name.ToUpper.Contains("SMDRILL") Then dblValue = m_dblTabHeight - m_dblTabHeightReduction
                            Case "L"
                                dblValue = If(m_iMode = 4, iUnits.ConvertUnits(Nothing, m_dblTabLengthCalc, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), m_dblTabLength)
                            Case "R"
                                dblValue = m_dblTabRoundT
                            Case "RH"
                                dblValue = m_dblTabRHole
                            Case "TH"
                                dblValue = m_dblSlotTollH
                            Case "TL"
                                dblValue = m_dblSlotTollL
                        End Select
                        If Not Double.IsNaN(dblValue) Then cIZParam.Value = iUnits.ConvertUnits(Nothing, dblValue, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                    Next
                Catch ex As Exception
                End Try
            Next
        Next
    End Sub

End Class
End Namespace
