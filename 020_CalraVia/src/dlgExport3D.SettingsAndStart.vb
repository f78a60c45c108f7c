' Persists the 3D export dialog's options and starts a batch export. Change handlers write each
' option to the per-user registry settings store as it changes, and getDialogSettings reads the
' options back into the controls while m_bDontUpdate is set, so those handlers do not write the
' loaded values again. The files to export come from the last session's log in the temp folder or
' from command-line arguments. btnExport_Click copies them into m_strFiles and calls
' startExportProcess, which writes them to a batch command file, enables an add-in, runs the CAD
' executable hidden, waits for it, and copies its report into txtLog.
Imports System.Collections.ObjectModel
Imports System.IO
Imports Microsoft.Win32

Partial Public Class dlgExport3D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each OBJ toggle is stored as a number. On load, any nonzero value reads as checked. The
    ''' m_bDontUpdate guard skips the write while getDialogSettings is filling the controls.
    ''' </summary>
    Private Sub ToggleOBJ_WriteManifest_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleOBJ_WriteManifest.CheckedChanged
        If Not m_bDontUpdate Then SaveSetting("IronPROXT-IPROExport", "DlgExport", "OBJWriteManifest", Val(ToggleOBJ_WriteManifest.Checked))
    End Sub

    Private Sub ToggleOBJTessellate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleOBJTessellate.CheckedChanged
        If Not m_bDontUpdate Then SaveSetting("IronPROXT-IPROExport", "DlgExport", "OBJTessellate", Val(ToggleOBJTessellate.Checked))
    End Sub

    Private Sub ToggleOBJ_ExportTextureCoord_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleOBJ_ExportTextureCoord.CheckedChanged
        If Not m_bDontUpdate Then SaveSetting("IronPROXT-IPROExport", "DlgExport", "OBJExportTextureCoord", Val(ToggleOBJ_ExportTextureCoord.Checked))
    End Sub

    ''' <summary>
    ''' Only values above 3 are stored. For example, "3" or "abc" (Val gives 0) is ignored and the
    ''' previous setting is kept, while "12abc" is stored as 12 because Val reads the leading
    ''' digits.
    ''' </summary>
    Private Sub txtOBJ_Tessellate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOBJ_Tessellate.TextChanged
        If Not m_bDontUpdate Then
            If (Val(txtOBJ_Tessellate.Text) > 3) Then
                SaveSetting("IronPROXT-IPROExport", "DlgExport", "OBJTessellateValue", Val(txtOBJ_Tessellate.Text))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The output folder is kept per format: the section name carries the selected list index, so
    ''' index 2 writes to "DlgExport2". An emptied text box is not stored, so the last non-empty
    ''' folder survives.
    ''' </summary>
    Private Sub txtDir_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDir.TextChanged
        If Not m_bDontUpdate Then
            If (txtDir.Text <> "") Then SaveSetting("IronPROXT-IPROExport", "DlgExport" & ListFormat.SelectedIndex, "OutputDir", txtDir.Text)
        End If
    End Sub

    ''' <summary>
    ''' Enabling and disabling the folder controls runs even during loading, so the controls match
    ''' the loaded state. Only the registry write is guarded, and it goes to the same per-format
    ''' section as OutputDir.
    ''' </summary>
    Private Sub ToggleKeepInNativeFolder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleKeepInNativeFolder.CheckedChanged
        If ToggleKeepInNativeFolder.Checked Then
            txtDir.Enabled = False
            BtnBrowse.Enabled = False
        Else
            txtDir.Enabled = True
            BtnBrowse.Enabled = True
        End If
        If Not m_bDontUpdate Then SaveSetting("IronPROXT-IPROExport", "DlgExport" & ListFormat.SelectedIndex, "UseOutputDir", Val(ToggleKeepInNativeFolder.Checked))
    End Sub


    ''' <summary>
    ''' A cancelled dialog or an empty selection leaves txtDir and the stored folder unchanged. The
    ''' explicit save here does not depend on m_bDontUpdate.
    ''' </summary>
    Private Sub BtnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        FolderBrowserDialog.Description = My.Resources.SN_EXPORTFOLDER
        If FolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sSelectedDir As String = FolderBrowserDialog.SelectedPath()
            If sSelectedDir <> "" Then
                txtDir.Text = sSelectedDir
                SaveSetting("IronPROXT-IPROExport", "DlgExport" & ListFormat.SelectedIndex, "OutputDir", txtDir.Text)
            End If
        End If
    End Sub

    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim iprInfo As New IPROMain.IPROLic(m_cIronCADApp)
        iprInfo.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        iprInfo = Nothing
    End Sub

    ''' <summary>
    ''' While an export runs, Cancel only asks and sets m_bProcessInterrupted on Yes; it does not
    ''' close the form. When idle, it closes the dialog.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If m_bInElaboration Then 'in exportation
            Dim strMessage As String = My.Resources.SN_STOPEXPORT
            If MessageBox.Show(strMessage, "CalraVia", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then m_bProcessInterrupted = True
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The default of -1 means no application version was chosen yet. startExportProcess treats any
    ''' negative value as "use the latest installed".
    ''' </summary>
    Private Function GetSelectedApplication() As Integer
        Return Val(GetSetting("IronPROXT", "ProductToRun", "SelectedVersion", -1))
    End Function

    Private Sub SetSelectedApplication(ByVal iIndex As Integer)
        SaveSetting("IronPROXT", "ProductToRun", "SelectedVersion", iIndex)
    End Sub

    ''' <summary>
    ''' The check state of each format is stored by its list position as Type0, Type1 and so on,
    ''' holding the CheckState value. populateListFormat reads these keys back by the same index, so
    ''' reordering the format tabs shifts which format each saved state belongs to.
    ''' </summary>
    Private Sub SaveSettings()
        For i = 0 To ListFormat.Items.Count - 1
            SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type" & i, ListFormat.GetItemCheckState(i))
        Next
    End Sub

    ''' <summary>
    ''' Only OutputDir and UseOutputDir come from the per-format section for iindex; every other
    ''' option is shared under "DlgExport". m_bDontUpdate is raised first, so the change handlers
    ''' fired by these assignments do not write back.
    ''' </summary>
    Private Sub getDialogSettings(ByVal iindex As Integer)
        m_bDontUpdate = True
        ' Any exception, such as a stored index outside a combo box's range, silently skips all
        ' the remaining assignments. m_bDontUpdate is still cleared afterwards.
        Try
            txtDir.Text = GetSetting("IronPROXT-IPROExport", "DlgExport" & iindex, "OutputDir", "C:\Temp")
            ToggleKeepInNativeFolder.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport" & iindex, "UseOutputDir", 0)) = 0)
            'ACIS
            ComboACISVersion.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "ACISVersion", 0))
            'PARASOLID
            ComboParasolidVersion.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "ParasolidVersion", 0))
            ' STEP
            ComboStepVersion.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STEPVersion", 0))
            ToggleSTEPFixNames.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STEPFixNames", 0)) = 0)
            ComboStepUnit.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STEPUnit", 0))
            ComboCustomIGES.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESCustom", 0))
            'IGES
            OptionIGESExportCurves.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportCurves", 0)) = 0)
            OptionIGESExportSolid.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportSolid", 0)) = 0)
            OptionIGESExportTrimSurf.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportTrimmedSurfaces", 0)) = 0)
            ToggleIGESExportNURBS.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportAsNURBS", 0)) = 0)
            'STL
            OptionSTL_MAC.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STLExportMAC", 0)) = 0)
            OptionSTL_PC.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STLExportPC", 0)) = 0)
            OptionSTL_UNIX.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STLExportUNIX", 0)) = 0)
            ToggleSTLInBinary.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STLExportBinary", 0)) = 0)
            'VRML
            OptionVRML_MAC.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportMAC", 0)) = 0)
            OptionVRML_PC.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportPC", 0)) = 0)
            OptionVRML_UNIX.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportUNIX", 0)) = 0)
            ToggleVRML2.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExport2", 0)) = 0)
            ToggleVRMLCamera.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLCamera", 0)) = 0)
            ToggleVRMLLights.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLLights", 0)) = 0)
            ToggleVRMLBackground.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLBackground", 0)) = 0)
            ToggleVRMLConvex.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLConvex", 0)) = 0)
            ToggleVRMLMinFile.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLMinFile", 0)) = 0)
            ToggleVRMLGroupBymaterial.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLGroupByMaterial", 0)) = 0)
            ToggleVRMLGZIP.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLGZIP", 0)) = 0)
            ToggleVRMLTextures.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLTextures", 0)) = 0)
            ToggleVRMLImagesDirectory.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLImagesDirectory", 0)) = 0)
            ToggleVRMLRedimPixel.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLRedimPixel", 0)) = 0)
            ToggleVRMLList.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLTxtList", 0)) = 0)
            txtPixel.Text = GetSetting("IronPROXT-IPROExport", "DlgExport", "PixelSquare", "128")
            txtQuality.Text = GetSetting("IronPROXT-IPROExport", "DlgExport", "QualityImg", "50")
            ComboVRMLConvert.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLConvert", 0))
            ComboImgFormat.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLImgFormat", 0))
            'OBJ
            OptionOBJ_MAC.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "OBJExportMAC", 0)) = 0)
            OptionOBJ_PC.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "OBJExportPC", 0)) = 0)
            OptionOBJ_UNIX.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "OBJExportUNIX", 0)) = 0)
            ToggleOBJ_ExportTextureCoord.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "OBJExportTextureCoord", 0)) = 0)
            ToggleOBJ_GroupByMaterial.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "OBJGroupByMaterial", 0)) = 0)
            ToggleOBJ_OutputMaterialFile.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "OBJOutputMaterialFile", 0)) = 0)
            ToggleOBJ_WriteManifest.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "OBJWriteManifest", 0)) = 0)
            ToggleOBJTessellate.Checked = Not (Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "OBJTessellate", 0)) = 0)
            ' Unlike the text box handler, the load path accepts any stored number here, and 6 is
            ' used when nothing has been stored.
            txtOBJ_Tessellate.Text = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "OBJTessellateValue", 6))
        Catch ex As Exception
        End Try
        m_bDontUpdate = False
    End Sub

    ''' <summary>
    ''' An empty list does nothing. startExportProcess blocks until the external process exits, so
    ''' the controls it disabled (export button, drawing selection, format tabs) are re-enabled only
    ''' after it returns, along with the cursor and m_bInElaboration.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
        'checks also if to launch IronCAD to start batch export
        If LvFilesToExport.Items.Count > 0 Then
            ' Launch batch export 
            btnExport.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' m_strFiles is resized to exactly the list count, so startExportProcess writes one
            ' batch line per listed file and nothing left over from an earlier run.
            Array.Resize(m_strFiles, LvFilesToExport.Items.Count)
            For i As Integer = 0 To LvFilesToExport.Items.Count - 1
                m_strFiles(i) = LvFilesToExport.Items(i).Text
            Next
            SaveSettings()
            startExportProcess()
            m_bInElaboration = False
            btnExport.Enabled = True
            btnSelectDrawings.Enabled = True
            TabFormat.Enabled = True
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' One list entry is added per tab in tab order, so list index i names tab i. The saved Type0,
    ''' Type1 and so on flags are then applied by that same index.
    ''' </summary>
    Private Sub populateListFormat()
        Dim i As Integer
        For i = 0 To TabFormat.TabCount - 1
            ListFormat.Items.Add(TabFormat.TabPages(i).Text)
        Next
        For i = 0 To ListFormat.Items.Count - 1
            ListFormat.SetItemChecked(i, GetSetting("IronPROXT-IPROExport", "DlgExport", "Type" & i, 0))
        Next
    End Sub

    ''' <summary>
    ''' The single path column fills the view less a 10-pixel margin.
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
        cLview.Columns.Add(My.Resources.SN_FORMAT)
        cLview.Columns.Add(My.Resources.SN_STATUS)
        ' For a 500-pixel view, w is 40, so the columns are 320, 80 and 80 pixels, which is 480 in
        ' total.
        Dim w As Long = cLview.Width / 10 - 10
        cLview.Columns(0).Width = w * 8
        cLview.Columns(1).Width = w * 2
        cLview.Columns(2).Width = w * 2
    End Sub

    ''' <summary>
    ''' Rebuilds the list from Export3D.log in the TEMP folder. Lines starting with "#" are skipped;
    ''' the check is made before trimming, so an indented "#" line is treated as a path. Paths whose
    ''' files no longer exist are dropped, and each item uses the path as both key and text with
    ''' image 0.
    ''' </summary>
    Private Sub populateLViewFilesToExport()
        ' From last completed session
        Dim strTemp, strLogName As String
        LvFilesToExport.Items.Clear()
        strTemp = Environ("TEMP")
        strLogName = strTemp & "\Export3D.log"
        If System.IO.File.Exists(strLogName) Then 'If logfile exists
            Try
                Dim SR As StreamReader
                SR = New StreamReader(strLogName, System.Text.Encoding.Default)
                Dim l As String
                Do
                    l = SR.ReadLine()
                    If l IsNot Nothing Then
                        If Not l.StartsWith("#") Then
                            Dim strPath As String = l.Trim()
                            If System.IO.File.Exists(strPath) Then  'If drawing still exists
                                LvFilesToExport.Items.Add(strPath, strPath, 0)
                            End If
                        End If
                    End If
                Loop Until l Is Nothing
                SR.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "CalraVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each argument may hold several paths separated by ";", with "?" standing for a space. For
    ''' example, "C:\My?Parts\a.ics;C:\b.ics" gives two items, "C:\My Parts\a.ics" and "C:\b.ics".
    ''' Empty segments, such as one after a trailing ";", are skipped, and file existence is not
    ''' checked.
    ''' </summary>
    Private Sub populateLViewFilesToExportUsingArgs(ByVal cArgList As ReadOnlyCollection(Of String))
        LvFilesToExport.Items.Clear()
        Dim iTot As Integer = cArgList.Count - 1
        For j As Integer = 0 To iTot
            Dim strItems() As String = cArgList.Item(j).Split(";")
            For i As Integer = 0 To strItems.Length - 1
                Dim strPath As String = strItems(i).Replace("?", " ")
                If strPath <> "" Then
                    LvFilesToExport.Items.Add(strPath, strPath, 0)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Walks the Software, vendor and product subkeys one level at a time. A missing subkey leaves
    ''' strAppFolder as Nothing, which compares equal to "" in VB, so any missing key or empty
    ''' ApplDir falls back to the fixed default folder.
    ''' </summary>
    Private Function GetAppFolder() As String
        Dim strAppFolder As String
        Dim hCKey As RegistryKey
        hCKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        strAppFolder = Nothing
        If hCKey IsNot Nothing Then
            hCKey = hCKey.OpenSubKey("Prirevo")
            If hCKey IsNot Nothing Then
                hCKey = hCKey.OpenSubKey("IronPROXT")
                If hCKey IsNot Nothing Then
                    strAppFolder = hCKey.GetValue("ApplDir")
                End If
            End If
        End If
        If strAppFolder = "" Then
            strAppFolder = "C:\IronPROXT\"
        End If
        Return strAppFolder
    End Function

    ''' <summary>
    ''' Reads the user-defined TemplateDir and replaces a literal %APPDATA% token with the roaming
    ''' application data folder. If the key is absent, an empty string is returned. If the key
    ''' exists but has no TemplateDir value, the Contains call throws and the catch also returns an
    ''' empty string.
    ''' </summary>
    Function GetTemplateFolder() As String
        Dim result As String = ""
        Try
            ' Let's check in the registry first
            Dim ckey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If ckey IsNot Nothing Then
                result = ckey.GetValue("TemplateDir") 'User Defined
                If result.Contains("%APPDATA%") Then
                    Dim strAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                    result = result.Replace("%APPDATA%", strAppData)
                End If
            Else
                Return ""  'Else let's return empty string to get dll installation folder et level upper  
            End If
        Catch ex As Exception
            Return ""
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The controls are disabled and m_bInElaboration is set before the add-in work starts, so
    ''' Cancel switches to the interrupt prompt. SetOkToStopIPROAddin(1) here is paired with
    ''' SetOkToStopIPROAddin(0) after the external process has finished.
    ''' </summary>
    Private Sub startExportProcess()
        btnExport.Enabled = False
        btnSelectDrawings.Enabled = False
        TabFormat.Enabled = False
        m_bInElaboration = True
        SetOkToStopIPROAddin(1)
        Dim strAddinName As String = ""
        Dim strIronCADAppFolder As String = ""
        Dim iVersion As Integer = GetSelectedApplication()
        If iVersion < 0 Then
            ' In case not yet executed will default to latest IronCAD installed version
            getLatestIronCADInstalled(strAddinName, strIronCADAppFolder) ' Return AddIn Name
        Else
            getRequestedIronCADInstalled(iVersion, strAddinName, strIronCADAppFolder) ' Return AddIn Name
        End If
        ' The launch needs both an add-in name and an application folder. Otherwise nothing runs,
        ' and btnExport_Click restores the controls. The folder is expected to end with a
        ' separator, because "Bin\..." is appended directly.
        If strAddinName <> "" And strIronCADAppFolder <> "" Then
            Dim strAppPath As String = strIronCADAppFolder & "Bin\IronCAD.exe"
            Dim extProcess As New Process
            extProcess.StartInfo.UseShellExecute = True
            extProcess.StartInfo.LoadUserProfile = True
            extProcess.StartInfo.CreateNoWindow = True
            extProcess.StartInfo.FileName = strAppPath
            ' With an empty template folder this argument becomes "\Drawing\Blank.ics". Quoted, so a
            ' folder with spaces stays one argument.
            extProcess.StartInfo.Arguments = """" & GetTemplateFolder() & "\Drawing\Blank.ics"""
            extProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Dim batchMgr As New IPROBatchAddIn.IPROBatchMgr
            ' The batch command file must be flushed and closed before the process starts, so that
            ' the add-in sees the complete list, one file path per line.
            Dim swBatchFile As StreamWriter = CreateExport3DBatchCommand()
            For i As Integer = 0 To m_strFiles.Length - 1
                swBatchFile.WriteLine(m_strFiles(i))
            Next
            swBatchFile.Flush()
            swBatchFile.Close()
            ' Let's load the Add-In Needed to elaborate drawings
            batchMgr.EnableAddin(strAddinName)
            ' A failure to start the application or to read the report is written to txtLog; the
            ' cleanup after this block still runs.
            Try
                extProcess.Start()
                ' WaitForExit blocks the UI thread until the external application ends. DoEvents
                ' then handles the messages that queued up meanwhile, before the report is read.
                extProcess.WaitForExit()
                System.Windows.Forms.Application.DoEvents()
                Dim SR As StreamReader
                SR = GetBatchReport()
                Dim l As String
                Do
                    l = SR.ReadLine()
                    If l IsNot Nothing Then txtLog.AppendText(l & vbCrLf)
                Loop Until l Is Nothing
                SR.Close()
                Me.Refresh()
                Me.Update()
            Catch ex As Exception
                txtLog.AppendText(ex.Message & vbCrLf)
            End Try
            ' This cleanup runs whether or not the try block failed: it resets the stop flag,
            ' disables the add-in that was enabled before the launch, and deletes the batch
            ' command file.
            SetOkToStopIPROAddin(0)
            batchMgr.DisableAddin(strAddinName)
            DeleteBatchCMDFile()
            batchMgr = Nothing
        End If
    End Sub

End Class
