' Updates a CAD shape from a row of a tabular data file. The data folder, file name, naming
' templates and flags come from the shape's own variable component. UpdateMelneToElement resolves
' the shape, GetData loads those settings into the fields, and UpdateShapeParamsReadingData loads
' the file into a DataGridView. It then finds the row whose key columns match the shape's key
' parameters and copies that row into a name/value grid. ApplyParameterUsingGrid writes that grid
' into the shape's parameters, the "MelneTo" attribute set and custom properties.
' SetBOMInformations then builds the BOM part number, description and shape name from templates,
' so it must run after ApplyParameterUsingGrid.
Imports NorveNix.Utils
Imports IPROGetICOpenDialogs
Imports System.IO
Imports IPROHoles
Imports IPROMain
Imports ICAOCommon
Imports interop

Public Class IPROUpdateMelneToElement

#Region " private constants "
    ''' <summary>
    ''' The fields are shared state filled in sequence: GetData sets the configuration fields,
    ''' populateGridData sets m_iUnit, and the grid passes set m_strGridPartNumber, m_strMainKey and
    ''' the sub-keys.
    ''' </summary>
    Private m_cIZBaseApp As ICApiIronCAD.IZBaseApp
    Private m_objShape As Object
    Private m_cIZElement As ICApiIronCAD.IZElement
    Private m_strOrgParams() As String
    ''' <summary>
    ''' Parameter collections taken from the shape; every name lookup in this class scans all of
    ''' them.
    ''' </summary>
    Private m_cParamArray As ArrayList
    Private m_cHitParamArray As ArrayList
    ''' <summary>
    ''' Chooses what SetBOMInformations writes: 1 writes nothing to the BOM, 0 both fields, 2 only
    ''' the part number, 3 only the description.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    Private m_strMatCode As String
    Private m_iIDType As Integer
    Private m_strDescrType As String
    Private m_strPNSchema As String
    Private m_strDescrSchema As String
    ''' <summary>
    ''' Read from the shape in GetData, then replaced by column 0 of the matched data row.
    ''' </summary>
    Private m_strMainKey As String
    Private m_strSubKey1 As String
    Private m_strSubKey2 As String
    Private m_strSubKey3 As String
    Private m_strGridPartNumber As String
    ''' <summary>
    ''' Decimal places for size-box tokens in templates; a negative value falls back to 3.
    ''' </summary>
    Private m_iNumOfDecimals As Integer
    ''' <summary>
    ''' Unit declared by the data file's &lt;UNIT&gt; line, mm when absent; values convert between
    ''' this unit and the document unit when they move between file and shape.
    ''' </summary>
    Private m_iUnit As UnitUtils.ICUnit  'New in Ver.6 to track the UnitOfMeasure
    Private m_strNormaDir As String
#End Region

    ''' <summary>
    ''' Entry point: stores the element and its application, resolves the working shape, and runs
    ''' the lookup with parameters applied only when GetData finds a variable component. Errors are
    ''' collected into the optional string, which this call does not keep.
    ''' </summary>
    Public Sub UpdateMelneToElement(ByVal cIZElement As ICApiIronCAD.IZElement, ByVal objPage As Object)
        m_cIZElement = cIZElement
        m_cIZBaseApp = cIZElement.Application
        ' The instance shape of the converted element becomes m_objShape, which every later method
        ' reads and writes.
        m_objShape = Utils.XformIZElementToTShape(objPage, cIZElement).instanceshape
        If GetData(m_objShape) Then
            m_cParamArray = New ArrayList
            ' The parameter list must be filled before the lookup, because the key values and the
            ' targets of the write-back are both found in it.
            Utils.GetParamsInShape(m_objShape, m_cParamArray, True)
            UpdateShapeParamsReadingData(True)
        End If
    End Sub


#Region "PRIVATE METHODs"

    ''' <summary>
    ''' Returns False and leaves every field unchanged when the shape has no variable component;
    ''' otherwise it copies values from the first variable component, addressed by variable group
    ''' and index, into the configuration fields.
    ''' </summary>
    Private Function GetData(objShape As Object) As Boolean
        Dim bRet As Boolean = False
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eShapeComponentVariable).Count > 0 Then
            Dim cVarComponet As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eShapeComponentVariable).Item(1)
            ' This folder is joined with m_strDataFile and then resolved under the library folder
            ' in populateGridData, so it is a path relative to that folder.
            m_strNormaDir = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 3).Value
            m_strPNSchema = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 4).Value
            m_strDescrSchema = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 5).Value
            ' These integer fields take their values from late-bound Variable values through
            ' implicit conversion, so a non-numeric value would raise here.
            m_iAutoPartNumber = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_InnerDiameter, 4).Value
            m_iIDType = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_InnerDiameter, 5).Value
            m_strDescrType = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 6).Value
            m_iNumOfDecimals = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_InnerDiameter, 7).Value
            '----------------------------------------------------------------------------------
            'Start New in Ver.6 to track the UnitOfMeasure
            m_strMainKey = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 14).Value
            m_strDataFile = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 15).Value
            m_strMatCode = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 16).Value
            m_strFileMaterial = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 17).Value
            m_strSubKey1 = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 18).Value
            m_strSubKey2 = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 19).Value
            m_strSubKey3 = cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 20).Value
            ' When index 0 holds "IronPRO", the same marker that IsIronPROPart tests, the data
            ' file name is cleared, and UpdateShapeParamsReadingData then returns before reading
            ' anything.
            If cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 0).Value = "IronPRO" Then
                m_strDataFile = ""
            End If
            '----------------------------------------------------------------------------------
            'End New in Ver.6 to track the UnitOfMeasure
            bRet = True
        Else
        End If
        Return bRet
    End Function
