Namespace SyveTec
''' <summary>
''' 日付時刻値を保持するラッパクラスです。
''' </summary>
''' <remarks></remarks>
Public Class WrpDate

    ''' <summary>
    ''' 保持している日付時刻値
    ''' </summary>
    ''' <remarks></remarks>
    Public DateV As DateTime

    ''' <summary>
    ''' 日付時刻値を指定してインスタンスを生成します。
    ''' </summary>
    ''' <param name="DateValue">設定する値</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal DateValue As DateTime)
        DateV = DateValue
    End Sub

    ''' <summary>
    ''' 日付時刻を表す文字列を指定してインスタンスを生成します。
    ''' </summary>
    ''' <param name="DateStr">日付時刻文字列</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal DateStr As String)
        DateV = DateTime.Parse(DateStr)
    End Sub

    ''' <summary>
    ''' 書式を指定して文字列化します。
    ''' </summary>
    ''' <param name="FormatStr">書式</param>
    ''' <returns>書式化された文字列</returns>
    ''' <remarks></remarks>
    Public Overloads Function ToString(ByVal FormatStr As String) As String
        Return DateV.ToString(FormatStr)
    End Function

    ''' <summary>
    ''' Visual Basic の Format 関数の書式を指定して文字列化します。
    ''' </summary>
    ''' <param name="FormatStr">書式</param>
    ''' <returns>書式化された文字列</returns>
    ''' <remarks></remarks>
    Public Function ToStringVB(ByVal FormatStr As String) As String
        Return Format(DateV, FormatStr)
    End Function
End Class
End Namespace
