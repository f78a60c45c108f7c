' Declares the controls and module-level state of a Windows Forms dialog that configures a
' fastener assembly of a screw or bolt, two washers and a nut, plus hole placement, custom data
' and assembly BOM fields. The controls come from standard Windows Forms and from Infragistics
' tab, drop-down button, popup container, list view and tooltip libraries, and every control field
' is WithEvents so that event handlers can bind to it through Handles clauses. The same inputs
' repeat for each component: normative and material combos, a part-number mode combo, description,
' BOM prefix and part-number text boxes, and BOM and prefix toggles. Private fields hold the
' assembly object, the component objects, the selected type indices, the hole types and the
' dialog's mode flags. Two user32 functions and two keyboard message constants let the dialog set
' focus and post messages through the Windows API.
Imports Infragistics.Win.UltraWinToolTip

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgAssemblyGaldetec
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' TabTypes is the Infragistics tab control. The shared controls page holds controls that
    ''' Infragistics shows on every tab, while each UltraTabPageControl holds the controls of one
    ''' page.
    ''' </summary>
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents TabTypes As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' The four drop-down buttons are named after the screw, the first and second washer, and the
    ''' nut. An UltraDropDownButton can open a popup from its drop-down arrow as well as raise a
    ''' normal click.
    ''' </summary>
    Friend WithEvents dropBtnScrew As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents dropBtnWasher1 As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents dropBtnWasher2 As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents dropBtnNut As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents btnTriBall As System.Windows.Forms.Button

    Friend WithEvents ComboNorma As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents ComboMaterialScrew As System.Windows.Forms.ComboBox
    Friend WithEvents ComboLength As System.Windows.Forms.ComboBox
    Friend WithEvents ComboMeasure As System.Windows.Forms.ComboBox
    Friend WithEvents ComboNormativeScrew As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents lblMeasure As System.Windows.Forms.Label
    Friend WithEvents lblNorme As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboNormativeWasher1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboMaterialWasher1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' The Toggle...Active check boxes exist only for the two washers and the nut, not for the
    ''' screw group.
    ''' </summary>
    Friend WithEvents ToggleWasher1Active As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleWasher2Active As System.Windows.Forms.CheckBox
    Friend WithEvents ComboMaterialWasher2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboNormativeWasher2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToggleNutActive As System.Windows.Forms.CheckBox
    Friend WithEvents ComboMaterialNut As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboNormativeNut As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PicScrew As System.Windows.Forms.PictureBox
    Friend WithEvents PicNut As System.Windows.Forms.PictureBox
    Friend WithEvents PicWasher1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupScrew As System.Windows.Forms.GroupBox
    Friend WithEvents GroupWasher1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The radio-button suffixes do not form a contiguous range: bolts use 0, 1 and 3, and screws
    ''' use 0 to 5 and 8.
    ''' </summary>
    Friend WithEvents OptBolt3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBolt0 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew0 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptScrew8 As System.Windows.Forms.RadioButton
    Friend WithEvents TabPageCustom As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The W1, N and W2 suffixes each mark one repeated block of description, BOM prefix and
    ''' part-number text boxes, a PN mode combo, and BOM and PN prefix toggles. The W2 block sits
    ''' next to TabControl1 instead of a TabData-named control, so searching by name pattern will
    ''' miss it.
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
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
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
    ''' Each UltraPopupControlContainer hosts a control that is shown as a popup. Three of them are
    ''' named for the first, intermediate and last hole, matching the three HoleType fields below.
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
    ''' There is one image list for each of the screw, washer and nut, kept apart from the
    ''' PictureBox fields that display images.
    ''' </summary>
    Friend WithEvents ImageListScrewLat As System.Windows.Forms.ImageList
    Friend WithEvents ImageWasherLat As System.Windows.Forms.ImageList
    Friend WithEvents ImageListNutLat As System.Windows.Forms.ImageList
    Friend WithEvents ToggleToll1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The Imports at the top covers the UltraWinToolTip namespace, but this field still spells out
    ''' the full type name, so removing that Imports does not affect this declaration.
    ''' </summary>
    Friend WithEvents UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents ToggleHole1ScrewLen As System.Windows.Forms.CheckBox
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' GridCustom and the W1, W2 and N grids are separate DataGridView instances. Data entered in
    ''' one grid is not shared with the others unless code copies it across.
    ''' </summary>
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents GridCustomW1 As System.Windows.Forms.DataGridView
    Friend WithEvents GridCustomW2 As System.Windows.Forms.DataGridView
    Friend WithEvents GridCustomN As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageBOMAss As System.Windows.Forms.TabPage
    Friend WithEvents txtAssUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtAssDescr As System.Windows.Forms.TextBox
    Friend WithEvents txtAssPN As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ComboAssExpansion As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleAssBOM As System.Windows.Forms.CheckBox
    Friend WithEvents PicAss As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' The pitch and tolerance combos and their toggles carry numeric suffixes. ToggleToll1 is
    ''' declared earlier in the file, apart from the 2 and 3 sets.
    ''' </summary>
    Friend WithEvents ComboPitch2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboToll2 As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleToll2 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboPitch3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboToll3 As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleToll3 As System.Windows.Forms.CheckBox
    Friend WithEvents btnCalcLen As System.Windows.Forms.Button
    Friend WithEvents ComboPartsIntersection As System.Windows.Forms.ComboBox
    Friend WithEvents UltraListViewNuts As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents btnRotate As System.Windows.Forms.Button
    Friend WithEvents btnReverse As System.Windows.Forms.Button

