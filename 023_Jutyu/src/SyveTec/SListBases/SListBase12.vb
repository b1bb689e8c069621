' A base list-picker form: it fills ItemsList, and OK or a double-click puts the trimmed selected
' text into SListReturn. Its size is expressed in list characters and rows through fixed pixel
' formulas. Handlers are Overridable so derived pickers can replace the sample items and the
' behaviour.
Namespace SyveTec.SListBases
Public Class SListBase12
    Sub New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        SListReturn = Nothing
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    Public SListReturn As Object

    ''' <summary>
    ''' Width is 9 pixels per character plus 15, so a value of 20 gives 195. Reading back a width of
    ''' 200 gives (200-15)\9 = 20. Values below 1 are ignored.
    ''' </summary>
    Protected Property CharsInItemsList() As Integer
        Get
            Return (Width - 15) \ 9
        End Get
        Set(value As Integer)
            If value < 1 Then
                Exit Property
            End If
            Width = CInt(9 * value + 15)
        End Set
    End Property

    ''' <summary>
    ''' Height is 16 pixels per row plus 96, so 10 rows gives 256. Values below 1 leave the height
    ''' unchanged.
    ''' </summary>
    Protected Property RowsInItemsList() As Integer
        Get
            Return (Height - 96) \ 16
        End Get
        Set(value As Integer)
            If value < 1 Then
                Exit Property
            End If
            Height = 16 * value + 96
        End Set
    End Property

    Protected Overridable Sub SListBase_Activated(eventSender As System.Object, eventArgs As System.EventArgs) Handles Me.Activated
        Debug.WriteLine("SListBase_Activated")
        ' Any error from focusing the list is ignored so that activation still completes.
        On Error Resume Next
        ItemsList.Focus()
    End Sub

    Protected Overridable Sub SListBase_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles Me.Load
        Debug.WriteLine("SListBase_Load")
        ' Placeholder items that a derived form replaces by overriding Load.
        ItemsList.Items.Clear()
        ItemsList.Items.Add("Item1")
        ItemsList.Items.Add("Item2")
        ItemsList.Items.Add("Item3")
    End Sub

    Protected Overridable Sub OkButton_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles OkButton.Click
        Debug.WriteLine("OkButton_Click")
        ' Stores the text only; closing the form depends on the button's or caller's DialogResult.
        SListReturn = ItemsList.Text.Trim
    End Sub

    Protected Overridable Sub OkButton_MouseUp(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles OkButton.MouseUp
        Debug.WriteLine("OkButton_MouseUp")
        On Error Resume Next
        ItemsList.Focus()

    End Sub

    Protected Overridable Sub EscButton_MouseUp(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles EscButton.MouseUp
        Debug.WriteLine("EscButton_MouseUp")
        On Error Resume Next
        ItemsList.Focus()
    End Sub

    Protected Overridable Sub ItemsList_DoubleClick(eventSender As System.Object, eventArgs As System.EventArgs) Handles ItemsList.DoubleClick
        Debug.WriteLine("ItemsList_DoubleClick")
        DialogResult = Windows.Forms.DialogResult.OK
        ' Reuses the OK logic with Nothing for the event args; the result is set to OK first so
        ' that the form closes with the list text.
        OkButton_Click(eventSender, Nothing)
    End Sub
End Class
End Namespace
