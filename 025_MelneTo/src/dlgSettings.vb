Public Class dlgSettings

    Public Sub New()
        ' Sets the language before ApplyResources loads the form's texts.
        setActiveLanguage()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private Sub dlgSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' With no stored value, the current position is kept.
        Me.Top = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "Left", Me.Left))
        ' The stored index must be 0 to 2 to match the three list items.
        Me.ComboDropBehavior.SelectedIndex = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "DropBehavior", "0"))


    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' Stored as an index, so reordering the list items changes what saved values mean.
        SaveSetting("IronPROXT-MelneTo", "Dialog", "DropBehavior", Me.ComboDropBehavior.SelectedIndex)
        Me.Close()

    End Sub
End Class
