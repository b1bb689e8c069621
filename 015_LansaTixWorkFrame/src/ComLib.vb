''' <summary>
''' Holds the numeric and character codes the work frame uses for built-in functions, hook
''' registration, control kinds, control attribute and option bits, error messages and log kinds,
''' plus a few shared helpers that read them. 蕈 turns a control name into a control-type code from
''' its leading three-unit prefix, and 蕘 returns the part of the name after that prefix. Hook
''' numbers fall into three disjoint ranges: standard control hooks 1 to 44, local hooks 101 to 151
''' and derived hooks 201 to 218. 艫, 艨 and 艪 test those ranges, and 舮 uses them to pick and index
''' the matching private name table, or to throw. The file also declares CommonBase, an abstract
''' base whose two protected constructors have empty bodies, so the FormBase argument is not kept.
''' </summary>
Friend Class ComLib

    '
    '   標準組み込み関数
    '

    Friend Const StdFuncOpen As Int32 = 1 'Open
    ''' <summary>
    ''' Built-in function codes 1 to 24 line up one for one with local hook numbers 101 to 124, so
    ''' StdFuncUpdate 5 pairs with LocalHookUpdate 105. From 25 on the two series part ways.
    ''' </summary>
    Friend Const StdFuncErrorMsg As Int32 = 2 'ERR
    Friend Const StdFuncSelect As Int32 = 3 'SELECT
    Friend Const StdFuncIndicate As Int32 = 4 'INDICATE
    Friend Const StdFuncUpdate As Int32 = 5 'UPDATE
    Friend Const StdFuncAppendChk As Int32 = 6 'APPEND_ch
    Friend Const StdFuncAppend As Int32 = 7 'APPEND
    Friend Const StdFuncDerived As Int32 = 8 'DERIVED
    Friend Const StdFuncGetEvent As Int32 = 9 'GETEVENT
    Friend Const StdFuncClose As Int32 = 10 'CLOSE
    Friend Const StdFuncRelCheck As Int32 = 11 'REL_ch
    Friend Const StdFuncDelete As Int32 = 12 'DELETE
    Friend Const StdFuncBeginPrg As Int32 = 13 'BEGINPRG
    Friend Const StdFuncInit As Int32 = 14 'INIT
    Friend Const StdFuncTerm As Int32 = 15 'TERM
    Friend Const StdFuncFirst As Int32 = 16 'FIRST
    Friend Const StdFuncLast As Int32 = 17 'LAST
    Friend Const StdFuncNext As Int32 = 18 'NEXT
    Friend Const StdFuncPrev As Int32 = 19 'PREV
    Friend Const StdFuncCurrent As Int32 = 20 'CURRENT
    Friend Const StdFuncUpdateChk As Int32 = 21 'UPDATE_ch
    Friend Const StdFuncBatch As Int32 = 22 'BATCH
    Friend Const StdFuncSetDeInO As Int32 = 23 'SetDeInO
    Friend Const StdFuncIndicateExec As Int32 = 24 'INDICATE時SELECT
    Friend Const StdFuncTimer As Int32 = 25 'GETEVENT_USER TIMER
    ''' <summary>
    ''' The numbering does not follow declaration order. The extra timers and the batch-called
    ''' indicate take 47 to 49, after 26 to 46 below. Codes 1 to 50 are each used exactly once, so
    ''' the next free code is 51, not the neighbour of any one line.
    ''' </summary>
    Friend Const StdFuncTimer2 As Int32 = 47 'GETEVENT_USER TIMER
    Friend Const StdFuncTimer3 As Int32 = 48 'GETEVENT_USER TIMER
    Friend Const StdFuncBatchIndicate As Int32 = 49 'BatchからCallされるIndicate
    Friend Const StdFuncDeleteDR As Int32 = 26    'DeleteDR
    Friend Const StdFuncUpdateNow As Int32 = 27    'UpdateNow
    Friend Const StdFuncUpdateNow2 As Int32 = 28    'UpdateNow
    Friend Const StdFuncScroll As Int32 = 29    'スクロール時
    Friend Const StdFuncTabClick As Int32 = 30    'タブ変更時
    Friend Const StdFuncEachItem As Int32 = 31    'EachItem
    Friend Const StdFuncEachItem2 As Int32 = 32    'EachItem
    Friend Const StdFuncPageUp As Int32 = 33    'PageUp(Monthly)
    Friend Const StdFuncPageDown As Int32 = 34    'PageDown(Monthly)
    Friend Const StdFuncNew As Int32 = 35    'New
    Friend Const StdFuncRelCheckLC As Int32 = 36
    Friend Const StdFuncBeginPrgALcl As Int32 = 37
    Friend Const StdFuncOpenALcl As Int32 = 38
    Friend Const StdFuncCloseBLcl As Int32 = 39
    Friend Const StdFuncHideInvokedBLcl As Int32 = 40
    Friend Const StdFuncCentral As Int32 = 41
    Friend Const StdFuncRequestReceive As Int32 = 42   'RequestReceive通信
    Friend Const StdFuncReceiveResponse As Int32 = 43   'ReceiveResponse通信
    Friend Const StdFuncActivated As Int32 = 44
    Friend Const StdFuncVisibleChanged As Int32 = 45   'VisibleChanged通信
    Friend Const StdFuncHideInvoked As Int32 = 46   'HideInvoked通信
    Friend Const StdFuncCheckAll As Int32 = 50   'チェック処理の一括実行

    '標準組み込み関数の登録フラグ
    Friend Const StdFuncFlagBit0 As Int32 = 1
    ''' <summary>
    ''' StdFuncFlagBitN is 2 to the power N and is tested with And. For example, a mask of 5 has
    ''' Bit0 (1) and Bit2 (4) on and Bit1 (2) off.
    ''' </summary>
    Friend Const StdFuncFlagBit1 As Int32 = 2
    Friend Const StdFuncFlagBit2 As Int32 = 4
    Friend Const StdFuncFlagBit3 As Int32 = 8
    Friend Const StdFuncFlagBit4 As Int32 = 16
    Friend Const StdFuncFlagBit5 As Int32 = 32
    Friend Const StdFuncFlagBit6 As Int32 = 64
    Friend Const StdFuncFlagBit7 As Int32 = 128
    Friend Const StdFuncFlagBit8 As Int32 = 256
    Friend Const StdFuncFlagBit9 As Int32 = 512
    Friend Const StdFuncFlagBit10 As Int32 = 1024
    Friend Const StdFuncFlagBit11 As Int32 = 2048
    Friend Const StdFuncFlagBit12 As Int32 = 4096
    Friend Const StdFuncFlagBit13 As Int32 = 8192
    Friend Const StdFuncFlagBit14 As Int32 = 16384
    Friend Const StdFuncFlagBit15 As Int32 = 32768
    Friend Const StdFuncFlagBit16 As Int32 = 65536

    ''' <summary>
    ''' In two's complement, -1 has every bit of an Int32 set. And with any StdFuncFlagBit constant
    ''' is therefore non-zero, so every flag reads as on.
    ''' </summary>
    Friend Const StdFuncFlagAll As Int32 = -1       '全フラグOn用

    '標準組み込み関数の登録文字
    Friend Const HookCharNoCall As Char = "0"c              'CALL不可
    ''' <summary>
    ''' The digits and K, M, N, W, V, '-' and C each have a matching numeric HookCode constant
    ''' below. The letters S, L, U, A, Z and T have none here.
    ''' </summary>
    Friend Const HookCharMustOnce As Char = "1"c              'MUST１回
    Friend Const HookCharOptionalSkip As Char = "2"c              '選択可SKIP可
    Friend Const HookCharOptionalNoSkip As Char = "3"c              '選択可SKIP不可
    Friend Const HookCharCommSuccess As Char = "K"c              '通信成功時のみCall可
    Friend Const HookCharDuringComm As Char = "M"c              '通信処理中にCall可
    Friend Const HookCharNotDuringComm As Char = "N"c              '通信処理中にCall不可
    Friend Const HookCharNoMultiCall As Char = "W"c              '内部表現にて（複数回）Call不可
    Friend Const HookCharMultiCall As Char = "V"c              '内部表現にて（複数回）Call可
    Friend Const HookCharUnused As Char = "-"c                   '内部表現にて使わない
    Friend Const HookCharServloc As Char = "S"c                   'Servloc.ini定義あり
    Friend Const HookCharL As Char = "L"c
    Friend Const HookCharUnknown As Char = "U"c              'Unknown
    Friend Const HookCharA As Char = "A"c
    Friend Const HookCharZ As Char = "Z"c
    Friend Const HookCharT As Char = "T"c
    Friend Const HookCharC As Char = "C"c

    ''' <summary>
    ''' Each HookCode value is the ASCII code of a HookChar above: 48 '0', 49 '1', 50 '2', 51 '3',
    ''' 75 'K', 77 'M', 78 'N', 86 'V', 87 'W', 45 '-', 67 'C'. AscW of a registration character
    ''' therefore equals its code, and changing one side without the other breaks that match.
    ''' </summary>
    Friend Const HookCodeBeginPrg As Int16 = 48    'BeginPrg時実行
    Friend Const HookCodeActivated As Int16 = 49    'Activated時実行
    Friend Const HookCodeVisible As Int16 = 50  'Visible=True時実行
    Friend Const HookCode3 As Int16 = 51
    Friend Const HookCodeOpenK As Int16 = 75    'Open時実行
    Friend Const HookCodeOpenM As Int16 = 77      'Open時実行
    Friend Const HookCodeOpenN As Int16 = 78     'Open時実行
    Friend Const HookCodeEndW As Int16 = 87    'End時実行
    Friend Const HookCodeEndV As Int16 = 86    'End時実行
    Friend Const HookCodeOther As Int16 = 45    'XXX時実行
    Friend Const HookCodeC As Int16 = 67

    ''' <summary>
    ''' The A# call codes are sparse (1, 3, 5, 6, 7, 10, 12, 14, 21, 31). They cannot serve as
    ''' consecutive array positions or be looped over as a range.
    ''' </summary>
    Friend Const ACallOpen As Int16 = 1    'A#-Open
    Friend Const ACallTerm As Int16 = 3    'A#-Term
    Friend Const ACallBeginPrg As Int16 = 5    'A#-BeginPrg
    Friend Const ACallInit As Int16 = 6    'A#-Init
    Friend Const ACallAllocItm As Int16 = 7    'A#-AllocItm
    Friend Const ACallMsgLibrary As Int16 = 10    'A#-MsgLibrary
    Friend Const ACallDebugSw As Int16 = 12    'A#-DebugSw
    Friend Const ACallDebugSwTable As Int16 = 14    'A#-DebugSwTable
    Friend Const ACallDebugSwMap As Int16 = 21    'A#-DebugSwMap
    Friend Const ACallExtra As Int16 = 31

    ''' <summary>
    ''' ParamCharN uses the same letter N as HookCharNotDuringComm, so only the context in which a
    ''' character is read tells which meaning applies.
    ''' </summary>
    Friend Const ParamModeDefault As Int16 = 0
    Friend Const ParamCharX As Char = "X"c
    Friend Const ParamCharF As Char = "F"c
    Friend Const ParamCharI As Char = "I"c
    Friend Const ParamCharN As Char = "N"c

    '------------------------------------------
    '   標準エラーメッセージ
    '------------------------------------------

    Friend Const ErrMsgNone As Int32 = 0
    ''' <summary>
    ''' ErrMsgNone (0) means no message, and 1 to 7 select the messages named in the trailing
    ''' comments.
    ''' </summary>
    Friend Const ErrMsgRequired As Int32 = 1      '必須項目です
    Friend Const ErrMsgNotNumeric As Int32 = 2      '数値以外の入力はできません
    Friend Const ErrMsgInvalidDate As Int32 = 3      '日付として無効です
    Friend Const ErrMsgInvalidTime As Int32 = 4      '時刻として無効です
    Friend Const ErrMsgDateRange As Int32 = 5      '日付ＦＲ≦日付ＴＯでなければなりません
    Friend Const ErrMsgTimeRange As Int32 = 6      '時刻ＦＲ≦時刻ＴＯでなければなりません
    Friend Const ErrMsgStatus As Int32 = 7      '％ｽﾃｰﾀｽ値：ここに表示します.

    '   エラーログ出力用
    Friend Const ErrLogAutoUpdate As Int32 = 9      'DBの自動更新
    ''' <summary>
    ''' The error-log kinds start at 9, so they do not collide with the message numbers 0 to 7; 8 is
    ''' left unassigned.
    ''' </summary>
    Friend Const ErrLogCommResult As Int32 = 10     'DBの通信結果

    Friend Const IsoDefault As Int32 = 0

    'OnUpdateMst
    Friend Const OnUpdateMstDefault As Int16 = 0

    'EditBox
    Friend Const EditBoxType1 As Int32 = 1
    Friend Const EditBoxType2 As Int32 = 2
    Friend Const EditBoxType3 As Int32 = 3
    '[CP+CM]カスタムコントロール作成
    Friend Const CustomCtrlKind0 As Int16 = 0
    Friend Const CustomCtrlKind1 As Int16 = 1
    Friend Const CustomCtrlKind2 As Int16 = 2
    Friend Const CustomCtrlKind3 As Int16 = 3
    Friend Const CustomCtrlKind4 As Int16 = 4
    Friend Const CustomCtrlKind5 As Int16 = 5
    Friend Const CustomCtrlKind6 As Int16 = 6
    Friend Const CustomCtrlKind7 As Int16 = 7
    Friend Const CustomCtrlKind8 As Int16 = 8

    '--- 1.11 追加
    Friend Const LoadSecondObjectCtrl As Int32 = 4    '第二ｵﾌﾞｼﾞｪｸﾄのｶｽﾀﾑｺﾝﾄﾛｰﾙ動的ﾛｰﾄﾞ準備
    ''' <summary>
    ''' 蕈 returns positive codes 1 to 29 for the two-letter prefix of the same name, so HD_ gives 1
    ''' and AI_ gives 29. 1000 stands for PB_. 0 means an unknown prefix ending in an underscore,
    ''' and -1 means no prefix. The negative codes -2 to -8 belong to DE_, CD_, JI_, XX_, YY_, ZZ_
    ''' and PM_.
    ''' </summary>
    Friend Const CtrlTypeHD As Int32 = 1
    Friend Const CtrlTypeHV As Int32 = 2
    Friend Const CtrlTypeBD As Int32 = 3
    Friend Const CtrlTypeBV As Int32 = 4
    Friend Const CtrlTypeED As Int32 = 5
    Friend Const CtrlTypeEV As Int32 = 6
    Friend Const CtrlTypeTL As Int32 = 7
    Friend Const CtrlTypeTV As Int32 = 8
    Friend Const CtrlTypeFR As Int32 = 9
    Friend Const CtrlTypeCM As Int32 = 10
    Friend Const CtrlTypeMN As Int32 = 11
    Friend Const CtrlTypeCS As Int32 = 12
    Friend Const CtrlTypeFM As Int32 = 13
    Friend Const CtrlTypeIM As Int32 = 14
    Friend Const CtrlTypeLB As Int32 = 15
    Friend Const CtrlTypeSM As Int32 = 16
    Friend Const CtrlTypeSS As Int32 = 17
    Friend Const CtrlTypeTM As Int32 = 18
    Friend Const CtrlTypeTX As Int32 = 19
    Friend Const CtrlTypeVS As Int32 = 20
    Friend Const CtrlTypeEX As Int32 = 21
    Friend Const CtrlTypeSU As Int32 = 22
    Friend Const CtrlTypeCX As Int32 = 23
    Friend Const CtrlTypeCT As Int32 = 24
    Friend Const CtrlTypeIB As Int32 = 25
    Friend Const CtrlTypeDI As Int32 = 26
    Friend Const CtrlTypeAE As Int32 = 27
    Friend Const CtrlTypeNS As Int32 = 28
    Friend Const CtrlTypeAI As Int32 = 29

    'WF内部用

    '   標準機能
    Friend Const CtrlTypePB As Int32 = 1000

    Friend Const CtrlTypeOther As Int32 = 0
    Friend Const CtrlTypeNone As Int32 = -1
    Friend Const CtrlTypeDE As Int32 = -2
    Friend Const CtrlTypeCD As Int32 = -3
    Friend Const CtrlTypeJI As Int32 = -4
    Friend Const CtrlTypeXX As Int32 = -5
    Friend Const CtrlTypeYY As Int32 = -6
    Friend Const CtrlTypeZZ As Int32 = -7
    Friend Const CtrlTypePM As Int32 = -8    'フォーカス取得/失カスタム

    'WF用のログナンバー定義
    Friend Const LogNoK As Char = "K"c
    ''' <summary>
    ''' K, B, C and R come in upper and lower case pairs, while H and P exist only in upper case.
    ''' Comparing these without regard to case would merge distinct log kinds.
    ''' </summary>
    Friend Const LogNoKSmall As Char = "k"c
    Friend Const LogNoB As Char = "B"c
    Friend Const LogNoH As Char = "H"c
    Friend Const LogNoP As Char = "P"c
    Friend Const LogNoBSmall As Char = "b"c
    Friend Const LogNoC As Char = "C"c
    Friend Const LogNoCSmall As Char = "c"c
    Friend Const LogNoR As Char = "R"c
    Friend Const LogNoRSmall As Char = "r"c

    '   標準コントロール属性
    Friend Const CtrlAttr0 As Int32 = 0
    Friend Const CtrlAttr1 As Int32 = 1
    Friend Const CtrlAttr2 As Int32 = 2
    Friend Const CtrlAttr4 As Int32 = 4
    Friend Const CtrlAttr5 As Int32 = 5
    Friend Const CtrlAttr6 As Int32 = 6
    Friend Const CtrlAttr9 As Int32 = 9
    Friend Const CtrlAttr10 As Int32 = 10
    Friend Const CtrlAttrSelectList As Int32 = 256
    ''' <summary>
    ''' 65279 is &amp;HFEFF, a mask with only the 256 bit clear among the low 16 bits. So attr And
    ''' CtrlAttrSelectListClear drops the select-list bit: &amp;H0301 And &amp;HFEFF gives
    ''' &amp;H0201. Because the constant is a positive Int32, the And also clears every bit above
    ''' bit 15.
    ''' </summary>
    Friend Const CtrlAttrSelectListClear As Int32 = 65279
    Friend Const CtrlAttrBit512 As Int32 = 512
    ''' <summary>
    ''' 65023 is &amp;HFDFF, the same kind of mask for the 512 bit. &amp;H0301 And &amp;HFDFF gives
    ''' &amp;H0101, again zeroing bits 16 and up.
    ''' </summary>
    Friend Const CtrlAttrBit512Clear As Int32 = 65023
    '一括追加
    Friend Const CtrlAttrKind3 As Int32 = 3
    Friend Const CtrlAttrKind4 As Int32 = 4
    ''' <summary>
    ''' The style bits are named by their value (CtrlStyleBit8 is 8), while the option bits below
    ''' are named by bit position.
    ''' </summary>
    Friend Const CtrlStyleBit2 As Int32 = 2
    Friend Const CtrlStyleBit4 As Int32 = 4
    Friend Const CtrlStyleBit8 As Int32 = 8
    Friend Const CtrlStyleBit16 As Int32 = 16
    Friend Const CtrlStyleBit32 As Int32 = 32
    Friend Const CtrlStyleBit64 As Int32 = 64
    ''' <summary>
    ''' CtrlOptBitNN equals 2 to the power NN, running from 2 (bit 1) to 262144 (bit 18). The value
    ''' 1, bit 0, is CtrlOptDefault, declared after them.
    ''' </summary>
    Friend Const CtrlOptBit01 As Int32 = 2
    Friend Const CtrlOptBit02 As Int32 = 4
    Friend Const CtrlOptBit03 As Int32 = 8
    Friend Const CtrlOptBit04 As Int32 = 16
    Friend Const CtrlOptBit05 As Int32 = 32
    Friend Const CtrlOptBit06 As Int32 = 64
    Friend Const CtrlOptBit07 As Int32 = 128
    Friend Const CtrlOptBit08 As Int32 = 256
    Friend Const CtrlOptBit09 As Int32 = 512
    Friend Const CtrlOptBit10 As Int32 = 1024
    Friend Const CtrlOptBit11 As Int32 = 2048
    Friend Const CtrlOptBit12 As Int32 = 4096
    Friend Const CtrlOptBit13 As Int32 = 8192
    Friend Const CtrlOptBit14 As Int32 = 16384
    Friend Const CtrlOptBit15 As Int32 = 32768
    Friend Const CtrlOptBit16 As Int32 = 65536
    Friend Const CtrlOptBit17 As Int32 = 131072
    Friend Const CtrlOptBit18 As Int32 = 262144
    Friend Const CtrlOptDefault As Int32 = 1

    ''' <summary>
    ''' These are the standard control hook numbers that 艫 accepts, from 1 to StdCtrlHookLast. Hook
    ''' N maps to StdCtrlHookNames(N - 1).
    ''' </summary>
    Friend Const StdCtrlHookOpen As Int32 = 1
    Friend Const StdCtrlHookInitVal As Int32 = 2
    Friend Const StdCtrlHookSkip As Int32 = 3
    Friend Const StdCtrlHookPrompt As Int32 = 4
    Friend Const StdCtrlHookHelp As Int32 = 5
    Friend Const StdCtrlHookSList As Int32 = 6
    Friend Const StdCtrlHookRelInf As Int32 = 7
    Friend Const StdCtrlHookMaster As Int32 = 8
    Friend Const StdCtrlHookCheck As Int32 = 9
    ''' <summary>
    ''' Hooks 9 and 10 both map to the name Check, just as 18 and 19 map to CheckC, 28 and 29 to
    ''' CheckLC, and 30 and 31 to CheckCLC. A name from 舮 cannot tell the members of such a pair
    ''' apart.
    ''' </summary>
    Friend Const StdCtrlHookCheck2 As Int32 = 10
    Friend Const StdCtrlHookTerm As Int32 = 11
    Friend Const StdCtrlHookClose As Int32 = 12
    Friend Const StdCtrlHookBeginPrg As Int32 = 13
    Friend Const StdCtrlHookInit As Int32 = 14
    Friend Const StdCtrlHookNextCtrl As Int32 = 15
    Friend Const StdCtrlHookUnprompt As Int32 = 16
    Friend Const StdCtrlHookGetEvent As Int32 = 17
    Friend Const StdCtrlHookCheckC As Int32 = 18
    Friend Const StdCtrlHookCheckC2 As Int32 = 19
    Friend Const StdCtrlHookDblClick As Int32 = 20
    Friend Const StdCtrlHookKeyPreview As Int32 = 21
    Friend Const StdCtrlHookFurigana As Int32 = 22
    Friend Const StdCtrlHookCheckR As Int32 = 23
    Friend Const StdCtrlHookDerived As Int32 = 24
    Friend Const StdCtrlHookDerivedC As Int32 = 25
    Friend Const StdCtrlHookDerivedLC As Int32 = 26
    Friend Const StdCtrlHookDerivedCLC As Int32 = 27
    Friend Const StdCtrlHookCheckLC As Int32 = 28
    Friend Const StdCtrlHookCheckLC2 As Int32 = 29
    Friend Const StdCtrlHookCheckCLC As Int32 = 30
    Friend Const StdCtrlHookCheckCLC2 As Int32 = 31
    Friend Const StdCtrlHookCheckRLC As Int32 = 32
    Friend Const StdCtrlHookBeginPrgALcl As Int32 = 33
    Friend Const StdCtrlHookOpenALcl As Int32 = 34
    Friend Const StdCtrlHookCloseBLcl As Int32 = 35
    ''' <summary>
    ''' Number 36 has no constant, but StdCtrlHookNames still holds an entry for it at index 35.
    ''' That keeps 37 to 44 landing on their own names at N - 1.
    ''' </summary>
    Friend Const StdCtrlHookCentral As Int32 = 37
    Friend Const StdCtrlHookLocal As Int32 = 38
    Friend Const StdCtrlHookResponse As Int32 = 39
    Friend Const StdCtrlHookInitValLC As Int32 = 40
    Friend Const StdCtrlHookDerivedR As Int32 = 41
    Friend Const StdCtrlHookDerivedRLC As Int32 = 42
    Friend Const StdCtrlHookSetDerived As Int32 = 43
    Friend Const StdCtrlHookStartDrag As Int32 = 44
    ''' <summary>
    ''' This must equal the highest standard control hook, because 艫 uses it as its upper bound. It
    ''' and StdCtrlHookNames have to grow together, or 舮 would index past the end of the table.
    ''' </summary>
    Friend Const StdCtrlHookLast As Int32 = 44

    ''' <summary>
    ''' Local hook N maps to LocalHookNames(N - 101). LocalHookFirst and LocalHookOpen share the
    ''' value 101.
    ''' </summary>
    Friend Const LocalHookFirst As Int32 = 101
    Friend Const LocalHookOpen As Int32 = 101
    Friend Const LocalHookErrorMsg As Int32 = 102
    Friend Const LocalHookSelect As Int32 = 103
    Friend Const LocalHookIndicate As Int32 = 104
    Friend Const LocalHookUpdate As Int32 = 105
    Friend Const LocalHookAppendChk As Int32 = 106
    Friend Const LocalHookAppend As Int32 = 107
    Friend Const LocalHookDerived As Int32 = 108
    Friend Const LocalHookGetEvent As Int32 = 109
    Friend Const LocalHookClose As Int32 = 110
    Friend Const LocalHookRelCheck As Int32 = 111
    Friend Const LocalHookDelete As Int32 = 112
    Friend Const LocalHookBeginPrg As Int32 = 113
    Friend Const LocalHookInit As Int32 = 114
    Friend Const LocalHookTerm As Int32 = 115
    Friend Const LocalHookFirstRec As Int32 = 116
    Friend Const LocalHookLastRec As Int32 = 117
    Friend Const LocalHookNextRec As Int32 = 118
    Friend Const LocalHookPrevRec As Int32 = 119
    Friend Const LocalHookCurrent As Int32 = 120
    Friend Const LocalHookUpdateChk As Int32 = 121
    Friend Const LocalHookBatch As Int32 = 122
    Friend Const LocalHookSetDeInO As Int32 = 123
    Friend Const LocalHookIndicateExec As Int32 = 124
    ''' <summary>
    ''' From here the local series no longer equals StdFunc plus 100. 125 is SelectExec, which has
    ''' no built-in function code, while StdFunc 25 is the user timer.
    ''' </summary>
    Friend Const LocalHookSelectExec As Int32 = 125
    Friend Const LocalHookTimer As Int32 = 126
    Friend Const LocalHookDeleteDR As Int32 = 127
    Friend Const LocalHookUpdateNow As Int32 = 128
    Friend Const LocalHookScroll As Int32 = 129
    Friend Const LocalHookTabClick As Int32 = 130
    Friend Const LocalHookEScroll As Int32 = 131
    Friend Const LocalHookEachItem As Int32 = 132
    Friend Const LocalHookKeyPreview As Int32 = 133
    Friend Const LocalHookPageUp As Int32 = 134
    Friend Const LocalHookPageDown As Int32 = 135
    Friend Const LocalHookNewRec As Int32 = 136
    Friend Const LocalHookRelCheckLC As Int32 = 137
    Friend Const LocalHookBeginPrgALcl As Int32 = 138
    Friend Const LocalHookOpenALcl As Int32 = 139
    Friend Const LocalHookCloseBLcl As Int32 = 140
    Friend Const LocalHookHideInvokedBLcl As Int32 = 141
    Friend Const LocalHookCentral As Int32 = 142
    Friend Const LocalHookLocal As Int32 = 143
    Friend Const LocalHookActivated As Int32 = 144
    Friend Const LocalHookRequestReceive As Int32 = 145
    Friend Const LocalHookReceiveResponse As Int32 = 146
    Friend Const LocalHookVisibleChanged As Int32 = 147
    Friend Const LocalHookHideInvoked As Int32 = 148
    Friend Const LocalHookBrightOnOff As Int32 = 149
    Friend Const LocalHookGetEventEx As Int32 = 150
    Friend Const LocalHookReserved As Int32 = 151
    ''' <summary>
    ''' This is the upper bound for 艨. LocalHookNames is declared with upper index 50, giving 51
    ''' entries that exactly cover 101 to 151.
    ''' </summary>
    Friend Const LocalHookLast As Int32 = 151
    ''' <summary>
    ''' Derived hook N indexes DerivedHookNames at N - 201. DerivedHookFirst and DerivedHookDerived
    ''' share the value 201.
    ''' </summary>
    Friend Const DerivedHookFirst As Int32 = 201
    Friend Const DerivedHookDerived As Int32 = 201
    Friend Const DerivedHookDerivedRelCheck As Int32 = 202
    Friend Const DerivedHookRecalcHd As Int32 = 203
    Friend Const DerivedHookRecalcBd As Int32 = 204
    Friend Const DerivedHookRecalcBdDe As Int32 = 205
    Friend Const DerivedHookRecalcEd As Int32 = 206
    Friend Const DerivedHookRecalcEdDe As Int32 = 207
    Friend Const DerivedHookRecalcTl As Int32 = 208
    Friend Const DerivedHookAeEnd As Int32 = 209
    Friend Const DerivedHookAeKeyInOkChar As Int32 = 210
    Friend Const DerivedHookAeMsgBox As Int32 = 211
    Friend Const DerivedHookAeMsgLibrary As Int32 = 212
    Friend Const DerivedHookRecalcAll As Int32 = 213
    Friend Const DerivedHookInitValAll As Int32 = 214
    Friend Const DerivedHookErrorLogCaller As Int32 = 215
    Friend Const DerivedHookStartUpCaller As Int32 = 216
    Friend Const DerivedHookDebugCaller As Int32 = 217
    Friend Const DerivedHookReserved As Int32 = 218
    ''' <summary>
    ''' This is the upper bound for 艪. DerivedHookNames has 18 entries, indices 0 to 17, which match
    ''' 201 to 218.
    ''' </summary>
    Friend Const DerivedHookLast As Int32 = 218

    '
    '   関数群
    '

    Private Shared ReadOnly LocalHookNames() As String = New String(50) {"Open" _
    , "ErrorMsg" _
    , "Select" _
    , "Indicate" _
    , "Update" _
    , "AppendChk" _
    , "Append" _
    , "Derived" _
    , "GetEvent" _
    , "Close" _
    , "RelCheck" _
    , "Delete" _
    , "BeginPrg" _
    , "Init" _
    , "Term" _
    , "First" _
    , "Last" _
    , "Next" _
    , "Prev" _
    , "Current" _
    , "UpdateChk" _
    , "Batch" _
    , "SetDeInO" _
    , "IndicateExec" _
    , "SelectExec" _
    , "Timer" _
    , "DeleteDR" _
    , "UpdateNow" _
    , "Scroll" _
    , "TabClick" _
    , "EScroll" _
    , "EachItem" _
    , "KeyPreview" _
    , "PageUp" _
    , "PageDown" _
    , "New" _
    , "RelCheckLC" _
    , "BeginPrgALcl" _
    , "OpenALcl" _
    , "CloseBLcl" _
    , "HideInvokedBLcl" _
    , "Central" _
    , "Local" _
    , "Activated" _
    , "RequestReceive" _
    , "ReceiveResponse" _
    , "VisibleChanged" _
    , "HideInvoked" _
    , "BrightOnOff" _
    , "GetEventEx" _
    , "Reserved"}

    '   標準コントロール関数
    Private Shared ReadOnly StdCtrlHookNames() As String = New String(43) {"Open" _
    , "InitVal" _
    , "Skip" _
    , "Prompt" _
    , "Help" _
    , "SList" _
    , "RelInf" _
    , "Master" _
    , "Check" _
    , "Check" _
    , "Term" _
    , "Close" _
    , "BeginPrg" _
    , "Init" _
    , "NextCtrl" _
    , "Unprompt" _
    , "GetEvent" _
    , "CheckC" _
    , "CheckC" _
    , "DblClick" _
    , "KeyPreview" _
    , "Furigana" _
    , "CheckR" _
    , "Derived" _
    , "DerivedC" _
    , "DerivedLC" _
    , "DerivedCLC" _
    , "CheckLC" _
    , "CheckLC" _
    , "CheckCLC" _
    , "CheckCLC" _
    , "CheckRLC" _
    , "BeginPrgALcl" _
    , "OpenALcl" _
    , "CloseBLcl" _
    , "Deleted*CreateObject" _
    , "Central" _
    , "Local" _
    , "Response" _
    , "InitValLC" _
    , "DerivedR" _
    , "DerivedRLC" _
    , "SetDerived" _
    , "StartDrag"}

    '   問題点収集コントロール用
    Private Shared ReadOnly DerivedHookNames() As String = New String(17) {"Derived" _
    , "DerivedRelCheck" _
    , "RecalcHd" _
    , "RecalcBd" _
    , "RecalcBdDe" _
    , "RecalcEd" _
    , "RecalcEdDe" _
    , "RecalcTl" _
    , "AE_End" _
    , "AE_KeyInOkChar" _
    , "AE_MsgBox" _
    , "AE_MsgLibrary" _
    , "RecalcAll" _
    , "InitValAll" _
    , "ErrorLogCaller" _
    , "StartUpCaller" _
    , "DebugCaller" _
    , "Reserved"}

    ''' <summary>
    ''' Classifies a control name by the first three units that FormSuper.LeftWid returns. The
    ''' prefix is upper-cased first, so "bd_Qty" and "BD_Qty" both give CtrlTypeBD (3).
    ''' </summary>
    Friend Shared Function 蕈(ByVal name As String) As Int32

        Dim prefix As String

        ' ToUpper lets lower-case letter prefixes match the upper-case Case labels.
        prefix = FormSuper.LeftWid(name, 3).ToUpper

        Select Case prefix
            '標準コントロール属性
            Case "HD_" : Return CtrlTypeHD
            Case "BD_" : Return CtrlTypeBD
            Case "ED_" : Return CtrlTypeED
            Case "TL_" : Return CtrlTypeTL
            Case "HV_" : Return CtrlTypeHV
            Case "BV_" : Return CtrlTypeBV
            Case "EV_" : Return CtrlTypeEV
            Case "TV_" : Return CtrlTypeTV
            Case "FR_" : Return CtrlTypeFR
            Case "CM_" : Return CtrlTypeCM
            Case "MN_" : Return CtrlTypeMN
            Case "CS_" : Return CtrlTypeCS
            Case "FM_" : Return CtrlTypeFM
            Case "IM_" : Return CtrlTypeIM
            Case "LB_" : Return CtrlTypeLB
            Case "SM_" : Return CtrlTypeSM
            Case "SS_" : Return CtrlTypeSS
            Case "TM_" : Return CtrlTypeTM
            Case "TX_" : Return CtrlTypeTX
            Case "VS_" : Return CtrlTypeVS
            ' Some kinds accept a kanji prefix beside the letter one, so 前_ and EX_ both give
            ' CtrlTypeEX. IB_ also accepts CP_ and 詳_.
            Case "EX_", "前_" : Return CtrlTypeEX
            Case "SU_", "計_" : Return CtrlTypeSU
            Case "CX_", "識_" : Return CtrlTypeCX
            Case "CT_", "項_" : Return CtrlTypeCT
            Case "DI_" : Return CtrlTypeDI
            Case "AE_" : Return CtrlTypeAE
            Case "NS_" : Return CtrlTypeNS
            Case "DE_" : Return CtrlTypeDE
            Case "PM_" : Return CtrlTypePM
            Case "IB_", "CP_", "詳_" : Return CtrlTypeIB
            Case "CD_" : Return CtrlTypeCD
            Case "AI_" : Return CtrlTypeAI
            Case "JI_" : Return CtrlTypeJI
            Case "XX_" : Return CtrlTypeXX
            Case "YY_" : Return CtrlTypeYY
            Case "ZZ_" : Return CtrlTypeZZ
            Case "PB_" : Return CtrlTypePB
            ' No listed prefix matched. A prefix ending in an underscore, such as "QQ_", still
            ' gives CtrlTypeOther (0). Anything else, such as "LAB" from "Label1" or an empty
            ' prefix, gives CtrlTypeNone (-1).
            Case Else
                If Len(prefix) > 0 Then
                    If Right(prefix, 1) = "_" Then Return CtrlTypeOther
                End If
                Return CtrlTypeNone
        End Select

    End Function

    ''' <summary>
    ''' Pairs with 蕈: that function reads the first three units of the name, and this one returns
    ''' what FormSuper.MidWid gives from position 4 on.
    ''' </summary>
    Friend Shared Function 蕘(ByVal name As String) As String

        Return FormSuper.MidWid(name, 4)

    End Function

    '
    '   標準関数群
    '
    Friend Shared Function 舮(ByVal hookNo As Int32) As String

        ' Finds which of the three ranges holds the number and subtracts that range's base to
        ' index its table. For example, 105 gives LocalHookNames(4), "Update"; 24 gives
        ' StdCtrlHookNames(23), "Derived"; 203 gives DerivedHookNames(2), "RecalcHd". The ranges
        ' do not overlap, so the order of the tests does not change the result.
        If 艨(hookNo) Then
            Return LocalHookNames(hookNo - 101)     'Local
        ElseIf 艫(hookNo) Then
            Return StdCtrlHookNames(hookNo - 1) '標準ＸＸコントロール
        ElseIf 艪(hookNo) Then
            Return DerivedHookNames(hookNo - 201) 'Derived
        End If

        ' Reached for any number outside 1 to 44, 101 to 151 and 201 to 218, such as 0, 45, 100,
        ' 152 or 219. The message holds a fixed number and the routine name, not the hook number
        ' that failed.
        Throw New WorkFrameException("31720,GetStandardHookName")

    End Function

    ''' <summary>
    ''' True for 1 through StdCtrlHookLast, so 44 is True while 0 and 45 are False.
    ''' </summary>
    Friend Shared Function 艫(ByVal hookNo As Int32) As Boolean
        If hookNo >= 1 AndAlso hookNo <= StdCtrlHookLast Then Return True Else Return False
    End Function

    ''' <summary>
    ''' The literal 201 equals DerivedHookFirst, and the upper bound follows DerivedHookLast, so 218
    ''' is True and 219 is False.
    ''' </summary>
    Friend Shared Function 艪(ByVal hookNo As Int32) As Boolean
        If hookNo >= 201 AndAlso hookNo <= DerivedHookLast Then Return True Else Return False
    End Function

    ''' <summary>
    ''' The literal 101 equals LocalHookFirst, so 151 is True while 100 and 152 are False.
    ''' </summary>
    Friend Shared Function 艨(ByVal hookNo As Int32) As Boolean
        If hookNo >= 101 AndAlso hookNo <= LocalHookLast Then Return True Else Return False
    End Function

End Class
'**************************************************************
'*  CommonBase 共通処理基底クラス
'*
'**************************************************************
Public MustInherit Class CommonBase

    ''' <summary>
    ''' A common class that takes no form, such as one built around a coherent area.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Each application common class hands its FormBase here. The form keeps the common (n8) and
    ''' gives it out through getCommon; the common itself holds no reference to the form.
    ''' </summary>
    Protected Sub New(ByVal pm_fB As FormBase)
    End Sub

End Class
