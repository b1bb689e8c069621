''' <summary>
''' Abstract layer between FormOnePiece and FormPlatform. Its protected constructor passes the
''' frame, target form, container, main and sub controls and both vertical scroll bars straight up
''' to FormPlatform, in the same order.
''' </summary>
Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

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
