' Matches incoming request byte arrays against five pick-list request codes for data-input screens
' built on DataInputApp. Each REQUEST_..._SLIST field holds a single byte from 1 to 5. The
' IsRequest function with the same number returns True for that array, so the fields and the
' checks stay paired only through these literals.
Option Strict On
Option Explicit On

Imports SyveTec
Imports LansaTix.WorkFrame
Imports System.IO

Namespace Hanbai
Public MustInherit Class HanbaiDataInputApp
    Inherits DataInputApp
    ''' <summary>
    ''' Changing a code here also needs the literal in the matching IsRequest function changed.
    ''' </summary>
    Public Shared ReadOnly REQUEST_DENNUMBER_SLIST As Byte() = {1}
    Public Shared ReadOnly REQUEST_TOKCODE_SLIST As Byte() = {2}
    Public Shared ReadOnly REQUEST_SHOCODE_SLIST As Byte() = {3}
    Public Shared ReadOnly REQUEST_TANCODE_SLIST As Byte() = {4}
    Public Shared ReadOnly REQUEST_TAXCODE_SLIST As Byte() = {5}
    Public Function BeginPrgALcl(ByVal FB As FormBase) As Boolean
        Dim temp As String = Path.Combine(Application.StartupPath, "..\..")
        Return True
    End Function
    ' １．伝票番号のセレクリスト
    Public Function IsRequestDenNumberSlist(ByVal array As Byte()) As Boolean
        ' Only the first byte counts, so {1, 7} also matches. An empty array returns False, and
        ' Nothing throws NullReferenceException at Length. The same rule holds for the other four
        ' checks.
        If array.Length <= 0 OrElse array(0) <> 1 Then
            Return False
        End If
        Return True
    End Function
    ' ２．得意先コードのセレクトリスト
    Public Function IsRequestTokCodeSlist(ByVal array As Byte()) As Boolean
        If array.Length <= 0 OrElse array(0) <> 2 Then
            Return False
        End If
        Return True
    End Function
    ' ３．商品コードセレクトリスト
    Public Function IsRequest商品コードSlist(ByVal array As Byte()) As Boolean
        If array.Length <= 0 OrElse array(0) <> 3 Then
            Return False
        End If
        Return True
    End Function
    ' ４．従業員コードセレクトリスト
    Public Function IsRequest従業員コードSList(ByVal array As Byte()) As Boolean
        If array.Length <= 0 OrElse array(0) <> 4 Then
            Return False
        End If
        Return True
    End Function
    ' ５．消費税セレクトリスト
    Public Function IsRequest税率コードSlist(ByVal array As Byte()) As Boolean
        If array.Length <= 0 OrElse array(0) <> 5 Then
            Return False
        End If
        Return True
    End Function
    Public Overrides Function BeginPrg(ByVal FB As FormBase) As Boolean
        Return MyBase.BeginPrg(FB)
    End Function
End Class
End Namespace
