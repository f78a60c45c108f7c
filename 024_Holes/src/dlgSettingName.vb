Public Class dlgSettingName

    ''' <summary>
    ''' Language is set first so ApplyResources loads the matching localized texts.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        Utils.setActiveLanguage()
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnOk_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' This closes a modal dialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
