' Lets the user pick a project and a serial series, shows the next part number, and on OK writes
' consecutive part numbers into the BOM of each element handed in through IZElements, or records
' one number when no elements were given. Dialog position and the last project and serial indices
' are kept through GetSetting and SaveSetting under the IronPROXT-TalreNia Dialog section, and
' both paths that fill the combos restore those indices afterwards. The two SelectedIndexChanged
' handlers rebuild the preview in txtFileNumber and enable the action buttons. The reserve,
' set-value, configuration and category buttons open other dialogs or setup routines and then
' refresh the combos or the preview. IZElements has to be set before the form loads, because Load
' uses it to decide whether the category combo can be used.
Imports interop

Public Class dlgSetPartNumber

    ''' <summary>
    ''' Elements to number. When it is Nothing, OK records a single number without touching any
    ''' model element, and Load disables category selection.
    ''' </summary>
    Private m_cElmArray() As ICApiIronCAD.IZElement

    Public WriteOnly Property IZElements() As ICApiIronCAD.IZElement()
        Set(ByVal Value As ICApiIronCAD.IZElement())
            m_cElmArray = Value
        End Set
    End Property

    ''' <summary>
    ''' The language is set before InitializeComponent, so it is already active when the designer
    ''' code creates the controls.
    ''' </summary>
    Public Sub New()

        'imposto la lingua corrente
        setActiveLanguage()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub dlgSetPartNumber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'set dialog position
        Me.Top = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left))

        ' The combos are filled before the saved indices are applied. Setting SelectedIndex raises
        ' the change handlers, which build the preview once both combos have a selection.
        PopulateComboProject(Me.ComboProject)
        PopulateComboSerials(Me.ComboSerial)

        'set last selection
        Dim lProjectIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", 0))
        ' A stored index is used only while it is below the item count, otherwise the first item
        ' is chosen. For example, a saved ProjectIndex of 5 with 3 projects falls back to 0. With
        ' an empty combo nothing is selected and the preview stays blank.
        If Me.ComboProject.Items.Count > 0 And Me.ComboProject.Items.Count > lProjectIndex Then
            Me.ComboProject.SelectedIndex = lProjectIndex
        Else
            If Me.ComboProject.Items.Count > 0 Then
                Me.ComboProject.SelectedIndex = 0
            End If
        End If

        Dim lSerialIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", 0))
        If Me.ComboSerial.Items.Count > 0 And Me.ComboSerial.Items.Count > lSerialIndex Then
            Me.ComboSerial.SelectedIndex = lSerialIndex
        Else
            If Me.ComboSerial.Items.Count > 0 Then
                Me.ComboSerial.SelectedIndex = 0
            End If
        End If

        ' Without elements there is nothing to attach a category to, so the combo and its label
        ' are disabled instead of filled.
        If Not m_cElmArray Is Nothing Then
            populateCategoryCombo(Me.ComboCategory)
        Else
            Me.ComboCategory.Enabled = False
            Me.lblcategory.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Every way of closing stores the position, including Me.Close in btnOk_Click, so the next
    ''' Load reopens the dialog in the same place.
    ''' </summary>
    Private Sub dlgSetPartNumber_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        'save dialog position
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left)

    End Sub

    ''' <summary>
    ''' The selections are saved before the setup runs because the combos are refilled afterwards,
    ''' and the stored indices are how the user's choice is put back onto the new lists.
    ''' </summary>
    Private Sub btnSetNumbering_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetNumbering.Click

        'save dialog position
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left)

        'save last selection
        If Me.ComboProject.SelectedIndex >= 0 Then
            SaveSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", Me.ComboProject.SelectedIndex)
        End If

        If Me.ComboSerial.SelectedIndex >= 0 Then
            SaveSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", Me.ComboSerial.SelectedIndex)
        End If

        Dim myException As Exception
        ' Errors from the setup or the repopulation are shown to the user. The combos may then stay
        ' empty or keep the old lists.
        Try
            'call method of configuration
            SetNumberingInformations()
            PopulateComboProject(Me.ComboProject)
            PopulateComboSerials(Me.ComboSerial)

            'set last selection
            Dim lProjectIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", 0))
            If Me.ComboProject.Items.Count > 0 And Me.ComboProject.Items.Count > lProjectIndex Then
                Me.ComboProject.SelectedIndex = lProjectIndex
            Else
                If Me.ComboProject.Items.Count > 0 Then
                    Me.ComboProject.SelectedIndex = 0
                End If
            End If

            Dim lSerialIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", 0))
            If Me.ComboSerial.Items.Count > 0 And Me.ComboSerial.Items.Count > lSerialIndex Then
                Me.ComboSerial.SelectedIndex = lSerialIndex
            Else
                If Me.ComboSerial.Items.Count > 0 Then
                    Me.ComboSerial.SelectedIndex = 0
                End If
            End If

        Catch myException
            MsgBox(myException.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' This handler runs on project changes. Like a serial change, it enables reset and reserve.
    ''' </summary>
    Private Sub ComboProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboProject.SelectedIndexChanged

        ' Unlike the serial handler, this one does not check the serial counter. Choosing a
        ' project therefore enables btnSetNewValue even where the serial handler would have turned
        ' it off.
        Dim selectedComboNumbering As ComboNumbering = Me.ComboProject.SelectedItem
        Dim selectedComboSerial As ComboNumbering = Me.ComboSerial.SelectedItem

        If Not selectedComboNumbering Is Nothing And Not selectedComboSerial Is Nothing Then

            'get serial number
            Dim strSerial As String = TalreNia.GetSerialNumberString(selectedComboNumbering.Name, selectedComboSerial.Name)

            'part numebring
            Me.txtFileNumber.Text = selectedComboNumbering.Number + strSerial

            ' The buttons are only ever enabled here. A blank preview leaves them in whatever
            ' state they already had.
            If Me.txtFileNumber.Text <> "" Then
                Me.btnOk.Enabled = True
                Me.btnSetNewValue.Enabled = True
                Me.btnReserveNumbers.Enabled = True
            End If

        End If

    End Sub

    Private Sub ComboSerial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSerial.SelectedIndexChanged

        Dim selectedComboNumbering As ComboNumbering = Me.ComboProject.SelectedItem
        Dim selectedComboSerial As ComboNumbering = Me.ComboSerial.SelectedItem

        If Not selectedComboNumbering Is Nothing And Not selectedComboSerial Is Nothing Then

            'get serial number
            Dim strSerial As String = TalreNia.GetSerialNumberString(selectedComboNumbering.Name, selectedComboSerial.Name)

            'part numebring
            Me.txtFileNumber.Text = selectedComboNumbering.Number + strSerial


            If Me.txtFileNumber.Text <> "" Then
                Me.btnOk.Enabled = True
                Me.btnSetNewValue.Enabled = True
                Me.btnReserveNumbers.Enabled = True
            End If

            ' This check runs after the enabling block, so a negative count overrides the enable
            ' just made for btnSetNewValue, while btnOk and btnReserveNumbers stay enabled.
            Dim myCount As Integer = DataUtils.GetSerialNumberCount(selectedComboNumbering.Name, selectedComboSerial.Name)
            'If the counter reached its maximum, the button "Set a new value" will be disabled
            If myCount < 0 Then
                Me.btnSetNewValue.Enabled = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Unless both a project and a serial are selected, nothing happens and the dialog stays open.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        If Not Me.ComboProject.SelectedItem Is Nothing And Not Me.ComboSerial.SelectedItem Is Nothing Then

            Dim selectedComboNumbering As ComboNumbering = Me.ComboProject.SelectedItem
            Dim selectedComboSerial As ComboNumbering = Me.ComboSerial.SelectedItem
            ' The serial is read once and then advanced locally for each numbered element, so a
            ' batch gets consecutive serials. Starting at 41 with elements A, Nothing, B, element
            ' A gets 41, the Nothing slot is skipped without using a number, and B gets 42.
            Dim lSerialNumber As Integer = GetSerialNumberValue(selectedComboNumbering.Name, selectedComboSerial.Name)

            If Not m_cElmArray Is Nothing Then
                For idx As Integer = 0 To m_cElmArray.Length - 1
                    If Not m_cElmArray(idx) Is Nothing Then
                        Dim strPartNumber As String = selectedComboNumbering.Number & TalreNia.FormatSerial(selectedComboSerial.Name, lSerialNumber)
                        Dim cElmType As ICApiIronCAD.eZElementType = m_cElmArray(idx).Type
                        ' Assemblies receive the part number through IZAssembly; every other
                        ' element type is handled through IZPart.
                        If cElmType = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                            'Aggiorna il Part Number nel BOM
                            Dim cAsm As ICApiIronCAD.IZAssembly = m_cElmArray(idx)
                            cAsm.BOMPartNumber = strPartNumber
                        Else
                            'Modifica la proprietà Part Number dell'elemento
                            Dim cPart As ICApiIronCAD.IZPart = m_cElmArray(idx)
                            cPart.BOMPartNumber = strPartNumber
                        End If
                        ' Failures while writing the category property are swallowed, so a missing
                        ' or unusable category never stops the numbering of this element or of the
                        ' rest of the batch.
                        Try
                            'assign category property
                            Dim strSelectedCategory As String = Me.ComboCategory.SelectedItem
                            Call m_cElmArray(idx).CustomPropMgr(True).AddCustomProp(My.Resources.SN_CATEGORY, strSelectedCategory, True)
                        Catch ex As Exception

                        End Try
                        ' IncreaseFileNumbering receives the exact string that was written to the
                        ' BOM, together with the element it went to.
                        IncreaseFileNumbering(selectedComboNumbering.Name, selectedComboSerial.Name, strPartNumber, m_cElmArray(idx))
                        lSerialNumber = lSerialNumber + 1
                    End If
                Next
            Else
                ' Without elements, one number is used, and the literal NumberingApp is passed
                ' where an element would otherwise go.
                Dim strPartNumber As String = selectedComboNumbering.Number & TalreNia.FormatSerial(selectedComboSerial.Name, lSerialNumber)
                IncreaseFileNumbering(selectedComboNumbering.Name, selectedComboSerial.Name, strPartNumber, "NumberingApp")
            End If

            'save last selection
            If Me.ComboProject.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", Me.ComboProject.SelectedIndex)
            End If
            If Me.ComboSerial.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", Me.ComboSerial.SelectedIndex)
            End If

            ' Close raises FormClosing, which saves the position, so this path does not save it
            ' itself.
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' The state is saved before the modal child dialog opens, so it is stored even if that dialog
    ''' is cancelled.
    ''' </summary>
    Private Sub btnReserveNumbers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReserveNumbers.Click

        'save dialog position
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left)

        'save last selection
        If Me.ComboProject.SelectedIndex >= 0 Then
            SaveSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", Me.ComboProject.SelectedIndex)
        End If
        If Me.ComboSerial.SelectedIndex >= 0 Then
            SaveSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", Me.ComboSerial.SelectedIndex)
        End If

        Dim dlg As dlgReserveNumbers = New dlgReserveNumbers

        ' Only an OK result refreshes the preview, because the next serial is read again from
        ' GetSerialNumberString. Only btnOk is enabled here; the other buttons keep their state.
        If dlg.ShowDialog() = DialogResult.OK Then

            Dim selectedComboNumbering As ComboNumbering = Me.ComboProject.SelectedItem
            Dim selectedComboSerial As ComboNumbering = Me.ComboSerial.SelectedItem

            If Not selectedComboNumbering Is Nothing And Not selectedComboSerial Is Nothing Then

                'get next serial number
                Dim strSerial As String = TalreNia.GetSerialNumberString(selectedComboNumbering.Name, selectedComboSerial.Name)

                'part numbering
                Me.txtFileNumber.Text = selectedComboNumbering.Number + strSerial

                If Me.txtFileNumber.Text <> "" Then
                    Me.btnOk.Enabled = True
                End If

            End If

        End If
        dlg.Dispose()

    End Sub

    ''' <summary>
    ''' This follows the same steps as btnReserveNumbers_Click but uses dlgSetNumber. On OK the
    ''' preview is rebuilt, so it shows whatever serial value dlgSetNumber left.
    ''' </summary>
    Private Sub btnSetNewValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetNewValue.Click

        'save dialog position
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left)

        'save last selection
        If Me.ComboProject.SelectedIndex >= 0 Then
            SaveSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", Me.ComboProject.SelectedIndex)
        End If
        If Me.ComboSerial.SelectedIndex >= 0 Then
            SaveSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", Me.ComboSerial.SelectedIndex)
        End If

        Dim dlg As dlgSetNumber = New dlgSetNumber

        If dlg.ShowDialog() = DialogResult.OK Then

            Dim selectedComboNumbering As ComboNumbering = Me.ComboProject.SelectedItem
            Dim selectedComboSerial As ComboNumbering = Me.ComboSerial.SelectedItem

            If Not selectedComboNumbering Is Nothing And Not selectedComboSerial Is Nothing Then

                'get next serial number
                Dim strSerial As String = TalreNia.GetSerialNumberString(selectedComboNumbering.Name, selectedComboSerial.Name)

                'part numbering
                Me.txtFileNumber.Text = selectedComboNumbering.Number + strSerial

                If Me.txtFileNumber.Text <> "" Then
                    Me.btnOk.Enabled = True
                End If

            End If

        End If
        dlg.Dispose()

    End Sub

    ''' <summary>
    ''' The category list is reloaded whatever the child dialog returns, even when the combo was
    ''' disabled at load because no elements were given.
    ''' </summary>
    Private Sub btnSetCategory_Click(sender As Object, e As EventArgs) Handles btnSetCategory.Click

        Dim dlg As dlgCategories = New dlgCategories
        Call dlg.ShowDialog()
        Call dlg.Dispose()
        dlg = Nothing

        populateCategoryCombo(Me.ComboCategory)

    End Sub
End Class
