#Region "Imports directives"
Imports System.ComponentModel
#End Region

''' <summary>
''' class to create window win32 from handle
''' </summary>
Public Class Win32HWNDWrapper
    Implements IWin32Window
    Dim _hwnd As IntPtr

    Public ReadOnly Property Handle() As IntPtr Implements IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property

    ''' <summary>
    ''' Wraps a raw window handle so it can be passed where an IWin32Window owner is expected.
    ''' </summary>
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub

End Class
