Imports System.Data.OleDb
Imports System.Text
Imports LansaTix.WorkFrame


Namespace SyveTec.Data

    ''' <summary>
    ''' RDBのテーブルを使って1レコードのデータを操作するクラス
    ''' </summary>
    Public MustInherit Class RDBTable

        ''' <summary>
        ''' これは表の上では単純な配列ではなく、
        ''' MaxRows=n のときにはm列n行の2次元行列になる。
        ''' ■3つの値をやり取りしている。
        ''' ・チェックしていること
        ''' ・SELECT時の検索条件に仕様
        ''' ・テーブルから取得した値(前処理から読んでいいか)
        ''' </summary>
        Protected ColumnData As Object()

        ''' <summary>
        ''' これは表の上では単純な配列ではなく、
        ''' TableObject.MaxRows=n のときにはm列n行の2次元行列になる。
        ''' テーブルから読み込み時の値を保存する。
        ''' </summary>
        Protected ColumnSave As Object()

        ''' <summary>
        ''' WHERE句に使用する値を一次的に格納する配列。
        ''' UpdateやInsertには影響しない。
        ''' </summary>
        Protected ColumnCondition As Object()

        ''' <summary>
        ''' 各列のフォーマットを格納する配列。
        ''' 日付をフォーマットする場合は、
        ''' これに、.NETフレームワークのフォーマットとして認識できる文字列をセットする。
        ''' 通常は nullが入る。
        ''' </summary>
        Protected ColumnFormat As String()

        ''' <summary>
        ''' カラムIDの配列を格納する
        ''' </summary>
        Protected ColumnIdArray As ColumnId()

        ''' <summary>
        ''' Fetchなどのあと追加したい条件を文字列で格納する
        ''' </summary>
        Private ExtraCondition As String

        ''' <summary>
        ''' 与えられた選択キーで抽出したときの、
        ''' 最大行数を記録する
        ''' 0 の場合には、無制限。
        ''' </summary>
        Protected MaxRows As Integer

        ''' <summary>
        ''' 選択キーとみなすデータ列のインデクス一覧
        ''' 通常は、プライマリーキーとなる（MaxRows=1のとき）。
        ''' しかし、MaxRows=0 の場合(プライマリーキーがない場合)は、
        ''' 全項目が該当する。
        ''' </summary>
        Protected SelectionKeyIndexes As Integer()

        ''' <summary>
        ''' シーケンスキーを列のインデクスの配列
        ''' </summary>
        Protected SequenceKeyIndexes As Integer()

        ''' <summary>
        ''' プライマリーキーとみなすデータ列の行のインデックス一覧
        ''' </summary>
        Protected PrimaryKeyIndexes As Integer()

        ''' <summary>
        ''' 基本抽出SQL
        ''' </summary>
        Protected SelectSQLBase As String

        ''' <summary>
        ''' SQLで操作する対象のテーブルの名前
        ''' </summary>
        Protected TableName As String

        ''' <summary>
        ''' 選択キーに対応するカラム識別のリストのカンマ付き文字列
        ''' </summary>
        Protected SelectionKeyNameList As String

        ''' <summary>
        ''' 逆順(DESC)指定を含む、選択キーに対応するカラム識別のリストのカンマ付き文字列
        ''' </summary>
        Protected SelectionKeyNameListWithDesc As String

        ''' <summary>
        ''' 全カラム識別のリストのカンマ付き文字列
        ''' </summary>
        Protected ColumnNameList As String

        ''' <summary>
        ''' データベースから読み込んだ行数
        ''' </summary>
        Protected SavedRowCount As Integer

        ''' <summary>
        ''' データベースから、オブジェクトのデータを読み込んだか否か
        ''' </summary>
        Protected readFromDB As Boolean

        ''' <summary>
        ''' オブジェクトに登録されている行数
        ''' </summary>
        Protected RowCount As Integer

        ''' <summary>
        ''' DBへの接続断面
        ''' </summary>
        Protected MyConnection As RDBConnection

        ''' <summary>
        ''' すでに処理済みのトランザクション
        ''' </summary>
        Protected Transaction As OleDbTransaction = Nothing

        ''' <summary>
        ''' Fetch で読み込んだ近似データを格納する配列
        ''' </summary>
        Protected ApproxDataArray As RDBTable()

        ''' <summary>
        ''' ApproxDataArray 内のカレントデータのインデクス
        ''' </summary>
        Protected ApproxIndex As Integer

        ''' <summary>
        ''' オブジェクト生成時の初期化をしなければならないときに必ず通る処理。
        ''' 初期化時に必ず実行しなければならない処理があり、
        ''' コンストラクタでオーバーライドした initialize を実行する必要があるときに利用する。
        ''' </summary>
        Protected MustOverride Sub Initialize()

        ''' <summary>
        ''' コピー作成時に呼び出すコンストラクタの引数の型
        ''' </summary>
        Private Shared ConstructorParamTypes As Type() = {GetType(RDBConnection)}


#Region "データへのアクセス"

        ''' <summary>
        ''' 文字列型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <returns>文字列</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdString) As String
            ' Returns whatever object sits in the column's slot of ColumnData. That is the value
            ' SetValue or SetDBData last stored there, or Nothing after Clear. The Object is
            ' narrowed to the declared return type on the way out.
            Return ColumnData(Id.GetDataIndex())
        End Function

        ''' <summary>
        ''' 複数行をとりうる文字列型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <returns>文字列</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdStringRep, ByVal RowNumber As Integer) As String
            ' Unlike the Rep SetValue overloads, this reader applies no MaxRows check of its own.
            ' RowNumber is passed straight to GetDataIndex, which maps the column and row to a
            ' slot in the flat ColumnData array.
            Return ColumnData(Id.GetDataIndex(RowNumber))
        End Function

        ''' <summary>
        ''' 整数型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <returns>整数型</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdInteger) As WrpInteger
            ' The slot holds the WrpInteger that Rs.GetInteger produced during SetDBData, or the
            ' one given to SetValue. It is Nothing before any load or after Clear.
            Return ColumnData(Id.GetDataIndex())
        End Function

        ''' <summary>
        ''' 複数行をとりうる整数型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <returns>整数型</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdIntegerRep, ByVal RowNumber As Integer) As WrpInteger
            ' The row is mapped through GetDataIndex(RowNumber), so the same column id yields a
            ' different slot for each row the object holds.
            Return ColumnData(Id.GetDataIndex(RowNumber))
        End Function

        ''' <summary>
        ''' 少数型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <returns>少数</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdDecimal) As WrpDecimal
            ' Returns the stored WrpDecimal. A value written by SetValue is returned as is; it is
            ' not re-read from the database.
            Return ColumnData(Id.GetDataIndex())
        End Function

        ''' <summary>
        ''' 複数行をとりうる少数型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <returns>少数</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdDecimalRep, ByVal RowNumber As Integer) As WrpDecimal
            ' Reads row RowNumber of a repeating decimal column. SetDBData fills rows 0 up to
            ' RowCount-1, and slots beyond that stay Nothing after Clear.
            Return ColumnData(Id.GetDataIndex(RowNumber))
        End Function

        ''' <summary>
        ''' 真偽型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <returns>真偽型</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdBoolean) As WrpBoolean
            ' Boolean values are kept as WrpBoolean. When they are written into SQL, EscapeObject
            ' emits the wrapper's own ToString text.
            Return ColumnData(Id.GetDataIndex())
        End Function

        ''' <summary>
        ''' 複数行をとりうる真偽型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <returns>真偽型</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdBooleanRep, ByVal RowNumber As Integer) As WrpBoolean
            ' The row is not range-checked here. Only the Rep SetValue overloads compare RowNumber
            ' with MaxRows.
            Return ColumnData(Id.GetDataIndex(RowNumber))
        End Function

        ''' <summary>
        ''' 日付型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <returns>日付</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdDate) As String
            ' Date columns are held as text, not as Date. SetDBData stores the string that
            ' Rs.GetDate produced with the column's ColumnFormat, and GetDateValueText turns such
            ' text back into SQL.
            Return ColumnData(Id.GetDataIndex())
        End Function

        ''' <summary>
        ''' 複数行をとりうる日付型カラムの値を読み込む
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <returns>日付</returns>
        Public Overloads Overridable Function GetValue(ByVal Id As ColumnIdDateRep, ByVal RowNumber As Integer) As String
            ' Returns the stored date text for the given row. It has the same shape as what
            ' SetDBData read, or whatever a caller stored with SetValue.
            Return ColumnData(Id.GetDataIndex(RowNumber))
        End Function

        ''' <summary>
        ''' 文字列型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Value">文字列</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdString, ByVal Value As String)
            ' Writes only ColumnData and leaves ColumnSave holding the value read from the
            ' database. GetUpdateSQL later treats the column as changed when the escaped forms of
            ' the two differ.
            ColumnData(Id.GetDataIndex()) = Value
        End Sub

        ''' <summary>
        ''' 複数行をとりうる文字列型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <param name="Value">文字列</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdStringRep, ByVal RowNumber As Integer, ByVal Value As String)
            ' Valid rows run from 0 to MaxRows-1. With MaxRows=3, rows 0, 1 and 2 are accepted and
            ' row 3 throws. With MaxRows=0 every row number, including 0, is rejected, so Rep
            ' columns can be written only when MaxRows is positive.
            If RowNumber < 0 OrElse RowNumber >= MaxRows Then
                Throw New IndexOutOfRangeException("RowNumberの値が範囲外です。(" & RowNumber.ToString & ")")
            End If
            ' RowCount is not changed by writing a row. The number of rows Insert and Update walk
            ' comes from a fetch or from SetRowCount.
            ColumnData(Id.GetDataIndex(RowNumber)) = Value
        End Sub

        ''' <summary>
        ''' 整数型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Value">整数型</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdInteger, ByVal Value As WrpInteger)
            ' Stores the wrapper in the first-row slot. Storing Nothing later makes EscapeObject
            ' emit NULL for this column.
            ColumnData(Id.GetDataIndex()) = Value
        End Sub

        ''' <summary>
        ''' 複数行をとりうる整数型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <param name="Value">整数型</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdIntegerRep, ByVal RowNumber As Integer, ByVal Value As WrpInteger)
            ' Applies the same 0 to MaxRows-1 bound as the string overload before touching
            ' ColumnData.
            If RowNumber < 0 OrElse RowNumber >= MaxRows Then
                Throw New IndexOutOfRangeException("RowNumberの値が範囲外です。(" & RowNumber.ToString & ")")
            End If
            ColumnData(Id.GetDataIndex(RowNumber)) = Value
        End Sub

        ''' <summary>
        ''' 少数型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Value">少数</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdDecimal, ByVal Value As WrpDecimal)
            ' Stores the decimal wrapper. GetUpdateSQL compares its escaped text with the saved
            ' value's escaped text to decide whether the column goes into SET.
            ColumnData(Id.GetDataIndex()) = Value
        End Sub

        ''' <summary>
        ''' 複数行をとりうる少数型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <param name="Value">少数</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdDecimalRep, ByVal RowNumber As Integer, ByVal Value As WrpDecimal)
            ' Applies the same row bound. An out-of-range row throws before any slot is written.
            If RowNumber < 0 OrElse RowNumber >= MaxRows Then
                Throw New IndexOutOfRangeException("RowNumberの値が範囲外です。(" & RowNumber.ToString & ")")
            End If
            ColumnData(Id.GetDataIndex(RowNumber)) = Value
        End Sub

        ''' <summary>
        ''' 真偽型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Value">真偽</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdBoolean, ByVal Value As WrpBoolean)
            ' Stores the boolean wrapper in the first-row slot of the column.
            ColumnData(Id.GetDataIndex()) = Value
        End Sub

        ''' <summary>
        ''' 複数行をとりうる真偽型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <param name="Value">真偽</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdBooleanRep, ByVal RowNumber As Integer, ByVal Value As WrpBoolean)
            ' Applies the same row bound as the other Rep setters.
            If RowNumber < 0 OrElse RowNumber >= MaxRows Then
                Throw New IndexOutOfRangeException("RowNumberの値が範囲外です。(" & RowNumber.ToString & ")")
            End If
            ColumnData(Id.GetDataIndex(RowNumber)) = Value
        End Sub

        ''' <summary>
        ''' 日付型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Value">日付</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdDate, ByVal Value As String)
            ' The date is stored as text. On the path where GetDateValueText parses dates, the
            ' text must match the column's ColumnFormat or building SQL throws.
            ColumnData(Id.GetDataIndex()) = Value
        End Sub

        ''' <summary>
        ''' 複数行をとりうる日付型カラムの値をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="RowNumber">行番号</param>
        ''' <param name="Value">日付</param>
        Public Overloads Overridable Sub SetValue(ByVal Id As ColumnIdDateRep, ByVal RowNumber As Integer, ByVal Value As String)
            ' Applies the same row bound. The stored text is parsed only later, when SQL is built.
            If RowNumber < 0 OrElse RowNumber >= MaxRows Then
                Throw New IndexOutOfRangeException("RowNumberの値が範囲外です。(" & RowNumber.ToString & ")")
            End If
            ColumnData(Id.GetDataIndex(RowNumber)) = Value
        End Sub

