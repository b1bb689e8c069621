' Screen logic for maintaining the customer master table, with the customer code as its key item.
' OpenALcl stores new customer and employee master objects in the form's common area and makes the
' customer master the main table. TransferFromDB and TransferToDB then copy fields between the
' screen items and that same object's Data. Central builds the candidate-list models the screen
' asks for by name. TokMasterMnt_得意先コード handles the key field: format and existence checks, error
' messages, help text and the selection list.
Option Explicit On 
Option Strict On

Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Global.TokMasterMntApp
    ''' <summary>
    ''' Adds no members; it only passes the form to the CommonBase constructor.
    ''' </summary>
    Friend Class TokMasterMntLclCommon
        Inherits CommonBase

        Friend Sub New(ByVal pm_fB As FormBase)
            MyBase.New(pm_fB)
        End Sub

    End Class

    Public Class TokMasterMnt
        Inherits Hanbai.HanbaiDataInputApp

        ''' <summary>
        ''' Opens "TanMasterMnt" through ExecuteFile for the employee code item and always returns
        ''' True, whatever that call does.
        ''' </summary>
        Public Function TokMasterMnt_従業員コード_Master(ByVal FB As FormBase) As Boolean
            ExecuteFile(FB, "TanMasterMnt")
            Return True
        End Function

        ''' <summary>
        ''' The screen's records, which the form's common area holds (TokMasterMntCommon).
        ''' </summary>
        Public Interface Common
            ''' <summary>
            ''' Both properties need setters because OpenALcl assigns them on every open.
            ''' </summary>
            Property 従業員マスタ() As Hanbai.従業員マスタ
            Property 得意先マスタ() As Hanbai.得意先マスタ
        End Interface

        ''' <summary>
        ''' Opens the database and makes fresh master objects on every open; the customer master
        ''' is the main table.
        ''' </summary>
        Public Overrides Function OpenALcl(ByVal fb As FormBase) As Boolean
            MyBase.OpenALcl(fb)
            ' The form's common object must implement this Common interface; otherwise CType
            ' throws InvalidCastException here.
            Dim fbcm As Common = CType(fb.getCommon(), Common)
            fbcm.得意先マスタ = New Hanbai.得意先マスタ(Me)
            fbcm.従業員マスタ = New Hanbai.従業員マスタ(Me)
            ' MainTable and the common area hold the same instance, so the transfer methods, which
            ' read it back from the common area, work on the table the base class drives.
            Me.MainTable = fbcm.得意先マスタ
            Return True
        End Function

        ''' <summary>
        ''' The 16 fields of the record last fetched go to the screen; TransferToDB sends the same
        ''' fields back.
        ''' </summary>
        Protected Overrides Function TransferFromDB(ByVal FB As FormBase) As Integer
            ' Each ii_ constant from TokMasterMntFormBase selects the screen item that receives
            ' the matching getter's value.
            Dim jrm_tok As Hanbai.得意先マスタ = CType(FB.getCommon(), Common).得意先マスタ
            FB.setValue(TokMasterMntFormBase.ii_得意先コード, jrm_tok.Data.Get得意先コード())
            FB.setValue(TokMasterMntFormBase.ii_得意先名称, jrm_tok.Data.Get得意先名称())
            FB.setValue(TokMasterMntFormBase.ii_得意先名称カナ, jrm_tok.Data.Get得意先名称カナ())
            FB.setValue(TokMasterMntFormBase.ii_郵便番号, jrm_tok.Data.Get郵便番号())
            FB.setValue(TokMasterMntFormBase.ii_住所1, jrm_tok.Data.Get住所1())
            FB.setValue(TokMasterMntFormBase.ii_住所2, jrm_tok.Data.Get住所2())
            FB.setValue(TokMasterMntFormBase.ii_電話番号, jrm_tok.Data.Get電話番号())
            FB.setValue(TokMasterMntFormBase.ii_Fax番号, jrm_tok.Data.GetFax番号())
            FB.setValue(TokMasterMntFormBase.ii_従業員コード, jrm_tok.Data.Get従業員コード())
            FB.setValue(TokMasterMntFormBase.ii_ランク, jrm_tok.Data.Getランク())
            FB.setValue(TokMasterMntFormBase.ii_締日, jrm_tok.Data.Get締日())
            FB.setValue(TokMasterMntFormBase.ii_支払月区分, jrm_tok.Data.Get支払月区分())
            FB.setValue(TokMasterMntFormBase.ii_支払日, jrm_tok.Data.Get支払日())
            FB.setValue(TokMasterMntFormBase.ii_税期間区分, jrm_tok.Data.Get税期間区分())
            FB.setValue(TokMasterMntFormBase.ii_税端数桁区分, jrm_tok.Data.Get税端数桁区分())
            FB.setValue(TokMasterMntFormBase.ii_税端数処理区分, jrm_tok.Data.Get税端数処理区分())
            Return BOTTOM
        End Function

        ''' <summary>
        ''' Fields are set in the same order that TransferFromDB reads them. A new field has to be
        ''' added to both methods, or it will show on screen without being saved, or the reverse.
        ''' </summary>
        Protected Overrides Sub TransferToDB(ByVal FB As FormBase)
            Dim jrm_tok As Hanbai.得意先マスタ = CType(FB.getCommon(), Common).得意先マスタ
            jrm_tok.Data.Set得意先コード(FB.getValue(TokMasterMntFormBase.ii_得意先コード))
            jrm_tok.Data.Set得意先名称(FB.getValue(TokMasterMntFormBase.ii_得意先名称))
            jrm_tok.Data.Set得意先名称カナ(FB.getValue(TokMasterMntFormBase.ii_得意先名称カナ))
            jrm_tok.Data.Set郵便番号(FB.getValue(TokMasterMntFormBase.ii_郵便番号))
            jrm_tok.Data.Set住所1(FB.getValue(TokMasterMntFormBase.ii_住所1))
            jrm_tok.Data.Set住所2(FB.getValue(TokMasterMntFormBase.ii_住所2))
            jrm_tok.Data.Set電話番号(FB.getValue(TokMasterMntFormBase.ii_電話番号))
            jrm_tok.Data.SetFax番号(FB.getValue(TokMasterMntFormBase.ii_Fax番号))
            jrm_tok.Data.Set従業員コード(FB.getValue(TokMasterMntFormBase.ii_従業員コード))
            jrm_tok.Data.Setランク(FB.getValue(TokMasterMntFormBase.ii_ランク))
            jrm_tok.Data.Set締日(FB.getValue(TokMasterMntFormBase.ii_締日))
            jrm_tok.Data.Set支払月区分(FB.getValue(TokMasterMntFormBase.ii_支払月区分))
            jrm_tok.Data.Set支払日(FB.getValue(TokMasterMntFormBase.ii_支払日))
            jrm_tok.Data.Set税期間区分(FB.getValue(TokMasterMntFormBase.ii_税期間区分))
            jrm_tok.Data.Set税端数桁区分(FB.getValue(TokMasterMntFormBase.ii_税端数桁区分))
            jrm_tok.Data.Set税端数処理区分(FB.getValue(TokMasterMntFormBase.ii_税端数処理区分))
        End Sub

        ''' <summary>
        ''' The candidate lists the screen asks for by name (得意先コード_SList, 従業員コード_SList);
        ''' anything else gives Nothing.
        ''' </summary>
        Public Function Central(ByVal FB As FormBase, ByVal RM_Object As Object) As Object
            ' A request that is not a String, or any other name, falls through to Nothing.
            ' String.Equals compares ordinally, so the names must match exactly, including case.
            ' Each call builds a new model on the connection from GetConnection().
            If TypeOf RM_Object Is String Then
                If CStr(RM_Object).Equals("得意先コード_SList") Then
                    Return Hanbai.得意先コードSlistModel.CreateModel(GetConnection())
                ElseIf CStr(RM_Object).Equals("従業員コード_SList") Then
                    Return Hanbai.従業員コードSListModel.CreateModel(GetConnection())
                End If
            End If
            Return Nothing
        End Function

    End Class

    Public Class TokMasterMnt_得意先コード
        Inherits MainKeyItem

        ''' <summary>
        ''' Only TOKCODE_FORMAT_ERROR is handled here: it shows the format message and returns True.
        ''' Every other code goes to MainKeyItem.Response, and that result is returned.
        ''' </summary>
        Public Function TokMasterMnt_得意先コード_Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean
            Dim ii As Integer
            ii = Cd_Error
            If ii = TOKCODE_FORMAT_ERROR Then
                Me.DisplayMessage(FB, "得意先コードは英字 1桁 + 数字 7桁で構成して下さい。")
            Else
                Return MyBase.Response(FB, Cd_Error)
            End If
            Return True
        End Function
        ''' <summary>
        ''' CheckTokCodeFormat returns this value and the Response handler matches it, so both must
        ''' keep using this constant.
        ''' </summary>
        Public Const TOKCODE_FORMAT_ERROR As Integer = 10110

        ''' <summary>
        ''' This nested Common needs only read access. The form's common object must implement it as
        ''' well as TokMasterMnt.Common, because the Check method casts to it.
        ''' </summary>
        Public Interface Common
            ReadOnly Property 得意先マスタ() As Hanbai.得意先マスタ
        End Interface

        ''' <summary>
        ''' The key check: in append mode the code must be 1 letter + 7 digits (10110) and new
        ''' (1), in select mode it must exist (2); a failing lookup gives 999. An empty code passes.
        ''' </summary>
        Public Function TokMasterMnt_得意先コード_Check(ByVal FB As FormBase, ByVal 得意先コード As String) As Integer
            Dim jrm_tok As Hanbai.得意先マスタ = CType(FB.getCommon(), Common).得意先マスタ
            ' A blank code returns msEND before any format check or lookup.
            If 得意先コード.Length = 0 Then
                Return msEND
            End If
            Try
                ' The format is checked only in msNEW mode; in any other mode the code goes
                ' straight to the lookup.
                If FB.Mode = msNEW Then
                    Dim chkRet As Integer = CheckTokCodeFormat(得意先コード)
                    If chkRet <> msEND Then
                        Return chkRet
                    End If
                End If
                ' FetchQuick's result goes, with the form, to MainKeyItem's CheckExist, and that
                ' method decides the code returned.
                Return CheckExist(FB, jrm_tok.FetchQuick(得意先コード))
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Return SOME_SQL_EXCEPTION
            End Try
        End Function

        ''' <summary>
        ''' Exactly 8 characters: an ASCII capital, then 7 ASCII digits (S0000001).
        ''' </summary>
        Private Function CheckTokCodeFormat(ByVal 得意先コード As String) As Integer
            ' Worked cases: "S0000001" has length 8, 'S' lies in A–Z and chars 1–7 are digits, so
            ' the result is msEND. "S000001" fails here on length. "s0000001" fails at the first
            ' character, because the Char comparisons use code values and 's' sorts above 'Z'.
            ' Full-width letters and digits fail the same way.
            If 得意先コード.Length <> 8 Then
                Return TOKCODE_FORMAT_ERROR
            End If
            Dim c As Char = 得意先コード.Chars(0)
            If c < "A"c OrElse "Z"c < c Then
                Return TOKCODE_FORMAT_ERROR
            End If
            ' Indices 1 through 7 inclusive cover the seven characters after the letter.
            For i As Integer = 1 To 7
                c = 得意先コード.Chars(i)
                If c < "0"c OrElse "9"c < c Then
                    Return TOKCODE_FORMAT_ERROR
                End If
            Next
            Return msEND
        End Function

        Public Function TokMasterMnt_得意先コード_Slist(ByVal FB As FormBase, ByVal 得意先コード As String, ByVal ct_得意先コード As Control) As String
            Dim sl As AbstractSListBox2
            sl = MyBase.SlistObject(FB, ct_得意先コード)
            ' Asks for 8, the same length that CheckTokCodeFormat requires of a new code.
            Return sl.GetSelectedAsString(8)
        End Function
        Public Function TokMasterMnt_得意先コード_Open(ByVal FB As FormBase) As Boolean
            ' There are two help sets, one for append mode and one for select mode. The append set
            ' states the letter + 7 digits rule, so it should change together with
            ' CheckTokCodeFormat.
            Me.AppendingHelpMessage = New String() { _
                    "得意先コードを入力して下さい。", _
                    "現在追加モードです。", _
                    "新しい得意先コードを入力して下さい。", _
                    "既に存在するデータと重複するコードを入力するとエラーになります。", _
                    "コードは英字 1 桁 + 数字 7 桁の組み合わせにしてください。（例： S0000001 ）"}
            Me.SelectingHelpMessage = New String() { _
                "得意先コードを入力して下さい。", _
                "現在選択モードです。", _
                "得意先コードを入力すると、該当するコードのデータを表示し、内容を編集することができるようになります。"}
            Return True
        End Function
        Public Function TokMasterMnt_得意先コード_Help(ByVal FB As FormBase) As Boolean
            Return MyBase.Help(FB)
        End Function
        Public Function TokMasterMnt_得意先コード_Prompt(ByVal fb As FormBase) As String
            Return MyBase.Prompt(fb)
        End Function

        ''' <summary>
        ''' Returns a new customer-code list window on every call, for MainKeyItem's list handling.
        ''' </summary>
        Protected Overrides Function GetSlistWindow(ByVal FB As FormBase) As AbstractSListBox2
            Return New Hanbai.得意先コードSlist(FB)
        End Function

    End Class

End Namespace
