' Declares the fields of a Windows Forms dialog class marked as designer-generated: its controls,
' its private state and two Win32 calls. Most controls repeat in sets, one set per suffix (none,
' W1, W2, N, W1A, W2A), each with a tab control, text boxes, a mode combo, two check boxes, a
' part-name combo and a pair of custom title and value combos. The private fields hold the objects
' the dialog works with: an IronCAD assembly interface, a screw held as Object, four Washer
' fields, a Nut and a Placement. Integer type codes, three HoleType values and a unit value sit
' beside these objects.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgAssembly
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control is declared WithEvents, so any method in this class with a Handles clause
    ''' naming the field is wired to that control's events automatically, and the wiring moves with
    ''' the field when a new control is assigned to it.
    ''' </summary>
    Friend WithEvents OptWasher2_0 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The Infragistics popup containers hold panels that an Infragistics drop-down button or
    ''' another control can open as a floating popup.
    ''' </summary>
    Friend WithEvents PopupContainerWasher2 As Infragistics.Win.Misc.UltraPopupControlContainer
    ''' <summary>
    ''' These labels are shown or hidden by code outside the designer; the fields declare only the
    ''' controls themselves.
    ''' </summary>
    Friend WithEvents lblMeasureNotFound1 As System.Windows.Forms.Label
    Friend WithEvents lblMeasureNotFound2 As System.Windows.Forms.Label
    Friend WithEvents lblMeasureNotFound3 As System.Windows.Forms.Label
    Friend WithEvents TabData As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBOM As System.Windows.Forms.TabPage
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents txtBOMPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtPN As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPN As System.Windows.Forms.Label
    Friend WithEvents ComboPNMode As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOM As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePNPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageCustom As System.Windows.Forms.TabPage
    ''' <summary>
    ''' This TabControl and the sets at TabDataN and TabDataW2 repeat the controls of TabData field
    ''' for field, differing only by suffix, so a change to one set usually needs the same change in
    ''' each of the others.
    ''' </summary>
    Friend WithEvents TabDataW1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents txtDescrW1 As System.Windows.Forms.TextBox
    Friend WithEvents txtBOMPrefixW1 As System.Windows.Forms.TextBox
    Friend WithEvents txtPNW1 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ComboPNModeW1 As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOMW1 As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePNPrefixW1 As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabDataN As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents txtDescrN As System.Windows.Forms.TextBox
    Friend WithEvents txtBOMPrefixN As System.Windows.Forms.TextBox
    Friend WithEvents txtPNN As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboPNModeN As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOMN As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePNPrefixN As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabDataW2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents txtDescrW2 As System.Windows.Forms.TextBox
    Friend WithEvents txtBOMPrefixW2 As System.Windows.Forms.TextBox
    Friend WithEvents txtPNW2 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboPNModeW2 As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOMW2 As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePNPrefixW2 As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents txtDist As System.Windows.Forms.TextBox
    ''' <summary>
    ''' An Infragistics drop-down button, which can show one of the popup containers declared next
    ''' when it is dropped down.
    ''' </summary>
    Friend WithEvents dropBtnHoleComp As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents PopupContainerHoles As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PopupFirstHole As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PopupInterHole As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PopupLastHole As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents GroupSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnDeleteSetting As System.Windows.Forms.Button
    Friend WithEvents btnApplySetting As System.Windows.Forms.Button
    Friend WithEvents BtnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents ComboSettings As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Three image lists, one per group of screws, washers and nuts, for controls that pick images
    ''' by index or key.
    ''' </summary>
    Friend WithEvents ImageListScrewLat As System.Windows.Forms.ImageList
    Friend WithEvents ImageWasherLat As System.Windows.Forms.ImageList
    Friend WithEvents ImageListNutLat As System.Windows.Forms.ImageList
    Friend WithEvents ToggleToll1 As System.Windows.Forms.CheckBox
    Friend WithEvents UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents ToggleHole1ScrewLen As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Title and value combos come in pairs, and the same pair recurs for W1, W2, N, W1A and W2A
    ''' further down.
    ''' </summary>
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The DataGridView lets the user edit tabular data directly; this one carries the W2A suffix
    ''' only.
    ''' </summary>
    Friend WithEvents GridCustomW2A As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleWasher2AActive As System.Windows.Forms.CheckBox
    Friend WithEvents ComboMaterialWasher2A As System.Windows.Forms.ComboBox
    Friend WithEvents lblMeasureNotFound2A As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents ComboNormativeWasher2A As System.Windows.Forms.ComboBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents PopupContainerWasher1A As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents GroupWasher1A As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons inside one GroupBox are mutually exclusive in Windows Forms, so checking one
    ''' of OptWasher1A_0, _1, _2 or _7 clears the others; the suffixes are not a continuous range.
    ''' </summary>
    Friend WithEvents OptWasher1A_7 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher1A_2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher1A_1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher1A_0 As System.Windows.Forms.RadioButton
    Friend WithEvents PopupContainerWasher2A As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents GroupWasher2A As System.Windows.Forms.GroupBox
    Friend WithEvents OptWasher2A_7 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher2A_2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher2A_1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWasher2A_0 As System.Windows.Forms.RadioButton
    Friend WithEvents ToggleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePlaceOnAllHoles As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleAllMaterial As System.Windows.Forms.CheckBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents ComboPartName As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ComboPartNameW1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ComboPartNameW1A As System.Windows.Forms.ComboBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents ComboPartNameW2A As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents ComboPartNameW2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents ComboPartNameN As System.Windows.Forms.ComboBox
    Friend WithEvents OptNut9 As System.Windows.Forms.RadioButton
    Friend WithEvents ToggleHoleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents OptScrew16 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboCustomTitlesW1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValuesW1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomTitlesW2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValuesW2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomTitlesN As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValuesN As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomTitlesW1A As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValuesW1A As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomTitlesW2A As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValuesW2A As System.Windows.Forms.ComboBox

    'Private variables
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Typed as Object, so any member access on it is resolved at run time rather than checked at
    ''' compile time.
    ''' </summary>
    Private m_objShapeAssembly As Object
    'Componenti
    Private m_cIZAss As interop.ICApiIronCAD.IZAssembly
    ''' <summary>
    ''' The screw, unlike the washers and nut, is held as Object, so calls on it are late-bound and
    ''' fail only at run time if the member does not exist.
    ''' </summary>
    Private m_cCompScrew As Object 'Screw
    ''' <summary>
    ''' Four Washer fields exist, matching the W1, W2, W1A and W2A control sets.
    ''' </summary>
    Private m_cCompWasher1 As Washer
    Private m_cCompWasher2 As Washer
    Private m_cCompWasher1A As Washer
    Private m_cCompWasher2A As Washer
    Private m_cCompNut As Nut
    Private m_cPlacement As Placement

    ''' <summary>
    ''' Plain Integer codes; nothing in these declarations limits their range.
    ''' </summary>
    Private m_iIDNorma As Integer
    Private m_iBoltType As Integer
    Private m_iScrewType As Integer
    Private m_iWasher1Type As Integer
    Private m_iWasher2Type As Integer
    Private m_iNutType As Integer
    Private m_iWasher1AType As Integer
    Private m_iWasher2AType As Integer
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' Three HoleType values, one each for the start, intermediate and last hole, matching the
    ''' PopupFirstHole, PopupInterHole and PopupLastHole containers.
    ''' </summary>
    Private m_iHoleStart As HoleType
    Private m_iHoleInter As HoleType
    Private m_iHoleLast As HoleType
    ''' <summary>
    ''' A unit from ICAOCommon.UnitUtils.
    ''' </summary>
    Private m_iUOM As ICAOCommon.UnitUtils.ICUnit
    Private m_bHoleLenAsScrew As Boolean

    ''' <summary>
    ''' Hex 101 is the Win32 WM_KEYUP message number, used with apiPostMessage to queue a key-up
    ''' message to a window.
    ''' </summary>
    Private Const WM_KEYUP = &H101
    'SetFocus API declaration...
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' PostMessageA puts the message in the target window's queue and returns at once without
    ''' waiting for it to be handled; a nonzero result means the post succeeded. A Declare without a
    ''' charset modifier marshals the String lParam as ANSI text.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, _
                                           ByVal wMsg As Integer, _
                                           ByVal wParam As Integer, _
                                           ByVal lParam As String) As Integer

End Class