#End Region

#Region "Fetch条件"
        ''' <summary>
        ''' 文字列型カラムにFETCH条件をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Condition">文字列</param>
        Public Overloads Overridable Sub SetCondition(ByVal Id As ColumnIdString, ByVal Condition As String)
            ' Conditions are indexed by ColumnIndex, not GetDataIndex, so each column has one
            ' condition slot whatever MaxRows is. GetWhereFromCondition and GetDefaultSQL read
            ' ColumnCondition(i) together with ColumnIdArray(i), which relies on ColumnIndex
            ' matching the column's position in ColumnIdArray.
            ColumnCondition(Id.ColumnIndex) = Condition
        End Sub

        ''' <summary>
        ''' 整数型カラムにFETCH条件をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Condition">整数</param>
        Public Overloads Overridable Sub SetCondition(ByVal Id As ColumnIdInteger, ByVal Condition As WrpInteger)
            ' A Nothing condition means the column is not filtered. There is no way to ask for IS
            ' NULL on an integer column through this setter, because Nothing is skipped.
            ColumnCondition(Id.ColumnIndex) = Condition
        End Sub

        ''' <summary>
        ''' 少数型カラムにFETCH条件をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Condition">小数</param>
        Public Overloads Overridable Sub SetCondition(ByVal Id As ColumnIdDecimal, ByVal Condition As WrpDecimal)
            ' Stores the decimal condition. EscapeObject writes it unquoted when the WHERE text is
            ' built.
            ColumnCondition(Id.ColumnIndex) = Condition
        End Sub

        ''' <summary>
        ''' 真偽型カラムにFETCH条件をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Condition">真偽</param>
        Public Overloads Overridable Sub SetCondition(ByVal Id As ColumnIdBoolean, ByVal Condition As WrpBoolean)
            ' Stores the boolean condition. It is written into SQL through WrpBoolean's own
            ' ToString.
            ColumnCondition(Id.ColumnIndex) = Condition
        End Sub

        ''' <summary>
        ''' 日付型カラムにFETCH条件をセットする
        ''' </summary>
        ''' <param name="Id">カラム識別</param>
        ''' <param name="Condition">日付</param>
        Public Overloads Overridable Sub SetCondition(ByVal Id As ColumnIdDate, ByVal Condition As String)
            ' A date condition passes through GetDateValueText when it becomes SQL, so it follows
            ' the same format rules as date values.
            ColumnCondition(Id.ColumnIndex) = Condition
        End Sub

        ''' <summary>
        ''' 独自で決めたFETCH条件を追加する
        ''' </summary>
        ''' <param name="ConditionToAdd">条件の文字列</param>
        Public Overloads Overridable Sub AddCondition(ByVal ConditionToAdd As String)
            ' Joins successive conditions with AND. For example, AddCondition("A>1") then
            ' AddCondition("B<5") gives "A>1 AND B<5". The text goes into SQL verbatim and is read
            ' only by GetDefaultSQL, that is by Fetch() and FetchApprox(), not by Fetch(Key) or
            ' GetDeleteSQL.
            If (ExtraCondition Is Nothing OrElse ExtraCondition.Length = 0) Then
                ExtraCondition = ConditionToAdd
            Else
                ExtraCondition = ExtraCondition & " AND " & ConditionToAdd
            End If
        End Sub

        ''' <summary>
        ''' FETCH条件をクリアする
        ''' </summary>
        Public Overloads Overridable Sub ClearCondition()
            ' Runs after every Fetch(SQL) and FetchApprox, and inside Clear. Conditions are
            ' therefore one-shot: set them, fetch, and they are gone.
            For I As Integer = 0 To ColumnCondition.Length - 1
                ColumnCondition(I) = Nothing
            Next
            ' Leaves an empty string rather than Nothing. AddCondition and GetDefaultSQL treat
            ' both as "no extra condition".
            ExtraCondition = String.Empty
        End Sub
