' Pick list of 従業員コード rows, filled from the central call "従業員コード_SList", with a GetSize of 40 by
' 4.
Option Strict On
Option Explicit On
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai
Public Class 従業員コードSList
    Inherits AbstractSListBox2
    Public Sub New(ByVal FB As FormBase)
        MyBase.New(FB, "従業員コード")
    End Sub
    Public Overrides Sub UpdateList(ByVal fb As FormBase)
        Dim Temp = CType(GetFormBase, FormLocalOrOp).invokeCentral("従業員コード_SList")
        SetData(Temp)
    End Sub
    Protected Overrides Function GetSize() As System.Drawing.Size
        Return New Size(40, 4)
    End Function
    Public Function GetSelectedValue() As WrpInteger
        Dim Temp = GetSelectedText()
        If Temp Is Nothing Then
            Return Nothing
        End If
        ' Reads the code from the first 4 characters, the same length 従業員コードSListModel passes for
        ' the code. A row under 4 characters makes Substring throw ArgumentOutOfRangeException.
        Return StringToInteger(Temp.Substring(0, 4))
    End Function
End Class
End Namespace
