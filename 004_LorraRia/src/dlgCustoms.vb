' Lets the user edit a single-column list of text entries that is loaded from and saved to a
' ".dat" file named by the Customs title in the preferences folder's Customs subfolder. The caller
' sets Customs before showing the dialog, because the Load handler reads it to fill the grid. The
' toolbar handlers, cell edits and the close handler share m_bDataChanged to decide whether to
' offer a save. The dialog's position and size are kept in the user settings between sessions.
Imports System.IO
Public Class dlgCustoms
    ''' <summary>
    ''' Title that forms the file name, as Customs\&lt;title&gt;.dat. When it is empty, nothing is
    ''' loaded and neither the Save button nor the close prompt writes a file.
    ''' </summary>
    Private m_strCustoms As String
    ''' <summary>
    ''' Set by cell edits, row removals and row moves. Cleared after loading and after a toolbar
    ''' save.
    ''' </summary>
    Private m_bDataChanged As Boolean
    Public Sub New()

        ' Set Actual Language
        Call setActiveLanguage()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Write-only input. It must be assigned before the form loads, since dlgCustoms_Load is the
    ''' only place that reads the file.
    ''' </summary>
    Public WriteOnly Property Customs() As String
        Set(ByVal value As String)
            m_strCustoms = value
        End Set
    End Property


    Private Sub dlgCustoms_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Val turns each stored string back into a number. When no setting exists, the current
        ' designer value is the default, so the form keeps its layout.
        Me.Top = Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Left", CStr(Me.Left)))
        Me.Width = Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Width", CStr(Me.Width)))
        Me.Height = Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Height", CStr(Me.Height)))

        ' A position saved for a larger or different screen layout, off every screen, is pulled
        ' back onto the screens.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        ' One fill-width column with 25 blank rows. Users cannot add rows, so new rows come only
        ' from Insert Row or from a file longer than the grid.
        With GridData
            .Columns.Clear()
            .ColumnCount = 1
            .ColumnHeadersVisible = False
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False


            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .EditMode = DataGridViewEditMode.EditOnEnter
            .Rows.Clear()
            .Rows.Add(25)
            .Refresh()

        End With

        ' Loading fills cells and so raises CellValueChanged, which sets the changed flag.
        If m_strCustoms <> "" Then
            Me.populateGrid(m_strCustoms)
            ' With EditOnEnter the first cell is already in edit, and its editor takes the loaded text.
            GridData.RefreshEdit()
            StatusLabel.Text = m_strCustoms
        End If

        ' Cleared here, after populateGrid, so a freshly loaded list does not count as unsaved.
        m_bDataChanged = False
    End Sub
    Private Sub dlgCustoms_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim rtn As Integer = 0

        ' Position and size are stored before the save prompt, so they are kept even when the user
        ' cancels the close.
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Top", CStr(Me.Top))
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Left", CStr(Me.Left))
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Width", CStr(Me.Width))
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Height", CStr(Me.Height))

        If m_bDataChanged Then
            ' A Yes answer saves under the current title, and Cancel keeps the dialog open. Any
            ' other answer closes without saving.
            rtn = MsgBox(My.Resources.SN_WOULDYOUSAVECHANGES, vbQuestion + vbOKCancel + vbAbortRetryIgnore)
            If rtn = vbYes Then
                If m_strCustoms <> "" Then Me.saveGrid(m_strCustoms)
            ElseIf rtn = vbCancel Then
                e.Cancel = True
            End If
        End If


    End Sub


    Private Sub tsBtnSave_Click(sender As System.Object, e As System.EventArgs) Handles tsBtnSave.Click
        If m_strCustoms <> "" Then
            Me.saveGrid(m_strCustoms)
            ' The flag is cleared only when a title exists, because only then did the save run.
            m_bDataChanged = False
        End If

    End Sub

    Private Sub tsInsertRow_Click(sender As System.Object, e As System.EventArgs) Handles tsInsertRow.Click
        ' only insert rows if not first row
        If (GridData.CurrentRow Is Nothing) Then
            Exit Sub
        End If


        ' A blank row goes in above the current row. Row 0 is excluded, so nothing can be inserted
        ' at the very top.
        If (GridData.CurrentRow.Index >= 1) Then
            GridData.Rows.Insert(GridData.CurrentRow.Index)
        End If

    End Sub

    Private Sub tsRemoveRow_Click(sender As System.Object, e As System.EventArgs) Handles tsRemoveRow.Click
        ' check to see if there is a current row first!

        If (GridData.CurrentRow Is Nothing) Then
            Exit Sub
        End If

        ' Row 0 cannot be removed, so the grid never loses its first row this way.
        If (GridData.CurrentRow.Index >= 1) Then
            GridData.Rows.RemoveAt(GridData.CurrentRow.Index)
            m_bDataChanged = True
        End If
    End Sub

    Private Sub GridData_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridData.CellValueChanged
        m_bDataChanged = True
    End Sub

    Private Sub tsMoveUp_Click(sender As System.Object, e As System.EventArgs) Handles tsMoveUp.Click
        Dim intNewRowIndex As Integer
        Dim iCol As Integer
        Dim arrOldValues() As Object = Nothing
        Dim arrOldtagValues() As Object = Nothing
        Dim x As Exception
        ' check to see if there is a current row first!

        If (GridData.CurrentRow Is Nothing) Then
            Exit Sub
        End If

        ' Row 0 has no row above it and is left as it is.
        If (GridData.CurrentRow.Index >= 1) Then
            ' Commits the cell in edit so its typed text is read as Value before the swap.
            GridData.EndEdit()

            ' new index is one less than current index
            intNewRowIndex = GridData.CurrentRow.Index - 1

            ' preserve values and 'tag' values of new row that will get replaced
            Array.Resize(arrOldValues, GridData.CurrentRow.Cells.Count)
            Array.Resize(arrOldtagValues, GridData.CurrentRow.Cells.Count)
            For iCol = 0 To GridData.CurrentRow.Cells.Count - 1
                arrOldValues(iCol) = GridData.Rows(intNewRowIndex).Cells(iCol).Value
                arrOldtagValues(iCol) = GridData.Rows(intNewRowIndex).Cells(iCol).Tag
            Next


            Try
                ' move values and 'tags' of current row to new row
                For iCol = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(intNewRowIndex).Cells(iCol).Value = GridData.CurrentRow.Cells(iCol).Value
                    GridData.Rows(intNewRowIndex).Cells(iCol).Tag = GridData.CurrentRow.Cells(iCol).Tag
                Next

                ' move old values of new row to current row
                For iCol = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(intNewRowIndex + 1).Cells(iCol).Value = arrOldValues(iCol)
                    GridData.Rows(intNewRowIndex + 1).Cells(iCol).Tag = arrOldtagValues(iCol)
                Next

                GridData.ClearSelection()
                GridData.Rows(intNewRowIndex).Selected = True
                ' Setting CurrentCell also changes CurrentRow, which is why this step comes after
                ' the swap loops.
                GridData.CurrentCell = GridData.Rows(intNewRowIndex).Cells(0)

                GridData.Refresh()
                GridData.Update()
                m_bDataChanged = True

            Catch x
            End Try

        End If
    End Sub

    Private Sub tsMoveDown_Click(sender As System.Object, e As System.EventArgs) Handles tsMoveDown.Click
        Dim intNewRowIndex As Integer
        Dim iCol As Integer
        Dim arrOldValues() As Object = Nothing
        Dim arrOldtagValues() As Object = Nothing
        Dim x As Exception

        ' check to see if there is a current row first!

        If (GridData.CurrentRow Is Nothing) Then
            Exit Sub
        End If

        ' The last row has no row below and is not moved. With 25 rows, index 24 is left in place.
        If (GridData.CurrentRow.Index >= 0 And GridData.CurrentRow.Index < GridData.Rows.Count - 1) Then
            GridData.EndEdit()

            ' new index is one more than current index
            intNewRowIndex = GridData.CurrentRow.Index + 1

            ' preserve values and 'tag' values of new row that will get replaced
            Array.Resize(arrOldValues, GridData.CurrentRow.Cells.Count)
            Array.Resize(arrOldtagValues, GridData.CurrentRow.Cells.Count)
            For iCol = 0 To GridData.CurrentRow.Cells.Count - 1
                arrOldValues(iCol) = GridData.Rows(intNewRowIndex).Cells(iCol).Value
                arrOldtagValues(iCol) = GridData.Rows(intNewRowIndex).Cells(iCol).Tag
            Next
            Try

                ' move values and 'tags' of current row to new row
                For iCol = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(intNewRowIndex).Cells(iCol).Value = GridData.CurrentRow.Cells(iCol).Value
                    GridData.Rows(intNewRowIndex).Cells(iCol).Tag = GridData.CurrentRow.Cells(iCol).Tag
                Next

                ' move old values of new row to current row
                For iCol = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(intNewRowIndex - 1).Cells(iCol).Value = arrOldValues(iCol)
                    GridData.Rows(intNewRowIndex - 1).Cells(iCol).Tag = arrOldtagValues(iCol)
                Next

                GridData.ClearSelection()
                GridData.Rows(intNewRowIndex).Selected = True
                GridData.CurrentCell = GridData.Rows(intNewRowIndex).Cells(0)

                GridData.Refresh()
                GridData.Update()
                m_bDataChanged = True

            Catch x
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Reads the file line by line into successive rows, starting at row 0. Lines beginning with
    ''' "#" are skipped, and only the trimmed text before the first tab is kept. A missing file
    ''' leaves the grid blank.
    ''' </summary>
    Sub populateGrid(ByVal strTitle As String)
        Dim strFileName As String = GetPrefsFolder() & "\Customs\" & strTitle & ".dat"
        Dim strTmp() As String
        Dim strText As String
        Dim delims As Char() = New Char() {vbTab}
        Dim iStart As Integer

        If My.Computer.FileSystem.FileExists(strFileName) Then

            Try
                ' Uses the system default encoding, the same one saveGrid writes with, so text
                ' survives a round trip.
                Dim objReader As New StreamReader(strFileName, System.Text.Encoding.Default)
                iStart = 0

                Do
                    strText = objReader.ReadLine()
                    If Not strText Is Nothing Then
                        If Not strText.StartsWith("#") Then
                            strTmp = strText.Split(delims, StringSplitOptions.None)
                            GridData.Rows(iStart).Cells(0).Value = strTmp(0).Trim()
                            iStart = iStart + 1
                            ' Keeps one row ahead of the data. After the 25th line, iStart is 25,
                            ' so a 26th row is added before it is needed.
                            If (iStart >= GridData.Rows.Count) Then
                                GridData.Rows.Add(1)
                            End If
                        End If
                    End If
                Loop Until strText Is Nothing
                objReader.Close()
            Catch e As Exception
                MessageBox.Show(e.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Rewrites the whole file from the grid, one line per non-empty cell in grid order. Blank rows
    ''' therefore vanish from the file.
    ''' </summary>
    Sub saveGrid(ByVal strTitle As String)
        Dim strFileName As String = GetPrefsFolder() & "\Customs\" & strTitle & ".dat"
        Dim objWriter As StreamWriter
        Dim iPl As Integer
        Dim strLine As String
        Dim x As Exception

        ' to ensure there is not an uncommitted edit cell
        GridData.EndEdit()

        Try

            ' Creates or empties the file before the real writer opens it. A missing Customs
            ' folder makes this throw, and the error is shown below.
            objWriter = File.CreateText(strFileName)
            objWriter.Flush()
            objWriter.Close()

            ' Passing False for append makes the writer overwrite the file.
            objWriter = New StreamWriter(strFileName, False, System.Text.Encoding.Default)

            For iPl = 0 To GridData.Rows.Count - 1
                ' With late binding, a Nothing cell compares equal to "", so both empty and
                ' never-filled cells are skipped.
                If (GridData.Rows(iPl).Cells(0).Value <> "") Then
                    strLine = GridData.Rows(iPl).Cells(0).Value.ToString
                    objWriter.WriteLine(strLine)
                End If
            Next
            objWriter.Flush()
            objWriter.Close()

        Catch x
            ' Only the message is shown, unlike the full exception text in populateGrid, and the
            ' grid keeps its contents.
            MessageBox.Show(x.Message, "LorraRia - File Writing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
