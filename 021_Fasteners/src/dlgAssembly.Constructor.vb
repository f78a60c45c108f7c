Partial Public Class dlgAssembly
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Write-only: callers can hand the dialog a Placement but cannot read it back through this
    ''' property.
    ''' </summary>
    Public WriteOnly Property Placement() As Placement
        Set(ByVal value As Placement)
            ' Stored as given, with no check here, so Nothing is accepted and replaces any earlier
            ' value.
            m_cPlacement = value
        End Set
    End Property

    ''' <summary>
    ''' Designer-set captions are applied during InitializeComponent, so the language has to be
    ''' chosen first for those captions to follow it. Nothing in this constructor reapplies them, so
    ''' a language picked later does not reach controls already built.
    ''' </summary>
    Public Sub New()
        'MUST BE CALLED BEFORE InitializeComponent!!
        Utils.setActiveLanguage()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
