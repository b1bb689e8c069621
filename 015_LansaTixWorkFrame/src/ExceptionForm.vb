' Shows details of an exception raised on the remote side and saves them to Exception.txt under
' the parent form's MyBinPath. On first activation the Activated handler writes the text and sets
' isWritten only if both the write and the close succeed. The Skip, Stop and Notepad handlers then
' use isWritten to choose between opening the saved file in Notepad and warning the user. The copy
' button and Ctrl+C put the same text on the clipboard. Only the constructor that takes a parent
' form sets the file path.
#Region "Option Statements"

Option Strict On
Option Explicit On

#End Region

Imports LansaTix.Controls

''' <summary>
''' リモート側例外発生時に使用する例外フォーム
''' </summary>
Partial Friend Class ExceptionForm

#Region "Member Variables"

	''' <summary>
	''' Assigned only by the constructor that takes a parent form. The parameterless constructor
	''' leaves it Nothing.
	''' </summary>
	Private ReadOnly exceptionFilePath As String

	''' <summary>
	''' Makes the write run on the first activation only, not each time the form regains focus.
	''' </summary>
	Private isActivated As Boolean = False
	''' <summary>
	''' True only after both the write and the close finished without an exception.
	''' </summary>
	Private isWritten As Boolean = False
	''' <summary>
	''' Set only by the Notepad button, so Skip and Stop don't open the file a second time.
	''' </summary>
	Private isNotepadOpened As Boolean = False

	Friend Const StopButtonText As String = "停止(&Q)"

#End Region

