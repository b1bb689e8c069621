Imports System.Text

' アダプターに設定されたクッキー情報を保持する
Friend Class CookieForMANDALA
    Private entries As New Hashtable() ' ハッシュテーブル
    Private initialLength As Integer ' 初期化した時の文字列長

    Friend Sub New()
    End Sub
    Friend Sub New(ByVal pm_Cookie As String)
        Me.New() ' 初期化
        Dim pos As Integer, state As Integer, _
            buffer As StringBuilder, key As String
        initialLength = pm_Cookie.Length : pos = 0 : state = 0 : buffer = New StringBuilder(20) : key = Nothing : Dim value As String = Nothing
        While (pos < initialLength)
            Dim ch As Char = pm_Cookie(pos)
            Select Case state
                Case 0 ' KEY_VALUE ペアの処理に入ったばかり
                    If (DOPL.沁(ch)) Then ' KEY が始まった
                        buffer.Append(ch) : state = 1
                    End If
                Case 1 ' KEY の処理中
                    If (ch = "="c) Then ' KEY が終わった。
                        key = buffer.ToString() : buffer.Remove(0, buffer.Length) : value = String.Empty : state = 2
                    ElseIf (ch = ";"c) Then ' KEY が終わった。空の VALUE を想定する
                        key = buffer.ToString() : entries(key) = String.Empty : buffer.Remove(0, buffer.Length) : key = Nothing : value = Nothing : state = 0
                    Else ' KEY の途中
                        buffer.Append(ch)
                    End If
                Case 2 ' VALUE の処理中
                    If (ch = ";"c) Then ' VALUE が終わった
                        value = buffer.ToString() : entries(key) = value : buffer.Remove(0, buffer.Length) : key = Nothing : value = Nothing : state = 0
                    Else ' VALUE の途中
                        buffer.Append(ch)
                    End If
            End Select : pos += 1
        End While
        If (state = 1) Then ' 最後の KEY。空の VALUE を想定する
            entries(buffer.ToString()) = String.Empty
        ElseIf (state = 2) Then ' 最後の VALUE
            entries(key) = buffer.ToString()
        End If
    End Sub
    Friend Function GetValue(ByVal pm_Key As String) As String
        GetValue = entries(pm_Key) : Return GetValue
    End Function
    Friend Function ToCookieString() As String
        Dim builder As New StringBuilder(initialLength), first As Boolean = True
        For Each key As String In entries.Keys
            Dim value As String = entries(key)
            If (first) Then
                first = False
            Else
                builder.Append(";")
            End If
            builder.Append(key) : builder.Append("=") : builder.Append(value)
        Next
        ToCookieString = builder.ToString() : Return ToCookieString
    End Function

End Class
