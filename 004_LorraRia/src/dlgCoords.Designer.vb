<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dlgCoords
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCoords))
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsBtnDeleteRows = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsExportTOExcel = New System.Windows.Forms.ToolStripButton()
        Me.tsExportTODXF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsBtnShowGlobal = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnShowLocal = New System.Windows.Forms.ToolStripButton()
        Me.tsDisplayArrow = New System.Windows.Forms.ToolStripButton()
        Me.UltraDataSource = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.GridCoords = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.UltraGridExcelExporter = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter(Me.components)
        Me.ToolStrip1.SuspendLayout()
        CType(Me.UltraDataSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridCoords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsBtnDeleteRows, Me.ToolStripSeparator1, Me.tsExportTOExcel, Me.tsExportTODXF, Me.ToolStripSeparator2, Me.tsBtnShowGlobal, Me.tsBtnShowLocal, Me.tsDisplayArrow})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'tsBtnDeleteRows
        '
        resources.ApplyResources(Me.tsBtnDeleteRows, "tsBtnDeleteRows")
        Me.tsBtnDeleteRows.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnDeleteRows.Image = Global.LorraRia.My.Resources.Resources.ConfDel
        Me.tsBtnDeleteRows.Name = "tsBtnDeleteRows"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'tsExportTOExcel
        '
        resources.ApplyResources(Me.tsExportTOExcel, "tsExportTOExcel")
        Me.tsExportTOExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsExportTOExcel.Image = Global.LorraRia.My.Resources.Resources.excel
        Me.tsExportTOExcel.Name = "tsExportTOExcel"
        '
        'tsExportTODXF
        '
        resources.ApplyResources(Me.tsExportTODXF, "tsExportTODXF")
        Me.tsExportTODXF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsExportTODXF.Image = Global.LorraRia.My.Resources.Resources.DXF
        Me.tsExportTODXF.Name = "tsExportTODXF"
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'tsBtnShowGlobal
        '
        resources.ApplyResources(Me.tsBtnShowGlobal, "tsBtnShowGlobal")
        Me.tsBtnShowGlobal.Checked = True
        Me.tsBtnShowGlobal.CheckOnClick = True
        Me.tsBtnShowGlobal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsBtnShowGlobal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnShowGlobal.Image = Global.LorraRia.My.Resources.Resources._004_triade_Globale
        Me.tsBtnShowGlobal.Name = "tsBtnShowGlobal"
        '
        'tsBtnShowLocal
        '
        resources.ApplyResources(Me.tsBtnShowLocal, "tsBtnShowLocal")
        Me.tsBtnShowLocal.Checked = True
        Me.tsBtnShowLocal.CheckOnClick = True
        Me.tsBtnShowLocal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsBtnShowLocal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnShowLocal.Image = Global.LorraRia.My.Resources.Resources._003_triade_Locale
        Me.tsBtnShowLocal.Name = "tsBtnShowLocal"
        '
        'tsDisplayArrow
        '
        resources.ApplyResources(Me.tsDisplayArrow, "tsDisplayArrow")
        Me.tsDisplayArrow.CheckOnClick = True
        Me.tsDisplayArrow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDisplayArrow.Image = Global.LorraRia.My.Resources.Resources._002_mostra_freccia
        Me.tsDisplayArrow.Name = "tsDisplayArrow"
        '
        'GridCoords
        '
        resources.ApplyResources(Me.GridCoords, "GridCoords")
        Me.GridCoords.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.GridCoords.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.GridCoords.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Me.GridCoords.DisplayLayout.EmptyRowSettings.Style = Infragistics.Win.UltraWinGrid.EmptyRowStyle.AlignWithDataRows
        Me.GridCoords.DisplayLayout.GroupByBox.Hidden = True
        Me.GridCoords.DisplayLayout.MaxColScrollRegions = 1
        Me.GridCoords.DisplayLayout.MaxRowScrollRegions = 1
        Me.GridCoords.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.GridCoords.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.GridCoords.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.GridCoords.Name = "GridCoords"
        '
        'dlgCoords
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GridCoords)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCoords"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.UltraDataSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridCoords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsBtnDeleteRows As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsExportTOExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsDisplayArrow As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnShowGlobal As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnShowLocal As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsExportTODXF As System.Windows.Forms.ToolStripButton
    Friend WithEvents UltraDataSource As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Friend WithEvents GridCoords As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents UltraGridExcelExporter As Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
End Class
