''' <summary>
''' Lets the user pick a groove standard and type, shows the dimensions for them, and applies them
''' to the Grooves object handed in through Groove, which must be set before the form loads because
''' Load reads it without a check. On load the dialog restores its saved position and the last used
''' standard, fills both combos and selects the type whose ID equals StandardID. Choosing a type
''' copies dimensions looked up by DataUtils into the groove and shows one of three stacked panels.
''' Apply copies the text boxes back into the groove, then creates or redraws it and saves the
''' settings. The shared m_bOnInit flag keeps the combo handlers quiet while Load fills the combos
''' from code.
''' </summary>
Public Class dlgGroove
    ''' <summary>
    ''' Groove being edited; every handler reads or writes it directly.
    ''' </summary>
    Private m_cGroove As Grooves
    ''' <summary>
    ''' True while Load fills the combos, so their SelectedIndexChanged handlers return at once
    ''' instead of overwriting the selection Load is restoring.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Win32 SetFocus, used on close to hand the keyboard focus back to the host application's
    ''' window.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' The language is chosen before InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        'setto la lingua corretta
        setActiveLanguage()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
    End Sub
    ''' <summary>
    ''' Write-only: the caller assigns the groove here and then shows the dialog.
    ''' </summary>
    Public WriteOnly Property Groove() As Grooves
        Set(ByVal value As Grooves)
            m_cGroove = value
        End Set
    End Property

    Private Sub dlgGroove_Load(sender As Object, e As EventArgs) Handles Me.Load
        '
        Me.Top = Val(GetSetting("IronPROXT-Groove", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-Groove", "Dialog", "Left", Me.Left))
        '
        'controlla che la finestra non sia esterna
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        '
        m_bOnInit = True
        ' The three panels are given the same parent and location so they sit on top of each
        ' other; only their Visible flags decide which one shows.
        PanelNotValidParam.Parent = PanelParams.Parent
        PanelA.Parent = PanelParams.Parent
        PanelNotValidParam.Location = PanelParams.Location
        PanelA.Location = PanelParams.Location
        '
        If DataUtils.populateComboNormative(ComboNormative) Then ComboNormative.SelectedIndex = 0
        '
        'se e' un oggetto nuovo
        If Not m_cGroove.OnEdit Then
            'cerca le ultime impostazioni usate
            GetSettings()
        End If
        '
        'se e' un oggetto esistente
        If m_cGroove.StandardID > 0 Then
            ' With a stored ID, the standard is looked up and selected by name, its types are
            ' loaded, and the type with the same ID is selected; if no type matches, the first one
            ' stays selected.
            Dim oNormativeData As NormativeData
            oNormativeData = DataUtils.getNormaInfo(m_cGroove.StandardID)
            If oNormativeData IsNot Nothing Then
                ComboNormative.Text = oNormativeData.Name
                '
                If (DataUtils.populateComboTypes(ComboType, oNormativeData.Name)) Then
                    Dim lIndex As Integer
                    Dim oTypeData As FormType
                    '
                    ComboType.SelectedIndex = 0
                    '
                    For lIndex = 0 To ComboType.Items.Count - 1
                        oTypeData = ComboType.Items(lIndex)
                        If oTypeData.ID = m_cGroove.StandardID Then
                            ComboType.SelectedIndex = lIndex
                            Exit For
                        End If
                    Next
                End If
            Else
                '
                'potrebbe essere una modifica sulla norma
                If (DataUtils.populateComboTypes(ComboType, ComboNormative.SelectedItem.ToString)) Then
                    ' No standard matched the ID, so the types of the standard currently selected
                    ' in ComboNormative are loaded instead.
                    ComboType.SelectedIndex = 0
                End If
                '
            End If
            '
            m_bOnInit = False
            ' The flag is cleared first so the direct handler call below is not ignored. A new
            ' groove takes the dimensions of the selected type; an edited groove keeps its own
            ' values, and only the picture and field visibility are refreshed.
            If Not m_cGroove.OnEdit Then
                'setta il primo valore in lista
                ComboType_SelectedIndexChanged(Nothing, Nothing)
            Else
                UpdatePreview()
            End If
        End If
        '
        updateDialog()
        ' Also clears the flag on the path where StandardID is not positive, where the block above
        ' did not run.
        m_bOnInit = False
    End Sub
    Private Sub dlgGrooves_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Page is a late-bound object; any error while reading its application window handle is
        ' swallowed, so it cannot interrupt the close.
        If m_cGroove Is Nothing Then Exit Sub
        Dim objPage As Object
        objPage = m_cGroove.Page
        Dim lHWND As Integer
        Try
            'rimette il focus alla finestra principale
            lHWND = objPage.application.HWND
            apiSetFocus(lHWND)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ComboNormative_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboNormative.SelectedIndexChanged
        ' A new standard reloads its types and selects the first one, and that selection in turn
        ' runs the ComboType handler.
        If m_bOnInit Then Exit Sub
        '
        If DataUtils.populateComboTypes(ComboType, ComboNormative.SelectedItem.ToString) Then ComboType.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Writes the selected type into the groove. For a counterpart only parameter a is looked up;
    ''' otherwise f picks the form and DataUtils looks up the dimensions for diameter d. On success
    ''' the matching panel is shown, OK and Apply are enabled and the text boxes are refreshed. On
    ''' failure the not-valid panel is shown and both buttons are disabled, so a diameter with no
    ''' table entry cannot be applied.
    ''' </summary>
    Private Sub ComboType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboType.SelectedIndexChanged
        Dim dRE As Double
        Dim dRI As Double
        Dim dDH As Double
        Dim dW As Double
        Dim dH As Double
        Dim dA As Double
        Dim dPitch As Double
        Dim cData As FormType
        Dim cNorm As NormativeData
        If m_bOnInit Then Exit Sub
        '
        'carica i parametri della forma scelta
        cData = ComboType.SelectedItem
        ' The combo is empty or holds no selection.
        If cData Is Nothing Then Exit Sub
        ' The preview runs before the lookup because it only needs the selected type, not its
        ' dimensions.
        UpdatePreview()
        '
        'conserva l'id
        m_cGroove.StandardID = cData.ID
        cNorm = ComboNormative.SelectedItem
        '
        If m_cGroove.OnCounterPart Then
            ' For a counterpart only a is filled; the form's other dimensions keep their values.
            m_cGroove.GrooveType = cData.f
            m_cGroove.GrooveLabel = cData.Name
            '
            'prova ad ottenere il campo a
            If DataUtils.GetParameterA(cData.FileData, m_cGroove.d, dA) Then
                'OK si puo' fare
                m_cGroove.a = dA
                '
                PanelNotValidParam.Visible = False
                PanelParams.Visible = False
                PanelA.Visible = True
                btnOk.Enabled = True
                btnApply.Enabled = True
                Call updateDialog()
            Else
                PanelNotValidParam.Visible = True
                PanelA.Visible = False
                PanelParams.Visible = False
                btnOk.Enabled = False
                btnApply.Enabled = False
            End If
        Else
            '
            m_cGroove.GrooveType = cData.f
            m_cGroove.GrooveLabel = cData.Name
            ' Form 1 takes three values, forms 2 to 4 take five, and form 5 also sets Pitch. Any
            ' other f changes the type and label but leaves the panels and buttons as they were.
            Select Case cData.f
                Case 1
                    'forma E
                    If DataUtils.GetParametersOfFormE(cData.FileData, m_cGroove.d, dRE, dRI, dDH) Then
                        'OK si puo' fare
                        m_cGroove.r = dRE
                        m_cGroove.t = dRI
                        m_cGroove.b = dDH
                        ' Form E has no c or t1, so they are zeroed; otherwise values from a type
                        ' chosen earlier would remain.
                        m_cGroove.c = 0
                        m_cGroove.t1 = 0
                        '
                        PanelParams.Visible = True
                        PanelNotValidParam.Visible = False
                        PanelA.Visible = False
                        btnOk.Enabled = True
                        btnApply.Enabled = True
                        Call updateDialog()
                    Else
                        PanelNotValidParam.Visible = True
                        PanelParams.Visible = False
                        PanelA.Visible = False
                        btnOk.Enabled = False
                        btnApply.Enabled = False
                    End If
                Case 2
                    'forma F
                    If DataUtils.GetParametersOfFormF(cData.FileData, m_cGroove.d, dRE, dRI, dDH, dW, dH) Then
                        'OK si puo' fare
                        m_cGroove.r = dRE
                        m_cGroove.t = dRI
                        m_cGroove.b = dDH
                        m_cGroove.c = dW
                        m_cGroove.t1 = dH
                        PanelParams.Visible = True
                        PanelNotValidParam.Visible = False
                        PanelA.Visible = False
                        btnOk.Enabled = True
                        btnApply.Enabled = True
                        Call updateDialog()
                    Else
                        PanelNotValidParam.Visible = True
                        PanelA.Visible = False
                        PanelParams.Visible = False
                        btnOk.Enabled = False
                        btnApply.Enabled = False
                    End If
                ' Forms G and H use the same lookup as F and fill the same five fields.
                Case 3
                    'forma G
                    If DataUtils.GetParametersOfFormF(cData.FileData, m_cGroove.d, dRE, dRI, dDH, dW, dH) Then
                        'OK si puo' fare
                        m_cGroove.r = dRE
                        m_cGroove.t = dRI
                        m_cGroove.b = dDH
                        m_cGroove.c = dW
                        m_cGroove.t1 = dH
                        PanelParams.Visible = True
                        PanelNotValidParam.Visible = False
                        PanelA.Visible = False
                        btnOk.Enabled = True
                        btnApply.Enabled = True
                        Call updateDialog()
                    Else
                        PanelParams.Visible = False
                        PanelNotValidParam.Visible = True
                        PanelA.Visible = False
                        btnOk.Enabled = False
                        btnApply.Enabled = False
                    End If
                Case 4
                    'forma H
                    If DataUtils.GetParametersOfFormF(cData.FileData, m_cGroove.d, dRE, dRI, dDH, dW, dH) Then
                        'OK si puo' fare
                        m_cGroove.r = dRE
                        m_cGroove.t = dRI
                        m_cGroove.b = dDH
                        m_cGroove.c = dW
                        m_cGroove.t1 = dH
                        PanelParams.Visible = True
                        PanelNotValidParam.Visible = False
                        PanelA.Visible = False
                        btnOk.Enabled = True
                        btnApply.Enabled = True
                        Call updateDialog()
                    Else
                        PanelParams.Visible = False
                        PanelNotValidParam.Visible = True
                        PanelA.Visible = False
                        btnOk.Enabled = False
                        btnApply.Enabled = False
                    End If
                Case 5
                    'forme A e B
                    If DataUtils.GetParametersOfFormAB(cData.FileData, m_cGroove.InnerGroove, m_cGroove.d, dRE, dRI, dDH, dW, dPitch) Then
                        m_cGroove.r = dRE
                        ' The A/B lookup receives InnerGroove as well, and t takes half of the
                        ' value it returns: a value of 0.8 gives t = 0.4.
                        m_cGroove.t = dRI / 2
                        m_cGroove.b = dDH
                        m_cGroove.c = dW
                        m_cGroove.t1 = 0
                        m_cGroove.Pitch = dPitch
                        '
                        PanelParams.Visible = True
                        PanelNotValidParam.Visible = False
                        PanelA.Visible = False
                        btnOk.Enabled = True
                        btnApply.Enabled = True
                        Call updateDialog()
                    Else
                        PanelParams.Visible = False
                        PanelNotValidParam.Visible = True
                        PanelA.Visible = False
                        btnOk.Enabled = False
                        btnApply.Enabled = False
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Picks the picture from the counterpart and inner flags. For normal forms it also sets which
    ''' optional fields show: E hides c, t1 and pitch; F, G and H show c and t1; A/B shows c and
    ''' pitch. Outside the counterpart case a type must already be selected, since its f is read
    ''' directly.
    ''' </summary>
    Private Sub UpdatePreview()
        If m_cGroove.OnCounterPart Then
            If m_cGroove.InnerGroove Then
                PicPreview.Image = My.Resources.CounterPart_Inner
            Else
                PicPreview.Image = My.Resources.CounterPart
            End If
        Else
            Dim oTypeData As FormType = ComboType.SelectedItem
            Select Case oTypeData.f
                Case 1
                    txtC.Visible = False
                    lblC.Visible = False
                    txtT1.Visible = False
                    lblT1.Visible = False
                    txtPitch.Visible = False
                    lblPitch.Visible = False
                    'forma E
                    If m_cGroove.InnerGroove Then
                        PicPreview.Image = My.Resources.FormaE_Inner
                    Else
                        PicPreview.Image = My.Resources.FormaE
                    End If
                Case 2
                    txtC.Visible = True
                    lblC.Visible = True
                    txtT1.Visible = True
                    lblT1.Visible = True
                    txtPitch.Visible = False
                    lblPitch.Visible = False
                    'forma F
                    If m_cGroove.InnerGroove Then
                        PicPreview.Image = My.Resources.formaF_Inner
                    Else
                        PicPreview.Image = My.Resources.formaF
                    End If
                Case 3
                    txtC.Visible = True
                    lblC.Visible = True
                    txtT1.Visible = True
                    lblT1.Visible = True
                    txtPitch.Visible = False
                    lblPitch.Visible = False
                    'forma G
                    If m_cGroove.InnerGroove Then
                        PicPreview.Image = My.Resources.FormaG_Inner
                    Else
                        PicPreview.Image = My.Resources.FormaG
                    End If
                Case 4
                    txtC.Visible = True
                    lblC.Visible = True
                    txtT1.Visible = True
                    lblT1.Visible = True
                    txtPitch.Visible = False
                    lblPitch.Visible = False
                    'forma H
                    If m_cGroove.InnerGroove Then
                        PicPreview.Image = My.Resources.FormaH_Inner
                    Else
                        PicPreview.Image = My.Resources.FormaH
                    End If
                Case 5
                    txtC.Visible = True
                    lblC.Visible = True
                    txtT1.Visible = False
                    lblT1.Visible = False
                    txtPitch.Visible = True
                    lblPitch.Visible = True
                    'forme A e B
                    If m_cGroove.InnerGroove Then
                        PicPreview.Image = My.Resources.FormaAB_Inner
                    Else
                        PicPreview.Image = My.Resources.FormaAB
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Closes without copying the text boxes; values the type handler already wrote into the
    ''' groove, and any earlier Apply, stay in place.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        ' The version shown is Major.Minor.Revision, so the Build number is left out, for example
        ' 2.1.5.
        Dim ipLic As New IPROMain.IPROLic(m_cGroove.IZBaseApp)
        ipLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        ipLic = Nothing
    End Sub
    ''' <summary>
    ''' Commas are turned into dots because Val only reads a dot as the decimal separator: "1,5"
    ''' gives 1.5, while Val("1,5") alone would give 1. Pitch is not read back from its box, so it
    ''' keeps the value set by the type lookup.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        'imposta i valori
        m_cGroove.b = Val(txtB.Text.Replace(",", "."))
        m_cGroove.c = Val(txtC.Text.Replace(",", "."))
        m_cGroove.r = Val(txtR.Text.Replace(",", "."))
        m_cGroove.t = Val(txtT.Text.Replace(",", "."))
        m_cGroove.t1 = Val(txtT1.Text.Replace(",", "."))
        m_cGroove.a = Val(txtA.Text.Replace(",", "."))
        '
        'calcola o ridisegna
        If Not m_cGroove.OnEdit Then
            'crea
            m_cGroove.CreateGrooves()
            ' After the first creation the groove counts as being edited, so later Apply clicks
            ' redraw it instead of creating another one.
            m_cGroove.OnEdit = True
        Else
            'ridisegna
            m_cGroove.UpdateGroves()
        End If
        ' Saved on every Apply, so the next new groove starts with this type and the dialog
        ' reopens at this position.
        SaveSettings()
    End Sub
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' OK is Apply followed by Close; the direct call passes Nothing for the unused arguments.
        btnApply_Click(Nothing, Nothing)
        Me.Close()
    End Sub
    ''' <summary>
    ''' PanelA follows the counterpart flag unless the not-valid panel is showing. Each box shows
    ''' Precision decimals with a leading zero, no parentheses for negatives and no digit grouping:
    ''' 12.5 with Precision 2 shows 12.50, using the locale's decimal separator.
    ''' </summary>
    Private Sub updateDialog()
        txtD1.Text = FormatNumber(m_cGroove.d, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        If m_cGroove.OnCounterPart Then
            If PanelNotValidParam.Visible = False Then PanelA.Visible = True
        Else
            If PanelNotValidParam.Visible = False Then PanelA.Visible = False
        End If
        txtD1.Text = FormatNumber(m_cGroove.d, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtB.Text = FormatNumber(m_cGroove.b, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtC.Text = FormatNumber(m_cGroove.c, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtR.Text = FormatNumber(m_cGroove.r, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtT.Text = FormatNumber(m_cGroove.t, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtT1.Text = FormatNumber(m_cGroove.t1, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtA.Text = FormatNumber(m_cGroove.a, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtPitch.Text = FormatNumber(m_cGroove.Pitch, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
    End Sub
    '
    'GESTIONE
    'recupera le imposotazioni salvate
    Private Sub GetSettings()
        ' With no saved value the default is 1, so a new groove starts on the type with ID 1.
        Dim lVal As Integer
        'recupera il tipo e lo standard
        lVal = Val(GetSetting("IronPROXT-Groove", "Groove", "StandardID", 1))
        ' Load then tries to find this ID in the type list.
        m_cGroove.StandardID = lVal
    End Sub
    Private Sub SaveSettings()
        'salva il tipo e lo standard come impostazione di default
        SaveSetting("IronPROXT-Groove", "Groove", "StandardID", m_cGroove.StandardID)
        ' Position is saved here, not on close, so it is only remembered after an Apply.
        SaveSetting("IronPROXT-Groove", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-Groove", "Dialog", "Left", Me.Left)
    End Sub

End Class
