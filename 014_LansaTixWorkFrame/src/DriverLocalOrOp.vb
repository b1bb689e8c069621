' Abstract layer over FormLclCnt that adds no behavior of its own, only a constructor passing both
' forms to the base.
Option Strict Off
Option Explicit On 

Imports Microsoft.VisualBasic
Imports System
Imports System.Net.Sockets

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap

Public MustInherit Class DriverLocalOrOp
    Inherits FormLclCnt
    ''' <summary>
    ''' Only subclasses can call this, since the class is MustInherit.
    ''' </summary>
    Protected Sub New(ByVal baseForm As FormBase, ByVal winForm As System.Windows.Forms.Form)
        MyBase.New(baseForm, winForm)
    End Sub
End Class
