' Pick list of 得意先コード rows, filled from the central call "得意先コード_SList", with a GetSize of 40 by
' 8.
Option Strict On
Option Explicit On
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai
Public Class 得意先コードSlist
    Inherits AbstractSListBox2
    Public Sub New(ByVal FB As FormBase)
        MyBase.New(FB, "得意先コード")
    End Sub
    Public Overrides Sub UpdateList(ByVal fb As FormBase)
        Dim Temp = CType(GetFormBase, FormLocalOrOp).invokeCentral("得意先コード_SList")
        SetData(Temp)
    End Sub
    Protected Overrides Function GetSize() As System.Drawing.Size
        Return New Size(40, 8)
    End Function
    Public Function GetSelectedValue() As String
        Dim Temp = GetSelectedText()
        If Temp Is Nothing Then
            Return Nothing
        End If
        ' Unlike the integer lists, the code comes back as text cut at exactly 8 characters. A row
        ' shorter than 8 throws ArgumentOutOfRangeException.
        Return Temp.Substring(0, 8)
    End Function
End Class
End Namespace
