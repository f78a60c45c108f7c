<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMainRevisionMgr
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblElement = New System.Windows.Forms.Label()
        Me.ListRevisions = New System.Windows.Forms.ListView()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colDate = New System.Windows.Forms.ColumnHeader()
        Me.colUser = New System.Windows.Forms.ColumnHeader()
        Me.colDescr = New System.Windows.Forms.ColumnHeader()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.chkIndexMode = New System.Windows.Forms.CheckBox()
        Me.chkExportImage = New System.Windows.Forms.CheckBox()
        Me.chkTabOrder = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        Me.lblElement.AutoSize = True
        Me.lblElement.Location = New System.Drawing.Point(12, 12)
        Me.lblElement.Text = "Select an element and press Refresh."
        Me.ListRevisions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDate, Me.colUser, Me.colDescr})
        Me.ListRevisions.FullRowSelect = True
        Me.ListRevisions.HideSelection = False
        Me.ListRevisions.Location = New System.Drawing.Point(12, 34)
        Me.ListRevisions.MultiSelect = False
        Me.ListRevisions.Size = New System.Drawing.Size(460, 200)
        Me.ListRevisions.View = System.Windows.Forms.View.Details
        Me.colName.Text = "Revision"
        Me.colDate.Text = "Valid from"
        Me.colDate.Width = 90
        Me.colUser.Text = "User"
        Me.colUser.Width = 90
        Me.colDescr.Text = "Description"
        Me.colDescr.Width = 200
        Me.btnAdd.Location = New System.Drawing.Point(484, 34)
        Me.btnAdd.Size = New System.Drawing.Size(90, 23)
        Me.btnAdd.Text = "Add..."
        Me.btnEdit.Location = New System.Drawing.Point(484, 63)
        Me.btnEdit.Size = New System.Drawing.Size(90, 23)
        Me.btnEdit.Text = "Edit..."
        Me.btnRemove.Location = New System.Drawing.Point(484, 92)
        Me.btnRemove.Size = New System.Drawing.Size(90, 23)
        Me.btnRemove.Text = "Remove"
        Me.btnRemoveAll.Location = New System.Drawing.Point(484, 121)
        Me.btnRemoveAll.Size = New System.Drawing.Size(90, 23)
        Me.btnRemoveAll.Text = "Remove all"
        Me.btnRefresh.Location = New System.Drawing.Point(484, 211)
        Me.btnRefresh.Size = New System.Drawing.Size(90, 23)
        Me.btnRefresh.Text = "Refresh"
        Me.chkIndexMode.AutoSize = True
        Me.chkIndexMode.Location = New System.Drawing.Point(12, 244)
        Me.chkIndexMode.Text = "Number the revisions"
        Me.chkExportImage.AutoSize = True
        Me.chkExportImage.Location = New System.Drawing.Point(180, 244)
        Me.chkExportImage.Text = "Export image"
        Me.chkTabOrder.AutoSize = True
        Me.chkTabOrder.Location = New System.Drawing.Point(320, 244)
        Me.chkTabOrder.Text = "Newest first"
        Me.ClientSize = New System.Drawing.Size(586, 272)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblElement, Me.ListRevisions, Me.btnAdd, Me.btnEdit, Me.btnRemove, Me.btnRemoveAll,
            Me.btnRefresh, Me.chkIndexMode, Me.chkExportImage, Me.chkTabOrder})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Revision manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblElement As System.Windows.Forms.Label
    Friend WithEvents ListRevisions As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescr As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents chkIndexMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkExportImage As System.Windows.Forms.CheckBox
    Friend WithEvents chkTabOrder As System.Windows.Forms.CheckBox
End Class
