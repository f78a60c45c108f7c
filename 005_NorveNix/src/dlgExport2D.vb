' Exports the sheets of a chosen IronCAD drawing to DWG, DXF or PDF once for every row of a
' parameter grid, and can join the sheets of a row into one DWG or DXF file. The options of the
' seven formats are kept per format in VB registry settings. The shared option controls show the
' section of the format selected in the list and write each change straight back, while
' m_bDontUpdate blocks those writes during loading. At export time an ExportSetting is read per
' format, the drawing is opened, and each grid row is driven into the element. The selected sheets
' are then exported under the BOM part number, and joined files are rebuilt with the WW.Cad
' library.
Imports Infragistics.Win.UltraWinGrid
Imports interop.ICApiIronCAD
Imports System.IO
Imports Infragistics.Win.UltraWinDataSource

Imports WW.Cad.Drawing
Imports WW.Cad.IO
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Tables
Imports WW.Math
Imports IPROMain


''' <summary>
''' The caller assigns the three write-only properties and then shows the form; all further work
''' happens in its event handlers.
''' </summary>
Public Class dlgExport2D

#Region " PRIVATE CLASS "

    ''' <summary>
    ''' Plain holder for the options of one format, filled from that format's registry section by
    ''' getExportSettings and read by StartExportProcess; only TEMPFolder is written during the
    ''' export, and only when joining is on.
    ''' </summary>
    Private Class ExportSetting

        ''' <summary>
        ''' Drawing type code handed to ExportSheet as eZExportDrawingType, chosen by list index in
        ''' getExportSettings, e.g. 7 for the "DWG R14" entry.
        ''' </summary>
        Private m_iType As Integer
        ''' <summary>
        ''' Release text placed in parentheses in every output name, e.g. "R14"; DWG and DXF of the
        ''' same release share it.
        ''' </summary>
        Private m_strTypeName As String
        ''' <summary>
        ''' First three letters of the list entry, "DWG", "DXF" or "PDF"; it is the file extension
        ''' and selects the branch in joinSheetFiles.
        ''' </summary>
        Private m_strExtension As String
        Private m_bEnabled As Boolean
        ''' <summary>
        ''' 1 for fast, 2 for precise and -1 to use the sheet's own default; StartExportProcess maps
        ''' 1 and 2 to the curve representation values 0 and 1.
        ''' </summary>
        Private m_iCurveType As Integer
        Private m_bIgnoreScale As Boolean
        Private m_bUseICPrefix As Boolean
        Private m_bExportColors As Boolean
        Private m_bExportInLayers As Boolean
        Private m_bAllSheets As Boolean
        ''' <summary>
        ''' Comma-separated sheet numbers and ranges such as "1,3-5", looked at only when
        ''' m_bAllSheets is False.
        ''' </summary>
        Private m_strSheets As String
        ''' <summary>
        ''' True writes the output beside the drawing file instead of into m_strFolderName.
        ''' </summary>
        Private m_bUseTheSameFolder As Boolean
        Private m_bJoinSheets As Boolean
        Private m_strFolderName As String
        ''' <summary>
        ''' Per-format folder under the system temp path that collects the sheet files of one grid
        ''' row before they are joined.
        ''' </summary>
        Private m_strTempFolder As String
        Private m_iDPI As Integer
        ''' <summary>
        ''' 0 makes m_iJoinRowCol a number of rows, any other value a number of sheets per row; see
        ''' joinSheetFiles.
        ''' </summary>
        Private m_iJoinMode As Integer
        Private m_iJoinRowCol As Integer
        Private m_bExportOnlyJoinedFile As Boolean
        Private m_bScaleBasedOnScale As Boolean
        Private m_dScale As Double

        Public Property Type() As Integer
            Get
                Return m_iType
            End Get
            Set(ByVal Value As Integer)
                m_iType = Value
            End Set
        End Property

        Public Property TypeName() As String
            Get
                Return m_strTypeName
            End Get
            Set(ByVal Value As String)
                m_strTypeName = Value
            End Set
        End Property

        Public Property JoinMode() As Integer
            Get
                Return m_iJoinMode
            End Get
            Set(ByVal Value As Integer)
                m_iJoinMode = Value
            End Set
        End Property

        Public Property JoinRowCol() As Integer
            Get
                Return m_iJoinRowCol
            End Get
            Set(ByVal Value As Integer)
                m_iJoinRowCol = Value
            End Set
        End Property

        Public Property ScaleBasedOnViewScale() As Boolean
            Get
                Return m_bScaleBasedOnScale
            End Get
            Set(ByVal Value As Boolean)
                m_bScaleBasedOnScale = Value
            End Set
        End Property

        Public Property ExportOnlyJoinedFile() As Boolean
            Get
                Return m_bExportOnlyJoinedFile
            End Get
            Set(ByVal Value As Boolean)
                m_bExportOnlyJoinedFile = Value
            End Set
        End Property

        Public Property FileExtension() As String
            Get
                Return m_strExtension
            End Get
            Set(ByVal Value As String)
                m_strExtension = Value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return m_bEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_bEnabled = Value
            End Set
        End Property

        Public Property JoinSheets() As Boolean
            Get
                Return m_bJoinSheets
            End Get
            Set(ByVal Value As Boolean)
                m_bJoinSheets = Value
            End Set
        End Property

        Public Property CurveType() As Integer
            Get
                Return m_iCurveType
            End Get
            Set(ByVal Value As Integer)
                m_iCurveType = Value
            End Set
        End Property

        Public Property IgnoreScale() As Boolean
            Get
                Return m_bIgnoreScale
            End Get
            Set(ByVal Value As Boolean)
                m_bIgnoreScale = Value
            End Set
        End Property

        Public Property UseICPrefix() As Boolean
            Get
                Return m_bUseICPrefix
            End Get
            Set(ByVal Value As Boolean)
                m_bUseICPrefix = Value
            End Set
        End Property

        Public Property ExportColors() As Boolean
            Get
                Return m_bExportColors
            End Get
            Set(ByVal Value As Boolean)
                m_bExportColors = Value
            End Set
        End Property

        Public Property ExportInLayers() As Boolean
            Get
                Return m_bExportInLayers
            End Get
            Set(ByVal Value As Boolean)
                m_bExportInLayers = Value
            End Set
        End Property

        Public Property ExportAllSheets() As Boolean
            Get
                Return m_bAllSheets
            End Get
            Set(ByVal Value As Boolean)
                m_bAllSheets = Value
            End Set
        End Property

        Public Property ExportInTheSameFolder() As Boolean
            Get
                Return m_bUseTheSameFolder
            End Get
            Set(ByVal Value As Boolean)
                m_bUseTheSameFolder = Value
            End Set
        End Property

        Public Property FolderName() As String
            Get
                Return m_strFolderName
            End Get
            Set(ByVal Value As String)
                m_strFolderName = Value
            End Set
        End Property

        Public Property TEMPFolder() As String
            Get
                Return m_strTempFolder
            End Get
            Set(ByVal Value As String)
                m_strTempFolder = Value
            End Set
        End Property

        Public Property SheetsToExport() As String
            Get
                Return m_strSheets
            End Get
            Set(ByVal Value As String)
                m_strSheets = Value
            End Set
        End Property

        Public Property DPI() As Integer
            Get
                Return m_iDPI
            End Get
            Set(ByVal Value As Integer)
                m_iDPI = Value
            End Set
        End Property

        Public Property Scale() As Double
            Get
                Return m_dScale
            End Get
            Set(ByVal Value As Double)
                m_dScale = Value
            End Set
        End Property
    End Class

