Namespace SyveTec
''' <summary>
''' 主キーを表わすクラスです。主キーはString型、Integer型があり、複合キーの場合は複数のString型、Integer型で構成されます。
''' </summary>
''' <remarks></remarks>
Public Class IndexInfo

    ''' <summary>
    ''' 主キーを構成する型の一覧を保持する配列
    ''' </summary>
    ''' <remarks></remarks>
    Private Items As Object()

    ''' <summary>
    ''' 主キーを構成する要素の数
    ''' </summary>
    ''' <remarks></remarks>
    Private CountValue As Integer

    ''' <summary>
    ''' コンストラクタです。主キーを構成する個数と同じ個数を指定して下さい。
    ''' </summary>
    ''' <param name="Cnt">主キー構成個数</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Cnt As Integer)
        CountValue = Cnt
        ReDim Items(CountValue)
    End Sub

    ''' <summary>
    ''' インスタンスを生成せずにString型の要素を1つ持つインスタンスを生成するためのメソッドです。
    ''' </summary>
    ''' <param name="StringKeyValue">設定する値</param>
    ''' <returns>生成されたインスタンス</returns>
    ''' <remarks></remarks>
    Public Shared Function NewInstance(ByVal StringKeyValue As String) As IndexInfo
        Dim rtn As IndexInfo = New IndexInfo(1)
        rtn.SetItem(0, StringKeyValue)
        Return rtn
    End Function

    ''' <summary>
    ''' インスタンスを生成せずにInteger型の要素を1つ持つインスタンスを生成するためのメソッドです。
    ''' </summary>
    ''' <param name="IntegerKeyValue">設定する値</param>
    ''' <returns>生成されたインスタンス</returns>
    ''' <remarks></remarks>
    Public Shared Function NewInstance(ByVal IntegerKeyValue As Integer) As IndexInfo
        Dim rtn As IndexInfo = New IndexInfo(1)
        rtn.SetItem(0, IntegerKeyValue)
        Return rtn
    End Function

    ''' <summary>
    ''' 主キー要素が空になっている場合にTrueを返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsClear() As Boolean
        Dim i As Integer
        For i = 0 To CountValue - 1
            If Not (Items(i) Is Nothing) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 主キーをクリアします。キーを構成するすべての要素が初期値(NULL)が入ります。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        Dim i As Integer
        For i = 0 To CountValue - 1
            Items(i) = Nothing
        Next
    End Sub

    ''' <summary>
    ''' キーに値を設定します。指定するパラメータは配列または単一の要素であり、配列数は一致していないとなりません。
    ''' 配列で指定されたオブジェクトの配列参照順にキー項目に設定されます。単一の要素が指定された場合は先頭のキーに
    ''' 値が設定されます。
    ''' </summary>
    ''' <param name="Value">設置するキー値(スカラ型または配列)</param>
    ''' <remarks></remarks>
    Public Sub SetValue(ByVal Value As Object)
        If Value.GetType.IsArray() Then
            Dim i As Integer
            Dim VAry As Object() = CType(Value, Object())
            For i = 0 To CountValue - 1
                Items(i) = VAry(i)
            Next
        Else
            Items(0) = Value
        End If
    End Sub

    ''' <summary>
    ''' キーを文字列化します。
    ''' </summary>
    ''' <returns>主キーの文字列表現</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder()
        Dim i As Integer
        sb.Append("[")
        For i = 0 To CountValue - 1
            If i <> 0 Then
                sb.Append(":")
            End If
            sb.Append(Items(i))
        Next
        sb.Append("]")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' インデックスの要素数をかえします。
    ''' </summary>
    ''' <returns>インデックスの要素数</returns>
    ''' <remarks></remarks>
    Public Function Count() As Integer
        Return CountValue
    End Function

    ''' <summary>
    ''' インデックスの要素を取得します。
    ''' </summary>
    ''' <param name="Index">要素番号(0 ～ Count() - 1)</param>
    ''' <returns>要素のオブジェクトインスタンス</returns>
    ''' <remarks></remarks>
    Public Function GetItem(ByVal Index As Integer) As Object
        Return Items(Index)
    End Function

    ''' <summary>
    ''' インデックスの要素を設定します。
    ''' </summary>
    ''' <param name="Index">設定する要素の番号</param>
    ''' <param name="Value">設定する値</param>
    ''' <remarks></remarks>
    Public Sub SetItem(ByVal Index As Integer, ByVal Value As Object)
        Me.Items(Index) = Value
    End Sub
End Class
End Namespace
