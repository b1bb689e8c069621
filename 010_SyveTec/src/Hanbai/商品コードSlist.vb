Option Strict On
Option Explicit On
Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Hanbai
''' <summary>
''' Product code pick list. GetSelectedValue assumes each row starts with the code, followed by a
''' space and the name.
''' </summary>
Public Class 商品コードSlist
    Inherits AbstractSListBox2
    Public Sub New(ByVal FB As FormBase)
        MyBase.New(FB, "商品コード")
    End Sub
    Public Overrides Sub UpdateList(ByVal fb As FormBase)
        Dim Temp = CType(GetFormBase, FormLocalOrOp).invokeCentral("商品コード_SList")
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
        ' Returns the part of the selected row before the first space as the code. Returns Nothing when no
        ' row is selected.
        Dim Pos As Integer = Temp.IndexOf(" "c)
        If Pos < 0 Then
            Return Temp
        End If
        Return Temp.Substring(0, Pos)
    End Function
End Class
End Namespace