#Region "Event Procedures"

	Private Sub ExceptionForm_Load(ByVal sender As Object, ByVal e As EventArgs) _
	Handles MyBase.Load
		Try
			Call DOPL.竚(btnStop)
		Catch ex As Exception
			Call DOPL.碪(ex.ToString())
		End Try
	End Sub

	Private Sub ExceptionForm_Activated(ByVal sender As Object, ByVal e As EventArgs) _
	Handles MyBase.Activated
		If isActivated Then
			Exit Sub
		End If
		isActivated = True
		Dim doplOutputFile As DOPL.OpenedOutputFile = DOPL.誡(exceptionFilePath)
		' On a Nothing result nothing is written, and the copy button is shown so the text can
		' still be taken through the clipboard.
		If doplOutputFile Is Nothing Then
			Call DOPL.SetVisible(btnCopy, True)
			Exit Sub
		End If
		Try
			'テキストボックス設定内容書き込み
			Call DOPL.誑(doplOutputFile, _
			DOPL.諍(璞) & DOPL.脣 & DOPL.脣 & DOPL.諍(txtDetail))

		Catch ex As Exception
			Call DOPL.碪(ex.ToString())
			' The close is still attempted after a failed write. A close failure is only logged.
			Try
				Call DOPL.羣(doplOutputFile)
			Catch closeEx As Exception
				Call DOPL.碪(closeEx.ToString())
			End Try
			Call DOPL.SetVisible(btnCopy, True)
			Exit Sub
		End Try

		Try
			' ファイルクローズ
			Call DOPL.羣(doplOutputFile)

		Catch ex As Exception
			Call DOPL.碪(ex.ToString())
			Call DOPL.SetVisible(btnCopy, True)
			Exit Sub
		End Try

		' Reached only when neither try block exited early.
		isWritten = True
	End Sub


	Private Sub ExceptionForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
	Handles MyBase.KeyDown
		' Modifier flags sit above the low 16 bits, so dividing by &H10000 gives Shift=1, Ctrl=2
		' and Alt=4. Ctrl alone gives 2. Ctrl+Shift gives 3 and does not trigger the copy.
		Dim modifiers As Int32 = CInt(e.KeyData) \ &H10000

		' Ctrl + C
		'  コピー
		If e.KeyCode = Keys.C AndAlso modifiers = 2 Then Call btnCopy_Click(sender, Nothing)

		Call DOPL.窿(e, True)
	End Sub

	Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As EventArgs) _
	Handles btnCopy.Click
		Dim dataObj As New DataObject()
		Try
			' Built the same way as the text written to the file. Passing True to SetDataObject
			' keeps the data on the clipboard after the application exits.
			dataObj.SetData(DataFormats.Text, DOPL.諍(璞) & DOPL.脣 & DOPL.脣 & DOPL.諍(txtDetail))
			Clipboard.SetDataObject(dataObj, True)
		Catch ex As Exception
			Call DOPL.碪(ex.ToString())
		End Try
	End Sub

	Private Sub btnCopy_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) _
	Handles btnCopy.MouseUp
		Try
			Call DOPL.竚(btnStop)
		Catch ex As Exception
			Call DOPL.碪(ex.ToString())
		End Try
	End Sub

	Private Sub btnSkip_Click(ByVal sender As Object, ByVal e As EventArgs) _
	Handles btnSkip.Click
		' Notepad is launched here only if the file was written, the Notepad button has not
		' already opened it, and getVI returns True for that button.
		If isWritten Then

			If Not isNotepadOpened AndAlso DOPL.getVI(btnNotepad) Then
				Call DOPL.罘("NotePad.exe", exceptionFilePath, DOPL.DoplWindowStyle.DoplWinStyleNormalFocus)
			End If
		Else
			' 書き出しに失敗している時それを伝える
			Dim stateName As String = Me.GetStateName()
			Dim mes As String = stateName & "をファイルに書き出せません。"
			MessageBox.Show(Me, mes, stateName, _
				MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If

		Try
			Call DOPL.竚(btnStop)
		Catch ex As Exception
			Call DOPL.碪(ex.ToString())
		End Try

		' Called with DialogResult.OK on both branches, whether or not the write succeeded.
		Call DOPL.站(Me, Windows.Forms.DialogResult.OK)
	End Sub

	Private Sub btnStop_Click(ByVal sender As Object, ByVal e As EventArgs) _
	Handles btnStop.Click
		' Only the branch for an unwritten file calls 站. With the file written, this handler at
		' most opens Notepad.
		If isWritten Then
			If Not isNotepadOpened AndAlso DOPL.getVI(btnNotepad) Then
				Call DOPL.罘("NotePad.exe", exceptionFilePath, DOPL.DoplWindowStyle.DoplWinStyleNormalFocus)
			End If
		Else
			' 書き出しに失敗している時クリップボードから取れることを伝える
			Dim toujiName As String = Me.GetStateName()
			Dim message As String = toujiName & "をコピーしてメモ帳などに貼り付けましたか？" & _
			DOPL.脣 & DOPL.脣 & "(メモ帳などに貼り付けておかないと､ クリップボードの情報は消えてしまいます)"
			If Not isNotepadOpened Then

				' No (Button2) is the default. Yes passes Abort, and No passes None.
				If System.Windows.Forms.MessageBox.Show(Me, message, _
				toujiName & "の保存の確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
				MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
					Call DOPL.站(Me, Windows.Forms.DialogResult.Abort)
				Else
					Call DOPL.站(Me, Windows.Forms.DialogResult.None)
				End If
			End If
		End If
	End Sub

	Private Sub btnNotepad_Click(ByVal sender As Object, ByVal e As EventArgs) _
	Handles btnNotepad.Click
		If isWritten Then
			Call DOPL.罘("NotePad.exe", exceptionFilePath, DOPL.DoplWindowStyle.DoplWinStyleNormalFocus)
			isNotepadOpened = True
		Else
			' 書き出しに失敗している時それを伝える
			Dim stateName As String = Me.GetStateName()
			Dim mes As String = stateName & "をファイルに書き出せません。"
			MessageBox.Show(Me, mes, stateName, _
				MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If
	End Sub

	Private Sub btnNotepad_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) _
	Handles btnNotepad.MouseUp
		Try
			Call DOPL.竚(btnStop)
		Catch ex As Exception
			Call DOPL.碪(ex.ToString())
		End Try
	End Sub

#End Region

#Region "Private Method & Function"

	Private Function GetStateName() As String

		' 例外状態をさしているか、異常状態をさしているかを返す
		If DOPL.繚(Me).StartsWith("例外発生") Then
			Return "例外状態"
		Else
			Return "異常状態"
		End If
	End Function

#End Region

#Region " Constructor & Destructor "

	''' <summary>
	''' コンストラクタ
	''' </summary>
	Friend Sub New()
		MyBase.New()

		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="Parent">親の操作フォーム</param>
	Friend Sub New(ByVal Parent As FormBase)
		Me.New()

		parentForm = Parent
		' Simple concatenation, so MyBinPath needs a trailing separator for the file to land
		' inside that folder.
		exceptionFilePath = Parent.MyBinPath & "Exception.txt"
	End Sub

	Private ReadOnly parentForm As FormBase
#End Region

End Class
