<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPreviewImage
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
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicPreview
        '
        Me.PicPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicPreview.TabIndex = 0
        Me.PicPreview.TabStop = False
        '
        'dlgPreviewImage
        '
        Me.ClientSize = New System.Drawing.Size(400, 400)
        Me.Controls.Add(Me.PicPreview)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPreviewImage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preview"
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox

End Class
