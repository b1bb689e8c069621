' Item classes for the fields of a sales slip entry form: customer rank, slip type and its name,
' slip date, customer code and name, remarks, payment day and payment month type. Each check
' method returns 0 when the value passes or a class-specific error code, and the same class's
' Response turns that code into a message through DisplayMessage. Open fills HelpSentence with
' help lines, InitValLC picks a default by form mode, and Slist shows a pick list that is built
' once and reused. Derived methods cast FB.getCommon to the class's own Common interface and read
' a field from the customer master.
Imports SyveTec

Namespace Hanbai.Item
Public Class ランク : Inherits SyveTec.InteractiveItem

    ''' <summary>
    ''' Error code returned by CheckLC and recognised by Response; any other code makes Response
    ''' show nothing.
    ''' </summary>
    Public Const WRONG_RANK As Integer = 10060

    Public Function CheckLC(ByVal ランク As String) As Integer
        ' An empty rank passes, so the field may be left blank.
        If ランク.Length = 0 Then
            Return 0
        End If

        ' Select Case True takes the first Case whose condition is True. Only the first character
        ' is compared, by character code, so "B" passes while "a" or "D" returns WRONG_RANK.
        Select Case True
            Case "A"c <= ランク.Chars(0) And ランク.Chars(0) <= "C"c
                Return 0
            Case Else
                Return WRONG_RANK
        End Select
    End Function

    Public Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            Case WRONG_RANK
                DisplayMessage(FB, "ランクは 'A', 'B', 'C' のいずれかです。")
        End Select

        ' Returns True for every code, including codes it does not recognise.
        Return True
    End Function

    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        ' New String(1) gives an upper bound of 1, so the array holds two lines; adding a line
        ' means raising the bound.
        HelpSentence = New String(1) {"得意先ランクを入力して下さい。", _
            "ランクはアルファベット１文字で、A, B, C のいずれかが入力できます。"}

        Return True
    End Function

    ''' <summary>
    ''' The ランク stored on the customer, or Nothing when the code matches no customer.
    ''' </summary>
    Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 得意先コード As String) As String
        ' The form's common object must implement this class's Common interface, or CType throws
        ' InvalidCastException.
        Dim commonS As Common = CType(FB.getCommon, Common)
        ' Data is read only after FetchQuick reports success; an unknown code returns Nothing
        ' instead.
        If commonS.得意先マスタ.FetchQuick(得意先コード) = False Then
            Return Nothing
        End If
        Return commonS.得意先マスタ.Data.Getランク
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ() As 得意先マスタ
    End Interface

End Class

Public Class 伝票区分 : Inherits SyveTec.InteractiveItem
    Public Const 売上 As Integer = 11
    Public Const 返品 As Integer = 12
    Public Const 値引 As Integer = 13
    Public Const 現金売上 As Integer = 61
    Public Const 現金返品 As Integer = 62
    Public Const 現金値引 As Integer = 63

    Public Const WRONG_DEN_KUBUN As Integer = 50010

    ''' <summary>
    ''' Accepted values are exactly the six slip type constants; 14, for example, returns
    ''' WRONG_DEN_KUBUN.
    ''' </summary>
    Public Function CheckLC(ByVal 伝票区分 As LansaTix.WorkFrame.WrpInteger) As Integer
        ' A missing value counts as valid.
        If 伝票区分 Is Nothing Then
            Return 0
        End If

        Select Case 伝票区分.IntegerV
            Case 売上, 返品, 値引, 現金売上, 現金返品, 現金値引
                Return 0
            Case Else
                Return WRONG_DEN_KUBUN
        End Select
    End Function

    ''' <summary>
    ''' この項目の初期値を設定します。
    ''' </summary>
    Private Shared ReadOnly INIT_VAL As New LansaTix.WorkFrame.WrpInteger(売上)

    ''' <summary>
    ''' この項目の初期値を返します。
    ''' </summary>
    ''' <param name="伝票区分">フレームワーク上の現在の値（自動Load値）</param>
    ''' <remarks>
    ''' フレームワーク上の操作モードによって、新規入力の初期値を返すか、
    ''' 現在の値を返すかを使い分けます。
    ''' </remarks>
    Public Function InitValLC(ByVal 伝票区分 As LansaTix.WorkFrame.WrpInteger, ByVal FB As LansaTix.WorkFrame.FormBase) As LansaTix.WorkFrame.WrpInteger
        ' In append mode every call returns the same shared INIT_VAL object holding 売上 (11); in
        ' other modes the value already loaded is passed back unchanged.
        If FB.Mode = LansaTix.WorkFrame.FormSuper.MODE_Append Then
            Return INIT_VAL
        Else
            Return 伝票区分
        End If
    End Function

    Public Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            Case WRONG_DEN_KUBUN
                DisplayMessage(FB, "取引区分が正しくありません。")
        End Select

        Return True
    End Function

    ' スモールリストオブジェクトへの参照をメンバとする
    Private SlistWindow As SyveTec.FixedSListBox2
    ' 呼び出し用メソッド
    Public Function Slist(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal CT_伝票区分 As System.Windows.Forms.Control _
        ) As LansaTix.WorkFrame.WrpInteger
        ' The window is created once per item instance, and later calls reuse it with its fixed
        ' entries.
        If SlistWindow Is Nothing Then
            SlistWindow = New SyveTec.FixedSListBox2(FB, "取引区分", 4, 6)
            ' The leading number of each entry equals a slip type constant, so changing a constant
            ' means editing this text too.
            SlistWindow.AddItem("11 売上")
            SlistWindow.AddItem("12 返品")
            SlistWindow.AddItem("13 値引")
            SlistWindow.AddItem("61 現金売上")
            SlistWindow.AddItem("62 現金返品")
            SlistWindow.AddItem("63 現金値引")
        End If

        SlistWindow.SetTargetControl(CT_伝票区分)
        SlistWindow.ShowDialog()

        Return SlistWindow.GetSelectedAsInteger(2)
    End Function
    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        HelpSentence = New String(3) {"取引区分を入力して下さい。", "入力中伝票の取引区分を入力します。", _
            "区分がわからない時は、［ 候補 ］ボタンをクリックして一覧を表示してから選択して下さい。", _
            "現在、この項目にはメモとしての意味合いしかありません。"}

        Return True
    End Function

