''' <summary>
''' Asks for a setting name; OK and Cancel close it via their DialogResult values.
''' </summary>
Public Class dlgSettingName


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Utils.setActiveLanguage()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


    Private Sub dlgSettingName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
