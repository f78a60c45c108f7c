' Holds two small helper classes. Win32HWNDWrapper lets a raw window handle act as an
' IWin32Window, so a WinForms form can be shown owned by a non-.NET window. SettingInfo pairs a
' display name with an integer id.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Public Class Win32HWNDWrapper

    Implements IWin32Window

    Private _hwnd As IntPtr
    Public ReadOnly Property Handle() As System.IntPtr Implements IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property

    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub
End Class

Public Class SettingInfo
    Private m_strName As String
    Private m_IId As Integer

    Public Sub New(ByVal strName As String, ByVal iId As Integer)
        m_strName = strName
        m_IId = iId
    End Sub

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return m_IId
        End Get
        Set(ByVal Value As Integer)
            m_IId = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Returning the name lets list controls display the item by its name while the id stays on
        ' the object.
        Return m_strName
    End Function
End Class
