Partial Public Class dlgGears
    ''' <summary>Reads the BOM and part number options and the last catalogue entries chosen on each
    ''' tab (type, sprocket model and strands, pulley family), as saveSettings stored them; selecting
    ''' an entry fills the lists below it. A stored entry the lists no longer hold gives the first.</summary>
    Private Sub getSettings()
        Try
            TogglePNPrefix.Checked = (CBool(Val(GetSetting("IronPROXT-Gears", "Gears", "AddPrefix", CStr(0)))))
            ToggleBOM.Checked = (CBool(Val(GetSetting("IronPROXT-Gears", "Gears", "AddToBOM", CStr(1)))))
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "PNMode", CStr(0)))
            txtBOMPrefix.Text = GetSetting("IronPROXT-Gears", "Gears", "PNPrefix")
        Catch ex As Exception
        End Try
        ' The strand count comes before the sprocket model, whose list of types depends on it.
        For Each cCombo As ComboBox In New ComboBox() {ComboSpurType, ComboRackType, ComboBevelType, ComboNumCorone, ComboSprocketModel, ComboPulleyFamily}
            Try
                Dim iIndex As Integer = Val(GetSetting("IronPROXT-Gears", "Gears", cCombo.Name, CStr(0)))
                If iIndex >= cCombo.Items.Count Then iIndex = 0
                If cCombo.Items.Count > 0 Then cCombo.SelectedIndex = iIndex
            Catch ex As Exception
            End Try
        Next
        ' The rack's length box, empty for a new rack, gets its start length from its handler.
        txtRackLength_TextChanged(txtRackLength, New System.EventArgs)
    End Sub

    ''' <summary>Stores the dialog position, the BOM and part number options and the catalogue entries
    ''' getSettings restores.</summary>
    Private Sub saveSettings()
        Try
            SaveSetting("IronPROXT-Gears", "Dialog", "Top", CStr(Me.Top))
            SaveSetting("IronPROXT-Gears", "Dialog", "Left", CStr(Me.Left))
            SaveSetting("IronPROXT-Gears", "Gears", "AddPrefix", CStr(CInt(TogglePNPrefix.Checked)))
            SaveSetting("IronPROXT-Gears", "Gears", "AddToBOM", CStr(CInt(ToggleBOM.Checked)))
            SaveSetting("IronPROXT-Gears", "Gears", "PNMode", CStr(ComboPNMode.SelectedIndex))
            SaveSetting("IronPROXT-Gears", "Gears", "PNPrefix", txtBOMPrefix.Text)
            For Each cCombo As ComboBox In New ComboBox() {ComboSpurType, ComboRackType, ComboBevelType, ComboNumCorone, ComboSprocketModel, ComboPulleyFamily}
                If cCombo.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", cCombo.Name, CStr(cCombo.SelectedIndex))
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
