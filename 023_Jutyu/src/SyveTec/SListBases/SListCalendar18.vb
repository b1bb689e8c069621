' A calendar dialog that returns the chosen date in SListReturn and closes with OK. Escape with no
' modifier keys clears the result and closes with Cancel. On load, the control positions, sizes
' and fonts are set to one of three fixed layouts, chosen by the OS major version and whether
' visual styles are active.
Namespace SyveTec.SListBases
Public Class SListCalendar18
    Sub New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        SListReturn = Nothing
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    Public SListReturn As Object

    Private Sub Calendar_DateSelected(eventSender As System.Object, eventArgs As System.Windows.Forms.DateRangeEventArgs) Handles Calendar.DateSelected
        Debug.WriteLine("Calendar_DateSelected")
        ' Setting DialogResult on a modally shown form closes it, so the date must be stored
        ' before that.
        SListReturn = Calendar.SelectionStart
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Calendar_KeyDown(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles Calendar.KeyDown
        Debug.WriteLine("Calendar_KeyDown")
        ' Every key is marked handled, including keys that do nothing here.
        eventArgs.Handled = True
        ' Dividing KeyData by 65536 keeps only the modifier bits. Plain Escape gives 0, but
        ' Shift+Escape (0x1001B) gives 1, so it does not cancel.
        Dim KeyState As Integer = eventArgs.KeyData \ 65536
        If eventArgs.KeyCode = Keys.Escape AndAlso KeyState = 0 Then
            SListReturn = Nothing
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If

    End Sub

    Private Sub SListCalendar18_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Major version 6 or above takes one of the two styled branches, and anything lower uses
        ' the last layout.
        If Not System.Environment.OSVersion.Version.Major < 6 Then 'Vista or Win7
            If Application.RenderWithVisualStyles Then  'Vista & Win7対応
                ' The calendar is moved up 10 pixels in both styled layouts; the Cancel button
                ' position and the client size differ with the styling.
                Calendar.Location = New System.Drawing.Point(0, -10)
                CancelCalendar.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
                CancelCalendar.Location = New System.Drawing.Point(117, 183)
                CancelCalendar.Size = New System.Drawing.Size(100, 22)
                Me.ClientSize = New System.Drawing.Size(220, 208)
                Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            Else                                        'Vistaをクラシックスタイルで起動
                Calendar.Location = New System.Drawing.Point(0, -10)
                CancelCalendar.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
                CancelCalendar.Location = New System.Drawing.Point(171, 190)
                CancelCalendar.Size = New System.Drawing.Size(100, 22)
                Me.ClientSize = New System.Drawing.Size(276, 215)
                Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            End If
        Else									'XP
            ' This layout uses larger fonts (12 point for the button, 18 point for the form) and a
            ' taller 246 by 302 client area.
            Calendar.Location = New System.Drawing.Point(0, 0)
            CancelCalendar.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            CancelCalendar.Location = New System.Drawing.Point(110, 271)
            CancelCalendar.Size = New System.Drawing.Size(130, 25)
            Me.ClientSize = New System.Drawing.Size(246, 302)
            Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        End If
    End Sub
End Class
End Namespace
