Partial Public Class dlgBadSelection

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

        ' Must run before InitializeComponent, which applies the form's localized resources.
        Utils.setActiveLanguage()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


End Class