#End Region

        ''' <summary>
        ''' オブジェクトを使ったレコードの読み込み・書き込みに利用する定数を決定するメソッド。
        ''' カラムの識別を使った処理を行う場合、コンストラクタから呼び出す必要がある。
        ''' このメソッドは、ColumnIdArray で今までに与えた値を変更した場合、
        ''' 必要な定数を再計算する。
        ''' </summary>
        Protected Sub PrepareConstants()
            ' Derives the SQL fragments from ColumnIdArray, SelectionKeyIndexes and TableName, so
            ' those must be filled before this runs. For columns A, B, C with selection key
            ' indexes {0, 2}, it gives ColumnNameList "A,B,C", SelectionKeyNameList "A,C" and
            ' SelectionKeyNameListWithDesc "A DESC,C DESC". Each name is quoted when the
            ' connection requires it.
            Dim SQLBuf As StringBuilder = New StringBuilder
            Dim SelBuf As StringBuilder

            '' カラム名リストの作成
            For Index As Integer = 0 To ColumnIdArray.Length - 1
                If (Index <> 0) Then
                    SQLBuf.Append(",")
                End If
                ' Every column appears, in ColumnIdArray order. SetDBData depends on this, because
                ' it reads result field i into column i.
                SQLBuf.Append(QuotationIdentifier(ColumnIdArray(Index).ColumnName))
            Next
            ColumnNameList = SQLBuf.ToString

            '' 選択キー情報の作成
            SQLBuf = New StringBuilder
            SelBuf = New StringBuilder

            ' Both buffers get the same separator, so the ascending and descending lists name the
            ' key columns in the same order.
            For Index As Integer = 0 To SelectionKeyIndexes.Length - 1
                If (Index <> 0) Then
                    SQLBuf.Append(",")
                    SelBuf.Append(",")
                End If
                SQLBuf.Append(QuotationIdentifier(ColumnIdArray(SelectionKeyIndexes(Index)).ColumnName))
                SelBuf.Append(QuotationIdentifier(ColumnIdArray(SelectionKeyIndexes(Index)).ColumnName))
                ' DESC is added after every key column, not only the first. FetchLast and
                ' FetchPrev therefore reverse the ordering on all of them.
                SelBuf.Append(" DESC")
            Next
            SelectionKeyNameList = SQLBuf.ToString
            SelectionKeyNameListWithDesc = SelBuf.ToString

            '' SELECT文の雛型作成
            SelectSQLBase = "SELECT " & ColumnNameList & " FROM " & QuotationIdentifier(TableName)
        End Sub


        ''' <summary>
        ''' 与えられたSQLを使って読み込みを行い、得られた内容をオブジェクトに設定する。
        ''' </summary>
        ''' <param name="SQL">読み込みに利用するSQL</param>
        ''' <returns> 0行を超えるデータを検出したとき true</returns>
        ''' <remarks>
        ''' readFromDB の値が0行を超える場合は、
        ''' セットしたデータとキーセットを同期させる
        ''' </remarks>
        Public Overridable Function Fetch(ByVal SQL As String) As Boolean
            Dim ResultSet As RDBRowSet

            ' The rowset is read by SetDBData below and closed once the load finishes.
            ResultSet = MyConnection.ExecuteQuery(SQL)
            ' SetDBData clears the object first. An empty result therefore leaves the object empty
            ' with readFromDB False, and GetDeleteSQL then takes key values from ColumnData
            ' instead of ColumnSave.
            Me.readFromDB = SetDBData(ResultSet)

            ' Drops the conditions so the next default fetch starts unfiltered unless new
            ' conditions are set.
            ClearCondition()

            ResultSet.Close()

            Return Me.readFromDB
        End Function

        ''' <summary>
        ''' SelectionKeyに対応する情報が与えられたときに、
        ''' データベース内のオブジェクト情報を更新する
        ''' </summary>
        ''' <param name="Key"> 選択キー情報 </param>
        ''' <returns>選択キーにあった値が取得できたときtrue, それ以外false</returns>
        ''' <remarks>
        ''' readFromDB の値が0行を超える場合は、
        ''' セットしたデータとキーセットを同期させる
        ''' </remarks>
        Public Overridable Function Fetch(ByVal Key As Object()) As Boolean

            ' The key must have exactly one value per selection key column, in SelectionKeyIndexes
            ' order. With indexes {0, 2}, the caller passes two values, for column 0 and column 2.
            If (Key.Length <> SelectionKeyIndexes.Length) Then
                Dim What As String = String.Format("与えられた選択キー情報の項目数({0})が正しくありません。正しくは{1}です。", Key.Length.ToString, SelectionKeyIndexes.Length.ToString)
                Throw New DataException(What)
            End If

            Dim Buf As StringBuilder = New StringBuilder
            Dim Condition As String
            Dim IsFirst As Boolean

            ' Builds the same SELECT list and table as SelectSQLBase, then appends one predicate
            ' per key value.
            Buf.Append("SELECT ")
            Buf.Append(ColumnNameList)
            Buf.Append(" FROM ")
            Buf.Append(QuotationIdentifier(TableName))

            IsFirst = True

            For Index As Integer = 0 To Key.Length - 1
                If (IsFirst) Then
                    Buf.Append(" WHERE ")
                    IsFirst = False
                Else
                    Buf.Append(" AND ")
                End If
                Dim Id As ColumnId = ColumnIdArray(SelectionKeyIndexes(Index))
                Buf.Append(QuotationIdentifier(Id.ColumnName))
                ' Nothing or an empty string becomes IS NULL, because "= NULL" matches nothing in
                ' SQL. A string key of "" therefore finds NULL rows, not rows holding an empty
                ' string.
                If HasNoData(Key(Index)) Then
                    Buf.Append(" Is Null")
                Else
                    Buf.Append("=")
                    ' Key(Index) is typed Object, so the object overload is used. Strings are
                    ' quoted, wrappers are written as numbers, and date columns go through
                    ' GetDateValueText.
                    Buf.Append(GetEscapedValue(Id, Key(Index)))
                End If
            Next

            ' Adds the per-column conditions from SetCondition with AND. ExtraCondition is not
            ' included on this path.
            Condition = GetWhereFromCondition()

            If Condition.Length > 0 Then
                Buf.Append(" AND ")
                Buf.Append(Condition)
            End If

            ' Delegates to Fetch(SQL), which replaces the object's data and clears the conditions.
            Return Fetch(Buf.ToString)
        End Function

        ''' <summary>
        ''' プライマリキーによるの絞込を省略して Fetch する
        ''' データ未設定時は、プライマリーキーにより Fetch する
        ''' </summary>
        ''' <returns>データが検出されたとき true </returns>
        Public Overridable Function FetchQuick() As Boolean
            ' When data is already loaded, compares each key column's first-row value with the
            ' condition set for that column. If all match, it returns True without a query.
            ' Example: selection key {0} holding "A01" with condition "A01" returns True at once,
            ' while condition "A02" or a Nothing data slot falls through to Fetch().
            If (readFromDB) Then
                Dim ExampleIndex As Integer
                Dim IndexForSelKey As Integer
                Dim ColumnIndex As Integer
                Dim Ans As Boolean

                Ans = False

                ' With no selection key columns, the primary key columns are compared instead.
                If SelectionKeyIndexes.Length = 0 Then
                    For IndexForSelKey = 0 To PrimaryKeyIndexes.Length - 1
                        ExampleIndex = PrimaryKeyIndexes(IndexForSelKey)
                        ColumnIndex = ColumnIdArray(ExampleIndex).GetDataIndex
                        ' A Nothing data value always counts as a mismatch, even when the
                        ' condition is also Nothing. The comparison uses the stored value's own
                        ' Equals, so for wrapper types the result follows how those types define
                        ' equality.
                        If ColumnData(ColumnIndex) Is Nothing OrElse Not ColumnData(ColumnIndex).Equals(ColumnCondition(ExampleIndex)) Then
                            Ans = True
                            Exit For
                        End If
                    Next
                Else
                    For IndexForSelKey = 0 To SelectionKeyIndexes.Length - 1
                        ExampleIndex = SelectionKeyIndexes(IndexForSelKey)
                        ColumnIndex = ColumnIdArray(ExampleIndex).GetDataIndex
                        If ColumnData(ColumnIndex) Is Nothing OrElse Not ColumnData(ColumnIndex).Equals(ColumnCondition(ExampleIndex)) Then
                            Ans = True
                            Exit For
                        End If
                    Next
                End If

                ' Ans stays False when every compared column matched. It also stays False when
                ' both key lists are empty, because the loops do not run; that case also returns
                ' True without querying.
                If Not Ans Then
                    Return True
                End If
            End If
            ' Reached when nothing is loaded or a key differs. Fetch() builds its SQL from
            ' ColumnCondition and ExtraCondition through GetDefaultSQL.
            Return Fetch()
        End Function

        ''' <summary>
        ''' 直前の選択キー情報よりも前の情報をとってくる
        ''' </summary>
        ''' <returns>データが検出されたとき true </returns>
        Public Overridable Function FetchPrev() As Boolean
            Dim Buf As StringBuilder
            Dim SQL As String
            Dim Id As ColumnId

            ' Without a selection key there is nothing to step by, so it returns False and leaves
            ' the loaded data untouched.
            If SelectionKeyIndexes.Length = 0 Then
                Return False
            End If

            Buf = New StringBuilder
            ' Only the first selection key column forms the comparison. With a multi-column key,
            ' other rows that share the first column's value are skipped, while ORDER BY still
            ' uses every key column.
            Id = ColumnIdArray(SelectionKeyIndexes(0))
            Buf.Append(QuotationIdentifier(Id.ColumnName))
            Buf.Append("<")
            ' The literal 0 is an Integer, so the row overload is chosen and the comparison value
            ' is the column's current first-row value in ColumnData. Example: CODE holding 'B'
            ' gives WHERE CODE<'B' ORDER BY CODE DESC, which yields the nearest smaller code.
            Buf.Append(GetEscapedValue(Id, 0))
            SQL = GetRelativeFetchSQL(Buf.ToString, SelectionKeyNameListWithDesc)
            ' Fetch replaces the object's data. When no earlier row exists, the object is left
            ' cleared with readFromDB False, so stepping past the start loses the current record.
            Return Fetch(SQL)
        End Function

        ''' <summary>
        ''' 直前の選択キー情報よりもあとの情報をとってくる
        ''' </summary>
        ''' <returns>データが検出されたとき true </returns>
        Public Overridable Function FetchNext() As Boolean
            Dim Buf As StringBuilder
            Dim SQL As String
            Dim Id As ColumnId

            If SelectionKeyIndexes.Length = 0 Then
                Return False
            End If

            Buf = New StringBuilder
            Id = ColumnIdArray(SelectionKeyIndexes(0))
            Buf.Append(QuotationIdentifier(Id.ColumnName))
            ' Mirrors FetchPrev in ascending order. For example, CODE>'B' ORDER BY CODE yields the
            ' nearest larger code.
            Buf.Append(">")
            Buf.Append(GetEscapedValue(Id, 0))
            SQL = GetRelativeFetchSQL(Buf.ToString, SelectionKeyNameList)
            Return Fetch(SQL)
        End Function

        ''' <summary>
        ''' 選択キーに関して、一番最初のデータを読み込む
        ''' </summary>
        ''' <returns>データが検出されたとき true </returns>
        Public Overridable Function FetchFirst() As Boolean
            Dim SQL As String
            ' Passing Nothing as the condition drops the WHERE clause, so this returns the first
            ' row in ascending key order. If the key list is empty, no ORDER BY is written and the
            ' row returned depends on the database.
            SQL = GetRelativeFetchSQL(Nothing, SelectionKeyNameList)
            Return Fetch(SQL)
        End Function

        ''' <summary>
        ''' 選択キーに関して、一番最後のデータを読み込む
        ''' </summary>
        ''' <returns>データが検出されたとき true </returns>
        Public Overridable Function FetchLast() As Boolean
            Dim SQL As String
            ' Uses the descending key list, so the single row returned is the one with the largest
            ' key values.
            SQL = GetRelativeFetchSQL(Nothing, SelectionKeyNameListWithDesc)
            Return Fetch(SQL)
        End Function

        ''' <summary>
        ''' 選択キーに対応するデータだけを削除するSQLを返す
        ''' </summary>
        ''' <returns> SQL文 </returns>
        Public Overridable Function GetDeleteSQL() As String
            ' Builds a DELETE whose WHERE covers the selection key columns of the first row only.
            ' The rows of a multi-row object beyond the first do not add predicates.
            Dim Buf As StringBuilder = New StringBuilder
            Dim CondStr As String
            Dim ColumnId As ColumnId

            Buf.Append("DELETE FROM ")
            Buf.Append(QuotationIdentifier(TableName))
            ' WHERE is written before the loop, so the statement expects at least one selection
            ' key to follow.
            Buf.Append(" WHERE ")
            For Index As Integer = 0 To SelectionKeyIndexes.Length - 1
                Dim IsLast As Boolean
                Dim Data As Object

                IsLast = (Index = SelectionKeyIndexes.Length - 1)
                ColumnId = ColumnIdArray(SelectionKeyIndexes(Index))
                Buf.Append(QuotationIdentifier(ColumnId.ColumnName))
                ' After a load, the key values come from ColumnSave, the values as read. A key
                ' edited with SetValue therefore still deletes the original row, which Flush
                ' relies on to re-insert under the new key.
                If readFromDB Then
                    Data = ColumnSave(ColumnId.GetDataIndex)
                Else
                    Data = ColumnData(ColumnId.GetDataIndex)
                End If
                ' Nothing or an empty string becomes IS NULL, because "= NULL" never matches in
                ' SQL.
                If HasNoData(Data) Then
                    Buf.Append(" Is Null")
                Else
                    Buf.Append("=")
                    Buf.Append(GetEscapedValue(ColumnId, Data))
                End If
                ' AND goes between keys but not after the last one, so any condition text can
                ' follow cleanly.
                If Not IsLast Then
                    Buf.Append(" AND ")
                End If
            Next

            ' Conditions are appended. For example, key ID=5 and condition STATUS "A" give DELETE
            ' FROM T WHERE ID=5 AND STATUS='A'.
            CondStr = GetWhereFromCondition()
            If CondStr.Length > 0 Then
                Buf.Append(" AND ")
                Buf.Append(CondStr)
            End If
            Return Buf.ToString
        End Function

        ''' <summary>
        ''' オブジェクトに設定されている内容がデータベースに無いときに登録する
        ''' ためのSQLを返す
        ''' </summary>
        ''' <param name="Row">どの行を登録に使用するか指定する</param>
        ''' <returns>SQL文</returns>
        Public Overridable Function GetInsertSQL(ByVal Row As Integer) As String

            ' Lists every column, then one value per column from the given row. Nothing values
            ' become NULL through EscapeObject. Example: columns ID and NAME with row 0 holding 5
            ' and "it's" give INSERT INTO T (ID,NAME) VALUES(5,'it''s').
            Dim Buf As StringBuilder = New StringBuilder
            Buf.Append("INSERT INTO ")
            Buf.Append(QuotationIdentifier(TableName))
            Buf.Append(" (")
            For Index As Integer = 0 To ColumnIdArray.Length - 1
                If (Index <> 0) Then
                    Buf.Append(",")
                End If

                Buf.Append(QuotationIdentifier(ColumnIdArray(Index).ColumnName))
            Next
            Buf.Append(") VALUES(")
            For Index As Integer = 0 To ColumnIdArray.Length - 1
                If (Index <> 0) Then
                    Buf.Append(",")
                End If
                ' Uses the row overload, so a date column goes through GetDateValueText and
                ' everything else through EscapeObject.
                Buf.Append(GetEscapedValue(ColumnIdArray(Index), Row))
            Next
            Buf.Append(")")
            Return Buf.ToString
        End Function

        ''' <summary>
        ''' オブジェクトに設定されている内容に更新するためのSQLを返す
        ''' </summary>
        ''' <param name="Row">どの行の設定を使用するか指定する</param>
        ''' <returns>SQL文， または、Nothing:設定に変更なし</returns>
        Public Overridable Function GetUpdateSQL(ByVal Row As Integer) As String
            ' The SET clause holds only the columns whose escaped current text differs from the
            ' escaped saved text. The WHERE clause matches every column against its saved value,
            ' so only a row still holding exactly what was read is updated. If no column differs,
            ' it returns Nothing.
            Dim Buf As StringBuilder
            Dim SaveData As Object
            Dim IsFirst As Boolean

            Buf = New StringBuilder
            Buf.Append("UPDATE ")
            Buf.Append(QuotationIdentifier(TableName))
            Buf.Append(" SET ")

            IsFirst = True
            For Index As Integer = 0 To ColumnIdArray.Length - 1
                Dim Id As ColumnId = ColumnIdArray(Index)
                Dim ColumnText, SaveText As String
                Dim IsChanged As Boolean = False
                ' Compares escaped text rather than raw objects, so two distinct wrapper instances
                ' holding 7 both give "7" and count as unchanged.
                SaveData = ColumnSave(Id.GetDataIndex(Row))
                SaveText = GetEscapedValue(Id, SaveData)
                ColumnText = GetEscapedValue(Id, Row)
                ' A Nothing text differs from any non-Nothing text, while two Nothing texts count
                ' as unchanged.
                If SaveText Is Nothing Then
                    If ColumnText Is Nothing Then
                        Continue For
                    Else
                        IsChanged = True
                    End If
                ElseIf SaveText.Equals(ColumnText) Then
                    Continue For
                Else
                    IsChanged = True
                End If
                If IsChanged Then
                    ' The first changed column gets no leading comma and later ones get one,
                    ' giving for example SET NAME='x',QTY=3.
                    If IsFirst Then
                        IsFirst = False
                    Else
                        Buf.Append(",")
                    End If
                    Buf.Append(QuotationIdentifier(Id.ColumnName))
                    Buf.Append("=")
                    Buf.Append(ColumnText)
                End If
            Next

            ' IsFirst still being True means no column differed. Update skips such rows without
            ' running any SQL.
            If (IsFirst) Then   '' 変更なし
                Return Nothing
            End If
            Buf.Append(" WHERE ")
            ' Every column is matched, not only the keys. Saved ID=5 and NAME NULL give WHERE ID=5
            ' AND NAME Is Null. If nothing was ever loaded, ColumnSave is all Nothing and every
            ' column becomes Is Null.
            For Index As Integer = 0 To ColumnIdArray.Length - 1
                If (Index <> 0) Then
                    Buf.Append(" AND ")
                End If
                Dim Id As ColumnId = ColumnIdArray(Index)
                Buf.Append(QuotationIdentifier(Id.ColumnName))
                SaveData = ColumnSave(Id.GetDataIndex(Row))
                If HasNoData(SaveData) Then
                    Buf.Append(" Is Null")
                Else
                    Buf.Append("=")
                    Buf.Append(GetEscapedValue(Id, SaveData))
                End If
            Next

            Return Buf.ToString
        End Function

        ''' <summary>
        ''' データベースから読み込んだ内容を元にオブジェクトに設定する。
        ''' </summary>
        ''' <param name="Rs">データベースから読み込んだ内容が格納されたRowSet</param>
        ''' <returns>検出レコード数が1以上の値のとき true </returns>
        ''' <remarks>
        ''' このメソッドを実行する前に、オブジェクトに設定されていた値はすべて消える。
        ''' recordSet のカーソルが行の上にない場合、レコードの先頭にカーソルを位置づける。
        ''' </remarks>
        Private Function SetDBData(ByVal Rs As RDBRowSet) As Boolean
            Dim Row As Integer

            ' Clear wipes the data, saved values, conditions, RowCount and readFromDB before
            ' reading, so nothing from the previous state survives.
            Clear()
            Row = 0

            ' Each FetchNext advances the shared rowset. FetchApprox relies on this by calling
            ' SetDBData repeatedly on one open rowset.
            Do While (Rs.FetchNext)

                '' データの格納
                For Index As Integer = 0 To ColumnIdArray.Length - 1
                    Dim Id As ColumnId = ColumnIdArray(Index)
                    ' Index is both the ColumnIdArray position and the result field ordinal. That
                    ' holds because every query here lists columns in ColumnIdArray order through
                    ' ColumnNameList.
                    Dim DataIndex As Integer = Id.GetDataIndex(Row)
                    ' The reader for each column is chosen by the runtime type of its ColumnId. A
                    ' type matching none of the five branches aborts the load with DataException,
                    ' after Clear has already emptied the object.
                    If TypeOf Id Is ColumnIdString Then
                        Dim SVal As String = Rs.GetString(Index)
                        ColumnData(DataIndex) = SVal
                        ' The same instance goes into both arrays. SetValue replaces the
                        ' ColumnData slot rather than changing that instance, so ColumnSave keeps
                        ' the value as read for GetUpdateSQL and GetDeleteSQL.
                        ColumnSave(DataIndex) = SVal
                    ElseIf TypeOf Id Is ColumnIdInteger Then
                        Dim IVal As WrpInteger = Rs.GetInteger(Index)
                        ColumnData(DataIndex) = IVal
                        ColumnSave(DataIndex) = IVal
                    ElseIf TypeOf Id Is ColumnIdDecimal Then
                        Dim DVal As WrpDecimal = Rs.GetDecimal(Index)
                        ColumnData(DataIndex) = DVal
                        ColumnSave(DataIndex) = DVal
                    ElseIf TypeOf Id Is ColumnIdDate Then
                        ' The date is turned into text with the format at the same position in
                        ' ColumnFormat. When that format is Nothing, the text shape is left to
                        ' RDBRowSet.GetDate.
                        Dim DVal As String = Rs.GetDate(Index, ColumnFormat(Index))
                        ColumnData(DataIndex) = DVal
                        ColumnSave(DataIndex) = DVal
                    ElseIf TypeOf Id Is ColumnIdBoolean Then
                        Dim BVal As WrpBoolean = Rs.GetBoolean(Index)
                        ColumnData(DataIndex) = BVal
                        ColumnSave(DataIndex) = BVal
                    Else
                        Throw New DataException("カラム識別が異常です。:" & Id.GetType.FullName)
                    End If
                Next

                Row += 1

                ' With MaxRows 0 the loop stops after the first row, and with MaxRows 3 after the
                ' third. Rows beyond that stay unread in the rowset, which is what lets
                ' FetchApprox hand the remaining rows to further copies.
                If MaxRows = 0 OrElse Row >= MaxRows Then
                    Exit Do
                End If
            Loop

            '' カレント行数の保存
            RowCount = Row
            ' SavedRowCount is set only here and is not reset by Clear. Delete and Update use it
            ' to decide whether zero affected rows is an error.
            SavedRowCount = Row

            ' True means at least one row was loaded. Callers store this in readFromDB.
            Return (Row > 0)
        End Function

        ''' <summary>
        ''' 行数設定
        ''' これは、  MaxRows=0 で検出レコード数を制限しないオブジェクトのときに行数を設定する
        ''' </summary>
        ''' <param name="NewCount">設定する行数</param>
        Public Overridable Sub SetRowCount(NewCount As Integer)
            ' Changes only RowCount. Insert and Update read RowCount only when MaxRows is
            ' positive, and GetRowCount returns it directly.
            RowCount = NewCount
        End Sub


        ''' <summary>
        ''' Fixedオブジェクトのプライマリーキーにあたるカラム情報を配列化して返す。
        ''' Fixedオブジェクトを使用している場合は，全項目が対象．
        ''' </summary>
        ''' <returns> データ列を収めた配列</returns>
        Public Overridable Function GetPrimaryKey() As Object()
            Dim KeyNum As Integer
            Dim KeyData As Object()

            ' Without a load there is no key to report, so it throws instead of returning empty
            ' slots.
            If (Not readFromDB) Then
                Throw New DataException("読み込まれていないテーブルのプライマリキーは参照できません。")
            End If

            KeyNum = PrimaryKeyIndexes.Length
            ' Sized to the primary key count. Zero keys give an empty array.
            KeyData = New Object(KeyNum - 1) {}

            For Index As Integer = 0 To KeyNum - 1
                Dim Num As Integer = PrimaryKeyIndexes(Index)
                Dim Id As ColumnId = ColumnIdArray(Num)
                ' Reads the current first-row values from ColumnData, not ColumnSave, so edits
                ' made after the fetch appear in the result.
                KeyData(Index) = ColumnData(Id.GetDataIndex())
            Next
            Return KeyData
        End Function

        ''' <summary>
        ''' WHERE句に使用する文字列を返す
        ''' </summary>
        ''' <returns>文字列</returns>
        Private Function GetWhereFromCondition() As String
            ' Produces "col=value" pairs joined with AND for each non-Nothing condition, or an
            ' empty string, which callers check by length. Unlike GetDefaultSQL it always writes
            ' "=", so an empty string condition becomes col='' here but Is Null there.
            Dim IsFirst As Boolean
            Dim Buf As StringBuilder

            IsFirst = True
            Buf = New StringBuilder
            For Index As Integer = 0 To ColumnCondition.Length - 1
                If (ColumnCondition(Index) Is Nothing) Then
                    Continue For
                End If
                If (IsFirst) Then
                    IsFirst = False
                Else
                    Buf.Append(" AND ")
                End If
                Buf.Append(QuotationIdentifier(ColumnIdArray(Index).ColumnName))
                Buf.Append("=")
                Buf.Append(GetEscapedCondition(ColumnIdArray(Index)))
            Next
            Return Buf.ToString
        End Function

        ''' <summary>
        ''' SQLクオート付加処理
        ''' </summary>
        ''' <param name="Obj">文字列化するオブジェクト</param>
        ''' <returns>SQLに書き込める形に処理した文字列</returns>
        Private Function EscapeObject(Obj As Object) As String
            ' Dispatches on the runtime type. TypeOf Nothing Is String is False, so Nothing skips
            ' the first four branches and reaches the NULL branch. Any type other than String, the
            ' three wrappers or Nothing throws DataException.
            If (TypeOf Obj Is String) Then
                Return Escape(CStr(Obj))
            ElseIf TypeOf Obj Is WrpInteger Then
                Return Escape(CType(Obj, WrpInteger))
            ElseIf TypeOf Obj Is WrpDecimal Then
                Return Escape(CType(Obj, WrpDecimal))
            ElseIf TypeOf Obj Is WrpBoolean Then
                ' The boolean text comes from WrpBoolean.toString and is written without quoting
                ' or escaping.
                Return CType(Obj, WrpBoolean).toString()
            ElseIf (Obj Is Nothing) Then
                Return "NULL"
            Else
                Throw New DataException("(EscapeObject)対応していないデータ型が検出されました。:" & Obj.GetType.FullName)
            End If
        End Function

        ''' <summary>
        ''' 検出したレコードの数を返す
        ''' </summary>
        ''' <returns>0 から MaxRows の間の数</returns>
        Public Overridable Function GetRowCount() As Integer
            ' Returns the count set by SetDBData, SetRowCount or Clear.
            Return RowCount
        End Function

        ''' <summary>
        ''' 指定した列識別を持つデータ列にフォーマットを設定する
        ''' </summary>
        ''' <param name="Id">データ列の識別</param>
        ''' <param name="Format">データ形式</param>
        Public Overridable Sub SetFormat(ByVal Id As ColumnId, ByVal Format As String)
            ' The format is stored by ColumnIndex. SetDBData reads it by column position when
            ' loading dates, and GetDateValueText reads it when writing dates to SQL.
            ColumnFormat(Id.ColumnIndex) = Format
        End Sub

