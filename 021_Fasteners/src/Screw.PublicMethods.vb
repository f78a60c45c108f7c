' Builds and rebuilds a catalog screw as a part in the scene, then fills in its bill-of-materials
' data. CreateInPart and ChangeMeasure follow the same path. Each looks up the component row for
' the measure and length in the library data file, keeps the last field as part-number data and
' the "#" lines as custom data, stores that data on the shape and clears the shape's history
' children. Each then rebuilds the geometry with CreateComponent, renames an enclosing bolt
' assembly and calls setBOMInformations. setBOMInformations resolves part number, description,
' part name, custom properties, material, density and surface finish from catalog templates, using
' the fields the callers set beforehand (m_strCodice, m_dblL, m_iUnit, m_strPNData,
' m_strCustomDataComp). ReloadIniInformations refreshes the data-file name and norm fields from
' the library INI file.
Imports System.Runtime.InteropServices
Imports ICAOCommon.SceneUtils
Imports ICAOCommon
Imports ICAOCommon.UnitUtils
Imports ICAOCommon.MathUtils
Imports interop.ICApiIronCAD

Partial Public Class Screw
    Inherits IC2DProjectedThreads


#Region " Local variables "


    '----PN Support----
    '----PN Support----
    Private Const CLASS_ID As String = "{32DEF6DE-00BA-11D5-85CD-00E08110F9CF}"

#End Region


