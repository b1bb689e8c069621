' Stand-in for CTaskbarList, the Windows shell's TaskbarList COM class, which
' FormPlatform.ActivateTaskbarTab creates to show the form's taskbar button as active.
' Mono on Linux has neither that COM class nor a Windows taskbar, so this plain class takes
' the interface's calls (the framework makes HrInit, then ActivateTab) and changes nothing; the
' window itself is activated by WinForms as before. Compiled into LansaTix.WorkFrame as source.
Partial Public MustInherit Class FormPlatform

    Private Class CTaskbarList
        Implements ITaskbarList

        Public Sub HrInit() Implements ITaskbarList.HrInit
        End Sub

        Public Sub AddTab(ByVal hwnd As IntPtr) Implements ITaskbarList.AddTab
        End Sub

        Public Sub DeleteTab(ByVal hwnd As IntPtr) Implements ITaskbarList.DeleteTab
        End Sub

        Public Sub ActivateTab(ByVal hwnd As IntPtr) Implements ITaskbarList.ActivateTab
        End Sub
    End Class

End Class
