' Abstract form base that hands the window, container, two controls and two scroll bars up to
' DriverCentral, then takes its session identifier from the owner form when one is supplied.
Imports System.ComponentModel

Public MustInherit Class FormCentral
    Inherits DriverCentral
    Protected Sub New(ByVal ownerForm As FormBase,   ByVal window As System.Windows.Window,  ByVal container As IContainer,  ByVal firstControl As System.Windows.Controls.Control, ByVal secondControl As System.Windows.Controls.Control, ByVal firstScrollBar As System.Windows.Controls.Primitives.ScrollBar,   ByVal secondScrollBar As System.Windows.Controls.Primitives.ScrollBar)
        MyBase.New(ownerForm,   window,   container,   firstControl,      secondControl,      firstScrollBar,          secondScrollBar)
        ' A null owner skips the copy, so SessionId stays as the base constructor left it.
        If ownerForm IsNot Nothing Then
            Me.SessionId = ownerForm.SessionId
        End If
    End Sub
End Class
