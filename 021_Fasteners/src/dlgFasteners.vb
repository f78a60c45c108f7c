Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports CmdUILib
Imports ICADSdkLicense
Imports GARSAVIKGetICOpenDialogs
Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinListView
Imports interop.ICApiICypher
Imports interop.ICApiIronCAD
Imports Microsoft.VisualBasic.CompilerServices

<DesignerGenerated()> _
Partial Public Class dlgFasteners
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, any method with a Handles clause naming one of them is
    ''' attached to whatever control the field holds. Assigning a new control moves those handlers
    ''' to it, and assigning Nothing detaches them. Friend access lets other code in the same
    ''' assembly reach the controls.
    ''' </summary>
    Friend WithEvents ComboNorma As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    ''' <summary>
    ''' Setting a Button's DialogResult to anything other than None closes a modally shown form with
    ''' that result when the button is clicked. The form's AcceptButton and CancelButton properties,
    ''' not these field names, decide which button Enter and Escape press.
    ''' </summary>
    Friend WithEvents TabData As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBOM As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Setting Text in code raises TextChanged just as typing does, so any handler on these boxes
    ''' also runs when the dialog fills them itself.
    ''' </summary>
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents txtPN As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPN As System.Windows.Forms.Label
    ''' <summary>
    ''' A ComboBox reports SelectedIndex as -1 while nothing is selected. Clearing or refilling
    ''' Items can raise SelectedIndexChanged, so handlers on these combos have to cope with -1.
    ''' </summary>
    Friend WithEvents ComboPNMode As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Setting Checked from code raises CheckedChanged only when the value actually changes;
    ''' assigning the value it already holds raises nothing.
    ''' </summary>
    Friend WithEvents ToggleBOM As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePNPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageCustom As System.Windows.Forms.TabPage
    Friend WithEvents ToggleWasher0 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' StatusLabel and StatusLabelDatFile are ToolStripStatusLabel items, so they show only once
    ''' they are in this strip's Items collection. They are components, not controls, and have no
    ''' window handle of their own.
    ''' </summary>
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToggleWasher1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' When one of the UltraPopupControlContainer fields is set as an UltraDropDownButton's
    ''' PopupItem, pressing the drop-down part of the button shows the control that the container
    ''' holds as its PopupControl.
    ''' </summary>
    Friend WithEvents dropBtnScrew1 As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents GroupComp1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' WinForms groups RadioButtons by parent container, so checking one clears only the others
    ''' with the same parent. The digits in these names are not in declaration order, and
    ''' declaration order has no effect on layout or tab order, which come from each control's
    ''' Location and TabIndex.
    ''' </summary>
    Friend WithEvents OptBolt9 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt8 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt7 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt6 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt0 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' An UltraPopupControlContainer is a component with no visible surface of its own. It shows
    ''' its PopupControl in a popup window only when something opens it.
    ''' </summary>
    Friend WithEvents PopUpContainerComp1 As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PopupContainerComp2 As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PopupContainerComp3 As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PopupContainerComp4 As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PopUpContainerNuts As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents GroupComp2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupComp3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The screw options run from OptScrew0 to OptScrew16, with OptScrew15 and OptScrew16 declared
    ''' further down, apart from the rest. Where a field is declared does not change which container
    ''' its button sits in.
    ''' </summary>
    Friend WithEvents OptScrew11 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew10 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew9 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew14 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew8 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew13 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew7 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew12 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew6 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupComp4 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A RadioButton with AutoCheck left True checks itself when clicked. CheckedChanged then fires
    ''' twice, once for the button being cleared and once for the one being checked, so a shared
    ''' handler has to test Checked to know which case it is in.
    ''' </summary>
    Friend WithEvents OptScrewND8 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrewND7 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrewND3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrewND6 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrewND5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrewND2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrewND4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrewND1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrewND0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupNuts As System.Windows.Forms.GroupBox
    Friend WithEvents OptWasher7 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher6 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher0 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The nut options run from OptNut0 to OptNut9, with OptNut9 declared further down. The washer
    ''' options run from OptWasher0 to OptWasher7.
    ''' </summary>
    Friend WithEvents OptNut5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNut7 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNut1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNut6 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNut8 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNut3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNut4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNut2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptNut0 As System.Windows.Forms.RadioButton
    Friend WithEvents dropBtnScrew2 As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents dropBtnScrewND As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents dropBtnWasher As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents dropBtnNuts As Infragistics.Win.Misc.UltraDropDownButton
    ''' <summary>
    ''' A GroupBox's Enabled state cascades: while it is False, every child control reports Enabled
    ''' as False and takes no input, whatever was set on the child itself.
    ''' </summary>
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents ToggleAssembly As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents ComboMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents ComboLength As System.Windows.Forms.ComboBox
    Friend WithEvents ComboMeasure As System.Windows.Forms.ComboBox
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents lblMeasure As System.Windows.Forms.Label
    Friend WithEvents lblNorme As System.Windows.Forms.Label
    ''' <summary>
    ''' txtLength and txtHoleLength hold text only. Turning that text into a number needs an
    ''' explicit parse, and a blank or non-numeric entry makes that parse fail.
    ''' </summary>
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents txtBOMPrefix As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxHoles2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxHoles1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFirstHole As System.Windows.Forms.Label
    Friend WithEvents dropBtnHole1 As Infragistics.Win.Misc.UltraDropDownButton
    ''' <summary>
    ''' An ImageList stores every image at its single ImageSize and resizes any image added to it.
    ''' Controls linked to it pick an image by index or by key.
    ''' </summary>
    Friend WithEvents ImageListHoles As System.Windows.Forms.ImageList
    Friend WithEvents dropBtnHole3 As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents dropBtnHole2 As Infragistics.Win.Misc.UltraDropDownButton
    ''' <summary>
    ''' The digit 1 recurs in ComboToll1, ToggleToll1, ComboPitch1 and ToggleHoleAuto1, and the same
    ''' holds for 2 and 3. The controls themselves are not linked through their names.
    ''' </summary>
    Friend WithEvents ComboToll1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblLastHole As System.Windows.Forms.Label
    Friend WithEvents lblInterHole As System.Windows.Forms.Label
    Friend WithEvents lblLenHole As System.Windows.Forms.Label
    Friend WithEvents dropBtnHoleScrewND As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents dropBtnHoleComp0 As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents PopupContainerHoles1 As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents dropBtnHoleComp1 As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents dropBtnHoleComp2 As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents PopupContainerHoles2 As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents GroupBoxHoleThread As System.Windows.Forms.GroupBox
    Friend WithEvents OptHoleScrewND0 As System.Windows.Forms.RadioButton
    Friend WithEvents OptHoleScrewND2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptHoleScrewND1 As System.Windows.Forms.RadioButton
    Friend WithEvents PopupContainerHolesScrewND As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PopupFirstHole As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents GroupBoxFirstHole As System.Windows.Forms.GroupBox
    Friend WithEvents OptFirstHole2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptFirstHole1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptFirstHole0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxInterHole As System.Windows.Forms.GroupBox
    Friend WithEvents OptInterHole2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptInterHole1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptInterHole0 As System.Windows.Forms.RadioButton
    Friend WithEvents PopupInterHole As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents GroupBoxLastHole As System.Windows.Forms.GroupBox
    Friend WithEvents OptLastHole3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptLastHole2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptLastHole1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptLastHole0 As System.Windows.Forms.RadioButton
    Friend WithEvents PopupLastHole As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents txtHoleLength As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The UltraToolTipManager keeps tool tip settings per control. They are reached with
    ''' GetUltraToolTip for a given control rather than through a property on the control.
    ''' </summary>
    Friend WithEvents UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    ''' <summary>
    ''' A Panel's Visible setting applies to everything inside it, so a child placed in the panel is
    ''' shown only while the panel itself is visible.
    ''' </summary>
    Friend WithEvents PanelLicExpired As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblLicExpired As System.Windows.Forms.Label
    ''' <summary>
    ''' A PictureBox keeps a reference to the Image assigned to it and does not dispose the old
    ''' image when a new one is assigned.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    ''' <summary>
    ''' In an UltraTabControl each tab's own content lives in an UltraTabPageControl. Controls
    ''' placed on UltraTabSharedControlsPage1 appear on whichever tab is selected.
    ''' </summary>
    Friend WithEvents TabTypes As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    ''' <summary>
    ''' The five UltraTabPageControl fields are numbered 1 to 5, but which tab shows which page is
    ''' set through each tab's TabPage property, not by the number in the field name.
    ''' </summary>
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ToggleToll1 As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleHole1ScrewLen As System.Windows.Forms.CheckBox
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' A DataGridView raises CellValueChanged only for committed edits. A value typed into a cell
    ''' stays uncommitted until the cell loses focus or CommitEdit is called.
    ''' </summary>
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents ComboToll2 As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleToll2 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboToll3 As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleToll3 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboPitch3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboPitch2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' If ComboSettings uses the DropDown style, its Text can differ from its selected item, so a
    ''' name the user typed has to be read from Text rather than SelectedItem.
    ''' </summary>
    Friend WithEvents GroupSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnDeleteSetting As System.Windows.Forms.Button
    Friend WithEvents btnApplySetting As System.Windows.Forms.Button
    Friend WithEvents BtnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents ComboSettings As System.Windows.Forms.ComboBox
    Friend WithEvents OptScrew15 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' An UltraListView holds its rows in Items. In a details view, extra columns come from
    ''' SubItemColumns, and each item's SubItems line up with those columns by key or index.
    ''' </summary>
    Friend WithEvents UltraListViewNuts As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents TogglePlaceOnAllHoles As System.Windows.Forms.CheckBox
    Friend WithEvents OptFirstHole3 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboPitch1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents ComboPartName As System.Windows.Forms.ComboBox
    Friend WithEvents OptNut9 As System.Windows.Forms.RadioButton
    Friend WithEvents ToggleHoleAuto1 As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleHoleAuto2 As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleHoleAuto3 As System.Windows.Forms.CheckBox
    Friend WithEvents OptScrew16 As System.Windows.Forms.RadioButton

