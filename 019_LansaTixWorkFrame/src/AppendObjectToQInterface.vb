'======================================================================
' ワークフレーム・オブジェクトを Extension に追加する機能
' を定義するためのインタフェース
'======================================================================
Friend Interface AppendObjectToQInterface
  '
  ' Extension の最後に pm_Object を登録する
  '
  Sub AppendObjectToQ(
      pm_Object As Object
    )
End Interface
