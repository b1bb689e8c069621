''' WorkFrame を利用するクライアントとセントラルプログラム間の通信に
''' 使われる定数値定義インターフェィス
'''
''' 番号 20 から 50 は将来に予約する!
'''
''' @version $Name$ $Revision$ $Date$
Friend Class CommConstants

    ' ----------------------------------------------------------------------------------
    '  選択演算種別
    ' ----------------------------------------------------------------------------------

    ' WorkFrame 10.54.04
    ' Serialization AGENT protocol.
    Friend Const OPE_SERIALIZATION_AGENT As Byte = 11

    ' コネクション中の通常対話（Java 側送信）。
    Friend Const OPE_CONVERSATION As Byte = 12

    ' ワークフレーム用コマンドビーンの名称。
    Friend Const COMMAND_BEAN As Byte = 13

    ' WorkFrame 用のコマンドレスポンスビーンの名称。
    Friend Const COMMAND_RESPONSE_BEAN As Byte = 14

    ' 指定された名のカレンダがワークフレームに存在しない場合のエラーレスポンス
    Friend Const ERROR_NO_CALENDAR As Byte = 15

    ' リモート制御インスタンスの生成
    Friend Const OPE_CREATE_INSTANCE As Byte = 16 ' was: 1

    ' リモート制御インスタンス上で実行中の処理コマンド
    Friend Const OPE_INSTANCE_COMMAND As Byte = 17 ' was: 3

    Friend Const OPE_CODE_19 As Byte = 19

    Friend Const OPE_START_INSTANCE As Byte = 61

    ' server side force termination.
    Friend Const OPE_TERMINATE As Byte = 62

    ' add: 10.18.01
    ' moved from WebAppCommunicator: opeCode.
    Friend Const OPE_CODE_63 As Byte = 63 ' 0x52,

    Friend Const OPE_CODE_64 As Byte = 64 ' 0x53,

    Friend Const OPE_CODE_65 As Byte = 65 ' 0x54,

    ' add: 10.19.01
    Friend Const OPE_CODE_66 As Byte = 66 ' 0x55,

    Friend Const OPE_CODE_71 As Byte = 71	' 0x60,

    Friend Const OPE_CODE_72 As Byte = 72	' 0x61,

    Friend Const OPE_CODE_73 As Byte = 73	' 0x62,

    Friend Const OPE_CODE_74 As Byte = 74	' 0x63,

    Friend Const OPE_CODE_76 As Byte = 76	' 0x64,

    Friend Const OPE_CODE_77 As Byte = 77	' 0x65,

    Friend Const OPE_CODE_78 As Byte = 78	' 0x66,

    Friend Const OPE_CODE_79 As Byte = 79	' 0x67,


    Friend Const OPE_CODE_82 As Byte = 82	' 0x70,

    Friend Const OPE_CODE_83 As Byte = 83	' 0x71,

    Friend Const OPE_CODE_84 As Byte = 84	' 0x72,

    Friend Const OPE_CODE_85 As Byte = 85		' 0x73,'△},

    Friend Const OPE_CODE_86 As Byte = 86

    Friend Const OPE_CODE_91 As Byte = 91
    Friend Const OPE_CODE_90 As Byte = 90
    Friend Const OPE_CODE_89 As Byte = 89
    Friend Const OPE_CODE_88 As Byte = 88

    Friend Const OPE_CODE_92 As Byte = 92 ' 0x75,'▽},
    Friend Const OPE_CODE_93 As Byte = 93 ' 0x76,
    Friend Const OPE_CODE_94 As Byte = 94 ' 0x77,

    Friend Const OPE_CODE_95 As Byte = 95

    Friend Const OPE_CODE_96 As Byte = 96

    Friend Const RESPONSE_ERROR As Byte = 99

    ' 通信バッファの標準サイズ。
    Friend Const BUFFER_SIZE As Integer = 1024

End Class
