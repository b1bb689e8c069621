Friend Class CommConstants
    Friend Const CMD_START As Byte = 11 ' 開始コマンド
    Friend Const CMD_ABEND As Byte = 12 ' 異常終了コマンド
    Friend Const CMD_DLMD As Byte = 13 ' ダウンロードして終了コマンド
    Friend Const CMD_UPLD As Byte = 14 ' アップロードコマンド（データを送り、処理を継続する）
    Friend Const CMD_SKNXT As Byte = 15 ' スキップ次へコマンド（データは無し）
    Friend Const CMD_RNDWN As Byte = 16 ' 処理中断
    Friend Const CMD_COMP As Byte = 17 ' 正常終了（処理を終了し、クライアントへ制御を返す）
    Friend Const CMD_TITLE As Byte = 19 ' タイトル要求



    Friend Const CMD_RPSET As Byte = 61 ' REPビルドの設定
    Friend Const CMD_RPBLD As Byte = 62 ' REPビルド開始
    Friend Const CMD_RPCRS As Byte = 63 ' REPビルドクロス
    Friend Const CMD_RPPUT As Byte = 64 ' REPデータ送信
    Friend Const CMD_RPTRM As Byte = 65 ' REP行終了
    Friend Const CMD_RPEND As Byte = 66 ' REP終了



    Friend Const CMD_RTTLE As Byte = 71 ' タイトル情報の受信（階層処理で使用）
    Friend Const CMD_RGRAP As Byte = 72 ' GRP口の受信
    Friend Const CMD_RDTIL As Byte = 73 ' データ口の受信
    Friend Const CMD_RXTIL As Byte = 74 ' データ口制御の受信
    Friend Const CMD_RBEGN As Byte = 82 ' ビルドの開始情報
    Friend Const CMD_RLIST As Byte = 83 ' ビルドするREPリスト情報
    Friend Const CMD_RCROS As Byte = 84 ' クロス指定情報
    Friend Const CMD_RDATA As Byte = 85 ' REPへのデータ送信
    Friend Const CMD_REOL As Byte = 86 ' REP行の終わり
    Friend Const CMD_REND As Byte = 91 ' REP終了
    Friend Const CMD_BEGIN As Byte = 90 ' データビルドの開始情報
    Friend Const CMD_LIST As Byte = 89 ' データビルドの対象となるREPリスト情報
    Friend Const CMD_CROSS As Byte = 88 ' クロス指定情報
    Friend Const CMD_DATA As Byte = 92 ' データビルドにてデータを送信
    Friend Const CMD_EOL As Byte = 93 ' データビルドの行送り
    Friend Const CMD_DMND As Byte = 94 ' サーバから要求されたファイルの送信
    Friend Const CMD_DMNT As Byte = 95 ' ファイル転送要求（サーバの要求を待たないもの)
    Friend Const CMD_ATMT As Byte = 96

    Friend Const CMD_FRPLY As Byte = 99 ' フォルダのリプライ

    Friend Const BUFFER_LENGTH As Integer = 1024

End Class
