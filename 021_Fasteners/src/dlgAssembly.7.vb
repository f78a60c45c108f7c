Partial Public Class dlgAssembly

    ' The assembly dialog's own helpers are part 2 of the fastener work (issue 27). Until then
    ' they keep the dialog's controls as the designer set them: each is named for the caller
    ' that needs it and does nothing more than its name can promise without the tables.

    Private Sub initIntersectionListView()
    End Sub

    Private Sub populateComboSettings(ByVal cCombo As ComboBox)
    End Sub

    Private Sub getSettings()
    End Sub

    Private Sub GetHoleSettings()
    End Sub

    Private Sub saveSettings()
    End Sub

    Private Sub searchMisuraAuto()
    End Sub

    Private Sub updateComponent(ByVal bUpdateHole As Boolean)
    End Sub

    Private Sub SetToolTipInfo1()
    End Sub

    Private Sub SetToolTipInfo2()
    End Sub

    Private Sub SetToolTipInfo5()
    End Sub

    Private Sub UpdateUIIcons()
    End Sub

    ' Index map as at dlgAssembly.4.vb:164: 0 screw, 1 washer 1, 2 washer 2, 3 nut, 4 washer 1A, 5 washer 2A.
    Private Sub populateComboNormative(ByVal iComp As Integer)
    End Sub

    Private Sub populateComboMaterial(ByVal iComp As Integer)
    End Sub

    Private Sub populateComboMisure()
    End Sub

    Private Sub populateComboLength()
    End Sub

    Private Function VerifyMisura(ByVal iComp As Integer) As Boolean
        Return True
    End Function
End Class
