Imports System.Data.SqlClient
Imports System.Data.OleDb

''' <summary>
''' The web part's data access: the masters, 投票券T and 投票T. It goes through the same helpers as
''' the shared part (GetConnection, AddParam, Fill共通), so the provider name still picks SqlClient
''' or OleDb. Values always travel as parameters.
''' </summary>
Partial Public Class MyDataBase

#Region " システムＭ "

    ''' <summary>
    ''' システムＭ取得
    ''' </summary>
    ''' <param name="ds">DataSet1</param>
    Public Sub FillシステムM(ByVal ds As DataSet1)
        ' Fill共通 runs the SQL with no parameters, and the ORDER BY fixes the row order that
        ' callers see.
        Me.Fill共通(ds.システムM, "SELECT * FROM システムM ORDER BY 表示順")
    End Sub

    ''' <summary>
    ''' システムＭを全件入れ替える
    ''' </summary>
    ''' <param name="ds">DataSet1</param>
    ''' <returns>影響を受けた行数</returns>
    Public Function DeleteInsertシステムM(ByVal ds As DataSet1) As Integer
        ' The returned count is the number of rows inserted, with the DELETE not counted; see
        ' DeleteInsert共通.
        Return Me.DeleteInsert共通(ds.システムM)
    End Function

    ''' <summary>
    ''' 暗号化制御フラグの行を追加する（管理メニューのマイグレーション）。表示順は最後になる。
    ''' </summary>
    ''' <param name="value">暗号化制御フラグの値</param>
    ''' <returns>作成データ件数</returns>
    Public Function InsertシステムM(ByVal value As Integer) As Integer
        ' The display order is computed in the same statement as one more than the current
        ' maximum, or 1 on an empty table, so a maximum of 7 gives 8. The three values bind to @p0
        ' to @p2 in order, and the flag is stored as text.
        Return Me.ExecuteNonQuery共通( _
            "INSERT INTO システムM (項目名, 値, 備考, 表示順) SELECT @p0, @p1, @p2, COALESCE(MAX(表示順), 0) + 1 FROM システムM", _
            MyConstant.暗号化制御フラグ項目名, CStr(value), String.Empty)
    End Function

    ''' <summary>
    ''' 投票制御フラグの更新
    ''' </summary>
    ''' <param name="value">投票制御フラグ</param>
    ''' <returns>更新データ件数</returns>
    Public Function UpdateシステムM投票制御フラグ(ByVal value As String) As Integer
        ' Returns 0 when no row has this item name, and no row is inserted in that case.
        Return Me.ExecuteNonQuery共通("UPDATE システムM SET 値=@p0 WHERE 項目名=@p1", value, MyConstant.投票制御フラグ項目名)
    End Function

    ''' <summary>
    ''' 暗号化制御フラグの更新
    ''' </summary>
    ''' <param name="value">暗号化制御フラグ</param>
    ''' <returns>更新データ件数</returns>
    Public Function UpdateシステムM暗号化制御フラグ(ByVal value As String) As Integer
        ' Menu.aspx inserts this row on its first display when it is missing, so after that the
        ' update has a row to change.
        Return Me.ExecuteNonQuery共通("UPDATE システムM SET 値=@p0 WHERE 項目名=@p1", value, MyConstant.暗号化制御フラグ項目名)
    End Function

#End Region

#Region " 選挙Ｍ "

    ''' <summary>
    ''' 表示する選挙（表示フラグ 1）を表示順に取得する
    ''' </summary>
    Public Sub Fill選挙M(ByVal ds As DataSet1)
        Me.Fill共通(ds.選挙M, "SELECT * FROM 選挙M WHERE 表示フラグ=1 ORDER BY 表示順")
    End Sub

    ''' <summary>
    ''' 選挙Ｍ全件を表示順に取得する。先頭行の予備１～３が投票フォルダになる。
    ''' </summary>
    Public Sub Fill選挙M全件(ByVal ds As DataSet1)
        ' 選挙ID breaks ties in 表示順, so the first row is the same on every call.
        Me.Fill共通(ds.選挙M, "SELECT * FROM 選挙M ORDER BY 表示順, 選挙ID")
    End Sub

    ''' <summary>
    ''' 選挙IDで選挙Ｍを取得する
    ''' </summary>
    Public Sub Fill選挙MBy選挙ID(ByVal ds As DataSet1, ByVal 選挙ID As String)
        Me.Fill共通Byパラメータ(ds.選挙M, "SELECT * FROM 選挙M WHERE 選挙ID=@p0", 選挙ID)
    End Sub

    ''' <summary>
    ''' 選挙名称を取得する
    ''' </summary>
    ''' <returns>選挙名称。該当なしは空文字</returns>
    Public Function Get選挙名称By選挙ID(ByVal 選挙ID As String) As String
        Using ds As New DataSet1
            Me.Fill選挙MBy選挙ID(ds, 選挙ID)
            ' When several rows share the ID, the first one returned is used. No row falls through
            ' to the empty string below, and the Using disposes the DataSet on both paths.
            If ds.選挙M.Rows.Count > 0 Then Return ds.選挙M(0).選挙名称
        End Using
        Return String.Empty
    End Function

    ''' <summary>
    ''' 選挙Ｍを全件入れ替える
    ''' </summary>
    Public Function DeleteInsert選挙M(ByVal ds As DataSet1) As Integer
        Return Me.DeleteInsert共通(ds.選挙M)
    End Function

#End Region

#Region " 政党Ｍ "

    ''' <summary>
    ''' 表示する政党（表示フラグ 1）を表示順に取得する
    ''' </summary>
    Public Sub Fill政党M(ByVal ds As DataSet1)
        Me.Fill共通(ds.政党M, "SELECT * FROM 政党M WHERE 表示フラグ=1 ORDER BY 表示順")
    End Sub

    ''' <summary>
    ''' 政党Ｍ全件を表示順に取得する
    ''' </summary>
    Public Sub Fill政党M全件(ByVal ds As DataSet1)
        ' 政党ID breaks ties in 表示順, so the order is the same on every call.
        Me.Fill共通(ds.政党M, "SELECT * FROM 政党M ORDER BY 表示順, 政党ID")
    End Sub

    ''' <summary>
    ''' 政党名称を取得する
    ''' </summary>
    ''' <returns>政党名称。該当なしは空文字</returns>
    Public Function Get政党名称By政党ID(ByVal 政党ID As String) As String
        Using ds As New DataSet1
            ' Queries the table directly instead of through a Fill…By method, with the same
            ' empty-string result when there is no match.
            Me.Fill共通Byパラメータ(ds.政党M, "SELECT * FROM 政党M WHERE 政党ID=@p0", 政党ID)
            If ds.政党M.Rows.Count > 0 Then Return ds.政党M(0).政党名称
        End Using
        Return String.Empty
    End Function

    ''' <summary>
    ''' 政党Ｍを全件入れ替える
    ''' </summary>
    Public Function DeleteInsert政党M(ByVal ds As DataSet1) As Integer
        Return Me.DeleteInsert共通(ds.政党M)
    End Function

