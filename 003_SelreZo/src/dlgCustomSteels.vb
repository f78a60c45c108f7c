<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgCustomSteels
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tsListDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsListIcons As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsListTiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboIShapeActive As System.Windows.Forms.ComboBox
    Friend WithEvents tsApplyConfig As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsApplyConfPart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsApplyConfAss As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsApplyConfScene As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboPartName As System.Windows.Forms.ComboBox

    'Captura de valores en el formulario
    Private m_bOnEdit As Boolean 'Indica si está editando
    Private m_bOnInit As Boolean 'Indica si se están intentando cargando los datos del dlg (Para evitar los disparos en cascada)
    Private m_cPlacement As Placement 'Colocación del elemento en el editor de croquis
    Private m_objShapePart As Object 'se utiliza en el procedimiento SetFillDefaults para el aspecto
    Private m_cIZElement As interop.ICApiIronCAD.IZElement 'Wrapper Zionic, elemento a tratar
    Private m_cCompToEdit As SelreZo 'elemento SteelComport para edición
    'editando. Me hubiera bastado con CurrentPage, pero algunas veces este puntero
    'da nothing al salir, así que hay que salvarlo antes
    Private m_iIdxPoint As Integer 'Indice de punto de inserción

    'para guardar los elementos universales a ocultar cuando hay que calcular o poner el generador
    Private m_objShapeArrowDrop As Object
    Private m_objShapeArrowLand As Object

    'Para enviar como mensaje al botón btnTriBall
    Const WM_KEYDOWN = &H100
    Const WM_KEYUP = &H101
    ''' <summary>
    ''' SetFocus returns the handle of the window that had the focus before, or zero when it fails.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Int32) As Int32
    ''' <summary>
    ''' PostMessageA only queues the message and returns at once, without waiting for the target
    ''' window to handle it. A nonzero result means the message was queued, not that it was
    ''' processed.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Int32, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

    ''' <summary>
    ''' This attribute makes the debugger step over the method by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally runs the base Dispose even when disposing the components throws, so the
        ' form's window and base resources are still released.
        Try
            ' With disposing False the call comes from the finalizer, where other managed objects
            ' must not be touched, so components is disposed only on an explicit Dispose. It stays
            ' Nothing when the designer created no component that needs it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
