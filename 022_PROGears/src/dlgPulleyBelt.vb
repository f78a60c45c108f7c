''' <summary>
''' A dialog that sets up a belt running over pulleys in the IronCAD scene and edits its part
''' number, description, BOM inclusion and custom properties. On load it restores the window
''' position and stored options. For a new belt it also takes dimensions and codes from the first
''' pulley, then creates the part. OK and Apply call updateComponent, which uses GetUpdateMode to
''' choose between creating the part, updating it, or doing nothing, and then save settings. The
''' shared flag m_bOnEdit picks the load path and decides whether FormClosed deletes the shape, so a
''' new belt that is closed without OK or Apply is removed from the scene.
''' </summary>
Public Class dlgPulleyBelt

    ''' <summary>
    ''' True when the caller opens the dialog on an existing belt, or once OK or Apply has run;
    ''' while it is False, closing the form deletes the belt's shape.
    ''' </summary>
    Dim m_bOnEdit As Boolean
    ''' <summary>
    ''' Set True only while the Load handler runs.
    ''' </summary>
    Dim m_bOnInit As Boolean
    ''' <summary>
    ''' The belt being edited, supplied through Belt; Load skips all belt setup when it is Nothing,
    ''' but the Info button uses it without a check.
    ''' </summary>
    Dim m_cBelt As BeltPulley

#Region " Costruttori "

    Public Sub New()

        ' Runs before InitializeComponent, so whatever it sets is already in place when the
        ' designer controls are created.
        Utils.setActiveLanguage()
        Me.InitializeComponent()
    End Sub

#End Region

#Region " Proprieta' "

    ''' <summary>
    ''' Must be assigned before the form loads, because Load reads the belt only once.
    ''' </summary>
    Public WriteOnly Property Belt() As BeltPulley
        Set(ByVal cBelt As BeltPulley)
            m_cBelt = cBelt
        End Set
    End Property

    ''' <summary>
    ''' Setting True before showing makes Load only restore the part-name toggle and refresh the
    ''' fields, and keeps the shape when the form closes.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal bValue As Boolean)
            m_bOnEdit = bValue
        End Set
    End Property

#End Region

#Region " Eventi "

    Private Sub dlgPulleyBelt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)

        ' Setto la posizione della finestra
        Me.Top = Val(GetSetting("IronPROXT-Gears", "Dialog", "Top", CStr(Me.Top)))
        ' The registry default is the current position, so the first run keeps the designer's
        ' placement; Val turns a stored string such as "120" into a number.
        Me.Left = Val(GetSetting("IronPROXT-Gears", "Dialog", "Left", CStr(Me.Left)))

        ' controllo che il form non esca dallo schermo
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            ' A window stored beyond the right edge moves to half the primary screen width: Left
            ' 5000 on a 1920-wide screen becomes 960.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            ' The virtual screen origin can be negative with monitors to the left, so the window
            ' is clamped to it rather than to zero.
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        m_bOnInit = True

        ' Initialize grid Custom
        initGridCustom()

        ' Item order gives the mode numbers 0 to 3 used by ComboPNMode_SelectedIndexChanged,
        ' GetUpdateMode, updateComponent and the PNMode setting; setting index 0 also fires the
        ' change handler, which locks both text boxes.
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
        ComboPNMode.SelectedIndex = 0

        If Not m_bOnEdit Then

            If Not (m_cBelt Is Nothing) Then

                Dim dThickness As Double = 0
                Dim sCode As String = ""
                Dim sDescription As String = ""
                Dim sPN As String = ""

                ' A copy of the first pulley is used for the catalogue lookup, which fills the
                ' four locals by reference.
                Dim pPulley As New Pulley(m_cBelt.Pulleys(0))
                DataUtils.GetPulleyBeltDimensions(pPulley, dThickness, sCode, sDescription, sPN)
                ' The belt takes its type, width and pitch from the pulley and its thickness from
                ' the catalogue.
                m_cBelt.Type = pPulley.Type
                m_cBelt.Thickness = dThickness
                m_cBelt.LarghezzaCinghia = pPulley.LarghezzaCinghia
                m_cBelt.Passo = pPulley.Passo

                ' load settings from registry
                getSettings()
                ' write in the component
                updateComponent()
                ' code
                m_cBelt.Code = sCode
                ' getSettings runs before updateComponent so the stored mode, prefix and BOM
                ' toggle apply when the part is first created; the codes are stored afterwards.
                m_cBelt.CodeConf = sPN
                ' CodeConf keeps the raw expression so updateComponent can evaluate it again
                ' later, while PartNumber holds the evaluated result.
                m_cBelt.PartNumber = m_cBelt.EvaluateExpressionCode(sPN)
                m_cBelt.Description = sDescription
                m_cBelt.setBOMInformations()
                ' UpdateDialog ends by reloading part number and description from the part, so the
                ' text boxes show what the part really holds.
                UpdateDialog()

            End If

        Else

            ' Values are saved as CStr(CInt(...)), that is "-1" or "0", and both convert directly
            ' to Boolean.
            TogglePartNameUsingDescr.Checked = CType(GetSetting("IronPROXT-Gears", "Gears", "PartNameUsingDescr", CStr(0)), Boolean)
            UpdateDialog()

        End If

        m_bOnInit = False

    End Sub

    Private Sub dlgPulleyBelt_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' With no belt or no shape there is nothing to delete or refocus.
        If m_cBelt Is Nothing Then
            Exit Sub
        End If
        If m_cBelt.ShapePart Is Nothing Then
            Exit Sub
        End If

        ' controllo se
        If Not m_bOnEdit Then
            ' Reached only for a belt that was never confirmed, so cancelling a new belt removes
            ' its preview shape; deletion errors are ignored.
            If Not (m_cBelt.ShapePart Is Nothing) Then
                Try
                    Dim scUtils As New ICAOCommon.SceneUtils
                    scUtils.DeleteShape(m_cBelt.ShapePart)
                    scUtils = Nothing
                Catch ex As Exception

                End Try
            End If
        End If

        ' setto il focus sulla window di IronCAD
        Try
            ' Hands keyboard focus back to the host application window through the SetFocus API;
            ' failures are ignored.
            Dim hwnd As Integer = m_cBelt.ICPage.application.HWND
            apiSetFocus(hwnd)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub dlgPulleyBelt_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.MouseEnter

    End Sub

