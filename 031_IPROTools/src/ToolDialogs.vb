Namespace IPROTools

    ''' <summary>
    ''' Asks for a file or a folder: the path can be typed, or picked with Browse. OK is taken only
    ''' with a path.
    ''' </summary>
    Friend Class dlgToolFile
        Inherits Form

        Friend WithEvents lblPrompt As New Label
        Friend WithEvents txtPath As New TextBox
        Friend WithEvents btnBrowse As New Button
        Friend WithEvents btnOK As New Button
        Friend WithEvents btnCancel As New Button
        ''' <summary>
        ''' Only the file pickers use this filter, in the Windows Forms "label|pattern" form; set it
        ''' before ShowDialog.
        ''' </summary>
        Friend Filter As String = "All files (*.*)|*.*"
        ''' <summary>
        ''' Chooses SaveFileDialog over OpenFileDialog; ignored when ForFolder is set.
        ''' </summary>
        Friend ForSave As Boolean
        ''' <summary>
        ''' Checked first in btnBrowse_Click, so a folder picker wins over either file picker.
        ''' </summary>
        Friend ForFolder As Boolean

        Friend Sub New(ByVal strTitle As String, ByVal strPrompt As String)
            Text = strTitle
            ClientSize = New Size(460, 100)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MinimizeBox = False
            MaximizeBox = False
            lblPrompt.SetBounds(10, 10, 440, 18)
            lblPrompt.Text = strPrompt
            txtPath.SetBounds(10, 32, 360, 22)
            btnBrowse.SetBounds(375, 31, 75, 24)
            btnBrowse.Text = "Browse..."
            btnOK.SetBounds(294, 66, 75, 24)
            btnOK.Text = "OK"
            btnCancel.SetBounds(375, 66, 75, 24)
            btnCancel.Text = "Cancel"
            ' Cancel closes the modal form through DialogResult, but OK has none and closes only
            ' when btnOK_Click accepts a path.
            btnCancel.DialogResult = DialogResult.Cancel
            Controls.AddRange(New Control() {lblPrompt, txtPath, btnBrowse, btnOK, btnCancel})
            ' Enter also runs btnOK_Click, so the blank-path check covers the keyboard too.
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
            If ForFolder Then
                Using dlg As New FolderBrowserDialog
                    If dlg.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = dlg.SelectedPath
                End Using
            Else
                ' Each branch is typed as FileDialog so that If can return either picker through
                ' one variable.
                Using dlg As FileDialog = If(ForSave, CType(New SaveFileDialog, FileDialog), New OpenFileDialog)
                    dlg.Filter = Filter
                    ' The typed text seeds the picker, so it opens on the path already entered.
                    dlg.FileName = txtPath.Text
                    If dlg.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = dlg.FileName
                End Using
            End If
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ' A blank or all-space path is ignored and the dialog stays open.
            If txtPath.Text.Trim <> "" Then
                DialogResult = DialogResult.OK
                Close()
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Lets the user pick one item of a list.
    ''' </summary>
    Friend Class dlgToolList
        Inherits Form

        Friend WithEvents lblPrompt As New Label
        Friend WithEvents lstItems As New ListBox
        Friend WithEvents btnOK As New Button
        Friend WithEvents btnCancel As New Button

        Friend Sub New(ByVal strTitle As String, ByVal strPrompt As String)
            Text = strTitle
            ClientSize = New Size(360, 300)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MinimizeBox = False
            MaximizeBox = False
            lblPrompt.SetBounds(10, 10, 340, 18)
            lblPrompt.Text = strPrompt
            lstItems.SetBounds(10, 32, 340, 220)
            btnOK.SetBounds(194, 266, 75, 24)
            btnOK.Text = "OK"
            ' OK closes the dialog even with nothing selected, so callers also check SelectedIndex
            ' >= 0.
            btnOK.DialogResult = DialogResult.OK
            btnCancel.SetBounds(275, 266, 75, 24)
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            Controls.AddRange(New Control() {lblPrompt, lstItems, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

    End Class

    ''' <summary>
    ''' Shows rows of values in a grid; the columns named as editable can be changed, and rows
    ''' added or deleted when allowed.
    ''' </summary>
    Friend Class dlgToolTable
        Inherits Form

        Friend WithEvents grid As New DataGridView
        Friend WithEvents btnOK As New Button
        Friend WithEvents btnCancel As New Button

        ''' <summary>
        ''' Every column is editable; bEditRows only lets the user add and delete rows.
        ''' </summary>
        Friend Sub New(ByVal strTitle As String, ByVal strColumns() As String, ByVal bEditRows As Boolean)
            Text = strTitle
            ClientSize = New Size(560, 340)
            ' The form keeps a resizable border; the anchors make the grid grow with it and keep
            ' the buttons at the bottom right.
            StartPosition = FormStartPosition.CenterScreen
            grid.SetBounds(10, 10, 540, 280)
            grid.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            grid.AllowUserToAddRows = bEditRows
            grid.AllowUserToDeleteRows = bEditRows
            For Each strColumn As String In strColumns
                ' Each text serves as both the column name and its header.
                grid.Columns.Add(strColumn, strColumn)
            Next
            btnOK.SetBounds(394, 304, 75, 24)
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            btnCancel.SetBounds(475, 304, 75, 24)
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            Controls.AddRange(New Control() {grid, btnOK, btnCancel})
            ' No AcceptButton is set, so Enter is left to the grid and OK must be clicked.
            CancelButton = btnCancel
        End Sub

        ''' <summary>The rows as the user left them, the new-row placeholder left out.</summary>
        Friend Function Rows() As List(Of String())
            Dim cRows As New List(Of String())
            For Each cRow As DataGridViewRow In grid.Rows
                ' The blank row the grid shows for new entries holds no data and is left out.
                If cRow.IsNewRow Then Continue For
                ' Each row array has one entry per column, in column order, whatever the grid
                ' holds.
                Dim strValues(grid.Columns.Count - 1) As String
                For i As Integer = 0 To grid.Columns.Count - 1
                    ' Empty cells become "", so callers can Trim any field without a Nothing
                    ' check.
                    strValues(i) = If(cRow.Cells(i).Value Is Nothing, "", cRow.Cells(i).Value.ToString)
                Next
                cRows.Add(strValues)
            Next
            Return cRows
        End Function

    End Class

End Namespace
