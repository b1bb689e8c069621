' Holds the per-item and form-level hook methods of an order-entry screen built on the FormBase
' framework: skip decisions, initial and derived values, input checks, selection lists and error
' display. State is shared through the object returned by fB.getCommon, which each class casts to
' its own nested Common interface. 受注業務.追加モード sets the 追加モードに移行直後 flag, 受注日付.初期値双方 reads it to
' default the date to today, and 受注日付.後処理 clears it. Input checks return numeric codes that the
' matching 応答表示 turns into a beep and a red status-line message.
Imports LansaTix.WorkFrame

Friend Class 受注コード
    ''' <summary>
    ''' Latch that starts False, so the first スキップ after construction or after 前処理 in Modify mode
    ''' moves the cursor on, and later calls stop on the item.
    ''' </summary>
    Private 手動カーソル移動 As Boolean
    ''' <summary>
    ''' Resets the latch only in Modify mode; in every other mode it keeps its value. Returns True
    ''' in every case.
    ''' </summary>
    Friend Function 前処理(ByVal fB As FormBase) As Boolean
        If fB.Mode = FormBase.PrcMode.Modify Then
            手動カーソル移動 = False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Returns True once after each reset, forcing the cursor Forwards, then returns False until
    ''' 前処理 resets the latch again.
    ''' </summary>
    Friend Function スキップ(ByVal fB As FormBase) As Boolean
        If 手動カーソル移動 Then
            Return False
        Else
            'カーソルをデータ移動方向へ移動
            fB.CursorDirection = FormBase.CsrDirection.Forwards
            手動カーソル移動 = True
            Return True
        End If
    End Function

    ''' <summary>
    ''' The dialog's own result is ignored; the chosen code is read from fB.sListCom and returned as
    ''' text, or Nothing when that is empty.
    ''' </summary>
    Friend Function 選択リスト(ByVal fB As FormBase, ByVal iB_受注コード As ItemBase) As String
        Dim Dlg As SyveTec.SListBases.SListBase12
        Dim dlgRes As DialogResult

        Dlg = New Dlg受注コード(fB, iB_受注コード)
        dlgRes = Dlg.ShowDialog(fB.myForm)

        If Not fB.sListCom Is Nothing Then
            Return CStr(fB.sListCom)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Code 0 returns at once with no beep or message. Any other code beeps and shows red text, and
    ''' unknown codes get a generic message that includes the number. Returns True in every case.
    ''' </summary>
    Friend Function 応答表示(ByVal fB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Dim ErMsg As String

        Select Case Cd_Error
            Case 0
                Return True
            Case 600
                ErMsg = "受注コードに誤りがあります。"
            Case 601
                ErMsg = "動作モードの変更がキャンセルされました。"
            Case Else
                ErMsg = "登録されていないメッセージ " & Cd_Error.ToString & " です。"
        End Select

        fB.Beep()
        fB.StatusOut(ErMsg, Color.Red)

        Return True
    End Function

End Class

Friend Class 受注個数
    ''' <summary>
    ''' Skips only when both quantity and product code are empty. Example: when moving Backwards
    ''' with both empty, the direction becomes Reverse and True is returned; with a quantity of 5 it
    ''' returns False and the cursor stops here.
    ''' </summary>
    Friend Function スキップ(ByVal fB As FormBase, ByVal 受注個数 As WrpDecimal, ByVal 商品コード As String) As Boolean
        If 受注個数 Is Nothing AndAlso 商品コード = String.Empty Then
            If fB.CursorDirection = FormBase.CsrDirection.Backwards Then
                'カーソルをデータ移動方向と逆向きへ移動
                fB.CursorDirection = FormBase.CsrDirection.Reverse
            End If

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' 400 asks for a value of at least 1, and 401 asks for one below 10,000.
    ''' </summary>
    Friend Function 応答表示(ByVal fB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Dim ErMsg As String

        Select Case Cd_Error
            Case 0
                Return True
            Case 400
                ErMsg = "１以上の数にしてください。"
            Case 401
                ErMsg = "10,000 より小さい数にしてください。"
            Case Else
                ErMsg = "登録されていないメッセージ " & Cd_Error.ToString & " です。"
        End Select

        fB.Beep()
        fB.StatusOut(ErMsg, Color.Red)

        Return True
    End Function

End Class

Friend Class 受注合計金額
    ''' <summary>
    ''' Passes the summed amount through unchanged, so the order total always equals 計_受注金額.
    ''' </summary>
    Friend Function 派生値双方(ByVal 計_受注金額 As WrpDecimal) As WrpDecimal
        Return 計_受注金額
    End Function
End Class

Friend Class 受注日付
    ''' <summary>
    ''' This class only reads 有効日付, while 受注業務 writes it through its own view of the same object.
    ''' </summary>
    Friend Interface Common
        ReadOnly Property 有効日付 As Date
        Property 追加モードに移行直後 As Boolean
    End Interface

    ''' <summary>
    ''' Text of a cleared date field. 入力チェック双方 and スキップ compare against it exactly, while 初期値双方
    ''' compares trimmed text, so that check also matches when surrounding spaces differ.
    ''' </summary>
    Private ReadOnly クリア表示 As String = "　  -  -  "

    Friend Function 初期値双方(ByVal fB As FormBase, _
             ByVal 受注日付 As String, _
             ByVal 詳_受注日付 As ItemBase) As String
        Dim com As Common
        com = CType(fB.getCommon, Common)

        ' Today's date is used right after switching to add mode, or when the field is empty or
        ' cleared. Otherwise the stored text is reparsed and reformatted with the item's
        ' FormatChr.
        If com.追加モードに移行直後 OrElse _
           受注日付 = String.Empty OrElse _
           受注日付.Trim = クリア表示.Trim Then
            Return FormSuper.FormatDate(Today, 詳_受注日付.FormatChr)
        Else
            ' CVDate throws if the text is not a valid date.
            Return FormSuper.FormatDate(FormSuper.CVDate(受注日付), 詳_受注日付.FormatChr)
        End If
    End Function

    ''' <summary>
    ''' Returns 0 for the exact cleared text, 100 for text that is not a date, and 101 for a date
    ''' before the shared 有効日付. Any other valid date returns 0. 応答表示 in this class turns 100 and 101
    ''' into messages.
    ''' </summary>
    Friend Function 入力チェック双方(ByVal fB As FormBase, ByVal 受注日付 As String) As Integer
        If 受注日付 = クリア表示 Then
            Return 0
        Else
            If fB.IsDateString(受注日付) Then
                Dim com As Common
                com = CType(fB.getCommon, Common)

                If FormSuper.CVDate(受注日付) < com.有効日付 Then
                    Return 101
                End If

                Return 0
            Else
                Return 100
            End If
        End If
    End Function

    Friend Function スキップ(ByVal 受注日付 As String, _
                       ByVal 項_受注日付 As Control) As Boolean
        ' Never skips. When the field holds something other than the cleared text, it puts the
        ' caret at character index 7; the cast fails if the control is not a TextBox.
        If 受注日付 <> クリア表示 Then
            'カーソル位置を移す
            CType(項_受注日付, TextBox).SelectionStart = 7
        End If
        Return False
    End Function

    Friend Function 応答表示(ByVal fB As FormBase, _
            ByVal Cd_Error As Integer, _
            ByVal iB_受注日付 As ItemBase) As Boolean
        Dim ErMsg As String

        Select Case Cd_Error
            Case 0
                'No Error
                Return True
            Case 100
                '日付に誤りが有ります。
                ErMsg = "日付に誤りがあります。"
            Case 101
                '独自エラー
                Dim com As Common
                com = CType(fB.getCommon, Common)
                ' The message is built from the current shared 有効日付, formatted the same way as the
                ' item, so it matches the limit that 入力チェック双方 applied.
                ErMsg = FormSuper.FormatDate(com.有効日付, iB_受注日付.FormatChr) & " 以降の日付にしてください。"

            Case Else
                ErMsg = "登録されていないメッセージ " & Cd_Error.ToString & " です。"
        End Select

        fB.Beep()
        fB.StatusOut(ErMsg, Color.Red)

        Return True
    End Function

    Friend Function 選択リスト(ByVal fB As FormBase, _
                   ByVal IB_This As ItemBase) As String
        Dim Dlg As SyveTec.SListBases.SListCalendar18
        Dim dlgRes As DialogResult

        Dlg = New SyveTec.SListBases.SListCalendar18
        dlgRes = Dlg.ShowDialog(fB.myForm)

        ' Only an OK result returns a date, formatted with the item's FormatChr; cancelling
        ' returns Nothing.
        If dlgRes = DialogResult.OK Then
            'カレンダー画面で”日付”が選択された場合
            Return FormSuper.FormatDate(CType(Dlg.SListReturn, Date), IB_This.FormatChr)
        Else
            Return Nothing
        End If
    End Function

    Friend Function 後処理(ByVal fB As FormBase, ByVal 受注日付 As String) As String
        Dim com As Common
        com = CType(fB.getCommon, Common)

        ' Clearing the flag makes later 初期値双方 calls reformat the stored date instead of replacing
        ' it with today. The date itself is returned unchanged.
        com.追加モードに移行直後 = False

        Return 受注日付
    End Function

End Class

Friend Class 受注業務
    ''' <summary>
    ''' Writes 有効日付 and reads and writes the key and the flag, over the same shared object that 受注日付
    ''' sees.
    ''' </summary>
    Friend Interface Common
        Property 画面データキー As String
        WriteOnly Property 有効日付 As Date
        Property 追加モードに移行直後 As Boolean
    End Interface

    ''' <summary>
    ''' Set only by 実行開始処理; 更新モード has no FormBase parameter and uses this field, so it needs 実行開始処理
    ''' to have run first.
    ''' </summary>
    Private fB As FormBase
    Private ReadOnly 有効日付定数 As Date

    Private Declare Ansi Function WinHelp Lib "user32" Alias "WinHelpA" (ByVal hwnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer

    Friend Function 実行開始処理(ByVal fB As FormBase) As Boolean
        Dim com As Common
        Dim ix As Integer

        Debug.WriteLine("FormHook: 受注業務_BeginPrg")

        fB.DebugFormHook = True
        fB.DebugItemHook = True
        fB.ShowTransferDataSize = True

        ' Stores the form and publishes 有効日付定数 to the shared object before any date check reads
        ' it.
        Me.fB = fB
        com = CType(fB.getCommon, Common)
        com.有効日付 = 有効日付定数

        fB.BackColors(1) = System.Drawing.ColorTranslator.FromOle(16777152)

        '表示行を１行置きにする編集のサンプル
        ix = fB.BodyPx
        ' Positions from BodyPx up to EBodyPx are grouped into blocks of BodyV, and every odd
        ' block gets colour index 1. Example: with BodyPx 10 and BodyV 3, positions 10–12 form
        ' block 0 and stay unchanged, while 13–15 form block 1 and are marked.
        While ix < fB.EBodyPx
            If (ix - fB.BodyPx) \ fB.BodyV Mod 2 = 1 Then
                fB.SetCLs(ix, 1)
            End If
            ix += 1
        End While

        Return True
    End Function

    Friend Function 閉鎖(ByVal fB As FormBase) As Integer
        Return -1
    End Function

    Friend Function WINHELP_GetEvent(ByVal fB As FormBase) As Boolean
        Dim lpHelpFile As String

        Dim pr As Process
        lpHelpFile = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' Keeps the path up to and including the backslash before "Jutyu2\bin" and appends the
        ' page name. If that segment is absent, InStr gives 0 and only the bare file name remains.
        lpHelpFile = Left(lpHelpFile, InStr(lpHelpFile, "\Jutyu2\bin")) & "Jutyu.html"

        ' Process.Start opens the file through the shell and can return Nothing when no new
        ' process is started, so the handle is disposed only when one exists.
        pr = System.Diagnostics.Process.Start(lpHelpFile)
        If pr IsNot Nothing Then
            pr.Dispose()
        End If

        Return True
    End Function

    Friend Function 追加モード(ByVal fB As FormBase) As Boolean
        Dim com As Common
        Dim myForm As Fr_受注業務

        myForm = CType(fB.myForm, Fr_受注業務)

        ' The form is repainted only when its colour actually changes, which avoids a refresh on
        ' every mode switch.
        If Not myForm.BackColor.Equals(Color.WhiteSmoke) Then
            myForm.BackColor = Color.WhiteSmoke
            myForm.Refresh()
        End If

        com = CType(fB.getCommon, Common)
        com.追加モードに移行直後 = True

        Return True
    End Function

    ''' <summary>
    ''' Same dialog as 受注コード.選択リスト, but here the selection is consumed. fB.sListCom is cleared and
    ''' the key is stored in the shared object, and the method returns Select1 when a key was chosen
    ''' or Normal when none was.
    ''' </summary>
    Friend Function 選択モード(ByVal fB As FormBase, _
                        ByVal iB_受注コード As ItemBase) As FormBase.PrcMode
        Dim Dlg As SyveTec.SListBases.SListBase12
        Dim dlgRes As DialogResult

        Dlg = New Dlg受注コード(fB, iB_受注コード)
        dlgRes = Dlg.ShowDialog(fB.myForm)

        If Not fB.sListCom Is Nothing Then
            Dim com As Common
            Dim 画面データキー As Object
            画面データキー = fB.sListCom
            fB.sListCom = Nothing

            com = CType(fB.getCommon, Common)
            com.画面データキー = CType(画面データキー, String)

            Return FormBase.PrcMode.Select1
        Else
            Return FormBase.PrcMode.Normal
        End If

    End Function

    Friend Function 表示モード(ByVal fB As FormBase) As Boolean
        Dim com As Common
        Dim BkColor As Color

        com = CType(fB.getCommon, Common)

        ' Refuses the switch when in Modify mode with no screen key chosen. Otherwise it recolours
        ' the form and accepts.
        If fB.Mode = FormBase.PrcMode.Modify AndAlso _
           com.画面データキー = String.Empty Then
            Return False
        Else
            With CType(fB.myForm, Fr_受注業務)
                BkColor = .BackColor

                If Not BkColor.Equals(System.Drawing.ColorTranslator.FromOle(12648447)) Then
                    .BackColor = System.Drawing.ColorTranslator.FromOle(12648447)
                    .Refresh()
                End If
            End With

            Return True
        End If
    End Function

    Friend Function 更新モード() As Boolean
        With CType(fB.myForm, Fr_受注業務)
            If Not .BackColor.Equals(System.Drawing.ColorTranslator.FromOle(16761024)) Then
                .BackColor = System.Drawing.ColorTranslator.FromOle(16761024)
                .Refresh()
            End If
        End With

        Return True
    End Function

End Class

Friend Class 受注金額
    ''' <summary>
    ''' Example: a quantity of 3 and a unit price of 250 give 750. There is no amount when the
    ''' product code is empty, when the product changed while the quantity is empty, or when the
    ''' price is missing. When the quantity is empty and the product is unchanged, the existing
    ''' amount is kept.
    ''' </summary>
    Friend Function 派生値双方(ByVal fB As FormBase, _
                 ByVal 受注個数 As WrpDecimal, _
                 ByVal 商品単価 As WrpDecimal, _
                 ByVal 受注金額 As WrpDecimal, _
                 ByVal 商品コード As String, _
                 ByVal 前_商品コード As String) As WrpDecimal
        Dim W As WrpDecimal

        If 商品コード = String.Empty Then
            Return Nothing
        End If

        If 前_商品コード <> 商品コード AndAlso 受注個数 Is Nothing Then
            Return Nothing
        End If

        If 商品単価 Is Nothing Then
            Return Nothing
        End If

        If 受注個数 Is Nothing Then
            Return 受注金額
        End If

        W = New WrpDecimal(受注個数.DecimalV * 商品単価.DecimalV)
        Return W
    End Function

    ''' <summary>
    ''' Skips when there is no product, and also when a quantity exists because the amount is then
    ''' derived. The cursor stops only when a product has no quantity, so the amount can be typed
    ''' directly.
    ''' </summary>
    Friend Function スキップ(ByVal fB As FormBase, _
                       ByVal 商品コード As String, _
                       ByVal 受注個数 As WrpDecimal, _
                       ByVal 詳_受注金額 As ItemBase, _
                       ByVal 識_受注金額 As Integer) As Boolean
        If 商品コード = String.Empty Then
            Return True
        End If

        If 受注個数 Is Nothing Then
            Return False
        End If

        Return True
    End Function

    Friend Function 応答表示(ByVal fB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Dim ErMsg As String

        Select Case Cd_Error
            Case 0
                Return True
            Case 400
                ErMsg = "１以上の数にしてください。"
            ' 402 sets an upper bound far above the quantity's 10,000, since the amount is a
            ' product of quantity and price.
            Case 402
                ErMsg = "10,000,000,000 より小さい数にしてください。"
            Case Else
                ErMsg = "登録されていないメッセージ " & Cd_Error.ToString & " です。"
        End Select

        fB.Beep()
        fB.StatusOut(ErMsg, Color.Red)

        Return True
    End Function

End Class

Friend Class 商品コード
    ''' <summary>
    ''' Same pattern as 受注コード.選択リスト, using the product dialog; fB.sListCom is read but not cleared.
    ''' </summary>
    Friend Function 選択リスト(ByVal fB As FormBase, ByVal iB_商品コード As ItemBase) As String
        Dim Dlg As SyveTec.SListBases.SListBase12
        Dim dlgRes As DialogResult

        Dlg = New Dlg商品コード(fB, iB_商品コード)
        dlgRes = Dlg.ShowDialog(fB.myForm)

        If Not fB.sListCom Is Nothing Then
            Return CStr(fB.sListCom)
        End If

        Return Nothing
    End Function

    Friend Function 応答表示(ByVal fB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Dim ErMsg As String

        Select Case Cd_Error
            Case 0
                Return True
            Case 300
                ErMsg = "商品コードに誤りがあります。"
            Case Else
                ErMsg = "登録されていないメッセージ " & Cd_Error.ToString & " です。"
        End Select

        fB.Beep()
        fB.StatusOut(ErMsg, Color.Red)

        Return True
    End Function

End Class

Friend Class 商品単価
    ''' <summary>
    ''' Skips when there is no product, reversing a Backwards move as 受注個数 does. It also skips while
    ''' the quantity is empty, so the price is only entered once both are present.
    ''' </summary>
    Friend Function スキップ(ByVal fB As FormBase, ByVal 商品コード As String, ByVal 受注個数 As WrpDecimal) As Boolean
        If 商品コード = String.Empty Then
            If fB.CursorDirection = FormBase.CsrDirection.Backwards Then
                'カーソルをデータ移動方向と逆向きへ移動
                fB.CursorDirection = FormBase.CsrDirection.Reverse
            End If
            Return True
        End If

        If 受注個数 Is Nothing Then
            Return True
        End If

        Return False
    End Function

    Friend Function 応答表示(ByVal fB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Dim ErMsg As String

        Select Case Cd_Error
            Case 0
                Return True
            Case 500
                ErMsg = "商品単価に誤りがあります。"
            Case Else
                ErMsg = "登録されていないメッセージ " & Cd_Error.ToString & " です。"
        End Select

        fB.Beep()
        fB.StatusOut(ErMsg, Color.Red)

        Return True
    End Function

End Class

Friend Class 商品名称

End Class

Friend Class 明細番号
    ''' <summary>
    ''' Converts the zero-based row index into a one-based line number, so index 0 shows 1.
    ''' </summary>
    Friend Function 初期値双方(ByVal De_Index As Integer) As WrpInteger
        Return New WrpInteger(De_Index + 1)
    End Function
End Class

Friend Class 発注元コード
    ''' <summary>
    ''' Same pattern as 受注コード.選択リスト, using the order-source dialog and returning fB.sListCom as text
    ''' or Nothing.
    ''' </summary>
    Friend Function 選択リスト(ByVal fB As FormBase, ByVal iB_発注元コード As ItemBase) As String
        Dim Dlg As SyveTec.SListBases.SListBase12
        Dim dlgRes As DialogResult

        Dlg = New Dlg発注元コード(fB, iB_発注元コード)
        dlgRes = Dlg.ShowDialog(fB.myForm)

        If Not fB.sListCom Is Nothing Then
            Return CStr(fB.sListCom)
        End If

        Return Nothing
    End Function

    Friend Function 応答表示(ByVal fB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Dim ErMsg As String

        Select Case Cd_Error
            Case 0
                Return True
            Case 200
                ErMsg = "発注元コードに誤りがあります。"
            Case Else
                ErMsg = "登録されていないメッセージ " & Cd_Error.ToString & " です。"
        End Select

        fB.Beep()
        fB.StatusOut(ErMsg, Color.Red)

        Return True
    End Function
End Class

Friend Class 発注元名称

End Class