End Class

Public Class 伝票区分名称
    ''' <summary>
    ''' Maps a slip type code to its display name, reusing the constants of 伝票区分 so both classes
    ''' stay in step.
    ''' </summary>
    Public Function DerivedLC(ByVal 伝票区分 As Integer) As String
        Select Case 伝票区分
            Case Global.Hanbai.Item.伝票区分.売上
                Return "売上"
            Case Global.Hanbai.Item.伝票区分.返品
                Return "返品"
            Case Global.Hanbai.Item.伝票区分.値引
                Return "値引"
            Case Global.Hanbai.Item.伝票区分.現金売上
                Return "現金売上"
            Case Global.Hanbai.Item.伝票区分.現金返品
                Return "現金返品"
            Case Global.Hanbai.Item.伝票区分.現金値引
                Return "現金値引"
        End Select
        ' Any code outside the six known values, such as 14, yields an empty string.
        Return String.Empty
    End Function
End Class

Public Class 伝票日付 : Inherits SyveTec.DateItem

    ''' <summary>
    ''' Set once when the instance is created, from local time in yyyy-MM-dd form (for example
    ''' "2002-04-05"). The value does not move forward while the instance lives, and being Friend it
    ''' can be replaced from elsewhere in the assembly.
    ''' </summary>
    Friend InitialDateStr As String = Date.Now.ToString("yyyy-MM-dd")

    Public Function InitValLC(ByVal FB As LansaTix.WorkFrame.FormBase) As String
        If FB.Mode = LansaTix.WorkFrame.FormSuper.MODE_Append Then
            Return InitialDateStr
        Else
            ' In every mode except append, the base item supplies the initial value.
            Return MyBase.InitValLC()
        End If
    End Function

    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        HelpSentence = New String(4) {"伝票日付を入力して下さい。", "入力中伝票の発生日付を入力します。", _
            "初期値としてシステム日付が表示されます。", _
            "西暦 4 桁 - 月 2 桁 - 日 2 桁 のフォーマットで入力して下さい。", _
            "（ 例：2002-04-05 ） "}

        Return True
    End Function

End Class

Public Class 得意先コード : Inherits SyveTec.InteractiveItem
    Public Const TOK_CODE_NOT_FOUND As Integer = 1010

    ''' <summary>
    ''' Overridable, so a derived item can add messages for further codes.
    ''' </summary>
    Public Overridable Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            Case TOK_CODE_NOT_FOUND
                DisplayMessage(FB, "得意先コードが見つかりませんでした。")
        End Select

        Return True
    End Function

    ' スモールリストオブジェクトへの参照をメンバとする
    Private SlistWindow As 得意先コードSlist
    ' 呼び出し用メソッド
    Public Function Slist(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal CT_得意先コード As System.Windows.Forms.Control _
        ) As String
        ' Unlike the fixed lists, a reused window is refreshed with UpdateList on every later
        ' call, so the list shows the current customers.
        If SlistWindow Is Nothing Then
            SlistWindow = New 得意先コードSlist(FB)
        Else
            SlistWindow.UpdateList(FB)
        End If

        SlistWindow.SetTargetControl(CT_得意先コード)
        SlistWindow.ShowDialog()

        ' Returns whatever value the window reports as selected after the dialog closes.
        Return SlistWindow.GetSelectedValue
    End Function
    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        HelpSentence = New String(2) {"得意先コードを入力して下さい。", "入力中伝票の得意先コードを入力します。", _
            "コードがわからない時は、［ 候補 ］ボタンをクリックして一覧を表示してから選択して下さい。"}

        Return True
    End Function

    ''' <summary>
    ''' 0 when the customer exists, TOK_CODE_NOT_FOUND when the code matches no customer.
    ''' </summary>
    Public Function Check(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 得意先コード As String) As Integer
        ' Same cast and lookup as the Derived methods, but a missing customer becomes the error
        ' code 1010 for Response instead of Nothing.
        Dim commonS As Common = CType(FB.getCommon, Common)
        If commonS.得意先マスタ.FetchQuick(得意先コード) = False Then
            Return TOK_CODE_NOT_FOUND
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Each item class declares its own Common interface, and these are distinct types, so the
    ''' form's common object must implement each one it is used with.
    ''' </summary>
    Public Interface Common
        ReadOnly Property 得意先マスタ() As 得意先マスタ
    End Interface

End Class

Public Class 得意先名称 : Inherits SyveTec.InteractiveItem
    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        HelpSentence = New String(2) {"得意先名を入力して下さい。", "得意先名を、漢字（ひらがな・カタカナ等）で入力して下さい。", _
             "入力可能文字数は、いわゆる全角文字で20字です。"}

        Return True
    End Function

    ''' <summary>
    ''' The 得意先名称 stored on the customer, or Nothing when the code matches no customer.
    ''' </summary>
    Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 得意先コード As String) As String
        ' The customer master is fetched again for every call, even when another item has just
        ' fetched the same code.
        Dim commonS As Common = CType(FB.getCommon, Common)
        If commonS.得意先マスタ.FetchQuick(得意先コード) = False Then
            Return Nothing
        End If
        Return commonS.得意先マスタ.Data.Get得意先名称
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ() As 得意先マスタ
    End Interface

