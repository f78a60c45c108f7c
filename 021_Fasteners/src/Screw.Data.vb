' The Screw class loads a screw's dimensions and material data from library files, reads BOM
' details and custom properties back from the placed part, and writes the screw's parameters into
' the shape's local variable component. LoadData builds the data file path, fetches the row
' matching the screw code and length, applies the material density, and collects entries that
' start with '#'. It then hands the row to CreateComponent. GetBOMInformation converts the shape
' to an IZElement only once and caches it. SetData and SetHoleData both write to the first
' variable component of a shape, creating it if there is none, and they share number slots 20 to
' 26 for the hole settings.
Imports ICADApi = Interop.ICApiIronCAD

Partial Public Class Screw
    Inherits ICAOCommon.IC2DProjectedThreads

#Region "Member variables"
#Region "   Base variables"

#End Region

#Region "   Shape"
#End Region

#Region "   Units"
#End Region
#End Region


#Region "Private functions"
#Region "   Data loading & parsing"
    ''' ----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Loads the data from the config file to the screw object.
    ''' </summary>
    ''' <remarks>
    ''' Function also loads custom data
    ''' </remarks>
    ''' <history>
    '''     28/07/09 Created for new design
    ''' </history>
    ''' ----------------------------------------------------------------------------------------
    Private Function LoadData() As Boolean
        ' oValue is filled through the last argument of GetComponentData and is read only when
        ' that lookup returns True.
        Dim oValue() As String = Nothing
        Dim strPathLocal As String = ""
        Dim strPathComp As String = ""

        ' Sets the local path string
        strPathLocal = Utils.GetLibraryDataFolder(m_iIDNorma)
        ' Sets the component path
        strPathComp = Utils.GetLibraryCompFolder(ICAOCommon.CAComponentType.catCOMP_Screws)
        ' Extracts the data from the screw file
        Dim dL2 As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, m_dblL, m_iUnit)
        ' The path is a plain join of the data folder, the component folder and the file name, so
        ' each folder string must already end in a separator. m_dblL is converted from page units
        ' into m_iUnit before the lookup. If the lookup does not return True, the function reaches
        ' End Function and returns the Boolean default, False.
        If DataUtils.GetComponentData(strPathLocal & strPathComp & m_strDataFile, m_strCodice, dL2, m_iUnit, oValue) = True Then

            ' Reads the material density and texture
            ' 21.0.2
            Dim m_strMaterialPath As String = Utils.GetMaterialFolder()
            ' Adding a trailing backslash keeps the joined material file path valid whether or not
            ' the folder string already ends in one.
            If Not m_strMaterialPath.EndsWith("\") Then m_strMaterialPath &= "\"
            Dim dblDensity As Double = DataUtils.GetMaterialDensity(m_strMaterialPath & m_strFileMaterial, m_strMatCode, m_strTexture)
            ' A result of zero or less leaves m_dblDensity unchanged, so an unknown material code
            ' keeps the earlier density.
            If dblDensity > 0 Then m_dblDensity = dblDensity

            ' Index Length - 1 takes the final field of the row. For example, a 12-field row gives
            ' field 11.
            m_strPNData = oValue(oValue.Length - 1).Trim

            ' Sets custom data
            Dim iCount As Integer = 0
            ' ReDim Preserve with upper bound -1 empties the array, so custom entries from an
            ' earlier load do not carry over.
            ReDim Preserve m_strCustomDataComp(-1)
            For i = 0 To oValue.Length - 1
                ' Each matching field is appended in row order, and iCount is the next free index.
                ' The array grows by one element for each match.
                If oValue(i).Trim.StartsWith("#") Then
                    ReDim Preserve m_strCustomDataComp(iCount)
                    ' Replace removes every '#', not only the leading one. For example, "#MAT#A"
                    ' is stored as "MATA".
                    m_strCustomDataComp(iCount) = oValue(i).Trim.Replace("#", "")
                    iCount = iCount + 1
                End If
            Next
            ' sets the custom data from components data file and from data file
            Utils.SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)

            ' The whole row, including the '#' fields, is passed on, not just the non-custom
            ' values.
            CreateComponent(oValue, False)
            Return True
        End If
    End Function
#End Region

#Region "   Get Data"
    ''' ----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves screw informations contained in the shape.
    ''' </summary>
    ''' <returns>True if data are retrieved, false otherwise</returns>
    ''' <history>
    ''' 11/02/09 Created for new verion
    ''' </history>
    ''' ----------------------------------------------------------------------------------------
    Private Function GetBOMInformation() As Boolean
        Try
            ' The converted element is cached in m_cIZElement, so later calls skip the conversion.
            If m_cIZElement Is Nothing Then
                m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
            End If
            ' If the element is not an IZPart, the cast throws and the outer Catch returns False.
            Dim cIZPart As ICADApi.IZPart = CType(m_cIZElement, ICADApi.IZPart)
            m_strDescription = cIZPart.BOMDescription()
            m_strPartNumber = cIZPart.BOMPartNumber()
            m_bAddToBOM = cIZPart.IncludedInBOM()

