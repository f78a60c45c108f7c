' A dialog that shows and edits a shape's user variable table as a grid of 101 rows, each holding
' an index, a text value and a numeric value. The caller must set Shape before the form loads,
' because Load builds the grid and then fills it from that shape's table. OK writes the grid back
' into the table, adding a table if none exists or removing the existing one when every row is
' empty, while Cancel closes without writing. Window position and size are restored on load and
' stored again on every close through GetSetting and SaveSetting.
Imports IronCADCOMInterop

Public Class dlgProfileVariables

    ''' <summary>
    ''' Late-bound shape that PopulateGrid and updateProfileVariables both dereference directly, so
    ''' it must be assigned before the form is shown.
    ''' </summary>
    Private m_objShape As Object

    Public Sub New()
        Call Utils.setActiveLanguage()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Untyped write-only setter that only stores the shape for later use by the grid methods.
    ''' </summary>
    Public WriteOnly Property Shape()
        Set(ByVal value)
            m_objShape = value
        End Set
    End Property

    Private Sub dlgProfileVariables_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '################ DIALOG BEGIN ################
        Me.Top = Val(GetSetting("IronPROXT-IPROProfileVariables", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-IPROProfileVariables", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-IPROProfileVariables", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-IPROProfileVariables", "Dialog", "Height", Me.Height))
        ' Saved positions beyond the right or bottom edge of the virtual screen are moved to half
        ' the primary screen size, and positions before its origin are clamped to that origin,
        ' which can be negative on multi-monitor setups.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        '################ DIALOG END ################

        Call InitGrid()
        ' InitGrid must run first because PopulateGrid writes into the fixed rows it creates.
        Call PopulateGrid()
    End Sub

    '################ DIALOG BEGIN ################
    Private Sub dlgProfileVariables_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs for both OK and Cancel, since both buttons end with Me.Close.
        SaveSetting("IronPROXT-IPROProfileVariables", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-IPROProfileVariables", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-IPROProfileVariables", "Dialog", "Width", Me.Width)
        SaveSetting("IronPROXT-IPROProfileVariables", "Dialog", "Height", Me.Height)
    End Sub
    '################ DIALOG END ################

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Writes the grid back before closing, while Cancel skips this step and discards edits.
        Call updateProfileVariables()
        Me.Close()
    End Sub

    Private Sub InitGrid()

        With GridData

            '================================================================
            '################### GRID PROPERITES ############################
            '================================================================

            .Enabled = True

            '=========== SETS COLUMN COUNT ===========
            .ColumnCount = 3

            '=========== DEFINES THE COLUMN COLOR ===========
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke

            '=========== DEFINES THAT COLUMN HEADER IS VISIBLE ===========
            .ColumnHeadersVisible = True

            '=========== DEFINES THAT ROW HEADER IS VISIBLE ===========
            .RowHeadersVisible = True

            '=========== DEFINES THAT ROW HEADER CELLS ARE RESIZABLE ===========
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing

            '=========== DEFINES THE INITIAL ROW HEADER WIDTH ===========
            .RowHeadersWidth = 22

            '=========== DEFINES THAT THE USER CANNOT REORDER THE COLUMNS  ===========
            .AllowUserToOrderColumns = False

            '=========== DEFINES THAT THE USER CAN RESIZE THE COLUMNS  ===========
            .AllowUserToResizeColumns = True

            '=========== DEFINES THAT THE USER CANNOT RESIZE THE ROWS  ===========
            .AllowUserToResizeRows = False

            .AllowUserToAddRows = False

            '=========== DEFINES THE COLUMN AUTO SIZE CODE  ===========
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None


            '=========== DEFINES THAT COLUMNS ARE NOT SORTABLE  ===========
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

            '=========== DEFINES THE INITIAL COLUMN WIDTH ===========
            .Columns(0).Width = 50

            '=========== DEFINES THE INITIAL COLUMN WIDTH ===========
            .Columns(2).Width = 55


            ' AllowUserToAddRows is False, so the grid stays at exactly 101 rows, indices 0 to
            ' 100, and each row index is also the variable index used in the table.
            .Rows.Add(101)
            For cnt = 0 To 100
                GridData.Rows(cnt).Cells(0).Value = cnt
            Next

            .ClearSelection()
            .Refresh()

        End With

    End Sub

    Private Sub PopulateGrid()


        ' Nothing is read when the shape has no user variable table, and the grid stays blank
        ' apart from its index column.
        If m_objShape.Components(EyeShapeComponentTypes.SEYE_SHAPE_USER_VARIABLE_TABLE).Count > 0 Then
            Dim objVarTable As Object
            ' Item(1) takes the first table in the shape's collection.
            objVarTable = m_objShape.Components(EyeShapeComponentTypes.SEYE_SHAPE_USER_VARIABLE_TABLE).Item(1)


            For i = 0 To GridData.RowCount - 1
                GridData.Rows(i).Cells(0).Value = i
                GridData.Rows(i).Cells(1).Value = objVarTable.Variable(EyeVariableComponentVariables.SEYE_VARIABLE_COMPONENT_STRING_VALUE, i).Value
                ' A numeric value of 0 is left as an empty cell, so zero and unset look the same,
                ' and on OK that blank cell is skipped rather than rewritten.
                If Not objVarTable.Variable(EyeVariableComponentVariables.SEYE_VARIABLE_COMPONENT_VALUE, i).Value = 0 Then
                    GridData.Rows(i).Cells(2).Value = objVarTable.Variable(EyeVariableComponentVariables.SEYE_VARIABLE_COMPONENT_VALUE, i).Value
                End If
            Next
        End If

    End Sub

    Private Sub updateProfileVariables()

        ' Becomes True as soon as any row has either a text or a numeric cell set.
        Dim b As Boolean = False

        For i = 0 To GridData.RowCount - 1
            If Not (GridData.Rows(i).Cells(1).Value Is Nothing) Or Not GridData.Rows(i).Cells(2).Value Is Nothing Then
                b = True
                Exit For
            End If
        Next

        ' When every row is empty, an existing table is removed from the shape instead of being
        ' kept with empty entries.
        If Not b Then
            If m_objShape.Components(EyeShapeComponentTypes.SEYE_SHAPE_USER_VARIABLE_TABLE).Count > 0 Then
                Dim objVarTable As Object = m_objShape.Components(EyeShapeComponentTypes.SEYE_SHAPE_USER_VARIABLE_TABLE).Item(1)
                m_objShape.Components(EyeShapeComponentTypes.SEYE_SHAPE_USER_COMPONENT_TABLE).remove(objVarTable)
            End If
        Else
            ' Reuses the first existing table, or adds a new one when the shape has none.
            Dim objVarTable As Object = Nothing
            If m_objShape.Components(EyeShapeComponentTypes.SEYE_SHAPE_USER_VARIABLE_TABLE).Count > 0 Then
                objVarTable = m_objShape.Components(EyeShapeComponentTypes.SEYE_SHAPE_USER_VARIABLE_TABLE).Item(1)
            Else
                objVarTable = m_objShape.Components(EyeShapeComponentTypes.SEYE_SHAPE_USER_VARIABLE_TABLE).add()
            End If

            For i = 0 To GridData.RowCount - 1
                ' Cells that are still Nothing are not written, so the table keeps whatever value
                ' it already had at that index.
                If Not GridData.Rows(i).Cells(1).Value Is Nothing Then
                    objVarTable.Variable(EyeVariableComponentVariables.SEYE_VARIABLE_COMPONENT_STRING_VALUE, i).Value = GridData.Rows(i).Cells(1).Value
                End If
                If Not GridData.Rows(i).Cells(2).Value Is Nothing Then
                    ' Commas become periods because Val only reads a period as the decimal point,
                    ' so "2,5" becomes "2.5" and gives 2.5, while text such as "abc" gives 0.
                    objVarTable.Variable(EyeVariableComponentVariables.SEYE_VARIABLE_COMPONENT_VALUE, i).Value = Val(GridData.Rows(i).Cells(2).Value.ToString.Replace(",", "."))
                End If
            Next
        End If

    End Sub

End Class
