''' <summary>
''' Declares an abstract subclass of FormLocal with no members of its own. Its protected constructor
''' passes the owning form, the WPF window, the component container, two controls and both scroll
''' bars unchanged to the base constructor, so only derived classes can create an instance.
''' </summary>
Public MustInherit Class DriverCentral : Inherits FormLocal

#Region " Accès aux objets"

#Region " Propriétés"

#End Region

#End Region

#Region " Initialisation"

#Region " Initialisation de l'instance"

    Protected Sub New(ByVal form As FormBase, ByVal window As System.Windows.Window, ByVal container As System.ComponentModel.IContainer, ByVal firstControl As System.Windows.Controls.Control, ByVal secondControl As System.Windows.Controls.Control, ByVal horizontalScrollBar As System.Windows.Controls.Primitives.ScrollBar, ByVal verticalScrollBar As System.Windows.Controls.Primitives.ScrollBar)
        MyBase.New(form, window, container, firstControl, secondControl, horizontalScrollBar, verticalScrollBar)
    End Sub

#End Region

#End Region

End Class
