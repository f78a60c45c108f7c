' Part of a partial Windows Forms dialog class that declares its designer-generated controls, its
' private state fields, two Windows key-message constants and two user32 imports; it holds no
' executable logic. The controls include text boxes, check boxes, image lists, error providers and
' Infragistics tree, tooltip and color-picker components. Any code that reads these fields or
' calls the imported functions sits in the other partial parts of the class.
Imports Microsoft.Win32
Imports ICAOCommon.ICAOUtility
Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinTree
Imports bp = IPROMain.BackupProject

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls Friend WithEvents lets handlers bind through Handles clauses, and
    ''' reassigning a field moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents txtThreadDepth As System.Windows.Forms.TextBox
    Friend WithEvents PicThreadPreview As System.Windows.Forms.PictureBox
    Friend WithEvents txtPitch As System.Windows.Forms.TextBox
    Friend WithEvents lblP As System.Windows.Forms.Label
    Friend WithEvents lblThreadPitch As System.Windows.Forms.Label
    Friend WithEvents txtCallout As System.Windows.Forms.TextBox
    Friend WithEvents ToggleCallout As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleCalloutTD As System.Windows.Forms.CheckBox
    Friend WithEvents toggleCalloutP As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleCalloutC As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleCalloutD1 As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleCalloutH As System.Windows.Forms.CheckBox
    Friend WithEvents btnReduceDialog As System.Windows.Forms.Button
    Friend WithEvents ImageListSimpleHoles As System.Windows.Forms.ImageList
    Friend WithEvents ImageListTreeView As System.Windows.Forms.ImageList
    Friend WithEvents ImageListHead As System.Windows.Forms.ImageList
    Friend WithEvents ImageListCBoreHoles As System.Windows.Forms.ImageList
    Friend WithEvents ImageListCSinkHoles As System.Windows.Forms.ImageList
    Friend WithEvents ImageListCBoreSinkHoles As System.Windows.Forms.ImageList
    Friend WithEvents GroupSettings As System.Windows.Forms.GroupBox
    Friend WithEvents BtnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents ComboSettings As System.Windows.Forms.ComboBox
    Friend WithEvents btnApplySetting As System.Windows.Forms.Button
    Friend WithEvents btnDeleteSetting As System.Windows.Forms.Button
    Friend WithEvents UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents PanelLicExpired As System.Windows.Forms.Panel
    Friend WithEvents lblLicExpired As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Each ErrorProvider shows its error icons on its own, so a control can be flagged by one
    ''' without affecting the other.
    ''' </summary>
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents TreeViewHoles As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents lblDReal As System.Windows.Forms.Label
    Friend WithEvents lblActualD As System.Windows.Forms.Label
    Friend WithEvents btnLoadSettings As System.Windows.Forms.Button
    Friend WithEvents ErrCBore As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToggleLoadStandardAuto As System.Windows.Forms.CheckBox
    Friend WithEvents ComboUOM As System.Windows.Forms.ComboBox
    Friend WithEvents lblThreadPerInch As System.Windows.Forms.Label
    Friend WithEvents ToggleApplyColor As System.Windows.Forms.CheckBox
    Friend WithEvents ComboHoleColor As Infragistics.Win.UltraWinEditors.UltraColorPicker
    Friend WithEvents lblHoleColor As System.Windows.Forms.Label

#Region "Private Const e variables"

    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' These three fields are typed Object, so member calls through them are late-bound and
    ''' resolved only at run time.
    ''' </summary>
    Private m_objShapeHole As Object
    Private m_objPartToDrill As Object
    Private m_objPage As Object
    ''' <summary>
    ''' Both names on this line get the Double type and start at zero until they are assigned.
    ''' </summary>
    Private m_dblLungPart, m_dblLungPartUOM As Double
    Private m_iPrecision As Integer
    ''' <summary>
    ''' A non-generic ArrayList stores items as Object, so whatever is read back has to be cast or
    ''' used late-bound.
    ''' </summary>
    Private m_HoleArrList As Collections.ArrayList
    Private m_bOnInit As Boolean
    Private m_bOnStartup As Boolean
    Private m_bLicenseExpired As Boolean
    Private m_cICParentMatrix As ICAOCommon.ICMatrix4d
    Private m_bDontUpdateHole As Boolean
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' These are the standard Windows message identifiers for key down and key up, suitable as wMsg
    ''' for apiPostMessage.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101

#End Region

    ''' <summary>
    ''' SetFocus returns the handle of the window that had focus before the call, or zero if there
    ''' was none.
    ''' </summary>
    Private Declare Ansi Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' PostMessage puts the message in the target window's queue and returns at once without
    ''' waiting for it to be handled; a nonzero result means the message was queued.
    ''' </summary>
    Private Declare Ansi Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

End Class