#Region "一般的なオブジェクトの操作"

        ''' <summary>
        ''' すべてのデータを削除する
        ''' </summary>
        Public Overridable Sub Clear()
            ' ColumnSave is indexed with the same counter, so it must be at least as long as
            ' ColumnData.
            For Index As Integer = 0 To ColumnData.Length - 1
                ColumnData(Index) = Nothing
                ColumnSave(Index) = Nothing     ' 比較用である以上の存在意味を持っていない
            Next
            ' Clearing data also drops conditions, so set conditions only after any Clear.
            ClearCondition()
            RowCount = 0
            readFromDB = False
        End Sub

        ''' <summary>
        ''' データベースと、オブジェクトに保持されたデータを一致させる
        ''' </summary>
        Public Overridable Sub Flush()
            ' A loaded object is written back by deleting the row and inserting the current data
            ' inside one transaction. A failure in either step rolls back and rethrows, and Commit
            ' runs only when both succeed. An object that was never loaded is simply inserted,
            ' with no transaction.
            If readFromDB Then
                '' 読み込まれていればDelete ＆ insert
                MyConnection.BeginTransaction()
                Try
                    ' Delete targets the saved key values, so a key changed with SetValue removes
                    ' the old row while Insert writes the new one. The net effect is an update
                    ' that can change the key.
                    Delete()
                    Insert()
                Catch
                    MyConnection.Rollback()
                    Throw
                End Try
                MyConnection.Commit()
            Else
                '' 読み込まれていなければinsert
                Insert()
            End If
            ' Runs on both paths, so after a successful Flush the object holds no data and
            ' readFromDB is False.
            Clear()
        End Sub
