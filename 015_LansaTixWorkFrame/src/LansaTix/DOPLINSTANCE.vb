' Declares DOPL's nested types and remaining shared state: handles for open input and output
' files, which the open and close functions link into their lists; thin wrappers over Hashtable
' and ArrayList; a cursor holder with three shared instances; and a window-style enum cast to
' ProcessWindowStyle. It also holds the ini-path cache, the lazily created random generator and
' the Win32 declarations used by the OS-version, window, directory, short-path and sound helpers.
Imports LansaTix.WorkFrame
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Global.LansaTix
	Partial Friend Class DOPL

#Region " ファイル関連 "
		'■オープン中の入力ファイル.
		Friend Class OpenedInputFile
			''' <summary>
			''' Set only by the open and close functions; closing does not clear it, which lets
			''' ResetAll keep walking the list.
			''' </summary>
			Friend NextFile As OpenedInputFile = Nothing 'オープン中のファイルのリンク. 内部用.
			Friend ReadOnly Mode As FileMode
			Friend BaseStream As System.IO.Stream
			Friend Reader As StreamReader
			''' <summary>
			''' Nothing while 羞 reads lines straight from Reader. It is filled with the buffered
			''' rest once the stream is fully read, and an empty string then marks end of file for
			''' IsEndOfFile.
			''' </summary>
			Friend Remainder As String = Nothing '読み込み済みで未返却の内容.
			''' <summary>
			''' Mode is fixed here; OpenInputFile attaches the stream and reader afterwards.
			''' </summary>
			Friend Sub New(ByVal path As String, ByVal fileMode As FileMode)
				Mode = fileMode
			End Sub
		End Class

		'■オープン中の出力ファイル.
		Friend Class OpenedOutputFile
			Friend NextFile As OpenedOutputFile = Nothing 'オープン中のファイルのリンク. 内部用.
			Friend ReadOnly Mode As FileMode
			Friend BaseStream As System.IO.Stream
			Friend Writer As StreamWriter
			Friend Sub New(ByVal path As String, ByVal fileMode As FileMode)
				Mode = fileMode
			End Sub
		End Class
#End Region

#Region " コレクション "
		Friend Class HashWrapper
			Private table As Hashtable

			Friend Sub New()
				table = New Hashtable
			End Sub

			Public Sub Add(ByVal pm_key As Object, ByVal pm_value As Object)
				' Hashtable.Add throws ArgumentException for a key already present.
				table.Add(pm_key, pm_value)
			End Sub

			''' <summary>
			''' Returns Nothing for a missing key, so a stored Nothing looks the same; ContainsKey
			''' tells them apart.
			''' </summary>
			Friend Function GetValue(ByVal key As Object) As Object
				If table.ContainsKey(key) Then
					Return table(key)
				Else
					Return Nothing
				End If
			End Function

			Friend Function ContainsKey(ByVal key As Object) As Boolean
				Return table.ContainsKey(key)
			End Function

			Friend Function GetValues() As IEnumerator
				Return table.Values.GetEnumerator
			End Function

			''' <summary>
			''' Copies the keys into a new array in the table's enumeration order, which is not
			''' insertion order; an empty table gives a zero-length array from ReDim keys(-1).
			''' </summary>
			Friend Function GetKeys() As Object()
				Dim keys As Object()
				Dim keyCollection As ICollection
				Dim index As Integer = 0
				ReDim keys(table.Count - 1)
				keyCollection = table.Keys
				For Each key As Object In keyCollection
					keys(index) = key
					index += 1
				Next
				Return keys
			End Function

			''' <summary>
			''' Returns the live table, so changes made through it are seen by the wrapper.
			''' </summary>
			Friend Function GetTable() As Hashtable
				Return table
			End Function
		End Class

		Friend Class ListWrapper
			Implements IEnumerable

			Private list As ArrayList

			Friend Sub New()
				list = New ArrayList
			End Sub

			Public Sub Add(ByVal pm_item As Object)
				list.Add(pm_item)
			End Sub

			Friend Function GetItem(ByVal index As Integer) As Object
				Return list(index)
			End Function

			Friend Sub Clear()
				list.Clear()
			End Sub

			Friend Function GetCount() As Integer
				Return list.Count
			End Function

			Friend Sub RemoveAt(ByVal index As Integer)
				list.RemoveAt(index)
			End Sub

			Friend Sub SetItem(ByVal index As Integer, ByVal item As Object)
				list(index) = item
			End Sub

			Friend Function GetList() As ArrayList
				Return list
			End Function

			''' <summary>
			''' Every element must be castable to elementType, or ArrayList.ToArray throws
			''' InvalidCastException.
			''' </summary>
			Friend Function ToArray(ByVal elementType As Type) As Array
				Return list.ToArray(elementType)
			End Function

			Friend Sub Sort()
				' Uses the default comparer, so the elements must be comparable with each other.
				list.Sort()
			End Sub

			''' <summary>
			''' Implementing IEnumerable lets For Each iterate the wrapper directly.
			''' </summary>
			Friend Function GetItems() As IEnumerator Implements IEnumerable.GetEnumerator
				Return list.GetEnumerator
			End Function
		End Class
