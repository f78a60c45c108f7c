''' <summary>
''' Edits, for one scene element, which of its fields take their values from Excel cells, and stores
''' that mapping on the element. On load, the form restores its saved window position and builds a
''' five-column grid. It fills the first column with part number, description and every element
''' parameter that has no expression, then overlays any folder, file, sheet and cell values already
''' stored. Apply and OK write the grid back into the attribute set named
''' IPROActivePart_DrivedFields, and add or remove the IPROActivePart.EDOExcelParams extension
''' object to match. The IZElement property must be set before the form loads, because the grid
''' routines read the element it holds.
''' </summary>
Public Class dlgSetExcelParams
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    Private m_cIZElement As interop.ICApiIronCAD.IZElement

    Sub New()
        setActiveLanguage()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Write-only entry point; the setter also caches the element's Application, which the license
    ''' dialog in btnInfo_Click needs.
    ''' </summary>
    WriteOnly Property IZElement() As interop.ICApiIronCAD.IZElement
        Set(ByVal value As interop.ICApiIronCAD.IZElement)
            m_cIZElement = value
            m_cIZBaseApp = m_cIZElement.Application
        End Set
    End Property

    ''' <summary>
    ''' Skipped when no cell is current; otherwise the columns are rescaled to the new width, which
    ''' also hides the floating file button whose position would no longer match its cell.
    ''' </summary>
    Private Sub dlgSetExcelParams_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If GridExcelFields.CurrentCell Is Nothing Then Exit Sub
        ResizeExcelGridColumns()
    End Sub

    Private Sub dlgSetExcelParams_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each stored value is read back through Val, and the current designer value is passed as
        ' the default, so a first run with nothing saved keeps the designer layout.
        Me.Top = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Height", Me.Height))

        ' Pulls back a saved position that lies beyond the combined monitor area; for example, a
        ' saved Left of 5000 on a virtual screen ending at 3840 moves the form to half the primary
        ' screen width.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If

        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        ' The virtual screen origin can be negative when a monitor sits left of or above the
        ' primary one, so the form is clamped to that origin rather than to zero.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If

        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            ' The top edge is pushed to Y.
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        txtSearchFolders.Text = GetExcelSearchFolders()
        ' Order matters: the grid columns must exist before rows are added, and the rows must
        ' exist before stored mappings are matched onto them.
        initExcelDataGrid()
        AddFieldsToGridExcel()
        LoadFieldDrivedByExcel()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' Apply persists the search folders and field mappings but leaves the form open and does
        ' not save its geometry.
        SetExcelSearchFolders(txtSearchFolders.Text)
        SaveFieldDrivedByExcel()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        SetExcelSearchFolders(txtSearchFolders.Text)
        SaveFieldDrivedByExcel()
        ' Only OK saves the window geometry, so moving the form and then cancelling keeps the
        ' previously stored position.
        SaveSettings()
        Close()
    End Sub

    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        Dim cLic = New IPROMain.IPROLic(m_cIZBaseApp)
        cLic.showInformations(GetAppFolder() & "\" & "IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cLic = Nothing
    End Sub

    Private Sub SaveSettings()
        ' Written under the same section and keys that the Load handler reads back.
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Top", Me.Top)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Left", Me.Left)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Width", Me.Width)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Height", Me.Height)
    End Sub

