Partial Class dlgExport3D
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgExport3D))
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem6 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.ListFormat = New System.Windows.Forms.CheckedListBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.ToggleKeepInNativeFolder = New System.Windows.Forms.CheckBox
        Me.BtnBrowse = New System.Windows.Forms.Button
        Me.txtDir = New System.Windows.Forms.TextBox
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.tLblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsLabelCnt = New System.Windows.Forms.ToolStripStatusLabel
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.TabWRML = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.OptionVRML_MAC = New System.Windows.Forms.RadioButton
        Me.OptionVRML_UNIX = New System.Windows.Forms.RadioButton
        Me.OptionVRML_PC = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToggleVRMLCamera = New System.Windows.Forms.CheckBox
        Me.ToggleVRMLGZIP = New System.Windows.Forms.CheckBox
        Me.ToggleVRMLMinFile = New System.Windows.Forms.CheckBox
        Me.ToggleVRMLGroupBymaterial = New System.Windows.Forms.CheckBox
        Me.ToggleVRMLConvex = New System.Windows.Forms.CheckBox
        Me.ToggleVRMLBackground = New System.Windows.Forms.CheckBox
        Me.ToggleVRMLLights = New System.Windows.Forms.CheckBox
        Me.ToggleVRML2 = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ComboImgFormat = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.ComboVRMLConvert = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.lblPixelSquare = New System.Windows.Forms.Label
        Me.lblQuality = New System.Windows.Forms.Label
        Me.lblImagesTo = New System.Windows.Forms.Label
        Me.lblConvert = New System.Windows.Forms.Label
        Me.txtQuality = New System.Windows.Forms.TextBox
        Me.txtPixel = New System.Windows.Forms.TextBox
        Me.ToggleVRMLList = New System.Windows.Forms.CheckBox
        Me.ToggleVRMLRedimPixel = New System.Windows.Forms.CheckBox
        Me.ToggleVRMLImagesDirectory = New System.Windows.Forms.CheckBox
        Me.ToggleVRMLTextures = New System.Windows.Forms.CheckBox
        Me.ToggleSTLInBinary = New System.Windows.Forms.CheckBox
        Me.OptionSTL_MAC = New System.Windows.Forms.RadioButton
        Me.OptionSTL_UNIX = New System.Windows.Forms.RadioButton
        Me.OptionSTL_PC = New System.Windows.Forms.RadioButton
        Me.Label10 = New System.Windows.Forms.Label
        Me.ToggleIGESExportNURBS = New System.Windows.Forms.CheckBox
        Me.OptionIGESExportCurves = New System.Windows.Forms.RadioButton
        Me.OptionIGESExportTrimSurf = New System.Windows.Forms.RadioButton
        Me.OptionIGESExportSolid = New System.Windows.Forms.RadioButton
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TabFormat = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.ComboACISVersion = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.ComboParasolidVersion = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.ComboStepUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.Label13 = New System.Windows.Forms.Label
        Me.ToggleSTEPFixNames = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ComboStepVersion = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.ComboCustomIGES = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.TabPage11 = New System.Windows.Forms.TabPage
        Me.ToggleOBJ_ExportTextureCoord = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtOBJ_Tessellate = New System.Windows.Forms.TextBox
        Me.ToggleOBJTessellate = New System.Windows.Forms.CheckBox
        Me.ToggleOBJ_WriteManifest = New System.Windows.Forms.CheckBox
        Me.ToggleOBJ_OutputMaterialFile = New System.Windows.Forms.CheckBox
        Me.ToggleOBJ_GroupByMaterial = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.OptionOBJ_MAC = New System.Windows.Forms.RadioButton
        Me.OptionOBJ_PC = New System.Windows.Forms.RadioButton
        Me.OptionOBJ_UNIX = New System.Windows.Forms.RadioButton
        Me.TabPage13 = New System.Windows.Forms.TabPage
        Me.TabPage12 = New System.Windows.Forms.TabPage
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage9 = New System.Windows.Forms.TabPage
        Me.LvFilesToExport = New System.Windows.Forms.ListView
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage10 = New System.Windows.Forms.TabPage
        Me.txtLog = New System.Windows.Forms.TextBox
        Me.btnSelectDrawings = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnInfo = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.ComboApplications = New System.Windows.Forms.ComboBox
        Me.GroupBox4.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.TabWRML.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.ComboImgFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboVRMLConvert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabFormat.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.ComboACISVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.ComboParasolidVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.ComboStepUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboStepVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.ComboCustomIGES, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabPage11.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Name = "Label7"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Name = "Label8"
        '
        'ListFormat
        '
        resources.ApplyResources(Me.ListFormat, "ListFormat")
        Me.ListFormat.FormattingEnabled = True
        Me.ListFormat.Name = "ListFormat"
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.ToggleKeepInNativeFolder)
        Me.GroupBox4.Controls.Add(Me.BtnBrowse)
        Me.GroupBox4.Controls.Add(Me.txtDir)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'ToggleKeepInNativeFolder
        '
        resources.ApplyResources(Me.ToggleKeepInNativeFolder, "ToggleKeepInNativeFolder")
        Me.ToggleKeepInNativeFolder.Name = "ToggleKeepInNativeFolder"
        Me.ToggleKeepInNativeFolder.UseVisualStyleBackColor = True
        '
        'BtnBrowse
        '
        resources.ApplyResources(Me.BtnBrowse, "BtnBrowse")
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.UseVisualStyleBackColor = True
        '
        'txtDir
        '
        resources.ApplyResources(Me.txtDir, "txtDir")
        Me.txtDir.Name = "txtDir"
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tLblStatus, Me.tsLabelCnt})
        Me.StatusStrip.Name = "StatusStrip"
        '
        'tLblStatus
        '
        resources.ApplyResources(Me.tLblStatus, "tLblStatus")
        Me.tLblStatus.Name = "tLblStatus"
        Me.tLblStatus.Spring = True
        '
        'tsLabelCnt
        '
        resources.ApplyResources(Me.tsLabelCnt, "tsLabelCnt")
        Me.tsLabelCnt.Name = "tsLabelCnt"
        '
        'FolderBrowserDialog
        '
        resources.ApplyResources(Me.FolderBrowserDialog, "FolderBrowserDialog")
        '
        'TabWRML
        '
        resources.ApplyResources(Me.TabWRML, "TabWRML")
        Me.TabWRML.Controls.Add(Me.TabPage1)
        Me.TabWRML.Controls.Add(Me.TabPage2)
        Me.TabWRML.Name = "TabWRML"
        Me.TabWRML.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.OptionVRML_MAC)
        Me.TabPage1.Controls.Add(Me.OptionVRML_UNIX)
        Me.TabPage1.Controls.Add(Me.OptionVRML_PC)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.ToggleVRMLCamera)
        Me.TabPage1.Controls.Add(Me.ToggleVRMLGZIP)
        Me.TabPage1.Controls.Add(Me.ToggleVRMLMinFile)
        Me.TabPage1.Controls.Add(Me.ToggleVRMLGroupBymaterial)
        Me.TabPage1.Controls.Add(Me.ToggleVRMLConvex)
        Me.TabPage1.Controls.Add(Me.ToggleVRMLBackground)
        Me.TabPage1.Controls.Add(Me.ToggleVRMLLights)
        Me.TabPage1.Controls.Add(Me.ToggleVRML2)
        Me.TabPage1.Name = "TabPage1"
        '
        'OptionVRML_MAC
        '
        resources.ApplyResources(Me.OptionVRML_MAC, "OptionVRML_MAC")
        Me.OptionVRML_MAC.Name = "OptionVRML_MAC"
        Me.OptionVRML_MAC.UseVisualStyleBackColor = True
        '
        'OptionVRML_UNIX
        '
        resources.ApplyResources(Me.OptionVRML_UNIX, "OptionVRML_UNIX")
        Me.OptionVRML_UNIX.Name = "OptionVRML_UNIX"
        Me.OptionVRML_UNIX.UseVisualStyleBackColor = True
        '
        'OptionVRML_PC
        '
        resources.ApplyResources(Me.OptionVRML_PC, "OptionVRML_PC")
        Me.OptionVRML_PC.Checked = True
        Me.OptionVRML_PC.Name = "OptionVRML_PC"
        Me.OptionVRML_PC.TabStop = True
        Me.OptionVRML_PC.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ToggleVRMLCamera
        '
        resources.ApplyResources(Me.ToggleVRMLCamera, "ToggleVRMLCamera")
        Me.ToggleVRMLCamera.Name = "ToggleVRMLCamera"
        Me.ToggleVRMLCamera.UseVisualStyleBackColor = True
        '
        'ToggleVRMLGZIP
        '
        resources.ApplyResources(Me.ToggleVRMLGZIP, "ToggleVRMLGZIP")
        Me.ToggleVRMLGZIP.Name = "ToggleVRMLGZIP"
        Me.ToggleVRMLGZIP.UseVisualStyleBackColor = True
        '
        'ToggleVRMLMinFile
        '
        resources.ApplyResources(Me.ToggleVRMLMinFile, "ToggleVRMLMinFile")
        Me.ToggleVRMLMinFile.Name = "ToggleVRMLMinFile"
        Me.ToggleVRMLMinFile.UseVisualStyleBackColor = True
        '
        'ToggleVRMLGroupBymaterial
        '
        resources.ApplyResources(Me.ToggleVRMLGroupBymaterial, "ToggleVRMLGroupBymaterial")
        Me.ToggleVRMLGroupBymaterial.Name = "ToggleVRMLGroupBymaterial"
        Me.ToggleVRMLGroupBymaterial.UseVisualStyleBackColor = True
        '
        'ToggleVRMLConvex
        '
        resources.ApplyResources(Me.ToggleVRMLConvex, "ToggleVRMLConvex")
        Me.ToggleVRMLConvex.Name = "ToggleVRMLConvex"
        Me.ToggleVRMLConvex.UseVisualStyleBackColor = True
        '
        'ToggleVRMLBackground
        '
        resources.ApplyResources(Me.ToggleVRMLBackground, "ToggleVRMLBackground")
        Me.ToggleVRMLBackground.Name = "ToggleVRMLBackground"
        Me.ToggleVRMLBackground.UseVisualStyleBackColor = True
        '
        'ToggleVRMLLights
        '
        resources.ApplyResources(Me.ToggleVRMLLights, "ToggleVRMLLights")
        Me.ToggleVRMLLights.Name = "ToggleVRMLLights"
        Me.ToggleVRMLLights.UseVisualStyleBackColor = True
        '
        'ToggleVRML2
        '
        resources.ApplyResources(Me.ToggleVRML2, "ToggleVRML2")
        Me.ToggleVRML2.Name = "ToggleVRML2"
        Me.ToggleVRML2.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.ComboImgFormat)
        Me.TabPage2.Controls.Add(Me.ComboVRMLConvert)
        Me.TabPage2.Controls.Add(Me.lblPixelSquare)
        Me.TabPage2.Controls.Add(Me.lblQuality)
        Me.TabPage2.Controls.Add(Me.lblImagesTo)
        Me.TabPage2.Controls.Add(Me.lblConvert)
        Me.TabPage2.Controls.Add(Me.txtQuality)
        Me.TabPage2.Controls.Add(Me.txtPixel)
        Me.TabPage2.Controls.Add(Me.ToggleVRMLList)
        Me.TabPage2.Controls.Add(Me.ToggleVRMLRedimPixel)
        Me.TabPage2.Controls.Add(Me.ToggleVRMLImagesDirectory)
        Me.TabPage2.Controls.Add(Me.ToggleVRMLTextures)
        Me.TabPage2.Name = "TabPage2"
        '
        'ComboImgFormat
        '
        resources.ApplyResources(Me.ComboImgFormat, "ComboImgFormat")
        Me.ComboImgFormat.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem1.DataValue = "ValueListItem0"
        Me.ComboImgFormat.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1})
        Me.ComboImgFormat.Name = "ComboImgFormat"
        '
        'ComboVRMLConvert
        '
        resources.ApplyResources(Me.ComboVRMLConvert, "ComboVRMLConvert")
        Me.ComboVRMLConvert.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem2.DataValue = "ValueListItem0"
        Me.ComboVRMLConvert.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem2})
        Me.ComboVRMLConvert.Name = "ComboVRMLConvert"
        '
        'lblPixelSquare
        '
        resources.ApplyResources(Me.lblPixelSquare, "lblPixelSquare")
        Me.lblPixelSquare.Name = "lblPixelSquare"
        '
        'lblQuality
        '
        resources.ApplyResources(Me.lblQuality, "lblQuality")
        Me.lblQuality.Name = "lblQuality"
        '
        'lblImagesTo
        '
        resources.ApplyResources(Me.lblImagesTo, "lblImagesTo")
        Me.lblImagesTo.Name = "lblImagesTo"
        '
        'lblConvert
        '
        resources.ApplyResources(Me.lblConvert, "lblConvert")
        Me.lblConvert.Name = "lblConvert"
        '
        'txtQuality
        '
        resources.ApplyResources(Me.txtQuality, "txtQuality")
        Me.txtQuality.Name = "txtQuality"
        '
        'txtPixel
        '
        resources.ApplyResources(Me.txtPixel, "txtPixel")
        Me.txtPixel.Name = "txtPixel"
        '
        'ToggleVRMLList
        '
        resources.ApplyResources(Me.ToggleVRMLList, "ToggleVRMLList")
        Me.ToggleVRMLList.Name = "ToggleVRMLList"
        Me.ToggleVRMLList.UseVisualStyleBackColor = True
        '
        'ToggleVRMLRedimPixel
        '
        resources.ApplyResources(Me.ToggleVRMLRedimPixel, "ToggleVRMLRedimPixel")
        Me.ToggleVRMLRedimPixel.Name = "ToggleVRMLRedimPixel"
        Me.ToggleVRMLRedimPixel.UseVisualStyleBackColor = True
        '
        'ToggleVRMLImagesDirectory
        '
        resources.ApplyResources(Me.ToggleVRMLImagesDirectory, "ToggleVRMLImagesDirectory")
        Me.ToggleVRMLImagesDirectory.Name = "ToggleVRMLImagesDirectory"
        Me.ToggleVRMLImagesDirectory.UseVisualStyleBackColor = True
        '
        'ToggleVRMLTextures
        '
        resources.ApplyResources(Me.ToggleVRMLTextures, "ToggleVRMLTextures")
        Me.ToggleVRMLTextures.Name = "ToggleVRMLTextures"
        Me.ToggleVRMLTextures.UseVisualStyleBackColor = True
        '
        'ToggleSTLInBinary
        '
        resources.ApplyResources(Me.ToggleSTLInBinary, "ToggleSTLInBinary")
        Me.ToggleSTLInBinary.Name = "ToggleSTLInBinary"
        Me.ToggleSTLInBinary.UseVisualStyleBackColor = True
        '
        'OptionSTL_MAC
        '
        resources.ApplyResources(Me.OptionSTL_MAC, "OptionSTL_MAC")
        Me.OptionSTL_MAC.Name = "OptionSTL_MAC"
        Me.OptionSTL_MAC.UseVisualStyleBackColor = True
        '
        'OptionSTL_UNIX
        '
        resources.ApplyResources(Me.OptionSTL_UNIX, "OptionSTL_UNIX")
        Me.OptionSTL_UNIX.Name = "OptionSTL_UNIX"
        Me.OptionSTL_UNIX.UseVisualStyleBackColor = True
        '
        'OptionSTL_PC
        '
        resources.ApplyResources(Me.OptionSTL_PC, "OptionSTL_PC")
        Me.OptionSTL_PC.Checked = True
        Me.OptionSTL_PC.Name = "OptionSTL_PC"
        Me.OptionSTL_PC.TabStop = True
        Me.OptionSTL_PC.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'ToggleIGESExportNURBS
        '
        resources.ApplyResources(Me.ToggleIGESExportNURBS, "ToggleIGESExportNURBS")
        Me.ToggleIGESExportNURBS.Name = "ToggleIGESExportNURBS"
        Me.ToggleIGESExportNURBS.UseVisualStyleBackColor = True
        '
        'OptionIGESExportCurves
        '
        resources.ApplyResources(Me.OptionIGESExportCurves, "OptionIGESExportCurves")
        Me.OptionIGESExportCurves.Name = "OptionIGESExportCurves"
        Me.OptionIGESExportCurves.UseVisualStyleBackColor = True
        '
        'OptionIGESExportTrimSurf
        '
        resources.ApplyResources(Me.OptionIGESExportTrimSurf, "OptionIGESExportTrimSurf")
        Me.OptionIGESExportTrimSurf.Checked = True
        Me.OptionIGESExportTrimSurf.Name = "OptionIGESExportTrimSurf"
        Me.OptionIGESExportTrimSurf.TabStop = True
        Me.OptionIGESExportTrimSurf.UseVisualStyleBackColor = True
        '
        'OptionIGESExportSolid
        '
        resources.ApplyResources(Me.OptionIGESExportSolid, "OptionIGESExportSolid")
        Me.OptionIGESExportSolid.Name = "OptionIGESExportSolid"
        Me.OptionIGESExportSolid.UseVisualStyleBackColor = True
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TabFormat
        '
        resources.ApplyResources(Me.TabFormat, "TabFormat")
        Me.TabFormat.Controls.Add(Me.TabPage3)
        Me.TabFormat.Controls.Add(Me.TabPage4)
        Me.TabFormat.Controls.Add(Me.TabPage5)
        Me.TabFormat.Controls.Add(Me.TabPage6)
        Me.TabFormat.Controls.Add(Me.TabPage7)
        Me.TabFormat.Controls.Add(Me.TabPage8)
        Me.TabFormat.Controls.Add(Me.TabPage11)
        Me.TabFormat.Controls.Add(Me.TabPage13)
        Me.TabFormat.Controls.Add(Me.TabPage12)
        Me.TabFormat.Name = "TabFormat"
        Me.TabFormat.SelectedIndex = 0
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.ComboACISVersion)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Name = "TabPage3"
        '
        'ComboACISVersion
        '
        resources.ApplyResources(Me.ComboACISVersion, "ComboACISVersion")
        Me.ComboACISVersion.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem3.DataValue = "ValueListItem0"
        Me.ComboACISVersion.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem3})
        Me.ComboACISVersion.Name = "ComboACISVersion"
        '
        'TabPage4
        '
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.ComboParasolidVersion)
        Me.TabPage4.Controls.Add(Me.Label8)
        Me.TabPage4.Name = "TabPage4"
        '
        'ComboParasolidVersion
        '
        resources.ApplyResources(Me.ComboParasolidVersion, "ComboParasolidVersion")
        Me.ComboParasolidVersion.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem4.DataValue = "ValueListItem0"
        Me.ComboParasolidVersion.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem4})
        Me.ComboParasolidVersion.Name = "ComboParasolidVersion"
        '
        'TabPage5
        '
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage5.Controls.Add(Me.ComboStepUnit)
        Me.TabPage5.Controls.Add(Me.Label13)
        Me.TabPage5.Controls.Add(Me.ToggleSTEPFixNames)
        Me.TabPage5.Controls.Add(Me.Label5)
        Me.TabPage5.Controls.Add(Me.ComboStepVersion)
        Me.TabPage5.Controls.Add(Me.Label9)
        Me.TabPage5.Name = "TabPage5"
        '
        'ComboStepUnit
        '
        resources.ApplyResources(Me.ComboStepUnit, "ComboStepUnit")
        Me.ComboStepUnit.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem5.DataValue = "ValueListItem0"
        Me.ComboStepUnit.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem5})
        Me.ComboStepUnit.Name = "ComboStepUnit"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'ToggleSTEPFixNames
        '
        resources.ApplyResources(Me.ToggleSTEPFixNames, "ToggleSTEPFixNames")
        Me.ToggleSTEPFixNames.Name = "ToggleSTEPFixNames"
        Me.ToggleSTEPFixNames.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.AutoEllipsis = True
        Me.Label5.Name = "Label5"
        '
        'ComboStepVersion
        '
        resources.ApplyResources(Me.ComboStepVersion, "ComboStepVersion")
        Me.ComboStepVersion.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem6.DataValue = "ValueListItem0"
        Me.ComboStepVersion.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem6})
        Me.ComboStepVersion.Name = "ComboStepVersion"
        '
        'TabPage6
        '
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage6.Controls.Add(Me.ComboCustomIGES)
        Me.TabPage6.Controls.Add(Me.ToggleIGESExportNURBS)
        Me.TabPage6.Controls.Add(Me.Label11)
        Me.TabPage6.Controls.Add(Me.OptionIGESExportCurves)
        Me.TabPage6.Controls.Add(Me.Label12)
        Me.TabPage6.Controls.Add(Me.OptionIGESExportTrimSurf)
        Me.TabPage6.Controls.Add(Me.OptionIGESExportSolid)
        Me.TabPage6.Name = "TabPage6"
        '
        'ComboCustomIGES
        '
        resources.ApplyResources(Me.ComboCustomIGES, "ComboCustomIGES")
        Me.ComboCustomIGES.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem7.DataValue = "ValueListItem0"
        Me.ComboCustomIGES.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem7})
        Me.ComboCustomIGES.Name = "ComboCustomIGES"
        '
        'TabPage7
        '
        resources.ApplyResources(Me.TabPage7, "TabPage7")
        Me.TabPage7.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage7.Controls.Add(Me.TabWRML)
        Me.TabPage7.Name = "TabPage7"
        '
        'TabPage8
        '
        resources.ApplyResources(Me.TabPage8, "TabPage8")
        Me.TabPage8.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage8.Controls.Add(Me.ToggleSTLInBinary)
        Me.TabPage8.Controls.Add(Me.Label10)
        Me.TabPage8.Controls.Add(Me.OptionSTL_MAC)
        Me.TabPage8.Controls.Add(Me.OptionSTL_PC)
        Me.TabPage8.Controls.Add(Me.OptionSTL_UNIX)
        Me.TabPage8.Name = "TabPage8"
        '
        'TabPage11
        '
        resources.ApplyResources(Me.TabPage11, "TabPage11")
        Me.TabPage11.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage11.Controls.Add(Me.ToggleOBJ_ExportTextureCoord)
        Me.TabPage11.Controls.Add(Me.Label4)
        Me.TabPage11.Controls.Add(Me.txtOBJ_Tessellate)
        Me.TabPage11.Controls.Add(Me.ToggleOBJTessellate)
        Me.TabPage11.Controls.Add(Me.ToggleOBJ_WriteManifest)
        Me.TabPage11.Controls.Add(Me.ToggleOBJ_OutputMaterialFile)
        Me.TabPage11.Controls.Add(Me.ToggleOBJ_GroupByMaterial)
        Me.TabPage11.Controls.Add(Me.Label3)
        Me.TabPage11.Controls.Add(Me.OptionOBJ_MAC)
        Me.TabPage11.Controls.Add(Me.OptionOBJ_PC)
        Me.TabPage11.Controls.Add(Me.OptionOBJ_UNIX)
        Me.TabPage11.Name = "TabPage11"
        '
        'ToggleOBJ_ExportTextureCoord
        '
        resources.ApplyResources(Me.ToggleOBJ_ExportTextureCoord, "ToggleOBJ_ExportTextureCoord")
        Me.ToggleOBJ_ExportTextureCoord.Name = "ToggleOBJ_ExportTextureCoord"
        Me.ToggleOBJ_ExportTextureCoord.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'txtOBJ_Tessellate
        '
        resources.ApplyResources(Me.txtOBJ_Tessellate, "txtOBJ_Tessellate")
        Me.txtOBJ_Tessellate.Name = "txtOBJ_Tessellate"
        '
        'ToggleOBJTessellate
        '
        resources.ApplyResources(Me.ToggleOBJTessellate, "ToggleOBJTessellate")
        Me.ToggleOBJTessellate.Name = "ToggleOBJTessellate"
        Me.ToggleOBJTessellate.UseVisualStyleBackColor = True
        '
        'ToggleOBJ_WriteManifest
        '
        resources.ApplyResources(Me.ToggleOBJ_WriteManifest, "ToggleOBJ_WriteManifest")
        Me.ToggleOBJ_WriteManifest.Name = "ToggleOBJ_WriteManifest"
        Me.ToggleOBJ_WriteManifest.UseVisualStyleBackColor = True
        '
        'ToggleOBJ_OutputMaterialFile
        '
        resources.ApplyResources(Me.ToggleOBJ_OutputMaterialFile, "ToggleOBJ_OutputMaterialFile")
        Me.ToggleOBJ_OutputMaterialFile.Name = "ToggleOBJ_OutputMaterialFile"
        Me.ToggleOBJ_OutputMaterialFile.UseVisualStyleBackColor = True
        '
        'ToggleOBJ_GroupByMaterial
        '
        resources.ApplyResources(Me.ToggleOBJ_GroupByMaterial, "ToggleOBJ_GroupByMaterial")
        Me.ToggleOBJ_GroupByMaterial.Name = "ToggleOBJ_GroupByMaterial"
        Me.ToggleOBJ_GroupByMaterial.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'OptionOBJ_MAC
        '
        resources.ApplyResources(Me.OptionOBJ_MAC, "OptionOBJ_MAC")
        Me.OptionOBJ_MAC.Name = "OptionOBJ_MAC"
        Me.OptionOBJ_MAC.UseVisualStyleBackColor = True
        '
        'OptionOBJ_PC
        '
        resources.ApplyResources(Me.OptionOBJ_PC, "OptionOBJ_PC")
        Me.OptionOBJ_PC.Checked = True
        Me.OptionOBJ_PC.Name = "OptionOBJ_PC"
        Me.OptionOBJ_PC.TabStop = True
        Me.OptionOBJ_PC.UseVisualStyleBackColor = True
        '
        'OptionOBJ_UNIX
        '
        resources.ApplyResources(Me.OptionOBJ_UNIX, "OptionOBJ_UNIX")
        Me.OptionOBJ_UNIX.Name = "OptionOBJ_UNIX"
        Me.OptionOBJ_UNIX.UseVisualStyleBackColor = True
        '
        'TabPage13
        '
        resources.ApplyResources(Me.TabPage13, "TabPage13")
        Me.TabPage13.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage13.Name = "TabPage13"
        '
        'TabPage12
        '
        resources.ApplyResources(Me.TabPage12, "TabPage12")
        Me.TabPage12.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage12.Name = "TabPage12"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Controls.Add(Me.TabPage10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage9
        '
        resources.ApplyResources(Me.TabPage9, "TabPage9")
        Me.TabPage9.Controls.Add(Me.LvFilesToExport)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'LvFilesToExport
        '
        resources.ApplyResources(Me.LvFilesToExport, "LvFilesToExport")
        Me.LvFilesToExport.Name = "LvFilesToExport"
        Me.LvFilesToExport.SmallImageList = Me.ImageList
        Me.LvFilesToExport.StateImageList = Me.ImageList
        Me.LvFilesToExport.UseCompatibleStateImageBehavior = False
        Me.LvFilesToExport.View = System.Windows.Forms.View.Details
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "Iron16.ico")
        Me.ImageList.Images.SetKeyName(1, "IronSheet16.ico")
        '
        'TabPage10
        '
        resources.ApplyResources(Me.TabPage10, "TabPage10")
        Me.TabPage10.Controls.Add(Me.txtLog)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'txtLog
        '
        resources.ApplyResources(Me.txtLog, "txtLog")
        Me.txtLog.Name = "txtLog"
        '
        'btnSelectDrawings
        '
        resources.ApplyResources(Me.btnSelectDrawings, "btnSelectDrawings")
        Me.btnSelectDrawings.Image = My.Resources.Resources.Select_File
        Me.btnSelectDrawings.Name = "btnSelectDrawings"
        Me.btnSelectDrawings.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Image = My.Resources.Resources.Cancel1
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Image = My.Resources.Resources.Info
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.Image = My.Resources.Resources.Export_3D
        Me.btnExport.Name = "btnExport"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'ComboApplications
        '
        resources.ApplyResources(Me.ComboApplications, "ComboApplications")
        Me.ComboApplications.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboApplications.FormattingEnabled = True
        Me.ComboApplications.Name = "ComboApplications"
        '
        'dlgExport3D
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ComboApplications)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnSelectDrawings)
        Me.Controls.Add(Me.TabFormat)
        Me.Controls.Add(Me.ListFormat)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.GroupBox4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgExport3D"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.TabWRML.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.ComboImgFormat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboVRMLConvert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabFormat.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.ComboACISVersion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.ComboParasolidVersion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.ComboStepUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboStepVersion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.ComboCustomIGES, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.TabPage11.ResumeLayout(False)
        Me.TabPage11.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
