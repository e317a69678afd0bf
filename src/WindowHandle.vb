' Wraps a raw window handle as an IWin32Window, so it can be passed wherever Windows Forms expects
' an owner window.
Imports System.Windows.Forms

Public Class WindowHandle
    Implements IWin32Window

    Private _Hwnd As IntPtr

    Public ReadOnly Property Handle() As IntPtr Implements IWin32Window.Handle
        Get
            Return _Hwnd
        End Get
    End Property

    Public Sub New(hwnd As IntPtr)
        _Hwnd = hwnd
    End Sub
End Class
