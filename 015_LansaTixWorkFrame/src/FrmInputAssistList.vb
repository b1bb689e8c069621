
''' <summary>
''' Shows a candidate picker beside a source text box: 垪, called after construction, sizes and
''' places the window, loads the source value fitted to the item's MaxLength into txtInput and fills
''' lstCandidate with up to ten array entries starting with the text before the current position.
''' Key, wheel and click handlers move that position, step through candidates and write the chosen
''' one into txtInput through uF.貪, while txtInput_TextChanged re-fits typed edits and rebuilds the
''' list. floKeyInList marks the form's own writes so TextChanged skips them, and outcomes go to
''' DOPL.站 as DialogResult.OK or Cancel.
''' </summary>
Friend Class FrmInputAssistList
    Inherits System.Windows.Forms.Form


#Region "共通定数宣言部"

#End Region


#Region "テキストボックス/チェックボックス/ラジオボタン共通"

#End Region

#Region "テキストボックス/ラジオボタン"

#End Region

#Region "テキストボックス"

#Region "TextBox.文字入力サポートの定数定義"

#End Region

#Region "TextBox.文字入力サポートの変数定義"
#End Region

#End Region

#Region "グリッド"

#End Region

    ''' <summary>
    ''' Assigned only by the FormBase constructor; the parameterless constructor leaves it Nothing,
    ''' which txtInput_TextChanged checks before any use.
    ''' </summary>
    Private ReadOnly uF As FormBase
    Private WorkInputAssi As Integer
    Private InputMaxLength As Integer
    Private AryIndex() As String
    Private MaxIndex As Integer
    Private InputKeyInOkClass As Short
    Private KeyInRecentPosition As Integer = 0
    ''' <summary>
    ''' True while the form writes into txtInput through uF.貪, so the TextChanged that write raises
    ''' skips re-fitting and rebuilding the list.
    ''' </summary>
    Private floKeyInList As Boolean = False

#Region "コンストラクタ"

    Friend Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Friend Sub New(ByVal uF As FormBase)
        Me.New()

        Me.uF = uF
    End Sub

#End Region

#Region "テキストボックス/チェックボックス/ラジオボタン共通"
    ''' <summary>
    ''' Must run before the window is shown, since every handler relies on the width, text, mode,
    ''' position and candidate array set here; pmTextLength limits how many pmArray entries are
    ''' read.
    ''' </summary>
    Friend Sub 垪( _
                ByVal pmForm As Form _
              , ByVal pmTextBox As TextBox _
              , ByVal pmItemT As ItemBase _
              , ByVal pmTextLength As Integer _
              , ByVal pmArray() As String _
              )

        Me.InputMaxLength = pmItemT.MaxLength
        Dim Length As Integer

        ' Seven per character plus five: an item MaxLength of 10 makes the window, input box, list
        ' and label 75 wide.
        Length = 7 * Me.InputMaxLength + 5
        Me.Width = Length
        Me.txtInput.Width = Length
        Me.lstCandidate.Width = Length
        Me.lblMore.Width = Length

        ' One above the item length, so txtInput can hold InputMaxLength + 1 characters;
        ' TextChanged then sees a negative MojiSpace and takes its DOPL.秬 branch.
        Me.txtInput.MaxLength = Me.InputMaxLength + 1

        'テキストボックスをコントロール内にマッピング
        Dim WorkInput As String
        WorkInput = DOPL.齋(DOPL.諍(pmTextBox))

        '入力可能桁数に満たない場合は末尾に半角空白を挿入
        Dim MojiSpace As Integer
        ' With MaxLength 8 and a 5-character value the shortfall is 3 and uF.堡(3) is appended; at
        ' 8 or more the value goes through DOPL.秬 with 8 instead.
        MojiSpace = Me.InputMaxLength - WorkInput.Length
        If MojiSpace > 0 Then
            Me.uF.鑼(Me.txtInput, WorkInput & Me.uF.堡(MojiSpace))
        Else
            Me.uF.鑼(Me.txtInput, DOPL.秬(WorkInput, Me.InputMaxLength))
        End If

        '入力テキストボックスの文字列表示体裁を設定
        Me.txtInput.CharacterCasing = pmTextBox.CharacterCasing
        Me.InputKeyInOkClass = pmItemT.KeyInOkClass

        DOPL.續(Me.txtInput, DriverSuper.瘉)

        Me.KeyInRecentPosition = DOPL.繖(pmTextBox)
        If KeyInRecentPosition < WorkInput.Length Then
            Me.uF.幎(Me.txtInput, KeyInRecentPosition)
        Else
            Me.uF.幎(Me.txtInput, WorkInput.Length)
        End If
        Me.WorkInputAssi = 1                                                    '初期入力モードは上書きモード
        Me.uF.幟(Me.txtInput, Me.WorkInputAssi)


        ' With form Left 100, box Left 50 and box Width 80 the window opens at Left 233, just
        ' right of the box; Top adds 49 to the form and box tops.
        Me.Left = pmForm.Left + 3 + pmTextBox.Left + pmTextBox.Width
        Me.Top = pmForm.Top + 49 + pmTextBox.Top

        Me.MaxIndex = pmTextLength
        Me.AryIndex = pmArray
        Call subSetListItem(DOPL.秬(WorkInput, KeyInRecentPosition))
    End Sub

    '入力用ウィンドウのリストボックスに項目をセット
    Private Sub subSetListItem(ByVal pmItem As String)
        Dim gyoKo As String
        gyoKo = DOPL.齋(pmItem)

        Me.lstCandidate.Items.Clear()

        Dim WorkNo As Integer
        Dim WorkCount As Integer

        WorkNo = 0
        WorkCount = 0

        ' Scans in array order and stops at the tenth match, so later matches never appear; an
        ' empty pmItem admits the first ten entries, otherwise each entry is tested against gyoKo.
        Do While WorkNo < MaxIndex AndAlso WorkCount < 10
            If pmItem.Length = 0 OrElse AryIndex(WorkNo).StartsWith(gyoKo) Then
                Me.lstCandidate.Items.Add(AryIndex(WorkNo))
                WorkCount = WorkCount + 1
            End If
            WorkNo = WorkNo + 1
        Loop

        ' Heights are 13 per row plus 2, e.g. 41 for three matches; at the ten-entry cap a fixed
        ' 132 is used with lblMore shown, even when exactly ten match; with no match both controls
        ' get SetVisible False.
        If WorkCount = 0 Then
            DOPL.SetVisible(Me.lstCandidate, False)
            DOPL.SetVisible(Me.lblMore, False)
        ElseIf WorkCount < 10 Then
            DOPL.SetVisible(Me.lstCandidate, True)
            DOPL.繹(Me.lstCandidate, 13 * WorkCount + 2)
            DOPL.SetVisible(Me.lblMore, False)
        Else
            DOPL.SetVisible(Me.lstCandidate, True)
            DOPL.繹(Me.lstCandidate, 132)
            DOPL.SetVisible(Me.lblMore, True)
        End If
    End Sub

    Private Sub FrmInputAssistList_Activated(ByVal uF As Object, ByVal dA As System.EventArgs) Handles Me.Activated
        'キャレット制御
        Me.uF.幃(Me.txtInput, KeyInRecentPosition, Me.WorkInputAssi)

    End Sub

    Private Sub FrmInputAssistList_Load(ByVal uF As Object, ByVal dA As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub FrmInputAssistList_KeyDown(ByVal uF As Object, ByVal dA As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If DOPL.繖(Me.txtInput) = 0 Then
        End If

        ' Keys keeps modifier flags above the low 16 bits, so this is 0 only without Shift, Ctrl
        ' or Alt; Shift+Left (0x10025) gives 1 and bypasses the arrow branches.
        Dim prmModifiers As Integer = dA.KeyData \ 65536

        If dA.KeyCode = System.Windows.Forms.Keys.Left AndAlso prmModifiers = 0 Then
            DOPL.窿(dA, True)
            If DOPL.繖(Me.txtInput) = 0 Then

            Else
                KeyInRecentPosition = DOPL.繖(Me.txtInput) - 1
                Me.uF.幃(Me.txtInput, KeyInRecentPosition, Me.WorkInputAssi)
                Call subSetListItem(DOPL.秬(DOPL.諍(Me.txtInput), KeyInRecentPosition))
            End If
        ElseIf dA.KeyCode = System.Windows.Forms.Keys.Right AndAlso prmModifiers = 0 Then
            DOPL.窿(dA, True)
            If DOPL.繖(Me.txtInput) >= DOPL.諍(Me.txtInput).Length - 1 Then

            Else
                KeyInRecentPosition = DOPL.繖(Me.txtInput) + 1
                Me.uF.幃(Me.txtInput, KeyInRecentPosition, Me.WorkInputAssi)
                Call subSetListItem(DOPL.秬(DOPL.諍(Me.txtInput), KeyInRecentPosition))
            End If
        ElseIf dA.KeyCode = System.Windows.Forms.Keys.Up AndAlso prmModifiers = 0 Then
            DOPL.窿(dA, True)
            Dim IntWork As Integer
            IntWork = lstCandidate.SelectedIndex()
            If IntWork > 0 Then
                Me.KeyInRecentPosition = DOPL.繖(Me.txtInput)
                Me.lstCandidate.SelectedIndex = IntWork - 1
                Dim WorkInject As Boolean
                ' Saving and restoring floKeyInList around uF.貪 stops the TextChanged it raises
                ' from re-fitting the text and rebuilding the list under the new selection.
                WorkInject = Me.floKeyInList
                Me.floKeyInList = True
                Me.uF.貪(Me.txtInput, DOPL.諍(Me.lstCandidate), KeyInRecentPosition, Me.WorkInputAssi)
                Me.floKeyInList = WorkInject
            End If
        ElseIf dA.KeyCode = System.Windows.Forms.Keys.Down AndAlso prmModifiers = 0 Then
            DOPL.窿(dA, True)
            Dim IntWork As Integer
            IntWork = lstCandidate.SelectedIndex()
            If IntWork < lstCandidate.Items.Count - 1 Then
                Me.KeyInRecentPosition = DOPL.繖(Me.txtInput)
                Me.lstCandidate.SelectedIndex = IntWork + 1
                Dim WorkInject As Boolean
                WorkInject = Me.floKeyInList
                Me.floKeyInList = True
                Me.uF.貪(Me.txtInput, DOPL.諍(Me.lstCandidate), KeyInRecentPosition, Me.WorkInputAssi)
                Me.floKeyInList = WorkInject
            End If
        ElseIf dA.KeyCode = System.Windows.Forms.Keys.Insert AndAlso prmModifiers = 0 Then
            DOPL.窿(dA, True)
            Me.WorkInputAssi = Me.WorkInputAssi Xor 1
            Me.uF.幟(Me.txtInput, Me.WorkInputAssi)
        ElseIf dA.KeyCode = System.Windows.Forms.Keys.Enter Then
            DOPL.窿(dA, True)
            DOPL.站(Me, System.Windows.Forms.DialogResult.OK)
        ElseIf dA.KeyCode = System.Windows.Forms.Keys.Escape Then
            DOPL.窿(dA, True)
            DOPL.站(Me, System.Windows.Forms.DialogResult.Cancel)
        ElseIf dA.Alt AndAlso dA.Control Then
            DOPL.窿(dA, True)
            DOPL.站(Me, System.Windows.Forms.DialogResult.Cancel)
        End If

    End Sub

    Private Sub FrmInputAssistList_MouseWheel(ByVal uF As Object, ByVal dA As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If DOPL.繖(Me.txtInput) = 0 Then
        End If

        ' The wheel only moves the selection and never calls uF.貪, so txtInput keeps its text; a
        ' Delta of 0 changes nothing.
        If dA.Delta > 0 Then
            Dim IntWork As Integer
            IntWork = lstCandidate.SelectedIndex()
            If IntWork > 0 Then
                Me.lstCandidate.SelectedIndex = IntWork - 1
            End If
        ElseIf dA.Delta < 0 Then
            Dim IntWork As Integer
            IntWork = lstCandidate.SelectedIndex()
            If IntWork < lstCandidate.Items.Count - 1 Then
                Me.lstCandidate.SelectedIndex = IntWork + 1
            End If
        End If

    End Sub

    Private Sub lstCandidate_Click(ByVal uF As Object, ByVal dA As System.EventArgs) Handles lstCandidate.Click
        If DOPL.繖(Me.txtInput) = 0 Then
        End If

        '親フォームのテキストボックスに、リストボックスの選択項目をコピー
        Dim WorkInject As Boolean
        WorkInject = Me.floKeyInList
        Me.floKeyInList = True
        Me.uF.貪(Me.txtInput, DOPL.諍(Me.lstCandidate), Me.KeyInRecentPosition, Me.WorkInputAssi)
        Me.floKeyInList = WorkInject
        DOPL.站(Me, System.Windows.Forms.DialogResult.OK)
    End Sub

    Private Sub lstCandidate_MouseUp(ByVal uF As Object, ByVal dA As System.Windows.Forms.MouseEventArgs) Handles lstCandidate.MouseUp
        If DOPL.繖(Me.txtInput) = 0 Then
        End If
    End Sub

    Private Sub txtInput_KeyDown(ByVal uF As Object, ByVal dA As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown
        If DOPL.繖(Me.txtInput) = 0 Then
        End If
        Me.KeyInRecentPosition = DOPL.繖(Me.txtInput)
    End Sub

    Private Sub txtInput_KeyPress(ByVal uF As Object, ByVal dA As System.Windows.Forms.KeyPressEventArgs) Handles txtInput.KeyPress
        If DOPL.繖(Me.txtInput) = 0 Then
        End If
        If Me.uF.錮(dA.KeyChar, Me.InputKeyInOkClass) Then
            Me.KeyInRecentPosition = DOPL.繖(Me.txtInput) + 1
        Else
            DOPL.竄(dA, True)
            Me.uF.Beep()
        End If
    End Sub

    Private Sub txtInput_TextChanged(ByVal uF As Object, ByVal dA As System.EventArgs) Handles txtInput.TextChanged
        'For ListBoxが選択された場合の自動発生には対応しない。
        If Me.uF Is Nothing Then
            ' Reached with the parameterless constructor, and while InitializeComponent runs
            ' inside Me.New() before the FormBase constructor assigns uF.
            Return
        End If
        If DOPL.繖(Me.txtInput) = 0 Then
        End If
        If Not Me.floKeyInList Then
            'タイプキーによるテキストも含まれる。
            Dim WorkInput2 As Integer
            WorkInput2 = Me.KeyInRecentPosition
            Dim WorkInject As Boolean
            WorkInject = Me.floKeyInList
            ' Makes the TextChanged raised by uF.貪 below fall through at once; the flag is cleared
            ' again once the write is done.
            Me.floKeyInList = True
            Dim WorkInput As String
            WorkInput = DOPL.齋(DOPL.諍(Me.txtInput))
            Dim MojiSpace As Integer
            MojiSpace = Me.InputMaxLength - WorkInput.Length
            If MojiSpace > 0 Then
                Me.uF.貪(Me.txtInput, WorkInput & Me.uF.堡(MojiSpace), WorkInput2, Me.WorkInputAssi)
            Else
                Me.uF.貪(Me.txtInput, DOPL.秬(WorkInput, Me.InputMaxLength), WorkInput2, Me.WorkInputAssi)
            End If
            Me.floKeyInList = False
            ' OK is reported only when the value exactly fills the item and the recorded position
            ' has reached its end, e.g. MaxLength 5, a 5-character value and position 5; a longer
            ' value makes MojiSpace negative and only refreshes the list.
            If MojiSpace = 0 AndAlso WorkInput2 >= Me.InputMaxLength Then
                DOPL.站(Me, System.Windows.Forms.DialogResult.OK)
            Else
                Call Me.subSetListItem(DOPL.秬(DOPL.諍(Me.txtInput), WorkInput2))
            End If
        Else

        End If
    End Sub

    Private Sub txtInput_MouseUp(ByVal uF As Object, ByVal dA As System.Windows.Forms.MouseEventArgs) Handles txtInput.MouseUp
        If DOPL.繖(Me.txtInput) = 0 Then
        End If
        Dim WorkInput As String
        WorkInput = DOPL.齋(DOPL.諍(Me.txtInput))
        ' A mouse release moves the position to the length of DOPL.齋's result rather than where
        ' the click landed.
        Me.uF.幃(Me.txtInput, WorkInput.Length, Me.WorkInputAssi)
    End Sub

#End Region

#Region "テキストボックス/ラジオボタン"

#End Region

#Region "テキストボックス"

#End Region


End Class
