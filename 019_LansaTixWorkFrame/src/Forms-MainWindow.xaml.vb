' Shows a modal window with a heading and a text body that the user can copy, open in Notepad or
' close, and it reports continue or stop through IsContinue and DialogResult. Only the FormBase
' constructor sets the output path and the mFormBase that every prompt uses. On first activation,
' the heading, DOPL.肄 twice and the body are written once to Exception.txt. Only full success sets
' mNotePadEnabled, and the three action buttons branch on that flag, falling back to error or
' copy-confirmation messages. mContSelected records that Notepad was already opened, so the
' closing buttons do not open it again.
Imports System.Windows
Imports System.Windows.Input

Partial Public Class ExceptionForm
    Private ReadOnly mOutPutFile As String
    ''' <summary>
    ''' This flag is set before the write attempt, so the write runs on the first Activated only.
    ''' Activated fires each time the window regains focus, and a failed write is not retried.
    ''' </summary>
    Private mSavedOutFile As Boolean = False
    Private mNotePadEnabled As Boolean = False
    Private mContSelected As Boolean = False

    Friend IsContinue As Boolean = False
    Friend Const mContButtonText As String = "停止(_Q)"
    Private ReadOnly mFormBase As FormBase

    Private Sub ExceptionFrom_Loaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Loaded
        Try
            EscButton.Focus()
        Catch ex As Exception
            DOPL.睹(ex.ToString)
        End Try
    End Sub

    Private Sub ExceptionFrom_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        If mSavedOutFile Then Return
        mSavedOutFile = True
        'メモ帳で開く為に書き出し
        Dim outfile As DOPL.OpenedOutputFile = DOPL.誡(mOutPutFile)
        If outfile Is Nothing Then
            DOPL.諍(CopyButton, True)
            Return 'まず無いがファイル書き込み用にオープン出来なかった場合メモ帳で開けない
        End If

        Try
            DOPL.誑(outfile, DOPL.諂(MainLabel) & DOPL.肄 & DOPL.肄 & DOPL.諂(TextArea))
        Catch ex As Exception
            DOPL.睹(ex.ToString)
            DOPL.諍(CopyButton, True)
            ' After a failed write, the file is still passed to DOPL.纛, and a second exception
            ' there is caught separately so it cannot escape the handler.
            Try
                DOPL.纛(outfile)
            Catch ex2 As Exception
                DOPL.睹(ex2.ToString)
            End Try
            Return
        End Try
        Try
            DOPL.纛(outfile)
        Catch ex As Exception
            DOPL.睹(ex.ToString)
            DOPL.諍(CopyButton, True)
            Return
        End Try
        ' This line is reached only when both the write and the following DOPL.纛 call succeed.
        mNotePadEnabled = True
    End Sub

    '初期設定した上で OKButtonClick とする事も考えたが便利さの面でこの処理とした

    Private Sub ExceptionFrom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.KeyDown
        Dim keystate As Integer = KeyCodeConverter.刳(e)

        If e.Key = Key.C AndAlso keystate = 2 Then 'Ctrl+Cの組み合わせがあればコピー

            CopyButtonClick(sender, Nothing)
        End If

        'すべてのキーイベントハンドルする
        e.Handled = True

    End Sub

    Private Sub CopyButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyButton.Click
        Try

            '見出しと内容をコピー

            Clipboard.SetText(DOPL.諂(MainLabel) & DOPL.肄 & DOPL.肄 & DOPL.諂(TextArea))

        Catch ex As Exception
            DOPL.睹(ex.ToString)
        End Try

    End Sub

    Private Sub CopyButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles CopyButton.MouseUp
        Try
            EscButton.Focus()
        Catch ex As Exception
            DOPL.睹(ex.ToString)
        End Try

    End Sub

    Private Sub ContButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContButton.Click
        'ノートパッドで開く
        If mNotePadEnabled Then
            ' Notepad opens here only if toNotePadButton has not already opened it and the DOPL.窰
            ' check on that button passes.
            If Not mContSelected AndAlso DOPL.窰(toNotePadButton) Then
                DOPL.繩("NotePad.exe", Me.mOutPutFile, DOPL.DoplWindowStyle.DoplWinStyleNormalFocus)
            End If
        Else
            Dim msg2 = GetStateCaption()
            Dim msg As String = msg2 & "をファイルに書き出せません。"
            mFormBase.MessageBoxShow(New Win32Window(Me), msg, msg2, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If
        Try
            EscButton.Focus()
        Catch ex As Exception
            DOPL.睹(ex.ToString)
        End Try

        ' Whichever branch ran above, this handler always ends with IsContinue False and
        ' DialogResult set to DOPL.翆.
        IsContinue = False
        Me.DialogResult = DOPL.翆

    End Sub

    Private Sub EscButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EscButton.Click
        If mNotePadEnabled Then
            If Not mContSelected AndAlso DOPL.窰(toNotePadButton) Then
                DOPL.繩("NotePad.exe", Me.mOutPutFile, DOPL.DoplWindowStyle.DoplWinStyleNormalFocus)
            End If
        Else
            Dim msg2 As String = GetStateCaption()
            Dim msg As String = msg2 & "をコピーしてメモ帳などに貼り付けましたか？" & DOPL.肄 & DOPL.肄 &
            "(メモ帳などに貼り付けておかないと､ クリップボードの情報は消えてしまいます)"

            ' The copy confirmation is asked only when Notepad has not been opened. Yes sets
            ' IsContinue True with DOPL.翅, No sets it False with DOPL.翊, and assigning
            ' DialogResult ends ShowDialog.
            If Not mContSelected Then
                If mFormBase.MessageBoxShow(New Win32Window(Me), msg, msg2 & "の保存の確認", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                    IsContinue = True

                    Me.DialogResult = DOPL.翅

                Else
                    IsContinue = False
                    Me.DialogResult = DOPL.翊

                End If
            End If
        End If
    End Sub


    Private Sub toNotePadButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toNotePadButton.Click
        If mNotePadEnabled Then
            DOPL.繩("NotePad.exe", Me.mOutPutFile, DOPL.DoplWindowStyle.DoplWinStyleNormalFocus)
            mContSelected = True
        Else
            Dim msg2 As String = GetStateCaption()
            Dim msg As String = msg2 & "をファイルに書き出せません。"
            mFormBase.MessageBoxShow(New Win32Window(Me), msg, msg2, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub toNotePadButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles toNotePadButton.MouseUp
        Try
            EscButton.Focus()
        Catch ex As Exception
            DOPL.睹(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 例外状態 when the string that DOPL.窖 returns for this window begins with 例外発生, and 異常状態
    ''' otherwise. The result starts the titles and texts of the messages shown by all three action
    ''' buttons.
    ''' </summary>
    Private Function GetStateCaption() As String
        If DOPL.窖(Me).StartsWith("例外発生") Then
            Return "例外状態"
        Else
            Return "異常状態"
        End If
    End Function


    Friend Sub New()
        InitializeComponent()
    End Sub

    Friend Sub New(ByVal par As FormBase)
        Me.New()
        mFormBase = par

        ' MyBinPath is joined directly to the file name, so it must already end with a path
        ' separator. For a MyBinPath ending in bin\, the file is bin\Exception.txt.
        mOutPutFile = par.MyBinPath & "Exception.txt" 'ExceptionFormがサブルーチン目的なので多目に見る
    End Sub

    Friend Function ShowModal(ByVal owner As Window) As Boolean?
        ' IsContinue is cleared on every call, so a value left from an earlier showing cannot be
        ' returned if the window closes without a button setting it.
        IsContinue = False

        ' WPF rejects an Owner window that has not been shown, so an unloaded or Nothing owner
        ' leaves this window without an owner.
        If owner IsNot Nothing AndAlso owner.IsLoaded Then
            Me.Owner = owner
        End If
        Dim ret As Boolean? = Me.ShowDialog
        Return ret
    End Function

    Friend Sub Close2()

    End Sub

End Class
