Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

''' <summary>
''' 例外発生時の為のフォーム
''' </summary>
Partial Public Class ExceptionForm
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector

    Friend WithEvents ExceptionForm As Global.LansaTix.WorkFrame.ExceptionForm
    Friend WithEvents TextArea As System.Windows.Controls.TextBox
    Friend WithEvents CopyButton As System.Windows.Controls.Button
    Friend WithEvents MainLabel As System.Windows.Controls.Label
    Friend WithEvents ContButton As System.Windows.Controls.Button
    Friend WithEvents toNotePadButton As System.Windows.Controls.Button
    Friend WithEvents EscButton As System.Windows.Controls.Button

    Private _contentLoaded As Boolean

    ''' <summary>
    ''' InitializeComponent
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater As System.Uri = New System.Uri("/LansaTix.WpfWorkFrame10Sample;component/framesrc/exceptionform8.xaml", System.UriKind.Relative)

        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If connectionId = 1 Then
            Me.ExceptionForm = CType(target, Global.LansaTix.WorkFrame.ExceptionForm)
        ElseIf connectionId = 2 Then
            Me.TextArea = CType(target, System.Windows.Controls.TextBox)
        ElseIf connectionId = 3 Then
            Me.CopyButton = CType(target, System.Windows.Controls.Button)
        ElseIf connectionId = 4 Then
            Me.MainLabel = CType(target, System.Windows.Controls.Label)
        ElseIf connectionId = 5 Then
            Me.ContButton = CType(target, System.Windows.Controls.Button)
        ElseIf connectionId = 6 Then
            Me.toNotePadButton = CType(target, System.Windows.Controls.Button)
        ElseIf connectionId = 7 Then
            Me.EscButton = CType(target, System.Windows.Controls.Button)
        Else
            Me._contentLoaded = True
        End If
    End Sub
End Class
