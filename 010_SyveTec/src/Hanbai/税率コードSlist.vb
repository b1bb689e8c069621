' Pick list of 税率コード rows, filled via the central call "税率コード_SList", with a GetSize of 40 by 4.
' The base constructor receives "消費税コード".
Option Strict On
Option Explicit On

Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai

Public Class 税率コードSlist
    Inherits AbstractSListBox2
    Public Sub New(ByVal FB As FormBase)
        MyBase.New(FB, "消費税コード")
    End Sub
    Public Overrides Sub UpdateList(ByVal fb As FormBase)
        Dim Temp = CType(GetFormBase, FormLocalOrOp).invokeCentral("税率コード_SList")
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
        ' Takes the code from the first 2 characters. A row shorter than 2 characters makes
        ' Substring throw ArgumentOutOfRangeException.
        Return StringToInteger(Temp.Substring(0, 2))
    End Function
End Class
End Namespace
