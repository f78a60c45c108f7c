''' <summary>
''' Lets the user pick a project and a serial, then set that serial's counter to a value between the
''' serial's start and its current count, which is written through SetFileNumbering. On load the
''' window position and the selected indexes are read back from the "Dialog" settings. A change in
''' either combo calls UpdateNumber, which reloads the start and the count, bounds NumQuantity by
''' them and previews the next number. Changes to NumQuantity only refresh that preview. The OK
''' button passes the chosen value with a note text and closes with DialogResult.OK.
''' </summary>
Public Class dlgSetNumber

    Public Sub New()

        ' Questa chiamata è richiesta dalla finestra di progettazione.
        Utils.setActiveLanguage()
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private Sub dlgSetNumber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Position and selected indexes come from the "Dialog" settings, where dlgSetPartNumber
        ' stores them before opening this dialog.
        Me.Top = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left))


        ' Both combos are filled before the saved indexes are read, so each bounds check uses the
        ' real item count.
        PopulateComboProject(Me.ComboProject)
        PopulateComboSerials(Me.ComboSerial)

        Dim pIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", 0))
        ' A saved index past the end falls back to the first item. Setting the index fires
        ' UpdateNumber, which waits until both combos have a selection.
        If Me.ComboProject.Items.Count > 0 And Me.ComboProject.Items.Count > pIndex Then
            Me.ComboProject.SelectedIndex = pIndex
        ElseIf Me.ComboProject.Items.Count > 0 Then
            Me.ComboProject.SelectedIndex = 0
        End If

        Dim sIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", 0))
        If Me.ComboSerial.Items.Count > 0 And Me.ComboSerial.Items.Count > sIndex Then
            Me.ComboSerial.SelectedIndex = sIndex
        ElseIf Me.ComboSerial.Items.Count > 0 Then
            Me.ComboSerial.SelectedIndex = 0
        End If

    End Sub

    Private Sub ComboProject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboProject.SelectedIndexChanged

        UpdateNumber()

    End Sub

    Private Sub ComboSerial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSerial.SelectedIndexChanged

        UpdateNumber()

    End Sub

    Private Sub UpdateNumber()

        Dim numProgetto As ComboNumbering = Me.ComboProject.SelectedItem
        Dim numTitolo As ComboNumbering = Me.ComboSerial.SelectedItem

        If numProgetto IsNot Nothing And numTitolo IsNot Nothing Then

            Dim lStart As Integer = DataUtils.GetSerialNumberStart(numTitolo.Name)
            Dim lCount As Integer = DataUtils.GetSerialNumberCount(numProgetto.Name, numTitolo.Name)
            ' A count of zero or less is replaced by the start, so a serial with start 1 and no
            ' count gets the range 1 to 1.
            If lCount <= 0 Then
                lCount = lStart
            End If

            Dim strSerial As String = GetSerialNumberString(numProgetto.Name, numTitolo.Name)
            Me.ComboSerial.Tag = Val(strSerial)

            ' With start 1 and count 57 the range is 1 to 57 and the value is 57, so the counter
            ' can be lowered but never raised. Changing the bounds can clamp Value and raise
            ' ValueChanged.
            Me.NumQuantity.Maximum = lCount
            Me.NumQuantity.Minimum = lStart
            ' The ValueChanged handler does not re-enter UpdateNumber; it only shows the next number.
            Me.NumQuantity.Value = lCount
            ' The next free number once the counter is set to the chosen value.
            Me.txtNumberNext.Text = numProgetto.Number & TalreNia.FormatSerial(numTitolo.Name, Me.NumQuantity.Value + 1)
        End If

    End Sub

    ''' <summary>
    ''' Refreshes only the preview, formatted from Value + 1 as in UpdateNumber, so a value of 40
    ''' previews serial 41. The bounds stay unchanged.
    ''' </summary>
    Private Sub NumQuantity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumQuantity.ValueChanged

        Dim numProgetto As ComboNumbering = Me.ComboProject.SelectedItem
        Dim numTitolo As ComboNumbering = Me.ComboSerial.SelectedItem

        If numProgetto IsNot Nothing And numTitolo IsNot Nothing Then
            Me.txtNumberNext.Text = numProgetto.Number & TalreNia.FormatSerial(numTitolo.Name, Me.NumQuantity.Value + 1)
        End If

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim numProgetto As ComboNumbering = Me.ComboProject.SelectedItem
        Dim numTitolo As ComboNumbering = Me.ComboSerial.SelectedItem

        If numProgetto Is Nothing OrElse numTitolo Is Nothing Then Exit Sub
        ' The note joins the text directly to the value with no space, for example "ReducedValue
        ' to40".
        SetFileNumbering(numProgetto.Name, numTitolo.Name, Me.NumQuantity.Value, "ReducedValue to" & Me.NumQuantity.Value)

        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub
End Class
