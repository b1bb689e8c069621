' Defines the base for screens that show one detail control per screen, built on FormLocalOrOp.
' The check-setting routines and the invokeCentral and invokeLocal entry points each run a hook
' method between an enter and a leave hook-level call that share one numeric id. Any exception
' from the hook goes to processMethodException with that id, and a default result takes its place.
' Selector characters are read from ba and bb through DOPL.CharAt, and "L" runs the hook. Before a
' hook runs, Qx, PxDe and PxEDe are set from the requested position, and most results come back
' through seriz_r as serialized-then-deserialized copies.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap

''' <summary>
''' １スクリーンに１つの明細コントロールが表示される形態の業等画面 (スーパークラス)
''' </summary>
Public MustInherit Class FormOnePiece : Inherits FormLocalOrOp

    ''------------------------------------------------- 初期化ルーチン

    ''' <summary>
    ''' 初期化ルーチン
    ''' </summary>
    Protected Sub New(ByVal pm_baseFB As FormBase, ByVal pm_myForm As System.Windows.Forms.Form, ByVal pm_components As System.ComponentModel.IContainer, ByVal pm_myPanel_BodySC As System.Windows.Forms.Control, ByVal pm_myPanel_KeepSC As System.Windows.Forms.Control, ByVal pm_mySB_BodySC As System.Windows.Forms.VScrollBar, ByVal pm_mySB_KeepSC As System.Windows.Forms.VScrollBar)
        '
        MyBase.New(pm_baseFB, pm_myForm, pm_components, pm_myPanel_BodySC, pm_myPanel_KeepSC, pm_mySB_BodySC, pm_mySB_KeepSC)
        '
    End Sub

    ''------------------------------------------------- 内部処理

    '' InternalCheckSetting
    Friend Overrides Sub InternalCheckSetting()
        ' Each block runs its hook only when the selector character is "L". A hook that throws is
        ' reported and WorkBool is forced to True, so a failing hook counts as a passed check
        ' rather than stopping the caller.
        Dim __WK_Pref As Char

        ' 「Local | Superior」 フックメソッドの選択を調べます。
        __WK_Pref = DOPL.CharAt(ba, 38)
        If __WK_Pref = "L"c Then
            Try
                enterHookLevel(139)
                WorkBool = internalCheckSetting_Local()
            Catch __pme_SubEx As Exception   ' プログラマ例外捕捉
                processMethodException(139, __pme_SubEx)
                WorkBool = True
            End Try
            leaveHookLevel(139)
        Else
            ' If position 38 of ba is not "L", the local hook is skipped and WorkBool defaults to
            ' True.
            WorkBool = True
        End If

        ' ValidityCheck, ItemCheck フックメソッドの選択を調べます。
        __WK_Pref = DOPL.CharAt(bb, 33)
        ' This check runs whatever the first one did, and when selected it overwrites WorkBool, so
        ' only the later result survives when both hooks run.
        If __WK_Pref = "L"c Then
            Try
                enterHookLevelEx(34)
                WorkBool = internalCheckSettingEx()
            Catch __pme_SubEx As Exception   ' プログラマ例外捕捉
                processMethodException(34, __pme_SubEx)
                WorkBool = True
            End Try
            leaveHookLevel(34)
        End If

    End Sub

    '' InternalCheckSetting2
    Friend Overrides Sub InternalCheckSetting2()
        ' Unlike InternalCheckSetting, hook 35 here runs unconditionally. Only hook 140 depends on
        ' position 39 of ba, and if both run, WorkBool holds the result of hook 140.
        Dim __WK_Pref As Char

        ' 「ValidityCheck | Inferior」 フックメソッドを実施します。
        Try
            enterHookLevelEx(35)
            WorkBool = internalCheckSetting2Ex()
        Catch __pme_SubEx As Exception   ' プログラマ例外捕捉
            processMethodException(35, __pme_SubEx)
            WorkBool = True
        End Try
        leaveHookLevelEx(35)

        ' 「ItemCheck | Inferior」 フックメソッドの選択を調べます。
        __WK_Pref = DOPL.CharAt(ba, 39)
        If __WK_Pref = "L"c Then
            Try
                enterHookLevel(140)
                WorkBool = internalCheckSetting2_Local()
            Catch __pme_SubEx As Exception   ' プログラマ例外捕捉
                processMethodException(140, __pme_SubEx)
                WorkBool = True
            End Try
            leaveHookLevelEx(140)
        Else
            ' 「Integrit | Inferior」 フックメソッドが選択されているなら、
            ' 整合性チェックを以下では実施しません。
        End If

    End Sub

    ''------------------------------------------------- フックインタフェイスルーチン

    '' invokeCentral
    Friend Overrides Function invokeCentral(ByVal pm_MV As Char, ByVal pm_Object As Object, ByVal pm_strPos As Integer) As Object

        ' Qx is derived before any branching so Central_Inferior and its default debug message can
        ' read ItemRef(Qx). PxDe and PxEDe are recomputed from BodyV, EBodyV and De alongside it,
        ' and unlike in invokeLocalAt these values are not restored afterwards.
        Qx = toItemPos(pm_strPos)
        PxDe = BodyV * De
        PxEDe = EBodyV * De

        ' A negative position selects the screen-level hook, which runs only when pm_MV is "L" and
        ' otherwise throws. A position of zero or more always runs the item-level hook.
        If pm_strPos < 0 Then
            ' 項目指定無しならば、「Central ｜ Superior」

            ' 「Central | Superior」 フックメソッドの選択を調べます。
            If pm_MV = "L"c Then

                ' 選択された設定に応じた処理を実施します。
                Try
                    enterHookLevel(142)
                    ' While this flag is True, invokeLocalAt rejects any nested call. Both the
                    ' normal and the exception path clear it.
                    loopFlagCentral = True
                    invokeCentral = Central_Superior(pm_Object)
                    loopFlagCentral = False
                    ' Soap (Binary) シリアライズ可能なインスタンスのみ、オープンな戻り値にできる。
                    invokeCentral = seriz_r(invokeCentral)
                Catch __pme_SubEx As Exception   ' プログラマ例外捕捉
                    ' seriz_r runs inside the Try, so a result that cannot be serialized is
                    ' handled like a hook exception and the call returns Nothing.
                    processMethodException(142, __pme_SubEx)
                    invokeCentral = Nothing : loopFlagCentral = False
                End Try
                leaveHookLevel(142)

            Else
                ' 「Central | Superior」で「No」が選択されているということは、
                ' その項目コントロールに関する処理は実施されることはない、
                ' すなわち invokeCentral の呼び出しに意味はないので、実行を中止します。
                Throw New WorkFrameException("｢存在しない画面フックメソッド Central の呼び出し (invokeCentral)｣")

            End If
        Else
            ' 項目指定ならば、「Central ｜ Inferior」

            ' 実施が必要なので選択設定による実施の分岐は設けていません。

            ' 選択された設定に応じた処理を実施します。
            Try
                enterHookLevelEx(37)
                loopFlagCentral = True
                invokeCentral = Central_Inferior(pm_Object)
                loopFlagCentral = False
                ' Soap (Binary) シリアライズ可能なインスタンスのみ、オープンな戻り値にできる。
                invokeCentral = seriz_r(invokeCentral)
            Catch __pme_SubEx As Exception   ' プログラマ例外捕捉
                processMethodException(37, __pme_SubEx)
                invokeCentral = Nothing : loopFlagCentral = False
            End Try
            leaveHookLevel(37)

        End If

        Return invokeCentral

    End Function

    '' callLocalHook
    ''
    '' invokeLocalAt から呼ばれ、Local フックメソッドを実行する。
    ''
    Friend Function callLocalHook(ByVal pm_Object As Object, ByVal pm_strPos As Integer) As Object

        ' The screen-level branch reads its selector from position 42 of ba, while item-level hook
        ' 38 runs without a selector check. Results are returned as the hook produced them, and
        ' invokeLocalAt applies seriz_r afterwards.
        If pm_strPos < 0 Then
            ' 項目指定無しならば、「Local ｜ Superior」

            ' 「Local | Superior」 フックメソッドの選択を調べます。
            If DOPL.CharAt(ba, 42) = "L"c Then

                ' 選択された設定に応じた処理を実施します。
                Try
                    enterHookLevel(143)
                    ' Setting loopFlagLocal makes a nested invokeLocal from inside the hook fail
                    ' in invokeLocalAt. It is cleared on both exit paths.
                    loopFlagLocal = True
                    callLocalHook = Local_Superior(pm_Object)
                    loopFlagLocal = False
                Catch __pme_SubEx As Exception   ' プログラマ例外捕捉
                    processMethodException(143, __pme_SubEx)
                    callLocalHook = Nothing : loopFlagLocal = False
                End Try
                leaveHookLevel(143)

            Else
                '--- 存在しないフックメソッドに対する明示的な呼び出しの処理

                ' 実行を中止します。
                Throw New WorkFrameException("｢存在しない画面フックメソッド Local の呼び出し (invokeLocal)｣")

            End If
        Else
            ' 項目指定ならば、「Local ｜ Inferior」 による項目フックメソッド

            ' 選択された設定に応じた処理を実施します。
            Try
                enterHookLevelEx(38)
                loopFlagLocal = True
                callLocalHook = Local_Inferior(pm_Object)
                loopFlagLocal = False
            Catch __pme_SubEx As Exception   ' プログラマ例外捕捉
                processMethodException(38, __pme_SubEx)
                callLocalHook = Nothing : loopFlagLocal = False
            End Try
            leaveHookLevel(38)

        End If

        Return callLocalHook

    End Function

    ''' <summary>
    ''' 性能向上指定に基づく付加的な処理を実施する invokeLocal のサブルーチン
    ''' </summary>
    Protected Overridable Function internalInvokeLocal(ByVal pm_Flag As Boolean) As Boolean
        ' The default does nothing and returns False, and overriding classes supply any real work.
        internalInvokeLocal = False
    End Function

    ''' <summary>
    ''' 画面対応の Central フックメソッド (既定では見つからないものとして扱う)
    ''' </summary>
    Protected Overridable Function Central_Superior(ByVal pm_Object As Object) As Object
        ' This default runs when no override exists: it beeps, shows a debug message when
        ' DebugConfig is set, then throws. invokeCentral catches the throw under id 142 and
        ' returns Nothing.
        Beep()
        If DebugConfig Then
            showDebugMessage(myForm, "■ デバッグ支援情報: 画面対応の invokeCentral の呼び出しに対応する Central フックメソッドが見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
        End If
        Throw New WorkFrameException("｢Central フックメソッドが見つかりません (invokeCentral)｣")
    End Function

    ''' <summary>
    ''' 項目対応の Central フックメソッド (既定では見つからないものとして扱う)
    ''' </summary>
    Protected Friend Overridable Function Central_Inferior(ByVal pm_Object As Object) As Object
        ' The debug message names the item through ItemRef(Qx), which relies on invokeCentral
        ' having set Qx just before. The throw is caught in invokeCentral under id 37, which then
        ' returns Nothing.
        Beep()
        If DebugConfig Then
            showDebugMessage(myForm, "■ デバッグ支援情報: 項目 '" & ItemRef(Qx).AppliName & "' に関する invokeCentral の呼び出しに対応する Central フックメソッドが見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
        End If
        Throw New WorkFrameException("｢Central フックメソッドが見つかりません (invokeCentral)｣")
    End Function

    '' invokeLocal
    Public Function invokeLocal(ByVal pm_Object As Object) As Object
        ' checkInvokable and the navigation-hook restriction apply only to this public entry, not
        ' to direct invokeLocalAt calls. Passing -1 makes invokeLocalAt and callLocalHook take the
        ' screen-level branch.
        checkInvokable("invokeLocal")
        If minimizeTransfer AndAlso inNavigationHook Then
            Throw New WorkFrameException("｢転送回数最少化の指定がされているので､ フックメソッド Current, Nexth, Prev, First, Last の中では使用できません (invokeLocal)｣")
        End If
        Return invokeLocalAt(pm_Object, -1)
    End Function

    '' invokeLocalAt
    Friend Overrides Function invokeLocalAt(ByVal pm_Object As Object, ByVal pm_strPos As Integer) As Object
        Dim __WK_Qx As Integer
        Dim __WK_DeBodyV As Integer
        Dim __WK_DeEBodyV As Integer
        Dim __WK_Object As Object
        Dim __WK_Info As String

        ' invokeCentral, invokeLocal によるメソッド呼び出しの形態が誤っている場合、
        ' イレギュラーではあるが、現在のアクティブな業務プロセスに
        ' 関する「対象項目」または「業務(対象)画面」を表すメンバの
        ' プロパティ値を書き換える可能性があります。
        ' ここでそれを退避し、FBのコントロールが呼び出したメソッドの実行を終えた後に復元します
        ' (なおここではエラー無しで通過できる呼び出し形態に限り退避･復元の対象とする)。
        If pm_strPos < 0 Then
            ' The label is built first so each rejection message below names the screen or item.
            ' For an item, ItemRef(toItemPos(pm_strPos)) is evaluated before any check runs.
            __WK_Info = "画面対応 (" & MainForm & ") の"
        Else
            __WK_Info = "項目対応 (" & ItemRef(toItemPos(pm_strPos)).AppliName & ") の"
        End If

        ' すでに閉じられているのであればエラー
        If closeCompleted OrElse inClose Then

            If DebugConfig Then
                showDebugMessage(myForm, "■ デバッグ支援情報: " & __WK_Info & " invokeLocal が呼び出されましたが､ すでに Close フックメソッドの処理が完了しているので受け付けることができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
            End If
            Throw New WorkFrameException("｢すでに終了処理を実施中なので使用できません (invokeLocal)｣")

        End If

        ' 他の画面配下の項目対応の invokeLocal 呼び出しであれば、エラー
        If baseFB.CurrentFormBaseId <> FormBaseId Then

            If DebugConfig Then
                showDebugMessage(myForm, "■ デバッグ支援情報: " & __WK_Info & " invokeLocal が呼び出されましたが､ 他の画面のものなので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
            End If
            Throw New WorkFrameException("｢他の画面または他の画面の項目なので使用できません (invokeLocal)｣")

        End If

        '--- フックメソッド中で invokeLocal が呼び出された場合
        ' フックメソッド Central のコードの中なら、常にエラーとなる
        If loopFlagCentral Then

            If DebugConfig Then
                showDebugMessage(myForm, "■ デバッグ支援情報: " & __WK_Info & " invokeLocal が呼び出されましたが､ フックメソッド Central の中なので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
            End If
            Throw New WorkFrameException("｢フックメソッド Central の中なので使用できません (invokeLocal)｣")

        End If

        ' フックメソッド Local の中で呼ばれた invokeLocal
        If loopFlagLocal Then

            If DebugConfig Then
                showDebugMessage(myForm, "■ デバッグ支援情報: " & __WK_Info & " invokeLocal が呼び出されましたが､ フックメソッド Local の中なので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
            End If
            Throw New WorkFrameException("｢フックメソッド Local の中なので使用できません (invokeLocal)｣")

        End If

        ' I/R 処理中 (初期値派生処理中または Recalc モード) であれば、エラー
        If Not inIRCheck Then
            ' When inIRCheck is True, Recalc mode and initial-value derivation are tolerated and
            ' the call proceeds.
            If RecalcMode OrElse DerivedByInitVal Then
                Throw New WorkFrameException("｢I/R 処理中 (初期値派生処理中または Recalc モード) なので使用できません (invokeLocal)｣")
            End If
        End If

        ' 位置および位置依存の各フィールドの退避
        __WK_Qx = Qx
        ' The current position fields are saved here so the target's position can be set for the
        ' hook and then replaced by the originals once callLocalHook returns.
        __WK_DeBodyV = PxDe
        __WK_DeEBodyV = PxEDe

        ' 位置および派生の各フィールドの設定
        Qx = toItemPos(pm_strPos)
        PxDe = BodyV * De
        PxEDe = EBodyV * De

        __WK_Object = callLocalHook(pm_Object, pm_strPos)

        ' These restores run only after a normal return from callLocalHook, so the caller sees its
        ' own Qx, PxDe and PxEDe again.
        Qx = __WK_Qx
        PxDe = __WK_DeBodyV
        PxEDe = __WK_DeEBodyV

        ' Soap (Binary) シリアライズ可能なインスタンスのみ、オープンな戻り値にできる。
        Return seriz_r(__WK_Object)

    End Function

    ''' <summary>
    ''' オープンな戻り値を生成する
    ''' </summary>
    ''' <param name="pm_SourceObject">元オブジェクト</param>
    Private Function seriz_r(ByVal pm_SourceObject As Object) As Object
        ' Returns a deep copy by serializing into memory and deserializing back, with useSOAPshelz
        ' choosing SoapFormatter or BinaryFormatter for both steps. The caller therefore gets an
        ' object graph separate from the hook's own objects. Nothing is returned as Nothing, and a
        ' Byte() comes back as the same array without copying.
        Dim __WK_Ms As System.IO.MemoryStream
        '
        If pm_SourceObject Is Nothing Then
            seriz_r = Nothing
        ElseIf TypeOf pm_SourceObject Is Byte() Then
            ' Byte() はそのまま戻り値とする
            seriz_r = DirectCast(pm_SourceObject, Byte())

        Else

            ' 1024 is only the starting capacity, and the stream grows as far as the serialized
            ' data needs.
            Dim __WK_Ms1 As New System.IO.MemoryStream(1024)

            If useSOAPshelz Then
                ' Soap シリアライズモードのとき、
                ' 対象オブジェクトは Serializable でなくてはならない

                Dim __WK_Sf As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter

                ' Serialize throws if anything in the object graph is not serializable. Here that
                ' exception is not caught and reaches the caller of seriz_r.
                __WK_Sf.Serialize(__WK_Ms1, pm_SourceObject, Nothing)

            Else
                ' Binary シリアライズモードのとき、
                ' 対象オブジェクトは Serializable でなくてはならない

                Dim __WK_Sf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                __WK_Sf.Serialize(__WK_Ms1, pm_SourceObject, Nothing)
            End If


            ' ToArray still returns the written bytes after Close, so the data is copied into a
            ' fresh stream positioned at zero for reading.
            __WK_Ms1.Close()

            __WK_Ms = New System.IO.MemoryStream(__WK_Ms1.ToArray)

            ' The flag is checked again so the reading formatter always matches the one that wrote
            ' the bytes.
            If useSOAPshelz Then
                ' Soap シリアライズモードとして復元する

                Dim __WK_Sf0 As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter

                seriz_r = __WK_Sf0.Deserialize(__WK_Ms, Nothing)

            Else
                ' Binary シリアライズモードとして復元する

                Dim __WK_Sf1 As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                seriz_r = __WK_Sf1.Deserialize(__WK_Ms, Nothing)
            End If


        End If

    End Function

End Class
