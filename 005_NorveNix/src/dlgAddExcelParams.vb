' Shows a workbook file in a read-only spreadsheet control and lets the user select a block of at
' least two columns. Each row of that block becomes a parameter passed to a helper object. The
' caller must set ExcelFileName and GARSAVIKAddExcelParams before showing the dialog. Selection
' changes store the range bounds in four fields that both steps of the OK button then read. OK
' first validates every name, then creates the parameters, and the dialog returns OK only if both
' steps succeed.
Imports System.IO
Imports Infragistics
Imports Infragistics.Documents.Excel


Public Class dlgAddExcelParams

    ''' <summary>
    ''' Helper that checks names and creates parameters. It is assigned from an Object through the
    ''' property below, so an incompatible value fails when it is assigned.
    ''' </summary>
    Private m_cIPROAddExcelParams As GARSAVIKAddExcelParams

    Private m_strExcelFileName As String
    ''' <summary>
    ''' Bounds of the last accepted selection, with start never greater than end. They are written
    ''' only by the SelectionChanged handler.
    ''' </summary>
    Private m_iStartCol As Integer
    Private m_iEndCol As Integer
    Private m_iStartRow As Integer
    Private m_iEndRow As Integer

    Public Sub New()
        'set language
        Utils.setActiveLanguage()

        '
        ' Chiamata necessaria per Progettazione Windows Form.
        '
        InitializeComponent()

        '
        ' Aggiungere le istruzioni del costruttore nell'area sottostante alla chiamata InitializeComponent().
        '
    End Sub

    ''' <summary>
    ''' If left empty, Load skips loading and the spreadsheet stays blank.
    ''' </summary>
    Public WriteOnly Property ExcelFileName() As String
        Set(ByVal value As String)
            m_strExcelFileName = value
        End Set
    End Property

    Public WriteOnly Property GARSAVIKAddExcelParams() As Object
        Set(ByVal value As Object)
            m_cIPROAddExcelParams = value
        End Set
    End Property

    ''' <summary>
    ''' Each saved value defaults to the current bound, so the first run keeps the designer layout.
    ''' A left edge saved beyond the virtual screen is reset to half the primary screen width; for
    ''' example, Left 5000 on one 1920-wide monitor becomes 960.
    ''' </summary>
    Private Sub dlgAddExcelParams_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'restore position window dilog
        Me.Top = Val(GetSetting("IronPROXT-PROActiveParts", "AddExcelParams", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-PROActiveParts", "AddExcelParams", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-PROActiveParts", "AddExcelParams", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-PROActiveParts", "AddExcelParams", "Height", Me.Height))

        'test version dialog position on screen bounds
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y


        'cursor
        Cursor.Current = Cursors.WaitCursor

        'load file
        If Not m_strExcelFileName = "" Then
            ' LoadExcelFile has already shown the error, so the dialog closes before it is used.
            If Not LoadExcelFile() Then
                Me.Close()
            End If
        End If

        'reset cursors
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs on every close, including cancel and load failure, so the bounds at close time are
    ''' stored.
    ''' </summary>
    Private Sub dlgSetData_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'save position window dialog
        SaveSetting("IronPROXT-PROActiveParts", "AddExcelParams", "Top", Me.Top)
        SaveSetting("IronPROXT-PROActiveParts", "AddExcelParams", "Left", Me.Left)
        SaveSetting("IronPROXT-PROActiveParts", "AddExcelParams", "Width", Me.Width)
        SaveSetting("IronPROXT-PROActiveParts", "AddExcelParams", "Height", Me.Height)

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' If either step fails, the dialog stays open after its message, so the user can change the
    ''' selection and retry.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        'cursor
        Cursor.Current = Cursors.WaitCursor

        'evalute parameter names spreadsheet
        If EvaluateParameterNames() Then
            'add parameters to element active
            If AddParametersToElement() Then
                'ok
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If

        'reset cursors
        Cursor.Current = Cursors.Default

    End Sub

    Private Function LoadExcelFile() As Boolean

        Try

            'carica file excel
            Using file = New FileStream(m_strExcelFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim book = Workbook.Load(file)

            'cursore
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'load document in workbook
            UltraSpreadsheet.Workbook = book

            'cursore
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'chiudo stream file
            file.Close()
            End Using

            'ok
            LoadExcelFile = True

        Catch ex As Exception
            ' Any failure, such as a missing or unreadable file, yields False, which makes Load
            ' close the dialog.
            MessageBox.Show(ex.Message, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LoadExcelFile = False
        End Try

    End Function

    Private Sub UltraSpreadsheet_UserPromptDisplaying(sender As Object, e As Win.UltraWinSpreadsheet.SpreadsheetUserPromptDisplayingEventArgs) Handles UltraSpreadsheet.UserPromptDisplaying

        ' Cancels the prompt about saving a large workbook and hides its message.
        If e.Trigger = Win.UltraWinSpreadsheet.SpreadsheetUserPromptTrigger.SaveLargeWorkbook Then
            e.Cancel = True
            e.DisplayMessage = False
        End If

    End Sub

    Private Sub UltraSpreadsheet_EditModeEntering(sender As Object, e As Win.UltraWinSpreadsheet.SpreadsheetEditModeEnteringEventArgs) Handles UltraSpreadsheet.EditModeEntering
        ' Cancelling edit mode and every action keeps the sheet read-only, so the user can only
        ' select.
        e.Cancel = True
    End Sub

    Private Sub UltraSpreadsheet_PerformingAction(sender As Object, e As Win.UltraWinSpreadsheet.SpreadsheetPerformingActionEventArgs) Handles UltraSpreadsheet.PerformingAction
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' OK is disabled on each change and re-enabled only for a single multi-cell range. A single
    ''' cell or several ranges leave the stored bounds from the previous selection untouched.
    ''' </summary>
    Private Sub UltraSpreadsheet_SelectionChanged(sender As Object, e As Win.UltraWinSpreadsheet.SpreadsheetSelectionChangedEventArgs) Handles UltraSpreadsheet.SelectionChanged

        'disabilito OK
        btnOK.Enabled = False

        'test if more cell range selected
        If e.Pane.Selection.CellRanges.Count = 1 Then

            Dim cellRange As Win.UltraWinSpreadsheet.SpreadsheetCellRange

            cellRange = e.Pane.Selection.CellRanges(0)

            If cellRange.IsSingleCell Then
                'mono cella non effettuo selezione
                Exit Sub
            End If

            ' Min and Max normalise a selection dragged from bottom-right to top-left, so loops
            ' always run upward.
            m_iStartCol = Math.Min(cellRange.FirstColumn, cellRange.LastColumn)
            m_iEndCol = Math.Max(cellRange.FirstColumn, cellRange.LastColumn)
            m_iStartRow = Math.Min(cellRange.FirstRow, cellRange.LastRow)
            ' The check below needs at least two columns; for example, columns 4 to 5 give a
            ' difference of 1 and enable OK.
            m_iEndRow = Math.Max(cellRange.FirstRow, cellRange.LastRow)

            'test validity selected cells
            'number selected columns must be at least == 2
            'first column must be name parameter
            'second column must be value parameter (:= first + 1)
            'third column must be UnitType parameter (:= first + 2)
            If m_iEndCol - m_iStartCol >= 1 Then
                'enable OK
                btnOK.Enabled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' For each selected row, the name comes from the first column, the second column is passed
    ''' only as its R1C1 address, and the unit comes from the third column. Columns after the third
    ''' are ignored. An exception is shown and the function returns its default False.
    ''' </summary>
    Private Function AddParametersToElement() As Boolean

        Try

            Dim strWorksheetName As String

            'Loads spreadsheet values into the array.
            strWorksheetName = UltraSpreadsheet.ActiveWorksheet.Name

            'Dictionary contains cell address pointing to value in spreadsheet.
            For i As Integer = m_iStartRow To m_iEndRow

                Dim strValueKey As String       'parameter name
                Dim strValueValue As String     'parameter value
                Dim strValueUnitType As String  'parameter unit type

                'value parameter name
                strValueKey = UltraSpreadsheet.ActiveWorksheet.Rows(i).Cells(m_iStartCol).Value
                'cell address of parameter value
                strValueValue = WorksheetCell.GetCellAddressString(UltraSpreadsheet.ActiveWorksheet.Rows(i), m_iStartCol + 1, CellReferenceMode.R1C1, False)
                'value parameter unittype
                strValueUnitType = ""
                ' With start 2 and end 3 the test 3 < 3 fails and the unit stays empty; with end
                ' 4, column 4 is read.
                If m_iStartCol + 1 < m_iEndCol Then strValueUnitType = UltraSpreadsheet.ActiveWorksheet.Rows(i).Cells(m_iStartCol + 2).Value

                ' An empty cell yields Nothing, which VB compares equal to "", so blank rows are
                ' skipped.
                If strValueKey <> "" Then
                    'add parameter to element
                    Dim bResult As Boolean = m_cIPROAddExcelParams.CreateParameterOnElement(m_strExcelFileName, strWorksheetName, strValueKey.Trim, strValueValue, strValueUnitType)
                    ' Stops at the first refusal and returns False with no message; parameters
                    ' from earlier rows are already created.
                    If Not bResult Then Exit Function

                End If

            Next i

            'ok
            AddParametersToElement = True

        Catch ex As Exception
            'error
            MessageBox.Show(ex.Message, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Checks every non-empty name before AddParametersToElement runs, so no parameter is created
    ''' when any name is rejected. All rejected names are collected into one message. An exception
    ''' is swallowed silently and returns False, so OK does nothing.
    ''' </summary>
    Private Function EvaluateParameterNames() As Boolean

        EvaluateParameterNames = False

        Try

            Dim bError As Boolean
            Dim strWorksheetName As String

            Dim strMsg As String

            bError = False
            strWorksheetName = UltraSpreadsheet.ActiveWorksheet.Name
            strMsg = My.Resources.MSG_NOTVALIDPARAMNAMES

            'Dictionary contains cell address pointing to value in spreadsheet.
            For i As Integer = m_iStartRow To m_iEndRow

                Dim value As String

                'test if value is not empty
                value = UltraSpreadsheet.ActiveWorksheet.Rows(i).Cells(m_iStartCol).Value
                If value <> "" Then
                    'evaluate parameter name
                    If Not m_cIPROAddExcelParams.EvaluateParameterName(value.Trim) Then
                        ' Each rejected name, untrimmed, goes on its own line after the resource
                        ' text, so every bad row is reported at once.
                        strMsg = strMsg & vbCrLf & value
                        bError = True
                    End If

                End If

            Next i

            'test error
            If bError Then

                'message
                MessageBox.Show(strMsg, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)

                'error
                EvaluateParameterNames = False
                Exit Function

            End If

            'ok
            EvaluateParameterNames = True

        Catch ex As Exception
            'error
        End Try

    End Function

End Class
