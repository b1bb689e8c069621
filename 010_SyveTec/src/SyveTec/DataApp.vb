Imports LansaTix.WorkFrame

Namespace SyveTec
''' <summary>
''' アプリケーションオブジェクト動作時の標準動作を定義します。
''' </summary>
Public Class DataApp

    '接続コネクションオブジェクト
    Private Connection As RDBConnection

    ''' <summary>
    ''' 接続コネクションオブジェクトを返します。
    ''' </summary>
    Public Function GetConnection() As RDBConnection
        ' Stays Nothing until OpenALcl has connected, so callers such as CloseBLcl have to check
        ' for Nothing before using it.
        Return Me.Connection
    End Function

    '--------------------------------------------
    'データベース
    '--------------------------------------------

    ''' <summary>
    ''' データベースを開く
    ''' データベース接続ができない場合は警告と共にアプリケーションを終了します。
    ''' </summary>
    Public Overridable Function OpenALcl(ByVal fb As FormBase) As Boolean

        Try
            ' Each call opens a new physical connection and stores it in Connection, replacing any
            ' reference held before.
            Connection = RDBConnection.GetConnection()
        Catch ex As Exception
            Dim message As String
            message = "データベース接続ができませんでした。" + Environment.NewLine + _
            "データベースが正しくインストールされているか、" + Environment.NewLine + _
            "また正しく稼働しているかを確認してください。" + Environment.NewLine + Environment.NewLine + _
            ex.Message
            ' The dialog text is a fixed explanation, then a blank line, then the exception's own
            ' message, shown under the form's title.
            fb.MessageBoxShow(message, fb.MyTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

            '緊急エラー終了する。
            CType(fb, FormLocalOrOp).EmergencyExit()

        End Try

        Return True
    End Function

    ''' <summary>
    ''' データベースを閉じる
    ''' </summary>
    Public Overridable Function CloseBLcl() As Boolean

        Dim cn As RDBConnection = Me.GetConnection
        ' When no connection was ever opened, closing is skipped, so calling this before OpenALcl
        ' just returns True.
        If cn IsNot Nothing Then
            cn.Close()
        End If

        Return True
    End Function

End Class
End Namespace
