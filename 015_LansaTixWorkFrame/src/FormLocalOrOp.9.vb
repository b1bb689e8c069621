' Guards and routes invokeCentral requests for a form, and adds thin callers and Tx range tests
' used by paging and callback code. 炳 builds a label for debug messages, then checks readiness,
' close, I/R, hook-nesting and central-driven states in turn. It either throws WorkFrameException
' or quietly returns Nothing when a state forbids the call. Once every guard passes, the route
' characters read through DOPL.祕 decide whether the request goes to 謫 or to 譯. The range functions
' compare Tx against BodyTx, EBodyTx and TailTx, and the paging overrides only forward to
' AdjustScrlCount or AdjustEScrlCount.
Option Strict Off
Option Explicit On 
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform


#Region "スコープ = Software, Local  Centralの招聘・喚起関連  (Transaction 支援サービス)"

    '-----------------------------------------------------------------------
    'Central フックメソッドの呼び出し
    '-----------------------------------------------------------------------
    '   Local 側のプログラマが Central フックメソッドの処理を要求します。
    '   BeginPrg 完了前、Close 完了後、I/R 処理中、フックメソッドの中
    '   およびセントラル側主導機能の処理中は使用できません。
    '-----------------------------------------------------------------------
    Friend Function 炳(ByVal arg As Object, ByVal px As Integer) As Object

        'invokeCentral の使用条件チェック
        Dim subject As String
        ' A negative px marks a screen-level request named after MainForm; otherwise the item name
        ' is looked up from px. The resulting label prefixes every debug message below.
        If (px < 0) Then
            subject = _
                "画面対応 (" _
                & MainForm _
                & ") の"
        Else
            subject = _
                "項目対応 (" _
                & getRI(GetQxFromPx(px)).RepItemName _
                & ") の"
        End If
        '
        If RunOptionLocalPiece Then
            ' Readiness is read from 屆 when RunOptionLocalPiece is set and from BeginPrgDone
            ' otherwise. Both branches throw the same exception, and the dialog appears beforehand
            ' only when DebugConfig is on.
            If Not 屆 Then
                If DebugConfig Then
                    豁(myForm, DOPL.舂() & subject _
                        & " invokeCentral が呼び出されましたが､ まだ" _
                        & " BeginPrg フックメソッドの処理が完了して" _
                        & "いないので受け付けることができません。", _
                    MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
                Throw New WorkFrameException( _
                    "｢BeginPrg フックメソッドの処理が未完了なので" _
                    & "使用できません (invokeCentral)｣")
            End If
        Else
            If Not BeginPrgDone Then
                If DebugConfig Then
                    豁(myForm, DOPL.舂() & subject _
                        & " invokeCentral が呼び出されましたが､ まだ" _
                        & " BeginPrg フックメソッドの処理が完了して" _
                        & "いないので受け付けることができません。", _
                    MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
                Throw New WorkFrameException( _
                    "｢BeginPrg フックメソッドの処理が未完了なので" _
                    & "使用できません (invokeCentral)｣")
            End If
        End If
        ' This guard, unlike the others, returns Nothing instead of throwing, so callers must
        ' accept Nothing after close.
        If 閭 OrElse 閨 Then
            If DebugConfig Then
                豁(myForm, DOPL.舂() & subject _
                    & " invokeCentral が呼び出されましたが､"& _
                    " すでに Close フックメソッドの処理が完了し" _
                    & "ているので受け付けることができません。", _
                MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Return Nothing
        End If
        ' The I/R guard is skipped entirely while 媽 is true, so RecalcMode or DerivedByInitVal
        ' block the call only when 媽 is false.
        If Not 媽 Then
            If RecalcMode OrElse DerivedByInitVal Then
                If DebugConfig Then
                    豁(myForm, DOPL.舂() & subject _
                        & " invokeCentral が呼び出されましたが､"& _
                        " I/R 処理中 (初期値派生処理中" _
                        & "または Recalc モード) なので受け付けること" _
                        & "ができません。", _
                    MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
                Throw New WorkFrameException( _
                    "｢I/R 処理中 (初期値派生処理中" _
                    & "または Recalc モード) なので使用" _
                    & "できません (invokeCentral)｣")
            End If
        End If
        ' The checks for 嶽, 瘠 and 嶮 each throw, so a request made from inside either hook or
        ' during central-driven processing never reaches routing.
        If 嶽 Then
            If DebugConfig Then
                豁(myForm, DOPL.舂() & subject _
                    & " invokeCentral が呼び出されましたが､"& _
                    " フックメソッド Local の中なので有" _
                    & "効に機能しません。", _
                MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Throw New WorkFrameException( _
                "｢フックメソッド Local の中なので使用" _
                & "できません (invokeCentral)｣")
        End If
        If 瘠 Then
            If DebugConfig Then
                豁(myForm, DOPL.舂() & subject _
                    & " invokeCentral が呼び出されましたが､"& _
                    " フックメソッド Central の中なので有" _
                    & "効に機能しません。", _
                MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Throw New WorkFrameException( _
                "｢フックメソッド Central の中なので使用" _
                & "できません (invokeCentral)｣")
        End If
        If 嶮 Then
            If DebugConfig Then
                豁(myForm, DOPL.舂() & subject _
                    & " invokeCentral が呼び出されましたが､"& _
                    " セントラル側主導機能の処理中な" _
                    & "ので有効に機能しません。", _
                MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Throw New WorkFrameException( _
                "｢セントラル側主導機能の処理中なので使用" _
                & "できません (invokeCentral)｣")
        End If
        '
        Dim 画面招聘先 As Char = DOPL.祕(za, 41)
        Dim 項目招聘先 As Char = DOPL.祕(zb, 36)
        '
        If (RunOptionLocalPiece AndAlso (px < 0) AndAlso (画面招聘先 = "C"c)) OrElse _
            ((px >= 0) AndAlso (項目招聘先 = "C"c)) Then
            ' Qx is overwritten here and is not restored after 謫 returns, unlike the other branch.
            Qx = GetQxFromPx(px)
            Return 謫(4200, Qx, arg)
        ElseIf ((Not RunOptionLocalPiece) AndAlso (px < 0) AndAlso (画面招聘先 = "L"c)) OrElse _
            ((px >= 0) AndAlso (項目招聘先 = "L"c)) Then
            ' Qx, PxDe and PxEDe are saved and then written back after 譯 returns, so the caller
            ' sees them unchanged on a normal return.
            Dim Qx_Sv As Integer = Qx
            Dim PxDe_Sv As Integer = PxDe
            Dim PxEDe_Sv As Integer = PxEDe
            Dim result As Object = 譯(画面招聘先, arg, GetQxFromPx(px))
            Qx = Qx_Sv
            PxDe = PxDe_Sv
            PxEDe = PxEDe_Sv
            Return result
        Else
            ' When no route matches, the result is Nothing with no exception; only the debug
            ' dialog reports it.
            If DebugConfig Then
                豁(myForm, DOPL.舂() & subject _
                    & " invokeCentral が呼び出されましたが､ 呼" _
                    & "び出すべき Central フックメソッドが見つかり" _
                    & "ません。", _
                MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Return Nothing
        End If
        '
    End Function

#End Region

#Region "スコープ = Software, Local  Scrl 型 Pageing 支援 Method Caller"
    '-----------------------------------------------------------------------
    'Method Caller （FTypeScrl 用）
    '-----------------------------------------------------------------------

    Friend Sub PerformScrlCaller(ByVal index As Integer, ByVal flag As Boolean)

        貶(index, flag)

    End Sub

#End Region

#Region "スコープ = Software, Local  EScrl 型 Pageing 支援 Method Caller"
    '-----------------------------------------------------------------------
    'Method Caller （FTypeEScrl 用）
    '-----------------------------------------------------------------------

    Friend Sub PerformEScrlCaller(ByVal index As Integer, ByVal _
        flag As Boolean)

        賈(index, flag)

    End Sub

#End Region

#Region "WorkFrame 全域用例外処理 Method Caller (スコープ = Software, Local 用)"
    '-----------------------------------------------------------------------
    '例外処理 Method の呼び出し (スコープ = Software, Local 用)
    '-----------------------------------------------------------------------

    Friend Sub BaseExceptionHandlerCaller(ByVal ex As System.Exception)

        ni(ex)

    End Sub

#End Region

#Region "自機宛に要求された処理の終了を自機宛に通知 (Callback 支援サービス)"
    '-----------------------------------------------------------------------
    'Tx が Body 範囲内かどうか
    '-----------------------------------------------------------------------
    Friend Overrides Function 跫() As Boolean

        ' The range is half-open. With BodyTx = 10 and EBodyTx = 20, Tx = 10 gives True and Tx =
        ' 20 gives False.
        If (Tx >= BodyTx) AndAlso (Tx < EBodyTx) Then Return True _
            Else Return False

    End Function
    '-----------------------------------------------------------------------
    'Tx が Body 範囲内、または EBody がない場合
    '-----------------------------------------------------------------------
    Friend Overrides Function 跟() As Boolean

        ' The empty Then branch falls through to return True. Outside the range, the result is
        ' True only when EBodyN is 0.
        If ((Tx >= BodyTx) AndAlso (Tx < EBodyTx)) Then
        ElseIf EBodyN <> 0 Then
            Return False
        End If
        Return True

    End Function
    '-----------------------------------------------------------------------
    'Tx が EBody 範囲内かどうか
    '-----------------------------------------------------------------------
    Friend Overrides Function 跣() As Boolean

        ' This is a half-open range from EBodyTx up to but not including TailTx.
        If (Tx >= EBodyTx) AndAlso (Tx < TailTx) Then Return True _
            Else Return False

    End Function
    '-----------------------------------------------------------------------
    'Tx が EBody 範囲内、または Body がない場合
    '-----------------------------------------------------------------------
    Friend Overrides Function 跼() As Boolean

        ' This mirrors 跟: outside the EBody range, the result is True only when BodyN is 0.
        If (Tx >= EBodyTx) AndAlso (Tx < TailTx) Then
        ElseIf Me.BodyN <> 0 Then
            Return False
        End If
        Return True

    End Function

#End Region


    '##  Scrl 型 Pageing / EScrl 型 Pageing 機能に対する追加
    Friend Overrides Sub 跚()
        ' Both overrides forward directly to the matching count-adjustment method.
        AdjustScrlCount()
    End Sub
    Friend Overrides Sub 跖()
        AdjustEScrlCount()
    End Sub

End Class
