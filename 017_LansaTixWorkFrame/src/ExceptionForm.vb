''' <summary>
''' Shows an error message (lblMessage) and its detail (txtDetail), and lets the user copy them to
''' the clipboard or pass an Exception.txt path to DOPL.溥 before closing. On the first activation,
''' the message and detail text is handed to DOPL routines along with a handle for Exception.txt,
''' whose path is built from the caller's MyBinPath. The fileWritten flag records whether those
''' calls succeeded. The Skip, Quit and Notepad handlers read that flag to choose between calling
''' DOPL.溥 and warning the user, and GetStateName picks the word the warnings use from the window
''' title. ForAi21, declared after the form, holds only shared fields and shared routines.
''' </summary>
Friend Class ExceptionForm

#Region "コンストラクタ"
    Friend Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
#End Region

#Region "変数"
    ''' <summary>
    ''' Set only by the constructor that takes a caller; the parameterless constructor leaves this
    ''' field and exceptionFilePath as Nothing.
    ''' </summary>
    Private ReadOnly callerForm As FormBase        '{FormBase}		呼び出し元フォーム
    ''' <summary>
    ''' Built by plain concatenation, so caller.MyBinPath must already end with a separator: a
    ''' MyBinPath of "bin\" gives "bin\Exception.txt".
    ''' </summary>
    Private ReadOnly exceptionFilePath As String          '{String} 		例外のバックアップをとるファイルのＰＮＳパス名
    ''' <summary>
    ''' Activated fires every time the window regains focus, for instance after the user returns
    ''' from another window, so this flag limits the file step to the first activation.
    ''' </summary>
    Private activatedOnce As Boolean = False          '{Boolean} 		最初にアクティブになるまではFalseで、一度でもアクティブになったらTrueにする
    ''' <summary>
    ''' Set to True only at the end of the Activated handler, and only when neither DOPL.佰 nor
    ''' DOPL.硤 threw; every other path leaves it False.
    ''' </summary>
    Private fileWritten As Boolean = False          '{Boolean} 		例外テキストファイルへの書込みに成功したら True
    Private openedInNotepad As Boolean = False            '{Boolean} メモ帳で開いたら，閉じる時確認しない

#End Region

#Region "コンストラクタ"
    Friend Sub New(ByVal caller As FormBase)
        ' Chaining to New() runs InitializeComponent first, so the controls exist before the
        ' caller-based fields are set.
        Me.New()
        callerForm = caller
        exceptionFilePath = caller.MyBinPath & "Exception.txt"
    End Sub
#End Region

#Region "メソッド"
    '-------- 説明 --------------------------------------------------------------------
    '概要		例外出力先を返すメソッド
    '詳細		
    '備考		
    '----------------------------------------------------------------------------------
    Private Function GetStateName() As String
        Dim text As String
        ' The title is read on each call, so a title such as "例外発生 ..." yields 例外状態 and any other
        ' title yields 異常状態.
        If Me.Text.StartsWith("例外発生") Then
            text = "例外状態"
        Else
            text = "異常状態"
        End If
        Return text
    End Function
#End Region

#Region "イベント定義"

#Region "フォームフォーカス"
    Private Sub ExceptionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            btnQuit.Focus()
        Catch ex As Exception
            DOPL.斟(ex.ToString())
        End Try
    End Sub
#End Region

    Private Sub ExceptionForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If activatedOnce Then Exit Sub
        activatedOnce = True
        ' A Nothing handle shows the copy button as the fallback and returns with fileWritten
        ' still False.
        Dim filehandle As DOPL.OpenedOutputFile = DOPL.仭(Me.exceptionFilePath)
        If filehandle Is Nothing Then
            Me.btnCopy.Visible = True
            Exit Sub
        End If
        Try
            ' The text is the message, two DOPL.楚 values and the detail, which is the same layout
            ' btnCopy_Click puts on the clipboard.
            DOPL.佰(filehandle, lblMessage.Text + DOPL.楚 + DOPL.楚 + txtDetail.Text)
        Catch ex As Exception
            DOPL.斟(ex.ToString())
            ' DOPL.硤 is still called on the handle after a failed DOPL.佰, inside its own Try so
            ' that a second exception only reaches DOPL.斟 and the copy button is still shown.
            Try
                DOPL.硤(filehandle)
            Catch closeEx As Exception
                DOPL.斟(closeEx.ToString())
            End Try
            Me.btnCopy.Visible = True
            Exit Sub
        End Try
        Try
            ' A failure in this DOPL.硤 call also leaves fileWritten False and shows the copy
            ' button.
            DOPL.硤(filehandle)
        Catch ex As Exception
            DOPL.斟(ex.ToString())
            Me.btnCopy.Visible = True
            Exit Sub
        End Try
        fileWritten = True
    End Sub

    '-------- 説明 ----------------------------------------------------------------
    '概要		フォームでキーが押された時に発生する
    '詳細		
    '備考		1.クリップボードへコピー機能をつける
    '-----------------------------------------------------------------------------
    Private Sub ExceptionForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '{Integer}	押された修正キーの状態
        Dim modState As Integer = CType(e.KeyData \ 65536, Integer)
        'CTRL+Cの場合、クリップボードへコピー 注)Shiftを押していない事を確認
        If (e.KeyCode = Keys.C) AndAlso (modState = 2) Then
            ' Nothing is passed for the event args, which btnCopy_Click never reads.
            btnCopy_Click(sender, Nothing)
        End If
        ' Every key is marked as handled, not only Ctrl+C.
        e.Handled = True
    End Sub
    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click        'クリップボードへコピー押下時に発生する
        Dim dataObject As New DataObject()
        Try
            dataObject.SetData(DataFormats.Text, lblMessage.Text + DOPL.楚 + DOPL.楚 + txtDetail.Text)
            ' The True argument keeps the text on the clipboard after the application exits, which
            ' matters because this form is about to close.
            Windows.Forms.Clipboard.SetDataObject(dataObject, True)
        Catch ex As Exception
            DOPL.斟(ex.ToString())
        End Try
    End Sub

    Private Sub btnCopy_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnCopy.MouseUp
        Try
            ' Clicking Copy with the mouse would leave focus on it, so focus is put back on
            ' btnQuit.
            btnQuit.Focus()
        Catch ex As Exception
            DOPL.斟(ex.ToString())
        End Try
    End Sub
#Region "スキップ押下"
    Private Sub btnSkip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSkip.Click
        If fileWritten Then
            ' DOPL.溥 is called only when the file step succeeded, btnNotepad_Click has not already
            ' called it, and btnNotepad is visible.
            If Not openedInNotepad AndAlso btnNotepad.Visible Then DOPL.溥("NotePad.exe", exceptionFilePath, ProcessWindowStyle.Normal)
        Else
            Dim text As String = GetStateName()
            MessageBox.Show(Me, text + "をファイルに書き出せません。", text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Try
            btnQuit.Focus()
        Catch ex As Exception
            DOPL.斟(ex.ToString())
        End Try
    End Sub
#End Region
#Region "処理終了押下"
    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        If fileWritten Then
            If Not openedInNotepad AndAlso btnNotepad.Visible Then DOPL.溥("NotePad.exe", exceptionFilePath, ProcessWindowStyle.Normal)
        Else
            Dim text As String = GetStateName()
            Dim msg As String = text & "をコピーしてメモ帳などに貼り付けましたか？" & DOPL.楚 & DOPL.楚 & "(メモ帳などに貼り付けておかないと､ クリップボードの情報は消えてしまいます)"
            ' Yes takes the empty branch, so the close goes ahead. No, which is the default
            ' button, resets DialogResult to None so the modal form stays open and the user can
            ' still copy the text.
            If openedInNotepad OrElse MessageBox.Show(Me, msg, text & "の保存の確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.None
            End If
        End If
    End Sub
#End Region
#Region "メモ帳にコピー押下"
    Private Sub btnNotepad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNotepad.Click
        If fileWritten Then
            DOPL.溥("NotePad.exe", exceptionFilePath, ProcessWindowStyle.Normal)
            ' Recording the call stops Skip and Quit from calling DOPL.溥 again for the same file.
            openedInNotepad = True
        Else
            Dim text As String = GetStateName()
            MessageBox.Show(Me, text + "をファイルに書き出せません。", text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub btnNotepad_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnNotepad.MouseUp
        Try
            btnQuit.Focus()
        Catch ex As Exception
            DOPL.斟(ex.ToString())
        End Try
    End Sub

#End Region
#End Region
End Class

''' <summary>
''' Every member is Shared, so all callers see one set of values. The fields start at 0,
''' String.Empty or False, each function returns 0 whatever its arguments, and Sub32B has no body.
''' </summary>
Friend Class ForAi21

    '追加
    Friend Shared ShortValue1 As Int16 = 0
    Friend Shared StringValue1 As String = String.Empty
    Friend Shared StringValue2 As String = String.Empty
    Friend Shared ShortValue2 As Int16 = 0
    Friend Shared StringValue3 As String = String.Empty
    Friend Shared IntValue1 As Int32 = 0
    Friend Shared IntValue2 As Int32 = 0
    Friend Shared IntValue3 As Int32 = 0
    Friend Shared IntValue4 As Int32 = 0
    Friend Shared IntValue5 As Int32 = 0
    Friend Shared Flag1 As Boolean = False

    '32bit、一括版と同じやつ
#Region "Function32A"
    Friend Shared Function Function32A(ByVal arg1 As String, ByVal arg2 As String) As Short
        Dim result As Short = 0
        Return result
    End Function
#End Region
#Region "Sub32B"
    Friend Shared Sub Sub32B(ByVal arg1 As Short, ByVal arg2 As String)
    End Sub
#End Region
#Region "Function32C"
    Friend Shared Function Function32C() As Integer
        Dim result As Integer = 0
        Return result
    End Function
#End Region
#Region "Function32D"
    Friend Shared Function Function32D(ByVal arg1 As String, ByVal arg2 As Integer, ByVal arg3 As Boolean) As Short
        Dim result As Short = 0
        Return result
    End Function
#End Region
#Region "Function32E"
    Friend Shared Function Function32E(ByVal arg1 As String, ByVal arg2 As Integer, ByVal arg3 As Integer, ByVal arg4 As Integer, ByVal arg5 As Integer, ByVal arg6 As Integer) As Short
        Dim result As Short = 0
        Return result
    End Function
#End Region

    '64bit、一括版と同じやつ
#Region "Function64E"
    ''' <summary>
    ''' Has the same parameters and Short result as Function32E and likewise returns 0.
    ''' </summary>
    Friend Shared Function Function64E(ByVal arg1 As String, ByVal arg2 As Integer, ByVal arg3 As Integer, ByVal arg4 As Integer, ByVal arg5 As Integer, ByVal arg6 As Integer) As Short
        Dim result As Short = 0
        Return result
    End Function
#End Region
End Class
