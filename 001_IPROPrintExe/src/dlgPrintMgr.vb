' Runs a printing dialog that loads a queue of drawing paths from a list file in the temp folder.
' The user picks a printer, print options and an installed CAD version, and the queue is printed
' in two phases. Native .icd drawings are printed by launching the chosen CAD executable
' repeatedly; each run is fed a command file in the temp folder that holds the settings and a
' batch of paths, and a report file is copied into the log after the process exits. DXF and DWG
' files are then printed one at a time through IPROPrintDWG. btnPrint_Click fills m_strFiles and
' the print-setting fields before any command file is written. Current-user registry values set
' the UI language, the install and template folders, the remembered CAD version and a
' DontStartUpAddIn flag, which is 1 while batches run.
Imports System.IO
Imports System.Text

Imports IPROBatchAddIn.IPROBatchMgr

Public Class dlgPrintMgr
#Region "Var globali"
    ''' <summary>
    ''' TRUE se sono in inizializzaizone
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Num della stampante selzionata
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iPrinter As Integer
    ''' <summary>
    ''' Nome della stampante
    ''' </summary>
    ''' <remarks></remarks>
    Private m_PrinterName As String
    ''' <summary>
    ''' Modalità di stampa
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iPrintMode As Integer
    ''' <summary>
    ''' Metodo di stampa
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iPrintMethod As Integer
    ''' <summary>
    ''' Num copie
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iCopies As Integer
    ''' <summary>
    ''' TRUE per adattare il disegno al foglio
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bScaleToFitPage As Boolean
    ''' <summary>
    ''' TRUE se da esportare in PDF
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bExportToPDF As Boolean
    ''' <summary>
    ''' True se da usare linee 0w
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bUseZeroWidhtLine As Boolean
    ''' <summary>
    ''' Late-bound application object. The worker-based print routine opens drawings through its
    ''' ModelBooks collection, and RunWorkerCompleted calls quit on it and then clears it.
    ''' </summary>
    Private m_objICApp As Object

    ''' <summary>
    ''' TRUE per bloccare la stampa
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bStopPrint As Boolean
    ''' <summary>
    ''' TRUE è in stampa
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bOnPrint As Boolean

    Private m_cBackgroundPrinter As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Shared by both print phases: btnPrint_Click fills it with the .icd paths for the batch
    ''' sessions, then empties it and refills it with the .dxf/.dwg paths.
    ''' </summary>
    Private m_strFiles() As String

    ''' <summary>
    ''' Upper bound of the per-session loop in PrintICDFIles(), which runs from 0 to this value
    ''' inclusive. With 5, up to six paths go into each command file.
    ''' </summary>
    Private Const NUMFILES_FOR_EACH_SESSION As Integer = 5
#End Region

#Region "Funzioni di inizializzazione x stampante"
    ''' <summary>
    ''' Opens the driver's printer-properties dialog for an already opened printer handle, owned by
    ''' the given window.
    ''' </summary>
    Public Declare Function PrinterProperties Lib "winspool.drv" (ByVal hwnd As Integer, ByVal hPrinter As Integer) As Integer
    'Dichiarazioni di funzioni di WinSparool.drv
    Private Declare Function OpenPrinter Lib "winspool.drv" Alias "OpenPrinterA" (ByVal pPrinterName As String, ByRef phPrinter As Integer, ByRef pDefault As PRINTER_DEFAULTS) As Integer
    Private Declare Function ClosePrinter Lib "winspool.drv" (ByVal hPrinter As Integer) As Integer
    ' collegati al tipo(PRINTER_DEFAULTS)

    Private Structure PRINTER_DEFAULTS
        ''' <summary>
        ''' Field order follows the winspool PRINTER_DEFAULTS layout. The data type and devmode are
        ''' left empty, so only the access mask is requested.
        ''' </summary>
        Dim pDatatype As String
        Dim pDevMode As Integer
        Dim pDesiredAccess As Integer
    End Structure
#End Region

