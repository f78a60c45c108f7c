Partial Public Class dlgFasteners

    ' What the callers hand the dialog before Show (Placement.OnDragDropCreateFasteners and each
    ' fastener's DblClick).
    Public WriteOnly Property LicenseExpired As Boolean
        Set(value As Boolean)
            m_bLicenseExpired = value
        End Set
    End Property

    Public WriteOnly Property OnEdit As Boolean
        Set(value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    Public WriteOnly Property ComponentToEdit As Object
        Set(value As Object)
            m_cCompToEdit = value
        End Set
    End Property

    Public WriteOnly Property PartToEdit As Object
        Set(value As Object)
            m_objShapePart = value
        End Set
    End Property

    Public WriteOnly Property Placement As Placement
        Set(value As Placement)
            m_cPlacement = value
        End Set
    End Property

    ' The type pictures are those of the option buttons of each tab (OptBolt0, OptScrew0, ...).
    Private Function getOptionImage(ByVal strName As String, ByVal i As Integer) As Image
        Dim ctl() As Control = Me.Controls.Find(strName & i, True)
        If ctl.Length = 0 Then Return Nothing
        Return CType(ctl(0), Object).Image
    End Function

    Friend Function getBoltImage(ByVal i As Integer) As Image
        Return getOptionImage("OptBolt", i)
    End Function

    Friend Function getScrewImage(ByVal i As Integer) As Image
        Return getOptionImage("OptScrew", i)
    End Function

    Friend Function getScrewNDImage(ByVal i As Integer) As Image
        Return getOptionImage("OptScrewND", i)
    End Function

    Friend Function getWasherImage(ByVal i As Integer) As Image
        Return getOptionImage("OptWasher", i)
    End Function

    Friend Function getNutImage(ByVal i As Integer) As Image
        Return getOptionImage("OptNut", i)
    End Function

    ' The norms of the chosen family (the selected tab: bolt 0 ... nut 4) and component type.
    Private Sub populateComboNormative()
        m_iIDFamily = TabTypes.SelectedTab.Index
        DataUtils.populateComboNormative(Utils.GetLibraryDataFolder(m_iIDNorma) & Utils.GetLibraryINIFile(m_iIDFamily), m_iIDComponent, ComboNormative)
        ' The first norm of the type is chosen (its sizes and materials follow); Load's settings may choose another.
        If ComboNormative.Items.Count > 0 Then ComboNormative.SelectedIndex = 0 Else ComboNormative_SelectedIndexChanged(ComboNormative, EventArgs.Empty)
    End Sub
End Class
