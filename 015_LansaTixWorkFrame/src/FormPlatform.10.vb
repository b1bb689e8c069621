' Writes a saved Enabled value back onto a form control, menu item or tool strip item, and
' declares the shell taskbar-list COM interface.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    Partial Friend Class ControlEnabled

        Friend Sub Apply()
            ' Targets of any other type are left untouched, so Apply does nothing for them.
            If TypeOf Target Is Windows.Forms.Control Then
                CType(Target, Windows.Forms.Control).Enabled = PreviousEnabled
            ElseIf TypeOf Target Is Windows.Forms.MenuItem Then
                CType(Target, Windows.Forms.MenuItem).Enabled = PreviousEnabled
            ElseIf TypeOf Target Is Windows.Forms.ToolStripItem Then
                CType(Target, Windows.Forms.ToolStripItem).Enabled = PreviousEnabled
            End If
        End Sub
    End Class

    <ComVisible(True)>
    <Guid("56FDF342-FD6D-11D0-958A-006097C9A090")>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Private Interface ITaskbarList
        ''' <summary>
        ''' Members map to vtable slots in declaration order, so reordering them would call the
        ''' wrong native methods.
        ''' </summary>
        Sub HrInit()
        Sub AddTab(<[In]> hwnd As IntPtr)
        Sub DeleteTab(<[In]> hwnd As IntPtr)
        Sub ActivateTab(<[In]> hwnd As IntPtr)
    End Interface

End Class
