' Wraps a raw window handle in an IWin32Window so Windows Forms calls that need an owner window
' can accept it.
Imports System.Windows
Imports System.Windows.Forms


Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window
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