#End Region

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="Conn">SQLコネクション</param>
        Public Sub New(ByVal Conn As RDBConnection)
            ' Initialize runs inside the base constructor, before PrepareConstants and Clear. It
            ' must fill ColumnIdArray, the key index arrays, TableName, MaxRows and the data
            ' arrays that those two read.
            MyConnection = Conn
            Initialize()
            ' SelectionKeyIndexes must be assigned by Initialize, even as an empty array, because
            ' its Length is read here. When it is empty and MaxRows is 0, the primary key array
            ' itself becomes the selection key.
            If (MaxRows = 0) AndAlso (SelectionKeyIndexes.Length = 0) Then
                ''最大行数 0　選択キーも設定されていないとき、プライマリーキーをして使用する
                SelectionKeyIndexes = PrimaryKeyIndexes
            End If
            ' Runs after the key substitution, so the key name lists reflect the primary key when
            ' it was substituted.
            PrepareConstants()      '' 初期化した内容による定数更新
            Clear()                 '' 初期化
        End Sub

#End Region

        ''' <summary>
        ''' DBよりデータが読みこまれているか検査
        ''' </summary>
        ''' <returns>DBよりデータが読みこまれている場合true</returns>
        Public Overridable Function IsReadFromDB() As Boolean
            ' True only after a fetch that loaded at least one row. It is False after Clear, after
            ' Flush, and after a fetch that found nothing.
            Return readFromDB
        End Function

