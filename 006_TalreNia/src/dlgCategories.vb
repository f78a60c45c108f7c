Option Explicit On

Public Class dlgCategories

    Private m_bDataChanged As Boolean

    Public Sub New()
        ' Runs before InitializeComponent, so whatever it sets is already in place when the
        ' designer code applies the form's resources.
        setActiveLanguage()
        InitializeComponent()
    End Sub

    Private Sub dlgCategories_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Val turns a missing or non-numeric stored value into 0, and the defaults are the
        ' designer's own size and position.
        Me.Top = CInt(Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Top", CStr(Me.Top))))
        Me.Left = CInt(Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Left", CStr(Me.Left))))
        Me.Width = CInt(Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Width", CStr(Me.Width))))
        Me.Height = CInt(Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Height", CStr(Me.Height))))

        ' The area of all screens is checked, so a window saved on a monitor to the right stays.
        ' A saved Left beyond the right edge of every screen becomes half the primary screen width.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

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
            ' populateGrid writes by row index into rows that already exist, and users cannot add
            ' rows, so these 25 blank rows must be created first.
            .Rows.Add(25)

            .Refresh()
        End With

        populateGrid()
        ' Under Mono the first cell is already in edit with the empty value it had before filling.
        GridData.RefreshEdit()
        ' Filling the cells raises CellValueChanged, so the flag is cleared only after loading.
        m_bDataChanged = False

    End Sub

    Private Sub dlgCategories_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Top", CStr(Me.Top))
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Left", CStr(Me.Left))
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Width", CStr(Me.Width))
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Height", CStr(Me.Height))

        If m_bDataChanged Then
            ' The position is saved even when the user cancels. Yes saves and closes, No closes
            ' without saving, and Cancel keeps the dialog open.
            Select Case MsgBox(My.Resources.SN_WOULDYOUSAVECHANGES, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, MsgBoxStyle))
                Case MsgBoxResult.Yes : saveGrid() : e.Cancel = m_bDataChanged
                Case MsgBoxResult.Cancel : e.Cancel = True
                Case Else 'Do nothing.
            End Select
        End If

    End Sub

    Private Sub tsBtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnSave.Click

        ' saveGrid clears the changed flag only when the file was written.
        saveGrid()

    End Sub

    Private Sub tsInsertRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsInsertRow.Click

        If GridData.CurrentRow Is Nothing Then Return

        ' Row 0 never gets a row inserted above it. Inserting at the current index pushes the
        ' current row down by one.
        If GridData.CurrentRow.Index < 1 Then
            'Dont do anything
        Else
            'Insert a row above the currently selected row
            GridData.Rows.Insert(GridData.CurrentRow.Index)
        End If
        Return

    End Sub

    Private Sub tsRemoveRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsRemoveRow.Click

        If GridData.CurrentRow Is Nothing Then Return

        ' Row 0 can never be removed.
        If GridData.CurrentRow.Index < 1 Then
            'Dont do anything
        Else
            'Remove the selected row
            GridData.Rows.RemoveAt(GridData.CurrentRow.Index)
        End If
        Return

    End Sub

    Private Sub GridData_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridData.CellValueChanged

        m_bDataChanged = True

    End Sub

    Private Sub tsMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMoveUp.Click

        If GridData.CurrentRow Is Nothing Then Return

        If GridData.CurrentRow.Index < 1 Then Return

        ' With EditOnEnter the current cell is usually being edited, so the pending edit is
        ' committed before values are copied.
        GridData.EndEdit() 'end editing while we move them
        ' For example, with the current row at 3 this is 2. Row 2 takes row 3's values and Tags,
        ' and row 3 takes the saved ones.
        Dim NewRowIndex As Integer = GridData.CurrentRow.Index - 1 'keep track of what row we are moving

        'Copy values from the row above the current row
        Dim valA() As Object = Nothing
        Dim valB() As Object = Nothing
        Array.Resize(valA, GridData.CurrentRow.Cells.Count)
        Array.Resize(valB, GridData.CurrentRow.Cells.Count)

        For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
            valA(i) = GridData.Rows(NewRowIndex).Cells(i).Value
            valB(i) = GridData.Rows(NewRowIndex).Cells(i).Tag
        Next

        'Now Swap them
        Try
            For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                GridData.Rows(NewRowIndex).Cells(i).Value = GridData.CurrentRow.Cells(i).Value
                GridData.Rows(NewRowIndex).Cells(i).Tag = GridData.CurrentRow.Cells(i).Tag
            Next

            For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                GridData.Rows(NewRowIndex + 1).Cells(i).Value = valA(i)
                GridData.Rows(NewRowIndex + 1).Cells(i).Tag = valB(i)
            Next

            GridData.ClearSelection()
            GridData.Rows(NewRowIndex).Selected = True
            ' Moving the current cell keeps the moved item selected, so repeated clicks keep
            ' moving it.
            GridData.CurrentCell = GridData.Rows(NewRowIndex).Cells(0)
            GridData.Refresh()
            GridData.Update()
            m_bDataChanged = True
        Catch ex As Exception
            'This just happens when dont have rows selected 
        End Try

    End Sub

    Private Sub tsMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMoveDown.Click

        If GridData.CurrentRow Is Nothing Then Return

        ' The last row cannot move down.
        If GridData.CurrentRow.Index >= 0 And GridData.CurrentRow.Index < GridData.Rows.Count - 1 Then
            'Get next row down
            GridData.EndEdit() 'end editing while we move them
            ' For example, with the current row at 3 this is 4. Row 4 takes row 3's values and row
            ' 3 takes the saved row 4.
            Dim NewRowIndex As Integer = GridData.CurrentRow.Index + 1 'keep track of what row we are moving

            'Copy values from the next row down
            Dim valA() As Object = Nothing
            Dim valB() As Object = Nothing
            Array.Resize(valA, GridData.CurrentRow.Cells.Count)
            Array.Resize(valB, GridData.CurrentRow.Cells.Count)

            For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                valA(i) = GridData.Rows(NewRowIndex).Cells(i).Value
                valB(i) = GridData.Rows(NewRowIndex).Cells(i).Tag
            Next

            'Now Swap them
            Try
                For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(NewRowIndex).Cells(i).Value = GridData.CurrentRow.Cells(i).Value
                    GridData.Rows(NewRowIndex).Cells(i).Tag = GridData.CurrentRow.Cells(i).Tag
                Next

                For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(NewRowIndex - 1).Cells(i).Value = valA(i)
                    GridData.Rows(NewRowIndex - 1).Cells(i).Tag = valB(i)
                Next

                GridData.ClearSelection()
                GridData.Rows(NewRowIndex).Selected = True
                GridData.CurrentCell = GridData.Rows(NewRowIndex).Cells(0)
                GridData.Refresh()
                GridData.Update()
                m_bDataChanged = True
            Catch ex As Exception
                'This just happens when dont have rows selected 
            End Try
        End If

    End Sub

    Public Sub populateGrid()

        ' Both load and save use Encoding.Default, the system ANSI code page, so the file
        ' round-trips only under the same code page.
        Dim sCategoriesFile As String = GetPrefsFolder() + "\Categories.dat"
        If My.Computer.FileSystem.FileExists(sCategoriesFile) Then
            Try
                Dim objReader As System.IO.StreamReader
                objReader = New System.IO.StreamReader(sCategoriesFile, System.Text.Encoding.Default)

                Dim aryStrings() As String
                Dim sInputLine As String
                Dim sDelimiters() As Char = {CChar(vbTab)}
                Dim lLine As Integer = 0

                Do
                    sInputLine = objReader.ReadLine

                    If Not sInputLine Is Nothing Then
                        ' Lines starting with # are skipped and use no row. saveGrid never writes
                        ' them, so they are lost on the next save.
                        If Not sInputLine.StartsWith("#") Then
                            ' Only the first tab-separated field is kept. "Red<tab>x" shows as
                            ' "Red", and the rest of the line is dropped on save.
                            aryStrings = sInputLine.Split(sDelimiters, StringSplitOptions.None)

                            'populate the grid with the first column only, whatever number of columns the data holds
                            GridData.Rows(lLine).Cells(0).Value = aryStrings(0).Trim

                            lLine += 1
                            ' This keeps one spare row after the last loaded line, so a 25-line
                            ' file gives 26 rows.
                            If lLine >= GridData.Rows.Count Then
                                GridData.Rows.Add(1)
                            End If

                        End If
                    End If
                Loop Until sInputLine Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "GARSAVIKActiveManager - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Public Sub saveGrid()

        Dim sCategoriesFile As String = GetPrefsFolder() + "\Categories.dat"
        GridData.EndEdit() 'end editing before saving

        'Save our File prefs
        Try

            '1. Delete the Categories.dat file and recreate it.
            Dim objWrite As System.IO.StreamWriter
            objWrite = System.IO.File.CreateText(sCategoriesFile)
            objWrite.Flush()
            objWrite.Close()

            '2. Write all data back to file..
            objWrite = New System.IO.StreamWriter(sCategoriesFile, False, System.Text.Encoding.Default)
            Dim iNumRows As Integer = GridData.Rows.Count - 1
            For i As Integer = 0 To iNumRows   'write each row, except those that are blank
                ' A cell that was never edited holds Nothing, which VB compares equal to "". Such
                ' rows are skipped, and the remaining rows keep their order.
                If GridData.Rows(i).Cells(0).Value <> "" Then
                    objWrite.WriteLine(GridData.Rows(i).Cells(0).Value.ToString) 'Saves each row in grid as a line
                End If
            Next
            objWrite.Flush()
            objWrite.Close()
            m_bDataChanged = False

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "GARSAVIKActiveManager - File Writing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
