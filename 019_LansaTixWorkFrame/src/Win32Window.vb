' Adapts a WPF window to the Windows Forms IWin32Window interface, so it can be passed where
' Windows Forms code expects an owner window. The constructor reads the native window handle
' through WindowInteropHelper and stores it. The Handle property only returns that stored value.
Imports System.Windows.Forms

'======================================================================
' Win32 ウィンドウのためのクラス
'======================================================================
Friend Class Win32Window
  Implements IWin32Window

  '====================================================================
  ' プライベート変数
  '====================================================================
  ' Win32 ウィンドウのハンドル
  '====================================================================
  Private pv_Win32WindowHandle As IntPtr

  '====================================================================
  ' コンストラクタ
  '====================================================================
  ' @param pm_WpfWindow  System.Windows.Window オブジェクト
  '--------------------------------------------------------------------
  Friend Sub New(
      pm_WpfWindow As System.Windows.Window
    )

    Dim l_WindowInteropHelper As New System.Windows.Interop.WindowInteropHelper(
        pm_WpfWindow
      )
    ' The handle is read once here and never refreshed, so the WPF window should already have its
    ' native window when this object is built.
    pv_Win32WindowHandle = l_WindowInteropHelper.Handle
    Return
  End Sub

  '====================================================================
  ' ウィンドウのハンドルの Getter
  '====================================================================
  Private ReadOnly Property Handle() As IntPtr Implements IWin32Window.Handle
    Get
      ' Handle is Private and is an interface implementation, so it can be read only through an
      ' IWin32Window reference.
      Return pv_Win32WindowHandle
    End Get
  End Property
End Class
