' Abstract base at the top of the form chain, resting on DriverLocalOrOp. Subclasses such as
' FormLocalOrOp reach it with seven arguments through its protected constructor.
Imports System.ComponentModel
Imports System.Windows.Forms

Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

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
        ' Only frameBase and targetForm go on to DriverLocalOrOp.
        MyBase.New(frameBase, targetForm)
    End Sub

#End Region

End Class
