' Partial Windows Forms dialog that releases its designer component container on disposal and
' holds private state: two application object references, a string array and three Boolean flags.
Imports System.runtime.InteropServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgExport3D
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees the base form's disposal runs even if disposing the container throws.
        Try
            ' Components are freed only on explicit disposal and only when a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Private m_bDontUpdate As Boolean
    Private m_objICApp As Object
    Private m_cIronCADApp As interop.ICApiIronCAD.IZBaseApp
    Private m_strFiles() As String
    Private m_bInElaboration As Boolean
    Private m_bProcessInterrupted As Boolean

End Class
