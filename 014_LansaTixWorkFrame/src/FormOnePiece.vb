''' <summary>
''' Abstract link that FormLocal inherits from. Because it is MustInherit with a protected
''' constructor, it can only be created through a subclass, and it relays all seven arguments to
''' FormLocalOrOp in unchanged order.
''' </summary>
Public MustInherit Class FormOnePiece
    Inherits FormLocalOrOp

#Region "Construction / Destruction"

    Protected Sub New( _
        ByVal frameBase As FormBase _
        , ByVal targetForm As System.Windows.Forms.Form _
        , ByVal container As System.ComponentModel.IContainer _
        , ByVal mainControl As System.Windows.Forms.Control _
        , ByVal subControl As System.Windows.Forms.Control _
        , ByVal mainScrollBar As System.Windows.Forms.VScrollBar _
        , ByVal subScrollBar As System.Windows.Forms.VScrollBar _
        )
        MyBase.New(frameBase, targetForm, container, mainControl, subControl, mainScrollBar, subScrollBar)
    End Sub

#End Region

End Class