#End Region
#Region " PRIVATE MEMBERS "

    ''' <summary>
    ''' Set while getDialogSettings copies stored values into the controls, so their change handlers
    ''' do not write those same values back to the registry.
    ''' </summary>
    Private m_bDontUpdate As Boolean
    ''' <summary>
    ''' Checked at the start of every grid row; when set, the export jumps straight to releasing the
    ''' drawing.
    ''' </summary>
    Private m_bStopRequest As Boolean
    ''' <summary>
    ''' True from the start of StartExportProcess until btnExport_Click resets it; while set, Cancel
    ''' asks to interrupt instead of closing the form.
    ''' </summary>
    Private m_bInElaboration As Boolean
    ''' <summary>
    ''' Set by Cancel after confirmation and read after each Application.DoEvents in the export
    ''' loops, since those calls are the only points where the click can be handled.
    ''' </summary>
    Private m_bProcessInterrupted As Boolean
    ''' <summary>
    ''' Grid whose rows drive the export: its row count is the progress maximum, and its DataSource
    ''' must be an UltraDataSource for the cast in StartExportProcess.
    ''' </summary>
    Private m_cGrid As UltraGrid
    ''' <summary>
    ''' Passed unchanged with every row to Utils.UpdatePROActivePartByRow.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' Element updated for each grid row; its Application opens the drawing, and its type decides
    ''' whether the BOM part number is read as an assembly or as a part.
    ''' </summary>
    Private m_cIZElement As IZElement

#End Region
#Region " PUBLIC PROPERTIES "

    ''' <summary>
    ''' Must be assigned before Export is pressed, because btnExport_Click reads the grid's row
    ''' count at once.
    ''' </summary>
    Public WriteOnly Property ParamGrid() As UltraGrid
        Set(ByVal Value As UltraGrid)
            m_cGrid = Value
        End Set
    End Property

    Public WriteOnly Property ParametricShape() As Object
        Set(ByVal Value As Object)
            m_objShape = Value
        End Set
    End Property

    Public WriteOnly Property ParametricIZElement() As IZElement
        Set(ByVal Value As IZElement)
            m_cIZElement = Value
        End Set
    End Property

#End Region
#Region " PRIVATE FUNCTIONS "

