Imports LansaTix.WorkFrame
Imports System.Data.OleDb

Namespace SyveTec
''' <summary>
''' アプリケーションオブジェクト動作時の標準動作を定義します。
''' </summary>
Public MustInherit Class DataInputApp
    Inherits DataApp

    '背景色
    Private Shared ReadOnly AppendBackground As Color = Color.FromArgb(240, 240, 240)     '追加処理時
    ''' <summary>
    ''' SetBackground paints the whole form with one of these colours on entry to each state:
    ''' AppendChk, SelectFh, UpdateChk and Indicate each pick their own, so the form's colour shows
    ''' the current mode.
    ''' </summary>
    Private Shared ReadOnly SelectBackground As Color = Color.FromArgb(200, 200, 240)     '検索・呼出
    Private Shared ReadOnly UpdateBackground As Color = Color.FromArgb(240, 240, 200)     '更新・削除
    Private Shared ReadOnly IndicateBackground As Color = Color.FromArgb(220, 220, 220)   'すでに削除されている場合の背景色

    '読込み、書込み用のテーブルデータオブジェクト
    Protected MainTable As RDBObject
    ''' <summary>
    ''' BodyTable and EBodyTable are optional detail tables. Every read and write checks them for
    ''' Nothing, so a subclass with only a header table can leave them unset. Both are fetched by
    ''' MainTable's primary key.
    ''' </summary>
    Protected BodyTable As RDBMultiObject
    Protected EBodyTable As RDBMultiObject
    ''' <summary>
    ''' Append, Update and Delete set this after a successful commit. Nothing in this class resets
    ''' it.
    ''' </summary>
    Protected RequireToRefreshList As Boolean = False   'データの更新に伴い一覧の更新が必要かどうか

    ''' <summary>
    ''' TransferFromDB of a screen without body rows returns BOTTOM: success (1), as Current does.
    ''' </summary>
    Public Const BOTTOM As Integer = 1

    'サーバURL
    Private ServerURL As String

    ''' <summary>
    ''' データをDBから対応項目に送ります.
    ''' </summary>
    Protected MustOverride Function TransferFromDB(ByVal fb As FormBase) As Integer

    ''' <summary>
    ''' データを対応項目からDBに送ります.
    ''' </summary>
    Protected MustOverride Sub TransferToDB(ByVal fb As FormBase)

    ''' <summary>
    ''' デフォルトコンストラクタ
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    '-------------------------------------------------------------------------------
    'DB検索operate
    '-------------------------------------------------------------------------------

    ''' <summary>
    ''' 現在の行の[再]検索行う
    ''' </summary>
    ''' <param name="fb"></param>
    ''' <returns>処理に成功した(sts = "select")場合1を返し、そうでない場合は0を返す。</returns>
    ''' <remarks>
    ''' 削除されていた場合、sts = "select"とするか、削除されている旨をユーザに通知し false を返す必要があります。
    ''' sts = "indicate" にしません。
    ''' </remarks>
    Public Overridable Function Current(ByVal fb As FormBase) As Integer
        '現在の行のデータを取得
        If BodyTable IsNot Nothing Then
            ' MainTable itself is not fetched again here. Only the detail tables are reloaded for
            ' the header's current key, so that TransferFromDB sees header and detail rows for the
            ' same record.
            BodyTable.Fetch(MainTable.GetPrimaryKey())
        End If
        If EBodyTable IsNot Nothing Then
            EBodyTable.Fetch(MainTable.GetPrimaryKey())
        End If
        'データをDBから対応項目に送ります.
        Return TransferFromDB(fb)
    End Function

    ''' <summary>
    ''' 現在の行の次の行のデータを検索します.
    ''' </summary>
    ''' <param name="fb"></param>
    ''' <returns>次の検索が成功した場合 TransferFromDB の戻り値を返し、そうでない場合は 0 を返します.</returns>
    Public Overridable Function NextFh(ByVal fb As FormBase) As Integer

        ' The detail tables and the screen change only when the header cursor actually moved. At
        ' the end of the data the form keeps showing the previous record and 0 is returned.
        If MainTable.FetchNext() Then
            '現在の行のデータを取得
            If BodyTable IsNot Nothing Then
                BodyTable.Fetch(MainTable.GetPrimaryKey())
            End If
            If EBodyTable IsNot Nothing Then
                EBodyTable.Fetch(MainTable.GetPrimaryKey())
            End If

            'DBから読んできたデータを各項目に送る
            Return TransferFromDB(fb)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' 現在の行の前の行のデータを検索します。
    ''' </summary>
    ''' <param name="fb"></param>
    ''' <returns>前の検索が成功した場合 TransferFromDB の戻り値を返し、そうでない場合は 0 を返します。</returns>
    Public Overridable Function Prev(ByVal fb As FormBase) As Integer

        ' Mirrors NextFh: when there is no earlier row the screen is left alone and 0 is returned.
        If MainTable.FetchPrev() Then
            '現在の行のデータを取得
            If BodyTable IsNot Nothing Then
                BodyTable.Fetch(MainTable.GetPrimaryKey())
            End If
            If EBodyTable IsNot Nothing Then
                EBodyTable.Fetch(MainTable.GetPrimaryKey())
            End If

            'データをDBから対応項目に送ります.
            Return TransferFromDB(fb)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' 最初の行のデータを検索します。
    ''' </summary>
    ''' <param name="fb"></param>
    ''' <returns>TransferFromDB の戻り値</returns>
    Public Overridable Function First(ByVal fb As FormBase) As Integer

        'カレント行のデータ取得のための前処理
        MainTable.FetchFirst()

        '現在の行のデータを取得
        If BodyTable IsNot Nothing Then
            ' Unlike NextFh, this ignores FetchFirst's result. The detail fetch and TransferFromDB
            ' run anyway, and the return value is whatever TransferFromDB gives.
            BodyTable.Fetch(MainTable.GetPrimaryKey())
        End If
        If EBodyTable IsNot Nothing Then
            EBodyTable.Fetch(MainTable.GetPrimaryKey())
        End If
        'DBから読んできたデータを各項目に送る
        Return TransferFromDB(fb)
    End Function

    ''' <summary>
    ''' 最後の行のデータを検索します。
    ''' </summary>
    ''' <param name="fb"></param>
    ''' <returns>TransferFromDB の戻り値</returns>
    Public Overridable Function Last(ByVal fb As FormBase) As Integer

        'カレント行のデータ取得のための前処理
        MainTable.FetchLast()

        '現在の行のデータを取得
        If BodyTable IsNot Nothing Then
            ' This is the same sequence as First, with the header moved to its last row.
            BodyTable.Fetch(MainTable.GetPrimaryKey())
        End If
        If EBodyTable IsNot Nothing Then
            EBodyTable.Fetch(MainTable.GetPrimaryKey())
        End If
        'DBから読んできたデータを各項目に送る
        Return TransferFromDB(fb)
    End Function

    ''' <summary>
    ''' 新規データを追加します。
    ''' </summary>
    ''' <param name="fb"></param>
    ''' <returns>処理に成功した場合 5 を返し、そうでない場合は 0 を返します。</returns>
    Public Overridable Function Append(ByVal fb As FormBase) As Integer

        '画面入力項目からデータベースへのデータ移動
        '「ヘッダ部」にフォーカスがある場合のみ
        'まとめてデータベースに書き込む(insert)

        '------------------------------------------------------------
        '作成するテーブル(テーブル名)
        '------------------------------------------------------------

        GetConnection.BeginTransaction()

        ' BeginTransaction is outside the Try, so a failure to start the transaction propagates
        ' without a rollback. From here on every failure path rolls back. TransferToDB is inside
        ' the Try so that an error while copying screen values also rolls back.
        Try
            TransferToDB(fb)

            ' The header is inserted before the details, all in one transaction, so a failing
            ' detail insert also undoes the header insert.
            MainTable.Insert()

            If BodyTable IsNot Nothing Then
                BodyTable.Insert()
            End If

            If EBodyTable IsNot Nothing Then
                EBodyTable.Insert()
            End If

        Catch ex As OleDbException
            Dim oleDbEs As OleDbErrorCollection = ex.Errors
            ' The SQLSTATE of the last error in the collection picks the message. '23505' gives
            ' the duplicate-key text, any other code starting with '23' gives the general
            ' constraint text, and anything else shows the provider's own message.
            Dim sqlState As String = oleDbEs.Item(oleDbEs.Count - 1).SQLState
            If sqlState.Equals("23505") Then
                '一意性制約違反
                fb.MsgBox("既に存在するキーのデータを重複して登録しようとしています。" + Environment.NewLine + _
                          "コード・伝票番号等をご確認下さい。", MsgBoxStyle.Exclamation)
            ElseIf sqlState.StartsWith("23") Then
                '23 整合性制約違反
                fb.MsgBox("データベースの制約に違反する追加処理が行われようとしています。" + Environment.NewLine + _
                          "既に存在するキーのデータを重複登録しようとしているかもしれません。" + Environment.NewLine + _
                          "コード・伝票番号等をご確認下さい。", MsgBoxStyle.Exclamation)
            Else
                fb.MsgBox("データベースへの挿入処理中にエラーが発生しました。" + Environment.NewLine + _
                          ex.Message, MsgBoxStyle.Exclamation)
            End If
            ' 0 tells the caller nothing was written. The table buffers are not cleared, so the
            ' entered values remain available for another attempt.
            GetConnection.Rollback()
            Return 0
        Catch
            ' Any exception other than OleDbException is rolled back and then rethrown unchanged
            ' for the caller to handle.
            GetConnection.Rollback()
            Throw
        End Try
        GetConnection.Commit()

        ' Buffers are cleared only after a successful commit. Clearing them earlier would drop the
        ' entered values on a failed write.
        MainTable.Clear()

        If BodyTable IsNot Nothing Then
            BodyTable.Clear()
        End If

        If EBodyTable IsNot Nothing Then
            EBodyTable.Clear()
        End If

        '更新を一覧表に反映する必要があることを示します。
        RequireToRefreshList = True

        ' 5 is Append's success code, distinct from the 1 that Update and Delete return. Every
        ' failure returns 0.
        Return 5
    End Function

    ''' <summary>
    ''' データを更新します。
    ''' </summary>
    ''' <param name="fb"></param>
    ''' <returns>処理に成功した場合 1 を返し、そうでない場合は 0 を返します。</returns>
    Public Overridable Function Update(ByVal fb As FormBase) As Integer

        '「ヘッダ部」にフォーカスがある場合のみ
        '(子テーブル有及び無のデータ更新処理)

        '------------------------------------------------------------
        '更新するテーブル(ヘッダ部-テーブル名 明細部-テーブル名)
        '------------------------------------------------------------
        Try
            ' Here BeginTransaction is inside the Try, so if it throws, the catch still calls
            ' Rollback. Rollback does nothing when no transaction was recorded.
            GetConnection.BeginTransaction()

            '画面項目からデータベースへのデータ移動
            TransferToDB(fb)

            MainTable.Update()

            If BodyTable IsNot Nothing Then
                '削除し、改めて挿入する
                BodyTable.Delete()
                ' Detail rows are rewritten by a Delete followed by an Insert rather than updated
                ' in place. Both run in the same transaction, so a failing insert brings back the
                ' old rows on rollback.
                BodyTable.Insert()
            End If

            If EBodyTable IsNot Nothing Then
                '削除し、改めて挿入する
                EBodyTable.Delete()
                EBodyTable.Insert()
            End If

        Catch ex As Exception
            ' Every exception, not only OleDb ones, is shown, rolled back and turned into a return
            ' value of 0. Nothing is rethrown.
            fb.MsgBox("データベースの更新処理中にエラーが発生しました。" _
                      + Environment.NewLine + ex.Message, MsgBoxStyle.Exclamation)
            GetConnection.Rollback()
            Return 0
        End Try

        GetConnection.Commit()

        MainTable.Clear()

        If BodyTable IsNot Nothing Then
            BodyTable.Clear()
        End If

        If EBodyTable IsNot Nothing Then
            EBodyTable.Clear()
        End If

        '更新を一覧表に反映する必要があることを示します。
        RequireToRefreshList = True

        Return 1
    End Function

    ''' <summary>
    ''' データを削除します。
    ''' </summary>
    ''' <param name="fb"></param>
    ''' <returns>処理に成功した場合 1 を返し、そうでない場合は 0 を返します。</returns>
    Public Overridable Function Delete(ByVal fb As FormBase) As Integer

        '「ヘッダ部」にフォーカスがある場合のみ
        '(子テーブル有及び無のデータ更新処理)

        '------------------------------------------------------------
        '更新するテーブル(ヘッダ部-テーブル名 明細部-テーブル名)
        '------------------------------------------------------------
        GetConnection.BeginTransaction()

        Try
            ' The header is deleted first, then the detail tables, all in one transaction, so a
            ' failure at any step rolls back the whole deletion. TransferToDB is not called, so
            ' the table objects are used as they stand.
            MainTable.Delete()

            If BodyTable IsNot Nothing Then
                BodyTable.Delete()
            End If

            If EBodyTable IsNot Nothing Then
                EBodyTable.Delete()
            End If

        Catch ex As Exception
            fb.MsgBox("データベースからの削除処理中にエラーが発生しました。" _
                      + Environment.NewLine + ex.Message, MsgBoxStyle.Exclamation)
            GetConnection.Rollback()
            Return 0
        End Try
        GetConnection.Commit()


        ' As in Append and Update, clearing and flagging the list happen only after the commit
        ' succeeded.
        MainTable.Clear()

        If BodyTable IsNot Nothing Then
            BodyTable.Clear()
        End If

        If EBodyTable IsNot Nothing Then
            EBodyTable.Clear()
        End If

        '更新を一覧表に反映する必要があることを示します。
        RequireToRefreshList = True

        Return 1
    End Function

    '-------------------------------------------------------------------------------
    'その他
    '-------------------------------------------------------------------------------

    ''' <summary>
    ''' 機能または処理の開始.
    ''' </summary>
    ''' <param name="FB"></param>
    ''' <remarks></remarks>
    Public Overridable Function BeginPrg(ByVal FB As FormBase) As Boolean
        ' Delegates to AppLauncher with the form. That call gives no result here, and True is
        ' always returned.
        AppLauncher.SwitchRunningProcess(FB)

        Return True
    End Function

    ''' <summary>
    ''' 追加処理進入時設定処理
    ''' </summary>
    Public Overridable Function AppendChk(ByVal fb As FormBase) As Boolean
        SetBackground(fb, AppendBackground)

        Return True
    End Function

    ''' <summary>
    ''' 検索処理
    ''' </summary>
    Public Overridable Function SelectFh(ByVal fb As FormBase) As Integer
        ' This handler returns an Integer, 1, while the other state handlers return Boolean True.
        SetBackground(fb, SelectBackground)

        Return 1
    End Function

    ''' <summary>
    ''' インジゲート状態の進入時設定処理（削除済等）
    ''' </summary>
    Public Overridable Function Indicate(ByVal fb As FormBase) As Boolean
        SetBackground(fb, IndicateBackground)

        Return True
    End Function

    ''' <summary>
    ''' 更新削除処理
    ''' </summary>
    Public Overridable Function UpdateChk(ByVal fb As FormBase) As Boolean
        SetBackground(fb, UpdateBackground)

        Return True
    End Function

    ''' <summary>
    ''' 終了
    ''' </summary>
    Public Overridable Function Close() As Integer
        'ヘルプウィンドウのインスタンスを破棄する
        HelpWindow.DisposeWindow()

        '終了処理
        Return 1
    End Function

    Private Sub SetBackground(ByVal fb As FormBase, ByVal bgColor As Color)
        ' Colours the form held by fb (fb.myForm), not fb itself.
        fb.myForm.BackColor = bgColor
    End Sub

    '-------------------------------------------------------------------------------
    'ダイアログ類
    '-------------------------------------------------------------------------------

    ''' <summary>
    ''' バージョン(about)ダイアログを開きます。
    ''' </summary>
    ''' <param name="FB"></param>
    ''' <returns></returns>
    Public Function AboutDialog_GetEvent(ByVal FB As FormBase) As Boolean
        ' Using disposes the dialog once ShowDialog returns. The dialog is modal to the calling
        ' form, and ServerURL is Nothing if SetServerURL was never called.
        Using ad As New AboutDialog()
            'サーバURLの登録をする
            ad.SetServerURL(ServerURL)
            ad.ShowDialog(FB.myForm)
        End Using
        Return True
    End Function

    ''' <summary>
    '''  サーバーURLを登録します.
    ''' </summary>
    ''' <param name="sUrl">URL</param>
    ''' <remarks></remarks>
    Public Sub SetServerURL(ByVal sUrl As String)
        ' The stored URL is read only by AboutDialog_GetEvent in this class.
        ServerURL = sUrl
    End Sub


    '-------------------------------------------------------------------------------
    'その他のメソッド
    '-------------------------------------------------------------------------------

    ''' <summary>
    ''' 別プロセスを起動する。
    ''' 起動したプロセスはメインプロセスの subject への参照を得、またその中で procInfo を設定します。
    ''' つまり、起動したプロセスが終了するとメインプロセスも終了します。また自身は処理中となり、
    ''' アクターでなくなります。
    ''' </summary>
    Protected Function ExecuteFile(ByVal FB As FormBase, ByVal FileName As String) As Process
        ' Returns the Process object from AppLauncher.Launch to the subclass.
        Return AppLauncher.Launch(FileName, FB)
    End Function

End Class
End Namespace
