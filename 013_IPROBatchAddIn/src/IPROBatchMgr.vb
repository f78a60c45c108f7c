' An IronCAD add-in that, once the host opens its first framed document, reads a batch command
' file from the user's temp folder, runs one job over a list of files, and then exits IronCAD.
' InitSelf clears the report file and hooks the application events. DocumentWithFrameOpened
' unhooks them so the batch runs only once, then hands the command file to ParseBatchCMDFile. That
' method chooses, from the file's first line, a parser for printing, 2D drawing export, 3D export,
' 3D import, or changing or updating linked-scene sources. Each parser reads its settings as
' fixed-order lines from the same StreamReader and treats each remaining line as one work item,
' usually a file to open, process and close. Progress and errors go through AddMessageToReport to
' a report file in temp, and many failures are logged or swallowed so one bad file does not stop
' the run; DeInitSelf writes LoadOnStartup = 0 under the add-in's registry key for the running
' IronCAD version.
Imports interop.ICApiIronCAD
Imports System.IO
Imports System.Windows.Forms


''' <summary>
''' Registers the class for COM with a fixed GUID and ProgId and no generated class interface, so
''' the host reaches it through the interfaces it implements, here IZAddinServer.
''' </summary>
<System.Runtime.InteropServices.Guid("FF0833D8-0DE3-48BF-800C-F36740EF432A")> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
<System.Runtime.InteropServices.ProgId("IPROBatchAddIn.IPROBatchMgr")> _
Public Class IPROBatchMgr
    Implements IZAddinServer

    ''' <summary>
    ''' Set when a batch run starts; DocumentWithFrameOpened checks it so the command file is
    ''' processed at most once per session.
    ''' </summary>
    Dim m_bAddIninElaboration As Boolean
    ''' <summary>
    ''' Host application, stored by InitSelf; the parsers cast it to IZBaseAppSetups to set
    ''' SilentMode and the export setups, and use it to open, create and reach the active document.
    ''' </summary>
    Dim m_cICapp As IZBaseApp
    ''' <summary>
    ''' WithEvents field: assigning the application object to it attaches the
    ''' DocumentWithFrameOpened handler, and setting it to Nothing detaches the handler again.
    ''' </summary>
    Public WithEvents m_cAppEvents As ZAppEventsObj

    ''' <summary>
    ''' Settings for ParseExport3DCMDFile, filled field by field from the command file and passed by
    ''' value to ExportElement. Each format has an enabled flag, an output folder, and a
    ''' keep-in-native-folder flag that, when set, replaces the folder with the scene's own folder;
    ''' format options follow. The version integers are cast straight to eZModelType and used as the
    ''' export type.
    ''' </summary>
    Structure structExport
        Dim bAcisEnabled As Boolean
        Dim strAcisDir As String
        Dim bAcisKeepInNativeFolder As Boolean
        Dim iAcisVersion As Integer

        Dim bParasolidEnabled As Boolean
        Dim strParasolidDir As String
        Dim bParasolidKeepInNativeFolder As Boolean
        Dim iParasolidVersion As Integer

        Dim bStepEnabled As Boolean
        Dim strStepDir As String
        Dim bStepKeepInNativeFolder As Boolean
        Dim iStepVersion As Integer
        Dim bStepFixElementNames As Boolean
        ''' <summary>
        ''' Holds an eZSTEPExportUnit value parsed by name and copied to StepExportSetup.ExportUnit
        ''' before each STEP export.
        ''' </summary>
        Dim iStepUnit As Integer

        Dim bIGESEnabled As Boolean
        Dim strIGESDir As String
        Dim bIGESKeepInNativeFolder As Boolean
        ''' <summary>
        ''' Passed unchanged to IgesExportSetup.CustomizationFavor.
        ''' </summary>
        Dim iIGESCustom As Integer
        Dim bIGESExportCurves As Boolean
        Dim bIGESExportSolid As Boolean
        Dim bIGESTrimSurf As Boolean
        Dim bIGESNurbs As Boolean

        Dim bVRMLEnabled As Boolean
        Dim strVRMLDir As String
        Dim bVRMLKeepInNativeFolder As Boolean
        ''' <summary>
        ''' ExportElement applies one end-of-line style: PC when bVRMLPc is set, else Mac when
        ''' bVRMLMac is set, else Unix.
        ''' </summary>
        Dim bVRMLMac As Boolean
        Dim bVRMLPc As Boolean
        Dim bVRMLUnix As Boolean
        Dim bVRML2 As Boolean
        Dim bVRMLCamera As Boolean
        Dim bVRMLLights As Boolean
        Dim bVRMLBackground As Boolean
        Dim bVRMLConvex As Boolean
        Dim bVRMLMinFile As Boolean
        Dim bVRMLGroupBymaterial As Boolean
        Dim bVRMLGZIP As Boolean
        Dim bVRMLTextures As Boolean
        Dim bVRMLImagesDirectory As Boolean
        Dim bVRMLRedimPixel As Boolean
        Dim bVRMLList As Boolean
        ''' <summary>
        ''' This and the next three integers go unchanged to WrlExportSetup: pixel limit for
        ''' resizing, JPEG quality, texture conversion type and converted image type.
        ''' </summary>
        Dim iVRMLPixel As Integer
        Dim iVRMLQuality As Integer
        Dim iVRMLConvert As Integer
        Dim iVRMLImgFormat As Integer

        Dim bSTLEnabled As Boolean
        Dim strSTLDir As String
        Dim bSTLKeepInNativeFolder As Boolean
        Dim bSTLMac As Boolean
        Dim bSTLPc As Boolean
        Dim bSTLUnix As Boolean
        Dim bSTLInBinary As Boolean

        Dim bOBJEnabled As Boolean
        Dim strOBJDir As String
        Dim bOBJKeepInNativeFolder As Boolean
        Dim bOBJMac As Boolean
        Dim bOBJPc As Boolean
        Dim bOBJUnix As Boolean
        Dim bOBJGroupByMaterial As Boolean
        Dim bOBJOutputMaterialFile As Boolean
        Dim bOBJWriteManifest As Boolean
        Dim bOBJTessellate As Boolean
        Dim bOBJExportTextureCoord As Boolean
        ''' <summary>
        ''' Passed to ObjExportSetup.MaxVertexNumForTessellate.
        ''' </summary>
        Dim iOBJTessellateValue As Integer

        Dim bPDF3DEnabled As Boolean
        Dim strPDF3DDir As String
        Dim bPDF3DKeepInNativeFolder As Boolean

        Dim bCatiaV5Enabled As Boolean
        Dim strCatiaDir As String
        Dim bCatiaKeepInNativeFolder As Boolean

    End Structure
    ''' <summary>
    ''' One 2D export profile for ParseExport2DCMDFile, read from 24 consecutive command-file lines
    ''' in a fixed order, kept in an ArrayList, and applied to every sheet of every drawing.
    ''' TEMPFolder does not keep its file value when JoinSheets is set: the export loop overwrites
    ''' it with the staging folder.
    ''' </summary>
    Private Class ExportSetting
        Private m_iType As Integer
        Private m_strTypeName As String
        Private m_strExtension As String
        Private m_bEnabled As Boolean
        Private m_iCurveType As Integer
        Private m_bIgnoreScale As Boolean
        Private m_bUseICPrefix As Boolean
        Private m_bExportColors As Boolean
        Private m_bExportInLayers As Boolean
        Private m_bAllSheets As Boolean
        Private m_strSheets As String
        Private m_bUseTheSameFolder As Boolean
        Private m_bJoinSheets As Boolean
        Private m_strFolderName As String
        Private m_strTempFolder As String
        Private m_iDPI As Integer
        ''' <summary>
        ''' Integer layout mode for joinSheetFiles: 0 puts (file count / JoinRowCol) files in each
        ''' row, any other value puts JoinRowCol files in each row.
        ''' </summary>
        Private m_bJoinMode As Integer
        Private m_iJoinRowCol As Integer
        Private m_bExportOnlyJoinedFile As Boolean
        Private m_bScaleBasedOnScale As Boolean
        Private m_dScale As Double
        Private m_strViewScaleName As String
        Private m_bScaleBasedOnScaleName As Boolean
        Private m_bOverwriteExistingFiles As Boolean
        ''' <summary>
        ''' Export type code passed as the last argument of IZTDExportControl.ExportSheet.
        ''' </summary>
        Public Property Type As Integer
            Get
                Return m_iType
            End Get
            Set(value As Integer)
                m_iType = value
            End Set
        End Property
        Public Property TypeName As String
            Get
                Return m_strTypeName
            End Get
            Set(value As String)
                m_strTypeName = value
            End Set
        End Property
        Public Property JoinMode As Integer
            Get
                Return m_bJoinMode
            End Get
            Set(value As Integer)
                m_bJoinMode = value
            End Set
        End Property

        ''' <summary>
        ''' Divisor of the file count in join mode 0, the number of files per row in any other mode;
        ''' see joinSheetFiles.
        ''' </summary>
        Public Property JoinRowCol As Integer
            Get
                Return m_iJoinRowCol
            End Get
            Set(value As Integer)
                m_iJoinRowCol = value
            End Set
        End Property
        Public Property ScaleBasedOnViewScale As Boolean
            Get
                Return m_bScaleBasedOnScale
            End Get
            Set(value As Boolean)
                m_bScaleBasedOnScale = value
            End Set
        End Property
        ''' <summary>
        ''' When joining, each per-sheet file is moved into the staging folder instead of copied, so
        ''' only the joined file stays in the output folder.
        ''' </summary>
        Public Property ExportOnlyJoinedFile As Boolean
            Get
                Return m_bExportOnlyJoinedFile
            End Get
            Set(value As Boolean)
                m_bExportOnlyJoinedFile = value
            End Set
        End Property
        ''' <summary>
        ''' Used in every output name and to choose the join format. joinSheetFiles joins only when
        ''' it reads exactly DXF (surrounding spaces allowed) or DWG, in upper case.
        ''' </summary>
        Public Property FileExtension As String
            Get
                Return m_strExtension
            End Get
            Set(value As String)
                m_strExtension = value
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return m_bEnabled
            End Get
            Set(value As Boolean)
                m_bEnabled = value
            End Set
        End Property
        ''' <summary>
        ''' When False, a _1, _2 ... suffix is added to the name until no file of that name exists.
        ''' </summary>
        Public Property OverwriteExistingFiles As Boolean
            Get
                Return m_bOverwriteExistingFiles
            End Get
            Set(value As Boolean)
                m_bOverwriteExistingFiles = value
            End Set
        End Property


        ''' <summary>
        ''' Stages the per-sheet files in a temp folder and, after the drawing closes, merges them
        ''' into one file named after the drawing.
        ''' </summary>
        Public Property JoinSheets As Boolean
            Get
                Return m_bJoinSheets
            End Get
            Set(value As Boolean)
                m_bJoinSheets = value
            End Set
        End Property

        ''' <summary>
        ''' 1 maps to the default curve representation, 2 to NURBS, and -1 to the sheet's own
        ''' DefaultCurveType.
        ''' </summary>
        Public Property CurveType As Integer
            Get
                Return m_iCurveType
            End Get
            Set(value As Integer)
                m_iCurveType = value
            End Set
        End Property
        Public Property IgnoreScale As Boolean
            Get
                Return m_bIgnoreScale
            End Get
            Set(value As Boolean)
                m_bIgnoreScale = value
            End Set
        End Property
        Public Property UseICPrefix As Boolean
            Get
                Return m_bUseICPrefix
            End Get
            Set(value As Boolean)
                m_bUseICPrefix = value
            End Set
        End Property
        Public Property ExportColors As Boolean
            Get
                Return m_bExportColors
            End Get
            Set(value As Boolean)
                m_bExportColors = value
            End Set
        End Property
        Public Property ExportInLayers As Boolean
            Get
                Return m_bExportInLayers
            End Get
            Set(value As Boolean)
                m_bExportInLayers = value
            End Set
        End Property
        Public Property ExportAllSheets As Boolean
            Get
                Return m_bAllSheets
            End Get
            Set(value As Boolean)
                m_bAllSheets = value
            End Set
        End Property
        ''' <summary>
        ''' True writes beside the drawing; False writes into FolderName, which is created when
        ''' missing.
        ''' </summary>
        Public Property ExportInTheSameFolder As Boolean
            Get
                Return m_bUseTheSameFolder
            End Get
            Set(value As Boolean)
                m_bUseTheSameFolder = value
            End Set
        End Property
        Public Property FolderName As String
            Get
                Return m_strFolderName
            End Get
            Set(value As String)
                m_strFolderName = value
            End Set
        End Property
        ''' <summary>
        ''' The value read from the file is replaced with
        ''' %TEMP%\IPROExport2D\&lt;extension&gt;&lt;type name&gt; before use whenever JoinSheets is
        ''' set.
        ''' </summary>
        Public Property TEMPFolder As String
            Get
                Return m_strTempFolder
            End Get
            Set(value As String)
                m_strTempFolder = value
            End Set
        End Property

        ''' <summary>
        ''' Comma list of 1-based sheet positions and ranges, such as 1,3,5-7. It is consulted only
        ''' when ExportAllSheets is False.
        ''' </summary>
        Public Property SheetsToExport As String
            Get
                Return m_strSheets
            End Get
            Set(value As String)
                m_strSheets = value
            End Set
        End Property

        Public Property DPI As Integer
            Get
                Return m_iDPI
            End Get
            Set(value As Integer)
                m_iDPI = value
            End Set
        End Property
        ''' <summary>
        ''' Used only from API version 15 on, with ScaleBasedOnViewScale set and
        ''' ScaleBasedOnViewName clear; a value of 0 applies no scale.
        ''' </summary>
        Public Property Scale As Double
            Get
                Return m_dScale
            End Get
            Set(value As Double)
                m_dScale = value
            End Set
        End Property
        ''' <summary>
        ''' View label, matched ignoring case by getScaleValueForView when ScaleBasedOnViewName is
        ''' set.
        ''' </summary>
        Public Property ViewScaleName As String
            Get
                Return m_strViewScaleName
            End Get
            Set(value As String)
                m_strViewScaleName = value
            End Set
        End Property
        Public Property ScaleBasedOnViewName As Boolean
            Get
                Return m_bScaleBasedOnScaleName
            End Get
            Set(value As Boolean)
                m_bScaleBasedOnScaleName = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The host calls this when the add-in loads. It deletes the previous report before writing the
    ''' first message, so each session's report starts empty, then keeps the application and
    ''' subscribes to its events.
    ''' </summary>
    Public Sub InitSelf(piAddinSite As ZAddinSite) Implements IZAddinServer.InitSelf
        DeleteBatchReport()
        AddMessageToReport(Now & "     IronCAD Started in Batch Mode in InitSelf")
        m_cICapp = piAddinSite.Application


        Try
            ' Assigning the application to the WithEvents field casts it to ZAppEventsObj and
            ' attaches DocumentWithFrameOpened. If the cast throws, the exception is only logged
            ' and no batch will run.
            m_cAppEvents = m_cICapp
        Catch ex As Exception
            AddMessageToReport(Now & "     <<IronCAD Exception in DocumentWithFrameOpened>>" & " Exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Derives the registry application name from the API version and disables auto-loading.
    ''' Example: ApiVersion "17.3" gives Val 17.3, CInt 17, and the name "IRONCAD 17.0".
    ''' </summary>
    Public Sub DeInitSelf() Implements IZAddinServer.DeInitSelf
        Dim strVersion As String = CInt(Val(m_cICapp.ApiVersion)) & ".0"
        Dim strApp As String = "IRONCAD " & strVersion
        DisableAddin(strApp)
        ' Detaches any remaining event handler before the host releases the add-in.
        m_cAppEvents = Nothing
    End Sub

    ''' <summary>
    ''' Start of a batch run, fired when the host opens a document with a frame. The handler
    ''' detaches itself first, so documents opened later by the parsers do not fire it again, and
    ''' the flag blocks a second run. IronCAD is exited whether or not a command file exists, so an
    ''' add-in loaded without a job closes the host at once.
    ''' </summary>
    Public Sub DocumentWithFrameOpened(piNewDoc As IZDoc) Handles m_cAppEvents.DocumentWithFrameOpened
        Dim strFileCMD As String
        Try
            AddMessageToReport(Now & "     IronCAD Started in Batch Mode in DocumentWithFrameOpened")
            m_cAppEvents = Nothing
            If m_bAddIninElaboration Then
                Exit Try
            End If
            ' The command file is looked up in the current user's temp folder, the same folder
            ' that holds the report.
            strFileCMD = My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchCommand.dat"
            If My.Computer.FileSystem.FileExists(strFileCMD) Then
                m_bAddIninElaboration = True
                ParseBatchCMDFile(strFileCMD)
                ' Exit runs after ParseBatchCMDFile returns. That method and the parsers catch
                ' their own exceptions, so a job that fails partway still ends the session.
                m_cICapp.Exit()
            Else
                m_cICapp.Exit()
            End If
        Catch ex As Exception
            AddMessageToReport(Now & "     <<IronCAD Exception in DocumentWithFrameOpened>>" & " Exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' These handlers have no Handles clause, so the WithEvents field does not route events to
    ''' them; only DocumentWithFrameOpened is wired.
    ''' </summary>
    Public Sub DocumentCreated(piNewDoc As IZDoc)
    End Sub

    Public Sub ActiveDocChanged(piNewDoc As IZDoc)
    End Sub

    Public Sub AppDestroyNotify()
    End Sub

    Public Sub DocumentClosed(strFileName As String)
    End Sub

    Public Sub DocumentLoaded(strFileTitle As String, strFilePath As String)
    End Sub

    Public Sub DocumentOpened(piNewDoc As IZDoc)
    End Sub

    Public Sub DocumentPreClose(piNewDoc As IZDoc)

    End Sub
    ''' <summary>
    ''' Writes LoadOnStartup = 1 as a DWORD under the add-in's key for the given IronCAD application
    ''' name; an empty name does nothing. The key must already exist: OpenSubKey returns Nothing for
    ''' a missing key, and SetValue would then throw.
    ''' </summary>
    Sub EnableAddin(ByVal strApp As String)
        Dim strKey As String
        Dim key As Microsoft.Win32.RegistryKey
        If strApp <> "" Then
            strKey = "Software\\IronCAD\\" & strApp & "\\Applications\\IronPROXT_BAM"
            key = My.Computer.Registry.CurrentUser.OpenSubKey(strKey, True)
            key.SetValue("LoadOnStartup", 1, Microsoft.Win32.RegistryValueKind.DWord)
            ' On disk at once, as Windows does, for the IronCAD started next (Mono would write it later).
            key.Flush()
        End If
    End Sub
    ''' <summary>
    ''' Counterpart of EnableAddin that writes 0. DeInitSelf calls it so the add-in is marked not to
    ''' load on the next start; the same key rules apply.
    ''' </summary>
    Sub DisableAddin(ByVal strApp As String)
        Dim strKey As String
        Dim key As Microsoft.Win32.RegistryKey
        If strApp <> "" Then
            strKey = "Software\\IronCAD\\" & strApp & "\\Applications\\IronPROXT_BAM"
            key = My.Computer.Registry.CurrentUser.OpenSubKey(strKey, True)
            key.SetValue("LoadOnStartup", 0, Microsoft.Win32.RegistryValueKind.DWord)
            ' On disk at once, as Windows does, for the IronCAD started next (Mono would write it later).
            key.Flush()
        End If
    End Sub
    ''' <summary>
    ''' Opens the command file with the system ANSI code page and dispatches on its first line
    ''' compared in upper case, so "export2d" and "EXPORT2D" pick the same parser. The chosen parser
    ''' keeps reading from the same reader, so its first ReadLine returns the file's second line. An
    ''' unknown verb runs nothing. An empty file makes ReadLine return Nothing and ToUpper throw,
    ''' and the Catch logs it.
    ''' </summary>
    Private Sub ParseBatchCMDFile(ByVal strCommandFile As String)
        Dim strNextLine As String
        Dim myStreamReader As StreamReader
        AddMessageToReport(Now & "     IronCAD Started in Batch Mode in ParseBatchCMDFile: " & strCommandFile)
        Try
            myStreamReader = New StreamReader(strCommandFile, System.Text.Encoding.Default)
            strNextLine = myStreamReader.ReadLine()

            Select Case strNextLine.ToUpper
                Case "PRINT"
                    ParsePrintCMDFile(myStreamReader)
                Case "CHANGE_SOURCE"
                    ParseChangeSourceCMDFile(myStreamReader)
                Case "EXPORT2D"
                    ParseExport2DCMDFile(myStreamReader)
                Case "EXPORT3D"
                    ParseExport3DCMDFile(myStreamReader)
                Case "IMPORT3D"
                    ParseImport3DCMDFile(myStreamReader)
                Case "UPDATE_SOURCE"
                    ParseUpdateSourceCMDFile(myStreamReader)
            End Select
            myStreamReader.Close()
        Catch ex As Exception
            AddMessageToReport(Now & "     <<IronCAD Stopped in ParseBatchCMDFile>>" & " Exception: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Print job through the typed ICAPI objects. It reads the printer index, an excluded-sheets
    ''' line, quality, method and copies, then three True/False lines (fit to page, export each
    ''' sheet as PDF, zero-width lines), then one drawing path per line. For each drawing it
    ''' optionally writes every sheet to PDF, prints the active document once, and closes it.
    ''' </summary>
    Private Sub ParsePrintCMDFileICAPI(ByVal cStreamReader As StreamReader)
        ' ProcessPrint
        Dim bAllSheets As Boolean
        Dim iPrinter As Integer
        Dim iCopies As Integer
        Dim iPrintMethod As Integer
        Dim iPrintQuality As Integer
        Dim bZeroWidthLines As Boolean
        Dim bScaleToFitPage As Boolean

        Dim studioDoc As IZDoc
        Dim studioAppSetups As IZBaseAppSetups

        Dim drawingDoc As IZDrawingDoc
        Dim newPCtrl As IZPrintControl
        Dim sPrinters As Object
        Dim sPrinter As IZPrinter
        Dim sSheets As Object
        Dim strExcludeSheets As String

        Try

            studioAppSetups = m_cICapp
            studioAppSetups.SilentMode = True

            ' Val keeps the leading number and stops at the first other character, so "2 x" gives
            ' 2 and an empty line gives 0.
            iPrinter = Val(cStreamReader.ReadLine())
            strExcludeSheets = cStreamReader.ReadLine()
            iPrintQuality = Val(cStreamReader.ReadLine())
            iPrintMethod = Val(cStreamReader.ReadLine())
            iCopies = Val(cStreamReader.ReadLine())

            ' The implicit String-to-Boolean conversion accepts True/False and numeric text. Any
            ' other text throws, and the outer Catch logs it and ends the whole job.
            bScaleToFitPage = cStreamReader.ReadLine()
            bAllSheets = cStreamReader.ReadLine()
            bZeroWidthLines = cStreamReader.ReadLine()

            Dim strLine As String
            strLine = ""
            ' Reads until the end of the file; the final Nothing line is skipped by the If and
            ' then ends the loop.
            Do
                strLine = cStreamReader.ReadLine()
                If strLine IsNot Nothing Then

                    AddMessageToReport(Now() & "    Start elaboration of " & strLine)

                    studioDoc = Nothing
                    Try
                        studioDoc = m_cICapp.OpenFile(strLine, False)
                    Catch ex As Exception
                        AddMessageToReport(Now() & "    Impossible to open " & strLine)
                    End Try

                    If studioDoc Is Nothing = False Then

                        ' Assigning to IZDrawingDoc casts the opened document; a file that is not
                        ' a drawing throws here, and the outer Catch ends the job.
                        drawingDoc = studioDoc
                        sSheets = drawingDoc.GetTDSheets()
                        If bAllSheets = True Then
                            Dim kk As Integer
                            ' GetTDSheets returns a zero-based array, so the loop runs from 0 to
                            ' length - 1.
                            For kk = 0 To sSheets.length - 1
                                Dim sheet As IZTDSheet
                                sheet = sSheets(kk)

                                Application.DoEvents()
                                If sheet Is Nothing = False Then
                                    Dim strSheetName As String
                                    strSheetName = sheet.Label
                                    AddMessageToReport(Now() & "      Elaboration for Export PDF of :" & strLine & "  Sheet :" & strSheetName)
                                    Try
                                        Dim strFolderName As String
                                        Dim strFileName As String

                                        strFolderName = System.IO.Path.GetDirectoryName(strLine)
                                        strFileName = System.IO.Path.GetFileNameWithoutExtension(strLine)
                                        ' Late binding through CObj reaches ExportDrawingControl
                                        ' on the sheet. The PDF goes beside the drawing as
                                        ' <name>_<sheet label>.pdf; for example, C:\D\frame.icd
                                        ' with sheet "Front" gives C:\D\frame_Front.pdf. 19 is the
                                        ' format code passed to Export.
                                        With CObj(sheet).ExportDrawingControl

                                            .CurveRepresentation = 1
                                            .DPI = 80

                                            .Export(strFolderName & "\" & strFileName & "_" & sheet.Label & ".pdf", 19)
                                        End With
                                    Catch ex As Exception
                                        AddMessageToReport(Now() & "      ERROR Exporting PDF " & vbCrLf & ex.Message)
                                    End Try
                                End If
                                AddMessageToReport(Now() & "      Completed Export PDF  of " & strLine & " Sheet :" & sheet.Label)
                                Application.DoEvents()
                                ' SilentMode is set again after each sheet and after printing, so
                                ' it is on before the next host call.
                                studioAppSetups.SilentMode = True
                            Next
                        End If
                        Try
                            AddMessageToReport(Now() & "      Start Printing of :" & strLine)
                            ' Takes the print control from the active document rather than
                            ' studioDoc, relying on OpenFile having made the new drawing active.
                            newPCtrl = m_cICapp.ActiveDoc.PrintControl
                            If newPCtrl Is Nothing = False Then
                                sPrinters = newPCtrl.GetAvailablePrinters()
                                ' Indexes the printer list with the command-file value. An index
                                ' past the end throws and is logged by the Catch below; the
                                ' drawing is still closed afterwards.
                                sPrinter = sPrinters(iPrinter)
                                Debug.Print(sPrinter.Name)
                                newPCtrl.Printer = iPrinter
                                newPCtrl.Copies = iCopies
                                newPCtrl.PrintMethod = iPrintMethod
                                newPCtrl.ScaleToFitPage = bScaleToFitPage
                                newPCtrl.PrintQuality = iPrintQuality
                                newPCtrl.PrintRangeString = ""
                                ' Prints every sheet; the range string is cleared because the
                                ' range type is ALL.
                                newPCtrl.PrintRangeType = eZPrintRange.Z_PRINT_RANGE_ALL
                                newPCtrl.UseZeroWidthLines = bZeroWidthLines
                                newPCtrl.PrintDocument()
                            Else
                                AddMessageToReport(Now() & "      Impossible to get the PrinterControl ")
                            End If
                        Catch ex As Exception
                            AddMessageToReport(Now() & "      ERROR Getting PrinterControl " & vbCrLf & ex.Message)
                        End Try
                        studioAppSetups.SilentMode = True

                        ' Clears the modified flag before closing, so the drawing is closed as
                        ' unchanged after the export and print.
                        studioDoc.SetModifiedFlag(False)
                        studioDoc.Close2(True)
                        AddMessageToReport(Now() & "      Closing   of " & strLine)
                    End If
                End If
            Loop While strLine IsNot Nothing
        Catch ex As Exception
            AddMessageToReport(Now() & "    ERROR : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The PRINT job. It reads the printer index, an excluded-sheets line, print mode, print method
    ''' and copies, then three True/False lines (fit to page, also export each sheet as PDF,
    ''' zero-width lines), then one drawing path per line. A running IronCAD is reached through
    ''' late-bound COM for opening and per-sheet printing, and through the typed ActiveDoc for sheet
    ''' settings and closing. Before printing each sheet it writes PDF printer settings naming the
    ''' output file, and afterwards it waits until that settings file is gone.
    ''' </summary>
    Private Sub ParsePrintCMDFile(ByVal cStreamReader As StreamReader)
        ' ProcessPrint
        Dim bExportPDFWith3D As Boolean
        Dim iPrinter As Integer
        Dim iCopies As Integer

        Dim iPrintMode As Integer
        Dim iPrintMethod As Integer
        Dim studioApp As Object
        Dim studioDoc As Object
        Dim studioAppSetups As IZBaseAppSetups

        Dim strExcludeSheets As String
        Dim iStep As Integer
        Dim bZeroWidthLines As Boolean
        Dim bScaleToFitPage As Boolean

        Try
            studioAppSetups = m_cICapp
            studioAppSetups.SilentMode = True
            ' iStep records the last stage reached, and the outer Catch logs it to place a
            ' failure. For example, "ERROR at ID: 7" means the exception came while the sheet's
            ' printer was being set up or printing.
            iStep = 0
            iPrinter = Val(cStreamReader.ReadLine())
            strExcludeSheets = cStreamReader.ReadLine()
            iPrintMode = Val(cStreamReader.ReadLine())
            iPrintMethod = Val(cStreamReader.ReadLine())
            iCopies = Val(cStreamReader.ReadLine())
            bScaleToFitPage = cStreamReader.ReadLine()
            bExportPDFWith3D = cStreamReader.ReadLine()
            bZeroWidthLines = cStreamReader.ReadLine()
            ' Attaches to an already running IronCAD through COM. The late-bound object exposes
            ' ModelBooks and Sheets, which this method uses in place of the ICAPI calls.
            studioApp = GetObject(, "IronCAD.Application")
            If studioApp Is Nothing = False Then

                Dim strLine As String
                strLine = ""
                Do
                    studioDoc = Nothing
                    strLine = cStreamReader.ReadLine()
                    ' Open the sketch file.
                    If strLine IsNot Nothing Then

                        AddMessageToReport(Now() & "    Start elaboration of " & strLine)
                        Try
                            ' ModelBooks.Add opens the drawing. A failure is swallowed and
                            ' reported below as impossible to open.
                            studioDoc = studioApp.ModelBooks.Add(strLine, False)
                        Catch ex As Exception

                        End Try
                        If studioDoc Is Nothing Then
                            AddMessageToReport(Now() & "    Impossible to open " & strLine)
                        Else
                            AddMessageToReport(Now() & "      File Opened :" & strLine)
                            Dim aDoc As IZDoc
                            Dim aDrawingDoc As IZDrawingDoc
                            ' Both references point at the active document, taken to be the one
                            ' just opened: aDrawingDoc is used for the sheet settings, aDoc for
                            ' closing.
                            aDoc = m_cICapp.ActiveDoc
                            aDrawingDoc = m_cICapp.ActiveDoc

                            iStep = 1
                            Dim aSheet As IZTDSheet
                            Dim aTDSheet
                            Dim i

                            ' Zero-width lines are set on every TD sheet before any printing.
                            ' Errors here are ignored, so printing still runs.
                            Try
                                aTDSheet = aDrawingDoc.GetTDSheets
                                For i = 0 To aTDSheet.length - 1
                                    aSheet = aTDSheet(i)
                                    aSheet.ZeroWidthLines = bZeroWidthLines
                                Next
                            Catch ex As Exception

                            End Try

                            iStep = 2
                            AddMessageToReport(Now() & "    Start elaboration of  Sheets")
                            ' The late-bound Sheets collection is one-based, unlike the zero-based
                            ' GetTDSheets array above.
                            For iSheet As Integer = 1 To studioDoc.Sheets.Count
                                iStep = 3
                                Dim aacSheet = studioDoc.Sheets(iSheet)
                                Application.DoEvents()
                                iStep = 4
                                If aacSheet Is Nothing = False Then
                                    Dim strSheetName As String
                                    strSheetName = studioDoc.Sheets(iSheet).Name
                                    AddMessageToReport(Now() & "      Elaboration of :" & strLine & "  Sheet :" & aacSheet.Name)
                                    iStep = 5
                                    Dim newPrint
                                    newPrint = aacSheet.PrinterControl
                                    iStep = 6

                                    If newPrint Is Nothing = False Then
                                        ' Both strings stay empty if the PDF printer settings
                                        ' object cannot be created. File.Exists("") is then False,
                                        ' and the wait loop below is skipped.
                                        Dim strPDFPrinterSettings As String = ""
                                        Dim strResultFile As String = ""
                                        Try
                                            Dim objPDFPrinterSettings
                                            Dim objPDFPrinterSettings_Obj
                                            objPDFPrinterSettings = CreateObject("Bullzip.PDFPrinterSettings")
                                            objPDFPrinterSettings_Obj = objPDFPrinterSettings
                                            strResultFile = objPDFPrinterSettings.GetSettingsFileName(True)
                                            ' The output PDF path is the drawing path with ".icd"
                                            ' removed and the sheet name appended; for example,
                                            ' C:\D\frame.icd with sheet "Sheet1" gives
                                            ' C:\D\frame_Sheet1.pdf. Replace compares
                                            ' case-sensitively, so only a lower-case .icd is
                                            ' removed.
                                            strPDFPrinterSettings = Replace(strLine, ".icd", "")
                                            strPDFPrinterSettings = strPDFPrinterSettings & "_" & studioDoc.Sheets(iSheet).Name & ".pdf"
                                            objPDFPrinterSettings_Obj.setvalue("output", strPDFPrinterSettings)
                                            ' These values keep the PDF printer from showing its
                                            ' settings dialog or opening the finished PDF, so the
                                            ' batch needs no user input.
                                            objPDFPrinterSettings_Obj.setvalue("showsettings", "never")
                                            objPDFPrinterSettings_Obj.setvalue("ShowPDF", "no")
                                            objPDFPrinterSettings_Obj.WriteSettings(True)
                                            objPDFPrinterSettings_Obj = Nothing
                                            objPDFPrinterSettings = Nothing
                                        Catch ex As Exception
                                        End Try
                                        iStep = 7

                                        With newPrint
                                            ' The printer number passed here is one more than the
                                            ' command-file index; for example, 0 becomes 1.
                                            .Printer = iPrinter + 1

                                            .Copies = iCopies

                                            .PrintMethod = iPrintMethod
                                            .PrintMode = iPrintMode
                                            .FittedPagePrint = bScaleToFitPage

                                            .PrintDocument()
                                            iStep = 8

                                            Dim newStopWatch As Stopwatch = New Stopwatch()
                                            Dim iCounter As Integer
                                            iCounter = 0
                                            ' Polls while the settings file still exists. Each
                                            ' pass busy-waits 200 ms on the Stopwatch, pumping
                                            ' messages before and after. After 51 passes, about 10
                                            ' seconds, it logs the file name and moves on.
                                            Do While File.Exists(strResultFile) = True
                                                Application.DoEvents()
                                                newStopWatch.Restart()
                                                Do
                                                Loop Until newStopWatch.ElapsedMilliseconds > 200
                                                newStopWatch.Stop()
                                                Application.DoEvents()
                                                iCounter = iCounter + 1
                                                If iCounter > 50 Then
                                                    AddMessageToReport(Now() & "    <<Bullzip.PDFPrinter>> PDFPrinter cannot delete the file " & strResultFile)
                                                    Exit Do
                                                End If
                                            Loop
                                        End With
                                        iStep = 9

                                    End If
                                End If
                                iStep = 10
                                ' Optionally also exports the sheet through ExportDrawingControl,
                                ' with format code 19, to folder\name_sheet.pdf; errors are
                                ' ignored.
                                If bExportPDFWith3D Then
                                    iStep = 11
                                    Try
                                        Dim strFolderName As String
                                        Dim strFileName As String

                                        strFolderName = System.IO.Path.GetDirectoryName(strLine)
                                        strFileName = System.IO.Path.GetFileNameWithoutExtension(strLine)
                                        With aacSheet.ExportDrawingControl
                                            .CurveRepresentation = 1
                                            .DPI = 80

                                            .Export(strFolderName & "\" & strFileName & "_" & studioDoc.Sheets(iSheet).Name & ".pdf", 19)
                                        End With
                                        iStep = 12
                                    Catch ex As Exception
                                    End Try
                                    iStep = 13
                                End If
                                AddMessageToReport(Now() & "      Completed   of " & strLine & " Sheet :" & aacSheet.Name)
                                Application.DoEvents()
                                iStep = 14
                                studioAppSetups.SilentMode = True
                                iStep = 15
                            Next
                            iStep = 16
                            ' Closes through the typed document after marking it unmodified.
                            aDoc.SetModifiedFlag(False)
                            iStep = 17
                            aDoc.Close2(True)
                            iStep = 18
                            AddMessageToReport(Now() & "      Closing   of " & strLine)
                        End If
                    End If
                    iStep = 19
                Loop While strLine IsNot Nothing
                iStep = 20
            End If

        Catch ex As Exception
            AddMessageToReport(Now() & "    ERROR at ID: " & iStep & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' UPDATE_SOURCE job. Each line is "drawing;linked file;new source" separated by semicolons.
    ''' The drawing is opened, its first linked scene is pointed at the third field, all views are
    ''' updated, and the active document is saved before the drawing is closed.
    ''' </summary>
    Private Sub ParseUpdateSourceCMDFile(ByVal cStreamReader As StreamReader)
        Dim studioDoc As IZDoc
        Dim studioAppSetups As IZBaseAppSetups

        Dim studioApp
        Try
            studioAppSetups = m_cICapp
            studioAppSetups.SilentMode = True
            ' Hides the main frame for the whole run, as the CHANGE_SOURCE, EXPORT2D and IMPORT3D
            ' parsers also do.
            m_cICapp.Frame.Visible = False
            studioApp = GetObject(, "IronCAD.Application")

            ' Ensure we can make an instance of the product.
            If studioApp Is Nothing = False Then
                Dim strLine As String
                Dim chSeparator() As Char = {";"c}
                Do

                    studioDoc = Nothing
                    strLine = cStreamReader.ReadLine()
                    If strLine IsNot Nothing Then
                        Dim strFileName As String
                        Dim strLinkedFileName As String
                        Dim strToFileName As String
                        Dim strParse() As String
                        ' A line with fewer than three fields makes strParse(1) or strParse(2)
                        ' throw. The outer Catch is empty, so the rest of the batch stops without
                        ' a log entry.
                        strParse = strLine.Split(chSeparator)
                        strFileName = strParse(0).Trim
                        strLinkedFileName = strParse(1).Trim
                        strToFileName = strParse(2).Trim
                        If strFileName Is Nothing = False Then

                            AddMessageToReport(Now() & "    Start elaboration of " & strFileName)
                            Try
                                studioDoc = m_cICapp.OpenFile(strFileName, False)
                            Catch ex As Exception
                            End Try
                            If studioDoc Is Nothing Then
                                AddMessageToReport(Now() & "    Impossible to open :" & strFileName)
                                ' Adds a second log line when the open failed because the file
                                ' does not exist.
                                If IO.File.Exists(strFileName) = False Then
                                    AddMessageToReport(Now() & "    File not found :" & strFileName)
                                End If
                            Else
                                Try
                                    Dim aDrawingDoc As IZDrawingDoc

                                    ' Casts to IZDrawingDoc. A file that is not a drawing throws
                                    ' and is logged by the Catch around this block, and the
                                    ' document is still closed.
                                    aDrawingDoc = studioDoc
                                    If aDrawingDoc.GetLinkedScenesCount > 0 Then
                                        Dim aLinkedScene
                                        Dim ia As IZTDLinkedScene
                                        Dim strSourceFileName As String

                                        aLinkedScene = aDrawingDoc.GetLinkedScenes
                                        ia = aLinkedScene(0)
                                        strSourceFileName = ia.FullPathName

                                        Try
                                            ' The active document is saved only after ChangeSource
                                            ' and UpdateAll both succeed. Any exception logs the
                                            ' old and new paths and leaves the file unsaved.
                                            ia.ChangeSource(strToFileName, True)

                                            aDrawingDoc.UpdateAll()
                                            m_cICapp.ActiveDoc.Save()
                                            AddMessageToReport(Now() & "   Scene " & strSourceFileName & " Replaced with " & strToFileName)
                                        Catch ex As Exception
                                            AddMessageToReport(Now() & "   <<Error Replacing " & strSourceFileName & " with " & strToFileName & " >>")
                                        End Try


                                    Else
                                        AddMessageToReport(Now() & "   No Linked Scene found in " & strFileName)
                                    End If

                                Catch ex As Exception
                                    AddMessageToReport(Now() & "    <<Error in Elaboration " & strFileName & " >>" & vbCrLf & ex.Message & "<<End Error Description >>")

                                End Try
                                studioDoc.Close()
                            End If
                        End If
                    End If
                Loop While strLine IsNot Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' EXPORT2D job. It reads a count N, then N blocks of 24 lines (one ExportSetting each), then
    ''' one drawing path per line. Each drawing is opened and updated, and each sheet is exported
    ''' once for every enabled setting whose sheet selection includes it. Settings with JoinSheets
    ''' stage their per-sheet files in a temp folder; after the drawing closes, joinSheetFiles
    ''' merges them into one file named after the drawing.
    ''' </summary>
    Private Sub ParseExport2DCMDFile(ByVal cStreamReader As StreamReader)
        Dim studioAppSetups As IZBaseAppSetups
        Dim iExportElmCount As Integer
        Dim aryExportSetting As ArrayList
        Dim strNextLine As String
        Try


            studioAppSetups = m_cICapp

            m_cICapp.Frame.Visible = False
            studioAppSetups.SilentMode = True

            ' Val of the count line: a missing or non-numeric line gives 0 settings, so drawings
            ' are opened and closed with no output.
            iExportElmCount = Val(cStreamReader.ReadLine)
            aryExportSetting = New ArrayList

            ' Get settings
            For iCount As Integer = 0 To iExportElmCount - 1
                ' The read order below is the file format; adding or reordering a property shifts
                ' every later line, including the drawing paths.
                Dim cES As ExportSetting = New ExportSetting()
                cES.TypeName = cStreamReader.ReadLine()
                ' Boolean lines use the implicit String-to-Boolean conversion. Text other than
                ' True/False or a number throws, and the empty outer Catch ends the job silently.
                cES.Enabled = cStreamReader.ReadLine()
                cES.Type = Val(cStreamReader.ReadLine())
                cES.CurveType = Val(cStreamReader.ReadLine())
                cES.DPI = Val(cStreamReader.ReadLine())
                cES.ExportAllSheets = cStreamReader.ReadLine()
                cES.ExportColors = cStreamReader.ReadLine()
                cES.ExportInLayers = cStreamReader.ReadLine()
                cES.ExportInTheSameFolder = cStreamReader.ReadLine()
                cES.ExportOnlyJoinedFile = cStreamReader.ReadLine()
                cES.FileExtension = cStreamReader.ReadLine()
                cES.FolderName = cStreamReader.ReadLine()
                cES.IgnoreScale = cStreamReader.ReadLine()
                cES.JoinMode = Val(cStreamReader.ReadLine())
                cES.JoinRowCol = Val(cStreamReader.ReadLine())
                cES.JoinSheets = cStreamReader.ReadLine()
                cES.Scale = Val(cStreamReader.ReadLine())
                cES.ScaleBasedOnViewScale = cStreamReader.ReadLine()
                cES.SheetsToExport = cStreamReader.ReadLine()
                cES.TEMPFolder = cStreamReader.ReadLine()
                cES.UseICPrefix = cStreamReader.ReadLine()
                cES.ScaleBasedOnViewName = cStreamReader.ReadLine()
                cES.ViewScaleName = cStreamReader.ReadLine()
                cES.OverwriteExistingFiles = cStreamReader.ReadLine()

                aryExportSetting.Add(cES)
            Next

            Try
            Catch ex As Exception
            End Try

            strNextLine = ""
            Do
                strNextLine = cStreamReader.ReadLine
                If strNextLine IsNot Nothing Then
                    AddMessageToReport(Now() & "    Start elaboration of " & strNextLine)
                    Dim studioDoc As IZDoc
                    Dim drawingDoc As IZDrawingDoc


                    studioDoc = Nothing
                    drawingDoc = Nothing
                    Try
                        ' Opened with True as the second argument, unlike the other parsers. The
                        ' cast to IZDrawingDoc makes a non-drawing fail here, and the Catch logs
                        ' it.
                        studioDoc = m_cICapp.OpenFile(strNextLine, True)
                        drawingDoc = studioDoc
                    Catch ex As Exception
                        AddMessageToReport(Now() & "    Error: " & ex.Message & " opening :" & strNextLine)
                    End Try

                    ' Clears the staging root before each drawing, including anything left by an
                    ' earlier failure, so joined output holds only this drawing's sheets.
                    If IO.Directory.Exists(System.IO.Path.GetTempPath() & "IPROExport2D") Then
                        System.IO.Directory.Delete(System.IO.Path.GetTempPath() & "IPROExport2D", True)
                    End If

                    If drawingDoc Is Nothing = False Then
                        Try

                            drawingDoc.UpdateAll()

                        Catch ex As Exception
                        End Try

                        Dim aTDSheets As IZArray
                        Dim aTDSheet As IZTDSheet

                        Dim strFolderPath As String
                        Dim strFileName As String
                        Dim iCount As Integer
                        Dim strTEMPFolder As String

                        aTDSheets = drawingDoc.GetTDSheetsZArray

                        aTDSheet = Nothing
                        strFolderPath = ""
                        strFileName = ""
                        ' iCount is the 1-based sheet position that SheetsToExport is matched
                        ' against; the zero-based array index is iCount - 1.
                        For iCount = 1 To drawingDoc.GetTDSheetsCount()
                            aTDSheets.Get(iCount - 1, aTDSheet)
                            strTEMPFolder = ""
                            ' With more than one sheet, the label is put into the file name, e.g.
                            ' "_Front_"; a single-sheet drawing gets no sheet part.
                            If drawingDoc.GetTDSheetsCount() > 1 Then
                                strTEMPFolder = "_" & aTDSheet.Label & "_"
                            Else
                                strTEMPFolder = ""
                            End If
                            If aTDSheet Is Nothing = False Then
                                Dim strViewNames As String
                                Dim strActualView As String
                                Dim bExportThisSheet As Boolean

                                Try

                                    strViewNames = ""
                                    strActualView = ""
                                    Dim studioTDExportControl As IZTDExportControl
                                    studioTDExportControl = aTDSheet.TDExportControl

                                    For iCountSetting As Integer = 0 To aryExportSetting.Count - 1

                                        Dim cES As ExportSetting
                                        Dim iCurveType As Integer
                                        cES = aryExportSetting(iCountSetting)
                                        If cES.Enabled = True Then

                                            ' Suffix shared by every output file of this setting;
                                            ' for example, TypeName "R2000" and extension "dxf"
                                            ' give "(R2000).dxf".
                                            strActualView = "(" & cES.TypeName & ")." & cES.FileExtension

                                            ' A CurveType other than 1, 2 or -1 leaves iCurveType
                                            ' at its value from the previous pass, or 0 the first
                                            ' time, because a Dim without an initializer inside a
                                            ' loop body is not reset on each pass.
                                            If cES.CurveType = 1 Then
                                                iCurveType = eZTDExportCurveRepresentation.Z_EXPORTCURVEREPRESENTATION_DEFAULT

                                            ElseIf cES.CurveType = 2 Then
                                                iCurveType = eZTDExportCurveRepresentation.Z_EXPORTCURVEREPRESENTATION_NURBS

                                            ElseIf cES.CurveType = -1 Then
                                                iCurveType = CInt(aTDSheet.DefaultCurveType)

                                            End If

                                            Dim strFolder As String

                                            strFolder = ""
                                            ' An explicit folder is created when missing. An empty
                                            ' strFolder means beside the drawing, which is
                                            ' resolved further down.
                                            If cES.ExportInTheSameFolder = False Then

                                                strFolder = cES.FolderName
                                                If Not IO.Directory.Exists(strFolder) Then
                                                    IO.Directory.CreateDirectory(strFolder)
                                                End If

                                            Else
                                                strFolder = ""
                                            End If
                                            ' Staging folder for this setting, e.g.
                                            ' %TEMP%\IPROExport2D\dxfR2000. It overwrites the
                                            ' TEMPFolder read from the file and is reused for each
                                            ' sheet of this drawing.
                                            If cES.JoinSheets Then
                                                Dim strTEMPPath As String
                                                Dim strSubFolder As String
                                                strTEMPPath = System.IO.Path.GetTempPath()
                                                strSubFolder = cES.FileExtension & cES.TypeName
                                                cES.TEMPFolder = strTEMPPath & "IPROExport2D" & "\" & strSubFolder
                                                If Not IO.Directory.Exists(cES.TEMPFolder) Then
                                                    IO.Directory.CreateDirectory(cES.TEMPFolder)
                                                End If
                                            End If

                                            bExportThisSheet = False
                                            If cES.ExportAllSheets Then
                                                bExportThisSheet = True
                                            Else
                                                Dim iPosition As Integer
                                                Dim strArraySheet() As String

                                                ' Sheet selection by position. In "1,3,5-7", the
                                                ' item "5-7" has '-' at position 2: Val gives 5 and
                                                ' Mid from position 3 gives 7, so sheets 5 to 7
                                                ' match, while "3" matches sheet 3 only. An empty
                                                ' list matches no sheet, since Val("") is 0 and
                                                ' positions start at 1.
                                                strArraySheet = cES.SheetsToExport.Split(","c)
                                                For iCountArray As Integer = 0 To UBound(strArraySheet)
                                                    iPosition = InStr(1, strArraySheet(iCountArray), "-", CompareMethod.Binary)
                                                    If iPosition > 0 Then
                                                        ' its a range like 4-7
                                                        Dim lowerLimit As Integer
                                                        Dim UpperLimit As Integer
                                                        lowerLimit = Val(strArraySheet(iCountArray))
                                                        UpperLimit = Val(Mid(strArraySheet(iCountArray), iPosition + 1))
                                                        If iCount >= lowerLimit And iCount <= UpperLimit Then
                                                            bExportThisSheet = True
                                                            Exit For
                                                        End If
                                                    Else
                                                        If Val(strArraySheet(iCountArray)) = iCount Then
                                                            bExportThisSheet = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next iCountArray
                                            End If

                                            If bExportThisSheet Then
                                                studioTDExportControl.CurveRepresentation = iCurveType
                                                studioTDExportControl.ExportColors = cES.ExportColors
                                                studioTDExportControl.IgnoreViewScale = cES.IgnoreScale
                                                studioTDExportControl.ICPrefix = cES.UseICPrefix
                                                studioTDExportControl.DPI = cES.DPI


                                                ' View-scale based DWG/DXF scaling and the view
                                                ' refresh apply only from API version 15 on; errors
                                                ' in either are ignored.
                                                If Val(m_cICapp.ApiVersion) >= 15 Then
                                                    Try
                                                        If cES.ScaleBasedOnViewScale Then
                                                            If cES.ScaleBasedOnViewName = False Then
                                                                ' A Double used as a condition is True when it is
                                                                ' nonzero, so a scale of 0 leaves the export control
                                                                ' unchanged.
                                                                If cES.Scale Then
                                                                    studioTDExportControl.SetDwgDxfBasedOnViewScale(True, cES.Scale)
                                                                End If
                                                            Else
                                                                Dim dScale As Double


                                                                ' Takes the scale from the named view, or from the
                                                                ' first view if none matches. The result is 0 when
                                                                ' the sheet has no views, which skips the call
                                                                ' below.
                                                                dScale = getScaleValueForView(aTDSheet, cES.ViewScaleName)
                                                                If dScale Then
                                                                    studioTDExportControl.SetDwgDxfBasedOnViewScale(True, dScale)
                                                                End If
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                    Try
                                                        Dim aTDView
                                                        Dim iTDView As Integer

                                                        aTDView = aTDSheet.GetTDViews()
                                                        For iTDView = 0 To aTDView.length - 1
                                                            Dim studioTDView As IZTDView
                                                            studioTDView = aTDView(iTDView)
                                                            ' Each view is updated after the scale setting and
                                                            ' before the export.
                                                            studioTDView.Update(True)
                                                        Next
                                                    Catch ex As Exception

                                                    End Try
                                                End If


                                                If strFolder = "" Then
                                                    strFolderPath = System.IO.Path.GetDirectoryName(strNextLine)
                                                Else
                                                    strFolderPath = strFolder
                                                End If

                                                strFileName = System.IO.Path.GetFileNameWithoutExtension(strNextLine)

                                                Dim strSequencer As String
                                                Dim iSequencer As Integer


                                                strSequencer = ""
                                                ' Without overwrite, finds the first free name: if
                                                ' bracket_A_(R2000).dxf exists, the next try is
                                                ' bracket_A__1(R2000).dxf, then
                                                ' bracket_A__2(R2000).dxf. With overwrite, the base
                                                ' name is used as is.
                                                If cES.OverwriteExistingFiles = False Then
                                                    iSequencer = 0
                                                    Do
                                                        If File.Exists(strFolderPath & "\" & strFileName & strTEMPFolder & strSequencer & strActualView) = True Then
                                                            iSequencer = iSequencer + 1
                                                            strSequencer = "_" & iSequencer
                                                        Else
                                                            Exit Do
                                                        End If
                                                    Loop While True
                                                End If

                                                ' The export path is folder\drawing name + sheet
                                                ' part + sequence + (type).ext, the same name the
                                                ' sequencer tested.
                                                studioTDExportControl.ExportSheet(aTDSheet, strFolderPath & "\" & strFileName & strTEMPFolder & strSequencer & strActualView, cES.Type)

                                                If cES.JoinSheets Then

                                                    Debug.Print("SOURCE   :" & strFolderPath & "\" & strFileName & strTEMPFolder & strSequencer & strActualView)
                                                    Debug.Print("DEST     :" & cES.TEMPFolder & "\" & strFileName & strTEMPFolder & strSequencer & strActualView)
                                                    ' With ExportOnlyJoinedFile, the sheet file is moved
                                                    ' into staging, leaving only the joined result in
                                                    ' the output folder. Otherwise a copy ends up in
                                                    ' both places.
                                                    If cES.ExportOnlyJoinedFile = False Then
                                                        File.Copy(strFolderPath & "\" & strFileName & strTEMPFolder & strSequencer & strActualView, cES.TEMPFolder & "\" & strFileName & strTEMPFolder & strSequencer & strActualView)
                                                    Else
                                                        File.Move(strFolderPath & "\" & strFileName & strTEMPFolder & strSequencer & strActualView, cES.TEMPFolder & "\" & strFileName & strTEMPFolder & strSequencer & strActualView)
                                                    End If
                                                End If

                                                AddMessageToReport(Now() & "    End elaboration of " & strNextLine & " Sheet: " & aTDSheet.Label & " Type: " & cES.TypeName)

                                            End If

                                        End If
                                    Next iCountSetting
                                Catch ex As Exception
                                    AddMessageToReport(Now() & "    <Error>: " & ex.Message)
                                End Try
                            End If
                        Next

                        Dim iId As Integer
                        ' The drawing is closed before joining; the staged files no longer need
                        ' it.
                        studioDoc.SetModifiedFlag(False)
                        studioDoc.Close2(True)
                        ' Join pass for each enabled setting with JoinSheets, run after all sheets
                        ' of this drawing were staged. strFileName still holds the drawing's base
                        ' name from the sheet loop.
                        For iId = 0 To aryExportSetting.Count - 1

                            Dim cES As ExportSetting
                            cES = aryExportSetting(iId)
                            If cES.Enabled Then
                                If cES.JoinSheets Then

                                    Dim cDirInfo As DirectoryInfo
                                    cDirInfo = New DirectoryInfo(cES.TEMPFolder)
                                    Dim cFileInfo() As System.IO.FileInfo
                                    cFileInfo = cDirInfo.GetFiles("*.*")
                                    ' The joined file is named after the drawing and placed
                                    ' in this setting's folder (beside the drawing when it
                                    ' exports into the same folder).
                                    strFolderPath = If(cES.ExportInTheSameFolder, System.IO.Path.GetDirectoryName(strNextLine), cES.FolderName)
                                    ' Two or more staged files are merged. joinSheetFiles returns
                                    ' the path without an extension, or "" when the format is not
                                    ' joined or a read failed; in that case nothing is copied.
                                    If cFileInfo.Length > 1 Then
                                        Try

                                            Dim sJS As String
                                            sJS = joinSheetFiles(cES.FileExtension, cES.TEMPFolder, strFileName, cES.JoinMode, cES.JoinRowCol)
                                            If sJS <> "" Then

                                                ' The joined output is written as
                                                ' folder\drawing(type).ext, replacing any earlier
                                                ' one; for example, C:\W\bracket(R2000).dxf.
                                                File.Copy(sJS & "." & cES.FileExtension, strFolderPath & "\" & strFileName & "(" & cES.TypeName & ")." & cES.FileExtension, True)
                                            End If
                                        Catch ex As Exception
                                            MessageBox.Show(ex.Message)
                                        End Try

                                    ElseIf cFileInfo.Length = 1 And cES.ExportOnlyJoinedFile Then
                                        ' A single staged sheet, moved out of the folder, is the
                                        ' joined file itself.
                                        File.Copy(cFileInfo(0).FullName, strFolderPath & "\" & strFileName & "(" & cES.TypeName & ")." & cES.FileExtension, True)
                                    End If

                                    ' Deletes the staging folder with its contents, the joined
                                    ' file included, so the next drawing starts with an empty
                                    ' folder.
                                    cDirInfo.Delete(True)
                                End If
                            End If
                        Next
                    End If
                End If
            Loop While Not strNextLine Is Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the reciprocal of a view's Scale for SetDwgDxfBasedOnViewScale. It uses the first
    ''' view whose label equals strViewName ignoring case, and otherwise the sheet's first view; for
    ''' example, a view at scale 0.5 gives 2. It returns 0 for a sheet with no views.
    ''' </summary>
    Private Function getScaleValueForView(ByVal cIZSheet As IZTDSheet, ByVal strViewName As String) As Double
        Dim aTDView
        Dim i As Integer
        Dim studioView As IZTDView
        Dim bFound As Boolean


        getScaleValueForView = 0

        aTDView = cIZSheet.GetTDViews()
        bFound = False
        For i = 0 To aTDView.length - 1
            studioView = aTDView(i)
            If studioView.Label.ToLower = strViewName.ToLower Then
                getScaleValueForView = 1 / studioView.Scale
                bFound = True
                Exit For
            End If
        Next

        If bFound = False Then
            If aTDView.length > 0 Then
                studioView = aTDView(0)
                getScaleValueForView = 1 / studioView.Scale
            End If
        End If
    End Function
    ''' <summary>
    ''' Merges every file in strTEMPFolder into one drawing with the WW.Cad library. Each source
    ''' file becomes a block named after the file, inserted on a grid that grows to the right and
    ''' then upward. The result is written into the same folder as strBaseFileName.dxf or .dwg; the
    ''' function returns that path without the extension, or "" on failure.
    ''' </summary>
    Private Function joinSheetFiles(ByVal strFileExtension As String, ByVal strTEMPFolder As String, ByVal strBaseFileName As String, ByVal iMode As Integer, ByVal iRowCol As Integer) As String
        ' Receive in input
        ' iMode = 0 (by ROWS    the file will be join in a row)
        ' iMode = 1 (by COLUMNS the file will be join in a row)
        ' iRowCol in case of iMode = 0 is the max number of column
        ' in case of iMode = 1 is the max number of row

        ' Returns the file name (with its directory ) of the file joined
        Try
            Dim iRow As Integer
            Dim iColumn As Integer
            Dim iCount As Integer
            Dim dDiffX As Double
            Dim dDiffY As Double
            Dim dMaxDY As Double

            Dim strReturnFileName As String
            '
            strReturnFileName = ""
            '
            iRow = 0
            iColumn = 0
            dDiffX = 0
            dDiffY = 0
            dMaxDY = 0
            '
            ' Read File List
            ' For each file insert a block in the DST ModelSpace
            '
            Dim cDirInfo As DirectoryInfo
            cDirInfo = New DirectoryInfo(strTEMPFolder)
            Dim cFileInfo() As System.IO.FileInfo
            cFileInfo = cDirInfo.GetFiles()
            '
            Dim strFullPathFileName As String
            '
            strFullPathFileName = ""
            '
            Dim iRowFile As Integer
            iRowFile = 0
            ' Files per row. Mode 0 uses count / iRowCol, stored as an Integer with banker's
            ' rounding: 7 files with iRowCol 2 give 3.5, stored as 4. Any other mode uses iRowCol
            ' itself. In mode 0, iRowCol 0 divides to Infinity and the conversion throws into the
            ' outer Catch; in other modes, 0 puts each file on its own row.
            If iMode = 0 Then
                iRowFile = cFileInfo.Length / iRowCol
            Else
                iRowFile = iRowCol
            End If



            ' The extension is compared case-sensitively: "DXF" (surrounding spaces ignored) and
            ' "DWG" are joined, while "dxf" or "dwg" fall through to the empty result.
            If strFileExtension.Trim = "DXF" Then
                Try
                    Dim oSrcModel As WW.Cad.Model.DxfModel = Nothing
                    Dim oOutputModel As WW.Cad.Model.DxfModel = New WW.Cad.Model.DxfModel()
                    Dim oOutputInsert As WW.Math.Point3D = New WW.Math.Point3D(0, 0, 0)
                    Dim iFileIndex As Integer
                    For iFileIndex = 0 To cFileInfo.Length - 1
                        ' Open File iFile and copy in the dst DXF model +
                        strFullPathFileName = cFileInfo(iFileIndex).FullName
                        Try
                            ' A source that cannot be read shows a message box and jumps to
                            ' EndFunction, which returns "" with nothing written.
                            oSrcModel = WW.Cad.IO.DxfReader.Read(strFullPathFileName)
                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                            GoTo EndFunction
                        End Try
                        ' Get Bounds
                        Dim oBoundsCalculator = New WW.Cad.Drawing.BoundsCalculator()
                        ' The bounds give the file's width and height for the grid step; dMaxDY
                        ' keeps the tallest file of the current row.
                        oBoundsCalculator.GetBounds(oSrcModel)

                        If oBoundsCalculator.Bounds.Delta.Y > dMaxDY Then
                            dMaxDY = oBoundsCalculator.Bounds.Delta.Y
                        End If

                        ' Every clone for this file goes through one context, from the source
                        ' model into the output model.
                        Dim oCloneContext = New WW.Cad.Model.CloneContext(oSrcModel, oOutputModel, WW.Cad.Model.ReferenceResolutionType.CloneMissing)
                        ' Each source file becomes one block named after the file, e.g.
                        ' bracket_A_(R2000).dxf, so sheets from different files do not clash.
                        Dim oBlock = New WW.Cad.Model.Tables.DxfBlock(cFileInfo(iFileIndex).Name)
                        oOutputModel.Blocks.Add(oBlock)

                        Dim oEntity As WW.Cad.Model.Entities.DxfEntity
                        For Each oEntity In oSrcModel.Entities
                            System.Diagnostics.Debug.Print(oEntity.EntityType)
                            If oEntity.EntityType = "INSERT" Then
                                Dim oInsert As WW.Cad.Model.Entities.DxfInsert
                                oInsert = oEntity

                                If oInsert.Block.Name.StartsWith("*") = False Then
                                    Dim oBlockSub = New WW.Cad.Model.Tables.DxfBlock(cFileInfo(iFileIndex).Name & "$0$0" & oInsert.Block.Name)
                                    oOutputModel.Blocks.Add(oBlockSub)
                                    For Each oEntityBlock In oInsert.Block.Entities
                                        Dim oClone2 = oEntityBlock.Clone(oCloneContext)
                                        oBlockSub.Entities.Add(oClone2)
                                    Next
                                    Dim oClone = oEntity.Clone(oCloneContext)
                                    Dim oInsertClone As WW.Cad.Model.Entities.DxfInsert
                                    oInsertClone = oClone
                                    oInsertClone.Block = oBlockSub
                                    oBlock.Entities.Add(oClone)
                                Else
                                    Dim oBlockSub As WW.Cad.Model.Tables.DxfBlock
                                    ' Anonymous blocks (names starting with *) keep the * prefix
                                    ' and are flagged anonymous in the copy.
                                    oBlockSub = New WW.Cad.Model.Tables.DxfBlock("*" & cFileInfo(iFileIndex).Name & "$0$0" & oInsert.Block.Name)

                                    oBlockSub.IsAnonymous = True
                                    oOutputModel.Blocks.Add(oBlockSub)
                                    For Each oEntityBlock In oInsert.Block.Entities
                                        Dim oCloneBlockEnt As WW.Cad.Model.Entities.DxfEntity
                                        '
                                        oCloneBlockEnt = oEntityBlock.Clone(oCloneContext)
                                        oBlockSub.Entities.Add(oCloneBlockEnt)

                                        ' Each dimension gets its own renamed anonymous block. The
                                        ' text height is taken from the MTEXT in the original
                                        ' dimension block, and GenerateBlock rebuilds the
                                        ' dimension geometry with it.
                                        If oCloneBlockEnt.EntityType = "DIMENSION" Then
                                            ' Change the relative block
                                            Dim oDimension As WW.Cad.Model.Entities.DxfDimension
                                            oDimension = oCloneBlockEnt
                                            Dim oBlockSubDim = New WW.Cad.Model.Tables.DxfBlock("*" & cFileInfo(iFileIndex).Name & "$0$0" & oDimension.Block.Name)
                                            oBlockSubDim.IsAnonymous = True
                                            oOutputModel.Blocks.Add(oBlockSubDim)
                                            oDimension.Block = oBlockSubDim

                                            Dim oOrigDimension As WW.Cad.Model.Entities.DxfDimension
                                            oOrigDimension = oEntityBlock
                                            For Each oOrigDimensionEntity In oOrigDimension.Block.Entities
                                                If oOrigDimensionEntity.EntityType = "MTEXT" Then
                                                    Dim oMText As WW.Cad.Model.Entities.DxfMText

                                                    oMText = oOrigDimensionEntity
                                                    oDimension.DimensionStyleOverrides.TextHeight = oMText.Height
                                                End If
                                            Next

                                            oDimension.GenerateBlock()
                                        End If
                                    Next
                                    Dim oClone = oEntity.Clone(oCloneContext)
                                    Dim oInsertClone As WW.Cad.Model.Entities.DxfInsert
                                    oInsertClone = oClone
                                    oInsertClone.Block = oBlockSub
                                    oBlock.Entities.Add(oClone)
                                End If

                            Else

                                ' Entities other than INSERT are cloned straight into the file's
                                ' block.
                                Dim oCloneEnt As WW.Cad.Model.Entities.DxfEntity
                                oCloneEnt = oEntity.Clone(oCloneContext)
                                oBlock.Entities.Add(oCloneEnt)
                            End If
                        Next

                        '
                        oOutputModel.Entities.Add(New WW.Cad.Model.Entities.DxfInsert(oBlock, oOutputInsert))
                        '
                        oOutputInsert.X = oOutputInsert.X + (oBoundsCalculator.Bounds.Delta.X + 100)
                        '
                        iCount = iCount + 1
                        ' Grid step: X advances by the file width plus a 100-unit gap, and after
                        ' iRowFile files X returns to 0 while Y rises by the row's tallest file
                        ' plus 100. With iRowFile 2 and 400 by 300 sheets, the inserts land at
                        ' (0,0), (500,0), then (0,400).
                        If iCount >= iRowFile Then
                            oOutputInsert.X = 0
                            oOutputInsert.Y = oOutputInsert.Y + (dMaxDY + 100)
                            iCount = 0
                            dMaxDY = 0
                            iRow = iRow + 1
                        End If
                    Next
                    ' Written into the staging folder after GetFiles ran, so the output is not
                    ' among the inputs. The returned path has no extension; the caller appends it.
                    WW.Cad.IO.DxfWriter.Write(strTEMPFolder & "\" & strBaseFileName & ".dxf", oOutputModel, False)
                    '
                    strReturnFileName = strTEMPFolder & "\" & strBaseFileName

                Catch ex As Exception
                    Dim strMessage As String
                    strMessage = "Error elaborating DXF format of :" & strFullPathFileName & vbNewLine & ex.Message
                    strReturnFileName = ""
                End Try


            ElseIf strFileExtension = "DWG" Then
                ' Same steps as the DXF branch, using DwgReader and DwgWriter, except that a read
                ' error here goes to the Catch below instead of showing a message box.
                Try
                    Dim oSrcModel As WW.Cad.Model.DxfModel = Nothing
                    Dim oOutputModel As WW.Cad.Model.DxfModel = New WW.Cad.Model.DxfModel()
                    Dim oOutputInsert As WW.Math.Point3D = New WW.Math.Point3D(0, 0, 0)
                    Dim iFileIndex As Integer
                    For iFileIndex = 0 To cFileInfo.Length - 1
                        ' Open File iFile and copy in the dst DXF model +
                        strFullPathFileName = cFileInfo(iFileIndex).FullName
                        oSrcModel = WW.Cad.IO.DwgReader.Read(strFullPathFileName)


                        ' Get Bounds
                        Dim oBoundsCalculator = New WW.Cad.Drawing.BoundsCalculator()
                        oBoundsCalculator.GetBounds(oSrcModel)

                        If oBoundsCalculator.Bounds.Delta.Y > dMaxDY Then
                            dMaxDY = oBoundsCalculator.Bounds.Delta.Y
                        End If

                        Dim oCloneContext = New WW.Cad.Model.CloneContext(oSrcModel, oOutputModel, WW.Cad.Model.ReferenceResolutionType.CloneMissing)
                        Dim oBlock = New WW.Cad.Model.Tables.DxfBlock(cFileInfo(iFileIndex).Name)
                        oOutputModel.Blocks.Add(oBlock)

                        Dim oEntity As WW.Cad.Model.Entities.DxfEntity
                        For Each oEntity In oSrcModel.Entities
                            System.Diagnostics.Debug.Print(oEntity.EntityType)
                            If oEntity.EntityType = "INSERT" Then
                                Dim oInsert As WW.Cad.Model.Entities.DxfInsert
                                oInsert = oEntity

                                If oInsert.Block.Name.StartsWith("*") = False Then
                                    Dim oBlockSub = New WW.Cad.Model.Tables.DxfBlock(cFileInfo(iFileIndex).Name & "$0$0" & oInsert.Block.Name)
                                    oOutputModel.Blocks.Add(oBlockSub)
                                    For Each oEntityBlock In oInsert.Block.Entities
                                        Dim oClone2 = oEntityBlock.Clone(oCloneContext)
                                        oBlockSub.Entities.Add(oClone2)
                                    Next
                                    Dim oClone = oEntity.Clone(oCloneContext)
                                    Dim oInsertClone As WW.Cad.Model.Entities.DxfInsert
                                    oInsertClone = oClone
                                    oInsertClone.Block = oBlockSub
                                    oBlock.Entities.Add(oClone)
                                Else
                                    Dim oBlockSub As WW.Cad.Model.Tables.DxfBlock
                                    oBlockSub = New WW.Cad.Model.Tables.DxfBlock("*" & cFileInfo(iFileIndex).Name & "$0$0" & oInsert.Block.Name)

                                    oBlockSub.IsAnonymous = True
                                    oOutputModel.Blocks.Add(oBlockSub)
                                    For Each oEntityBlock In oInsert.Block.Entities
                                        Dim oCloneBlockEnt As WW.Cad.Model.Entities.DxfEntity
                                        '
                                        oCloneBlockEnt = oEntityBlock.Clone(oCloneContext)
                                        oBlockSub.Entities.Add(oCloneBlockEnt)

                                        If oCloneBlockEnt.EntityType = "DIMENSION" Then
                                            ' Change the relative block
                                            Dim oDimension As WW.Cad.Model.Entities.DxfDimension
                                            oDimension = oCloneBlockEnt
                                            Dim oBlockSubDim = New WW.Cad.Model.Tables.DxfBlock("*" & cFileInfo(iFileIndex).Name & "$0$0" & oDimension.Block.Name)
                                            oBlockSubDim.IsAnonymous = True
                                            oOutputModel.Blocks.Add(oBlockSubDim)
                                            oDimension.Block = oBlockSubDim

                                            Dim oOrigDimension As WW.Cad.Model.Entities.DxfDimension
                                            oOrigDimension = oEntityBlock
                                            For Each oOrigDimensionEntity In oOrigDimension.Block.Entities
                                                If oOrigDimensionEntity.EntityType = "MTEXT" Then
                                                    Dim oMText As WW.Cad.Model.Entities.DxfMText

                                                    oMText = oOrigDimensionEntity
                                                    oDimension.DimensionStyleOverrides.TextHeight = oMText.Height
                                                End If
                                            Next

                                            oDimension.GenerateBlock()
                                        End If
                                    Next
                                    Dim oClone = oEntity.Clone(oCloneContext)
                                    Dim oInsertClone As WW.Cad.Model.Entities.DxfInsert
                                    oInsertClone = oClone
                                    oInsertClone.Block = oBlockSub
                                    oBlock.Entities.Add(oClone)
                                End If

                            Else

                                Dim oCloneEnt As WW.Cad.Model.Entities.DxfEntity
                                oCloneEnt = oEntity.Clone(oCloneContext)
                                oBlock.Entities.Add(oCloneEnt)
                            End If
                        Next

                        '
                        oOutputModel.Entities.Add(New WW.Cad.Model.Entities.DxfInsert(oBlock, oOutputInsert))
                        '
                        oOutputInsert.X = oOutputInsert.X + (oBoundsCalculator.Bounds.Delta.X + 100)
                        '
                        iCount = iCount + 1
                        If iCount >= iRowFile Then
                            oOutputInsert.X = 0
                            oOutputInsert.Y = oOutputInsert.Y + (dMaxDY + 100)
                            iCount = 0
                            dMaxDY = 0
                            iRow = iRow + 1
                        End If
                    Next
                    WW.Cad.IO.DwgWriter.Write(strTEMPFolder & "\" & strBaseFileName & ".dwg", oOutputModel)
                    '
                    strReturnFileName = strTEMPFolder & "\" & strBaseFileName

                Catch ex As Exception
                    Dim strMessage As String
                    strMessage = "Error elaborating DWG format of :" & strFullPathFileName & vbNewLine & ex.Message
                    strReturnFileName = ""

                End Try

            ElseIf strFileExtension = "PDF" Then

                For iFileIndex As Integer = 0 To cFileInfo.Length - 1
                Next
            Else
                strReturnFileName = ""

            End If
' Reached at the end of each branch, or by the GoTo after a DXF read failure.
EndFunction:
            Return strReturnFileName
        Catch ex As Exception

            MessageBox.Show(ex.Message)
        End Try

        Return ""
    End Function
    ''' <summary>
    ''' EXPORT3D job. It reads 69 setting lines into structExport in fixed groups (ACIS 4, Parasolid
    ''' 4, STEP 6, IGES 8, VRML 22, STL 7, OBJ 12, 3D PDF 3, CATIA 3), then one scene path per line.
    ''' Each scene is opened and fitted in its window, ExportElement exports its top element in
    ''' every enabled format, and then the scene is closed. An exception outside the per-file open
    ''' shows a message box and ends the job.
    ''' </summary>
    Private Sub ParseExport3DCMDFile(ByVal cStreamReader As StreamReader)
        Try


            Dim studioAppSetups As IZBaseAppSetups

            studioAppSetups = m_cICapp
            studioAppSetups.SilentMode = True

            ' Get parameters of the export
            Dim stParamExport As structExport

            '******************* ACIS EXPORT
            stParamExport.bAcisEnabled = cStreamReader.ReadLine
            stParamExport.strAcisDir = cStreamReader.ReadLine
            stParamExport.bAcisKeepInNativeFolder = cStreamReader.ReadLine
            stParamExport.iAcisVersion = Val(cStreamReader.ReadLine)

            '******************* PARASOLID EXPORT
            stParamExport.bParasolidEnabled = cStreamReader.ReadLine
            stParamExport.strParasolidDir = cStreamReader.ReadLine
            stParamExport.bParasolidKeepInNativeFolder = cStreamReader.ReadLine
            stParamExport.iParasolidVersion = Val(cStreamReader.ReadLine)

            '******************* STEP EXPORT
            stParamExport.bStepEnabled = cStreamReader.ReadLine
            stParamExport.strStepDir = cStreamReader.ReadLine
            stParamExport.bStepKeepInNativeFolder = cStreamReader.ReadLine
            stParamExport.iStepVersion = Val(cStreamReader.ReadLine)
            stParamExport.bStepFixElementNames = cStreamReader.ReadLine
            ' Enum.Parse accepts the unit as an eZSTEPExportUnit name or as numeric text,
            ' comparing names case-sensitively; anything else throws.
            stParamExport.iStepUnit = [Enum].Parse(GetType(eZSTEPExportUnit), cStreamReader.ReadLine)

            '******************* IGES EXPORT
            stParamExport.bIGESEnabled = cStreamReader.ReadLine
            stParamExport.strIGESDir = cStreamReader.ReadLine
            stParamExport.bIGESKeepInNativeFolder = cStreamReader.ReadLine
            stParamExport.iIGESCustom = Val(cStreamReader.ReadLine)
            stParamExport.bIGESExportCurves = cStreamReader.ReadLine
            stParamExport.bIGESExportSolid = cStreamReader.ReadLine
            stParamExport.bIGESTrimSurf = cStreamReader.ReadLine
            stParamExport.bIGESNurbs = cStreamReader.ReadLine

            '******************* VRML EXPORT
            stParamExport.bVRMLEnabled = cStreamReader.ReadLine
            stParamExport.strVRMLDir = cStreamReader.ReadLine
            stParamExport.bVRMLKeepInNativeFolder = cStreamReader.ReadLine
            stParamExport.bVRMLMac = cStreamReader.ReadLine
            stParamExport.bVRMLPc = cStreamReader.ReadLine
            stParamExport.bVRMLUnix = cStreamReader.ReadLine
            stParamExport.bVRML2 = cStreamReader.ReadLine
            stParamExport.bVRMLCamera = cStreamReader.ReadLine
            stParamExport.bVRMLLights = cStreamReader.ReadLine
            stParamExport.bVRMLBackground = cStreamReader.ReadLine
            stParamExport.bVRMLConvex = cStreamReader.ReadLine
            stParamExport.bVRMLMinFile = cStreamReader.ReadLine
            stParamExport.bVRMLGroupBymaterial = cStreamReader.ReadLine
            stParamExport.bVRMLGZIP = cStreamReader.ReadLine
            stParamExport.bVRMLTextures = cStreamReader.ReadLine
            stParamExport.bVRMLImagesDirectory = cStreamReader.ReadLine
            stParamExport.bVRMLRedimPixel = cStreamReader.ReadLine
            stParamExport.bVRMLList = cStreamReader.ReadLine
            stParamExport.iVRMLPixel = Val(cStreamReader.ReadLine)
            stParamExport.iVRMLQuality = Val(cStreamReader.ReadLine)
            stParamExport.iVRMLConvert = Val(cStreamReader.ReadLine)
            stParamExport.iVRMLImgFormat = Val(cStreamReader.ReadLine)

            '******************* STL EXPORT
            stParamExport.bSTLEnabled = cStreamReader.ReadLine
            stParamExport.strSTLDir = cStreamReader.ReadLine
            stParamExport.bSTLKeepInNativeFolder = cStreamReader.ReadLine
            stParamExport.bSTLMac = cStreamReader.ReadLine
            stParamExport.bSTLPc = cStreamReader.ReadLine
            stParamExport.bSTLUnix = cStreamReader.ReadLine
            stParamExport.bSTLInBinary = cStreamReader.ReadLine

            '******************* OBJ EXPORT
            stParamExport.bOBJEnabled = cStreamReader.ReadLine
            stParamExport.strOBJDir = cStreamReader.ReadLine
            stParamExport.bOBJKeepInNativeFolder = cStreamReader.ReadLine
            stParamExport.bOBJMac = cStreamReader.ReadLine
            stParamExport.bOBJPc = cStreamReader.ReadLine
            stParamExport.bOBJUnix = cStreamReader.ReadLine
            stParamExport.bOBJGroupByMaterial = cStreamReader.ReadLine
            stParamExport.bOBJOutputMaterialFile = cStreamReader.ReadLine
            stParamExport.bOBJWriteManifest = cStreamReader.ReadLine
            stParamExport.bOBJTessellate = cStreamReader.ReadLine
            stParamExport.bOBJExportTextureCoord = cStreamReader.ReadLine
            stParamExport.iOBJTessellateValue = Val(cStreamReader.ReadLine)

            stParamExport.bPDF3DEnabled = cStreamReader.ReadLine
            stParamExport.strPDF3DDir = cStreamReader.ReadLine
            stParamExport.bPDF3DKeepInNativeFolder = cStreamReader.ReadLine

            stParamExport.bCatiaV5Enabled = cStreamReader.ReadLine
            stParamExport.strCatiaDir = cStreamReader.ReadLine
            stParamExport.bCatiaKeepInNativeFolder = cStreamReader.ReadLine
            ' Only 3D PDF export makes the main frame visible; otherwise this parser leaves the
            ' frame as it is.
            If stParamExport.bPDF3DEnabled Then
                m_cICapp.Frame.Visible = True
            End If

            Dim studioDoc As IZDoc
            Dim studioSceneDoc As IZSceneDoc
            Dim studioAppSetups2 As IZBaseAppSetups
            Dim strLine As String
            Try

            Catch ex As Exception

            End Try
            studioDoc = Nothing
            studioSceneDoc = Nothing
            studioAppSetups2 = m_cICapp

            Do
                strLine = cStreamReader.ReadLine()
                If strLine IsNot Nothing Then
                    studioDoc = Nothing
                    studioSceneDoc = Nothing
                    Try
                        ' Open, cast and FitGeometry share one Try. A file that opens but is not a
                        ' scene leaves studioSceneDoc as Nothing, and GetTopElement below then
                        ' throws into the outer Catch.
                        studioDoc = m_cICapp.OpenFile(strLine, False)
                        studioSceneDoc = studioDoc
                        studioSceneDoc.WindowMgr.ActivePane.FitGeometry()
                    Catch ex As Exception

                    End Try
                    If studioDoc IsNot Nothing Then
                        AddMessageToReport(Now() & "     Elaboration of :" & strLine)
                        Dim studioElement As IZElement
                        ' The top element is the root passed to ExportElement, so the whole
                        ' assembly or part is exported.
                        studioElement = studioSceneDoc.GetTopElement()
                        '
                        If ExportElement(studioElement, strLine, stParamExport) Then
                        End If
                        studioDoc.Close()
                    Else
                        AddMessageToReport(Now() & "     Impossible to open " & strLine)
                    End If
                End If
            Loop While strLine IsNot Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "in IPROBatchAddIn.ParseExport3DCMDFile", "IPROBatchAddin", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs each enabled format in a fixed order: 3D PDF and CATIA V5 (only when ApiVersion is
    ''' above 17), then ACIS, Parasolid, STEP, IGES, STL, VRML and OBJ. The application-wide export
    ''' setups are set just before each call to the file-level overload, and each success logs one
    ''' line. The result is True in every case.
    ''' </summary>
    Private Function ExportElement(ByVal cIZElm As IZElement, ByVal strSceneName As String, ByVal stParamExport As structExport) As Boolean
        Dim uModel As eZModelType
        Dim strExtension As String
        Dim studioAppSetups As IZBaseAppSetups

        strExtension = ""
        studioAppSetups = m_cICapp
        studioAppSetups.SilentMode = True

        If Val(m_cICapp.ApiVersion) > 17 Then
            If stParamExport.bPDF3DEnabled Then
                uModel = eZModelType.Z_MODEL_3DPDF
                strExtension = ".pdf"
                If ExportElement(cIZElm, strSceneName, stParamExport.bPDF3DKeepInNativeFolder, stParamExport.strPDF3DDir, uModel, strExtension) Then
                    AddMessageToReport(Now & "     " & strSceneName & " exported as " & strExtension)
                End If
            End If

            If stParamExport.bCatiaV5Enabled Then

                uModel = eZModelType.Z_MODEL_CATPRODUCT
                strExtension = ".CATProduct"
                If ExportElement(cIZElm, strSceneName, stParamExport.bCatiaKeepInNativeFolder, stParamExport.strCatiaDir, uModel, strExtension) Then
                    AddMessageToReport(Now & "     " & strSceneName & " exported as " & strExtension)
                End If
            End If
        End If

        If stParamExport.bAcisEnabled Then
            ' The version line is itself the eZModelType value, cast directly; Parasolid and STEP
            ' work the same way.
            uModel = stParamExport.iAcisVersion
            strExtension = ".Sat"
            If ExportElement(cIZElm, strSceneName, stParamExport.bAcisKeepInNativeFolder, stParamExport.strAcisDir, uModel, strExtension) Then
                AddMessageToReport(Now & "     " & strSceneName & " exported as " & strExtension)
            End If
        End If

        If stParamExport.bParasolidEnabled Then
            uModel = stParamExport.iParasolidVersion
            strExtension = ".x_t"
            If ExportElement(cIZElm, strSceneName, stParamExport.bParasolidKeepInNativeFolder, stParamExport.strParasolidDir, uModel, strExtension) Then
                AddMessageToReport(Now & "     " & strSceneName & " exported as " & strExtension)
            End If
        End If

        If stParamExport.bStepEnabled Then
            uModel = stParamExport.iStepVersion
            ' StepExportSetup is application-wide state, so the unit stays set for later scenes as
            ' well.
            studioAppSetups.StepExportSetup.ExportUnit = stParamExport.iStepUnit
            strExtension = ".stp"
            ' Renames elements in the open scene before the STEP export. The new names also carry
            ' into IGES, STL, VRML and OBJ exported afterwards for this scene.
            If stParamExport.bStepFixElementNames Then
                FixElementName(cIZElm)
            End If
            If ExportElement(cIZElm, strSceneName, stParamExport.bStepKeepInNativeFolder, stParamExport.strStepDir, uModel, strExtension) Then
                AddMessageToReport(Now & "     " & strSceneName & " exported as " & strExtension)
            End If
        End If

        If stParamExport.bIGESEnabled Then
            uModel = eZModelType.Z_MODEL_IGES
            strExtension = ".igs"
            studioAppSetups.IgesExportSetup.AllSurfaceAsNurbs = stParamExport.bIGESNurbs
            studioAppSetups.IgesExportSetup.CustomizationFavor = stParamExport.iIGESCustom
            ' Output format priority: solid, then trimmed surface, and curves when neither flag is
            ' set.
            If stParamExport.bIGESExportSolid Then

                studioAppSetups.IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_SOLID
            ElseIf stParamExport.bIGESTrimSurf Then
                studioAppSetups.IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_TRIMMED_SURFACE
            Else
                studioAppSetups.IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_CURVE
            End If
            If ExportElement(cIZElm, strSceneName, stParamExport.bIGESKeepInNativeFolder, stParamExport.strIGESDir, uModel, strExtension) Then
                AddMessageToReport(Now & "     " & strSceneName & " exported as " & strExtension)
            End If
        End If

        If stParamExport.bSTLEnabled Then
            uModel = eZModelType.Z_MODEL_STEREOLITHOGRAPHY
            strExtension = ".stl"
            studioAppSetups.StlExportSetup.Binary = stParamExport.bSTLInBinary
            ' End-of-line priority is PC, then Mac, then Unix when neither flag is set; the VRML
            ' and OBJ setups follow the same rule.
            If stParamExport.bSTLPc Then
                studioAppSetups.StlExportSetup.EndOfLine = eZEndOfLineType.Z_PC
            ElseIf stParamExport.bSTLMac Then
                studioAppSetups.StlExportSetup.EndOfLine = eZEndOfLineType.Z_MAC
            Else
                studioAppSetups.StlExportSetup.EndOfLine = eZEndOfLineType.Z_UNIX
            End If

            If ExportElement(cIZElm, strSceneName, stParamExport.bSTLKeepInNativeFolder, stParamExport.strSTLDir, uModel, strExtension) Then
                AddMessageToReport(Now & "     " & strSceneName & " exported as " & strExtension)
            End If
        End If

        ' Vrml export
        If stParamExport.bVRMLEnabled Then

            uModel = eZModelType.Z_MODEL_VRML
            strExtension = ".wrl"
            If stParamExport.bVRMLPc Then
                studioAppSetups.WrlExportSetup.EndOfLine = eZEndOfLineType.Z_PC
            ElseIf stParamExport.bVRMLMac Then
                studioAppSetups.WrlExportSetup.EndOfLine = eZEndOfLineType.Z_MAC
            Else
                studioAppSetups.WrlExportSetup.EndOfLine = eZEndOfLineType.Z_UNIX
            End If
            studioAppSetups.WrlExportSetup.ConvertedImageType = stParamExport.iVRMLImgFormat
            studioAppSetups.WrlExportSetup.ExportGZIP = stParamExport.bVRMLGZIP
            studioAppSetups.WrlExportSetup.GroupObjectsByMaterial = stParamExport.bVRMLGroupBymaterial
            studioAppSetups.WrlExportSetup.JpegQuality = stParamExport.iVRMLQuality

            studioAppSetups.WrlExportSetup.MakeAllPolygonsVertex = stParamExport.bVRMLConvex
            studioAppSetups.WrlExportSetup.MaxPixelNumForResizeImage = stParamExport.iVRMLPixel
            studioAppSetups.WrlExportSetup.MinimizeFileSize = stParamExport.bVRMLMinFile
            studioAppSetups.WrlExportSetup.OutputBackground = stParamExport.bVRMLBackground
            studioAppSetups.WrlExportSetup.OutputCamera = stParamExport.bVRMLCamera
            studioAppSetups.WrlExportSetup.OutputLights = stParamExport.bVRMLLights
            studioAppSetups.WrlExportSetup.OutputTextureData = stParamExport.bVRMLTextures
            studioAppSetups.WrlExportSetup.OutputTextureImage = stParamExport.bVRMLImagesDirectory
            studioAppSetups.WrlExportSetup.OutputTextureManifest = stParamExport.bVRMLList
            studioAppSetups.WrlExportSetup.ResizeImage = stParamExport.bVRMLRedimPixel
            studioAppSetups.WrlExportSetup.TextureConvertType = stParamExport.iVRMLConvert
            studioAppSetups.WrlExportSetup.VRML20 = stParamExport.bVRML2

            If ExportElement(cIZElm, strSceneName, stParamExport.bVRMLKeepInNativeFolder, stParamExport.strVRMLDir, uModel, strExtension) Then
                AddMessageToReport(Now & "     " & strSceneName & " exported as " & strExtension)
            End If
        End If

        ' OBJ Export
        If stParamExport.bOBJEnabled Then
            uModel = eZModelType.Z_MODEL_WAVEFRONG_OBJ
            strExtension = ".obj"

            If stParamExport.bOBJPc Then
                studioAppSetups.ObjExportSetup.EndOfLine = eZEndOfLineType.Z_PC
            ElseIf stParamExport.bOBJMac Then
                studioAppSetups.ObjExportSetup.EndOfLine = eZEndOfLineType.Z_MAC
            Else
                studioAppSetups.ObjExportSetup.EndOfLine = eZEndOfLineType.Z_UNIX
            End If

            studioAppSetups.ObjExportSetup.GroupObjectsByMaterial = stParamExport.bOBJGroupByMaterial
            studioAppSetups.ObjExportSetup.MaxVertexNumForTessellate = stParamExport.iOBJTessellateValue
            studioAppSetups.ObjExportSetup.OutputMaterialFile = stParamExport.bOBJOutputMaterialFile
            studioAppSetups.ObjExportSetup.OutputTextureCoordinate = stParamExport.bOBJExportTextureCoord
            studioAppSetups.ObjExportSetup.OutputTextureManifest = stParamExport.bOBJWriteManifest
            studioAppSetups.ObjExportSetup.Tessellate = stParamExport.bOBJTessellate
            Dim strExportedFile As String
            strExportedFile = ""
            ' The ByRef argument receives the written path without an extension, which is then
            ' used to rewrite the material library reference in the .obj file.
            If ExportElement(cIZElm, strSceneName, stParamExport.bOBJKeepInNativeFolder, stParamExport.strOBJDir, uModel, strExtension, strExportedFile) Then
                AddMessageToReport(Now & "     " & strSceneName & " exported as " & strExtension)
                If strExportedFile <> "" Then
                    If File.Exists(strExportedFile & strExtension) Then
                        FixOBJMaterialPath(strExportedFile & strExtension)
                    End If

                End If


            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Replaces each of 13 characters (\ &lt; &gt; / ? : ; * | , = ' ") with an underscore in the
    ''' element name, then recurses through the children of assemblies and unknown elements. For
    ''' example, "Bolt M8:2" becomes "Bolt M8_2". The name is reassigned only when one of these
    ''' characters is present.
    ''' </summary>
    Private Sub FixElementName(ByVal cIZElement As IZElement)
        If cIZElement.Name.Contains("\") Or cIZElement.Name.Contains("<") Or cIZElement.Name.Contains(">") Or cIZElement.Name.Contains("/") Or cIZElement.Name.Contains("?") Or cIZElement.Name.Contains(":") Or cIZElement.Name.Contains(";") Or cIZElement.Name.Contains("*") Or cIZElement.Name.Contains("|") Or cIZElement.Name.Contains(",") Or cIZElement.Name.Contains("=") Or cIZElement.Name.Contains("'") Or cIZElement.Name.Contains("""") Then
            Dim strToFix As String
            Dim strFixed As String
            strToFix = cIZElement.Name
            strFixed = strToFix
            strFixed = strFixed.Replace("\", "_")
            strFixed = strFixed.Replace(">", "_")
            strFixed = strFixed.Replace("<", "_")
            strFixed = strFixed.Replace("/", "_")
            strFixed = strFixed.Replace("?", "_")
            strFixed = strFixed.Replace(":", "_")
            strFixed = strFixed.Replace(";", "_")
            strFixed = strFixed.Replace("*", "_")
            strFixed = strFixed.Replace("|", "_")
            strFixed = strFixed.Replace(",", "_")
            strFixed = strFixed.Replace("=", "_")
            strFixed = strFixed.Replace("'", "_")
            strFixed = strFixed.Replace("""", "_")
            cIZElement.Name = strFixed
        End If

        If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or cIZElement.Type = eZElementType.Z_ELEMENT_UNKNOWN Then
            Dim cIZElementChildren
            cIZElementChildren = cIZElement.GetChildren
            If cIZElementChildren Is Nothing = False Then
                Dim iCount As Integer
                For iCount = 0 To cIZElementChildren.length - 1
                    Dim cNewEnt As IZElement
                    cNewEnt = cIZElementChildren(iCount)
                    FixElementName(cNewEnt)
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rewrites an OBJ file so each mtllib line names only the material file. The original is
    ''' renamed to .tmp, copied line by line back to the original name, and then deleted. For
    ''' example, "mtllib C:\out\part.mtl" becomes "mtllib part.mtl", a name looked up beside the
    ''' .obj. Any exception is swallowed.
    ''' </summary>
    Private Sub FixOBJMaterialPath(ByVal strFile As String)
        Try

            Dim strTMPFile As String
            strTMPFile = strFile & ".tmp"
            File.Move(strFile, strTMPFile)
            Dim myStreamWriter As StreamWriter
            Dim myStreamReader As StreamReader

            Dim strLine As String
            myStreamWriter = New StreamWriter(strFile, False, System.Text.Encoding.Default)
            myStreamReader = New StreamReader(strTMPFile, System.Text.Encoding.Default)
            strLine = ""
            Do
                strLine = myStreamReader.ReadLine()
                If strLine IsNot Nothing Then
                    If strLine.StartsWith("mtllib") Then
                        Dim strOldMaterial As String
                        Dim strNewMaterial As String
                        ' Removing "mtllib" leaves a leading space, which Path.GetFileName drops
                        ' with everything up to the last separator.
                        strOldMaterial = strLine.Replace("mtllib", "")
                        strNewMaterial = Path.GetFileName(strOldMaterial)
                        myStreamWriter.WriteLine("mtllib " & strNewMaterial)
                    Else
                        myStreamWriter.WriteLine(strLine)
                    End If
                End If
            Loop While strLine IsNot Nothing
            myStreamReader.Close()
            myStreamWriter.Flush()
            myStreamWriter.Close()
            File.Delete(strTMPFile)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Exports one element to &lt;folder&gt;\&lt;scene name&gt;&lt;suffix&gt; with the given model
    ''' type and returns True on success. The folder is strTxtDir (created when missing), or the
    ''' scene's own folder when bKeepInNativeFolder is set. strExportedFile receives the path
    ''' without an extension. Assemblies and unknown elements export through IZAssembly, parts and
    ''' sheet-metal parts through IZPart; any other type, or any exception, returns False.
    ''' </summary>
    Private Function ExportElement(ByVal cIZElm As IZElement, ByVal strSceneName As String, ByVal bKeepInNativeFolder As Boolean, ByVal strTxtDir As String, ByVal uType As eZModelType, ByVal strExtension As String, Optional ByRef strExportedFile As String = "") As Boolean
        ExportElement = False
        Try

            Dim strExportFolder As String
            strExportFolder = ""
            If bKeepInNativeFolder = False Then

                strExportFolder = strTxtDir
                If Not IO.Directory.Exists(strExportFolder) Then
                    IO.Directory.CreateDirectory(strExportFolder)
                End If
            Else
                strExportFolder = ""
            End If

            Dim strFolderPath As String
            Dim strFileName As String

            Dim strAppend As String
            Dim iIndex As Integer

            If strExportFolder = "" Then
                Dim IOFile As New FileInfo(strSceneName)
                strFolderPath = IOFile.DirectoryName
            Else
                strFolderPath = strExportFolder
            End If

            strFileName = System.IO.Path.GetFileNameWithoutExtension(strSceneName)

            ' Finds the first free name by testing with strExtension: with part.stp and part_1.stp
            ' present, the export goes to part_2. Export itself receives the path without the
            ' extension.
            iIndex = 0
            strAppend = ""
            ' Check if the file already exists, if so sequence it
            Do
                If IO.File.Exists(strFolderPath & "\" & strFileName & strAppend & strExtension) = True Then
                    iIndex = iIndex + 1
                    strAppend = "_" & iIndex
                Else
                    Exit Do
                End If
            Loop While True

            Dim cIZPart As IZPart
            Dim cIZAssembly As IZAssembly
            cIZPart = Nothing
            cIZAssembly = Nothing


            If cIZElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or cIZElm.Type = eZElementType.Z_ELEMENT_UNKNOWN Then
                cIZAssembly = cIZElm
            ElseIf cIZElm.Type = eZElementType.Z_ELEMENT_PART Or cIZElm.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                cIZPart = cIZElm
            Else
                Exit Try
            End If

            If cIZAssembly Is Nothing = False Then
                cIZAssembly.Export(strFolderPath & "\" & strFileName & strAppend, uType)
            End If

            If cIZPart Is Nothing = False Then
                cIZPart.Export(strFolderPath & "\" & strFileName & strAppend, uType)
            End If

            strExportedFile = strFolderPath & "\" & strFileName & strAppend
            ExportElement = True

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' IMPORT3D job. It reads three lines (import into one scene, output path, keep in native
    ''' folder), then one model path per line. In one-scene mode, every model goes into a single
    ''' scene, opened from the output path when that file exists or else created from the "IronCad
    ''' Blue.ics" template, and saved to the output path at the end. Otherwise, each model gets its
    ''' own new scene, saved as &lt;name&gt;.ics beside the model or in the output folder.
    ''' </summary>
    Private Sub ParseImport3DCMDFile(ByVal cStreamReader As StreamReader)
        Dim studioDoc As IZDoc
        Dim studioSceneDoc As IZSceneDoc
        Dim studioAppSetups As IZBaseAppSetups
        Dim strLine As String
        studioDoc = Nothing
        studioSceneDoc = Nothing
        Dim strExportFileName As String
        Dim strFileName As String
        strExportFileName = ""
        strFileName = ""
        Try
            studioAppSetups = m_cICapp
            studioAppSetups.SilentMode = True
            m_cICapp.Frame.Visible = False
            Dim studioElement As IZElement
            Dim bImportAsOneScene As Boolean
            Dim strOutputFolder As String
            Dim bKeepInNativeFolder As Boolean

            bImportAsOneScene = cStreamReader.ReadLine
            strOutputFolder = cStreamReader.ReadLine()
            bKeepInNativeFolder = cStreamReader.ReadLine()

            Do
                strLine = cStreamReader.ReadLine()
                ' Open the sketch file.
                If strLine IsNot Nothing Then

                    AddMessageToReport(Now() & "    Start elaboration of " & strLine)

                    ' In one-scene mode the output path is a scene file, not a folder. A failed
                    ' open or create is tried again on the next line, because studioSceneDoc is
                    ' still Nothing.
                    If bImportAsOneScene Then
                        If studioSceneDoc Is Nothing Then
                            ' create new assembly document for imported 3d models
                            If System.IO.File.Exists(strOutputFolder) Then
                                Try
                                    studioSceneDoc = m_cICapp.OpenFile(strOutputFolder, False)
                                Catch ex As Exception
                                    AddMessageToReport(Now() & "    Unable to open :" & strOutputFolder)
                                End Try

                            Else

                                Try
                                    studioSceneDoc = m_cICapp.OpenNewDoc(eZDocType.Z_SCENE, False, True, "IronCad Blue.ics")
                                Catch ex As Exception
                                    AddMessageToReport(Now() & "    Unable to create :" & strOutputFolder)
                                End Try
                            End If
                        End If
                        If studioSceneDoc Is Nothing = False Then
                            studioElement = Nothing

                            studioDoc = studioSceneDoc
                            Try
                                studioElement = studioSceneDoc.ImportModel(strLine, False)
                            Catch ex As Exception
                                AddMessageToReport(Now() & "    Error Importing: :" & strLine)
                            End Try
                        End If

                    Else

                        ' Open new document and import the file
                        Dim fiFile As New FileInfo(strLine)
                        If bKeepInNativeFolder Then
                            strExportFileName = fiFile.DirectoryName
                        Else
                            strExportFileName = strOutputFolder
                            If System.IO.Directory.Exists(strExportFileName) = False Then
                                IO.Directory.CreateDirectory(strExportFileName)
                            End If
                        End If

                        ' For example, C:\in\valve.stp with keep-native set is saved as
                        ' C:\in\valve.ics.
                        strFileName = System.IO.Path.GetFileNameWithoutExtension(fiFile.Name()) & ".ics"

                        Dim studioSceneDocLocal As IZSceneDoc
                        studioSceneDocLocal = Nothing
                        Try

                            studioSceneDocLocal = m_cICapp.OpenNewDoc(eZDocType.Z_SCENE, False, True, "IronCad Blue.ics")
                        Catch ex As Exception

                        End Try
                        studioDoc = studioSceneDocLocal
                        If studioSceneDocLocal Is Nothing Then
                            AddMessageToReport(Now() & "    Unable to create :" & strExportFileName & "\" & strFileName)
                        End If

                        studioElement = Nothing
                        Try
                            studioElement = studioSceneDocLocal.ImportModel(strLine, False)
                        Catch ex As Exception
                            AddMessageToReport(Now() & "    Unable to create :" & strExportFileName & "\" & strFileName)
                            ' After a failed import the scene is closed and studioDoc cleared, so
                            ' the SaveAs below throws inside its empty Catch and no .ics is
                            ' written for that model.
                            If studioDoc IsNot Nothing Then studioDoc.Close()
                            studioDoc = Nothing
                        End Try
                        Try
                            studioDoc.SaveAs(strExportFileName & "\" & strFileName)
                            studioDoc.Close()
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Loop While strLine IsNot Nothing
            ' With no model lines, studioDoc is still Nothing; the save throws and its empty Catch
            ' skips it.
            If bImportAsOneScene Then
                Try
                    studioDoc.SaveAs(strOutputFolder)
                    studioDoc.Close()
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' CHANGE_SOURCE job. The line after the verb is a folder, and each following line is a
    ''' drawing. The drawing's first linked scene is re-pointed to the file of the same name in that
    ''' folder, then the drawing is updated, saved and closed.
    ''' </summary>
    Private Sub ParseChangeSourceCMDFile(ByVal cStreamReader As StreamReader)
        Dim strNextLine As String
        Dim strLine As String

        Try
            Dim studioAppSetups As IZBaseAppSetups
            studioAppSetups = m_cICapp
            studioAppSetups.SilentMode = True
            m_cICapp.Frame.Visible = False

            strLine = cStreamReader.ReadLine

            If m_cICapp IsNot Nothing Then

                strNextLine = ""
                Do
                    Dim studioDoc As IZDoc
                    studioDoc = Nothing
                    strNextLine = cStreamReader.ReadLine()
                    If strNextLine IsNot Nothing Then
                        AddMessageToReport(Now() & "    Start elaboration of " & strNextLine)
                        Try
                            studioDoc = m_cICapp.OpenFile(strNextLine, False)
                        Catch ex As Exception

                        End Try
                        If studioDoc Is Nothing Then
                            AddMessageToReport(Now() & "    Impossible to open " & strNextLine)
                        Else

                            Try
                                Dim aDrawingDoc As IZDrawingDoc

                                ' Works on the active document, taken to be the drawing just
                                ' opened; a document that is not a drawing throws, and the Catch
                                ' below logs it.
                                aDrawingDoc = m_cICapp.ActiveDoc
                                If aDrawingDoc.GetLinkedScenesCount > 0 Then
                                    Dim aLinkedScene
                                    Dim ia As IZTDLinkedScene
                                    Dim strSourceFileName As String

                                    aLinkedScene = aDrawingDoc.GetLinkedScenes
                                    ia = aLinkedScene(0)
                                    strSourceFileName = ia.FullPathName
                                    Dim strFilePathName As String

                                    strFilePathName = System.IO.Path.GetFileName(strSourceFileName)
                                    Dim strToFileName As String

                                    ' For example, folder D:\new and source C:\old\asm.ics give
                                    ' D:\new\asm.ics. A folder written as D:\new\ first yields
                                    ' D:\new\\asm.ics, which the Replace collapses. A UNC path
                                    ' starting with \\ skips the Replace, keeping its leading pair
                                    ' along with any other doubled separator.
                                    strToFileName = strLine & "\" & strFilePathName
                                    If strToFileName.StartsWith("\\") = False Then strToFileName = strToFileName.Replace("\\", "\")
                                    Try

                                        ia.ChangeSource(strToFileName, True)
                                        AddMessageToReport(Now() & "      Linked Scene " & strSourceFileName & " replaced by " & strToFileName & vbCrLf)

                                        aDrawingDoc.UpdateAll()
                                        m_cICapp.ActiveDoc.Save()
                                        AddMessageToReport(Now() & "      " & strNextLine & " Saved Succesfully ")
                                    Catch ex As Exception
                                        AddMessageToReport(Now() & "      <<Error Replacing " & strSourceFileName & " with " & strToFileName & " >>" & vbCrLf)
                                    End Try
                                    System.Windows.Forms.Application.DoEvents()

                                Else
                                    AddMessageToReport(Now() & "      No Linked Scene found in " & strNextLine & vbCrLf)
                                End If

                            Catch ex As Exception
                                AddMessageToReport(Now() & "      <<Error: " & ex.Message & " >>" & vbCrLf)
                            End Try
                            studioDoc.Close()
                        End If
                    End If
                Loop While strNextLine IsNot Nothing
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Removes the report left by the previous run; InitSelf calls it before the first message is
    ''' written.
    ''' </summary>
    Private Sub DeleteBatchReport()
        Dim strFileCMD As String
        ' Il file Temp di un utente appropriato per la scrittura
        strFileCMD = My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchReport.dat"

        If System.IO.File.Exists(strFileCMD) = True Then
            System.IO.File.Delete(strFileCMD)
        End If
    End Sub
    ''' <summary>
    ''' Appends one entry to the report in the user's temp folder, creating the file on first use.
    ''' WriteLine plus the extra vbCrLf leaves a blank line after every entry.
    ''' </summary>
    Private Sub AddMessageToReport(ByVal strMessage As String)
        Dim strFileCMD As String
        Dim sw As IO.TextWriter
        ' Il file Temp di un utente appropriato per la scrittura
        strFileCMD = My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchReport.dat"

        If System.IO.File.Exists(strFileCMD) = False Then
            Dim fs As System.IO.FileStream = IO.File.Create(strFileCMD)
            fs.Close()
        End If

        ' Il file di report verrà aperto e chiuso con ogni messaggio
        sw = IO.File.AppendText(strFileCMD)
        sw.WriteLine(strMessage & vbCrLf)

        sw.Close()

    End Sub


End Class
