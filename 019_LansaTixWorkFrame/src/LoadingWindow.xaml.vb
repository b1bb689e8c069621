' Code-behind for a WPF window whose constructor only loads its XAML-defined content through
' InitializeComponent.
Option Explicit On
Option Strict On

Imports System.Windows
Imports System.Windows.Controls

'''<summary>
'''LoadingWindow コントロールです。
'''</summary>
Partial Class LoadingWindow
    Inherits Window

    Public Sub New()
        MyBase.New()

        '________________________________________________________
        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()
        '________________________________________________________
    End Sub
End Class