#End Region

    ''' <summary>
    ''' Returns True only when a data row matched. With no data file it returns False at once and
    ''' skips the final shape update. A read failure or an unmatched record appends a line naming
    ''' the shape to strErrors.
    ''' </summary>
    Private Function UpdateShapeParamsReadingData(ByVal bApplyParams As Boolean, Optional ByRef strErrors As String = "") As Boolean
        Dim bRet As Boolean = False
        If m_strDataFile = "" Then
            Exit Function
        End If
        ' An off-screen DataGridView serves as the in-memory table: columns come from the file
        ' header, rows from its data lines.
        Dim cGrid As New DataGridView
        ' Example: a folder value of "Flanges" and a file of "DN.txt" give "Flanges\DN.txt", which
        ' populateGridData appends to the library folder.
        Dim strFile As String = m_strNormaDir + "\" + m_strDataFile
        If populateGridData(strFile, cGrid, m_iUnit) = True Then
            'Ottiene array di indici delle colonne della chiave
            Dim iKeys() As Integer = Nothing
            Dim dKeys() As Double = Nothing
            Dim bTrovato As Boolean = False
            Dim iKeyIdx As Integer = 0
            ' Builds parallel arrays of key columns and key values. A parameter noted "key" (any
            ' case) keys on the column of its own name. A parameter noted "key[Name]" keys on
            ' column Name. A key without a matching column is skipped.
            For i As Integer = 0 To m_cParamArray.Count - 1
                Dim strParamName As String
                Dim cParam As Object
                cParam = m_cParamArray(i)
                For i2 As Integer = 1 To cParam.NumberOfParameters
                    Dim lParamIdx As Long
                    lParamIdx = cParam.GetParameterAt(i2)
                    strParamName = cParam.ParameterName(lParamIdx)
                    If cParam.ParameterNotes(lParamIdx).ToString.ToLower = "key" Then
                        bTrovato = False
                        For k As Integer = 0 To cGrid.Columns.Count - 1
                            If strParamName = cGrid.Columns(k).Name.Trim Then
                                ' ReDim Preserve grows both arrays by one slot per matched key, so
                                ' iKeys(n) and dKeys(n) always describe the same key.
                                ReDim Preserve iKeys(iKeyIdx)
                                ReDim Preserve dKeys(iKeyIdx)
                                iKeys(iKeyIdx) = k
                                Dim dParamVal As Double = cParam.ParameterValue(lParamIdx)
                                Dim cUnit As New UnitUtils
                                ' The shape value converts from document units into the file's
                                ' unit, so the row comparison below happens in the units the file
                                ' is written in.
                                dParamVal = cUnit.ConvertUnits(m_objShape.page, dParamVal, UnitUtils.ICUnit.eICUnitDocument, m_iUnit)
                                dKeys(iKeyIdx) = dParamVal
                                Debug.Print("PArametro = " & dKeys(iKeyIdx))
                                iKeyIdx += 1
                                bTrovato = True
                                Exit For
                            End If
                        Next
                    Else
                        ' Example: notes "key[DN]" become "DN]" after Substring(4) and then "DN",
                        ' so the parameter's value is matched against column DN whatever the
                        ' parameter is called.
                        If cParam.ParameterNotes(lParamIdx).ToString.ToLower.StartsWith("key[") Then
                            Dim strPNotes As String = cParam.ParameterNotes(lParamIdx)
                            strPNotes = strPNotes.Substring(4)
                            strParamName = strPNotes.Replace("]", "").Trim
                            For k As Integer = 0 To cGrid.Columns.Count - 1
                                If strParamName = cGrid.Columns(k).Name.Trim Then
                                    ReDim Preserve iKeys(iKeyIdx)
                                    ReDim Preserve dKeys(iKeyIdx)
                                    iKeys(iKeyIdx) = k
                                    Dim dParamVal As Double = cParam.ParameterValue(lParamIdx)
                                    Dim cUnit As New UnitUtils
                                    dParamVal = cUnit.ConvertUnits(m_objShape.page, dParamVal, UnitUtils.ICUnit.eICUnitDocument, m_iUnit)
                                    dKeys(iKeyIdx) = dParamVal
                                    Debug.Print("PArametro = " & dKeys(iKeyIdx))
                                    iKeyIdx += 1
                                    bTrovato = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next
            Next
            ' When no parameter is marked as a key, no row is searched, the result stays False and
            ' no error text is added.
            If Not iKeys Is Nothing Then
                Dim iRowFound As Integer = -1
                ' Rows are tested in file order and the first row where every key matches wins. An
                ' empty key cell counts as a match.
                For i As Integer = 0 To cGrid.Rows.Count - 1
                    bTrovato = True
                    For iCol As Integer = 0 To iKeys.Length - 1
                        If Not cGrid.Rows(i).Cells(iKeys(iCol)).Value Is Nothing Then
                            ' A bracketed cell such as "[10;20;30]" matches when any listed number
                            ' equals the key value exactly.
                            If cGrid.Rows(i).Cells(iKeys(iCol)).Value.ToString.StartsWith("[") Then
                                Dim strArray() As String
                                Dim strVal As String
                                strVal = cGrid.Rows(i).Cells(iKeys(iCol)).Value
                                strVal = strVal.Replace("[", "")
                                strVal = strVal.Replace("]", "")
                                strArray = strVal.Split(";")
                                Dim bValMached As Boolean = False
                                For j As Integer = 0 To strArray.Length - 1
                                    If Val(strArray(j)) = dKeys(iCol) Then
                                        bValMached = True
                                        Exit For
                                    End If
                                Next
                                If bValMached = False Then
                                    bTrovato = False
                                    Exit For
                                End If
                            Else
                                ' Commas become dots because Val only reads a dot as the decimal
                                ' sign, for example "25,4" gives 25.4. The key is rounded to 10
                                ' decimals to absorb noise from the unit conversion.
                                If Val(cGrid.Rows(i).Cells(iKeys(iCol)).Value.Replace(",", ".")) <> Math.Round(dKeys(iCol), 10) Then
                                    bTrovato = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If bTrovato Then
                        iRowFound = i
                        m_strMainKey = CStr(cGrid.Rows(iRowFound).Cells(0).Value)
                        bRet = True
                        ' With bApplyParams False the row is only located and m_strMainKey set;
                        ' the shape is left as it is.
                        If bApplyParams Then
                            Dim cGridParam As New DataGridView
                            ' The parameter grid holds one name/value pair per row: column 0 is
                            ' the name, column 1 the value.
                            cGridParam.ColumnCount = 2
                            'Carica maschiera param
                            populateGridparams(cGrid, cGridParam, m_cParamArray, iRowFound)
                            'Aggiorna le dimensioni del componente
                            ApplyParameterUsingGrid(cGridParam, m_cParamArray)
                            ' This must follow ApplyParameterUsingGrid. evaluateSchemaExpression
                            ' reads m_strGridPartNumber, the fresh "MelneTo" attribute set and
                            ' the size box values written there.
                            SetBOMInformations()
                            cGridParam.Dispose()
                            cGridParam = Nothing
                            Exit For
                        End If
                    End If
                Next
                ' The error text uses the shape's name, so each unmatched shape in a batch of
                ' calls gets its own line.
                If Not bTrovato Then
                    bRet = False
                    strErrors += CStr(m_objShape.name) + "  <Record Not Found>" + vbCrLf
                End If
            End If
        Else
            bRet = False
            strErrors += CStr(m_objShape.name) + "  <Error Reading Data> " + strFile + vbCrLf
        End If
        ' Runs after both a match and a miss, so the shape is refreshed whenever a data file was
        ' named.
        m_objShape.update()
        cGrid.Dispose()
        cGrid = Nothing
        Return bRet
    End Function

#Region "UpdateShapeParamsReadingData SUBs FUNCTIONs"
    ''' <summary>
    ''' Works in three stages. It records the PartNumber row first, then writes every other named
    ''' row into the shape parameters of the same name. Finally it rebuilds the element's "MelneTo"
    ''' attributes and custom properties from the full grid. It returns True only if at least one
    ''' parameter without an expression received a value.
    ''' </summary>
    Private Function ApplyParameterUsingGrid(ByVal cGrid As DataGridView, ByVal cParamArray As ArrayList) As Boolean
        Dim bRet As Boolean = False
        ' A Nothing argument falls back to the parameters collected from the shape.
        If cParamArray Is Nothing Then
            cParamArray = m_cParamArray
        End If

        Dim i As Integer
        Dim strVal As String
        Dim strParam As String
        For i = 0 To cGrid.Rows.Count - 1
            strVal = CStr(cGrid.Rows(i).Cells(0).Value)
            strParam = CStr(cGrid.Rows(i).Cells(1).Value)
            Debug.Print(CStr(i) + "   " + strVal + "   " + strParam)
            If strVal = "PartNumber" Then
                m_strGridPartNumber = strParam
            End If
        Next

        ' Matching does not stop at the first hit, so every parameter of that name in every
        ' collection gets the value. The grid name is trimmed but the comparison is
        ' case-sensitive.
        For i = 0 To cGrid.Rows.Count - 1
            Dim sName As String = CStr(cGrid.Rows(i).Cells(0).Value)
            If sName <> "" And sName <> "PartNumber" Then
                Dim sValue As String = cGrid.Rows(i).Cells(1).Value
                If Not sValue Is Nothing Then
                    For j As Integer = 0 To cParamArray.Count - 1
                        Dim cParam As Object
                        cParam = cParamArray(j)
                        For i2 As Integer = 1 To cParam.NumberOfParameters
                            Dim lParamIdx As Long
                            lParamIdx = cParam.GetParameterAt(i2)
                            Dim strParamName As String = cParam.ParameterName(lParamIdx)
                            If strParamName = sName.Trim Then
                                ' A parameter without an expression takes the value directly; only
                                ' distance parameters convert from the file unit to the document
                                ' unit, and other types keep the raw number.
                                If cParam.ParameterExpression(lParamIdx) = "" Then
                                    Dim dval As Double = Val(sValue.Replace(",", "."))
                                    If cParam.ParameterType(lParamIdx) = IronCADCOMInterop.EyeParameterTypes.eParameterTypeDist Then
                                        Dim cUnit As New UnitUtils
                                        dval = cUnit.ConvertUnits(m_objShape.page, dval, m_iUnit, UnitUtils.ICUnit.eICUnitDocument)
                                    End If
                                    cParam.ParameterValue(lParamIdx) = dval
                                    bRet = True
                                Else
                                    ' A parameter driven by an expression is not overwritten. Only
                                    ' expressions starting "sizebox" act: the lowercased text
                                    ' loses its "sizebox\" prefix, for example "SizeBox\Height"
                                    ' becomes "height", and the converted value goes into the
                                    ' matching variable of the shape's first size-box component.
                                    Dim dval As Double = Val(sValue.Replace(",", "."))
                                    Dim cUnitUtils As New UnitUtils
                                    dval = cUnitUtils.ConvertUnits(m_objShape.page, dval, m_iUnit, UnitUtils.ICUnit.eICUnitDocument)
                                    Dim strExpr As String = cParam.ParameterExpression(lParamIdx).ToString.Trim.ToLower
                                    If strExpr.StartsWith("sizebox") Then
                                        strExpr = strExpr.Replace("sizebox\", "")
                                        Dim cComp As Object = m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eShapeComponentSizeBox).Item(1)
                                        Select Case strExpr
                                            Case "height"
                                                cComp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeBoxComponent_Height).Value = dval

                                            Case "width"
                                                cComp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeBoxComponent_Center).Value = dval

                                            Case "length"
                                                cComp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeBoxComponent_DimpleLocation).Value = dval
                                        End Select
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            End If
        Next
        ' The attribute, custom-property and child-part steps all need the element, so without one
        ' only the shape parameters change.
        If Not m_cIZElement Is Nothing Then
            Dim zAttMgr As ICApiIronCAD.IZAttributeMgr = Nothing
            Try
                zAttMgr = m_cIZElement.AttributeMgr
                ' An existing "MelneTo" set is removed first so that names left over from a
                ' previous row do not survive; any failure here is ignored.
                Dim cAttributeSet = zAttMgr.GetAttributeSet("MelneTo")
                If Not cAttributeSet Is Nothing Then
                    cAttributeSet = Nothing
                    zAttMgr.RemoveAttributeSet("MelneTo")
                End If
            Catch ex As Exception

            End Try
            If Not zAttMgr Is Nothing Then
                ' The new set receives every named grid row as a string, PartNumber included;
                ' evaluateSchemaExpression later resolves "<@name>" tokens from it.
                Dim cAttributeSet As ICApiIronCAD.IZAttributeSet = zAttMgr.CreateAttributeSet("MelneTo")
                If Not cAttributeSet Is Nothing Then
                    For j As Integer = 0 To cGrid.Rows.Count - 1
                        Dim strName As String = CStr(cGrid.Rows(j).Cells(0).Value)
                        If strName <> "" Then
                            Dim strValue As String = CStr(cGrid.Rows(j).Cells(1).Value)
                            cAttributeSet.Add(strName, strValue, False)
                        End If
                    Next
                End If

            End If

            Dim cCustPropMng As ICApiIronCAD.IZCustomPropMgr
            ' The result of this element call serves as the custom property manager for the steps
            ' below.
            cCustPropMng = m_cIZElement(True)
            Try
                ' Each AddCustomProp is wrapped on its own so that one rejected property does not
                ' stop the rest from being written.
                cCustPropMng.AddCustomProp("Norma", m_strNormaDir, True)
            Catch ex As Exception

            End Try
            Try
                cCustPropMng.AddCustomProp("Material", m_strMatCode, True)
            Catch ex As Exception

            End Try
            ' The same name/value rows written as attributes are also written as custom
            ' properties.
            For j As Integer = 0 To cGrid.Rows.Count - 1
                Dim strName As String = CStr(cGrid.Rows(j).Cells(0).Value)
                If strName <> "" Then
                    Dim strValue As String = CStr(cGrid.Rows(j).Cells(1).Value)
                    Try
                        cCustPropMng.AddCustomProp(strName, strValue, True)
                    Catch ex As Exception

                    End Try
                End If
            Next
            ' For an assembly, the first item of component type 2 lists member shapes. Each member
            ' that is a part and passes IsIronPROPart receives the file unit, and then the first
            ' shape under its component type 23 is updated.
            If m_objShape.type = IronCADCOMInterop.EyeShapeTypes.eShapeTypeAssembly Then
                If m_objShape.Components(CType(2, IronCADCOMInterop.EyeShapeComponentTypes)).Count > 0 Then
                    'As Assembly invoking UpdateTransform the IRON CAD menage the parts
                    Dim shapeSetMembers As Object = m_objShape.Components(CType(2, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1).Shapes
                    Dim obj As Object
                    For i = 1 To shapeSetMembers.Count
                        obj = shapeSetMembers.Item(i)
                        If obj.type = IronCADCOMInterop.EyeShapeTypes.eShapeTypePart Then
                            If IsIronPROPart(obj) Then
                                setUnitOfMeasureInIronPROPart(obj)
                                obj.Components(CType(23, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1).Shapes.item(1).update()
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return bRet
    End Function
    ''' <summary>
    ''' Returns True only when at least one data line was loaded; a missing file or any exception
    ''' returns False. iUnit is reset to mm before reading, so a file without a &lt;UNIT&gt; line is
    ''' read as millimetres.
    ''' </summary>
    Private Function populateGridData(ByVal strFileData As String, ByVal cGrid As DataGridView, ByRef iUnit As UnitUtils.ICUnit) As Boolean
        ' True if data has been loaded
        iUnit = UnitUtils.ICUnit.eICUnitmm
        Dim bRet As Boolean = False
        With cGrid
            .ColumnCount = 2
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            ' The file path is resolved under this library folder, and a trailing backslash is
            ' added only when absent.
            Dim strFolderData As String = GetPipeLibraryFolder()
            'Append "\" to folder path if necessary
            If Not strFolderData.EndsWith("\") Then
                strFolderData &= "\"
            End If
            'Append file name to folder path
            Dim strFilePath As String = strFolderData & strFileData
            If My.Computer.FileSystem.FileExists(strFilePath) Then
                Dim oRead As IO.StreamReader = Nothing
                Try
                    Dim strRow As String
                    oRead = New IO.StreamReader(strFilePath, System.Text.Encoding.Default)
                    Do
                        strRow = oRead.ReadLine
                        If Not strRow Is Nothing Then
                            ' Line kinds: "#" is a comment, "<UNIT>" sets the unit, any other
                            ' "<...>" line is the column header, a "[" line is skipped, and every
                            ' remaining line is a data row.
                            If Not strRow.StartsWith("#") Then
                                If strRow.StartsWith("<") Then
                                    If strRow.StartsWith("<UNIT>") Then
                                        Dim strVal As String = strRow.Replace("<UNIT>", "")
                                        ' Unit names must match exactly after trimming; an unknown
                                        ' name keeps the current unit.
                                        If strVal.Trim = "INCHES" Then
                                            iUnit = UnitUtils.ICUnit.eICUnitIn
                                        ElseIf strVal.Trim = "MILLIMETERS" Or strVal.Trim = "MM" Then
                                            iUnit = UnitUtils.ICUnit.eICUnitmm
                                        ElseIf strVal.Trim = "FEET" Then
                                            iUnit = UnitUtils.ICUnit.eICUnitFt
                                        End If
                                    Else
                                        ' Example: "<DN|@L|PartNumber>" gives columns DN, L and
                                        ' PartNumber, with L tagged "@" as a value taken from the
                                        ' shape. A later header line resets the column count
                                        ' again.
                                        strRow = strRow.Replace(">", "")
                                        strRow = strRow.Replace("<", "")
                                        Dim array() As String
                                        Dim separator(0) As Char
                                        separator(0) = "|"
                                        array = strRow.Split(separator)
                                        ' Intestazione colonne
                                        cGrid.ColumnCount = array.Length
                                        For i As Integer = 0 To array.Length - 1
                                            If array(i).Trim.StartsWith("@") Then
                                                cGrid.Columns(i).Name = array(i).Trim.Replace("@", "")
                                                cGrid.Columns(i).Tag = "@"
                                            Else
                                                cGrid.Columns(i).Name = array(i).Trim
                                            End If

                                        Next

                                    End If

                                ElseIf strRow.StartsWith("[") Then 'Dimensioni standard

                                Else
                                    Dim separator(0) As Char
                                    separator(0) = "|"
                                    Dim array() As String
                                    array = strRow.Split(separator)
                                    array = strRow.Split(separator)
                                    ' Each data line adds one row whose cells are the trimmed
                                    ' fields in order. A line with more fields than columns
                                    ' raises, and the Catch then returns False.
                                    cGrid.Rows.Add(1)
                                    array = strRow.Split(separator)
                                    For j As Integer = 0 To array.Length - 1
                                        cGrid.Rows(cGrid.Rows.Count - 1).Cells(j).Value = array(j).Trim
                                    Next
                                    bRet = True
                                End If

                            End If
                        End If

                    Loop Until strRow Is Nothing

                Catch ex As Exception
                    bRet = False
                Finally
                    ' The reader is closed in Finally on both success and failure.
                    If Not oRead Is Nothing Then
                        oRead.Close()
                    End If
                End Try
            End If

            cGrid.Refresh()

        End With
        Return bRet
    End Function

    ''' <summary>
    ''' Fills the two-column parameter grid from the matched row. Filled rows are packed from index
    ''' 0, so rows that stay empty have no name and the consumers of the grid skip them. Untagged
    ''' columns copy the file value and are read-only. "@" columns take the shape's current value
    ''' and are editable.
    ''' </summary>
    Private Sub populateGridparams(ByVal cGridData As DataGridView, ByRef cGridParam As DataGridView, ByVal cParamArray As ArrayList, ByVal iRowfound As Integer)
        Dim i As Integer
        Dim iSchemaKY As Integer
        With cGridParam
            'Crea righe della griglia
            .Rows.Add(cGridData.Columns.Count - 1)
            ' A negative row index leaves the pre-created rows empty.
            If iRowfound >= 0 Then
                Dim iRowIdx As Integer = 0
                'Carica valori delle chiavi
                For i = 0 To cGridData.Columns.Count - 1
                    If cGridData.Columns(i).Tag = "" Then
                        .Rows(iRowIdx).Cells(0).Value = cGridData.Columns(i).Name
                        If Not cGridData.Rows(iRowfound).Cells(i).Value Is Nothing Then
                            If cGridData.Rows(iRowfound).Cells(i).Value.ToString.StartsWith("[") Then
                                .Rows(iRowIdx).Cells(1).Value = cGridData.Rows(iRowfound).Cells(i).Value
                            Else
                                .Rows(iRowIdx).Cells(1).Value = cGridData.Rows(iRowfound).Cells(i).Value
                            End If
                            .Rows(iRowIdx).Cells(1).ReadOnly = True
                            iRowIdx += 1
                        End If
                    ElseIf cGridData.Columns(i).Tag = "@" Then
                        Dim dVal As Double = 0
                        GetParameterValue(cGridData.Columns(i).Name, cParamArray, dVal)
                        Dim cUnit As New UnitUtils
                        dVal = cUnit.ConvertUnits(m_objShape.page, dVal, UnitUtils.ICUnit.eICUnitDocument, m_iUnit)
                        If Not cGridData.Rows(iRowfound).Cells(i).Value Is Nothing Then
                            If cGridData.Rows(iRowfound).Cells(i).Value.startswith("[") Then
                                Dim strVal As String
                                strVal = cGridData.Rows(iRowfound).Cells(i).Value.replace("[", "")
                                strVal = strVal.Replace("]", "")
                                Dim strArray() As String
                                strArray = strVal.Split(";")
                                If dVal = 0 Then
                                    dVal = Val(strArray(0).Replace(",", "."))
                                End If
                                .Rows(iRowIdx).Cells(0).Value = cGridData.Columns(i).Name
                                ' Example: parameter L at 100 in a document and file that are both
                                ' in mm gives 100. With L absent and the cell "[50;75]", the value
                                ' is 50. Both are rounded to 3 decimals.
                                .Rows(iRowIdx).Cells(1).Value = Math.Round(Val(dVal.ToString.Replace(",", ".")), 3)
                                .Rows(iRowIdx).Cells(1).ReadOnly = False
                                iRowIdx += 1
                            Else
                                If dVal = 0 Then
                                    dVal = cGridData.Rows(iRowfound).Cells(i).Value
                                End If
                                .Rows(iRowIdx).Cells(0).Value = cGridData.Columns(i).Name
                                .Rows(iRowIdx).Cells(1).Value = Math.Round(Val(dVal.ToString.Replace(",", ".")), 3)
                                .Rows(iRowIdx).Cells(1).ReadOnly = False
                                iRowIdx += 1
                            End If
                        End If
                    End If
                Next
                'Carica le chiavi utilizzate per recuperare i da dati dal file dati
                iSchemaKY = 1
                ' A row whose value is still a bracketed list, which after the pass above can only
                ' come from an untagged column, is resolved against the expression-free parameter
                ' of the same name.
                For i = 0 To cGridParam.Rows.Count - 1
                    If Not cGridParam.Rows(i).Cells(1).Value Is Nothing Then
                        If cGridParam.Rows(i).Cells(1).Value.ToString.StartsWith("[") Then
                            For j As Integer = 0 To cParamArray.Count - 1
                                Dim cParam As Object
                                cParam = cParamArray(j)
                                For i2 As Integer = 1 To cParam.NumberOfParameters
                                    Dim ParamIdx2 As Long
                                    ParamIdx2 = cParam.GetParameterAt(i2)
                                    Dim strParamName As String = cParam.ParameterName(ParamIdx2)
                                    If strParamName = cGridParam.Rows(i).Cells(0).Value.trim Then
                                        If cParam.ParameterExpression(ParamIdx2) = "" Then
                                            Dim strParValNames As String
                                            strParValNames = cGridParam.Rows(i).Cells(1).Value.ToString
                                            Dim dVal As Double = cParam.ParameterValue(ParamIdx2)
                                            'Aggiorna valori schema KEY/VALUE
                                            Dim dSchKeyValue As Double = GetParamValue(strParValNames, dVal)
                                            cGridParam.Rows(i).Cells(1).Value = dSchKeyValue.ToString.Replace(",", ".")
                                            ' Resolved lists fill the sub-keys in the order they
                                            ' occur; a fourth or later list is resolved in the
                                            ' grid but stored in no sub-key.
                                            Select Case iSchemaKY
                                                Case Is = 1
                                                    m_strSubKey1 = cGridParam.Rows(i).Cells(1).Value
                                                Case Is = 2
                                                    m_strSubKey2 = cGridParam.Rows(i).Cells(1).Value
                                                Case Is = 3
                                                    m_strSubKey3 = cGridParam.Rows(i).Cells(1).Value
                                            End Select
                                            iSchemaKY += 1
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
            End If

        End With


    End Sub
    ''' <summary>
    ''' Returns on the first parameter whose name matches exactly, case-sensitive and untrimmed.
    ''' With no match dValue is left as it was, so the caller's 0 stays.
    ''' </summary>
    Private Function GetParameterValue(ByVal strParNameToSearch As String, ByVal cParamArray As ArrayList, ByRef dValue As Double) As Boolean
        Dim bRet As Boolean = False
        For j As Integer = 0 To cParamArray.Count - 1
            Dim cParam As Object
            cParam = cParamArray(j)
            For i2 As Integer = 1 To cParam.NumberOfParameters
                Dim ParamIdx2 As Long
                Dim strParamName As String
                ParamIdx2 = cParam.GetParameterAt(i2)
                strParamName = cParam.ParameterName(ParamIdx2)
                If strParamName = strParNameToSearch Then
                    dValue = cParam.ParameterValue(ParamIdx2)
                    bRet = True
                    Return bRet
                End If
            Next
        Next

        Return bRet

    End Function

    ''' <summary>
    ''' Keeps the current value, unrounded, when it equals a list entry at 5 decimals; otherwise it
    ''' returns the first entry rounded to 5 decimals. Example: "[1.5;2]" with 2.000001 returns
    ''' 2.000001, and with 3 it returns 1.5.
    ''' </summary>
    Private Function GetParamValue(strValues As String, dCurrentValue As Double) As Double
        strValues = strValues.Replace("[", "")
        strValues = strValues.Replace("]", "")
        Dim array() As String
        array = strValues.Split(";")
        Dim bPresent As Boolean = False
        For i As Integer = 0 To array.Length - 1
            If Math.Round(dCurrentValue, 5) = Math.Round(Val(array(i)), 5) Then
                bPresent = True
                Return dCurrentValue
            End If
        Next
        If Not bPresent Then
            Return Math.Round(Val(array(0)), 5)
        End If
        Return Math.Round(Val(array(0)), 5)
    End Function

    ''' <summary>
    ''' True only when the first variable component exists and its outer group index 0 holds
    ''' "IronPRO", the same test GetData uses.
    ''' </summary>
    Private Function IsIronPROPart(ByVal objShapePart As Object) As Boolean
        Dim bRet As Boolean = False
        If objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eShapeComponentVariable).Count > 0 Then
            Dim cVarComponet As Object = objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eShapeComponentVariable).Item(1)
            If cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_OuterDiameter, 0).Value = "IronPRO" Then
                bRet = True
            Else

            End If
        Else

        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Writes the data file's unit into index 50 of the inner variable group; a part without a
    ''' variable component is left alone.
    ''' </summary>
    Private Sub setUnitOfMeasureInIronPROPart(objPart As Object)
        If objPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eShapeComponentVariable).Count > 0 Then
            Dim cVarComponet As Object = objPart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eShapeComponentVariable).Item(1)
            cVarComponet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableComponent_InnerDiameter, 50).Value = m_iUnit
        End If
    End Sub

    ''' <summary>
    ''' Outcomes by mode: 0 sets both BOM fields, 2 sets the part number and clears the description,
    ''' 3 sets the description and clears the part number, 1 touches no BOM field. The shape is
    ''' renamed only when the chosen name is not empty.
    ''' </summary>
    Private Sub SetBOMInformations()
        Dim strPartNumber As String = ""
        Dim strNo As String = ""
        Dim strDescr As String = ""

        If m_iAutoPartNumber <> 1 Then
            '----------------------------------------------------------------------------------
            'Start New in Ver.6 to track the UnitOfMeasure
            If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                strNo = evaluateSchemaExpression(m_strPNSchema)
                strPartNumber = strNo
            End If
            If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                strDescr = evaluateSchemaExpression(m_strDescrSchema)
                strPartNumber = strNo
            End If
            'End New in Ver.6 to track the UnitOfMeasure
            '----------------------------------------------------------------------------------

            Try
                ' The element is cast to the BOM-bearing interface that matches its type; a failed
                ' cast or assignment is ignored.
                If m_cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cIZAssembly As ICApiIronCAD.IZAssembly
                    cIZAssembly = m_cIZElement
                    cIZAssembly.BOMDescription = strDescr
                    cIZAssembly.BOMPartNumber = strNo
                Else
                    Dim cIZPart As ICApiIronCAD.IZPart
                    cIZPart = m_cIZElement
                    cIZPart.BOMDescription = strDescr
                    cIZPart.BOMPartNumber = strNo
                End If
            Catch ex As Exception

            End Try
        Else
            strPartNumber = strNo
        End If

        'Aggiornamento part name in Ironcad
        Dim bFlag As Boolean = CBool(GetSetting("IronPROXT-MelneTo", "Dialog", "PartNameUsingDescr", CStr(0)))
        If bFlag = True Then
            strPartNumber = strDescr
        End If
        ' A non-empty name is applied to the shape and to every one of its links, so all of them
        ' show the same name.
        If strPartNumber <> "" Then
            m_objShape.name = strPartNumber
            Dim objElLinks As Object = Nothing
            objElLinks = m_objShape.Links
            If Not objElLinks Is Nothing Then
                Dim nT As Integer
                nT = objElLinks.Count
                For iT = 1 To nT
                    objElLinks.Item(iT).Name = strPartNumber
                Next
            End If
        End If
    End Sub

    Private Function evaluateSchemaExpression(ByVal strExpr As String) As String
        Dim strNo As String = strExpr
        Try
            strNo = strNo.Replace("<D>", m_strDescrType)
            strNo = strNo.Replace("<M>", m_strMatCode)
            strNo = strNo.Replace("<@PN>", m_strGridPartNumber)

            'I'll replace the values of the attributes
            Dim iStartIdx As Integer = strNo.IndexOf("@")
            If iStartIdx >= 0 Then
                If Not m_cIZElement Is Nothing Then
                    Dim cAttributeMngr As ICApiIronCAD.IZAttributeMgr = m_cIZElement.AttributeMgr
                    Dim cAttributeSet As ICApiIronCAD.IZAttributeSet = cAttributeMngr.GetAttributeSet("MelneTo")
                    If Not cAttributeSet Is Nothing Then
                        Do
                            ' The attribute name runs from after the "@" to the next ">". An "@"
                            ' with no later ">" makes Substring raise, which ends the replacement
                            ' through the Catch.
                            Dim iEndIdx As Integer = strNo.IndexOf(">", iStartIdx + 1)
                            Dim strAttrName As String = strNo.Substring(iStartIdx + 1, iEndIdx - (iStartIdx + 1))
                            Dim strAttrValue As String = GetAttributeValue(cAttributeSet, strAttrName)
                            ' A name with no attribute leaves its token in the result; a found
                            ' value has its commas turned into dots.
                            If Not strAttrValue Is Nothing Then
                                strNo = strNo.Replace("<@" & strAttrName & ">", strAttrValue.Replace(",", "."))
                            End If
                            If iStartIdx >= strNo.Length Then
                                iStartIdx = CInt(iStartIdx = 0)
                            End If
                            ' The search resumes after the current "@", so the loop ends once no
                            ' "@" is left past that point.
                            iStartIdx = strNo.IndexOf("@", iStartIdx + 1)
                        Loop Until iStartIdx < 0
                    End If
                End If
            End If
            If strNo.Contains("<SB_") Then
                Dim dH As Double
                Dim dW As Double
                Dim dL As Double

                ' The size values come from the size box of the first shape under component type
                ' 23, not from the shape's own size box that ApplyParameterUsingGrid writes.
                Dim cComponents As Object = m_objShape.Components(CType(23, IronCADCOMInterop.EyeShapeComponentTypes))
                Dim cShapes As Object = cComponents.Item(1).Shapes
                Dim cShapes2 As Object = cShapes.Item(1)

                Dim cComps As Object = cShapes2.Components(IronCADCOMInterop.EyeShapeComponentTypes.eShapeComponentSizeBox).Item(1)

                dH = cComps.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeBoxComponent_Height).Value
                dL = cComps.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeBoxComponent_DimpleLocation).Value
                dW = cComps.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeBoxComponent_Center).Value
                ' Rounded numbers use dots as decimal separators, so the name does not depend on
                ' the system's number format.
                If m_iNumOfDecimals >= 0 Then
                    strNo = strNo.Replace("<SB_L>", Math.Round(dL, m_iNumOfDecimals).ToString.Replace(",", "."))
                    strNo = strNo.Replace("<SB_H>", Math.Round(dH, m_iNumOfDecimals).ToString.Replace(",", "."))
                    strNo = strNo.Replace("<SB_W>", Math.Round(dW, m_iNumOfDecimals).ToString.Replace(",", "."))
                Else
                    strNo = strNo.Replace("<SB_L>", Math.Round(dL, 3).ToString.Replace(",", "."))
                    strNo = strNo.Replace("<SB_H>", Math.Round(dH, 3).ToString.Replace(",", "."))
                    strNo = strNo.Replace("<SB_W>", Math.Round(dW, 3).ToString.Replace(",", "."))
                End If
            End If
        Catch ex As Exception

        End Try
        Return strNo
    End Function

    ''' <summary>
    ''' Returns the attribute's value, or Nothing when the name is absent or the lookup raises;
    ''' Nothing makes evaluateSchemaExpression leave the token as written.
    ''' </summary>
    Private Function GetAttributeValue(ByVal cIZAttrSet As ICApiIronCAD.IZAttributeSet, ByVal strAttrName As String) As Object
        Dim objVal As Object = Nothing
        Try
            Dim cIZAttribute As ICApiIronCAD.IZAttribute = cIZAttrSet(strAttrName)
            If Not cIZAttribute Is Nothing Then
                objVal = cIZAttribute.AttributeValue
                Exit Try
            End If
        Catch ex As Exception

        End Try
        Return objVal
    End Function
#End Region

End Class
