' Dialog that applies the active language before building its controls.
Imports IPRODeclares

Public Class dlgBadSelection

    Public Sub New()

        Utils.setActiveLanguage()
        InitializeComponent()

    End Sub

End Class
