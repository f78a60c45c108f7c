' Edits a table of values for a shape in a settings dialog, where each grid row can be applied to
' the shape and columns map to parameters or custom fields. The Shape property sets the shape, its
' element and the element's application, and the row double-click handler and column context menu
' both use the shape. KeyDown records the Ctrl flag and caret position in form fields, and
' KeyPress and KeyUp read them to start editing and to move between cells. MouseUp records the
' cell under the pointer, which ClickCell then compares with the active cell.
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports System.IO

Partial Public Class dlgSetData
    Inherits System.Windows.Forms.Form

    Public Sub New()

        ' Runs before InitializeComponent, so whatever it sets up is already in place when the
        ' designer-generated controls are built.
        setActiveLanguage()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Write-only. The element is derived from the shape and the application from the element, so
    ''' if the conversion returns Nothing, reading Application throws and the fields are only partly
    ''' set.
    ''' </summary>
    Public WriteOnly Property Shape() As Object
        Set(ByVal value As Object)
            m_objShape = value
            m_cIZElement = XformShapeToIZElement(m_objShape)
            m_cIZBaseApp = m_cIZElement.Application
        End Set
    End Property

    ''' <summary>
    ''' Runs on every close, whatever the close reason.
    ''' </summary>
    Private Sub dlgSetData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSettings()
    End Sub

    Private Sub dlgSetData_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Excel columns are only resized once that grid has a current cell, so a resize before any
        ' cell is current does nothing.
        If GridExcelFields.CurrentCell Is Nothing Then Exit Sub
        ResizeExcelGridColumns()
    End Sub

    Private Sub dlgSetData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each stored value is read as a string with the current value as default, and Val turns
        ' it into a number; text that is not numeric gives 0.
        Me.Top = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Height", Me.Height))
        ' Position is checked against the bounds of all screens together.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        ' A position past the right or bottom edge falls back to half the primary screen's size,
        ' for example Left 960 on a 1920-wide primary screen.
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        ' VirtualScreen.X and Y can be negative when a monitor lies left of or above the primary
        ' one, so negative positions on such monitors are kept.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        TabData.Tabs(0).Text = My.Resources.Resources.TAB_DATAPROACTIVE
        TabData.Tabs(1).Text = My.Resources.Resources.TAB_EXCELDRIVEDFIELDS

        ' A new empty UltraDataSource is bound before the grid is filled, and later handlers cast
        ' the grid's DataSource back to UltraDataSource.
        Dim oDataSource As UltraDataSource = Nothing
        oDataSource = New UltraDataSource
        ultraGridData.DataSource = oDataSource

        ' The material tree is filled before UpdateMaterialInfo runs, and the Excel grid is set up
        ' before the data grid is filled.
        populateTreeMaterial()
        UpdateMaterialInfo()
        txtSearchFolders.Text = GetExcelSearchFolders()

        initExcelDataGrid()
        PopulateDataGrid()
    End Sub

