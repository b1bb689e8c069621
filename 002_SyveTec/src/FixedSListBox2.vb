Option Strict Off
Option Explicit On 

Public Class FixedSListBox2
    Inherits AbstractSListBox2

    ReadOnly FixedSize As System.Drawing.Size

    ''' <summary>
    ''' A list Width characters wide and Height rows high; its rows come from AddItem alone (the
    ''' designer's sample row goes, as SetData clears it for the other lists).
    ''' </summary>
    Public Sub New(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Title As String, ByVal Width As Integer, ByVal Height As Integer)
        MyBase.New()
        Me.DataBox.Items.Clear()
        FixedSize = New System.Drawing.Size(Width, Height)
        InitializeSlistBox(FB, Title)
    End Sub

    Protected Overrides Function GetSize() As System.Drawing.Size
        Return FixedSize
    End Function

    ''' <summary>
    ''' Empty on purpose: items come only from AddItem and stay across shows.
    ''' </summary>
    Public Overrides Sub UpdateList(ByVal fB As LansaTix.WorkFrame.FormBase)
        ' ダミークラス
    End Sub

    Public Sub AddItem(ByVal ItemText As String)
        Me.DataBox.Items.Add(ItemText)
    End Sub
End Class
