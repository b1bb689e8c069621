' Uriage drives a sales-slip entry form. It binds the slip header table and the detail-row table
' to the form, copies values both ways between those tables and the form's header, rows and
' footer, and supplies the derived values the form shows. OpenALcl must run first, because it
' creates the connection and the table objects that the other methods reach through FB.getCommon.
' The tax methods share CalcTax, and 税期間区分 decides whether tax is shown per row, computed once on
' the summed amount, or taken from the summed row taxes.
Imports SyveTec
Imports Hanbai
Imports LansaTix.WorkFrame

Public Class Uriage
	Inherits Hanbai.HanbaiDataInputApp

	Public Const NEBIKI_MUST_MINUS As Integer = 2050

	''' <summary>
	''' This is the read-write view of the shared objects. OpenALcl fills every property, and the
	''' methods below cast FB.getCommon to this interface, so each property is Nothing until
	''' OpenALcl has run.
	''' </summary>
	Public Interface Common
		Property 売上伝票() As 売上伝票
		Property 売上明細() As 売上明細
		Property 得意先マスタ() As 得意先マスタ
		Property 商品マスタ() As 商品マスタ
		Property 税率マスタ() As 税率マスタ
		Property Connection() As RDBConnection
	End Interface


	''' <summary>
	''' Gives the payment due date as yyyy-MM-dd text. A slip whose day is past 締日 is paid one month
	''' later than 支払月区分 says: a slip on day 25 with 締日 20 and 支払月区分 1 moves two months ahead, while
	''' one on day 20 moves one month.
	''' </summary>
	Public Function 支払予定日_DerivedLC(ByVal 伝票日付 As String, ByVal 締日 As Integer, _
			ByVal 支払月区分 As Integer, ByVal 支払日 As Integer) As String
		' The text "-  -" counts as no date and gets a masked placeholder back, so Date.Parse is
		' not reached; any other text that does not parse makes Date.Parse throw.
		If 伝票日付 Is Nothing OrElse 伝票日付.Equals("-  -") Then
			Return "    -  -  "
		End If
		Dim orgday As Integer
		Dim resdate As Date

		Dim deliveryday As Date = Date.Parse(伝票日付)
		orgday = deliveryday.Day
		If orgday > 締日 Then
			' AddMonths keeps the day where the target month has it and otherwise falls to that
			' month's last day; the next step then sets the day anyway.
			resdate = deliveryday.AddMonths(支払月区分 + 1)
		Else
			resdate = deliveryday.AddMonths(支払月区分)
		End If
		' The date moves to day 支払日 of that month; a 支払日 larger than the month's length gives its
		' last day.
		resdate = resdate.AddDays(Math.Min(支払日, Date.DaysInMonth(resdate.Year, resdate.Month)) - resdate.Day)
		Return resdate.ToString("yyyy-MM-dd")
	End Function

	Public Function 消費税額_DerivedLC( _
		ByVal 税期間区分 As Integer, _
		ByVal 税端数桁区分 As Integer, _
		ByVal 税端数処理区分 As Integer, _
		ByVal 税率 As WrpDecimal, _
		ByVal 売上金額 As WrpDecimal _
	) As WrpDecimal
		' Per-row tax appears only when 税期間区分 is 3; with any other value the row tax stays empty
		' and 合計消費税額_DerivedLC supplies the total.
		If Not 税期間区分 = 3 Then	'指定されていない場合は
			Return Nothing	'消費税額は表示しない
		End If
		If 売上金額 Is Nothing Then	'売上金額が入力されていない場合は
			Return Nothing	'消費税額は表示しない
		End If
		Dim 消費税額 As WrpDecimal
		消費税額 = CalcTax(税期間区分, 税端数桁区分, 税端数処理区分, 税率, 売上金額)
		Return 消費税額	'消費税額を返す
	End Function

	Public Function 合計売上金額_DerivedLC(ByVal SU_売上金額 As WrpDecimal) As WrpDecimal
		Return SU_売上金額
	End Function

	''' <summary>
	''' Total tax by 税期間区分: 1 shows none, 2 computes tax once on the summed amount SU_売上金額, and any
	''' other value, 3 included, returns the summed row tax SU_消費税額 as given.
	''' </summary>
	Public Function 合計消費税額_DerivedLC( _
		ByVal 税期間区分 As Integer, _
		ByVal 売上金額 As WrpDecimal, _
		ByVal 税端数桁区分 As Integer, _
		ByVal 税端数処理区分 As Integer, _
		ByVal 税率 As WrpDecimal, _
		ByVal SU_売上金額 As WrpDecimal, _
		ByVal SU_消費税額 As WrpDecimal _
	) As WrpDecimal
		If 税期間区分 = 1 Then
			Return Nothing
		End If
		If 税期間区分 = 2 Then
			If SU_売上金額 Is Nothing Then
				Return Nothing
			End If
			Dim 合計消費税額 As WrpDecimal
			合計消費税額 = CalcTax(税期間区分, 税端数桁区分, 税端数処理区分, 税率, SU_売上金額)
			Return 合計消費税額
		End If
		Return SU_消費税額
	End Function

	''' <summary>
	''' Shared divisor that makes 税率 act as a percentage in CalcTax.
	''' </summary>
	Private Shared DECIMAL_100 As New WrpDecimal("100")


	''' <summary>
	''' Returns Nothing when the amount or the rate is missing; otherwise returns 金額 × 税率 ÷ 100,
	''' rounded with the mode picked from 税端数処理区分.
	''' </summary>
	Private Shared Function CalcTax( _
		ByVal 税期間区分 As Integer, _
		ByVal 税端数桁区分 As Integer, _
		ByVal 税端数処理区分 As Integer, _
		ByVal 税率 As WrpDecimal, _
		ByVal 金額 As WrpDecimal _
	) As WrpDecimal
		If 金額 Is Nothing OrElse 税率 Is Nothing Then
			Return Nothing
		End If
		' 税端数処理区分 values 3, 1 and 2 select modes 0, 1 and 4 of WrpDecimal.divide; any other value
		' keeps mode 1, the same result as 1.
		Dim roundMode As Integer = 1
		Select Case 税端数処理区分
			Case 3
				roundMode = 0
			Case 1
				roundMode = 1
			Case 2
				roundMode = 4
		End Select
		' The product is shifted left 税端数桁区分 − 1 decimal places before the rounded division and
		' shifted back afterwards. With 1 there is no shift: amount 1234 at rate 8 gives 9872 ÷
		' 100 = 98.72 before rounding.
		Dim 消費税額 As WrpDecimal = 金額.multiply(税率).movePointLeft(税端数桁区分 - 1).divide(DECIMAL_100, roundMode).movePointRight(税端数桁区分 - 1)
		Return 消費税額
	End Function

	'売上数量の入力可否判定
	'===========================================================================
	'  Value Set :  商品マスタ数量入力可否区分 ⇒ 売上数量コントロール
	'               商品マスタ数量入力可否区分 ⇒ 売上単価コントロール
	'               商品マスタ数量入力可否区分 ⇒ 売上金額コントロール
	'===========================================================================
	Public Function Uriage_数量入力可否区分_Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 商品コード As String, ByVal De_Index As Integer) As Integer
		Dim Common As Common = FB.getCommon

		'商品マスタを再読込する
		If Not Common.商品マスタ.FetchQuick(商品コード) Then
			' An unknown product returns 2, a not-1 value, and leaves the three controls' modes
			' and values as they were.
			Return 2
		End If

		Dim 数量入力可否区分 As Integer = Common.商品マスタ.Data.Get数量入力可否区分.IntegerV

		'変数定義
		Dim coSuryou As ItemBase
		Dim coTanka As ItemBase
		Dim coKingaku As ItemBase

		'各コントロール取得
		coSuryou = FB.getItemBase(UriageFormBase.ii_売上数量, De_Index)
		coTanka = FB.getItemBase(UriageFormBase.ii_売上単価, De_Index)
		coKingaku = FB.getItemBase(UriageFormBase.ii_売上金額, De_Index)

		If 数量入力可否区分 = 1 Then
			'数量入力可否区分が1（入力あり）の時
			coSuryou.InOutModeItem("3003")
			coTanka.InOutModeItem("3003")
			coKingaku.InOutModeItem("0000")
		Else
			'数量入力可否区分が1以外（入力不可）の時
			coSuryou.InOutModeItem("0000")
			coTanka.InOutModeItem("0000")
			coKingaku.InOutModeItem("3003")

			' Clearing quantity and price makes 売上金額.DerivedLC keep the amount as typed, instead
			' of recomputing it from the old row values.
			FB.setValue(UriageFormBase.ii_売上数量, De_Index, CType(Nothing, WrpDecimal))
			FB.setValue(UriageFormBase.ii_売上単価, De_Index, CType(Nothing, WrpDecimal))
		End If

		Return 数量入力可否区分
	End Function

	''' <summary>
	''' Copies the slip header and detail rows that the two tables last fetched onto the form, as
	''' 売上伝票番号.Check fetches them in mode 2. It returns the number of detail rows filled, which is 0
	''' for a slip with no details.
	''' </summary>
	Protected Overrides Function TransferFromDB(ByVal FB As LansaTix.WorkFrame.FormBase) As Integer
		Dim Common As Common = FB.getCommon
		Dim busshouhin As 売上伝票 = Common.売上伝票
		Dim StudentsArray As 売上明細 = Common.売上明細

		'Main Lineの各値をセット
		FB.setValue(UriageFormBase.ii_売上伝票番号, busshouhin.Data.Get売上伝票番号)
		FB.setValue(UriageFormBase.ii_伝票区分, busshouhin.Data.Get取引区分)
		' The date goes onto the form as yyyy-MM-dd text, the same text form that TransferToDB
		' hands back to WrpDate.
		FB.setValue(UriageFormBase.ii_伝票日付, busshouhin.Data.Get伝票日付.ToString("yyyy-MM-dd"))
		FB.setValue(UriageFormBase.ii_得意先コード, busshouhin.Data.Get得意先コード)
		'初期化
		'ループ
		'Body Lineの各値をセット
		Dim i As Integer = 0
		' 行番号 is left to its initial value (行番号.InitValLC, the row's place): a stored number
		' would stay with its row when a row is inserted, deleted or restored above it.
		While i < StudentsArray.GetSize
			FB.setValue(UriageFormBase.ii_商品コード, i, StudentsArray.Data.Get商品コード(i))
			FB.setValue(UriageFormBase.ii_売上数量, i, StudentsArray.Data.Get売上数量(i))
			FB.setValue(UriageFormBase.ii_売上単価, i, StudentsArray.Data.Get売上単価(i))
			FB.setValue(UriageFormBase.ii_売上金額, i, StudentsArray.Data.Get売上金額(i))
			i = i + 1
		End While
		'Bottom Lineの各値をセット
		FB.setValue(UriageFormBase.ii_摘要, busshouhin.Data.Get摘要)

		Return i
		'繰り返し入力制御項目の実効数を返す
		'行番号の場合は行数
	End Function

	''' <summary>
	''' Writes the form back into the two table objects. The detail table is cleared first so that
	''' rows from an earlier slip, or rows since deleted on the form, are not kept. Then rows 0 to
	''' LastDe − 1 are copied, none when LastDe is 0.
	''' </summary>
	Protected Overrides Sub TransferToDB(ByVal FB As LansaTix.WorkFrame.FormBase)
		Dim Common As Common = FB.getCommon
		Dim busshouhin As 売上伝票 = Common.売上伝票
		Dim StudentsArray As 売上明細 = Common.売上明細

		StudentsArray.Clear()
		'データの初期化
		'Main Lineの各値をセット
		busshouhin.Data.Set売上伝票番号(FB.getValue(UriageFormBase.ii_売上伝票番号))
		busshouhin.Data.Set取引区分(FB.getValue(UriageFormBase.ii_伝票区分))
		busshouhin.Data.Set伝票日付(New WrpDate(FB.getValue(UriageFormBase.ii_伝票日付)))
		busshouhin.Data.Set得意先コード(FB.getValue(UriageFormBase.ii_得意先コード))
		'ループ
		'Body Lineの各値をセット
		Dim i As Integer
		For i = 0 To FB.LastDe - 1
			StudentsArray.Data.Set売上伝票番号(FB.getValue(UriageFormBase.ii_売上伝票番号))
			StudentsArray.Data.Set行番号(FB.getValue(UriageFormBase.ii_行番号, i), i)
			StudentsArray.Data.Set商品コード(FB.getValue(UriageFormBase.ii_商品コード, i), i)
			StudentsArray.Data.Set売上数量(FB.getValue(UriageFormBase.ii_売上数量, i), i)
			StudentsArray.Data.Set売上単価(FB.getValue(UriageFormBase.ii_売上単価, i), i)
			StudentsArray.Data.Set売上金額(FB.getValue(UriageFormBase.ii_売上金額, i), i)
		Next
		'Bottom Lineの各値をセット
		busshouhin.Data.Set摘要(FB.getValue(UriageFormBase.ii_摘要))
	End Sub

	''' <summary>
	''' The base open runs first. Then the connection and the five table objects are created, each
	''' given Me, and the header and detail tables are registered as MainTable and BodyTable.
	''' </summary>
	Public Overrides Function OpenALcl(ByVal fb As LansaTix.WorkFrame.FormBase) As Boolean
		MyBase.OpenALcl(fb)
		Dim Common As Common = fb.getCommon
		Dim conn As RDBConnection = Me.GetConnection
		Common.Connection = conn
		Common.商品マスタ = New 商品マスタ(Me)
		Common.得意先マスタ = New 得意先マスタ(Me)
		Common.税率マスタ = New 税率マスタ(Me)
		Common.売上伝票 = New 売上伝票(Me)
		Common.売上明細 = New 売上明細(Me)
		Me.MainTable = Common.売上伝票
		Me.BodyTable = Common.売上明細
		Return True
	End Function

	''' <summary>
	''' Shows the message of a slip-number check code (売上伝票番号), which no item's Response shows;
	''' other codes show nothing.
	''' </summary>
	Public Function ErrorMsg(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal ErrorCode As Integer) As Boolean
		Dim msg As String = Nothing
		Select Case ErrorCode
			Case 売上伝票番号.DENNUMBER_ALREADY_EXISTS
				msg = "この伝票番号の伝票は既に存在します。"
			Case 売上伝票番号.DENNUMBER_NOT_FOUND
				msg = "この伝票番号の伝票は見つかりませんでした。"
			Case 売上伝票番号.WRONG_DENNUMBER
				msg = "伝票番号を入力して下さい。"
			Case 売上伝票番号.FAILED_TO_GEN_DENNUMBER
				msg = "伝票番号を採番できませんでした。"
		End Select
		If msg IsNot Nothing Then
			FB.StatusOut(msg, Color.Red, True)
		End If
		Return True
	End Function

	' Master maintenance of the customer (得意先コード) and the product (商品コード).
	Public Function 得意先コード_Master(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
		ExecuteFile(FB, "TokMasterMnt")
		Return True
	End Function

	Public Function 商品コード_Master(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
		ExecuteFile(FB, "ShoMasterMnt")
		Return True
	End Function

	'*****************************************************************************
	'*
	'*	Name	:	Central
	'*
	'*****************************************************************************
	Public Function Central(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal RM_Object As Object) As Object
		' A string request names a selection list and gets a new model built on GetConnection;
		' Nothing, any other string and any other object type return Nothing.
		If RM_Object Is Nothing Then
			Return Nothing
		ElseIf TypeOf RM_Object Is String Then
			Dim msg As String = CType(RM_Object, String)
			If msg.Equals("売上伝票番号_SList") Then
				Return Hanbai.売上伝票番号SlistModel.CreateModel(GetConnection)
			ElseIf msg.Equals("得意先コード_SList") Then
				Return Hanbai.得意先コードSlistModel.CreateModel(GetConnection)
			ElseIf msg.Equals("商品コード_SList") Then
				Return Hanbai.商品コードSlistModel.CreateModel(GetConnection)
			End If
		End If
		Return Nothing
	End Function

End Class
