' Abstract form with no logic of its own that passes the owner, window, container, two controls
' and two scroll bars to FormOnePiece unchanged.
Imports System.ComponentModel

Public MustInherit Class FormLocal
    Inherits FormOnePiece

    Protected Sub New(ByVal ownerForm As FormBase,   ByVal window As System.Windows.Window,  ByVal container As IContainer,  ByVal firstControl As System.Windows.Controls.Control, ByVal secondControl As System.Windows.Controls.Control,  ByVal firstScrollBar As System.Windows.Controls.Primitives.ScrollBar,   ByVal secondScrollBar As System.Windows.Controls.Primitives.ScrollBar)
        ' Unlike FormCentral, this constructor does not copy the owner's session identifier.
        MyBase.New(    ownerForm    ,   window   ,  container            ,  firstControl        ,       secondControl    ,  firstScrollBar,          secondScrollBar)
    End Sub

End Class
