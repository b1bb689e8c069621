Option Strict Off
Option Explicit On
Public MustInherit Class FormSuper
	Inherits DriverSuper
	#Region "プロパティとフィールドとアクセサメソッドの定義部"

	''' <summary>
	''' Set to True at the end of the constructor. n5 turns on 媚 and 媼 only while it is True, and 塰
	''' reads it when deciding whether to clear the last row.
	''' </summary>
	Friend 崔 As Boolean

	Public SessionId As Integer = -1
	Friend Const 崛 As Integer = 1
	Friend Const 崟 As Integer = 2
	Friend Const 嵜 As Integer = 3
	Public CentralLeadResponse As Boolean = False
	Public RequestResponseCode As Integer
	Public Caption As String = String.Empty
	Public CloseCode As Integer = -1
	''' <summary>
	''' Stays -1 unless set elsewhere. In 妛 a positive value makes any body entry on the last row
	''' (De = LastDe) throw 71727, and only a negative value lets that row count as the append row.
	''' </summary>
	Friend 崗 As Integer = -1
	''' <summary>
	''' The extra-body counterpart of 崗: a positive value makes an entry on row LastEDe throw 71728,
	''' and only a negative one allows the append-row handling.
	''' </summary>
	Friend 崕 As Integer = -1
	Friend 崋 As Short = 0
	Public ExplicitExec As Boolean = False

	''' <summary>
	''' CountMissing compares each item's 噫 with this block number and skips items of other blocks,
	''' but only when 嫐 is on and 婬 starts with "1".
	''' </summary>
	Protected Friend ActiveBlockNo As Integer = -1

	'＜＜＜コマンドプロパティ＞＞＞
	Protected zc As String = String.Empty
	''' <summary>
	''' n2 pads zc and zf to five characters; zc's first character must agree with the repeat marks
	''' found at its positions 1 to 4.
	''' </summary>
	Protected zf As String = String.Empty
	''' <summary>
	''' zg and the strings after it hold one mark character per column: n2 pads each to 瘴 characters
	''' through 岫, and the code reads them with DOPL.祕 at a Qx index. zg holds the repeat marks ("D"
	''' or "d") that n2 summarises per section.
	''' </summary>
	Protected zg As String = String.Empty
	''' <summary>
	''' mr throws 52810 for an odd kind unless the upper-cased character of this string at the
	''' item's Qx is "D".
	''' </summary>
	Protected zh As String = String.Empty
	''' <summary>
	''' In 妛, a character other than "-" here or in zl stops the same-value shortcut from returning
	''' early; the check then continues with checkSkipped set.
	''' </summary>
	Protected zj As String = String.Empty
	''' <summary>
	''' Derived mode per column, read in 妛: "-" or "0" gives 0 and "1" to "3" give 1 to 3, where bit
	''' 1 runs body derivation and bit 2 runs extra-body derivation; any other character throws
	''' 71729.
	''' </summary>
	Protected zk As String = String.Empty
	''' <summary>
	''' A "D" at the column's Qx makes 妛 and 塋 run derived or relation processing: with
	''' RunOptionLocalPiece an exact "D" goes to 賺 or 跏, otherwise the upper-cased comparison (so
	''' "d" too) goes to 甕.
	''' </summary>
	Protected zl As String = String.Empty
	Protected zm As String = String.Empty
	''' <summary>
	''' Check type per column, read upper-cased in 妛: "K", "C" and "R" select one check, "B", "H"
	''' and "P" select both C and R, and any other character runs only the "-" check.
	''' </summary>
	Protected zn As String = String.Empty
	''' <summary>
	''' RunCheckCore reads this string at Qx: "P" turns a zero numeric result back into Nothing when
	''' the value before the check was Nothing.
	''' </summary>
	Protected zo As String = String.Empty
	Protected zq As String = String.Empty
	Protected zv As String = String.Empty
	Protected zt As String = String.Empty
	Protected zw As String = String.Empty
	Protected z8 As String = String.Empty
	Protected zz As String = String.Empty
	Protected z7 As String = String.Empty

	''' <summary>
	''' The three saved values are snapshots taken by 妛 before it shifts the item's current value
	''' into exVal. The error branch and the unchanged-value early return put them back.
	''' </summary>
	Private savedExStatus As Short
	Private savedExVal As Object
	Private savedCuVal As Object

	Friend Const 峪 As Boolean = True
	Friend Const 嶌 As Boolean = False
	Friend Const 峭 As Boolean = True
	Friend Const 峺 As Boolean = False
	Friend Const 峽 As Boolean = True
	Friend Const 峩 As Boolean = False
	Friend Const 峙 As Short = 8192
	Friend Const 峇 As Short = 4096
	Friend 岾 As Short = 0
	Friend 峅 As Integer = 0
	Friend 岷 As Long = 0
	Friend 岼 As Boolean = False
	Friend 岶 As String = String.Empty
	Friend 岻 As Object = Nothing
	''' <summary>
	''' n7 increments it and 妛 resets it to 0 before its derived step, so any n7 call during that
	''' step makes 妛 set flag 1024 in 寞.
	''' </summary>
	Private derivedCallCount As Integer
	''' <summary>
	''' RunCheckCore sets this to the Px under check while 畉 runs and restores the earlier value
	''' afterwards, so nested checks see their own Px.
	''' </summary>
	Friend 岔 As Integer = -1
	''' <summary>
	''' Forces the first 屮 call to save initial text for every item, even when the head is skipped;
	''' later calls that skip the head save only from BodyPx on.
	''' </summary>
	Private initialTextPending As Boolean = True
	Friend 岑 As Boolean = False
	Friend Const 岌 As Boolean = False
	Friend Const 屹 As Boolean = True
	Friend Const 屶 As Boolean = False
	Friend Const 乢 As Boolean = True
	''' <summary>
	''' mz sets it to True; m9 and ExitInitSub set it back to False.
	''' </summary>
	Friend 屬 As Boolean = False
	''' <summary>
	''' n2 sets it to Not 孀. SetFocusLogically throws when the target item cannot take the cursor
	''' and this is True; otherwise it only sets 疔 to -1.
	''' </summary>
	Public ExceptionOfSetFocusLogically As Boolean
	Protected BeginPrgDone As Boolean = False
	Friend 屆 As Boolean = False
	Friend 屁 As Boolean = False
	''' <summary>
	''' High-water marks of LastDe and LastEDe, raised by 將 and 尅. When 孅 is on, the row loops of
	''' the InitVal family stop at mark + 2 and then reset the mark to 0. The start value 99999999
	''' means no cap on the first pass; for example MaxDe 49 with a mark of 3 initialises rows 0 to
	''' 5 only.
	''' </summary>
	Friend 尸 As Integer = 99999999
	Friend 尨 As Integer = 99999999
	''' <summary>
	''' n5 stores the passed display counts minus one, so these hold last indexes rather than
	''' counts.
	''' </summary>
	Public MaxDsp As Integer
	Public MaxEDsp As Integer
	Public MaxDspC As Integer
	Public MaxEDspC As Integer
	''' <summary>
	''' Set by 婀. The Px ranges are head [0, BodyPx), body [BodyPx, EBodyPx), extra body [EBodyPx,
	''' TailPx) and tail [TailPx, PrpC), with PrpC the total number of items.
	''' </summary>
	Public BodyPx As Integer
	Public EBodyPx As Integer
	Public TailPx As Integer
	Public PrpC As Integer
	Public Extension As Object
	Public WL As Object
	''' <summary>
	''' 尢 has 21 slots, indexes 0 to 20, but 尠 throws once pxStackDepth reaches 20, so at most 20
	''' saved Px values are held at a time.
	''' </summary>
	Private Const PxStackLimit As Integer = 20
	Friend 尢(20) As Integer
	Private pxStackDepth As Integer = 0
	''' <summary>
	''' CountMissing sets 對 to the first missing item that can take focus and 專 to the first missing
	''' item of any kind; CompleteCheck starts both at -1. IsError also writes 對.
	''' </summary>
	Friend 對 As Integer
	Friend 專 As Integer
	''' <summary>
	''' 娚 sets this to Mode; InitValBd, InitValEd and ClearDeHelper reset it to 0.
	''' </summary>
	Public InitValStatus As Integer
	Friend 寳 As Boolean = False
	''' <summary>
	''' Starts as MODE_Indicate. In that mode ClearDe and ClearDeAndInOutMode only call Beep and
	''' return.
	''' </summary>
	Public Mode As Integer = 3

	''' <summary>
	''' ChOprtLater accepts these mode numbers; any other value that differs from the current Mode
	''' throws.
	''' </summary>
	Public Const MODE_Append As Integer = 1
	Public Const MODE_AppendCurrent As Integer = 15
	Public Const MODE_AppendWithoutHead As Integer = 16
	Public Const MODE_Select As Integer = 2
	Public Const MODE_SelectClear As Integer = 25
	Public Const MODE_Indicate As Integer = 3
	Public Const MODE_Update As Integer = 4

	''' <summary>
	''' Result of the most recent check in 妛. RunCheckCore returns it unchanged when it skips the
	''' hook, and RecalcCheckItem throws 71797 if 妛's return value differs from it.
	''' </summary>
	Protected CheckCode As Integer
	''' <summary>
	''' Receives the mode that ChOprtLater accepted outside recalculation.
	''' </summary>
	Friend 寶 As Integer
	Protected MainFormFile As String = String.Empty
	''' <summary>
	''' When True, kind 1 in mx and mr is True whenever DerivedOrigin is non-empty, whatever the
	''' mode.
	''' </summary>
	Friend 寰 As Boolean = False
	''' <summary>
	''' Set by 妛 on a successful check: False only when the value did not change and the item had no
	''' earlier error code (寥 = 0). It is passed to 賺 and gates kinds 9 and 10 in mx and mr.
	''' </summary>
	Friend 寫 As Boolean
	''' <summary>
	''' Working value during a check: 妛 puts the prepared value here, the check hooks may replace
	''' it, and 妛 reads it back afterwards as the value to store.
	''' </summary>
	Protected Friend sy As Object
	Private valueUnchanged As Boolean
	''' <summary>
	''' The item's error code (噬) as it stood when 妛 began; 寫 and the unchanged-value early return
	''' depend on it being 0.
	''' </summary>
	Friend 寥 As Integer
	''' <summary>
	''' Bit set built by 孺 and cleared by 斈, reset to 0 at the start of 妛. The constants that follow
	''' are the powers of two 1 to 1024 that match the flags 妛 passes to 孺, including
	''' MODE_AppendWithoutHead, whose value 16 equals 寔.
	''' </summary>
	Friend 寞 As Short
	Friend Const 寢 As Short = 1
	Friend Const 實 As Short = 2
	Friend Const 寤 As Short = 4
	Friend Const 寐 As Short = 8
	Friend Const 寔 As Short = 16
	Friend Const 寉 As Short = 32
	Friend Const 寇 As Short = 64
	Friend Const 寃 As Short = 128
	Friend Const 宸 As Short = 256
	Friend Const 宦 As Short = 512
	Friend Const 它 As Short = 1024
	''' <summary>
	''' Cleared at the start of 妛, so it only holds an object passed to BackToLocalWith during the
	''' current check.
	''' </summary>
	Friend 宀 As Object
	''' <summary>
	''' RecalcCheckItem stores here the Px and error code of the latest item whose recalculation
	''' check failed.
	''' </summary>
	Friend 學 As Integer
	Friend 孵 As Integer
	''' <summary>
	''' 屮 sets it to "(InitVal)" after the head items are initialised.
	''' </summary>
	Public DerivedFrom As String = String.Empty
	Public SetDerivedOrigin As String = String.Empty
	Public SetDerivedFrom As String = String.Empty
	Public DerivedCanceled As Boolean = False
	Public MyTitle As String = String.Empty
	Protected Friend MyTool As String

	Public myFormHook As Object

	Public myPath As String
	Public MyBinPath As String

	''' <summary>
	''' The root's CurrentFormBase and CurrentFormBaseId track the form base most recently attached;
	''' 崑 saves the earlier pair into the child's SavedFormBase fields before it overwrites them.
	''' </summary>
	Public CurrentFormBaseId As Integer = -1
	Public CurrentFormBase As FormBase
	''' <summary>
	''' 直前の FormBaseId
	''' </summary>
	''' <remarks></remarks>
	Protected SavedFormBaseId As Integer = -1
	''' <summary>
	''' 直前の FormBase
	''' </summary>
	''' <remarks></remarks>
	Protected SavedFormBase As FormBase

	''' <summary>
	''' The parent's Form for a child, Nothing for a root; being ReadOnly it can only be set in the
	''' constructor.
	''' </summary>
	Friend ReadOnly 孳 As System.Windows.Forms.Form
	Friend 孰 As CommonBase
	Friend 孩 As String
	''' <summary>
	''' Allocated by n9 with PrpC entries and read through nb, which throws 85370 for a Px outside 0
	''' to PrpC - 1.
	''' </summary>
	Private itemTable() As ItemBase
	''' <summary>
	''' One scratch ItemBase per column, body columns first and extra-body columns after them at
	''' offset BodyV. 塒 copies a row into it and 堽 restores a row from it.
	''' </summary>
	Friend 孥() As ItemBase
	''' <summary>
	''' ApplyBlockOptions adds this to an item's negative 噫 when position 9 of 婬 is "1".
	''' </summary>
	Friend Const 孛 As Short = 500

	Friend 孚 As Boolean = False
	Friend 孕 As Boolean
	Protected RunOptionProjOptimizeCaTransfer As Boolean
	Friend 孑 As Boolean
	Friend 孀 As Boolean
	Friend 孅 As Boolean
	Friend 孃 As Boolean
	Friend 嬾 As Boolean
	Friend 嬶 As Boolean
	Friend 嬪 As Boolean
	Friend 嫐 As Boolean
	Friend 嬲 As Boolean
	Friend 嬖 As Boolean
	Friend 嬋 As Boolean = False
	Friend 嬌 As Boolean = False
	Friend 嫻 As Boolean
	Friend 嫺 As Boolean
	Friend 嫖 As Boolean
	Friend 嫩 As Boolean
	Friend 嫦 As Boolean
	Friend 嫗 As Boolean
	Friend 嫣 As Boolean
	Friend 媽 As Boolean
	Friend 嫂 As Boolean
	Friend Const 嫋 As Boolean = False
	Friend Const 媾 As Boolean = False
	Protected Friend RunOptionOptimizeLevel As Integer

	Friend 媼 As Boolean
	Friend 媚 As Boolean
	Friend 婪 As Boolean = False
	Friend 婢 As Boolean = False
	Friend 娶 As Boolean = False
	Friend 娵 As Boolean = False
	Friend 婉 As Boolean = False
	''' <summary>
	''' Option characters read by position: ApplyBlockOptions tests positions 8 and 9 with DOPL.祓,
	''' and CountMissing tests DOPL.祟 of the whole string.
	''' </summary>
	Friend 婬 As String = "0100000000"

	Protected Friend RunOptionSpecSubID As String = String.Empty '特殊製品群のコード。

	Protected Prohibited As Boolean = False '禁止されているオペレーションを行った
	''' <summary>
	''' n3 loads one Smr line here and GetSmrPrm consumes it token by token from the front.
	''' </summary>
	Private smrBuffer As String

	Friend Const 娟 As Short = 100
	Friend Const 娥 As Short = 200
	Friend Const 姚 As Short = 300
	Friend Const 姙 As Short = 400
	Friend Const 妍 As Short = 500
	Friend Const 姜 As Short = 600
	Friend Const 姨 As Short = 700
	Friend Const 姆 As Short = 900
	Friend Const 妲 As Short = 1000
	Friend Const 妣 As Short = 1100
	Friend Const 侫 As Short = 1200
	Friend Const 佞 As Short = 1300
	Friend Const 妝 As Short = 1400
	Friend Const 妁 As Short = 1500
	Friend Const 奸 As Short = 1600
	Friend Const 奩 As Short = 1700
	Friend Const 奬 As Short = 1800
	Friend Const 奧 As Short = 1900
	Friend Const 奠 As Short = 2000
	Friend Const 奢 As Short = 2100
	Friend Const 奘 As Short = 2300
	Friend Const 奚 As Short = 2500
	Friend Const 奎 As Short = 2600
	Friend Const 奐 As Short = 2800
	Friend Const 奕 As Short = 3000
	Friend Const 竒 As Short = 3100
	Friend Const 夾 As Short = 3400
	Friend Const 夸 As Short = 3500
	Friend Const 夲 As Short = 3600
	Friend Const 夭 As Short = 4100
	Friend Const 夬 As Short = 4200
	Friend Const 夥 As Short = 4300
	Friend Const 梦 As Short = 4400
	Friend Const 夛 As Short = 4500
	Friend Const 夐 As Short = 4600
	Friend Const 夊 As Short = 4700
	Friend Const 夂 As Short = 4800
	Friend Const 壽 As Short = 4900
	Friend Const 壼 As Short = 5000
	Friend Const 壻 As Short = 5100
	Friend Const 壹 As Short = 5200

	Friend Const 壺 As Byte = 1
	Friend Const 壯 As Byte = 4
	Friend Const 壟 As Byte = 2
	Friend Const 壤 As Byte = 3
	Friend Const 壜 As Byte = 12
	Friend Const 壥 As Byte = 13
	Friend Const 壘 As Byte = 21
	Friend Const 壙 As Byte = 22

	''' <summary>
	''' Kept on the root only: a linked list of descendants sorted by ascending 墸 id, with 壅 holding
	''' its length. 崑 inserts into it and 屎 removes from it.
	''' </summary>
	Friend 壓 As FormSuper.descendantList
	Friend 壅 As Integer
	''' <summary>
	''' Lowest row index that 墫 and 墹 (body) or 墟 and 墅 (extra body) consider; 塰 lowers it by one
	''' when a row below it is deleted.
	''' </summary>
	Friend 壞 As Integer = 0
	Friend 墺 As Integer = 0

	''' <summary>
	''' Head and tail of a FIFO queue of PropertyBlock nodes: 埖 appends at PbTail and 堊 removes from
	''' PbHead.
	''' </summary>
	Private PbHead As FormSuper.PropertyBlock = Nothing
	Private PbTail As FormSuper.PropertyBlock = Nothing

	Friend Const 堝 As Byte = 32
	Friend Const 堙 As Byte = 16
	Friend Const 堋 As Byte = 1
	Friend Const 埣 As Byte = 0

	#End Region

	Public MustOverride Sub EmergencyExit()

	Public MustOverride Sub RecalcAll()
	Public MustOverride Sub RecalcHd()
	Public MustOverride Sub RecalcBd()
	Public MustOverride Sub RecalcBdDe()
	Public MustOverride Sub RecalcEd()
	Public MustOverride Sub RecalcEdDe()
	Public MustOverride Sub RecalcTl()

	Protected MustOverride Sub SetMode(ByVal pm_Mode As Integer)

	''' <summary>
	''' n3 passes each malformed-field message here and then carries on with a fallback value for
	''' that field.
	''' </summary>
	Friend MustOverride Sub 貳(ByVal pm_Message As String)

	Protected MustOverride Function n1() As String

	''' <summary>
	''' 跟 and 跼 decide whether the row helpers 塹, 堽, 塒, 毀 and 塰 act on the body section and on the
	''' extra-body section respectively.
	''' </summary>
	Friend MustOverride Function 跫() As Boolean
	Friend MustOverride Function 跟() As Boolean
	Friend MustOverride Function 跣() As Boolean
	Friend MustOverride Function 跼() As Boolean
	Friend MustOverride Sub 踈()

	''' <summary>FormSuperの初期化。
	''' </summary>
	''' <param name="pm_Parent">親の FormBase。</param>
	''' <param name="pm_Form">自 FormBase を構成する Form。</param>
	''' <remarks></remarks>
	Protected Sub New(ByVal pm_Parent As FormBase, ByVal pm_Form As System.Windows.Forms.Form)
		' Both start as this object; for a child, 崑 then replaces SavedFormBase with the root's
		' earlier current form base.
		CurrentFormBase = CType(Me, FormBase)
		SavedFormBase = CType(Me, FormBase)
		myForm = pm_Form
		parentFB = pm_Parent
		' With no parent this object is its own root: id -1 and an empty descendant list.
		If pm_Parent Is Nothing Then
			baseFB = CType(Me, FormBase)
			孰 = Nothing
			孳 = Nothing
			WL = Nothing
			FormBaseId = -1

			baseFB.CurrentFormBaseId = FormBaseId
			baseFB.CurrentFormBase = CType(Me, FormBase)
			baseFB.壅 = 0
			baseFB.壓 = Nothing
		Else
			' A child shares the root, the common object, the parent's form and WL, then gets an
			' id from 崑.
			baseFB = pm_Parent.baseFB
			孰 = pm_Parent.getCommon()
			孳 = pm_Parent.myForm
			WL = pm_Parent.WL

			' A child may only attach to a root that is not central and has no parent of its own,
			' so the tree is at most two levels deep.
			If baseFB.IsCentralFormBase() Then
				Throw New WorkFrameException("846610,FormSuper")
			End If
			If baseFB Is Nothing Then
				Throw New WorkFrameException("846620,FormSuper")
			End If
			If baseFB.parentFB IsNot Nothing Then
				Throw New WorkFrameException("846630,FormSuper")
			End If

			崑()
		End If

		崔 = True

		'FormHookOption をセットする
		FormHookOption = 0
		' Builds a 51-bit mask: hookIndex 0 to 50 stands for method numbers 101 to 151, each bit
		' is 2^hookIndex and is kept in FormHookBits, and every bit except method 111 (index 10)
		' is set. The result is (2^51 - 1) - 2^10, which needs the Long bit variable because 2^50
		' does not fit in an Integer.
		Dim itemIndex As Integer
		Dim hookBit As Long = 1
		Dim hookIndex As Integer = 0
		Dim itemBit As Long
		While hookIndex <= 50
			Dim methodNo As Integer = hookIndex + 101
			Select Case methodNo
				Case 111
				Case Else
					FormHookOption += hookBit
			End Select

			FormHookBits(hookIndex) = hookBit
			hookBit = hookBit * 2
			hookIndex += 1
		End While

		'ItemHookOption をセットする
		ItemHookOption = 0
		' Same scheme for 44 item hooks numbered 1 to 44: every bit is recorded in ItemHookBits,
		' but numbers 24 to 27, 41 and 42 (indexes 23 to 26, 40 and 41) are left out of
		' ItemHookOption.
		itemBit = 1
		For itemIndex = 0 To 43
			Select Case itemIndex + 1
				Case 24 To 27, 41, 42
				Case Else
					ItemHookOption += itemBit
			End Select

			ItemHookBits(itemIndex) = itemBit
			itemBit = itemBit * 2
		Next
	End Sub

	''' <summary>
	''' Gives this child the smallest id not yet used in the root's sorted list, makes it the root's
	''' current form base and inserts its node in order. For ids 0, 1, 3 the walk finds index 2
	''' below 3 and picks 2; for ids 0, 1, 2 it runs off the end and picks 3; an empty list gives 0.
	''' </summary>
	Friend Sub 崑()
		Dim newId As Integer = -1
		Dim entry As descendantList
		Dim index As Integer
		Dim node As descendantList

		If baseFB.壓 Is Nothing Then
			newId = 0
		Else
			index = 0
			node = baseFB.壓
			While node IsNot Nothing
				' Because the list is sorted, the first position whose id is larger than its index
				' is a gap, and that index is the free id.
				If newId < 0 AndAlso index < node.墸 Then
					newId = index
				End If
				index += 1
				node = node.墮
				If newId < 0 AndAlso node Is Nothing Then
					newId = index
					Exit While
				End If
			End While
		End If

		If newId = -1 Then
			Throw New WorkFrameException("846695,setParentFBHelper")
		End If

		FormBaseId = newId
		' The root's previous current pair is saved before this child becomes current, so the
		' earlier form base can be found again later.
		SavedFormBaseId = baseFB.CurrentFormBaseId
		SavedFormBase = baseFB.CurrentFormBase
		baseFB.CurrentFormBaseId = FormBaseId
		baseFB.CurrentFormBase = CType(Me, FormBase)

		Dim nextNode As descendantList
		Dim prevNode As descendantList
		baseFB.壅 += 1

		entry = New descendantList(FormBaseId, CType(Me, FormBase))
		' Sorted insert: a new smallest id becomes the head; otherwise the walk stops before the
		' first node with a larger id, or appends at the end.
		If baseFB.壓 Is Nothing Then
			baseFB.壓 = entry
		ElseIf FormBaseId < baseFB.壓.墸 Then
			entry.墮 = baseFB.壓
			baseFB.壓 = entry
		Else
			prevNode = baseFB.壓
			nextNode = prevNode.墮
			Do
				If nextNode Is Nothing Then
					prevNode.墮 = entry
					Exit Do
				End If
				If FormBaseId < nextNode.墸 Then
					entry.墮 = nextNode
					prevNode.墮 = entry
					Exit Do
				End If
				prevNode = nextNode
				nextNode = prevNode.墮
			Loop
		End If
	End Sub

	''' <summary>
	''' Overridable hook that n2 calls after padding the command strings and before it validates
	''' them.
	''' </summary>
	Protected Overridable Sub NormarizeItemMapHelper()
	End Sub

	''' <summary>
	''' Overridable hook run as the last step of 屮.
	''' </summary>
	Friend Overridable Sub 貲()
	End Sub

	''' <summary>
	''' Returns the palette set of the item at pm_Px and throws for a Px outside 0 to PrpC - 1.
	''' </summary>
	Public Function GetCLs(ByVal pm_Px As Integer) As Integer
		If pm_Px >= 0 And pm_Px < PrpC Then
			GetCLs = nb(pm_Px).GetCLs()
		Else
			Throw New WorkFrameException("｢パラメタの誤り (GetCLs)｣")
		End If
	End Function

	''' <summary>
	''' Validates the palette number (0 to 100) before the Px, so a bad palette is reported even
	''' when the Px is also wrong.
	''' </summary>
	Public Sub SetCLs(ByVal pm_Px As Integer, ByVal pm_Palettes As Integer)
		疚("SetCLs")
		If pm_Palettes < 0 OrElse pm_Palettes > 100 Then
			Throw New WorkFrameException("｢パラメタ 'パレット番号の組' の誤り (SetCLs)｣")
		End If
		If pm_Px >= 0 AndAlso pm_Px < PrpC Then
			nb(pm_Px).SetCLs(pm_Palettes)
		Else
			Throw New WorkFrameException("｢パラメタ '論理項目インデックス' の誤り (SetCLs)｣")
		End If
	End Sub

	''' <summary>
	''' The Overridable members from here on do nothing in this class, and the functions return
	''' fixed defaults. The shared code calls them at fixed points, for example 贔 before each row is
	''' initialised, 贖 for each item in ApplyBlockOptions and 賍 after a failed recalculation check.
	''' </summary>
	Friend Overridable Sub 貮(ByVal pm_Item As ItemBase)
	End Sub

	Friend Overridable Sub 貶(ByVal pm_De As Integer, ByVal pm_Flag As Boolean)
	End Sub

	Friend Overridable Sub 賈(ByVal pm_De As Integer, ByVal pm_Flag As Boolean)
	End Sub

	Friend Overridable Sub 賁(ByVal pm_De As Integer, ByVal pm_Flag As Boolean)
	End Sub

	Friend Overridable Sub 賤()
	End Sub

	Friend Overridable Sub 賣(ByVal pm_Kind As Byte)
	End Sub

	Friend Overridable Sub 賚(ByVal pm_Kind As Integer, ByVal pm_Status As Short)
	End Sub

	Friend Overridable Sub 賽(ByVal pm_Kind As Integer, ByVal pm_Status As Short)
	End Sub

	''' <summary>
	''' 妛 calls this with code 4100 (entry) or 3600 (recalculation) for columns marked "D" in zl
	''' under RunOptionLocalPiece; this default returns 0.
	''' </summary>
	Friend Overridable Function 賺(ByVal pm_Code As Short, ByVal pm_Qx As Short, ByVal pm_Changed As Boolean, ByVal pm_Recalc As Boolean) As Integer
		Dim result As Integer = 0
		賺 = result
	End Function

	Friend Overridable Function 賻(ByVal pm_Code As Short, ByVal pm_Value As Integer) As Integer
		Dim result As Integer = 0
		賻 = result
	End Function

	''' <summary>
	''' Returns a linked Px for pm_Px; the default -1 means none, and 毀 and 塋 skip the link handling
	''' for any negative result.
	''' </summary>
	Friend Overridable Function 贄(ByVal pm_Px As Integer) As Integer
		Dim result As Integer = -1
		贄 = result
	End Function

	Friend Overridable Sub 贅(ByVal pm_WithoutHead As Boolean)
	End Sub

	''' <summary>
	''' The central paths of InitValBd, InitValEd and ClearDeHelper call this with a section code
	''' before the shared row work.
	''' </summary>
	Friend Overridable Sub 贊(ByVal pm_Kind As Byte, ByVal pm_Value As Integer)
	End Sub

	Friend Overridable Function 贇(ByVal pm_Name As String, ByVal pm_Index As Integer, ByVal pm_Text As String, ByVal pm_Value As Object) As Integer
		Dim result As Integer = 0
		贇 = result
	End Function

	Friend Overridable Sub 贏(ByVal pm_Px As Integer, ByVal pm_Item As ItemBase)
	End Sub

	Friend Overridable Sub 贍(ByVal pm_First As Integer, ByVal pm_Last As Integer, ByVal pm_Value As Integer)
	End Sub

	Friend Overridable Sub 贐(ByVal pm_Kind As Byte)
	End Sub

	Friend Overridable Sub 齎(ByVal pm_First As Integer, ByVal pm_Last As Integer)
	End Sub

	Friend Overridable Sub 贓(ByVal pm_Kind As Byte)
	End Sub

	Friend Overridable Sub 賍(ByVal pm_Px As Integer, ByVal pm_Code As Integer)
	End Sub

	Friend Overridable Sub 贔(ByVal pm_Px As Integer, ByVal pm_Kind As Byte, ByVal pm_Value As Integer)
	End Sub

	Friend Overridable Sub 贖(ByVal pm_Item As ItemBase)
	End Sub

	Friend Overridable Sub 赧(ByVal pm_Px As Integer)
	End Sub

	Friend Overridable Sub 赭()
	End Sub

	Friend Overridable Sub 赱(ByVal pm_First As Boolean, ByVal pm_Second As Boolean)
	End Sub

	Friend Overridable Sub 赳(ByVal pm_First As Boolean, ByVal pm_Second As Boolean)
	End Sub

	Friend Overridable Sub 趁()
	End Sub

	Friend Overridable Sub 趙(ByVal pm_Px As Integer, ByVal pm_Item As ItemBase, ByVal pm_Flag As Boolean)
	End Sub

	Friend Overridable Sub 跂(ByVal pm_WithoutHead As Boolean, ByVal pm_Flag As Boolean)
	End Sub

	Friend Overridable Sub 趾()
	End Sub

	''' <summary>
	''' Counts calls during the derived step of 妛; a count above zero afterwards makes 妛 set flag
	''' 1024.
	''' </summary>
	Protected Sub n7()
		derivedCallCount = derivedCallCount + 1
	End Sub

	''' <summary>
	''' Second setup step: stores the nine colours, pads the command strings, checks that zc's first
	''' character agrees with the repeat marks, builds a per-section summary of zg, then runs 趺 and
	''' applies the "ncs" and 孀 options. 瘴 must already be set by 婀, because 岫 pads to that width.
	''' </summary>
	Protected Sub n2(ByVal pm_Color1 As System.Drawing.Color, ByVal pm_Color2 As System.Drawing.Color, ByVal pm_Color3 As System.Drawing.Color, ByVal pm_Color4 As System.Drawing.Color, ByVal pm_Color5 As System.Drawing.Color, ByVal pm_Color6 As System.Drawing.Color, ByVal pm_Color7 As System.Drawing.Color, ByVal pm_Color8 As System.Drawing.Color, ByVal pm_Color9 As System.Drawing.Color)
		ExceptionOfSetFocusLogically = Not (孀)

		瘉 = pm_Color1
		瘍 = pm_Color2
		瘋 = pm_Color3
		痳 = pm_Color4
		痲 = pm_Color5
		痺 = pm_Color6
		痰 = pm_Color7
		瘁 = pm_Color8
		痼 = pm_Color9

		' Fixed widths: za to 51, zc and zf to 5 and zb to 44 characters.
		za &= DOPL.諢("-"c, 51 - za.Length)
		zc &= DOPL.諢("-"c, 5 - zc.Length) 'ZC
		zf &= DOPL.諢("-"c, 5 - zf.Length)
		zb &= DOPL.諢("-"c, 44 - zb.Length)
		' Padding every per-column string to 瘴 characters keeps DOPL.祕 reads at any Qx inside the
		' string.
		zg = 岫(zg) 'ZG
		zm = 岫(zm) 'ZM
		zh = 岫(zh) 'ZH
		zj = 岫(zj) 'ZJ
		zk = 岫(zk) 'ZK
		zl = 岫(zl) 'ZL
		zn = 岫(zn) 'ZN
		zo = 岫(zo) 'ZO
		zp = 岫(zp) 'ZP
		zq = 岫(zq) 'ZQ
		zv = 岫(zv) 'ZV
		zt = 岫(zt) 'ZT
		zw = 岫(zw) 'ZW
		z8 = 岫(z8) 'Z8
		zz = 岫(zz) 'ZZ
		z7 = 岫(z7)

		NormarizeItemMapHelper()

		' Scans zc positions 1 to 4: any "R" wins, otherwise any "r" is kept, otherwise "-".
		' Position 0 must equal that result or 47710 is thrown; for example an "r" and an "R"
		' among positions 1 to 4 require an "R" at position 0.
		Dim mark As Char = "-"c
		Dim position As Integer = 1
		Dim summary As String
		While position < 5
			Select Case DOPL.祕(zc, position)
				Case "R"c
					mark = "R"c
				Case "r"c
					If mark <> "R"c Then
						mark = "r"c
					End If
			End Select

			position += 1
		End While
		If DOPL.祕(zc, 0) <> mark Then
			Throw New WorkFrameException("47710,n2")
		End If

		' Builds four merged marks from the zg ranges in the order head, tail, body, extra body;
		' each range uses MergeRepeatMark, so any "D" gives "R" and a "d" alone gives "r".
		mark = "-"c
		position = 0
		While position < HeadV
			mark = MergeRepeatMark(DOPL.祕(zg, position), mark)
			position += 1
		End While
		summary = String.Empty & mark

		mark = "-"c
		position = HeadV + BodyV + EBodyV
		While position < HeadV + BodyV + EBodyV + TailV
			mark = MergeRepeatMark(DOPL.祕(zg, position), mark)
			position += 1
		End While
		summary &= mark

		mark = "-"c
		position = HeadV
		While position < HeadV + BodyV
			mark = MergeRepeatMark(DOPL.祕(zg, position), mark)
			position += 1
		End While
		summary &= mark

		mark = "-"c
		position = HeadV + BodyV
		While position < HeadV + BodyV + EBodyV
			mark = MergeRepeatMark(DOPL.祕(zg, position), mark)
			position += 1
		End While
		summary &= mark

		If Not (zc.Equals(DOPL.祕(zc, 0) & summary)) Then
		End If

		趺()

		' The "ncs" special-product code turns on 婪 and 婢.
		If RunOptionSpecSubID.Equals("ncs") Then
			婪 = True
			婢 = True
		End If

		If 孀 Then
			DOPL.舩 = 1
		End If
	End Sub

	Friend Overridable Sub 趺()
	End Sub

	''' <summary>
	''' Pads pm_Text with "-" by 瘴 minus its length, so each per-column string gets one character
	''' per Qx.
	''' </summary>
	Friend Function 岫(ByVal pm_Text As String) As String
		Dim result As String = pm_Text & DOPL.諢("-"c, 瘴 - pm_Text.Length)
		岫 = result
	End Function

	''' <summary>
	''' Folds one repeat mark into the running result: "D" always gives "R", "d" gives "r" unless
	''' "R" was already reached, and anything else keeps the current value, so once "R" is reached
	''' it stays.
	''' </summary>
	Private Function MergeRepeatMark(ByVal pm_Mark As Char, ByVal pm_Current As Char) As Char
		Dim result As Char
		Select Case pm_Mark
			Case "D"c
				result = "R"c
			Case "d"c
				If pm_Current <> "R"c Then
					result = "r"c
				Else
					result = pm_Current
				End If
			Case Else
				result = pm_Current
		End Select
		MergeRepeatMark = result
	End Function

	''' <summary>
	''' Asks to change the operating mode from inside a hook. It throws unless called in a cursor,
	''' relation-check or 瘢 context, or, with 孀, inside the driver; 赭 runs before each throw.
	''' Recalculation returns True without recording anything. For a different mode, a True answer
	''' from 譽 for the matching request name refuses the change and returns False. Otherwise the
	''' mode goes into 寶.
	''' </summary>
	Public Function ChOprtLater(ByVal pm_Mode As Integer) As Boolean
		疚("ChOprtLater")
		If Not (InCursorHook) AndAlso Not (InRelCheckHookMethod) AndAlso Not (瘢) Then
			If 孀 Then
				If Not (InDriver) Then
					赭()
					Throw New WorkFrameException("｢フックメソッド Response または Check 類または RelCheck 類または Derived 類の中でないので使用できません (ChOprtLater)｣")
				End If
			Else
				赭()
				Throw New WorkFrameException("｢フックメソッド Response または Check 類または RelCheck 類の中でないので使用できません (ChOprtLater)｣")
			End If
		End If

		If RecalcMode Then
			Return True
		End If

		' A value equal to the current Mode is accepted without the Select, so it is not checked
		' against the known modes.
		If pm_Mode <> Mode Then
			Select Case pm_Mode
				Case MODE_Append
					If 譽("AppendC") Then
						Return False
					End If
				Case MODE_AppendCurrent
					' AppendCurrent skips the "AppendC" query when the form is already in
					' MODE_Append; AppendWithoutHead has no query.
					If Mode <> MODE_Append AndAlso 譽("AppendC") Then
						Return False
					End If
				Case MODE_AppendWithoutHead
				Case MODE_Select
					If 譽("SelectCm") Then
						Return False
					End If
				Case MODE_SelectClear
					If 譽("SelectCm") Then
						Return False
					End If
				Case MODE_Indicate
					If 譽("Indicate") Then
						Return False
					End If
				Case MODE_Update
					If 譽("UpdateC") Then
						Return False
					End If
				Case Else
					Throw New WorkFrameException("｢パラメタの誤り (ChOprtLater)｣")
			End Select
		End If

		寶 = pm_Mode

		Return True
	End Function

	''' <summary>
	''' Checks and stores one entered value for the item at pm_Px and returns its check code (0 on
	''' success). It normalises the value by item kind, runs the checks chosen by zn, reads the
	''' possibly replaced value back from sy, then either runs derived processing or, on a nonzero
	''' code, restores the previous value and sets StatusC to 2. pm_OldStatus is the status to
	''' restore, pm_SkipIfSame allows the same-value shortcut and pm_FromInsert marks entries made
	''' by row insertion; each outcome is recorded as bits in 寞.
	''' </summary>
	Friend Function 妛(ByVal pm_Px As Integer, ByVal pm_Value As Object, ByVal pm_OldStatus As Short, ByVal pm_SkipIfSame As Boolean, ByVal pm_FromInsert As Boolean) As Integer
		畆 = False

		' The shared Qx, PxDe and PxEDe are set first because the check and derived hooks read
		' them.
		Qx = GetQxFromPx(pm_Px)
		PxDe = BodyV * De
		PxEDe = EBodyV * De

		Dim isCheckC As Boolean
		Dim isCheckR As Boolean
		Dim item As ItemBase = nb(pm_Px)
		Dim oldStatusC As Short = item.StatusC
		Dim oldStatusBase As Short = item.嚔
		Dim anyCheck As Boolean
		Dim checkSkipped As Boolean
		Dim statusKept As Boolean
		Dim result As Integer
		' Statuses captured on entry let the recalculation branches below tell whether anything
		' changed.
		Dim oldExStatus As Short = item.ExStatus

		宀 = Nothing
		寞 = 0
		寥 = item.噬

		Dim tpValue As Object
		Dim tpText As String
		Dim checkKind As Short
		Dim trimZero As Boolean
		Dim atLastRow As Boolean
		Dim panelNo As Integer
		Dim itemName As String
		Dim checkType As Char
		Dim isCheckK As Boolean

		' Normalises the input: a value 哢 accepts passes through with empty text; integers,
		' decimals and booleans get a text form, and a 嚆 of 1 on a numeric item throws. Strings
		' get character casing and are cut to MaxLength display width, keeping the right part when
		' 嚀 is 1 and the left part when 0; with width-1 characters and MaxLength 4, "ABCDEF"
		' becomes "CDEF" or "ABCD".
		If item.哢(pm_Value) Then
			tpValue = pm_Value
			tpText = String.Empty
		ElseIf item.咥() Then
			tpValue = pm_Value
			tpText = DOPL.誥(CType(tpValue, WrpInteger).intValue())
			If item.嚆 = 1 Then
				Throw New WorkFrameException("71725,CheckMain")
			End If
		ElseIf item.咸() Then
			tpValue = pm_Value
			tpText = CType(tpValue, WrpDecimal).toString()
			If item.嚆 = 1 Then
				Throw New WorkFrameException("71726,CheckMain")
			End If
		ElseIf item.咢() Then
			tpValue = pm_Value
			If CType(tpValue, WrpBoolean).booleanValue() Then
				tpText = "1"
			Else
				tpText = "0"
			End If
		Else '文字属性
			tpValue = item.CalculateCharacterCasing(CStr(pm_Value))
			tpText = CStr(tpValue)
			If item.嚀 = 1 AndAlso item.MaxLength > 0 AndAlso LenWid(tpText) > item.MaxLength Then
				tpValue = RightWid(tpText, item.MaxLength)
				tpText = CStr(tpValue)
			ElseIf item.嚀 = 0 AndAlso item.MaxLength > 0 AndAlso LenWid(tpText) > item.MaxLength Then
				tpValue = LeftWid(tpText, item.MaxLength)
				tpText = CStr(tpValue)
			End If

			' For 嚆 1 or 6 with a format, the text is formatted and passed through na, so a blank
			' formatted result becomes Nothing.
			If item.嚆 = 1 OrElse item.嚆 = 6 Then
				If item.FormatChr IsNot Nothing AndAlso item.FormatChr.Length <> 0 Then
					Dim formatted As String = item.FormatCHelper(DOPL.禹(tpText))
					tpValue = na(formatted)
				End If
			End If
		End If

		' The check kind comes from the P field that n3 stored in the RepItem; n3 stores 78 for
		' "-" or a malformed field, and RunCheck treats 70 and 73 specially.
		checkKind = getRI(Qx).吼

		' Trailing-zero trimming applies only with 嫐 on, to a decimal item whose format contains
		' "." and ends with "#".
		trimZero = 嫐 AndAlso item.咸() AndAlso DOPL.秕(item.FormatChr, ".") > 0 AndAlso item.FormatChr.EndsWith("#")

		' The section number (1 head, 3 body, 5 extra body, 7 tail, -1 past the end) must match
		' what ComLib.蕈 derives from the column name, or 71730 is thrown.
		atLastRow = False
		If pm_Px < BodyPx Then
			panelNo = 1
		ElseIf pm_Px < EBodyPx Then
			panelNo = 3
			If 崗 > 0 AndAlso De = LastDe Then
				Throw New WorkFrameException("71727,CheckMain")
			End If
			' The append row is the last row (De = LastDe) of an item for which 唸 holds, and only
			' for direct entry, not insertion or recalculation.
			atLastRow = De = LastDe AndAlso item.唸() AndAlso 崗 < 0 AndAlso Not pm_FromInsert AndAlso Not RecalcMode
		ElseIf pm_Px < TailPx Then
			panelNo = 5
			If 崕 > 0 AndAlso De = LastEDe Then
				Throw New WorkFrameException("71728,CheckMain")
			End If
			atLastRow = De = LastEDe AndAlso item.唸() AndAlso 崕 < 0 AndAlso Not pm_FromInsert AndAlso Not RecalcMode
		ElseIf pm_Px < PrpC Then
			panelNo = 7
		Else
			panelNo = -1
		End If

		itemName = getRI(Qx).RepItemName
		If ComLib.蕈(itemName) <> panelNo Then
			Throw New WorkFrameException("71730,CheckMain")
		End If

		' On the append row an initial text (saved by SaveInitialText) must exist; an empty entry
		' there only sets flag 1 and returns 0 without storing anything.
		If atLastRow AndAlso pm_Px >= BodyPx AndAlso pm_Px < TailPx Then
			If item.噤 Is Nothing Then
				Throw New WorkFrameException("71733,CheckMain") '初期値を設定してください
			End If
			If item.哢(tpValue) Then
				孺(1)
				CheckCode = 0
				Return CheckCode
			End If
		End If

		' Decodes the check-type mark of this column into the K, C and R switches; with none of
		' them set, only the "-" check runs later.
		checkType = DOPL.祕(zn.ToUpper(), Qx)

		isCheckK = False
		isCheckC = False
		isCheckR = False
		Select Case checkType
			Case "K"c
				isCheckK = True
			Case "B"c, "H"c, "P"c
				isCheckC = True
				isCheckR = True
			Case "C"c
				isCheckC = True
			Case "R"c
				isCheckR = True
		End Select

		anyCheck = isCheckK OrElse isCheckC OrElse isCheckR
		checkSkipped = False
		statusKept = False

		' Same-value shortcut: a C-checked item with no stored error (or without 孀) that receives
		' its current value skips storing it. Outside recalculation a StatusC of 1 reverts to 嚔
		' and flag 16 or 8 is set by status. It returns 0 unless zj or zl marks the column, in
		' which case checking continues with checkSkipped.
		If isCheckC Then
			If item.噬 = 0 OrElse Not 孀 Then
				If pm_SkipIfSame AndAlso item.唹(tpValue, item.cuVal) Then
					If Not RecalcMode Then
						If 孀 Then
							item.TpStr = item.蹂(item.cuVal)
							item.Incoherent = True
							孺(2)
						End If

						statusKept = pm_OldStatus = item.StatusC
						If item.StatusC = 1 Then
							item.StatusC = item.嚔
							item.Incoherent = True
						End If
						If item.StatusC >= 6 Then
							孺(MODE_AppendWithoutHead)
						Else
							孺(8)
						End If
					End If

					CheckCode = 0

					If DOPL.祕(zj, Qx) <> "-"c OrElse DOPL.祕(zl, Qx) <> "-"c Then
						checkSkipped = True
					Else
						Return CheckCode
					End If
				End If
			End If
		End If

		' Shifts the value history: exVal gets the current value and ExStatus gets 嚔, while 喙
		' keeps the earlier ExStatus; the saved fields allow undoing this.
		savedExVal = item.exVal
		item.喙 = item.ExStatus
		savedExStatus = item.ExStatus
		item.exVal = item.cuVal
		savedCuVal = item.cuVal
		item.ExStatus = item.嚔

		' For items where 咬 is false, an empty value becomes MaxLength spaces from 堡 and
		' right-aligned (嚀 = 1) short text is left-padded; with MaxLength 5, "AB" gets three
		' leading spaces. na turns an all-blank result into Nothing.
		If item.啀() OrElse 孀 Then
			If Not item.咬() Then
				'今回入力が不足していれば、不足分を空白によりおぎなう。
				If item.哢(tpValue) Then
					tpValue = na(堡(item.MaxLength))
				ElseIf item.嚀 = 1 AndAlso LenWid(tpText) < item.MaxLength Then
					tpValue = na(堡(item.MaxLength - LenWid(tpText)) & tpText)
				End If
			End If
		End If

		' With 媼 during recalculation an equal value is not reassigned, and the item is marked
		' Incoherent only if one of its statuses changed since entry.
		If RecalcMode AndAlso 媼 AndAlso item.唹(item.cuVal, tpValue) Then
			If item.StatusC <> oldStatusC OrElse item.嚔 <> oldStatusBase OrElse item.ExStatus <> oldExStatus Then
				item.Incoherent = True
			End If
		Else
			item.cuVal = tpValue
			item.Incoherent = True
		End If

		If Not RecalcMode Then
			孺(512)
		End If

		' Exposes the candidate value to the check hooks; it is read back after all checks.
		sy = tpValue

		' C check: with 孀, recalculation reuses the stored 噬; without 孀, recalculation gives 0;
		' outside recalculation the check runs. The fifth argument, trimZero here, lets
		' RunCheckCore skip the hook when exVal already equals sy.
		If isCheckC AndAlso Not checkSkipped Then
			If 孀 Then
				If RecalcMode Then
					CheckCode = item.噬
				Else
					CheckCode = RunCheck(item, "C"c, pm_Px, checkKind, trimZero, tpText)
				End If
			ElseIf RecalcMode Then
				CheckCode = 0
			Else
				CheckCode = RunCheck(item, "C"c, pm_Px, checkKind, trimZero, tpText)
			End If
		End If

		' R check: it always runs in recalculation. Outside it, an item with only the R check
		' takes the stored 噬 under 孀, or 0 otherwise.
		If isCheckR Then
			If 孀 Then
				If RecalcMode Then
					CheckCode = RunCheck(item, "R"c, pm_Px, checkKind, trimZero, tpText)
				ElseIf Not isCheckC AndAlso Not isCheckK Then
					CheckCode = item.噬
				End If
			ElseIf RecalcMode Then
				CheckCode = RunCheck(item, "R"c, pm_Px, checkKind, trimZero, tpText)
			ElseIf Not isCheckC AndAlso Not isCheckK Then
				CheckCode = 0
			End If
		End If

		' CheckCode is primed with the stored error code because RunCheckCore returns the current
		' CheckCode when it skips the hook.
		If isCheckK Then
			If 孀 Then
				If item.噬 <> 0 Then
					CheckCode = item.噬
					CheckCode = RunCheck(item, "K"c, pm_Px, checkKind, trimZero, tpText)
				Else
					CheckCode = RunCheck(item, "K"c, pm_Px, checkKind, trimZero, tpText)
				End If
			Else
				CheckCode = RunCheck(item, "K"c, pm_Px, checkKind, trimZero, tpText)
			End If
		End If

		If Not anyCheck Then
			CheckCode = RunCheck(item, "-"c, pm_Px, checkKind, trimZero, tpText)
		End If

		' With 孀 the code is kept in 噬, which the C and R branches reuse on later passes.
		If 孀 Then
			item.噬 = CheckCode
		End If

		' The value comes back from sy, because the check hooks may have replaced it, and string
		' results are re-cased before the same conditional store as above.
		tpValue = sy
		If TypeOf tpValue Is String Then
			tpValue = item.CalculateCharacterCasing(CStr(tpValue))
		End If
		If RecalcMode AndAlso 媼 AndAlso item.唹(item.cuVal, tpValue) Then
			If item.StatusC <> oldStatusC OrElse item.嚔 <> oldStatusBase OrElse item.ExStatus <> oldExStatus Then
				item.Incoherent = True
			End If
		Else
			item.cuVal = tpValue
			item.Incoherent = True
		End If
		' The display text is rebuilt from the stored value, then trimmed when trimZero applies,
		' with the number of trimmable digits worked out from the format characters after ".".
		item.TpStr = item.蹂(item.cuVal)

		If trimZero Then
			item.TpStr = TrimTrailingZeros(item.TpStr, item.MaxLength, item.FormatChr.Length - DOPL.秉(DOPL.秕(item.FormatChr, "."), item.FormatChr, "#") + 1)
		End If

		孺(2)

		' Success branch, also taken on an error when the entry comes from insertion with an old
		' status of 7 or more.
		If CheckCode = 0 OrElse (pm_OldStatus >= 7 AndAlso pm_FromInsert) Then
			If item.唹(savedCuVal, tpValue) Then
				valueUnchanged = True
			Else
				valueUnchanged = False
				item.咼()
			End If

			寫 = Not (valueUnchanged AndAlso 寥 = 0)

			' When the value did not change and the old status (6 or above) is still in force, the
			' shifted history is undone and flag 20 (4 + 16) set, and the method returns before
			' the derived step, outside recalculation only.
			If valueUnchanged Then
				If 寥 = 0 OrElse Not 孀 Then
					If pm_OldStatus >= 6 Then
						If (pm_OldStatus = item.StatusC AndAlso Not checkSkipped) OrElse (statusKept AndAlso checkSkipped) Then
							If Not RecalcMode Then
								item.exVal = savedExVal
								item.ExStatus = savedExStatus
								孺(20)
								Return CheckCode
							End If
						End If
					End If
				End If
			End If

			' The status passed in is reapplied through 嚠 unless it is 0 or the value stayed
			' Nothing with a status other than 1 or 2.
			If tpValue IsNot Nothing OrElse Not valueUnchanged OrElse item.StatusC = 1 OrElse item.StatusC = 2 Then
				If pm_OldStatus <> 0 Then
					item.嚠(pm_OldStatus)
				End If
			End If

			孺(32)

			' Outside recalculation and when 痙 is off, zl's "D" mark triggers relation processing:
			' the local piece 賺 for an exact "D", or 甕(3) for "D" or "d".
			If Not RecalcMode Then
				derivedCallCount = 0
				If Not 痙 Then
					If RunOptionLocalPiece AndAlso DOPL.祕(zl, Qx) = "D"c Then
						賺(4100, CShort(Qx), 寫, RecalcMode)
					ElseIf DOPL.祕(zl.ToUpper(), Qx) = "D"c Then
						PxDe = BodyV * De
						PxEDe = EBodyV * De
						甕(3)
					End If
				End If
				If derivedCallCount > 0 Then
					孺(1024)
				End If

				' Bit 1 of the derived mode drives body derivation through 甃 and bit 2 extra-body
				' derivation through 瓸; for example mode 3 runs both when both sections exist.
				Dim deriveMode As Integer
				Select Case DOPL.祕(zk, Qx)
					Case "-"c, "0"c
						deriveMode = 0
					Case "1"c
						deriveMode = 1
					Case "2"c
						deriveMode = 2
					Case "3"c
						deriveMode = 3
					Case Else
						Throw New WorkFrameException("71729,CheckMain")
				End Select

				Dim derived As Boolean = False
				If (deriveMode And 1) = 1 AndAlso BodyV > 0 Then
					' Derivation is skipped when the old and new values are both empty, and runs
					' only on a changed value unless 孀 is on and a check ran; a nonzero result
					' from the derive call sets flag 256.
					If Not 痙 AndAlso Not (item.哢(tpValue) AndAlso item.哢(savedCuVal)) Then
						If Not item.唹(tpValue, savedCuVal) OrElse (孀 AndAlso anyCheck) Then
							DerivedOrigin = itemName.ToUpper()
							Dim bodyResult As Integer = 甃()
							If bodyResult <> 0 Then
								孺(256)
							End If
							derived = True
						End If
					End If
				End If
				If (deriveMode And 2) = 2 AndAlso EBodyV > 0 Then
					If Not 痙 AndAlso Not (item.哢(tpValue) AndAlso item.哢(savedCuVal)) Then
						If Not item.唹(tpValue, savedCuVal) OrElse (孀 AndAlso anyCheck) Then
							DerivedOrigin = itemName.ToUpper()
							Dim ebodyResult As Integer = 瓸()
							If ebodyResult <> 0 Then
								孺(256)
							End If
							derived = True
						End If
					End If
				End If

				' Final flag: 64 for a StatusC of 3 to 5, 16 when ErrorC is 0 or nothing was
				' derived, otherwise 128.
				If item.StatusC >= 3 AndAlso item.StatusC <= 5 Then
					孺(64)
				ElseIf ErrorC = 0 OrElse Not derived Then
					孺(MODE_AppendWithoutHead)
				Else
					孺(128)
				End If
			ElseIf 嬶 OrElse 婉 Then
				' During recalculation, relation processing still runs when 嬶 or 婉 is on, using
				' code 3600 under the local piece or 甕(1).
				If Not 痙 Then
					If RunOptionLocalPiece AndAlso DOPL.祕(zl, Qx) = "D"c Then
						' Px is moved temporarily to the same column in row De: with BodyPx 10,
						' BodyV 3, Px 14 and De 2 the offset is (14 - 10) Mod 3 = 1, so Px becomes
						' 1 + 10 + 6 = 17 until it is restored.
						Dim savedPx As Integer = Px
						If Px < BodyPx Then
						ElseIf Px < EBodyPx Then
							Dim bodyOffset As Integer = (Px - BodyPx) Mod BodyV
							Px = bodyOffset + BodyPx + BodyV * De
						ElseIf Px < TailPx Then
							Dim ebodyOffset As Integer = (Px - EBodyPx) Mod EBodyV
							Px = ebodyOffset + EBodyPx + EBodyV * De
						End If
						賺(3600, CShort(Qx), 寫, RecalcMode)
						Px = savedPx
					ElseIf DOPL.祕(zl.ToUpper(), Qx) = "D"c Then
						甕(1)
					End If
				End If
			End If

			result = CheckCode
		Else 'CheckCode != 0 の場合
			'エラーによる旧値への復帰
			item.咼()
			' Error branch: the old value and history come back, and StatusC 2 marks the item as
			' holding an error.
			item.cuVal = savedCuVal
			item.Incoherent = True
			item.exVal = savedExVal
			item.ExStatus = savedExStatus
			item.StatusC = 2
			result = CheckCode
		End If

		妛 = result
	End Function

	''' <summary>
	''' Counts "0" characters backwards from position pm_Length, stopping at the first other
	''' character or at pm_MaxCount, and replaces the counted digits with as many characters from 堡;
	''' two trailing zeros followed by a "3" give a count of 2.
	''' </summary>
	Private Function TrimTrailingZeros(ByVal pm_Text As String, ByVal pm_Length As Integer, ByVal pm_MaxCount As Integer) As String
		Dim count As Integer = 0
		While DOPL.祓(pm_Text, pm_Length - count) = "0"c AndAlso count < pm_MaxCount
			count += 1
		End While
		TrimTrailingZeros = DOPL.秬(pm_Text, pm_Length - count) & 堡(count)
	End Function

	''' <summary>
	''' Applies the check-kind rules before the hook: kind 70 returns -1 for an empty value when 唸
	''' holds, 0 for other empty values, -2 when the text width is not exactly MaxLength, and
	''' otherwise runs the hook. Kind 73, or any kind when 孃 is on, keeps the empty-value rules
	''' without the width rule. Other kinds always run the hook.
	''' </summary>
	Private Function RunCheck(ByVal pm_Item As ItemBase, ByVal pm_CheckType As Char, ByVal pm_Px As Integer, ByVal pm_CheckKind As Short, ByVal pm_SkipIfSame As Boolean, ByVal pm_Text As String) As Integer
		Dim result As Integer
		If pm_CheckKind = 70 Then
			If pm_Item.哢(sy) AndAlso pm_Item.唸() Then
				result = -1
			ElseIf pm_Item.哢(sy) Then
				result = 0
			ElseIf LenWid(DOPL.禹(pm_Text)) = pm_Item.MaxLength Then
				result = RunCheckCore(pm_Item, pm_CheckType, pm_Px, pm_SkipIfSame)
			Else
				result = -2
			End If
		ElseIf pm_CheckKind = 73 OrElse 孃 Then
			If pm_Item.哢(sy) AndAlso pm_Item.唸() Then
				result = -1
			ElseIf pm_Item.哢(sy) Then
				result = 0
			Else
				result = RunCheckCore(pm_Item, pm_CheckType, pm_Px, pm_SkipIfSame)
			End If
		Else
			result = RunCheckCore(pm_Item, pm_CheckType, pm_Px, pm_SkipIfSame)
		End If
		RunCheck = result
	End Function

	''' <summary>
	''' Runs hook 畉 for the given check type unless skipping is allowed and exVal already equals sy,
	''' in which case the current CheckCode is returned. Qx and 岔 are restored after the hook
	''' because the hook may move them.
	''' </summary>
	Private Function RunCheckCore(ByVal pm_Item As ItemBase, ByVal pm_CheckType As Char, ByVal pm_Px As Integer, ByVal pm_SkipIfSame As Boolean) As Integer
		Dim result As Integer
		Dim previous As Object = sy

		If Not (pm_SkipIfSame) OrElse Not (pm_Item.唹(pm_Item.exVal, sy)) Then
			Dim savedQx As Integer = Qx
			Dim savedRunPx As Integer = 岔
			岔 = pm_Px

			result = 畉(pm_CheckType)

			岔 = savedRunPx
			Qx = savedQx

			' For a column marked "P" in zo, a zero produced from a value that was Nothing before
			' the check is turned back into Nothing, so an empty item stays empty.
			If DOPL.祕(zo, Qx) = "P"c Then 'パック属性
				If previous Is Nothing AndAlso sy IsNot Nothing Then
					If TypeOf sy Is WrpDecimal Then
						If CType(sy, WrpDecimal).equals(WrpDecimal.valueOf(Decimal.Zero)) Then
							sy = Nothing
						End If
					ElseIf TypeOf sy Is WrpInteger AndAlso CType(sy, WrpInteger).intValue() = 0 Then
						sy = Nothing
					End If
				End If
			ElseIf DOPL.祕(zo, Qx) = "S"c Then
			End If
		Else
			result = CheckCode
		End If

		RunCheckCore = result
	End Function

	''' <summary>
	''' Applies a lock state to every item of body row pm_De, Px from BodyV * pm_De + BodyPx for
	''' BodyV items; with BodyPx 10, BodyV 3 and row 2 that is Px 16 to 18. Setting masks 啝 with 93,
	''' which keeps only the bits 1, 4, 8, 16 and 64, while resetting calls 啌. Each item's CpPx must
	''' equal its Px or 71960 is thrown.
	''' </summary>
	Public Sub LockBd(ByVal pm_De As Integer, ByVal pm_SetReset As Boolean)
		疚("LockBd")
		Dim firstPx As Integer = BodyV * pm_De + BodyPx
		Dim N As Integer
		For N = firstPx To firstPx + BodyV - 1
			Dim item As ItemBase = nb(N)
			If pm_SetReset Then
				item.啝 = item.啝 And 93
			Else
				item.啌()
			End If

			If N <> item.CpPx Then
				Throw New WorkFrameException("71960,LockBd")
			End If
			item.踝()
		Next
	End Sub

	''' <summary>
	''' Extra-body counterpart of LockBd, working from EBodyPx with the EBodyV stride and throwing
	''' 71970 on a Px mismatch.
	''' </summary>
	Public Sub LockEd(ByVal pm_De As Integer, ByVal pm_SetReset As Boolean)
		疚("LockEd")
		Dim firstPx As Integer = EBodyV * pm_De + EBodyPx
		Dim N As Integer
		For N = firstPx To firstPx + EBodyV - 1
			Dim item As ItemBase = nb(N)
			If pm_SetReset Then
				item.啝 = item.啝 And 93
			Else
				item.啌()
			End If

			If N <> item.CpPx Then
				Throw New WorkFrameException("71970,LockEd")
			End If
			item.踝()
		Next
	End Sub

	''' <summary>
	''' Runs only with 嫐 on. Position 8 of 婬 copies AutoEnter bit 256 into IFc bit 512 (65023 is
	''' 65535 - 512, which clears that bit), and position 9 shifts negative block numbers by 孛. Each
	''' item is then passed to 贖.
	''' </summary>
	Private Sub ApplyBlockOptions(ByVal pm_First As Integer, ByVal pm_Last As Integer)
		If 嫐 Then
			Dim I As Integer
			For I = pm_First To pm_Last
				Dim item As ItemBase = nb(I)

				If DOPL.祓(婬, 8) = "1"c Then
					If (item.AutoEnter And 256) = 256 Then
						item.SetIFc(512)
					Else
						item.AndIFc(65023)
					End If
				End If
				If DOPL.祓(婬, 9) = "1"c AndAlso item.噫 < 0 Then
					item.噫 += 孛
				End If

				If I <> item.CpPx Then
					Throw New WorkFrameException("71980,CpInit")
				End If
				贖(item)
			Next
		End If
	End Sub

	''' <summary>
	''' Returns True when any countable item has a StatusC from 2 to 5; items of TypeA 114 or 75 are
	''' skipped. The scan stops at the first such item for which 啅 and 啜 hold, recording it in 對, so
	''' 對 may stay unchanged even when True is returned.
	''' </summary>
	Public Function IsError() As Boolean
		疚("IsError")
		Dim found As Boolean = False
		Dim IX As Integer
		For IX = 0 To PrpC - 1
			Dim item As ItemBase = nb(IX)
			If item.TypeA = 114 Then
				Continue For
			End If
			If item.TypeA = 75 Then
				Continue For
			End If
			If item.StatusC >= 6 Then
				Continue For
			End If
			If item.StatusC <= 1 Then
				Continue For
			End If
			found = True
			If item.啅() AndAlso item.啜() Then
				對 = IX
				Exit For
			End If
		Next
		IsError = found
	End Function

	''' <summary>
	''' Fills the item at pm_Px and its RepItem from one Smr line, reading tokens in a fixed order:
	''' name, in/out, type, length, right length, E, A, F, C, format, tab, B, P, effective length,
	''' control type and I. Malformed fields are reported through 貳 and replaced by a fallback. The
	''' item ends with status 8 or 0 and cleared history. pm_Qx must be the column of pm_Px or 92910
	''' is thrown.
	''' </summary>
	Protected Sub n3(ByVal pm_Px As Integer, ByVal pm_Smr As String, ByVal pm_Qx As Integer)
		smrBuffer = pm_Smr
		Dim pText As String
		Dim effectiveLengthText As String
		Dim rep As RepItem
		Dim inOutText As String
		Dim controlText As String
		Dim presetStatus As Boolean
		Dim iText As String
		Dim typeText As String
		Dim typeLower As String
		Dim maxLengthText As String
		Dim rightText As String
		Dim eText As String
		Dim aText As String
		Dim fText As String
		Dim cText As String
		Dim formatText As String
		Dim tabText As String
		Dim bText As String
		Dim errorPrefix As String

		' Outside the central form base, 尹 rejects the call unless 屁 is set; the message prefix
		' also differs by side.
		If Not IsCentralFormBase() Then
			尹("n3")
			疚("n3")
			errorPrefix = "Smr 情報の中の Obj 文に誤りがあります "
		Else
			errorPrefix = "サーバ側の異常状態: Smr 情報の中の Obj 文に誤りがあります "
		End If

		Dim item As ItemBase = nb(pm_Px)
		rep = getRI(pm_Qx)
		If pm_Qx <> GetQxFromPx(pm_Px) Then
			Throw New WorkFrameException("92910,n3")
		End If

		'＜Smr 行１コマンド行＞
		rep.RepItemName = GetSmrPrm()

		'＜入出＞
		inOutText = GetSmrPrm()
		If inOutText Is Nothing Then
			Throw New WorkFrameException("92920,n3")
		End If
		' The in/out code is stored twice in rep.呰, as inOut * 256 + inOut, so a code of 5 gives
		' 1285; InOutModeM later replaces only the upper byte.
		If inOutText.Length <> 4 Then
			貳(errorPrefix & "(入出の指定が４文字でない)。")
			rep.呰 = 0
			item.啝 = 0
		Else
			Dim inOut As Integer = ItemSuper.哈(inOutText)
			rep.呰 = inOut * 256 + inOut
			item.啝 = inOut
		End If

		'＜型＞
		typeText = GetSmrPrm()
		If typeText Is Nothing Then
			Throw New WorkFrameException("92925,n3")
		End If
		' The type is matched by prefix, case-insensitively for the English names. getHdItemId2
		' and getBdItemId2 map the codes to identifier classes: 10 integer, 12 and 14 decimal, 21
		' boolean, 31 object, any other code string.
		typeLower = typeText.ToLower()
		If typeText.Length = 0 Then
			貳(errorPrefix & "(型の指定が足りない)。")
		End If
		If typeLower.StartsWith("date") OrElse typeLower.StartsWith("日付") Then
			item.嚆 = 3
		ElseIf typeLower.StartsWith("time") OrElse typeLower.StartsWith("時刻") Then
			item.嚆 = 7
		ElseIf typeLower.StartsWith("numb") OrElse typeLower.StartsWith("十進数") Then
			item.嚆 = 12
		ElseIf typeLower.StartsWith("snum") OrElse typeLower.StartsWith("符数") Then
			item.嚆 = 14
		ElseIf typeLower.StartsWith("chnu") OrElse typeLower.StartsWith("字数値") Then
			item.嚆 = 12
		ElseIf typeLower.StartsWith("schn") OrElse typeLower.StartsWith("符字数") Then
			item.嚆 = 14
		ElseIf typeLower.StartsWith("intg") OrElse typeLower.StartsWith("整数") Then
			item.嚆 = 10
		ElseIf typeLower.StartsWith("code") OrElse typeLower.StartsWith("コード") Then
			item.嚆 = 1
		ElseIf typeLower.StartsWith("memo") OrElse typeLower.StartsWith("メモ") Then
			item.嚆 = 6
		ElseIf typeLower.StartsWith("name") OrElse typeLower.StartsWith("名称") Then
			item.嚆 = 5
		ElseIf typeLower.StartsWith("bool") OrElse typeLower.StartsWith("真偽値") Then
			item.嚆 = 21
		ElseIf typeLower.StartsWith("obje") OrElse typeLower.StartsWith("Object") Then
			item.嚆 = 31
		Else
			貳(errorPrefix & "(型の指定内容が異常)。")
			item.嚆 = 0
		End If

		'＜項目長＞
		maxLengthText = GetSmrPrm()
		If maxLengthText Is Nothing Then
			Throw New WorkFrameException("92930,n3")
		End If
		If maxLengthText.Length = 0 Then
			貳(errorPrefix & "(項目長の指定が足りない)。")
		End If
		item.MaxLength = CShort(DOPL.誦(maxLengthText))

		'＜項目長右欄＞
		rightText = GetSmrPrm()
		If rightText Is Nothing Then
			Throw New WorkFrameException("92935,n3")
		End If
		If rightText.Length = 0 Then
			貳(errorPrefix & "(項目長右欄の指定が足りない)。")
		End If
		' An empty or "-" right-length field stores 0.
		If rightText.Length = 0 OrElse rightText.Equals("-") Then
			rep.呷 = 0
		Else
			rep.呷 = CShort(DOPL.誦(rightText))
		End If

		'＜E 欄＞
		eText = GetSmrPrm()
		If eText Is Nothing Then
			Throw New WorkFrameException("92940,n3")
		End If
		If eText.Length = 0 Then
			貳(errorPrefix & "(E 欄の指定が足りない)。")
		End If
		If eText.Length > 1 Then
			貳(errorPrefix & "(E 欄の指定が 1 文字でない)。")
		End If
		' Any E value other than the listed ones leaves AutoEnter unchanged.
		If eText.Equals("-") OrElse eText.Equals("0") OrElse eText.Equals("M") Then
			item.AutoEnter = 0
		ElseIf eText.Equals("1") OrElse eText.Equals("A") Then
			item.AutoEnter = 1
		End If

		'＜A 欄＞
		aText = GetSmrPrm()
		If aText Is Nothing Then
			Throw New WorkFrameException("92945,n3")
		End If
		If aText.Length = 0 Then
			貳(errorPrefix & "(A 欄の指定が足りない)。")
		End If
		If aText.Length > 1 Then
			貳(errorPrefix & "(A 欄の指定が 1 文字でない)。")
		End If
		' 嚀 selects the side used by 妛 when cutting and padding text: 1 keeps the right part and
		' pads on the left.
		Select Case aText.Chars(0)
			Case "-"c, "0"c, "C"c, "L"c, "M"c, "N"c
				item.嚀 = 0
			Case "1"c, "Q"c, "R"c
				item.嚀 = 1
			Case Else
				item.嚀 = 0
				貳(errorPrefix & "(A 欄の指定内容が異常)。")
		End Select

		'＜F 欄＞
		fText = GetSmrPrm()
		If fText Is Nothing Then
			Throw New WorkFrameException("92950,n3")
		End If
		If fText.Length = 0 Then
			貳(errorPrefix & "(F 欄の指定が足りない)。")
		End If
		If fText.Length > 1 Then
			貳(errorPrefix & "(F 欄の指定が 1 文字でない)。")
		End If
		' 嚊 makes CountMissing treat a string with a leading space (left-aligned) or trailing
		' space (right-aligned) as missing.
		If fText.Equals("-") OrElse fText.Equals("0") OrElse fText.Equals("N") Then
			item.嚊 = False
		ElseIf fText.Equals("1") OrElse fText.Equals("Y") Then
			item.嚊 = True
		End If

		'＜C 欄＞
		cText = GetSmrPrm()
		If cText Is Nothing Then
			Throw New WorkFrameException("92955,n3")
		End If
		If cText.Length = 0 Then
			貳(errorPrefix & "(C 欄の指定が足りない)。")
		End If
		' The C field may be one or three characters; with three, positions 2 and 3 give the IME
		' mode and rep.吽 further down.
		If cText.Length <> 1 AndAlso cText.Length <> 3 Then
			貳(errorPrefix & "(C 欄の指定が 3 文字でない)。")
		End If
		item.KeyInOkClass = DOPL.謔(DOPL.祟(cText))

		'＜フォーマット＞
		formatText = GetSmrPrm()
		If formatText Is Nothing Then
			Throw New WorkFrameException("92960,n3")
		End If
		If formatText.Length = 0 Then
			貳(errorPrefix & "(フォーマットの指定が足りない)。")
		End If
		If formatText.Equals("-") Then
			item.FormatChr = String.Empty
		Else
			item.FormatChr = formatText
		End If

		'＜Tab 番号＞
		tabText = GetSmrPrm()
		If tabText Is Nothing Then
			Throw New WorkFrameException("92965,n3")
		End If
		If tabText.Length = 0 Then
			貳(errorPrefix & "(Tab 番号の指定が足りない)。")
		End If
		If tabText.Equals("-") Then
			item.噪 = -1
		Else
			item.噪 = CShort(DOPL.誦(tabText))
		End If

		'＜B 欄＞
		bText = GetSmrPrm()
		If bText Is Nothing Then
			Throw New WorkFrameException("92970,n3")
		End If
		If bText.Length = 0 Then
			貳(errorPrefix & "(B 欄の指定が足りない)。")
		End If
		If bText.Length > 1 Then
			貳(errorPrefix & "(B 欄の指定が 1 文字でない)。")
		End If
		item.噫 = CShort(DOPL.秕("", bText))

		'＜P 欄＞
		pText = GetSmrPrm()
		If pText Is Nothing Then
			Throw New WorkFrameException("92975,n3")
		End If
		' Any P field other than a single character other than "-" stores 78.
		Select Case pText.Length
			Case 1
				If pText.Equals("-") Then
					rep.吼 = 78
				Else
					rep.吼 = DOPL.謔(DOPL.祟(pText))
				End If
			Case 0
				貳(errorPrefix & "(P 欄の指定が足りない)。")
				rep.吼 = 78
			Case Else
				貳(errorPrefix & "(P 欄の指定が 1 文字でない)。")
				rep.吼 = 78
		End Select

		'＜実効長＞
		effectiveLengthText = GetSmrPrm()
		If effectiveLengthText Is Nothing Then
			Throw New WorkFrameException("92980,n3")
		End If
		If effectiveLengthText.Length = 0 Then
			貳(errorPrefix & "(実効長の指定が足りない)。")
		End If
		rep.呱 = CShort(DOPL.誦(effectiveLengthText))

		'＜コントロールタイプ＞
		controlText = GetSmrPrm()
		If controlText Is Nothing Then
			Throw New WorkFrameException("92985,n3")
		End If
		presetStatus = False
		' Control type "o" marks the item as preset, which sets status 8 at the end of this
		' method; an empty or long field falls back to 67.
		Select Case controlText.Length
			Case 1
				If controlText.Equals("o") Then
					presetStatus = True
					item.嗾(79)
				ElseIf controlText.Length <> 0 Then
					presetStatus = False
					item.嗾(DOPL.謔(DOPL.祟(controlText)))
				End If
			Case 0
				貳(errorPrefix & "(コントロールタイプの指定がない)。")
				presetStatus = False
				item.嗾(67)
			Case Else
				貳(errorPrefix & "(コントロールタイプの指定が 1 文字でない)。")
				presetStatus = False
				item.嗾(67)
		End Select

		'＜I 欄＞
		iText = GetSmrPrm()
		If iText Is Nothing Then
			Throw New WorkFrameException("92990,n3")
		End If
		' 嘸 is read by 屮: with pm_KeepHidden, items where it is True are initialised through 甓
		' instead of 甞.
		If iText.Length = 0 Then
			item.嘸 = False
		Else
			If iText.Length > 1 Then
				貳(errorPrefix & "(I 欄の指定が 1 文字でない)。")
			End If
			Select Case iText.Chars(0)
				Case "Y"c
					item.嘸 = True
				Case "N"c
					item.嘸 = False
				Case Else
					item.嘸 = False
					貳(errorPrefix & "(I 欄の指定内容が異常)。")
			End Select
		End If

		' A right-aligned A value ("1", "R" or "Q") always gives IME mode 68; otherwise a
		' three-character C field supplies the mode and rep.吽, and a one-character field gives 79
		' and 45.
		If cText.Length = 3 Then
			Select Case aText.Chars(0)
				Case "1"c, "R"c, "Q"c
					item.iImeMode = 68
				Case Else
					item.iImeMode = DOPL.謔(DOPL.祓(cText, 2))
			End Select
			rep.吽 = DOPL.謔(DOPL.祓(cText, 3))
		Else
			Select Case aText.Chars(0)
				Case "1"c, "R"c, "Q"c
					item.iImeMode = 68
				Case Else
					item.iImeMode = 79
			End Select
			rep.吽 = 45
		End If
		' Status 0 means "not yet initialised"; CountMissing throws if it meets such an item, so
		' non-preset items must be initialised before a completion check.
		item.嗽(pm_Px)
		If presetStatus Then
			item.嚠(8)
		Else
			item.嚠(0)
		End If
		item.喙 = -1
		item.ExStatus = 0
		item.噬 = 0
		item.嘯 = 1
		item.Incoherent = False
	End Sub

	Public Sub InitValAll()
		InitValAll(False)
	End Sub

	''' <summary>
	''' Re-initialises every section. Recalculation mode throws unless 孀 is on, and with DebugConfig
	''' it also shows a warning. 趾 runs unless 嫦 is on. The local side hands the work to 跂; the
	''' central side needs 孕, then calls 贅 and 屮.
	''' </summary>
	Public Sub InitValAll(ByVal pm_WithoutHead As Boolean)
		Dim Ca_cm As FormSuper = Me
		疚("InitValAll")

		If RecalcMode Then
			If Not (孀) Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (InitValAll)｣")
			End If
			If DebugConfig Then
				If IsCentralFormBase() Then
					CType(Ca_cm, FormBase).MsgBox(DOPL.舂() & "セントラル側でメソッド InitValAll が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				Else
					豁(myForm, DOPL.舂() & "ローカル側でメソッド InitValAll が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				End If
			End If
		End If

		If Not (嫦) Then
			趾()
		End If

		If Not (IsCentralFormBase()) Then
			跂(pm_WithoutHead, False)
		Else
			If Not (孕) Then
				Throw New WorkFrameException("｢セントラル側主導機能が使用できません (InitValAll)｣")
			End If
			贅(pm_WithoutHead)
			屮(pm_WithoutHead, False, False, True)
		End If
	End Sub

	''' <summary>
	''' Shared initialisation in the order head, tail, body rows, extra-body rows: each section's
	''' items are reset, get block options and are initialised with 甞 (or 甓 for hidden items when
	''' pm_KeepHidden), then redrawn. Finally it runs 趁 and 娚, clears the status display, calls 甦
	''' and saves each item's text as its initial text. pm_Central is not read here.
	''' </summary>
	Friend Sub 屮(ByVal pm_WithoutHead As Boolean, ByVal pm_KeepHidden As Boolean, ByVal pm_SkipDisplay As Boolean, ByVal pm_Central As Boolean)
		'値の設定に関する状態をクリアする
		If Not (pm_WithoutHead) Then
			' Skipping the head resets and re-initialises from BodyPx on; the tail is still reset
			' and re-initialised.
			ResetItems(0, PrpC, True)
			贓(21)
		Else
			ResetItems(BodyPx, PrpC, True)
			贓(22)
		End If

		If HeadV > 0 AndAlso Not pm_WithoutHead Then
			疇 = True
			贐(1)

			Dim I As Integer
			Dim savedQx As Integer = Qx

			ApplyBlockOptions(0, BodyPx - 1)

			For I = 0 To BodyPx - 1
				Qx = GetQxFromPx(I)

				Dim TG As ItemBase = nb(I)
				' 岑 is True only for the duration of the 甓 call.
				If pm_KeepHidden AndAlso TG.嘸 Then
					岑 = pm_KeepHidden
					甓(TG, 0)
					岑 = False
				Else
					甞(TG, 0)
				End If
			Next

			Qx = savedQx
			DerivedFrom = "(InitVal)"

			' Redrawing is skipped only when both 痾 and pm_SkipDisplay are set.
			If Not (痾) OrElse Not (pm_SkipDisplay) Then
				甌(Px)
			End If

			疇 = False
		End If

		If TailV > 0 Then
			疇 = True
			贐(4)

			Dim savedQx As Integer = Qx

			ApplyBlockOptions(TailPx, PrpC - 1)

			For I As Integer = TailPx To PrpC - 1
				Qx = GetQxFromPx(I)

				Dim TG As ItemBase = nb(I)
				If pm_KeepHidden AndAlso TG.嘸 Then
					岑 = pm_KeepHidden
					甓(TG, 0)
					岑 = False
				Else
					甞(TG, 0)
				End If
			Next

			Qx = savedQx

			If Not (痾) OrElse Not (pm_SkipDisplay) Then
				瓲(Px)
			End If

			疇 = False
		End If

		If BodyV > 0 Then
			貶(0, False)

			疇 = True

			' With 孅 the loop stops at 尸 + 2, so only the rows used so far and two more are
			' initialised, and the mark restarts at 0.
			Dim MaxD_cur As Integer = MaxDe
			If 孅 Then
				If MaxD_cur > 尸 + 2 Then
					MaxD_cur = 尸 + 2
				End If
				尸 = 0
			End If
			' Rows start from De = 0 through 疆; 畛 stays True for every row before MaxDe and is
			' cleared on that row, so mx kind 4 is True only there.
			LastDe = 0
			畛 = True
			疆(0)

			Dim OT As Integer = Qx

			While De <= MaxD_cur
				If De = MaxDe Then
					畛 = False
				End If
				PxDe = BodyV * De
				PxEDe = EBodyV * De

				' First Px of row De; 贔 gets section code 2 for body rows and 3 for extra-body
				' rows.
				Dim Px2 As Integer = BodyPx + PxDe
				贔(Px2, 2, 0)
				ApplyBlockOptions(Px2, Px2 + BodyV - 1)

				For I As Integer = Px2 To Px2 + BodyV - 1
					Qx = GetQxFromPx(I)

					Dim TG As ItemBase = nb(I)
					If pm_KeepHidden AndAlso TG.嘸 Then
						岑 = pm_KeepHidden
						甓(TG, 0)
						岑 = False
					Else
						甞(TG, 0)
					End If
				Next
				If Not (痾) OrElse Not (pm_SkipDisplay) Then
					甄(Px)
				End If
				疆(De + 1)
			End While
			畛 = False

			' After the loop the row state is reset: Qx restored, De 0, De2 -1 and LastDe 0.
			Qx = OT
			疆(0)
			De2 = -1
			LastDe = 0
			赱(True, True)
			疇 = False
		End If

		If EBodyV > 0 Then
			賈(0, False)

			疇 = True

			Dim MaxD_cur As Integer = MaxEDe
			If 孅 Then
				If MaxD_cur > 尨 + 2 Then
					MaxD_cur = 尨 + 2
				End If
				尨 = 0
			End If
			LastEDe = 0
			畛 = True
			疆(0)

			Dim OT As Integer = Qx

			While De <= MaxD_cur
				If De = MaxEDe Then
					畛 = False
				End If
				PxDe = BodyV * De
				PxEDe = EBodyV * De

				Dim Px2 As Integer = EBodyPx + PxEDe
				贔(Px2, 3, 0)
				ApplyBlockOptions(Px2, Px2 + EBodyV - 1)

				For I As Integer = Px2 To Px2 + EBodyV - 1
					Qx = GetQxFromPx(I)

					Dim TG As ItemBase = nb(I)
					If pm_KeepHidden AndAlso TG.嘸 Then
						岑 = pm_KeepHidden
						甓(TG, 0)
						岑 = False
					Else
						甞(TG, 0)
					End If
				Next
				If Not (痾) OrElse Not (pm_SkipDisplay) Then
					瓱(Px)
				End If
				疆(De + 1)
			End While
			畛 = False

			Qx = OT
			疆(0)
			De2 = -1
			LastEDe = 0
			赳(True, True)
			疇 = False
		End If

		趁()

		娚()

		StatusClear(痼)

		甦(pm_WithoutHead)

		' The first run saves initial text for every item; later runs that skip the head keep the
		' head's earlier initial text.
		If pm_WithoutHead AndAlso Not (initialTextPending) Then
			SaveInitialText(BodyPx, PrpC)
		Else
			initialTextPending = False
			SaveInitialText(0, PrpC)
		End If
		貲()
	End Sub

	''' <summary>
	''' Stores a value and status through 哘 and marks the item Incoherent, except when the column is
	''' marked "i" in zp, or when the value is Nothing and the column is "-" or beyond zp.
	''' </summary>
	Protected Sub n4(ByVal pm_Px As Integer, ByVal pm_Value As Object, ByVal pm_Status As Short)
		疚("n4")
		Dim ro_hi As ItemBase = nb(pm_Px)
		ro_hi.哘(pm_Value, pm_Status)
		Dim Qxp As Integer = GetQxFromPx(ro_hi.CpPx)
		If pm_Value Is Nothing AndAlso (Qxp >= zp.Length OrElse DOPL.祕(zp, Qxp) = "-"c) Then
			'なにもしない
		ElseIf DOPL.祕(zp, Qxp) <> "i"c Then
			ro_hi.Incoherent = True
		End If
	End Sub

	''' <summary>
	''' Marks initialisation as started by setting 屬; m9 and ExitInitSub clear it.
	''' </summary>
	Protected Function mz() As Boolean
		屬 = True
		Dim result As Boolean = True
		Return result
	End Function

	Protected Sub m9(ByVal pm_Item As ItemBase, ByVal pm_Value As Object, ByVal pm_Status As Short)
		m9(pm_Item.CpPx, pm_Value, pm_Status)
	End Sub

	''' <summary>
	''' Same store as n4 but addressed through the item's Px, and it ends by clearing 屬.
	''' </summary>
	Protected Sub m9(ByVal pm_Px As Integer, ByVal pm_Value As Object, ByVal pm_Status As Short)
		疚("m9")
		Dim ro_hi As ItemBase = nb(pm_Px)
		ro_hi.哘(pm_Value, pm_Status)
		Dim Qxp As Integer = GetQxFromPx(ro_hi.CpPx)
		If pm_Value Is Nothing AndAlso (Qxp >= zp.Length OrElse DOPL.祕(zp, Qxp) = "-"c) Then
			'なにもしない
		ElseIf DOPL.祕(zp, Qxp) <> "i"c Then
			ro_hi.Incoherent = True
		End If

		屬 = False
	End Sub

	Friend Sub ExitInitSub()
		屬 = False
	End Sub

	''' <summary>
	''' Re-initialises body rows only. Items are reset without clearing Incoherent. The local side
	''' runs 孱 and then 賣(12); the central side needs 孕 and calls 贊(12, 0) before 孱. 赱(False, True)
	''' runs even when there is no body.
	''' </summary>
	Public Sub InitValBd()
		Dim Ca_cm As FormSuper = Me
		疚("InitValBd")
		If RecalcMode Then
			If Not (孀) Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (InitValBd)｣")
			End If
			If DebugConfig Then
				If IsCentralFormBase() Then
					CType(Ca_cm, FormBase).MsgBox(DOPL.舂() & "セントラル側でメソッド InitValBd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				Else
					豁(myForm, DOPL.舂() & "ローカル側でメソッド InitValBd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				End If
			End If
		End If

		If Not (嫦) Then
			趾()
		End If

		ResetItems(BodyPx, EBodyPx, False)
		贓(12)

		If BodyV > 0 Then
			貶(0, False)

			疇 = True
			If Not (IsCentralFormBase()) Then
				孱()

				賣(12)
			Else
				If Not (孕) Then
					Throw New WorkFrameException("｢セントラル側主導機能が使用できません (InitValBd)｣")
				End If
				贊(12, 0)

				孱()
			End If
			疆(0)
			De2 = -1
			LastDe = 0
			赱(True, False)
			疇 = False
		End If
		赱(False, True)
		InitValStatus = 0
	End Sub

	''' <summary>
	''' Extra-body counterpart of InitValBd, using 屏, section code 13 and 赳.
	''' </summary>
	Public Sub InitValEd()
		Dim Ca_cm As FormSuper = Me
		疚("InitValEd")
		If RecalcMode Then
			If Not (孀) Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (InitValEd)｣")
			End If
			If DebugConfig Then
				If IsCentralFormBase() Then
					CType(Ca_cm, FormBase).MsgBox(DOPL.舂() & "セントラル側でメソッド InitValEd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				Else
					豁(myForm, DOPL.舂() & "ローカル側でメソッド InitValEd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				End If
			End If
		End If

		If Not (嫦) Then
			趾()
		End If

		ResetItems(EBodyPx, TailPx, False)
		贓(13)

		If EBodyV > 0 Then
			賈(0, False)

			疇 = True
			If Not (IsCentralFormBase()) Then
				屏()

				賣(13)
			Else
				If Not (孕) Then
					Throw New WorkFrameException("｢セントラル側主導機能が使用できません (InitValEd)｣")
				End If
				贊(13, 0)

				屏()
			End If
			疆(0)
			De2 = -1
			LastEDe = 0
			赳(True, False)
			疇 = False
		End If
		赳(False, True)

		InitValStatus = 0
	End Sub

	''' <summary>
	''' Clears the current row with code 3, where ClearDeAndInOutMode uses code 2; only
	''' ClearDeAndInOutMode applies the recalculation-mode check.
	''' </summary>
	Public Sub ClearDe()
		ClearDeHelper(True)
	End Sub

	Public Sub ClearDeAndInOutMode()
		Dim Ca_cm As FormSuper = Me
		If RecalcMode Then
			If Not (孀) Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (ClearDeAndInOutMode)｣")
			End If
			If DebugConfig Then
				If IsCentralFormBase() Then
					CType(Ca_cm, FormBase).MsgBox(DOPL.舂() & "セントラル側でメソッド ClearDeAndInOutMode が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				Else
					豁(myForm, DOPL.舂() & "ローカル側でメソッド ClearDeAndInOutMode が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				End If
			End If
		End If

		ClearDeHelper(False)
	End Sub

	''' <summary>
	''' Does nothing but Beep in Mode 3 and returns quietly during recalculation. Otherwise it
	''' clears row De of the section that holds Px: on the local side 賚 or 賽 runs between 畸 and 畭,
	''' and on the central side 贊 announces it before 屐 or 屓.
	''' </summary>
	Private Sub ClearDeHelper(ByVal pm_KeepInOut As Boolean)
		疚("ClearDe/ClearDeAndInOutMode")
		If Mode = 3 Then
			Beep()
			Exit Sub
		End If

		If RecalcMode Then
			Exit Sub
		End If

		If Not (嫦) Then
			趾()
		End If

		Dim SA As Integer
		If pm_KeepInOut Then
			SA = 3
		Else
			SA = 2
		End If
		If Px >= BodyPx AndAlso Px < EBodyPx Then
			If Not (IsCentralFormBase()) Then
				畸()
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				疇 = True
				賚(SA, 0)
				疇 = False
				畭()
			Else
				If Not (孕) Then
					Throw New WorkFrameException("｢セントラル側主導機能が使用できません (ClearDe/ClearDeAndInOutMode)｣")
				End If
				贊(2, SA)
				屐(SA, 0)
			End If
		End If

		If Px >= EBodyPx AndAlso Px < TailPx Then
			If Not (IsCentralFormBase()) Then
				畸()
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				疇 = True
				賽(SA, 0)
				疇 = False
				畭()
			Else
				If Not (孕) Then
					Throw New WorkFrameException("｢セントラル側主導機能が使用できません (ClearDe/ClearDeAndInOutMode)｣")
				End If
				贊(3, SA)
				屓(SA, 0)
			End If
		End If

		InitValStatus = 0
	End Sub

	''' <summary>
	''' Initialises body rows 0 up to MaxDe through 屐, capped at 尸 + 2 when 孅 is on, with 畛 cleared
	''' on the row equal to MaxDe.
	''' </summary>
	Friend Sub 孱()
		Dim i_count As Integer

		i_count = MaxDe
		If 孅 Then
			If i_count > 尸 + 2 Then
				i_count = 尸 + 2
			End If
			尸 = 0
		End If
		畛 = True
		疆(0)
		While De <= i_count
			If De = MaxDe Then
				畛 = False
			End If
			屐(0, 0)
			疆(De + 1)
		End While
		畛 = False
	End Sub

	''' <summary>
	''' Extra-body counterpart of 孱, using MaxEDe, 尨 and 屓.
	''' </summary>
	Friend Sub 屏()
		Dim i_count As Integer

		i_count = MaxEDe
		If 孅 Then
			If i_count > 尨 + 2 Then
				i_count = 尨 + 2
			End If
			尨 = 0
		End If
		畛 = True
		疆(0)
		While De <= i_count
			If De = MaxEDe Then
				畛 = False
			End If
			屓(0, 0)
			疆(De + 1)
		End While
		畛 = False
	End Sub

	''' <summary>
	''' Initialises body row De: announces it with 贔, applies block options, runs 甞 on each item
	''' with pm_Status, clears DerivedOrigin and calls 谿. Throws 41710 or 41711 if a hook left De or
	''' Qx changed.
	''' </summary>
	Friend Sub 屐(ByVal pm_Kind As Integer, ByVal pm_Status As Short)
		Dim Px2 As Integer
		Dim I As Integer
		Dim mem As Integer = De
		Dim OT As Integer = Qx

		PxDe = BodyV * De
		PxEDe = EBodyV * De

		Dim xn As Integer = Qx
		Px2 = BodyPx + PxDe
		贔(Px2, 2, pm_Kind)
		ApplyBlockOptions(Px2, Px2 + BodyV - 1)
		For I = Px2 To Px2 + BodyV - 1
			Qx = GetQxFromPx(I)

			Dim TG As ItemBase = nb(I)
			甞(TG, pm_Status)
		Next
		DerivedOrigin = String.Empty
		Qx = xn
		谿(Px)

		If De <> mem Then
			Throw New WorkFrameException("41710,InitValBdDeHelper")
		End If
		If Qx <> OT Then
			Throw New WorkFrameException("41711,InitValBdDeHelper")
		End If
	End Sub

	''' <summary>
	''' Extra-body counterpart of 屐, with 豈 and codes 41720 and 41721.
	''' </summary>
	Friend Sub 屓(ByVal pm_Kind As Integer, ByVal pm_Status As Short)
		Dim Px2 As Integer
		Dim I As Integer
		Dim mec As Integer = De
		Dim OT As Integer = Qx

		PxDe = BodyV * De
		PxEDe = EBodyV * De

		Dim xn As Integer = Qx
		Px2 = EBodyPx + PxEDe
		贔(Px2, 3, pm_Kind)
		ApplyBlockOptions(Px2, Px2 + EBodyV - 1)
		For I = Px2 To Px2 + EBodyV - 1
			Qx = GetQxFromPx(I)

			Dim TG As ItemBase = nb(I)
			甞(TG, pm_Status)
		Next
		DerivedOrigin = String.Empty
		Qx = xn
		豈(Px)

		If De <> mec Then
			Throw New WorkFrameException("41720,InitValEdDeHelper")
		End If
		If Qx <> OT Then
			Throw New WorkFrameException("41721,InitValEdDeHelper")
		End If
	End Sub

	''' <summary>
	''' Resets items in the half-open range [pm_First, pm_Last). With pm_ClearIncoherent, Incoherent
	''' is cleared as well, except for local-piece columns marked "I" in zp.
	''' </summary>
	Private Sub ResetItems(ByVal pm_First As Integer, ByVal pm_Last As Integer, ByVal pm_ClearIncoherent As Boolean)
		Dim I As Integer
		For I = pm_First To pm_Last - 1
			Dim TG As ItemBase = nb(I)
			TG.啣()

			If pm_ClearIncoherent Then
				Dim spx As Char = DOPL.祕(zp, GetQxFromPx(I))
				If RunOptionLocalPiece AndAlso spx = "I"c Then
					Continue For
				End If
				TG.Incoherent = False
			End If
		Next
	End Sub

	''' <summary>
	''' Stores each item's current display text as its initial text, which 妛 requires on the append
	''' row and 墫 and 墟 compare against.
	''' </summary>
	Private Sub SaveInitialText(ByVal pm_First As Integer, ByVal pm_Last As Integer)
		Dim I As Integer
		For I = pm_First To pm_Last - 1
			Dim TG As ItemBase = nb(I)
			TG.噤 = TG.TpStr
		Next
	End Sub

	''' <summary>
	''' Moves the logical focus to pm_Px. It rejects a Px out of range and items of TypeA 86, 79, 82
	''' or 114. An item that cannot take the cursor (啗 False) either throws, when
	''' ExceptionOfSetFocusLogically is set, or sets 疔 to -1; otherwise 疔 gets the Px and 赧 runs.
	''' </summary>
	Public Sub SetFocusLogically(ByVal pm_Px As Integer)
		疚("SetFocusLogically")
		If pm_Px < 0 OrElse pm_Px >= PrpC Then
			Throw New WorkFrameException("｢パラメタの値 '" & DOPL.誥(pm_Px) & "' の誤り (SetFocusLogically)｣")
		End If
		Dim x As ItemBase = nb(pm_Px)
		Dim it_typ As Short = x.TypeA
		Select Case it_typ
			Case 86 'Shift
				Throw New WorkFrameException("｢バーチャル項目は指定不可です (SetFocusLogically)｣")
			Case 79 'Label
				Throw New WorkFrameException("｢Label は指定不可です (SetFocusLogically)｣")
			Case 82, 114 'RadioButton
				Throw New WorkFrameException("｢RadioButton は指定不可です (SetFocusLogically)｣")
		End Select

		If Not x.啗() Then
			If ExceptionOfSetFocusLogically Then
				Throw New WorkFrameException("｢入出の指定がカーソル移動不可状態です (SetFocusLogically)｣")
			End If
			疔 = -1
		Else
			疔 = pm_Px
			赧(pm_Px)
		End If
	End Sub

	''' <summary>
	''' Removes this form base's node from the root's list and decrements the count. A root (id -1)
	''' does nothing; an empty list throws 78310 and an id not in the list throws 78320.
	''' </summary>
	Friend Sub 屎()
		If FormBaseId >= 0 Then
			If baseFB.壓 Is Nothing Then
				Throw New WorkFrameException("78310,removeDescendant")
			End If
			If baseFB.壓.墸 = FormBaseId Then
				baseFB.壓 = baseFB.壓.墮
				baseFB.壅 -= 1
			Else
				Dim prevNode As descendantList = baseFB.壓
				Dim node As descendantList = prevNode.墮

				While node IsNot Nothing
					If node.墸 = FormBaseId Then
						prevNode.墮 = node.墮
						baseFB.壅 -= 1
						Exit Sub
					End If

					prevNode = node
					node = prevNode.墮
				End While
				Throw New WorkFrameException("78320,removeDescendant")
			End If
		End If
	End Sub

	''' <summary>
	''' Guard for internal methods: throws with the method name unless 屁 is set.
	''' </summary>
	Friend Sub 尹(ByVal pm_MethodName As String)
		If Not (屁) Then
			Throw New WorkFrameException("｢システム内部向けのメソッドなので使用できません (" & pm_MethodName & ")｣")
		End If
	End Sub

	''' <summary>
	''' Stores row and display counts as last indexes, count minus one, so zero rows gives -1, which
	''' 婀 reads as no section. Odd optimise levels turn on 媚, and levels whose half is 1 (2 and 3)
	''' turn on 媼; level 3 sets both and level 5 only 媚.
	''' </summary>
	Protected Sub n5(ByVal pm_MaxDe As Integer, ByVal pm_MaxDsp As Integer, ByVal pm_MaxEDe As Integer, ByVal pm_MaxEDsp As Integer, ByVal pm_Arg5 As Integer, ByVal pm_Arg6 As Integer, ByVal pm_Arg7 As Integer, ByVal pm_Arg8 As Integer, ByVal pm_Arg9 As Integer, ByVal pm_Arg10 As Integer)
		If 崔 AndAlso RunOptionOptimizeLevel Mod 2 = 1 Then
			媚 = True
		Else
			媚 = False
		End If
		If 崔 AndAlso RunOptionOptimizeLevel \ 2 = 1 Then
			媼 = True
		Else
			媼 = False
		End If
		MaxDe = pm_MaxDe - 1
		MaxEDe = pm_MaxEDe - 1
		MaxDsp = pm_MaxDsp - 1
		MaxEDsp = pm_MaxEDsp - 1
		MaxDspC = MaxDsp
		MaxEDspC = MaxEDsp
	End Sub

	''' <summary>
	''' Pushes Px onto the fixed stack and throws 71685 once 20 values are held.
	''' </summary>
	Friend Sub 尠()
		If pxStackDepth >= PxStackLimit Then
			Throw New WorkFrameException("71685,SavePxes")
		End If

		尢(pxStackDepth) = Px
		pxStackDepth = pxStackDepth + 1
	End Sub

	''' <summary>
	''' Pops the most recent Px pushed by 尠 and throws 71695 when nothing is left.
	''' </summary>
	Friend Sub 尓()
		pxStackDepth = pxStackDepth - 1
		If pxStackDepth < 0 Then
			Throw New WorkFrameException("71695,RestorePxes")
		End If

		Px = 尢(pxStackDepth)
	End Sub

	''' <summary>
	''' Sets LastDe and raises the high-water mark 尸 that caps later InitVal loops.
	''' </summary>
	Friend Sub 將(ByVal pm_LastDe As Integer)
		LastDe = pm_LastDe
		If 尸 < LastDe Then
			尸 = LastDe
		End If
	End Sub

	Friend Sub 尅(ByVal pm_LastEDe As Integer)
		LastEDe = pm_LastEDe
		If 尨 < LastEDe Then
			尨 = LastEDe
		End If
	End Sub

	''' <summary>
	''' Answers a derived-condition query by kind: 0 always; 1 for a non-empty DerivedOrigin outside
	''' recalculation and initialisation, in recalculation init, or with 寰; 2 in recalculation with
	''' an origin; 4 when 畛 is off; 5 and 6 add "畛 off" to 1 and 2; 9 and 10 add 寫. Other kinds
	''' throw 52830.
	''' </summary>
	Protected Function mx(ByVal pm_Kind As Integer) As Boolean
		Dim noOrigin As Boolean
		If DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0 Then
			noOrigin = False
		Else
			noOrigin = True
		End If

		Dim result As Boolean
		Select Case pm_Kind
			Case 0
				result = True
			Case 1
				result = False
				If Not noOrigin Then
					If Not RecalcMode AndAlso Not DerivedByInitVal AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0 Then
						result = True
					ElseIf RecalcMode AndAlso Not DerivedByInitVal AndAlso InRecalcInit Then
						result = True
					ElseIf 寰 Then
						result = True
					End If
				End If
			Case 2
				result = RecalcMode AndAlso Not DerivedByInitVal AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case 4
				result = Not 畛
			Case 5
				result = Not noOrigin AndAlso Not RecalcMode AndAlso Not DerivedByInitVal AndAlso Not 畛 AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case 6
				result = RecalcMode AndAlso Not DerivedByInitVal AndAlso Not 畛 AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case 9
				result = Not noOrigin AndAlso Not RecalcMode AndAlso Not DerivedByInitVal AndAlso 寫 AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case 10
				result = RecalcMode AndAlso Not DerivedByInitVal AndAlso 寫 AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case Else
				Throw New WorkFrameException("52830,mx")
		End Select
		mx = result
	End Function

	''' <summary>
	''' Same kinds as mx, but an odd kind needs zh's "D" mark on the item, and each True result
	''' pushes the old Px with 尠 and sets Px to pm_Px, so the stack grows by one per True answer.
	''' </summary>
	Protected Function mr(ByVal pm_Kind As Integer, ByVal pm_Px As Integer) As Boolean
		If DOPL.祕(zh.ToUpper(), GetQxFromPx(pm_Px)) <> "D"c AndAlso pm_Kind Mod 2 = 1 Then
			Throw New WorkFrameException("52810,mr")
		End If

		Dim noOrigin As Boolean
		If DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0 Then
			noOrigin = False
		Else
			noOrigin = True
		End If

		Dim Pn As Boolean
		Select Case pm_Kind
			Case 0
				Pn = True
			Case 1
				Pn = False
				If Not noOrigin Then
					If Not RecalcMode AndAlso Not DerivedByInitVal AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0 Then
						Pn = True
					ElseIf RecalcMode AndAlso Not DerivedByInitVal AndAlso InRecalcInit Then
						Pn = True
					ElseIf 寰 Then
						Pn = True
					End If
				End If
			Case 2
				Pn = RecalcMode AndAlso Not DerivedByInitVal AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case 4
				Pn = Not 畛
			Case 5
				Pn = Not noOrigin AndAlso Not RecalcMode AndAlso Not DerivedByInitVal AndAlso Not 畛 AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case 6
				Pn = RecalcMode AndAlso Not DerivedByInitVal AndAlso Not 畛 AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case 9
				Pn = Not noOrigin AndAlso Not RecalcMode AndAlso Not DerivedByInitVal AndAlso 寫 AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case 10
				Pn = RecalcMode AndAlso Not DerivedByInitVal AndAlso 寫 AndAlso DerivedOrigin IsNot Nothing AndAlso DerivedOrigin.Length <> 0
			Case Else
				Throw New WorkFrameException("52830,mr")
		End Select

		If Pn Then
			尠()
			Px = pm_Px
		End If

		mr = Pn
	End Function

	''' <summary>
	''' Only allowed inside a cursor or relation-check hook; the object is kept in 宀 until the next
	''' check in 妛 clears it.
	''' </summary>
	Public Sub BackToLocalWith(ByVal rm_Object As Object)
		疚("BackToLocalWith")
		If Not (InCursorHook) AndAlso Not (InRelCheckHookMethod) Then
			Throw New WorkFrameException("｢フックメソッド Check 類または RelCheck 類の中でないので無効 (BackToLocalWith)｣")
		End If

		宀 = rm_Object
	End Sub

	''' <summary>
	''' Only the local side reacts, through HookStatus; on the central side it does nothing.
	''' </summary>
	Public Sub Beep()
		If Not (IsCentralFormBase()) Then
			HookStatus()
		End If
	End Sub

	''' <summary>
	''' ORs the flag into 寞; 斈 clears it by ANDing with 65535 minus the flag, so flag 16 masks with
	''' 65519.
	''' </summary>
	Friend Sub 孺(ByVal pm_Flag As Integer)
		寞 = CShort(寞 Or pm_Flag)
	End Sub

	Friend Sub 斈(ByVal pm_Flag As Integer)
		寞 = CShort(寞 And (65535 - pm_Flag))
	End Sub

	''' <summary>
	''' Nothing and strings for which DOPL.禹 gives empty both become Nothing, so blank input is
	''' stored as "no value".
	''' </summary>
	Protected Friend Function na(ByVal pm_Text As String) As String
		If pm_Text Is Nothing OrElse DOPL.禹(pm_Text).Length = 0 Then
			na = Nothing
		Else
			na = pm_Text
		End If
	End Function

	''' <summary>
	''' A zero for an item that currently has no value stays Nothing, so assigning 0 does not turn
	''' an empty item into a filled one; ny does the same for integers.
	''' </summary>
	Protected Friend Function nt(ByVal pm_Value As Decimal, ByVal pm_Item As ItemBase) As WrpDecimal
		If pm_Value = 0 AndAlso pm_Item.cuVal Is Nothing Then
			nt = Nothing
		Else
			nt = WrpDecimal.valueOf(pm_Value)
		End If
	End Function

	Protected Friend Function ny(ByVal pm_Value As Integer, ByVal pm_Item As ItemBase) As WrpInteger
		If pm_Value = 0 AndAlso pm_Item.cuVal Is Nothing Then
			ny = Nothing
		Else
			ny = WrpInteger.valueOf(pm_Value)
		End If
	End Function

	Public Function getCommon() As CommonBase
		getCommon = 孰
	End Function

	Protected Sub n8(ByVal pm_Common As CommonBase)
		孰 = pm_Common
	End Sub

	''' <summary>
	''' Records the Common class name; with DebugConfig, a local non-孀 child whose name differs from
	''' its parent's, ignoring case, gets a warning box.
	''' </summary>
	Protected Sub a8(ByVal pm_CommonName As String)
		孩 = pm_CommonName
		If parentFB IsNot Nothing AndAlso Not (IsCentralFormBase()) AndAlso Not (孀) AndAlso Not (parentFB.孩.ToUpper().Equals(孩.ToUpper())) AndAlso DebugConfig Then
			Me.豁(myForm, DOPL.舂() & "この FormBase '" & MainForm & "FormBase' の Common のクラス名 '" & _
			孩 & "' は､ " & _
			"親 FormBase の Common のクラス名 '" & _
			parentFB.孩 & "' と不一致です。", _
			MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
		End If
	End Sub

	'----------------------------------------------------------
	'　FormSetup22 で指定された区画の位置を設定する。
	'----------------------------------------------------------
	Friend Sub 婀(ByVal pm_BodyPx As Integer, ByVal pm_EBodyPx As Integer, ByVal pm_TailPx As Integer, ByVal pm_PrpC As Integer)
		' Sets the section bounds and derives the widths: HeadV = BodyPx, TailV = PrpC - TailPx,
		' and BodyV or EBodyV from the section length over the row count, which must divide evenly
		' (81750, 81770). n5 must run first for MaxDe. BodyPx 5, EBodyPx 35, TailPx 35, PrpC 40,
		' MaxDe 9 and MaxEDe -1 give HeadV 5, BodyV 3, EBodyV 0, TailV 5 and 瘴 13 columns.
		BodyPx = pm_BodyPx
		EBodyPx = pm_EBodyPx
		TailPx = pm_TailPx
		PrpC = pm_PrpC

		HeadV = BodyPx
		TailV = PrpC - TailPx

		If MaxDe = -1 Then
			BodyV = 0
		Else
			BodyV = (pm_EBodyPx - pm_BodyPx) \ (MaxDe + 1)
			If (pm_EBodyPx - pm_BodyPx) Mod (MaxDe + 1) <> 0 Then
				Throw New WorkFrameException("81750,FormSetup22Common")
			End If
		End If
		If MaxEDe = -1 Then
			EBodyV = 0
		Else
			EBodyV = (pm_TailPx - pm_EBodyPx) \ (MaxEDe + 1)
			If (pm_TailPx - pm_EBodyPx) Mod (MaxEDe + 1) <> 0 Then
				Throw New WorkFrameException("81770,FormSetup22Common")
			End If
		End If

		瘴 = HeadV + BodyV + EBodyV + TailV
	End Sub

	''' <summary>
	''' Unpacks option bits from the lowest up: bits 0 to 18 go to 孑, 孀, 嫦, 嫺, 嫻, 孅, 嬋, 孃, 嫖, 嬾, 嬶,
	''' 痞, 嬌, 嫩, 嫗, 嫣, 媽, 嬪 and 嫂; bits 19 to 24 are skipped; bits 25 to 27 go to 嫐, 嬲 and 嬖; bit 28
	''' is skipped; bit 29 is RunOptionInitValue and bit 30 孕. FormOptionCode combines pm_Low with
	''' pm_High times 2^30 as a Long.
	''' </summary>
	Protected Overridable Sub kz(ByVal pm_Flags As Integer, ByVal pm_Arg2 As Integer, ByVal pm_Low As Integer, ByVal pm_High As Integer)
		孑 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		孀 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嫦 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嫺 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嫻 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		孅 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嬋 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		孃 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嫖 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嬾 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嬶 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		痞 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嬌 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嫩 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嫗 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嫣 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		媽 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嬪 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嫂 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		pm_Flags \= 2
		pm_Flags \= 2
		pm_Flags \= 2
		pm_Flags \= 2
		pm_Flags \= 2
		pm_Flags \= 2
		嫐 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嬲 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		嬖 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		pm_Flags \= 2
		RunOptionInitValue = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		孕 = pm_Flags Mod 2 = 1
		FormOptionCode = pm_Low + 1073741824L * pm_High
	End Sub

	''' <summary>
	''' Unpacks project options: bit 0 to 孕, bit 1 to RunOptionProjOptimizeCaTransfer, bit 2
	''' skipped, bit 3 read for 孚.
	''' </summary>
	Protected Sub jk(ByVal pm_Flags As Integer)
		孕 = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		RunOptionProjOptimizeCaTransfer = pm_Flags Mod 2 = 1
		pm_Flags \= 2
		pm_Flags \= 2
		孚 = pm_Flags Mod 2 = 1
		孚 = False
		pm_Flags \= 2
	End Sub

	''' <summary>
	''' Bounds-checked access to the item table; every item lookup in this class goes through it.
	''' </summary>
	Protected Friend Function nb(ByVal pm_Px As Integer) As ItemBase
		If pm_Px >= 0 AndAlso pm_Px < PrpC Then
			nb = itemTable(pm_Px)
		Else
			Throw New WorkFrameException("85370,nb")
		End If
	End Function

	''' <summary>
	''' Public lookup with its own parameter message; it checks the range before nb does.
	''' </summary>
	Public Function getItemBaseFromPx(ByVal pm_Px As Integer) As ItemBase

		If pm_Px < 0 OrElse pm_Px >= PrpC Then
			Throw New WorkFrameException("｢パラメタの誤り (getItemBaseFromPx)｣")
		End If

		Dim itmb As ItemBase = nb(pm_Px)

		Return itmb
	End Function

	''' <summary>
	''' Maps any Px of a body column to the same column in row pm_DeIndex; adding BodyV keeps the
	''' Mod operand non-negative. With BodyPx 5, BodyV 3, Px 12 and row 4: (12 - 5 + 3) Mod 3 = 1,
	''' giving 5 + 1 + 12 = 18.
	''' </summary>
	Public Function GetBodyPx(ByVal pm_Px As Integer, ByVal pm_DeIndex As Integer) As Integer
		GetBodyPx = BodyPx + (pm_Px - BodyPx + BodyV) Mod BodyV + BodyV * pm_DeIndex
	End Function

	''' <summary>
	''' Allocates PrpC items, one scratch item per body and extra-body column, and one RepItem per
	''' column (HeadV + BodyV + EBodyV + TailV, which equals 瘴). 婀 must have set PrpC and the widths
	''' first; with no repeated columns 孥 is left unallocated.
	''' </summary>
	Protected Sub n9(ByVal pm_MainForm As String)
		MainForm = pm_MainForm
		Prohibited = False

		ReDim itemTable(PrpC - 1)
		Dim qxIndex As Integer
		Dim I As Integer
		For I = 0 To PrpC - 1
			itemTable(I) = New ItemBase(CType(Me, FormBase))
		Next
		Dim J As Integer = BodyV + EBodyV - 1
		Dim lastQx As Integer
		If J >= 0 Then
			ReDim 孥(J)
			For rowIndex As Integer = 0 To J
				孥(rowIndex) = New ItemBase(CType(Me, FormBase))
			Next
		End If
		lastQx = HeadV + J + TailV
		ReDim 疽(lastQx)
		For qxIndex = 0 To lastQx
			疽(qxIndex) = New RepItem()
		Next
	End Sub

	''' <summary>
	''' Stamps the current Mode into InitValStatus and into every item's Modified.
	''' </summary>
	Friend Sub 娚()
		InitValStatus = Mode

		Dim I As Integer
		For I = 0 To PrpC - 1
			nb(I).Modified = CShort(Mode)
		Next
	End Sub

	''' <summary>
	''' Extra-body counterpart of GetBodyPx, using EBodyPx and EBodyV.
	''' </summary>
	Public Function GetEBodyPx(ByVal pm_Px As Integer, ByVal pm_DeIndex As Integer) As Integer
		GetEBodyPx = EBodyPx + (pm_Px - EBodyPx + EBodyV) Mod EBodyV + EBodyV * pm_DeIndex
	End Function

	Protected Function mc(ByVal pm_Value As Object) As Decimal
		mc = mc(pm_Value, Nothing)
	End Function

	''' <summary>
	''' Conversion helpers that take an optional item (mc, ra, rb, rc, md, mf, mg, mj, mk) give the
	''' empty result (0, False or Nothing) when the item holds an error code in 噬, and throw when
	''' the value has the wrong wrapper type.
	''' </summary>
	Protected Function mc(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As Decimal
		If pm_Item IsNot Nothing AndAlso pm_Item.噬 <> 0 Then
			mc = 0
		ElseIf pm_Value Is Nothing Then
			mc = 0
		ElseIf TypeOf pm_Value Is WrpDecimal Then
			mc = CType(pm_Value, WrpDecimal).DecimalV
		Else
			Throw New WorkFrameException("80610,mc")
		End If
	End Function

	''' <summary>
	''' rh, ri and rj wrap a nullable value in a new wrapper object, or return Nothing when it has
	''' no value.
	''' </summary>
	Protected Function rh(ByVal pm_Value As Decimal?) As WrpDecimal
		If Not (pm_Value.HasValue) Then
			rh = Nothing
		Else
			rh = New WrpDecimal(pm_Value.Value)
		End If
	End Function

	Protected Function ri(ByVal pm_Value As Integer?) As WrpInteger
		If Not (pm_Value.HasValue) Then
			ri = Nothing
		Else
			ri = New WrpInteger(pm_Value.Value)
		End If
	End Function

	Protected Function rj(ByVal pm_Value As Boolean?) As WrpBoolean
		If Not (pm_Value.HasValue) Then
			rj = Nothing
		Else
			rj = New WrpBoolean(pm_Value.Value)
		End If
	End Function

	''' <summary>
	''' Boxes plain Decimal, Integer and Boolean values into new wrappers; Nothing and other types
	''' are returned as given.
	''' </summary>
	Friend Function 娉(ByVal pm_Value As Object) As Object
		If pm_Value Is Nothing Then
			娉 = Nothing
		ElseIf TypeOf pm_Value Is Decimal Then
			娉 = New WrpDecimal(CDec(pm_Value))
		ElseIf TypeOf pm_Value Is Integer Then
			娉 = New WrpInteger(CInt(pm_Value))
		ElseIf TypeOf pm_Value Is Boolean Then
			娉 = New WrpBoolean(CBool(pm_Value))
		Else
			娉 = pm_Value
		End If
	End Function

	Protected Function ra(ByVal pm_Value As Object) As Decimal?
		ra = ra(pm_Value, Nothing)
	End Function

	Protected Function ra(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As Decimal?
		If pm_Item IsNot Nothing AndAlso pm_Item.噬 <> 0 Then
			ra = Nothing
		ElseIf pm_Value Is Nothing Then
			ra = Nothing
		ElseIf TypeOf pm_Value Is WrpDecimal Then
			ra = ToNullableDecimal(CType(pm_Value, WrpDecimal))
		ElseIf TypeOf pm_Value Is Decimal? Then
			ra = CType(pm_Value, Decimal?)
		Else
			Throw New WorkFrameException("80628,ra")
		End If
	End Function

	Protected Function rb(ByVal pm_Value As Object) As Integer?
		rb = rb(pm_Value, Nothing)
	End Function

	Protected Function rb(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As Integer?
		If pm_Item IsNot Nothing AndAlso pm_Item.噬 <> 0 Then
			rb = Nothing
		ElseIf pm_Value Is Nothing Then
			rb = Nothing
		ElseIf TypeOf pm_Value Is WrpInteger Then
			rb = ToNullableInteger(CType(pm_Value, WrpInteger))
		ElseIf TypeOf pm_Value Is Integer? Then
			rb = CType(pm_Value, Integer?)
		Else
			Throw New WorkFrameException("80627,rb")
		End If
	End Function

	Protected Function rc(ByVal pm_Value As Object) As Boolean?
		rc = rc(pm_Value, Nothing)
	End Function

	Protected Function rc(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As Boolean?
		If pm_Item IsNot Nothing AndAlso pm_Item.噬 <> 0 Then
			rc = Nothing
		ElseIf pm_Value Is Nothing Then
			rc = Nothing
		ElseIf TypeOf pm_Value Is WrpBoolean Then
			rc = ToNullableBoolean(CType(pm_Value, WrpBoolean))
		ElseIf TypeOf pm_Value Is Boolean? Then
			rc = CType(pm_Value, Boolean?)
		Else
			Throw New WorkFrameException("80826,rc")
		End If
	End Function

	Private Function ToNullableDecimal(ByVal pm_Value As WrpDecimal) As Decimal?
		If pm_Value Is Nothing Then
			ToNullableDecimal = Nothing
		Else
			ToNullableDecimal = pm_Value.DecimalV
		End If
	End Function

	Private Function ToNullableInteger(ByVal pm_Value As WrpInteger) As Integer?
		If pm_Value Is Nothing Then
			ToNullableInteger = Nothing
		Else
			ToNullableInteger = pm_Value.IntegerV
		End If
	End Function

	Private Function ToNullableBoolean(ByVal pm_Value As WrpBoolean) As Boolean?
		If pm_Value Is Nothing Then
			ToNullableBoolean = Nothing
		Else
			ToNullableBoolean = pm_Value.BooleanV
		End If
	End Function

	''' <summary>
	''' For a head or tail Px it returns that item's decimal value. For a body or extra-body Px it
	''' sums the values of rows 0 to LastDe - 1 (or LastEDe - 1), starting at pm_Px and stepping by
	''' the row width, skipping empty ones; with Px 5, BodyV 3 and LastDe 3 it adds Px 5, 8 and 11,
	''' and it returns Nothing when all are empty.
	''' </summary>
	Protected Function rf(ByVal pm_Px As Integer) As Decimal?
		Dim Pn As Decimal? = Nothing
		If pm_Px < BodyPx Then
			Pn = ToNullableDecimal(CType(nb(pm_Px).cuVal, WrpDecimal))
		ElseIf pm_Px < EBodyPx Then
			Dim rowIndex As Integer
			Dim rowValue As Decimal?
			For rowIndex = 0 To LastDe - 1
				rowValue = ToNullableDecimal(CType(nb(pm_Px + rowIndex * BodyV).cuVal, WrpDecimal))
				If rowValue.HasValue Then
					If Not Pn.HasValue Then
						Pn = rowValue
					Else
						Pn = Pn + rowValue
					End If
				End If
			Next
		ElseIf pm_Px < TailPx Then
			Dim rowIndex As Integer
			Dim rowValue As Decimal?
			For rowIndex = 0 To LastEDe - 1
				rowValue = ToNullableDecimal(CType(nb(pm_Px + rowIndex * EBodyV).cuVal, WrpDecimal))
				If rowValue.HasValue Then
					If Not Pn.HasValue Then
						Pn = rowValue
					Else
						Pn = Pn + rowValue
					End If
				End If
			Next
		Else
			Pn = ToNullableDecimal(CType(nb(pm_Px).cuVal, WrpDecimal))
		End If

		rf = Pn
	End Function

	''' <summary>
	''' Integer counterpart of rf with the same row walk and empty handling.
	''' </summary>
	Protected Function rg(ByVal pm_Px As Integer) As Integer?
		Dim Pn As Integer? = Nothing
		If pm_Px < BodyPx Then
			Pn = ToNullableInteger(CType(nb(pm_Px).cuVal, WrpInteger))
		ElseIf pm_Px < EBodyPx Then
			Dim rowIndex As Integer
			Dim rowValue As Integer?
			For rowIndex = 0 To LastDe - 1
				rowValue = ToNullableInteger(CType(nb(pm_Px + rowIndex * BodyV).cuVal, WrpInteger))
				If rowValue.HasValue Then
					If Not Pn.HasValue Then
						Pn = rowValue
					Else
						Pn = Pn + rowValue
					End If
				End If
			Next
		ElseIf pm_Px < TailPx Then
			Dim rowIndex As Integer
			Dim rowValue As Integer?
			For rowIndex = 0 To LastEDe - 1
				rowValue = ToNullableInteger(CType(nb(pm_Px + rowIndex * EBodyV).cuVal, WrpInteger))
				If rowValue.HasValue Then
					If Not Pn.HasValue Then
						Pn = rowValue
					Else
						Pn = Pn + rowValue
					End If
				End If
			Next
		Else
			Pn = ToNullableInteger(CType(nb(pm_Px).cuVal, WrpInteger))
		End If

		rg = Pn
	End Function

	Protected Function md(ByVal pm_Value As Object) As WrpDecimal
		md = md(pm_Value, Nothing)
	End Function

	Protected Function md(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As WrpDecimal
		If pm_Item IsNot Nothing AndAlso pm_Item.噬 <> 0 Then
			md = Nothing
		ElseIf pm_Value Is Nothing Then
			md = Nothing
		ElseIf TypeOf pm_Value Is WrpDecimal Then
			md = CType(pm_Value, WrpDecimal)
		Else
			Throw New WorkFrameException("80611,md")
		End If
	End Function

	Protected Function mf(ByVal pm_Value As Object) As Integer
		mf = mf(pm_Value, Nothing)
	End Function

	Protected Function mf(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As Integer
		If pm_Item IsNot Nothing AndAlso pm_Item.噬 <> 0 Then
			mf = 0
		ElseIf pm_Value Is Nothing Then
			mf = 0
		ElseIf TypeOf pm_Value Is WrpInteger Then
			mf = CType(pm_Value, WrpInteger).intValue()
		Else
			Throw New WorkFrameException("80620,mf")
		End If
	End Function

	Protected Function mg(ByVal pm_Value As Object) As WrpInteger
		mg = mg(pm_Value, Nothing)
	End Function

	Protected Function mg(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As WrpInteger
		If pm_Item IsNot Nothing AndAlso pm_Item.噬 <> 0 Then
			mg = Nothing
		ElseIf pm_Value Is Nothing Then
			mg = Nothing
		ElseIf TypeOf pm_Value Is WrpInteger Then
			mg = CType(pm_Value, WrpInteger)
		Else
			Throw New WorkFrameException("80621,mg")
		End If
	End Function

	Protected Function mh(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As String
		mh = mh(pm_Value, pm_Item, 0)
	End Function

	''' <summary>
	''' Option 1 returns an empty string for an item with an error code; an empty value becomes an
	''' empty string with 嬖 or MaxLength characters from 堡 without it; with 嬖 a string goes through
	''' DOPL.禹.
	''' </summary>
	Protected Function mh(ByVal pm_Value As Object, ByVal pm_Item As ItemBase, ByVal pm_Option As Integer) As String
		If pm_Option = 1 AndAlso pm_Item.噬 <> 0 Then
			mh = String.Empty
		ElseIf pm_Value Is Nothing Then
			If 嬖 Then
				mh = String.Empty
			Else
				mh = 堡(pm_Item.MaxLength)
			End If
		ElseIf TypeOf pm_Value Is String Then
			If 嬖 Then
				mh = DOPL.禹(CStr(pm_Value))
			Else
				mh = CStr(pm_Value)
			End If
		Else
			Throw New WorkFrameException("80710,mh")
		End If
	End Function

	Protected Function mj(ByVal pm_Value As Object) As Boolean
		mj = mj(pm_Value, Nothing)
	End Function

	Protected Function mj(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As Boolean
		If pm_Item IsNot Nothing AndAlso pm_Item.噬 <> 0 Then
			mj = False
		ElseIf pm_Value Is Nothing Then
			mj = False
		ElseIf TypeOf pm_Value Is WrpBoolean Then
			mj = CType(pm_Value, WrpBoolean).booleanValue()
		Else
			Throw New WorkFrameException("80810,mj")
		End If
	End Function

	Protected Function mk(ByVal pm_Value As Object) As WrpBoolean
		mk = mk(pm_Value, Nothing)
	End Function

	Protected Function mk(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As WrpBoolean
		If pm_Item IsNot Nothing AndAlso pm_Item.噬 <> 0 Then
			mk = Nothing
		ElseIf pm_Value Is Nothing Then
			mk = Nothing
		ElseIf TypeOf pm_Value Is WrpBoolean Then
			mk = CType(pm_Value, WrpBoolean)
		Else
			Throw New WorkFrameException("80820,mk")
		End If
	End Function

	''' <summary>
	''' Wrapper form of rf: the first non-empty row value is copied into a new WrpDecimal through
	''' its string form and later rows are combined with add.
	''' </summary>
	Protected Function ml(ByVal pm_Px As Integer) As WrpDecimal
		Dim Pn As WrpDecimal = Nothing
		If pm_Px < BodyPx Then
			Pn = CType(nb(pm_Px).cuVal, WrpDecimal)
		ElseIf pm_Px < EBodyPx Then
			Dim rowIndex As Integer
			For rowIndex = 0 To LastDe - 1
				Dim rowValue As WrpDecimal = CType(nb(pm_Px + rowIndex * BodyV).cuVal, WrpDecimal)
				If rowValue IsNot Nothing Then
					If Pn Is Nothing Then
						Pn = New WrpDecimal(rowValue.toString())
					Else
						Pn = Pn.add(rowValue)
					End If
				End If
			Next
		ElseIf pm_Px < TailPx Then
			Dim rowIndex As Integer
			For rowIndex = 0 To LastEDe - 1
				Dim rowValue As WrpDecimal = CType(nb(pm_Px + rowIndex * EBodyV).cuVal, WrpDecimal)
				If rowValue IsNot Nothing Then
					If Pn Is Nothing Then
						Pn = New WrpDecimal(rowValue.toString())
					Else
						Pn = Pn.add(rowValue)
					End If
				End If
			Next
		Else
			Pn = CType(nb(pm_Px).cuVal, WrpDecimal)
		End If

		ml = Pn
	End Function

	''' <summary>
	''' Wrapper form of rg; each step builds a new WrpInteger from the running integer total.
	''' </summary>
	Protected Function mo(ByVal pm_Px As Integer) As WrpInteger
		Dim Pn As WrpInteger = Nothing
		If pm_Px < BodyPx Then
			Pn = CType(nb(pm_Px).cuVal, WrpInteger)
		ElseIf pm_Px < EBodyPx Then
			Dim rowIndex As Integer
			For rowIndex = 0 To LastDe - 1
				Dim rowValue As WrpInteger = CType(nb(pm_Px + rowIndex * BodyV).cuVal, WrpInteger)
				If rowValue IsNot Nothing Then
					If Pn Is Nothing Then
						Pn = WrpInteger.valueOf(rowValue.intValue())
					Else
						Pn = WrpInteger.valueOf(Pn.intValue() + rowValue.intValue())
					End If
				End If
			Next
		ElseIf pm_Px < TailPx Then
			Dim rowIndex As Integer
			For rowIndex = 0 To LastEDe - 1
				Dim rowValue As WrpInteger = CType(nb(pm_Px + rowIndex * EBodyV).cuVal, WrpInteger)
				If rowValue IsNot Nothing Then
					If Pn Is Nothing Then
						Pn = WrpInteger.valueOf(rowValue.intValue())
					Else
						Pn = WrpInteger.valueOf(Pn.intValue() + rowValue.intValue())
					End If
				End If
			Next
		Else
			Pn = CType(nb(pm_Px).cuVal, WrpInteger)
		End If

		mo = Pn
	End Function

	''' <summary>
	''' mq and mp turn the row sums into plain numbers, with an all-empty column giving 0.
	''' </summary>
	Protected Function mq(ByVal pm_Px As Integer) As Integer
		mq = mf(CObj(mo(pm_Px)))
	End Function

	Protected Function mp(ByVal pm_Px As Integer) As Decimal
		mp = mc(CObj(ml(pm_Px)))
	End Function

	''' <summary>
	''' Converts a column index to the Px of that column in row 0 of its section. With BodyPx 5,
	''' BodyV 3, EBodyV 2 and EBodyPx 35, column 9 lies in the extra body and maps to 9 - 5 - 3 + 35
	''' = 36. A column at or beyond the last one throws 27170.
	''' </summary>
	Friend Function 娜(ByVal pm_Qx As Integer) As Integer
		'渡された Qx 値を Px へ。
		If pm_Qx < BodyPx Then
			娜 = pm_Qx
		ElseIf pm_Qx < BodyPx + BodyV Then
			娜 = pm_Qx
		ElseIf pm_Qx < BodyPx + BodyV + EBodyV Then
			娜 = pm_Qx - BodyPx - BodyV + EBodyPx
		ElseIf pm_Qx < BodyPx + BodyV + EBodyV + TailV Then
			娜 = pm_Qx - BodyPx - BodyV - EBodyV + TailPx
		Else
			Throw New WorkFrameException("27170,GetPxFromQx")
		End If
	End Function

	''' <summary>
	''' Inverse of 娜: body and extra-body Px values fold onto their column by Mod of the row width,
	''' so with BodyPx 5, BodyV 3 and EBodyPx 35, Px 20 gives 5 + 15 Mod 3 = 5. Px values at or past
	''' PrpC are not rejected.
	''' </summary>
	Public Function GetQxFromPx(ByVal pm_Px As Integer) As Integer
		If pm_Px < BodyPx Then
			GetQxFromPx = pm_Px
		ElseIf pm_Px < EBodyPx Then
			Dim Temp_No As Integer = pm_Px - BodyPx
			GetQxFromPx = BodyPx + Temp_No Mod BodyV
		ElseIf pm_Px < TailPx Then
			Dim Temp_No As Integer = pm_Px - EBodyPx
			GetQxFromPx = BodyPx + BodyV + Temp_No Mod EBodyV
		Else
			GetQxFromPx = BodyPx + BodyV + EBodyV + pm_Px - TailPx
		End If
	End Function

	''' <summary>
	''' Row index of a Px inside the body or extra body, -1 for head and tail.
	''' </summary>
	Friend Function 娑(ByVal pm_Px As Integer) As Integer
		If pm_Px < BodyPx Then
			娑 = -1
		ElseIf pm_Px < EBodyPx Then
			娑 = (pm_Px - BodyPx) \ BodyV
		ElseIf pm_Px < TailPx Then
			娑 = (pm_Px - EBodyPx) \ EBodyV
		Else
			娑 = -1
		End If
	End Function

	Protected Sub n6(ByVal pm_Item As ItemBase)
		n6(pm_Item.CpPx)
	End Sub

	''' <summary>
	''' Unless 疼 is set, shifts the item's history one step: the current value and status become the
	''' ex value and status, and the old ex status moves to 喙.
	''' </summary>
	Protected Sub n6(ByVal pm_Px As Integer)
		If Not (疼) Then
			Dim Xc_yix As ItemBase = nb(pm_Px)
			Xc_yix.exVal = Xc_yix.cuVal
			Xc_yix.喙 = Xc_yix.ExStatus
			Xc_yix.ExStatus = Xc_yix.StatusC
		End If
	End Sub

	''' <summary>
	''' Returns the text before the first space and keeps the rest of the buffer after
	''' DOPL.Decimal_Spacing. With no space left it returns an empty string and leaves the buffer as
	''' it is, so the last token needs a trailing space. A space in the first position throws 83920.
	''' </summary>
	Private Function GetSmrPrm() As String
		疚("プロパティ内部処理")
		Dim result As String
		Dim separatorPos As Integer = DOPL.秕(smrBuffer, " ")
		If separatorPos = 0 Then
			result = String.Empty
		ElseIf separatorPos >= 2 Then
			Dim head As String = DOPL.秬(smrBuffer, separatorPos - 1)
			Dim totalLength As Integer = smrBuffer.Length
			If totalLength > separatorPos Then
				smrBuffer = DOPL.Decimal_Spacing(DOPL.秧(smrBuffer, totalLength - separatorPos))
			ElseIf totalLength = separatorPos Then
				smrBuffer = String.Empty
			Else
				Throw New WorkFrameException("83910,GetSmrPrm")
			End If
			result = head
		Else
			Throw New WorkFrameException("83920,GetSmrPrm")
		End If
		GetSmrPrm = result
	End Function

	''' <summary>
	''' m1 to m4 re-run checks over the head, body row De, extra-body row De and the tail; each
	''' returns the code of the last failing item, so a later failure replaces an earlier one. The
	''' row versions run only when at least one row exists.
	''' </summary>
	Protected Overrides Function m1() As Integer
		Dim N As Integer
		Dim amulate2 As Integer = 0
		For N = 0 To HeadV - 1
			Dim checkResult As Integer = RecalcCheckItem(N)
			If checkResult <> 0 Then
				amulate2 = checkResult
			End If
		Next
		m1 = amulate2
	End Function

	Protected Overrides Function m2() As Integer
		Dim N As Integer
		Dim amulate2 As Integer = 0
		Dim xxxm As Integer = BodyV * De
		If LastDe > 0 Then
			For N = BodyPx To BodyPx + BodyV - 1
				Dim PN2 As Integer = N + xxxm
				Dim checkResult As Integer = RecalcCheckItem(PN2)
				If checkResult <> 0 Then
					amulate2 = checkResult
				End If
			Next
		End If
		m2 = amulate2
	End Function

	Protected Overrides Function m3() As Integer
		Dim N As Integer
		Dim amulate2 As Integer = 0
		Dim xxxmi As Integer = EBodyV * De
		If LastEDe > 0 Then
			For N = EBodyPx To EBodyPx + EBodyV - 1
				Dim PN2 As Integer = N + xxxmi
				Dim checkResult As Integer = RecalcCheckItem(PN2)
				If checkResult <> 0 Then
					amulate2 = checkResult
				End If
			Next
		End If
		m3 = amulate2
	End Function

	Protected Overrides Function m4() As Integer
		Dim N As Integer
		Dim amulate2 As Integer = 0
		For N = TailPx To TailPx + TailV - 1
			Dim checkResult As Integer = RecalcCheckItem(N)
			If checkResult <> 0 Then
				amulate2 = checkResult
			End If
		Next
		m4 = amulate2
	End Function

	''' <summary>
	''' Counts missing required values. The running result packs the total in the part below 32768
	''' and a second count in the part above it; for 2 missing items with one counted in the upper
	''' part, the packed value is 2 + 32768 = 32770. The head check returns only the upper part of
	''' the head scan. The full check scans head, entered body and extra-body rows and tail, and
	''' returns the total.
	''' </summary>
	Public Function CompleteCheck(ByVal pm_HeadCheck As Boolean) As Integer
		疚("CompleteCheck")

		對 = -1
		專 = -1

		Dim FL As Integer
		Dim firstFocus As Integer
		Dim firstRequired As Integer
		Dim missingCount As Integer
		Dim work_for_open As Integer = 0
		If HeadV > 0 Then
			work_for_open = CountMissing(0, BodyPx, work_for_open)
		End If

		If pm_HeadCheck Then
			' Only when some head items are counted in the upper part is the "HeadCompleteC"
			' request made.
			Dim headMissing As Integer = work_for_open \ 32768
			If headMissing > 0 Then
				WorkBool = 譽("HeadCompleteC")
			End If
			FL = headMissing
		Else
			If BodyV > 0 Then
				Dim I2D As Integer
				For I2D = 0 To LastDe - 1
					Dim Px2 As Integer = BodyPx + BodyV * I2D
					work_for_open = CountMissing(Px2, Px2 + BodyV, work_for_open)
				Next
			End If

			If EBodyV > 0 Then
				Dim I2D As Integer
				For I2D = 0 To LastEDe - 1
					Dim Px2 As Integer = EBodyPx + EBodyV * I2D
					work_for_open = CountMissing(Px2, Px2 + EBodyV, work_for_open)
				Next
			End If

			If TailV > 0 Then
				work_for_open = CountMissing(TailPx, PrpC, work_for_open)
			End If

			firstFocus = 對
			firstRequired = 專

			missingCount = work_for_open Mod 32768
			If missingCount > 0 Then
				WorkBool = 譽("CompleteC")
				' With DebugConfig, a warning appears when a required item is missing but no
				' missing item could take focus.
				If DebugConfig AndAlso firstFocus = -1 AndAlso firstRequired <> -1 Then
					Me.豁(myForm, DOPL.舂() & "値の設定されていない必須項目 '" & getRI(GetQxFromPx(firstRequired)).RepItemName & "' (Px 値 = " & DOPL.誥(firstRequired) & ") がありますが､ そこにフォーカスを移動する" & _
					"ことができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				End If
			End If

			對 = firstFocus

			FL = missingCount
		End If

		CompleteCheck = FL
	End Function

	''' <summary>
	''' Adds one section range to the packed counts. TypeA 114 is skipped, as are, with 嫐 and 婬's
	''' first option, items of other blocks or with status 2. Status 0 throws. Statuses up to 5
	''' count as missing. Other items count only when their in/out mode for the current Mode is 1 or
	''' 3 and the value is empty, zero under 嫻, or blank on the aligned side under 嚊. The packing
	''' holds while fewer than 32768 items are counted.
	''' </summary>
	Private Function CountMissing(ByVal pm_First As Integer, ByVal pm_Last As Integer, ByVal pm_Counts As Integer) As Integer
		Dim I As Integer
		Dim missing As Integer = pm_Counts Mod 32768
		Dim missingFocusable As Integer = pm_Counts \ 32768

		For I = pm_First To pm_Last - 1
			Dim AZ As ItemBase = nb(I)

			If AZ.TypeA = 114 Then
				Continue For
			End If

			If 嫐 AndAlso DOPL.祟(婬) = "1"c AndAlso AZ.噫 <> ActiveBlockNo Then
				Continue For
			End If

			If 嫐 AndAlso DOPL.祟(婬) = "1"c AndAlso AZ.StatusC = 2 Then
				Continue For
			End If

			If AZ.StatusC = 0 Then
				Throw New WorkFrameException("｢項目 (" & getRI(GetQxFromPx(I)).RepItemName & ") への値の設定または初期化がまだなされていません｣")
			End If

			If AZ.StatusC <= 5 Then
				missing += 1

				' For status-based misses the upper count covers items other than the current Px;
				' for value-based misses it covers items where 啅 holds.
				If I <> Px Then
					missingFocusable += 1
				End If

				If AZ.啅() AndAlso 對 = -1 Then
					對 = I
				End If

				If 專 = -1 Then
					專 = I
				End If
			Else
				Select Case AZ.GetInOutModeOfMode(Mode)
					Case 1, 3
					Case Else
						Continue For
				End Select

				If AZ.cuVal Is Nothing OrElse (AZ.啀() AndAlso AZ.哢(AZ.cuVal) AndAlso (Not (AZ.咬()) OrElse 嫻)) Then
					missing += 1
					If AZ.啅() Then
						missingFocusable += 1
						If 對 = -1 Then
							對 = I
						End If
					End If
					If 專 = -1 Then
						專 = I
					End If
				ElseIf AZ.咥() Then
					If Not (TypeOf AZ.cuVal Is WrpInteger) Then
						Throw New WorkFrameException("43410,CompletionCheckHelper")
					End If
					If AZ.啀() AndAlso CType(AZ.cuVal, WrpInteger).intValue() = 0 AndAlso 嫻 Then
						missing += 1
						If AZ.啅() Then
							missingFocusable += 1
							If 對 = -1 Then
								對 = I
							End If
						End If
						If 專 = -1 Then
							專 = I
						End If
					End If
				ElseIf AZ.咸() Then
					If Not (TypeOf AZ.cuVal Is WrpDecimal) Then
						Throw New WorkFrameException("43420,CompletionCheckHelper")
					End If
					If AZ.啀() AndAlso CType(AZ.cuVal, WrpDecimal).equals(WrpDecimal.valueOf(Decimal.Zero)) AndAlso 嫻 Then
						missing += 1
						If AZ.啅() Then
							missingFocusable += 1
							If 對 = -1 Then
								對 = I
							End If
						End If
						If 專 = -1 Then
							專 = I
						End If
					End If
				ElseIf AZ.咢() Then
					If Not (TypeOf AZ.cuVal Is WrpBoolean) Then
						Throw New WorkFrameException("43430,CompletionCheckHelper")
					End If
				Else
					If Not (TypeOf AZ.cuVal Is String) Then
						Throw New WorkFrameException("43440,CompletionCheckHelper")
					End If
					Dim sty_data As String = CStr(AZ.cuVal)
					If sty_data.StartsWith(" ") AndAlso AZ.嚀 = 0 AndAlso AZ.嚊 Then
						missing += 1
						If AZ.啅() Then
							missingFocusable += 1
							If 對 = -1 Then
								對 = I
							End If
						End If
						If 專 = -1 Then
							專 = I
						End If
					ElseIf sty_data.EndsWith(" ") AndAlso AZ.嚀 = 1 AndAlso AZ.嚊 Then
						missing += 1
						If AZ.啅() Then
							missingFocusable += 1
							If 對 = -1 Then
								對 = I
							End If
						End If
						If 專 = -1 Then
							專 = I
						End If
					End If
				End If
			End If
		Next

		CountMissing = missing + 32768 * missingFocusable
	End Function

	''' <summary>
	''' Re-runs 妛 on one item with its earlier value, with no same-value shortcut and not as an
	''' insertion, when it takes input in mode 1 or 4, has a status of 2 or more, and is neither
	''' virtual (TypeA 86), a label (79), type 114 nor P kind 88. 趙 follows, and the item is fetched
	''' again afterwards. A failure goes to 賍 and is recorded in 學 and 孵. Qx is restored in all
	''' cases.
	''' </summary>
	Private Function RecalcCheckItem(ByVal pm_Px As Integer) As Integer
		Dim result As Integer
		Dim Qx2 As Integer = Qx
		Dim amulate As Integer = 0
		Dim AZ As ItemBase = nb(pm_Px)
		If AZ.TypeA = 86 Then
			'虚の場合
			result = 0
		Else
			If getRI(GetQxFromPx(pm_Px)).吼 <> 88 AndAlso AZ.TypeA <> 79 AndAlso AZ.TypeA <> 114 Then
				If AZ.GetInOutModeOfMode(1) >= 2 OrElse AZ.GetInOutModeOfMode(4) >= 2 Then
					If AZ.StatusC >= 2 Then
						Dim oldValue As Object = AZ.踵()
						AZ.咆 = AZ.咐
						amulate = 妛(pm_Px, oldValue, AZ.嚔, False, False)
						趙(pm_Px, AZ, False)
						AZ = nb(pm_Px) '再代入
						' On the central side an item is only marked changed when it has a value
						' or its status chain moved; the local side always marks it.
						If Not (IsCentralFormBase()) OrElse AZ.cuVal IsNot Nothing OrElse AZ.StatusC <> AZ.ExStatus OrElse AZ.ExStatus <> AZ.喙 Then
							AZ.Incoherent = True
							AZ.NotifyStatusChanged()
						End If
						If amulate <> CheckCode Then
							Throw New WorkFrameException("71797,RecalcDoCheck")
						End If
						If amulate <> 0 Then
							賍(pm_Px, amulate)
							學 = pm_Px
							孵 = amulate
						End If
					End If
				End If
			End If

			Qx = Qx2
			result = amulate
		End If
		RecalcCheckItem = result
	End Function

	''' <summary>
	''' Builds a table from each column's key (RepItem.吁) to its identifier object, chosen by
	''' section; Nothing when there are no columns. Hashtable.Add throws if two columns share a key.
	''' </summary>
	Public Function getItemIdTable() As System.Collections.Hashtable
		Dim result As System.Collections.Hashtable
		If 瘴 <= 0 Then
			result = Nothing
		Else
			Dim table As New System.Collections.Hashtable
			Dim n As Integer
			For n = 0 To 瘴 - 1
				Dim Key As String = getRI(n).吁()
				If n < HeadV Then
					table.Add(Key, getHdItemId(Key))
				ElseIf n < HeadV + BodyV Then
					table.Add(Key, getBdItemId(Key))
				ElseIf n < HeadV + BodyV + EBodyV Then
					table.Add(Key, getEdItemId(Key))
				Else
					table.Add(Key, getTlItemId(Key))
				End If
			Next
			result = table
		End If
		getItemIdTable = result
	End Function

	Public Function getHdItemIdTable() As System.Collections.Hashtable
		If HeadV <= 0 Then
			getHdItemIdTable = Nothing
		Else
			getHdItemIdTable = getItemIdTable2("H"c)
		End If
	End Function

	Public Function getBdItemIdTable() As System.Collections.Hashtable
		If BodyV <= 0 Then
			getBdItemIdTable = Nothing
		Else
			getBdItemIdTable = getItemIdTable2("B"c)
		End If
	End Function

	Public Function getEdItemIdTable() As System.Collections.Hashtable
		If EBodyV <= 0 Then
			getEdItemIdTable = Nothing
		Else
			getEdItemIdTable = getItemIdTable2("E"c)
		End If
	End Function

	Public Function getTlItemIdTable() As System.Collections.Hashtable
		If TailV <= 0 Then
			getTlItemIdTable = Nothing
		Else
			getTlItemIdTable = getItemIdTable2("T"c)
		End If
	End Function

	''' <summary>
	''' Same as getItemIdTable but keeps only the columns of the section named by "H", "B", "E" or
	''' "T".
	''' </summary>
	Private Function getItemIdTable2(ByVal pm_Part As Char) As System.Collections.Hashtable
		Dim table As New System.Collections.Hashtable

		Dim n As Integer
		For n = 0 To 瘴 - 1
			Dim Key As String = getRI(n).吁()
			If n < HeadV Then
				If pm_Part = "H"c Then
					table.Add(Key, getHdItemId(Key))
				End If
			ElseIf n < HeadV + BodyV Then
				If pm_Part = "B"c Then
					table.Add(Key, getBdItemId(Key))
				End If
			ElseIf n < HeadV + BodyV + EBodyV Then
				If pm_Part = "E"c Then
					table.Add(Key, getEdItemId(Key))
				End If
			ElseIf pm_Part = "T"c Then
				table.Add(Key, getTlItemId(Key))
			End If
		Next

		getItemIdTable2 = table
	End Function

	''' <summary>
	''' Looks up "Hd_" plus the abbreviation first and falls back to "Hv_"; tail lookups use "Tl_"
	''' and "Tv_" the same way.
	''' </summary>
	Public Function getHdItemId(ByVal ps_ItemAbbr As String) As IdentifierHdTl
		Dim idt As IdentifierHdTl = getHdItemId2("Hd_" & ps_ItemAbbr)

		If idt IsNot Nothing Then
			Return idt
		End If

		Return getHdItemId2("Hv_" & ps_ItemAbbr)
	End Function

	Public Function getTlItemId(ByVal ps_ItemAbbr As String) As IdentifierHdTl
		Dim idt As IdentifierHdTl = getHdItemId2("Tl_" & ps_ItemAbbr)

		If idt IsNot Nothing Then
			Return idt
		End If

		Return getHdItemId2("Tv_" & ps_ItemAbbr)
	End Function

	''' <summary>
	''' Linear search over all columns comparing names upper-cased, so the lookup ignores case; the
	''' identifier holds the row-0 Px from 娜.
	''' </summary>
	Private Function getHdItemId2(ByVal pm_Name As String) As IdentifierHdTl
		Dim result As IdentifierHdTl
		Dim upperName As String = pm_Name.ToUpper()
		Dim I As Integer = 0
		While I < 瘴 AndAlso Not getRI(I).RepItemName.ToUpper().Equals(upperName)
			I += 1
		End While
		If I >= 瘴 OrElse Not getRI(I).RepItemName.ToUpper().Equals(upperName) Then
			result = Nothing
		Else
			Dim itemPx As Integer = 娜(I)
			Dim item As ItemBase = nb(itemPx)
			Select Case item.嚆
				Case 10
					result = New IntegerHdTl(itemPx)
				Case 12, 14
					result = New DecimalHdTl(itemPx)
				Case 21
					result = New BooleanHdTl(itemPx)
				Case 31
					result = New ObjectHdTl(itemPx)
				Case Else
					result = New StringHdTl(itemPx)
			End Select
		End If
		getHdItemId2 = result
	End Function

	''' <summary>
	''' Body identifiers carry BodyV as their coefficient, so row n of the column is Offset +
	''' Coefficient * n, as InOutModeN uses.
	''' </summary>
	Public Function getBdItemId(ByVal ps_ItemAbbr As String) As IdentifierBdEd
		Dim idt As IdentifierBdEd = getBdItemId2("Bd_" & ps_ItemAbbr, BodyV)

		If idt IsNot Nothing Then
			Return idt
		End If

		Return getBdItemId2("Bv_" & ps_ItemAbbr, BodyV)
	End Function

	Public Function getEdItemId(ByVal ps_ItemAbbr As String) As IdentifierBdEd
		Dim idt As IdentifierBdEd = getBdItemId2("Ed_" & ps_ItemAbbr, EBodyV)

		If idt IsNot Nothing Then
			Return idt
		End If

		Return getBdItemId2("Ev_" & ps_ItemAbbr, EBodyV)
	End Function

	Private Function getBdItemId2(ByVal pm_Name As String, ByVal pm_Coefficient As Integer) As IdentifierBdEd
		Dim item As ItemBase
		Dim result As IdentifierBdEd
		Dim upperName As String = pm_Name.ToUpper()
		Dim I As Integer = 0
		While I < 瘴 AndAlso Not getRI(I).RepItemName.ToUpper().Equals(upperName)
			I += 1
		End While
		If I >= 瘴 OrElse Not getRI(I).RepItemName.ToUpper().Equals(upperName) Then
			result = Nothing
		Else
			Dim itemPx As Integer = 娜(I)
			item = nb(itemPx)
			Select Case item.嚆
				Case 10
					result = New IntegerBdEd(itemPx, pm_Coefficient)
				Case 12, 14
					result = New DecimalBdEd(itemPx, pm_Coefficient)
				Case 21
					result = New BooleanBdEd(itemPx, pm_Coefficient)
				Case 31
					result = New ObjectBdEd(itemPx, pm_Coefficient)
				Case Else
					result = New StringBdEd(itemPx, pm_Coefficient)
			End Select
		End If
		getBdItemId2 = result
	End Function

	Public Sub InOutModeM(ByVal pm_ItemIdentifier As IdentifierHdTl, ByVal ps_InOutString As String)
		疚("InOutModeM")

		壑(pm_ItemIdentifier.Offset, ps_InOutString)
	End Sub

	''' <summary>
	''' Applies the in/out code to every row of the column, from its Offset up to the end of its
	''' section in steps of the row width, then replaces the upper byte of rep.呰 while keeping the
	''' lower byte from the Smr definition; 1285 with new code 7 becomes 7 * 256 + 5 = 1797.
	''' </summary>
	Public Sub InOutModeM(ByVal pm_ItemIdentifier As IdentifierBdEd, ByVal ps_InOutString As String)
		疚("InOutModeM")

		Dim K As Integer
		Dim rr As RepItem
		Dim i As Integer = pm_ItemIdentifier.Offset
		If i < EBodyPx Then
			K = EBodyPx
		Else
			K = TailPx
		End If
		While i < K
			壑(i, ps_InOutString)
			i = i + pm_ItemIdentifier.Coefficient
		End While

		rr = getRI(GetQxFromPx(pm_ItemIdentifier.Offset))
		rr.呰 = ItemSuper.哈(ps_InOutString) * 256 + (rr.呰 And 255)
	End Sub

	'---------------------------------------
	'入出の値の形式チェック
	'---------------------------------------
	Friend Function 壗(ByVal pm_InOut As String) As Boolean
		' Accepts exactly four characters from "0" to "3", read at positions 1 to 4 with DOPL.祓,
		' where position 3 must be "0" or "2"; "1202" passes and "1212" fails.
		Dim result As Boolean
		If pm_InOut.Length = 4 Then
			Dim pn As Integer = 0
			While pn < 4
				pn = pn + 1
				Dim char_PlOpInOut As Char = DOPL.祓(pm_InOut, pn)
				If char_PlOpInOut < "0"c OrElse "3"c < char_PlOpInOut Then
					Return False
				End If
			End While
			If DOPL.祓(pm_InOut, 3) <> "0"c AndAlso DOPL.祓(pm_InOut, 3) <> "2"c Then
				result = False
			Else
				result = True
			End If
		Else
			result = False
		End If
		Return result
	End Function

	''' <summary>
	''' Validates the code and the Px, then applies the code to the item and to each directly
	''' following TypeA 114 item, stopping at the first item of another type; 踝 runs for each.
	''' </summary>
	Friend Sub 壑(ByVal pm_Px As Integer, ByVal pm_InOut As String)
		If Not 壗(pm_InOut) Then
			Throw New WorkFrameException("｢パラメタの入出の値 '" & pm_InOut & "' の誤り (InOutModeHelper)｣")
		End If
		If pm_Px < 0 OrElse pm_Px >= PrpC Then
			Throw New WorkFrameException("｢パラメタの明細番号の誤り (InOutModeHelper)｣")
		End If

		Dim AZ As ItemBase = nb(pm_Px)
		AZ.啝 = ItemSuper.哈(pm_InOut)
		AZ.踝()

		Dim II As Integer
		For II = pm_Px + 1 To PrpC - 1
			AZ = nb(II)
			If AZ.TypeA <> 114 Then
				Exit For
			End If

			AZ.啝 = ItemSuper.哈(pm_InOut)
			AZ.踝()
		Next
	End Sub

	Public Sub InOutModeN(ByVal pm_ItemIdentifier As IdentifierHdTl, ByVal ps_InOutString As String)
		疚("InOutModeN")
		壑(pm_ItemIdentifier.Offset, ps_InOutString)
	End Sub

	''' <summary>
	''' Row-specific form: the target is Offset + Coefficient * pm_De; the overload without a row
	''' uses De2.
	''' </summary>
	Public Sub InOutModeN(ByVal pm_ItemIdentifier As IdentifierBdEd, ByVal ps_InOutString As String, ByVal pm_De As Integer)
		疚("InOutModeN")
		壑(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De, ps_InOutString)
	End Sub

	Public Sub InOutModeN(ByVal pm_ItemIdentifier As IdentifierBdEd, ByVal ps_InOutString As String)
		疚("InOutModeN")
		壑(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * De2, ps_InOutString)
	End Sub

	''' <summary>
	''' Cuts to pm_LenWid display columns, counting characters accepted by DOPL.稱 (or by 瞻 when
	''' DOPL.舩 is 2) as 1 and all others as 2. A width-2 character that would cross the limit is
	''' replaced by a space: with a limit of 3 and two width-2 characters, the result is the first
	''' one followed by a space.
	''' </summary>
	Public Shared Function LeftWid(ByVal ps_Characters As String, ByVal pm_LenWid As Integer) As String
		Dim result As String = String.Empty
		Dim N As Integer = 0
		Dim C As Integer
		For C = 1 To ps_Characters.Length
			Dim dou As Char = DOPL.祓(ps_Characters, C)
			If DOPL.稱(dou) OrElse (DOPL.舩 = 2 AndAlso DOPL.瞻(dou)) Then
				N = N + 1
				If N > pm_LenWid Then
					Exit For
				End If
				result = result & dou
			Else
				N = N + 2
				If N > pm_LenWid + 1 Then
					Exit For
				End If
				If N = pm_LenWid + 1 Then
					result = result & " "
					Exit For
				End If
				result = result & dou
			End If
		Next
		LeftWid = result
	End Function

	''' <summary>
	''' Display width: characters accepted by DOPL.矇 count as many columns as their Shift_JIS bytes,
	''' 瞻 characters with DOPL.舩 = 2 count 1, and a surrogate pair counts 2. A high surrogate at the
	''' end or followed by a non-low surrogate throws. Everything else counts 2.
	''' </summary>
	Public Shared Function LenWid(ByVal ps_Characters As String) As Integer
		Dim dar_length2 As Integer = 0
		Dim mag_length As Integer = ps_Characters.Length

		Dim charString() As Char = ps_Characters.ToCharArray()
		Dim C As Integer
		For C = 0 To mag_length - 1
			Dim dou As Char = charString(C)
			If DOPL.矇(dou) Then
				dar_length2 += DOPL.EncodingShiftJis.GetByteCount(CStr(dou))
			ElseIf DOPL.舩 = 2 AndAlso DOPL.瞻(dou) Then
				dar_length2 += 1
			ElseIf Char.IsHighSurrogate(dou) Then
				dar_length2 += 2
				C += 1
				If C >= mag_length Then
					'サロゲートペアが分断されたケース
					Throw New WorkFrameException("｢サロゲートペアが分断された文字列 (LenWid)｣")
				End If
				If Char.IsLowSurrogate(charString(C)) Then
					'不正なサロゲートペアではない
				Else
					'不正なサロゲートペア
					Throw New WorkFrameException("｢サロゲートペア文字の後半が異常な文字列 (LenWid)｣")
				End If
			Else
				dar_length2 += 2
			End If
		Next

		LenWid = dar_length2
	End Function

	''' <summary>
	''' Returns the text from display column pm_Wid to the end; a width-2 character whose second
	''' half falls on pm_Wid becomes a space, so starting at column 2 of two width-2 characters
	''' gives a space and then the second one.
	''' </summary>
	Public Shared Function MidWid(ByVal ps_Characters As String, ByVal pm_Wid As Integer) As String
		Dim result As String = String.Empty
		Dim N As Integer = 0
		Dim C As Integer
		For C = 1 To ps_Characters.Length
			Dim dou As Char = DOPL.祓(ps_Characters, C)
			If DOPL.稱(dou) OrElse (DOPL.舩 = 2 AndAlso DOPL.瞻(dou)) Then
				N = N + 1
				If N >= pm_Wid Then
					result = result & dou
				End If
			Else '全角文字である
				N = N + 2
				If N = pm_Wid Then '全角文字と半角スペースのペア
					result = result & " "
				ElseIf N > pm_Wid Then '全角文字１つが表示範囲内にある
					result = result & dou
				End If
			End If
		Next
		MidWid = result
	End Function

	''' <summary>
	''' Returns display columns pm_Wid to pm_Wid + pm_LenWid - 1, turning width-2 characters cut at
	''' either edge into single spaces.
	''' </summary>
	Public Shared Function MidWid(ByVal ps_Characters As String, ByVal pm_Wid As Integer, ByVal pm_LenWid As Integer) As String
		Dim result As String = String.Empty
		Dim N As Integer = 0
		Dim C As Integer
		For C = 1 To ps_Characters.Length
			Dim dou As Char = DOPL.祓(ps_Characters, C)
			If DOPL.稱(dou) OrElse (DOPL.舩 = 2 AndAlso DOPL.瞻(dou)) Then
				N = N + 1
				If N > pm_Wid + pm_LenWid - 1 Then
					Exit For
				End If
				If N >= pm_Wid Then
					result = result & dou
				End If
			Else '全角文字である
				N = N + 2
				If N > pm_Wid + pm_LenWid Then
					Exit For
				End If
				If N = pm_Wid + pm_LenWid Then '全角文字と半角スペースのペア
					result = result & " "
					Exit For
				End If
				If N = pm_Wid Then
					result = result & " "
				ElseIf N > pm_Wid Then
					result = result & dou
				End If
			End If
		Next
		MidWid = result
	End Function

	''' <summary>
	''' Takes pm_LenWid display columns from the end; a width-2 character that would need one column
	''' more than is left becomes a leading space.
	''' </summary>
	Public Shared Function RightWid(ByVal ps_Characters As String, ByVal pm_LenWid As Integer) As String
		Dim result As String = String.Empty
		Dim N As Integer = 0
		Dim C As Integer
		Dim L As Integer = ps_Characters.Length
		For C = L To 1 Step -1
			Dim dou As Char = DOPL.祓(ps_Characters, C)
			If DOPL.稱(dou) OrElse (DOPL.舩 = 2 AndAlso DOPL.瞻(dou)) Then
				If N < pm_LenWid Then
					result = dou & result
					N = N + 1
				Else
					Exit For
				End If
			ElseIf N <= pm_LenWid - 2 Then '全角文字である
				result = dou & result
				N = N + 2
			Else
				If N = pm_LenWid - 1 Then
					result = " " & result
					Exit For
				End If
				Exit For
			End If
		Next
		RightWid = result
	End Function

	''' <summary>
	''' Starts from DOPL.IsDateString. Without 孀 the string is also parsed with Date.Parse and the
	''' two characters from DOPL.秧(..., 2), or the two before a final "日", must match the same part
	''' of the parsed date formatted "yyyy/MM/dd". If parsing throws, the DOPL answer is kept and
	''' True is returned.
	''' </summary>
	Public Function IsDateString(ByVal ps_DateString As String) As Boolean
		Dim result As Boolean
		If DOPL.IsDateString(ps_DateString) Then
			If 孀 Then
				result = True
			Else
				Try
					Dim formatted As String = DOPL.FormatDate(Date.Parse(ps_DateString), "yyyy/MM/dd")
					If ps_DateString.EndsWith("日") Then
						If DOPL.諠(ps_DateString, ps_DateString.Length - 2, 2).Equals(DOPL.秧(formatted, 2)) Then
							result = True
						Else
							result = False
						End If
					Else
						If DOPL.秧(ps_DateString, 2).Equals(DOPL.秧(formatted, 2)) Then
							result = True
						Else
							result = False
						End If
					End If
				Catch ex As System.Exception
					result = True
				End Try
			End If
		Else
			result = False
		End If
		IsDateString = result
	End Function

	Public Shared Function CVDate(ByVal ps_DateString As String) As Date
		CVDate = DOPL.ToDate(ps_DateString)
	End Function

	Public Shared Function FormatDate(ByVal pm_DateTime As Date, ByVal ps_Style As String) As String
		FormatDate = DOPL.FormatDate(pm_DateTime, ps_Style)
	End Function

	''' <summary>
	''' True when body row pm_Row, within 壞 to MaxDe, holds only initial state: every item with
	''' status up to 6 still shows its initial text, status 1 items have no text, no item has status
	''' up to 5, and status 6 items are empty.
	''' </summary>
	Friend Function 墫(ByVal pm_Row As Integer) As Boolean
		If pm_Row < 壞 OrElse pm_Row > MaxDe Then
			Return False
		End If

		Dim Px2 As Integer = BodyPx + BodyV * pm_Row

		Dim J As Integer
		For J = 0 To BodyV - 1
			Dim TG As ItemBase = nb(J + Px2)
			If Not (DOPL.齋(TG.TpStr).Equals(DOPL.齋(TG.噤))) AndAlso TG.StatusC <= 6 Then
				Return False
			End If
			If TG.StatusC = 1 Then
				If TG.TpStr IsNot Nothing AndAlso DOPL.齋(TG.TpStr).Length <> 0 Then
					Return False
				End If
			ElseIf TG.StatusC <= 5 OrElse (TG.StatusC <= 6 AndAlso Not (TG.哢(TG.cuVal))) Then
				Return False
			End If
		Next

		Return True
	End Function

	''' <summary>
	''' Extra-body counterpart of 墫, bounded by 墺 and MaxEDe.
	''' </summary>
	Friend Function 墟(ByVal pm_Row As Integer) As Boolean
		If pm_Row < 墺 OrElse pm_Row > MaxEDe Then
			Return False
		End If

		Dim Px2 As Integer = EBodyPx + EBodyV * pm_Row

		Dim J As Integer
		For J = 0 To EBodyV - 1
			Dim TG As ItemBase = nb(J + Px2)
			If Not (DOPL.齋(TG.TpStr).Equals(DOPL.齋(TG.噤))) AndAlso TG.StatusC <= 6 Then
				Return False
			End If
			If TG.StatusC = 1 Then
				If TG.TpStr IsNot Nothing AndAlso DOPL.齋(TG.TpStr).Length <> 0 Then
					Return False
				End If
			ElseIf TG.StatusC <= 5 OrElse (TG.StatusC <= 6 AndAlso Not (TG.哢(TG.cuVal))) Then
				Return False
			End If
		Next

		Return True
	End Function

	''' <summary>
	''' Returns the first initial-state body row from 壞 to LastDe - 1 other than pm_ExcludeRow, or
	''' -1; 墅 does the same for the extra body.
	''' </summary>
	Friend Function 墹(ByVal pm_ExcludeRow As Integer) As Integer
		Dim N As Integer
		For N = 壞 To LastDe - 1
			If 墫(N) AndAlso N <> pm_ExcludeRow Then
				Return N
			End If
		Next
		Return -1
	End Function

	Friend Function 墅(ByVal pm_ExcludeRow As Integer) As Integer
		Dim N As Integer
		For N = 墺 To LastEDe - 1
			If 墟(N) AndAlso N <> pm_ExcludeRow Then
				Return N
			End If
		Next
		Return -1
	End Function

	''' <summary>
	''' Opens a row at pm_Row: LastDe above MaxDe throws 75910. Starting from the De that 當(LastDe)
	''' leaves, each row copies from the row before it through 毀(-1) and De steps down to pm_Row,
	''' then LastDe grows by one and 跚 runs. The extra body follows the same steps.
	''' </summary>
	Friend Sub 塹(ByVal pm_Row As Integer)
		If 跟() Then
			If LastDe > MaxDe Then
				Throw New WorkFrameException("75910,DeDownHelper")
			End If

			當(LastDe)
			疇 = True

			畛 = True
			While De > pm_Row
				毀(-1)
				疆(De - 1)
			End While
			畛 = False
			疆(pm_Row)
			疼 = True
			疼 = False
			LastDe += 1
			跚()
			疇 = False
			畭()
		End If

		If 跼() Then
			If LastEDe > MaxEDe Then
				Throw New WorkFrameException("75920,DeDownHelper")
			End If

			當(LastEDe)
			疇 = True

			畛 = True
			While De > pm_Row
				毀(-1)
				疆(De - 1)
			End While
			畛 = False
			疆(pm_Row)
			疼 = True
			疼 = False
			LastEDe += 1
			跖()
			疇 = False
			畭()
		End If
	End Sub

	''' <summary>
	''' Restores row pm_Row from the 孥 snapshot made by 塒: items for which 呶 holds are skipped, the
	''' saved base status must equal the current status outside 1 to 5 (else 21 or 31 is thrown),
	''' and each item is re-initialised with that status through 塋 before Modified and 噬 are copied
	''' back.
	''' </summary>
	Friend Sub 堽(ByVal pm_Row As Integer)
		畸()
		疇 = True

		If 跟() Then
			Dim Px2 As Integer = BodyPx + BodyV * pm_Row

			Dim J As Integer
			畛 = True
			For J = 0 To BodyV - 1
				Dim PJ As Integer = Px2 + J
				If J + 1 = BodyV Then
					畛 = False
				End If
				If nb(PJ).呶(孥(J)) Then
					Continue For
				End If
				If 孥(J).StatusC < 1 OrElse 孥(J).StatusC >= 6 Then
					If 孥(J).StatusC <> 孥(J).嚔 Then
						Throw New WorkFrameException("21,StatusF")
					End If
				End If
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				塋(PJ, 孥(J).嚔)
				nb(PJ).Modified = 孥(J).Modified
				nb(PJ).噬 = 孥(J).噬
			Next J
			畛 = False
		End If

		If 跼() Then
			Dim J As Integer
			Dim Px2 As Integer = EBodyPx + EBodyV * pm_Row
			畛 = True
			For J = 0 To EBodyV - 1
				Dim PJ As Integer = Px2 + J
				If J + 1 = EBodyV Then
					畛 = False
				End If
				If nb(PJ).呶(孥(BodyV + J)) Then
					Continue For
				End If
				If 孥(BodyV + J).StatusC < 1 OrElse 孥(BodyV + J).StatusC >= 6 Then
					If 孥(BodyV + J).StatusC <> 孥(BodyV + J).嚔 Then
						Throw New WorkFrameException("31,StatusF")
					End If
				End If
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				塋(PJ, 孥(BodyV + J).嚔)
				nb(PJ).Modified = 孥(BodyV + J).Modified
				nb(PJ).噬 = 孥(BodyV + J).噬
			Next J
			畛 = False
		End If

		疇 = False
		畭()
	End Sub

	''' <summary>
	''' Saves body row pm_Row into the first BodyV scratch items and extra-body row pm_Row into
	''' those after them, through 咀.
	''' </summary>
	Friend Sub 塒(ByVal pm_Row As Integer)
		If 跟() Then
			Dim Px2 As Integer = BodyPx + BodyV * pm_Row
			Dim CJ As Integer
			For CJ = 0 To BodyV - 1
				nb(Px2 + CJ).咀(孥(CJ))
			Next
		End If

		If 跼() Then
			Dim Px2 As Integer = EBodyPx + EBodyV * pm_Row
			Dim CJ As Integer
			For CJ = 0 To EBodyV - 1
				nb(Px2 + CJ).咀(孥(BodyV + CJ))
			Next
		End If
	End Sub

	''' <summary>
	''' Copies row De + pm_Shift into row De. A source item that is empty, a list item, or not at
	''' status 8 hands over its value, history, status, lock and text. A filled status-8 source is
	''' instead re-initialised on the target through 塋 with its base status. 齎 runs for each target
	''' item.
	''' </summary>
	Friend Sub 毀(ByVal pm_Shift As Integer)
		畸()
		Dim px2 As Integer
		Dim px3 As Integer
		Dim J As Integer

		If 跟() Then
			px2 = BodyPx + BodyV * De
			px3 = px2 + pm_Shift * BodyV
			For J = 0 To BodyV - 1
				Dim PJ As Integer = px2 + J
				Dim targetItem As ItemBase = nb(PJ) '元位置
				Dim sourceItem As ItemBase = nb(px3 + J) '先位置

				If sourceItem.StatusC <> 8 OrElse sourceItem.哢(sourceItem.cuVal) OrElse sourceItem.IsListItem() Then
					'データ項目の値の移動
					targetItem.cuVal = sourceItem.cuVal
					targetItem.Incoherent = True
					targetItem.exVal = sourceItem.exVal
					targetItem.咆 = sourceItem.咆
					targetItem.StatusC = sourceItem.StatusC
					targetItem.嚔 = sourceItem.嚔
					targetItem.啝 = sourceItem.啝
					targetItem.TpStr = sourceItem.TpStr
					targetItem.噬 = sourceItem.噬
					targetItem.Modified = sourceItem.Modified
					targetItem.Incoherent = True
					Dim px_xxx As Integer = 贄(PJ)
					If px_xxx >= 0 Then
						贏(px_xxx, sourceItem)
						贍(px_xxx, px_xxx, 0)
						targetItem.NotifyStatusChanged()
					End If
				Else
					If sourceItem.StatusC < 1 OrElse sourceItem.StatusC >= 6 Then
						If sourceItem.StatusC <> sourceItem.嚔 Then
							Throw New WorkFrameException("22,StatusF")
						End If
					End If
					targetItem.啝 = sourceItem.啝
					PxDe = BodyV * De
					PxEDe = EBodyV * De
					塋(PJ, sourceItem.嚔)
					targetItem.噬 = sourceItem.噬
					targetItem.Modified = sourceItem.Modified
				End If
				齎(PJ, PJ)
			Next J
		End If

		If 跼() Then
			px2 = EBodyPx + EBodyV * De
			px3 = px2 + pm_Shift * EBodyV
			For J = 0 To EBodyV - 1
				Dim PJ As Integer = px2 + J
				Dim targetItem As ItemBase = nb(PJ) '元位置
				Dim sourceItem As ItemBase = nb(px3 + J) '先位置

				If sourceItem.StatusC <> 8 OrElse sourceItem.哢(sourceItem.cuVal) OrElse sourceItem.IsListItem() Then
					'データ項目の値の移動
					targetItem.cuVal = sourceItem.cuVal
					targetItem.Incoherent = True
					targetItem.exVal = sourceItem.exVal
					targetItem.咆 = sourceItem.咆
					targetItem.StatusC = sourceItem.StatusC
					targetItem.嚔 = sourceItem.嚔
					targetItem.啝 = sourceItem.啝
					targetItem.TpStr = sourceItem.TpStr
					targetItem.噬 = sourceItem.噬
					targetItem.Modified = sourceItem.Modified
					targetItem.Incoherent = True
					Dim px_xxx As Integer = 贄(PJ)
					If px_xxx >= 0 Then
						贏(px_xxx, sourceItem)
						贍(px_xxx, px_xxx, 0)
						targetItem.NotifyStatusChanged()
					End If
				Else
					If sourceItem.StatusC < 1 OrElse sourceItem.StatusC >= 6 Then
						If sourceItem.StatusC <> sourceItem.嚔 Then
							Throw New WorkFrameException("32,StatusF")
						End If
					End If
					targetItem.啝 = sourceItem.啝
					PxDe = BodyV * De
					PxEDe = EBodyV * De
					塋(PJ, sourceItem.嚔)
					targetItem.噬 = sourceItem.噬
					targetItem.Modified = sourceItem.Modified
				End If
				齎(PJ, PJ)
			Next J
		End If

		畭()
	End Sub

	''' <summary>
	''' Deletes row pm_Row: from the De left by 當(pm_Row), each later row moves up through 毀(1)
	''' until LastDe or MaxDe. At MaxDe the last row is cleared with 賚(2, 0) unless 崔, the local
	''' piece and 嫂 are all on, and the result becomes True. LastDe drops by one when positive, and
	''' 壞 moves down when De ends below it.
	''' </summary>
	Friend Function 塰(ByVal pm_Row As Integer) As Boolean
		Dim from_top As Boolean = False

		當(pm_Row)
		疇 = True

		If 跟() Then
			畛 = True
			While De <= LastDe AndAlso De <= MaxDe
				If De = MaxDe Then
					from_top = True
					If Not (崔 AndAlso RunOptionLocalPiece AndAlso 嫂) Then
						賚(2, 0)
						De = MaxDe
					End If
				Else
					毀(1)
				End If
				疆(De + 1)
			End While
			畛 = False

			疆(pm_Row)
			疼 = True
			疼 = False
			If LastDe > 0 Then
				LastDe -= 1
				跚()
			End If

			If De < 壞 Then
				壞 -= 1
			End If
		End If

		If 跼() Then
			畛 = True
			While De <= LastEDe AndAlso De <= MaxEDe
				If De = MaxEDe Then
					from_top = True
					If Not (崔 AndAlso RunOptionLocalPiece AndAlso 嫂) Then
						賽(2, 0)
						De = MaxEDe
					End If
				Else
					毀(1)
				End If
				疆(De + 1)
			End While
			畛 = False

			疆(pm_Row)
			疼 = True
			疼 = False
			If LastEDe > 0 Then
				LastEDe -= 1
				跖()
			End If

			If De < 墺 Then
				墺 -= 1
			End If
		End If

		疇 = False
		畭()

		Return from_top
	End Function

	''' <summary>
	''' Re-initialises one item at pm_Status after refreshing the shared Qx, PxDe and PxEDe and the
	''' linked Px. Relation checks are off while 孀 is on inside a row loop (畛). Under the local
	''' piece a column marked "I" in zp, or "D" in zl with checks on, goes to 跏(2600) instead.
	''' Otherwise 甞 runs, and with RunOptionInitValue a column not marked "-" in zl triggers 踈.
	''' </summary>
	Friend Sub 塋(ByVal pm_Px As Integer, ByVal pm_Status As Short)
		Qx = GetQxFromPx(pm_Px)
		PxDe = BodyV * De
		PxEDe = EBodyV * De

		Dim relcheck_enabled As Boolean
		Dim linkedPx As Integer = 贄(pm_Px)
		If linkedPx >= 0 Then
			贍(linkedPx, linkedPx, 0)
		End If

		Dim spx As Char = DOPL.祕(zp, Qx)
		Dim spk As Char = DOPL.祕(zl, Qx)
		relcheck_enabled = Not (孀 AndAlso 畛)
		If RunOptionLocalPiece Then
			If spx = "I"c OrElse (relcheck_enabled AndAlso spk = "D"c) Then
				跏(2600, pm_Px, False, pm_Status)
				Exit Sub
			End If
		End If

		Dim ro_hi As ItemBase = nb(pm_Px)
		甞(ro_hi, pm_Status)
		nb(pm_Px).Incoherent = True

		If RunOptionInitValue Then
			If relcheck_enabled AndAlso spk <> "-"c Then
				踈()
			End If
		End If
	End Sub

	Friend Overridable Function 跏(ByVal pm_Code As Short, ByVal pm_Px As Integer, ByVal pm_Flag As Boolean, ByVal pm_Status As Short) As Integer
		Dim result As Integer = 0
		跏 = result
	End Function

	Friend Overridable Sub 跚()
	End Sub

	Friend Overridable Sub 跖()
	End Sub

	Friend Overridable Sub 跌()
	End Sub

	Friend Overridable Function 跛() As Integer
		Dim result As Integer = 0
		跛 = result
	End Function

	Friend Overridable Sub 跋()
	End Sub

	Friend Overridable Sub 跪()
	End Sub

	''' <summary>
	''' Clears Incoherent on every item in the table.
	''' </summary>
	Friend Sub 塢()
		Dim ob_slice As Integer
		For ob_slice = 0 To PrpC - 1
			itemTable(ob_slice).Incoherent = False
		Next ob_slice
	End Sub

	''' <summary>
	''' Returns an empty string when 娶 is set, otherwise DOPL.諢 with a space and pm_Count.
	''' </summary>
	Friend Function 堡(ByVal pm_Count As Integer) As String
		If 娶 Then
			堡 = String.Empty
		Else
			堡 = DOPL.諢(" "c, pm_Count)
		End If
	End Function

	''' <summary>
	''' Like 堡 but with the ideographic space U+3000.
	''' </summary>
	Friend Function Ra_Do(ByVal pm_Count As Integer) As String
		If 娶 Then
			Ra_Do = String.Empty
		Else
			Ra_Do = DOPL.諢(ChrW(&H3000), pm_Count)
		End If
	End Function

	''' <summary>
	''' Appends to the queue; PbTail is only dereferenced when a head already exists.
	''' </summary>
	Friend Sub 埖(ByVal pm_Block As PropertyBlock)
		'プロパティブロックの連鎖を接続する
		If PbHead Is Nothing Then
			PbHead = pm_Block
		Else
			PbTail.墮 = pm_Block
		End If

		PbTail = pm_Block
	End Sub

	''' <summary>
	''' Removes and returns the oldest block, clearing PbTail when the queue empties; an empty queue
	''' gives Nothing.
	''' </summary>
	Friend Function 堊() As PropertyBlock
		'プロパティブロックの連鎖の先頭を取り出す
		If PbHead Is Nothing Then
			堊 = Nothing
		Else
			Dim Well2 As PropertyBlock
			Well2 = PbHead
			PbHead = Well2.墮
			If PbHead Is Nothing Then
				PbTail = Nothing
			End If
			堊 = Well2
		End If
	End Function

	''' <summary>
	''' Node of the root's descendant list: 墮 is the next node and 墸 the form base id.
	''' </summary>
	Friend Class descendantList
		Friend 墮 As FormSuper.descendantList = Nothing
		Friend 墸 As Integer
		Friend 墻 As FormBase

		Friend Sub New(ByVal pm_Id As Integer, ByVal pm_FormBase As FormBase)
			墮 = Nothing
			墸 = pm_Id
			' The FormBase reference is only kept for a central form base; otherwise 墻 stays
			' Nothing.
			If pm_FormBase.IsCentralFormBase() Then
				墻 = pm_FormBase
			End If
		End Sub
	End Class

	''' <summary>
	''' Queue node holding either a name (埒) or a value (埔); 埆 is the kind plus 1 when the flag is
	''' set, so kind 12 with the flag gives 13.
	''' </summary>
	Friend Class PropertyBlock
		Friend 墮 As FormSuper.PropertyBlock
		Friend 埒 As String
		Friend 埔 As Object
		Friend 埆 As Byte

		Friend Sub New(ByVal pm_Name As String, ByVal pm_Flag As Boolean, ByVal pm_Kind As Byte)
			墮 = Nothing
			埒 = pm_Name
			埔 = Nothing
			If pm_Flag Then
				埆 = CByte(pm_Kind + 1)
			Else
				埆 = CByte(pm_Kind + 0)
			End If
		End Sub

		Friend Sub New(ByVal pm_Value As Object, ByVal pm_Flag As Boolean, ByVal pm_Kind As Byte)
			墮 = Nothing
			埒 = Nothing
			埔 = pm_Value
			If pm_Flag Then
				埆 = CByte(pm_Kind + 1)
			Else
				埆 = CByte(pm_Kind + 0)
			End If
		End Sub
	End Class
End Class