#End Region

#Region " マウスカーソル "
		Friend Class MouseCursor
			Private cursorValue As Cursor
			Friend Shared ReadOnly DefaultCursor As New MouseCursor(Cursors.Default)
			Friend Shared ReadOnly WaitCursor As New MouseCursor(Cursors.WaitCursor)
			Friend Shared ReadOnly IBeamCursor As New MouseCursor(Cursors.IBeam)

			Friend Sub New(ByVal value As Cursor)
				cursorValue = value
			End Sub

			Friend Function GetCursor() As Cursor
				Return cursorValue
			End Function
		End Class
#End Region

#Region " ウィンドウスタイル関連定数 "
		''' <summary>
		''' Its value is cast straight to ProcessWindowStyle, where 0 means Normal.
		''' </summary>
		Public Enum DoplWindowStyle As Integer
			DoplWinStyleNormalFocus = 0
		End Enum
		Friend Const WindowStyleNormalFocus As DoplWindowStyle = DoplWindowStyle.DoplWinStyleNormalFocus
		''' <summary>
		''' Ini path found and cached by GetIniValue; Nothing or empty makes the next call search
		''' again.
		''' </summary>
		Friend Shared IniFilePath As String
		Private Shared randomGenerator As Random = Nothing

#End Region

#Region " Win32 API "
		''' <summary>
		''' Managed layout of the structure that GetVersionExA fills; szCSDVersion is an inline
		''' 128-element array, and wProductType is compared with NtWorkstation.
		''' </summary>
		Friend Structure OSVERSIONINFOEX
			<MarshalAs(UnmanagedType.U4)> Friend dwOSVersionInfoSize As Integer
			<MarshalAs(UnmanagedType.U4)> Friend dwMajorVersion As Integer
			<MarshalAs(UnmanagedType.U4)> Friend dwMinorVersion As Integer
			<MarshalAs(UnmanagedType.U4)> Friend dwBuildNumber As Integer
			<MarshalAs(UnmanagedType.U4)> Friend dwPlatformId As Integer
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Friend szCSDVersion As Char()
			<MarshalAs(UnmanagedType.U2)> Friend wServicePackMajor As Short
			<MarshalAs(UnmanagedType.U2)> Friend wServicePackMinor As Short
			<MarshalAs(UnmanagedType.U2)> Friend wSuiteMask As Short
			Friend wProductType As Byte
			Friend wReserved As Byte
		End Structure

		Friend Declare Function ImmGetContext Lib "imm32.dll" (ByVal hWnd As IntPtr) As Integer

		Friend Declare Function ImmReleaseContext Lib "imm32.dll" (ByVal hWnd As IntPtr, ByVal hIMC As Integer) As Integer

		Friend Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As IntPtr, ByVal bRevert As Integer) As Integer

		Friend Declare Function DeleteMenu Lib "user32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer

		Private Declare Function Beep Lib "kernel32" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Integer

		Private Declare Function OSGetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

		Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

		Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Integer

		Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

		''' <summary>
		''' ByRef lets the API write into osVersionInfo, which LoadOsVersion sizes before the call.
		''' </summary>
		Private Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (<MarshalAs(UnmanagedType.Struct)> ByRef ByReflpVersionInfo As OSVERSIONINFOEX) As Boolean

		Private Declare Function sndPlaySound Lib "winmm" Alias "sndPlaySoundA" (ByVal lpszSoundName As String, ByVal uFlags As Integer) As Integer
#End Region

		Public Sub New()

		End Sub

	End Class
End Namespace
