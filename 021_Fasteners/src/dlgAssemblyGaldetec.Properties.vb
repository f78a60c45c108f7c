Partial Public Class dlgAssemblyGaldetec

    ' Set by Placement.OnDragDropCreateGALDETECComposition before Show.
    Public WriteOnly Property Placement As Placement
        Set(value As Placement)
            m_cPlacement = value
        End Set
    End Property
End Class
