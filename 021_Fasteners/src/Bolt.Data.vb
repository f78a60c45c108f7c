' Reads a bolt's catalogue data and material density, and keeps its BOM fields and parameters in
' step with the CAD shape. LoadData looks up the component row for the current code and length,
' collects the custom lines and hands the row to CreateComponent. GetBOMInformation copies the
' part's BOM fields and custom properties into members. SetData and SetHoleData write members into
' the shape's first variable component under fixed slot indices, and the two must agree on those
' indices. Option Strict Off is needed because the shape is reached through late-bound Object
' calls.
Option Strict Off
Option Explicit On

Partial Public Class Bolt
    Inherits ICAOCommon.IC2DProjectedThreads

#Region "Variables"

    ' Unit
#End Region

    ''' <summary>
    ''' Returns True only when GetComponentData finds a row; otherwise it falls through and the
    ''' Boolean function returns its default, False, with no members changed.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim arrData() As String = Nothing
        Dim strLibraryPath As String = ""
        Dim strCompFolder As String = ""

        strLibraryPath = Utils.GetLibraryDataFolder(m_iIDNorma)
        strCompFolder = Utils.GetLibraryCompFolder(0)

        ' m_dblL is held in page units, but the data file is searched in m_iUnit units, so the
        ' length is converted before the lookup.
        Dim dblL As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, m_dblL, m_iUnit)

        If DataUtils.GetComponentData(strLibraryPath & strCompFolder & m_strDataFile, m_strCodice, dblL, _
                                      m_iUnit, arrData) = True Then

            Dim strFileMateriale As String = Utils.GetMaterialFolder()
            ' The material folder may come back without a trailing separator, so one is added
            ' before the file name is joined on.
            If strFileMateriale.EndsWith("\") = False Then strFileMateriale = strFileMateriale & "\"

            Dim dblDens As Double = DataUtils.GetMaterialDensity(strFileMateriale & m_strFileMaterial, m_strMatCode, m_strTexture)
            ' A density of zero or less leaves the current m_dblDensity unchanged.
            If dblDens > 0 Then m_dblDensity = dblDens

            Dim iCont As Integer = 0
            ' ReDim to -1 leaves an empty array, so a row with no custom lines clears any earlier
            ' custom data.
            ReDim m_strCustomDataComp(-1)
            For i As Integer = 0 To arrData.Length - 1
                Dim strRigaCustom As String = arrData(i).Trim
                ' Only lines starting with "#" are custom data. Replace removes every "#", not
                ' just the first, so "#Finish=Zn" becomes "Finish=Zn" and "#A#B" becomes "AB".
                If strRigaCustom.StartsWith("#") = True Then
                    ReDim Preserve m_strCustomDataComp(iCont)
                    m_strCustomDataComp(iCont) = strRigaCustom.Replace("#", "")
                    iCont += 1
                End If
            Next

            Call Utils.SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)

            ' The last returned line is taken as the row itself and kept for a later edit.
            m_strPNData = arrData(arrData.Length - 1).Trim 'save data line to search for custom description or graphics during a possible edit action
            ' CreateComponent gets the full array, including the "#" lines.
            CreateComponent(arrData, False)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True once the BOM fields are read, even if reading the custom properties fails. If
    ''' the part cannot be resolved or cast, it returns the default False.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Try
            ' The element is resolved once from the shape and reused on later calls.
            If m_cIZElement Is Nothing Then m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
            Dim cIZPart As interop.ICApiIronCAD.IZPart = CType(m_cIZElement, interop.ICApiIronCAD.IZPart)

            m_strDescription = cIZPart.BOMDescription
            m_strPartNumber = cIZPart.BOMPartNumber
            m_bAddToBOM = cIZPart.IncludedInBOM

            Try
                Dim cIZCust As interop.ICApiIronCAD.IZCustomPropMgr = m_cIZElement.CustomPropMgr(True)
                ' Gives 26 slots (0 to 25). With more than 25 properties it gives Count+6 slots,
                ' so 30 properties get 36 slots. Slots past Count keep default values, and earlier
                ' contents are discarded on each call.
                ReDim m_tDCustoms(25)
                If cIZCust.Count > 25 Then ReDim m_tDCustoms(cIZCust.Count + 5)
                For i As Integer = 0 To cIZCust.Count - 1
                    Dim n As String = ""
                    Dim v As Object = Nothing
                    cIZCust.GetAt(i, n, v)
                    m_tDCustoms(i).strTitle = n
                    ' A property whose value is Nothing is stored as an empty string.
                    m_tDCustoms(i).strValue = If(v Is Nothing, "", v.ToString)
                Next
            Catch ex As Exception

            End Try

            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Writes only the hole settings, number slots 20 to 26, which are the same slots SetData uses.
    ''' </summary>
    Private Sub SetHoleData(ByVal objShape As Object)
        Dim cNewComponent As Object
        ' Reuses the shape's first variable component (Item is 1-based) or adds one if none
        ' exists, so repeated calls overwrite the same slots.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count = 0 Then
            cNewComponent = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Add
        Else
            cNewComponent = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
        End If

        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value = m_iHoleStart
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value = m_iHoleInter
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 22).Value = m_iHoleLast
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 23).Value = m_iHoleTollID1
        ' CInt on a Boolean gives -1 for True and 0 for False, so readers must treat any non-zero
        ' value as True.
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 24).Value = CInt(m_bHoleLenAsScrew)
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 25).Value = m_iHoleTollID2
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 26).Value = m_iHoleTollID3
    End Sub

    ''' <summary>
    ''' Writes the full set of bolt parameters. Name slots and number slots are indexed separately,
    ''' so index 47 holds the prefix flag as a number and the prefix text as a name.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim cNewComponent As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count = 0 Then
            cNewComponent = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Add
        Else
            cNewComponent = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
        End If

        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value = "Bolt"
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 2).Value = m_strDesCode
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 0).Value = 0
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 1).Value = m_iBoltType
        ' The component ID is stored as a Double in a numeric variable.
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)

        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 4).Value = m_iAutoPartNumber
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 5).Value = m_iIDNorma
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 6).Value = 1
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 9).Value = m_dblA
        ' m_dblA is written to both slot 9 and slot 17.
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 17).Value = m_dblA
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 10).Value = m_dblD
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 11).Value = m_dblL
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 12).Value = m_dblP

        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 14).Value = m_strCodice
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 15).Value = m_strDataFile
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 16).Value = m_strMatCode
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 17).Value = m_strFileMaterial
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 18).Value = m_strNormDescr

        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value = m_iHoleStart
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value = m_iHoleInter
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 22).Value = m_iHoleLast
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 23).Value = m_iHoleTollID1
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 24).Value = CInt(m_bHoleLenAsScrew)
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 25).Value = m_iHoleTollID2
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 26).Value = m_iHoleTollID3

        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 47).Value = CInt(m_bUsePNPrefix)
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 47).Value = m_strPNPrefix
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 48).Value = m_iPartNameMode

        ' The unit is stored so that saved lengths can be read back in the unit they were written
        ' in.
        cNewComponent.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit
    End Sub


End Class
