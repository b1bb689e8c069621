' Turns shortcut text such as "Ctrl+Shift+S" into a WPF KeyGesture and pairs gestures with menu
' items, so a key press can be matched back to its menu. Parse lowercases the text and runs it on
' one shared parser instance under a lock, because the position and modifier flags are instance
' fields that are reset at the start of each parse. Modifier prefixes are consumed first, in any
' order. The remainder must name one supported key, or Nothing is returned.
Option Explicit On
Option Strict On

Imports System.Windows.Input
Imports System.Windows.Controls


Friend Class MenuShortcutPair
	Private 形キー As KeyGesture
	Private 形メニュー As MenuItem

	Friend Sub New(ByVal pm_key As KeyGesture, ByVal pm_menuItem As MenuItem)
		形キー = pm_key
		形メニュー = pm_menuItem
	End Sub

	Friend Function is_key_match(ByVal input_key As Key, ByVal modifiers As ModifierKeys) As Boolean
		' Modifiers must match exactly, so a Ctrl+S pair does not match Ctrl+Shift+S.
		Return 形キー.Key = input_key AndAlso 形キー.Modifiers = modifiers
	End Function


	Friend Function メニュー() As MenuItem
		Return 形メニュー
	End Function
End Class
Friend Class MenuShortcutParser

	Friend Class MenuShortcutParseException
		Inherits WorkFrameException
		Friend Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
	End Class
	Private Shared 定数 As New MenuShortcutParser()

	Private 連番 As Integer = 0

	Private 形キー列 As String
	Private 形ctrlフラグ As Boolean = False
	Private 形shiftフラグ As Boolean = False
	Private 形altフラグ As Boolean = False

	Private Const cst_ctrl As String = "ctrl+"
	Private Const cst_shift As String = "shift+"
	Private Const cst_alt As String = "alt+"

	Friend Shared Function Parse(ByVal simbol As String) As KeyGesture
		SyncLock 定数
			If simbol Is Nothing OrElse simbol.Length = 0 Then
				Return Nothing
			End If
			Return 定数.ParseGesture(simbol.ToLower())
		End SyncLock
	End Function

	Private Function ParseGesture(ByVal simbol As String) As KeyGesture
		ResetState(simbol)

		ParseModifiers()

		' For "ctrl+s", the position is 5, so ToKey gets "s" and returns Key.S.
		Dim key_code As Key = ToKey(simbol.Substring(連番))
		' Nothing here is the enum's zero value, ModifierKeys.None, so the flags are ORed onto an
		' empty set.
		Dim mod_key As ModifierKeys = Nothing

		If key_code = Key.None Then
			Return Nothing
		End If

		If 形ctrlフラグ Then
			mod_key = mod_key Or ModifierKeys.Control
		End If
		If 形shiftフラグ Then
			mod_key = mod_key Or ModifierKeys.Shift
		End If
		If 形altフラグ Then
			mod_key = mod_key Or ModifierKeys.Alt
		End If

		Return New KeyGesture(key_code, mod_key)
	End Function

	Private Sub ParseModifiers()
		' A prefix is consumed only when at least one character follows it, so "ctrl+" alone is
		' left for ToKey and yields Nothing. A repeated modifier throws.
		While True
			If MatchAt(形キー列, cst_ctrl, 連番) Then
				If 形ctrlフラグ Then
					Throw New MenuShortcutParseException("Control 修飾キーが複数回指定されています。")
				End If
				形ctrlフラグ = True
				連番 += cst_ctrl.Length
			ElseIf MatchAt(形キー列, cst_shift, 連番) Then
				If 形shiftフラグ Then
					Throw New MenuShortcutParseException("Shift 修飾キーが複数回指定されています。")
				End If
				形shiftフラグ = True
				連番 += cst_shift.Length
			ElseIf MatchAt(形キー列, cst_alt, 連番) Then
				If 形altフラグ Then
					Throw New MenuShortcutParseException("Alt 修飾キーが複数回指定されています。")
				End If
				形altフラグ = True
				連番 += cst_alt.Length
			Else
				Exit While
			End If
		End While
	End Sub

	Private Function ToKey(ByVal key_string As String) As Key
		Dim c As Char

		If key_string.Length = 1 Then
			c = key_string.Chars(0)
			If "a"c <= c AndAlso c <= "z"c Then
				' Relies on Key.A through Key.Z being consecutive, for example "c" gives Key.A +
				' 2, which is Key.C.
				Return CType(AscW(Char.ToUpper(c)) - AscW("A"c) + Key.A, Key)
			End If
			' Only 0 through 9 are mapped here; other single characters fall through to
			' Key.None.
			If "0"c <= c AndAlso c <= "9"c Then
				Return CType(AscW(c) - AscW("0"c) + Key.D0, Key)
			End If
		End If

		Dim i As Integer
		If key_string.StartsWith("f") AndAlso Integer.TryParse(key_string.Substring(1), i) AndAlso 1 <= i AndAlso i <= 24 Then
			' "f12" parses to 12, which gives Key.F1 + 11, that is Key.F12. A bare "f" or a number
			' outside 1 to 24 falls through.
			Return CType(Key.F1 + (i - 1), Key)
		ElseIf key_string.Equals("esc") OrElse key_string.Equals("escape") Then
			Return Key.Escape
		End If

		Return Key.None
	End Function

	Private Sub ResetState(ByVal simbol As String)
		形キー列 = simbol
		連番 = 0
		形ctrlフラグ = False
		形shiftフラグ = False
		形altフラグ = False
	End Sub

	Private Shared Function MatchAt(ByVal s1 As String, ByVal s2 As String, ByVal index As Integer) As Boolean
		Dim i As Integer
		Dim j As Integer

		i = 0
		j = index
		While i < s2.Length
			If s1.Chars(j) <> (s2.Chars(i)) Then
				Return False
			End If
			i += 1
			j += 1
			' Because this check runs after advancing, a match that ends exactly at the end of s1
			' counts as no match. This keeps the parse position below the string length for later
			' Chars and Substring calls.
			If j >= s1.Length Then
				Return False
			End If
		End While
		Return True
	End Function

	Private Shared Function IsDigit(ByVal c As Char) As Boolean
		Return "0"c <= c AndAlso c <= "9"c
	End Function
End Class
