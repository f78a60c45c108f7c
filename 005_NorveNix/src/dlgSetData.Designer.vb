Partial Class dlgSetData
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetData))
        Dim DropDownEditorButton1 As Infragistics.Win.UltraWinEditors.DropDownEditorButton = New Infragistics.Win.UltraWinEditors.DropDownEditorButton()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.TreeMaterial = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ultraGridData = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.PanelCommand = New System.Windows.Forms.Panel()
        Me.btnRefreshParamCols = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboUOM = New System.Windows.Forms.ComboBox()
        Me.btnRemoveCol = New System.Windows.Forms.Button()
        Me.btnRenameCol = New System.Windows.Forms.Button()
        Me.btnDeleteRow = New System.Windows.Forms.Button()
        Me.btnInsertRow = New System.Windows.Forms.Button()
        Me.btnRowDown = New System.Windows.Forms.Button()
        Me.BtnRowUp = New System.Windows.Forms.Button()
        Me.btnColAdd = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSearchFolders = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.GridExcelFields = New System.Windows.Forms.DataGridView()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsLabelStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txtMaterial = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.MenuContextColumn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuContextRow = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PicturePreview = New System.Windows.Forms.PictureBox()
        Me.ImageListMaterial = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripBOMGrid = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ImportFromMSExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFromCSVFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ExportToMSExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton3 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsBtnPreviewPrint = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsBtnImgCreate = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnImgSelect = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnImgPreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsBtnExport2D = New System.Windows.Forms.ToolStripButton()
        Me.UltraGridWordWriter = New Infragistics.Win.UltraWinGrid.WordWriter.UltraGridWordWriter(Me.components)
        Me.UltraGridExcelExporter = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter(Me.components)
        Me.UltraGridDocumentExporter = New Infragistics.Win.UltraWinGrid.DocumentExport.UltraGridDocumentExporter(Me.components)
        Me.PictureMaterial = New System.Windows.Forms.PictureBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabData = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        CType(Me.TreeMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.ultraGridData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelCommand.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.GridExcelFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        CType(Me.txtMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuContextColumn.SuspendLayout()
        Me.MenuContextRow.SuspendLayout()
        CType(Me.PicturePreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripBOMGrid.SuspendLayout()
        CType(Me.PictureMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabData.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeMaterial
        '
        resources.ApplyResources(Me.TreeMaterial, "TreeMaterial")
        Me.TreeMaterial.BorderStyle = Infragistics.Win.UIElementBorderStyle.ThemedForm
        Me.TreeMaterial.Name = "TreeMaterial"
        Me.ToolTip.SetToolTip(Me.TreeMaterial, resources.GetString("TreeMaterial.ToolTip"))
        Me.TreeMaterial.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.FreeForm
        '
        'UltraTabPageControl1
        '
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Controls.Add(Me.ultraGridData)
        Me.UltraTabPageControl1.Controls.Add(Me.PanelCommand)
        Me.UltraTabPageControl1.Controls.Add(Me.btnApply)
        Me.UltraTabPageControl1.Controls.Add(Me.btnInfo)
        Me.UltraTabPageControl1.Controls.Add(Me.btnOk)
        Me.UltraTabPageControl1.Controls.Add(Me.btnCancel)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.ToolTip.SetToolTip(Me.UltraTabPageControl1, resources.GetString("UltraTabPageControl1.ToolTip"))
        '
        'ultraGridData
        '
        resources.ApplyResources(Me.ultraGridData, "ultraGridData")
        Me.ultraGridData.Name = "ultraGridData"
        Me.ToolTip.SetToolTip(Me.ultraGridData, resources.GetString("ultraGridData.ToolTip"))
        '
        'PanelCommand
        '
        resources.ApplyResources(Me.PanelCommand, "PanelCommand")
        Me.PanelCommand.Controls.Add(Me.btnRefreshParamCols)
        Me.PanelCommand.Controls.Add(Me.Label1)
        Me.PanelCommand.Controls.Add(Me.ComboUOM)
        Me.PanelCommand.Controls.Add(Me.btnRemoveCol)
        Me.PanelCommand.Controls.Add(Me.btnRenameCol)
        Me.PanelCommand.Controls.Add(Me.btnDeleteRow)
        Me.PanelCommand.Controls.Add(Me.btnInsertRow)
        Me.PanelCommand.Controls.Add(Me.btnRowDown)
        Me.PanelCommand.Controls.Add(Me.BtnRowUp)
        Me.PanelCommand.Controls.Add(Me.btnColAdd)
        Me.PanelCommand.Name = "PanelCommand"
        Me.ToolTip.SetToolTip(Me.PanelCommand, resources.GetString("PanelCommand.ToolTip"))
        '
        'btnRefreshParamCols
        '
        resources.ApplyResources(Me.btnRefreshParamCols, "btnRefreshParamCols")
        Me.btnRefreshParamCols.FlatAppearance.BorderSize = 0
        Me.btnRefreshParamCols.Image = My.Resources.Resources.table_refresh
        Me.btnRefreshParamCols.Name = "btnRefreshParamCols"
        Me.ToolTip.SetToolTip(Me.btnRefreshParamCols, resources.GetString("btnRefreshParamCols.ToolTip"))
        Me.btnRefreshParamCols.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'ComboUOM
        '
        resources.ApplyResources(Me.ComboUOM, "ComboUOM")
        Me.ComboUOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboUOM.FormattingEnabled = True
        Me.ComboUOM.Items.AddRange(New Object() {resources.GetString("ComboUOM.Items"), resources.GetString("ComboUOM.Items1"), resources.GetString("ComboUOM.Items2"), resources.GetString("ComboUOM.Items3"), resources.GetString("ComboUOM.Items4"), resources.GetString("ComboUOM.Items5")})
        Me.ComboUOM.Name = "ComboUOM"
        Me.ToolTip.SetToolTip(Me.ComboUOM, resources.GetString("ComboUOM.ToolTip"))
        '
        'btnRemoveCol
        '
        resources.ApplyResources(Me.btnRemoveCol, "btnRemoveCol")
        Me.btnRemoveCol.FlatAppearance.BorderSize = 0
        Me.btnRemoveCol.Image = My.Resources.Resources.deletecustom
        Me.btnRemoveCol.Name = "btnRemoveCol"
        Me.ToolTip.SetToolTip(Me.btnRemoveCol, resources.GetString("btnRemoveCol.ToolTip"))
        Me.btnRemoveCol.UseVisualStyleBackColor = True
        '
        'btnRenameCol
        '
        resources.ApplyResources(Me.btnRenameCol, "btnRenameCol")
        Me.btnRenameCol.FlatAppearance.BorderSize = 0
        Me.btnRenameCol.Image = My.Resources.Resources.edititlecolumn
        Me.btnRenameCol.Name = "btnRenameCol"
        Me.ToolTip.SetToolTip(Me.btnRenameCol, resources.GetString("btnRenameCol.ToolTip"))
        Me.btnRenameCol.UseVisualStyleBackColor = True
        '
        'btnDeleteRow
        '
        resources.ApplyResources(Me.btnDeleteRow, "btnDeleteRow")
        Me.btnDeleteRow.FlatAppearance.BorderSize = 0
        Me.btnDeleteRow.Image = My.Resources.Resources.deleterow
        Me.btnDeleteRow.Name = "btnDeleteRow"
        Me.ToolTip.SetToolTip(Me.btnDeleteRow, resources.GetString("btnDeleteRow.ToolTip"))
        Me.btnDeleteRow.UseVisualStyleBackColor = True
        '
        'btnInsertRow
        '
        resources.ApplyResources(Me.btnInsertRow, "btnInsertRow")
        Me.btnInsertRow.FlatAppearance.BorderSize = 0
        Me.btnInsertRow.Image = My.Resources.Resources.AddRow
        Me.btnInsertRow.Name = "btnInsertRow"
        Me.ToolTip.SetToolTip(Me.btnInsertRow, resources.GetString("btnInsertRow.ToolTip"))
        Me.btnInsertRow.UseVisualStyleBackColor = True
        '
        'btnRowDown
        '
        resources.ApplyResources(Me.btnRowDown, "btnRowDown")
        Me.btnRowDown.FlatAppearance.BorderSize = 0
        Me.btnRowDown.Image = My.Resources.Resources.Rowdown
        Me.btnRowDown.Name = "btnRowDown"
        Me.ToolTip.SetToolTip(Me.btnRowDown, resources.GetString("btnRowDown.ToolTip"))
        Me.btnRowDown.UseVisualStyleBackColor = True
        '
        'BtnRowUp
        '
        resources.ApplyResources(Me.BtnRowUp, "BtnRowUp")
        Me.BtnRowUp.FlatAppearance.BorderSize = 0
        Me.BtnRowUp.Image = My.Resources.Resources.Rowup
        Me.BtnRowUp.Name = "BtnRowUp"
        Me.ToolTip.SetToolTip(Me.BtnRowUp, resources.GetString("BtnRowUp.ToolTip"))
        Me.BtnRowUp.UseVisualStyleBackColor = True
        '
        'btnColAdd
        '
        resources.ApplyResources(Me.btnColAdd, "btnColAdd")
        Me.btnColAdd.FlatAppearance.BorderSize = 0
        Me.btnColAdd.Image = My.Resources.Resources.Addcustom
        Me.btnColAdd.Name = "btnColAdd"
        Me.ToolTip.SetToolTip(Me.btnColAdd, resources.GetString("btnColAdd.ToolTip"))
        Me.btnColAdd.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = My.Resources.Resources.Apply
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnApply, resources.GetString("btnApply.ToolTip"))
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = My.Resources.Resources.info
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnInfo, resources.GetString("btnInfo.ToolTip"))
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.Conferma1
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.Resources.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl2
        '
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Controls.Add(Me.Label3)
        Me.UltraTabPageControl2.Controls.Add(Me.txtSearchFolders)
        Me.UltraTabPageControl2.Controls.Add(Me.Label2)
        Me.UltraTabPageControl2.Controls.Add(Me.btnSelectFile)
        Me.UltraTabPageControl2.Controls.Add(Me.GridExcelFields)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.ToolTip.SetToolTip(Me.UltraTabPageControl2, resources.GetString("UltraTabPageControl2.ToolTip"))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.ToolTip.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'txtSearchFolders
        '
        resources.ApplyResources(Me.txtSearchFolders, "txtSearchFolders")
        Me.txtSearchFolders.Name = "txtSearchFolders"
        Me.ToolTip.SetToolTip(Me.txtSearchFolders, resources.GetString("txtSearchFolders.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'btnSelectFile
        '
        resources.ApplyResources(Me.btnSelectFile, "btnSelectFile")
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.ToolTip.SetToolTip(Me.btnSelectFile, resources.GetString("btnSelectFile.ToolTip"))
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'GridExcelFields
        '
        resources.ApplyResources(Me.GridExcelFields, "GridExcelFields")
        Me.GridExcelFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridExcelFields.Name = "GridExcelFields"
        Me.ToolTip.SetToolTip(Me.GridExcelFields, resources.GetString("GridExcelFields.ToolTip"))
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLabelStatus})
        Me.StatusStrip.Name = "StatusStrip"
        Me.ToolTip.SetToolTip(Me.StatusStrip, resources.GetString("StatusStrip.ToolTip"))
        '
        'tsLabelStatus
        '
        resources.ApplyResources(Me.tsLabelStatus, "tsLabelStatus")
        Me.tsLabelStatus.Name = "tsLabelStatus"
        Me.tsLabelStatus.Spring = True
        '
        'txtMaterial
        '
        resources.ApplyResources(Me.txtMaterial, "txtMaterial")
        resources.ApplyResources(DropDownEditorButton1, "DropDownEditorButton1")
        DropDownEditorButton1.Control = Me.TreeMaterial
        Me.txtMaterial.ButtonsRight.Add(DropDownEditorButton1)
        Me.txtMaterial.Name = "txtMaterial"
        Me.txtMaterial.ReadOnly = True
        Me.txtMaterial.TabStop = False
        Me.ToolTip.SetToolTip(Me.txtMaterial, resources.GetString("txtMaterial.ToolTip"))
        Me.txtMaterial.WordWrap = False
        '
        'MenuContextColumn
        '
        resources.ApplyResources(Me.MenuContextColumn, "MenuContextColumn")
        Me.MenuContextColumn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveColumnToolStripMenuItem, Me.RenameColumnToolStripMenuItem})
        Me.MenuContextColumn.Name = "ColumnContextMenu"
        Me.ToolTip.SetToolTip(Me.MenuContextColumn, resources.GetString("MenuContextColumn.ToolTip"))
        '
        'RemoveColumnToolStripMenuItem
        '
        resources.ApplyResources(Me.RemoveColumnToolStripMenuItem, "RemoveColumnToolStripMenuItem")
        Me.RemoveColumnToolStripMenuItem.Image = My.Resources.Resources.deletecustom16x16
        Me.RemoveColumnToolStripMenuItem.Name = "RemoveColumnToolStripMenuItem"
        '
        'RenameColumnToolStripMenuItem
        '
        resources.ApplyResources(Me.RenameColumnToolStripMenuItem, "RenameColumnToolStripMenuItem")
        Me.RenameColumnToolStripMenuItem.Image = My.Resources.Resources.edittitlecolumn16x16
        Me.RenameColumnToolStripMenuItem.Name = "RenameColumnToolStripMenuItem"
        '
        'MenuContextRow
        '
        resources.ApplyResources(Me.MenuContextRow, "MenuContextRow")
        Me.MenuContextRow.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddRowToolStripMenuItem, Me.RemoveRowToolStripMenuItem})
        Me.MenuContextRow.Name = "ColumnContextMenu"
        Me.ToolTip.SetToolTip(Me.MenuContextRow, resources.GetString("MenuContextRow.ToolTip"))
        '
        'AddRowToolStripMenuItem
        '
        resources.ApplyResources(Me.AddRowToolStripMenuItem, "AddRowToolStripMenuItem")
        Me.AddRowToolStripMenuItem.Image = My.Resources.Resources.addrow16x16
        Me.AddRowToolStripMenuItem.Name = "AddRowToolStripMenuItem"
        '
        'RemoveRowToolStripMenuItem
        '
        resources.ApplyResources(Me.RemoveRowToolStripMenuItem, "RemoveRowToolStripMenuItem")
        Me.RemoveRowToolStripMenuItem.Image = My.Resources.Resources.deleterow_16x16
        Me.RemoveRowToolStripMenuItem.Name = "RemoveRowToolStripMenuItem"
        '
        'PicturePreview
        '
        resources.ApplyResources(Me.PicturePreview, "PicturePreview")
        Me.PicturePreview.Name = "PicturePreview"
        Me.PicturePreview.TabStop = False
        Me.ToolTip.SetToolTip(Me.PicturePreview, resources.GetString("PicturePreview.ToolTip"))
        '
        'ImageListMaterial
        '
        Me.ImageListMaterial.ImageStream = CType(resources.GetObject("ImageListMaterial.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMaterial.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMaterial.Images.SetKeyName(0, "Database.ico")
        Me.ImageListMaterial.Images.SetKeyName(1, "Set1.ico")
        '
        'ToolStripBOMGrid
        '
        resources.ApplyResources(Me.ToolStripBOMGrid, "ToolStripBOMGrid")
        Me.ToolStripBOMGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1, Me.ToolStripDropDownButton2, Me.ToolStripDropDownButton3, Me.tsBtnPreviewPrint, Me.tsBtnPrint, Me.ToolStripSeparator10, Me.tsBtnImgCreate, Me.tsBtnImgSelect, Me.tsBtnImgPreview, Me.ToolStripSeparator1, Me.tsBtnExport2D})
        Me.ToolStripBOMGrid.Name = "ToolStripBOMGrid"
        Me.ToolTip.SetToolTip(Me.ToolStripBOMGrid, resources.GetString("ToolStripBOMGrid.ToolTip"))
        '
        'ToolStripDropDownButton1
        '
        resources.ApplyResources(Me.ToolStripDropDownButton1, "ToolStripDropDownButton1")
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportFromMSExcelToolStripMenuItem, Me.ImportFromCSVFileToolStripMenuItem})
        Me.ToolStripDropDownButton1.Image = My.Resources.Resources.import
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        '
        'ImportFromMSExcelToolStripMenuItem
        '
        resources.ApplyResources(Me.ImportFromMSExcelToolStripMenuItem, "ImportFromMSExcelToolStripMenuItem")
        Me.ImportFromMSExcelToolStripMenuItem.Image = My.Resources.Resources.excel
        Me.ImportFromMSExcelToolStripMenuItem.Name = "ImportFromMSExcelToolStripMenuItem"
        '
        'ImportFromCSVFileToolStripMenuItem
        '
        resources.ApplyResources(Me.ImportFromCSVFileToolStripMenuItem, "ImportFromCSVFileToolStripMenuItem")
        Me.ImportFromCSVFileToolStripMenuItem.Image = My.Resources.Resources.cvs
        Me.ImportFromCSVFileToolStripMenuItem.Name = "ImportFromCSVFileToolStripMenuItem"
        '
        'ToolStripDropDownButton2
        '
        resources.ApplyResources(Me.ToolStripDropDownButton2, "ToolStripDropDownButton2")
        Me.ToolStripDropDownButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportToMSExcelToolStripMenuItem, Me.ExportToCSVToolStripMenuItem})
        Me.ToolStripDropDownButton2.Image = My.Resources.Resources.Export
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        '
        'ExportToMSExcelToolStripMenuItem
        '
        resources.ApplyResources(Me.ExportToMSExcelToolStripMenuItem, "ExportToMSExcelToolStripMenuItem")
        Me.ExportToMSExcelToolStripMenuItem.Image = My.Resources.Resources.excel
        Me.ExportToMSExcelToolStripMenuItem.Name = "ExportToMSExcelToolStripMenuItem"
        '
        'ExportToCSVToolStripMenuItem
        '
        resources.ApplyResources(Me.ExportToCSVToolStripMenuItem, "ExportToCSVToolStripMenuItem")
        Me.ExportToCSVToolStripMenuItem.Image = My.Resources.Resources.cvs
        Me.ExportToCSVToolStripMenuItem.Name = "ExportToCSVToolStripMenuItem"
        '
        'ToolStripDropDownButton3
        '
        resources.ApplyResources(Me.ToolStripDropDownButton3, "ToolStripDropDownButton3")
        Me.ToolStripDropDownButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.ToolStripMenuItem2, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.ToolStripDropDownButton3.Image = My.Resources.Resources.Gridedit
        Me.ToolStripDropDownButton3.Name = "ToolStripDropDownButton3"
        '
        'UndoToolStripMenuItem
        '
        resources.ApplyResources(Me.UndoToolStripMenuItem, "UndoToolStripMenuItem")
        Me.UndoToolStripMenuItem.Image = My.Resources.Resources.arrow_undo
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        '
        'RedoToolStripMenuItem
        '
        resources.ApplyResources(Me.RedoToolStripMenuItem, "RedoToolStripMenuItem")
        Me.RedoToolStripMenuItem.Image = My.Resources.Resources.arrow_redo
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        '
        'ToolStripMenuItem2
        '
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        'CutToolStripMenuItem
        '
        resources.ApplyResources(Me.CutToolStripMenuItem, "CutToolStripMenuItem")
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.cut
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        '
        'CopyToolStripMenuItem
        '
        resources.ApplyResources(Me.CopyToolStripMenuItem, "CopyToolStripMenuItem")
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.copy
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        '
        'PasteToolStripMenuItem
        '
        resources.ApplyResources(Me.PasteToolStripMenuItem, "PasteToolStripMenuItem")
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.paste
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        '
        'DeleteToolStripMenuItem
        '
        resources.ApplyResources(Me.DeleteToolStripMenuItem, "DeleteToolStripMenuItem")
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.delete
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        '
        'tsBtnPreviewPrint
        '
        resources.ApplyResources(Me.tsBtnPreviewPrint, "tsBtnPreviewPrint")
        Me.tsBtnPreviewPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnPreviewPrint.Name = "tsBtnPreviewPrint"
        '
        'tsBtnPrint
        '
        resources.ApplyResources(Me.tsBtnPrint, "tsBtnPrint")
        Me.tsBtnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnPrint.Name = "tsBtnPrint"
        '
        'ToolStripSeparator10
        '
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        '
        'tsBtnImgCreate
        '
        resources.ApplyResources(Me.tsBtnImgCreate, "tsBtnImgCreate")
        Me.tsBtnImgCreate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnImgCreate.Image = My.Resources.Resources.image_capture
        Me.tsBtnImgCreate.Name = "tsBtnImgCreate"
        '
        'tsBtnImgSelect
        '
        resources.ApplyResources(Me.tsBtnImgSelect, "tsBtnImgSelect")
        Me.tsBtnImgSelect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnImgSelect.Image = My.Resources.Resources.image_select
        Me.tsBtnImgSelect.Name = "tsBtnImgSelect"
        '
        'tsBtnImgPreview
        '
        resources.ApplyResources(Me.tsBtnImgPreview, "tsBtnImgPreview")
        Me.tsBtnImgPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnImgPreview.Image = My.Resources.Resources.image_preview
        Me.tsBtnImgPreview.Name = "tsBtnImgPreview"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'tsBtnExport2D
        '
        resources.ApplyResources(Me.tsBtnExport2D, "tsBtnExport2D")
        Me.tsBtnExport2D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnExport2D.Image = My.Resources.Resources.pdf
        Me.tsBtnExport2D.Name = "tsBtnExport2D"
        '
        'PictureMaterial
        '
        resources.ApplyResources(Me.PictureMaterial, "PictureMaterial")
        Me.PictureMaterial.Image = My.Resources.Resources.weight
        Me.PictureMaterial.Name = "PictureMaterial"
        Me.PictureMaterial.TabStop = False
        Me.ToolTip.SetToolTip(Me.PictureMaterial, resources.GetString("PictureMaterial.ToolTip"))
        '
        'TabData
        '
        resources.ApplyResources(Me.TabData, "TabData")
        Appearance1.FontData.BoldAsString = resources.GetString("resource.BoldAsString")
        Appearance1.FontData.ItalicAsString = resources.GetString("resource.ItalicAsString")
        Appearance1.FontData.StrikeoutAsString = resources.GetString("resource.StrikeoutAsString")
        Appearance1.FontData.UnderlineAsString = resources.GetString("resource.UnderlineAsString")
        resources.ApplyResources(Appearance1, "Appearance1")
        Me.TabData.ActiveTabAppearance = Appearance1
        Me.TabData.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabData.Controls.Add(Me.UltraTabPageControl1)
        Me.TabData.Controls.Add(Me.UltraTabPageControl2)
        Me.TabData.MinTabWidth = 200
        Me.TabData.Name = "TabData"
        Me.TabData.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.btnApply, Me.btnInfo, Me.btnOk, Me.btnCancel})
        Me.TabData.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabData.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.VisualStudio2005
        Me.TabData.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.BottomLeft
        resources.ApplyResources(Appearance2, "Appearance2")
        Appearance2.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        UltraTab1.Appearance = Appearance2
        UltraTab1.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        resources.ApplyResources(Appearance3, "Appearance3")
        Appearance3.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        UltraTab2.Appearance = Appearance3
        UltraTab2.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        Me.TabData.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        Me.ToolTip.SetToolTip(Me.TabData, resources.GetString("TabData.ToolTip"))
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.btnApply)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.btnInfo)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.btnOk)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.btnCancel)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.ToolTip.SetToolTip(Me.UltraTabSharedControlsPage1, resources.GetString("UltraTabSharedControlsPage1.ToolTip"))
        '
        'dlgSetData
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.PictureMaterial)
        Me.Controls.Add(Me.txtMaterial)
        Me.Controls.Add(Me.ToolStripBOMGrid)
        Me.Controls.Add(Me.TreeMaterial)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.PicturePreview)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSetData"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.TreeMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.ultraGridData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelCommand.ResumeLayout(False)
        Me.PanelCommand.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        CType(Me.GridExcelFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        CType(Me.txtMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuContextColumn.ResumeLayout(False)
        Me.MenuContextRow.ResumeLayout(False)
        CType(Me.PicturePreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripBOMGrid.ResumeLayout(False)
        Me.ToolStripBOMGrid.PerformLayout()
        CType(Me.PictureMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabData.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
