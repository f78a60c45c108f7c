<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgViewCameras
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgViewCameras))
        Me.btnCamera = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tsLblActiveCmd = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsLblPrompt = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsLblSnapInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.TsLblActiveCoord = New System.Windows.Forms.ToolStripStatusLabel
        Me.PanelActiveCamera = New Infragistics.Win.Misc.UltraPanel
        Me.PanelCamera = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ComboNewCameraHeight = New System.Windows.Forms.ComboBox
        Me.ComboNewCameraAngle = New System.Windows.Forms.ComboBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.lblHeigth = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PanelParams = New System.Windows.Forms.Panel
        Me.ToggleLockToHeight = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtCameraName = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TrackLookAt = New System.Windows.Forms.TrackBar
        Me.TrackHeight = New System.Windows.Forms.TrackBar
        Me.TrackRotation = New System.Windows.Forms.TrackBar
        Me.TrackAngle = New System.Windows.Forms.TrackBar
        Me.ComboCameraHeight = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboCameraLookAt = New System.Windows.Forms.ComboBox
        Me.ComboCameraAngle = New System.Windows.Forms.ComboBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.lblLookAtZ = New System.Windows.Forms.Label
        Me.LblZRot = New System.Windows.Forms.Label
        Me.UDZRotation = New System.Windows.Forms.NumericUpDown
        Me.lblAngle = New System.Windows.Forms.Label
        Me.ComboCameraList = New System.Windows.Forms.ComboBox
        Me.UltraSplitter1 = New Infragistics.Win.Misc.UltraSplitter
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolMain = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.tsZoomWin = New System.Windows.Forms.ToolStripButton
        Me.tsZoomFit = New System.Windows.Forms.ToolStripButton
        Me.tsBtnZoomDown = New System.Windows.Forms.ToolStripButton
        Me.tsBtnZoomUp = New System.Windows.Forms.ToolStripButton
        Me.tsTop = New System.Windows.Forms.ToolStripButton
        Me.tsFront = New System.Windows.Forms.ToolStripButton
        Me.tsRight = New System.Windows.Forms.ToolStripButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SketcherCtrl = New DalneRia.SketcherCtrl
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PanelActiveCamera.ClientArea, System.Windows.Forms.Control).SuspendLayout()
        Me.PanelActiveCamera.SuspendLayout()
        Me.PanelCamera.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelParams.SuspendLayout()
        CType(Me.ToggleLockToHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackLookAt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UDZRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolMain.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCamera
        '
        Me.btnCamera.FlatAppearance.BorderSize = 0
        Me.btnCamera.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCamera.Image = My.Resources.Resources._023
        Me.btnCamera.Location = New System.Drawing.Point(3, 3)
        Me.btnCamera.Name = "btnCamera"
        Me.btnCamera.Size = New System.Drawing.Size(38, 33)
        Me.btnCamera.TabIndex = 38
        Me.btnCamera.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLblActiveCmd, Me.tsLblPrompt, Me.tsLblSnapInfo, Me.TsLblActiveCoord})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 557)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(645, 22)
        Me.StatusStrip1.TabIndex = 45
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsLblActiveCmd
        '
        Me.tsLblActiveCmd.AutoSize = False
        Me.tsLblActiveCmd.Name = "tsLblActiveCmd"
        Me.tsLblActiveCmd.Size = New System.Drawing.Size(190, 17)
        Me.tsLblActiveCmd.Text = "Active Command                         "
        Me.tsLblActiveCmd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsLblPrompt
        '
        Me.tsLblPrompt.Name = "tsLblPrompt"
        Me.tsLblPrompt.Size = New System.Drawing.Size(95, 17)
        Me.tsLblPrompt.Text = "    Active Prompt"
        Me.tsLblPrompt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsLblSnapInfo
        '
        Me.tsLblSnapInfo.Name = "tsLblSnapInfo"
        Me.tsLblSnapInfo.Size = New System.Drawing.Size(19, 17)
        Me.tsLblSnapInfo.Text = "    "
        '
        'TsLblActiveCoord
        '
        Me.TsLblActiveCoord.Name = "TsLblActiveCoord"
        Me.TsLblActiveCoord.Size = New System.Drawing.Size(16, 17)
        Me.TsLblActiveCoord.Text = "   "
        '
        'PanelActiveCamera
        '
        '
        'PanelActiveCamera.ClientArea
        '
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.PanelCamera)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.PanelParams)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.ComboCameraList)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.btnCamera)
        Me.PanelActiveCamera.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelActiveCamera.Location = New System.Drawing.Point(0, 0)
        Me.PanelActiveCamera.Name = "PanelActiveCamera"
        Me.PanelActiveCamera.Size = New System.Drawing.Size(211, 557)
        Me.PanelActiveCamera.TabIndex = 46
        '
        'PanelCamera
        '
        Me.PanelCamera.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCamera.Controls.Add(Me.GroupBox2)
        Me.PanelCamera.Location = New System.Drawing.Point(4, 402)
        Me.PanelCamera.Name = "PanelCamera"
        Me.PanelCamera.Size = New System.Drawing.Size(154, 135)
        Me.PanelCamera.TabIndex = 49
        Me.PanelCamera.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ComboNewCameraHeight)
        Me.GroupBox2.Controls.Add(Me.ComboNewCameraAngle)
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.PictureBox3)
        Me.GroupBox2.Controls.Add(Me.lblHeigth)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(146, 127)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Set Camera"
        '
        'ComboNewCameraHeight
        '
        Me.ComboNewCameraHeight.FormattingEnabled = True
        Me.ComboNewCameraHeight.Location = New System.Drawing.Point(64, 88)
        Me.ComboNewCameraHeight.Name = "ComboNewCameraHeight"
        Me.ComboNewCameraHeight.Size = New System.Drawing.Size(75, 21)
        Me.ComboNewCameraHeight.TabIndex = 50
        '
        'ComboNewCameraAngle
        '
        Me.ComboNewCameraAngle.FormattingEnabled = True
        Me.ComboNewCameraAngle.Items.AddRange(New Object() {"30", "45", "60", "90", "120", "130"})
        Me.ComboNewCameraAngle.Location = New System.Drawing.Point(64, 41)
        Me.ComboNewCameraAngle.Name = "ComboNewCameraAngle"
        Me.ComboNewCameraAngle.Size = New System.Drawing.Size(75, 21)
        Me.ComboNewCameraAngle.TabIndex = 49
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.A_omino
        Me.PictureBox2.Location = New System.Drawing.Point(24, 37)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox2.TabIndex = 18
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.H_omino
        Me.PictureBox3.Location = New System.Drawing.Point(24, 86)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox3.TabIndex = 17
        Me.PictureBox3.TabStop = False
        '
        'lblHeigth
        '
        Me.lblHeigth.AutoSize = True
        Me.lblHeigth.Location = New System.Drawing.Point(7, 69)
        Me.lblHeigth.Name = "lblHeigth"
        Me.lblHeigth.Size = New System.Drawing.Size(38, 13)
        Me.lblHeigth.TabIndex = 16
        Me.lblHeigth.Text = "Heigth"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Angle"
        '
        'PanelParams
        '
        Me.PanelParams.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelParams.Controls.Add(Me.ToggleLockToHeight)
        Me.PanelParams.Controls.Add(Me.Label3)
        Me.PanelParams.Controls.Add(Me.txtCameraName)
        Me.PanelParams.Controls.Add(Me.PictureBox1)
        Me.PanelParams.Controls.Add(Me.TrackLookAt)
        Me.PanelParams.Controls.Add(Me.TrackHeight)
        Me.PanelParams.Controls.Add(Me.TrackRotation)
        Me.PanelParams.Controls.Add(Me.TrackAngle)
        Me.PanelParams.Controls.Add(Me.ComboCameraHeight)
        Me.PanelParams.Controls.Add(Me.Label1)
        Me.PanelParams.Controls.Add(Me.ComboCameraLookAt)
        Me.PanelParams.Controls.Add(Me.ComboCameraAngle)
        Me.PanelParams.Controls.Add(Me.PictureBox4)
        Me.PanelParams.Controls.Add(Me.PictureBox5)
        Me.PanelParams.Controls.Add(Me.PictureBox6)
        Me.PanelParams.Controls.Add(Me.lblLookAtZ)
        Me.PanelParams.Controls.Add(Me.LblZRot)
        Me.PanelParams.Controls.Add(Me.UDZRotation)
        Me.PanelParams.Controls.Add(Me.lblAngle)
        Me.PanelParams.Enabled = False
        Me.PanelParams.Location = New System.Drawing.Point(1, 69)
        Me.PanelParams.Name = "PanelParams"
        Me.PanelParams.Size = New System.Drawing.Size(204, 323)
        Me.PanelParams.TabIndex = 51
        '
        'ToggleLockToHeight
        '
        Appearance17.Image = My.Resources.Resources.lock_open
        Appearance17.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance17.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.ToggleLockToHeight.Appearance = Appearance17
        Me.ToggleLockToHeight.BackColor = System.Drawing.Color.Transparent
        Me.ToggleLockToHeight.BackColorInternal = System.Drawing.Color.Transparent
        Me.ToggleLockToHeight.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Appearance18.Image = My.Resources.Resources.lock
        Appearance18.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance18.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.ToggleLockToHeight.CheckedAppearance = Appearance18
        Me.ToggleLockToHeight.Location = New System.Drawing.Point(40, 265)
        Me.ToggleLockToHeight.Name = "ToggleLockToHeight"
        Me.ToggleLockToHeight.Size = New System.Drawing.Size(24, 22)
        Me.ToggleLockToHeight.Style = Infragistics.Win.EditCheckStyle.Button
        Me.ToggleLockToHeight.TabIndex = 52
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(62, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 13)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "Active Camera"
        '
        'txtCameraName
        '
        Me.txtCameraName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCameraName.Location = New System.Drawing.Point(10, 26)
        Me.txtCameraName.Name = "txtCameraName"
        Me.txtCameraName.Size = New System.Drawing.Size(186, 20)
        Me.txtCameraName.TabIndex = 50
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(10, 196)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox1.TabIndex = 65
        Me.PictureBox1.TabStop = False
        '
        'TrackLookAt
        '
        Me.TrackLookAt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrackLookAt.AutoSize = False
        Me.TrackLookAt.Location = New System.Drawing.Point(2, 292)
        Me.TrackLookAt.Maximum = 2000
        Me.TrackLookAt.Minimum = 500
        Me.TrackLookAt.Name = "TrackLookAt"
        Me.TrackLookAt.Size = New System.Drawing.Size(205, 28)
        Me.TrackLookAt.SmallChange = 10
        Me.TrackLookAt.TabIndex = 72
        Me.TrackLookAt.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackLookAt.Value = 500
        '
        'TrackHeight
        '
        Me.TrackHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrackHeight.AutoSize = False
        Me.TrackHeight.Location = New System.Drawing.Point(2, 228)
        Me.TrackHeight.Maximum = 2000
        Me.TrackHeight.Minimum = 500
        Me.TrackHeight.Name = "TrackHeight"
        Me.TrackHeight.Size = New System.Drawing.Size(205, 28)
        Me.TrackHeight.SmallChange = 10
        Me.TrackHeight.TabIndex = 70
        Me.TrackHeight.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackHeight.Value = 500
        '
        'TrackRotation
        '
        Me.TrackRotation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrackRotation.AutoSize = False
        Me.TrackRotation.LargeChange = 1
        Me.TrackRotation.Location = New System.Drawing.Point(2, 155)
        Me.TrackRotation.Maximum = 3600
        Me.TrackRotation.Name = "TrackRotation"
        Me.TrackRotation.Size = New System.Drawing.Size(205, 28)
        Me.TrackRotation.TabIndex = 71
        Me.TrackRotation.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackAngle
        '
        Me.TrackAngle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrackAngle.AutoSize = False
        Me.TrackAngle.Location = New System.Drawing.Point(2, 83)
        Me.TrackAngle.Maximum = 90
        Me.TrackAngle.Minimum = 30
        Me.TrackAngle.Name = "TrackAngle"
        Me.TrackAngle.Size = New System.Drawing.Size(205, 28)
        Me.TrackAngle.SmallChange = 10
        Me.TrackAngle.TabIndex = 57
        Me.TrackAngle.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackAngle.Value = 30
        '
        'ComboCameraHeight
        '
        Me.ComboCameraHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboCameraHeight.FormattingEnabled = True
        Me.ComboCameraHeight.Location = New System.Drawing.Point(130, 204)
        Me.ComboCameraHeight.Name = "ComboCameraHeight"
        Me.ComboCameraHeight.Size = New System.Drawing.Size(66, 21)
        Me.ComboCameraHeight.Sorted = True
        Me.ComboCameraHeight.TabIndex = 68
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(76, 207)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 61
        Me.Label1.Text = "Heigth"
        '
        'ComboCameraLookAt
        '
        Me.ComboCameraLookAt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboCameraLookAt.FormattingEnabled = True
        Me.ComboCameraLookAt.Location = New System.Drawing.Point(130, 268)
        Me.ComboCameraLookAt.Name = "ComboCameraLookAt"
        Me.ComboCameraLookAt.Size = New System.Drawing.Size(66, 21)
        Me.ComboCameraLookAt.Sorted = True
        Me.ComboCameraLookAt.TabIndex = 69
        '
        'ComboCameraAngle
        '
        Me.ComboCameraAngle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboCameraAngle.FormattingEnabled = True
        Me.ComboCameraAngle.Items.AddRange(New Object() {"30", "45", "60", "70", "90"})
        Me.ComboCameraAngle.Location = New System.Drawing.Point(130, 59)
        Me.ComboCameraAngle.Name = "ComboCameraAngle"
        Me.ComboCameraAngle.Size = New System.Drawing.Size(66, 21)
        Me.ComboCameraAngle.TabIndex = 67
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(10, 51)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox4.TabIndex = 66
        Me.PictureBox4.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(11, 263)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox5.TabIndex = 64
        Me.PictureBox5.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(10, 127)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox6.TabIndex = 56
        Me.PictureBox6.TabStop = False
        '
        'lblLookAtZ
        '
        Me.lblLookAtZ.AutoSize = True
        Me.lblLookAtZ.Location = New System.Drawing.Point(70, 271)
        Me.lblLookAtZ.Name = "lblLookAtZ"
        Me.lblLookAtZ.Size = New System.Drawing.Size(44, 13)
        Me.lblLookAtZ.TabIndex = 63
        Me.lblLookAtZ.Text = "X Angle"
        '
        'LblZRot
        '
        Me.LblZRot.AutoSize = True
        Me.LblZRot.Location = New System.Drawing.Point(67, 135)
        Me.LblZRot.Name = "LblZRot"
        Me.LblZRot.Size = New System.Drawing.Size(47, 13)
        Me.LblZRot.TabIndex = 62
        Me.LblZRot.Text = "Rotation"
        '
        'UDZRotation
        '
        Me.UDZRotation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UDZRotation.Location = New System.Drawing.Point(130, 133)
        Me.UDZRotation.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.UDZRotation.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.UDZRotation.Name = "UDZRotation"
        Me.UDZRotation.Size = New System.Drawing.Size(66, 20)
        Me.UDZRotation.TabIndex = 59
        '
        'lblAngle
        '
        Me.lblAngle.AutoSize = True
        Me.lblAngle.Location = New System.Drawing.Point(80, 62)
        Me.lblAngle.Name = "lblAngle"
        Me.lblAngle.Size = New System.Drawing.Size(34, 13)
        Me.lblAngle.TabIndex = 60
        Me.lblAngle.Text = "Angle"
        '
        'ComboCameraList
        '
        Me.ComboCameraList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCameraList.FormattingEnabled = True
        Me.ComboCameraList.Location = New System.Drawing.Point(45, 10)
        Me.ComboCameraList.Name = "ComboCameraList"
        Me.ComboCameraList.Size = New System.Drawing.Size(160, 21)
        Me.ComboCameraList.TabIndex = 50
        '
        'UltraSplitter1
        '
        Me.UltraSplitter1.Location = New System.Drawing.Point(211, 0)
        Me.UltraSplitter1.Name = "UltraSplitter1"
        Me.UltraSplitter1.RestoreExtent = 211
        Me.UltraSplitter1.Size = New System.Drawing.Size(7, 557)
        Me.UltraSplitter1.TabIndex = 47
        '
        'Timer
        '
        Me.Timer.Interval = 700
        '
        'ToolMain
        '
        Me.ToolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolMain.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.tsZoomWin, Me.tsZoomFit, Me.tsBtnZoomDown, Me.tsBtnZoomUp, Me.tsTop, Me.tsFront, Me.tsRight})
        Me.ToolMain.Location = New System.Drawing.Point(218, 0)
        Me.ToolMain.Name = "ToolMain"
        Me.ToolMain.Size = New System.Drawing.Size(427, 39)
        Me.ToolMain.TabIndex = 54
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 36)
        Me.ToolStripButton1.Text = "About..."
        '
        'tsZoomWin
        '
        Me.tsZoomWin.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsZoomWin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsZoomWin.Image = My.Resources.Resources._017
        Me.tsZoomWin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsZoomWin.Name = "tsZoomWin"
        Me.tsZoomWin.Size = New System.Drawing.Size(36, 36)
        Me.tsZoomWin.ToolTipText = "Zoom a Window"
        '
        'tsZoomFit
        '
        Me.tsZoomFit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsZoomFit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsZoomFit.Image = My.Resources.Resources._016
        Me.tsZoomFit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsZoomFit.Name = "tsZoomFit"
        Me.tsZoomFit.Size = New System.Drawing.Size(36, 36)
        Me.tsZoomFit.ToolTipText = "Fit View"
        '
        'tsBtnZoomDown
        '
        Me.tsBtnZoomDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsBtnZoomDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnZoomDown.Image = My.Resources.Resources._015
        Me.tsBtnZoomDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnZoomDown.Name = "tsBtnZoomDown"
        Me.tsBtnZoomDown.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnZoomDown.Text = "Zoom Down"
        '
        'tsBtnZoomUp
        '
        Me.tsBtnZoomUp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsBtnZoomUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnZoomUp.Image = My.Resources.Resources._014
        Me.tsBtnZoomUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnZoomUp.Name = "tsBtnZoomUp"
        Me.tsBtnZoomUp.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnZoomUp.ToolTipText = "Zoom Up"
        '
        'tsTop
        '
        Me.tsTop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTop.Image = CType(resources.GetObject("tsTop.Image"), System.Drawing.Image)
        Me.tsTop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTop.Name = "tsTop"
        Me.tsTop.Size = New System.Drawing.Size(36, 36)
        Me.tsTop.Text = "ToolStripButton2"
        Me.tsTop.Visible = False
        '
        'tsFront
        '
        Me.tsFront.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsFront.Image = CType(resources.GetObject("tsFront.Image"), System.Drawing.Image)
        Me.tsFront.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsFront.Name = "tsFront"
        Me.tsFront.Size = New System.Drawing.Size(36, 36)
        Me.tsFront.Text = "ToolStripButton2"
        Me.tsFront.Visible = False
        '
        'tsRight
        '
        Me.tsRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsRight.Image = CType(resources.GetObject("tsRight.Image"), System.Drawing.Image)
        Me.tsRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsRight.Name = "tsRight"
        Me.tsRight.Size = New System.Drawing.Size(36, 36)
        Me.tsRight.Text = "ToolStripButton2"
        Me.tsRight.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SketcherCtrl)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(218, 39)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(427, 518)
        Me.Panel1.TabIndex = 55
        '
        'SketcherCtrl
        '
        Me.SketcherCtrl.ActiveCamera = Nothing
        Me.SketcherCtrl.BackColor = System.Drawing.SystemColors.Control
        Me.SketcherCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SketcherCtrl.Location = New System.Drawing.Point(0, 0)
        Me.SketcherCtrl.Name = "SketcherCtrl"
        Me.SketcherCtrl.Size = New System.Drawing.Size(427, 518)
        Me.SketcherCtrl.TabIndex = 48
        Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Centimeters
        '
        'dlgViewCameras
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 579)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolMain)
        Me.Controls.Add(Me.UltraSplitter1)
        Me.Controls.Add(Me.PanelActiveCamera)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgViewCameras"
        Me.Text = "DalneRia "
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PanelActiveCamera.ClientArea, System.Windows.Forms.Control).ResumeLayout(False)
        Me.PanelActiveCamera.ResumeLayout(False)
        Me.PanelCamera.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelParams.ResumeLayout(False)
        Me.PanelParams.PerformLayout()
        CType(Me.ToggleLockToHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackLookAt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackRotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackAngle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UDZRotation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolMain.ResumeLayout(False)
        Me.ToolMain.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCamera As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsLblActiveCmd As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsLblPrompt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsLblSnapInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TsLblActiveCoord As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PanelActiveCamera As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraSplitter1 As Infragistics.Win.Misc.UltraSplitter
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents PanelCamera As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboNewCameraHeight As System.Windows.Forms.ComboBox
    Friend WithEvents ComboNewCameraAngle As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblHeigth As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboCameraList As System.Windows.Forms.ComboBox
    Friend WithEvents txtCameraName As System.Windows.Forms.TextBox
    Friend WithEvents PanelParams As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TrackLookAt As System.Windows.Forms.TrackBar
    Friend WithEvents TrackHeight As System.Windows.Forms.TrackBar
    Friend WithEvents TrackRotation As System.Windows.Forms.TrackBar
    Friend WithEvents TrackAngle As System.Windows.Forms.TrackBar
    Friend WithEvents ComboCameraHeight As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboCameraLookAt As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCameraAngle As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents lblLookAtZ As System.Windows.Forms.Label
    Friend WithEvents LblZRot As System.Windows.Forms.Label
    Friend WithEvents UDZRotation As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblAngle As System.Windows.Forms.Label
    Friend WithEvents ToggleLockToHeight As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents SketcherCtrl As DalneRia.SketcherCtrl
    Friend WithEvents ToolMain As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsZoomWin As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsZoomFit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnZoomDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnZoomUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tsTop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsFront As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsRight As System.Windows.Forms.ToolStripButton
End Class