#Region " USER INTERFACE MANAGEMENT "

    ''' <summary>
    ''' Restores the last window position from the VB registry settings, then fills the format list
    ''' and loads the first format's stored options into the shared controls.
    ''' </summary>
    Private Sub dlgExport2D_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = CInt(Val(GetSetting("IronPROXT-IPROExport2D", "DialogExport", "Top", Me.Top)))
        Me.Left = CInt(Val(GetSetting("IronPROXT-IPROExport2D", "DialogExport", "Left", Me.Left)))
        ' The bounds of all screens together are checked, so only a position beyond them is pulled
        ' back onto the screens.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            ' A position past the right or bottom edge is replaced by half the primary screen's
            ' size rather than clamped, e.g. Left becomes 960 on a 1920-pixel-wide screen.
            Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
        End If
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
        End If

        ' Positions left of or above the virtual screen's origin are clamped to it; that origin is
        ' negative when a monitor sits left of or above the primary one.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        'scorrimento dei campi 
        Call populateListFormat()
        ' Nothing is selected in the list yet, so the section of index 0, "DWG R13", fills the
        ' controls; later selections reload them through ListFormat_SelectedIndexChanged.
        Call getDialogSettings(0)
    End Sub

    ''' <summary>
    ''' Writes 0 to the DontStartUpAddIn value and stores the window position; any exception is
    ''' swallowed so closing the form cannot fail here.
    ''' </summary>
    Private Sub dlgExport2D_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            Call SetOkToStopIPROAddin(0)

            'salvo i parametri dello scroll
            SaveSetting("IronPROXT-IPROExport2D", "DialogExport", "Top", Me.Top)
            SaveSetting("IronPROXT-IPROExport2D", "DialogExport", "Left", Me.Left)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the drawing path names an existing file. The options of all seven formats are
    ''' read from the registry up front, checked or not, and StartExportProcess skips the disabled
    ''' ones. The call blocks until the export ends or is interrupted; the controls are then
    ''' unlocked and the dialog closes in either case.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        If txtICDFile.Text <> "" Then
            If My.Computer.FileSystem.FileExists(txtICDFile.Text) Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Me.Cursor = Cursors.WaitCursor
                Dim cArrExportOpt As New ArrayList
                For i As Integer = 0 To ListFormat.Items.Count - 1
                    Dim cExpTmp As ExportSetting = getExportSettings(i)
                    cArrExportOpt.Add(cExpTmp)
                Next
                tsProgressBar.Visible = True
                ' One step per grid row; StartExportProcess advances it once per row and keeps it
                ' from passing this maximum.
                tsProgressBar.Maximum = m_cGrid.Rows.Count
                btnExport.Enabled = False
                StartExportProcess(cArrExportOpt)
                tsProgressBar.Visible = False
                m_bInElaboration = False
                btnExport.Enabled = True
                btnSelectDrawing.Enabled = True
                TabFormat.Enabled = True
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Me.Cursor = Cursors.Default
                Close()
            End If
        End If
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cLic As New IPROLic
        ' The version text is built from major, minor and revision only, e.g. "2.1.5", leaving the
        ' build number out.
        cLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cLic = Nothing
    End Sub

    ''' <summary>
    ''' During an export this only sets m_bProcessInterrupted; the export loop sees it at its next
    ''' Application.DoEvents, releases the drawing, and btnExport_Click then closes the dialog.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If m_bInElaboration Then
            Dim strMsg As String = My.Resources.SN_STOPEXPORT
            If MessageBox.Show(strMsg, "NorveNix", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                m_bProcessInterrupted = True
            End If
        Else
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the file dialog returns an empty string and leaves the current path as it was;
    ''' Export is enabled only when at least one format is checked.
    ''' </summary>
    Private Sub btnSelectDrawing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDrawing.Click
        Dim strFile As String = SelectICDFileToImport()
        If strFile <> "" Then
            txtICDFile.Text = strFile
            For k = 0 To ListFormat.Items.Count - 1
                If ListFormat.GetItemCheckState(k) = CheckState.Checked Then
                    btnExport.Enabled = True
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the chosen .icd path, or an empty string when the dialog is cancelled;
    ''' RestoreDirectory puts the process's current directory back after browsing.
    ''' </summary>
    Private Function SelectICDFileToImport() As String
        Dim cOpenDlg As New OpenFileDialog
        cOpenDlg.RestoreDirectory = True
        cOpenDlg.Title = "NorveNix - Select ICD file to elaborate"
        cOpenDlg.Filter = "IronCAD Drawing files (*.icd)|*.icd"
        If cOpenDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return cOpenDlg.FileName
        Else
            Return ""
        End If
    End Function

#End Region
#Region " EXPORT TYPE SELECTION "

    ''' <summary>
    ''' The option controls are shared by all formats, so selecting a format first reloads that
    ''' format's stored section into them with saving suppressed, and only then moves the tab to the
    ''' same index.
    ''' </summary>
    Private Sub ListFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListFormat.SelectedIndexChanged
        Call getDialogSettings(ListFormat.SelectedIndex)
        TabFormat.SelectedIndex = ListFormat.SelectedIndex
        ' PDF has a DPI value but no color, view-scale or prefix toggles, and export based on view
        ' scale is disabled for it.
        If ListFormat.SelectedItem = "PDF" Then
            ToggleExportColor.Visible = False
            ToggleIgnoreScale.Visible = False
            ToggleUseICPrefix.Visible = False
            txtDPI.Visible = True
            lblDPI.Visible = True
            GrpExportOnViewScale.Enabled = False
        Else
            ToggleExportColor.Visible = True
            ToggleIgnoreScale.Visible = True
            ToggleUseICPrefix.Visible = True
            txtDPI.Visible = False
            lblDPI.Visible = False
            GrpExportOnViewScale.Enabled = True
        End If

        ' Export is enabled again only if some format is checked and the drawing file exists; the
        ' loop stops at the first checked item whether or not the file check passes.
        btnExport.Enabled = False
        For k = 0 To ListFormat.Items.Count - 1
            If ListFormat.GetItemCheckState(k) = CheckState.Checked Then
                If txtICDFile.Text <> "" Then
                    If My.Computer.FileSystem.FileExists(txtICDFile.Text) Then
                        btnExport.Enabled = True
                    End If
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Keeps tabs and list on the same index, so picking a tab also reloads that format's options
    ''' through the list handler.
    ''' </summary>
    Private Sub TabFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabFormat.SelectedIndexChanged
        ListFormat.SelectedIndex = TabFormat.SelectedIndex
    End Sub

    ''' <summary>
    ''' Handles both fast and precise; each call writes all three curve choices under the selected
    ''' format's section, so the stored values mirror the whole group, including OptCurveAsSheet.
    ''' </summary>
    Private Sub OptCurveFast_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptCurveFast.CheckedChanged, OptCurvePrecise.CheckedChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "TCurveType0", Val(OptCurveFast.Checked))
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "TCurveType1", Val(OptCurvePrecise.Checked))
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "TCurveType2", Val(OptCurveAsSheet.Checked))
        End If
    End Sub

    ''' <summary>
    ''' Both sheet choices are stored together; the sheet box is made editable only for specific
    ''' sheet numbers, and this also happens while loading, so the box matches the loaded choice.
    ''' </summary>
    Private Sub OptAllSheets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptAllSheets.CheckedChanged, OptSheetNumbers.CheckedChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "OptSheet0", Val(OptAllSheets.Checked))

            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "OptSheet1", Val(OptSheetNumbers.Checked))
        End If
        If OptAllSheets.Checked Then
            txtSheets.ReadOnly = True
        Else
            txtSheets.ReadOnly = False
        End If
    End Sub

    ''' <summary>
    ''' Stored as typed; it passes through Val when read, so text that is not a number becomes 0
    ''' DPI.
    ''' </summary>
    Private Sub txtDPI_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDPI.TextChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "DPI", txtDPI.Text)
        End If
    End Sub

    ''' <summary>
    ''' The join controls follow the toggle even while loading. Turning joining off also clears
    ''' "export only joined", whose own handler then stores that change outside loading.
    ''' </summary>
    Private Sub ToggleJoinSheets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleJoinSheets.CheckedChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "ToggleJoin", Val(ToggleJoinSheets.Checked))
        End If
        lblFixed.Visible = ToggleJoinSheets.Checked
        ComboFixed.Visible = ToggleJoinSheets.Checked
        UpDownFixed.Visible = ToggleJoinSheets.Checked
        ToggleExportOnlyJoined.Enabled = ToggleJoinSheets.Checked
        If ToggleJoinSheets.Checked = False Then
            ToggleExportOnlyJoined.Checked = False
        End If
    End Sub

    Private Sub ToggleExportOnlyJoined_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleExportOnlyJoined.CheckedChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "ExportOnlyJoined", Val(ToggleExportOnlyJoined.Checked))
        End If
    End Sub

    ''' <summary>
    ''' Index 0 makes the number below a count of rows, any other index a count of sheets per row.
    ''' </summary>
    Private Sub ComboFixed_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboFixed.SelectedIndexChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "JoinMode", ComboFixed.SelectedIndex)
        End If
    End Sub

    Private Sub UpDownFixed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpDownFixed.ValueChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "JoinFixedRowsCols", UpDownFixed.Value)
        End If
    End Sub

    Private Sub ToggleIgnoreScale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleIgnoreScale.CheckedChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "IgnoreScale", Val(ToggleIgnoreScale.Checked))
        End If
    End Sub

    Private Sub ToggleUseICPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleUseICPrefix.CheckedChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "UseICPrefix", Val(ToggleUseICPrefix.Checked))
        End If
    End Sub

    Private Sub ToggleExportColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleExportColor.CheckedChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "ExportColor", Val(ToggleExportColor.Checked))
        End If
    End Sub

    Private Sub ToggleExportlayer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "ExportLayer", Val(ToggleExportColor.Checked))
        End If
    End Sub

    ''' <summary>
    ''' The stored text is parsed only at export time, as comma-separated sheet numbers and ranges.
    ''' </summary>
    Private Sub txtSheets_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSheets.TextChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "Sheets", txtSheets.Text)
        End If
    End Sub

#End Region
#Region " EXPORT DIRECTORY MANAGEMENT "

    ''' <summary>
    ''' Empty text is not stored, so clearing the box keeps the previous folder in the registry.
    ''' </summary>
    Private Sub txtDir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDir.TextChanged
        If Not m_bDontUpdate Then
            If txtDir.Text <> "" Then
                SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "OutputDir", txtDir.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' When checked, output goes beside the drawing, so the folder box and Browse are disabled;
    ''' they are set even while loading so they match the stored value.
    ''' </summary>
    Private Sub ToggleKeepInNativeFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleKeepInNativeFolder.CheckedChanged
        If ToggleKeepInNativeFolder.Checked Then
            txtDir.Enabled = False
            BtnBrowse.Enabled = False
        Else
            txtDir.Enabled = True
            BtnBrowse.Enabled = True
        End If
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "UseOutputDir", Val(ToggleKeepInNativeFolder.Checked))
        End If
    End Sub

    ''' <summary>
    ''' A cancelled or empty selection leaves the folder unchanged; a new path is stored through
    ''' txtDir_TextChanged.
    ''' </summary>
    Private Sub BtnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        Dim strDir As String
        FolderBrowserDialog.Description = My.Resources.SN_EXPORTFOLDER

        If FolderBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strDir = FolderBrowserDialog.SelectedPath
            If strDir <> "" Then
                txtDir.Text = strDir
            End If
        End If
    End Sub

#End Region
#Region " EXPORT VIEW SCALE "

    ''' <summary>
    ''' The scale box and its labels are usable only while export based on view scale is on; the
    ''' enabled state is set even while loading.
    ''' </summary>
    Private Sub ToggleExportBasedOnVScale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleExportBasedOnVScale.CheckedChanged
        lblScale.Enabled = ToggleExportBasedOnVScale.Checked
        txtScale.Enabled = ToggleExportBasedOnVScale.Checked
        lblNoteScale.Enabled = ToggleExportBasedOnVScale.Checked
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "BasedOnVScale", Val(ToggleExportBasedOnVScale.Checked))
        End If

    End Sub

    Private Sub txtScale_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale.TextChanged
        If Not m_bDontUpdate Then
            ' Stored through Val, so "abc" is saved as 0 and "2.5mm" as 2.5.
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "Scale", Val(txtScale.Text))
        End If
    End Sub

