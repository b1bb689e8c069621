Namespace SyveTec
''' <summary>
''' １つのインスタンスから複数行のデータを操縦する場合の基底クラスです。
''' </summary>
''' <remarks></remarks>
Public MustInherit Class RDBMultiObject
    Inherits RDBObject

    ''' <summary>
    ''' SQLオブジェクトから直接生成するわけではなく、継承クラスから呼び出されるコンストラクタです。
    ''' </summary>
    ''' <param name="ConnProvider">接続を提供するDataAppオブジェクト</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ConnProvider As DataApp)
        MyBase.New(ConnProvider)
    End Sub

    ''' <summary>
    ''' 新規データを挿入します。このクラスの場合は挿入する行数分の SQL が発行されます。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Insert()
        Dim i As Integer, n As Integer
        For i = 0 To GetSize() - 1
            Dim sql As String = GetInsertSQL(i)
            n = connection.ExecuteUpdate(sql)
            If n = 0 Then
                Throw New System.Data.DataException("DBMSにより挿入処理が行われませんでした。")
            End If
        Next

    End Sub

    ''' <summary>
    ''' 指定された行目のInsert SQLを返します。
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Overloads Function GetInsertSQL(ByVal Index As Integer) As String
End Class
End Namespace
