' Abstract FormLocal subclass that adds no members; derived classes build it through the protected
' constructor.
Imports System.ComponentModel
Imports System.Windows.Forms

Public MustInherit Class DriverCentral : Inherits FormLocal

  Protected Sub New(ByVal baseForm As FormBase, ByVal form As Form, ByVal container As IContainer, ByVal headerControl As Control, ByVal bodyControl As Control, ByVal primaryScrollBar As VScrollBar, ByVal secondaryScrollBar As VScrollBar)
    ' Passes all seven arguments to FormLocal unchanged and in the same order.
    MyBase.New(baseForm, form, container, headerControl, bodyControl, primaryScrollBar, secondaryScrollBar)
  End Sub

  End Class
  