#Region "Grid"

    ''' <summary>
    ''' The flag is True only when this KeyDown is for the Ctrl key itself, and any other key clears
    ''' it. With Ctrl+C, the Ctrl press sets it and the C press clears it again.
    ''' </summary>
    Private Sub ultraGridData_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ultraGridData.KeyDown
        If e.Control Then
            If e.KeyValue = Keys.ControlKey Then
                m_bKeyControl = True
                Exit Sub
            End If
        End If

        Dim oCell As UltraGridCell
        oCell = ultraGridData.ActiveCell
        m_bKeyControl = False

        ' The caret position is taken before the key has moved the caret, so KeyUp can tell
        ' whether the caret was already at the start or end. It stays 0 when the cell is not being
        ' edited.
        m_iPos = 0
        If oCell IsNot Nothing Then
            If oCell.IsInEditMode Then
                m_iPos = oCell.SelStart
            End If
        End If
    End Sub

    Private Sub ultraGridData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ultraGridData.KeyPress
        ' Swallows the character while the flag from KeyDown is still set.
        If m_bKeyControl Then
            e.Handled = True
            Exit Sub
        End If

        Dim oCell As UltraGridCell
        oCell = ultraGridData.ActiveCell
        If oCell IsNot Nothing Then
            Dim iRow As Integer = oCell.Row.Index
            Dim iCol As Integer = oCell.Column.Index

            ' Typing on a cell that is not being edited appends the character to its value and
            ' starts editing, so typing begins input at once. AfterEnterEditMode then puts the
            ' caret after the new character.
            If Not oCell.IsInEditMode Then
                oCell.Value &= e.KeyChar
                ultraGridData.PerformAction(UltraGridAction.EnterEditMode)
            End If
        End If
    End Sub

    Private Sub ultraGridData_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ultraGridData.KeyUp
        Dim oCell As UltraGridCell
        oCell = ultraGridData.ActiveCell

        If oCell IsNot Nothing Then
            Dim iRow As Integer = oCell.Row.Index
            Dim iCol As Integer = oCell.Column.Index
            Dim iLen As Integer = oCell.Text.Length
            ' Left and Right leave the cell only when the caret was already at the start or end
            ' before the key. Up and Down always move. Example: with text "abc" and caret 2, Right
            ' moves the caret to 3, and a second Right moves to the next cell.
            Select Case e.KeyCode
                Case Keys.Left
                    If m_iPos = 0 Then
                        ' Each move leaves edit mode, moves and enters edit mode again, so the
                        ' target cell is editable at once and AfterEnterEditMode runs for it.
                        ultraGridData.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ultraGridData.PerformAction(UltraGridAction.PrevCell, False, False)
                        e.Handled = True
                        ultraGridData.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    End If
                Case Keys.Right
                    If iLen = m_iPos Then
                        ultraGridData.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ultraGridData.PerformAction(UltraGridAction.NextCell, False, False)
                        e.Handled = True
                        ultraGridData.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    End If
                Case Keys.Down
                    ultraGridData.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    ultraGridData.PerformAction(UltraGridAction.BelowCell, False, False)
                    e.Handled = True
                    ultraGridData.PerformAction(UltraGridAction.EnterEditMode, False, False)
                Case Keys.Up
                    ultraGridData.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    ultraGridData.PerformAction(UltraGridAction.AboveCell, False, False)
                    e.Handled = True
                    ultraGridData.PerformAction(UltraGridAction.EnterEditMode, False, False)
            End Select
        End If
    End Sub

    Private Sub ultraGridData_AfterEnterEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles ultraGridData.AfterEnterEditMode
        ' Clears any message set by CellDataError.
        tsLabelStatus.Text = ""

        Dim oCell As UltraGridCell
        oCell = ultraGridData.ActiveCell
        ' Places the caret after the last character with nothing selected, so typed input is added
        ' to the end.
        oCell.SelLength = 0

        If oCell.Text.Length > 0 Then
            oCell.SelStart = oCell.Text.Length
        End If

        UpdateDialogItemsByCell(oCell)
    End Sub

    Private Sub ultraGridData_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ultraGridData.MouseUp
        ' store the clicked cell *before* the click event processing begins
        Dim oElement As UIElement = ultraGridData.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))
        If oElement Is Nothing Then Exit Sub

        ' Nothing here means the pointer is not over a cell, so a column header or a row area is
        ' checked next.
        m_cPrevActiveCell = oElement.GetContext(GetType(UltraGridCell))
        If m_cPrevActiveCell Is Nothing Then
            Dim oCol As UltraGridColumn = oElement.GetContext(GetType(UltraGridColumn))
            If oCol IsNot Nothing Then
                ultraGridData.Selected.Columns.Clear()
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    MenuContextColumn.Tag = oCol
                    Dim oDS As UltraDataSource = ultraGridData.DataSource
                    Dim oBandCol As UltraDataColumn = oDS.Band.Columns(oCol.Key)
                    ' The column menu opens only for custom columns, or for parameter columns
                    ' whose key with backslashes removed names a parameter the shape lacks. For
                    ' example, key "\Width" is checked as "Width".
                    If oBandCol.Tag = "Parameter" Then
                        Dim sKey As String = oBandCol.Key.Replace("\", "")
                        If ParameterExist(m_objShape, sKey) = False Then
                            MenuContextColumn.Show(ultraGridData, New Point(e.X, e.Y))
                        End If
                    ElseIf oBandCol.Tag = "Custom" Then
                        MenuContextColumn.Show(ultraGridData, New Point(e.X, e.Y))
                    End If
                End If
            Else
                ' A row without a cell, such as its selector area, gets the row menu on
                ' right-click.
                Dim oRow As UltraGridRow = oElement.GetContext(GetType(UltraGridRow))
                If oRow IsNot Nothing Then
                    If e.Button = Windows.Forms.MouseButtons.Right Then
                        MenuContextRow.Tag = oRow
                        MenuContextRow.Show(ultraGridData, New Point(e.X, e.Y))
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ultraGridData_ClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ClickCellEventArgs) Handles ultraGridData.ClickCell
        Dim oCellClicked As UltraGridCell = ultraGridData.ActiveCell
        If oCellClicked Is Nothing Then Exit Sub

        ' Edit mode starts only when the clicked cell is the one recorded at MouseUp.
        If oCellClicked Is m_cPrevActiveCell Then
            Dim iRow As Integer = oCellClicked.Row.Index
            Dim iCol As Integer = oCellClicked.Column.Index
            ultraGridData.ActiveCell = ultraGridData.Rows(iRow).Cells(iCol)
            ultraGridData.PerformAction(UltraGridAction.EnterEditMode)
        End If
    End Sub

    Private Sub ultraGridData_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles ultraGridData.AfterSelectChange
        Dim oCell As UltraGridCell
        oCell = ultraGridData.ActiveCell
        UpdateDialogItemsByCell(oCell)
        ' Button states are also refreshed after every grid action in the handler below.
        UpdateButtonEnabledStates()
    End Sub

    Private Sub UltraGrid1_AfterPerformAction(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterUltraGridPerformActionEventArgs) Handles ultraGridData.AfterPerformAction
        UpdateButtonEnabledStates()
    End Sub

    Private Sub ultraGridData_DoubleClickHeader(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickHeaderEventArgs) Handles ultraGridData.DoubleClickHeader
        RenameColumn(e.Header.Column)
    End Sub

    Private Sub ultraGridData_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles ultraGridData.DoubleClickRow
        ' The element attribute is saved before the row's values are applied to the shape.
        SaveElementAttribute()

        Dim oDS As UltraDataSource = ultraGridData.DataSource
        UpdatePROActivePartByRow(m_objShape, m_cIZElement, oDS, e.Row.Index, True)

        ' Records that at least one row has been applied.
        m_bParamApplied = True
    End Sub

    Private Sub ultraGridData_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles ultraGridData.BeforeRowsDeleted
        ' Rows are deleted without the grid's built-in confirmation prompt.
        e.DisplayPromptMsg = False
    End Sub

    Private Sub ultraGridData_CellDataError(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles ultraGridData.CellDataError
        ' A rejected value stays in the cell and the cell stays in edit mode. The grid raises no
        ' error of its own, and the message in the status bar is cleared the next time a cell
        ' enters edit mode.
        e.RaiseErrorEvent = False
        e.RestoreOriginalValue = False
        e.StayInEditMode = True
        tsLabelStatus.Text = My.Resources.Resources.SN_WRONGVALUE
    End Sub

    Private Sub ultraGridData_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles ultraGridData.Error
        If e.MultiCellOperationErrorInfo IsNot Nothing Then
            ' Handles only a paste that failed with an InvalidOperationException. The grid is
            ' given more rows, and the paste is retried with a rebuilt clipboard.
            If e.MultiCellOperationErrorInfo.Operation = UltraWinGrid.MultiCellOperation.Paste Then
                Dim exInvalid As InvalidOperationException = e.MultiCellOperationErrorInfo.Exception
                If exInvalid IsNot Nothing Then
                    Dim ulTmpG As UltraGrid = sender
                    Try
                        If ulTmpG.Selected.Cells.Count <> 0 Then
                            Dim iStart As Integer = ulTmpG.Selected.Cells(0).Row.Index
                            Dim iEnd As Integer = ulTmpG.Selected.Cells(ulTmpG.Selected.Cells.Count - 1).Row.Index
                            Dim iTotal As Integer = ulTmpG.Rows.Count
                            ' Puts the selected rows in top-to-bottom order whichever way the
                            ' selection was made.
                            If iStart > iEnd Then
                                iStart = ulTmpG.Selected.Cells(ulTmpG.Selected.Cells.Count - 1).Row.Index
                                iEnd = ulTmpG.Selected.Cells(0).Row.Index
                            End If

                            Dim sClip As String = Clipboard.GetText
                            ' The clipboard lines are split on line feed, so a trailing line feed
                            ' adds one empty element to the count.
                            Dim aR() As String = sClip.Split(Chr(10))
                            If aR.Length > 0 Then
                                If iStart = iEnd Then
                                    ' When only one row is selected, the target range runs to the
                                    ' grid's row count.
                                    iEnd = iTotal
                                End If
                                Dim iNR As Integer
                                Dim sNewClip As String
                                If aR.Length > (iEnd - iStart) Then
                                    Dim oDS As UltraDataSource = ultraGridData.DataSource
                                    For i As Integer = iEnd + 1 To aR.Length - 1
                                        ' New rows are added to the data source, and through it to
                                        ' the grid, so the pasted lines have rows to land in.
                                        oDS.Rows.Add()
                                    Next
                                    iEnd += aR.Length - 2
                                End If

                                iNR = iEnd - iStart
                                sNewClip = ""
                                For i As Integer = 1 To iNR
                                    sNewClip &= aR(i) & Chr(10)
                                Next

                                ' The clipboard holds the rebuilt text only during the retried
                                ' paste. The original text is put back afterwards, and Cancel
                                ' stops the first error being reported.
                                Clipboard.SetText(sNewClip)
                                e.Cancel = True
                                ulTmpG.PerformAction(UltraWinGrid.UltraGridAction.Paste)
                                Clipboard.SetText(sClip)

                            End If
                        End If
                    Catch ex As Exception

                    End Try

                End If
            End If
        End If
    End Sub

#End Region


    ''' <summary>
    ''' The row comes from the selection first and otherwise from the active cell. The last row
    ''' cannot move down.
    ''' </summary>
    Private Sub btnRowDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowDown.Click
        ' *****************************************************************************************
        ' SUB:      btnRowDown_Click
        ' PARAMS:   sender, e
        ' PURPOSE:  move selected row down
        ' ******************************************************************************************
        Dim oRow As UltraGridRow = Nothing
        If ultraGridData.Selected.Rows.Count > 0 Then
            oRow = ultraGridData.Selected.Rows(0)
        Else
            Dim oCell As UltraGridCell
            oCell = ultraGridData.ActiveCell
            If oCell IsNot Nothing Then
                oRow = oCell.Row
            End If
        End If

        If oRow IsNot Nothing Then
            Dim iRow As Integer = oRow.Index
            If iRow < ultraGridData.Rows.Count - 1 Then
                Dim oDS As UltraDataSource = ultraGridData.DataSource
                Dim oDR As UltraDataRow = oDS.Rows(iRow)
                Dim oDRBelow As UltraDataRow = oDS.Rows(iRow + 1)

                ' Rows are not moved: their values are swapped column by column through a buffer
                ' that holds the lower row. Example: at row 3 of 5, data rows 3 and 4 exchange all
                ' their values.
                Dim aValue(oDS.Band.Columns.Count) As Object
                For iCol As Integer = 0 To oDS.Band.Columns.Count - 1
                    aValue(iCol) = oDRBelow.GetCellValue(iCol)
                Next

                For iCol As Integer = 0 To oDS.Band.Columns.Count - 1
                    oDRBelow.SetCellValue(iCol, oDR.GetCellValue(iCol))
                Next


                For iCol As Integer = 0 To oDS.Band.Columns.Count - 1
                    oDR.SetCellValue(iCol, aValue(iCol))
                Next

                ultraGridData.Selected.Rows.Clear()
                ' The selection follows the moved values to the lower row, but the active cell
                ' does not change, so the dialog items are updated from the cell in the original
                ' row.
                ultraGridData.Rows(iRow + 1).Selected = True

                UpdateDialogItemsByCell(ultraGridData.ActiveCell)
            End If
        End If

    End Sub
End Class
