' Creates or edits a splined shaft part. The standard, diameter and material lists are filled from
' library files, the chosen values are copied onto the IPROSplinedShaft object passed in through
' SplinedShaft, and that object builds or updates the shape in the scene. Selecting a standard
' refills the diameter and material lists, and selecting a diameter reads that size's dimensions
' into fields that later feed the component. For a new part the shape is built as soon as the form
' loads, from the last saved settings, and is deleted again on close unless OK or Apply has set
' OnEdit. In edit mode the form is filled from the existing component instead, and GetUpdateMode
' decides whether a change rebuilds the geometry or only refreshes the bill of materials.
Imports System.IO
Public Class dlgSplinedShaft
    ''' <summary>
    ''' True when the dialog edits an existing part, or once OK or Apply has written the part. Load
    ''' uses it to choose between building a new part and filling the form, and FormClosing deletes
    ''' the shape only while it is False.
    ''' </summary>
    Private m_bOnEdit As Boolean
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Component being built or edited. It must be set through SplinedShaft before the form loads,
    ''' because Load, FormClosing and most handlers dereference it without a check.
    ''' </summary>
    Private m_cSplinedShaft As IPROSplinedShaft
    ''' <summary>
    ''' These four fields and m_strXCode hold the values for the selected diameter.
    ''' ComboDiam_SelectedIndexChanged reads them from the database, or updateDialog takes them from
    ''' the component, and updateComponent copies them into the component.
    ''' </summary>
    Private m_dblDiamExt As Double
    Private m_dblLenTooth As Double
    Private m_dblDiamMax As Double
    Private m_iNumTeeth As Integer
    Private m_strXCode As String
    Private Const WM_KEYDOWN = &H100
    Private Const WM_KEYUP = &H101
    ''' <summary>
    ''' Win32 calls used to give keyboard focus back to the host application window and to post a
    ''' key message to it.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Utils.setActiveLanguage()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    '---------------------------------------------------------------------------
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property
    '---------------------------------------------------------------------------
    Public WriteOnly Property SplinedShaft() As IPROSplinedShaft
        Set(ByVal value As IPROSplinedShaft)
            m_cSplinedShaft = value
        End Set
    End Property
    ''' <summary>
    ''' Restores the stored Tri-Ball choice and window position, fills the fixed lists, and then
    ''' either builds a new part from saved settings or loads the edited part's values.
    ''' </summary>
    Private Sub dlgSplinedShaft_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)
        ' A missing key defaults to 1, so Tri-Ball starts enabled, and any nonzero stored number
        ' reads as checked.
        ToggleTriBall.Checked = CBool(Val(GetSetting("IronPROXT-SplinedShaft", "Dialog", "TriBall", 1)))
        ' A stored position off every screen is pulled back. With a single screen 1920 wide, a
        ' saved Left of 2500 becomes 960.
        Me.Top = Val(GetSetting("IronPROXT-SplinedShaft", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-SplinedShaft", "Dialog", "Left", Me.Left))
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            ' A Top above the screen is placed at the top edge itself.
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        m_bOnInit = True
        initGridCustom()
        ' The order of these items fixes the index meanings used by
        ' ComboPNMode_SelectedIndexChanged and stored in the component's PartNumberAuto: 0 is
        ' automatic, followed by the three custom modes.
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
        ComboPNMode.SelectedIndex = 0
        '
        DataUtils.populateComboNorme(ComboNormative)
        ' For a new part, the saved settings select the standard, diameter and material, and each
        ' selection fills the next list. The part is created at once because it has no shape yet,
        ' and is then selected with Tri-Ball started. When editing, the form is filled from the
        ' component instead.
        If m_bOnEdit = False Then
            getSettings()
            updateComponent()
            Utils.SelectShapeInScene(m_cSplinedShaft.ShapePart)
            btnTriBall_Click(Nothing, Nothing)
        Else
            updateDialog()
        End If
        m_bOnInit = False
    End Sub

    ''' <summary>
    ''' Closing without OK or Apply removes the shape that Load created, and focus then goes back to
    ''' the host window.
    ''' </summary>
    Private Sub dlgSplinedShaft_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' With no shape the whole handler is left, so focus is not handed back either.
        If m_cSplinedShaft.ShapePart Is Nothing Then Exit Sub
        If m_bOnEdit = False Then '<------ delete shape if not saved
            If Not m_cSplinedShaft.ShapePart Is Nothing Then
                ' Errors while deleting are ignored so the dialog can still close.
                Try
                    Dim SceneUtils As New ICAOCommon.SceneUtils
                    SceneUtils.DeleteShape(m_cSplinedShaft.ShapePart)
                    SceneUtils = Nothing
                    Utils.ResetInteractor(m_cSplinedShaft.Page)
                Catch ex As Exception
                End Try
            End If
        End If
        Try
            'set focus on Ironcad interface
            Dim hWnd As Integer
            hWnd = m_cSplinedShaft.Page.application.HWND
            apiSetFocus(hWnd)
            ' When Tri-Ball is not wanted, the scene interactor is reset rather than left as it
            ' was.
            If Not ToggleTriBall.Checked Then
                Utils.ResetInteractor(m_cSplinedShaft.Page)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Also called directly from Load with Nothing arguments, so it must not use sender or e. The
    ''' key message is posted rather than sent, so the call returns without waiting for the host,
    ''' and only a key-down is posted.
    ''' </summary>
    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        Dim hWnd As Integer
        'set focus on Ironcad interface
        hWnd = m_cSplinedShaft.Page.application.HWND
        apiSetFocus(hWnd)

        'start Tri-Ball interactor
        Call apiPostMessage(hWnd, WM_KEYDOWN, 121, "")
    End Sub
    ''' <summary>
    ''' Stored immediately on every toggle, unlike the other settings, which wait for OK or Apply.
    ''' </summary>
    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting("IronPROXT-SplinedShaft", "Dialog", "TriBall", Val(ToggleTriBall.Checked))
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' The license file is looked for in the application folder, and the version passed has the
        ' form major.minor.revision, leaving out the build number.
        Dim IPROLic As New IPROMain.IPROLic(m_cSplinedShaft.IZBaseApp)
        IPROLic.showInformations(Utils.GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        IPROLic = Nothing
    End Sub

    ''' <summary>
    ''' m_bOnEdit is set before Close so the closing handler keeps the shape instead of deleting it.
    ''' Settings are saved only after the component has been updated.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        updateComponent()
        m_bOnEdit = True
        saveSettings()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Works like OK but keeps the dialog open. Later edits are compared against what was just
    ''' written, so pressing Apply again on an unchanged form does nothing.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        updateComponent()
        m_bOnEdit = True
        saveSettings()
    End Sub
    ''' <summary>
    ''' Runs on every diameter selection, including those made by getSettings, updateDialog and
    ''' populateComboMisure. It reads that size's row from the standard's dimension file into the
    ''' cached fields, using the selected item text as the key.
    ''' </summary>
    Private Sub ComboDiam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDiam.SelectedIndexChanged
        Dim NormItem As IPROSplinedShaft.NormativeData = ComboNormative.SelectedItem
        Dim strLibFolder As String = Utils.GetLibraryDBFolder()
        If strLibFolder.EndsWith("\") = False Then strLibFolder = strLibFolder & "\"
        Dim strDir As String = "SplinedShaft\"

        ' create data file path (e.g. DBLIB\SplinedShaft\SplinedShaft_UNI_7474_DIM.mdb
        Dim strDBPath As String = strLibFolder & strDir & NormItem.FileDim
        DataUtils.GetDataValues(strDBPath, ComboDiam.SelectedItem.ToString, m_dblDiamMax, m_dblLenTooth, m_iNumTeeth, m_dblDiamExt, m_strXCode, m_cSplinedShaft.SystemUnit)
        ' The external diameter box is shown only when the size defines one above zero.
        ' GetUpdateMode and updateComponent use this visibility to decide whether DiameterExt
        ' comes from the box or is 0.
        If m_dblDiamExt > 0 Then
            lblDiamExt.Visible = True
            txtExtDiam.Visible = True
            txtExtDiam.Text = m_dblDiamExt
        Else
            lblDiamExt.Visible = False
            txtExtDiam.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Reloads diameters and materials from the new standard's files, keeping the old selections
    ''' where they still exist. It then shows the standard's description and stores the dimension
    ''' file path in the tooltip that StatusLabelDatFile_Click opens.
    ''' </summary>
    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged
        populateComboMisure()
        populateComboMaterial()
        Dim NormItem As IPROSplinedShaft.NormativeData = ComboNormative.SelectedItem
        StatusLabel.Text = NormItem.Description

        Try
            Dim strLibFolder As String = Utils.GetLibraryDBFolder()
            If strLibFolder.EndsWith("\") = False Then strLibFolder = strLibFolder & "\"
            Dim strDir As String = "SplinedShaft\"

            ' create data file path (e.g. DBLIB\SplinedShaft\SplinedShaft_UNI_7474_DIM.mdb
            Dim strDBPath As String = strLibFolder & strDir & NormItem.FileDim
            StatusLabelDatFile.ToolTipText = strDBPath
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens the current dimension file in Notepad. The runas verb asks Windows for elevated
    ''' rights, and any failure, including a declined prompt, is ignored.
    ''' </summary>
    Private Sub StatusLabelDatFile_Click(sender As Object, e As System.EventArgs) Handles StatusLabelDatFile.Click
        If My.Computer.FileSystem.FileExists(StatusLabelDatFile.ToolTipText) Then
            Dim startInfo As ProcessStartInfo
            Try
                startInfo = New ProcessStartInfo("notepad.exe")
                startInfo.Arguments = StatusLabelDatFile.ToolTipText
                startInfo.Verb = "runas" 'PowerUserVerb 
                System.Diagnostics.Process.Start(startInfo)
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Works like the data file label, but for SplinedShaft.ini in the library folder. Nothing
    ''' happens when that file does not exist.
    ''' </summary>
    Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click
        Dim strLibFolder As String = ""
        strLibFolder = Utils.GetLibraryDBFolder()
        If strLibFolder.EndsWith("\") = False Then strLibFolder = strLibFolder & "\"
        Dim strLib As String = "SplinedShaft\SplinedShaft.ini"
        If My.Computer.FileSystem.FileExists(strLibFolder & strLib) Then
            Dim startInfo As ProcessStartInfo
            Try
                startInfo = New ProcessStartInfo("notepad.exe")
                startInfo.Arguments = strLibFolder & strLib
                startInfo.Verb = "runas" 'PowerUserVerb 
                System.Diagnostics.Process.Start(startInfo)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The prefix box is editable only while the prefix toggle is on.
    ''' </summary>
    Private Sub TogglePNPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TogglePNPrefix.CheckedChanged
        txtBOMPrefix.Enabled = TogglePNPrefix.Checked
    End Sub

    ''' <summary>
    ''' Index 0 locks both boxes, 1 unlocks both, 2 unlocks only the description and 3 only the part
    ''' number. Locked boxes are greyed.
    ''' </summary>
    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        If ComboPNMode.SelectedIndex = 0 Then
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then
            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then
            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White
        End If
    End Sub
    '---------------------------------------------------------------------------
    Private Sub getSettings()
        ' The standard is set first so its diameters and materials are loaded before their stored
        ' indexes are applied. Because all the reads share one Try, an index outside a list skips
        ' every setting after it.
        Try
            ComboNormative.SelectedIndex = Val(GetSetting("IronPROXT-SplinedShaft", "SplinedShaft", "IDNormative", 0))
            ComboDiam.SelectedIndex = Val(GetSetting("IronPROXT-SplinedShaft", "SplinedShaft", "IDMeasure", 0))
            txtLength.Text = Val(GetSetting("IronPROXT-SplinedShaft", "SplinedShaft", "Length", 100))
            ComboMaterial.SelectedIndex = Val(GetSetting("IronPROXT-SplinedShaft", "SplinedShaft", "IDMaterial", 0))
            ' Booleans are written as CInt values, so True is stored as -1, and any nonzero number
            ' reads back as True.
            TogglePNPrefix.Checked = CBool(Val(GetSetting("IronPROXT-SplinedShaft", "SplinedShaft", "AddPrefix", 0)))
            ToggleBOM.Checked = CBool(Val(GetSetting("IronPROXT-SplinedShaft", "SplinedShaft", "AddToBOM", 1)))
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-SplinedShaft", "SplinedShaft", "PNMode", 0))
            txtBOMPrefix.Text = GetSetting("IronPROXT-SplinedShaft", "SplinedShaft", "PNPrefix")
            ComboPartName.SelectedIndex = GetSetting("IronPROXT-SplinedShaft", "SplinedShaft", "PartNameMode", 0)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Called only from OK and Apply. It writes the window position that Load reads and the same
    ''' keys that getSettings reads.
    ''' </summary>
    Private Sub saveSettings()
        Try
            SaveSetting("IronPROXT-SplinedShaft", "Dialog", "Top", Me.Top)
            SaveSetting("IronPROXT-SplinedShaft", "Dialog", "Left", Me.Left)
            SaveSetting("IronPROXT-SplinedShaft", "SplinedShaft", "IDNormative", ComboNormative.SelectedIndex)
            SaveSetting("IronPROXT-SplinedShaft", "SplinedShaft", "IDMeasure", ComboDiam.SelectedIndex)
            SaveSetting("IronPROXT-SplinedShaft", "SplinedShaft", "IDMaterial", ComboMaterial.SelectedIndex)
            SaveSetting("IronPROXT-SplinedShaft", "SplinedShaft", "AddPrefix", CInt(TogglePNPrefix.Checked))
            SaveSetting("IronPROXT-SplinedShaft", "SplinedShaft", "AddToBOM", CInt(ToggleBOM.Checked))
            SaveSetting("IronPROXT-SplinedShaft", "SplinedShaft", "PNMode", ComboPNMode.SelectedIndex)
            SaveSetting("IronPROXT-SplinedShaft", "SplinedShaft", "PNPrefix", txtBOMPrefix.Text)
            SaveSetting("IronPROXT-SplinedShaft", "SplinedShaft", "PartNameMode", ComboPartName.SelectedIndex)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The grid gets a fixed 25 rows that users cannot extend. updateComponent adds rows in steps
    ''' of five when the component returns more entries.
    ''' </summary>
    Private Sub initGridCustom()
        With GridCustom
            .ColumnCount = 2
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .Rows.Clear()
            .Rows.Add(25)
            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE
            .ClearSelection()
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds the diameter list for the selected standard and reselects the previous size,
    ''' falling back to the first entry. Any error, such as no standard being selected, is ignored.
    ''' </summary>
    Private Sub populateComboMisure()
        Try
            Dim strOldValue As String = ""
            If ComboDiam.SelectedItem IsNot Nothing Then strOldValue = ComboDiam.SelectedItem.ToString
            Dim NormItem As IPROSplinedShaft.NormativeData = ComboNormative.SelectedItem

            ' get DB folder (only library filename is stored)
            Dim strLibFolder As String = Utils.GetLibraryDBFolder()
            If strLibFolder.EndsWith("\") = False Then strLibFolder = strLibFolder & "\"
            Dim strDir As String = "SplinedShaft\"

            ' create data file path (e.g. DBLIB\SplinedShaft\SplinedShaft_UNI_7474_DIM.mdb
            Dim strDBPath As String = strLibFolder & strDir & NormItem.FileDim

            DataUtils.populateComboDiam(ComboDiam, strDBPath)

            ' FindString picks the first item whose text starts with the old value.
            If strOldValue <> "" Then
                Dim si As Integer = ComboDiam.FindString(strOldValue)
                If si >= 0 Then
                    ComboDiam.SelectedIndex = si
                Else
                    ComboDiam.SelectedIndex = 0
                End If
            Else
                ComboDiam.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills the material list from the standard's material file in the material folder. The
    ''' selection changes only when DataUtils reports that the list was filled.
    ''' </summary>
    Private Sub populateComboMaterial()
        Dim strMatFolder As String = Utils.GetMaterialFolder()
        If strMatFolder.EndsWith("\") = False Then strMatFolder = strMatFolder & "\"
        Dim strOldValue As Object = ComboMaterial.SelectedItem
        Dim NormItem As IPROSplinedShaft.NormativeData = ComboNormative.SelectedItem
        Dim strDBPath As String = strMatFolder & NormItem.FileMat
        If DataUtils.populateComboMaterial(strDBPath, ComboMaterial) Then
            If strOldValue <> "" Then
                Dim si As Integer = ComboMaterial.FindString(strOldValue)
                ' A match at index 0 and no match both end at index 0, so the outcome is simply
                ' the found item or the first one.
                If si > 0 Then
                    ComboMaterial.SelectedIndex = si
                Else
                    ComboMaterial.SelectedIndex = 0
                End If
            Else
                ComboMaterial.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Geometry fields are checked before BOM fields, so a form with both kinds of change still
    ''' returns the rebuild value. A missing shape returns the create value at once.
    ''' </summary>
    Private Function GetUpdateMode() As Integer
        ' 0 = no update
        ' 1 = create part
        ' 2 = update bom
        If m_cSplinedShaft.ShapePart Is Nothing Then
            Return 1
        Else
            Dim NormItem As IPROSplinedShaft.NormativeData = ComboNormative.SelectedItem
            Dim strFileData As String = NormItem.FileDim
            If m_cSplinedShaft.FileData <> strFileData Then
                Return 1
            ElseIf m_cSplinedShaft.Normative <> NormItem.Name Then
                Return 1
            ElseIf m_cSplinedShaft.NormativeDescription <> NormItem.Description Then
                Return 1
            ElseIf m_cSplinedShaft.DiameterMin <> Val(ComboDiam.SelectedItem.ToString) Then
                Return 1
            ElseIf m_cSplinedShaft.DiameterMax <> m_dblDiamMax Then
                Return 1
            ElseIf m_cSplinedShaft.Lenght <> Val(txtLength.Text.Replace(",", ".")) Then
                Return 1
            ElseIf m_cSplinedShaft.LenTooth <> m_dblLenTooth Then
                Return 1
            ElseIf m_cSplinedShaft.NumDenti <> m_iNumTeeth Then
                Return 1
            Else

                ' A change in whether the size has an external diameter forces a rebuild, even
                ' when the stored and shown numbers match.
                If m_cSplinedShaft.DiameterExt > 0 Then
                    If Not txtExtDiam.Visible Then
                        Return 1
                    End If

                Else
                    If txtExtDiam.Visible Then
                        Return 1
                    End If
                End If
                '------------------------------------------------------- bom updates
                If m_cSplinedShaft.DiameterExt <> Val(txtExtDiam.Text.Replace(",", ".")) Then
                    ' This is reached only when all earlier geometry matched. A changed external
                    ' diameter still rebuilds, while every field after it only refreshes the BOM.
                    Return 1
                ElseIf m_cSplinedShaft.CodeConf <> NormItem.CodeConf Then
                    Return 2
                ElseIf m_cSplinedShaft.DescrConf <> NormItem.DescrConf Then
                    Return 2
                ElseIf m_cSplinedShaft.AddPrefixTOPartNumber <> TogglePNPrefix.Checked Then
                    Return 2
                ElseIf m_cSplinedShaft.AddToBOM <> ToggleBOM.Checked Then
                    Return 2
                ElseIf m_cSplinedShaft.PartNumberAuto <> ComboPNMode.SelectedIndex Then
                    Return 2
                ElseIf m_cSplinedShaft.PartNameMode <> ComboPartName.SelectedIndex Then
                    Return 2
                ElseIf m_cSplinedShaft.Material <> ComboMaterial.SelectedItem Then
                    ' Material is treated as BOM data here, although updateComponent also
                    ' recomputes the density from it.
                    Return 2
                ElseIf m_cSplinedShaft.PartNumber <> txtPN.Text Then
                    Return 2
                ElseIf m_cSplinedShaft.Description <> txtDescr.Text Then
                    Return 2
                ElseIf m_cSplinedShaft.PrefixPartNumber <> txtBOMPrefix.Text Then
                    Return 2
                Else
                    Dim tCustom As IPROSplinedShaft.tCustomData() = m_cSplinedShaft.CustomData
                    If Not tCustom Is Nothing Then
                        ' Each row i is compared with tCustom(i); a grid with more rows than the
                        ' array (grown by updateComponent) counts as changed.
                        If GridCustom.Rows.Count > tCustom.Length Then Return 2
                        For i As Integer = 0 To GridCustom.Rows.Count - 1
                            ' Empty cells hold Nothing, which compares equal to an empty string in
                            ' these Visual Basic comparisons.
                            If GridCustom.Rows(i).Cells(0).Value <> tCustom(i).strTitle Or _
                                GridCustom.Rows(i).Cells(1).Value <> tCustom(i).strValue Then
                                Return 2
                            End If
                        Next
                    End If
                End If
            End If
            Return 0 'no update
        End If
    End Function
    ''' <summary>
    ''' Pushes every form value into the component when GetUpdateMode reports a change. It then
    ''' creates, rebuilds or re-labels the part, and copies back the description, part number and
    ''' custom data that the component may have changed.
    ''' </summary>
    Private Sub updateComponent()
        Dim eUpdateMode As Integer = GetUpdateMode()
        If eUpdateMode = 0 Then Exit Sub 'no need to update

        Dim NormItem As IPROSplinedShaft.NormativeData = ComboNormative.SelectedItem
        Dim strFileData As String = NormItem.FileDim
        m_cSplinedShaft.Normative = NormItem.Name
        m_cSplinedShaft.NormativeDescription = NormItem.Description
        m_cSplinedShaft.FileData = strFileData
        m_cSplinedShaft.Material = ComboMaterial.SelectedItem
        m_cSplinedShaft.CodeConf = NormItem.CodeConf
        m_cSplinedShaft.DescrConf = NormItem.DescrConf
        m_cSplinedShaft.XCode = m_strXCode
        Dim strMatFolder As String = Utils.GetMaterialFolder()
        If strMatFolder.EndsWith("\") = False Then strMatFolder = strMatFolder & "\"
        Dim sDBPath As String = strMatFolder & NormItem.FileMat
        ' Density is looked up by the selected material name in the same material file the list
        ' was filled from.
        m_cSplinedShaft.Density = DataUtils.GetMaterialDensity(sDBPath, ComboMaterial.SelectedItem)

        m_cSplinedShaft.AddPrefixTOPartNumber = TogglePNPrefix.Checked
        m_cSplinedShaft.AddToBOM = ToggleBOM.Checked

        ' The minimum diameter is the leading number of the diameter item text, as read by Val.
        m_cSplinedShaft.DiameterMin = Val(ComboDiam.SelectedItem.ToString)
        m_cSplinedShaft.DiameterMax = m_dblDiamMax
        ' Commas become dots because Val reads only a dot as the decimal separator. With the
        ' replace, "12,5" gives 12.5; without it, Val would stop at the comma and give 12.
        m_cSplinedShaft.Lenght = Val(txtLength.Text.Replace(",", "."))
        m_cSplinedShaft.LenTooth = m_dblLenTooth
        m_cSplinedShaft.NumDenti = m_iNumTeeth

        If txtExtDiam.Visible Then
            m_cSplinedShaft.DiameterExt = Val(txtExtDiam.Text.Replace(",", "."))
        Else
            m_cSplinedShaft.DiameterExt = 0
        End If
        m_cSplinedShaft.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cSplinedShaft.PartNameMode = ComboPartName.SelectedIndex
        m_cSplinedShaft.PartNumber = txtPN.Text
        m_cSplinedShaft.Description = txtDescr.Text
        m_cSplinedShaft.PrefixPartNumber = txtBOMPrefix.Text
        ' The array's upper bound is RowCount, so it has one element more than the grid has rows.
        ' With 25 rows it holds 26 entries, and the last one stays empty.
        Dim tCustom(GridCustom.RowCount) As IPROSplinedShaft.tCustomData
        If Not tCustom Is Nothing Then
            For i As Integer = 0 To GridCustom.Rows.Count - 1
                tCustom(i).strTitle = GridCustom.Rows(i).Cells(0).Value
                tCustom(i).strValue = GridCustom.Rows(i).Cells(1).Value
            Next
        End If
        m_cSplinedShaft.CustomData = tCustom
        ' With no shape the part is created. With a shape, mode 1 rebuilds the geometry inside the
        ' existing part, and mode 2 only rewrites its BOM information.
        If m_cSplinedShaft.ShapePart Is Nothing Then
            m_cSplinedShaft.Create()
        Else
            If eUpdateMode = 1 Then
                m_cSplinedShaft.CreateInPart()
            Else
                m_cSplinedShaft.setBOMInformations()
            End If
        End If

        txtDescr.Text = m_cSplinedShaft.Description
        txtPN.Text = m_cSplinedShaft.PartNumber
        tCustom = m_cSplinedShaft.CustomData
        ' Only entries with both a title and a value are shown, each at its own index, so empty
        ' entries leave gaps in the grid.
        If Not tCustom Is Nothing Then
            For i As Integer = 0 To tCustom.Length - 1
                If tCustom(i).strTitle <> "" And tCustom(i).strValue <> "" Then
                    ' When an entry reaches the last row, five rows are added. With 25 rows, an
                    ' entry at index 24 grows the grid to 30.
                    If i >= GridCustom.RowCount - 1 Then GridCustom.Rows.Add(5)
                    GridCustom.Rows(i).Cells(0).Value = tCustom(i).strTitle
                    GridCustom.Rows(i).Cells(1).Value = tCustom(i).strValue
                End If
            Next
        End If
        ' The page is refreshed so the scene shows the new or updated part.
        m_cSplinedShaft.Page.update()
    End Sub

    ''' <summary>
    ''' Fills the form from an existing component. Selecting the standard reloads the lists, and
    ''' selecting the diameter overwrites the cached fields from the database. The component's own
    ''' values are therefore copied into those fields afterwards, so they take precedence.
    ''' </summary>
    Private Sub updateDialog()
        DataUtils.populateComboNorme(ComboNormative)
        Dim iIndex As Integer = ComboNormative.FindStringExact(m_cSplinedShaft.Normative)
        If iIndex >= 0 Then ComboNormative.SelectedIndex = iIndex

        ' DiameterMin is converted to text and matched by prefix against the diameter items.
        iIndex = ComboDiam.FindString(m_cSplinedShaft.DiameterMin)
        If iIndex >= 0 Then ComboDiam.SelectedIndex = iIndex

        iIndex = ComboMaterial.FindStringExact(m_cSplinedShaft.Material)
        If iIndex >= 0 Then ComboMaterial.SelectedIndex = iIndex
        'update fastner related settings
        TogglePNPrefix.Checked = m_cSplinedShaft.AddPrefixTOPartNumber
        ToggleBOM.Checked = m_cSplinedShaft.AddToBOM
        ComboPNMode.SelectedIndex = m_cSplinedShaft.PartNumberAuto
        ComboPartName.SelectedIndex = m_cSplinedShaft.PartNameMode
        txtBOMPrefix.Text = m_cSplinedShaft.PrefixPartNumber
        txtDescr.Text = m_cSplinedShaft.Description
        txtPN.Text = m_cSplinedShaft.PartNumber
        Dim tCustom As IPROSplinedShaft.tCustomData() = m_cSplinedShaft.CustomData
        If Not tCustom Is Nothing Then
            For i As Integer = 0 To tCustom.Length - 1
                If tCustom(i).strTitle <> "" And tCustom(i).strValue <> "" Then
                    ' Entries are written by index into the existing rows. Unlike updateComponent,
                    ' no rows are added here.
                    GridCustom.Rows(i).Cells(0).Value = tCustom(i).strTitle
                    GridCustom.Rows(i).Cells(1).Value = tCustom(i).strValue
                End If
            Next
        End If
        m_dblDiamExt = m_cSplinedShaft.DiameterExt
        m_dblDiamMax = m_cSplinedShaft.DiameterMax
        m_dblLenTooth = m_cSplinedShaft.LenTooth
        m_iNumTeeth = m_cSplinedShaft.NumDenti
        ' The box text is set even when the box is hidden; its visibility was already decided by
        ' the diameter selection above.
        txtExtDiam.Text = m_cSplinedShaft.DiameterExt
        txtLength.Text = m_cSplinedShaft.Lenght
    End Sub

    ''' <summary>
    ''' An empty, non-numeric or zero length becomes 100, the same default that getSettings uses.
    ''' For example, "abc" gives Val 0 and is replaced.
    ''' </summary>
    Private Sub txtLength_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLength.Validated
        Try
            If Val(txtLength.Text.Replace(",", ".")) = 0 Then
                txtLength.Text = "100"
            End If
        Catch ex As Exception
            txtLength.Text = "100"
        End Try
    End Sub

    ''' <summary>
    ''' A zero entry, or one not larger than the maximum diameter, becomes 1.5 times that maximum.
    ''' With a maximum of 20, an entry of 18 becomes 30.
    ''' </summary>
    Private Sub txtExtDiam_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExtDiam.Validated
        Try
            If Val(txtExtDiam.Text.Replace(",", ".")) = 0 Or Val(txtExtDiam.Text.Replace(",", ".")) <= m_dblDiamMax Then
                txtExtDiam.Text = m_dblDiamMax * 1.5
            End If
        Catch ex As Exception
            txtExtDiam.Text = m_dblDiamMax * 1.5
        End Try
    End Sub

 
End Class
