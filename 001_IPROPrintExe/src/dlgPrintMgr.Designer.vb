<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPrintMgr
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essre modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPrintMgr))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnPrinterProp = New System.Windows.Forms.Button()
        Me.ComboPrinters = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ToggleFitToPage = New System.Windows.Forms.CheckBox()
        Me.ToggleExportPDF = New System.Windows.Forms.CheckBox()
        Me.ToggleUseZeroWidhtLine = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PrintMethodVecto = New System.Windows.Forms.RadioButton()
        Me.PrintMethodRaster = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.NumCopies = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.OptQualityNormal = New System.Windows.Forms.RadioButton()
        Me.OptQualityPrecise = New System.Windows.Forms.RadioButton()
        Me.OptQualityFast = New System.Windows.Forms.RadioButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.LvFilesToPrint = New System.Windows.Forms.ListView()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.tlblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnSelectDrawings = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.PrintDialog = New System.Windows.Forms.PrintDialog()
        Me.ToggleClearAtStartup = New System.Windows.Forms.CheckBox()
        Me.btnClearList = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboApplications = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.NumCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblStatus)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.btnPrinterProp)
        Me.GroupBox1.Controls.Add(Me.ComboPrinters)
        Me.GroupBox1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'btnPrinterProp
        '
        resources.ApplyResources(Me.btnPrinterProp, "btnPrinterProp")
        Me.btnPrinterProp.Name = "btnPrinterProp"
        Me.btnPrinterProp.UseVisualStyleBackColor = True
        '
        'ComboPrinters
        '
        Me.ComboPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPrinters.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPrinters, "ComboPrinters")
        Me.ComboPrinters.Name = "ComboPrinters"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ToggleFitToPage)
        Me.GroupBox2.Controls.Add(Me.ToggleExportPDF)
        Me.GroupBox2.Controls.Add(Me.ToggleUseZeroWidhtLine)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'ToggleFitToPage
        '
        resources.ApplyResources(Me.ToggleFitToPage, "ToggleFitToPage")
        Me.ToggleFitToPage.Name = "ToggleFitToPage"
        Me.ToggleFitToPage.UseVisualStyleBackColor = True
        '
        'ToggleExportPDF
        '
        resources.ApplyResources(Me.ToggleExportPDF, "ToggleExportPDF")
        Me.ToggleExportPDF.Name = "ToggleExportPDF"
        Me.ToggleExportPDF.UseVisualStyleBackColor = True
        '
        'ToggleUseZeroWidhtLine
        '
        resources.ApplyResources(Me.ToggleUseZeroWidhtLine, "ToggleUseZeroWidhtLine")
        Me.ToggleUseZeroWidhtLine.Name = "ToggleUseZeroWidhtLine"
        Me.ToggleUseZeroWidhtLine.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PrintMethodVecto)
        Me.GroupBox3.Controls.Add(Me.PrintMethodRaster)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'PrintMethodVecto
        '
        resources.ApplyResources(Me.PrintMethodVecto, "PrintMethodVecto")
        Me.PrintMethodVecto.Name = "PrintMethodVecto"
        Me.PrintMethodVecto.TabStop = True
        Me.PrintMethodVecto.UseVisualStyleBackColor = True
        '
        'PrintMethodRaster
        '
        resources.ApplyResources(Me.PrintMethodRaster, "PrintMethodRaster")
        Me.PrintMethodRaster.Checked = True
        Me.PrintMethodRaster.Name = "PrintMethodRaster"
        Me.PrintMethodRaster.TabStop = True
        Me.PrintMethodRaster.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.NumCopies)
        Me.GroupBox4.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'NumCopies
        '
        resources.ApplyResources(Me.NumCopies, "NumCopies")
        Me.NumCopies.Name = "NumCopies"
        Me.NumCopies.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.OptQualityNormal)
        Me.GroupBox6.Controls.Add(Me.OptQualityPrecise)
        Me.GroupBox6.Controls.Add(Me.OptQualityFast)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'OptQualityNormal
        '
        resources.ApplyResources(Me.OptQualityNormal, "OptQualityNormal")
        Me.OptQualityNormal.Name = "OptQualityNormal"
        Me.OptQualityNormal.TabStop = True
        Me.OptQualityNormal.UseVisualStyleBackColor = True
        '
        'OptQualityPrecise
        '
        resources.ApplyResources(Me.OptQualityPrecise, "OptQualityPrecise")
        Me.OptQualityPrecise.Name = "OptQualityPrecise"
        Me.OptQualityPrecise.TabStop = True
        Me.OptQualityPrecise.UseVisualStyleBackColor = True
        '
        'OptQualityFast
        '
        resources.ApplyResources(Me.OptQualityFast, "OptQualityFast")
        Me.OptQualityFast.Checked = True
        Me.OptQualityFast.Name = "OptQualityFast"
        Me.OptQualityFast.TabStop = True
        Me.OptQualityFast.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.LvFilesToPrint)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'LvFilesToPrint
        '
        resources.ApplyResources(Me.LvFilesToPrint, "LvFilesToPrint")
        Me.LvFilesToPrint.Name = "LvFilesToPrint"
        Me.LvFilesToPrint.SmallImageList = Me.ImageList
        Me.LvFilesToPrint.StateImageList = Me.ImageList
        Me.LvFilesToPrint.UseCompatibleStateImageBehavior = False
        Me.LvFilesToPrint.View = System.Windows.Forms.View.Details
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "")
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.txtLog)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'txtLog
        '
        resources.ApplyResources(Me.txtLog, "txtLog")
        Me.txtLog.Name = "txtLog"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsProgressBar, Me.tlblStatus})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'tsProgressBar
        '
        Me.tsProgressBar.Name = "tsProgressBar"
        resources.ApplyResources(Me.tsProgressBar, "tsProgressBar")
        '
        'tlblStatus
        '
        Me.tlblStatus.Name = "tlblStatus"
        resources.ApplyResources(Me.tlblStatus, "tlblStatus")
        Me.tlblStatus.Spring = True
        '
        'btnSelectDrawings
        '
        resources.ApplyResources(Me.btnSelectDrawings, "btnSelectDrawings")
        Me.btnSelectDrawings.Image = My.Resources.Select_File
        Me.btnSelectDrawings.Name = "btnSelectDrawings"
        Me.btnSelectDrawings.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.Image = My.Resources.Info
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Image = My.Resources.Cancel1
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.Image = My.Resources.Print
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'PrintDialog
        '
        Me.PrintDialog.UseEXDialog = True
        '
        'ToggleClearAtStartup
        '
        resources.ApplyResources(Me.ToggleClearAtStartup, "ToggleClearAtStartup")
        Me.ToggleClearAtStartup.Name = "ToggleClearAtStartup"
        Me.ToggleClearAtStartup.UseVisualStyleBackColor = True
        '
        'btnClearList
        '
        Me.btnClearList.Image = My.Resources.DeSelect_File
        resources.ApplyResources(Me.btnClearList, "btnClearList")
        Me.btnClearList.Name = "btnClearList"
        Me.btnClearList.UseVisualStyleBackColor = True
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
        'dlgPrintMgr
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ComboApplications)
        Me.Controls.Add(Me.btnClearList)
        Me.Controls.Add(Me.ToggleClearAtStartup)
        Me.Controls.Add(Me.btnSelectDrawings)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPrintMgr"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.NumCopies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnPrinterProp As System.Windows.Forms.Button
    Friend WithEvents ComboPrinters As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ToggleExportPDF As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleUseZeroWidhtLine As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents PrintMethodVecto As System.Windows.Forms.RadioButton
    Friend WithEvents PrintMethodRaster As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents NumCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents OptQualityNormal As System.Windows.Forms.RadioButton
    Friend WithEvents OptQualityPrecise As System.Windows.Forms.RadioButton
    Friend WithEvents OptQualityFast As System.Windows.Forms.RadioButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents LvFilesToPrint As System.Windows.Forms.ListView
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnSelectDrawings As System.Windows.Forms.Button
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents tsProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tlblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToggleFitToPage As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents ToggleClearAtStartup As System.Windows.Forms.CheckBox
    Friend WithEvents btnClearList As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboApplications As System.Windows.Forms.ComboBox
End Class
