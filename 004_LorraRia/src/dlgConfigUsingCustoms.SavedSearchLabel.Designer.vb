Partial Class dlgConfigUsingCustoms
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblSavedSearch As System.Windows.Forms.ToolStripLabel

    'The label of ComboSavedSearch, right before it in the tool strip, added once before the first Load.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblSavedSearch Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgConfigUsingCustoms))
            Me.lblSavedSearch = New System.Windows.Forms.ToolStripLabel()
            '
            'lblSavedSearch
            '
            resources.ApplyResources(Me.lblSavedSearch, "lblSavedSearch")
            Me.lblSavedSearch.Name = "lblSavedSearch"
            Me.ToolStripSearchOptions.Items.Insert(Me.ToolStripSearchOptions.Items.IndexOf(Me.ComboSavedSearch), Me.lblSavedSearch)
        End If
        MyBase.OnLoad(e)
    End Sub
End Class
