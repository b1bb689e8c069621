''' <summary>
''' Holds one output item's layout: screen item name, length, start and decimal positions, file
''' kind, field names and segment line, plus mode and type codes with fixed Short constants beside
''' them. KEY passes RepItemName through ComLib.CnvEtoJ; the base class adds source and target
''' controls.
''' </summary>
Public NotInheritable Class RepItem
    Inherits RepItemLocalOrOp

    ''' <summary>
    ''' 出力項目が画面と直接接する場合、その画面項目の項目名を格納するフィールド。
    ''' </summary>

    Public RepItemName As String
    Friend len As Integer '出力項目の長さ
    Friend [from] As Short '出力項目の開始位置
    Friend dec As Short '小数点の位置

    Friend fileKind As String 'ファイル種別
    Friend field As String() 'フィールド名
    Friend seg As Integer 'セグメント行
    Friend mulbytes As Boolean

    Friend Const OP As Integer = 1000

    Friend Const NOP As Short = 88

    Friend Const FILE As Short = 70

    Friend Const INT As Short = 73

    Friend Const INPUT As Short = 78

    Friend mode As Short

    Friend Const FIX As Short = 76

    Friend Const OP_ As Short = 85

    Friend Const DOS As Short = 45

    Friend [type] As Short

    Friend Function KEY() As String

        Return ComLib.CnvEtoJ(RepItemName)

    End Function

End Class