End Class

Public Class 摘要 : Inherits SyveTec.InteractiveItem
    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        HelpSentence = New String(1) {"摘要を入力して下さい。", "伝票に記録する摘要事項があれば入力して下さい。"}

        Return True
    End Function

End Class

Public Class 支払日 : Inherits SyveTec.Hinichi

    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        ' The 1 to 30 range and the 99 value appear only in this help text; no check for them is
        ' defined in this class.
        HelpSentence = New String(2) {"支払日を入力して下さい。", "支払日を入力します。1 ～ 30 の日で指定して下さい。", "但し、末日払の場合、99 を入力して下さい。"}

        Return True
    End Function

    ''' <summary>
    ''' The 支払日 stored on the customer, or Nothing when the code matches no customer.
    ''' </summary>
    Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 得意先コード As String) As LansaTix.WorkFrame.WrpInteger
        Dim commonS As Common = CType(FB.getCommon, Common)
        If commonS.得意先マスタ.FetchQuick(得意先コード) = False Then
            Return Nothing
        End If
        ' Returns the stored WrpInteger as it is, so Nothing means no customer, not an empty
        ' value.
        Return commonS.得意先マスタ.Data.Get支払日
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ() As 得意先マスタ
    End Interface

End Class

Public Class 支払月区分 : Inherits SyveTec.InteractiveItem

    Public Const 当月 As Integer = 1
    Public Const 翌月 As Integer = 2
    Public Const 翌々月 As Integer = 3

    Public Const WRONG_HARAI_TSUKI As Integer = 10040

    Public Function CheckLC(ByVal 支払月区分 As LansaTix.WorkFrame.WrpInteger) As Integer
        If 支払月区分 Is Nothing Then
            Return 0
        End If

        ' Only 1, 2 and 3 pass; 0 or 4 returns WRONG_HARAI_TSUKI.
        Select Case 支払月区分.IntegerV
            Case 当月, 翌月, 翌々月
                Return 0
            Case Else
                Return WRONG_HARAI_TSUKI
        End Select
    End Function

    Public Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            Case WRONG_HARAI_TSUKI
                DisplayMessage(FB, "支払月が正しくありません。")
        End Select

        Return True
    End Function

    ' スモールリストオブジェクトへの参照をメンバとする
    Private SlistWindow As SyveTec.FixedSListBox2
    ' 呼び出し用メソッド
    Public Function Slist(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal CT_支払月区分 As System.Windows.Forms.Control _
        ) As LansaTix.WorkFrame.WrpInteger
        If SlistWindow Is Nothing Then
            SlistWindow = New SyveTec.FixedSListBox2(FB, "支払月", 4, 3)
            ' Entry text is built from the constants, for example "1 当月", so the list follows any
            ' change to the values.
            SlistWindow.AddItem(支払月区分.当月.ToString & " 当月")
            SlistWindow.AddItem(支払月区分.翌月.ToString & " 翌月")
            SlistWindow.AddItem(支払月区分.翌々月.ToString & " 翌々月")
        End If

        SlistWindow.SetTargetControl(CT_支払月区分)
        SlistWindow.ShowDialog()

        Return SlistWindow.GetSelectedAsInteger(支払月区分.当月)
    End Function
    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        ' New String(5) holds six lines, including an empty spacer line; the option lines are
        ' built from the same constants as the pick list.
        HelpSentence = New String(5) {"支払月を入力して下さい。", "支払月を次のいずれかで指定して下さい。", "", _
            "    * " & 支払月区分.当月.ToString & " : 当月", _
            "    * " & 支払月区分.翌月.ToString & " : 翌月", _
            "    * " & 支払月区分.翌々月.ToString & " : 翌々月 "}

        Return True
    End Function

    ''' <summary>
    ''' The 支払月区分 stored on the customer, or Nothing when the code matches no customer.
    ''' </summary>
    Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 得意先コード As String) As LansaTix.WorkFrame.WrpInteger
        Dim commonS As Common = CType(FB.getCommon, Common)
        If commonS.得意先マスタ.FetchQuick(得意先コード) = False Then
            Return Nothing
        End If
        Return commonS.得意先マスタ.Data.Get支払月区分
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ() As 得意先マスタ
    End Interface

End Class

End Namespace