#Region "Declarations"

    ''' <summary>
    ''' This binds to the Win32 SetFocus export of user32 when it is first called. It returns the
    ''' handle of the window that held focus before the call, or zero if focus could not be set.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' This is the ANSI PostMessageA export, so the String passed as lParam is marshalled as a
    ''' single-byte character string. Posting puts the message in the target window's queue and
    ''' returns at once, without waiting for it to be handled. A nonzero result only means the
    ''' message was queued, not that it was processed.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer,
                                                                               ByVal wParam As Integer, ByVal lParam As String) As Integer

    ''' <summary>
    ''' A Boolean field starts as False. Although it is Private, it is visible to code in every
    ''' Partial part of dlgFasteners, because all the parts form one class.
    ''' </summary>
    Private m_bOnEdit As Boolean                 '// Controlla se il dialogo è utilizzato in edit o no
    ''' <summary>
    ''' m_bOnInit and m_bDontUpdateTabTypes are Boolean flags that start as False. Code that sets
    ''' one has to clear it again, even when an exception occurs in between, or it stays set for the
    ''' rest of the dialog's life.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' These three Integer fields start at 0, so reading one before it is assigned gives 0, which
    ''' cannot be told apart from an assigned 0.
    ''' </summary>
    Private m_iIDNorma As Integer
    Private m_iIDFamily As Integer
    Private m_iIDComponent As Integer
    Private m_bDontUpdateTabTypes As Boolean
    ''' <summary>
    ''' m_cPlacement, m_cIZElement and m_IUOM have declared types, so member calls through them are
    ''' bound and checked at compile time, unlike calls through the Object fields near them.
    ''' </summary>
    Private m_cPlacement As Placement
    ''' <summary>
    ''' This is declared As Object, so every member access through it is resolved at run time. A
    ''' wrong member name or an unexpected object type shows up only as an exception when that line
    ''' runs, not when the code is compiled.
    ''' </summary>
    Private m_objShapePart As Object
    Private m_cIZElement As IZElement
    ''' <summary>
    ''' All four hole fields share the nested HoleType, so a value read from one can be assigned to
    ''' another without conversion.
    ''' </summary>
    Private m_iHoleScrewND As dlgFasteners.HoleType
    ''' <summary>
    ''' An enum field that is never assigned holds the value 0. That is a named HoleType member only
    ''' if the enum defines one with that value.
    ''' </summary>
    Private m_iHoleStart As dlgFasteners.HoleType
    Private m_iHoleInter As dlgFasteners.HoleType
    Private m_iHoleLast As dlgFasteners.HoleType
    Private m_bHoleLenAsScrew As Boolean
    ''' <summary>
    ''' This is also late-bound. Calls on it are checked only when they execute, and calling a
    ''' member while it is Nothing raises an exception at that point.
    ''' </summary>
    Private m_cCompToEdit As Object
    ''' <summary>
    ''' Like the other Boolean fields, this starts as False, so the class sees it as False until
    ''' some method sets it.
    ''' </summary>
    Private m_bLicenseExpired As Boolean
    Private m_bUpdateHole As Boolean
    Private m_IUOM As ICAOCommon.UnitUtils.ICUnit

    ''' <summary>
    ''' These are the Win32 message numbers for a key going down and a key coming up. They must keep
    ''' exactly these values, because the receiving window decodes the message by number. A full key
    ''' press is a key-down message followed by a key-up message, in that order.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    ''' <summary>
    ''' &amp;H100 is 256 and &amp;H101 is 257, so WM_KEYUP is one above WM_KEYDOWN.
    ''' </summary>
    Private Const WM_KEYUP As Integer = &H101

#End Region

End Class
