Partial Class dlgVariables
    Inherits System.Windows.Forms.Form

    Private m_bTextsApplied As Boolean

    'btnOk and btnCancel take their texts, sizes and places from the resources once, before the
    'first Load restores the saved size (they keep their Top, Right anchor). The resources are in
    'the designer's units (6 x 13) and the form has already been scaled to its font, so the two
    'buttons are scaled the same way.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Not m_bTextsApplied Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgVariables))
            Dim factor As System.Drawing.SizeF = New System.Drawing.SizeF(Me.CurrentAutoScaleDimensions.Width / 6.0!, Me.CurrentAutoScaleDimensions.Height / 13.0!)
            resources.ApplyResources(Me.btnOk, "btnOk")
            resources.ApplyResources(Me.btnCancel, "btnCancel")
            Me.btnOk.Scale(factor)
            Me.btnCancel.Scale(factor)
            m_bTextsApplied = True
        End If
        MyBase.OnLoad(e)
    End Sub
End Class
