' Declares the fields of a Windows Forms dialog whose controls cover five gear kinds: spur, rack,
' bevel, sprocket and pulley. The controls are text boxes, labels, check boxes, combo boxes, a
' data grid, a status strip and a tooltip. Alongside them sit private state flags, placement and
' shape references, one model object per gear kind, and Win32 imports for setting focus and
' posting key messages.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtPulleyDE As System.Windows.Forms.TextBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents txtPulleyDP As System.Windows.Forms.TextBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    ''' <summary>
    ''' These three spur fields are Labels, not TextBoxes, so the user cannot type into them.
    ''' </summary>
    Friend WithEvents txtSpurDP As System.Windows.Forms.Label
    Friend WithEvents txtSpurDF As System.Windows.Forms.Label
    Friend WithEvents txtSpurDE As System.Windows.Forms.Label
    ''' <summary>
    ''' Each gear kind has its own Authored and Fast check box pair, and the triball toggle stands
    ''' apart from them.
    ''' </summary>
    Friend WithEvents ToggleAuthoredSpur As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastSpur As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleAuthoredRack As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastRack As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleAuthoredBevel As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastBevel As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBevelMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleAuthoredSprocket As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastSprocket As System.Windows.Forms.CheckBox
    Friend WithEvents ImageListPulley As System.Windows.Forms.ImageList
    Friend WithEvents ToggleAuthoredPulley As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastPulley As System.Windows.Forms.CheckBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' The two combo boxes and the grid are grouped by name for custom title and value entries.
    ''' </summary>
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The five unit-of-measure labels are numbered rather than named after the fields they sit
    ''' beside.
    ''' </summary>
    Friend WithEvents lblUOM1 As System.Windows.Forms.Label
    Friend WithEvents lblUOM2 As System.Windows.Forms.Label
    Friend WithEvents lblUOM3 As System.Windows.Forms.Label
    Friend WithEvents lblUOM4 As System.Windows.Forms.Label
    Friend WithEvents lblUOM5 As System.Windows.Forms.Label
    Friend WithEvents ComboPulleyFamily As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The status strip holds two labels: a general status text and one named for a data file.
    ''' </summary>
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents ComboPartName As System.Windows.Forms.ComboBox

    'On Edit (EDIT)
    Private m_bOnEdit As Boolean
    'On Initialization (INIT)
    Private m_bOnInit As Boolean
    'On DontUpdate (no more used)
    Private m_bDontUpdate As Boolean
    'Update component after initialization
    Private m_bUpdateComponent As Boolean
    'Placement
    Private m_cPlacement As Placement
    'IC Shape submitted to the querying S/A
    Private m_objShapePart As Object
    ''' <summary>
    ''' Both shape fields are typed Object, so calls on them are late-bound and are checked only at
    ''' run time.
    ''' </summary>
    Private m_objShapePart1 As Object
    ''' <summary>
    ''' This is a typed element interface from the CAD interop assembly, unlike the two Object
    ''' fields above.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    Private m_iGearType As Integer
    'Selecting Tab
    Private m_iSelectTab As Integer

    'Spur
    Private m_cSpur As Spur
    'Rack
    Private m_cRack As Rack
    'Bevel
    Private m_cBevel As Bevel
    'Sprocket
    Private m_cSprocket As Sprocket
    'Pulley
    Private m_cPulley As Pulley

    ''' <summary>
    ''' 256 is 0x100 and 257 is 0x101, the standard Win32 key-down and key-up message codes.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = 256
    Private Const WM_KEYUP As Integer = 257

    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' PostMessageA queues the message and returns without waiting, and lParam is marshalled as an
    ''' ANSI string pointer.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

End Class