#Region "Utility"

        ''' <summary>
        ''' 文字列データの読み込み
        ''' </summary>
        ''' <param name="Rs">読み込み対象のSQLレコードセット</param>
        ''' <param name="Index">読み込むフィールドのインデックス</param>
        ''' <returns></returns>
        Protected Shared Function GetString(ByVal Rs As OleDbDataReader, ByVal Index As Integer) As String
            ' Maps NULL to an empty string. HasNoData treats an empty string as null again when
            ' WHERE clauses are built. These helpers take an OleDbDataReader directly, while
            ' SetDBData reads through RDBRowSet methods.
            If (Rs.IsDBNull(Index)) Then
                Return String.Empty
            Else
                Return Rs.GetString(Index)
            End If
        End Function

        ''' <summary>
        ''' 小数情報の読み込み
        ''' </summary>
        ''' <param name="Rs">読み込み対象のSQLレコードセット</param>
        ''' <param name="Index">読み込むフィールドのインデックス</param>
        ''' <returns></returns>
        Protected Shared Function GetWrpDecimal(ByVal Rs As OleDbDataReader, ByVal Index As Integer) As WrpDecimal
            If (Rs.IsDBNull(Index)) Then
                ' Returns Nothing for NULL, which EscapeObject later writes as NULL.
                Return Nothing
            Else
                Return New WrpDecimal(Rs.GetDecimal(Index))
            End If
        End Function


        ''' <summary>
        ''' 整数情報の読み込み
        ''' </summary>
        ''' <param name="Rs">読み込み対象のSQLレコードセット</param>
        ''' <param name="Index">読み込むフィールドのインデックス</param>
        ''' <returns></returns>
        Protected Shared Function GetWrpInteger(ByVal Rs As OleDbDataReader, ByVal Index As Integer) As WrpInteger
            If (Rs.IsDBNull(Index)) Then
                Return Nothing
            Else
                ' OleDbDataReader.GetInt32 requires the field to be a 32-bit integer, or it throws
                ' InvalidCastException.
                Return New WrpInteger(Rs.GetInt32(Index))
            End If
        End Function

        ''' <summary>
        ''' 日付情報の読み込み
        ''' </summary>
        ''' <param name="Rs">読み込み対象のSQLレコードセット</param>
        ''' <param name="Index">読み込むフィールドのインデックス</param>
        ''' <returns></returns>
        Protected Shared Function GetDate(ByVal Rs As OleDbDataReader, ByVal Index As Integer) As Date
            If (Rs.IsDBNull(Index)) Then
                ' Returning Nothing from a Date function yields the default Date value, not a null
                ' reference.
                Return Nothing
            Else
                Return Rs.GetDateTime(Index)
            End If
        End Function

        ''' <summary>
        ''' SQL文として文字列データを書き込めるようにする
        ''' </summary>
        ''' <param name="str">元の文字列</param>
        ''' <returns>SQL文として文字列データを書き込めるようにした情報</returns>
        Protected Shared Function Escape(ByVal str As String) As String
            Dim Pos As Integer
            Dim StrLen As Integer
            Dim Buffer As StringBuilder

            Pos = 0
            StrLen = str.Length
            ' The capacity is only an initial size hint, and StringBuilder grows when more quotes
            ' are doubled than it allows.
            Buffer = New StringBuilder(StrLen * 2)
            Buffer.Append("'")
            While Pos < StrLen
                Dim C As Char
                C = str(Pos)
                ' Doubling a single quote is the SQL way to put a literal quote inside a quoted
                ' string. For example, it's becomes 'it''s'.
                If C = "'" Then
                    Buffer.Append("'")
                End If
                Buffer.Append(C)
                Pos += 1
            End While
            Buffer.Append("'")
            Return Buffer.ToString
        End Function

        ''' <summary>
        ''' SQL文として整数データを書き込めるようにする
        ''' </summary>
        ''' <param name="IntegerVal">元の数字</param>
        ''' <returns>SQL文として文字列データを書き込めるようにした情報</returns>
        Protected Shared Function Escape(ByVal IntegerVal As WrpInteger) As String
            ' Nothing becomes the keyword NULL, and any other value is written as unquoted digits
            ' from IntegerV.
            If IntegerVal Is Nothing Then
                Return "NULL"
            Else
                Return IntegerVal.IntegerV.ToString
            End If
        End Function

        ''' <summary>
        ''' SQL文として整数データを書き込めるようにする
        ''' </summary>
        ''' <param name="DecimalVal">元の数字</param>
        ''' <returns>SQL文として文字列データを書き込めるようにした情報</returns>
        Protected Shared Function Escape(ByVal DecimalVal As WrpDecimal) As String
            ' Nothing becomes NULL, and any other value is written unquoted from
            ' DecimalV.ToString.
            If DecimalVal Is Nothing Then
                Return "NULL"
            Else
                Return DecimalVal.DecimalV.ToString
            End If
        End Function

#End Region

#Region "公開メソッド"

        ''' <summary>
        ''' 選択キーに対応するデータを持つレコードを削除する
        ''' </summary>
        Public Overridable Sub Delete()
            Dim Num As Integer
            Dim SQL As String

            ' Uses the saved or current key values as GetDeleteSQL chooses, plus any pending
            ' conditions.
            SQL = GetDeleteSQL()
            Num = MyConnection.ExecuteUpdate(SQL)
            ' Zero deleted rows is an error only when the last load found rows. For an object
            ' never loaded, SavedRowCount is 0 and nothing needs to be deleted.
            If (SavedRowCount <> 0 AndAlso Num = 0) Then
                Throw New DataException("RDBMSにより削除処理が行われませんでした。")
            End If
        End Sub

        ''' <summary>
        ''' データベースを検出したデータで更新する
        ''' </summary>
        Public Overridable Sub Update()
            Dim DataNum As Integer
            Dim SQL As String
            Dim UpdateCnt As Integer

            ' Rows 0 to RowCount-1 are updated when MaxRows is positive, and only row 0 otherwise.
            ' For example, MaxRows 5 with RowCount 3 updates rows 0, 1 and 2.
            If (MaxRows > 0) Then
                DataNum = RowCount
            Else
                DataNum = 1
            End If

            For Row As Integer = 0 To DataNum - 1
                SQL = GetUpdateSQL(Row)
                ' A row with no changed column produces Nothing and is skipped without touching
                ' the database.
                If SQL Is Nothing Then
                    Continue For
                End If
                UpdateCnt = MyConnection.ExecuteUpdate(SQL)
                ' A change that affected no row throws when rows had been loaded, typically
                ' because the row no longer holds the saved values used in WHERE.
                If (SavedRowCount <> 0 AndAlso UpdateCnt = 0) Then
                    Throw New DataException("RDBMSにより更新処理が行われませんでした。")
                End If
            Next
        End Sub

        ''' <summary>
        ''' データベースにオブジェクトに設定されている内容を登録する
        ''' </summary>
        Public Overridable Sub Insert()
            Dim DataNum As Integer
            Dim SQL As String
            Dim UpdateCnt As Integer

            ' Uses the same row count rule as Update: RowCount rows when MaxRows is positive,
            ' otherwise one row.
            If (MaxRows > 0) Then
                DataNum = RowCount
            Else
                DataNum = 1
            End If

            For Row As Integer = 0 To DataNum - 1
                SQL = GetInsertSQL(Row)
                UpdateCnt = MyConnection.ExecuteUpdate(SQL)
                ' Unlike Delete and Update, every insert must affect a row whatever SavedRowCount
                ' is.
                If (UpdateCnt = 0) Then
                    Throw New DataException("RDBMSにより挿入処理が行われませんでした。")
                End If
            Next
        End Sub

        ''' <summary>
        ''' データベースへの接続を切断する
        ''' </summary>
        Public Overridable Sub Close()
            ' Closes the RDBConnection this object holds. Copies made by FetchApprox receive the
            ' same connection object, so they share its state.
            MyConnection.Close()
        End Sub

#End Region

        ''' <summary>
        ''' トランザクションを設定する
        ''' </summary>
        ''' <param name="trans">トランザクション</param>
        Public Overridable Sub SetTransaction(trans As OleDbTransaction)
            Transaction = trans
        End Sub

#Region "SQLの作成"
        ''' <summary>
        ''' ある条件を持つ結果から 1種類の選択キーに従ってデータを絞った SQL文を示す
        ''' </summary>
        ''' <param name="where">先行条件 この場合 SELECT * FROM TABLE WHERE hoge が既に入っている</param>
        ''' <param name="order">条件を評価する順番と指針</param>
        ''' <returns>SQL文</returns>
        ''' <remarks>
        ''' 同一キーが検出されたときに 複数レコードがヒットする仕組みになっているとき，
        ''' 引数の指定だけで１件に絞り込める保証はない。
        ''' 。つまり order の指定が絶対的なものとなっていない場合，
        ''' このメソッドが返す結果が毎回一致することを保証できない。
        ''' また，ソートの基準の情報が選択キー情報に "^DESC" で反対向けにされている場合，
        ''' プリペアドステートメントを用いたプログラミングと整合性が取れない問題が発生する可能性がある。
        ''' </remarks>
        Public Overridable Function GetRelativeFetchSQL(where As String, order As String) As String
            ' Builds a SELECT that returns one row, with an optional condition and ordering. How
            ' the one-row limit is written depends on GetSQLType: TOP 1 for 10 and 990, a wrapping
            ' query filtered by ROWNUM for 20, and a trailing LIMIT 1 otherwise. Example in the
            ' default branch: SELECT A,B FROM T WHERE CODE>'B' ORDER BY CODE LIMIT 1.
            Dim SQL As StringBuilder

            SQL = New StringBuilder
            Select Case MyConnection.GetSQLType
                Case 10, 990    ' SQL Server
                    SQL.Append("SELECT ")
                    SQL.Append(" TOP 1 ")
                    SQL.Append(ColumnNameList)
                    SQL.Append(" FROM ")
                    SQL.Append(QuotationIdentifier(TableName))
                    ' FetchFirst and FetchLast pass Nothing here, which produces no WHERE clause.
                    If where IsNot Nothing AndAlso where.Length > 0 Then
                        SQL.Append(" WHERE ")
                        SQL.Append(where)
                    End If
                    If order IsNot Nothing AndAlso order.Length > 0 Then
                        SQL.Append(" ORDER BY ")
                        SQL.Append(order)
                    End If
                Case 20     '  for ORACLE
                    SQL.Append("SELECT ")
                    SQL.Append(ColumnNameList)
                    ' ROWNUM is assigned before ORDER BY at the same query level. Sorting happens
                    ' inside the subquery, and the one-row limit is applied outside it.
                    SQL.Append(" FROM (SELECT * FROM ")
                    SQL.Append(QuotationIdentifier(TableName))
                    If where IsNot Nothing AndAlso where.Length > 0 Then
                        SQL.Append(" WHERE ")
                        SQL.Append(where)
                    End If
                    If order IsNot Nothing AndAlso order.Length > 0 Then
                        SQL.Append(" ORDER BY ")
                        SQL.Append(order)
                    End If
                    SQL.Append(") WHERE ROWNUM <= 1")
                Case Else '  for Se/Act/My
                    SQL.Append("SELECT ")
                    SQL.Append(ColumnNameList)
                    SQL.Append(" FROM ")
                    SQL.Append(QuotationIdentifier(TableName))
                    If where IsNot Nothing AndAlso where.Length > 0 Then
                        SQL.Append(" WHERE ")
                        SQL.Append(where)
                    End If
                    If order IsNot Nothing AndAlso order.Length > 0 Then
                        SQL.Append(" ORDER BY ")
                        SQL.Append(order)
                    End If
                    ' LIMIT 1 goes after ORDER BY, so the row kept is the first in the requested
                    ' order.
                    SQL.Append(" LIMIT 1")
            End Select
            Return SQL.ToString
        End Function

#End Region

#Region " フィールド指定方法の作成  "
        ''' <summary>
        ''' フィールド名にクオートをつける
        ''' </summary>
        ''' <param name="identifier">フィールドに付けたい名前</param>
        ''' <returns>クオートされたフィールド</returns>
        Private Function QuotationIdentifier(identifier As String) As String
            ' Wraps names in double quotes when the connection requires it, so NAME becomes
            ' "NAME". Every column and table name in the SQL built here passes through this.
            If MyConnection.MustQuotationColumnName Then
                Return """" & identifier & """"
            End If
            Return identifier
        End Function
