Imports System.ComponentModel

Public MustInherit Class FormCentral
    Inherits DriverCentral


    ''' <summary>
    ''' Passes every argument unchanged to the DriverCentral constructor; the class adds no members,
    ''' so all of its behaviour comes from DriverCentral and its subclasses.
    ''' </summary>
    Protected Sub New(ByVal p_formSuper As FormBase, ByVal p_frm As Form, ByVal p_components As IContainer, ByVal p_ctlCaption As Control, ByVal p_ctlErrMsg As Control, ByVal p_vsbRows As VScrollBar, ByVal p_vsbRowsExp As VScrollBar)
        MyBase.New(p_formSuper, p_frm, p_components, p_ctlCaption, p_ctlErrMsg, p_vsbRows, p_vsbRowsExp)
    End Sub

End Class

'End Of File
