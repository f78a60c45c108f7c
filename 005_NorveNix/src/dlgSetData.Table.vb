Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports System.IO

''' <summary>
''' The catalogue table editor's own work: the table is read from and written to the element's
''' "IPROActivePart" attribute set (IColumns: "key;title;type|..." and the visible positions,
''' IRows: Row0, Row1, ... with "value|value|...|", UOM), the preview to "IPROActivePartPreview",
''' the Excel links to "IPROActivePart_DrivedFields" as dlgSetExcelParams writes them.
''' </summary>
Partial Public Class dlgSetData

    ''' <summary>
    ''' Stores the dialog's top, left, width and height with Visual Basic's SaveSetting under the
    ''' application name "IronPROXT-PROActiveParts" and the section "DialogSet", so a GetSetting
    ''' call with the same names can restore them later.
    ''' </summary>
    Private Sub SaveSettings()
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Top", Me.Top)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Left", Me.Left)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Width", Me.Width)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Height", Me.Height)
    End Sub

#Region "Catalogue table"

    ''' <summary>
    ''' Fills the grid from the element's table. An element without one starts with a part number,
    ''' a description and a column for every parameter the shape has, and MIN_ROWS rows holding
    ''' the shape's current values taken from page units to the table's unit, millimetres for a new
    ''' table.
    ''' </summary>
    Private Sub PopulateDataGrid()
        ' The flag stays True from here until the unit combo has been set below, which covers the
        ' column and row rebuild and the change of SelectedIndex.
        m_bOnInit = True
        Dim dsMgr As UltraDataSource = ultraGridData.DataSource
        ' Columns and rows are cleared first because AddColumn returns Nothing for a key that
        ' already exists, so on a second call the old columns would otherwise survive beside the
        ' new ones.
        dsMgr.Band.Columns.Clear()
        dsMgr.Rows.Clear()

        ' AllowAddNew.No means rows arrive only through the filling below, InsertRow or
        ' ImportRows. AllowMultiCellOperations.All is what lets the cut, copy, paste and delete
        ' menu items act on a selection of cells.
        ultraGridData.DisplayLayout.Override.AllowColMoving = AllowColMoving.WithinBand
        ultraGridData.DisplayLayout.Override.CellClickAction = CellClickAction.EditAndSelectText
        ultraGridData.DisplayLayout.Override.AllowAddNew = AllowAddNew.No
        ultraGridData.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True
        ultraGridData.DisplayLayout.Override.AllowMultiCellOperations = AllowMultiCellOperation.All
        ultraGridData.DisplayLayout.Override.RowSelectorNumberStyle = RowSelectorNumberStyle.VisibleIndex
        ultraGridData.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select

        Dim cImage As Image = Nothing
        ' AddAttributeElementToGrid returns True when the element already holds a table. The image
        ' is read from cImage after the call and is shown only when it is not Nothing, so the
        ' current preview stays otherwise.
        If AddAttributeElementToGrid(m_cIZElement, m_objShape, ultraGridData, cImage) Then
            If cImage IsNot Nothing Then PicturePreview.Image = cImage
        Else
            ' Keys are wrapped in backslashes. The tags "PartNumber" and "Description" are neither
            ' "Custom" nor "Parameter", so these two columns get the BOMData icon, cannot be
            ' removed and cannot be renamed.
            AddColumn("PartNumber", "\PartNumber\", "PartNumber", SN_PARTNUMBER_CAPTION)
            AddColumn("Description", "\Description\", "Description", SN_DESCRIPTION_CAPTION)
            verifyExistingParameters(m_objShape, ultraGridData)
            ' A new table gets MIN_ROWS identical rows. Only columns tagged "Parameter" are
            ' filled, using the key without backslashes as the parameter name; a comma in the
            ' formatted value becomes a dot, so "12,5" is stored as "12.5". All other cells stay
            ' empty.
            For i As Integer = 1 To MIN_ROWS
                Dim oRow As UltraDataRow = dsMgr.Rows.Add()
                For iCol As Integer = 0 To dsMgr.Band.Columns.Count - 1
                    If dsMgr.Band.Columns(iCol).Tag = "Parameter" Then
                        oRow.SetCellValue(iCol, GetParameterValueInTableUnit(m_objShape, m_cIZElement, dsMgr.Band.Columns(iCol).Key.Replace("\", "")).ToString.Replace(",", "."))
                    End If
                Next
            Next
        End If

        ' The stored unit index is applied only when it fits the combo. An index of -1, or one
        ' beyond the last item, leaves the current selection as it is.
        Dim iUOM As Integer = GetUOM(m_cIZElement)
        If iUOM >= 0 AndAlso iUOM < ComboUOM.Items.Count Then ComboUOM.SelectedIndex = iUOM
        m_bOnInit = False
        ' Nothing is selected right after the rebuild, so this usually disables the row buttons
        ' and the column buttons until the user picks something.
        UpdateButtonEnabledStates()
    End Sub

    ''' <summary>
    ''' Column captions come from the resources, so headers follow the resource language and are not
    ''' the same as the column keys.
    ''' </summary>
    Private ReadOnly Property SN_PARTNUMBER_CAPTION() As String
        Get
            Return My.Resources.SN_PARTNUMBER
        End Get
    End Property

    Private ReadOnly Property SN_DESCRIPTION_CAPTION() As String
        Get
            Return My.Resources.SN_DESCRIPTION
        End Get
    End Property

    ''' <summary>Adds a column keyed strKey of the given type with its caption; Nothing if the key is taken.</summary>
    Private Function AddColumn(ByVal strName As String, ByVal strKey As String, ByVal strType As String, ByVal strCaption As String) As UltraDataColumn
        Dim dsMgr As UltraDataSource = ultraGridData.DataSource
        ' Callers treat Nothing as "key already taken": AddCustomColumn turns it into False, and
        ' PopulateDataGrid relies on it to skip duplicates.
        If dsMgr.Band.Columns.Exists(strKey) Then Return Nothing
        ' Every column holds strings, whatever its kind. The Tag keeps the kind ("Custom",
        ' "Parameter", "PartNumber", "Description"), which decides removability, renaming, the
        ' status text and the type written to IColumns.
        Dim oCol As UltraDataColumn = dsMgr.Band.Columns.Add(strKey, GetType(System.String))
        oCol.ReadOnly = DefaultableBoolean.False
        oCol.AllowDBNull = DefaultableBoolean.True
        oCol.Tag = strType
        ' Caption and icon are set through the display layout. A failure there is swallowed, so
        ' the data column is still returned with only its key as header.
        Try
            ultraGridData.DisplayLayout.Bands(0).Columns.Item(strKey).Header.Caption = strCaption
            Select Case strType
                Case "Custom"
                    ultraGridData.DisplayLayout.Bands(0).Columns.Item(strKey).Header.Appearance.Image = My.Resources.BOMCustom
                Case "Parameter"
                    ultraGridData.DisplayLayout.Bands(0).Columns.Item(strKey).Header.Appearance.Image = My.Resources.Param
                Case Else
                    ultraGridData.DisplayLayout.Bands(0).Columns.Item(strKey).Header.Appearance.Image = My.Resources.BOMData
            End Select
        Catch ex As Exception
        End Try
        Return oCol
    End Function

    ''' <summary>A custom property column: its key is \_CUSTOM_name\, its caption the name.</summary>
    Friend Function AddCustomColumn(ByVal strName As String) As Boolean
        ' Trimming comes before the checks. Backslash, pipe and semicolon are refused because they
        ' delimit the stored layout: backslashes wrap keys, ";" separates name, key and type in
        ' Columns, and "|" separates columns and row cells.
        strName = strName.Trim
        If strName = "" OrElse strName.IndexOfAny(New Char() {"\"c, "|"c, ";"c}) >= 0 Then Return False
        ' For the name "Weight" the key is "\_CUSTOM_Weight\" and the caption is "Weight". Adding
        ' "Weight" a second time returns False and changes nothing.
        If AddColumn(strName, "\_CUSTOM_" & strName & "\", "Custom", strName) Is Nothing Then Return False
        UpdateButtonEnabledStates()
        Return True
    End Function

    ''' <summary>The column of the active cell, or the first selected column.</summary>
    Private Function SelectedColumn() As UltraGridColumn
        ' A selected column header takes precedence over the active cell. When neither exists, the
        ' column buttons treat the result as "no column".
        If ultraGridData.Selected.Columns.Count > 0 Then Return ultraGridData.Selected.Columns(0).Column
        If ultraGridData.ActiveCell IsNot Nothing Then Return ultraGridData.ActiveCell.Column
        Return Nothing
    End Function

    ''' <summary>The row of the active cell, or the first selected row.</summary>
    Private Function SelectedRow() As UltraGridRow
        ' Selected rows take precedence over the active cell's row. Nothing disables the row
        ' buttons in UpdateButtonEnabledStates.
        If ultraGridData.Selected.Rows.Count > 0 Then Return ultraGridData.Selected.Rows(0)
        If ultraGridData.ActiveCell IsNot Nothing Then Return ultraGridData.ActiveCell.Row
        Return Nothing
    End Function

    ''' <summary>
    ''' Custom columns may be removed, and parameter columns whose parameter the shape no longer
    ''' has (the rule of the column menu); part number and description stay.
    ''' </summary>
    Private Function CanRemoveColumn(ByVal oCol As UltraGridColumn) As Boolean
        If oCol Is Nothing Then Return False
        Dim oDS As UltraDataSource = ultraGridData.DataSource
        ' The grid column is looked up in the data source by its key. A grid column with no
        ' matching data column cannot be removed.
        Dim oBandCol As UltraDataColumn = oDS.Band.Columns(oCol.Key)
        If oBandCol Is Nothing Then Return False
        If oBandCol.Tag = "Custom" Then Return True
        ' The key "\Length\" is checked as the parameter "Length". The column becomes removable
        ' only once the shape no longer has that parameter.
        If oBandCol.Tag = "Parameter" Then Return ParameterExist(m_objShape, oBandCol.Key.Replace("\", "")) = False
        Return False
    End Function

    Friend Function RemoveColumn(ByVal oCol As UltraGridColumn) As Boolean
        If Not CanRemoveColumn(oCol) Then Return False
        Dim oDS As UltraDataSource = ultraGridData.DataSource
        ' The column is removed from the data source, and its cells in every row go with it.
        oDS.Band.Columns.Remove(oDS.Band.Columns(oCol.Key))
        UpdateButtonEnabledStates()
        Return True
    End Function

    ''' <summary>Only custom columns are renamed: a parameter column is named after its parameter.</summary>
    Private Sub RenameColumn(ByVal oCol As UltraGridColumn)
        If oCol Is Nothing Then Exit Sub
        Dim oDS As UltraDataSource = ultraGridData.DataSource
        Dim oBandCol As UltraDataColumn = oDS.Band.Columns(oCol.Key)
        ' Part number, description and parameter columns leave without asking for a name.
        If oBandCol Is Nothing OrElse oBandCol.Tag <> "Custom" Then Exit Sub
        ' The current caption is offered as the default. Cancelling the InputBox returns an empty
        ' string, which RenameCustomColumn rejects, so nothing changes.
        Dim strName As String = InputBox(My.Resources.CUSTOM_NAME, "NorveNix", oCol.Header.Caption)
        RenameCustomColumn(oCol, strName)
    End Sub

    Friend Function RenameCustomColumn(ByVal oCol As UltraGridColumn, ByVal strName As String) As Boolean
        strName = strName.Trim
        ' The same name rules as AddCustomColumn, so a renamed column can still be written to and
        ' read from the stored layout.
        If strName = "" OrElse strName.IndexOfAny(New Char() {"\"c, "|"c, ";"c}) >= 0 Then Return False
        Dim oDS As UltraDataSource = ultraGridData.DataSource
        Dim strKey As String = "\_CUSTOM_" & strName & "\"
        ' A key that already exists is refused. Renaming a column to its own name also ends here
        ' and returns False.
        If oDS.Band.Columns.Exists(strKey) Then Return False
        ' Changing the key of the data column renames the grid column too, so it is looked up
        ' under the new key from here on. Caption and icon are set again on that grid column.
        oDS.Band.Columns(oCol.Key).Key = strKey
        ultraGridData.DisplayLayout.Bands(0).Columns.Item(strKey).Header.Caption = strName
        ultraGridData.DisplayLayout.Bands(0).Columns.Item(strKey).Header.Appearance.Image = My.Resources.BOMCustom
        Return True
    End Function

    ''' <summary>Inserts an empty row below the given one (at the end without one).</summary>
    Friend Sub InsertRow(ByVal oRow As UltraGridRow)
        Dim oDS As UltraDataSource = ultraGridData.DataSource
        ' With no row given, the new row goes at the end. For example, with rows 0–3 and row 1
        ' given, iIndex is 2 and the new row lands between the old rows 1 and 2.
        Dim iIndex As Integer = oDS.Rows.Count
        If oRow IsNot Nothing Then iIndex = oRow.Index + 1
        oDS.Rows.Insert(iIndex)
        ' The new row becomes the only selected row and the active row, so the next click of a row
        ' button acts on it.
        ultraGridData.Selected.Rows.Clear()
        ultraGridData.Rows(iIndex).Selected = True
        ultraGridData.ActiveRow = ultraGridData.Rows(iIndex)
        UpdateButtonEnabledStates()
    End Sub

    ''' <summary>The table keeps at least MIN_ROWS rows.</summary>
    Friend Sub DeleteRow(ByVal oRow As UltraGridRow)
        Dim oDS As UltraDataSource = ultraGridData.DataSource
        ' Deletion stops at MIN_ROWS rows; below that the call does nothing. The check matches the
        ' enabling rule of btnDeleteRow.
        If oRow Is Nothing OrElse oDS.Rows.Count <= MIN_ROWS Then Exit Sub
        ' The grid row's index is used as the data row index, which assumes the grid shows the
        ' rows in data-source order.
        oDS.Rows.RemoveAt(oRow.Index)
        UpdateButtonEnabledStates()
    End Sub

    Private Sub UpdateButtonEnabledStates()
        Dim oRow As UltraGridRow = SelectedRow()
        Dim oCol As UltraGridColumn = SelectedColumn()
        Dim oDS As UltraDataSource = ultraGridData.DataSource
        Dim bCustom As Boolean = False
        ' bCustom is True only when the selected column exists in the data source with the tag
        ' "Custom". It enables renaming only, while removal follows CanRemoveColumn.
        If oCol IsNot Nothing AndAlso oDS.Band.Columns(oCol.Key) IsNot Nothing Then bCustom = (oDS.Band.Columns(oCol.Key).Tag = "Custom")
        ' With 5 rows and row 4 selected, "up" is enabled and "down" is not. With row 0 selected,
        ' it is the other way round.
        BtnRowUp.Enabled = oRow IsNot Nothing AndAlso oRow.Index > 0
        btnRowDown.Enabled = oRow IsNot Nothing AndAlso oRow.Index < ultraGridData.Rows.Count - 1
        ' Deleting is allowed only while there are more rows than MIN_ROWS, the same limit
        ' DeleteRow checks.
        btnDeleteRow.Enabled = oRow IsNot Nothing AndAlso oDS.Rows.Count > MIN_ROWS
        btnRemoveCol.Enabled = CanRemoveColumn(oCol)
        btnRenameCol.Enabled = bCustom
    End Sub

    ''' <summary>The status bar shows what the active cell stands for (a parameter, a custom property).</summary>
    Private Sub UpdateDialogItemsByCell(ByVal oCell As UltraGridCell)
        If oCell Is Nothing Then Exit Sub
        Dim oDS As UltraDataSource = ultraGridData.DataSource
        ' The kind comes from the data column's Tag. Part number and description fall to Case Else
        ' and show only their caption.
        Dim oBandCol As UltraDataColumn = oDS.Band.Columns(oCell.Column.Key)
        If oBandCol Is Nothing Then Exit Sub
        Select Case oBandCol.Tag
            Case "Parameter"
                tsLabelStatus.Text = My.Resources.SN_PARAMETER & ": " & oCell.Column.Header.Caption
            Case "Custom"
                tsLabelStatus.Text = My.Resources.CUSTOM_NAME & ": " & oCell.Column.Header.Caption
            Case Else
                tsLabelStatus.Text = oCell.Column.Header.Caption
        End Select
    End Sub

    ''' <summary>
    ''' Writes the table to the element in the layout AddAttributeElementToGrid reads, the unit of
    ''' its data and, when it changed, the preview image.
    ''' </summary>
    Friend Sub SaveElementAttribute()
        ' UpdateData commits the cell being edited, so a value still being typed is saved too.
        ultraGridData.UpdateData()
        Dim oDS As UltraDataSource = ultraGridData.DataSource

        ' Columns get one "name;key;type|" entry per data column in data-source order. The name is
        ' the key without backslashes and "_CUSTOM_", so "Weight" gives
        ' "Weight;\_CUSTOM_Weight\;Custom|" and part number gives
        ' "PartNumber;\PartNumber\;PartNumber|".
        Dim strColumns As String = ""
        Dim strPositions As String = ""
        For i As Integer = 0 To oDS.Band.Columns.Count - 1
            Dim strKey As String = oDS.Band.Columns(i).Key
            Dim strName As String = strKey.Replace("\", "").Replace("_CUSTOM_", "")
            strColumns &= strName & ";" & strKey & ";" & oDS.Band.Columns(i).Tag & "|"
            ' Positions keeps the on-screen order, one "n|" per column in the same order as
            ' Columns. If the layout lookup fails, the column's data index is written instead.
            Dim iPos As Integer = i
            Try
                iPos = ultraGridData.DisplayLayout.Bands(0).Columns(strKey).Header.VisiblePosition
            Catch ex As Exception
            End Try
            strPositions &= iPos & "|"
        Next

        Dim cAttrMgr As interop.ICApiIronCAD.IZAttributeMgr = m_cIZElement.AttributeMgr
        Try
            ' The whole set is removed and created again, so rows from an earlier, longer table
            ' (for example Row7 when only 5 rows remain) do not linger.
            If cAttrMgr.GetAttributeSet("IPROActivePart") IsNot Nothing Then cAttrMgr.RemoveAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try
        Dim cAttrSet As interop.ICApiIronCAD.IZAttributeSet = cAttrMgr.CreateAttributeSet("IPROActivePart")

        ' IColumns and IRows are added with True as the third argument and then reached through
        ' Item(...).AttributeSet, so each one is a set nested inside IPROActivePart.
        cAttrSet.Add("IColumns", "IColumns", True)
        Dim cColumns As interop.ICApiIronCAD.IZAttributeSet = cAttrSet.Item("IColumns").AttributeSet
        cColumns.Add("Columns", strColumns, False)
        cColumns.Add("Positions", strPositions, False)

        cAttrSet.Add("IRows", "IRows", True)
        Dim cRows As interop.ICApiIronCAD.IZAttributeSet = cAttrSet.Item("IRows").AttributeSet
        ' Rows are stored as "Row0", "Row1" and so on in data-source order. Every cell is followed
        ' by "|", and null or DBNull is written as empty, so the cells 10, empty and "A" give
        ' "10||A|".
        For iRow As Integer = 0 To oDS.Rows.Count - 1
            Dim strRow As String = ""
            For iCol As Integer = 0 To oDS.Band.Columns.Count - 1
                Dim objVal As Object = oDS.Rows(iRow).GetCellValue(iCol)
                If Not IsDBNull(objVal) AndAlso objVal IsNot Nothing Then strRow &= objVal.ToString
                strRow &= "|"
            Next
            cRows.Add("Row" & iRow, strRow, False)
        Next

        ' When nothing is selected, index 0 is written.
        cAttrSet.Add("UOM", If(ComboUOM.SelectedIndex < 0, 0, ComboUOM.SelectedIndex), False)

        ' The preview is rewritten only after SetPreviewImage. An image that is now Nothing leaves
        ' the old preview set deleted. The flag is reset so a second Apply skips this step.
        If m_bImageUpdated Then
            Try
                If cAttrMgr.GetAttributeSet("IPROActivePartPreview") IsNot Nothing Then cAttrMgr.RemoveAttributeSet("IPROActivePartPreview")
            Catch ex As Exception
            End Try
            If PicturePreview.Image IsNot Nothing Then
                Dim cPreview As interop.ICApiIronCAD.IZAttributeSet = cAttrMgr.CreateAttributeSet("IPROActivePartPreview")
                cPreview.Add("IPicture", "IPicture", True)
                cPreview.Item("IPicture").AttributeSet.Add("Picture", ConvertImageToByteArray(PicturePreview.Image), False)
            End If
            m_bImageUpdated = False
        End If
    End Sub

    ''' <summary>
    ''' Reads a table whose first line holds the column captions: each caption fills the column it
    ''' names (a new custom column when none does), the rows replace those of the grid.
    ''' </summary>
    Friend Function ImportRows(ByVal cGrid As UltraGrid, ByVal aCaptions As List(Of String), ByVal aRows As List(Of List(Of String))) As Boolean
        ' An empty caption list or an empty row list returns False and leaves the grid untouched.
        If aCaptions.Count = 0 OrElse aRows.Count = 0 Then Return False
        Dim oDS As UltraDataSource = cGrid.DataSource
        Dim aKeys As New List(Of String)
        For Each strCaption As String In aCaptions
            Dim strKey As String = Nothing
            ' Captions are matched against the headers without regard to case, and the first match
            ' wins. An unmatched caption that is not blank becomes a custom column.
            For Each oCol As UltraGridColumn In cGrid.DisplayLayout.Bands(0).Columns
                If String.Equals(oCol.Header.Caption, strCaption, StringComparison.OrdinalIgnoreCase) Then strKey = oCol.Key : Exit For
            Next
            If strKey Is Nothing AndAlso strCaption.Trim <> "" Then
                ' The key is rebuilt the way AddCustomColumn builds it. If the caption is refused
                ' (it holds \, | or ;, or its key is taken), the key stays Nothing and that
                ' column's values are dropped.
                If AddCustomColumn(strCaption) Then strKey = "\_CUSTOM_" & strCaption.Trim & "\"
            End If
            aKeys.Add(strKey)
        Next
        ' Import replaces every row but keeps the existing columns. The row count afterwards is
        ' exactly the number of rows in the source.
        oDS.Rows.Clear()
        For Each aRow As List(Of String) In aRows
            Dim oRow As UltraDataRow = oDS.Rows.Add()
            ' Values beyond the last caption are ignored. A short row leaves its remaining cells
            ' empty.
            For i As Integer = 0 To Math.Min(aRow.Count, aKeys.Count) - 1
                If aKeys(i) IsNot Nothing Then oRow.SetCellValue(aKeys(i), aRow(i))
            Next
        Next
        UpdateButtonEnabledStates()
        Return True
    End Function

    Private Sub ImportFromExcel(ByVal cGrid As UltraGrid)
        Dim strFile As String = SelectFileExcelToImport()
        ' An empty name means the selection was cancelled.
        If strFile = "" Then Exit Sub
        ImportExcelFile(cGrid, strFile)
    End Sub

    ''' <summary>The first worksheet: row 0 holds the captions, the rows below the values.</summary>
    Friend Function ImportExcelFile(ByVal cGrid As UltraGrid, ByVal strFile As String) As Boolean
        Try
            Dim book As Infragistics.Documents.Excel.Workbook = Infragistics.Documents.Excel.Workbook.Load(strFile)
            ' Only the first worksheet of the workbook loaded with Infragistics.Documents.Excel is
            ' read.
            Dim sheet As Infragistics.Documents.Excel.Worksheet = book.Worksheets(0)
            Dim aCaptions As New List(Of String)
            Dim iCol As Integer = 0
            ' Captions are read from row 0, left to right, up to the first empty cell. A gap in
            ' the header row ends the list, and the columns after it are not imported.
            Do While sheet.Rows(0).Cells(iCol).Value IsNot Nothing AndAlso sheet.Rows(0).Cells(iCol).Value.ToString <> ""
                aCaptions.Add(sheet.Rows(0).Cells(iCol).Value.ToString)
                iCol += 1
            Loop
            Dim aRows As New List(Of List(Of String))
            Dim iRow As Integer = 1
            ' Data starts at row 1 and ends at the first row whose cells under every caption are
            ' empty. Values are converted with the invariant culture, so 12.5 becomes "12.5" on
            ' any system.
            Do
                Dim aRow As New List(Of String)
                Dim bEmpty As Boolean = True
                For i As Integer = 0 To aCaptions.Count - 1
                    Dim objVal As Object = sheet.Rows(iRow).Cells(i).Value
                    Dim strVal As String = If(objVal Is Nothing, "", Convert.ToString(objVal, Globalization.CultureInfo.InvariantCulture))
                    If strVal <> "" Then bEmpty = False
                    aRow.Add(strVal)
                Next
                If bEmpty Then Exit Do
                aRows.Add(aRow)
                iRow += 1
            Loop
            Return ImportRows(cGrid, aCaptions, aRows)
        Catch ex As Exception
            ' Any failure (file, format, reading) shows its message in the status bar and returns
            ' False.
            tsLabelStatus.Text = ex.Message
            Return False
        End Try
    End Function

    Private Sub ImportFromCSV(ByVal cGrid As UltraGrid)
        Dim cOpenFileDialog As New OpenFileDialog
        cOpenFileDialog.Filter = "CSV (*.csv)|*.csv"
        If cOpenFileDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        ImportCSVFile(cGrid, cOpenFileDialog.FileName)
    End Sub

    ''' <summary>The layout ExportToCSV writes: captions on the first line, values split by commas.</summary>
    Friend Function ImportCSVFile(ByVal cGrid As UltraGrid, ByVal strFile As String) As Boolean
        Try
            ' The file is read with System.Text.Encoding.Default. An empty file returns False.
            Dim aLines() As String = File.ReadAllLines(strFile, System.Text.Encoding.Default)
            If aLines.Length = 0 Then Return False
            ' Captions and values are split on every comma; quotes are not treated specially.
            Dim aCaptions As New List(Of String)(aLines(0).Split(","c))
            Dim aRows As New List(Of List(Of String))
            For i As Integer = 1 To aLines.Length - 1
                ' Blank or whitespace-only lines are skipped, not imported as empty rows.
                If aLines(i).Trim = "" Then Continue For
                aRows.Add(New List(Of String)(aLines(i).Split(","c)))
            Next
            Return ImportRows(cGrid, aCaptions, aRows)
        Catch ex As Exception
            tsLabelStatus.Text = ex.Message
            Return False
        End Try
    End Function

#End Region

#Region "Buttons and menus"

    Private Sub btnColAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColAdd.Click
        Dim strName As String = InputBox(My.Resources.CUSTOM_NAME, "NorveNix", "")
        ' A cancelled or empty InputBox does nothing. An invalid or duplicate name is refused by
        ' AddCustomColumn without a message.
        If strName <> "" Then AddCustomColumn(strName)
    End Sub

    Private Sub btnRemoveCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveCol.Click
        RemoveColumn(SelectedColumn())
    End Sub

    Private Sub RemoveColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveColumnToolStripMenuItem.Click
        ' The column stored in the context menu's Tag is the target here, whereas the toolbar
        ' button uses the current selection.
        RemoveColumn(MenuContextColumn.Tag)
    End Sub

    Private Sub btnRenameCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenameCol.Click
        RenameColumn(SelectedColumn())
    End Sub

    Private Sub RenameColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameColumnToolStripMenuItem.Click
        RenameColumn(MenuContextColumn.Tag)
    End Sub

    Private Sub btnInsertRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertRow.Click
        InsertRow(SelectedRow())
    End Sub

    Private Sub AddRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddRowToolStripMenuItem.Click
        ' The row stored in the row context menu's Tag is the target; with none, InsertRow appends
        ' at the end.
        InsertRow(MenuContextRow.Tag)
    End Sub

    Private Sub btnDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRow.Click
        DeleteRow(SelectedRow())
    End Sub

    Private Sub RemoveRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveRowToolStripMenuItem.Click
        DeleteRow(MenuContextRow.Tag)
    End Sub

    ''' <summary>Moves the selected row up, as btnRowDown moves it down.</summary>
    Private Sub BtnRowUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRowUp.Click
        Dim oRow As UltraGridRow = SelectedRow()
        ' The first row cannot move up, and when nothing is selected nothing happens.
        If oRow Is Nothing OrElse oRow.Index = 0 Then Exit Sub
        Dim iRow As Integer = oRow.Index
        Dim oDS As UltraDataSource = ultraGridData.DataSource
        Dim oDR As UltraDataRow = oDS.Rows(iRow)
        Dim oDRAbove As UltraDataRow = oDS.Rows(iRow - 1)
        ' The row is moved by swapping cell values with the data row above, column by column, so
        ' the data-row objects stay where they are.
        For iCol As Integer = 0 To oDS.Band.Columns.Count - 1
            Dim objVal As Object = oDRAbove.GetCellValue(iCol)
            oDRAbove.SetCellValue(iCol, oDR.GetCellValue(iCol))
            oDR.SetCellValue(iCol, objVal)
        Next
        ' Selecting the row above makes a second click keep moving the same values upward.
        ultraGridData.Selected.Rows.Clear()
        ultraGridData.Rows(iRow - 1).Selected = True
        UpdateDialogItemsByCell(ultraGridData.ActiveCell)
    End Sub

    Private Sub btnRefreshParamCols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshParamCols.Click
        ' Both the table's parameter columns and the Excel link grid are matched again to the
        ' shape's current parameters. The buttons are refreshed because a parameter column may now
        ' be removable.
        verifyExistingParameters(m_objShape, ultraGridData)
        verifyExistingExcelFieldParameters(m_objShape, GridExcelFields)
        UpdateButtonEnabledStates()
    End Sub

    Private Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        ' These menu items run the grid's own actions. Undo and redo rely on the grid's history of
        ' edits.
        ultraGridData.PerformAction(UltraGridAction.Undo)
    End Sub

    Private Sub RedoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedoToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraGridAction.Redo)
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraGridAction.Cut)
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraGridAction.Copy)
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraGridAction.Paste)
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraGridAction.DeleteCells)
    End Sub

    ''' <summary>Writes the table, the Excel links and the search folders to the element.</summary>
    Friend Sub ApplyData()
        ' Order of writing: the table and preview, then the search folders, then the Excel links.
        ' m_bParamApplied records that something has been written.
        SaveElementAttribute()
        SetExcelSearchFolders(txtSearchFolders.Text)
        SaveFieldDrivedByExcel()
        m_bParamApplied = True
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ApplyData()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' OK applies before closing. Cancel writes nothing, but anything already written by Apply
        ' or by ApplyMaterial stays on the element.
        ApplyData()
        Me.DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cLic = New IPROMain.IPROLic(m_cIZBaseApp)
        ' The license file is looked for in the application folder. The version is passed as
        ' major.minor.revision.
        cLic.showInformations(GetAppFolder() & "\" & "IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cLic = Nothing
    End Sub

    ''' <summary>Exports a drawing for every row of the table (dlgExport2D).</summary>
    Private Sub tsBtnExport2D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnExport2D.Click
        ' The table is saved first, so the element's attribute matches the grid that dlgExport2D
        ' receives.
        SaveElementAttribute()
        Dim cDlg As New dlgExport2D
        cDlg.ParamGrid = ultraGridData
        cDlg.ParametricShape = m_objShape
        cDlg.ParametricIZElement = m_cIZElement
        cDlg.ShowDialog(Me)
        cDlg.Dispose()
    End Sub

    ''' <summary>The preview is a picture of the scene as it is shown now.</summary>
    Private Sub tsBtnImgCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnImgCreate.Click
        ' The same temporary file name is overwritten on every click. The image is a 200 by 200
        ' JPG of the active window pane.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "IPROActivePartPreview.jpg")
        Try
            Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc
            cIZSceneDoc.WindowMgr.ActivePane.ExportImage(strFile, interop.ICApiIronCAD.eZImageFormat.Z_IMAGE_JPG, 200, 200)
            ' Reading the bytes into memory and copying them into a new Bitmap lets the stream be
            ' disposed and leaves the file unlocked; Image.FromStream needs its stream to stay
            ' open while the image is used.
            Using ms As New MemoryStream(File.ReadAllBytes(strFile))
                SetPreviewImage(New Bitmap(Image.FromStream(ms)))
            End Using
        Catch ex As Exception
            tsLabelStatus.Text = ex.Message
        End Try
    End Sub

    Private Sub tsBtnImgSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnImgSelect.Click
        Dim cOpenFileDialog As New OpenFileDialog
        cOpenFileDialog.Filter = "Images (*.bmp;*.jpg;*.png;*.gif)|*.bmp;*.jpg;*.png;*.gif"
        If cOpenFileDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        Try
            Using ms As New MemoryStream(File.ReadAllBytes(cOpenFileDialog.FileName))
                SetPreviewImage(New Bitmap(Image.FromStream(ms)))
            End Using
        Catch ex As Exception
            tsLabelStatus.Text = ex.Message
        End Try
    End Sub

    Friend Sub SetPreviewImage(ByVal cImage As Image)
        ' Setting the flag makes the next SaveElementAttribute write the preview.
        PicturePreview.Image = cImage
        m_bImageUpdated = True
    End Sub

    Private Sub tsBtnImgPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnImgPreview.Click
        If PicturePreview.Image Is Nothing Then Exit Sub
        Dim cForm As New dlgPreviewImage
        ' The dialog gets its own copy of the image to show.
        cForm.PicPreview.Image = PicturePreview.Image.Clone()
        cForm.ShowDialog(Me)
        cForm.Dispose()
    End Sub

#End Region

#Region "Material"

    ''' <summary>Only material nodes carry a density DataKey above 0; file nodes are ignored.</summary>
    Private Sub TreeMaterial_Click(sender As Object, e As System.EventArgs) Handles TreeMaterial.Click
        ' Only nodes whose DataKey reads as a number above 0 count as materials; Val returns 0 for
        ' text that does not start with a number. A click while the drop-down is open only records
        ' the node, and applying is left to AfterSelect.
        If TreeMaterial.SelectedNodes.Count > 0 Then
            Dim cNode As UltraTreeNode = TreeMaterial.SelectedNodes(0)
            Dim Btn As DropDownEditorButton = txtMaterial.ButtonsRight(0)
            If Btn.IsDroppedDown Then
                If Val(cNode.DataKey) > 0 Then
                    txtMaterial.Text = cNode.Text
                    txtMaterial.Tag = cNode
                End If
            End If
        End If
    End Sub

    Private Sub txtMaterial_BeforeEditorButtonDropDown(sender As Object, e As BeforeEditorButtonDropDownEventArgs) Handles txtMaterial.BeforeEditorButtonDropDown
        ' The tree is searched by the text typed so far before the drop-down opens.
        SearchMaterialByName(txtMaterial.Text)
    End Sub

    ''' <summary>
    ''' A material picked from the open drop-down is applied at once, as in dlgSelectData: to the
    ''' part, or to every part below an assembly (density kg/dm3 stored times 1000).
    ''' </summary>
    Private Sub TreeMaterial_AfterSelect(sender As Object, e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeMaterial.AfterSelect
        Dim Btn As DropDownEditorButton = txtMaterial.ButtonsRight(0)
        If Btn.IsDroppedDown Then
            ' When the drop-down is open, picking a material applies it and closes the list.
            If Val(e.NewSelections(0).DataKey) > 0 Then
                ApplyMaterial(e.NewSelections(0))
                Btn.CloseUp()
            End If
        Else
            ' When the drop-down is closed, the node kept in the Tag is selected again, so the
            ' tree shows the current material.
            Dim cNode As UltraTreeNode = txtMaterial.Tag
            If Not cNode Is Nothing Then
                cNode.Selected = True
            End If
        End If
    End Sub

    Friend Sub ApplyMaterial(ByVal cNode As UltraTreeNode)
        txtMaterial.Text = cNode.Text
        txtMaterial.Tag = cNode
        ' A comma in DataKey becomes a dot because Val reads only dots. For example, "7,85" gives
        ' 7.85 × 1000 = 7850.
        Dim dblDensity As Double = Val(cNode.DataKey.ToString.Replace(",", ".")) * 1000
        ' A part gets the name and density directly, and failures there are swallowed. An assembly
        ' passes both on to SetDensityInChildrenParts.
        If m_cIZElement.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Try
                Dim cIZPartProperty As interop.ICApiIronCAD.IZPartProperty = m_cIZElement
                cIZPartProperty.SetMaterialName(txtMaterial.Text, False)
                cIZPartProperty.MassDensity = dblDensity
            Catch ex As Exception
            End Try
        Else
            SetDensityInChildrenParts(m_cIZElement, dblDensity, txtMaterial.Text)
        End If
    End Sub

#End Region

#Region "GestioneGrigliaExcel"
    ' The Excel tab is the one of dlgSetExcelParams: the links of part number, description and
    ' parameters to a folder, file, sheet and cell.

    Private Sub initExcelDataGrid()
        ' Row order carries meaning: row 0 is part number, row 1 is description and rows 2 onward
        ' are parameters, which is how SaveFieldDrivedByExcel finds the field type. Sorting is
        ' turned off for that reason.
        With GridExcelFields
            .Columns.Clear()
            .ColumnCount = 5
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .EditMode = DataGridViewEditMode.EditOnEnter
            .Columns(0).ReadOnly = True
            .Columns(0).Name = My.Resources.SN_FIELDNAME
            .Columns(1).Name = My.Resources.SN_FOLDER
            .Columns(2).Name = My.Resources.SN_FILE
            .Columns(3).Name = My.Resources.SN_SHEET
            .Columns(4).Name = My.Resources.SN_CELL
            .Rows.Clear()
            For i As Integer = 0 To 4
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            ResizeExcelGridColumns()
        End With
        ' The field rows must exist before LoadFieldDrivedByExcel fills their folder, file, sheet
        ' and cell.
        AddFieldsToGridExcel()
        LoadFieldDrivedByExcel()
        GridExcelFields.ClearSelection()
    End Sub

    Private Sub ResizeExcelGridColumns()
        ' The file button is hidden because its place depends on the column widths set here.
        btnSelectFile.Visible = False
        With GridExcelFields
            ' The width is split into eighths as 1, 3, 2, 1 and 1. For example, a width of 800
            ' gives w = 100 and columns of 100, 300, 200, 100 and 100.
            Dim w As Integer = .Width / 8
            .Columns(0).Width = w
            .Columns(1).Width = w * 3
            .Columns(2).Width = w * 2
            .Columns(3).Width = w
            .Columns(4).Width = w
        End With
    End Sub

    Private Sub AddFieldsToGridExcel()
        ' Two rows are added for part number and description, then one row for each parameter
        ' whose Expression is empty. Parameters driven by an expression are not offered.
        GridExcelFields.Rows.Add(2)
        GridExcelFields.Rows(0).Cells(0).Value = My.Resources.SN_PARTNUMBER
        GridExcelFields.Rows(1).Cells(0).Value = My.Resources.SN_DESCRIPTION
        Dim cIZSceneElement = DirectCast(m_cIZElement, interop.ICApiIronCAD.IZSceneElement)
        Dim cIZParameterMgr = cIZSceneElement.ParameterMgr
        Dim rCount = 2
        For i = 0 To cIZParameterMgr.Count - 1
            Dim cPar = cIZParameterMgr.GetParameter(i)
            If cPar.Expression = "" Then
                If rCount > GridExcelFields.Rows.Count - 1 Then GridExcelFields.Rows.Add(1)
                GridExcelFields.Rows(rCount).Cells(0).Value = cPar.Name
                rCount += 1
            End If
        Next
    End Sub

    ''' <summary>A row counts as linked only when folder, file, sheet and cell are all filled.</summary>
    Private Function IsExcelRowLinked(ByVal i As Integer) As Boolean
        For iCol As Integer = 1 To 4
            ' A row with any empty cell among folder, file, sheet and cell is not saved.
            If GridExcelFields.Rows(i).Cells(iCol).Value Is Nothing OrElse GridExcelFields.Rows(i).Cells(iCol).Value.ToString = "" Then Return False
        Next
        Return True
    End Function

    Private Sub SaveFieldDrivedByExcel()
        Dim cIZAttributeSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Try
            cIZAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception
        End Try
        ' The old set is deleted, and a new one is created only when the first linked row is
        ' found, so with no links no set remains.
        If cIZAttributeSet IsNot Nothing Then m_cIZElement.AttributeMgr.RemoveAttributeSet("IPROActivePart_DrivedFields")

        Dim cCount = 0
        For i = 0 To GridExcelFields.Rows.Count - 1
            If IsExcelRowLinked(i) Then
                If cCount = 0 Then cIZAttributeSet = m_cIZElement.AttributeMgr.CreateAttributeSet("IPROActivePart_DrivedFields")
                cCount += 1
                ' The field type follows the row index. A record reads
                ' "name|type|folder|file|sheet|cell", for example
                ' "Length|Parameter|folder|file|sheet|cell".
                Dim sFieldType As String = If(i = 0, "PartNumber", If(i = 1, "Description", "Parameter"))
                Dim sRecord = GridExcelFields.Rows(i).Cells(0).Value & "|" & sFieldType & "|" &
                    GridExcelFields.Rows(i).Cells(1).Value & "|" & GridExcelFields.Rows(i).Cells(2).Value & "|" &
                    GridExcelFields.Rows(i).Cells(3).Value & "|" & GridExcelFields.Rows(i).Cells(4).Value
                ' Records are numbered Field1, Field2 and so on over linked rows only, with no
                ' gaps, which is what LoadFieldDrivedByExcel expects.
                cIZAttributeSet.Add("Field" & cCount, sRecord, False)
            End If
        Next
        Try
            Dim cElm As interop.ICApiIronCAD.IZExtensibility = DirectCast(m_cIZElement, interop.ICApiIronCAD.IZExtensibility)
            ' The extension object is added when at least one link exists and removed when none
            ' does. Errors are swallowed.
            If cCount > 0 Then
                cElm.AddExtensionObject("IPROActivePart.EDOExcelParams", True)
            Else
                cElm.RemoveExtensionObject("IPROActivePart.EDOExcelParams", True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadFieldDrivedByExcel()
        Dim cIZAttributeSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Try
            cIZAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception
        End Try
        If cIZAttributeSet Is Nothing Then Exit Sub
        Dim cDelimiters() As Char = {"|"c}
        For i = 0 To cIZAttributeSet.Count - 1
            Try
                ' Records are read as "Field" followed by 1 up to Count. s(0) is the name, s(1)
                ' the type, and s(2) to s(5) are folder, file, sheet and cell.
                Dim s() As String = cIZAttributeSet.Item("Field" & (i + 1)).AttributeValue.Split(cDelimiters, StringSplitOptions.None)
                Dim n = -1
                If s(1) = "PartNumber" Then
                    n = 0
                ElseIf s(1) = "Description" Then
                    n = 1
                Else
                    ' A parameter record is matched by name among rows 2 onward. If no row
                    ' matches, the record is not shown, and the next save drops it.
                    For x = 2 To GridExcelFields.Rows.Count - 1
                        If GridExcelFields.Rows(x).Cells(0).Value = s(0) Then
                            n = x : Exit For
                        End If
                    Next
                End If
                If n >= 0 Then
                    For iCol As Integer = 1 To 4
                        GridExcelFields.Rows(n).Cells(iCol).Value = s(iCol + 1)
                    Next
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Sub GridExcelFields_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles GridExcelFields.CellEnter
        btnSelectFile.Visible = False
        ' Only the folder and file columns show the browse button, placed at the right edge of the
        ' cell. Its Tag keeps the row, so the click fills that row.
        If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then
            Dim r As Rectangle = GridExcelFields.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            btnSelectFile.BringToFront()
            btnSelectFile.Left = GridExcelFields.Left + r.Left + r.Width - btnSelectFile.Width
            btnSelectFile.Top = GridExcelFields.Top + r.Top
            btnSelectFile.Visible = True
            btnSelectFile.Tag = e.RowIndex
        End If
    End Sub

    Private Sub btnSelectFile_Click(sender As Object, e As EventArgs) Handles btnSelectFile.Click
        Dim sFile = SelectFileExcelToImport()
        If sFile <> "" Then
            ' Val turns the row index kept in the Tag back into a number. The chosen path is split
            ' into its folder and its file name.
            Dim cR = Val(btnSelectFile.Tag)
            GridExcelFields.Rows(cR).Cells(1).Value = System.IO.Path.GetDirectoryName(sFile)
            GridExcelFields.Rows(cR).Cells(2).Value = System.IO.Path.GetFileName(sFile)
        End If
    End Sub

#End Region

End Class
