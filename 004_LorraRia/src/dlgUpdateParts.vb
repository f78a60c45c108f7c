Public Class dlgUpdateParts

    Sub New()
        ' Must run before InitializeComponent, which applies the localized resources to the
        ' controls.
        Call Utils.setActiveLanguage()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Me.Close()
    End Sub


    Private Sub dlgUpdateParts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
