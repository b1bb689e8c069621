' Repacks WPF modifier bits: Shift (4) becomes 1, Control stays 2, Alt (1) becomes 4, and Windows
' is dropped.
Option Explicit On
Option Strict On

Imports System.Windows.Input

Friend Class KeyCodeConverter
    Friend Shared Function GetModifierFlags(ByVal pm_e As KeyEventArgs) As Integer
        Dim bits As Integer = CInt(pm_e.KeyboardDevice.Modifiers)
        Return ((bits And 4) \ 4) Or (bits And 2) Or ((bits And 1) * 4)
    End Function
End Class
