' Field handlers for a sales header's tax-rate code, tax rounding method, rounding digit and
' closing day, plus two classes that turn the rounding codes into display names. A check method
' returns 0 or an item-specific error code, and the matching Response method turns that code into
' a red status message. Pick lists and help pages are built on SyveTec dialogs. Derived methods
' fill a default from the product or customer master, returning Nothing when the key has no row.
' Each class casts the form to FormSuper and uses the returned object through its nested Common
' interface to reach shared master accessors and the connection; the tax-rate master accessor must
' be installed by OpenALcl before Check uses it.
Namespace Hanbai.Item
    Public Class 税率コード
        ''' <summary>
        ''' Returned by Check when no tax-rate master row matches the entered code, and the only
        ''' code Response reacts to.
        ''' </summary>
        Public Const CODE_NOT_FOUND As Integer = 1000

        ''' <summary>
        ''' Codes other than CODE_NOT_FOUND, including 0, show nothing; the result is True in every
        ''' case.
        ''' </summary>
        Public Function Response(ByVal fB As LansaTix.WorkFrame.FormBase,
                                 ByVal Cd_Error As Integer) As Boolean
            Select Case Cd_Error
                Case CODE_NOT_FOUND
                    CType(fB, LansaTix.WorkFrame.DriverSuper).StatusOut(
                                    "税率コードが見つかりませんでした。",
                                    Windows.Media.Brushes.Red)
            End Select
            Return True
        End Function

        ''' <summary>
        ''' Returns the key chosen in the dialog, or Nothing when the dialog is not confirmed or no
        ''' key is selected.
        ''' </summary>
        Public Function SList(fB As LansaTix.WorkFrame.FormBase,
                              iB_税率コード As LansaTix.WorkFrame.ItemBase,
                              Ct_税率コード As Windows.Controls.Control
                              ) As LansaTix.WorkFrame.WrpInteger
            Dim sListSimple As New SyveTec.SList.SimpleSListBox(
                                        fB, "税率コード", 20, 5)
            Dim sListModel As Serializables.SList.SimpleSListModel
            ' The list model is requested through the item with the key "SLIST", the same key that
            ' Central answers by querying the tax-rate master.
            sListModel = CType(iB_税率コード, LansaTix.WorkFrame.ItemLocalOrOp).invokeCentral("SLIST")
            sListSimple.SetItems(sListModel)
            sListSimple.SetTargetControl(Ct_税率コード)
            ' Owning the dialog with the driver's form ties the pop-up to the screen that opened
            ' it.
            sListSimple.Owner = CType(fB, LansaTix.WorkFrame.DriverSuper).myForm
            If sListSimple.ShowDialog() Then
                Dim Item = sListSimple.GetSelectedKey()
                If Item Is Nothing Then Return Nothing
                Return Item
            End If
            Return Nothing
        End Function

        Public Function Help(
                        ByVal fB As LansaTix.WorkFrame.FormBase) As Boolean
            ' HelpDialog is used through shared calls, so Clear runs before any paragraph is added
            ' to drop content left from an earlier help page, and ShowHelp comes only after the
            ' content is complete.
            SyveTec.HelpDialog.SetTitle("項目ヘルプ: 税率コード")
            SyveTec.HelpDialog.Clear()
            SyveTec.HelpDialog.AddHeaderParagraph("税率コード")
            SyveTec.HelpDialog.AddParagraph("消費税率のコードを入力します。")
            SyveTec.HelpDialog.AddParagraph(
                    "[<Bold>候補</Bold>]ボタンをクリックすると税率一覧が表示されます。")
            SyveTec.HelpDialog.ShowHelp(fB)
            Return True
        End Function

        Public Function Prompt(ByVal fB As LansaTix.WorkFrame.FormBase
                               ) As String
            Return "税率コードを入力してください"
        End Function

        ''' <summary>
        ''' Sets the code as the condition on the shared tax-rate accessor and returns 0 when
        ''' FetchQuick finds a row, otherwise CODE_NOT_FOUND. Cmn.税率マスタ must already be assigned by
        ''' OpenALcl, and each call overwrites the accessor's previous condition.
        ''' </summary>
        Public Function Check(ByVal fB As LansaTix.WorkFrame.FormBase,
                              ByVal 税率コード As LansaTix.WorkFrame.WrpInteger
                              ) As Integer
            Dim Cmn As Common = CType(fB, LansaTix.WorkFrame.FormSuper).getCommon()
            Cmn.税率マスタ.SetCondition(Hanbai.Data.税率マスタ.Ci_税率コード,
                                        税率コード)
            If (Cmn.税率マスタ.FetchQuick()) Then
                Return 0
            Else
                Return CODE_NOT_FOUND
            End If
        End Function


        ''' <summary>
        ''' Rm_Object is cast to a String key; only "SLIST" produces a result, and any other key
        ''' returns Nothing.
        ''' </summary>
        Public Function Central(ByVal fB As LansaTix.WorkFrame.FormBase,
                               ByVal Rm_Object As Object) As Object
            Dim key As String = CType(Rm_Object, String)
            Dim Cmn As Common = CType(fB, LansaTix.WorkFrame.FormSuper).getCommon()
            If (key.Equals("SLIST")) Then
                ' Ordering by code makes the pick list appear in ascending code order.
                Dim query As String = "SELECT 税率コード,税率名称 FROM 税率マスタ ORDER BY 税率コード"
                Dim rowSet = Cmn.Connection.ExecuteQuery(query)
                Dim sListModel As New Serializables.SList.SimpleSListModel
                While rowSet.FetchNext()
                    Dim key1 = rowSet.GetInteger(0)
                    Dim name = rowSet.GetString(1)
                    ' Each entry is keyed by the integer wrapper and labelled "code name"; the
                    ' width of 1 never pads, so code 10 named A becomes "10 A".
                    sListModel.AddItem(key1, String.Format("{0,1} {1}", key1.intValue(), name))
                End While
                ' The row set is closed after the loop has read every row and before the model is
                ' returned.
                rowSet.Close()
                Return sListModel
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Builds the tax-rate master accessor on the common connection and stores it in Common,
        ''' where Check and Central's caller expect to find it.
        ''' </summary>
        Public Function OpenALcl(ByVal fB As LansaTix.WorkFrame.FormBase) As Boolean
            Dim Cmn As Common = CType(fB, LansaTix.WorkFrame.FormSuper).getCommon()
            Cmn.税率マスタ = New Hanbai.Data.税率マスタ(Cmn.Connection)
            Return True
        End Function
        ''' <summary>
        ''' ## 商品マスタから税率コードを読み込む。
        ''' </summary>
        Public Function Derived(ByVal fB As LansaTix.WorkFrame.FormBase, ByVal 商品コード As String) As LansaTix.WorkFrame.WrpInteger
            Dim Cmn As Common = CType(fB, LansaTix.WorkFrame.FormSuper).getCommon()
            Dim M = Cmn.商品マスタ
            M.SetCondition(Hanbai.Data.商品マスタ.Ci_商品コード, 商品コード)
            If (Not M.FetchQuick()) Then
                Return Nothing
            Else
                Return M.GetValue(Hanbai.Data.商品マスタ.Ci_税率コード)
            End If
        End Function

        ''' <summary>
        ''' Members the form's common object must supply for this item; 税率マスタ is writable so
        ''' OpenALcl can install the accessor.
        ''' </summary>
        Public Interface Common
            Property 税率マスタ() As Hanbai.Data.税率マスタ
            ReadOnly Property Connection() As SyveTec.Data.RDBConnection
            ReadOnly Property 商品マスタ() As Hanbai.Data.商品マスタ
        End Interface
    End Class

    Public Class 税端数処理区分
        ''' <summary>
        ''' The value 30010 is also used by 税端数桁区分 and 締日, so the number alone does not tell which
        ''' item failed; each class's Response handles it.
        ''' </summary>
        Public Const WRONG_税端数処理区分 As Integer = 30010

        ''' <summary>
        ''' An empty value passes, and 1, 2 and 3 fall through the empty case to return 0; any other
        ''' number, such as 0 or 4, returns WRONG_税端数処理区分.
        ''' </summary>
        Public Function CheckLC(ByVal 税端数処理区分 As LansaTix.WorkFrame.WrpInteger) As Integer
            If 税端数処理区分 Is Nothing Then Return 0
            Select Case 税端数処理区分.intValue
                Case 1, 2, 3
                Case Else
                    Return WRONG_税端数処理区分
            End Select
            Return 0
        End Function

        Public Function Response(ByVal fB As LansaTix.WorkFrame.FormBase, ByVal Cd_Error As Integer) As Boolean
            Select Case Cd_Error
                Case WRONG_税端数処理区分
                    CType(fB, LansaTix.WorkFrame.DriverSuper).StatusOut(
                            "入力された値は正しくありません。",
                            Windows.Media.Brushes.Red)
            End Select
            Return True
        End Function

        ''' <summary>
        ''' Offers the same three fixed codes that CheckLC accepts, without a database query;
        ''' returns the chosen code wrapped, or Nothing when the dialog is not confirmed.
        ''' </summary>
        Public Function SList(fB As LansaTix.WorkFrame.FormBase, Ct_税端数処理区分 As Windows.Controls.Control) As LansaTix.WorkFrame.WrpInteger
            Dim sListSimple As New SyveTec.SList.SimpleSListBox(fB, "税端数処理区分", 12, 4)
            Dim sListModel As New Serializables.SList.SimpleSListModel
            sListModel.AddItem(1, "1 四捨五入")
            sListModel.AddItem(2, "2 切り上げ")
            sListModel.AddItem(3, "3 切り捨て")
            sListSimple.SetItems(sListModel)
            sListSimple.SetTargetControl(Ct_税端数処理区分)
            sListSimple.Owner = CType(fB, LansaTix.WorkFrame.DriverSuper).myForm
            If sListSimple.ShowDialog() Then
                Dim select_item As Integer = sListSimple.GetSelectedKey()
                Return LansaTix.WorkFrame.WrpInteger.valueOf(select_item)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The listed codes mirror SList, CheckLC and 税端数処理区分名称, so a new code has to be added in
        ''' all four places.
        ''' </summary>
        Public Function Help(ByVal fB As LansaTix.WorkFrame.FormBase) As Boolean
            SyveTec.HelpDialog.SetTitle("項目ヘルプ: 税端数処理区分")
            SyveTec.HelpDialog.Clear()
            SyveTec.HelpDialog.AddHeaderParagraph("税端数処理区分")
            SyveTec.HelpDialog.AddParagraph("消費税計算時の端数処理方法を指定します。")

            SyveTec.HelpDialog.StartList()
            SyveTec.HelpDialog.AddListItem("<Bold>1</Bold> 四捨五入")
            SyveTec.HelpDialog.AddListItem("<Bold>2</Bold> 切り上げ")
            SyveTec.HelpDialog.AddListItem("<Bold>3</Bold> 切り捨て")
            SyveTec.HelpDialog.EndList()

            SyveTec.HelpDialog.ShowHelp(fB)
            Return True
        End Function

        Public Function Prompt(ByVal fB As LansaTix.WorkFrame.FormBase) As String
            Return "消費税の端数計算方法を示す区分を入力してください。"
        End Function

        ''' <summary>
        ''' ## 得意先マスタ にて定義された税端数処理区分に関する 情報を読み込む。
        ''' </summary>
        Public Function Derived(ByVal fB As LansaTix.WorkFrame.FormBase, 得意先コード As String) As LansaTix.WorkFrame.WrpInteger
            Dim Cmn As Common = CType(fB, LansaTix.WorkFrame.FormSuper).getCommon()
            Dim T得意先マスタ = Cmn.得意先マスタ
            T得意先マスタ.SetCondition(Hanbai.Data.得意先マスタ.Ci_得意先コード, 得意先コード)
            If (Not T得意先マスタ.FetchQuick()) Then
                Return Nothing
            Else
                Return T得意先マスタ.GetValue(Hanbai.Data.得意先マスタ.Ci_税端数処理区分)
            End If
        End Function

        ''' <summary>
        ''' Only the shared customer master accessor is needed for this item.
        ''' </summary>
        Public Interface Common
            ReadOnly Property 得意先マスタ() As Hanbai.Data.得意先マスタ
        End Interface

    End Class

    Public Class 税端数処理区分名称
        ''' <summary>
        ''' Turns 1, 2 or 3 into the same labels SList shows without the code prefix; an empty or
        ''' out-of-range value gives Nothing, e.g. 4 returns Nothing.
        ''' </summary>
        Friend Function DerivedLC(ByVal 税端数処理区分 As LansaTix.WorkFrame.WrpInteger) As String
            If 税端数処理区分 Is Nothing Then Return Nothing
            Select Case 税端数処理区分.intValue
                Case 1 : Return ("四捨五入")
                Case 2 : Return ("切り上げ")
                Case 3 : Return ("切り捨て")
                Case Else
                    Return Nothing
            End Select
        End Function
    End Class

    Public Class 税端数桁区分
        Public Const WRONG_税端数桁区分 As Integer = 30010

        ''' <summary>
        ''' Same rule as the rounding method: empty or 1 to 3 returns 0, and anything else, such as
        ''' 5, returns WRONG_税端数桁区分.
        ''' </summary>
        Public Function CheckLC(ByVal 税端数桁区分 As LansaTix.WorkFrame.WrpInteger) As Integer
            If 税端数桁区分 Is Nothing Then Return 0
            Select Case 税端数桁区分.intValue
                Case 1, 2, 3
                Case Else
                    Return WRONG_税端数桁区分
            End Select
            Return 0
        End Function

        Public Function Response(ByVal fB As LansaTix.WorkFrame.FormBase,
                                 ByVal Cd_Error As Integer) As Boolean
            Select Case Cd_Error
                Case WRONG_税端数桁区分
                    CType(fB, LansaTix.WorkFrame.DriverSuper).StatusOut(
                            "入力された値は正しくありません。",
                            Windows.Media.Brushes.Red)
            End Select
            Return True
        End Function

        ''' <summary>
        ''' Returns the chosen digit code as a wrapper, or Nothing when the dialog is not confirmed;
        ''' the keys match the values CheckLC accepts.
        ''' </summary>
        Public Function SList(
                fB As LansaTix.WorkFrame.FormBase,
                Ct_税端数桁区分 As Windows.Controls.Control) As LansaTix.WorkFrame.WrpInteger
            Dim sListSimple As New SyveTec.SList.SimpleSListBox(
                                            fB, "税端数桁区分", 12, 4)
            Dim sListModel As New Serializables.SList.SimpleSListModel
            sListModel.AddItem(1, "1 一円未満")
            sListModel.AddItem(2, "2 十円未満")
            sListModel.AddItem(3, "3 百円未満")
            sListSimple.SetItems(sListModel)
            sListSimple.SetTargetControl(Ct_税端数桁区分)
            sListSimple.Owner = CType(fB, LansaTix.WorkFrame.DriverSuper).myForm
            If sListSimple.ShowDialog() Then
                Dim select_item As Integer = sListSimple.GetSelectedKey()
                Return LansaTix.WorkFrame.WrpInteger.valueOf(select_item)
            End If
            Return Nothing
        End Function

        Public Function Help(
                ByVal fB As LansaTix.WorkFrame.FormBase) As Boolean
            SyveTec.HelpDialog.SetTitle("項目ヘルプ: 税端数桁区分")
            SyveTec.HelpDialog.Clear()
            SyveTec.HelpDialog.AddHeaderParagraph("税端数桁区分")
            SyveTec.HelpDialog.AddParagraph("消費税計算時の端数処理を行う桁区分を入力します。")

            SyveTec.HelpDialog.StartList()
            SyveTec.HelpDialog.AddListItem("<Bold>1</Bold> 1円未満")
            SyveTec.HelpDialog.AddListItem("<Bold>2</Bold> 10円未満")
            SyveTec.HelpDialog.AddListItem("<Bold>3</Bold> 100円未満")
            SyveTec.HelpDialog.EndList()

            SyveTec.HelpDialog.ShowHelp(fB)
            Return True
        End Function

        Public Function Prompt(ByVal fB As LansaTix.WorkFrame.FormBase) As String
            Return "消費税計算時の端数処理を行う桁区分を入力してください。"
        End Function

        ''' <summary>
        ''' Takes the rounding digit from the customer master; Nothing when the customer code has no
        ''' row.
        ''' </summary>
        Public Function Derived(ByVal fB As LansaTix.WorkFrame.FormBase, 得意先コード As String) As LansaTix.WorkFrame.WrpInteger
            Dim Cmn As Common = CType(fB, LansaTix.WorkFrame.FormSuper).getCommon()
            Dim T得意先マスタ = Cmn.得意先マスタ
            T得意先マスタ.SetCondition(Hanbai.Data.得意先マスタ.Ci_得意先コード, 得意先コード)
            If (Not T得意先マスタ.FetchQuick()) Then
                Return Nothing
            Else
                Return T得意先マスタ.GetValue(Hanbai.Data.得意先マスタ.Ci_税端数桁区分)
            End If
        End Function

        ''' <summary>
        ''' Same single dependency as 税端数処理区分.Common: the shared customer master accessor.
        ''' </summary>
        Public Interface Common
            ReadOnly Property 得意先マスタ() As Hanbai.Data.得意先マスタ
        End Interface
    End Class

    Public Class 税端数桁区分名称
        ''' <summary>
        ''' Maps 1, 2 or 3 to the digit names used in SList; empty or any other value returns
        ''' Nothing.
        ''' </summary>
        Friend Function DerivedLC(ByVal 税端数桁区分 As LansaTix.WorkFrame.WrpInteger) As String
            If 税端数桁区分 Is Nothing Then Return Nothing
            Select Case 税端数桁区分.intValue
                Case 1 : Return "一円未満"
                Case 2 : Return "十円未満"
                Case 3 : Return "百円未満"
                Case Else
                    Return Nothing
            End Select
        End Function

    End Class

    Public Class 締日
        Public Const WRONG_締日 As Integer = 30010

        Public Function CheckLC(ByVal 締日 As LansaTix.WorkFrame.WrpInteger) As Integer
            If 締日 Is Nothing Then Return 0
            Dim day As Integer = 締日.intValue()
            Return 0
        End Function

        Public Function Help(ByVal fB As LansaTix.WorkFrame.FormBase) As Boolean
            SyveTec.HelpDialog.SetTitle("項目ヘルプ: 締日")
            SyveTec.HelpDialog.Clear()
            SyveTec.HelpDialog.AddHeaderParagraph("締日")
            SyveTec.HelpDialog.AddParagraph("月次請求の締日を入力します。")
            ' The help text states the allowed input: 1 to 30, or 99 for closing at month end.
            SyveTec.HelpDialog.AddParagraph("<Bold>1</Bold>～<Bold>30</Bold> " &
                                               "の数値を入力できます。" &
                                               "月末日締めの場合、<Bold>99</Bold> " &
                                               "を入力します。")
            SyveTec.HelpDialog.ShowHelp(fB)
            Return True
        End Function

        Public Function Prompt(ByVal fB As LansaTix.WorkFrame.FormBase) As String
            Return "締日を入力してください"
        End Function

        ''' <summary>
        ''' Reads the closing day from the customer's master row; an unknown customer code returns
        ''' Nothing.
        ''' </summary>
        Public Function Derived(ByVal fB As LansaTix.WorkFrame.FormBase, 得意先コード As String) As LansaTix.WorkFrame.WrpInteger
            Dim Cmn As Common = CType(fB, LansaTix.WorkFrame.FormSuper).getCommon()
            Dim T得意先マスタ = Cmn.得意先マスタ
            T得意先マスタ.SetCondition(Hanbai.Data.得意先マスタ.Ci_得意先コード, 得意先コード)
            If (Not T得意先マスタ.FetchQuick()) Then
                Return Nothing
            Else
                Return T得意先マスタ.GetValue(Hanbai.Data.得意先マスタ.Ci_締日)
            End If
        End Function

        ''' <summary>
        ''' The closing-day item needs only the shared customer master accessor.
        ''' </summary>
        Public Interface Common
            ReadOnly Property 得意先マスタ() As Hanbai.Data.得意先マスタ
        End Interface
    End Class
End Namespace