#End Region

#Region " 候補者Ｍ "

    ''' <summary>
    ''' 選挙の表示する候補者（表示フラグ 1）を表示順に取得する
    ''' </summary>
    Public Sub Fill候補者MBy選挙ID(ByVal ds As DataSet1, ByVal 選挙ID As String)
        ' Only candidates with 表示フラグ 1 are returned, so Keypad and KohoList never list or accept
        ' hidden candidates.
        Me.Fill共通Byパラメータ(ds.候補者M, "SELECT * FROM 候補者M WHERE 選挙ID=@p0 AND 表示フラグ=1 ORDER BY 表示順", 選挙ID)
    End Sub

    ''' <summary>
    ''' 選挙IDと候補者IDで候補者Ｍを取得する
    ''' </summary>
    Public Sub Fill候補者MBy選挙ID候補者ID(ByVal ds As DataSet1, ByVal 選挙ID As String, ByVal 候補者ID As String)
        ' There is no 表示フラグ filter here, unlike Fill候補者MBy選挙ID, so hidden candidates are found
        ' too.
        Me.Fill共通Byパラメータ(ds.候補者M, "SELECT * FROM 候補者M WHERE 選挙ID=@p0 AND 候補者ID=@p1", 選挙ID, 候補者ID)
    End Sub

    ''' <summary>
    ''' 候補者Ｍ全件を選挙ごとの表示順に取得する
    ''' </summary>
    Public Sub Fill候補者M全件(ByVal ds As DataSet1)
        ' Rows are grouped by election and then ordered by 表示順, with 候補者ID breaking ties.
        Me.Fill共通(ds.候補者M, "SELECT * FROM 候補者M ORDER BY 選挙ID, 表示順, 候補者ID")
    End Sub

    ''' <summary>
    ''' 候補者Ｍを全件入れ替える
    ''' </summary>
    Public Function DeleteInsert候補者M(ByVal ds As DataSet1) As Integer
        Return Me.DeleteInsert共通(ds.候補者M)
    End Function

