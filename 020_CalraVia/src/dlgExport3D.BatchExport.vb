' Exports CAD scenes to 3D exchange formats, either by writing a command file for a separate
' EXPORT3D batch run or by driving IronCAD directly through COM automation. The batch path writes
' per-format settings to IPROBatchCommand.dat in the temp folder. It later reads
' IPROBatchReport.dat back, and DeleteBatchCMDFile removes the command file. The direct path
' starts a hidden IronCAD instance and opens each file in m_strFiles. When a scene has several
' top-level elements, they are first gathered into one new assembly, and ExportElement then writes
' one file per checked format. The export steps share the form's format controls, the m_objICApp,
' m_cIronCADApp and m_bProcessInterrupted fields, and the DontStartUpAddIn registry flag, which is
' set to 1 only while IronCAD is being launched.
Imports System.IO
Imports System.Globalization
Imports System.Text

Imports Microsoft.Win32

Imports interop.ICApiIronCAD

Imports Infragistics.Win.UltraWinEditors
Imports IPROMain.prjExtensions

Imports System.Globalization.CultureInfo
Imports System.Threading.Thread

Imports System.Runtime.InteropServices


Partial Public Class dlgExport3D
    Inherits System.Windows.Forms.Form



    ' Export3DBatch
    '   version 20.0
    'NOTE
    ' requires EXPORT3D sequence (see ipro_main.vb)
    Private Function CreateExport3DBatchCommand() As System.IO.StreamWriter
        ' Builds the batch command file and returns its writer still open, so the caller owns it
        ' and must close it; nothing here flushes or closes it.
        Dim strBatchCmdFileName As String
        Dim objBatchCmd As StreamWriter = Nothing


        ' The file has a fixed name in the user's temp folder, and passing False to the writer
        ' overwrites it on every call; DeleteBatchCMDFile removes the same path.
        strBatchCmdFileName = My.Computer.FileSystem.SpecialDirectories.Temp + "\IPROBatchCommand.dat"

        ' The file is written in the system default encoding, and GetBatchReport reads the report
        ' file back with that same encoding.
        objBatchCmd = New StreamWriter(strBatchCmdFileName, False, Encoding.Default)

        ' After this header, each format writes a block of lines in list order, so a reader must
        ' take the lines by position; changing the count or order in any case changes the file
        ' layout.
        objBatchCmd.WriteLine("EXPORT3D")


        ' Every list index is passed to getDialogSettings before its controls are read, and this
        ' happens whether or not the format is checked, so every block is always written.
        For i As Integer = 0 To ListFormat.Items.Count - 1
            getDialogSettings(i)

            Select Case i
                'ACIS
                Case 0
                    ' WriteLine on a CheckState writes its enum name and on a Boolean writes True
                    ' or False; a checked ACIS block is therefore "Checked", the directory,
                    ' "False" and the version number.
                    objBatchCmd.WriteLine(ListFormat.GetItemCheckState(i))
                    objBatchCmd.WriteLine(txtDir.Text)
                    objBatchCmd.WriteLine(ToggleKeepInNativeFolder.Checked)

                    ' Val keeps only the leading numeric part of the DataValue, so "7" is written
                    ' as 7 and non-numeric text as 0.
                    objBatchCmd.WriteLine(Val(ComboACISVersion.SelectedItem.DataValue))

                    'Parasolid
                Case 1
                    objBatchCmd.WriteLine(ListFormat.GetItemCheckState(i))
                    objBatchCmd.WriteLine(txtDir.Text)
                    objBatchCmd.WriteLine(ToggleKeepInNativeFolder.Checked)

                    objBatchCmd.WriteLine(Val(ComboParasolidVersion.SelectedItem.DataValue))

                    'STEP
                Case 2
                    objBatchCmd.WriteLine(ListFormat.GetItemCheckState(i))
                    objBatchCmd.WriteLine(txtDir.Text)
                    objBatchCmd.WriteLine(ToggleKeepInNativeFolder.Checked)

                    objBatchCmd.WriteLine(Val(ComboStepVersion.SelectedItem.DataValue))

                    ' STEP adds two lines after the version: the name-fix toggle, then the unit,
                    ' which is written as is rather than through Val.
                    objBatchCmd.WriteLine(ToggleSTEPFixNames.Checked)

                    objBatchCmd.WriteLine(ComboStepUnit.SelectedItem.DataValue)

                    'IGES
                Case 3
                    objBatchCmd.WriteLine(ListFormat.GetItemCheckState(i))
                    objBatchCmd.WriteLine(txtDir.Text)
                    objBatchCmd.WriteLine(ToggleKeepInNativeFolder.Checked)

                    ' The IGES block has eight lines: the three common ones, the customization
                    ' value, three output-option flags and the NURBS toggle.
                    objBatchCmd.WriteLine(Val(ComboCustomIGES.SelectedItem.DataValue))

                    objBatchCmd.WriteLine(OptionIGESExportCurves.Checked)
                    objBatchCmd.WriteLine(OptionIGESExportSolid.Checked)
                    objBatchCmd.WriteLine(OptionIGESExportTrimSurf.Checked)

                    objBatchCmd.WriteLine(ToggleIGESExportNURBS.Checked)
                    'VRML
                Case 4
                    ' The VRML block is the longest at 22 lines: the three common ones, four
                    ' line-ending and version flags, eleven toggles, two raw text fields and two
                    ' numeric combo values.
                    objBatchCmd.WriteLine(ListFormat.GetItemCheckState(i))
                    objBatchCmd.WriteLine(txtDir.Text)
                    objBatchCmd.WriteLine(ToggleKeepInNativeFolder.Checked)

                    objBatchCmd.WriteLine(OptionVRML_MAC.Checked)
                    objBatchCmd.WriteLine(OptionVRML_PC.Checked)
                    objBatchCmd.WriteLine(OptionVRML_UNIX.Checked)
                    objBatchCmd.WriteLine(ToggleVRML2.Checked)

                    objBatchCmd.WriteLine(ToggleVRMLCamera.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLLights.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLBackground.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLConvex.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLMinFile.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLGroupBymaterial.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLGZIP.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLTextures.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLImagesDirectory.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLRedimPixel.Checked)
                    objBatchCmd.WriteLine(ToggleVRMLList.Checked)

                    ' The pixel and quality texts are written unchecked; ExportElement converts
                    ' the same fields with Val, so "85abc" becomes 85 there.
                    objBatchCmd.WriteLine(txtPixel.Text)
                    objBatchCmd.WriteLine(txtQuality.Text)

                    objBatchCmd.WriteLine(Val(ComboVRMLConvert.SelectedItem.DataValue))
                    objBatchCmd.WriteLine(Val(ComboImgFormat.SelectedItem.DataValue))

                    'STL
                Case 5
                    ' The STL block has seven lines: the three common ones, three line-ending
                    ' options and the binary toggle.
                    objBatchCmd.WriteLine(ListFormat.GetItemCheckState(i))
                    objBatchCmd.WriteLine(txtDir.Text)
                    objBatchCmd.WriteLine(ToggleKeepInNativeFolder.Checked)

                    objBatchCmd.WriteLine(OptionSTL_MAC.Checked)
                    objBatchCmd.WriteLine(OptionSTL_PC.Checked)
                    objBatchCmd.WriteLine(OptionSTL_UNIX.Checked)
                    objBatchCmd.WriteLine(ToggleSTLInBinary.Checked)

                    'OBJ
                Case 6
                    ' The OBJ block has twelve lines and ends with the raw tessellation text.
                    objBatchCmd.WriteLine(ListFormat.GetItemCheckState(i))
                    objBatchCmd.WriteLine(txtDir.Text)
                    objBatchCmd.WriteLine(ToggleKeepInNativeFolder.Checked)

                    objBatchCmd.WriteLine(OptionOBJ_MAC.Checked)
                    objBatchCmd.WriteLine(OptionOBJ_PC.Checked)
                    objBatchCmd.WriteLine(OptionOBJ_UNIX.Checked)
                    objBatchCmd.WriteLine(ToggleOBJ_GroupByMaterial.Checked)
                    objBatchCmd.WriteLine(ToggleOBJ_OutputMaterialFile.Checked)
                    objBatchCmd.WriteLine(ToggleOBJ_WriteManifest.Checked)
                    objBatchCmd.WriteLine(ToggleOBJTessellate.Checked)
                    objBatchCmd.WriteLine(ToggleOBJ_ExportTextureCoord.Checked)

                    objBatchCmd.WriteLine(txtOBJ_Tessellate.Text)
                    ' 3DPDF
                Case 7
                    ' Index 7 and index 8 write only the three common lines; any list item past
                    ' index 8 writes nothing.
                    objBatchCmd.WriteLine(ListFormat.GetItemCheckState(i))
                    objBatchCmd.WriteLine(txtDir.Text)
                    objBatchCmd.WriteLine(ToggleKeepInNativeFolder.Checked)
                Case 8
                    'STP
                    objBatchCmd.WriteLine(ListFormat.GetItemCheckState(i))
                    objBatchCmd.WriteLine(txtDir.Text)
                    objBatchCmd.WriteLine(ToggleKeepInNativeFolder.Checked)

            End Select

        Next


        Return objBatchCmd

    End Function



    ''' <summary>
    ''' Scans the subkeys of the machine-wide settings key and keeps the highest integer version
    ''' among names starting with IRONCAD, excluding IRONCAD COMPOSE. It returns True once any
    ''' version's executable has been found.
    ''' </summary>
    Private Function getLatestIronCADInstalled(ByRef strAppName As String, ByRef strInstallFolder As String) As Boolean

        ' returns TRUE if IronCAD installed
        Dim bOk As Boolean = False

        Dim vAppInstalled() As String = Nothing

        Dim iCnt As Integer
        Dim iMaxAPIVersion As Integer = 0

        Try
            ' If this key is missing, rk is Nothing and the next call throws; the outer Catch then
            ' makes the function return False.
            Dim rk As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")

            vAppInstalled = rk.GetSubKeyNames()

            Dim iMaxAPIVAlueIndex As Integer = -1

            For iCnt = 0 To vAppInstalled.Length - 1
                ' The test is on the upper-cased name, so IronCAD and IRONCAD match alike, while
                ' COMPOSE entries are skipped; DRAFT entries are not excluded here.
                If vAppInstalled(iCnt).ToUpper.StartsWith("IRONCAD") And Not vAppInstalled(iCnt).ToUpper.StartsWith("IRONCAD COMPOSE") Then

                    Dim strVersion As String = vAppInstalled(iCnt).ToUpper.Replace("IRONCAD", "")

                    ' For example, "IronCAD 19.0" becomes " 19.0" after the prefix is removed, Val
                    ' gives 19, and CInt stores 19.
                    Dim currentVersionNum As Integer = CInt(Val(strVersion))
                    ' The test is strictly greater, so on equal version numbers the first key
                    ' listed wins, and a name with no number (value 0) is never chosen.
                    If currentVersionNum > iMaxAPIVersion Then
                        iMaxAPIVersion = currentVersionNum

                        iMaxAPIVAlueIndex = iCnt

                        Try
                            If iMaxAPIVAlueIndex >= 0 Then
                                Dim strKeyName As String = vAppInstalled(iMaxAPIVAlueIndex)
                                ' The install folder is read from the per-version Directories key
                                ' under HKCU, not from the machine-wide key that was enumerated.
                                Dim rkiro As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\IronCAD\\" & strKeyName & "\\Directories")

                                If Not rkiro Is Nothing Then
                                    ' The Install value is joined directly to "Bin\IronCAD.exe",
                                    ' so the check only succeeds when that value ends with a path
                                    ' separator.
                                    Dim strExePath As String = rkiro.GetValue("Install") & "Bin\IronCAD.exe"
                                    If My.Computer.FileSystem.FileExists(strExePath) Then
                                        ' The output parameters are set only when the executable
                                        ' exists. If a higher version fails this check, they keep
                                        ' the values of the last version that passed, and bOk
                                        ' stays True.
                                        strAppName = strKeyName
                                        strInstallFolder = rkiro.GetValue("Install")

                                        bOk = True

                                    End If
                                End If

                            End If

                        Catch ex As Exception

                        End Try


                    End If

                End If


            Next

        Catch ex As Exception

        End Try

        Return bOk


    End Function


    ''' <summary>
    ''' Returns the iIndex-th key, counting from zero, among keys that start with IRONCAD but are
    ''' neither COMPOSE nor DRAFT, in the order the registry lists them. For example, with keys
    ''' "IRONCAD 18.0", "IRONCAD COMPOSE 18.0" and "IRONCAD 19.0", an index of 1 selects "IRONCAD
    ''' 19.0".
    ''' </summary>
    Private Function getRequestedIronCADInstalled(ByVal iIndex As Integer, ByRef strAppName As String, ByRef strInstallFolder As String) As Boolean

        ' returns TRUE if specified version of IronCAD is installed
        Dim bOk As Boolean = False

        Dim vAppInstalled() As String = Nothing

        Dim iCnt As Integer
        Try
            Dim rk As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")

            vAppInstalled = rk.GetSubKeyNames()

            Dim CurIndex As Integer = 0
            For iCnt = 0 To vAppInstalled.Length - 1
                ' Unlike getLatestIronCADInstalled, this filter also skips DRAFT entries, so the
                ' same index can count different keys in the two functions.
                If vAppInstalled(iCnt).ToUpper.StartsWith("IRONCAD") And Not vAppInstalled(iCnt).ToUpper.StartsWith("IRONCAD COMPOSE") And Not vAppInstalled(iCnt).ToUpper.StartsWith("IRONCAD DRAFT") Then


                    If CurIndex = iIndex Then
                        Try
                            Dim strKeyName As String = vAppInstalled(iCnt)
                            Dim rkiro As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\IronCAD\\" & strKeyName & "\\Directories")
                            If Not rkiro Is Nothing Then
                                Dim strInstall As String = CStr(rkiro.GetValue("Install"))
                                ' This check inserts its own separator before Bin, unlike the
                                ' concatenation in getLatestIronCADInstalled.
                                If My.Computer.FileSystem.FileExists(strInstall & "\Bin\IronCAD.exe") Then
                                    strAppName = strKeyName
                                    ' This returns the install folder, as getLatestIronCADInstalled
                                    ' does; the caller appends "Bin\IronCAD.exe".
                                    strInstallFolder = strInstall

                                    bOk = True
                                End If
                            End If

                        Catch ex As Exception
                        End Try
                    End If

                    ' The counter moves on for every matching key, even one whose executable check
                    ' failed, so the positions stay tied to the registry order.
                    CurIndex = CurIndex + 1

                End If
            Next

        Catch ex As Exception

        End Try

        Return bOk


    End Function


    ''' <summary>
    ''' Returns Nothing when no report file exists; otherwise it returns an open reader that the
    ''' caller must check for Nothing and close.
    ''' </summary>
    Private Function GetBatchReport() As System.IO.StreamReader

        Dim strBatchReportFileName As String
        Dim objBatchReport As StreamReader = Nothing

        strBatchReportFileName = My.Computer.FileSystem.SpecialDirectories.Temp + "\IPROBatchReport.dat"

        If My.Computer.FileSystem.FileExists(strBatchReportFileName) Then
            objBatchReport = New StreamReader(strBatchReportFileName, Encoding.Default)
        End If
        Return objBatchReport

    End Function


    ''' <summary>
    ''' Any error while deleting is swallowed, so a file that is locked or cannot be removed stays
    ''' in place without the caller knowing.
    ''' </summary>
    Private Sub DeleteBatchCMDFile()
        Try
            ' delete IPROBatchCommand.dat file
            Dim strFileName As String = My.Computer.FileSystem.SpecialDirectories.Temp + "\IPROBatchCommand.dat"
            If My.Computer.FileSystem.FileExists(strFileName) Then
                ' The file is sent to the Recycle Bin rather than removed for good, and
                ' OnlyErrorDialogs lets the shell show a dialog if the delete fails.
                My.Computer.FileSystem.DeleteFile(strFileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            End If
        Catch ex As Exception

        End Try


    End Sub

    ' Export3DBatch
    '   version 20.0
    'OLD
    Private Sub startExportProcessOLD()

        ' The controls are disabled up front so the file list and format settings cannot change
        ' during the export loop.
        btnExport.Enabled = False
        btnSelectDrawings.Enabled = False
        TabFormat.Enabled = False

        Dim vIzDoc As IZDoc = Nothing
        Dim vSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim strInputFilePath As String
        Dim strOutputFilePath As String = ""

        ' DontStartUpAddIn is 1 only around the launch attempt; each launch outcome, whether
        ' failure, exception or success, resets it to 0 before the export work starts.
        SetOkToStopIPROAddin(1)


        ' Any earlier automation instance is quit first, so the export always runs in a freshly
        ' created application; errors from quit are ignored.
        If Not (m_objICApp Is Nothing) Then
            Try
                m_objICApp.quit()
            Catch ex As Exception

            End Try
        End If
        m_objICApp = Nothing


        Try
            ' CreateObject resolves the program ID at run time, so the calls on m_objICApp are
            ' late-bound.
            m_objICApp = CreateObject("IronCAD.Application")

            If Not m_objICApp Is Nothing Then
                ' The instance is hidden and put in automation mode so it does not draw or wait on
                ' the user while files are processed.
                m_objICApp.Visible = False
                m_objICApp.Automation = True
            Else
                MsgBox("Unable to start IronCAD.  Please make sure IronCAD is properly installed.", MsgBoxStyle.Critical)
                SetOkToStopIPROAddin(0)
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Unable to start IronCAD.  Please make sure IronCAD is properly installed.", MsgBoxStyle.Critical)

            SetOkToStopIPROAddin(0)

            Exit Sub
        End Try
        SetOkToStopIPROAddin(0)

        m_cIronCADApp = Nothing
        Try
            ' If ZIronCADApp throws, ZInovateApp is tried instead; if both give nothing, the file
            ' loop below is skipped altogether.
            m_cIronCADApp = m_objICApp.ZIronCADApp
        Catch ex As Exception
            If m_cIronCADApp Is Nothing Then
                m_cIronCADApp = m_objICApp.ZInovateApp
            End If
        End Try

        m_bInElaboration = True

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If Not m_cIronCADApp Is Nothing Then
            Dim IZAppSetups As interop.ICApiIronCAD.IZBaseAppSetups = DirectCast(m_cIronCADApp, interop.ICApiIronCAD.IZBaseAppSetups)

            Dim ii As Integer
            ' m_strFiles must be an allocated array, because UBound fails on Nothing; empty
            ' entries are counted in the progress label but not opened.
            For ii = 0 To UBound(m_strFiles)
                ' An interruption is checked at several points, and each exit quits the
                ' application so no hidden instance is left running.
                If m_bProcessInterrupted Then
                    m_objICApp.quit()
                    m_objICApp = Nothing
                    Exit Sub

                End If

                strInputFilePath = m_strFiles(ii)

                ' For example, the third of ten files shows "3 of 10".
                tsLabelCnt.Text = CStr(ii + 1) & " of " & CStr(UBound(m_strFiles) + 1)
                Debug.Print(strInputFilePath)
                If Not strInputFilePath = "" Then

                    ' DoEvents lets the form handle pending messages, such as repainting the
                    ' status labels, between files.
                    Application.DoEvents()

                    tLblStatus.Text = strInputFilePath


                    If m_bProcessInterrupted Then
                        m_objICApp.quit()
                        m_objICApp = Nothing

                        Exit Sub
                    End If

                    vIzDoc = m_cIronCADApp.OpenFile(strInputFilePath, False)

                    vSceneDoc = DirectCast(vIzDoc, interop.ICApiIronCAD.IZSceneDoc)

                    ' If reading the child count throws, itemsCount stays at its default of 0, and
                    ' the file is skipped but still closed.
                    Dim itemsCount As Integer
                    Try
                        itemsCount = vSceneDoc.GetChildrenElementsCount()
                    Catch ex As Exception

                    End Try

                    If itemsCount > 0 Then
                        Dim cIZElm As IZElement
                        Dim IZAsm As IZAssembly
                        Dim IZElmAsm As IZElement

                        ' A single top-level element is exported directly; with more than one, a
                        ' new assembly is created and the other top-level elements are added to
                        ' it, so the whole scene goes out as one file.
                        If itemsCount = 1 Then
                            cIZElm = vSceneDoc.GetFirstChild()

                            If ExportElement(cIZElm, strOutputFilePath, strInputFilePath) = True Then

                            End If
                        Else
                            IZAsm = vSceneDoc.CreateAssembly


                            IZElmAsm = DirectCast(IZAsm, interop.ICApiIronCAD.IZElement)


                            Dim loopCnt As Long

                            ' Each pass takes the first top-level child. When that child is the
                            ' new assembly itself, the next child is used instead. The loop ends
                            ' when a pass began with one child, or when no child other than the
                            ' assembly is found.
                            Do

                                Application.DoEvents()

                                loopCnt = vSceneDoc.GetChildrenElementsCount()

                                cIZElm = vSceneDoc.GetFirstChild()

                                If Not cIZElm Is Nothing Then

                                    If Not cIZElm Is IZElmAsm Then

                                        Application.DoEvents()
                                        IZAsm.AddChild(cIZElm)

                                        If m_bProcessInterrupted Then
                                            vIzDoc.Close()
                                            m_objICApp.quit()
                                            m_objICApp = Nothing
                                            Exit Sub
                                        End If
                                    Else    ' <--- added 11.0
                                        cIZElm = vSceneDoc.GetNextChild()
                                        If Not cIZElm Is Nothing Then
                                            Application.DoEvents()

                                            If Not cIZElm Is IZElmAsm Then
                                                IZAsm.AddChild(cIZElm)
                                            End If
                                        Else
                                            Exit Do
                                        End If

                                    End If
                                Else
                                    Exit Do
                                End If

                                If m_bProcessInterrupted Then
                                    vIzDoc.Close()
                                    m_objICApp.quit()
                                    m_objICApp = Nothing
                                    Exit Sub
                                End If

                            Loop Until loopCnt = 1

                            ' The export is given the combined assembly, so the output files are
                            ' named after the input scene, not after any single element.
                            If ExportElement(IZElmAsm, strOutputFilePath, strInputFilePath) = True Then

                            End If

                            If m_bProcessInterrupted Then
                                vIzDoc.Close()

                                m_objICApp.quit()
                                m_objICApp = Nothing
                                Exit Sub
                            End If

                        End If

                    End If

                    ' Each document is closed after its export so that only one file is open in
                    ' the application at a time.
                    vIzDoc.Close()

                End If
            Next

        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        m_bInElaboration = False

        ' On normal completion the hidden instance is quit and the reference cleared.
        If Not (m_objICApp Is Nothing) Then
            m_objICApp.quit()
            m_objICApp = Nothing
        End If


    End Sub



    ''' <summary>
    ''' Exports one element in every checked format, accepting only assemblies, parts and
    ''' sheet-metal parts. Any other element type returns False before any export starts. The
    ''' function returns True once at least one checked format has reached its export calls.
    ''' </summary>
    Private Function ExportElement(ByVal cIZElm As IZElement, ByVal strPathToExport As String, ByVal strSceneName As String) As Boolean

        Dim vOK As Boolean
        Dim strExt As String = ""

        Dim vModelToExp As eZModelType
        Dim fileInfo As FileInfo

        Dim cIZAsm As IZAssembly = Nothing
        Dim cIZPart As IZPart = Nothing


        Dim iCnt As Integer
        Dim IZAppSetups As interop.ICApiIronCAD.IZBaseAppSetups


        If cIZElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            cIZAsm = DirectCast(cIZElm, IZAssembly)
        ElseIf cIZElm.Type = eZElementType.Z_ELEMENT_PART Or cIZElm.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
            cIZPart = DirectCast(cIZElm, IZPart)
        Else
            Return False
        End If


        IZAppSetups = DirectCast(m_cIronCADApp, interop.ICApiIronCAD.IZBaseAppSetups)

        ' Silent mode is set once before the loop, and the IGES, STL and VRML cases set it again
        ' along with their own setup objects.
        IZAppSetups.SilentMode = True

        For iCnt = 0 To ListFormat.Items.Count - 1
            If ListFormat.GetItemCheckState(iCnt) = CheckState.Checked Then

                getDialogSettings(iCnt)

                Select Case iCnt
                    'ACIS
                    Case 0
                        ' The combo's numeric DataValue is converted straight to the API's
                        ' model-type enum, so the combo values must match that enum.
                        vModelToExp = CType(Val(ComboACISVersion.SelectedItem.DataValue), eZModelType)
                        strExt = ".Sat"

                        'Parasolid
                    Case 1
                        vModelToExp = CType(Val(ComboParasolidVersion.SelectedItem.DataValue), eZModelType)
                        strExt = ".x_t"

                        'STEP
                    Case 2
                        vModelToExp = CType(Val(ComboStepVersion.SelectedItem.DataValue), eZModelType)
                        strExt = ".stp"

                        'IGES
                    Case 3
                        vModelToExp = eZModelType.Z_MODEL_IGES
                        strExt = ".igs"

                        IZAppSetups = DirectCast(m_cIronCADApp, interop.ICApiIronCAD.IZBaseAppSetups)
                        IZAppSetups.SilentMode = True

                        IZAppSetups.IgesExportSetup.AllSurfaceAsNurbs = ToggleIGESExportNURBS.Checked

                        IZAppSetups.IgesExportSetup.CustomizationFavor = CType(Val(ComboCustomIGES.SelectedItem.DataValue), eZIgesCustomizationFavor)

                        ' When more than one option is checked, solid takes precedence over
                        ' trimmed surface, and curve is used only when neither is checked.
                        If OptionIGESExportSolid.Checked = True Then
                            IZAppSetups.IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_SOLID
                        ElseIf OptionIGESExportTrimSurf.Checked = True Then
                            IZAppSetups.IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_TRIMMED_SURFACE
                        Else
                            IZAppSetups.IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_CURVE
                        End If

                        'STL
                    Case 5

                        vModelToExp = eZModelType.Z_MODEL_STEREOLITHOGRAPHY
                        strExt = ".stl"

                        IZAppSetups = DirectCast(m_cIronCADApp, interop.ICApiIronCAD.IZBaseAppSetups)
                        IZAppSetups.SilentMode = True

                        IZAppSetups.StlExportSetup.Binary = ToggleSTLInBinary.Checked

                        ' The line-ending choice checks PC first, then MAC, and falls back to
                        ' UNIX; VRML below uses the same order.
                        If OptionSTL_PC.Checked = True Then
                            IZAppSetups.StlExportSetup.EndOfLine = eZEndOfLineType.Z_PC
                        ElseIf OptionSTL_MAC.Checked = True Then
                            IZAppSetups.StlExportSetup.EndOfLine = eZEndOfLineType.Z_MAC
                        Else
                            IZAppSetups.StlExportSetup.EndOfLine = eZEndOfLineType.Z_UNIX
                        End If

                        'VRML
                    Case 4

                        vModelToExp = eZModelType.Z_MODEL_VRML
                        strExt = ".wrl"

                        IZAppSetups = DirectCast(m_cIronCADApp, interop.ICApiIronCAD.IZBaseAppSetups)
                        IZAppSetups.SilentMode = True

                        If OptionVRML_PC.Checked = True Then
                            IZAppSetups.WrlExportSetup.EndOfLine = eZEndOfLineType.Z_PC
                        ElseIf OptionVRML_MAC.Checked = True Then
                            IZAppSetups.WrlExportSetup.EndOfLine = eZEndOfLineType.Z_MAC
                        Else
                            IZAppSetups.WrlExportSetup.EndOfLine = eZEndOfLineType.Z_UNIX
                        End If

                        IZAppSetups.WrlExportSetup.ConvertedImageType = CType(Val(ComboImgFormat.SelectedItem.DataValue), eZVRMImageExportType)

                        IZAppSetups.WrlExportSetup.ExportGZIP = ToggleVRMLGZIP.Checked

                        IZAppSetups.WrlExportSetup.GroupObjectsByMaterial = ToggleVRMLGroupBymaterial.Checked

                        ' Val takes the leading number of the text, so an empty field gives a JPEG
                        ' quality of 0 and "85abc" gives 85.
                        IZAppSetups.WrlExportSetup.JpegQuality = CInt(Val(txtQuality.Text))

                        IZAppSetups.WrlExportSetup.MakeAllPolygonsVertex = ToggleVRMLConvex.Checked

                        IZAppSetups.WrlExportSetup.MaxPixelNumForResizeImage = CInt(Val(txtPixel.Text))

                        IZAppSetups.WrlExportSetup.MinimizeFileSize = ToggleVRMLMinFile.Checked

                        IZAppSetups.WrlExportSetup.OutputBackground = ToggleVRMLBackground.Checked

                        IZAppSetups.WrlExportSetup.OutputCamera = ToggleVRMLCamera.Checked

                        IZAppSetups.WrlExportSetup.OutputLights = ToggleVRMLLights.Checked

                        IZAppSetups.WrlExportSetup.OutputTextureData = ToggleVRMLTextures.Checked

                        IZAppSetups.WrlExportSetup.OutputTextureImage = ToggleVRMLImagesDirectory.Checked

                        IZAppSetups.WrlExportSetup.OutputTextureManifest = ToggleVRMLList.Checked

                        IZAppSetups.WrlExportSetup.ResizeImage = ToggleVRMLRedimPixel.Checked

                        IZAppSetups.WrlExportSetup.TextureConvertType = CType(Val(ComboVRMLConvert.SelectedItem.DataValue), eZTextureConvertType)

                        IZAppSetups.WrlExportSetup.VRML20 = ToggleVRML2.Checked

                End Select


                ' When the file is not kept in its native folder, output goes to txtDir;
                ' Directory.CreateDirectory also creates any missing parent folders.
                If Not ToggleKeepInNativeFolder.Checked Then
                    strPathToExport = txtDir.Text

                    If Not Directory.Exists(strPathToExport) Then
                        Directory.CreateDirectory(strPathToExport)
                    End If

                Else
                    strPathToExport = ""
                End If

                ' An empty path means the native folder is wanted, so the scene file's own
                ' directory is used.
                If strPathToExport = "" Then
                    fileInfo = New FileInfo(strSceneName)

                    strPathToExport = fileInfo.DirectoryName
                End If


                ' The name is made unique by adding a numeric suffix. For example, if Bracket.stp
                ' already exists, Bracket_1.stp is tried next, then Bracket_2.stp, until a free
                ' name is found.
                Dim sFileNameOnly As String = Path.GetFileNameWithoutExtension(strSceneName)

                Dim fcnt As Integer = 0

                Dim strAddFCnt As String = ""

                Do
                    If File.Exists(strPathToExport & "\" & sFileNameOnly & strAddFCnt & strExt) Then
                        fcnt = fcnt + 1
                        strAddFCnt = "_" & CStr(fcnt)
                    Else
                        Exit Do
                    End If
                Loop

                If Not cIZAsm Is Nothing Then
                    ' Export is given the path without an extension, while the existence check
                    ' above uses strExt.
                    cIZAsm.Export(strPathToExport & "\" & sFileNameOnly & strAddFCnt, vModelToExp)
                End If

                If Not cIZPart Is Nothing Then
                    cIZPart.Export(strPathToExport & "\" & sFileNameOnly & strAddFCnt, vModelToExp)
                End If

                vOK = True

            End If

        Next

        Return vOK

    End Function



    Private Sub btnSelectDrawings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectDrawings.Click
        ' open dialog to select files to export

        Dim cIPRO As New IPROExport.IPROExport
        ' After the export manager returns, the file list view is rebuilt from its result.
        cIPRO.StartExportManager(Nothing)

        populateLViewFilesToExport()

        ' 12.0
        btnExport.Enabled = False

        ' Export is enabled only when at least one format is checked and at least one file is
        ' listed, and the licence check left ListFormat enabled. The loop stops at the first
        ' checked format.
        For i As Integer = 0 To ListFormat.Items.Count - 1

            If ListFormat.GetItemCheckState(i) = CheckState.Checked Then

                If LvFilesToExport.Items.Count > 0 Then
                    btnExport.Enabled = ListFormat.Enabled
                End If
                Exit For

            End If

        Next


    End Sub


    ''' <summary>
    ''' Writes the DontStartUpAddIn value under the add-in's settings key in HKCU. If the key is
    ''' missing, it is created under Software first.
    ''' </summary>
    Public Sub SetOkToStopIPROAddin(ByVal iValue As Integer)
        Dim ckey1 As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

        If Not ckey1 Is Nothing Then
            ckey1.SetValue("DontStartUpAddIn", iValue)
        Else
            ckey1 = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
            ckey1 = ckey1.CreateSubKey("Prirevo\IronPROXT")
            ckey1.SetValue("DontStartUpAddIn", iValue)

        End If

    End Sub


    Private Sub setActiveLanguage()
        Dim strLanguage As String = ""

        Try
            ' The key is opened read-only; a missing key or an empty Language value leaves the
            ' current UI culture unchanged.
            Dim ckey1 As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not ckey1 Is Nothing Then

                strLanguage = CStr(ckey1.GetValue("Language"))

                If Not strLanguage = "" Then
                    ' An unknown culture name throws, and the Catch ignores it; a valid name
                    ' affects only resources looked up on this thread after this call.
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strLanguage)

                End If

            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Fills ComboApplications with the names returned by getIronCADInstalled, in the same order.
    ''' Names for versions 12.0 to 19.0 are replaced by longer display labels.
    ''' </summary>
    Private Sub populateComboApplication()

        Dim vAppInstalled() As String

        Dim iCnt As Integer

        vAppInstalled = getIronCADInstalled()

        If Not vAppInstalled Is Nothing Then
            For iCnt = 0 To vAppInstalled.Length - 1

                Dim vAppToString As String = vAppInstalled(iCnt)

                ' The comparisons are exact and case-sensitive, so any other name, including a
                ' different spelling of a listed version, is added unchanged.
                If vAppInstalled(iCnt) = "IRONCAD 12.0" Then
                    vAppToString = "IRONCAD 2009 (v12.0)"
                ElseIf vAppInstalled(iCnt) = "IRONCAD 13.0" Then
                    vAppToString = "IRONCAD 2011 (v13.0)"
                ElseIf vAppInstalled(iCnt) = "IRONCAD 14.0" Then
                    vAppToString = "IRONCAD 2012 (v14.0)"
                ElseIf vAppInstalled(iCnt) = "IRONCAD 15.0" Then
                    vAppToString = "IRONCAD 2013 (v15.0)"
                ElseIf vAppInstalled(iCnt) = "IRONCAD 16.0" Then
                    vAppToString = "IRONCAD 2014 (v16.0)"
                ElseIf vAppInstalled(iCnt) = "IRONCAD 17.0" Then
                    vAppToString = "IRONCAD 2015 (v17.0)"
                ElseIf vAppInstalled(iCnt) = "IRONCAD 18.0" Then
                    vAppToString = "IRONCAD 2016 (v18.0)"
                ElseIf vAppInstalled(iCnt) = "IRONCAD 19.0" Then
                    vAppToString = "IRONCAD 2017 (v19.0)"
                End If

                ComboApplications.Items.Add(vAppToString)

            Next

        End If
    End Sub


End Class
