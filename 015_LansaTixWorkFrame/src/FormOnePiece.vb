' Declares an abstract form class that adds no members of its own beyond a protected constructor.
' That constructor passes all seven form, container, control and scroll-bar arguments straight to
' FormLocalOrOp.
Imports System.ComponentModel
Imports System.Windows.Forms

Public MustInherit Class FormOnePiece : Inherits FormLocalOrOp

#Region "WorkFrame 内部関連 (Express)"

#Region "スコープ = Form, 全対応"

#Region "基底コンストラクター (全対応)"

    '-----------------------------------------------------------------------
    '基底コンストラクター (全対応)
    '-----------------------------------------------------------------------
    Protected Sub New(ByVal baseForm As FormBase, ByVal form As Form, _
        ByVal container As IContainer, ByVal control1 As Control, ByVal control2 As Control, _
        ByVal scrollBar1 As VScrollBar, ByVal scrollBar2 As VScrollBar)

        ' Every argument is forwarded unchanged and in the same order.
        MyBase.New(baseForm, form, container, control1, control2, scrollBar1, scrollBar2)

    End Sub

#End Region

#End Region

#End Region

End Class
