''' <summary>
''' Lets the user pick a project and a serial from two combo boxes, choose a quantity, and reserve
''' that many file numbers. On load the window position and both selected indexes are read back from
''' the "Dialog" settings. Each change of project, serial or quantity calls UpdateNumber, which
''' shows the current number and a preview built from the quantity. The OK button passes the
''' selected names, the project number and the quantity to ReserveFileNumbering, then closes with
''' DialogResult.OK.
''' </summary>
Public Class dlgReserveNumbers

    Public Sub New()

        ' Questa chiamata è richiesta dalla finestra di progettazione.
        Utils.setActiveLanguage()
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private Sub dlgReserveNumbers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Position and selected indexes come from the "Dialog" section, where dlgSetPartNumber
        ' stores them before opening this dialog. With nothing stored, the current position is kept.
        Me.Top = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left))


        ' Both combos are filled before the saved indexes are read, so the bounds checks below
        ' compare against the real item counts.
        PopulateComboProject(Me.ComboProject)
        PopulateComboSerials(Me.ComboSerial)

        Dim pIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", 0))
        ' A saved index at or past the item count, such as 5 with three items, falls back to the
        ' first item, and an empty combo is left with no selection. Setting SelectedIndex fires
        ' SelectedIndexChanged, but UpdateNumber does nothing until the serial combo also has a
        ' selection.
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

    ''' <summary>
    ''' Typed text may not raise ValueChanged until the control validates it, so both events refresh
    ''' the numbers.
    ''' </summary>
    Private Sub NumQuantity_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumQuantity.Validated

        UpdateNumber()

    End Sub

    Private Sub NumQuantity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumQuantity.ValueChanged

        UpdateNumber()

    End Sub

    Private Sub UpdateNumber()

        Dim numProgetto As ComboNumbering = Me.ComboProject.SelectedItem
        Dim numTitolo As ComboNumbering = Me.ComboSerial.SelectedItem

        ' If either combo has no selection, both text boxes keep what they showed before.
        If numProgetto IsNot Nothing And numTitolo IsNot Nothing Then

            Dim strSerial As String = GetSerialNumberString(numProgetto.Name, numTitolo.Name)
            Me.ComboSerial.Tag = Val(strSerial)

            ' Displayed numbers are the project number joined directly to the serial text, with no
            ' separator between them.
            Me.txtFileNumber.Text = numProgetto.Number & strSerial

            Me.txtNumberNext.Text = numProgetto.Number & TalreNia.GetSerialNumberCount(numProgetto.Name, numTitolo.Name, Me.NumQuantity.Value)

        End If

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim numProgetto As ComboNumbering = Me.ComboProject.SelectedItem
        Dim numTitolo As ComboNumbering = Me.ComboSerial.SelectedItem

        ' If either combo is empty, the click is ignored and the dialog stays open.
        If numProgetto Is Nothing OrElse numTitolo Is Nothing Then Exit Sub
        ReserveFileNumbering(numProgetto.Name, numTitolo.Name, numProgetto.Number, Me.NumQuantity.Value)

        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub
End Class
