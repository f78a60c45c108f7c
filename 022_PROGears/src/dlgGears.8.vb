Partial Public Class dlgGears
    ''' <summary>Reads the BOM and part number options stored by saveSettings.</summary>
    Private Sub getSettings()
        Try
            TogglePNPrefix.Checked = (CBool(Val(GetSetting("IronPROXT-Gears", "Gears", "AddPrefix", CStr(0)))))
            ToggleBOM.Checked = (CBool(Val(GetSetting("IronPROXT-Gears", "Gears", "AddToBOM", CStr(1)))))
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "PNMode", CStr(0)))
            txtBOMPrefix.Text = GetSetting("IronPROXT-Gears", "Gears", "PNPrefix")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Stores the dialog position and the BOM and part number options.</summary>
    Private Sub saveSettings()
        Try
            SaveSetting("IronPROXT-Gears", "Dialog", "Top", CStr(Me.Top))
            SaveSetting("IronPROXT-Gears", "Dialog", "Left", CStr(Me.Left))
            SaveSetting("IronPROXT-Gears", "Gears", "AddPrefix", CStr(CInt(TogglePNPrefix.Checked)))
            SaveSetting("IronPROXT-Gears", "Gears", "AddToBOM", CStr(CInt(ToggleBOM.Checked)))
            SaveSetting("IronPROXT-Gears", "Gears", "PNMode", CStr(ComboPNMode.SelectedIndex))
            SaveSetting("IronPROXT-Gears", "Gears", "PNPrefix", CStr(txtBOMPrefix.Text))
        Catch ex As Exception
        End Try
    End Sub
End Class
