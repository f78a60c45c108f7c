''' <summary>
''' Restores the dialog's position and drop-behavior choice from the per-user settings store when it
''' loads, and saves only the drop-behavior index when OK is clicked.
''' </summary>
Public Class dlgSettings

    Sub New()
        ' Runs before InitializeComponent, so whatever it sets is in effect while the controls are
        ' created.
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Private Sub dlgSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Top = Val(GetSetting("IronPROXT-PROActiveParts", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-PROActiveParts", "Dialog", "Left", Me.Left))
        ' With no saved value, the default "0" selects the first item.
        ComboDropBehavior.SelectedIndex = Val(GetSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "0"))
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", ComboDropBehavior.SelectedIndex)
        Me.Close()
    End Sub
End Class
