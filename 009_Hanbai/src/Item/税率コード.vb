' Handles the tax-rate code field. Check accepts a code the tax-rate master can supply, Response
' shows the message for TAX_CODE_NOT_FOUND, and Slist opens a cached candidate window for the
' control and returns the chosen code. Derived reads a product's tax code from the product master.
' Both masters come from the form's Common object, which must implement the nested Common
' interface.
Namespace Item
    Public Class 税率コード
        Inherits SyveTec.InteractiveItem

        Public Const TAX_CODE_NOT_FOUND As Integer = 1040

        ''' <summary>
        ''' Created on the first Slist call; each later call refreshes it with UpdateList before
        ''' showing it.
        ''' </summary>
        Private SlistWindow As 税率コードSlist

        Public Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, _
                                  ByVal Cd_Error As Integer) As Boolean

            Select Case Cd_Error
                Case TAX_CODE_NOT_FOUND
                    MyBase.DisplayMessage(FB, "消費税コードが見つかりませんでした。")
            End Select
            Return True
        End Function

        Public Function Slist(ByVal FB As LansaTix.WorkFrame.FormBase, _
              ByVal CT_税率コード As System.Windows.Forms.Control) As LansaTix.WorkFrame.WrpInteger
            If SlistWindow Is Nothing Then
                SlistWindow = New 税率コードSlist(FB)
            Else
                SlistWindow.UpdateList(FB)
            End If
            SlistWindow.SetTargetControl(CT_税率コード)
            SlistWindow.ShowDialog()
            Return SlistWindow.GetSelectedValue
        End Function

        Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
            Me.HelpSentence = New String() {"消費税コードを入力して下さい。", _
                        "消費税の扱いを決定するコードを入力します。", _
                        "", "    * 1 : 外税　5 %", _
                            "    * 2 : 外税　3 %", _
                            "    * 3 : 内税", _
                            "    * 4 : 非課税 "}

            Return True
        End Function

        Public Function Check(ByVal fb As LansaTix.WorkFrame.FormBase, _
                              ByVal 税率コード As LansaTix.WorkFrame.WrpInteger) As Integer
            Dim commonS As Common = CType(fb.getCommon, Common)

            ' If the master already holds a record read from the database with the same code, the
            ' code is accepted without another fetch. In that case 税率コード is dereferenced, so it
            ' must not be Nothing.
            If commonS.税率マスタ.IsReadFromDB _
                    AndAlso commonS.税率マスタ.Data.Get税率コード.IntegerV = 税率コード.IntegerV Then
                Return 0
            End If
            ' Otherwise the code is looked up: 0 means it was found, and 1040 means the master has
            ' no such code.
            If commonS.税率マスタ.FetchQuick(税率コード) = True Then
                Return 0
            Else
                Return TAX_CODE_NOT_FOUND
            End If

        End Function

        Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, _
                                ByVal 商品コード As String) As LansaTix.WorkFrame.WrpInteger
            Dim commonS As Common = CType(FB.getCommon, Common)
            Dim 商品 As 商品マスタ = commonS.商品マスタ
            ' An unknown product code yields Nothing instead of a tax code.
            If 商品.FetchQuick(商品コード) = False Then
                Return Nothing
            Else
                Return 商品.Data.Get税率コード
            End If
        End Function

        Public Interface Common
            ReadOnly Property 商品マスタ() As 商品マスタ
            ReadOnly Property 税率マスタ() As 税率マスタ
        End Interface
    End Class
End Namespace
