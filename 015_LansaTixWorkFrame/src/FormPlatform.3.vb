Option Strict Off
Option Explicit On
Imports System.ComponentModel

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    ''' <summary>
    ''' Formの標準化処理です｡
    ''' </summary>
    ''' <param name="arg_PieceSabun"> 表示倍率の指定 ("現状" の場合は座標をそのまま使用) </param>
    ''' <param name="arg_BodyColumnWidth"> ボディ部Ａの列単位の横幅 </param>
    ''' <param name="arg_EBodyColumnWidth"> ボディ部Ｂの列単位の横幅 </param>
    Protected Sub SetForm(ByVal arg_PieceSabun As String, ByVal arg_BodyColumnWidth As Integer, ByVal arg_EBodyColumnWidth As Integer)
        SetFormDone = False
        '==============================
        '  Formの設定
        '==============================
        myForm.Opacity = 0

        Dim wkControlsC As Integer = ControlsC

        'フォーム内のコントロールの順序を設定
        For Each WorkControl As Control In myForm.Controls

            Select Case ComLib.蕈(DOPL.GetControlName(WorkControl))
                Case 1, 3, 5, 7
                Case Else
                    DOPL.AssignTx(WorkControl, wkControlsC)
                    wkControlsC = wkControlsC + 1
            End Select
        Next

        AddHandler myForm.Activated, AddressOf myForm_Activated
        AddHandler myForm.Deactivate, AddressOf myForm_Deactivate
        AddHandler myForm.VisibleChanged, AddressOf myForm_VisibleChanged
        AddHandler myForm.Closed, AddressOf myForm_Closed

        If JYOUKI OrElse TABLET Then
            'EventHandler を追加
            AddHandler myForm.FormClosing, AddressOf myForm_FormClosing
        ElseIf KEY Then
            AddHandler myForm.FormClosing, AddressOf myForm_FormClosing
        End If

        If KEY OrElse TOUSYOKA Then
            myForm.KeyPreview = True
            AddHandler myForm.KeyDown, AddressOf myForm_KeyDown
        End If

        AddHandler myForm.Resize, AddressOf myForm_Resize

        'ポップアップメニュー系イベントハンドラの追加
        AddHandler miTxPopup.Popup, AddressOf miComRight_Click
        AddHandler miComRight_Jyosyo.Click, AddressOf miComRight_Click
        AddHandler miComRight_HairetuHenkou.Click, AddressOf miComRight_Click
        AddHandler miComRight_Sort.Click, AddressOf miComRight_Click
        AddHandler miComRight_Kesson.Click, AddressOf miComRight_Click
        AddHandler miComRight_SakujyoKaijyo.Click, AddressOf miComRight_Click
        AddHandler miComRight_Shukei.Click, AddressOf miComRight_Click
        AddHandler miComRight_Wariai.Click, AddressOf miComRight_Click
        AddHandler miComRight_CloseRenketu.Click, AddressOf miComRight_Click
        AddHandler miComRight_KensakuHyouji.Click, AddressOf miComRight_Click
        AddHandler miComRight_ManyEdit.Click, AddressOf miComRight_Click
        AddHandler miMarkerMenu.Click, AddressOf miComRight_Click
        AddHandler miMarkerMenuAll.Click, AddressOf miComRight_Click

        Dim wkTB As TextBoxBase
        If controlM Is Nothing Then
        ElseIf TypeOf controlM Is TextBoxBase Then
            wkTB = CType(controlM, TextBoxBase)
            SetTextBox(wkTB, True)
            DOPL.setContextMenu(wkTB, miTxPopup)
            AddHandler wkTB.Enter, AddressOf TextBoxBase_Enter
            AddHandler wkTB.KeyDown, AddressOf myText_KeyDown
            AddHandler wkTB.KeyPress, AddressOf myText_KeyPress
        Else
            DOPL.setContextMenu(controlM, miTxPopup)
        End If

        If controlS Is Nothing Then
        ElseIf TypeOf controlS Is TextBoxBase Then
            wkTB = CType(controlS, TextBoxBase)
            SetTextBox(wkTB, True)
            DOPL.setContextMenu(wkTB, miTxPopup)
            AddHandler wkTB.Enter, AddressOf TextBoxBase_Enter
            AddHandler wkTB.KeyDown, AddressOf myText_KeyDown
            AddHandler wkTB.KeyPress, AddressOf myText_KeyPress
        Else
            DOPL.setContextMenu(controlS, miTxPopup)
        End If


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
        setImeMode(CursorRest, ImeMode.Disable)

        setPit(CursorRest, 3200, 3200)
        setKanji(CursorRest, 0)
        setBaseSx(CursorRest, "Tx_CursorRest")
        CursorRest.RightToLeft = RightToLeft.No

        setPosition(CursorRest, 17, 27)
        DOPL.AssignTx(CursorRest, ControlsC)

        setText(CursorRest, String.Empty)

        DOPL.addControl(myForm, CursorRest)

        ' カーソルが隠しテキストへ入った時と, 抜け出た時のイベント設定
        AddHandler CursorRest.Enter, AddressOf CursorRest_Enter
        AddHandler CursorRest.Leave, AddressOf CursorRest_Leave
        AddHandler CursorRest.PreviewKeyDown, AddressOf CursorRest_PreviewKeyDown
        AddHandler CursorRest.KeyDown, AddressOf CursorRest_KeyDown
        AddHandler CursorRest.KeyPress, AddressOf CursorRest_KeyPress

        'スクロールバー系初期化
        If BodyN > 0 Then
            AddHandler VScrollBar.Scroll, AddressOf VScrollBar_Scroll
        End If
        If EBodyN > 0 Then
            AddHandler ExpVScrollBar.Scroll, AddressOf VScrollBar_Scroll
        End If

        'テーブルカーソル点滅の設定
        myTimer = New System.Windows.Forms.Timer(MyComponent)
        setInterval(myTimer, 1)
        AddHandler myTimer.Tick, AddressOf myTimer_Tick

        SYSTEM_INIT_FLG = True

        If AppType.Equals("E") OrElse AppType.Equals("EU") Then
            Mode = 3

            If (Not controlS Is Nothing) Then
                setText(controlS, "")
            End If
        ElseIf AppType.Equals("U") OrElse AppType.Equals("I") Then
            Mode = 1

            If (Not controlS Is Nothing) Then
                setText(controlS, "")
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
        Dim MaxBLenI() As Integer
        Dim MaxBLenEI() As Integer
        Dim BodyFruffPitch_Base As Integer
        Dim EBodyFruffPitch_Base As Integer
        Dim MaxBPxI As Integer
        Dim MaxEBPxI As Integer

        'ボディ部の配列サイズを決定する。
        ReDim MaxBLenI(BodyN)
        ReDim MaxBLenEI(EBodyN)

        '..................
        '. ボディ部の計算
        '..................
        MinBPxI = getHeight(myForm)
        BodyFruffPitch_Base = MinBPxI
        For J = BodyTx To (BodyTx + BodyN - 1)
            Z = GetPx(J)

            '.最上行を求める
            If Z < MinBPxI Then
                MinBPxI = Z
            End If
            MaxBLenI(J - BodyTx) = Z

            '.最小の高さを求める
            If BodyFruffPitch_Base > GetPy(J) Then
                BodyFruffPitch_Base = GetPy(J)
            End If
        Next

        '..................
        '. 拡張領域の計算
        '..................
        MinEBPxI = getHeight(myForm)
        EBodyFruffPitch_Base = MinEBPxI
        For J = EBodyTx To (EBodyTx + EBodyN - 1)
            Z = GetPx(J)

            '.最上行を求める
            If Z < MinEBPxI Then
                MinEBPxI = Z
            End If
            MaxBLenEI(J - EBodyTx) = Z

            '.最小の高さを求める
            If EBodyFruffPitch_Base > GetPy(J) Then
                EBodyFruffPitch_Base = GetPy(J)
            End If
        Next

        '------------
        ' テイル部
        '------------

        'テイル部の開始位置を求める。
        ' 但し, ラジオボタンは対象外。
        PrevY = getHeight(myForm)
        If TailN > 0 Then
            If JR Then
                For J = TailTx To ControlsC - 1

                    If J >= 0 AndAlso TypeOf GetControlByTx(J) Is RadioButton Then
                        Continue For
                    End If

                    Z = GetPx(J)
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
            Cn_Rn_Ln_Limited = BodyTx

            'ボディ部Ａの行単位の移動幅は１にしておく
            MaxDispC_SpUnit = 1

            '.ボディ部スクロールバーは使用不可にする
            If Not VScrollBar Is Nothing Then
                DOPL.setEnabled(VScrollBar, False)
            End If
        Else
            '.ボディ部Ａ領域がある場合の処理

            MaxBPxI = 0
            X = 0
            For I = BodyTx To (BodyTx + BodyN - 1)
                '.項目の高さを求める。
                LineHeight = GetPy(I)

                If CONSOLE OrElse arg_PieceSabun.Equals("現状") Then
                    Z = MaxBLenI(X)
                Else
                    Dim rate As Integer
                    rate = DOPL.誦(arg_PieceSabun)

                    If KEY Then
                        Dim pVistaBai As Integer
                        pVistaBai = rate * Screen.PrimaryScreen.Bounds.Height \ 9000
                        Z = MinBPxI + (pVistaBai - 1) * (((MaxBLenI(X) - MinBPxI) + pVistaBai \ 2) \ pVistaBai)
                    Else
                        '.ピッチは分割数ができるだけ近い整数になるようにする。
                        Z = MinBPxI + (rate - 1) * (((MaxBLenI(X) - MinBPxI) + rate \ 2) \ rate)
                    End If

                    If Z <> MaxBLenI(X) Then
                        '.テーブル情報に設定し直す。
                        MaxBLenI(X) = Z
                        SetPx(I, Z)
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
                BodyFruffPitch = 1
            End If

            '.余裕幅
            Const AddWidth As Integer = 2

            'ボディ部Ａが何行表示可能かを変数に設定する。
            ' 但し, フィットさせる場合は, 業務毎に決定された最大表示行数を採用する。
            If Not FitBodyMarker AndAlso ABodyFflex = 0 Then

                MaxDspC = ((PrevY - AddWidth - MinBPxI) \ BodyFruffPitch) - 1
                If MaxDspC < 0 Then
                    MaxDspC = -1
                End If

                '.表示上限数より大きい場合はその数に設定する。
                If MaxDspC > MaxDsp Then
                    MaxDspC = MaxDsp
                End If
            Else
                MaxDspC = MaxDsp
            End If

            If DebugConfig Then
                If MaxDspC <> MaxDsp Then
                    ShowMessageBox(myForm, DOPL.舂() & "フォーム " & MainFormObj & " に十分なスペースがないために､ ボディ部の明細行の一部を展開できません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If

            Cn_Rn_Ln_Limited = BodyTx + (BodyN * (MaxDspC + 1))

            'ボディ部Ａの行単位の移動幅を決定する
            If SpHenkan Then
                MaxDispC_SpUnit = CShort(MaxDspC)
            Else
                MaxDispC_SpUnit = CShort(MaxDspC + 1)
            End If
            If MaxDispC_SpUnit = 0 Then
                MaxDispC_SpUnit = 1
            End If

            '.スクロールバーの位置を設定する。
            Z = MinBPxI
            setTop(VScrollBar, Z)

            X = BodyFruffPitch * (MaxDspC + 1)
            If ABodyFflex = 0 Then
                setHeight(VScrollBar, X + 1)
            Else
                setHeight(VScrollBar, (X \ (ABodyFflex + 1)) + 1)
            End If

            '縦スクロールの適用範囲を設定
            setVisible(VScrollBar, False)
            setMinimum(VScrollBar, 0)
            setMaximum(VScrollBar, MaxDispC_SpUnit - 1)
            setLargeChange(VScrollBar, MaxDispC_SpUnit)

            If MaxDspC = MaxDe Then
                DOPL.setEnabled(VScrollBar, False)
            End If
        End If

        If EBodyN = 0 Then
            '.ボディ部Ｂ領域がない場合の初期化
            MaxEDspC = -1

            'ボディ部Ｂの入力項目なし
            Cn_Rn_Ln_EBodyLimited = EBodyTx

            'ボディ部Ｂの行単位の移動幅は１にしておく
            MaxEDispC_SpUnit = 1

            'ボディ部スクロールバーは使用不可にする
            If Not ExpVScrollBar Is Nothing Then
                DOPL.setEnabled(ExpVScrollBar, False)
            End If
        Else
            '.ボディ部Ｂ領域がある場合の処理

            '..ボディ部スクロールバーは利用不能にしておく。
            If ExpScrollFixed Then
                If Not ExpVScrollBar Is Nothing Then
                    DOPL.setEnabled(ExpVScrollBar, False)
                End If
            End If

            MaxEBPxI = 0
            X = 0
            For I = EBodyTx To (EBodyTx + EBodyN - 1)
                '.項目の高さを求める。
                LineHeight = GetPy(I)

                If CONSOLE OrElse arg_PieceSabun.Equals("現状") Then
                    Z = MaxBLenEI(X)
                Else
                    Dim rate As Integer
                    rate = DOPL.誦(arg_PieceSabun)

                    If KEY Then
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
                        SetPx(I, Z)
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
            If Not FitEbodyMarker AndAlso EBodyFflex = 0 Then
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
                    ShowMessageBox(myForm, DOPL.舂() & "フォーム " & MainFormObj & " に十分なスペースがないために､ 拡張ボディ部の明細行の一部を展開できません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If

            Cn_Rn_Ln_EBodyLimited = EBodyTx + (EBodyN * (MaxEDspC + 1))

            'ボディ部Ｂの行単位の移動幅を決定する
            If SpHenkan Then
                MaxEDispC_SpUnit = CShort(MaxEDspC)
            Else
                MaxEDispC_SpUnit = CShort(MaxEDspC + 1)
            End If
            If MaxEDispC_SpUnit = 0 Then
                MaxEDispC_SpUnit = 1
            End If

            If Not ExpScrollFixed Then
                '.スクロールバーの位置を設定する。
                Z = MinEBPxI
                setTop(ExpVScrollBar, Z)

                X = EBodyFruffPitch * (MaxEDspC + 1)

                If EBodyFflex = 0 Then
                    setHeight(ExpVScrollBar, X + 1)
                Else
                    setHeight(ExpVScrollBar, (X \ (EBodyFflex + 1)) + 1)
                End If

                If MaxEDspC = MaxEDe Then
                    DOPL.setEnabled(ExpVScrollBar, False)
                End If

                'ボディ部Ｂの行単位の移動幅と最大表示数を設定する
                setVisible(ExpVScrollBar, False)
                setMinimum(ExpVScrollBar, 0)
                setMaximum(ExpVScrollBar, MaxEDispC_SpUnit - 1)
                setLargeChange(ExpVScrollBar, MaxEDispC_SpUnit)

            End If
        End If

        setControlsVisible(0, ControlsC - 1, 1)

        setVisible(CursorRest, False)

        setVisible(controlS, False)

        If Not controlM Is Nothing Then
            If TypeOf controlM Is TextBoxBase Then
                setVisible(CType(controlM, TextBoxBase), False)
            End If
            StatusClear(STATUSCLEAR_AllClear)
        End If


        Dim PageCount As Integer
        Dim ColumCount As Integer
        Dim PageControlT As Integer
        Dim PT, XX, Y As Integer

        'ボディ部の明細行の位置を設定する
        If BodyN > 0 AndAlso ABodyFflex = 0 Then
            PageCount = (BodyFruffPitch + 9) \ BodyFruffPitch_Base

            If CONSOLE Then
                BodyFruffPitch = (BodyFruffPitch_Base - 1) * PageCount + 1
            End If

            For PageControlT = 1 To MaxDspC
                I = 0
                Do While I < BodyN
                    If CONSOLE Then
                        '描画位置を設定する
                        J = BodyTx + BodyN * PageControlT + I

                        Y = ((MaxBLenI(I) - MinBPxI) + 9) \ BodyFruffPitch_Base

                        If Y = 0 Then
                            PT = MinBPxI
                        Else
                            PT = MinBPxI + (Y * BodyFruffPitch_Base)
                        End If
                        SetPx(J, PT + (BodyFruffPitch - 1) * PageControlT)

                        'サイズを求める
                        X = GetPy(I + BodyTx)

                        XX = ((X + 9) \ BodyFruffPitch_Base)

                        PT = XX * BodyFruffPitch_Base
                        If XX = 0 Then PT = 0 Else PT += 1
                        SetPy(J, PT)

                    Else
                        J = BodyTx + BodyN * PageControlT + I
                        SetPx(J, MaxBLenI(I) + BodyFruffPitch * PageControlT)
                    End If

                    I = I + 1
                Loop
            Next PageControlT
        ElseIf BodyN > 0 AndAlso ABodyFflex > 0 Then

            For ColumCount = 0 To ABodyFflex
                Dim rateY As Integer

                rateY = 0

                If ColumCount = 0 Then
                    rateY = 1
                End If

                For PageControlT = rateY To ((MaxDspC + 1) \ (ABodyFflex + 1)) - 1

                    Dim pVistaBai As Integer
                    For I = 0 To BodyN - 1
                        '描画位置を設定する
                        J = BodyTx + BodyN * (PageControlT + ((MaxDspC + 1) \ (ABodyFflex + 1)) * ColumCount) + I
                        SetPx(J, MaxBLenI(I) + BodyFruffPitch * PageControlT)

                        If KEY Then
                            pVistaBai = arg_BodyColumnWidth * Screen.PrimaryScreen.Bounds.Width \ 800
                            SetGx(J, GetGx(J) + (pVistaBai * ColumCount))
                        Else
                            SetGx(J, GetGx(J) + (arg_BodyColumnWidth * ColumCount))
                        End If
                    Next I
                Next PageControlT
            Next
        End If

        'ボディＢの明細行の位置を設定する
        If EBodyN > 0 AndAlso EBodyFflex = 0 Then

            PageCount = (EBodyFruffPitch + 9) \ EBodyFruffPitch_Base

            If CONSOLE Then
                EBodyFruffPitch = (EBodyFruffPitch_Base * PageCount) + 1
            End If

            For PageControlT = 1 To MaxEDspC

                For I = 0 To EBodyN - 1

                    If CONSOLE Then

                        '描画位置を設定する
                        J = EBodyTx + EBodyN * PageControlT + I

                        SetPx(J, MaxBLenEI(I) + EBodyFruffPitch * PageControlT)

                    Else
                        J = EBodyTx + EBodyN * PageControlT + I

                        SetPx(J, MaxBLenEI(I) + EBodyFruffPitch * PageControlT)
                    End If
                Next
            Next
        ElseIf EBodyN > 0 AndAlso EBodyFflex > 0 Then

            For ColumCount = 0 To EBodyFflex
                Dim rateY As Integer

                rateY = 0

                If ColumCount = 0 Then
                    rateY = 1
                End If

                For PageControlT = rateY To ((MaxEDspC + 1) \ (EBodyFflex + 1)) - 1

                    Dim vistaBai As Integer
                    For I = 0 To EBodyN - 1

                        '描画位置を設定する
                        J = EBodyTx + EBodyN * (PageControlT + ((MaxEDspC + 1) \ (EBodyFflex + 1)) * ColumCount) + I
                        SetPx(J, MaxBLenEI(I) + EBodyFruffPitch * PageControlT)

                        If KEY Then
                            vistaBai = arg_EBodyColumnWidth * Screen.PrimaryScreen.Bounds.Width \ 800

                            SetGx(J, GetGx(J) + (vistaBai * ColumCount))
                        Else
                            SetGx(J, GetGx(J) + (arg_EBodyColumnWidth * ColumCount))
                        End If
                    Next
                Next PageControlT
            Next
        End If

        If KEY Then

            '透過色をYellowに設定
            BackColors(9) = Color.Yellow

            If DOPL.祟(STINFO) = "1"c AndAlso DOPL.祓(STINFO, 4) = "1"c AndAlso ForAi21.Create_Bright_Step = 0 Then

                ForAi21.Create_Bright_Rectangle_X = DOPL.諢(" "c, 10)
                ForAi21.Create_Bright_Rectangle_Y = DOPL.諢(" "c, 15)

                ForAi21.Create_Bright_Result = ForAi21.CreateBrightscreen(ForAi21.Create_Bright_Rectangle_X, ForAi21.Create_Bright_Rectangle_Y)

                ForAi21.CheckResult(ForAi21.Create_Bright_Result, ForAi21.Create_Bright_Rectangle_X)

                If ForAi21.Create_Bright_Result = 0 Then
                    ForAi21.Create_Bright_Step = 1
                End If
            End If

            FormWidth = getWidth(myForm)
            FormHeight = getHeight(myForm)

            '親ウィンドウに合わせてフォームの位置とサイズを設定する
            If DOPL.祟(STINFO) = "1"c AndAlso DOPL.祓(STINFO, 5) = "1"c Then
                If ForAi21.ParentWindowName Is Nothing OrElse DOPL.禹(ForAi21.ParentWindowName).Length = 0 Then
                    ForAi21.ParentHandle = ForAi21.GetParentWindowHandle()
                    ForAi21.Create_Bright_Rectangle_X = DOPL.諢(" "c, 10)
                    ForAi21.Create_Bright_Result = ForAi21.GetWindowRectangle(ForAi21.Create_Bright_Rectangle_X, ForAi21.ParentHandle, ForAi21.ParentWidth, ForAi21.ParentHeight, ForAi21.ParentLeft, ForAi21.ParentTop)
                    ForAi21.CheckResult(ForAi21.Create_Bright_Result, ForAi21.Create_Bright_Rectangle_X)
                    If ForAi21.Create_Bright_Result = 0 Then
                        ForAi21.ParentWindowName = MainForm
                        setPit(myForm, ForAi21.ParentWidth, ForAi21.ParentHeight)
                        setPosition(myForm, ForAi21.ParentLeft, ForAi21.ParentTop)
                    End If
                End If
            End If

            'システムメニューの削除
            If DOPL.祓(STINFO, 7) = "1"c Then

                Dim SysMenu As Integer
                SysMenu = DOPL.GetSystemMenu(myForm.Handle, 0)

                If SysMenu <> 0 Then
                    '閉じる (SC_CLOSE, MF_BYCOMMAND)
                    DOPL.DeleteMenu(SysMenu, &HF060, 0)
                    '区切り線 (MF_BYPOSITION)
                    DOPL.DeleteMenu(SysMenu, 5, &H400)
                End If
            End If

        End If

        deployControlHash = New DOPL.HashWrapper
        deployControl(myForm)
    End Sub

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

    Friend Function 灑(ByVal arg_ID As String) As Object
        If deployControlHash Is Nothing Then
            灑 = Nothing

        Else
            Dim ct_obje As Object

            ct_obje = deployControlHash.Item(arg_ID)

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
        processingEvent = True
        DOPL.DoEvents()
        processingEvent = False

    End Sub

    '-------------------------------------------------------------------------------
    '   基盤コントロールイベントハンドラ
    '-------------------------------------------------------------------------------

    Private Sub myForm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)

        If processingEvent Then
            Return
        End If

        Dim saveNestCount As Integer = eventNestCount
        eventNestCount = eventNestCount + 1

        Try
            Dim ConsoleRet As Char
            ConsoleRet = DOPL.祕(LoadString, 46)
            If RunOptionLocalPiece AndAlso ConsoleRet = "C"c Then
                ConsoleGroup(5100, DOPL.getVisible(myForm))
            ElseIf ConsoleRet = "L"c Then
                LocalFormVisibleChanged(DOPL.getVisible(myForm))
            Else
                WorkBool = True
            End If

            If Not DOPL.getVisible(myForm) Then

                ConsoleRet = DOPL.祕(LoadString, 40)
                If RunOptionLocalPiece AndAlso ConsoleRet = "C"c Then
                    ConsoleEvent(5200)
                ElseIf ConsoleRet = "L"c Then
                    LocalFormClosed()
                End If

                Select Case DOPL.祕(LoadString, 47)
                    Case "L"c
                        LocalFormFocusOut()
                    Case Else
                End Select

            End If
        Catch ex As Exception

            Bug(ex)
        End Try

        eventNestCount = saveNestCount

    End Sub

    Private Sub myForm_Deactivate(ByVal sender As Object, ByVal e As EventArgs)

        If TypeOf sender Is Control AndAlso (Tx >= 0 AndAlso Tx < ControlsC) Then
            PrevTx = Tx
            PrevCursor = GetCursorColor(Tx)
        Else
            PrevTx = -1
        End If

    End Sub

    Private Sub myForm_Activated(ByVal sender As Object, ByVal e As EventArgs)

        If processingEvent Then
            Return
        End If

        Dim saveNestCount As Integer = eventNestCount
        eventNestCount = eventNestCount + 1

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
                            ChangeCurrentUserInterface()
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
                            SetPy(K, GetPy(BodyTx + I))
                            setEnabled(K, getEnabled(BodyTx + I))

                            I = I + 1
                        Loop
                        J = J + 1
                    Loop
                End If

                If EBodyN > 0 Then
                    Dim I, J As Integer
                    J = 0
                    Do While J <= MaxEDspC
                        I = 1
                        Do While I < EBodyN

                            Dim K As Integer
                            K = EBodyTx + (EBodyN * J) + I
                            SetPy(K, GetPy(EBodyTx + I))
                            setEnabled(K, getEnabled(EBodyTx + I))

                            I = I + 1
                        Loop
                        J = J + 1
                    Loop
                End If

                If KEY Then

                    Dim K As Integer
                    Dim PageControlT As Integer

                    K = 0
                    Do While K < ControlsC

                        PageControlT = getControlPositionInFormArray(K)

                        If getEnabled(K) Then
                            COBJE(PageControlT).OrAutoEnter(768)
                        Else
                            COBJE(PageControlT).AndAutoEnter(64767)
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
                                COBJE(L).AutoEnter = COBJE(BodyPx + K).AutoEnter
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
                                COBJE(L).AutoEnter = COBJE(EBodyPx + K).AutoEnter
                                K = K + 1
                            Loop
                            I = I + 1
                        Loop
                    End If

                End If

            ElseIf 0 <= Tx AndAlso Tx < ControlsC Then
                If Tx = PrevTx Then
                    '再アクティベート
                    SetCursorColor(Tx, PrevCursor)
                End If

            End If

            ConsoleRet = DOPL.祕(LoadString, 43)
            If RunOptionLocalPiece AndAlso ConsoleRet = "C"c Then
                ConsoleEvent(5000)
            ElseIf ConsoleRet = "L"c Then
                LocalFormActivated()
            Else
                WorkBool = True
            End If

            'フォーカス制御
            If focusC Then
                focusC = False
                SET_FOCUS()
            End If

            If ActivatedCursorPosition >= 0 Then
                CSRPS(ActivatedCursorPosition)
                ActivatedCursorPosition = -1
            End If

            If (0 <= Tx AndAlso Tx < ControlsC) AndAlso (TypeOf TxControls(Tx) Is ComboBox) Then

                Dim controlC As ComboBox
                controlC = TxControls(Tx)

                If CBXENT(controlC) Then
                    CBXLST(Tx, Cbxtop)
                    CBXSEL(Tx, Cbxind)
                End If
            End If

        Catch ex As Exception

            Bug(ex)
        End Try
        eventNestCount = saveNestCount
    End Sub

    Private Sub myForm_Closed(ByVal sender As Object, ByVal e As EventArgs)

        If Not AddinDisUnLoadForm Then
            CloseCode = 11
            FormClosingProcess(Nothing, True)
        Else
            'アドインでのフォームのクローズはこちら
            AddinDisUnLoadForm = False
            AddinEH_FormClosed()
        End If

    End Sub

    Private Sub myForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)

        CatchErr("EH_FormClosing")

        'アプリケーション終了の命令の場合は本来の処理が行われる
        If e.CloseReason = CloseReason.ApplicationExitCall Then
            Return
        End If

        If newwindowopen OrElse systemreturn Then
            Return
        End If

        CloseCode = 2

        ClosingStatus(e, True)

        If CheckApplicationDirectEnd() Then
            'アプリケーション終了
            ApplicationDirectEnd(e)
        End If


        SetKeyEvent(110)

    End Sub

    Friend Sub HalfTransparent()

        If STINFO_1A AndAlso WindowUnMovable Then
            If pre_background_LB IsNot Nothing Then
                DOPL.續(pre_background_LB, pre_background_color_lb)

                If fore_change Then
                    DOPL.setForeColor(pre_background_LB, pre_foreground_color_lb)
                End If

                pre_background_LB = Nothing

            End If

            If pre_background_CS IsNot Nothing Then
                DOPL.續(pre_background_CS, pre_background_color)

                If fore_change Then
                    DOPL.setForeColor(pre_background_CS, pre_foreground_color)
                End If

                pre_background_CS = Nothing

            End If

            If BrightOn Then

                BrightOn = False
                Select Case DOPL.祕(LoadString, 48)
                    Case "L"c
                        DeviceAttributesChanged()
                End Select
            End If
        End If


    End Sub

    Friend Sub HalfTransparent_Off(ByVal arg_Tx As Integer)

        If STINFO_1A Then
            '共通部分の取り出し
            HalfTransparent()

            SetItemBackColor(arg_Tx, DriverSuper.痰)

            If WindowUnMovable Then
                Dim RepI As RepItem
                RepI = getRI(TxToQx(arg_Tx))


                If Not RepI.LB Is Nothing _
                AndAlso DOPL.getVI(RepI.LB) _
                AndAlso DOPL.繿(RepI.LB) Then

                    If Not back_color_lb.Equals(pre_background_color_lb) Then

                        DOPL.setEvent(RepI.LB)
                        DOPL.續(RepI.LB, back_color_lb)

                    End If

                    If Not fore_change Then
                    ElseIf Not fore_color_lb.Equals(pre_foreground_color_lb) Then

                        DOPL.setEvent(RepI.LB)
                        DOPL.setForeColor(RepI.LB, fore_color_lb)

                    End If

                    pre_background_LB = RepI.LB

                End If

                If Not RepI.CS Is Nothing _
                  AndAlso DOPL.getVI(RepI.CS) _
                  AndAlso DOPL.繿(RepI.CS) Then


                    If Not back_color_cs.Equals(pre_background_color) Then

                        DOPL.setEvent(RepI.CS)
                        DOPL.續(RepI.CS, back_color_cs)

                    End If

                    If Not fore_change Then
                    ElseIf Not fore_color_cs.Equals(pre_foreground_color) Then

                        DOPL.setEvent(RepI.CS)
                        DOPL.setForeColor(RepI.CS, fore_color_cs)

                    End If

                    pre_background_CS = RepI.CS

                End If


                BrightOn = True

                ItemAbbreviation = RepI.吁()
                LbLabel = RepI.LB
                CsButton = RepI.CS

                Select Case DOPL.祕(LoadString, 48)
                    Case "L"c
                        DeviceAttributesChanged()
                End Select
            End If
        End If


    End Sub


    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function IsComboBoxOperation() As Boolean
        Dim controlC As ComboBox

        If (Tx >= 0) AndAlso TypeOf GetControlByTx(Tx) Is ComboBox Then
            controlC = GetControlByTx(Tx)
            If controlC.DroppedDown Then
                controlC.DroppedDown = False
                DOPL.續(controlC, DriverSuper.痰)
            Else
                controlC.DroppedDown = True
                SetCBXBackColors(controlC)
            End If

            Return True
        Else
            Return False
        End If

    End Function

    Friend Shared Sub ClosingStatus(ByVal e As System.Windows.Forms.FormClosingEventArgs, ByVal argCancel As Boolean)
        e.Cancel = argCancel

    End Sub


    Private Sub myForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If processingEvent Then
            DOPL.窿(e, True)
            Return
        End If

        Dim saveNestCount As Integer = eventNestCount
        eventNestCount = eventNestCount + 1

        Try
            escape = False

            NEXTOFFSET = True

            aregoro = False

            'Key対応
            If KEY AndAlso (Not DOPL.getVI(myForm)) Then

                'ファンクションキーを消す
                DOPL.窿(e, True)
                eventNestCount = saveNestCount

                Return
            End If

            Qx = TxToQx(Tx)

            PxDe = BodyV * De
            PxEDe = EBodyV * De

            consoleKeyDown(e)

        Catch ex As Exception

            Bug(ex)
        End Try
        eventNestCount = saveNestCount
    End Sub

End Class
