Imports IronCADInterop20
Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window

    ''' <summary>
    ''' Stores the handle exactly as given, with no check for a zero handle.
    ''' </summary>
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub

    Private _hwnd As IntPtr

#Region "IWin32Window Members"

    ''' <summary>
    ''' Returns the stored handle unchanged, so a raw window handle can be passed wherever Windows
    ''' Forms expects an IWin32Window.
    ''' </summary>
    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get

    End Property

#End Region
End Class
