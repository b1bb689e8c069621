''' <summary>
''' The menu's FormBase. The menu hands no items to the framework: its FormBase lists and starts
''' the suite's programs through SyveTec.AppLauncher and shows their messages through
''' HanbaiMsgLib, which closes the menu (Fr_AppMenu) without asking.
''' </summary>
Friend Class AppMenuFormBase
    Inherits LansaTix.WorkFrame.FormBase

    Friend aeBase As Hanbai.HanbaiMsgLib

    Friend Sub New(ByVal pm_form As Fr_AppMenu, ByVal pm_Container As System.ComponentModel.IContainer)
        MyBase.New(Nothing, pm_form, pm_Container, Nothing, Nothing, Nothing, Nothing)
        Me.MyTitle = pm_form.Text
        Me.aeBase = New Hanbai.HanbaiMsgLib(Me)
        Me.n9("AppMenu")
    End Sub

    Protected Overrides Function k7(ByVal pm_Bytes As Byte()) As Byte()
        Return aeBase.AE_DoUpDownBytes(Me, pm_Bytes)
    End Function

    Protected Overrides Function kg(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgStyle As MsgBoxStyle, ByVal pm_MsgTitle As String, ByVal pm_auxiliary As Object) As MsgBoxResult
        Return aeBase.AE_MsgBox(pm_owner, pm_Message, pm_MsgStyle, pm_MsgTitle, pm_auxiliary)
    End Function

    Protected Overrides Function kc(ByVal pm_MsgCode As String) As Boolean
        Return aeBase.AE_MsgLibrary(Me, pm_MsgCode, String.Empty)
    End Function

    Protected Overrides Sub ke()
        aeBase.AE_Exit(Me)
    End Sub

    Protected Overrides Function ka(ByVal pm_Char As Char, ByVal pm_KeyInOkClass As Short) As Boolean
        Return aeBase.AE_KeyInOkChar(Me, pm_Char, pm_KeyInOkClass)
    End Function

    Protected Overrides Sub k6()
        aeBase.AE_Beep()
    End Sub

    Protected Overrides Sub k3(ByVal pm_DebugMessage As String)
        aeBase.AE_Debug(Me, pm_DebugMessage)
    End Sub

    Protected Overrides Function k2(ByVal pm_LogCode As Integer, ByVal pm_ex As Exception, ByVal pm_LogMsg As String) As Integer
        Return aeBase.AE_Log(Me, pm_LogCode, pm_ex, pm_LogMsg)
    End Function

End Class
