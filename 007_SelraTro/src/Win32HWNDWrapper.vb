Imports System.Windows.Forms

''' <summary>
''' Lets a foreign window handle act as an IWin32Window dialog owner.
''' </summary>
Public Class Win32HWNDWrapper
    Implements IWin32Window

    Private _hwnd As IntPtr
    ''' <summary>
    ''' Interface member implementation thanks to the implicit
    ''' property implementation.  Kind of lets in sync with 
    ''' the underlying interface member name.
    ''' </summary>
    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property

    ''' <summary>
    ''' A constructor which takes in Handle to be wrapped
    ''' to sit on an owner Form.
    ''' </summary>
    Sub New(Handle As IntPtr)
        ' Stored as given, IntPtr.Zero included; never destroyed here.
        _hwnd = Handle
    End Sub
End Class
