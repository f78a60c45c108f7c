Partial Public Class dlgExport3D
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents ComboACISVersion As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents ComboParasolidVersion As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents ComboStepVersion As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents ComboCustomIGES As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents ComboVRMLConvert As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents ComboImgFormat As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents tsLabelCnt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnSelectDrawings As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents LvFilesToExport As System.Windows.Forms.ListView
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents TabPage11 As System.Windows.Forms.TabPage
    Friend WithEvents ToggleOBJ_ExportTextureCoord As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtOBJ_Tessellate As System.Windows.Forms.TextBox
    Friend WithEvents ToggleOBJTessellate As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleOBJ_WriteManifest As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleOBJ_OutputMaterialFile As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleOBJ_GroupByMaterial As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OptionOBJ_MAC As System.Windows.Forms.RadioButton
    Friend WithEvents OptionOBJ_PC As System.Windows.Forms.RadioButton
    Friend WithEvents OptionOBJ_UNIX As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage12 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage13 As System.Windows.Forms.TabPage
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ToggleSTEPFixNames As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboApplications As System.Windows.Forms.ComboBox
    Friend WithEvents ComboStepUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents Label13 As System.Windows.Forms.Label

    Public Sub New()
        setActiveLanguage()
        InitializeComponent()
    End Sub

End Class