#Region "Module Level Declarations - Variables"
    ''' <summary>
    ''' Booleans start as False in Visual Basic, so m_bOnInit, m_bOnEdit and m_bHoleLenAsScrew stay
    ''' cleared until code assigns them.
    ''' </summary>
    Dim m_bOnInit As Boolean
    ''' <summary>
    ''' m_objShapeAssembly and m_cCompScrew are typed Object, so member calls on them are late-bound
    ''' and resolve only at run time. A misspelled member fails when it runs, not when it compiles,
    ''' unlike the typed Washer, Nut and Placement fields.
    ''' </summary>
    Dim m_objShapeAssembly As Object
    ''' <summary>
    ''' This is an interface from an interop assembly. It stays Nothing until code assigns it, and
    ''' any call on it before then raises NullReferenceException.
    ''' </summary>
    Dim m_cIZAss As interop.ICApiIronCAD.IZAssembly
    Dim m_cCompScrew As Object
    Dim m_cCompWasher1 As Washer
    Dim m_cCompWasher2 As Washer
    Dim m_cCompNut As Nut
    Dim m_cPlacement As Placement

    ''' <summary>
    ''' These integer IDs and type indices default to 0, so reading one before it is assigned yields
    ''' 0, which is indistinguishable from a real index of 0.
    ''' </summary>
    Dim m_iIDNorma As Integer
    Dim m_iBoltType As Integer
    Dim m_iScrewType As Integer
    Dim m_iWasher1Type As Integer
    Dim m_iWasher2Type As Integer
    Dim m_iNutType As Integer


    Dim m_bOnEdit As Boolean
    ''' <summary>
    ''' HoleType fields default to the enum member whose value is 0, whether or not that member
    ''' means "no hole".
    ''' </summary>
    Dim m_iHoleStart As HoleType
    Dim m_iHoleInter As HoleType
    Dim m_iHoleLast As HoleType

    Dim m_bHoleLenAsScrew As Boolean

    ''' <summary>
    ''' These are the Windows keyboard message codes, with WM_KEYDOWN as hex 100 and WM_KEYUP as hex
    ''' 101. Both constants lack an As clause, so their type comes from the integer literal.
    ''' </summary>
    Private Const WM_KEYDOWN = &H100
    Private Const WM_KEYUP = &H101
#End Region

#Region "Module Level Declarations - WINAPI Legacy Stuffs"
    ''' <summary>
    ''' SetFocus moves keyboard focus to the given window handle and returns the handle that had
    ''' focus before, or 0 on failure.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" _
      Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' The PostMessageA alias is the ANSI entry point, so the String lParam is marshalled as an
    ''' ANSI string. PostMessage queues the message and returns at once, so the target window
    ''' handles it later and the call does not wait for it. A nonzero return means the message was
    ''' queued.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" _
      (ByVal hWnd As Integer, _
       ByVal wMsg As Integer, _
       ByVal wParam As Integer, _
       ByVal lParam As String) As Integer
#End Region

End Class
