Option Strict On
Option Explicit On

Imports System.Text
Namespace SyveTec
Public NotInheritable Class AboutDialog
    Dim ServerURL As String
    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ダイアログのタイトルを設定する
        Dim ApplicationTitle As String
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("{0} のバージョン情報", ApplicationTitle)
        ' すべてのテキスト形式情報をアセンブリの [情報] から取得
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("バージョン {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub AboutDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim TextBuf As New StringBuilder
        WriteLineToBuf(TextBuf, "ワンピース版として動作しており、サーバには接続していません。")
        InfoLabel.Text = TextBuf.ToString
    End Sub
    ''' <summary>
    ''' Each call appends the text plus Environment.NewLine, so InfoLabel's text ends with a line
    ''' break.
    ''' </summary>
    Private Sub WriteLineToBuf(ByVal Buf As StringBuilder, ByVal AppendText As String)
        Buf.Append(AppendText)
        Buf.Append(Environment.NewLine)
    End Sub

    Friend Sub SetServerURL(ByVal sUrl As String)
        ServerURL = sUrl
    End Sub
End Class
End Namespace
