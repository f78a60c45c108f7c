<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgImageMgr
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
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsScene = New System.Windows.Forms.ToolStripButton()
        Me.tsSelection = New System.Windows.Forms.ToolStripButton()
        Me.tsScreen = New System.Windows.Forms.ToolStripButton()
        Me.tsCopy = New System.Windows.Forms.ToolStripButton()
        Me.tsSave = New System.Windows.Forms.ToolStripButton()
        Me.tsPaint = New System.Windows.Forms.ToolStripButton()
        Me.tsCrop = New System.Windows.Forms.ToolStripButton()
        Me.tsSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PicBox = New System.Windows.Forms.PictureBox()
        Me.pnlAdjust = New System.Windows.Forms.Panel()
        Me.optColour = New System.Windows.Forms.RadioButton()
        Me.optGrey = New System.Windows.Forms.RadioButton()
        Me.optSepia = New System.Windows.Forms.RadioButton()
        Me.lblRed = New System.Windows.Forms.Label()
        Me.trkRed = New System.Windows.Forms.TrackBar()
        Me.lblGreen = New System.Windows.Forms.Label()
        Me.trkGreen = New System.Windows.Forms.TrackBar()
        Me.lblBlue = New System.Windows.Forms.Label()
        Me.trkBlue = New System.Windows.Forms.TrackBar()
        Me.lblBrightness = New System.Windows.Forms.Label()
        Me.trkBrightness = New System.Windows.Forms.TrackBar()
        Me.lblGamma = New System.Windows.Forms.Label()
        Me.trkGamma = New System.Windows.Forms.TrackBar()
        Me.ssMain = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.PicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAdjust.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsScene, Me.tsSelection, Me.tsScreen, Me.tsSep1, Me.tsCopy, Me.tsSave, Me.tsPaint, Me.tsSep2, Me.tsCrop})
        Me.tsMain.Name = "tsMain"
        Me.tsScene.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsScene.Name = "tsScene"
        Me.tsScene.Text = "Scene / drawing"
        Me.tsSelection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsSelection.Name = "tsSelection"
        Me.tsSelection.Text = "Selection"
        Me.tsScreen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsScreen.Name = "tsScreen"
        Me.tsScreen.Text = "Window"
        Me.tsCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsCopy.Name = "tsCopy"
        Me.tsCopy.Text = "Copy"
        Me.tsSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsSave.Name = "tsSave"
        Me.tsSave.Text = "Save..."
        Me.tsPaint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsPaint.Name = "tsPaint"
        Me.tsPaint.Text = "Paint"
        Me.tsCrop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsCrop.Name = "tsCrop"
        Me.tsCrop.Text = "Crop"
        '
        'PicBox
        '
        Me.PicBox.BackColor = System.Drawing.Color.White
        Me.PicBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicBox.Name = "PicBox"
        Me.PicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicBox.TabStop = False
        '
        'pnlAdjust
        '
        Me.pnlAdjust.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlAdjust.Name = "pnlAdjust"
        Me.pnlAdjust.Width = 200
        Me.optColour.Location = New System.Drawing.Point(8, 8)
        Me.optColour.AutoSize = True
        Me.optColour.Name = "optColour"
        Me.optColour.Text = "Colour"
        Me.optGrey.Location = New System.Drawing.Point(8, 32)
        Me.optGrey.AutoSize = True
        Me.optGrey.Name = "optGrey"
        Me.optGrey.Text = "Grey"
        Me.optSepia.Location = New System.Drawing.Point(8, 56)
        Me.optSepia.AutoSize = True
        Me.optSepia.Name = "optSepia"
        Me.optSepia.Text = "Sepia"
        Me.lblRed.Location = New System.Drawing.Point(8, 88)
        Me.lblRed.AutoSize = True
        Me.lblRed.Name = "lblRed"
        Me.lblRed.Text = "Red"
        Me.trkRed.Location = New System.Drawing.Point(8, 106)
        Me.trkRed.Size = New System.Drawing.Size(184, 45)
        Me.trkRed.Minimum = 0
        Me.trkRed.Maximum = 200
        Me.trkRed.TickFrequency = 10
        Me.trkRed.Value = 100
        Me.trkRed.Name = "trkRed"
        Me.lblGreen.Location = New System.Drawing.Point(8, 156)
        Me.lblGreen.AutoSize = True
        Me.lblGreen.Name = "lblGreen"
        Me.lblGreen.Text = "Green"
        Me.trkGreen.Location = New System.Drawing.Point(8, 174)
        Me.trkGreen.Size = New System.Drawing.Size(184, 45)
        Me.trkGreen.Minimum = 0
        Me.trkGreen.Maximum = 200
        Me.trkGreen.TickFrequency = 10
        Me.trkGreen.Value = 100
        Me.trkGreen.Name = "trkGreen"
        Me.lblBlue.Location = New System.Drawing.Point(8, 224)
        Me.lblBlue.AutoSize = True
        Me.lblBlue.Name = "lblBlue"
        Me.lblBlue.Text = "Blue"
        Me.trkBlue.Location = New System.Drawing.Point(8, 242)
        Me.trkBlue.Size = New System.Drawing.Size(184, 45)
        Me.trkBlue.Minimum = 0
        Me.trkBlue.Maximum = 200
        Me.trkBlue.TickFrequency = 10
        Me.trkBlue.Value = 100
        Me.trkBlue.Name = "trkBlue"
        Me.lblBrightness.Location = New System.Drawing.Point(8, 292)
        Me.lblBrightness.AutoSize = True
        Me.lblBrightness.Name = "lblBrightness"
        Me.lblBrightness.Text = "Brightness"
        Me.trkBrightness.Location = New System.Drawing.Point(8, 310)
        Me.trkBrightness.Size = New System.Drawing.Size(184, 45)
        Me.trkBrightness.Minimum = 0
        Me.trkBrightness.Maximum = 200
        Me.trkBrightness.TickFrequency = 10
        Me.trkBrightness.Value = 100
        Me.trkBrightness.Name = "trkBrightness"
        Me.lblGamma.Location = New System.Drawing.Point(8, 360)
        Me.lblGamma.AutoSize = True
        Me.lblGamma.Name = "lblGamma"
        Me.lblGamma.Text = "Gamma"
        Me.trkGamma.Location = New System.Drawing.Point(8, 378)
        Me.trkGamma.Size = New System.Drawing.Size(184, 45)
        Me.trkGamma.Minimum = 10
        Me.trkGamma.Maximum = 300
        Me.trkGamma.TickFrequency = 10
        Me.trkGamma.Value = 100
        Me.trkGamma.Name = "trkGamma"
        Me.pnlAdjust.Controls.AddRange(New System.Windows.Forms.Control() {Me.optColour, Me.optGrey, Me.optSepia, Me.lblRed, Me.trkRed, Me.lblGreen, Me.trkGreen, Me.lblBlue, Me.trkBlue, Me.lblBrightness, Me.trkBrightness, Me.lblGamma, Me.trkGamma})
        '
        'ssMain
        '
        Me.ssMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.ssMain.Name = "ssMain"
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Spring = True
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dlgImageMgr
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.PicBox)
        Me.Controls.Add(Me.pnlAdjust)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.ssMain)
        Me.MinimizeBox = False
        Me.Name = "dlgImageMgr"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Image manager"
        CType(Me.PicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAdjust.ResumeLayout(False)
        Me.pnlAdjust.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsScene As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSelection As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsScreen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsPaint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCrop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PicBox As System.Windows.Forms.PictureBox
    Friend WithEvents pnlAdjust As System.Windows.Forms.Panel
    Friend WithEvents optColour As System.Windows.Forms.RadioButton
    Friend WithEvents optGrey As System.Windows.Forms.RadioButton
    Friend WithEvents optSepia As System.Windows.Forms.RadioButton
    Friend WithEvents lblRed As System.Windows.Forms.Label
    Friend WithEvents trkRed As System.Windows.Forms.TrackBar
    Friend WithEvents lblGreen As System.Windows.Forms.Label
    Friend WithEvents trkGreen As System.Windows.Forms.TrackBar
    Friend WithEvents lblBlue As System.Windows.Forms.Label
    Friend WithEvents trkBlue As System.Windows.Forms.TrackBar
    Friend WithEvents lblBrightness As System.Windows.Forms.Label
    Friend WithEvents trkBrightness As System.Windows.Forms.TrackBar
    Friend WithEvents lblGamma As System.Windows.Forms.Label
    Friend WithEvents trkGamma As System.Windows.Forms.TrackBar
    Friend WithEvents ssMain As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
End Class
