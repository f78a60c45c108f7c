' A dialog that lets the user build a list of custom-property conditions in a three-column grid
' (connector, title, value), search the scene for parts and assemblies that satisfy them, and then
' pass the matching element IDs to ShapeUtils.CreateConfigUsingCustomData under a chosen name.
' Three combo boxes are laid over the grid cell being edited, and m_bDontUpdate stops their text
' events from writing back while the code fills them. Condition lists can be saved to, loaded from
' and deleted from SearchCustomConditions.dat, one ';'-separated line per search. StartSearch
' resets m_iFoundList, walks the scene's top-level elements and hands each to DoSearch, which
' recurses into assemblies and appends matches. The OK and Apply buttons then read that list.
Imports interop.ICApiIronCAD

Public Class dlgConfigUsingCustoms
    Private m_cIZSceneDoc As IZSceneDoc
    Private m_cShapeUtils As ShapeUtils
    ''' <summary>
    ''' IDs of the elements matched by the last StartSearch. It stays Nothing, not an empty array,
    ''' when nothing matched, so callers test for Nothing before Length.
    ''' </summary>
    Private m_iFoundList() As Integer
    ''' <summary>
    ''' Set while code assigns Text to the overlay combos, so their TextChanged handlers do not copy
    ''' that text back into the grid cell.
    ''' </summary>
    Private m_bDontUpdate As Boolean

    Public Sub New()
        setActiveLanguage()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must be set before OK or Apply is pressed, because StartSearch walks this document's
    ''' children without a null check.
    ''' </summary>
    Public WriteOnly Property ICSceneDoc() As IZSceneDoc
        Set(ByVal value As IZSceneDoc)
            m_cIZSceneDoc = value
        End Set
    End Property
    ''' <summary>
    ''' Receives the ShapeUtils whose CreateConfigUsingCustomData is called with the search results.
    ''' </summary>
    Public WriteOnly Property LorraRia() As ShapeUtils
        Set(ByVal value As ShapeUtils)
            m_cShapeUtils = value
        End Set
    End Property

    ''' <summary>
    ''' The title list and saved searches are loaded before the grid is built, and the overlay
    ''' combos start hidden until a cell is entered.
    ''' </summary>
    Private Sub dlgConfigUsingCustoms_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Initialize bottoms combos
        populateGridComboWithCustomNames(ComboCustomTitles)
        populateSearchCombo(ComboSavedSearch)

        'Initialize Grid
        initGridSearch()

        ComboCustomValues.Visible = False
        ComboCustomTitles.Visible = False
        ComboCondition.Visible = False
    End Sub
    Private Sub tsClearConditions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsClearConditions.Click
        ' Resets the grid to a single empty condition row and hides any overlay left over from the
        ' previous edit.
        initGridSearch()
        ComboCustomValues.Visible = False
        ComboCustomTitles.Visible = False
        ComboCondition.Visible = False
    End Sub
    Private Sub tsAddCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsAddCondition.Click
        ' New rows default to AND with Tag "0". DoSearch reads the Tag, not the displayed text, to
        ' choose between And and Or.
        GridSearch.Rows.Add(1)
        GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(0).Value = My.Resources.SN_AND
        GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(0).Tag = "0"
        GridSearch.ClearSelection()
    End Sub
    Private Sub tsRemoveCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsRemoveCondition.Click
        ' At least one row always remains. The former second row may become row 0, so its
        ' connector text is cleared and locked, and its Tag is reset to AND because DoSearch
        ' reads it.
        If GridSearch.Rows.Count > 1 Then
            GridSearch.Rows.Remove(GridSearch.CurrentRow)
            GridSearch.Rows(0).Cells(0).Value = ""
            GridSearch.Rows(0).Cells(0).Tag = "0"
            GridSearch.Rows(0).Cells(0).ReadOnly = True
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the saved line whose ID matches the selected item. The line reads
    ''' "ID;Name;" followed by a "tag;title;value;" group for each row.
    ''' </summary>
    Private Sub tsApplySettingSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsApplySettingSearch.Click
        ComboCustomValues.Visible = False
        ComboCustomTitles.Visible = False
        ComboCondition.Visible = False

        Dim cSettingInfo As SettingInfo
        cSettingInfo = ComboSavedSearch.SelectedItem
        Dim iId As Integer
        iId = cSettingInfo.ID
        If iId > 0 Then
            Dim strSettings As String
            strSettings = GetSearchSettings(iId)
            Dim separators() As Char = {";"}
            Dim SettingsTokens() As String
            ' For example, " 5;Mat;0;Material;Steel;1;Color;Red;" splits into nine tokens, and the
            ' last one is empty because of the trailing ';'.
            SettingsTokens = strSettings.Split(separators, StringSplitOptions.None)
            Try
                GridSearch.Rows.Clear()
                Dim i As Integer
                ' The groups start at token 2. Stopping at Length-2 keeps i+2 inside the array: in
                ' the nine-token example i takes 2 and 5, which gives Material/Steel with tag 0
                ' and Color/Red with tag 1.
                For i = 2 To SettingsTokens.Length - 2 Step 3
                    GridSearch.Rows.Add(1)
                    GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(0).Tag = Val(SettingsTokens(i))
                    GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(1).Value = SettingsTokens(i + 1)
                    GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(2).Value = SettingsTokens(i + 2)
                    ' Row 0 keeps a blank connector. Later rows show the ComboCondition item whose
                    ' index equals the saved tag, which is the same index
                    ' ComboCondition_SelectedIndexChanged stored as the Tag.
                    If GridSearch.Rows.Count - 1 > 0 Then
                        GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(0).Value = ComboCondition.Items(CInt(Val(SettingsTokens(i))))
                    End If
                Next
            Catch ex As Exception

            End Try
            ComboCustomValues.Visible = False
            ComboCustomTitles.Visible = False
            ComboCondition.Visible = False
            GridSearch.Refresh()
        End If
    End Sub
    Private Sub tsSaveSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSaveSearch.Click
        ' Every row needs a title before saving. The first row with none gets focus and a status
        ' message.
        Dim i As Integer
        For i = 0 To GridSearch.Rows.Count - 1 Step 1
            If GridSearch.Rows(i).Cells(1).Value Is Nothing Then
                GridSearch.CurrentCell = GridSearch.Rows(i).Cells(1)
                StatusLabel.Text = My.Resources.SN_EMPTYFIELD
                Return
            End If
        Next
        Dim dlg As New dlgSettingName
        Dim strDefSetting As String
        ' The suggested name is the first row's title, followed by its value when that value is
        ' non-empty.
        strDefSetting = GridSearch.Rows(0).Cells(1).Value
        If GridSearch.Rows(0).Cells(2).Value <> "" Then strDefSetting = strDefSetting & " " & GridSearch.Rows(0).Cells(2).Value
        dlg.txtSettingName.Text = strDefSetting
        If (dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Dim strSettingName As String
            strSettingName = dlg.txtSettingName.Text.Trim
            If strSettingName <> "" Then
                ' The combo is reloaded only when the line was written, so it then lists the new
                ' entry with its new ID.
                If SaveSearchSettings(strSettingName) Then
                    populateSearchCombo(ComboSavedSearch)
                End If
            End If
        End If
    End Sub
    Private Sub tsDeleteSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsDeleteSearch.Click
        Dim cSettingInfo As SettingInfo
        cSettingInfo = ComboSavedSearch.SelectedItem
        Dim iId As Integer
        iId = cSettingInfo.ID
        ' Only positive IDs are deleted. Afterwards no saved search is selected, so Apply and
        ' Delete are disabled again.
        If iId > 0 Then
            If DeleteSearchSettings(iId) Then
                populateSearchCombo(ComboSavedSearch)
                tsApplySettingSearch.Enabled = False
                tsDeleteSearch.Enabled = False
            End If
        End If
    End Sub
    Private Sub ComboSavedSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSavedSearch.SelectedIndexChanged
        Dim cSettingInfo As SettingInfo
        cSettingInfo = ComboSavedSearch.SelectedItem
        Dim iId As Integer
        iId = cSettingInfo.ID
        ' An ID of 0 or less enables neither action. A valid selection also copies its name into
        ' the configuration-name box.
        If iId > 0 Then
            tsApplySettingSearch.Enabled = True
            tsDeleteSearch.Enabled = True
            txtConfigName.Text = ComboSavedSearch.SelectedItem.ToString
        Else
            tsApplySettingSearch.Enabled = False
            tsDeleteSearch.Enabled = False
        End If
    End Sub
    Private Sub ComboCondition_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCondition.SelectedIndexChanged
        ' The selected index is stored as the cell Tag, and DoSearch treats 0 as AND and any other
        ' index as OR.
        GridSearch.CurrentCell.Value = ComboCondition.SelectedItem.ToString
        GridSearch.CurrentCell.Tag = ComboCondition.SelectedIndex.ToString
    End Sub
    Private Sub ComboCustomValues_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomValues.TextChanged
        If m_bDontUpdate = True Then Return
        ' Copies typed or picked values into column 2 of the current row, unless CellEnter is
        ' filling the combo.
        GridSearch.Rows.Item(GridSearch.CurrentRow.Index).Cells(2).Value = ComboCustomValues.Text
    End Sub
    Private Sub ComboCustomTitles_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged
        If m_bDontUpdate = True Then Return
        ' The "new custom" entry is a command, not a title, so it is never written into the grid.
        If ComboCustomTitles.Text = My.Resources.SN_NEWCUSTOM Then
            Return
        Else
            GridSearch.Rows.Item(GridSearch.CurrentRow.Index).Cells(1).Value = ComboCustomTitles.Text
            Return
        End If
    End Sub
    Private Sub ComboCustomTitles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.SelectedIndexChanged
        ' Opens the custom-titles editor, then reloads the title list so new titles appear.
        ' m_bDontUpdate keeps the reload and the text reset from writing into the grid, and the
        ' cell is cleared before and after.
        If ComboCustomTitles.Text = My.Resources.SN_NEWCUSTOM Then
            m_bDontUpdate = True
            GridSearch.Rows.Item(GridSearch.CurrentRow.Index).Cells(1).Value = ""
            Dim dlgCustom As New dlgCustoms
            dlgCustom.Customs = "Titles"
            dlgCustom.ShowDialog()
            dlgCustom = Nothing
            populateGridComboWithCustomNames(ComboCustomTitles)
            ComboCustomTitles.Text = ""
            GridSearch.Rows.Item(GridSearch.CurrentRow.Index).Cells(1).Value = ""
            m_bDontUpdate = False
        Else
            ' When no configuration name has been typed yet, the first row's title is used as a
            ' default.
            If txtConfigName.Text = "" Then txtConfigName.Text = GridSearch.Rows.Item(0).Cells(1).Value
        End If
    End Sub
    Private Sub ComboCustomTitles_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.LostFocus
        If txtConfigName.Text = "" Then txtConfigName.Text = GridSearch.Rows.Item(0).Cells(1).Value
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cIproLic As New IPROMain.IPROLic
        cIproLic.showInformations(getAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cIproLic = Nothing
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        StatusLabel.Text = ""
        ' StartSearch writes any validation or not-found message to StatusLabel. This handler only
        ' acts when at least one element matched.
        StartSearch()
        If Not m_iFoundList Is Nothing Then
            If m_iFoundList.Length > 0 Then
                If txtConfigName.Text <> "" Then
                    ' OK creates the configuration and closes. Apply does the same work but leaves
                    ' the dialog open for another search.
                    m_cShapeUtils.CreateConfigUsingCustomData(m_cIZSceneDoc, txtConfigName.Text, m_iFoundList)
                    Close()
                Else
                    StatusLabel.Text = My.Resources.SN_CONFIG_NAME_EMPTY
                    txtConfigName.Focus()
                End If
            End If
        End If
    End Sub
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        StatusLabel.Text = ""
        StartSearch()
        If Not m_iFoundList Is Nothing Then
            If m_iFoundList.Length > 0 Then
                If txtConfigName.Text <> "" Then
                    ' Same steps as OK except for the Close, so several configurations can be made
                    ' from one session.
                    m_cShapeUtils.CreateConfigUsingCustomData(m_cIZSceneDoc, txtConfigName.Text, m_iFoundList)
                Else
                    StatusLabel.Text = My.Resources.SN_CONFIG_NAME_EMPTY
                    txtConfigName.Focus()
                End If
            End If
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Column 0 holds the connector, column 1 the custom-property title and column 2 the value.
    ''' Errors while setting up the grid are swallowed.
    ''' </summary>
    Private Sub initGridSearch()
        Try
            With GridSearch
                .ColumnCount = 3
                .ColumnHeadersVisible = True
                .RowHeadersWidth = 22
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                .RowHeadersVisible = True
                .AllowUserToOrderColumns = False
                .AllowUserToResizeColumns = False
                .AllowUserToResizeRows = False
                ' Rows are added only through the toolbar, so the grid never offers an empty
                ' new-row line.
                .AllowUserToAddRows = False
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                ' EditOnEnter fires CellEnter as soon as a cell is reached, and that is where the
                ' overlay combos are positioned.
                .EditMode = DataGridViewEditMode.EditOnEnter
                .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
                .Rows.Clear()
                .Rows.Add(1)
                .Columns(0).Width = 48
                .Columns(0).Name = ""
                .Columns(1).Name = My.Resources.SN_NAME
                .Columns(2).Name = My.Resources.SN_VALUE
                ' The first condition has no preceding condition to join with, so its connector
                ' cell cannot be edited.
                .Rows(0).Cells(0).ReadOnly = True
                .ClearSelection()
                .Refresh()
            End With
        Catch ex As Exception

        End Try


    End Sub
    Private Sub GridSearch_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridSearch.Leave
        GridSearch.ClearSelection()
    End Sub
    ''' <summary>
    ''' Lays the matching combo box exactly over the entered cell by adding the cell's display
    ''' rectangle to the grid's own position on the form.
    ''' </summary>
    Private Sub GridSearch_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridSearch.CellEnter
        Dim rectCell As Drawing.Rectangle
        Try
            rectCell = GridSearch.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            ' A connector cell on any row below the first gets the AND/OR combo, preselected from
            ' the cell text or else index 0.
            If (e.RowIndex > 0 And e.ColumnIndex = 0) Then
                ComboCondition.BringToFront()
                ComboCondition.Left = GridSearch.Left + rectCell.Left
                ComboCondition.Top = GridSearch.Top + rectCell.Top
                ComboCondition.Width = rectCell.Width
                If Not GridSearch.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
                    ComboCondition.SelectedItem = GridSearch.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
                Else
                    ComboCondition.SelectedIndex = 0
                End If
                ' The drop-down opens wider than the cell. A 48-pixel connector column gives a
                ' 72-pixel list.
                ComboCondition.DropDownWidth = ComboCondition.Width * 1.5
                ComboCondition.Visible = True
                ComboCustomValues.Visible = False
                ComboCustomTitles.Visible = False
            ElseIf (e.RowIndex = 0 And e.ColumnIndex = 0) Then
                GridSearch.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
                GridSearch.EndEdit()
                Dim arg As DataGridViewCellEventArgs
                arg = New DataGridViewCellEventArgs(1, 0)
                GridSearch_CellEnter(GridSearch, arg)
            Else
                If (e.RowIndex > 0) Then
                    ' A Nothing value also compares equal to "" here, so a row with no connector
                    ' text gets AND and Tag "0" as soon as its other cells are entered.
                    If GridSearch.Rows(e.RowIndex).Cells(0).Value = "" Then
                        GridSearch.Rows(e.RowIndex).Cells(0).Value = My.Resources.SN_AND
                        GridSearch.Rows(e.RowIndex).Cells(0).Tag = "0"
                    End If
                End If
                If e.ColumnIndex = 1 Then
                    ' Guarded so that assigning Text below does not trigger
                    ' ComboCustomTitles_TextChanged to write the same value back.
                    m_bDontUpdate = True
                    ComboCustomTitles.BringToFront()
                    ComboCustomTitles.Left = GridSearch.Left + rectCell.Left
                    ComboCustomTitles.Top = GridSearch.Top + rectCell.Top
                    ComboCustomTitles.Width = rectCell.Width
                    If Not GridSearch.Rows(e.RowIndex).Cells(1).Value Is Nothing Then
                        ComboCustomTitles.Text = GridSearch.Rows(e.RowIndex).Cells(1).Value
                    Else
                        ComboCustomTitles.Text = ""
                    End If
                    ComboCustomTitles.DropDownWidth = ComboCustomTitles.Width * 1.5
                    ComboCustomTitles.Visible = True
                    ComboCustomValues.Visible = False
                    ComboCondition.Visible = False
                    m_bDontUpdate = False
                ElseIf e.ColumnIndex = 2 Then
                    m_bDontUpdate = True
                    Dim strTitle As String
                    ' Value suggestions depend on the row's title: they are read from the Customs
                    ' file named after the title in column 1.
                    strTitle = GridSearch.Rows(e.RowIndex).Cells(e.ColumnIndex - 1).Value
                    populateComboItems(strTitle, ComboCustomValues)
                    ComboCustomValues.BringToFront()
                    ComboCustomValues.Left = GridSearch.Left + rectCell.Left
                    ComboCustomValues.Top = GridSearch.Top + rectCell.Top
                    ComboCustomValues.Width = rectCell.Width
                    If Not GridSearch.Rows(e.RowIndex).Cells(2).Value Is Nothing Then
                        ComboCustomValues.Text = GridSearch.Rows(e.RowIndex).Cells(2).Value
                    Else
                        ComboCustomValues.Text = ""
                    End If
                    ComboCustomValues.DropDownWidth = ComboCustomValues.Width * 1.5
                    ComboCustomValues.Visible = True
                    ComboCustomTitles.Visible = False
                    ComboCondition.Visible = False
                    m_bDontUpdate = False
                End If
            End If
        Catch ex As Exception
            ComboCustomValues.Visible = False
            ComboCustomTitles.Visible = False
            ComboCondition.Visible = False
        End Try

    End Sub
    Private Sub GridSearch_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridSearch.CellEndEdit
    End Sub
    ''' <summary>
    ''' The overlays were placed from the old cell rectangles, so any resize hides them until a cell
    ''' is entered again.
    ''' </summary>
    Private Sub GridSearch_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridSearch.Resize
        ComboCustomValues.Visible = False
        ComboCustomTitles.Visible = False
        ComboCondition.Visible = False
    End Sub

    ''' <summary>
    ''' The first item is always the "new custom" command. Each non-'#' line of Titles.dat adds the
    ''' trimmed text before its first tab.
    ''' </summary>
    Private Function populateGridComboWithCustomNames(ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        cCombo.Items.Add(My.Resources.SN_NEWCUSTOM)
        Dim strFileName As String
        strFileName = getPrefsFolder() & "\Customs\Titles.dat"
        ' The function returns True only after a full read. A missing file or a read error leaves
        ' the Boolean default, False.
        If My.Computer.FileSystem.FileExists(strFileName) Then
            Dim reader As System.IO.StreamReader = Nothing
            Try
                reader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
                Dim strInputLine As String
                Dim Separators() As Char = {vbTab}
                Do
                    strInputLine = reader.ReadLine
                    If Not strInputLine Is Nothing Then
                        If Not strInputLine.StartsWith("#") Then
                            Dim Tokens() As String = strInputLine.Split(Separators, StringSplitOptions.None)
                            cCombo.Items.Add(Tokens(0).Trim)
                        End If
                    End If
                Loop Until strInputLine Is Nothing
                reader.Close()
                Return True
            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If reader IsNot Nothing Then reader.Close()
            End Try
        End If
    End Function
    ''' <summary>
    ''' Each non-comment line of the title's .dat file becomes one trimmed item. The list and text
    ''' are cleared first, so a missing file leaves an empty combo.
    ''' </summary>
    Private Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As ComboBox)
        Dim strFileName As String
        strFileName = getPrefsFolder() & "\Customs\" & strTitle & ".dat"
        cCombo.Items.Clear()
        cCombo.Text = ""
        If My.Computer.FileSystem.FileExists(strFileName) Then
            Try
                Dim reader As System.IO.StreamReader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
                Dim strInputLine As String
                Do
                    strInputLine = reader.ReadLine
                    If Not strInputLine Is Nothing Then
                        If Not strInputLine.StartsWith("#") Then
                            cCombo.Items.Add(strInputLine.Trim)
                        End If
                    End If
                Loop Until strInputLine Is Nothing
                ' Read errors are ignored here, and whatever items were added before the failure
                ' remain in the list.
                reader.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Each non-'#' line becomes a SettingInfo from token 1 (name) and the Val of token 0 (ID).
    ''' Items stay in file order, and SaveSearchSettings relies on that order.
    ''' </summary>
    Private Function populateSearchCombo(ByVal cCombo As ToolStripComboBox) As Boolean
        cCombo.Items.Clear()
        Dim strFileName As String
        strFileName = getPrefsFolder() & "\SearchCustomConditions.dat"
        If My.Computer.FileSystem.FileExists(strFileName) Then
            Dim reader As System.IO.StreamReader = Nothing
            Try
                reader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
                Dim strInputLine As String
                Dim Separators() As Char = ";"
                Do
                    strInputLine = reader.ReadLine
                    If Not strInputLine Is Nothing Then
                        If Not strInputLine.StartsWith("#") Then
                            Dim Tokens() As String = strInputLine.Split(Separators, StringSplitOptions.None)
                            ' A line with no ';' has no token 1, so it raises an exception. The
                            ' message box reports it, and the combo keeps only the lines read
                            ' before it.
                            cCombo.Items.Add(New SettingInfo(Tokens(1), CInt(Val(Tokens(0)))))
                        End If
                    End If
                Loop Until strInputLine Is Nothing
                reader.Close()
            Catch ex As Exception
                If Not reader Is Nothing Then reader.Close()
                Windows.Forms.MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function
    Private Function SaveSearchSettings(ByVal strName As String) As Boolean
        Dim strFileName As String
        strFileName = getPrefsFolder() & "\SearchCustomConditions.dat"
        Dim writer As System.IO.StreamWriter
        writer = Nothing
        Dim blnAppend As Boolean
        ' The file is created when absent and appended to otherwise, so each saved search adds
        ' exactly one line.
        If My.Computer.FileSystem.FileExists(strFileName) Then
            blnAppend = True
        Else
            blnAppend = False
        End If
        Try
            writer = New System.IO.StreamWriter(strFileName, blnAppend, System.Text.Encoding.Default)
            Dim iID As Integer
            ' The new ID is the ID of the last listed search plus one. If the last line has ID 4
            ' the new line gets 5, and an empty combo starts at 1.
            If ComboSavedSearch.Items.Count > 0 Then
                Dim cSetInfo As SettingInfo
                cSetInfo = ComboSavedSearch.Items.Item(ComboSavedSearch.Items.Count - 1)
                iID = cSetInfo.ID
                iID = iID + 1
            Else
                iID = 1
            End If
            Dim strToWrite As String
            strToWrite = ""
            ' Str puts a leading space before positive numbers (" 5"). The readers use Val, which
            ' skips that space.
            strToWrite = Str(iID) & ";" & strName & ";"
            Dim i As Integer
            For i = 0 To GridSearch.Rows.Count - 1 Step 1
                ' Each row adds "tag;title;value;". A two-row grid of Material/Steel and OR
                ' Color/Red becomes " 5;Name;0;Material;Steel;1;Color;Red;", the layout
                ' tsApplySettingSearch parses.
                strToWrite = strToWrite & Val(GridSearch.Rows(i).Cells(0).Tag) & ";" & GridSearch.Rows(i).Cells(1).Value & ";" & GridSearch.Rows(i).Cells(2).Value & ";"
            Next
            writer.WriteLine(strToWrite)
            writer.Flush()
            writer.Close()
            Return True
        Catch ex As Exception
            SaveSearchSettings = False
            If Not writer Is Nothing Then writer.Close()
            Windows.Forms.MessageBox.Show(ex.ToString, "LorraRia - WritingSetting", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites the file without the lines whose ID equals iID. Comment lines are kept because Val
    ''' of a '#' line is 0 and callers pass only positive IDs.
    ''' </summary>
    Private Function DeleteSearchSettings(ByVal iID As Integer) As Boolean
        Dim strFileName As String
        strFileName = getPrefsFolder() & "\SearchCustomConditions.dat"
        Dim strFileNameOut As String
        strFileNameOut = getPrefsFolder() & "\SearchCustomConditions.new"
        Dim strFileNameBak As String
        strFileNameBak = getPrefsFolder() & "\SearchCustomConditions.bak"
        ' Leftover .new and .bak files are removed first, because RenameFile throws when the
        ' target name already exists.
        If My.Computer.FileSystem.FileExists(strFileNameOut) Then
            My.Computer.FileSystem.DeleteFile(strFileNameOut)
        End If
        If My.Computer.FileSystem.FileExists(strFileNameBak) Then
            My.Computer.FileSystem.DeleteFile(strFileNameBak)
        End If
        Dim writer As New System.IO.StreamWriter(strFileNameOut, False, System.Text.Encoding.Default)
        Dim reader As System.IO.StreamReader = Nothing
        Try
            reader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
            Dim strInputLine As String
            Dim Separators() As Char = {";"}
            Do
                strInputLine = reader.ReadLine
                If Not strInputLine Is Nothing Then
                    Dim Tokens() As String = strInputLine.Split(Separators, StringSplitOptions.None)
                    If Not (Val(Tokens(0)) = iID) Then
                        writer.WriteLine(strInputLine)
                    End If
                End If
            Loop Until strInputLine Is Nothing
            reader.Close()
            writer.Close()
            ' The old file is kept as .bak before the filtered copy takes the .dat name. Both
            ' streams are closed first, so the files can be renamed.
            My.Computer.FileSystem.RenameFile(strFileName, "SearchCustomConditions.bak")
            My.Computer.FileSystem.RenameFile(strFileNameOut, "SearchCustomConditions.dat")
            Return True
        Catch ex As Exception
            If Not reader Is Nothing Then reader.Close()
            writer.Close()
            Windows.Forms.MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            DeleteSearchSettings = False
        End Try
    End Function
    ''' <summary>
    ''' Returns the first non-comment line whose leading ID equals iID, or "" when there is no file
    ''' or no match.
    ''' </summary>
    Private Function GetSearchSettings(ByVal iID As Integer) As String
        Dim strSearch As String
        strSearch = ""
        Dim strFileName As String
        strFileName = getPrefsFolder() & "\SearchCustomConditions.dat"
        If My.Computer.FileSystem.FileExists(strFileName) Then
            Try
                Dim reader As System.IO.StreamReader
                reader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
                Dim strInputLine As String
                Dim Separators() As Char = ";"
                Do
                    strInputLine = reader.ReadLine
                    If Not strInputLine Is Nothing Then
                        If Not strInputLine.StartsWith("#") Then
                            Dim Tokens() As String = strInputLine.Split(Separators, StringSplitOptions.None)
                            If Val(Tokens(0)) = iID Then
                                strSearch = strInputLine
                                Exit Do
                            End If
                        End If
                    End If
                Loop Until strInputLine Is Nothing
                reader.Close()
            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Return strSearch
    End Function

    ''' <summary>
    ''' Every row needs a title before searching. The list is reset first, so a failed validation
    ''' also leaves m_iFoundList as Nothing and OK/Apply do nothing.
    ''' </summary>
    Private Sub StartSearch()
        m_iFoundList = Nothing
        ' EndEdit commits any value still being typed in a grid cell before the rows are read.
        GridSearch.EndEdit()
        Dim iz As IZElement
        Dim i As Integer
        For i = 0 To GridSearch.Rows.Count - 1 Step 1
            If GridSearch.Rows(i).Cells(1).Value Is Nothing Then
                StatusLabel.Text = My.Resources.SN_EMPTYFIELD
                Return
            End If
        Next
        StatusLabel.Text = ""
        ' Only top-level scene elements are visited here. DoSearch goes down into assemblies
        ' itself.
        iz = m_cIZSceneDoc.GetFirstChild
        Do Until iz Is Nothing
            DoSearch(iz)
            iz = m_cIZSceneDoc.GetNextChild
        Loop
        If m_iFoundList Is Nothing Then
            StatusLabel.Text = My.Resources.SN_ELEMENTSNOTFOUND
        Else
            StatusLabel.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Tests one element against the grid conditions and appends its Id when they hold, then
    ''' recurses into its children if it is an assembly.
    ''' </summary>
    Private Sub DoSearch(ByVal cIZelem As IZElement)
        If cIZelem Is Nothing Then Return
        Dim iz As IZElement

        Dim ciSE As IZSceneElement
        Dim elementFound As Boolean
        Dim cisp As IZSheetMetalPart
        Dim cip As IZPart
        Dim cia As IZAssembly

        ' Assemblies, parts, facet parts and folded sheet-metal parts are tested. Unfolded
        ' sheet-metal parts and other element types are not matched, but assemblies are still
        ' searched below whether or not they matched.
        If (cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
            cia = cIZelem
            elementFound = True
        ElseIf (cIZelem.Type = eZElementType.Z_ELEMENT_PART) Then
            cip = cIZelem
            elementFound = True
        ElseIf (cIZelem.Type = eZElementType.Z_ELEMENT_FACET_PART) Then
            cip = cIZelem
            elementFound = True
        ElseIf (cIZelem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART) Then
            cisp = cIZelem
            If cisp.IsFolded = False Then
                elementFound = False
            Else
                cip = cIZelem
                elementFound = True
            End If
        Else
            elementFound = False
        End If
        If elementFound = True Then
            Dim blnCorrectQuery As Boolean
            blnCorrectQuery = True
            Dim i As Integer
            'loop into the search matrix
            For i = 0 To GridSearch.Rows.Count - 1 Step 1
                ' Starting from True, row 0 with Tag 0 reduces to its own result. A nonzero Tag on
                ' row 0 would make True Or anything, which is why row 0's Tag is kept at "0".
                If Val(GridSearch.Rows(i).Cells(0).Tag) = 0 Then
                    blnCorrectQuery = blnCorrectQuery And verifyCustomDataCriterion(cIZelem, i)
                Else
                    blnCorrectQuery = blnCorrectQuery Or verifyCustomDataCriterion(cIZelem, i)
                End If
            Next
            If (blnCorrectQuery = True) Then
                ciSE = cIZelem
                'save the element in the array  
                If (m_iFoundList Is Nothing) Then
                    ReDim Preserve m_iFoundList(0)
                    m_iFoundList(0) = cIZelem.Id
                Else
                    ' The array grows by one per match. With Length 2, ReDim Preserve to upper
                    ' bound 2 gives Length 3, and the Id is stored at index 2.
                    ReDim Preserve m_iFoundList(m_iFoundList.Length)
                    m_iFoundList(m_iFoundList.Length - 1) = cIZelem.Id
                End If
            End If
        End If

        ' Children are visited through the assembly's own GetFirstChild/GetNextChild, and each
        ' child goes through the same test and recursion.
        If (cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
            iz = cIZelem.GetFirstChild
            Do Until iz Is Nothing
                DoSearch(iz)
                iz = cIZelem.GetNextChild
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Returns True when any custom property of the element matches the row. The match is
    ''' case-insensitive, and the row text only needs to be a prefix of the property: title "mat"
    ''' matches "Material".
    ''' </summary>
    Private Function verifyCustomDataCriterion(ByVal cIZelm As IZElement, ByVal iRow As Integer) As Boolean
        verifyCustomDataCriterion = False
        Dim strTitle As String
        strTitle = GridSearch.Rows(iRow).Cells(1).Value
        Dim strValue As String
        strValue = GridSearch.Rows(iRow).Cells(2).Value
        Dim cICpmg As IZCustomPropMgr
        ' When no property manager is returned, the function stays False, so the element fails
        ' this row.
        cICpmg = cIZelm.Custom(True)
        If Not cICpmg Is Nothing Then
            Dim j As Integer
            For j = 0 To cICpmg.Count - 1 Step 1
                Dim strCurrentTitle As String
                strCurrentTitle = ""
                Dim strCurrentValue As String
                strCurrentValue = ""
                cICpmg.GetAt(j, strCurrentTitle, strCurrentValue)
                strTitle = strTitle.ToLower
                strCurrentTitle = strCurrentTitle.ToLower
                If strCurrentTitle.StartsWith(strTitle) Then
                    ' An empty value cell (Nothing compares equal to "" in VB) or "*" accepts any
                    ' value under a matching title.
                    If strValue <> "" Then
                        If strValue = "*" Then
                            verifyCustomDataCriterion = True
                            Exit For
                        End If
                        strValue = strValue.ToLower
                        strCurrentValue = strCurrentValue.ToLower
                        ' A value is also a prefix match: "st" matches "Steel" but not "Cast". The
                        ' first property that matches ends the loop.
                        If strCurrentValue.StartsWith(strValue) Then
                            verifyCustomDataCriterion = True
                            Exit For
                        End If
                    Else
                        verifyCustomDataCriterion = True
                        Exit For
                    End If
                End If
            Next
        End If
    End Function
End Class