#Region "       Gets CUSTOMDATA"
            ' Get the custom data from the customer file
            ' 20.1.8 custom data is not imported from component file
            Try
                Dim CustomPropMgr As ICADApi.IZCustomPropMgr = m_cIZElement.GetCustomPropMgr(True)
                ' ReDim without Preserve discards earlier entries and creates 26 elements (indices
                ' 0 to 25). With 26 properties, index 25 still fits. With 30, the array is resized
                ' to upper bound 35, so the loop's indices 0 to 29 stay in range.
                ReDim m_tDCustoms(25)

                ' 21.0.0.239 if the CustomPropManager contains more than 25 custom properties, it needs to be resized, or the cut part
                ' won't be created
                If CustomPropMgr.Count > 25 Then
                    ReDim m_tDCustoms(CustomPropMgr.Count + 5)
                End If

                ' When Count is 0 the loop does not run, and all 26 entries keep their default
                ' values.
                For i = 0 To CustomPropMgr.Count - 1
                    Dim st As String = ""
                    Dim objValue As Object = Nothing
                    ' GetAt fills st and objValue by reference for property i.
                    CustomPropMgr.GetAt(i, st, objValue)

                    m_tDCustoms(i).strTitle = st
                    ' A property whose value is Nothing is stored as an empty string.
                    m_tDCustoms(i).strValue = If(objValue Is Nothing, "", objValue.ToString())
                Next
            Catch ex As Exception

            End Try
#End Region

            ' This is reached even if reading custom properties failed, because the inner Catch
            ' swallows the error. Entries copied before the failure stay in m_tDCustoms.
            Return True
        Catch ex As Exception
            ' A failure in the conversion, the cast or a BOM read returns False. BOM fields
            ' assigned before the failure keep their new values.
            Return False
        End Try
    End Function

#End Region

#Region "   Set Shape Values"
    ''' ----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Sets the shape local variables.
    ''' </summary>
    ''' <param name="objShape">Object.</param>
    ''' <history>
    ''' 11/02/09 Created for new version
    ''' </history>
    ''' ----------------------------------------------------------------------------------------
    Private Sub SetHoleData(ByVal objShape As Object)
        ' objShape is typed as Object, so Components, Add, Item and Variable are resolved late, at
        ' run time.
        Dim objVar As Object

        ' Add/update local variable
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count = 0 Then
            ' The variable component is created only when the shape has none. Otherwise Item(1)
            ' reuses the first one, so repeated calls update values instead of adding components.
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Add()
        Else
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
        End If

        ' These seven slots match slots 20 to 26 written by SetData. If either method changes,
        ' both must stay in sync.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value = m_iHoleStart
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value = m_iHoleInter
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 22).Value = m_iHoleLast
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 23).Value = m_iHoleTollID1
        ' CInt of a VB Boolean gives -1 for True and 0 for False.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 24).Value = CInt(m_bHoleLenAsScrew)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 25).Value = m_iHoleTollID2
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 26).Value = m_iHoleTollID3
    End Sub

    ''' ----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Sets the shape local variables.
    ''' </summary>
    ''' <history>
    ''' 	11/02/09 Created for new version
    ''' 	28/07/09	Modified for new design  
    ''' 	28/05/12	Added holes features as variable
    ''' 	01/11/2012  Added the hole length as the screw length
    ''' </history>
    Private Sub SetData(ByVal objShape As Object)
        Dim objVar As Object

        ' Adds/updates local variable
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count = 0 Then
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Add()
        Else
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
        End If

        ' Name slots 0 to 2 and number slot 0 hold fixed marker values plus m_strDesCode.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value = "Screw"
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 2).Value = m_strDesCode
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 0).Value = 1

        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 1).Value = m_iScrewType
        ' The component ID is stored in the numeric slot as a Double.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 4).Value = m_iAutoPartNumber
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 5).Value = m_iIDNorma
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 6).Value = ICAOCommon.CAComponentType.catCOMP_Screws

        ' m_dblA is written to both number slot 9 and number slot 17.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 9).Value = m_dblA
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 17).Value = m_dblA
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 10).Value = m_dblD
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 11).Value = m_dblL
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 12).Value = m_dblP
        ' Name slots and number slots are separate index spaces. Name slot 17 holds the material
        ' file while number slot 17 holds m_dblA, and index 47 is used in both.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 14).Value = m_strCodice
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 15).Value = m_strDataFile
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 16).Value = m_strMatCode
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 17).Value = m_strFileMaterial
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 18).Value = m_strNormDescr

        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value = m_iHoleStart
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value = m_iHoleInter
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 22).Value = m_iHoleLast
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 23).Value = m_iHoleTollID1
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 24).Value = CInt(m_bHoleLenAsScrew)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 25).Value = m_iHoleTollID2
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 26).Value = m_iHoleTollID3

        ' The prefix flag is stored as -1 or 0, and name slot 47 holds the prefix text itself.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 47).Value = CInt(m_bUsePNPrefix)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 47).Value = m_strPNPrefix

        ' m_iUnit is stored in number slot 50 next to the dimension values written above.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit
    End Sub
#End Region
#End Region
End Class
