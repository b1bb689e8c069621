' Abstract form class that adds nothing of its own and hands every constructor argument unchanged
' to FormLocalOrOp.
Imports System.Windows.Forms

Public MustInherit Class FormOnePiece
    Inherits FormLocalOrOp

    ''' <summary>
    ''' Protected, so only subclasses can create one, and they must supply the owner, target form,
    ''' container, header, body and both scroll bars.
    ''' </summary>
    Protected Sub New( _
                            ByVal ownerBase As FormBase _
                            , ByVal targetForm As Form _
                            , ByVal componentContainer As System.ComponentModel.IContainer _
                            , ByVal headerControl As System.Windows.Forms.Control _
                            , ByVal bodyControl As System.Windows.Forms.Control _
                            , ByVal verticalScrollBar1 As System.Windows.Forms.VScrollBar _
                            , ByVal verticalScrollBar2 As System.Windows.Forms.VScrollBar _
                            )

        ' Arguments are forwarded in the order received.
        MyBase.New(ownerBase, targetForm, componentContainer, headerControl, bodyControl, verticalScrollBar1, verticalScrollBar2)



    End Sub


End Class