#End Region
#Region " SETTINGS "

    ''' <summary>
    ''' Items and tab pages are added in the same order, so index i means the same format in both,
    ''' and getExportSettings turns that index into a drawing type.
    ''' </summary>
    Private Sub populateListFormat()
        ' The list first: a tab selected (Mono selects the first one added) selects its format in the list.
        ListFormat.Items.Add("DWG R13")
        ListFormat.Items.Add("DWG R14")
        ListFormat.Items.Add("DWG R2000")
        ListFormat.Items.Add("DXF R13")
        ListFormat.Items.Add("DXF R14")
        ListFormat.Items.Add("DXF R2000")
        ListFormat.Items.Add("PDF")

        ' Clearing first drops any tab pages already on the control, keeping the tab indexes equal
        ' to the list's.
        TabFormat.TabPages.Clear()
        TabFormat.TabPages.Add("DWG R13")
        TabFormat.TabPages.Add("DWG R14")
        TabFormat.TabPages.Add("DWG R2000")
        TabFormat.TabPages.Add("DXF R13")
        TabFormat.TabPages.Add("DXF R14")
        TabFormat.TabPages.Add("DXF R2000")
        TabFormat.TabPages.Add("PDF")
        ' The checked formats come from Type0 to Type6; a stored value that does not convert to
        ' Boolean throws, and the items after it stay unchecked.
        Try
            ListFormat.SetItemChecked(0, GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type0", 0))
            ListFormat.SetItemChecked(1, GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type1", 0))
            ListFormat.SetItemChecked(2, GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type2", 0))
            ListFormat.SetItemChecked(3, GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type3", 0))
            ListFormat.SetItemChecked(4, GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type4", 0))
            ListFormat.SetItemChecked(5, GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type5", 0))
            ListFormat.SetItemChecked(6, GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type6", 0))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies one format's stored options, or the defaults (folder C:\Temp, 80 DPI, fast curves,
    ''' all sheets, join count 1, scale 1), into the shared controls.
    ''' </summary>
    Private Sub getDialogSettings(ByVal iindex As Integer)
        Try
            m_bDontUpdate = True
            txtDir.Text = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OutputDir", "C:\Temp")
            ToggleKeepInNativeFolder.Checked = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "UseOutputDir", 0)) <> 0
            ToggleExportColor.Checked = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportColor", 0)) <> 0
            ToggleIgnoreScale.Checked = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "IgnoreScale", 0)) <> 0
            ToggleUseICPrefix.Checked = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "UseICPrefix", 0)) <> 0
            txtDPI.Text = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "DPI", 80))
            OptCurveFast.Checked = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType0", 1)) <> 0
            OptCurvePrecise.Checked = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType1", 0)) <> 0
            OptCurveAsSheet.Checked = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType2", 0)) <> 0

            ' These values convert straight from the stored string to Boolean rather than through
            ' Val, so a non-numeric, non-Boolean string throws and ends the loading.
            OptAllSheets.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OptSheet0", 1)
            OptSheetNumbers.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OptSheet1", 0)
            txtSheets.Text = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "Sheets", "")
            ToggleJoinSheets.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ToggleJoin", 0)
            ToggleExportOnlyJoined.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportOnlyJoined", 0)
            ComboFixed.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "JoinMode", 0))
            ' A stored count outside UpDownFixed's range throws here and skips the view-scale
            ' values after it.
            UpDownFixed.Value = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "JoinFixedRowsCols", 1))
            ToggleExportBasedOnVScale.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "BasedOnVScale", 0)
            txtScale.Text = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "Scale", 1))
        Catch ex As Exception
        End Try
        ' Reset after the Try, so saving is enabled again even when loading stopped partway.
        m_bDontUpdate = False
    End Sub

    ''' <summary>
    ''' Builds one format's options from its registry section, not from the controls, so formats
    ''' that are not selected still use what was last saved for them.
    ''' </summary>
    Private Function getExportSettings(ByVal iindex As Integer) As ExportSetting

        Dim cExpTmp As New ExportSetting
        'get tipes
        cExpTmp.Enabled = CBool(ListFormat.GetItemCheckState(iindex))
        ' e.g. "DXF R2000" gives "DXF", and "PDF" gives "PDF".
        cExpTmp.FileExtension = ListFormat.Items(iindex).ToString.Substring(0, 3)
        ' The index order must match populateListFormat; a list index past 6 would keep Type 0 and
        ' an empty TypeName.
        Select Case iindex
            Case 0
                cExpTmp.Type = 5
                cExpTmp.TypeName = "R13"
            Case 1
                cExpTmp.Type = 7
                cExpTmp.TypeName = "R14"
            Case 2
                cExpTmp.Type = 17
                cExpTmp.TypeName = "R2000"
            Case 3
                cExpTmp.Type = 6
                cExpTmp.TypeName = "R13"
            Case 4
                cExpTmp.Type = 8
                cExpTmp.TypeName = "R14"
            Case 5
                cExpTmp.Type = 18
                cExpTmp.TypeName = "R2000"
            Case 6
                cExpTmp.Type = 19
                cExpTmp.TypeName = "PDF"

        End Select
        'get settings
        Try
            ' A stored value that fails to convert stops the reading here; the fields read so far
            ' are kept and the rest stay at False, 0 or Nothing.
            cExpTmp.FolderName = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OutputDir", "C:\Temp")
            cExpTmp.ExportInTheSameFolder = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "UseOutputDir", 0)) <> 0
            cExpTmp.ExportColors = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportColor", 0)) <> 0
            cExpTmp.ExportInLayers = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportLayer", 0)) <> 0
            cExpTmp.IgnoreScale = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "IgnoreScale", 0)) <> 0
            cExpTmp.UseICPrefix = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "UseICPrefix", 0)) <> 0
            cExpTmp.DPI = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "DPI", 80))
            cExpTmp.ExportAllSheets = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OptSheet0", 1)
            cExpTmp.SheetsToExport = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "Sheets", "")
            cExpTmp.JoinSheets = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ToggleJoin", 0)
            cExpTmp.JoinMode = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "JoinMode", 0))
            cExpTmp.ExportOnlyJoinedFile = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportOnlyJoined", 0)
            cExpTmp.JoinRowCol = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "JoinFixedRowsCols", 1))
            ' The checks run in order, so a later nonzero value overrides an earlier one: with
            ' TCurveType0 and TCurveType2 both nonzero, CurveType ends as -1.
            If Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType0", 1)) <> 0 Then
                cExpTmp.CurveType = 1 'fast
            End If
            If Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType1", 0)) <> 0 Then
                cExpTmp.CurveType = 2 'precise
            End If
            If Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType2", 0)) <> 0 Then
                cExpTmp.CurveType = -1  'as sheet
            End If
            cExpTmp.ScaleBasedOnViewScale = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "BasedOnVScale", 0)
            cExpTmp.Scale = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "Scale", 1))
        Catch ex As Exception
        End Try

        Return cExpTmp
    End Function