#End Region

#Region "Inner Data Test"

        ''' <summary>
        ''' 与えられたデータが空の情報であることを検査する
        ''' </summary>
        ''' <param name="Data">検査するデータ</param>
        ''' <returns>データが空の情報であるときtrue</returns>
        Private Function HasNoData(Data As Object) As Boolean
            ' Used to choose Is Null over "=" in WHERE clauses. Only Nothing and zero-length
            ' strings count as empty; wrapper objects never do.
            If Data Is Nothing Then
                Return True
            ElseIf TypeOf Data Is String Then
                Dim SVal As String
                SVal = CStr(Data)
                If SVal.Length = 0 Then
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' 指定されたインデックスのデータ項目がプライマリーキーか検査する
        ''' </summary>
        ''' <param name="Index">検査するデータ項目</param>
        ''' <returns>プライマリーキーの場合，true </returns>
        Private Function IsPrimaryKey(Index As Integer) As Boolean
            ' Linear scan of PrimaryKeyIndexes, returning True on the first match.
            For P As Integer = 0 To PrimaryKeyIndexes.Length - 1
                If (PrimaryKeyIndexes(P) = Index) Then
                    Return True
                End If
            Next
            Return False
        End Function

#End Region

#Region "類似データの検索"
        ''' <summary>
        ''' 一般的な条件で検索するだけで結果が1件になるとは限らないときに
        ''' 利用する
        ''' </summary>
        ''' <returns>1件以上のデータが得られたときに true </returns>
        Public Function FetchApprox() As Boolean
            ' Uses GetDefaultSQL, so the query reflects the current conditions and ExtraCondition
            ' and is sorted by primary key.
            Return FetchApprox(GetDefaultSQL)
        End Function

        ''' <summary>
        ''' 一般的な条件で検索するだけで結果が1件になるとは限らないときに
        ''' 利用する
        ''' </summary>
        ''' <param name="SQL">一般的な検索条件（クエリ）</param>
        ''' <returns>1件以上のデータが得られたときに true </returns>
        Public Function FetchApprox(SQL As String) As Boolean
            ' Runs the query once, then keeps creating copies of this object, each loading the
            ' next row or rows from the same open rowset, until a copy finds nothing. The
            ' collected copies become ApproxDataArray, and the first is then re-fetched into this
            ' object by its selection key.
            Dim RowSet As RDBRowSet
            Dim ResultSet As ArrayList
            Dim HasNext As Boolean

            '' データベースからデータを読み込む
            RowSet = MyConnection.ExecuteQuery(SQL)
            ResultSet = New ArrayList
            HasNext = False
            Do
                Dim DupData As RDBTable

                ' Copy builds a fresh instance of the same runtime type. SetDBData is Private but
                ' can be called on DupData because the call stays within this class.
                DupData = Copy
                DupData.readFromDB = DupData.SetDBData(RowSet)
                ' A copy that read no row ends the loop and is not kept.
                HasNext = DupData.readFromDB

                If HasNext Then
                    ResultSet.Add(DupData)
                End If
            Loop While HasNext

            '' 「ネクスト検索条件」を削除する
            ClearCondition()

            ' Closed only after every row has been handed to a copy.
            RowSet.Close()  ' 読み込み終了

            '' テーブルオブジェクトに正しくデータが読み込まれたので、前処理を行う
            readFromDB = ResultSet.Count > 0
            If readFromDB Then
                ' Moves the ArrayList items into a typed array. Each item is converted from Object
                ' to RDBTable on assignment.
                ApproxDataArray = New RDBTable(ResultSet.Count - 1) {}
                For Index As Integer = 0 To ResultSet.Count - 1
                    ApproxDataArray(Index) = ResultSet(Index)
                Next
                ' The Fetch inside ApproxSet overwrites readFromDB, so the value returned below is
                ' the result of that re-query, not of the scan.
                ApproxSet(0)
            Else
                '' ApproxDataArray を空にセットする
                ApproxDataArray = New RDBTable(-1) {}
                ApproxIndex = 0
            End If

            Return readFromDB
        End Function

        ''' <summary>
        ''' Fetch で得られたデータを１つ次に更新する
        ''' </summary>
        ''' <returns>正しく処理された場合 true </returns>
        Public Function ApproxNext() As Boolean
            ' Moves one position forward. Past the end it returns False and ApproxIndex stays
            ' unchanged.
            Return ApproxSet(ApproxIndex + 1)
        End Function

        ''' <summary>
        ''' Fetch で得られたデータを１つ前に更新する
        ''' </summary>
        ''' <returns>正しく処理された場合 true </returns>
        Public Function ApproxPrev() As Boolean
            ' Moves one position back. Below 0 it returns False and ApproxIndex stays unchanged.
            Return ApproxSet(ApproxIndex - 1)
        End Function

        ''' <summary>
        ''' Fetch で得られた先頭のデータをフェッチする
        ''' Fetch を実行する以前の状態を再現する
        ''' </summary>
        ''' <returns>正しく処理された場合 true </returns>
        Public Function ApproxFirst() As Boolean
            ' Re-fetches the first collected row by its selection key.
            Return ApproxSet(0)
        End Function

        ''' <summary>
        ''' Fetch で得られた最後のデータをフェッチする
        ''' </summary>
        ''' <returns>正しく処理された場合 true </returns>
        Public Function ApproxLast() As Boolean
            ' Uses the last index. For an empty array this is -1, which ApproxSet rejects.
            Return ApproxSet(ApproxDataArray.Length - 1)
        End Function

        ''' <summary>
        ''' データを直接設定する
        ''' </summary>
        ''' <param name="index">フェッチ結果の indexの位置にあるデータに設定する</param>
        ''' <returns>正しく処理できた場合にtrue(indexが配列の範囲内にある)</returns>
        Protected Function ApproxSet(index As Integer) As Boolean
            ' Rejects indexes outside the collected copies, leaving this object's data and
            ' ApproxIndex as they were.
            If index < 0 OrElse ApproxDataArray.Length <= index Then
                Return False
            End If

            Dim SourceData As RDBTable
            Dim Ans As Boolean

            SourceData = ApproxDataArray(index)
            ' Builds the key from the copy's first-row selection key values. Fetch(Key) then
            ' re-reads the database, so this object gets the current row rather than the copy's
            ' snapshot.
            Dim Key As Object() = New Object(SelectionKeyIndexes.Length - 1) {}
            For K As Integer = 0 To Key.Length - 1
                Key(K) = SourceData.ColumnData(ColumnIdArray(SelectionKeyIndexes(K)).GetDataIndex())
            Next
            Ans = Fetch(Key)
            ' ApproxIndex moves only when the re-fetch finds the row. If the row is gone, the
            ' index stays while this object's data has been cleared by the empty fetch.
            If Ans Then
                ApproxIndex = index
            End If

            Return Ans
        End Function

#End Region

#Region "般的な条件でのデータ検索"

        ''' <summary>
        ''' 内部的に設定された条件を使ってデータを検索する
        ''' </summary>
        ''' <returns>データが検出されたときtrue, それ以外は false</returns>
        Public Function Fetch() As Boolean
            ' Builds its SQL from the current conditions and ExtraCondition through GetDefaultSQL,
            ' then clears them through Fetch(SQL).
            Return Fetch(GetDefaultSQL)
        End Function

        ''' <summary>
        ''' Approx検索に利用するSQL文のデフォルトを生成する
        ''' </summary>
        ''' <returns>SQL文</returns>
        Protected Function GetDefaultSQL() As String
            ' Example: condition STATUS "A", ExtraCondition "QTY>0" and primary key ID give SELECT
            ' ... FROM T WHERE STATUS='A' AND QTY>0 ORDER BY ID. With no conditions at all, the
            ' query has no WHERE clause.
            Dim SQL As StringBuilder
            Dim Id As ColumnId

            SQL = New StringBuilder
            SQL.Append("SELECT ")
            SQL.Append(ColumnNameList)
            SQL.Append(" FROM ")
            SQL.Append(QuotationIdentifier(TableName))

            Dim IsFirst As Boolean = True

            '' ColumnConditionの処理
            '' データ設定に応じてSQLを付加していく
            For Index As Integer = 0 To ColumnCondition.Length - 1
                If (ColumnCondition(Index) Is Nothing) Then
                    Continue For
                Else
                    If IsFirst Then
                        IsFirst = False
                        SQL.Append(" WHERE ")
                    Else
                        SQL.Append(" AND ")
                    End If
                    Id = ColumnIdArray(Index)
                    SQL.Append(QuotationIdentifier(Id.ColumnName))
                    ' Here an empty string condition becomes Is Null, matching the handling of
                    ' empty key values in Fetch(Key).
                    If HasNoData(ColumnCondition(Index)) Then
                        SQL.Append(" Is Null")
                    Else
                        SQL.Append("=")
                        SQL.Append(GetEscapedCondition(Id))
                    End If
                End If
            Next

            ' ExtraConditionの処理
            If ExtraCondition IsNot Nothing AndAlso ExtraCondition.Length > 0 Then
                ' ExtraCondition opens the WHERE clause itself when no column condition came
                ' before it.
                If IsFirst Then
                    SQL.Append(" WHERE ")
                    IsFirst = False
                Else
                    SQL.Append(" AND ")
                End If
                SQL.Append(ExtraCondition)
            End If

            ' Sorting by primary key fixes the order in which Fetch() loads rows and in which
            ' FetchApprox collects copies.
            If PrimaryKeyIndexes.Length > 0 Then
                ''プライマリーキーを与えたとき、結果をソートする
                SQL.Append(" ORDER BY ")
                For Index As Integer = 0 To PrimaryKeyIndexes.Length - 1
                    If (Index > 0) Then
                        SQL.Append(",")
                    End If
                    SQL.Append(QuotationIdentifier(ColumnIdArray(PrimaryKeyIndexes(Index)).ColumnName))
                Next
            End If

            Return SQL.ToString

        End Function

#End Region

#Region "値の取り出し Utility"

        ''' <summary>
        ''' オブジェクトのコピーを作成する
        ''' </summary>
        ''' <returns>オブジェクトのコピー</returns>
        Private Function Copy() As RDBTable
            Dim Dup As RDBTable
            Dim ConstParam() As Object = {MyConnection}

            ' GetConstructor(Type()) finds only public instance constructors, so every derived
            ' class needs a public constructor taking a single RDBConnection. That constructor
            ' runs Initialize, PrepareConstants and Clear for the new instance before the copying
            ' below.
            Dup = CType(Me.GetType().GetConstructor(ConstructorParamTypes).Invoke(ConstParam), RDBTable)

            Dup.MaxRows = Me.MaxRows

            ' The copy's arrays are written element by element, so the arrays its own Initialize
            ' created must be at least as long as this object's.
            For Row As Integer = 0 To Me.ColumnData.Length - 1
                Dup.ColumnData(Row) = Nothing
            Next

            For Row As Integer = 0 To Me.ColumnSave.Length - 1
                Dup.ColumnSave(Row) = Nothing
            Next

            For Row As Integer = 0 To Me.ColumnCondition.Length - 1
                Dup.ColumnCondition(Row) = Nothing
            Next

            For Row As Integer = 0 To Me.ColumnFormat.Length - 1
                Dup.ColumnFormat(Row) = Me.ColumnFormat(Row)
            Next


            ' Index arrays are copied element-wise. PrepareConstants is not run again, so the copy
            ' keeps the name lists its own constructor derived.
            For Col As Integer = 0 To Me.SelectionKeyIndexes.Length - 1
                Dup.SelectionKeyIndexes(Col) = Me.SelectionKeyIndexes(Col)
            Next

            For Col As Integer = 0 To Me.SequenceKeyIndexes.Length - 1
                Dup.SequenceKeyIndexes(Col) = Me.SequenceKeyIndexes(Col)
            Next

            For Col As Integer = 0 To Me.PrimaryKeyIndexes.Length - 1
                Dup.PrimaryKeyIndexes(Col) = Me.PrimaryKeyIndexes(Col)
            Next

            For Col As Integer = 0 To Me.ColumnIdArray.Length - 1
                Dup.ColumnIdArray(Col) = Me.ColumnIdArray(Col)
            Next

            ' TableName is copied after the constructor ran, so SQL built later by the copy names
            ' this object's table.
            Dup.TableName = Me.TableName

            Return Dup
        End Function

        ''' <summary>
        ''' データオブジェクトの情報を文字列化して、
        ''' SQLに登録可能な形式に変換する
        ''' </summary>
        ''' <param name="id">文字列化するデータのカラム識別</param>
        ''' <param name="Row">文字列化するデータの行</param>
        ''' <returns>文字化した情報</returns>
        Public Function GetEscapedValue(ByVal id As ColumnId, ByVal Row As Integer) As String
            ' Date columns go through GetDateValueText and all other types through EscapeObject.
            ' Both use the value of the given row from ColumnData.
            If (TypeOf id Is ColumnIdDate) Then
                Dim val As String = ColumnData(id.GetDataIndex(Row))
                Return GetDateValueText(id, val)
            End If
            Dim Ans As String = EscapeObject(ColumnData(id.GetDataIndex(Row)))
            Return Ans
        End Function

        ''' <summary>
        ''' データオブジェクトの情報を文字列化して、
        ''' SQLに登録可能な形式に変換する
        ''' </summary>
        ''' <param name="id">文字列化するデータのカラム識別</param>
        ''' <param name="val">文字列化する</param>
        ''' <returns>文字化した情報</returns>
        Public Function GetEscapedValue(ByVal id As ColumnId, ByVal val As Object) As String
            ' For values taken from outside ColumnData, such as ColumnSave entries or caller keys.
            ' Date values are converted to strings with CStr first.
            If (TypeOf id Is ColumnIdDate) Then
                Return GetDateValueText(id, CStr(val))
            End If
            Dim Ans As String = EscapeObject(val)
            Return Ans
        End Function

        ''' <summary>
        ''' データオブジェクトの検索条件情報を文字列化して、
        ''' SQLの条件に登録できる形式に変換する
        ''' </summary>
        ''' <param name="id">文字列化する検索条件のカラム識別</param>
        ''' <returns>文字化した情報</returns>
        Public Function GetEscapedCondition(ByVal id As ColumnId) As String
            ' Reads the column's single condition slot by ColumnIndex. A date condition is
            ' formatted exactly like a date value.
            If (TypeOf id Is ColumnIdDate) Then
                Dim val As String = ColumnCondition(id.ColumnIndex)
                Return GetDateValueText(id, val)
            End If
            Dim Ans As String = EscapeObject(ColumnCondition(id.ColumnIndex))
            Return Ans
        End Function

        ''' <summary>
        ''' 日付文字列を返す
        ''' </summary>
        ''' <param name="id">変換元の日付文字列のカラム識別子</param>
        ''' <param name="dateStr">日付文字列</param>
        ''' <returns>変換した情報</returns>
        Private Function GetDateValueText(id As ColumnId, dateStr As String) As String
            ' With type 20, the quoted text is wrapped in TO_DATE with no format argument. With
            ' type 10 and a column format set, the text is parsed with that format and re-emitted
            ' in the fixed pattern below. Every other case passes the text through quoted as it
            ' stands.
            If MyConnection.GetSQLType = 20 Then
                Return "TO_DATE(" & EscapeObject(dateStr) & ")"
            End If
            If MyConnection.GetSQLType = 10 Then
                Dim format As String = ColumnFormat(id.ColumnIndex)
                If Not String.IsNullOrEmpty(format) Then
                    ' An empty or missing value becomes NULL before parsing is attempted.
                    If String.IsNullOrEmpty(dateStr) Then
                        Return "NULL"
                    End If
                    Dim dt As Date
                    ' A Nothing provider makes TryParseExact use the current culture. The text
                    ' must match the format exactly, or the method throws below.
                    If Date.TryParseExact(dateStr, format, Nothing, Globalization.DateTimeStyles.None, dt) Then
                        ' In the output pattern "T" is not a format specifier, so it appears
                        ' literally between the date and time parts, followed by milliseconds.
                        Return EscapeObject(dt.ToString("yyyy-MM-ddTHH:mm:ss.fff"))
                    Else
                        Throw New DataException("日付時刻形式の値が解析できませんでした。値=""" & dateStr & """ フォーマット=""" & format & """")
                    End If
                End If
            End If
            ' Reached for types other than 10 and 20, or when no format is set. A Nothing value
            ' becomes NULL and an empty one becomes ''.
            Return EscapeObject(dateStr)
        End Function

#End Region

    End Class

End Namespace
