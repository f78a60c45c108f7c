Partial Class dlgHoles
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents PanelTreeView As System.Windows.Forms.Panel
    Friend WithEvents PanelHole As System.Windows.Forms.Panel
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnTriBall As System.Windows.Forms.Button

    Friend WithEvents TabType As System.Windows.Forms.TabControl
    Friend WithEvents TabSimple As System.Windows.Forms.TabPage
    Friend WithEvents TabThread As System.Windows.Forms.TabPage
    Friend WithEvents btnBigDialog As System.Windows.Forms.Button
    Friend WithEvents OptHoleSimple As System.Windows.Forms.RadioButton
    Friend WithEvents OptHoleCDrill As System.Windows.Forms.RadioButton
    Friend WithEvents OptHoleCSink As System.Windows.Forms.RadioButton
    Friend WithEvents OptHoleCBore As System.Windows.Forms.RadioButton
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents ToggleGas As System.Windows.Forms.CheckBox
    Friend WithEvents ComboToll As System.Windows.Forms.ComboBox
    Friend WithEvents comboGasDim As System.Windows.Forms.ComboBox
    Friend WithEvents lblDiam As System.Windows.Forms.Label
    Friend WithEvents ToggleToll As System.Windows.Forms.CheckBox
    Friend WithEvents ComboPitch As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleThrough As System.Windows.Forms.CheckBox
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents ComboLength As System.Windows.Forms.ComboBox

    Friend WithEvents ComboSTDDim As System.Windows.Forms.ComboBox
    Friend WithEvents lblL As System.Windows.Forms.Label
    Friend WithEvents ToggleBottomFlat As System.Windows.Forms.CheckBox
    Friend WithEvents lblBottom As System.Windows.Forms.Label
    Friend WithEvents ComboBottomAngle As System.Windows.Forms.ComboBox
    Friend WithEvents lblG As System.Windows.Forms.Label
    Friend WithEvents ToggleApplyTaper As System.Windows.Forms.CheckBox
    Friend WithEvents lblTaperAngle As System.Windows.Forms.Label
    Friend WithEvents ComboTaperAngle As System.Windows.Forms.ComboBox
    Friend WithEvents lblA As System.Windows.Forms.Label
    Friend WithEvents lblDrillParts As System.Windows.Forms.Label
    Friend WithEvents ToggleDrillParts As System.Windows.Forms.CheckBox
    Friend WithEvents ComboDrillParts As System.Windows.Forms.ComboBox
    Friend WithEvents GroupCounter As System.Windows.Forms.GroupBox
    Friend WithEvents lblCouterDiam As System.Windows.Forms.Label
    Friend WithEvents lblB As System.Windows.Forms.Label
    Friend WithEvents ComboCounterAngle As System.Windows.Forms.ComboBox
    Friend WithEvents lblCounterAngle As System.Windows.Forms.Label
    Friend WithEvents lblC As System.Windows.Forms.Label
    Friend WithEvents ComboCounterDepth As System.Windows.Forms.ComboBox
    Friend WithEvents lblD1 As System.Windows.Forms.Label
    Friend WithEvents lblCounterDepth As System.Windows.Forms.Label
    Friend WithEvents ComboCounterDiameter As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleSetC As System.Windows.Forms.CheckBox
    Friend WithEvents PicCountertPreview As System.Windows.Forms.PictureBox
    Friend WithEvents GroupThread As System.Windows.Forms.GroupBox
    Friend WithEvents lblTD As System.Windows.Forms.Label
    Friend WithEvents lblThreadDepth As System.Windows.Forms.Label

End Class
