Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = My.Forms.Fr_Uriage
        End Sub
    End Class
End Namespace
