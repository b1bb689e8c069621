' Declares an item record whose fields hold per-item values and character-code constants, deriving
' from a base class that supplies two Windows Forms control references.
Option Strict On
Option Explicit On 
#If TARGET_DB <> "INFORMIX" Then
Imports System.Data.SqlClient
#End If

Public NotInheritable Class RepItem
  Inherits RepItemLocalOrOp
  Public RepItemName As String '＞場所項目名称番号
''↓F1 ヒント/ステータスバー表示用
  Friend 呰 As Integer '行番号
  Friend 呷 As Short '項目タイプ
  Friend 呱 As Short '項目no
  Friend 呟 As String '項目タイプにより 1番目エレメントはバイナリーデータを格納(A,D,F,K,Z用)バイナリーみeval用
  Friend 咎() As String
  Friend 呵 As Integer '現在位置にツールバーあり
  Friend 咏 As Boolean '最後に改変された
  Friend Const MaxNodes As Integer = 1000 '本体のMaxノード数
  ''' <summary>
  ''' These Short constants equal the ASCII codes of X, F, I, N, L, U and the minus sign; for
  ''' example, 88 is 'X' and 45 is '-'.
  ''' </summary>
  Friend Const CharX As Short = 88
  Friend Const CharF As Short = 70
  Friend Const CharI As Short = 73
  Friend Const CharN As Short = 78
  Friend 吼 As Short
  Friend Const CharL As Short = 76
  Friend Const CharU As Short = 85
  Friend Const CharMinus As Short = 45
  Friend 吽 As Short '掲示する内容なし

  ''' <summary>
  ''' The result is ComLib.蕘 applied to RepItemName, returned by assigning to the function name.
  ''' </summary>
  Friend Function 吁() As String '表示用アイテム名称
    吁 = ComLib.蕘(Me.RepItemName)
  End Function
End Class

''' <summary>
''' MustInherit, so it is only used through derived classes such as RepItem.
''' </summary>
Public MustInherit Class RepItemLocalOrOp
  Friend LB As System.Windows.Forms.Control   '項目選択ボタン（リストの項目名称である事を示す）
  Friend CS As System.Windows.Forms.Control   '項目選択ボタン（項目名称、数、最後値があれば追加可能な事を示す、濃いグレー）

End Class
