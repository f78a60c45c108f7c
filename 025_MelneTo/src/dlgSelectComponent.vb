Imports System.Windows.Forms
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Imports System.Runtime.InteropServices
Imports ICAOCommon
Imports IronCADCOMInterop

Public Class dlgSelectComponent

#Region "Class Constructor"

    Public Sub New()

        MyBase.New()

        ' This runs before InitializeComponent, which applies the localized resources to every
        ' control. In the other order the controls would be built before setActiveLanguage runs.
        setActiveLanguage()

        InitializeComponent()

    End Sub

#End Region

#Region "Class Variables"
    Private m_bOnEdit As Boolean
    Private m_bOnInit As Boolean
    Private m_bPreviewVisible As Boolean
    Private m_strErrors As String

    Private m_cLibActions As MelneToActions

    Private m_fontBold As System.Drawing.Font

    Private Const WM_KEYDOWN As Integer = 256
    Private Const WM_KEYUP As Integer = 257

    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

#End Region

#Region "Class Properties"

    ''' <summary>
    ''' Must be set before the form is shown, because Load uses it without a null check.
    ''' </summary>
    Public WriteOnly Property IPROActions() As MelneToActions
        Set(ByVal value As MelneToActions)
            m_cLibActions = value
        End Set
    End Property

    Public Property OnEdit() As Boolean
        Get
            OnEdit = m_bOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    Public WriteOnly Property Errors() As String
        Set(ByVal value As String)
            m_strErrors = value
        End Set
    End Property

#End Region

    Private Sub dlgSelectComponent_Load(ByVal sender As System.Object,
                                        ByVal e As System.EventArgs) Handles MyBase.Load

        ' The window position and height are restored first and then clamped to the area of all
        ' screens together, so a position on a second monitor to the right of the primary one
        ' stays there.
        Me.Top = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "Left", CStr(Me.Left)))
        Me.Height = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "Height", CStr(Me.Height)))

        ' Any stored value other than 0 means checked, and the default "1" leaves the option on
        ' the first time.
        ToggleTriBall.Checked = Not (Val(GetSetting("IronPROXT-MelneTo", "Dialog", "TriBall", "1")) = 0)

        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            ' A Left past the right edge is moved to half the screen width, for example 960 on a
            ' 1920-pixel screen.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If

        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        If (Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X) Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If

        If (Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y) Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        'Blocco l'aggiornamento della dialog su tutti gli eventi che vengono eseguiti durante il caricamento
        'data la presenza dei parametri: il campo grigliapramatri viene aggiornato solo se serve effettivamente farlo
        m_bOnInit = True

        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
        ' The four items must stay in this order: 0 automatic, 1 both custom, 2 description only,
        ' 3 part number only. ComboPNMode_SelectedIndexChanged and UpdateComponent test these
        ' indices.
        ComboPNMode.SelectedIndex = 0

        'Inizializzo la griglia dei parametri
        initGridParams()

        'Visibilità preview
        m_bPreviewVisible = GetSetting("IronPROXT-MelneTo", "ShowPreview", "State", 1)

        'mm
        ComboRound.SelectedIndex = GetSetting("IronPROXT-MelneTo", "Length", "Decimals", 0)

        'Blocco l'aggiornamento della dialog da parte del metodo evento che viene eseguito in modo
        'automatico quando imposto il valore {true}
        TogglePreview.Checked = m_bPreviewVisible

        'Carico le normative attualmente presenti nella cartella library
        'ed inizializzo la combo Normative -> LibraryData ( Type , Key , Subkey1 , Subkey2 )
        'ed inizializzo anche il campo percorso completo del file .pic
        If Not (populateComboNorme()) Then

            btnApply.Enabled = False
            btnOK.Enabled = False

        Else

            '----------------------------------
            '1.OnEdit: un componente di MelneTo è gia inserito:
            '  Recupero dalla scena del componente caricato tutti i dati:
            '  Per caricare la Normativa utilizzata faccio una ricerca
            '  nella combo e  imposto l'indice della combo voluto
            '
            '2.OnNew : Non è gia caricato in scena alcun componente di MelneTo:
            '-----------------------------------------------------------------------
            ' ----> 2.1: Stato della combo BOM memorizzata durante l'uso precedente
            ' ----> 2.2: Stato della opzione preview memorizzata durante l'uso precedente
            ' ----> 2.3: Precaricamento come scelta preferenziale la stessa normativa attiva scelta precedentemente

            If Not m_bOnEdit Then

                '-----------------------------------------------------------------------
                '2.OnNew : Non è gia caricato in scena alcun componente di MelneTo
                '-----------------------------------------------------------------------
                Dim strElementNormativeName As String = ""


                ' In new mode an empty NormativeDir means no library component is in the scene, so
                ' the last norm saved in the registry is tried instead.
                If m_cLibActions.NormativeDir = "" Then

                    ' A) nessun componente di melneto è in scena:
                    ' --> L'utente carica una nuova normativa da utilizzare per un confronto
                    ' --> Recupero dal registro

                    strElementNormativeName = GetSetting("IronPROXT-MelneTo", "Norma", "Name", "")

                Else

                    ' B) Un componente di melneto è in scena:
                    ' --> Normativa utilizzata dallo shape (IPROPROXTNormative)
                    strElementNormativeName = m_cLibActions.NormativeDir
                End If


                If strElementNormativeName <> "" Then

                    ' Trovo la combo normativa che corrisponde a quella dell'elemento
                    Dim nIndex As Object = ComboNorma.FindStringExact(strElementNormativeName)
                    ' FindStringExact ignores case and returns -1 when no item matches, and then
                    ' the first norm is used.
                    If nIndex >= 0 Then
                        ' Imposto la combo normative con la nomativa dell'elemento
                        ComboNorma.SelectedIndex = nIndex
                    Else
                        ComboNorma.SelectedIndex = 0
                    End If
                Else ' Nessuna normativa configurata nella prima pagina delle impostazioni

                    ComboNorma.SelectedIndex = 0

                End If

                'Per il nuovo inserimento memorizzo anche l'ultima normativa utilizzata in modo da aprirla come predefinita per 
                'lo stesso motivo sopra descritto
                m_cLibActions.NormativeDir = ComboNorma.SelectedItem

                '2.1 Apertura automatica boM
                ToggleAuthored.Checked = GetSetting("IronPROXT-MelneTo", "AuthoredState", "State", "1")

            Else

                '-----------------------
                '1.OnEdit : Un componente di MelneTo è in scena
                '----------------------
                '2.1 Normativa utilizzata dallo shape:
                Dim strElementNormativeName = m_cLibActions.NormativeDir
                If strElementNormativeName <> "" Then

                    ' Trovo la combo normativa che corrisponde a quella dell'elemento
                    Dim nIndex As Object = ComboNorma.FindStringExact(strElementNormativeName)
                    If nIndex >= 0 Then
                        ' Imposto la combo normative con la nomativa dell'elemento
                        ComboNorma.SelectedIndex = nIndex
                    Else
                        'Visualizzo un messaggio all'utente
                        System.Windows.Forms.MessageBox.Show("Normative Folder: " & strElementNormativeName & " not found!" & vbCrLf & "It will be used Normative : " & ComboNorma.Items(0), "MelneTo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ComboNorma.SelectedIndex = 0
                    End If
                Else 'Nessuna normativa configurata nella prima pagina delle impostazioni

                    ComboNorma.SelectedIndex = 0

                End If

                '2.2 Controllo stato della opzione Boom
                'Lo stato è memorizzato in una variabile della classe l'inizializzazione viene
                'fatta con la funzione Init

                ToggleAuthored.Checked = m_cLibActions.AuthoredState

                '2.3 Modalità numerazione preimpostata e memorizzata
                ComboPartName.SelectedIndex = m_cLibActions.PartNameMode

            End If


            '-----------------------------------------------------------------------
            '1.OnEdit : Un componente di MelneTo è gia presente nella scena
            '2.OnNew  : Un componente di MelneTo non è presente nella scena
            '-----------------------------------------------------------------------


            '----------Parte 2-----------------
            ' 2.2: Stato della opzione preview memorizzata durante l'uso precedente

            'Restituisce il path completo del file dat relativo al componente selezionato attualmente presente nella scena
            Dim strFileDat As String = GetDataFile(m_cLibActions.Shape)

            '----------- Parte 1-----------------
            ' Memorizzo nella variabile la Combo della normativa 
            '  -il path completo del database relativo alla normatitiva corrente
            Dim strContentFileFound As String = ComboNorma.SelectedItem & "\" & strFileDat


            ' Lo visualizzo nello status bar come descrizione del componente (in modo che rimanga memorizzata anche
            ' se la dialog viene aperta in modalita OnNew dopo che era stata aperta in modalita OnEdit)
            StatusLabel.Text = strContentFileFound

            'Path completo comprensivo del file stesso
            ' A) Path di library
            Dim strLibraryFolder = GetLibraryFolder()

            ' B) Controllo se il path libray termina con "\"
            If (Not strLibraryFolder.EndsWith("\")) Then
                ' The trailing separator is added so the join below gives, for example, "Library\"
                ' + "Norm\part.dat".
                strLibraryFolder = strLibraryFolder + "\"
            End If

            'Riporto nel percorso libreria il contenuto dei dati (Normativa+file.dat)
            Dim strDatabaseFullPath As String = strLibraryFolder + strContentFileFound


            'Nel tooltip visualizzo il percorso completo del file di database attualmente utilizzato
            StatusLabel.ToolTipText = strDatabaseFullPath

            'Carico la combo tipo, Il numero deve essere > 0
            If populateComboNormative(strContentFileFound, ComboType) Then

                'Aggiorno il dialogo per visualizzare tutti i dati del componente attualmente selezionato
                UpdateDialogItems()

                ' Funzione per la prima popolazione della griglia
                PopulateGridParams()

                ' Aggiorna a video la griglia con i valori aggiornati degli elementi  
                updateDialogGridByShapeParameters()


            End If
            ' Codice di impostazione valori di default nella griglia presi 
            ' dalle impostazioni generali

            Dim cMat As MaterialData
            ' Material items are MaterialData objects, not strings.
            cMat = ComboMaterial.SelectedItem

            If (cMat IsNot Nothing) Then

                m_cLibActions.Material = cMat.Name
                m_cLibActions.Density = (cMat.Density)

            End If

            'Inizializzo la griglia dei dati custom
            initGridCustom()

            'Popolo la griglia dati custom
            PopulateGridCustom()

            '3.OnNew  :Non è stato aperto alcun componente
            If Not m_bOnEdit And m_cLibActions.HitShape Is Nothing Then

                '----------------
                '3.OnNew  :Non è stato aperto alcun componente da un Modeler ed aperto automaticamente e selezionato in assembly e 
                'quindi bisogna fare l'update della dialog manualmete
                '-----------------------
                m_bOnInit = False
                ' The registry section is named after the data file, so each component data file
                ' keeps its own type, key, subkey and material indices.
                getSettings(strFileDat)

                UpdateComponent()
            End If

            '4.OnNew  :Non è stato aperto alcun componente da un Modeler ed aperto automaticamente e selezionato in assembly e 
            ' quindi bisogna fare l'update della dialog manualmete
            If Not m_bOnEdit And m_cLibActions.HitShape IsNot Nothing Then

                ' The attach button only appears for a new component opened over a picked shape.
                ' It hides itself after one use.
                btnSetParamsAndAttachment.Visible = True
                ToggleUseAssembly.Visible = True

            End If


        End If


        'Impostazione griglia dati
        TogglePreview_CheckedChanged(Nothing, Nothing)

        ' Cleared only after every combo has been set. TogglePreview was set above before the
        ' control existed, and its handler returned at once, so the explicit call just before this
        ' line is what sizes the grid to match the preview state.
        m_bOnInit = False


        GridData.Focus()

    End Sub

    Private Sub dlgSelectComponent_FormClosed(sender As System.Object,
                                              e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Dim pageIZS As Object = Nothing

        If Not (m_cLibActions Is Nothing) Then


            Try
                ' The page is read before the shape can be deleted below, because afterwards it
                ' can no longer be reached through the shape. Each later step has its own Try, so
                ' focus still returns to the CAD window if the delete fails.
                pageIZS = m_cLibActions.Shape.page
            Catch ex As Exception

            End Try

            'At forced form closing (by mean of alt+F4) the selection_change event doesn't allow the
            'dialog to update its data. So I manually force the dialog update
            If Not m_bOnEdit Then

                'Solo in fase di creazione cancella il componente che sviene caricato in fase temporanea,
                'qundo premo cancella oppure chiudo con Xso quando viene effettuato un cambio di valore
                'solo in campi formulas la cancellazione non deve avvenire.
                Try

                    Dim scutils As New SceneUtils()
                    ' Only a component never applied is deleted here: Apply and OK set m_bOnEdit
                    ' to True, so after either of them closing the dialog keeps the shape in the
                    ' scene. Cancel, the close box and Alt+F4 all reach this branch while nothing
                    ' has been applied.
                    scutils.DeleteShape(m_cLibActions.Shape)
                    scutils = Nothing

                    ' Metto a zero la selection
                    ResetInteractor(pageIZS)

                Catch ex As Exception

                End Try

            End If

            Try

                Dim hWND As Integer = pageIZS.application.HWND

                Call apiSetFocus(hWND)
                ' With the TriBall option off, the selection is cleared after focus returns to the
                ' CAD window.
                If Not (ToggleTriBall.Checked) Then

                    ' Metto a zero la selection
                    ResetInteractor(pageIZS)

                End If

            Catch ex As Exception

            End Try

        End If

    End Sub

    Private Sub dlgSelectComponent_Disposed(ByVal sender As Object,
                                            ByVal e As System.EventArgs) Handles MyBase.Disposed

        If m_fontBold IsNot Nothing Then
            m_fontBold.Dispose()
            m_fontBold = Nothing
        End If

    End Sub

    Private Sub dlgSelectComponent_Activated(ByVal sender As System.Object,
                                             ByVal e As System.EventArgs) Handles MyBase.Activated

        If Not (m_cLibActions Is Nothing) Then
            Try
                Dim pageIZS As Object = Nothing

                pageIZS = m_cLibActions.Shape.page

                ' The selection is compared with the dialog's shape on every activation and
                ' reselected when another item, or nothing, is selected. The index passed to Item
                ' starts at 1.
                If pageIZS.SelectedItems(CType(1, EyeSelectedItemsTypes)).Count > 0 Then

                    Dim HitShape As Object = pageIZS.SelectedItems(CType(1, EyeSelectedItemsTypes)).Item(1)

                    If HitShape IsNot m_cLibActions.Shape Then

                        Call SelectShapeInScene(m_cLibActions.Shape)

                    End If
                Else

                    Call SelectShapeInScene(m_cLibActions.Shape)

                End If

            Catch ex As Exception

            End Try

        End If

    End Sub


#Region "Dlg Configuration"

    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged

        SaveSetting("IronPROXT-MelneTo", "Dialog", "TriBall", Val(ToggleTriBall.Checked))

    End Sub

    'Cerca e ritorna l'indice per la combo Cbocombo del valore Dvalue
    'Il valore da cercare può essere espresso al massimo con 5 cifre decimali
    Private Function SynchCombo(ByVal cCombo As ComboBox, ByVal dValue As Double) As Integer

        For I = 0 To cCombo.Items.Count - 1

            ' Both sides are rounded to 5 decimals before comparing, so a value converted between
            ' units still matches its list entry. For example, 1.1000000001 matches "1.1".
            If Math.Round(Val(cCombo.Items.Item(I)), 5) = Math.Round(dValue, 5) Then

                Return (I)

            End If

        Next

        ' When nothing matches, the first item is returned, so callers select index 0.
        Return (0)
    End Function

    'Aggiorna il dialogo momorizzando nella griglia dei dati letti da database
    'le scelte effettuate in precedenza da utente durante le chiusure della dialog
    Private Sub UpdateDialogItems()

        ' Any failure in the restore below skips the rest of it. The unit label after the Try is
        ' still set.
        Try

            ' A stored type index past the end of the list falls back to the first type. For
            ' example, with 3 types (0 to 2) a stored 5 selects 0.
            If (ComboType.Items.Count - 1) >= m_cLibActions.IDType Then

                ComboType.SelectedIndex = (m_cLibActions.IDType)

            Else

                ComboType.SelectedIndex = 0

            End If


            ComboKey.SelectedItem = m_cLibActions.KeyCode

            'Caricamento Subkey1 ------------------------------
            '
            If Not (m_cLibActions.SubKeyCode1 = "") Then

                'Se un subkey è visibilie
                If ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList Then

                    'Controllo che la lista della subkey sia diversa da nulla
                    If (ComboSubKey1.Items.Count > 0) Then

                        ' The sub-key stored on the shape, in the table's unit as its combo wrote it
                        Dim dValue As Double = Val(m_cLibActions.SubKeyCode1.Replace(",", "."))

                        '----------- Recupero i dati dell'elemento
                        '2014-08-19 allineamento sottokey su tutti gli elementi
                        '----------

                        'Provo a cercare il valore in combo
                        Dim iIndex As Integer = SynchCombo(ComboSubKey1, dValue)

                        If (iIndex >= 0) Then

                            ComboSubKey1.SelectedIndex = iIndex

                        End If

                    End If

                Else

                    ComboSubKey1.Text = m_cLibActions.SubKeyCode1

                End If

            End If

            'Caricamento Subkey2 ------------------------------
            If Not (m_cLibActions.SubKeyCode2 = "") Then

                'Se un subkey è visibilie
                If ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList Then

                    'Controllo che la lista della subkey sia diversa da nulla
                    If (ComboSubKey2.Items.Count > 0) Then

                        ' The sub-key stored on the shape, in the table's unit as its combo wrote it
                        Dim dValue As Double = Val(m_cLibActions.SubKeyCode2.Replace(",", "."))

                        '----------- Recupero i dati dell'elemento
                        '2014-08-19 allineamento sottokey su tutti gli elementi
                        '----------

                        'Provo a cercare il valore in combo
                        Dim iIndex As Integer = SynchCombo(ComboSubKey2, dValue)

                        If (iIndex >= 0) Then

                            ComboSubKey2.SelectedIndex = iIndex

                        End If

                    End If

                Else

                    ComboSubKey2.Text = m_cLibActions.SubKeyCode2

                End If

            End If

            'Caricamento Subkey3 -------------------------------------
            If Not (m_cLibActions.SubKeyCode3 = "") Then

                'Se un subkey è visibilie
                If ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList Then

                    'Controllo che la lista della subkey sia diversa da nulla
                    If (ComboSubKey3.Items.Count > 0) Then

                        ' The sub-key stored on the shape, in the table's unit as its combo wrote it
                        Dim dValue As Double = Val(m_cLibActions.SubKeyCode3.Replace(",", "."))

                        '----------- Recupero i dati dell'elemento
                        '2014-08-19 allineamento sottokey su tutti gli elementi
                        '----------

                        'Provo a cercare il valore in combo
                        Dim iIndex As Integer = SynchCombo(ComboSubKey3, dValue)

                        If (iIndex >= 0) Then

                            ComboSubKey3.SelectedIndex = iIndex

                        End If

                    End If

                Else

                    ComboSubKey3.Text = m_cLibActions.SubKeyCode3

                End If

            End If

            txtPN.Text = m_cLibActions.PartNumber 'Per BOM
            txtDescr.Text = m_cLibActions.Description 'Per BOM
            ComboPNMode.SelectedIndex = m_cLibActions.PartNumberAuto 'Per BOM
            ToggleBOM.Checked = m_cLibActions.AddToBOM 'Per BOM
            ComboPartName.SelectedIndex = m_cLibActions.PartNameMode 'Modalità numerazione PN

            'Material ----------------
            If Not (m_cLibActions.Material = "") Then 'Per BOM

                If (ComboMaterial.Items.Count > 0) Then

                    Dim I As Integer
                    ' This match is an exact, case-sensitive comparison of ToString, unlike
                    ' FindStringExact elsewhere.
                    For I = 0 To ComboMaterial.Items.Count - 1

                        If (ComboMaterial.Items.Item(I).ToString = m_cLibActions.Material) Then

                            ComboMaterial.SelectedIndex = I

                            Exit For

                        End If

                    Next

                End If

            End If

        Catch ex As Exception
        End Try

        'Dimensional Unit
        If m_cLibActions.UnitOfMeasure = SceneUtils.ICUnit.IC_UNIT_MILLIMETERS Then
            lblUOM.Text = My.Resources.SN_UNITMM
        ElseIf m_cLibActions.UnitOfMeasure = SceneUtils.ICUnit.IC_UNIT_INCHES Then
            lblUOM.Text = My.Resources.SN_UNITICHES
        End If


    End Sub

#End Region

#Region "Dlg Button"
    Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As System.Object,
                                                ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged

        'Restituisce il path completo del file dat relativo al componente selezionato attualmente presente nella scena
        Dim strFileDat As String = GetDataFile(m_cLibActions.Shape)

        'Memorizzo nella variabile la Combo della normativa 
        '  -il path completo del database relativo alla normatitiva corrente
        Dim strContentFileFound = ComboNorma.SelectedItem & "\" & strFileDat


        ' Lo visualizzo nello status bar come descrizione del componente (in modo che rimanga memorizzata anche
        ' se la dialog viene aperta in modalita OnNew dopo che era stata aperta in modalita OnEdit)
        StatusLabel.Text = strContentFileFound

        'Path completo comprensivo del file stesso
        ' A) Path di library
        Dim strLibraryFolder = GetLibraryFolder()

        ' B) Controllo se il path libray termina con "\"
        If (Not strLibraryFolder.EndsWith("\")) Then
            strLibraryFolder = strLibraryFolder + "\"
        End If

        'Riporto nel percorso libreria il contenuto dei dati (Normativa+file.dat)
        Dim strDatabaseFullPath As String = strLibraryFolder + strContentFileFound


        ' Se il file esiste
        If (File.Exists(strDatabaseFullPath)) Then

            'Nel tooltip visualizzo il percorso completo del file di database attualmente utilizzato
            StatusLabel.ToolTipText = strDatabaseFullPath

            'Carico la combo tipo, Il numero deve essere > 0
            If populateComboNormative(strContentFileFound, ComboType) Then

                ComboType.SelectedIndex = 0

                ' These are re-enabled here because Load disables them when no norm folder was
                ' found.
                btnApply.Enabled = True
                btnOK.Enabled = True

            End If
        Else

            ' A missing data file falls back to the first norm. If that one is already selected,
            ' setting the same index raises no event, so this cannot loop.
            ComboNorma.SelectedIndex = 0

        End If


    End Sub


    Private Sub ComboType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboType.SelectedIndexChanged

        ' Memorizzo nella variabile la Combo della normativa e quella del tipo

        '   es: IPRO-Fastners-Standard-screw
        Dim library As LibraryData = ComboType.SelectedItem

        '  -il path completo del database relativo alla normatitiva corrente
        Dim strContentFileFound = ComboNorma.SelectedItem & "\" & library.FileParameters


        ' A) Path di library, 
        Dim strLibraryFolder = GetLibraryFolder()

        ' B) Controllo se il path libray termina con "\"
        If (Not strLibraryFolder.EndsWith("\")) Then
            strLibraryFolder = strLibraryFolder + "\"
        End If

        'Path completo  comprensivo del file stesso
        ' Riporto nel percorso libreria il contenuto dei dati (Normativa+file.dat)
        Dim strDatabaseFullPath As String = strLibraryFolder + strContentFileFound


        ' Lo visualizzo nello status bar come descrizione del componente (in modo che rimanga memorizzata anche
        ' se la dialog viene aperta in modalita OnNew dopo che era stata aperta in modalita OnEdit)
        StatusLabelDatFile.Text = strContentFileFound

        'Nel tooltip visualizzo il percorso completo del file di database attualmente utilizzato
        StatusLabelDatFile.ToolTipText = strDatabaseFullPath

        'Aggiorna il preview
        updatePicturePreview(strContentFileFound)


        ' The key is read before the grids are cleared so the same key can be selected again in
        ' the new type's data.
        Dim cValueKey As String = CStr(ComboKey.SelectedItem)

        'Ripulisco la griglia Parametri
        GridParams.Rows.Clear()
        ' One blank row is left because PopulateGridParams reuses existing rows before adding new
        ' ones.
        GridParams.Rows.Add(1)

        'Ripulisco la griglia data
        GridData.Rows.Clear()

        If (populateGridData(strContentFileFound, GridData, m_cLibActions.UnitOfMeasure)) Then


            'Material
            Dim cValueMat As String = ""

            'Se la combo materiale è stata popolata in precedenza
            If Not (ComboMaterial.SelectedItem Is Nothing) Then

                cValueMat = ComboMaterial.SelectedItem.ToString

            End If

            ' The material name chosen so far is kept across the reload of the material list. It
            ' is selected again by exact name if the new list contains it, and otherwise the first
            ' material is taken.
            Dim strMaterial As String = GetMaterialFolder()

            'Carica la combo dei materiali
            'Imposta come materiale della dialog il materiale configurato per l'elemnto e lo imposta nella dialog.
            populateComboMaterial(strMaterial + library.FileMaterial, ComboMaterial)

            If Not (cValueMat = "") Then

                Dim iIdx As Integer = ComboMaterial.FindStringExact(cValueMat)

                If (iIdx >= 0) Then

                    ComboMaterial.SelectedIndex = iIdx

                Else
                    'Carico di default il suo valore iniziale                
                    If ComboMaterial.Items.Count > 0 Then
                        ComboMaterial.SelectedIndex = 0
                    End If

                End If
            Else
                'Carico di default il suo valore iniziale                
                If ComboMaterial.Items.Count > 0 Then
                    ComboMaterial.SelectedIndex = 0
                End If
            End If


            ' The first column of the data file holds the primary key, so its header becomes the
            ' key label.
            lblKey.Text = GridData.Columns(0).Name

            ' Popolo la Combo key
            populateComboKey()

            If ComboKey.Items.Count > 0 Then

                If Not (cValueKey = "") Then

                    ' FindString matches by prefix and ignores case, so the first item that starts
                    ' with the old key is selected.
                    Dim iIdx As Integer = ComboKey.FindString(cValueKey)

                    If (iIdx >= 0) Then

                        ComboKey.SelectedIndex = iIdx

                    Else

                        ComboKey.SelectedIndex = 0

                    End If
                Else

                    ComboKey.SelectedIndex = 0

                End If

            End If
        Else

            MessageBox.Show("Error reading file: " + strContentFileFound, "MelneTo", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If


    End Sub

    Private Sub ComboKey_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboKey.SelectedIndexChanged

        ' The current subkey selections are captured before populateComboSubKey clears the lists,
        ' so they can be restored in the new lists by prefix match.
        Dim cValueKey1 As String = ""
        Dim cValueKey2 As String = ""
        Dim cValueKey3 As String = ""

        If (ComboSubKey1.SelectedItem IsNot Nothing) Then
            cValueKey1 = CStr(ComboSubKey1.SelectedItem)
        End If

        If (ComboSubKey2.SelectedItem IsNot Nothing) Then
            cValueKey2 = CStr(ComboSubKey2.SelectedItem)
        End If

        If (ComboSubKey3.SelectedItem IsNot Nothing) Then
            cValueKey3 = CStr(ComboSubKey3.SelectedItem)
        End If


        If (populateComboSubKey()) Then


            If Not (cValueKey1 = "") Then

                Dim iIdx As Integer = ComboSubKey1.FindString(cValueKey1)

                If (iIdx >= 0) Then

                    ComboSubKey1.SelectedIndex = iIdx

                Else

                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.SelectedIndex = 0
                    End If

                End If
            Else

                'Se il dropdown è editable allora imposto solo il testo della combo altrimenti
                ' setto l'indice
                If ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList Then

                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.SelectedIndex = 0
                    End If

                Else

                    If ComboSubKey1.Items.Count > 0 Then
                        ' An editable subkey with no previous value only gets its text set to the
                        ' first item, not a selected index.
                        ComboSubKey1.Text = ComboSubKey1.Items(0)
                    End If


                End If


            End If

            If Not (cValueKey2 = "") Then

                Dim iIdx As Integer = ComboSubKey2.FindString(cValueKey2)

                If (iIdx >= 0) Then

                    ComboSubKey2.SelectedIndex = iIdx

                Else

                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.SelectedIndex = 0
                    End If

                End If
            Else

                'Se il dropdown è editable allora imposto solo il testo della combo altrimenti
                ' setto l'indice
                If ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList Then

                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.SelectedIndex = 0
                    End If

                Else

                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.Text = ComboSubKey2.Items(0)
                    End If

                End If

            End If

            If Not (cValueKey3 = "") Then

                Dim iIdx As Integer = ComboSubKey3.FindString(cValueKey3)

                If (iIdx >= 0) Then

                    ComboSubKey3.SelectedIndex = iIdx

                Else

                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.SelectedIndex = 0
                    End If

                End If
            Else

                'Se il dropdown è editable allora imposto solo il testo della combo altrimenti
                ' setto l'indice
                If ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList Then

                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.SelectedIndex = 0
                    End If

                Else

                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.Text = ComboSubKey3.Items(0)
                    End If


                End If

            End If


        End If

        'Blocco l'aggiornamento della dialog da parte del metodo evento che viene eseguito in modo
        'automatico quando imposto il valore {true}
        If (m_bOnInit = True) Then
            ' During Load the parameter grid is filled once by Load itself, not here.
            Exit Sub
        End If

        PopulateGridParams() 'Popolo la griglia dei parametri

    End Sub

    Private Sub ComboSubKeys_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSubKey1.SelectedIndexChanged, ComboSubKey2.SelectedIndexChanged, ComboSubKey3.SelectedIndexChanged

        Try
            ' Questo evento gestisce la selezione da parte dell'utente della sottochiave, e la 
            ' DropDown è impostata come Dropdownlist cioè l'utente può solo selezionare il valore 
            ' non può scrivere niente 
            ' 
            Dim cmb As ComboBox = DirectCast(sender, ComboBox)

            If (cmb.DropDownStyle = ComboBoxStyle.DropDownList) Then

                cmb.Text = CStr(cmb.SelectedItem)


                'Blocco l'aggiornamento della dialog da parte del metodo evento che viene eseguito in modo
                'automatico quando imposto il valore {true}
                If (m_bOnInit = True) Then
                    Exit Sub
                End If

                PopulateGridParams() 'Popolo la griglia dei parametri

            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ComboSubKeys_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboSubKey1.Validating, ComboSubKey2.Validating, ComboSubKey3.Validating

        Try
            Dim cmb As ComboBox = DirectCast(sender, ComboBox)

            'Questo evento gestisce la modifica da parte dell'utente di SubKey1, il controllo viene fatto
            'se la combo in dev'essere editable
            If (cmb.DropDownStyle = ComboBoxStyle.DropDown) Then

                ' An editable subkey commits the typed text when focus leaves. PopulateGridParams
                ' reads .Text, so the typed value reaches the grid even if it is not in the list.
                ' This path does not check m_bOnInit.
                cmb.SelectedItem = cmb.Text

                PopulateGridParams()

            End If
        Catch ex As Exception
        End Try

    End Sub

    'Seleziona il PN automatico o personalizzato
    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged

        'Tutti e due i PN vengono calcolati con gli stessi algoritmi.
        'Automatico : Tutti e due i valori (descrizione e pn) sono gestiti automaticamente dal sistema e bloccati in modifica dal sistema
        'Personalizzato : I due valori sono personalizzabili dall'utente inserendo gli stessi valori se si cambiato i valori dei parametri che concorrono al loro calcolo



        If ComboPNMode.SelectedIndex = 0 Then

            'Il Part number custom non può essere modificato dall'utente
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke

        ElseIf ComboPNMode.SelectedIndex = 1 Then

            'Le due voci descrizione e partnumer sono gestite in modo personalizzato
            'e possono essere sovrascritti eletto uno dei due PN solo personalizzato

            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White

        ElseIf ComboPNMode.SelectedIndex = 2 Then 'Un solo valore gestito in modo personalizzato: Descrizione

            'Il Part number custom non può essere modificato dall'utente
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke

        ElseIf ComboPNMode.SelectedIndex = 3 Then 'Un solo valore gestito in modo personalizzato: PN

            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White


        End If

    End Sub

    'Visualizza le info sul prodotto
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click

        Dim objInfo As New IPROMain.IPROLic(m_cLibActions.Element.Application)
        objInfo.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        objInfo = Nothing

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click

        Dim hwnd As Integer = m_cLibActions.Shape.application.HWND

        Call apiSetFocus(hwnd)

        ' PostMessage queues the message rather than waiting for it, so it is handled by the CAD
        ' window after the focus change above.
        Call apiPostMessage(hwnd, WM_KEYDOWN, 121, "")

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        UpdateComponent()

        ' Marks the component as applied, so closing the dialog no longer deletes it.
        m_bOnEdit = True

        ' Restituisce il path completo del file dat relativo al componente selezionato attualmente presente nella scena
        saveSettings(GetDataFile(m_cLibActions.Shape))


    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        UpdateComponent()

        m_bOnEdit = True

        ' Restituisce il path completo del file dat relativo al componente selezionato attualmente presente nella scena
        saveSettings(GetDataFile(m_cLibActions.Shape))

        Me.Close()

    End Sub

    Private Sub UpdateComponent()

        'Aggiorno i dati memorizzati dalla griglia dei dati parametri
        '-------------------------------------------------------------
        m_cLibActions.ApplyParameterUsingGrid(GridParams, Nothing)


        Dim Library As LibraryData = ComboType.SelectedItem
        Dim Material As MaterialData = CType(ComboMaterial.SelectedItem, MaterialData)

        m_cLibActions.NormativeDir = Me.ComboNorma.SelectedItem 'Selezione normativa
        m_cLibActions.KeyCode = Me.ComboKey.SelectedItem 'Dati parametroi
        m_cLibActions.SubKeyCode1 = Me.ComboSubKey1.Text 'Dati parametroi
        m_cLibActions.SubKeyCode2 = Me.ComboSubKey2.Text 'Dati parametroi
        m_cLibActions.SubKeyCode3 = Me.ComboSubKey3.Text 'Dati parametroi
        m_cLibActions.TypeDescr = Library.Name 'Nome tipo
        m_cLibActions.PartNumberAuto = Me.ComboPNMode.SelectedIndex 'Per BOM
        m_cLibActions.AddToBOM = Me.ToggleBOM.Checked 'Per BOM
        m_cLibActions.FileData = Library.FileParameters 'File contenente la griglia dei parametri
        m_cLibActions.FileMaterial = Library.FileMaterial 'File contenente la griglia dei parametri
        m_cLibActions.IDType = Me.ComboType.SelectedIndex 'Indice del tipo
        m_cLibActions.AuthoredState = ToggleAuthored.Checked 'Indice del Boom/assembly 1) True componente aperto in scena senza assembly 2) false componente aperto in scena dentro un assembly
        'Material
        If (Material IsNot Nothing) Then

            m_cLibActions.Material = Material.Name
            m_cLibActions.Density = Material.Density

        End If

        m_cLibActions.PartNameMode = ComboPartName.SelectedIndex

        'Imposto lo schema con cui si vuole andare a calcolare il PN
        m_cLibActions.SchemaPN = Library.CodeSchema

        'Imposto lo schema con cui si vuole andare a calcolare la description
        m_cLibActions.SchemaDescr = Library.DescrSchema

        'Se ho selezionato semplicemente manoda personalizzata allora copio semplicemente i valori del PN e della descrizione
        'che vengono scritti nelle due variabili condivise altrimenti se viene attveta solamente la descrizione allora cioe 
        'il dialogo descrizione dove viene copiato il valore della descrizione nella fariabile condivisa
        If Me.ComboPNMode.SelectedIndex = 1 Then
            'Per mantenere in con coerenza la figura dello shape è necessario memorizzare i due valori PASSIVE 
            'dell'oggetto e non di quello custom
            m_cLibActions.PartNumber = txtPN.Text
            m_cLibActions.Description = txtDescr.Text
        ElseIf Me.ComboPNMode.SelectedIndex = 2 Then

            m_cLibActions.Description = txtDescr.Text

        ElseIf Me.ComboPNMode.SelectedIndex = 3 Then

            m_cLibActions.PartNumber = txtPN.Text

        End If


        m_cLibActions.Shape.AuthoredState = m_cLibActions.AuthoredState ' Torno ad impostare il valore dello stato Boom/Assembly  dello shape utilizzando i dati precedentemente memorizzati nel registro durante la chiusura della dialog, questo perchè nella dialog dopo un salvataggio della parte appare il pulsante BOOM e ASSEMBLY non aggiornato
        'Memorizzo i campi custom dello shape
        '------------------------------------
        Dim arrStruct(GridCustom.RowCount) As tCustomData

        If Not (arrStruct Is Nothing) Then

            For I As Integer = 0 To GridCustom.Rows.Count - 1

                arrStruct(I).strTitle = CStr(GridCustom.Rows(I).Cells(0).Value)
                arrStruct(I).strValue = CStr(GridCustom.Rows(I).Cells(1).Value)

            Next

        End If

        m_cLibActions.CustomData = arrStruct


        '2015.04.10 Modifiche per gestione multilingua/multi WBS
        '---------------------- 		
        'Se devo salvare i dati della BOM relativi al componente selezionato allora li memorizzo
        m_cLibActions.SetBOMInformations(True)

        ' The text boxes are refreshed after SetBOMInformations so they show the values it stored.
        txtPN.Text = m_cLibActions.PartNumber 'Per BOM
        txtDescr.Text = m_cLibActions.Description 'Per BOM
        '---------------------- 		

        'Aggiorno la vista 3D
        '--------------------
        m_cLibActions.Shape.update()
        ' The shape is updated before its page so the 3D view redraws with the new parameters.
        m_cLibActions.Shape.page.update()

        'Aggiorno i dati memorizzati dalla griglia dei dati generici custom
        '---------------------------------------------------------------
        PopulateGridCustom()


    End Sub

#End Region

#Region "Help Functions"

    Private Function populateComboNorme() As Boolean

        Dim strLibraryFolder As String = GetLibraryFolder()

        Dim dir As New System.IO.DirectoryInfo(strLibraryFolder)

        If Not dir Is Nothing Then

            Try

                ' Svuoto la cobo normative
                ComboNorma.Items.Clear()

                ' Lista delle directory nella cartella
                Dim subdirArray() As System.IO.DirectoryInfo = dir.GetDirectories

                For I = 0 To subdirArray.Length - 1


                    'Aggiungo la sottodirectory alla combo
                    ComboNorma.Items.Add(subdirArray(I).Name)

                    ' Set only inside the loop, so a library folder without subfolders returns
                    ' False. Load then disables Apply and OK.
                    populateComboNorme = True

                Next

            Catch ex As Exception
                'Visualizza messaggio errore
                MessageBox.Show(ex.Message, "MelneTo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try

        End If

    End Function

    Private Sub updatePicturePreview(ByVal strFileData As String)

        ' Reset
        Dim oldImage As System.Drawing.Image = PicPreview.Image
        PicPreview.Image = Nothing
        If oldImage IsNot Nothing Then oldImage.Dispose()

        'Il path relativo alla cartella dati
        Dim strLibrary As String = GetLibraryFolder()

        strFileData = strLibrary & "\" & strFileData

        'Il pic associato dev'essere .jpg
        Dim strPic As String = System.IO.Path.ChangeExtension(strFileData, ".jpg")

        If My.Computer.FileSystem.FileExists(strPic) Then

            ' Image.FromFile keeps the file open for as long as the image exists.
            PicPreview.Image = System.Drawing.Image.FromFile(strPic)


        End If

    End Sub

    'Popola la radice del componente da inserire
    Private Sub populateComboKey()


        ComboKey.Items.Clear()

        For I As Integer = 0 To GridData.Rows.Count - 1

            ' One key item is added per data row, in file order. Duplicate keys appear as
            ' duplicate items.
            ComboKey.Items.Add(GridData.Rows(I).Cells(0).Value)

        Next

    End Sub

    'Popola le key del componente da inserire
    Private Function populateComboSubKey() As Boolean

        Dim bFound As Boolean = False

        ComboSubKey1.Items.Clear()
        ComboSubKey2.Items.Clear()
        ComboSubKey3.Items.Clear()

        Dim strKey = CStr(ComboKey.SelectedItem)

        If Not strKey = "" Then

            Dim idx As Integer = -1

            For I As Integer = 0 To GridData.Rows.Count - 1

                ' The first row whose key matches is used.
                If (GridData.Rows(I).Cells(0).Value) = strKey Then

                    idx = I
                    Exit For

                End If

            Next

            If Not (idx < 0) Then

                ' GridData.Rows contiene il valore delle categorie
                '
                '   [Code]  @[Edges]       [Edges]@
                '   [12]    1                1.1
                '
                '
                Dim Counter As Integer = 1
                Dim Delimiter() As Char = {";"}
                Dim Items() As String
                For iCell As Integer = 0 To GridData.Columns.Count - 1

                    'Controllo se la keys sia composta
                    'Se la key è compmosta allora comtrollo che sia una chiave
                    'visibile
                    If (GridData.Rows(idx).Cells(iCell).Value IsNot Nothing AndAlso GridData.Rows(idx).Cells(iCell).Value.ToString.StartsWith("[") = True) Then

                        ' A bracketed cell holds a subkey list separated by semicolons. For
                        ' example, "[1; 1.5; 2]" gives the items "1", "1.5" and "2".
                        Dim strKeys As String = CStr(GridData.Rows(idx).Cells(iCell).Value)

                        strKeys = strKeys.Replace("[", "")
                        strKeys = strKeys.Replace("]", "")

                        Items = strKeys.Split(Delimiter)

                        ' Bracketed columns are assigned to SubKey1, SubKey2 and SubKey3 in column
                        ' order. A fourth bracketed column is counted but fills no combo.
                        Select Case Counter

                            'SubKey1
                            '------------------------------------
                            Case 1

                                lblSubKey1.Text = GridData.Columns(iCell).Name

                                For itemIndex As Integer = 0 To Items.Length - 1

                                    ComboSubKey1.Items.Add(Items(itemIndex).Trim)
                                    bFound = True

                                Next

                                'Se è un campo editabile
                                If (GridData.Columns(iCell).Tag = "@") Then

                                    ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDown

                                Else

                                    ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList

                                End If

                                'SubKey2
                                '-------------------------------------
                            Case 2

                                lblSubKey2.Text = GridData.Columns(iCell).Name

                                For itemIndex As Integer = 0 To Items.Length - 1

                                    ComboSubKey2.Items.Add(Items(itemIndex).Trim)
                                    bFound = True

                                Next

                                'Se è un campo editabile
                                If (GridData.Columns(iCell).Tag = "@") Then

                                    ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDown

                                Else

                                    ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList

                                End If

                                'SubKey3
                                '--------------------------------------
                            Case 3

                                lblSubKey3.Text = GridData.Columns(iCell).Name

                                For itemIndex As Integer = 0 To Items.Length - 1

                                    ComboSubKey3.Items.Add(Items(itemIndex).Trim)
                                    bFound = True

                                Next

                                'Se è un campo editabile
                                If (GridData.Columns(iCell).Tag = "@") Then

                                    ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDown

                                Else

                                    ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList

                                End If

                        End Select

                        Counter = Counter + 1

                    End If

                Next

                'Aggiorna dialogo componenti subkey1
                '-------------------------------------

                If ComboSubKey1.Items.Count = 0 Then

                    lblSubKey1.Visible = False
                    lblSubKey2.Visible = False
                    lblSubKey3.Visible = False
                    ComboSubKey1.Visible = False
                    ComboSubKey2.Visible = False
                    ComboSubKey3.Visible = False
                    ComboSubKey1.Visible = False

                    ComboMaterial.Top = ComboSubKey2.Top
                    lblMaterial.Top = lblSubKey2.Top

                    ' The grid sits 25 px below the material combo, with the unit and decimal
                    ' labels 18 px above it and the rounding combo 22 px above it.
                    GridParams.Top = ComboMaterial.Top + ComboMaterial.Height + 25
                    lblUOM.Top = GridParams.Top - 18
                    lblDec.Top = GridParams.Top - 18
                    ComboRound.Top = GridParams.Top - 22

                    If TogglePreview.Checked = True Then

                        ' The grid fills down to the preview, or to the tab control when the
                        ' preview is off, leaving a 5 px gap. For example, with the preview at 400
                        ' and the grid at 200 the height is 195.
                        GridParams.Height = (PicPreview.Top - GridParams.Top - 5)

                    Else

                        GridParams.Height = (TabData.Top - GridParams.Top - 5)

                    End If

                Else

                    ComboMaterial.Top = ComboSubKey2.Top
                    lblMaterial.Top = lblSubKey2.Top

                    GridParams.Top = ComboMaterial.Top + ComboMaterial.Height + 25
                    lblUOM.Top = GridParams.Top - 18
                    lblDec.Top = GridParams.Top - 18
                    ComboRound.Top = GridParams.Top - 22

                    If TogglePreview.Checked = True Then

                        GridParams.Height = (PicPreview.Top - GridParams.Top - 5)

                    Else

                        GridParams.Height = (TabData.Top - GridParams.Top - 5)

                    End If

                    lblSubKey1.Visible = True
                    ComboSubKey1.Visible = True
                    lblSubKey2.Visible = False
                    lblSubKey3.Visible = False
                    ComboSubKey2.Visible = False
                    ComboSubKey3.Visible = False

                    'Aggiorna dialogo componenti subkey2
                    '-------------------------------------

                    If ComboSubKey2.Items.Count > 0 Then

                        ComboMaterial.Top = ComboSubKey3.Top
                        lblMaterial.Top = lblSubKey3.Top

                        GridParams.Top = ComboMaterial.Top + ComboMaterial.Height + 25
                        lblUOM.Top = GridParams.Top - 18
                        lblDec.Top = GridParams.Top - 18
                        ComboRound.Top = GridParams.Top - 22

                        If TogglePreview.Checked = True Then

                            GridParams.Height = (PicPreview.Top - GridParams.Top - 5)

                        Else

                            GridParams.Height = (TabData.Top - GridParams.Top - 5)

                        End If

                        lblSubKey2.Visible = True
                        ComboSubKey2.Visible = True

                        'Aggiorna dialogo componenti subkey3
                        '-------------------------------------

                        If ComboSubKey3.Items.Count > 0 Then

                            ' With three subkeys the material combo moves to 5 px below the third
                            ' subkey, because no subkey slot is left free for it.
                            ComboMaterial.Top = ComboSubKey3.Top + ComboSubKey3.Height + 5
                            lblMaterial.Top = ComboMaterial.Top + 2

                            GridParams.Top = ComboMaterial.Top + ComboMaterial.Height + 25
                            lblUOM.Top = GridParams.Top - 18
                            lblDec.Top = GridParams.Top - 18
                            ComboRound.Top = GridParams.Top - 22

                            If TogglePreview.Checked = True Then

                                GridParams.Height = (PicPreview.Top - GridParams.Top - 5)

                            Else

                                GridParams.Height = (TabData.Top - GridParams.Top - 5)

                            End If

                            lblSubKey3.Visible = True
                            ComboSubKey3.Visible = True

                        End If

                    End If

                End If


            End If

        End If

        ' True when at least one bracketed column supplied an item.
        Return bFound

    End Function


    'Funzione per la iniziale popolazione della griglia---
    Private Sub PopulateGridParams()

        Dim gridView As DataGridView = GridParams

        Dim cValueKey As String = CStr(ComboKey.SelectedItem)


        ' A Counter of -1 means the selected key is not in the data, and the grid is left
        ' untouched.
        Dim Counter As Integer = -1

        For I As Integer = 0 To GridData.Rows.Count - 1

            If (GridData.Rows(I).Cells(0).Value = cValueKey) Then

                Counter = I

                Exit For

            End If

        Next

        If Not (Counter < 0) Then


            Dim indexROWGrid As Integer = 0
            ' This counter must step through bracketed columns in the same order as
            ' populateComboSubKey, so that the nth bracketed column shows the text of ComboSubKey
            ' n.
            Dim counterAvaiableSubKey As String = 1

            For iCell As Integer = 0 To GridData.Columns.Count - 1 Step 1

                ' Se siamo nella colonna di descrizione?
                If (GridData.Columns(iCell).Tag = "") Then

                    ' Sono ancora in aggiunta di componenti nella griglia? se si aggiungo una riga
                    ' se no aggiungo una riga
                    If Not (indexROWGrid < gridView.Rows.Count) Then

                        gridView.Rows.Add(1)

                    End If

                    gridView.Rows(indexROWGrid).Cells(0).Value = CStr(GridData.Columns(iCell).Name) ' Connenttore nome

                    ' Carico il valore della sottocombo scelta dall'elemento iCell
                    Dim cItemString As String = CStr(GridData.Rows(Counter).Cells(iCell).Value)

                    'Solo se sono stati dichiarati i sottoelemnti del componente
                    If Not (cItemString) Is Nothing Then

                        'Se il valore attuale è composto allore carico i valori relativi alla categoria in gestione e non al suo nome
                        If cItemString.StartsWith("[") Then

                            'Carico nella colonna dei valori il valore selezionato nella key
                            Select Case counterAvaiableSubKey

                                'Caso 1 = Subkey1
                                Case 1

                                    gridView.Rows(indexROWGrid).Cells(1).Value = ComboSubKey1.Text

                                    'Caso 2 = Subkey2
                                Case 2

                                    gridView.Rows(indexROWGrid).Cells(1).Value = ComboSubKey2.Text

                                    'Caso 3 = Subkey3
                                Case 3

                                    gridView.Rows(indexROWGrid).Cells(1).Value = ComboSubKey3.Text

                            End Select

                            counterAvaiableSubKey = CDbl(counterAvaiableSubKey) + 1

                        Else

                            gridView.Rows(indexROWGrid).Cells(1).Value = GridData.Rows(Counter).Cells(iCell).Value
                            gridView.Rows(indexROWGrid).Cells(1).Style.BackColor = Color.FromArgb(255, 255, 255)

                            'Legge il valore del colore e memorizza il valore nella cella                
                            If GridData.Columns(iCell).Name = "RGB" Then

                                Dim cList() = cItemString.Trim.Split(New Char() {","c})

                                'Gestione dei colori RGB
                                If (cList.Length > 2) Then

                                    ' An "RGB" cell such as "255,0,0" colours the value cell. With
                                    ' fewer than three parts the cell stays white.
                                    gridView.Rows(indexROWGrid).Cells(1).Style.BackColor = Color.FromArgb(CInt(Val(cList(0))), CInt(Val(cList(1))), CInt(Val(cList(2))))

                                End If

                            End If

                        End If

                        'I campi di descrizione non possono essere modificato a meno che non siano codeificati come campi parametricosubkey
                        gridView.Rows(indexROWGrid).Cells(1).ReadOnly = True

                        ' Incremento il numero delle righe del grid box
                        indexROWGrid += 1

                    End If

                    'Verifico se si tratti di un campo custom e lo carico
                    '----------------------------------------------
                ElseIf GridData.Columns(iCell).Tag = "@" Then

                    ' Sono ancora in aggiunta di componeti nella grida? se si aggiungo una riga
                    ' se no aggiungo una riga
                    If Not (indexROWGrid < gridView.Rows.Count) Then

                        gridView.Rows.Add(1)

                    End If

                    gridView.Rows(indexROWGrid).Cells(0).Value = CStr(GridData.Columns(iCell).Name) ' Connenttore nome

                    'Carico le subkey o le colonne parametriccustom
                    '====================================

                    'Carico il dato nella cella
                    Dim sLoadData As String
                    sLoadData = GridData.Rows(Counter).Cells(iCell).Value

                    If Not (sLoadData Is Nothing) Then

                        'Carico le subkey definite dall'utente sul cddtabase note come subkey
                        If sLoadData.StartsWith("[") Then

                            'Carico nella colonna dei valori il valore selezionato nella key
                            Select Case counterAvaiableSubKey

                                'Caso 1 = Subkey1
                                Case 1

                                    gridView.Rows(indexROWGrid).Cells(1).Value = ComboSubKey1.Text

                                    'Caso 2 = Subkey2
                                Case 2

                                    gridView.Rows(indexROWGrid).Cells(1).Value = ComboSubKey2.Text

                                    'Caso 3 = Subkey3
                                Case 3

                                    gridView.Rows(indexROWGrid).Cells(1).Value = ComboSubKey3.Text

                            End Select

                            counterAvaiableSubKey = CDbl(counterAvaiableSubKey) + 1

                            'Non è possibile editare la subkey custom e la scelta dell'utente mi arriva attraverso la combo
                            gridView.Rows(indexROWGrid).Cells(1).ReadOnly = True

                            ' Incremento il numero delle righe del grid box
                            indexROWGrid += 1


                        Else 'E' un campo custom lo carico sempre e comunque

                            If Not (indexROWGrid < gridView.Rows.Count) Then

                                gridView.Rows.Add(1)

                            End If

                            gridView.Rows(indexROWGrid).Cells(0).Value = CStr(GridData.Columns(iCell).Name) ' Connenttore nome

                            'Carico il valore dalle preferenze utente memorizzate nel registro solo se non è stato 
                            'trovato un valore elegge lo shape in caricamento
                            If (Val(gridView.Rows(indexROWGrid).Cells(1).Value) = 0) Then
                                gridView.Rows(indexROWGrid).Cells(1).Value = GridData.Rows(Counter).Cells(iCell).Value
                            End If

                            'Il campo custom è editabile
                            MoveColumnLockToCells(gridView.Rows(indexROWGrid).Cells(1))
                            gridView.Rows(indexROWGrid).Cells(1).ReadOnly = False

                            ' Editable cells are shown in bold to set them apart from the
                            ' read-only ones.
                            If m_fontBold Is Nothing Then
                                m_fontBold = New System.Drawing.Font(gridView.Font, System.Drawing.FontStyle.Bold)
                            End If
                            gridView.Rows(indexROWGrid).Cells(1).Style.Font = m_fontBold

                            ' Incremento il numero delle righe del grid box
                            indexROWGrid += 1

                        End If

                    End If


                End If


            Next

            gridView.Refresh()

        End If

        gridView = Nothing

    End Sub

    'Funzione per la iniziale popolazione della griglia----
    Private Sub PopulateGridCustom()

        Try

            ' Swicht tra array 0 based o 1 based
            Dim objCustomProp As interop.ICApiIronCAD.IZCustomPropMgr = m_cLibActions.Element.GetCustomProperties(True)

            For i As Integer = 0 To objCustomProp.Count - 1

                Dim origStr As String = ""
                Dim titleStr As String = ""

                Try
                    objCustomProp.GetAt(i, titleStr, origStr)

                    ' Entries with an empty title or value are skipped. Their row is left as it
                    ' was, because rows are indexed by property position.
                    If (Not titleStr = "" And Not origStr = "") Then

                        'Se non ho abbastanza righe nella griglia allora le aggiungo: uso 5 come incremento per ottimizzare la velocità della funzione 
                        '(viene eseguita solo due volte)
                        If (i >= (GridCustom.RowCount - 1)) Then
                            ' Rows are added five at a time once the index reaches the last row.
                            ' For example, with 25 rows, index 24 grows the grid to 30.
                            GridCustom.Rows.Add(5)
                        End If

                        GridCustom.Rows(i).Cells(0).Value = titleStr
                        GridCustom.Rows(i).Cells(1).Value = origStr

                    End If

                Catch ex As Exception

                End Try

            Next

        Catch ex As Exception
        End Try


    End Sub

    'Inizializza la griglia
    Private Sub initGridCustom()

        'Recupera il riferimeno per avere l'accesso più veloce alle celle della grigllia
        Dim dgView As DataGridView = GridCustom

        ' This turns off any active error handler, so an exception during this set-up goes to the
        ' caller.
        On Error GoTo 0

        With dgView

            .ColumnCount = 2
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False 'Colonna con l'icona che visualizza la riga corrente
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            'Aggiungo 25 righe: L'operazione viene fatta solo per una questione di performance in quanto il metodo Add non è
            'un metodo molto veloce: vado ad aggiungere per una volta 25 righe a piacere in modo da aumentare le performance 
            'della routine che popola la griglia
            .Rows.Clear()
            ' The 25 blank rows are added up front so PopulateGridCustom rarely needs to call
            ' Rows.Add.
            .Rows.Add(25)

            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE

            .ClearSelection()
            .Refresh()

        End With

        dgView = Nothing

    End Sub

    'Inizializza la griglia
    Private Sub initGridParams()

        'Recupera il riferimeno per avere l'accesso più veloce alle celle della grigllia
        Dim dgView As DataGridView = GridParams

        With dgView

            .ColumnCount = 2
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False 'Colonna con l'icona che visualizza la riga corrente
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            .Columns(0).Name = My.Resources.SN_PARAMETERS
            .Columns(1).Name = My.Resources.SN_VALUES

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

            ' Both columns start read-only. PopulateGridParams sets ReadOnly on each value cell.
            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True

            .ClearSelection()
            .Refresh()

        End With

        dgView = Nothing

    End Sub

#End Region

#Region "Settings Persistence"

    Private Sub getSettings(ByVal strFileIni As String)

        Try

            'Content
            ComboType.SelectedIndex = Val(GetSetting("IronPROXT-MelneTo", strFileIni, "IdxType", "0"))

            ' The order matters: type, then key, then subkeys. Each selection fires a handler that
            ' refills the next combo, so a subkey index is only meaningful after its key has been
            ' chosen.
            ComboKey.SelectedIndex = Val(GetSetting("IronPROXT-MelneTo", strFileIni, "IdxPrimaryKey", "0"))
            If (ComboSubKey1.Items.Count > 0) Then
                ' An index beyond the current list raises an exception. The Try then skips every
                ' later assignment, including the BOM and part-number settings.
                ComboSubKey1.SelectedIndex = Val(GetSetting("IronPROXT-MelneTo", strFileIni, "IdxSubKey1", "0"))
            End If

            If (ComboSubKey2.Items.Count > 0) Then
                ComboSubKey2.SelectedIndex = Val(GetSetting("IronPROXT-MelneTo", strFileIni, "IdxSubKey2", "0"))
            End If

            If (ComboSubKey3.Items.Count > 0) Then
                ComboSubKey3.SelectedIndex = Val(GetSetting("IronPROXT-MelneTo", strFileIni, "IdxSubKey3", "0"))
            End If

            If (ComboMaterial.Items.Count > 0) Then
                ComboMaterial.SelectedIndex = Val(GetSetting("IronPROXT-MelneTo", strFileIni, "IdxMaterial", "0"))
            End If

            'Leggo lo stato del BOM
            ToggleBOM.Checked = Not (Val(GetSetting("IronPROXT-MelneTo", "Dialog", "AddToBOM", "1")) = 0)

            'Leggo la modalità del part number
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "PNMode", CStr(0)))

            'Leggo lo stato della modalità di numerazione partname
            ComboPartName.SelectedIndex = GetSetting("IronPROXT-MelneTo", "Dialog", "PartNameMode", CStr(0))


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Window geometry, norm, preview and BOM options go to shared sections. Combo indices go to a
    ''' section named after the data file.
    ''' </summary>
    Private Sub saveSettings(ByVal strFileIni As String)

        Try

            SaveSetting("IronPROXT-MelneTo", "Dialog", "Top", CStr(Me.Top))
            SaveSetting("IronPROXT-MelneTo", "Dialog", "Left", CStr(Me.Left))
            SaveSetting("IronPROXT-MelneTo", "Dialog", "Height", CStr(Me.Height))

            SaveSetting("IronPROXT-MelneTo", "Norma", "Name", CStr(ComboNorma.SelectedItem))

            ' CInt(True) is -1. Load reads the value back through a Boolean conversion, so any
            ' non-zero value, including the default "1", means checked.
            SaveSetting("IronPROXT-MelneTo", "AuthoredState", "State", CInt(ToggleAuthored.Checked))


            ' Stored as "True" or "False". Load converts it back to Boolean, and its default of 1
            ' turns the preview on the first time.
            SaveSetting("IronPROXT-MelneTo", "ShowPreview", "State", CStr(m_bPreviewVisible))

            'Content
            SaveSetting("IronPROXT-MelneTo", strFileIni, "IdxType", CStr(ComboType.SelectedIndex))

            SaveSetting("IronPROXT-MelneTo", strFileIni, "IdxPrimaryKey", CStr(ComboKey.SelectedIndex))
            ' A subkey or material index is written only when the list has items and one is
            ' selected. Otherwise the value stored earlier stays in the registry.
            If ((Not ComboSubKey1.Items.Count = 0) And ComboSubKey1.SelectedIndex >= 0) Then
                SaveSetting("IronPROXT-MelneTo", strFileIni, "IdxSubKey1", CStr(ComboSubKey1.SelectedIndex))
            End If

            If ((Not ComboSubKey2.Items.Count = 0) And ComboSubKey2.SelectedIndex >= 0) Then
                SaveSetting("IronPROXT-MelneTo", strFileIni, "IdxSubKey2", CStr(ComboSubKey2.SelectedIndex))
            End If

            If ((Not ComboSubKey3.Items.Count = 0) And ComboSubKey3.SelectedIndex >= 0) Then
                SaveSetting("IronPROXT-MelneTo", strFileIni, "IdxSubKey3", CStr(ComboSubKey3.SelectedIndex))
            End If


            If ((Not ComboMaterial.Items.Count = 0) And ComboMaterial.SelectedIndex >= 0) Then
                SaveSetting("IronPROXT-MelneTo", strFileIni, "IdxMaterial", CStr(ComboMaterial.SelectedIndex))
            End If

            'Salvo lo stato del BOM
            SaveSetting("IronPROXT-MelneTo", "Dialog", "AddToBOM", CStr(CInt(ToggleBOM.Checked)))

            'Salvo la modalità del part number
            SaveSetting("IronPROXT-MelneTo", "Dialog", "PNMode", CStr(ComboPNMode.SelectedIndex))

            'Salvo lo stato della modalità di numerazione partname
            SaveSetting("IronPROXT-MelneTo", "Dialog", "PartNameMode", CStr(ComboPartName.SelectedIndex))

            'Salvo il numero di decimali del libello ulle dimensioni
            SaveSetting("IronPROXT-MelneTo", "Length", "Decimals", CStr(ComboRound.SelectedIndex))

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Update Dialog"

    Private Function updateDialogGridByShapeParameters() As Boolean

        Dim bResult As Boolean = False

        If (m_cLibActions.Shape Is Nothing) Then

            Return False

        End If

        'Per prima cosa carico tutti i parametri dello shape passato come argomento
        ' N.B. La funzione è chiamata quando l'utente sposta un param Shape in scena
        ' e formattato con attachment

        ' Preleviamo il numero di decimali del componente
        Dim iDec As Integer = CType(m_cLibActions.ICBaseApp, interop.ICApiIronCAD.IZBaseAppOptions).General.DialogPrecision

        ' Array che contiene lo stack di shape da cui raschiare
        ' i parametri numerici dell'attacment della moral
        ' inserita nel componente
        Dim arrLoad As New ArrayList

        Dim iLevels As Integer = Utils.GetParamsInShape(m_cLibActions.Shape, arrLoad, True)

        ' A non-zero level count counts as True.
        If (iLevels) Then

            'La griglia dei parametri viene aggiornata se è attivo il controllo variazioni per lo shape aperto in panaleboom
            ' cioè quella utilizzato in assembly

            'Gestione diretta: non utilizzo di indici a riga, ma di 
            'range continuo di indice tra 0 e numRows.
            Dim interloopIdx As Integer = 0 'numero dei parametri riconosciuti
            Dim colIdx As Integer = 0 'colonna del nome parametro

            For idx2 As Integer = 0 To arrLoad.Count - 1


                Dim TmpElement As Object = arrLoad(idx2)

                ' Parameter positions start at 1.
                For idx3 As Integer = 1 To TmpElement.NumberOfParameters

                    Dim eleParam As Long


                    eleParam = TmpElement.GetParameterAt(idx3)


                    Dim eleParamName As String = TmpElement.ParameterName(eleParam)

                    ' Verifica se ci siano elementi da leggere
                    For idxRow As Integer = 0 To (GridParams.Rows.Count - 1)

                        ' A shape parameter is matched to a grid row by its name in the first
                        ' column. Only the first row with that name is updated.
                        If (eleParamName = GridParams.Rows(idxRow).Cells(colIdx).Value) Then ' Checking of Parameters name

                            'Il valore da aggiornare è letto direttamente dal parametro
                            Dim eleParamValue As Double = TmpElement.Parametervalue(eleParam)

                            '--- Gestione di tutti gli elementi diversi da mm e inch

                            'Verifichiamo il tipo del parametro se è length allora effettuiamo la conversione dei dati 
                            If TmpElement.ParameterType(eleParam) = eyeParameterTypes.eyeParamLength Then

                                Dim u As New UnitUtils

                                ' Length parameters are read in the scene's unit (as the drop
                                ' and dlgModify read them) and converted to the dialog unit.
                                ' Other parameter types are copied unchanged.
                                eleParamValue = u.ConvertUnits(m_cLibActions.Shape.page, TmpElement.Parametervalue(eleParam), ICAOCommon.UnitUtils.ICUnit.DefaultUnit, m_cLibActions.UnitOfMeasure)

                            End If


                            'Riporto nella griglia il parametro che stato variato dall'utente
                            GridParams.Rows(idxRow).Cells(colIdx + 1).Value = Math.Round(eleParamValue, iDec)

                            interloopIdx = interloopIdx + 1 'Incremento il numero dei componenti riconosciuti

                            bResult = True

                            Exit For

                        End If

                    Next

                Next

            Next
        End If

        ' True when at least one grid row received a value from the shape.
        Return bResult

    End Function

#End Region

#Region "Dlg Preview Evento"

    Private Sub TogglePreview_CheckedChanged(ByVal sender As System.Object,
                                             ByVal e As System.EventArgs) Handles TogglePreview.CheckedChanged

        ' Returns before the control exists, which is the case when Load sets Checked. Load calls
        ' this handler itself once all settings are in place.
        If Not (TogglePreview.Created) Then Exit Sub

        ' Abilito o meno la visione 3d
        m_bPreviewVisible = TogglePreview.Checked

        If TogglePreview.Checked Then

            GridParams.Height = (PicPreview.Top - GridParams.Top - 5)

            PicPreview.Visible = True

        Else

            PicPreview.Visible = False

            GridParams.Height = (TabData.Top - GridParams.Top - 5)

        End If

    End Sub

#End Region

    Private Sub StatusLabelDatFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabelDatFile.Click
        'Visualizza il file del componente corrente
        If My.Computer.FileSystem.FileExists(StatusLabelDatFile.ToolTipText) Then

            Try

                Dim psi As System.Diagnostics.ProcessStartInfo

                psi = New System.Diagnostics.ProcessStartInfo("notepad.exe")
                psi.Arguments = StatusLabelDatFile.ToolTipText
                ' The runas verb asks Windows to start Notepad elevated. A declined prompt or any
                ' other start failure is ignored.
                psi.Verb = "runas"

                Process.Start(psi)

            Catch ex As Exception

            End Try

        End If
    End Sub

    Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click

        'Visualizza il file del componente corrente
        If My.Computer.FileSystem.FileExists(StatusLabel.ToolTipText) Then

            Try

                Dim psi As System.Diagnostics.ProcessStartInfo

                psi = New System.Diagnostics.ProcessStartInfo("notepad.exe")
                psi.Arguments = StatusLabel.ToolTipText
                psi.Verb = "runas"

                Process.Start(psi)

            Catch ex As Exception

            End Try

        End If
    End Sub

    Private Sub btnSettings_Click(ByVal sender As System.Object,
                                  ByVal e As System.EventArgs) Handles btnSettings.Click

        ' Modal, so this dialog waits until the settings dialog closes.
        Dim dlg As New dlgSettings()
        dlg.ShowDialog()
        dlg.Dispose()

    End Sub

    Private Sub btnSetParamsAndAttachment_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnSetParamsAndAttachment.Click

        If Not (m_cLibActions.HitShape Is Nothing) Then

            ' The target is the picked shape, or its parent when ToggleUseAssembly is checked. It
            ' falls back to the picked shape when the parent lookup fails, returns nothing or has
            ' no name.
            Dim TmpShape As Object = m_cLibActions.HitShape
            Dim arrLoad As ArrayList
            Dim eleParam As Long
            Dim eleParamName As String
            Dim eleParamValue As Double

            ' o il padre o il figlio
            If (ToggleUseAssembly.Checked) Then
                Dim uTools As SceneUtils
                Try
                    uTools = New SceneUtils()

                    TmpShape = uTools.GetShapeParent(m_cLibActions.HitShape)
                Catch ex As Exception

                End Try
                Try
                    If (TmpShape Is Nothing) Then
                        TmpShape = m_cLibActions.HitShape
                    End If
                    If (TmpShape.name = "") Then
                        TmpShape = m_cLibActions.HitShape
                    End If
                Catch ex As Exception
                    TmpShape = m_cLibActions.HitShape
                End Try
            End If

            arrLoad = New ArrayList

            ParamUtils.GetParamsInShape(m_cLibActions.Shape, arrLoad, False)

            For idx2 As Integer = 0 To arrLoad.Count - 1

                Dim TmpElement As Object = arrLoad(idx2)

                For idx3 As Integer = 1 To TmpElement.NumberOfParameters

                    eleParam = TmpElement.GetParameterAt(idx3)

                    eleParamName = TmpElement.ParameterName(eleParam)

                    eleParamValue = TmpElement.Parametervalue(eleParam)

                    ' Every named parameter of the dialog's shape is copied to the target by name.
                    If eleParamName <> "" Then

                        ParamUtils.SetLengthParamInShape(TmpShape, eleParamName, eleParamValue, "")

                    End If

                Next

            Next

            arrLoad.Clear()
            'attachment
            Dim objConMgr As interop.ICApiIronCAD.IZConnectorMgr
            Dim strConnectorName As String

            objConMgr = DirectCast(m_cLibActions.Element, interop.ICApiIronCAD.IZConnectorMgr)
            ' The new connector reuses the name of the element's first connector.
            strConnectorName = objConMgr.GetConnectorNameByIndex(0)

            Dim cSceneElem As interop.ICApiIronCAD.IZSceneElement = DirectCast(m_cLibActions.Element, interop.ICApiIronCAD.IZSceneElement)
            Dim transform As interop.ICApiIronCAD.ZMathMatrix = cSceneElem.GetPositionTransform
            Dim dPosX, dPosY, dPosZ As Double

            transform.GetTranslation(dPosX, dPosY, dPosZ)

            Dim SelectedElement As interop.ICApiIronCAD.IZElement

            SelectedElement = m_cLibActions.HitIZElement

            If ToggleUseAssembly.Checked Then ' getparents of HitElement
                Try
                    SelectedElement = SelectedElement.GetParent()
                Catch ex As Exception

                End Try
                If SelectedElement Is Nothing Then
                    SelectedElement = m_cLibActions.HitIZElement
                End If
                If SelectedElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_UNKNOWN Then
                    ' Null 
                    SelectedElement = m_cLibActions.HitIZElement
                End If
            End If

            Dim parentElement As interop.ICApiIronCAD.IZElement = SelectedElement
            ' CoordinateSystem

            cSceneElem = DirectCast(parentElement, interop.ICApiIronCAD.IZSceneElement)
            Dim hitPosition As interop.ICApiIronCAD.ZMathMatrix = cSceneElem.GetTransformToParent()

            transform.GetTranslation(dPosX, dPosY, dPosZ)

            ' The element's position is multiplied by the inverse of the target's transform to its
            ' parent before the connector is created with it.
            hitPosition.Invert()
            transform.multiplyBy(hitPosition)

            transform.GetTranslation(dPosX, dPosY, dPosZ)

            Dim objConMgr2 As interop.ICApiIronCAD.IZConnectorMgr
            objConMgr2 = CType(parentElement, interop.ICApiIronCAD.IZConnectorMgr)
            objConMgr2.CreateConnector(interop.ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES, strConnectorName, transform)

            ' Hidden after one run, so the transfer happens at most once per dialog.
            btnSetParamsAndAttachment.Visible = False
            ToggleUseAssembly.Visible = False

        End If

    End Sub


    Private Sub ComboRound_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboRound.SelectedIndexChanged

        If m_cLibActions Is Nothing Then

            Exit Sub

        End If

        Dim dimensions As Double = 0

        ' Legge le dimensioni
        ParamUtils.GetParamInShape(m_cLibActions.Shape, "L", dimensions)

        If dimensions > 0 Then

            For i As Integer = 0 To GridParams.RowCount - 1

                ' Only rows whose parameter name is exactly "L" get the rounded value.
                If GridParams.Rows(i).Cells(0).Value = "L" Then

                    ' Assegna le dimensioni arrotondate al controllo

                    GridParams.Rows(i).Cells(1).Value = Math.Round(dimensions, ComboRound.SelectedIndex).ToString.Replace(",", ".")

                End If

            Next i

        End If

        ' Salva le modifiche
        m_cLibActions.NumOfDecimalInLen = ComboRound.SelectedIndex
        m_cLibActions.StoreNumOfDecimals(m_cLibActions.Shape)

    End Sub

End Class
