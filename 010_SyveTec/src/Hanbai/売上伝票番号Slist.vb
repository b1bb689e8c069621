' Pick list of 売上伝票番号 rows, refilled from the central call "売上伝票番号_SList" whenever UpdateList
' runs, with a GetSize of 40 by 8.
Option Strict On
Option Explicit On
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai
Public Class 売上伝票番号Slist
    Inherits AbstractSListBox2

    Public Sub New(ByVal FB As FormBase)
        MyBase.New(FB, "伝票番号")
    End Sub
    Public Overrides Sub UpdateList(ByVal fb As FormBase)
        Dim Temp = CType(GetFormBase, FormLocalOrOp).invokeCentral("売上伝票番号_SList")
        SetData(Temp)
    End Sub
    Protected Overrides Function GetSize() As System.Drawing.Size
        Return New Size(40, 8)
    End Function
    Public Function GetSelectedValue() As WrpInteger
        Dim Temp = GetSelectedText()
        If Temp Is Nothing Then
            Return Nothing
        End If
        ' The number is read from the first 8 characters of the row. A row shorter than 8 makes
        ' Substring throw ArgumentOutOfRangeException.
        Return StringToInteger(Temp.Substring(0, 8))
    End Function
End Class
End Namespace