#Region "Funzioni del form"

    ''' <summary>
    ''' setActiveLanguage runs before InitializeComponent so the form's localized resources load in
    ''' the culture read from the registry. With the calls swapped, the controls would be built in
    ''' the default culture.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        setActiveLanguage()
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub
    ''' <summary>
    ''' Writes 0 to DontStartUpAddIn whenever the dialog closes. This also covers a batch run that
    ''' was stopped and skipped its own reset. Registry errors are ignored.
    ''' </summary>
    Private Sub dlgPrintMgr_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Backup
        Try
            SetOkToStopIPROAddin(0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gestisce il salvataggio del valore associato al flag di caricamento della lista all'avvio
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToggleClearAtStartup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleClearAtStartup.CheckedChanged
        ' The checkbox state is stored as a number. Load reads it back with Val, so any nonzero
        ' value checks the box.
        SaveSetting("IronPROXT-IPROPRint", "Dialog", "ToggleClearAfterPrint", Val(ToggleClearAtStartup.Checked))
    End Sub

    ''' <summary>
    ''' The order matters here: the license check decides which buttons are enabled, m_bOnInit is
    ''' raised before the printer combo is filled, and the queue is loaded only after
    ''' initListToPrint has created its column.
    ''' </summary>
    Private Sub dlgPrintMgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim IPROLic As New IPROMain.IPROLic
        Dim llicResult As Long = 0
        Dim llicValid As Long = 0

        Dim objOk As Object

        ' Image keys 0, 1 and 2 match the image indexes that populateLViewFilesToPrint gives to
        ' .icd, .dxf and .dwg items.
        ImageList.Images.Clear()
        ImageList.Images.Add("0", My.Resources.ICD)
        ImageList.Images.Add("1", My.Resources.dxf)
        ImageList.Images.Add("2", My.Resources.dwg)


        ToggleClearAtStartup.Checked = Val(GetSetting("IronPROXT-IPROPRint", "Dialog", "ToggleClearAfterPrint", "0"))

        ' The add-in build skips the license file. Otherwise verifyLicense fills llicValid, and
        ' the check passes only when its return value minus llicValid equals the fixed constant
        ' tested below.
        If Not IPROLic.IsIronCADAddinVersion Then
            'verifica della licenza
            IPROLic.SilentMode = False
            '15061985 
            llicResult = IPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", llicValid)
            If (llicResult - llicValid <> 15061985) Then
                objOk = False
            Else
                objOk = True
            End If
        Else
            objOk = True
        End If

        IPROLic = Nothing

        ' A failed check disables printing, drawing selection and the cancel button together.
        If Not objOk Then
            btnCancel.Enabled = False
            btnPrint.Enabled = False
            btnSelectDrawings.Enabled = False
        Else
            btnCancel.Enabled = True
            btnPrint.Enabled = True
            btnSelectDrawings.Enabled = True
        End If

        'Dlg App
        '-----------------------------------------------------------------------------------------
        'Inizializzazione in init
        m_bOnInit = True

        ' A new PrintDocument reports the system default printer in PrinterSettings.PrinterName.
        ' Each installed printer is compared with it to preselect the default; with no match, the
        ' combo is left unselected.
        Dim objPDoc As New Drawing.Printing.PrintDocument

        Try
            'Caricamento stampanti disponibili
            For X As Integer = 0 To Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
                ComboPrinters.Items.Add(Drawing.Printing.PrinterSettings.InstalledPrinters.Item(X))
                If objPDoc.PrinterSettings.PrinterName = Drawing.Printing.PrinterSettings.InstalledPrinters.Item(X) Then
                    'Seleziono stampante di default
                    ComboPrinters.SelectedIndex = X
                End If
            Next X
        Catch ex As Exception
        End Try

        objPDoc.Dispose()
        objPDoc = Nothing

        'Inizializzazione stato
        Try
            ' Any failure here, such as having no printer selected, leaves the status label as it
            ' was.
            lblStatus.Text = Printers.GetPrinterStatus(ComboPrinters.SelectedItem).ToString
        Catch ex As Exception
        End Try
        ' Setting ComboApplications.SelectedIndex below raises
        ' ComboApplications_SelectedIndexChanged, which is not guarded by m_bOnInit. The index
        ' chosen during load is therefore saved back to the registry.
        populateComboApplication()
        ' non appena popolo il combo predo la corrente... al primo giro
        If ComboApplications.Items.Count > 0 Then
            Dim lCurrApp As Integer = GetSelectedApplication()
            ' Without a saved choice the last entry is selected, and so it is when the saved index
            ' is past the list (the count drops when an IronCAD version is removed).
            If lCurrApp < 0 Or lCurrApp >= ComboApplications.Items.Count Then
                ComboApplications.SelectedIndex = ComboApplications.Items.Count - 1
            Else
                ComboApplications.SelectedIndex = lCurrApp
            End If
        End If

        'Inizializzazione lista files
        initListToPrint(LvFilesToPrint)
        ' When the clear-at-startup option is checked, the list file stays on disk but is not
        ' shown.
        If Not ToggleClearAtStartup.Checked Then
            populateLViewFilesToPrint()
        End If


        m_bOnInit = False
    End Sub

    ''' <summary>
    ''' Worker entry point. It runs the worker-based ICD routine on the worker thread and sets the
    ''' result to True; cancellation is signalled through e.Cancel inside that routine.
    ''' </summary>
    Public Sub backgroundPrinter_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        PrintICDFIles(CType(sender, System.ComponentModel.BackgroundWorker), e)
        e.Result = True
    End Sub
    Public Sub backgroundPrinter_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        ' Moves the bar one step per report and wraps back to 1 at Maximum, so extra reports keep
        ' cycling instead of pushing Value past Maximum.
        If tsProgressBar.Value < tsProgressBar.Maximum Then
            tsProgressBar.Value += 1
        Else
            tsProgressBar.Value = 1
        End If
        If e.UserState IsNot Nothing Then
            Dim strTokens As String() = Nothing
            Dim strData As String
            ' UserState carries the 'path;sheet;status' strings built by the worker routine. Each
            ' one is printed to debug output and split on ';'.
            strData = e.UserState.ToString
            System.Diagnostics.Debug.Print(strData)
            strTokens = strData.Split(";"c)
        End If

    End Sub
    Public Sub backgroundPrinter_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Cancellation is checked before an error. Only a run that was neither cancelled nor
        ' failed shows the completed message.
        If e.Cancelled Then
            tlblStatus.Text = My.Resources.SN_PRINTINTERRUPT
        ElseIf Not (e.Error Is Nothing) Then
            MessageBox.Show(e.Error.Message)
        Else
            tlblStatus.Text = My.Resources.SN_PRINTCOMPLETE
        End If

        ' Releases the application instance used for the run, re-enables printing and hides the
        ' bar.
        m_objICApp.quit()
        m_objICApp = Nothing
        btnPrint.Enabled = True
        tsProgressBar.Visible = False
    End Sub

    ''' <summary>
    ''' Button stampa
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        'Stampa a blocchi
        btnPrint.Enabled = False
        ' Runs entirely on the UI thread. The ICD phase blocks in WaitForExit between DoEvents
        ' calls, and the DWG phase blocks until every file is done.
        m_bStopPrint = False
        m_bOnPrint = True
        txtLog.Text = ""

        Cursor.Current = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor

        'il worker crea un thread e l'utilizzo della UI nel thread non è ammesso
        'sarà cmq una UI passiva


        'creo array file solo ICD
        Array.Resize(m_strFiles, 0)
        ' The first pass keeps only paths ending in .icd, compared case-insensitively. The array
        ' starts empty, so with no such files the batch phase is skipped.
        For X As Integer = 0 To LvFilesToPrint.Items.Count - 1
            If LvFilesToPrint.Items(X).Text.ToLower.EndsWith(".icd") Then
                Array.Resize(m_strFiles, m_strFiles.Length + 1)
                m_strFiles(m_strFiles.Length - 1) = LvFilesToPrint.Items(X).Text
            End If
        Next
        'ora devo passae al thread il nome della stampante che il combo ha lockato
        'non posso passare l'indice !!!
        m_PrinterName = ComboPrinters.SelectedItem
        m_iPrinter = ComboPrinters.SelectedIndex

        'Parametri Print
        '--------------------------------------------------------------------------------------------------------
        'Modalità
        If PrintMethodRaster.Checked Then
            m_iPrintMethod = 2
        Else
            m_iPrintMethod = 1
        End If

        'Qualità
        If OptQualityFast.Checked Then
            m_iPrintMode = 3
        ElseIf OptQualityNormal.Checked Then
            m_iPrintMode = 2
        Else
            m_iPrintMode = 1
        End If

        m_bScaleToFitPage = ToggleFitToPage.Checked

        'Export PDF
        m_bExportToPDF = ToggleExportPDF.Checked

        'Copie
        m_iCopies = Convert.ToInt32(NumCopies.Value)

        'Zero Width
        m_bUseZeroWidhtLine = ToggleUseZeroWidhtLine.Checked

        'Faccio partire la progress bar
        tsProgressBar.Visible = True
        ' Maximum equals the number of ICD files because PrintICDFIles() sets Value to the count
        ' of paths handed to sessions so far, which never exceeds that number.
        tsProgressBar.Maximum = m_strFiles.Length


        If m_strFiles.Length > 0 Then

            'in m_strFiles c'è la lista dei file da stampare
            '--------------------------------------------------------------------------------------------------------
            PrintICDFIles()

        End If

        ' The array is emptied and refilled with the .dxf and .dwg paths, in list order, for the
        ' second phase.
        Array.Resize(m_strFiles, 0)
        'riordino la coda

        For X As Integer = 0 To LvFilesToPrint.Items.Count - 1
            If LvFilesToPrint.Items(X).Text.ToLower.EndsWith(".dxf") Or _
                LvFilesToPrint.Items(X).Text.ToLower.EndsWith(".dwg") Then
                Array.Resize(m_strFiles, m_strFiles.Length + 1)
                m_strFiles(m_strFiles.Length - 1) = LvFilesToPrint.Items(X).Text
            End If
        Next

        ' Reset to 0 so the DWG phase counts from the start; PrintDWGFiles sets Value to X + 1
        ' after file X.
        tsProgressBar.Value = 0
        tsProgressBar.Maximum = m_strFiles.Length

        If m_strFiles.Length > 0 Then
            'in m_strFiles c'è la lista dei file da stampare
            PrintDWGFiles()
        End If

        Cursor.Current = Cursors.Default
        Me.Cursor = Cursors.Default

        tsProgressBar.Visible = False
        m_bOnPrint = False

        btnPrint.Enabled = True

    End Sub


    ''' <summary>
    ''' Button cancel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' During a run this only raises m_bStopPrint. The click itself is processed inside a
        ' DoEvents call in the batch loop.
        If m_bOnPrint Then
            m_bStopPrint = True
        Else
            Me.Close()
        End If
    End Sub
    'Combo stampanti
    Private Sub ComboPrinters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPrinters.SelectedIndexChanged
        ' Ignored during Load, where the default printer is selected by code.
        If m_bOnInit Then
            'in fase di inizializzazione
            Exit Sub
        End If

        'Selezione stampante e gestione
        '------------------------------------------------------
        Dim objPDoc As New Drawing.Printing.PrintDocument

        objPDoc.PrinterSettings.PrinterName = ComboPrinters.SelectedItem

        Try
            ' Refreshes the status label for the newly selected printer; a failure leaves the old
            ' text in place.
            lblStatus.Text = Printers.GetPrinterStatus(ComboPrinters.SelectedItem).ToString
        Catch ex As Exception
        End Try

        objPDoc.Dispose()
        objPDoc = Nothing

    End Sub

    ''' <summary>
    ''' Button info
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim objIPROLic As New IPROMain.IPROLic
        objIPROLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, _
                                    My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & _
                                    My.Application.Info.Version.Revision)
        objIPROLic = Nothing
    End Sub

    ''' <summary>
    ''' Button seleziona disegni
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSelectDrawings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDrawings.Click
        ' The list view is reread from the list file after StartPrintManager returns, so any paths
        ' that call writes to that file appear in the queue.
        Dim objPrintMrg As New IPROPrintMgr.IPROPrintMgr
        objPrintMrg.StartPrintManager(Nothing)

        populateLViewFilesToPrint()
    End Sub

    ''' <summary>
    ''' Button proprietà stampante
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrinterProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrinterProp.Click
        ' Passes the selected printer name and this window's handle, which owns the properties
        ' dialog.
        ShowPrinterProperties(ComboPrinters.SelectedItem, Me.Handle.ToInt32())
    End Sub
    ''' <summary>
    ''' Returns the PrinterProperties result, or 0 when the printer cannot be opened or a call
    ''' throws.
    ''' </summary>
    Private Function ShowPrinterProperties(ByVal DeviceName As String, ByVal ParentHWnd As Long) As Long
        Dim RetVal As Long
        Dim hPrinter As Integer
        Dim Defaults As PRINTER_DEFAULTS

        'Proprietà stampante
        '-----------------------------------------------------------------------------

        Try
            ' Combines the standard required rights (&HF0000) with printer administer (&H4) and
            ' printer use (&H8) access, so the properties dialog can change the printer's
            ' settings.
            Defaults.pDesiredAccess = &HF0000 Or &H4 Or &H8
            '-----------------------------------------------------------------------------
            'apro la configurazione della stampante
            If OpenPrinter(DeviceName, hPrinter, Defaults) <> 0 Then
                RetVal = PrinterProperties(ParentHWnd, hPrinter)
                ' The handle is closed only on the branch where OpenPrinter succeeded.
                ClosePrinter(hPrinter)
            End If

        Catch ex As Exception
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Inizializzazione lista files
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initListToPrint(ByVal cLview As ListView)
        ' Creates a single column, 10 pixels narrower than the list view.
        cLview.Columns.Clear()
        cLview.Columns.Add(My.Resources.SN_PATH)
        cLview.Columns(0).Width = cLview.Width - 10

    End Sub

    ''' <summary>
    ''' Inizializzazione lista files da stampare
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initListPrinted(ByVal cLview As ListView)
        cLview.Columns.Clear()
        cLview.Columns.Add(My.Resources.SN_PATH)
        cLview.Columns.Add(My.Resources.SN_SHEET)
        cLview.Columns.Add(My.Resources.SN_STATUS)
        ' Width / 10 is a Double, and the result minus 10 is rounded into a Long. For a 500-pixel
        ' list, 50 - 10 = 40, which gives columns of 240, 160 and 80: 12 units in all.
        Dim lWRestCol As Long = (cLview.Width / 10 - 10)
        cLview.Columns(0).Width = lWRestCol * 6
        cLview.Columns(1).Width = lWRestCol * 4
        cLview.Columns(2).Width = lWRestCol * 2
    End Sub

    ''' <summary>
    ''' Popolamento Lista files da stampare
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub populateLViewFilesToPrint()
        ' The list is rebuilt from scratch on each call. Lines starting with '#' are skipped; the
        ' rest are trimmed and kept only if the file exists and ends in .icd, .dxf or .dwg. Other
        ' extensions are dropped without notice.
        LvFilesToPrint.Items.Clear()
        Dim strFldTemp As String = Environ("TEMP")
        Dim strPrintList As String = strFldTemp & "\PrintList.log"
        If File.Exists(strPrintList) Then
            Try
                'Lettura file da stampare
                '-----------------------------------------------------------------------------
                Dim sR As StreamReader = New StreamReader(strPrintList, Encoding.Default)
                Dim strData As String
                Do
                    strData = sR.ReadLine
                    ' ReadLine returns Nothing at end of file. Exit Do handles that case, so the
                    ' Loop While condition is a second guard.
                    If strData Is Nothing Then
                        Exit Do
                    Else
                        If Not strData.StartsWith("#") Then
                            Dim strFileToPrint As String = strData.Trim
                            If File.Exists(strFileToPrint) Then
                                'agginta immagine type
                                If strFileToPrint.ToLower.EndsWith(".icd") Then
                                    ' Each item uses the path as both key and text; btnPrint_Click
                                    ' reads the paths back from Item.Text.
                                    Dim objListViewFiles As ListViewItem = LvFilesToPrint.Items.Add(strFileToPrint, strFileToPrint, 0)
                                ElseIf strFileToPrint.ToLower.EndsWith(".dxf") Then
                                    Dim objListViewFiles As ListViewItem = LvFilesToPrint.Items.Add(strFileToPrint, strFileToPrint, 1)
                                ElseIf strFileToPrint.ToLower.EndsWith(".dwg") Then
                                    Dim objListViewFiles As ListViewItem = LvFilesToPrint.Items.Add(strFileToPrint, strFileToPrint, 2)
                                End If
                            End If
                        End If
                    End If
                Loop While Not strData Is Nothing
                sR.Close()
            Catch ex As Exception
                ' Any read error is shown to the user with the full exception text, and the list
                ' keeps the items added before it.
                MessageBox.Show(ex.ToString, "IPROPrint - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub


#End Region

#Region "Funzione di utiliti varie"

    ''' <summary>
    ''' GetAppFolder - Ottiene il path di installazione dell'applicazione
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAppFolder() As String

        ' Walks the current-user Software key one level at a time. A missing level leaves retVal
        ' as Nothing, which VB compares equal to an empty string, so the default folder is
        ' returned.
        Dim tRegistry As Microsoft.Win32.RegistryKey
        Dim retVal As String

        tRegistry = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        retVal = Nothing

        If Not tRegistry Is Nothing Then
            tRegistry = tRegistry.OpenSubKey("Prirevo")
            If Not tRegistry Is Nothing Then
                tRegistry = tRegistry.OpenSubKey("IronPROXT")
                If Not tRegistry Is Nothing Then
                    retVal = tRegistry.GetValue("ApplDir")
                End If
            End If
        End If

        'se non trovo la chiave restituisco il percorso base (di default)
        If retVal = "" Then retVal = "C:\IronPROXT\"

        Return retVal
    End Function
    'GetTemplateFolder - Ottiene il path predefinito dei template

    Public Function GetTemplateFolder() As String

        ' Reads TemplateDir from the application key and expands only the %APPDATA% token. For
        ' example, '%APPDATA%\Templates' becomes the roaming application-data folder followed by
        ' '\Templates'. A missing key returns an empty string. A missing value makes Contains
        ' throw on Nothing, and the Catch also returns an empty string.
        Dim tRegistry As Microsoft.Win32.RegistryKey
        Dim strDirTmp As String
        Dim retVal As String = ""

        Try
            tRegistry = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")


            If Not tRegistry Is Nothing Then
                retVal = tRegistry.GetValue("TemplateDir")

                If retVal.Contains("%APPDATA%") Then
                    strDirTmp = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                    retVal = retVal.Replace("%APPDATA%", strDirTmp)
                End If
            End If
        Catch ex As Exception
            Return ""
        End Try
        Return retVal
    End Function


    ''' <summary>
    ''' Writes DontStartUpAddIn as a DWORD under the application key, creating that key path under
    ''' Software when it is absent. PrintICDFIles() sets it to 1 before any session starts and back
    ''' to 0 after the last one, and FormClosed writes 0 again.
    ''' </summary>
    Public Sub SetOkToStopIPROAddin(ByVal iValue As Integer)
        Dim tRegistry As Microsoft.Win32.RegistryKey

        tRegistry = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

        If tRegistry IsNot Nothing Then
            tRegistry.SetValue("DontStartUpAddIn", iValue)
        Else
            tRegistry = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
            tRegistry = tRegistry.CreateSubKey("Prirevo\IronPROXT")
            tRegistry.SetValue("DontStartUpAddIn", iValue)
        End If
        ' On disk at once, as Windows does, for the IronCAD started next (Mono would write it later).
        tRegistry.Flush()

    End Sub

#End Region

#Region "Metodi x la stampa: PrintICDFIles PrintICDFIlesAsBatch PrintDWGFiles"
    ''' <summary>
    ''' Worker-thread variant for .icd drawings. It opens each path through m_objICApp.ModelBooks,
    ''' prints every sheet with the captured settings and can export each sheet to PDF. Progress
    ''' messages take the form 'path;sheet;status', and iConta numbers them. Cancellation is polled
    ''' before each file and again after it opens.
    ''' </summary>
    Private Function PrintICDFIles(ByVal worker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs) As Integer
        'Metodo di stampa files ICD
        '--------------------------------------------------------------

        If worker.CancellationPending Then
            e.Cancel = True
            GoTo clean_exit
        End If

        ' Taken from the opened book. When it is Nothing, the zero-width setting below is skipped.
        Dim objICApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Dim iConta As Integer = 1

        For X As Integer = 0 To m_strFiles.Length - 1
            If worker.CancellationPending Then
                e.Cancel = True
                GoTo clean_exit
            End If

            Dim objModelBook As Object = Nothing
            Dim strICDFile As String = m_strFiles(X)

            Dim strData As String
            If strICDFile <> "" Then
                Try
                    ' Errors while opening are swallowed. A book that stays Nothing is reported as
                    ' 'Error Opening' with a blank sheet field, and the file is skipped.
                    objModelBook = m_objICApp.ModelBooks.Add(strICDFile, False)
                    objICApp = objModelBook.application.ZIronCADApp
                Catch ex As Exception
                End Try

                If objModelBook Is Nothing Then
                    strData = strICDFile & ";" & " " & ";Error Opening"
                    worker.ReportProgress(iConta, strData)
                    iConta += 1
                    GoTo NextModel
                End If

                If worker.CancellationPending Then
                    e.Cancel = True
                    GoTo clean_exit
                End If

                'ottiene elenco fogli del modello attivo
                Dim objSheet As Object
                ' Sheets are addressed from 1 to Count.
                For nS As Integer = 1 To objModelBook.Sheets.Count
                    objSheet = objModelBook.Sheets(nS)
                    If Not objSheet Is Nothing Then
                        Dim strNSheet As String = objModelBook.Sheets(nS).Name

                        If Not objICApp Is Nothing Then
                            'imposto il flag usa linee 0w
                            Dim ObjIZDrawingDoc As interop.ICApiIronCAD.IZDrawingDoc = objICApp.ActiveDoc
                            ' The flag is applied to the active sheet of the active document,
                            ' which is read from the application rather than from objSheet.
                            ObjIZDrawingDoc.ActiveSheet.ZeroWidthLines = m_bUseZeroWidhtLine
                        End If

                        'Stampa su stampante
                        '-----------------------------------------------------------------------------
                        Dim objPrintCtrl As Object = objSheet.PrinterControl
                        If Not objPrintCtrl Is Nothing Then
                            'Attende la fine della cretazione del pdf
                            Dim objWait As System.Diagnostics.Stopwatch

                            'imposto il file di output e setting per easyPDF della bullzip

                            Dim myPDFOutFile As String = ""
                            Dim myPDFSettingFile As String = ""
                            Try
                                Dim easyPDFsetting As Object
                                ' The PDF printer's settings COM object is created for each sheet.
                                ' If creating or writing it fails, the Catch leaves both file
                                ' names empty and printing still goes ahead.
                                easyPDFsetting = CreateObject("Bullzip.PDFPrinterSettings")
                                With easyPDFsetting
                                    myPDFSettingFile = .GetSettingsFileName(True)
                                    'devo mettere il numero di sheet nel nome file o si sovrascrive...
                                    myPDFOutFile = Replace(strICDFile, ".icd", "")
                                    myPDFOutFile = myPDFOutFile & "_"
                                    'concateno il numero del foglio..
                                    myPDFOutFile = myPDFOutFile & objModelBook.Sheets(nS).Name & ".pdf"
                                    .setvalue("output", myPDFOutFile)
                                    .setvalue("showsettings", "never")
                                    .setvalue("ShowPDF", "no")
                                    ' Writing the settings creates the file that the wait loop
                                    ' below polls.
                                    .WriteSettings(True)
                                End With

                                easyPDFsetting = Nothing
                            Catch ex As Exception
                            End Try


                            ' The printer control receives the combo index plus one.
                            objPrintCtrl.Printer = m_iPrinter + 1
                            objPrintCtrl.Copies = m_iCopies
                            objPrintCtrl.PrintMethod = m_iPrintMethod
                            objPrintCtrl.PrintMode = m_iPrintMode
                            objPrintCtrl.FittedPagePrint = m_bScaleToFitPage

                            objPrintCtrl.PrintDocument

                            ' Each printed sheet is reported as 'path;sheet;OK'.
                            strData = strICDFile & ";" & strNSheet & ";OK"
                            'accoda il thread passando il foglio appena stampato
                            worker.ReportProgress(iConta, strData)
                            iConta += 1
                            'Aspetto fine creazione PDF
                            objWait = New System.Diagnostics.Stopwatch
                            ' Waits while the settings file named by GetSettingsFileName still
                            ' exists. With an empty name, File.Exists returns False and no wait
                            ' happens.
                            While System.IO.File.Exists(myPDFSettingFile) = True
                                objWait.Start()
                                Do
                                Loop Until objWait.ElapsedMilliseconds > 200
                                objWait.Stop()
                            End While
                        End If

                        'esporto il file in PDF 
                        '-----------------------------------------------------------------------------
                        If m_bExportToPDF Then
                            Try
                                Dim strPath As String = System.IO.Path.GetDirectoryName(strICDFile)
                                Dim strIcdName As String = System.IO.Path.GetFileNameWithoutExtension(strICDFile)

                                ' Direct export builds the file name from the directory, the file
                                ' name without extension and the sheet name. Errors skip only the
                                ' 'Exported' report.
                                Dim objExportPDF As Object = objSheet.ExportDrawingControl
                                objExportPDF.CurveRepresentation = 1
                                objExportPDF.DPI = 80

                                objExportPDF.Export((strPath & "\" & strIcdName & "_" & objModelBook.Sheets(nS).Name & ".pdf"), 19)
                                'Exported
                                strData = strICDFile & ";" & strNSheet & ";Exported"
                                worker.ReportProgress(iConta, strData)
                                iConta += 1
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next
            End If
NextModel:
        Next


clean_exit:
    End Function

    ''' <summary>
    ''' Processes each DXF/DWG path synchronously. It constructs IPROPrintDWG with the path and the
    ''' selected printer name, appends the object's Status to the log and moves the bar to X + 1.
    ''' </summary>
    Private Sub PrintDWGFiles()

        For X As Integer = 0 To m_strFiles.Length - 1
            Dim objIProPrintDWG As New IPROPrintDWG(m_strFiles(X), ComboPrinters.SelectedItem)
            txtLog.AppendText(objIProPrintDWG.Status & vbCrLf)
            tsProgressBar.Value = X + 1
        Next X

    End Sub


    ''' <summary>
    ''' Batch variant used by the print button. It launches the selected CAD executable once per
    ''' batch of paths, waits for it to exit each time and copies each session's report into txtLog.
    ''' </summary>
    Private Function PrintICDFIles() As Integer
        'Metodo di stampa files ICD In BATCH sessione singola
        '--------------------------------------------------------------

        Dim iConta As Integer = 0

        If m_bStopPrint Then
            GoTo clean_exit
        End If


        'Creazione comando da inviare al lancio di ironCAD
        '-----------------------------------------------------------------------------------------------
        SetOkToStopIPROAddin(1)


        ' A saved combo index selects that version through getRequestedIronCADInstalled; with no
        ' saved choice (-1), the highest installed version is used. If neither yields both a name
        ' and an install folder, nothing is printed and DontStartUpAddIn stays 1 until the dialog
        ' closes.
        Dim strAppName As String
        Dim strPathExeFile As String

        strAppName = ""
        strPathExeFile = ""
        Dim IndexAppSelected As Integer = GetSelectedApplication()
        If IndexAppSelected < 0 Then
            getLatestIronCADInstalled(strAppName, strPathExeFile)
        Else
            getRequestedIronCADInstalled(IndexAppSelected, strAppName, strPathExeFile)
        End If

        If Not ((strAppName = "") Or (strPathExeFile = "")) Then
            'Definizione del processo
            '-----------------------------------------------------------------------------------------------
            strPathExeFile = Path.Combine(strPathExeFile, "Bin", "IronCAD.exe")


            ' One Process object is reused. Each Start with the same StartInfo launches a new
            ' hidden instance, which opens the blank drawing template from GetTemplateFolder.
            Dim objPRocess As New Process

            objPRocess.StartInfo.UseShellExecute = True
            objPRocess.StartInfo.LoadUserProfile = True
            objPRocess.StartInfo.CreateNoWindow = True
            objPRocess.StartInfo.FileName = strPathExeFile

            ' The template path is quoted so that spaces in it stay within one argument.
            objPRocess.StartInfo.Arguments = """" & GetTemplateFolder() & "\Drawing\Blank.ics"""

            objPRocess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden

            Dim objIPROBatch As New IPROBatchAddIn.IPROBatchMgr


            ' Each pass is one session: check for a stop, enable the add-in for the chosen
            ' version, write a command file with the next batch, run the executable to completion
            ' and copy the report. For example, 14 files at six per session give sessions of 6, 6
            ' and 2.
            While iConta < m_strFiles.Length

                'Controllo per fermare 
                If m_bStopPrint Then
                    ' On a stop, the remaining paths are never written and the add-in is disabled.
                    ' The method leaves without writing 0 to DontStartUpAddIn; FormClosed clears
                    ' it later.
                    If Not objPRocess.HasExited Then
                        objPRocess.Kill()
                    End If
                    'Disabilito l'addin IPROBatch post
                    objIPROBatch.DisableAddin(strAppName)
                    GoTo clean_exit
                End If

                ' Lets queued UI messages, including a cancel click, run before the next session
                ' starts.
                System.Windows.Forms.Application.DoEvents()

                'Abilito l'addin IPROBatch pre
                objIPROBatch.EnableAddin(strAppName)
                'ricostruisco il file di comandi un successivo...
                Dim objBatchW As StreamWriter = CreatePrintBatchCommand()
                ' iFilProc counts only the paths actually written, so the last batch can be
                ' shorter than the loop bound.
                Dim iFilProc As Integer = 0
                For nF As Integer = 0 To NUMFILES_FOR_EACH_SESSION
                    If iConta + nF < m_strFiles.Length Then
                        Dim strFile As String = m_strFiles(iConta + nF)
                        iFilProc += 1
                        objBatchW.WriteLine(strFile)
                    End If
                Next
                'gestione file
                iConta = iConta + iFilProc

                ' The command file is flushed and closed before Start, so the launched process
                ' finds it complete and not held open by this writer.
                objBatchW.Flush()
                objBatchW.Close()

                'ora so quanti file ho trovato e stampato...

                Try
                    objPRocess.Start()
                    ' Blocks the UI thread until the instance exits; the report is read only after
                    ' that.
                    objPRocess.WaitForExit()

                    System.Windows.Forms.Application.DoEvents()

                    ' GetBatchReport returns Nothing when IPROBatchReport.dat is absent. ReadLine
                    ' then throws, and the Catch writes the error to txtLog and updates the
                    ' progress for this session.
                    Dim objBR As StreamReader = GetBatchReport()
                    Dim s As String
                    Do
                        s = objBR.ReadLine
                        If s Is Nothing Then Exit Do Else txtLog.AppendText(s & vbCrLf)
                    Loop Until s Is Nothing
                    objBR.Close()

                    ' Progress is set to the number of paths handed to sessions so far, not to
                    ' confirmed prints.
                    tsProgressBar.Value = iConta

                    Me.Refresh()
                    Me.Update()

                Catch ex As Exception
                    txtLog.AppendText(ex.Message & vbCrLf)
                    tsProgressBar.Value = iConta
                End Try
            End While

            'Disalilità il collegamento della stampante al batch
            '----------------------------------------------------------------------
            SetOkToStopIPROAddin(0)
            'Disabilito l'addin IPROBatch post
            objIPROBatch.DisableAddin(strAppName)
            objIPROBatch = Nothing
        End If
clean_exit:
        Exit Function

    End Function


    ''' <summary>
    ''' GetLastIronCAD - Ottiene l'ultima versione di IronCAD installata
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getLatestIronCADInstalled(ByRef strAppName As String, ByRef strPathExeFile As String) As Boolean
        ' Scans the version subkeys under the machine key and keeps the highest number parsed from
        ' their names. Names with the Compose prefix are skipped, but Draft names are not, unlike
        ' in getIronCADInstalled and getRequestedIronCADInstalled.
        Dim retBool As Boolean = False
        Dim lastVersion As Integer = 0
        Dim Keys() As String = Nothing
        Dim objRegistry As Microsoft.Win32.RegistryKey


        'ottendo la lista delle versioni
        Try
            objRegistry = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            Keys = objRegistry.GetSubKeyNames

            'Analisi
            '----------------------------------------------------------------
            Dim latestIndex As Integer = -1

            For X As Integer = 0 To Keys.Length - 1
                If Keys(X).ToUpper.StartsWith("IRONCAD") And Not Keys(X).ToUpper.StartsWith("IRONCAD COMPOSE") Then
                    ' For example, 'IRONCAD 18.0' becomes ' 18.0', Val gives 18.0 and CInt gives
                    ' 18. A name with no leading number parses to 0 and never beats the starting
                    ' 0.
                    Dim vers As String = Keys(X).ToUpper.Replace("IRONCAD", "")
                    Dim ver As Integer = CInt(Val(vers))
                    ' The outputs are overwritten only when the newer version's executable exists.
                    ' If keys 17 then 18 are met and only 17 has its executable, the result stays
                    ' 17 with True returned.
                    If ver > lastVersion Then
                        lastVersion = ver
                        latestIndex = X
                        Try

                            If latestIndex >= 0 Then
                                Dim ApplKey As String = Keys(latestIndex)
                                Dim objCurrVersion As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\IronCAD\\" & ApplKey & "\\Directories")
                                If objCurrVersion IsNot Nothing Then
                                    Dim strPathExeFileAbs As String
                                    ' Bin and the executable name are appended to Install with no
                                    ' separator added. strPathExeFile receives the bare Install
                                    ' value, which the caller combines with Bin itself.
                                    strPathExeFileAbs = objCurrVersion.GetValue("Install") & "Bin\IronCAD.exe"
                                    If My.Computer.FileSystem.FileExists(strPathExeFileAbs) Then
                                        strAppName = ApplKey
                                        strPathExeFile = objCurrVersion.GetValue("Install")
                                        retBool = True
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

        Return retBool
    End Function


    ''' <summary>
    ''' Opens the report that a session left in the temp folder, using the system default ANSI
    ''' encoding; the file is not deleted here.
    ''' </summary>
    Private Function GetBatchReport() As StreamReader
        Dim objStreamBatchReport As StreamReader = Nothing
        'C:\Documents and Settings\Administrator\Local Settings\Temp
        Dim strPathBatchReportFilePath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchReport.dat"
        If My.Computer.FileSystem.FileExists(strPathBatchReportFilePath) Then
            objStreamBatchReport = New StreamReader(strPathBatchReportFilePath, Encoding.Default)
        End If
        Return objStreamBatchReport
    End Function


    ''' <summary>
    ''' Overwrites the command file, writing 'PRINT' and then eight setting lines in a fixed order:
    ''' printer index, printer name, mode, method, copies, then fit-to-page, PDF export and
    ''' zero-width as True/False. The caller appends one path per line and must close the returned
    ''' writer.
    ''' </summary>
    Private Function CreatePrintBatchCommand() As StreamWriter
        Dim objStreamBatchC As StreamWriter = Nothing

        Dim strPathBatchCommandFilePath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchCommand.dat"
        objStreamBatchC = New StreamWriter(strPathBatchCommandFilePath, False, Encoding.Default)
        objStreamBatchC.WriteLine("PRINT")
        objStreamBatchC.WriteLine(m_iPrinter)
        objStreamBatchC.WriteLine(m_PrinterName)
        objStreamBatchC.WriteLine(m_iPrintMode)
        objStreamBatchC.WriteLine(m_iPrintMethod)
        objStreamBatchC.WriteLine(m_iCopies)
        objStreamBatchC.WriteLine(m_bScaleToFitPage)
        objStreamBatchC.WriteLine(m_bExportToPDF)
        objStreamBatchC.WriteLine(m_bUseZeroWidhtLine)

        Return objStreamBatchC
    End Function

    ''' <summary>
    ''' Sends the command file to the Recycle Bin, showing only error dialogs; any exception is
    ''' ignored.
    ''' </summary>
    Private Sub DeletePrintBatchCMDFile()
        Try
            'C:\Documents and Settings\Administrator\Local Settings\Temp
            Dim strPathBatchCommandFilePath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchCommand.dat"
            If My.Computer.FileSystem.FileExists(strPathBatchCommandFilePath) Then
                My.Computer.FileSystem.DeleteFile(strPathBatchCommandFilePath, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Funzionalita del datagrid"
    ''' <summary>
    ''' Deletes the list file so the queue is empty on the next load. The view is cleared only when
    ''' the file existed.
    ''' </summary>
    Private Sub btnClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearList.Click
        Try
            'Cancello il log general dei file che compongono la lita di stampa
            Dim strFldTemp As String = Environ("TEMP")
            Dim strPrintList As String = strFldTemp & "\PrintList.log"
            If File.Exists(strPrintList) Then
                LvFilesToPrint.Items.Clear()
                File.Delete(strPrintList)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' setta la lingua attiva...
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setActiveLanguage()
        ' An empty or missing Language value leaves the UI culture unchanged. An invalid culture
        ' name throws and is caught, with the same result.
        Dim tRegistry As Microsoft.Win32.RegistryKey
        Dim culture As String = ""

        Try
            tRegistry = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If Not tRegistry Is Nothing Then
                culture = tRegistry.GetValue("Language")
            End If
            If culture <> "" Then System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(culture)

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' popola il combo delle applicazioni installate
    ''' </summary>
    ''' <remarks>in corso: si cerca solo la chiave root delle versioni</remarks>
    Private Sub populateComboApplication()
        ' Entries are added in the order returned by getIronCADInstalled, and that position is the
        ' index later passed to getRequestedIronCADInstalled, so both must filter and order names
        ' the same way. Known version names get a label with the release year; any other name is
        ' shown as stored.
        Dim sRet() As String = getIronCADInstalled()
        Dim sVis As String
        If sRet IsNot Nothing Then
            For i As Integer = 0 To sRet.Length - 1
                sVis = sRet(i)
                If sRet(i) = "IRONCAD 12.0" Then
                    sVis = "IRONCAD 2009 (v12.0)"
                ElseIf sRet(i) = "IRONCAD 13.0" Then
                    sVis = "IRONCAD 2011 (v13.0)"
                ElseIf sRet(i) = "IRONCAD 14.0" Then
                    sVis = "IRONCAD 2012 (v14.0)"
                ElseIf sRet(i) = "IRONCAD 15.0" Then
                    sVis = "IRONCAD 2013 (v15.0)"
                ElseIf sRet(i) = "IRONCAD 16.0" Then
                    sVis = "IRONCAD 2014 (v16.0)"
                ElseIf sRet(i) = "IRONCAD 17.0" Then
                    sVis = "IRONCAD 2015 (v17.0)"
                ElseIf sRet(i) = "IRONCAD 18.0" Then
                    sVis = "IRONCAD 2016 (v18.0)"
                ElseIf sRet(i) = "IRONCAD 19.0" Then
                    sVis = "IRONCAD 2017 (v19.0)"
                End If
                ComboApplications.Items.Add(sVis)
            Next
        End If

    End Sub
    ''' <summary>
    ''' cerca le versioni installate dell'applicazione di disegno
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>al momento restituisce un elenco lista di tutte le IC installata...</remarks>
    Private Function getIronCADInstalled() As String()
        ' Returns Nothing when the key is missing or no name matches, which leaves the combo
        ' empty. Each match grows the array by one with ReDim Preserve.
        Dim sRet() As String = Nothing
        Dim sKeys() As String = Nothing
        Dim iL As Integer

        Try
            Dim tRegistry As Microsoft.Win32.RegistryKey
            tRegistry = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            sKeys = tRegistry.GetSubKeyNames

            iL = 0
            For i As Integer = 0 To sKeys.Length - 1
                If sKeys(i).ToUpper.StartsWith("IRONCAD") And Not sKeys(i).ToUpper.StartsWith("IRONCAD COMPOSE") And Not sKeys(i).ToUpper.StartsWith("IRONCAD DRAFT") Then
                    ReDim Preserve sRet(iL)
                    sRet(iL) = sKeys(i)
                    iL += 1
                End If
            Next
        Catch ex As Exception
        End Try
        Return sRet
    End Function
    ''' <summary>
    ''' restituisce la ultima applicazione selzionata...
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectedApplication() As Integer
        Dim iRet As Integer = -1
        ' Reads the saved combo index from the per-user VB settings store, or -1 when nothing has
        ' been saved.
        iRet = Val(GetSetting("IronPROXT", "ProductToRun", "SelectedVersion", -1))
        Return iRet
    End Function
    ''' <summary>
    ''' salva la ultima applicazione selzionata...
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSelectedApplication(ByVal iIndex As Integer)
        ' Stores -1 as well when the combo has no selection.
        SaveSetting("IronPROXT", "ProductToRun", "SelectedVersion", iIndex)
    End Sub

    Private Sub ComboApplications_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboApplications.SelectedIndexChanged
        ' Fires on every selection change, including the one made in Load, so the saved index
        ' follows the combo.
        SetSelectedApplication(ComboApplications.SelectedIndex)
    End Sub

    ''' <summary>
    ''' donato un indice della IC da usare trova l'applicaizone che risponde alla chiave passata
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getRequestedIronCADInstalled(ByVal iIndex As Integer, ByRef strAppName As String, ByRef strPathExeFile As String) As Boolean
        ' Counts only the names that pass the same filter as getIronCADInstalled, so iL matches
        ' the combo position. At that position, it returns the stored Install folder when the
        ' executable exists under its Bin folder. An index past the list, or a missing executable,
        ' returns False and leaves the outputs unchanged.
        Dim bRet As Boolean = False
        Dim sKeys() As String = Nothing
        Dim iL As Integer

        Dim objRegistry As Microsoft.Win32.RegistryKey
        Try
            objRegistry = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            sKeys = objRegistry.GetSubKeyNames
            iL = 0

            For i As Integer = 0 To sKeys.Length - 1
                If sKeys(i).ToUpper.StartsWith("IRONCAD") And Not sKeys(i).ToUpper.StartsWith("IRONCAD COMPOSE") And Not sKeys(i).ToUpper.StartsWith("IRONCAD DRAFT") Then
                    If iL = iIndex Then
                        Try
                            'if sKeys ho il nome dell'applicazione utilizzabile
                            Dim ApplKey As String = sKeys(i)
                            Dim objCurrVersion As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\IronCAD\\" & ApplKey & "\\Directories")
                            If objCurrVersion IsNot Nothing Then
                                Dim strPathExeFileAbs As String
                                strPathExeFileAbs = objCurrVersion.GetValue("Install")
                                ' A separator is inserted before Bin here, whereas
                                ' getLatestIronCADInstalled appends Bin to Install directly.
                                If My.Computer.FileSystem.FileExists(strPathExeFileAbs & "\Bin\IronCAD.exe") Then
                                    strAppName = ApplKey
                                    strPathExeFile = strPathExeFileAbs
                                    bRet = True
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    iL += 1
                End If
            Next

        Catch ex As Exception
        End Try
        Return bRet
    End Function


#End Region

End Class
