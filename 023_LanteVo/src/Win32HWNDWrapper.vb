''-----------------------------------------------
'' This class will wrap a windows handle
'' in a IWin32Window for modal dialogs
''-----------------------------------------------
Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window

    ''' <summary>
    ''' The handle is stored as given and is not checked for zero. This wrapper never owns or
    ''' releases the window.
    ''' </summary>
    Private _hwnd As IntPtr
    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub
End Class