#Region " Public methods "

    ''' <summary>
    ''' Builds the screw into objShape. It returns True after the full build. If the catalog lookup
    ''' fails, it leaves the Function without a Return, so Visual Basic returns the default False
    ''' and the shape stays with its behavior reset.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean

        ResetShapeBehavior(objShape)
        ' Stored in the shared field because CreateComponent, setBOMInformations and the
        ' custom-data helpers all work on m_objShapePart rather than on the parameter.
        m_objShapePart = objShape

        Dim strShadowLibrary As String = ""
        Dim strFastenerFolder As String = ""
        Dim strResults() As String = Nothing
        Dim iCounter As Integer
        Dim iCount As Integer
        Dim i As Integer


        ' The lookup path is the norm's data folder, then the fastener component folder, then the
        ' data file name. The row is selected by measure code and length in m_iUnit.
        strShadowLibrary = GetLibraryDataFolder(m_iIDNorma)
        strFastenerFolder = GetLibraryCompFolder(1)
        If GetComponentData(strShadowLibrary & strFastenerFolder & m_strDataFile, _
                            m_strCodice, m_dblL, m_iUnit, strResults) Then

            ' The last field of the row is kept for the <X> placeholder in part-number,
            ' description and custom-property templates.
            m_strPNData = strResults(strResults.Length - 1).Trim

            iCounter = 0
            ' ReDim to -1 leaves a zero-length array, so custom data from an earlier build does
            ' not carry into this one.
            ReDim Preserve m_strCustomDataComp(-1)
            For i = 0 To strResults.Length - 1
                ' Only fields starting with "#" become custom data, with every "#" removed. For
                ' example, the results {"M8", "#Finish=Zinc", "X1"} give m_strCustomDataComp =
                ' {"Finish=Zinc"} and m_strPNData = "X1".
                If strResults(i).Trim.StartsWith("#") Then
                    ReDim Preserve m_strCustomDataComp(iCounter)
                    m_strCustomDataComp(iCounter) = strResults(i).Trim.Replace("#", "")
                    iCounter = iCounter + 1
                End If
            Next i

            ' Saved on the shape so that setBOMInformations can read it back through
            ' GetCustomDataFileData.
            SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)

            '----SHAPE CLEAR---
            Dim oSceneUtils As Object = New SceneUtils
            ' The shape history holds the previously generated child shapes, and these are removed
            ' before CreateComponent adds new ones.
            Dim oShape As Object = oSceneUtils.GetShapeHistory(objShape)
            Dim oShapes As Object = oShape.Shapes
            iCount = oShapes.Count
            ' The loop walks the 1-based collection from the end. Removing an item then never
            ' shifts the indices still to be visited.
            For i = iCount To 1 Step -1
                Dim oChildShape As Object = oShapes.Item(i)
                If Not oChildShape Is Nothing Then oShapes.remove(oChildShape)
            Next
            oSceneUtils = Nothing
            '----SHAPE CLEAR---

            CreateComponent(strResults, True)


            '----ADD A SCREW LABEL-----
            Try
                ' The empty Catch means a failure to find or rename the assembly does not stop the
                ' build, and the BOM step still runs.
                Dim oObj = XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes, _
                                                 m_objShapePart)
                If Not oObj Is Nothing Then
                    Dim oParent = oObj.parent
                    Dim oPART = oParent.instanceshape
                    If isAnIronPROAssemblyFastener(oPART) Then
                        ' For example, the measure "M8" gives the name "M8 BoltAssembly".
                        oPART.name = m_strCodice & " BoltAssembly"
                    End If
                End If
            Catch ex As Exception
            End Try
            '----ADD A SCREW LABEL-----

            '----ADD BOM Information---
            setBOMInformations(m_objShapePart)
            '----ADD BOM Information---

            SetShapeBehavior(m_objShapePart, CLASS_ID)
            ' The display is refreshed only after the geometry, the BOM data and the behavior are
            ' all in place.
            m_objShapePart.Page.updatedisplay()
            Return True

        End If
    End Function

    ''' <summary>
    ''' Rebuilds an existing screw at a new measure and keeps its stored length. It returns False if
    ''' the stored state cannot be loaded or the new measure has no catalog row; otherwise it
    ''' returns the result of setBOMInformations.
    ''' </summary>
    Public Function ChangeMeasure(ByRef objShape As Object, ByVal strNewMeasure As String) As Boolean

        Dim strShadowLibrary As String = ""
        Dim strFastenerFolder As String = ""
        Dim strResults() As String = Nothing
        Dim iCounter As Integer
        Dim iCount As Integer
        Dim i As Integer

        ' GetData loads the state saved on the shape, such as norm, unit, length and data file,
        ' into the fields used below.
        If GetData(objShape) Then

            m_objShapePart = objShape

            ' For metric screws the new measure gets an "M" prefix if it lacks one, so "8" is
            ' looked up as "M8". Unlike CreateInPart, the stored length is converted from page
            ' units before the lookup.
            strShadowLibrary = GetLibraryDataFolder(m_iIDNorma)
            strFastenerFolder = GetLibraryCompFolder(1)

            'Parse the measure
            If m_iUnit = ICUnit.MetricUnit Then If Not strNewMeasure.StartsWith("M") Then strNewMeasure = "M" & strNewMeasure
            '-----------------

            If GetComponentData _
                   (strShadowLibrary & strFastenerFolder & m_strDataFile, _
                    strNewMeasure, ConvertFromPageUnitToUnit(objShape.page, m_dblL, m_iUnit), m_iUnit, strResults) Then

                ' This is the same extraction as in CreateInPart: the last field goes to <X>, and
                ' the "#" fields replace any earlier custom data.
                m_strPNData = strResults(strResults.Length - 1).Trim

                iCounter = 0
                ReDim Preserve m_strCustomDataComp(-1)
                For i = 0 To strResults.Length - 1
                    If strResults(i).Trim.StartsWith("#") Then
                        ReDim Preserve m_strCustomDataComp(iCounter)
                        m_strCustomDataComp(iCounter) = strResults(i).Trim.Replace("#", "")
                        iCounter = iCounter + 1
                    End If
                Next i

                SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)

                '----SHAPE CLEAR---
                Dim oSceneUtils As Object = New SceneUtils
                Dim oShape As Object = oSceneUtils.GetShapeHistory(objShape)
                Dim oShapes As Object = oShape.Shapes
                iCount = oShapes.Count
                ' This is the same reverse-order removal of history children as in CreateInPart.
                ' m_strCodice is changed only after this, so CreateComponent and the label use the
                ' new measure.
                For i = iCount To 1 Step -1
                    Dim oChildShape As Object = oShapes.Item(i)
                    If Not oChildShape Is Nothing Then oShapes.remove(oChildShape)
                Next
                oSceneUtils = Nothing
                '----SHAPE CLEAR---


                'UPDATE THE MEASURE FOR object
                m_strCodice = strNewMeasure

                '-----------------------------

                CreateComponent(strResults, True)

                '----ADD A SCREW LABEL-----
                Dim oPartsUtils As New SceneUtils
                ' The parent is taken directly here, with no Try around it, so a failure while
                ' renaming propagates to the caller.
                Dim oObj As Object = oPartsUtils.GetShapeParent(m_objShapePart)
                If isAnIronPROAssemblyFastener(oObj) Then
                    oObj.name = m_strCodice & " BoltAssembly"
                End If
                oPartsUtils = Nothing
                '----ADD A SCREW LABEL-----

                'Return the function
                Return setBOMInformations(objShape)

            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Re-reads the data-file name, norm code and norm description for the current norm from the
    ''' library INI file, and returns whatever GetNormeInfoFromIni returns.
    ''' </summary>
    Public Function ReloadIniInformations() As Boolean
        Dim strLibraryFolder As String = ""
        Dim strFastenerFolder As String = ""

        strLibraryFolder = GetLibraryDataFolder(m_iIDNorma)
        ' The trailing backslash is needed because the INI file name is appended by plain
        ' concatenation.
        If Not strLibraryFolder.EndsWith("\") Then strLibraryFolder = strLibraryFolder & "\"
        Dim szIniFileName As String = GetLibraryINIFile(ICAOSoftware.CAD_IRONCAD)

        'SHADOW LIBRARY
        Return GetNormeInfoFromIni _
                (strLibraryFolder & szIniFileName, m_strDataFile, m_strNorma, m_strNormDescr)

    End Function

    ''' <summary>
    ''' Writes all BOM-related data onto objShape and returns True whenever it runs to the end.
    ''' Failures in custom properties, material, density and surface finish are swallowed by their
    ''' Try blocks.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean

        Dim strShadowLibrary As String = ""
        Dim strFastenerFolder As String = ""
        Dim i As Integer

        strShadowLibrary = GetLibraryDataFolder(m_iIDNorma)

        'Dimension
        m_objShapePart = objShape
        ' The length is converted from page units into the component unit. Wherever <L> is
        ' replaced, it is rounded to three decimals and any comma becomes a dot, so 12.5 shows as
        ' "12.5" even where the culture writes "12,5".
        Dim dblKey1 As Double = ConvertFromPageUnitToUnit _
            (m_objShapePart.page, m_dblL, m_iUnit)


        Dim strDesc As String = ""
        Dim szFile As String = GetLibraryINIFile(ICAOSoftware.CAD_IRONCAD)

        '----COMPConfig----
        If m_iAutoPartNumber <> 1 Then

            ' Mode 1 skips the templates entirely. Mode 0 sets both part number and description,
            ' mode 2 only the part number, and mode 3 only the description.
            Dim szPNDescr As String = ""
            Dim szPNPart As String = ""

            ' Fetches the part-number and description templates defined for this screw type in the
            ' library INI file.
            If GetPartNumberAndDescription(strShadowLibrary, szFile, m_iScrewType, szPNPart, szPNDescr) Then
                szPNPart = szPNPart.Trim.Replace(vbTab, "")

                Dim szContentPart As String = ""
                Dim szContentDescr As String = ""
                Dim NoDescription As Boolean = False

                ' An "@" splits the part-number template into a part-number part and a separate
                ' part-name template. For example, "<C>x<L>@Screw <N> <C>" gives the part number
                ' "<C>x<L>" and the name "Screw <N> <C>", which for M8, length 20 and norm ISO4017
                ' resolves to "Screw ISO4017 M8".
                If szPNPart.Contains("@") Then
                    Dim szelems() As String = szPNPart.Split(New Char() {"@"}, StringSplitOptions.RemoveEmptyEntries)
                    szPNPart = szelems(0).Trim
                    NoDescription = True
                    strDesc = szelems(1).Trim

                    strDesc = strDesc.Replace("<C>", m_strCodice)
                    strDesc = strDesc.Replace("<L>", Math.Round(dblKey1, 3).ToString.Replace(",", "."))
                    strDesc = strDesc.Replace("<M>", m_strMatCode)
                    strDesc = strDesc.Replace("<N>", m_strNorma)
                    strDesc = strDesc.Replace("<ND>", m_strNormDescr)
                    strDesc = strDesc.Replace("<X>", m_strPNData)

                    ' <Mc> and <Md> are always replaced with empty text.
                    strDesc = strDesc.Replace("<Mc>", "")
                    strDesc = strDesc.Replace("<Md>", "")
                End If

                '----SET PartNumber
                If m_iAutoPartNumber = 0 Or _
                   m_iAutoPartNumber = 2 Then

                    m_strPartNumber = szPNPart
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<L>", Math.Round(dblKey1, 3).ToString.Replace(",", "."))
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)
                    m_strPartNumber = m_strPartNumber.Replace("<Mc>", "")
                    m_strPartNumber = m_strPartNumber.Replace("<Md>", "")

                    ' Without "@", the part name is the resolved part number, taken before any
                    ' prefix is added.
                    If Not NoDescription Then strDesc = m_strPartNumber

                    '----------PartNumber PREFIX
                    If m_bUsePNPrefix Then m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    '------------------------


                End If

                '----SET Description
                If m_iAutoPartNumber = 0 Or _
                  m_iAutoPartNumber = 3 Then

                    szPNDescr = szPNDescr.Trim.Replace(vbTab, "")
                    m_strDescription = szPNDescr
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<L>", Math.Round(dblKey1, 3).ToString.Replace(",", "."))
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                    m_strDescription = m_strDescription.Replace("<X>", m_strPNData)
                    m_strDescription = m_strDescription.Replace("<Mc>", "")
                    m_strDescription = m_strDescription.Replace("<Md>", "")
                End If
            End If
        Else

        End If

        ' The element is resolved once and cached for later calls.
        If m_cIZElement Is Nothing Then
            m_cIZElement = XformShapeToIZElement(m_objShapePart)
        End If

        ' In mode 1 the part name is the description, in mode 2 the name is never set, and an
        ' empty name leaves the part name unchanged.
        If m_iPartNameMode = 1 Then strDesc = m_strDescription

        If strDesc <> "" Then
            'PART NAME
            If m_iPartNameMode = 2 Then

            Else
                SetPartName(m_cIZElement, strDesc)
            End If
        End If

        ' The same element is used both as IZPart for BOM fields and surface finish, and below as
        ' IZPartProperty for material and density.
        Dim elmPart As IZPart = CType(m_cIZElement, IZPart)
        AddEDOToElm(m_cIZElement)

        'ADD BOM DESCRIPTION
        elmPart.BOMDescription = m_strDescription

        '----------PartNumber PREFIX
        elmPart.BOMPartNumber = m_strPartNumber
        '------------------------

        'ADD BOM VISIBILITY
        elmPart.IncludedInBOM = m_bAddToBOM
        '------------------

        Dim cCustomPropMgr As IZCustomPropMgr = m_cIZElement(True)

        ' The first time through, the table gets 51 slots (0 to 50). Slots 0 to 3 are reserved for
        ' material, measure, norm and length.
        If m_tDCustoms Is Nothing Then ReDim m_tDCustoms(50)
        ' Reads back the "#" custom data that CreateInPart or ChangeMeasure stored on the shape.
        m_strCustomDataComp = GetCustomDataFileData(m_objShapePart)

        Try
            'RESET CUSTOM PROPERTIES
            Try
                ' All existing custom properties are removed in reverse index order before the
                ' current set is added again.
                For i = cCustomPropMgr.Count - 1 To 0 Step -1
                    cCustomPropMgr.RemoveAt(i)
                Next
            Catch ex As Exception
            End Try


            If m_strMatCode <> "" Then
                cCustomPropMgr.AddCustomProp _
                    (My.Resources.CUSTOM_MATERIAL, m_strMatCode, True)
            End If

            'ADD CUSTOM MEASURE
            cCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)

            'ADD CUSTOM NORME
            cCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)

            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MATERIAL
            m_tDCustoms(0).strValue = m_strMatCode

            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MEASURE
            m_tDCustoms(1).strValue = m_strCodice

            m_tDCustoms(2).strTitle = My.Resources.CUSTOM_NORME
            m_tDCustoms(2).strValue = m_strNorma

            ' The length property and slot 3 are set only for a positive length, so a screw with
            ' no length has no length property.
            If m_dblL > 0 Then
                'ADD CUSTOM LENGTH
                cCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_LENGTH, dblKey1, True)
                m_tDCustoms(3).strTitle = My.Resources.CUSTOM_LENGTH
                m_tDCustoms(3).strValue = dblKey1
            End If
        Catch ex As Exception
        End Try

        ' i1 is the next free slot in m_tDCustoms after the four fixed entries.
        Dim i1 As Integer = 4

        '--------CATALOG CUSTOM PROPERTY HANDLING PART----------
        If GetCustomDefined(strShadowLibrary, szFile, m_iScrewType, m_tDCustoms, i1) Then
            ' Placeholders are resolved in each catalog entry from slot 4 on, and i1 moves past
            ' each entry that has a value. For example, values in slots 4 and 5 leave i1 at 6.
            For i = 4 To m_tDCustoms.Length - 1
                If m_tDCustoms(i).strValue <> "" Then
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", m_strCodice)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<L>", Math.Round(dblKey1, 3).ToString.Replace(",", "."))
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", m_strMatCode)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", m_strNorma)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<ND>", m_strNormDescr)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<X>", m_strPNData)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Mc>", "")
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Md>", "")
                    i1 = i1 + 1
                End If
            Next
        End If

        If m_tDCustoms IsNot Nothing Then
            If m_tDCustoms.Length > 0 Then
                For i = 0 To m_tDCustoms.Length - 1
                    ' The four fixed titles are skipped here because they were already added
                    ' above. Other entries are added only when both title and value are non-empty.
                    If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL And _
                       m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MEASURE And _
                       m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_NORME And _
                       m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH Then
                        If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                            cCustomPropMgr.AddCustomProp(m_tDCustoms(i).strTitle, _
                                                         m_tDCustoms(i).strValue, _
                                                         True)
                        End If
                    End If
                Next
                If m_strCustomDataComp IsNot Nothing Then
                    If m_strCustomDataComp.Length > 0 Then
                        For i = 0 To m_strCustomDataComp.Length - 1
                            If m_strCustomDataComp(i) <> "" Then

                                ' Each custom-data line is split on "=". "Finish=Zinc" gives title
                                ' Finish and value Zinc, while "A=B=C" keeps only "B" as the
                                ' value.
                                Dim szTitle() As String = m_strCustomDataComp(i).Split(New Char() {"="})
                                If szTitle.Length > 1 Then
                                    If szTitle(0) <> "" And szTitle(1) <> "" Then
                                        ' The pair is also appended to m_tDCustoms at i1, after
                                        ' the catalog entries.
                                        m_tDCustoms(i1).strTitle = szTitle(0).Trim
                                        m_tDCustoms(i1).strValue = szTitle(1).Trim
                                        cCustomPropMgr.AddCustomProp(szTitle(0).Trim, _
                                                                     szTitle(1).Trim, _
                                                                     True)
                                        i1 = i1 + 1
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' SetData saves the updated state on the shape so that later GetData calls, as in
        ' ChangeMeasure, see it.
        SetData(m_objShapePart)

        '---------------DENSITA ED EMATERIAL ----------------------
        Try

            ' The current density is read first so it can be written back when no catalog density
            ' is set.
            Dim elmPartProperty As IZPartProperty = CType(m_cIZElement, IZPartProperty)
            Dim screenDensity As Double = elmPartProperty.MassDensity
            Try
                'SET MATERIAL
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                    ' The material name is set only when the API reports a version of 10 or
                    ' higher.
                    elmPartProperty.SetMaterialName(m_strMatCode, False)
                End If
            Catch ex As Exception
            End Try

            'SET DENSITY
            If m_dblDensity > 0 Then
                ' The catalog density is scaled by 1000 before it is stored, so 7.85 becomes 7850.
                elmPartProperty.MassDensity = m_dblDensity * 1000
            Else
                elmPartProperty.MassDensity = screenDensity
            End If
        Catch ex As Exception

        End Try
        '---------------DENSITA ED EMATERIAL ----------------------

        Try
            ' An empty texture removes any surface finish, so a rebuild never keeps a finish the
            ' catalog no longer specifies.
            If m_strTexture <> "" Then
                SetSurfaceFinish(elmPart, m_strTexture)
            Else
                RemoveSurfaceFinish(elmPart)
            End If
        Catch ex As Exception

        End Try

        Return True

    End Function

#End Region

End Class
