''' <summary>
''' The suite's menu. Each program button starts the program its Tag names through
''' SyveTec.AppLauncher, with this menu's suffix: AppMenuLcl starts UriageLcl.exe for "Uriage", or
''' brings it to the front when it already runs.
''' </summary>
Public Class Fr_AppMenu
    Inherits System.Windows.Forms.Form

    Private fB As LansaTix.WorkFrame.FormBase

    Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        fB = New AppMenuFormBase(Me, components)
    End Sub

    Private Sub Cm_Program_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles Cm_ShoMasterMnt.Click, Cm_TanMasterMnt.Click, Cm_TokMasterMnt.Click, Cm_Uriage.Click
        SyveTec.AppLauncher.Launch(CStr(CType(sender, Control).Tag), fB)
    End Sub

    Private Sub Cm_EndCm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cm_EndCm.Click
        Me.Close()
    End Sub

End Class
