' Prepares a form for data entry and then drives it through its form events. ns hides the form,
' numbers its direct controls and attaches the form, menu and key handlers. It adds the hidden
' CursorRest text box, then measures the first row of body A and body B against the tail start to
' decide how many rows each can show, and moves every later row into place. Last, it registers all
' controls and menu items by name so that 灑 can look them up. The activation, closing and key
' handlers rely on the counts and Tx ranges ns leaves behind, and the 絃 flag raised by
' NeglectEvents makes several of them return at once. 瀁 applies the bright label and button
' colours to one field and remembers those controls; HalfTransparent puts them back.
Option Strict Off
Option Explicit On
Imports System.ComponentModel

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    ' Form-level state of ns and the form event handlers below. No other copy declares these
    ' (019's ns uses its own undeclared names); the options stay False unless set here.
    Private SetFormDone As Boolean
    Friend TABLET As Boolean                 'also handle FormClosing (019 OperationUse)
    Friend TOUSYOKA As Boolean               'form-level KeyDown preview (019 KeyOperationUse)
    Friend SizeFixed As Boolean                'keep the designed row pitch (019 SizeFixed)
    Friend JR As Boolean                     'tail start limits the body rows (019 TailCancel)
    Friend SpHenkan As Boolean               'page by MaxDspC rows instead of MaxDspC + 1
    Friend FitBodyMarker As Boolean          'body A always shows MaxDsp rows
    Friend FitEbodyMarker As Boolean         'body B always shows MaxEDsp rows
    Friend ExpScrollFixed As Boolean         'body B scroll bar stays disabled and unsized
    ''' <summary>
    ''' Set by the first Activated event, so the taskbar and row-copy setup in myForm_Activated runs
    ''' only once per form instance.
    ''' </summary>
    Private IsFirstActivated As Boolean
    Friend WorkModeOrPartialMode As Integer  '0: refresh the taskbar button, 2: activate the taskbar tab
    Private focusC As Boolean                'next activation moves the cursor to the first field
    ''' <summary>
    ''' -1 means there is nothing to restore; myForm_Activated compares this with the current Tx.
    ''' </summary>
    Private PrevTx As Integer = -1           'Tx when the form was deactivated
    Private PrevCursor As Color              'its back colour then
    Private AddinDisUnLoadForm As Boolean    'the form is closed by an add-in: only 豸 runs

    ''' <summary>
    ''' Control attributes of ns. 019 sets the WPF background image here; Windows Forms keeps the
    ''' designer's background, so there is nothing to apply.
    ''' </summary>
    Private Sub set_control_attribute()
    End Sub

    ''' <summary>
    ''' Formの標準化処理です｡
    ''' </summary>
    ''' <param name="arg_PieceSabun"> 表示倍率の指定 ("現状" の場合は座標をそのまま使用) </param>
    ''' <param name="arg_BodyColumnWidth"> ボディ部Ａの列単位の横幅 </param>
    ''' <param name="arg_EBodyColumnWidth"> ボディ部Ｂの列単位の横幅 </param>
    Protected Sub ns(ByVal arg_PieceSabun As String, ByVal arg_BodyColumnWidth As Integer, ByVal arg_EBodyColumnWidth As Integer)
        SetFormDone = False
        '==============================
        '  Formの設定
        '==============================
        myForm.Opacity = 0

        ' Numbering starts at ControlsC. Each direct form control whose 蕈 value is not 1, 3, 5 or
        ' 7 takes the next number, so with ControlsC 40 and three such controls they get 40, 41
        ' and 42; ControlsC itself is not changed here.
        Dim wkControlsC As Integer = ControlsC

        'フォーム内のコントロールの順序を設定
        For Each WorkControl As Control In myForm.Controls

            ' Only controls that sit directly on the form are numbered here; children of
            ' containers are not visited by this loop.
            Select Case ComLib.蕈(DOPL.GetControlName(WorkControl))
                Case 1, 3, 5, 7
                Case Else
                    DOPL.AssignTx(WorkControl, wkControlsC)
                    wkControlsC = wkControlsC + 1
            End Select
        Next

        ' Each call to ns adds these subscriptions again, so a second call would make every
        ' handler run twice per event.
        AddHandler myForm.Activated, AddressOf myForm_Activated
        AddHandler myForm.Deactivate, AddressOf myForm_Deactivate
        AddHandler myForm.VisibleChanged, AddressOf myForm_VisibleChanged
        AddHandler myForm.Closed, AddressOf myForm_Closed

        ' FormClosing is attached once if RunOptionLocalPiece, TABLET or 嫐 is set; both branches
        ' attach the same handler.
        If RunOptionLocalPiece OrElse TABLET Then
            'EventHandler を追加
            AddHandler myForm.FormClosing, AddressOf myForm_FormClosing
        ElseIf 嫐 Then
            AddHandler myForm.FormClosing, AddressOf myForm_FormClosing
        End If

        ' KeyPreview lets the form see each key before the focused control does, so myForm_KeyDown
        ' runs first.
        If 嫐 OrElse TOUSYOKA Then
            myForm.KeyPreview = True
            AddHandler myForm.KeyDown, AddressOf myForm_KeyDown
        End If

        AddHandler myForm.Resize, AddressOf myForm_Resize

        'ポップアップメニュー系イベントハンドラの追加
        AddHandler ctxMenu.Popup, AddressOf ContextMenuClick
        ' Every menu item shares ContextMenuClick, which receives the clicked item as sender.
        AddHandler mnuHelp.Click, AddressOf ContextMenuClick
        AddHandler mnuSList.Click, AddressOf ContextMenuClick
        AddHandler mnuRelInf.Click, AddressOf ContextMenuClick
        AddHandler mnuMaster.Click, AddressOf ContextMenuClick
        AddHandler mnuCopy.Click, AddressOf ContextMenuClick
        AddHandler mnuCut.Click, AddressOf ContextMenuClick
        AddHandler mnuPaste.Click, AddressOf ContextMenuClick
        AddHandler mnuDelete.Click, AddressOf ContextMenuClick
        AddHandler mnuCommand44.Click, AddressOf ContextMenuClick
        AddHandler mnuCommand6.Click, AddressOf ContextMenuClick
        AddHandler mnuCommand10.Click, AddressOf ContextMenuClick
        AddHandler mnuCommand33.Click, AddressOf ContextMenuClick

        Dim wkTB As TextBoxBase
        ' LbButton22 and 烱 are set up the same way below: a text box gets 庚, the context menu and
        ' the Enter, KeyDown and KeyPress handlers; any other control gets only the context menu;
        ' Nothing is skipped.
        If LbButton22 Is Nothing Then
        ElseIf TypeOf LbButton22 Is TextBoxBase Then
            wkTB = CType(LbButton22, TextBoxBase)
            庚(wkTB, True)
            DOPL.setContextMenu(wkTB, ctxMenu)
            AddHandler wkTB.Enter, AddressOf 鯉
            AddHandler wkTB.KeyDown, AddressOf 交
            AddHandler wkTB.KeyPress, AddressOf 佼
        Else
            DOPL.setContextMenu(LbButton22, ctxMenu)
        End If

        If 烱 Is Nothing Then
        ElseIf TypeOf 烱 Is TextBoxBase Then
            wkTB = CType(烱, TextBoxBase)
            庚(wkTB, True)
            DOPL.setContextMenu(wkTB, ctxMenu)
            AddHandler wkTB.Enter, AddressOf 鯉
            AddHandler wkTB.KeyDown, AddressOf 交
            AddHandler wkTB.KeyPress, AddressOf 佼
        Else
            DOPL.setContextMenu(烱, ctxMenu)
        End If


        ' The hidden text box is fully configured before DOPL.addControl puts it on the form; its
        ' Enter, Leave and key events feed the Page_ handlers.
        CursorRest = New TextBox

        '高さは自動的に計算しない
        CursorRest.AutoSize = False
        '---------------------------------
        ' 背景色
        '---------------------------------
        DOPL.續(CursorRest, System.Drawing.SystemColors.Window)

        '---------------------------------
        ' カーソルの表示形状／文字色
        '---------------------------------
        CursorRest.Cursor = System.Windows.Forms.Cursors.IBeam

        DOPL.setForeColor(CursorRest, System.Drawing.SystemColors.ControlText)

        '全角・半角制御は隠しテキストには適用しない
        廁(CursorRest, ImeMode.Disable)

        广(CursorRest, 3200, 3200)
        幸(CursorRest, 0)
        麼(CursorRest, "Tx_CursorRest")
        CursorRest.RightToLeft = RightToLeft.No

        SetCtSize(CursorRest, 17, 27)
        DOPL.AssignTx(CursorRest, ControlsC)

        鑼(CursorRest, String.Empty)

        DOPL.addControl(myForm, CursorRest)

        ' カーソルが隠しテキストへ入った時と, 抜け出た時のイベント設定
        AddHandler CursorRest.Enter, AddressOf Page_GotFocus
        ' Leave pairs with Enter above, so the Page_ focus handlers see both the entry into and
        ' the exit from the hidden text box.
        AddHandler CursorRest.Leave, AddressOf Page_LostFocus
        AddHandler CursorRest.PreviewKeyDown, AddressOf 互
        AddHandler CursorRest.KeyDown, AddressOf Page_KeyDown
        AddHandler CursorRest.KeyPress, AddressOf Page_KeyPress

        'スクロールバー系初期化
        If BodyN > 0 Then
            ' Both scroll handlers share 乞. Each is attached only when its body has items, so an
            ' empty body leaves 炯 or 炒 untouched.
            AddHandler 炯.Scroll, AddressOf 乞
        End If
        If EBodyN > 0 Then
            AddHandler 炒.Scroll, AddressOf 乞
        End If

        'テーブルカーソル点滅の設定
        myTimer = New System.Windows.Forms.Timer(components)
        帚(myTimer, 1)
        ' The timer is created with components as its container, so it is disposed together with
        ' the form's components.
        AddHandler myTimer.Tick, AddressOf nk

        控 = True

        If AppType.Equals("E") OrElse AppType.Equals("EU") Then
            Mode = 3

            If (Not 烱 Is Nothing) Then
                鑼(烱, "")
            End If
        ElseIf AppType.Equals("U") OrElse AppType.Equals("I") Then
            Mode = 1

            If (Not 烱 Is Nothing) Then
                鑼(烱, "")
            End If
        End If

        'コントロール属性の設定
        set_control_attribute()

        '----------
        '.高さ演算
        '----------
        Dim I, J As Integer
        Dim X, Z As Integer
        Dim LineHeight As Integer
        Dim PrevY As Integer
        ' One slot per item of the first row, holding its 功 value. ReDim with BodyN gives BodyN +
        ' 1 slots, so the last slot is not filled.
        Dim MaxBLenI() As Integer
        Dim MaxBLenEI() As Integer
        Dim BodyFruffPitch_Base As Integer
        Dim EBodyFruffPitch_Base As Integer
        Dim MaxBPxI As Integer
        Dim MaxEBPxI As Integer
        Dim MinBPxI, MinEBPxI As Integer                 '最上行 (body A / body B)
        Dim BodyFruffPitch, EBodyFruffPitch As Integer   '１行の高さ (body A / body B)

        'ボディ部の配列サイズを決定する。
        ReDim MaxBLenI(BodyN)
        ReDim MaxBLenEI(EBodyN)

        '..................
        '. ボディ部の計算
        '..................
        MinBPxI = 濆(myForm)
        ' MinBPxI and the smallest 倖 value both start at 濆(myForm), so any lower item value
        ' replaces them; with no items they keep that start.
        BodyFruffPitch_Base = MinBPxI
        ' Only the first row is visited (Tx BodyTx to BodyTx + BodyN - 1); item J is stored at
        ' index J - BodyTx.
        For J = BodyTx To (BodyTx + BodyN - 1)
            Z = 功(J)

            '.最上行を求める
            If Z < MinBPxI Then
                MinBPxI = Z
            End If
            MaxBLenI(J - BodyTx) = Z

            '.最小の高さを求める
            If BodyFruffPitch_Base > 倖(J) Then
                BodyFruffPitch_Base = 倖(J)
            End If
        Next

        '..................
        '. 拡張領域の計算
        '..................
        MinEBPxI = 濆(myForm)
        EBodyFruffPitch_Base = MinEBPxI
        ' Same scan for body B, kept apart from body A so that each body gets its own top and
        ' minimum.
        For J = EBodyTx To (EBodyTx + EBodyN - 1)
            Z = 功(J)

            '.最上行を求める
            If Z < MinEBPxI Then
                MinEBPxI = Z
            End If
            MaxBLenEI(J - EBodyTx) = Z

            '.最小の高さを求める
            If EBodyFruffPitch_Base > 倖(J) Then
                EBodyFruffPitch_Base = 倖(J)
            End If
        Next

        '------------
        ' テイル部
        '------------

        'テイル部の開始位置を求める。
        ' 但し, ラジオボタンは対象外。
        PrevY = 濆(myForm)
        ' PrevY is the smallest 功 value of the tail controls from TailTx up to the last Tx,
        ' skipping radio buttons. It is searched only when TailN > 0 and JR is set; otherwise it
        ' stays at 濆(myForm), and both bodies may grow down to that bound.
        If TailN > 0 Then
            If JR Then
                For J = TailTx To ControlsC - 1

                    ' J >= 0 keeps 闌 from being called with a negative TailTx.
                    If J >= 0 AndAlso TypeOf 闌(J) Is RadioButton Then
                        Continue For
                    End If

                    Z = 功(J)
                    If Z < PrevY Then
                        PrevY = Z
                    End If
                Next J
            End If
        End If


        'ボディ部の各項目及びテイル部の開始位置がわかったので、
        'ボディ部A/Bを何行表示できるかを計算する。

        If BodyN = 0 Then
            '.ボディ部Ａ領域がない場合の初期化
            MaxDspC = -1

            'ボディ部Ａの入力項目なし
            BodyEndTx = BodyTx

            'ボディ部Ａの行単位の移動幅は１にしておく
            巉 = 1

            '.ボディ部スクロールバーは使用不可にする
            If Not 炯 Is Nothing Then
                DOPL.SetVisible(炯, False)
            End If
        Else
            '.ボディ部Ａ領域がある場合の処理

            MaxBPxI = 0
            X = 0
            ' Each first-row item may be rescaled below. MaxBPxI ends up as the largest top plus
            ' LineHeight of that row.
            For I = BodyTx To (BodyTx + BodyN - 1)
                '.項目の高さを求める。
                LineHeight = 倖(I)

                ' Rescaling snaps the offset from MinBPxI to whole steps of rate. For example,
                ' MinBPxI 100, top 130 and rate 4 give (30 + 2) \ 4 = 8, so Z = 100 + 3 * 8 = 124.
                ' With SizeFixed or 現状, the stored top is kept as it is.
                If SizeFixed OrElse arg_PieceSabun.Equals("現状") Then
                    Z = MaxBLenI(X)
                Else
                    Dim rate As Integer
                    ' The integer divisions below need a non-zero rate.
                    rate = DOPL.誦(arg_PieceSabun)

                    If 嫐 Then
                        Dim pVistaBai As Integer
                        ' pVistaBai scales rate by the primary screen height: rate 10 on a
                        ' 1080-pixel screen gives 10800 \ 9000 = 1, and then (pVistaBai - 1) = 0
                        ' places every item at MinBPxI.
                        pVistaBai = rate * Screen.PrimaryScreen.Bounds.Height \ 9000
                        Z = MinBPxI + (pVistaBai - 1) * (((MaxBLenI(X) - MinBPxI) + pVistaBai \ 2) \ pVistaBai)
                    Else
                        '.ピッチは分割数ができるだけ近い整数になるようにする。
                        Z = MinBPxI + (rate - 1) * (((MaxBLenI(X) - MinBPxI) + rate \ 2) \ rate)
                    End If

                    If Z <> MaxBLenI(X) Then
                        '.テーブル情報に設定し直す。
                        MaxBLenI(X) = Z
                        ' Only a changed top is written back, both into MaxBLenI and to the
                        ' control through SetCtTopTx, so the later row placement starts from the
                        ' scaled value.
                        SetCtTopTx(I, Z)
                    End If
                End If

                '.必要スペースのサイズを対象項目の高さを含めて求める。
                If Z + LineHeight > MaxBPxI Then
                    MaxBPxI = Z + LineHeight
                End If

                X = X + 1
            Next

            '.ボディ部Ａの１行の高さを求める。
            BodyFruffPitch = MaxBPxI - MinBPxI - 1

            'ゼロ割が発生しないように
            If BodyFruffPitch = 0 Then
                ' A row whose lowest bottom is only one past MinBPxI gives a pitch of 0; raising
                ' it to 1 keeps the row-count division from failing.
                BodyFruffPitch = 1
            End If

            '.余裕幅
            Const AddWidth As Integer = 2

            'ボディ部Ａが何行表示可能かを変数に設定する。
            ' 但し, フィットさせる場合は, 業務毎に決定された最大表示行数を採用する。
            If Not FitBodyMarker AndAlso BodyBlockCount = 0 Then

                ' This counts how many rows fit between MinBPxI and PrevY less AddWidth, then
                ' subtracts one, so MaxDspC is the last row index. For example, PrevY 400, MinBPxI
                ' 100 and pitch 24 give (400 - 2 - 100) \ 24 = 12, so MaxDspC = 11, which is 12
                ' rows. If no row fits, the result is -1.
                MaxDspC = ((PrevY - AddWidth - MinBPxI) \ BodyFruffPitch) - 1
                If MaxDspC < 0 Then
                    MaxDspC = -1
                End If

                '.表示上限数より大きい場合はその数に設定する。
                If MaxDspC > MaxDsp Then
                    MaxDspC = MaxDsp
                End If
            Else
                ' With fitting or block layout, MaxDsp is used as it is, even when those rows
                ' reach past PrevY.
                MaxDspC = MaxDsp
            End If

            ' Because of the cap above, the message appears only when fewer rows fit than MaxDsp
            ' asks for.
            If DebugConfig Then
                If MaxDspC <> MaxDsp Then
                    豁(myForm, DOPL.舂() & "フォーム " & MainFormObj & " に十分なスペースがないために､ ボディ部の明細行の一部を展開できません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If

            ' BodyEndTx is one past the last Tx of body A. For example, BodyTx 10, BodyN 3 and
            ' MaxDspC 11 give 10 + 3 * 12 = 46; with MaxDspC -1 it equals BodyTx.
            BodyEndTx = BodyTx + (BodyN * (MaxDspC + 1))

            'ボディ部Ａの行単位の移動幅を決定する
            If SpHenkan Then
                巉 = CShort(MaxDspC)
            Else
                巉 = CShort(MaxDspC + 1)
            End If
            ' With SpHenkan and MaxDspC 0 the step would be 0; it is raised to 1 so that each
            ' scroll step moves at least one row.
            If 巉 = 0 Then
                巉 = 1
            End If

            '.スクロールバーの位置を設定する。
            Z = MinBPxI
            ' 炯 starts at the first row. 宏 receives the height of all MaxDspC + 1 rows plus one,
            ' or one block's share of it: pitch 24 and 12 rows give 289, and with BodyBlockCount 1
            ' they give 288 \ 2 + 1 = 145.
            SetCtTop(炯, Z)

            X = BodyFruffPitch * (MaxDspC + 1)
            If BodyBlockCount = 0 Then
                宏(炯, X + 1)
            Else
                宏(炯, (X \ (BodyBlockCount + 1)) + 1)
            End If

            '縦スクロールの適用範囲を設定
            DOPL.SetEnabled(炯, False)
            并(炯, 0)
            幺(炯, 巉 - 1)
            広(炯, 巉)

            ' 炯 is configured first and only then hidden when MaxDspC equals MaxDe; the
            ' SetEnabled(False) above applies in either case.
            If MaxDspC = MaxDe Then
                DOPL.SetVisible(炯, False)
            End If
        End If

        ' Body B repeats the body A steps with the E-prefixed values. The difference is
        ' ExpScrollFixed, which hides 炒 and skips its positioning and range setup.
        If EBodyN = 0 Then
            '.ボディ部Ｂ領域がない場合の初期化
            MaxEDspC = -1

            'ボディ部Ｂの入力項目なし
            EBodyEndTx = EBodyTx

            'ボディ部Ｂの行単位の移動幅は１にしておく
            嶼 = 1

            'ボディ部スクロールバーは使用不可にする
            If Not 炒 Is Nothing Then
                DOPL.SetVisible(炒, False)
            End If
        Else
            '.ボディ部Ｂ領域がある場合の処理

            '..ボディ部スクロールバーは利用不能にしておく。
            If ExpScrollFixed Then
                If Not 炒 Is Nothing Then
                    DOPL.SetVisible(炒, False)
                End If
            End If

            MaxEBPxI = 0
            X = 0
            For I = EBodyTx To (EBodyTx + EBodyN - 1)
                '.項目の高さを求める。
                LineHeight = 倖(I)

                If SizeFixed OrElse arg_PieceSabun.Equals("現状") Then
                    Z = MaxBLenEI(X)
                Else
                    Dim rate As Integer
                    rate = DOPL.誦(arg_PieceSabun)

                    If 嫐 Then
                        Dim pVistaBai As Integer
                        pVistaBai = rate * Screen.PrimaryScreen.Bounds.Height \ 9000
                        Z = MinEBPxI + (pVistaBai - 1) * (((MaxBLenEI(X) - MinEBPxI) + pVistaBai \ 2) \ pVistaBai)
                    Else
                        '.ピッチは分割数ができるだけ近い整数になるようにする。
                        Z = MinEBPxI + (rate - 1) * (((MaxBLenEI(X) - MinEBPxI) + rate \ 2) \ rate)
                    End If

                    If Z <> MaxBLenEI(X) Then
                        '.テーブル情報にも設定し直す。
                        MaxBLenEI(X) = Z
                        SetCtTopTx(I, Z)
                    End If
                End If

                '.必要スペースのサイズを対象項目の高さを含めて求める。
                If Z + LineHeight > MaxEBPxI Then
                    MaxEBPxI = Z + LineHeight
                End If

                X = X + 1
            Next

            '.ボディ部Ｂの１行の高さを求める。
            EBodyFruffPitch = MaxEBPxI - MinEBPxI - 1

            'ゼロ割が発生しないように
            If EBodyFruffPitch = 0 Then
                EBodyFruffPitch = 1
            End If

            '.余裕幅
            Const AddWidthB As Integer = 2

            'ボディ部Ｂが何行表示可能かを変数に設定する。
            'フィットさせない場合は, テイル部が開始する座標を超えない範囲まで表示行を広げる。
            If Not FitEbodyMarker AndAlso EBodyBlockCount = 0 Then
                ' Body B is measured against the same PrevY as body A, not against where body A
                ' ends.
                MaxEDspC = ((PrevY - AddWidthB - MinEBPxI) \ EBodyFruffPitch) - 1
                If MaxEDspC < 0 Then
                    MaxEDspC = -1
                End If

                '.表示上限数より大きい場合はその数に設定する。
                If MaxEDspC > MaxEDsp Then
                    MaxEDspC = MaxEDsp
                End If
            Else
                MaxEDspC = MaxEDsp
            End If

            If DebugConfig Then
                If MaxEDspC <> MaxEDsp Then
                    豁(myForm, DOPL.舂() & "フォーム " & MainFormObj & " に十分なスペースがないために､ 拡張ボディ部の明細行の一部を展開できません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If

            ' The same Tx arithmetic as BodyEndTx, using EBodyN and MaxEDspC + 1 rows.
            EBodyEndTx = EBodyTx + (EBodyN * (MaxEDspC + 1))

            'ボディ部Ｂの行単位の移動幅を決定する
            If SpHenkan Then
                嶼 = CShort(MaxEDspC)
            Else
                嶼 = CShort(MaxEDspC + 1)
            End If
            If 嶼 = 0 Then
                嶼 = 1
            End If

            ' With ExpScrollFixed, 炒 stays hidden from the step above and 嶼 is still computed for
            ' paging.
            If Not ExpScrollFixed Then
                '.スクロールバーの位置を設定する。
                Z = MinEBPxI
                SetCtTop(炒, Z)

                X = EBodyFruffPitch * (MaxEDspC + 1)

                If EBodyBlockCount = 0 Then
                    宏(炒, X + 1)
                Else
                    宏(炒, (X \ (EBodyBlockCount + 1)) + 1)
                End If

                If MaxEDspC = MaxEDe Then
                    DOPL.SetVisible(炒, False)
                End If

                'ボディ部Ｂの行単位の移動幅と最大表示数を設定する
                DOPL.SetEnabled(炒, False)
                并(炒, 0)
                幺(炒, 嶼 - 1)
                広(炒, 嶼)

            End If
        End If

        贍(0, ControlsC - 1, 1)

        ' CursorRest is taken out of the tab order, so Tab does not stop on it.
        SetCtTabStop(CursorRest, False)

        DOPL.SetEnabled(烱, False)

        ' StatusClear runs whenever LbButton22 exists, whether or not it is a text box; only a
        ' text box is disabled.
        If Not LbButton22 Is Nothing Then
            If TypeOf LbButton22 Is TextBoxBase Then
                DOPL.SetEnabled(CType(LbButton22, TextBoxBase), False)
            End If
            StatusClear(STATUSCLEAR_AllClear)
        End If


        Dim PageCount As Integer
        Dim ColumCount As Integer
        Dim PageControlT As Integer
        Dim PT, XX, Y As Integer

        'ボディ部の明細行の位置を設定する
        If BodyN > 0 AndAlso BodyBlockCount = 0 Then
            ' PageCount is how many steps of the smallest 倖 value one row spans, rounded up from 9
            ' over. For example, pitch 24 and base 12 give 33 \ 12 = 2; with SizeFixed the pitch
            ' becomes (12 - 1) * 2 + 1 = 23.
            PageCount = (BodyFruffPitch + 9) \ BodyFruffPitch_Base

            If SizeFixed Then
                BodyFruffPitch = (BodyFruffPitch_Base - 1) * PageCount + 1
            End If

            For PageControlT = 1 To MaxDspC
                I = 0
                Do While I < BodyN
                    If SizeFixed Then
                        '描画位置を設定する
                        J = BodyTx + BodyN * PageControlT + I

                        ' With SizeFixed, the offset of the row-0 top is snapped up to base steps.
                        ' For example, top 130, MinBPxI 100 and base 12 give (30 + 9) \ 12 = 3 and
                        ' PT 136; row 2 with pitch 23 then lands at 136 + 22 * 2 = 180.
                        Y = ((MaxBLenI(I) - MinBPxI) + 9) \ BodyFruffPitch_Base

                        If Y = 0 Then
                            PT = MinBPxI
                        Else
                            PT = MinBPxI + (Y * BodyFruffPitch_Base)
                        End If
                        SetCtTopTx(J, PT + (BodyFruffPitch - 1) * PageControlT)

                        'サイズを求める
                        X = 倖(I + BodyTx)

                        ' The item's 倖 value is also snapped to base steps plus one: 20 with base
                        ' 12 gives 29 \ 12 = 2, so 工 receives 25. A result of 0 steps passes 0.
                        XX = ((X + 9) \ BodyFruffPitch_Base)

                        PT = XX * BodyFruffPitch_Base
                        If XX = 0 Then PT = 0 Else PT += 1
                        工(J, PT)

                    Else
                        J = BodyTx + BodyN * PageControlT + I
                        SetCtTopTx(J, MaxBLenI(I) + BodyFruffPitch * PageControlT)
                    End If

                    I = I + 1
                Loop
            Next PageControlT
        ElseIf BodyN > 0 AndAlso BodyBlockCount > 0 Then

            ' In block layout, the MaxDspC + 1 rows are split into BodyBlockCount + 1 columns with
            ' equal row counts. Each column restarts at the row-0 tops and is shifted right by the
            ' column width times the column index. Column 0 starts at row 1 because row 0 stays in
            ' place.
            For ColumCount = 0 To BodyBlockCount
                Dim rateY As Integer

                rateY = 0

                If ColumCount = 0 Then
                    rateY = 1
                End If

                ' For example, MaxDspC 11 and BodyBlockCount 2 give 12 \ 3 = 4 rows per column, so
                ' column 1 holds Tx rows 4 to 7 at local rows 0 to 3.
                For PageControlT = rateY To ((MaxDspC + 1) \ (BodyBlockCount + 1)) - 1

                    Dim pVistaBai As Integer
                    For I = 0 To BodyN - 1
                        '描画位置を設定する
                        J = BodyTx + BodyN * (PageControlT + ((MaxDspC + 1) \ (BodyBlockCount + 1)) * ColumCount) + I
                        SetCtTopTx(J, MaxBLenI(I) + BodyFruffPitch * PageControlT)

                        If 嫐 Then
                            ' With 嫐, the column width is scaled by the primary screen width over
                            ' 800: a width of 120 on a 1600-pixel screen gives 240 per column.
                            pVistaBai = arg_BodyColumnWidth * Screen.PrimaryScreen.Bounds.Width \ 800
                            巷(J, 光(J) + (pVistaBai * ColumCount))
                        Else
                            巷(J, 光(J) + (arg_BodyColumnWidth * ColumCount))
                        End If
                    Next I
                Next PageControlT
            Next
        End If

        'ボディＢの明細行の位置を設定する
        If EBodyN > 0 AndAlso EBodyBlockCount = 0 Then

            ' Body B places its rows like body A. With SizeFixed only the pitch changes: tops are
            ' not snapped and 工 is not called.
            PageCount = (EBodyFruffPitch + 9) \ EBodyFruffPitch_Base

            If SizeFixed Then
                EBodyFruffPitch = (EBodyFruffPitch_Base * PageCount) + 1
            End If

            For PageControlT = 1 To MaxEDspC

                For I = 0 To EBodyN - 1

                    If SizeFixed Then

                        '描画位置を設定する
                        J = EBodyTx + EBodyN * PageControlT + I

                        SetCtTopTx(J, MaxBLenEI(I) + EBodyFruffPitch * PageControlT)

                    Else
                        J = EBodyTx + EBodyN * PageControlT + I

                        SetCtTopTx(J, MaxBLenEI(I) + EBodyFruffPitch * PageControlT)
                    End If
                Next
            Next
        ElseIf EBodyN > 0 AndAlso EBodyBlockCount > 0 Then

            ' Block layout for body B, using the same column and row arithmetic as body A.
            For ColumCount = 0 To EBodyBlockCount
                Dim rateY As Integer

                rateY = 0

                If ColumCount = 0 Then
                    rateY = 1
                End If

                For PageControlT = rateY To ((MaxEDspC + 1) \ (EBodyBlockCount + 1)) - 1

                    Dim vistaBai As Integer
                    For I = 0 To EBodyN - 1

                        '描画位置を設定する
                        J = EBodyTx + EBodyN * (PageControlT + ((MaxEDspC + 1) \ (EBodyBlockCount + 1)) * ColumCount) + I
                        SetCtTopTx(J, MaxBLenEI(I) + EBodyFruffPitch * PageControlT)

                        If 嫐 Then
                            vistaBai = arg_EBodyColumnWidth * Screen.PrimaryScreen.Bounds.Width \ 800

                            巷(J, 光(J) + (vistaBai * ColumCount))
                        Else
                            巷(J, 光(J) + (arg_EBodyColumnWidth * ColumCount))
                        End If
                    Next
                Next PageControlT
            Next
        End If

        ' Everything down to the end of this block applies only with 嫐: BackColors(9), the DOPL.祟
        ' and DOPL.祓 checks on 婬, and the ForAi21 calls.
        If 嫐 Then

            '透過色をYellowに設定
            BackColors(9) = Color.Yellow

            ' Create_Bright_Step moves to 1 only after a result of 0, so a later call to ns tries
            ' CreateBrightscreen again until it succeeds.
            If DOPL.祟(婬) = "1"c AndAlso DOPL.祓(婬, 4) = "1"c AndAlso ForAi21.Create_Bright_Step = 0 Then

                ForAi21.Create_Bright_Rectangle_X = DOPL.諢(" "c, 10)
                ForAi21.Create_Bright_Rectangle_Y = DOPL.諢(" "c, 15)

                ForAi21.Create_Bright_Result = ForAi21.CreateBrightscreen(ForAi21.Create_Bright_Rectangle_X, ForAi21.Create_Bright_Rectangle_Y)

                ForAi21.CheckResult(ForAi21.Create_Bright_Result, ForAi21.Create_Bright_Rectangle_X)

                If ForAi21.Create_Bright_Result = 0 Then
                    ForAi21.Create_Bright_Step = 1
                End If
            End If

            ' FormWidth and FormHeight are read before the fit to the parent window below, so they
            ' keep the values from before that fit.
            FormWidth = 潯(myForm)
            FormHeight = 濆(myForm)

            '親ウィンドウに合わせてフォームの位置とサイズを設定する
            If DOPL.祟(婬) = "1"c AndAlso DOPL.祓(婬, 5) = "1"c Then
                ' The parent lookup runs only while ParentWindowName is empty. Setting it to
                ' MainForm after a result of 0 stops later calls from repeating the lookup.
                If ForAi21.ParentWindowName Is Nothing OrElse DOPL.禹(ForAi21.ParentWindowName).Length = 0 Then
                    ForAi21.ParentHandle = ForAi21.GetParentWindowHandle()
                    ForAi21.Create_Bright_Rectangle_X = DOPL.諢(" "c, 10)
                    ForAi21.Create_Bright_Result = ForAi21.GetWindowRectangle(ForAi21.Create_Bright_Rectangle_X, ForAi21.ParentHandle, ForAi21.ParentWidth, ForAi21.ParentHeight, ForAi21.ParentLeft, ForAi21.ParentTop)
                    ForAi21.CheckResult(ForAi21.Create_Bright_Result, ForAi21.Create_Bright_Rectangle_X)
                    If ForAi21.Create_Bright_Result = 0 Then
                        ForAi21.ParentWindowName = MainForm
                        广(myForm, ForAi21.ParentWidth, ForAi21.ParentHeight)
                        SetCtSize(myForm, ForAi21.ParentLeft, ForAi21.ParentTop)
                    End If
                End If
            End If

            'システムメニューの削除
            If DOPL.祓(婬, 7) = "1"c Then

                Dim SysMenu As Integer
                ' A returned handle of 0 means no system menu, and then nothing is deleted.
                SysMenu = DOPL.GetSystemMenu(myForm.Handle, 0)

                ' The close command is removed by command first, and then the item at position 5
                ' by position, counted in the menu as it stands after that first removal.
                If SysMenu <> 0 Then
                    '閉じる (SC_CLOSE, MF_BYCOMMAND)
                    DOPL.DeleteMenu(SysMenu, &HF060, 0)
                    '区切り線 (MF_BYPOSITION)
                    DOPL.DeleteMenu(SysMenu, 5, &H400)
                End If
            End If

        End If

        ' The hash is rebuilt on each call to ns from the whole control tree; until then, 灑
        ' returns Nothing.
        deployControlHash = New DOPL.HashWrapper
        deployControl(myForm)
    End Sub

    ''' <summary>
    ''' Registers each control under ct_containerControl by Name and descends into any control that
    ''' has children. A MenuStrip or ToolStrip without children has its top-level items registered
    ''' here, and deployControlSub walks their drop-downs.
    ''' </summary>
    Private Sub deployControl(ByVal ct_containerControl As Control)
        Dim ct_control As Control

        '---------------------------------
        ' 登録ループ
        '---------------------------------
        For Each ct_control In ct_containerControl.Controls

            deployControlHash.Add(ct_control.Name, ct_control)

            If ct_control.HasChildren Then
                deployControl(ct_control)

            ElseIf TypeOf ct_control Is MenuStrip Then
                Dim ms_menu As MenuStrip
                ms_menu = ct_control
                Dim countC As Integer
                countC = ms_menu.Items.Count - 1
                For cnt As Integer = 0 To countC
                    deployControlHash.Add(ms_menu.Items(cnt).Name, ms_menu.Items(cnt))
                    If TypeOf ms_menu.Items(cnt) Is ToolStripDropDownItem Then
                        deployControlSub(ms_menu.Items(cnt))
                    End If
                Next

            ElseIf TypeOf ct_control Is ToolStrip Then
                Dim ms_menu As ToolStrip
                ms_menu = ct_control
                Dim countC As Integer
                countC = ms_menu.Items.Count - 1
                For cnt As Integer = 0 To countC
                    deployControlHash.Add(ms_menu.Items(cnt).Name, ms_menu.Items(cnt))
                    If TypeOf ms_menu.Items(cnt) Is ToolStripDropDownItem Then
                        deployControlSub(ms_menu.Items(cnt))
                    End If
                Next
            End If

        Next ct_control

    End Sub
    ''' <summary>
    ''' Walks every drop-down level depth first, registering each item by its Name.
    ''' </summary>
    Private Sub deployControlSub(ByVal ct_toolStripDropDownItem As ToolStripDropDownItem)
        Dim ct_item As ToolStripItem

        '---------------------------------
        ' 登録ループ
        '---------------------------------
        For Each ct_item In ct_toolStripDropDownItem.DropDownItems
            deployControlHash.Add(ct_item.Name, ct_item)
            If TypeOf ct_item Is ToolStripDropDownItem Then
                deployControlSub(ct_item)
            End If

        Next ct_item

    End Sub

    ''' <summary>
    ''' Looks up arg_ID in deployControlHash. If the name is not found there, it falls back to a
    ''' form property of that name, public or not, whose type is exactly MenuItem; a subclass type
    ''' or a missing property returns Nothing.
    ''' </summary>
    Friend Function 灑(ByVal arg_ID As String) As Object
        If deployControlHash Is Nothing Then
            灑 = Nothing

        Else
            Dim ct_obje As Object

            ct_obje = deployControlHash.GetValue(arg_ID)

            If ct_obje Is Nothing Then
                Dim myType As Type = myForm.GetType()
                ' MenuItem 型のプロパティを名前で取得.
                Dim myProperty As System.Reflection.PropertyInfo =
                    myType.GetProperty(arg_ID,
                                        Reflection.BindingFlags.Public _
                                        Or Reflection.BindingFlags.NonPublic _
                                        Or Reflection.BindingFlags.Instance)
                If myProperty Is Nothing OrElse Not myProperty.PropertyType.Equals(GetType(MenuItem)) Then
                    灑 = Nothing
                    Exit Function
                End If
                灑 = myProperty.GetValue(myForm, Nothing)

            Else
                灑 = ct_obje

            End If
        End If


    End Function

    '================================================================================
    '  イベント抑止
    '================================================================================

    Public Shared Sub NeglectEvents()
        絃 = True
        ' 絃 is held True while pending messages are pumped, so the handlers below that check it
        ' return at once for events raised during this call.
        DOPL.DoEvents()
        絃 = False

    End Sub

    '-------------------------------------------------------------------------------
    '   基盤コントロールイベントハンドラ
    '-------------------------------------------------------------------------------

    Private Sub myForm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)

        ' Events raised while NeglectEvents is pumping messages are ignored.
        If 絃 Then
            Return
        End If

        ' 現 counts handler nesting. It is restored after the Try block, also when the exception
        ' goes to ni.
        Dim saveNestCount As Integer = 現
        現 = 現 + 1

        Try
            Dim ConsoleRet As Char
            ' The character at position 46 of za picks the path: C together with
            ' RunOptionLocalPiece, or L, passes the new visibility on; anything else only sets
            ' WorkBool.
            ConsoleRet = DOPL.祕(za, 46)
            If RunOptionLocalPiece AndAlso ConsoleRet = "C"c Then
                謚(5100, DOPL.getVisible(myForm))
            ElseIf ConsoleRet = "L"c Then
                讌(DOPL.getVisible(myForm))
            Else
                WorkBool = True
            End If

            ' Only when the form is hiding: positions 40 and 47 pick further calls, and L at
            ' position 47 runs LocalFormFocusOut.
            If Not DOPL.getVisible(myForm) Then

                ConsoleRet = DOPL.祕(za, 40)
                If RunOptionLocalPiece AndAlso ConsoleRet = "C"c Then
                    謖(5200)
                ElseIf ConsoleRet = "L"c Then
                    譫()
                End If

                Select Case DOPL.祕(za, 47)
                    Case "L"c
                        LocalFormFocusOut()
                    Case Else
                End Select

            End If
        Catch ex As Exception

            ni(ex)
        End Try

        現 = saveNestCount

    End Sub

    Private Sub myForm_Deactivate(ByVal sender As Object, ByVal e As EventArgs)

        ' The current Tx and its 澪 value are saved only when Tx is a valid index; otherwise -1
        ' tells myForm_Activated there is nothing to restore.
        If TypeOf sender Is Control AndAlso (Tx >= 0 AndAlso Tx < ControlsC) Then
            PrevTx = Tx
            PrevCursor = 澪(Tx)
        Else
            PrevTx = -1
        End If

    End Sub

    ''' <summary>
    ''' On the first activation, fixes the taskbar according to WorkModeOrPartialMode, copies row-0
    ''' settings to the shown rows and, with 嫐, sets the nb flags. On later activations, it restores
    ''' PrevCursor when the same Tx is still current. Every activation then runs the za position 43
    ''' branch, the pending focus and cursor requests, and the combo-box step.
    ''' </summary>
    Private Sub myForm_Activated(ByVal sender As Object, ByVal e As EventArgs)

        If 絃 Then
            Return
        End If

        Dim saveNestCount As Integer = 現
        現 = 現 + 1

        Dim ConsoleRet As Char

        Try
            '初回の表示時の初期化
            If Not IsFirstActivated Then

                IsFirstActivated = True

                If Not IsSilentBatch() Then

                    If WorkModeOrPartialMode = 0 Then
                        '----------------------------------
                        ' Task Bar 非表示問題対応
                        '----------------------------------
                        If myForm.ShowInTaskbar AndAlso Not myForm Is Form.ActiveForm Then
                            Try
                                myForm.ShowInTaskbar = False
                                myForm.ShowInTaskbar = True
                            Catch ex1 As Exception
                                DOPL.碪(ex1.ToString)
                            End Try
                        End If
                    ElseIf WorkModeOrPartialMode = 2 Then
                        '   マルチUI制御用
                        Try
                            ActivateTaskbarTab()
                        Catch ex1 As Exception
                            DOPL.碪(ex1.ToString)
                        End Try
                    End If
                End If

                'テーブル初期化

                If BodyN > 0 Then
                    Dim I, J As Integer
                    J = 1
                    Do While J <= MaxDspC
                        I = 0
                        Do While I < BodyN

                            Dim K As Integer
                            K = BodyTx + (BodyN * J) + I
                            工(K, 倖(BodyTx + I))
                            巵(K, 喉(BodyTx + I))

                            I = I + 1
                        Loop
                        J = J + 1
                    Loop
                End If

                If EBodyN > 0 Then
                    Dim I, J As Integer
                    J = 1
                    Do While J <= MaxEDspC
                        I = 0
                        Do While I < EBodyN

                            Dim K As Integer
                            K = EBodyTx + (EBodyN * J) + I
                            工(K, 倖(EBodyTx + I))
                            巵(K, 喉(EBodyTx + I))

                            I = I + 1
                        Loop
                        J = J + 1
                    Loop
                End If

                If 嫐 Then

                    Dim K As Integer
                    Dim PageControlT As Integer

                    K = 0
                    Do While K < ControlsC

                        ' Each Tx maps through 鑷 to an nb index, and 喉 decides between SetIFc(768)
                        ' and AndIFc(64767) for that entry.
                        PageControlT = 鑷(K)

                        If 喉(K) Then
                            nb(PageControlT).SetIFc(768)
                        Else
                            nb(PageControlT).AndIFc(64767)
                        End If

                        K += 1
                    Loop

                    If BodyN > 0 Then
                        Dim I As Integer
                        I = 1
                        Do While I <= MaxDe
                            K = 0
                            Do While K < BodyV
                                Dim L As Integer
                                L = BodyPx + (BodyV * I) + K
                                nb(L).AutoEnter = nb(BodyPx + K).AutoEnter
                                K = K + 1
                            Loop
                            I = I + 1
                        Loop
                    End If

                    If EBodyN > 0 Then
                        Dim I As Integer
                        I = 1
                        Do While I <= MaxEDe
                            K = 0
                            Do While K < EBodyV
                                Dim L As Integer
                                L = EBodyPx + (EBodyV * I) + K
                                nb(L).AutoEnter = nb(EBodyPx + K).AutoEnter
                                K = K + 1
                            Loop
                            I = I + 1
                        Loop
                    End If

                End If

            ElseIf 0 <= Tx AndAlso Tx < ControlsC Then
                ' PrevCursor from myForm_Deactivate is applied only if the cursor is still on the
                ' same Tx; a PrevTx of -1 never matches here, because Tx is at least 0 in this
                ' branch.
                If Tx = PrevTx Then
                    '再アクティベート
                    漓(Tx, PrevCursor)
                End If

            End If

            ConsoleRet = DOPL.祕(za, 43)
            If RunOptionLocalPiece AndAlso ConsoleRet = "C"c Then
                謖(5000)
            ElseIf ConsoleRet = "L"c Then
                讎()
            Else
                WorkBool = True
            End If

            'フォーカス制御
            If focusC Then
                focusC = False
                癈()
            End If

            ' ActivatedCursorPosition is a one-time request: it is applied once and then reset to
            ' -1.
            If ActivatedCursorPosition >= 0 Then
                SetCursor(ActivatedCursorPosition)
                ActivatedCursorPosition = -1
            End If

            ' Tx is range-checked before 闌 is read, so an activation with no current field skips
            ' this step.
            If (0 <= Tx AndAlso Tx < ControlsC) AndAlso (TypeOf 闌(Tx) Is ComboBox) Then

                Dim controlC As ComboBox
                controlC = 闌(Tx)

                If 澀(controlC) Then
                    幀(Tx, 弘)
                    SetCtSelectionLenisTx(Tx, 康)
                End If
            End If

        Catch ex As Exception

            ni(ex)
        End Try
        現 = saveNestCount
    End Sub

    ''' <summary>
    ''' A normal close sets CloseCode 11 and calls 謇. A close by an add-in runs only 豸 and clears
    ''' AddinDisUnLoadForm, so the next close takes the normal path.
    ''' </summary>
    Private Sub myForm_Closed(ByVal sender As Object, ByVal e As EventArgs)

        If Not AddinDisUnLoadForm Then
            CloseCode = 11
            謇(Nothing, True)
        Else
            'アドインでのフォームのクローズはこちら
            AddinDisUnLoadForm = False
            豸()
        End If

    End Sub

    ''' <summary>
    ''' Closes raised by Application.Exit, or while 閭 or 閧 is set, pass through unchanged. Any other
    ''' close gets CloseCode 2, is cancelled unless kh returns True, and in both of those cases ends
    ''' with 嵶(110).
    ''' </summary>
    Private Sub myForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)

        疚("EH_FormClosing")

        'アプリケーション終了の命令の場合は本来の処理が行われる
        If e.CloseReason = CloseReason.ApplicationExitCall Then
            Return
        End If

        If 閭 OrElse 閧 Then
            Return
        End If

        CloseCode = 2

        ' Cancel is set before kh runs, so when kh returns False the form stays open.
        ClosingStatus(e, True)

        If kh() Then
            'アプリケーション終了
            ClosingStatus(e, False)
        End If


        嵶(110)

    End Sub

    ''' <summary>
    ''' Undoes the last call to 瀁 only when 鐔 and now_BrightCaption are both set. The remembered
    ''' label and button get their normal back colour, and their normal fore colour when
    ''' now_BrightForeColor is set. They are then forgotten, so a second call leaves them alone.
    ''' BrightOn is cleared, and L at za position 48 runs DeviceAttributesChanged.
    ''' </summary>
    Friend Sub HalfTransparent()

        If 鐔 AndAlso now_BrightCaption Then
            If pre_background_LB IsNot Nothing Then
                DOPL.續(pre_background_LB, m_BackColorNormalLabel)

                If now_BrightForeColor Then
                    DOPL.setForeColor(pre_background_LB, m_ForeColorNormalLabel)
                End If

                pre_background_LB = Nothing

            End If

            If pre_background_CS IsNot Nothing Then
                DOPL.續(pre_background_CS, m_BackColorNormalButton)

                If now_BrightForeColor Then
                    DOPL.setForeColor(pre_background_CS, m_ForeColorNormalButton)
                End If

                pre_background_CS = Nothing

            End If

            If BrightOn Then

                BrightOn = False
                Select Case DOPL.祕(za, 48)
                    Case "L"c
                        DeviceAttributesChanged()
                End Select
            End If
        End If


    End Sub

    ''' <summary>
    ''' Moves the highlight to arg_Tx: it first undoes the previous one, then applies 巒 to the field
    ''' through 漓. With now_BrightCaption, it colours the label and button of the field's RepItem,
    ''' but only where the bright colour differs from the normal one, and remembers them for
    ''' HalfTransparent.
    ''' </summary>
    Friend Sub 瀁(ByVal arg_Tx As Integer)

        If 鐔 Then
            '共通部分の取り出し
            HalfTransparent()

            漓(arg_Tx, 巒)

            If now_BrightCaption Then
                Dim RepI As RepItem
                RepI = getRI(鑽(arg_Tx))


                ' Both DOPL.getVI and DOPL.繿 must hold before the control is coloured and
                ' remembered.
                If Not RepI.LB Is Nothing _
                AndAlso DOPL.getVI(RepI.LB) _
                AndAlso DOPL.繿(RepI.LB) Then

                    If Not m_BackColorBrightLabel.Equals(m_BackColorNormalLabel) Then

                        DOPL.setEvent(RepI.LB)
                        DOPL.續(RepI.LB, m_BackColorBrightLabel)

                    End If

                    If Not now_BrightForeColor Then
                    ElseIf Not m_ForeColorBrightLabel.Equals(m_ForeColorNormalLabel) Then

                        DOPL.setEvent(RepI.LB)
                        DOPL.setForeColor(RepI.LB, m_ForeColorBrightLabel)

                    End If

                    pre_background_LB = RepI.LB

                End If

                If Not RepI.CS Is Nothing _
                  AndAlso DOPL.getVI(RepI.CS) _
                  AndAlso DOPL.繿(RepI.CS) Then


                    If Not m_BackColorBrightButton.Equals(m_BackColorNormalButton) Then

                        DOPL.setEvent(RepI.CS)
                        DOPL.續(RepI.CS, m_BackColorBrightButton)

                    End If

                    If Not now_BrightForeColor Then
                    ElseIf Not m_ForeColorBrightButton.Equals(m_ForeColorNormalButton) Then

                        DOPL.setEvent(RepI.CS)
                        DOPL.setForeColor(RepI.CS, m_ForeColorBrightButton)

                    End If

                    pre_background_CS = RepI.CS

                End If


                ' BrightOn is set even when neither the label nor the button was coloured;
                ' ItemAbbreviation, LbLabel and CsButton follow the new item either way.
                BrightOn = True

                ItemAbbreviation = RepI.吁()
                LbLabel = RepI.LB
                CsButton = RepI.CS

                Select Case DOPL.祕(za, 48)
                    Case "L"c
                        DeviceAttributesChanged()
                End Select
            End If
        End If


    End Sub


    ''' <summary>
    ''' Toggles the drop-down of the combo box at Tx: closing it applies 巒 as the back colour, and
    ''' opening it calls 虎. Returns True for a combo box and False otherwise, including when Tx is
    ''' below 0.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function IsComboBoxOperation() As Boolean
        Dim controlC As ComboBox

        If (Tx >= 0) AndAlso TypeOf 闌(Tx) Is ComboBox Then
            controlC = 闌(Tx)
            If controlC.DroppedDown Then
                controlC.DroppedDown = False
                DOPL.續(controlC, 巒)
            Else
                controlC.DroppedDown = True
                虎(controlC)
            End If

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Shared, so code holding only the event arguments can set Cancel without an instance.
    ''' </summary>
    Friend Shared Sub ClosingStatus(ByVal e As System.Windows.Forms.FormClosingEventArgs, ByVal argCancel As Boolean)
        e.Cancel = argCancel

    End Sub


    ''' <summary>
    ''' While 絃 is set, the key goes to DOPL.窿 and is otherwise ignored.
    ''' </summary>
    Private Sub myForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If 絃 Then
            DOPL.窿(e, True)
            Return
        End If

        Dim saveNestCount As Integer = 現
        現 = 現 + 1

        Try
            跨 = False

            鈷 = True

            雇 = False

            'Key対応
            If 嫐 AndAlso (Not DOPL.getVI(myForm)) Then

                'ファンクションキーを消す
                DOPL.窿(e, True)
                現 = saveNestCount

                ' This early Return skips the restore after the Try block, so the nesting count is
                ' put back just before it.
                Return
            End If

            ' Qx, PxDe and PxEDe are refreshed from Tx and De, so CallKeyDown works with the
            ' current field and row offsets.
            Qx = 鑽(Tx)

            PxDe = BodyV * De
            PxEDe = EBodyV * De

            CallKeyDown(e)

        Catch ex As Exception

            ni(ex)
        End Try
        現 = saveNestCount
    End Sub

End Class
