Partial Class dlgHolesNPT

    'The label of the unit list. The form's Sub New and InitializeComponent are the first
    'designer's, so it is built here, once, when the form first loads.
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.lblUnit Is Nothing Then
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHolesNPT))
            Me.lblUnit = New System.Windows.Forms.Label()
            '
            'lblUnit
            '
            resources.ApplyResources(Me.lblUnit, "lblUnit")
            Me.lblUnit.Name = "lblUnit"
            '
            'GroupData
            '
            Me.GroupData.Controls.Add(Me.lblUnit)
        End If
        MyBase.OnLoad(e)
    End Sub
    Friend WithEvents lblUnit As System.Windows.Forms.Label
End Class
