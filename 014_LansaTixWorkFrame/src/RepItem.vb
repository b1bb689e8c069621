Option Strict Off
Option Explicit On
''' <summary> repテンプレート名
''' </summary>
Public NotInheritable Class RepItem
    Inherits RepItemLocalOrOp

    ' 帳票名
    ''' <summary> 帳票名
    ''' </summary>
    Public RepItemName As String          ' 帳票名

    ''' <summary> ローカルプリンタ
    ''' </summary>
    Friend m_UseLocalPrint As Integer

    ''' <summary>  A4縦
    ''' </summary>
    Friend m_PaperSmall As Short               ' A4縦
    ''' <summary> qppaperの選択番号
    ''' </summary>
    Friend m_PaperSize As Short                'qppaperの選択番号
    ''' <summary> 正副区分
    ''' </summary>
    Friend m_SyouHuku As String                ' 正副区分

    ''' <summary> 選択された帳票の場所
    ''' </summary>
    Friend m_TemplatePlace() As String    ' 選択された帳票の場所

    ''' <summary> ローカル　プリンター利用設定
    ''' </summary>
    Friend m_FDUseLocalPrint As Integer ' ローカル　プリンター利用設定

    ''' <summary>
    ''' Starts as False, like every field here until assigned; nothing in this class sets it.
    ''' </summary>
    Friend m_Selected As Boolean

    ''' <summary> 用紙選択モード
    ''' </summary>
    Friend Const g_FDPrintMode As Integer = 1000
    ''' <summary> A4*88
    ''' </summary>
    Friend Const PAPER_SELECT_A4YOKO_SYOU As Short = 88
    ''' <summary> A4*70
    ''' </summary>
    Friend Const PAPER_SELECT_A4_SYOU As Short = 70
    ''' <summary> A4 白*73
    ''' </summary>
    Friend Const PAPER_SELECT_A4WHITE_SYOU As Short = 73
    ''' <summary>  A4黄 副*78
    ''' </summary>
    Friend Const PAPER_SELECT_A4YELLOW_HUKU As Short = 78
    ''' <summary>
    ''' Kept apart from m_PaperSize and the PAPER_SELECT constants; holds 0 until assigned.
    ''' </summary>
    Friend m_PaperKind As Short
    ''' <summary> レター 正*76
    ''' </summary>
    Friend Const PAPER_SELECT_LETTER As Short = 76
    ''' <summary> A5 *85
    ''' </summary>
    Friend Const PAPER_SELECT_A5_UVCONTROLDATA As Short = 85
    ''' <summary> Eシンキング長形３号*45
    ''' </summary>
    Friend Const PAPER_SELECT_NGF As Short = 45
    ''' <summary> Wプロセッサー
    ''' </summary>
    Friend m_Wprocessor As Short

    ''' <summary> 決定された名前とカウントを取得
    ''' </summary>
    ''' <returns>帳票テンプレート名称設定年号抜きの名前</returns>
    ''' <remarks></remarks>
    Friend Function GetRepItemName_Good() As String
        ' 成功時
        Dim Template As String
        ' Era removal is left to ComLib.GetNameWithoutEra, so the display name follows its rules.
        Template = ComLib.GetNameWithoutEra(RepItemName)

        ' Assigning to the function name sets the return value; execution then runs on to End
        ' Function.
        GetRepItemName_Good = Template


    End Function

End Class