#End Region

#Region " 会員Ｍ・投票所Ｍ "

    ''' <summary>
    ''' 会員Ｍ全件取得
    ''' </summary>
    Public Sub Fill会員M(ByVal ds As DataSet1)
        Me.Fill共通(ds.会員M, "SELECT * FROM 会員M ORDER BY ユーザID")
    End Sub

    ''' <summary>
    ''' ユーザIDで会員Ｍを取得する
    ''' </summary>
    Public Sub Fill会員MByユーザID(ByVal ds As DataSet1, ByVal ユーザID As String)
        Me.Fill共通Byパラメータ(ds.会員M, "SELECT * FROM 会員M WHERE ユーザID=@p0", ユーザID)
    End Sub

    ''' <summary>
    ''' 会員Ｍを全件入れ替える
    ''' </summary>
    Public Function DeleteInsert会員M(ByVal ds As DataSet1) As Integer
        Return Me.DeleteInsert共通(ds.会員M)
    End Function

    ''' <summary>
    ''' 投票所Ｍ全件取得
    ''' </summary>
    Public Sub Fill投票所M全件(ByVal ds As DataSet1)
        Me.Fill共通(ds.投票所M, "SELECT * FROM 投票所M ORDER BY 投票所コード")
    End Sub

    ''' <summary>
    ''' 投票所Ｍを全件入れ替える
    ''' </summary>
    Public Function DeleteInsert投票所M(ByVal ds As DataSet1) As Integer
        Return Me.DeleteInsert共通(ds.投票所M)
    End Function

#End Region

#Region " 投票券Ｔ・投票Ｔ "

    ''' <summary>
    ''' 投票券Ｔ全件取得
    ''' </summary>
    Public Sub Fill投票券T全件(ByVal ds As DataSet1)
        Me.Fill共通(ds.投票券T, "SELECT * FROM 投票券T ORDER BY 投票券番号")
    End Sub

    ''' <summary>
    ''' 投票Ｔ全件取得
    ''' </summary>
    Public Sub Fill投票T(ByVal ds As DataSet1)
        Me.Fill共通(ds.投票T, "SELECT * FROM 投票T ORDER BY 選挙ID, 投票券番号")
    End Sub

    ''' <summary>
    ''' 選挙IDと投票券番号で投票Ｔを取得する（投票済みの確認）
    ''' </summary>
    Public Sub Fill投票TBy選挙ID投票券番号(ByVal ds As DataSet1, ByVal 選挙ID As String, ByVal 投票券番号 As String)
        Me.Fill共通Byパラメータ(ds.投票T, "SELECT * FROM 投票T WHERE 選挙ID=@p0 AND 投票券番号=@p1", 選挙ID, 投票券番号)
    End Sub

    ''' <summary>
    ''' 投票Ｔのインサート
    ''' </summary>
    ''' <returns>作成データ件数</returns>
    Public Function Insert投票T(ByVal 選挙ID As String, ByVal 投票券番号 As String, ByVal 認証日時 As String, _
                                ByVal 投票日時 As DateTime, ByVal インターネット投票フラグ As Integer) As Integer
        ' The INSERT has no column list, so the eight values must follow the table's column order.
        ' 投票日時 binds as DateTime, the flag as Int32, the rest as String, and the last three
        ' columns get empty strings.
        Return Me.ExecuteNonQuery共通("INSERT INTO 投票T VALUES(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)", _
            選挙ID, 投票券番号, 認証日時, 投票日時, インターネット投票フラグ, String.Empty, String.Empty, String.Empty)
    End Function

    ''' <summary>
    ''' 投票Ｔの削除（投票ファイルが書けなかった投票の取消）
    ''' </summary>
    ''' <returns>削除データ件数</returns>
    Public Function Delete投票T(ByVal 選挙ID As String, ByVal 投票券番号 As String) As Integer
        ' Returns 0 when no matching vote exists, so cancelling a vote that was never inserted
        ' does nothing.
        Return Me.ExecuteNonQuery共通("DELETE FROM 投票T WHERE 選挙ID=@p0 AND 投票券番号=@p1", 選挙ID, 投票券番号)
    End Function

    ''' <summary>
    ''' 投票データの初期化（投票券Ｔと投票Ｔを空にする）
    ''' </summary>
    Public Function Delete投票券T投票T() As Integer
        ' Both deletes run in one transaction, so a failure leaves both tables unchanged. Passing
        ' Nothing gives every statement no parameters.
        Return Me.ExecuteNonQuery共通(New String() {"DELETE FROM 投票券T", "DELETE FROM 投票T"}, Nothing)
    End Function

    ''' <summary>
    ''' 全データの初期化。画面を開くのに要るシステムＭだけを残す。
    ''' </summary>
    Public Function DeleteAll() As Integer
        ' システムM is not in the list, so the settings survive. All seven deletes share one
        ' transaction.
        Return Me.ExecuteNonQuery共通(New String() {"DELETE FROM 選挙M", "DELETE FROM 政党M", "DELETE FROM 候補者M", _
            "DELETE FROM 会員M", "DELETE FROM 投票所M", "DELETE FROM 投票券T", "DELETE FROM 投票T"}, Nothing)
    End Function

