' Defines the numeric and character codes shared across the work frame, plus a few static helpers
' that interpret them. GetControlKind classifies a control by the first three positions of its
' name, and GetNameBody returns the name from the fourth position, so the two split one name at
' the same point. Hook numbers fall in three separate ranges: controls 1–44, forms 101–148 and
' routines 201–218. The IsControlHook, IsFormHook and IsRoutineHook tests bound those ranges, and
' GetStandardHookName uses them to pick one of three name tables, indexed by the offset from that
' range's minimum. CommonBase is an empty abstract base class that has only a public constructor.
Option Strict On

Imports LansaTix.Controls8

''' <summary>WorkFrameコンポーネントライブラリ(中核モジュール)</summary>
Class ComLib

    ''' <summary>
    ''' Each Code_ constant's value equals its numeric suffix. Code_47 to Code_49 are declared
    ''' between Code_25 and Code_26, so source order does not follow value order, and Code_50 is
    ''' last.
    ''' </summary>
    Friend Const Code_01 As Integer = 1
    Friend Const Code_02 As Integer = 2
    Friend Const Code_03 As Integer = 3
    Friend Const Code_04 As Integer = 4
    Friend Const Code_05 As Integer = 5
    Friend Const Code_06 As Integer = 6
    Friend Const Code_07 As Integer = 7
    Friend Const Code_08 As Integer = 8
    Friend Const Code_09 As Integer = 9
    Friend Const Code_10 As Integer = 10
    Friend Const Code_11 As Integer = 11
    Friend Const Code_12 As Integer = 12
    Friend Const Code_13 As Integer = 13
    Friend Const Code_14 As Integer = 14
    Friend Const Code_15 As Integer = 15
    Friend Const Code_16 As Integer = 16
    Friend Const Code_17 As Integer = 17
    Friend Const Code_18 As Integer = 18
    Friend Const Code_19 As Integer = 19
    Friend Const Code_20 As Integer = 20
    Friend Const Code_21 As Integer = 21
    Friend Const Code_22 As Integer = 22
    Friend Const Code_23 As Integer = 23
    Friend Const Code_24 As Integer = 24
    Friend Const Code_25 As Integer = 25
    Friend Const Code_47 As Integer = 47
    Friend Const Code_48 As Integer = 48
    Friend Const Code_49 As Integer = 49
    Friend Const Code_26 As Integer = 26
    Friend Const Code_27 As Integer = 27
    Friend Const Code_28 As Integer = 28
    Friend Const Code_29 As Integer = 29
    Friend Const Code_30 As Integer = 30
    Friend Const Code_31 As Integer = 31
    Friend Const Code_32 As Integer = 32
    Friend Const Code_33 As Integer = 33
    Friend Const Code_34 As Integer = 34
    Friend Const Code_35 As Integer = 35
    Friend Const Code_36 As Integer = 36
    Friend Const Code_37 As Integer = 37
    Friend Const Code_38 As Integer = 38
    Friend Const Code_39 As Integer = 39
    Friend Const Code_40 As Integer = 40
    Friend Const Code_41 As Integer = 41
    Friend Const Code_42 As Integer = 42
    Friend Const Code_43 As Integer = 43
    Friend Const Code_44 As Integer = 44
    Friend Const Code_45 As Integer = 45
    Friend Const Code_46 As Integer = 46
    Friend Const Code_50 As Integer = 50

    ''' <summary>
    ''' Each Flag_ value is a distinct power of two, from 2^0 up to 2^16, so several can be combined
    ''' with Or into one Integer and tested one at a time with And.
    ''' </summary>
    Friend Const Flag_1 As Integer = 1
    Friend Const Flag_2 As Integer = 2
    Friend Const Flag_4 As Integer = 4
    Friend Const Flag_8 As Integer = 8
    Friend Const Flag_16 As Integer = 16
    Friend Const Flag_32 As Integer = 32
    Friend Const Flag_64 As Integer = 64
    Friend Const Flag_128 As Integer = 128
    Friend Const Flag_256 As Integer = 256
    Friend Const Flag_512 As Integer = 512
    Friend Const Flag_1024 As Integer = 1024
    Friend Const Flag_2048 As Integer = 2048
    Friend Const Flag_4096 As Integer = 4096
    Friend Const Flag_8192 As Integer = 8192
    Friend Const Flag_16384 As Integer = 16384
    Friend Const Flag_32768 As Integer = 32768
    Friend Const Flag_65536 As Integer = 65536
    ''' <summary>
    ''' Value_None is -1, which lies outside the non-negative range of every Flag_ combination and
    ''' every Code_ value.
    ''' </summary>
    Friend Const Value_None As Integer = -1

    ''' <summary>可変長データ型：不明</summary>
    Friend Const VLV_Data_DiMei As Char = "0"C
    ''' <summary>可変長データ型：Ｔｅｘｔ</summary>
    Friend Const VLV_Data_Text As Char = "1"C
    ''' <summary>可変長データ型：Ｄａｔａ</summary>
    Friend Const VLV_Data_Data As Char = "2"C
    ''' <summary>可変長データ型：オブジェクト</summary>
    Friend Const VLV_Data_Sync As Char = "3"C
    ''' <summary>可変長データ型：ＨＴＭＬヘッダ</summary>
    Friend Const VLV_Data_HTMLHead As Char = "K"C
    ''' <summary>可変長データ型：ＨＴＭＬ記述部</summary>
    Friend Const VLV_Data_HTML As Char = "M"C
    ''' <summary>可変長データ型：ＨＴＭＬフッタ</summary>
    Friend Const VLV_Data_HTMLFoot As Char = "N"C
    ''' <summary>可変長データ型：区切り</summary>
    Friend Const VLV_Data_Kugiri As Char = "W"C
    ''' <summary>可変長データ型：ＰＰＰ識別外部文字列１行</summary>
    Friend Const VLV_Data_EXSIT1 As Char = "V"C
    ''' <summary>可変長データ型：文書データ定義</summary>
    Friend Const VLV_Data_SenMode As Char = "-"C
    ''' <summary>可変長データ型：定義ファイル名</summary>
    Friend Const VLV_Data_SETI As Char = "S"C
    ''' <summary>可変長データ型：印刷データ</summary>
    Friend Const VLV_Data_PRNTP As Char = "L"C
    ''' <summary>可変長データ型：識別データ</summary>
    Friend Const VLV_Data_ShikiP As Char = "U"C
    ''' <summary>可変長データ型：エラーメッセージ</summary>
    Friend Const VLV_Data_A01MSGP As Char = "A"C
    ''' <summary>可変長データ型：処理結果メッセージ</summary>
    Friend Const VLV_Data_MSGP As Char = "Z"C
    ''' <summary>可変長データ型：コマンドカウント</summary>
    Friend Const VLV_Data_CMDCnt As Char = "T"C
    ''' <summary>可変長データ型：コマンド定義</summary>
    Friend Const VLV_Data_CMDP As Char = "C"C
    ''' <summary>ＷＦメッセージ：情報</summary>
    Friend Const WFMSG_Joho As Short = 48
    ''' <summary>ＷＦメッセージ：警告</summary>
    Friend Const WFMSG_Keikoku As Short = 49
    ''' <summary>ＷＦメッセージ：エラー</summary>
    Friend Const WFMSG_Eror As Short = 50
    ''' <summary>ＷＦメッセージ：システムエラー</summary>
    Friend Const WFMSG_S_Eror As Short = 51
    ''' <summary>ＷＦメッセージ：処理中断指示</summary>
    Friend Const WFMSG_B_Tini As Short = 75
    ''' <summary>ＷＦメッセージ：処理中断回答</summary>
    Friend Const WFMSG_B_Tint As Short = 77
    ''' <summary>ＷＦメッセージ：ＡｐｐＳｅｒｖ</summary>
    Friend Const WFMSG_AppServ As Short = 78
    ''' <summary>ＷＦメッセージ：発生ファイル情報</summary>
    Friend Const WFMSG_HasseiInfo As Short = 87
    ''' <summary>ＷＦメッセージ：ダウンロードマイリストファイル</summary>
    Friend Const WFMSG_DownLoadFile As Short = 86
    ''' <summary>ＷＦメッセージ：ＡＳＣＩＩ非標準文字</summary>
    Friend Const WFMSG_ASCIIdame As Short = 45
    ''' <summary>ＷＦメッセージ：画面キャプチャ</summary>
    Friend Const WFMSG_GamenCap As Short = 67

    ''' <summary>
    ''' ShortCode_ values are Short, not Integer, and their suffixes skip numbers, so only the
    ''' listed values exist. ShortCode_0 comes after ShortCode_31 in the source.
    ''' </summary>
    Friend Const ShortCode_1 As Short = 1
    Friend Const ShortCode_3 As Short = 3
    Friend Const ShortCode_5 As Short = 5
    Friend Const ShortCode_6 As Short = 6
    Friend Const ShortCode_7 As Short = 7
    Friend Const ShortCode_10 As Short = 10
    Friend Const ShortCode_12 As Short = 12
    Friend Const ShortCode_14 As Short = 14
    Friend Const ShortCode_21 As Short = 21
    Friend Const ShortCode_31 As Short = 31
    Friend Const ShortCode_0 As Short = 0
    ''' <summary>
    ''' These single-character marks are Char constants, so they can be compared directly against
    ''' one character of a string without a conversion under Option Strict.
    ''' </summary>
    Friend Const Mark_X As Char = "X"C
    Friend Const Mark_F As Char = "F"C
    Friend Const Mark_I As Char = "I"C
    Friend Const Mark_N As Char = "N"C

    ''' <summary>
    ''' The Level_ series skips 8 and stops at 10, so no constant exists for level 8.
    ''' </summary>
    Friend Const Level_0 As Integer = 0
    Friend Const Level_1 As Integer = 1
    Friend Const Level_2 As Integer = 2
    Friend Const Level_3 As Integer = 3
    Friend Const Level_4 As Integer = 4
    Friend Const Level_5 As Integer = 5
    Friend Const Level_6 As Integer = 6
    Friend Const Level_7 As Integer = 7
    Friend Const Level_9 As Integer = 9
    Friend Const Level_10 As Integer = 10

    ''' <summary>
    ''' The Option_ constants cover the contiguous values 0 to 3.
    ''' </summary>
    Friend Const Option_0 As Integer = 0
    Friend Const Option_1 As Integer = 1
    Friend Const Option_2 As Integer = 2
    Friend Const Option_3 As Integer = 3

    ''' <summary>
    ''' Step_ constants are Short and run contiguously from 0 to 8.
    ''' </summary>
    Friend Const Step_0 As Short = 0
    Friend Const Step_1 As Short = 1
    Friend Const Step_2 As Short = 2
    Friend Const Step_3 As Short = 3
    Friend Const Step_4 As Short = 4
    Friend Const Step_5 As Short = 5
    Friend Const Step_6 As Short = 6
    Friend Const Step_7 As Short = 7
    Friend Const Step_8 As Short = 8

    ''' <summary>
    ''' Size_4 is an Integer constant with the value 4.
    ''' </summary>
    Friend Const Size_4 As Integer = 4

    ''' <summary>コントロール種別：HD_</summary>
    Friend Const CtlKind_HD As Integer = 1
    ''' <summary>コントロール種別：HV_</summary>
    Friend Const CtlKind_HV As Integer = 2
    ''' <summary>コントロール種別：BD_</summary>
    Friend Const CtlKind_BD As Integer = 3
    ''' <summary>コントロール種別：BV_</summary>
    Friend Const CtlKind_BV As Integer = 4
    ''' <summary>コントロール種別：ED_</summary>
    Friend Const CtlKind_ED As Integer = 5
    ''' <summary>コントロール種別：EV_</summary>
    Friend Const CtlKind_EV As Integer = 6
    ''' <summary>コントロール種別：TL_</summary>
    Friend Const CtlKind_TL As Integer = 7
    ''' <summary>コントロール種別：TV_</summary>
    Friend Const CtlKind_TV As Integer = 8
    ''' <summary>コントロール種別：FR_</summary>
    Friend Const CtlKind_FR As Integer = 9
    ''' <summary>コントロール種別：CM_</summary>
    Friend Const CtlKind_CM As Integer = 10
    ''' <summary>コントロール種別：MN_</summary>
    Friend Const CtlKind_MN As Integer = 11
    ''' <summary>コントロール種別：CS_</summary>
    Friend Const CtlKind_CS As Integer = 12
    ''' <summary>コントロール種別：FM_</summary>
    Friend Const CtlKind_FM As Integer = 13
    ''' <summary>コントロール種別：IM_</summary>
    Friend Const CtlKind_IM As Integer = 14
    ''' <summary>コントロール種別：LB_</summary>
    Friend Const CtlKind_LB As Integer = 15
    ''' <summary>コントロール種別：SM_</summary>
    Friend Const CtlKind_SM As Integer = 16
    ''' <summary>コントロール種別：SS_</summary>
    Friend Const CtlKind_SS As Integer = 17
    ''' <summary>コントロール種別：TM_</summary>
    Friend Const CtlKind_TM As Integer = 18
    ''' <summary>コントロール種別：TX_</summary>
    Friend Const CtlKind_TX As Integer = 19
    ''' <summary>コントロール種別：VS_</summary>
    Friend Const CtlKind_VS As Integer = 20
    ''' <summary>コントロール種別：EX_／前_</summary>
    Friend Const CtlKind_EX As Integer = 21
    ''' <summary>コントロール種別：SU_／計_</summary>
    Friend Const CtlKind_SU As Integer = 22
    ''' <summary>コントロール種別：CX_／識_</summary>
    Friend Const CtlKind_CX As Integer = 23
    ''' <summary>コントロール種別：CT_／項_</summary>
    Friend Const CtlKind_CT As Integer = 24
    ''' <summary>コントロール種別：IB_／CP_／詳_</summary>
    Friend Const CtlKind_IB As Integer = 25
    ''' <summary>コントロール種別：DI_</summary>
    Friend Const CtlKind_DI As Integer = 26
    ''' <summary>コントロール種別：AE_</summary>
    Friend Const CtlKind_AE As Integer = 27
    ''' <summary>コントロール種別：NS_</summary>
    Friend Const CtlKind_NS As Integer = 28
    ''' <summary>コントロール種別：AI_</summary>
    Friend Const CtlKind_AI As Integer = 29
    ''' <summary>コントロール種別：PB_</summary>
    Friend Const CtlKind_PB As Integer = 1000
    ''' <summary>コントロール種別：その他の接頭辞</summary>
    Friend Const CtlKind_Other As Integer = 0
    ''' <summary>コントロール種別：接頭辞なし</summary>
    Friend Const CtlKind_None As Integer = -1
    ''' <summary>コントロール種別：DE_</summary>
    Friend Const CtlKind_DE As Integer = -2
    ''' <summary>コントロール種別：CD_</summary>
    Friend Const CtlKind_CD As Integer = -3
    ''' <summary>コントロール種別：JI_</summary>
    Friend Const CtlKind_JI As Integer = -4
    ''' <summary>コントロール種別：XX_</summary>
    Friend Const CtlKind_XX As Integer = -5
    ''' <summary>コントロール種別：YY_</summary>
    Friend Const CtlKind_YY As Integer = -6
    ''' <summary>コントロール種別：ZZ_</summary>
    Friend Const CtlKind_ZZ As Integer = -7
    ''' <summary>コントロール種別：PM_</summary>
    Friend Const CtlKind_PM As Integer = -8

    ''' <summary>
    ''' These constants pair upper and lower case letters for K, B, C and R, so a check against both
    ''' members of a pair accepts either case. H and P have only an upper-case constant.
    ''' </summary>
    Friend Const UpperK As Char = "K"C
    Friend Const LowerK As Char = "k"C
    Friend Const UpperB As Char = "B"C
    Friend Const UpperH As Char = "H"C
    Friend Const UpperP As Char = "P"C
    Friend Const LowerB As Char = "b"C
    Friend Const UpperC As Char = "C"C
    Friend Const LowerC As Char = "c"C
    Friend Const UpperR As Char = "R"C
    Friend Const LowerR As Char = "r"C

    ''' <summary>
    ''' The State_ values are not contiguous: 3, 7 and 8 have no constant.
    ''' </summary>
    Friend Const State_0 As Integer = 0
    Friend Const State_1 As Integer = 1
    Friend Const State_2 As Integer = 2
    Friend Const State_4 As Integer = 4
    Friend Const State_5 As Integer = 5
    Friend Const State_6 As Integer = 6
    Friend Const State_9 As Integer = 9
    Friend Const State_10 As Integer = 10

    ''' <summary>
    ''' Bit_100 is bit 8 (256).
    ''' </summary>
    Friend Const Bit_100 As Integer = &H100
    ''' <summary>
    ''' Mask_Not300 is the Integer 64767. An And with it clears bits 8 and 9 (&amp;H300) and also
    ''' every bit above bit 15. For example, &amp;H1345 And &amp;HFCFF gives &amp;H1045.
    ''' </summary>
    Friend Const Mask_Not300 As Integer = &HFCFF
    ''' <summary>
    ''' Bit_200 is bit 9 (512). Together with Bit_100 it makes up the &amp;H300 pair that
    ''' Mask_Not300 clears.
    ''' </summary>
    Friend Const Bit_200 As Integer = &H200
    ''' <summary>
    ''' Mask_Not200 is the Integer 65023. An And with it clears only bit 9 within the low 16 bits
    ''' and also drops any bit above bit 15. For example, &amp;H0345 And &amp;HFDFF gives
    ''' &amp;H0145.
    ''' </summary>
    Friend Const Mask_Not200 As Integer = &HFDFF
    ''' <summary>
    ''' Count_3 and Count_4 are plain Integer counts with the values 3 and 4.
    ''' </summary>
    Friend Const Count_3 As Integer = 3
    Friend Const Count_4 As Integer = 4

    ''' <summary>コントロールフック番号：下限</summary>
    Friend Const CtlHook_Min As Integer = 1
    ''' <summary>
    ''' CtlHook_Open equals CtlHook_Min, so it maps to index 0 of ControlHookNames.
    ''' </summary>
    Friend Const CtlHook_Open As Integer = 1
    Friend Const CtlHook_InitVal As Integer = 2
    Friend Const CtlHook_Skip As Integer = 3
    Friend Const CtlHook_Prompt As Integer = 4
    Friend Const CtlHook_Help As Integer = 5
    Friend Const CtlHook_SList As Integer = 6
    Friend Const CtlHook_RelInf As Integer = 7
    Friend Const CtlHook_Master As Integer = 8
    Friend Const CtlHook_Check As Integer = 9
    ''' <summary>
    ''' Check2 is a separate hook number, but GetStandardHookName returns "Check" for it. The same
    ''' happens for CheckC2, CheckLC2 and CheckCLC2, which return the name of their partner hook.
    ''' </summary>
    Friend Const CtlHook_Check2 As Integer = 10
    Friend Const CtlHook_Term As Integer = 11
    Friend Const CtlHook_Close As Integer = 12
    Friend Const CtlHook_BeginPrg As Integer = 13
    Friend Const CtlHook_Init As Integer = 14
    Friend Const CtlHook_NextCtrl As Integer = 15
    Friend Const CtlHook_Unprompt As Integer = 16
    Friend Const CtlHook_GetEvent As Integer = 17
    Friend Const CtlHook_CheckC As Integer = 18
    Friend Const CtlHook_CheckC2 As Integer = 19
    Friend Const CtlHook_DblClick As Integer = 20
    Friend Const CtlHook_KeyPreview As Integer = 21
    Friend Const CtlHook_Furigana As Integer = 22
    Friend Const CtlHook_CheckR As Integer = 23
    Friend Const CtlHook_Derived As Integer = 24
    Friend Const CtlHook_DerivedC As Integer = 25
    Friend Const CtlHook_DerivedLC As Integer = 26
    Friend Const CtlHook_DerivedCLC As Integer = 27
    Friend Const CtlHook_CheckLC As Integer = 28
    Friend Const CtlHook_CheckLC2 As Integer = 29
    Friend Const CtlHook_CheckCLC As Integer = 30
    Friend Const CtlHook_CheckCLC2 As Integer = 31
    Friend Const CtlHook_CheckRLC As Integer = 32
    Friend Const CtlHook_BeginPrgALcl As Integer = 33
    Friend Const CtlHook_OpenALcl As Integer = 34
    Friend Const CtlHook_CloseBLcl As Integer = 35
    ''' <summary>
    ''' Number 36 has no constant, yet ControlHookNames keeps an entry at that slot
    ''' ("DeletedCreateObject"). That entry keeps Central at index 36 and every later name aligned
    ''' with its number.
    ''' </summary>
    Friend Const CtlHook_Central As Integer = 37
    Friend Const CtlHook_Local As Integer = 38
    Friend Const CtlHook_Response As Integer = 39
    Friend Const CtlHook_InitValLC As Integer = 40
    Friend Const CtlHook_DerivedR As Integer = 41
    Friend Const CtlHook_DerivedRLC As Integer = 42
    Friend Const CtlHook_SetDerived As Integer = 43
    ''' <summary>
    ''' CtlHook_StartDrag is the last control hook and equals CtlHook_Max. Adding a control hook
    ''' needs a new name at the end of ControlHookNames and a raised Max, or the new number falls
    ''' outside IsControlHook.
    ''' </summary>
    Friend Const CtlHook_StartDrag As Integer = 44
    ''' <summary>コントロールフック番号：上限</summary>
    Friend Const CtlHook_Max As Integer = 44

    ''' <summary>フォームフック番号：下限</summary>
    Friend Const FrmHook_Min As Integer = 101
    ''' <summary>
    ''' Form hooks start at 101, so a form hook's name index is its number minus 101. For example,
    ''' FrmHook_Open (101) maps to "Open" at index 0.
    ''' </summary>
    Friend Const FrmHook_Open As Integer = 101
    Friend Const FrmHook_ErrorMsg As Integer = 102
    Friend Const FrmHook_Select As Integer = 103
    Friend Const FrmHook_Indicate As Integer = 104
    Friend Const FrmHook_Update As Integer = 105
    Friend Const FrmHook_AppendChk As Integer = 106
    Friend Const FrmHook_Append As Integer = 107
    Friend Const FrmHook_Derived As Integer = 108
    Friend Const FrmHook_GetEvent As Integer = 109
    Friend Const FrmHook_Close As Integer = 110
    Friend Const FrmHook_RelCheck As Integer = 111
    Friend Const FrmHook_Delete As Integer = 112
    Friend Const FrmHook_BeginPrg As Integer = 113
    Friend Const FrmHook_Init As Integer = 114
    Friend Const FrmHook_Term As Integer = 115
    Friend Const FrmHook_First As Integer = 116
    Friend Const FrmHook_Last As Integer = 117
    Friend Const FrmHook_Next As Integer = 118
    Friend Const FrmHook_Prev As Integer = 119
    Friend Const FrmHook_Current As Integer = 120
    Friend Const FrmHook_UpdateChk As Integer = 121
    Friend Const FrmHook_Batch As Integer = 122
    Friend Const FrmHook_SetDeInO As Integer = 123
    Friend Const FrmHook_IndicateExec As Integer = 124
    Friend Const FrmHook_SelectExec As Integer = 125
    Friend Const FrmHook_Timer As Integer = 126
    Friend Const FrmHook_DeleteDR As Integer = 127
    Friend Const FrmHook_UpdateNow As Integer = 128
    Friend Const FrmHook_Scroll As Integer = 129
    Friend Const FrmHook_TabClick As Integer = 130
    Friend Const FrmHook_EScroll As Integer = 131
    Friend Const FrmHook_EachItem As Integer = 132
    Friend Const FrmHook_KeyPreview As Integer = 133
    Friend Const FrmHook_PageUp As Integer = 134
    Friend Const FrmHook_PageDown As Integer = 135
    Friend Const FrmHook_New As Integer = 136
    Friend Const FrmHook_RelCheckLC As Integer = 137
    Friend Const FrmHook_BeginPrgALcl As Integer = 138
    Friend Const FrmHook_OpenALcl As Integer = 139
    Friend Const FrmHook_CloseBLcl As Integer = 140
    ''' <summary>
    ''' Number 141 has no constant, but FormHookNames holds "DeletedCreateObject" in its slot, so
    ''' Central (142) still maps to index 41.
    ''' </summary>
    Friend Const FrmHook_Central As Integer = 142
    Friend Const FrmHook_Local As Integer = 143
    Friend Const FrmHook_Activated As Integer = 144
    Friend Const FrmHook_RequestReceive As Integer = 145
    Friend Const FrmHook_ReceiveResponse As Integer = 146
    Friend Const FrmHook_VisibleChanged As Integer = 147
    ''' <summary>
    ''' FrmHook_BuildCentral equals FrmHook_Max. FormHookNames has 48 entries, which is exactly 148
    ''' - 101 + 1.
    ''' </summary>
    Friend Const FrmHook_BuildCentral As Integer = 148
    ''' <summary>フォームフック番号：上限</summary>
    Friend Const FrmHook_Max As Integer = 148

    ''' <summary>ルーチンフック番号：下限</summary>
    Friend Const RtnHook_Min As Integer = 201
    ''' <summary>
    ''' Routine hooks start at 201. RtnHook_Derived maps to index 0 of RoutineHookNames.
    ''' </summary>
    Friend Const RtnHook_Derived As Integer = 201
    Friend Const RtnHook_DerivedRelCheck As Integer = 202
    Friend Const RtnHook_RecalcHd As Integer = 203
    Friend Const RtnHook_RecalcBd As Integer = 204
    Friend Const RtnHook_RecalcBdDe As Integer = 205
    Friend Const RtnHook_RecalcEd As Integer = 206
    Friend Const RtnHook_RecalcEdDe As Integer = 207
    Friend Const RtnHook_RecalcTl As Integer = 208
    Friend Const RtnHook_AE_End As Integer = 209
    Friend Const RtnHook_AE_KeyInOkChar As Integer = 210
    Friend Const RtnHook_AE_MsgBox As Integer = 211
    Friend Const RtnHook_AE_MsgLibrary As Integer = 212
    Friend Const RtnHook_RecalcAll As Integer = 213
    Friend Const RtnHook_InitValAll As Integer = 214
    Friend Const RtnHook_ErrorLogCaller As Integer = 215
    Friend Const RtnHook_StartUpCaller As Integer = 216
    Friend Const RtnHook_DebugCaller As Integer = 217
    ''' <summary>
    ''' RtnHook_Extra equals RtnHook_Max. RoutineHookNames has 18 entries, which matches 218 - 201 +
    ''' 1.
    ''' </summary>
    Friend Const RtnHook_Extra As Integer = 218
    ''' <summary>ルーチンフック番号：上限</summary>
    Friend Const RtnHook_Max As Integer = 218

    ''' <summary>フォームフック名</summary>
    Private Shared ReadOnly FormHookNames As String() = New String() {"Open", "ErrorMsg", "Select", "Indicate", "Update", "AppendChk", "Append", "Derived", "GetEvent", "Close", "RelCheck", "Delete", "BeginPrg", "Init", "Term", "First", "Last", "Next", "Prev", "Current", "UpdateChk", "Batch", "SetDeInO", "IndicateExec", "SelectExec", "Timer", "DeleteDR", "UpdateNow", "Scroll", "TabClick", "EScroll", "EachItem", "KeyPreview", "PageUp", "PageDown", "New", "RelCheckLC", "BeginPrgALcl", "OpenALcl", "CloseBLcl", "DeletedCreateObject", "Central", "Local", "Activated", "RequestReceive", "ReceiveResponse", "VisibleChanged", "BuildCentral"}
    ''' <summary>コントロールフック名</summary>
    Private Shared ReadOnly ControlHookNames As String() = New String() {"Open", "InitVal", "Skip", "Prompt", "Help", "SList", "RelInf", "Master", "Check", "Check", "Term", "Close", "BeginPrg", "Init", "NextCtrl", "Unprompt", "GetEvent", "CheckC", "CheckC", "DblClick", "KeyPreview", "Furigana", "CheckR", "Derived", "DerivedC", "DerivedLC", "DerivedCLC", "CheckLC", "CheckLC", "CheckCLC", "CheckCLC", "CheckRLC", "BeginPrgALcl", "OpenALcl", "CloseBLcl", "DeletedCreateObject", "Central", "Local", "Response", "InitValLC", "DerivedR", "DerivedRLC", "SetDerived", "StartDrag"}
    ''' <summary>ルーチンフック名</summary>
    Private Shared ReadOnly RoutineHookNames As String() = New String() {"Derived", "DerivedRelCheck", "RecalcHd", "RecalcBd", "RecalcBdDe", "RecalcEd", "RecalcEdDe", "RecalcTl", "AE_End", "AE_KeyInOkChar", "AE_MsgBox", "AE_MsgLibrary", "RecalcAll", "InitValAll", "ErrorLogCaller", "StartUpCaller", "DebugCaller", "Extra"}

    ''' <summary>コントロール名の接頭辞からコントロール種別を取得する</summary>
    ''' <param name="controlName">コントロール名</param>
    Friend Shared Function GetControlKind(ByVal controlName As String) As Integer
        ' Only the first three positions of the name decide the kind. ToUpper makes Latin prefixes
        ' case-insensitive, so a prefix of "bd_" compares as "BD_".
        Dim prefix As String = FormSuper.LeftWid(controlName, 3).ToUpper()
        Dim kind As Integer
        ' The ElseIf chain stops at the first exact match. Because every test compares the whole
        ' three-position prefix, no two branches can match the same string, and order only matters
        ' for the two fallbacks at the end.
        If prefix.Equals("HD_") Then
            kind = CtlKind_HD
        ElseIf prefix.Equals("BD_") Then
            kind = CtlKind_BD
        ElseIf prefix.Equals("ED_") Then
            kind = CtlKind_ED
        ElseIf prefix.Equals("TL_") Then
            kind = CtlKind_TL
        ElseIf prefix.Equals("HV_") Then
            kind = CtlKind_HV
        ElseIf prefix.Equals("BV_") Then
            kind = CtlKind_BV
        ElseIf prefix.Equals("EV_") Then
            kind = CtlKind_EV
        ElseIf prefix.Equals("TV_") Then
            kind = CtlKind_TV
        ElseIf prefix.Equals("FR_") Then
            kind = CtlKind_FR
        ElseIf prefix.Equals("CM_") Then
            kind = CtlKind_CM
        ElseIf prefix.Equals("MN_") Then
            kind = CtlKind_MN
        ElseIf prefix.Equals("CS_") Then
            kind = CtlKind_CS
        ElseIf prefix.Equals("FM_") Then
            kind = CtlKind_FM
        ElseIf prefix.Equals("IM_") Then
            kind = CtlKind_IM
        ElseIf prefix.Equals("LB_") Then
            kind = CtlKind_LB
        ElseIf prefix.Equals("SM_") Then
            kind = CtlKind_SM
        ElseIf prefix.Equals("SS_") Then
            kind = CtlKind_SS
        ElseIf prefix.Equals("TM_") Then
            kind = CtlKind_TM
        ElseIf prefix.Equals("TX_") Then
            kind = CtlKind_TX
        ElseIf prefix.Equals("VS_") Then
            kind = CtlKind_VS
        ElseIf prefix.Equals("EX_") OrElse prefix.Equals("前_") Then
            kind = CtlKind_EX
        ElseIf prefix.Equals("SU_") OrElse prefix.Equals("計_") Then
            kind = CtlKind_SU
        ElseIf prefix.Equals("CX_") OrElse prefix.Equals("識_") Then
            kind = CtlKind_CX
        ElseIf prefix.Equals("CT_") OrElse prefix.Equals("項_") Then
            kind = CtlKind_CT
        ElseIf prefix.Equals("DI_") Then
            kind = CtlKind_DI
        ElseIf prefix.Equals("AE_") Then
            kind = CtlKind_AE
        ElseIf prefix.Equals("NS_") Then
            kind = CtlKind_NS
        ElseIf prefix.Equals("DE_") Then
            kind = CtlKind_DE
        ElseIf prefix.Equals("PM_") Then
            kind = CtlKind_PM
        ElseIf prefix.Equals("IB_") OrElse prefix.Equals("CP_") OrElse prefix.Equals("詳_") Then
            kind = CtlKind_IB
        ElseIf prefix.Equals("CD_") Then
            kind = CtlKind_CD
        ElseIf prefix.Equals("AI_") Then
            kind = CtlKind_AI
        ElseIf prefix.Equals("JI_") Then
            kind = CtlKind_JI
        ElseIf prefix.Equals("XX_") Then
            kind = CtlKind_XX
        ElseIf prefix.Equals("YY_") Then
            kind = CtlKind_YY
        ElseIf prefix.Equals("ZZ_") Then
            kind = CtlKind_ZZ
        ElseIf prefix.Equals("PB_") Then
            kind = CtlKind_PB
        ElseIf prefix.Length > 0 AndAlso prefix.EndsWith("_") Then
            kind = CtlKind_Other
        Else
            kind = CtlKind_None
        End If
        Return kind
    End Function

    ''' <summary>コントロール名から接頭辞を除いた名前を取得する</summary>
    ''' <param name="controlName">コントロール名</param>
    Friend Shared Function GetNameBody(ByVal controlName As String) As String
        ' The body is taken from position 4 whatever the prefix was. A name that GetControlKind
        ' reports as CtlKind_None still loses its first three positions.
        Dim body As String = FormSuper.MidWid(controlName, 4)
        Return body
    End Function

    ''' <summary>フック番号から標準フック名を取得する</summary>
    ''' <param name="hookId">フック番号</param>
    Friend Shared Function GetStandardHookName(ByVal hookId As Integer) As String
        ' The three ranges do not overlap, so at most one of the tests below succeeds and the
        ' order of the checks does not change the result.
        Dim hookName As String
        If IsFormHook(hookId) Then
            ' The index is the offset from the form range minimum. For example, 105 (Update) gives
            ' index 4, which is "Update".
            hookName = FormHookNames(hookId - FrmHook_Min)
        ElseIf IsControlHook(hookId) Then
            ' For example, CtlHook_Check2 (10) gives index 9, which holds "Check" again, and 36
            ' gives "DeletedCreateObject".
            hookName = ControlHookNames(hookId - CtlHook_Min)
        ElseIf IsRoutineHook(hookId) Then
            ' For example, RtnHook_RecalcAll (213) gives index 12, which is "RecalcAll".
            hookName = RoutineHookNames(hookId - RtnHook_Min)
        Else
            ' Numbers in the gaps between ranges, such as 0, 45, 100, 149 or 219, are rejected
            ' here with a WorkFrameException. The exception carries a comma-separated code and
            ' this method's name.
            Throw New WorkFrameException("31720,GetStandardHookName")
        End If
        Return hookName
    End Function

    ''' <summary>コントロールフック番号かどうか</summary>
    ''' <param name="hookId">フック番号</param>
    Friend Shared Function IsControlHook(ByVal hookId As Integer) As Boolean
        ' Both bounds are inclusive, so 1 and 44 count as control hooks and 0 and 45 do not. This
        ' guard is what keeps hookId - CtlHook_Min a valid index into ControlHookNames.
        If hookId >= CtlHook_Min AndAlso hookId <= CtlHook_Max Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>ルーチンフック番号かどうか</summary>
    ''' <param name="hookId">フック番号</param>
    Friend Shared Function IsRoutineHook(ByVal hookId As Integer) As Boolean
        ' Inclusive range 201 to 218. It keeps hookId - RtnHook_Min between 0 and 17, the index
        ' range of RoutineHookNames.
        If hookId >= RtnHook_Min AndAlso hookId <= RtnHook_Max Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>フォームフック番号かどうか</summary>
    ''' <param name="hookId">フック番号</param>
    Friend Shared Function IsFormHook(ByVal hookId As Integer) As Boolean
        ' Inclusive range 101 to 148. It keeps hookId - FrmHook_Min between 0 and 47, the index
        ' range of FormHookNames.
        If hookId >= FrmHook_Min AndAlso hookId <= FrmHook_Max Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
''' <summary>共通基底</summary>
Public MustInherit Class CommonBase
    ''' <summary>
    ''' The public parameterless constructor does nothing. Derived classes reach it through their
    ''' own constructors, because a MustInherit class cannot be instantiated directly.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
