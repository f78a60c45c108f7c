''' <summary>
''' Dialog form that calls Utils.setActiveLanguage before building its controls; OK just closes it.
''' </summary>
Public Class dlgSettingName

    Public Sub New()
        Call Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub
End Class