#End Region

#Region " 共通（パラメータ付き） "

    ''' <summary>
    ''' パラメータ @p0, @p1 … に values を順に渡すコマンドを作る。OleDb は位置で結び付けるので、
    ''' SQL 中の並びも同じ順にする。
    ''' </summary>
    Private Function Createコマンド(ByVal con As IDbConnection, ByVal sql As String, ByVal values() As Object) As IDbCommand
        Dim cmd As IDbCommand = con.CreateCommand()
        cmd.CommandText = sql
        If values IsNot Nothing Then
            For i As Integer = 0 To values.Length - 1
                ' The type comes from the runtime value. DateTime and Integer get their own
                ' DbType, and everything else, including Nothing, is typed String.
                Dim type As DbType = DbType.String
                If TypeOf values(i) Is DateTime Then
                    type = DbType.DateTime
                ElseIf TypeOf values(i) Is Integer Then
                    type = DbType.Int32
                End If
                Me.AddParam(cmd, "@p" & i, type)
                ' Nothing becomes DBNull, so the provider sends SQL NULL. Parameters(i) is the
                ' parameter just added, because parameters are added in index order.
                CType(cmd.Parameters(i), IDbDataParameter).Value = If(values(i), DBNull.Value)
            Next
        End If
        Return cmd
    End Function

    ''' <summary>
    ''' パラメータ付きの SELECT でデータテーブルを取得する。Fill共通と同じく先に空にする。
    ''' </summary>
    Private Sub Fill共通Byパラメータ(ByVal dt As DataTable, ByVal sql As String, ByVal ParamArray values() As Object)
        ' Clearing first means rows from an earlier fill of the same table are replaced, not
        ' merged.
        dt.Clear()
        ' The connection is not opened here, because DataAdapter.Fill opens a closed connection
        ' itself and closes it again.
        Using con As IDbConnection = Me.GetConnection()
            Using cmd As IDbCommand = Me.Createコマンド(con, sql, values)
                Dim adapter As System.Data.Common.DbDataAdapter
                ' IsSqlServer picks the adapter that matches the provider-specific command built
                ' on GetConnection's connection.
                If Me.IsSqlServer Then
                    adapter = New SqlDataAdapter(CType(cmd, SqlCommand))
                Else
                    adapter = New OleDbDataAdapter(CType(cmd, OleDbCommand))
                End If
                adapter.Fill(dt)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' パラメータ付きのコマンドを 1 つ実行する
    ''' </summary>
    ''' <returns>影響を受けた行数</returns>
    Private Function ExecuteNonQuery共通(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        ' The single statement and its values are wrapped as a one-element batch, so single
        ' commands also run inside a transaction.
        Return Me.ExecuteNonQuery共通(New String() {sql}, New Object()() {values})
    End Function

    ''' <summary>
    ''' コマンドを 1 つのトランザクションで順に実行する。どれかが失敗すると全部ロールバックする。
    ''' </summary>
    ''' <param name="sqls">SQL 文</param>
    ''' <param name="values">SQL 文ごとのパラメータ値（Nothing はパラメータなし）</param>
    ''' <returns>影響を受けた行数の合計</returns>
    Private Function ExecuteNonQuery共通(ByVal sqls() As String, ByVal values()() As Object) As Integer
        Dim ret As Integer = 0
        Using con As IDbConnection = Me.GetConnection()
            con.Open()
            ' Disposing the transaction without Commit rolls every command back.
            Using trans As IDbTransaction = con.BeginTransaction()
                For i As Integer = 0 To sqls.Length - 1
                    ' A values array of Nothing gives every command no parameters. Otherwise
                    ' values(i) belongs to sqls(i), so both arrays need the same length.
                    Using cmd As IDbCommand = Me.Createコマンド(con, sqls(i), If(values Is Nothing, Nothing, values(i)))
                        ' Each command is enlisted explicitly, because a command does not join the
                        ' connection's open transaction by itself.
                        cmd.Transaction = trans
                        ret += cmd.ExecuteNonQuery()
                    End Using
                Next
                ' Commit is reached only after every command succeeds. An exception skips it, and
                ' the Using then rolls the commands back.
                trans.Commit()
            End Using
        End Using
        ' The total adds the counts of all commands, so two deletes of 3 and 5 rows return 8.
        Return ret
    End Function

    ''' <summary>
    ''' テーブルを空にしてデータテーブルの行を挿入する（1 トランザクション）。列はデータテーブルの
    ''' 列名で渡すので、データベースの列名と同じであること。
    ''' </summary>
    ''' <returns>挿入した行数</returns>
    Private Function DeleteInsert共通(ByVal dt As DataTable) As Integer
        Dim names As New List(Of String)
        Dim marks As New List(Of String)
        For Each col As DataColumn In dt.Columns
            names.Add(col.ColumnName)
            marks.Add("@p" & marks.Count)
        Next
        ' Placeholders are numbered by column position, so three columns a, b and c give "INSERT
        ' INTO T (a, b, c) VALUES(@p0, @p1, @p2)", which matches the ItemArray order.
        Dim insert As String = String.Format("INSERT INTO {0} ({1}) VALUES({2})", dt.TableName, String.Join(", ", names), String.Join(", ", marks))

        ' The DELETE comes first and takes no parameters, so it is paired with Nothing in values.
        Dim sqls As New List(Of String) From {"DELETE FROM " & dt.TableName}
        Dim values As New List(Of Object()) From {Nothing}
        For Each row As DataRow In dt.Rows
            ' Deleted rows are skipped because their ItemArray cannot be read. Every other row
            ' state, including Unchanged, is inserted.
            If row.RowState <> DataRowState.Deleted Then
                sqls.Add(insert)
                values.Add(row.ItemArray)
            End If
        Next

        Me.ExecuteNonQuery共通(sqls.ToArray(), values.ToArray())
        ' The result leaves out the DELETE, so four rows give five statements and a return of 4.
        ' The total from ExecuteNonQuery共通 is discarded.
        Return sqls.Count - 1
    End Function

#End Region

End Class
