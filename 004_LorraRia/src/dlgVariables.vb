''' <summary>
''' A dialog for editing a shape's numbered variables, its authored state and its mirror flag, all
''' through late-bound calls on the shape object. The caller assigns Shape before the form loads.
''' Load restores the saved window geometry, builds a 401-row grid, fills it from the shape's first
''' variable set, reads both toggles and shows the shape normal. The toggles write to the shape as
''' soon as they change, while grid edits are written only by OK. Cancel discards grid edits but
''' leaves any toggle changes in place.
''' </summary>
Public Class dlgVariables
    ''' <summary>
    ''' Late-bound, so every member call on it is resolved at run time; PopulateGrid and getnormal
    ''' are not wrapped in Try, so Load throws if this is still Nothing.
    ''' </summary>
    Private m_objShape As Object

    Public WriteOnly Property Shape() As Object
        Set(ByVal value As Object)
            m_objShape = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        Call setActiveLanguage()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub dlgVariables_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' GetSetting returns the current value when nothing is saved, and Val turns a non-numeric
        ' saved string into 0.
        Me.Top = Val(GetSetting("IronPROXT-IPROSetVariables", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-IPROSetVariables", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-IPROSetVariables", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-IPROSetVariables", "Dialog", "Height", Me.Height))

        ' A saved position off every screen is pulled back. A Left or Top past the edge of all
        ' screens moves to half the primary screen size. A Top above every screen is placed at
        ' their top edge.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        ' Must run before PopulateGrid, which loops over GridData.RowCount and would see no rows
        ' until InitGrid adds them.
        Call InitGrid()

        Call PopulateGrid()

        Try
            ' Setting Checked raises ToggleAuthoredState_CheckedChanged, which writes the same
            ' value straight back; if the property read fails, the box keeps its designer state.
            ToggleAuthoredState.Checked = m_objShape.AuthoredState
        Catch ex As Exception

        End Try

        Try
            ' Uses the first transform component (index 1); any failure, such as a missing
            ' transform, leaves the mirror box unchecked.
            Dim objTransform = m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ITYPE_TRANSFORM).Item(1)
            If objTransform.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.EPOSANCHVAR_MIRROR).value Then
                ToggleMirrored.Checked = True
            End If
        Catch ex As Exception

        End Try

        Dim dx As Double
        Dim dy As Double
        Dim dz As Double

        ' dx, dy and dz are filled through by-reference arguments of the late-bound call.
        m_objShape.getnormal(dx, dy, dz)
        StatusLabel.Text = "Normal : " & dx & " ; " & dy & " ; " & dz
    End Sub

    ''' <summary>
    ''' Runs on every close, including after OK and Cancel, so geometry is saved either way.
    ''' </summary>
    Private Sub dlgCustoms_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting("IronPROXT-IPROSetVariables", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-IPROSetVariables", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-IPROSetVariables", "Dialog", "Width", Me.Width)
        SaveSetting("IronPROXT-IPROSetVariables", "Dialog", "Height", Me.Height)
    End Sub

    ''' <summary>
    ''' Closes without calling UpdateVariables, so no grid edits reach the shape.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Call UpdateVariables()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Column 0 shows the row index, column 1 the label and column 2 the value.
    ''' </summary>
    Private Sub InitGrid()

        With GridData
            .Enabled = True
            .ColumnCount = 3
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = True

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            .RowHeadersWidth = 22

            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False

            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

            .Columns(0).Width = 50
            .Columns(2).Width = 55


            ' Rows 0 to 400 each stand for the variable of the same index in PopulateGrid and
            ' UpdateVariables.
            .Rows.Add(401)

            For i = 0 To 400
                GridData.Rows(i).Cells(0).Value = i
            Next

            .ClearSelection()
            .Refresh()

        End With

    End Sub

    Private Sub PopulateGrid()

        ' Only the first variable set is read; with none, the label and value cells stay empty.
        If m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ITYPE_VARIABLESET).Count > 0 Then
            Dim objVarSet = m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ITYPE_VARIABLESET).Item(1)
            For i = 0 To GridData.RowCount - 1


                GridData.Rows(i).Cells(0).Value = i


                GridData.Rows(i).Cells(1).Value = objVarSet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EVARVAR_LABEL, i).Value
                ' A value of 0 is shown as an empty cell, and UpdateVariables writes an empty cell
                ' back as 0, so the two mean the same.
                If objVarSet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EVARVAR_VALUE, i).Value <> 0 Then
                    GridData.Rows(i).Cells(2).Value = objVarSet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EVARVAR_VALUE, i).Value
                End If
            Next

        End If

    End Sub

    Private Sub UpdateVariables()

        ' Becomes True as soon as any row has a label or a value.
        Dim ModelVariables As Boolean = False

        For i = 0 To GridData.RowCount - 1
            If GridData.Rows(i).Cells(1).Value IsNot Nothing Or GridData.Rows(i).Cells(2).Value IsNot Nothing Then
                ModelVariables = True
                Exit For
            End If
        Next
        ' With every row empty, an existing variable set is removed from the shape instead of
        ' being saved with blank entries.
        If Not ModelVariables Then
            Dim objVarSet
            If m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ITYPE_VARIABLESET).Count > 0 Then
                objVarSet = m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ITYPE_VARIABLESET).Item(1)
                m_objShape.Components(CType(43, IronCADCOMInterop.EyeShapeComponentTypes)).remove(objVarSet)
            End If
        Else
            Dim objVarSet

            If m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ITYPE_VARIABLESET).Count > 0 Then
                objVarSet = m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ITYPE_VARIABLESET).Item(1)
            Else
                ' Creates a variable set when the shape has none, so the writes below have a
                ' target.
                objVarSet = m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ITYPE_VARIABLESET).add
            End If

            ' All 401 indices are written, so a cleared row overwrites what was stored at that
            ' index with "" and 0.
            For i = 0 To GridData.RowCount - 1

                If GridData.Rows(i).Cells(1).Value IsNot Nothing Then
                    objVarSet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EVARVAR_LABEL, i).Value = GridData.Rows(i).Cells(1).Value
                Else
                    objVarSet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EVARVAR_LABEL, i).Value = ""
                End If


                If GridData.Rows(i).Cells(2).Value IsNot Nothing Then
                    ' Val accepts only a dot as decimal separator, so "2,5" becomes "2.5" and then
                    ' 2.5; Val stops at the first character it cannot parse, so "3x" gives 3 and
                    ' "abc" gives 0.
                    objVarSet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EVARVAR_VALUE, i).value = Val(GridData.Rows(i).Cells(2).Value.ToString.Replace(",", "."))
                Else
                    objVarSet.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EVARVAR_VALUE, i).value = 0
                End If


            Next
        End If

    End Sub

    Private Sub ToggleAuthoredState_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleAuthoredState.CheckedChanged
        ' Skips the write while no shape is assigned; a failed write is ignored and the box keeps
        ' its new state.
        If m_objShape IsNot Nothing Then
            Try
                m_objShape.AuthoredState = ToggleAuthoredState.Checked
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub ToggleMirrored_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleMirrored.CheckedChanged
        If m_objShape IsNot Nothing Then
            Try
                Dim objTransform = m_objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ITYPE_TRANSFORM).Item(1)
                ' The mirror variable is stored as 1 when checked and 0 when not.
                If ToggleMirrored.Checked Then
                    objTransform.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.EPOSANCHVAR_MIRROR).value = 1
                Else
                    objTransform.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.EPOSANCHVAR_MIRROR).value = 0
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
