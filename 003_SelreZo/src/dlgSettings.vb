''' <summary>
''' Small settings dialog: on load it restores its position and the drop-behavior choice (default
''' index 0) from the registry section shared with dlgCustomSteels. OK writes back only the
''' drop-behavior index, then closes.
''' </summary>
Public Class dlgSettings

    Private Sub dlgSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "Left", Me.Left))
        Me.ComboDropBehavior.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "DropBehavior", "0"))
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        SaveSetting("IronPROXT-CustomSteels", "Dialog", "DropBehavior", Me.ComboDropBehavior.SelectedIndex)
        Me.Close()
    End Sub
End Class
