' Wraps a raw Win32 window handle in an IWin32Window, so Windows Forms calls that expect an owner
' window can use it.
Option Explicit On
Option Strict On
Imports System.Windows.Forms
Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window
    Private _hwnd As IntPtr

    ''' <summary>
    ''' Stores the handle unchanged, and Handle returns exactly this value.
    ''' </summary>
    Public Sub New(ByVal Handle As IntPtr)
        Me._hwnd = Handle
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return Me._hwnd
        End Get
    End Property
End Class