#End Region
#Region " LISTS MANAGEMENT "

    ''' <summary>
    ''' A single path column as wide as the view less 10 pixels.
    ''' </summary>
    Private Sub initListToExport(ByVal cLview As ListView)
        cLview.Columns.Clear()
        cLview.Columns.Add(My.Resources.SN_PATH)

        Dim w As Long = cLview.Width - 10
        cLview.Columns(0).Width = w
    End Sub

    Private Sub initListExported(ByVal cLview As ListView)
        cLview.Columns.Clear()
        cLview.Columns.Add(My.Resources.SN_PATH)
        cLview.Columns.Add(My.Resources.SN_SHEET)
        cLview.Columns.Add(My.Resources.SN_FORMAT)
        cLview.Columns.Add(My.Resources.SN_STATUS)

        ' The view is split into tenths in a 6:2:1:1 ratio; e.g. a 500-pixel view gives w = 40 and
        ' columns of 240, 80, 40 and 40.
        Dim w As Long = cLview.Width / 10 - 10
        cLview.Columns(0).Width = w * 6
        cLview.Columns(1).Width = w * 2
        cLview.Columns(2).Width = w * 1
        cLview.Columns(3).Width = w * 1

    End Sub

#End Region

    ''' <summary>
    ''' Walks three nested subkeys under HKEY_CURRENT_USER and reads ApplDir. A missing key or value
    ''' leaves Nothing, which VB compares equal to "", so the fixed fallback folder is returned.
    ''' </summary>
    Public Function GetAppFolder() As String
        Dim cRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim strAppDir As String = Nothing
        If cRegKey IsNot Nothing Then
            cRegKey = cRegKey.OpenSubKey("Prirevo")
            If cRegKey IsNot Nothing Then
                cRegKey = cRegKey.OpenSubKey("IronPROXT")
                If cRegKey IsNot Nothing Then
                    strAppDir = CType(cRegKey.GetValue("ApplDir"), String)
                End If
            End If
        End If
        If strAppDir = "" Then
            strAppDir = "C:\IronPROXT\"
        End If
        Return strAppDir
    End Function

    ''' <summary>
    ''' Reads TemplateDir and expands %APPDATA% to the current user's roaming application data
    ''' folder. A missing key gives "", and a missing value makes Contains fail on Nothing, which
    ''' the Catch also turns into "".
    ''' </summary>
    Public Function GetTemplateFolder() As String
        Dim strPath As String = ""
        Try
            Dim cRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If cRegKey IsNot Nothing Then
                strPath = CType(cRegKey.GetValue("TemplateDir"), String)
                'Get the current user's "Application Data" folder.
                If strPath.Contains("%APPDATA%") Then
                    Dim appDataPath As String = _
                    System.Environment.GetFolderPath( _
                    System.Environment.SpecialFolder.ApplicationData)
                    strPath = strPath.Replace("%APPDATA%", appDataPath)
                End If
            End If
        Catch ex As Exception
            Return ""
        End Try
        Return strPath
    End Function

