' A base form for a pop-up pick list that drops down under a target control and returns the item
' the user picks. Subclasses supply the list size through GetSize and fill the rows in UpdateList,
' usually through SetData. The list is sized when the form is set up, placed under the target each
' time it is shown, and closed when the user clicks or presses Enter or Escape. The pick is held
' in SelectedText, cleared on every show, and read afterwards through the GetSelected methods.
Option Strict Off
Option Explicit On 

Imports System.Math

Public MustInherit Class AbstractSListBox2
    Inherits System.Windows.Forms.Form
#Region "Local Variables"
    Private Base As LansaTix.WorkFrame.FormBase
    Private Target As System.Windows.Forms.Control
    Private SelectedText As String
    ReadOnly ScreenWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
    ReadOnly ScreenHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
#End Region

#Region "Abstract Methods"
    Protected MustOverride Function GetSize() As System.Drawing.Size
#End Region

#Region "Interface Methods"
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' This runs InitializeSlistBox, and so the overridden GetSize, before any subclass constructor
    ''' body runs; a subclass whose GetSize reads its own fields must call MyBase.New() and
    ''' InitializeSlistBox itself, as FixedSListBox2 does.
    ''' </summary>
    Public Sub New(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Title As String)
        MyClass.New()
        Me.InitializeSlistBox(FB, Title)
    End Sub
#End Region

#Region "Protected Interfaces"
    ''' <summary>
    ''' Base is set before UpdateList because SetData and UpdateList report errors through it, and
    ''' the form is sized before the rows are loaded.
    ''' </summary>
    Protected Sub InitializeSlistBox(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Title As String)
        Base = FB
        Text = Title
        AdjustSize()
        SelectedText = Nothing
        UpdateList(FB)
    End Sub

    ''' <summary>
    ''' GetSize gives the width in units of one twentieth of the designer's list width and the
    ''' height in list-height units. With a list 100 wide and 20 high and a size of (40, 5), adjX =
    ''' 40*100/20 - 100 = 100 and adjY = 5*20 - 20 = 80, so the form grows by those amounts, but
    ''' never to less than 150 pixels wide.
    ''' </summary>
    Protected Sub AdjustSize()
        '--- リストボックスに合わせてフォームを調整する
        Dim sz As Size = GetSize()

        Dim adjX As Integer = CInt((sz.Width * DataBox.Width / 20.0)) - DataBox.Width
        Dim adjY As Integer = sz.Height * DataBox.Height - DataBox.Height

        Dim w As Integer = Me.Size.Width + adjX
        Dim h As Integer = Me.Size.Height + adjY

        If w < 150 Then
            w = 150
        End If

        Me.Size = New Size(w, h)
    End Sub

    ''' <summary>
    ''' The rows are cleared before the type check, so wrong data leaves an empty list after the
    ''' message.
    ''' </summary>
    Protected Sub SetData(ByVal Data As Object)
        DataBox.Items.Clear()
        If Not TypeOf Data Is String() Then
            Base.MessageBoxShow(Me.GetType.FullName & ".SetData(Object): データ型が不正です。[" & Data.GetType.FullName & "]")
            Exit Sub
        End If

        Dim Array As String() = CType(Data, String())
        Dim i As Integer
        For i = 0 To Array.Length - 1
            DataBox.Items.Add(Array(i))
        Next i
    End Sub

    Public Sub SetTargetControl(ByVal Ctrl As System.Windows.Forms.Control)
        Target = Ctrl
    End Sub

    Public Function GetFormBase() As LansaTix.WorkFrame.FormBase
        Return Base
    End Function
#End Region

#Region "Public Interfaces"
    Public Overridable Sub UpdateList(ByVal fb As LansaTix.WorkFrame.FormBase)
        fb.MessageBoxShow(Me.GetType.FullName & ".UpdateList メソッドが実装されていません。")
    End Sub

    Public Function GetSelectedText() As String
        Return SelectedText
    End Function

    ''' <summary>
    ''' Integer.Parse accepts leading and trailing blanks and a sign; empty, non-numeric or
    ''' out-of-range text gives Nothing instead of an exception.
    ''' </summary>
    Protected Shared Function StringToInteger(ByVal Text As String) As LansaTix.WorkFrame.WrpInteger
        Try
            Dim i As Integer = Integer.Parse(Text)
            Return New LansaTix.WorkFrame.WrpInteger(i)
        Catch e As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Nothing means either that no item was picked or that its first Length characters do not
    ''' parse as an integer.
    ''' </summary>
    Public Function GetSelectedAsInteger(ByVal Length As Integer) As LansaTix.WorkFrame.WrpInteger
        Dim Str As String = GetSelectedAsString(Length)
        If Str IsNot Nothing Then
            Return StringToInteger(Str)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps only the first Length characters, so "ABC123" with Length 3 gives "ABC". Shorter text
    ''' comes back whole, and a negative Length makes Substring throw.
    ''' </summary>
    Public Function GetSelectedAsString(ByVal Length As Integer) As String
        If SelectedText Is Nothing Then
            Return Nothing
        End If
        If SelectedText.Length >= Length Then
            Return SelectedText.Substring(0, Length)
        End If
        Return SelectedText
    End Function
#End Region

    Private Sub DataBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataBox.Click
        ' Setting DialogResult hides the form and ends the modal ShowDialog in MainKeyItem (under
        ' Mono a plain Hide leaves the caller's window disabled), so this returns the pick.
        SelectedText = CStr(DataBox.SelectedItem)
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Places the form under the target's bottom-left corner and keeps it on the primary screen. If
    ''' it would run past the bottom, it opens above the target: with a screen 768 high, a target at
    ''' y 700 and 20 high, and a form 200 high, y starts at 720, and 920 &gt; 768 moves it to 700 -
    ''' 200 = 500.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(ByVal Value As Boolean)
        If Value And Target IsNot Nothing Then
            '--- ウインドウが表示される時は、画面座標をコントロールの左下に設定する
            Dim p As Point
            Dim x As Integer
            Dim y As Integer
            p = Target.PointToScreen(New Point(0, 0))
            x = p.X
            y = p.Y + Target.Height
            '--- ウインドウが画面に収まるよう保正する
            If x < 0 Then
                x = 0
            ElseIf (x + Me.Width) > ScreenWidth Then
                x = ScreenWidth - Me.Width
            End If
            If y < 0 Then
                y = 0
            ElseIf (y + Me.Height) > ScreenHeight Then
                y = p.Y - Me.Height
            End If
            Me.Location = New Point(x, y)
        End If

        ' The window is reused between shows, so the last pick is cleared here. A new show then
        ' reports nothing until the user picks again.
        If Value Then
            SelectedText = Nothing
        End If

        MyBase.SetVisibleCore(Value)
    End Sub

    Private Sub DataBox_MouseMove( _
    ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataBox.MouseMove
        ' IndexFromPoint is negative over the empty area below the last row, and then the
        ' selection stays as it is.
        Dim index As Integer = DataBox.IndexFromPoint(e.X, e.Y)
        If index < 0 Then
            Exit Sub
        End If
        DataBox.SetSelected(index, True)
    End Sub

    Private Sub DataBox_KeyDown( _
    ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataBox.KeyDown
        ' Setting DialogResult ends the modal ShowDialog. Escape leaves no pick, while Enter takes
        ' the row highlighted by the mouse or the arrow keys.
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            SelectedText = Nothing
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ElseIf e.KeyCode = Windows.Forms.Keys.Enter Then
            SelectedText = CStr(DataBox.SelectedItem)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub DataBox_VisibleChanged( _
    ByVal sender As Object, ByVal e As System.EventArgs) Handles DataBox.VisibleChanged
        ' Preselecting the first row lets Enter return a pick at once without any mouse or arrow
        ' movement.
        If DataBox.Visible _
        AndAlso (DataBox.SelectedIndex < 0 _
        And DataBox.Items.Count > 0) Then
            DataBox.SelectedIndex = 0
        End If
    End Sub
End Class
