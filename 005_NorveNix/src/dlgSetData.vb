' Declares the designer-managed part of a Windows Forms dialog: its Dispose override, the
' component container, the controls exposed as WithEvents fields, and private state fields.
' Because the class is Partial, other parts can attach handlers to these controls with Handles
' clauses. On disposal, the container's components are released before the base form's own
' cleanup.
Imports System.Drawing
Imports GARSAVIKDrill.clsICAutomation
Imports GARSAVIKHoles.clsHole
Imports System.Windows.Forms
Imports System.Windows.Forms.Control
Imports WW
Imports System.ComponentModel
Imports System.ComponentModel.TypeConverter
Imports System.Enum
Imports System.Environment
Imports CX_ICAOCommon.clsICAOCommon
Imports IPROMain
Imports GARSAVIKDrill.clsICAutomation.eBehaviorClass
Imports ICAOCommon
Imports interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSetData
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call, not from the finalizer,
            ' and only if one was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base cleanup always runs last, after the form's own components.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets event handlers bind to them through Handles clauses.
    ''' </summary>
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsBtnExport2D As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboUOM As System.Windows.Forms.ComboBox
    Friend WithEvents btnRefreshParamCols As System.Windows.Forms.Button
    ''' <summary>
    ''' This Infragistics tab control, with a shared-controls page and two tab pages, hosts the
    ''' dialog's content.
    ''' </summary>
    Friend WithEvents TabData As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GridExcelFields As System.Windows.Forms.DataGridView
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSearchFolders As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

#Region "Private Member"
    ''' <summary>
    ''' Hold IronCAD COM interface references for the application and an element, typed from the
    ''' interop namespace.
    ''' </summary>
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    Private m_bOnInit As Boolean
    Private m_objShape As Object
    Private m_bParamApplied As Boolean
    Private m_bImageUpdated As Boolean
    Private Const MIN_ROWS As Integer = 1
    Private m_iPos As Integer

    Private m_bKeyControl As Boolean
    ''' <summary>
    ''' Typed as an Infragistics UltraGrid cell, while GridExcelFields is a standard DataGridView.
    ''' </summary>
    Private m_cPrevActiveCell As Infragistics.Win.UltraWinGrid.UltraGridCell
#End Region 'Private Member

End Class
