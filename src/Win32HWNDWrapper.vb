''' <summary>
''' Wraps a raw window handle as an IWin32Window so a WinForms form can take a native window as its
''' owner.
''' </summary>
Friend Class Win32HWNDWrapper
  Implements System.Windows.Forms.IWin32Window

  Private _hwnd As System.IntPtr

  Friend ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
    Get
      Return _hwnd
    End Get
  End Property

  Friend Sub New(ByVal Handle As System.IntPtr)
    _hwnd = Handle
  End Sub

End Class
