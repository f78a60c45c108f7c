''' <summary>
''' Shows the numeric parameters of the first selected item on a CAD page in a two-column name/value
''' grid, lets the user edit them, and writes them back to that item by name. ICPage must supply the
''' page before either button is used, because both button handlers read its selection. InitGrid
''' resets the grid on load and before each read. The dialog's position and size are restored from
''' VB registry settings on Load and saved again on FormClosing.
''' </summary>
Public Class dlgParams

    ''' <summary>
    ''' Late-bound page object, set only through ICPage; both button handlers call SelectedItems on
    ''' it.
    ''' </summary>
    Private m_objPage As Object

    Sub New()
        Call setActiveLanguage()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public WriteOnly Property ICPage() As Object
        Set(ByVal value As Object)
            m_objPage = value
        End Set
    End Property

    Private Sub dlgParams_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each saved value falls back to the form's current value when no setting exists yet, and
        ' Val turns the stored string back into a number.
        Me.Top = Val(GetSetting("IronPROXT-IPROSetParameters", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-IPROSetParameters", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-IPROSetParameters", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-IPROSetParameters", "Dialog", "Height", Me.Height))

        ' These bounds are those of all screens together, so only a window saved beyond their right
        ' or bottom edge is moved back onto the primary screen.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        ' The virtual screen's origin can be negative when a monitor sits left of or above the
        ' primary one, so the left and top edges are clamped to that origin rather than to zero.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        InitGrid()
    End Sub

    Private Sub dlgParams_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' This runs on every close path, including Cancel, which only calls Close.
        SaveSetting("IronPROXT-IPROSetParameters", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-IPROSetParameters", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-IPROSetParameters", "Dialog", "Width", Me.Width)
        SaveSetting("IronPROXT-IPROSetParameters", "Dialog", "Height", Me.Height)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    
    Private Sub btnGetParams_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetParams.Click
        InitGrid()
        ' Only the first selected item is used, since the COM collection is 1-based; with nothing
        ' selected the grid stays as InitGrid just left it, empty.
        If m_objPage.SelectedItems(CType(1, IronCADCOMInterop.EyeSelectedItemsTypes)).Count > 0 Then
            Dim objShape As Object = m_objPage.SelectedItems(CType(1, IronCADCOMInterop.EyeSelectedItemsTypes)).item(1)
            Dim arrParamShapes As New ArrayList
            Call ParamUtils.GetParamsInShape(objShape, arrParamShapes, False)
            ' n counts grid rows across all returned shapes, so their parameters are appended one
            ' after another; shapes with 2 and 3 parameters fill rows 0 to 4.
            Dim n = 0
            For i = 0 To arrParamShapes.Count - 1
                Dim objParamShape As Object = arrParamShapes(i)
                ' GetParameterAt maps the 1-based position p to the index that ParameterName and
                ' Parametervalue expect.
                For p As Integer = 1 To objParamShape.NumberOfParameters
                    Dim ParamIndex As Long = objParamShape.GetParameterAt(p)
                    Dim ParamName As String = objParamShape.ParameterName(ParamIndex)
                    Dim ParamValue As Double = objParamShape.Parametervalue(ParamIndex)

                    ' The grid allows user-added rows, so Rows.Add inserts just before the blank
                    ' new row; after the clear in InitGrid, the inserted row is at index n.
                    GridParams.Rows.Add()
                    GridParams.Rows(n).Cells(0).Value = ParamName
                    GridParams.Rows(n).Cells(1).Value = ParamValue

                    n += 1
                Next
            Next
        End If
    End Sub

    Private Sub btnSetParams_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetParams.Click
        If m_objPage.SelectedItems(CType(1, IronCADCOMInterop.EyeSelectedItemsTypes)).Count > 0 Then
            Dim objShape As Object = m_objPage.SelectedItems(CType(1, IronCADCOMInterop.EyeSelectedItemsTypes)).item(1)

            ' The trailing blank new row is included; its empty name converts to a string equal to
            ' "" and is skipped, while a value that will not convert to Double throws and that row
            ' is passed over.
            For n = 0 To GridParams.Rows.Count - 1
                Try
                    Dim sParamName As String = GridParams.Rows(n).Cells(0).Value
                    Dim dParamValue As Double = GridParams.Rows(n).Cells(1).Value

                    If sParamName <> "" Then
                        ' Each named row is written back as a length parameter.
                        Call ParamUtils.SetLengthParamInShape(objShape, sParamName, dParamValue, "")
                    End If
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    Private Sub InitGrid()
        With GridParams
            .Enabled = True
            .ColumnCount = 2
            ' Clearing here drops rows from an earlier read before new ones are appended.
            .Rows.Clear()

            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = True 'id column
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            .RowHeadersWidth = 22

            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = True

            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

            ' The name column stays at a fixed 80 pixels while the value column fills the
            ' remaining width.
            .Columns(0).Width = 80

            .ClearSelection()
            .Refresh()
        End With
    End Sub
End Class