#Region " EXPORT FUNCTIONS "

    ''' <summary>
    ''' For each grid row the element is updated, the drawing refreshed, and each sheet exported
    ''' once per enabled format whose sheet filter accepts it. Files are named part number, sheet
    ''' suffix, occurrence, then "(release).ext". Joined formats collect the row's files in a temp
    ''' folder that is merged and deleted after the row's sheets. ReleaseDoc closes the drawing at
    ''' the end.
    ''' </summary>
    Private Sub StartExportProcess(ByVal cArrExportOpt As ArrayList)
        Dim cIApp As IZBaseApp
        Dim cIDoc As IZDoc
        Dim cIDrawingDoc As IZDrawingDoc
        Dim cIDS As UltraDataSource
        Dim cIZBaseApp As IZBaseAppSetups
        Dim cIZTDSheets As IZArray
        Dim cIZTDSheet As IZTDSheet

        Dim strBName As String
        Dim strBExt As String
        Dim strOccurence As String
        Dim iSheetsCount As Integer
        Dim cAsm As IZAssembly
        Dim cPart As IZPart

        Dim strPartNumber As String
        Dim strSheetIndexName As String

        Dim lcurvetype As Integer
        Dim strSource As String
        Dim strTemp As String
        Dim bTmp As Boolean

        ' The controls stay locked for the whole run; btnExport_Click unlocks them after this
        ' returns.
        m_bInElaboration = True
        btnExport.Enabled = False
        btnSelectDrawing.Enabled = False
        TabFormat.Enabled = False
        tsProgressBar.Value = 0

        'recupero il nome del disegno da lavorare
        Dim strICDFile As String = txtICDFile.Text

        If strICDFile <> "" Then

            cIApp = m_cIZElement.Application
            cIDoc = Nothing
            cIDrawingDoc = Nothing
            Try
                ' Opened through the element's own application object.
                cIDoc = cIApp.OpenFile(strICDFile, True)
                cIDrawingDoc = CType(cIDoc, IZDrawingDoc)

            Catch ex As Exception
                MessageBox.Show("Error: Opening " & strICDFile & vbCrLf & ex.Message, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' If the document opened but the cast to a drawing failed, it is still closed
                ' through ReleaseDoc.
                If cIDoc IsNot Nothing Then GoTo ReleaseDoc
                Exit Sub
            End Try

            ' Files left by an earlier run are removed, so the join step sees only files of this
            ' run.
            If Directory.Exists(Path.GetTempPath & "IPROExport2D") Then
                Directory.Delete(Path.GetTempPath & "IPROExport2D", True)
            End If

            If cIDrawingDoc Is Nothing Then
                MessageBox.Show("Error: Impossible to open " & strICDFile, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'apro il datasource
            cIDS = CType(m_cGrid.DataSource, UltraDataSource)

            'processo tutte le shape richieste
            For k As Integer = 0 To m_cGrid.Rows.Count - 1
                ' Checked once per grid row, before the row is applied.
                If m_bStopRequest Then
                    GoTo ReleaseDoc
                End If
                ' Row k of the grid's data source is passed with the shape and element; the part
                ' number read right after becomes the base name of every file of this row.
                Utils.UpdatePROActivePartByRow(m_objShape, m_cIZElement, cIDS, k, True)
                If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    cAsm = CType(m_cIZElement, IZAssembly)
                    strPartNumber = cAsm.BOMPartNumber
                Else
                    cPart = CType(m_cIZElement, IZPart)
                    strPartNumber = cPart.BOMPartNumber
                End If
                ' Lets queued window messages run, so a Cancel click can set m_bProcessInterrupted
                ' before the check below.
                Application.DoEvents()
                If m_bProcessInterrupted Then
                    GoTo ReleaseDoc
                End If
                ' The guard keeps Value within Maximum, which the progress bar would reject
                ' otherwise.
                If (tsProgressBar.Value < tsProgressBar.Maximum) Then
                    tsProgressBar.Value += 1
                End If
                ' Refreshes the drawing after the row change and before any of its sheets is
                ' exported.
                cIDrawingDoc.UpdateAll()
                Application.DoEvents()

                'posso avere più di un foglio del disegno
                cIZTDSheets = cIDrawingDoc.GetTDSheetsZArray()

                cIZTDSheet = Nothing
                strSource = ""
                strBName = ""
                iSheetsCount = cIDrawingDoc.GetTDSheetsCount

                ' Sheets are counted from 1 to match the numbers in SheetsToExport, while the
                ' array is read from 0.
                For i = 1 To iSheetsCount
                    cIZTDSheets.Get(i - 1, cIZTDSheet)
                    Application.DoEvents()
                    If m_bProcessInterrupted Then
                        GoTo ReleaseDoc
                    End If

                    strSheetIndexName = ""
                    ' The label goes into the name only when the drawing has several sheets, e.g.
                    ' label "A" gives "_A_"; a single sheet adds nothing.
                    If cIDrawingDoc.GetTDSheetsCount > 1 Then
                        strSheetIndexName = "_" & cIZTDSheet.Label & "_"
                    Else
                        strSheetIndexName = ""
                    End If
                    If Not cIZTDSheet Is Nothing Then
                        strOccurence = ""
                        strBExt = ""
                        ' An exception on this sheet is shown and the loop moves on to the next
                        ' sheet, so the formats not yet written for this sheet are skipped.
                        Try

                            'ora comincio a scrivere i file in base al foglio e alle richieste impostate, alle tipologie del formato
                            Dim cIZTDExpCtrl As IZTDExportControl
                            ' One export control per sheet is reused for every format, so each
                            ' format sets all of its options before exporting.
                            cIZTDExpCtrl = cIZTDSheet.TDExportControl

                            For iexpset = 0 To cArrExportOpt.Count - 1
                                Dim expStng As ExportSetting = CType(cArrExportOpt.Item(iexpset), ExportSetting)

                                If expStng.Enabled Then
                                    'imposto le varibili da utilizzare per l'esportazione
                                    strBExt = "(" & expStng.TypeName & ")." & expStng.FileExtension

                                    ' Maps the stored choice to the export control's curve value;
                                    ' -1 takes the sheet's own default.
                                    If expStng.CurveType = 1 Then
                                        lcurvetype = 0
                                    ElseIf expStng.CurveType = 2 Then
                                        lcurvetype = 1
                                    ElseIf expStng.CurveType = -1 Then
                                        lcurvetype = cIZTDSheet.DefaultCurveType
                                    End If
                                    strTemp = ""
                                    ' A chosen output folder is created on demand; with "same
                                    ' folder" strTemp stays empty and the drawing's folder is used
                                    ' below.
                                    If Not expStng.ExportInTheSameFolder Then
                                        strTemp = expStng.FolderName
                                        If Not Directory.Exists(strTemp) Then
                                            Directory.CreateDirectory(strTemp)
                                        End If
                                    Else
                                        strTemp = ""
                                    End If
                                    ' Each joined format gets its own temp folder named from
                                    ' extension and release, e.g. "...\IPROExport2D\DXFR2000", so
                                    ' formats never mix their files.
                                    If expStng.JoinSheets Then
                                        Dim strPathTempFolder As String = Path.GetTempPath()

                                        Dim strBTempFolder As String = expStng.FileExtension & expStng.TypeName

                                        expStng.TEMPFolder = strPathTempFolder & "IPROExport2D\" & strBTempFolder

                                        If Not Directory.Exists(expStng.TEMPFolder) Then
                                            Directory.CreateDirectory(expStng.TEMPFolder)
                                        End If
                                    End If

                                    bTmp = False
                                    If expStng.ExportAllSheets Then
                                        bTmp = True
                                    Else
                                        ' Each entry is a number or a range. For "1,3-5", sheet 4
                                        ' matches because Val("3-5") reads 3 and the text after
                                        ' the dash reads 5. Val skips spaces and stops at other
                                        ' characters, so an entry such as "x" reads 0 and matches
                                        ' no sheet.
                                        Dim arrSheets() As String = expStng.SheetsToExport.Split(","c)
                                        For iSplit = 0 To arrSheets.Length - 1
                                            Dim iPos As Integer
                                            Dim istart As Integer
                                            Dim istop As Integer

                                            iPos = InStr(1, arrSheets(iSplit), "-", CompareMethod.Binary)
                                            If iPos > 0 Then
                                                'devo leggere il campo iniziale e lo stop
                                                istart = Val(arrSheets(iSplit))
                                                istop = Val(Mid(arrSheets(iSplit), iPos + 1))
                                                If i >= istart And i <= istop Then
                                                    bTmp = True
                                                    ' Exit For leaves only the entry loop; the format
                                                    ' loop goes on.
                                                    Exit For
                                                End If
                                            Else
                                                'è un semplice numero
                                                If Val(arrSheets(iSplit)) = i Then
                                                    bTmp = True
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If

                                    If bTmp Then
                                        cIZTDExpCtrl.CurveRepresentation = CType(lcurvetype, eZTDExportCurveRepresentation)
                                        cIZTDExpCtrl.ExportColors = expStng.ExportColors
                                        cIZTDExpCtrl.IgnoreViewScale = expStng.IgnoreScale
                                        cIZTDExpCtrl.ICPrefix = expStng.UseICPrefix
                                        cIZTDExpCtrl.DPI = expStng.DPI

                                        ' An empty strTemp means the output goes into the
                                        ' drawing's folder.
                                        If strTemp = "" Then
                                            strSource = Path.GetDirectoryName(strICDFile)
                                        Else
                                            strSource = strTemp
                                        End If
                                        strBName = strPartNumber
                                        Dim iOccurence As Integer = 0
                                        strOccurence = ""
                                        ' Existing files are never overwritten: with P100(R14).DWG
                                        ' present the name becomes P100_1(R14).DWG, then
                                        ' P100_2(R14).DWG, and so on.
                                        While (File.Exists(strSource & "\" & strBName & strSheetIndexName & strOccurence & strBExt))
                                            iOccurence += 1
                                            strOccurence = "_" & iOccurence
                                        End While
                                        'eseguo l'esportazione vera e propria
                                        cIZTDExpCtrl.ExportSheet(cIZTDSheet, strSource & "\" & strBName & strSheetIndexName & strOccurence & strBExt, CType(expStng.Type, eZExportDrawingType))
                                        ' For joining, the exported file is copied to the temp
                                        ' folder, or moved there when only the joined file is
                                        ' wanted in the output folder.
                                        If expStng.JoinSheets Then
                                            Debug.Print("SOURCE   :" & strSource & "\" & strBName & strSheetIndexName & strOccurence & strBExt)
                                            Debug.Print("DEST     :" & expStng.TEMPFolder & "\" & strBName & strSheetIndexName & strOccurence & strBExt)
                                            If Not expStng.ExportOnlyJoinedFile Then
                                                File.Copy(strSource & "\" & strBName & strSheetIndexName & strOccurence & strBExt, expStng.TEMPFolder & "\" & strBName & strSheetIndexName & strOccurence & strBExt)
                                            Else
                                                File.Move(strSource & "\" & strBName & strSheetIndexName & strOccurence & strBExt, expStng.TEMPFolder & "\" & strBName & strSheetIndexName & strOccurence & strBExt)
                                            End If
                                        End If

                                    End If
                                End If
                            Next
                        Catch ex As Exception
                            MessageBox.Show("Error: " & ex.Message, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                Next

                'ho concluso i filtri, devo actionare i join
                For i = 0 To cArrExportOpt.Count - 1
                    ' Runs once per grid row, after all its sheets. strBName holds the part number
                    ' of the last exported sheet, so the joined file is named "<part
                    ' number>(<release>).<ext>" and replaces an earlier file of that name.
                    Dim expStng As ExportSetting = CType(cArrExportOpt.Item(i), ExportSetting)
                    If expStng.Enabled Then
                        If expStng.JoinSheets Then
                            Dim dirInfo As DirectoryInfo = New DirectoryInfo(expStng.TEMPFolder)
                            Dim files As FileInfo() = dirInfo.GetFiles("*.*")
                            Dim strOutDir As String = expStng.FolderName
                            ' An empty folder name also falls back to the drawing's folder.
                            If expStng.ExportInTheSameFolder OrElse strOutDir = "" Then
                                strOutDir = Path.GetDirectoryName(strICDFile)
                            End If
                            ' Two or more files are merged; a single file is moved back only when
                            ' it was moved out of the output folder, otherwise its temp copy goes
                            ' with the folder.
                            If files.Length > 1 Then
                                'posso accedere alle funzioni per andare a ricostruire il file
                                Try
                                    Dim resultFile As String = joinSheetFiles(expStng.FileExtension, expStng.TEMPFolder, strBName, expStng.JoinMode, expStng.JoinRowCol)
                                    If resultFile <> "" Then
                                        File.Copy(resultFile & "." & expStng.FileExtension, strOutDir & "\" & strBName & "(" & expStng.TypeName & ")." & expStng.FileExtension, True)
                                    End If
                                Catch ex As Exception
                                    MessageBox.Show(ex.Message)
                                End Try
                            ElseIf files.Length = 1 AndAlso expStng.ExportOnlyJoinedFile Then
                                File.Move(files(0).FullName, strOutDir & "\" & files(0).Name)
                            End If
                            ' Deleting the format's temp folder after each row keeps the next
                            ' row's join from picking up these files; the joined result written
                            ' there goes too.
                            dirInfo.Delete(True)
                        End If
                    End If
                Next
            Next

' Reached after all rows, or by GoTo on stop, interruption or a failed cast; removes the temp
' files and closes the drawing.
ReleaseDoc:
            'rilascio
            If Directory.Exists(Path.GetTempPath & "IPROExport2D") Then
                Directory.Delete(Path.GetTempPath & "IPROExport2D", True)
            End If
            ' The same application object, seen through its setups interface, controls silent
            ' mode.
            cIZBaseApp = cIApp

            ' The application is switched to silent mode and the modified flag is cleared before
            ' the drawing that was changed row by row is closed, then put back.
            Dim bPrevSilentMode As Boolean = cIZBaseApp.SilentMode
            cIZBaseApp.SilentMode = True

            cIDoc.SetModifiedFlag(False)

            cIDoc.Close2(True)
            cIZBaseApp.SilentMode = bPrevSilentMode
        End If
    End Sub

    ''' <summary>
    ''' Creates the Prirevo\IronPROXT key under Software when it is missing.
    ''' </summary>
    Public Sub SetOkToStopIPROAddin(ByVal iValue As Integer)
        ' HKEY_CURRENT_USER is used, so the value applies per user; an Integer is written as a
        ' DWORD.
        Dim cRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)
        If cRegKey IsNot Nothing Then
            cRegKey.SetValue("DontStartUpAddIn", iValue)
        Else
            cRegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
            ' CreateSubKey makes both nested levels at once.
            cRegKey = cRegKey.CreateSubKey("Prirevo\IronPROXT")
            cRegKey.SetValue("DontStartUpAddIn", iValue)
        End If
    End Sub