#Region "GestioneGrigliaExcel"
    ''' <summary>
    ''' Column 0 holds the field name and is read-only with a grey background; columns 1 to 4 take
    ''' folder, file, sheet and cell. Sorting is disabled so rows keep their positions, since rows 0
    ''' and 1 are identified by index when saving and loading.
    ''' </summary>
    Private Sub initExcelDataGrid()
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

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

            ResizeExcelGridColumns()
            .ClearSelection()
            .Refresh()
        End With

    End Sub

    ''' <summary>
    ''' Splits the grid width into eight parts and gives the folder column three and the file column
    ''' two; for example, a width of 800 gives 100, 300, 200, 100 and 100. The floating file button
    ''' is hidden because its position belongs to the old column layout.
    ''' </summary>
    Private Sub ResizeExcelGridColumns()
        btnSelectFile.Visible = False
        With GridExcelFields
            Dim w As Integer = .Width / 8
            .Columns(0).Width = w
            .Columns(1).Width = w * 3
            .Columns(2).Width = w * 2
            .Columns(3).Width = w
            .Columns(4).Width = w
        End With
    End Sub

    ''' <summary>
    ''' Rows 0 and 1 are always part number and description; SaveFieldDrivedByExcel and
    ''' LoadFieldDrivedByExcel rely on those two indices.
    ''' </summary>
    Private Sub AddFieldsToGridExcel()
        GridExcelFields.Rows.Add(2)
        GridExcelFields.Rows(0).Cells(0).Value = My.Resources.SN_PARTNUMBER
        GridExcelFields.Rows(1).Cells(0).Value = My.Resources.SN_DESCRIPTION

        Dim cIZSceneElement = DirectCast(m_cIZElement, interop.ICApiIronCAD.IZSceneElement)
        Dim cIZParameterMgr = cIZSceneElement.ParameterMgr

        Dim rCount = 2
        For i = 0 To cIZParameterMgr.Count - 1
            Dim cPar = cIZParameterMgr.GetParameter(i)
            Dim sE = cPar.Expression
            ' Only parameters with an empty expression are listed, so a parameter already driven
            ' by a formula cannot be mapped to Excel; each listed one gets its own row from row 2
            ' on.
            If sE = "" Then
                Dim sName = cPar.Name
                If rCount > GridExcelFields.Rows.Count - 1 Then GridExcelFields.Rows.Add(1)
                GridExcelFields.Rows(rCount).Cells(0).Value = sName
                rCount += 1
            End If
        Next
        GridExcelFields.ClearSelection()
    End Sub

    Private Sub SaveFieldDrivedByExcel()
        Dim cIZAttributeSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim sAlmeno1 As Boolean = False
        ' This first pass only asks whether any row has all four Excel cells filled; a partly
        ' filled row counts as not mapped.
        For i = 0 To GridExcelFields.Rows.Count - 1
            If GridExcelFields.Rows(i).Cells(1).Value <> "" And
                GridExcelFields.Rows(i).Cells(2).Value <> "" And
                GridExcelFields.Rows(i).Cells(3).Value <> "" And
                GridExcelFields.Rows(i).Cells(4).Value <> "" Then
                sAlmeno1 = True
                Exit For
            End If
        Next
        ' With no complete row, the stored attribute set and the extension object are both
        ' removed, so the element carries no mapping at all.
        If sAlmeno1 = False Then
            ' GetAttributeSet may throw when the set does not exist, so the exception is swallowed
            ' and the following null test decides what to do.
            Try
                cIZAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
            Catch ex As Exception
            End Try
            If cIZAttributeSet IsNot Nothing Then m_cIZElement.AttributeMgr.RemoveAttributeSet("IPROActivePart_DrivedFields")
            RemoveEDOToElm(m_cIZElement)
        Else
            Try
                cIZAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
            Catch ex As Exception
            End Try
            If cIZAttributeSet Is Nothing Then cIZAttributeSet = m_cIZElement.AttributeMgr.CreateAttributeSet("IPROActivePart_DrivedFields")
            If cIZAttributeSet IsNot Nothing Then
                Dim sCount = cIZAttributeSet.Count
                ' Existing entries are deleted from the last index down, so removing one does not
                ' shift the indices still to be visited; the set is then rebuilt entirely from the
                ' grid.
                For i = sCount To 1 Step -1
                    Debug.Print(cIZAttributeSet.Item(i).AttributeName)
                    cIZAttributeSet.Delete(cIZAttributeSet.Item(i).AttributeName)
                Next
            End If

            Dim cCount = 0
            For i = 0 To GridExcelFields.Rows.Count - 1
                If GridExcelFields.Rows(i).Cells(1).Value <> "" And
                    GridExcelFields.Rows(i).Cells(2).Value <> "" And
                    GridExcelFields.Rows(i).Cells(3).Value <> "" And
                    GridExcelFields.Rows(i).Cells(4).Value <> "" Then
                    ' Attribute names are numbered only over complete rows, so they stay
                    ' consecutive: if rows 0 and 3 are complete, they are saved as Field1 with
                    ' type PartNumber and Field2 with type Parameter.
                    cCount += 1
                    Dim sFieldType As String
                    If i = 0 Then
                        sFieldType = "PartNumber"
                    ElseIf i = 1 Then
                        sFieldType = "Description"
                    Else
                        sFieldType = "Parameter"
                    End If

                    ' Record layout is name|type|folder|file|sheet|cell; LoadFieldDrivedByExcel
                    ' splits it on the pipe and reads positions 0 to 5.
                    Dim sRecord = GridExcelFields.Rows(i).Cells(0).Value & "|"
                    sRecord = sRecord & sFieldType & "|"
                    sRecord = sRecord & GridExcelFields.Rows(i).Cells(1).Value & "|"
                    sRecord = sRecord & GridExcelFields.Rows(i).Cells(2).Value & "|"
                    sRecord = sRecord & GridExcelFields.Rows(i).Cells(3).Value & "|"
                    sRecord = sRecord & GridExcelFields.Rows(i).Cells(4).Value

                    cIZAttributeSet.Add("Field" & cCount, sRecord, False)
                End If
            Next
            ' The extension object is added on every save that has at least one complete mapping.
            AddEDOToElm(m_cIZElement)
        End If
        GridExcelFields.ClearSelection()
    End Sub

    Private Sub LoadFieldDrivedByExcel()
        Dim cIZAttributeSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim cIZAttribute As interop.ICApiIronCAD.IZAttribute = Nothing

        Try
            cIZAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception
        End Try

        Try
            If cIZAttributeSet IsNot Nothing Then
                Dim cDelimiters() As Char = {"|"c}
                ' Entries are fetched by the names Field1 to FieldN, which relies on the
                ' consecutive numbering written on save.
                For i = 0 To cIZAttributeSet.Count - 1
                    ' Each entry has its own handler, so a missing entry or a record with fewer
                    ' than six parts skips only that entry.
                    Try
                        cIZAttribute = cIZAttributeSet.Item("Field" & (i + 1))
                        Dim s() As String = cIZAttribute.AttributeValue.Split(cDelimiters, StringSplitOptions.None)
                        Dim n = -1
                        If s(1) = "PartNumber" Then
                            n = 0
                        ElseIf s(1) = "Description" Then
                            n = 1
                        Else
                            ' Parameter records are matched by name from row 2 on; if the
                            ' parameter no longer exists or now has an expression, n stays -1 and
                            ' the record is ignored.
                            For x = 2 To GridExcelFields.Rows.Count - 1
                                If GridExcelFields.Rows(x).Cells(0).Value = s(0) Then
                                    n = x : Exit For
                                End If
                            Next
                        End If
                        If n >= 0 Then
                            GridExcelFields.Rows(n).Cells(1).Value = s(2)
                            GridExcelFields.Rows(n).Cells(2).Value = s(3)
                            GridExcelFields.Rows(n).Cells(3).Value = s(4)
                            GridExcelFields.Rows(n).Cells(4).Value = s(5)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub GridExcelFields_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles GridExcelFields.CellEnter
        btnSelectFile.Visible = False
        ' For folder or file cells, a browse button is laid over the right edge of the cell in
        ' form coordinates, and its Tag remembers the row it belongs to.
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
        ' An empty result leaves the row unchanged; otherwise the chosen path is split so the
        ' folder goes to column 1 and the file name to column 2 of the row stored in the button's
        ' Tag.
        Dim sFile = SelectFileExcelToImport()
        If sFile <> "" Then
            Dim s1 = System.IO.Path.GetDirectoryName(sFile)
            Dim s2 = System.IO.Path.GetFileName(sFile)
            Dim cR = Val(btnSelectFile.Tag)
            GridExcelFields.Rows(cR).Cells(1).Value = s1
            GridExcelFields.Rows(cR).Cells(2).Value = s2
        End If
    End Sub

    Private Function AddEDOToElm(ByVal cElm As interop.ICApiIronCAD.IZElement) As Boolean
        '
        ' aggiunge la EDO che definisce l'elmento come come un componente ActivePart
        '
        Try
            ' Returns False instead of raising when the element cannot be cast or the call fails;
            ' SaveFieldDrivedByExcel does not check the result.
            Dim cElm1 = DirectCast(cElm, interop.ICApiIronCAD.IZExtensibility)
            cElm1.AddExtensionObject("IPROActivePart.EDOExcelParams", True)
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function RemoveEDOToElm(ByVal cElm As interop.ICApiIronCAD.IZElement) As Boolean
        '
        ' rimuove la EDO che definisce l'elmento come come un componente ActivePart
        '
        Try
            ' Same pattern as AddEDOToElm: any failure, including an object that was never
            ' attached, yields False rather than an exception.
            Dim cElm1 = DirectCast(cElm, interop.ICApiIronCAD.IZExtensibility)
            cElm1.RemoveExtensionObject("IPROActivePart.EDOExcelParams", True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
End Class
