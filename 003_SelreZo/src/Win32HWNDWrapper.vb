''' <summary>
''' Wraps a raw window handle, supplied at construction, as a Windows Forms IWin32Window whose
''' Handle property returns it unchanged.
''' </summary>
Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window

    Private _hwnd As IntPtr
    Public ReadOnly Property Handle() As IntPtr _
      Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property

    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub
End Class