#End Region

#Region " DWG DXF JOIN FUNCTIONS "

    ''' <summary>
    ''' Merges every file in the temp folder into one DXF or DWG model: each file becomes a block
    ''' named after it, inserted at a grid position, and the model is written into the same folder
    ''' under the base name. Returns that path without extension, or an empty string on failure; the
    ''' caller adds the extension.
    ''' </summary>
    Private Function joinSheetFiles(ByVal strFileExtension As String, ByVal strTEMPFolder As String, ByVal strBaseFileName As String, ByVal iMode As Integer, ByVal iRowCol As Integer) As String
        Dim strNewFileName As String = ""

        'vado a ricostruire il file 
        'avendo la cartella in cui andare a leggere ad ottenere i percorsi e con la regola scelta vado a 
        'riteriarli in un unica tabella e a salvarli

        Dim iRow As Integer = 0
        Dim iCol As Integer = 0
        Dim dOffX As Double = 0
        Dim dOffY As Double = 0
        Dim dOffYMax As Double = 0

        Dim dirElaborazione As New DirectoryInfo(strTEMPFolder)
        ' Files are placed in the order GetFiles returns them, which fixes their slots in the
        ' grid.
        Dim arrFiles As FileInfo() = dirElaborazione.GetFiles

        Dim strFilenameTEMP As String = ""
        Dim iMaxBlockForFile As Integer = 0

        ' Mode 0 divides the file count by the number of rows: 6 files and 2 rows give 3 per row,
        ' while 5 files give CInt(2.5) = 2 by banker's rounding, so rows of 2, 2 and 1. A result
        ' of 0 puts every sheet on its own row, since iCol >= 0 always holds.
        If iMode = 0 Then
            iMaxBlockForFile = CInt(arrFiles.Length / iRowCol)
        Else
            iMaxBlockForFile = iRowCol
        End If

        ' Only the DXF test trims the extension.
        If strFileExtension.Trim = "DXF" Then

            Try
                Dim cDModel As DxfModel = Nothing
                Dim cDModelFinal As New DxfModel()
                Dim currentPos As New Point3D(0, 0, 0)

                For iArr = 0 To arrFiles.Length - 1
                    Dim blLayout As DxfBlock = Nothing
                    strFilenameTEMP = arrFiles(iArr).FullName

                    Try
                        ' A file that cannot be read ends the function at once; Exit Function
                        ' returns Nothing, which the caller's <> "" test treats like an empty
                        ' string, so nothing is copied.
                        cDModel = DxfReader.Read(strFilenameTEMP)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                        Exit Function

                    End Try

                    ' modify points, you need to make a call to BoundsCalculator Visitor to get the
                    ' size of the single block, change the model coordinates and then add it
                    ' each shifting forward the model of his width plus 100mm
                    ' and set the row index to 0 and increase the column
                    ' when the column index are the same of the max define at the start of the process
                    ' we must add to the row index the max height of the drawing

                    Dim bc As New BoundsCalculator()
                    ' Bounds of the whole source model give the slot width, and the tallest sheet
                    ' in the current row sets how far the next row moves.
                    bc.GetBounds(cDModel)

                    If bc.Bounds.Delta.Y > dOffYMax Then
                        dOffYMax = bc.Bounds.Delta.Y
                    End If

                    ' Maps references from the source model to the combined one while entities are
                    ' cloned; the resolution mode is given as the enum value 1.
                    Dim cmap As New CloneContext(cDModel, cDModelFinal, CType(1, ReferenceResolutionType))

                    ' Named after the temp file, which is unique in the folder, so no two sheets
                    ' share a layout block.
                    blLayout = New DxfBlock(arrFiles(iArr).Name)
                    cDModelFinal.Blocks.Add(blLayout)

                    For Each ent As DxfEntity In cDModel.Entities
                        Debug.Print(ent.EntityType)
                        If ent.EntityType = "INSERT" Then
                            Dim insert As DxfInsert = CType(ent, DxfInsert)
                            If Not insert.Block.Name.StartsWith("*") Then
                                Dim dBlNew As New DxfBlock(arrFiles(iArr).Name + "$0$0" + insert.Block.Name)
                                cDModelFinal.Blocks.Add(dBlNew)

                                For Each blElmnt As DxfEntity In insert.Block.Entities
                                    Dim blCloneEntity As DxfEntity = CType(blElmnt.Clone(cmap), DxfEntity)
                                    dBlNew.Entities.Add(blCloneEntity)
                                Next
                                Dim entNew As DxfEntity = CType(ent.Clone(cmap), DxfEntity)
                                Dim newInsert As DxfInsert = CType(entNew, DxfInsert)
                                newInsert.Block = dBlNew
                                blLayout.Entities.Add(entNew)
                            Else
                                ' Names starting with "*" are anonymous blocks; the copy keeps the
                                ' star in front and is flagged anonymous.
                                Dim dBlNew As New DxfBlock("*" + arrFiles(iArr).Name + "$0$0" + insert.Block.Name)

                                dBlNew.IsAnonymous = True
                                cDModelFinal.Blocks.Add(dBlNew)

                                For Each blElmnt As DxfEntity In insert.Block.Entities
                                    Dim blCloneEntity As DxfEntity = CType(blElmnt.Clone(cmap), DxfEntity)

                                    dBlNew.Entities.Add(blCloneEntity)
                                    ' A cloned dimension gets its own new anonymous block; its
                                    ' text height is taken from an MTEXT in the original
                                    ' dimension's block, and GenerateBlock rebuilds the block's
                                    ' geometry from the dimension's data.
                                    If blCloneEntity.EntityType = "DIMENSION" Then

                                        Dim dim1 As DxfDimension = CType(blCloneEntity, DxfDimension)
                                        Dim dimBlLayout As New DxfBlock("*" + arrFiles(iArr).Name + "$0$0" + dim1.Block.Name)
                                        dimBlLayout.IsAnonymous = True
                                        cDModelFinal.Blocks.Add(dimBlLayout)
                                        dim1.Block = dimBlLayout
                                        Dim cdimTmp As DxfDimension = CType(blElmnt, DxfDimension)
                                        For Each ent2 As DxfEntity In cdimTmp.Block.Entities
                                            If ent2.EntityType = "MTEXT" Then
                                                Dim mtDim As DxfMText = CType(ent2, DxfMText)
                                                Dim height As Double = mtDim.Height
                                                dim1.DimensionStyleOverrides.TextHeight = height
                                            End If
                                        Next
                                        dim1.GenerateBlock()
                                    End If
                                Next
                                Dim entNew As DxfEntity = CType(ent.Clone(cmap), DxfEntity)
                                Dim newInsert As DxfInsert = CType(entNew, DxfInsert)
                                newInsert.Block = dBlNew
                                blLayout.Entities.Add(entNew)
                            End If

                        Else
                            ' Any other entity is cloned straight into the layout block.
                            Dim entNew As DxfEntity = CType(ent.Clone(cmap), DxfEntity)
                            blLayout.Entities.Add(entNew)
                        End If

                    Next
                    ' Each sheet is placed as one insert of its layout block at the current slot.
                    cDModelFinal.Entities.Add(New DxfInsert(blLayout, currentPos))

                    ' The next slot starts after this sheet's width plus a 100-unit gap: two
                    ' sheets 420 wide go at X = 0 and X = 520.
                    currentPos.X = currentPos.X + (bc.Bounds.Delta.X + 100)

                    iCol = iCol + 1

                    ' When the row is full, X returns to 0 and Y moves by the row's tallest sheet
                    ' plus 100, e.g. from 0 to 397 for heights 297 and 210.
                    If iCol >= iMaxBlockForFile Then
                        'incremento l'offset delta Y
                        currentPos.X = 0
                        currentPos.Y = currentPos.Y + (dOffYMax + 100)
                        dOffYMax = 0
                        iCol = 0
                        iRow = iRow + 1
                    End If

                Next

                ' Written into the temp folder itself, after the file list was taken, so it is not
                ' read back as a sheet.
                DxfWriter.Write(strTEMPFolder & "\" & strBaseFileName & ".dxf", cDModelFinal, False)
                strNewFileName = strTEMPFolder & "\" & strBaseFileName

            Catch ex As Exception
                ' Any failure after reading is shown with the file being processed and yields an
                ' empty result.
                Dim strError As String
                strError = "Error elaborating DXF format of :" & strFilenameTEMP & vbCrLf & ex.Message
                MessageBox.Show(strError, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                strNewFileName = ""
            End Try

        ElseIf strFileExtension = "DWG" Then

            ' Same layout as the DXF branch, read with DwgReader and written with DwgWriter; here
            ' a read failure reaches the outer handler, is shown with the file name, and returns
            ' an empty string.
            Try
                Dim cDModel As DxfModel = Nothing
                Dim cDModelFinal As New DxfModel()
                Dim currentPos As New Point3D(0, 0, 0)

                For iArr = 0 To arrFiles.Length - 1
                    Dim blLayout As DxfBlock = Nothing
                    strFilenameTEMP = arrFiles(iArr).FullName
                    cDModel = DwgReader.Read(strFilenameTEMP)

                    Dim bc As New BoundsCalculator()
                    bc.GetBounds(cDModel)

                    If bc.Bounds.Delta.Y > dOffYMax Then
                        dOffYMax = bc.Bounds.Delta.Y
                    End If

                    Dim cmap As New CloneContext(cDModel, cDModelFinal, CType(1, ReferenceResolutionType))

                    blLayout = New DxfBlock(arrFiles(iArr).Name)
                    cDModelFinal.Blocks.Add(blLayout)

                    For Each ent As DxfEntity In cDModel.Entities
                        Debug.Print(ent.EntityType)
                        If ent.EntityType = "INSERT" Then
                            Dim insert As DxfInsert = CType(ent, DxfInsert)
                            If Not insert.Block.Name.StartsWith("*") Then
                                Dim dBlNew As New DxfBlock(arrFiles(iArr).Name + "$0$0" + insert.Block.Name)
                                cDModelFinal.Blocks.Add(dBlNew)

                                For Each blElmnt As DxfEntity In insert.Block.Entities
                                    Dim blCloneEntity As DxfEntity = CType(blElmnt.Clone(cmap), DxfEntity)
                                    dBlNew.Entities.Add(blCloneEntity)
                                Next
                                Dim entNew As DxfEntity = CType(ent.Clone(cmap), DxfEntity)
                                Dim newInsert As DxfInsert = CType(entNew, DxfInsert)
                                newInsert.Block = dBlNew
                                blLayout.Entities.Add(entNew)
                            Else
                                Dim dBlNew As New DxfBlock("*" + arrFiles(iArr).Name + "$0$0" + insert.Block.Name)

                                dBlNew.IsAnonymous = True
                                cDModelFinal.Blocks.Add(dBlNew)

                                For Each blElmnt As DxfEntity In insert.Block.Entities
                                    Dim blCloneEntity As DxfEntity = CType(blElmnt.Clone(cmap), DxfEntity)

                                    dBlNew.Entities.Add(blCloneEntity)
                                    If blCloneEntity.EntityType = "DIMENSION" Then

                                        Dim dim1 As DxfDimension = CType(blCloneEntity, DxfDimension)
                                        Dim dimBlLayout As New DxfBlock("*" + arrFiles(iArr).Name + "$0$0" + dim1.Block.Name)
                                        dimBlLayout.IsAnonymous = True
                                        cDModelFinal.Blocks.Add(dimBlLayout)
                                        dim1.Block = dimBlLayout
                                        Dim cdimTmp As DxfDimension = CType(blElmnt, DxfDimension)
                                        For Each ent2 As DxfEntity In cdimTmp.Block.Entities
                                            If ent2.EntityType = "MTEXT" Then
                                                Dim mtDim As DxfMText = CType(ent2, DxfMText)
                                                Dim height As Double = mtDim.Height
                                                dim1.DimensionStyleOverrides.TextHeight = height
                                            End If
                                        Next
                                        dim1.GenerateBlock()
                                    End If
                                Next
                                Dim entNew As DxfEntity = CType(ent.Clone(cmap), DxfEntity)
                                Dim newInsert As DxfInsert = CType(entNew, DxfInsert)
                                newInsert.Block = dBlNew
                                blLayout.Entities.Add(entNew)
                            End If

                        Else
                            Dim entNew As DxfEntity = CType(ent.Clone(cmap), DxfEntity)
                            blLayout.Entities.Add(entNew)
                        End If

                    Next
                    cDModelFinal.Entities.Add(New DxfInsert(blLayout, currentPos))

                    currentPos.X = currentPos.X + (bc.Bounds.Delta.X + 100)

                    iCol = iCol + 1

                    If iCol >= iMaxBlockForFile Then
                        'incremento l'offset delta Y
                        currentPos.X = 0
                        currentPos.Y = currentPos.Y + (dOffYMax + 100)
                        dOffYMax = 0
                        iCol = 0
                        iRow = iRow + 1
                    End If

                Next

                DwgWriter.Write(strTEMPFolder & "\" & strBaseFileName & ".dwg", cDModelFinal)
                strNewFileName = strTEMPFolder & "\" & strBaseFileName

            Catch ex As Exception
                Dim strError As String
                strError = "Error elaborating DWG format of :" & strFilenameTEMP & vbCrLf & ex.Message
                MessageBox.Show(strError, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                strNewFileName = ""
            End Try

        ElseIf strFileExtension = "PDF" Then
            For iArr = 0 To arrFiles.Length - 1
            Next

        Else
            ' Any other extension returns an empty string, which the caller treats as no result.
            strNewFileName = ""
        End If
        joinSheetFiles = strNewFileName


    End Function

#End Region

#End Region

End Class