#End Region

#Region " Bottoni "

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The part is written first; the flag is then set so FormClosed keeps the shape, and
        ' saveSettings stores the current window position before closing.
        updateComponent()
        m_bOnEdit = True
        saveSettings()
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Same as OK without closing; a second Apply with nothing changed gets mode 0 from
        ' GetUpdateMode and leaves the part alone.
        updateComponent()
        m_bOnEdit = True
        saveSettings()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim Lic As New IPROMain.IPROLic(m_cBelt.IZBaseApp)
        ' The version is passed as "Major.Minor.Revision" together with the license file in the
        ' application folder.
        Lic.showInformations(Utils.GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        Lic = Nothing
    End Sub

#End Region

    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        ' Mode 0 locks both fields, mode 1 unlocks both, mode 2 unlocks only the description and
        ' mode 3 only the part number, matching which fields updateComponent regenerates.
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

    Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click
        ' open the CAT file
        Dim pPulley As Pulley
        Dim sCatFileName As String

        Try
            pPulley = New Pulley(m_cBelt.Pulleys(0))
            sCatFileName = Utils.GetNormeFolder()
            If Not sCatFileName.EndsWith("\") Then
                sCatFileName = sCatFileName & "\"
            End If
            ' The catalogue file is named after the pulley type, so type X opens
            ' Norme\Gears\Belts\Pulleys\Belts_X.dat under the standards folder.
            sCatFileName = sCatFileName & "Norme\Gears\Belts\Pulleys\" & "Belts_" & pPulley.Type & ".dat"
            If My.Computer.FileSystem.FileExists(sCatFileName) Then
                Try
                    ' è inutile gestire risposta applicazione / estensione file

                    'http://msdn.microsoft.com/en-us/library/aa273219%28v=vs.60%29.aspx
                    Dim prs As ProcessStartInfo
                    prs = New ProcessStartInfo("notepad.exe")

                    prs.Arguments = sCatFileName
                    ' The runas verb asks Windows to start notepad elevated; a refused prompt
                    ' raises an exception that is swallowed.
                    prs.Verb = "runas"
                    Process.Start(prs)

                Catch ex As Exception
                    ' should not happen
                End Try
            End If
        Catch ex As Exception
            ' should not happen
        End Try
    End Sub

    Private Sub UpdateDialog()
        txtWidth.Text = CStr(m_cBelt.LarghezzaCinghia)
        txtThickness.Text = CStr(m_cBelt.Thickness)
        txtStep.Text = m_cBelt.Passo
        ' Length is shown rounded to two decimals, for example 1234.5678 as 1234.57.
        txtLength.Text = CStr(Math.Round(m_cBelt.Length, 2))
        ShowBOMInformations()
    End Sub

    Private Function GetUpdateMode() As Integer
        ' 0=no update
        ' 1=create
        ' 2=update

        Dim arDatas() As tCustomData
        Dim nRow As Integer

        ' Returns 1 when the part does not exist yet, and 2 on the first difference in part
        ' number, description, prefix, mode or custom grid.
        If m_cBelt.IZElementPart Is Nothing Then
            Return 1
        ElseIf m_cBelt.PartNumber <> txtPN.Text Then
            Return 2
        ElseIf m_cBelt.Description <> txtDescr.Text Then
            Return 2
        ElseIf m_cBelt.PrefixPartNumber <> txtBOMPrefix.Text Then
            Return 2
        ElseIf m_cBelt.PartNumberAuto <> ComboPNMode.SelectedIndex Then
            Return 2
        Else
            ' Check changes Custom
            arDatas = m_cBelt.CustomData
            ' Without stored custom data the grid is not compared; otherwise grid rows beyond the
            ' array count as a change only when not blank, so with 3 entries and 25 rows, rows 3
            ' to 24 must be empty.
            If Not (arDatas Is Nothing) Then
                For nRow = 0 To GridCustom.Rows.Count - 1
                    If nRow > UBound(arDatas) Then
                        If (Convert.ToString(GridCustom.Rows(nRow).Cells(0).Value) <> "") _
                            Or (Convert.ToString(GridCustom.Rows(nRow).Cells(1).Value) <> "") Then
                            Return 2
                        End If
                    ElseIf (GridCustom.Rows(nRow).Cells(0).Value <> arDatas(nRow).strTitle) _
                        Or (GridCustom.Rows(nRow).Cells(1).Value <> arDatas(nRow).strValue) Then
                        Return 2
                    End If
                Next
            End If

            ' No changes...
            Return 0
        End If
    End Function

    Private Sub updateComponent()
        Dim nUpdateMode As Integer
        Dim bDone As Boolean
        Dim sPN As String

        ' Mode 0 means nothing is written to the belt, so OK with no changes only saves settings.
        nUpdateMode = GetUpdateMode()
        If nUpdateMode = 0 Then
            Exit Sub
        End If

        sPN = m_cBelt.EvaluateExpressionCode(m_cBelt.CodeConf)
        ' The part number is rebuilt in modes 0 and 2 or when blank, optionally prefixed: prefix
        ' "A-" and evaluated code "X" give "A-X".
        If (ComboPNMode.SelectedIndex = 0) Or (ComboPNMode.SelectedIndex = 2) Or (txtPN.Text = "") Then
            If TogglePNPrefix.Checked Then
                txtPN.Text = txtBOMPrefix.Text & sPN
            Else
                txtPN.Text = sPN
            End If
        End If

        ' The description is reset from the belt in modes 0 and 3 or when the field is blank.
        If (ComboPNMode.SelectedIndex = 0) Or (ComboPNMode.SelectedIndex = 3) Or (txtDescr.Text = "") Then
            txtDescr.Text = m_cBelt.Description
        End If

        m_cBelt.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cBelt.PartNumber = txtPN.Text
        m_cBelt.Description = txtDescr.Text
        m_cBelt.AddToBOM = ToggleBOM.Checked

        bDone = False
        ' Only mode 1 builds geometry: Create when there is no shape yet, CreateInPart when one
        ' exists; mode 2 only writes properties and BOM data.
        If nUpdateMode = 1 Then
            If m_cBelt.ShapePart Is Nothing Then
                bDone = m_cBelt.Create()
            Else
                bDone = m_cBelt.CreateInPart()
            End If
        End If

        ' A failed creation replaces the preview picture with the error panel at the same
        ' position.
        If nUpdateMode = 1 And Not bDone Then
            PanelError.Location = New System.Drawing.Point(PicturePreview.Location.X, PicturePreview.Location.Y)
            PicturePreview.Visible = False
            PanelError.Visible = True
        End If

        m_cBelt.setBOMInformations()
        ShowBOMInformations()

    End Sub

    Private Sub ShowBOMInformations()
        Dim cCustomData As interop.ICApiIronCAD.IZCustomPropMgr
        Dim sName As String
        Dim vValue As Object
        Dim nRowIndex As Integer
        Dim cPart As interop.ICApiIronCAD.IZPart

        If m_cBelt Is Nothing Then
            Exit Sub
        End If

        ' Load custom datas
        Try

            ' Each block has its own Try, so when the part does not exist yet the grid stays
            ' cleared and the fields keep their values.
            cCustomData = m_cBelt.IZElementPart.CustomPropMgr(True)

            ' pulizia griglia Custom
            initGridCustom()

            For nRowIndex = 0 To cCustomData.Count - 1

                cCustomData.GetAt(nRowIndex, sName, vValue)

                ' The grid grows in steps of 5 when the index reaches its last row: with 25 rows,
                ' index 24 adds 5 to make 30.
                If nRowIndex >= GridCustom.RowCount - 1 Then
                    GridCustom.Rows.Add(5)
                End If
                GridCustom.Rows(nRowIndex).Cells(0).Value = sName
                GridCustom.Rows(nRowIndex).Cells(1).Value = vValue

            Next

        Catch ex As Exception

        End Try

        ' Load inclusion in BOM and part number and scheda predef standard
        Try

            cPart = m_cBelt.IZElementPart
            txtPN.Text = cPart.BOMPartNumber
            txtDescr.Text = cPart.BOMDescription
            ToggleBOM.Checked = cPart.IncludedInBOM

        Catch ex As Exception

        End Try

    End Sub

#Region " Utilita' "

    '**** Aggiornamento Dimensione colonne Grid ****
    Private Sub initGridCustom()

        ' Resets the grid to two fill columns and 25 empty rows; users cannot add rows, so only
        ' code adds them.
        With GridCustom

            ' Modify Grid propertyes
            .ColumnCount = 2
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            ' http://msdn.microsoft.com/en-us/library/system.windows.forms.datagridview.columns(v=vs.71).aspx
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .Rows.Clear()

            .Rows.Add(25)

            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE

            ' Clear the selection, if any.
            .ClearSelection()
            .Refresh()

        End With
        On Error GoTo 0

    End Sub

    Private Sub getSettings()

        Try
            ' Get stored value
            TogglePNPrefix.Checked = (CBool(Val(GetSetting("IronPROXT-Gears", "Gears", "AddPrefix", CStr(0)))))
            ToggleBOM.Checked = (CBool(Val(GetSetting("IronPROXT-Gears", "Gears", "AddToBOM", CStr(1)))))
            ' Setting the index fires the mode change handler, which sets which text boxes are
            ' enabled.
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "PNMode", CStr(0)))
            txtBOMPrefix.Text = GetSetting("IronPROXT-Gears", "Gears", "PNPrefix")
            TogglePartNameUsingDescr.Checked = CBool(GetSetting("IronPROXT-Gears", "Gears", "PartNameUsingDescr", CStr(0)))

        Catch ex As Exception

        End Try

    End Sub

    Private Sub saveSettings()

        Try

            ' Writes the same keys that Load and getSettings read; Booleans are stored through
            ' CInt as "-1" or "0".
            SaveSetting("IronPROXT-Gears", "Dialog", "Top", CStr(Me.Top))
            SaveSetting("IronPROXT-Gears", "Dialog", "Left", CStr(Me.Left))
            SaveSetting("IronPROXT-Gears", "Gears", "AddPrefix", CStr(CInt(TogglePNPrefix.Checked)))
            SaveSetting("IronPROXT-Gears", "Gears", "AddToBOM", CStr(CInt(ToggleBOM.Checked)))
            SaveSetting("IronPROXT-Gears", "Gears", "PNMode", CStr(ComboPNMode.SelectedIndex))
            SaveSetting("IronPROXT-Gears", "Gears", "PNPrefix", txtBOMPrefix.Text)
            SaveSetting("IronPROXT-Gears", "Gears", "PartNameUsingDescr", CStr(CInt(TogglePartNameUsingDescr.Checked)))

        Catch ex As Exception

        End Try

    End Sub


#Region " API DECLARATION "

    'funzioni WinApi
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

#End Region

#End Region

End Class
