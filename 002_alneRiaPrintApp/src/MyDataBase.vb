' Reads and writes the ticket table 投票券T, the vote table 投票T and the settings table システムM through
' either SqlClient or OleDb. The provider is chosen on every call from the provider name of the
' alneRiaDbConnection entry. Reads go through Fill共通 (fill a table) or Get共通 (one value). Insert,
' update and cancel each build a one-item list of commands for the chosen provider and hand it to
' ExecuteNonQuery共通forSQL or ExecuteNonQuery共通forOLE, which run the list in one transaction and
' sum the affected rows. 投票券新規発行 instead opens its own connection and transaction, so reading the
' highest ticket number and inserting the next one share that transaction.
Imports System.Configuration
Imports System.Transactions
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports System.Windows.Forms

Public Partial Class MyDataBase
    Implements IDisposable

#Region " 定数宣言 "

    ''' <summary>
    ''' Name of the connectionStrings entry: its ConnectionString builds every connection here and
    ''' its ProviderName decides between SqlClient and OleDb in IsSqlServer.
    ''' </summary>
    Private Const CON_CONNECTION As String = "alneRiaDbConnection"

#End Region

#Region " リソース開放 "

    ''' <summary>
    ''' Nothing to release: each method creates and disposes or closes its own connection, so the
    ''' instance itself holds no resources.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose

    End Sub

#End Region

#Region " システムＭ "

    ''' <summary>
    ''' システムＭ取得
    ''' </summary>
    ''' <returns>データセット</returns>
    Public Function FillシステムMDataTable() As DataSet1.システムMDataTable
        Using ds As New DataSet1
            ' Fill共通 clears the table before loading, so every row comes back freshly ordered by
            ' 表示順.
            Me.Fill共通(ds.システムM, "SELECT * FROM システムM ORDER BY 表示順")
            Return ds.システムM
        End Using
    End Function

#End Region

#Region " 投票券Ｔ "

#Region " SELECT "

    ''' <summary>
    ''' 投票券番号キーで投票券Ｔを取得する
    ''' </summary>
    ''' <param name="ds">DataSet1</param>
    ''' <param name="no">投票券番号</param>
    Public Sub Fill投票券TBy投票券番号(ByVal ds As DataSet1, ByVal no As String)
        ' The number is spliced into the SQL as a literal, and each single quote is doubled so it
        ' stays inside that literal, e.g. O'1 becomes 'O''1'. Fill共通 clears ds.投票券T first, so only
        ' the matching rows remain afterwards.
        Fill共通(ds.投票券T, "SELECT * FROM 投票券T WHERE 投票券番号='" & Replace(no, "'", "''") & "'")

    End Sub

    ''' <summary>
    ''' 現在の投票券Tの最大シーケンスを取得する
    ''' </summary>
    ''' <returns>投票券番号</returns>
    Public Function Get投票券TMax投票券番号() As String
        ' On an empty table MAX yields NULL, which Get共通 turns into Nothing, so the caller
        ' receives a Nothing string.
        Return Get共通("SELECT MAX(投票券番号) FROM 投票券T")
    End Function

    ''' <summary>
    ''' 現在の投票券Tの発行枚数を取得する
    ''' </summary>
    ''' <returns>発行枚数</returns>
    Public Function Get投票券T発行枚数() As String
        ' Counts tickets not cancelled. Delete投票券Tby投票券番号 writes the current time as text into
        ' 発券取消日時, so only rows still holding the empty string count as issued. A NULL in that
        ' column matches neither this count nor the cancelled count, since comparisons with NULL
        ' are never true.
        Return Get共通("SELECT COUNT(投票券番号) FROM 投票券T WHERE 発券取消日時=''")
    End Function

    ''' <summary>
    ''' 現在の投票券Tの発券取消枚数を取得する
    ''' </summary>
    ''' <returns>発券取消枚数</returns>
    Public Function Get投票券T発券取消枚数() As String
        ' Counterpart of the issued count: rows whose 発券取消日時 has been stamped by the cancel
        ' method.
        Return Get共通("SELECT COUNT(投票券番号) FROM 投票券T WHERE 発券取消日時<>''")
    End Function

#End Region

#End Region

#Region " 投票Ｔ "

#Region " SELECT "

    ''' <summary>
    ''' 投票券番号をキーに存在検索
    ''' </summary>
    ''' <param name="dataTable">投票Ｔテーブルをラップするデータセットテーブル</param>
    ''' <returns>該当のデータ件数</returns>
    Public Function 投票TFillBy投票券番号(ByVal dataTable As DataSet1.投票TDataTable, ByVal 投票券番号 As String) As Integer
        ' Checked before any connection or command is created, so a missing number fails with an
        ' ArgumentNullException that names the argument.
        If 投票券番号 Is Nothing Then
            Throw New ArgumentNullException("投票券番号")
        End If

        Dim sql As String = "SELECT 選挙ID, 投票券番号, 認証日時, 投票日時, インターネット投票フラグ, 予備１, 予備２, 予備３ FROM 投票T WHERE (投票券番号 = @a)"

        Dim result As Integer = 0

        ' Declared outside the Try so the Finally block can dispose whatever was created before a
        ' failure.
        Dim connection As IDbConnection = Nothing
        Dim command As IDbCommand = Nothing
        Dim adapter As System.Data.Common.DbDataAdapter = Nothing

        Try
            Dim conStr As String = ConfigurationManager.ConnectionStrings(CON_CONNECTION).ConnectionString

            ' Builds the connection, the fixed-length Char(20) parameter, the command and the
            ' adapter for the provider IsSqlServer selects. The rest of the method works only
            ' through the shared interfaces.
            If Me.IsSqlServer Then

                connection = New SqlConnection(conStr)
                command = New SqlCommand(sql, CType(connection, SqlConnection))
                command.Parameters.Add(New SqlParameter("@a", SqlDbType.Char, 20))
                adapter = New SqlDataAdapter(CType(command, SqlCommand))

            Else

                connection = New OleDbConnection(conStr)
                command = New OleDbCommand(sql, CType(connection, OleDbConnection))
                command.Parameters.Add(New OleDbParameter("@a", OleDbType.Char, 20))
                adapter = New OleDbDataAdapter(CType(command, OleDbCommand))

            End If

            command.CommandText = sql
            command.Parameters("@a").value = 投票券番号
            ' The adapter opens the closed connection itself, adds the matching rows to dataTable
            ' (which is not cleared here) and closes the connection again. The count of rows added
            ' is returned, 0 when no vote row has this number.
            result = adapter.Fill(dataTable)

        Catch ex As Exception
            ' A bare Throw rethrows with the original stack trace, and the Finally block still
            ' disposes the command and the connection.
            Throw
        Finally
            If command IsNot Nothing Then
                command.Dispose()
            End If
            If connection IsNot Nothing Then
                connection.Dispose()
            End If
        End Try

        Return result
    End Function

#End Region

#End Region

#Region " INSERT "

    ''' <summary>
    ''' 投票券Ｔの新規データを作成する
    ''' </summary>
    ''' <returns>採番された投票券番号</returns>
    Public Function 投票券新規発行(ByVal voteCount As Integer) As String
        ' Used when the table is empty: MAX returns NULL, the check below is skipped, and the
        ' first ticket gets 0000001.
        Dim max As String = "0000001"

        Using connection As IDbConnection = GetConnection()
            connection.Open()

            ' The read of the current maximum and the insert share one connection and one local
            ' transaction. If anything throws before Commit, disposing the transaction rolls the
            ' insert back.
            Using trans As IDbTransaction = connection.BeginTransaction()

                Using cmd As IDbCommand = connection.CreateCommand()

                    cmd.CommandText = "SELECT MAX(投票券番号) FROM 投票券T"
                    ' A command on a connection with a pending local transaction must be given
                    ' that transaction, otherwise the provider refuses to execute it.
                    cmd.Transaction = trans

                    '最大の投票券番号の取得
                    Dim ret = cmd.ExecuteScalar()

                    If ret IsNot Nothing AndAlso Not IsDBNull(ret) Then
                        ' The stored number may carry trailing spaces from the fixed-length
                        ' column, so it is trimmed before conversion. For example "0000041   "
                        ' gives 41 + 1 = 42, formatted by "d7" as "0000042" (zero-padded to at
                        ' least seven digits).
                        max = (CInt(ret.TrimEnd()) + 1).ToString("d7")
                    End If

                End Using

                ' VALUES lists no column names, so the eight parameters are matched to 投票券T's
                ' columns purely by position and must follow the table's column order.
                Dim insert_command As String = "INSERT INTO 投票券T VALUES(@a, @b, @c, @d, @e, @f, @g, @h)"

                Using cmd As IDbCommand = connection.CreateCommand()

                    With cmd

                        .CommandText = insert_command
                        .Transaction = trans

                        .Parameters.Clear()
                        ' AddParam makes each parameter through the command, so it belongs to the
                        ' same provider as the connection. The sizes follow the widths used in
                        ' Insert投票券T.
                        Me.AddParam(cmd, "@a", DbType.AnsiStringFixedLength, 20)
                        Me.AddParam(cmd, "@b", DbType.Int32)
                        Me.AddParam(cmd, "@c", DbType.Int32)
                        Me.AddParam(cmd, "@d", DbType.DateTime)
                        Me.AddParam(cmd, "@e", DbType.AnsiString, 50)
                        Me.AddParam(cmd, "@f", DbType.AnsiString, 50)
                        Me.AddParam(cmd, "@g", DbType.AnsiString, 50)
                        Me.AddParam(cmd, "@h", DbType.AnsiString, 25)

                        .Parameters("@a").Value = max
                        .Parameters("@b").Value = voteCount
                        ' A new ticket starts with issue count 1 and the local current time. Its
                        ' station code comes from the loaded system settings, and the last three
                        ' text columns are empty.
                        .Parameters("@c").Value = 1
                        .Parameters("@d").Value = Now
                        .Parameters("@e").Value = MyProperty.システムＭ.投票所コード
                        .Parameters("@f").Value = String.Empty
                        .Parameters("@g").Value = String.Empty
                        .Parameters("@h").Value = String.Empty

                        .ExecuteNonQuery()
                    End With

                End Using
                trans.Commit()

            End Using
        End Using

        ' Returned only after Commit succeeded, so the caller gets the number that was actually
        ' stored.
        Return max

    End Function

    ''' <summary>
    ''' Returns an unopened connection for the provider chosen by IsSqlServer; the caller owns it
    ''' and must open and dispose it.
    ''' </summary>
    Private Function GetConnection() As IDbConnection

        Dim conStr As String = ConfigurationManager.ConnectionStrings(CON_CONNECTION).ConnectionString
        Dim connection As IDbConnection

        If Me.IsSqlServer Then
            connection = New SqlConnection(conStr)
        Else
            connection = New OleDbConnection(conStr)
        End If

        Return connection

    End Function

    ''' <summary>
    ''' Integer.MinValue marks an omitted length, so Size is set only when a length is passed.
    ''' DateTime is not mapped through DbType; it is set as SqlDbType.DateTime or OleDbType.Date on
    ''' the provider parameter. That cast assumes cmd belongs to the provider IsSqlServer reports,
    ''' which holds for commands created from GetConnection.
    ''' </summary>
    Private Sub AddParam(ByVal cmd As IDbCommand, ByVal name As String, ByVal DbType As DbType, Optional ByVal length As Integer = Integer.MinValue)
        With cmd
            Dim param As IDbDataParameter = .CreateParameter
            param.ParameterName = name
            If DbType = Data.DbType.DateTime Then
                If Me.IsSqlServer Then
                    CType(param, SqlParameter).SqlDbType = SqlDbType.DateTime
                Else
                    CType(param, OleDbParameter).OleDbType = OleDbType.Date
                End If
            Else
                param.DbType = DbType
            End If
            If length > Integer.MinValue Then
                param.Size = length
            End If
            .Parameters.Add(param)
        End With
    End Sub

    ''' <summary>
    ''' 投票券Ｔのインサート
    ''' </summary>
    ''' <param name="_投票券番号">投票券番号</param>
    ''' <param name="_投票数">投票数</param>
    ''' <param name="_発行回数">発行回数</param>
    ''' <param name="_投票券発行日時">投票券発行日時</param>
    ''' <param name="_予備１">予備１</param>
    ''' <param name="_予備２">予備２</param>
    ''' <param name="_予備３">予備３</param>
    ''' <returns>作成データ件数</returns>
    Public Function Insert投票券T(ByVal _投票券番号 As String, _
                                   ByVal _投票数 As Integer, _
                                    ByVal _発行回数 As Integer, _
                                     ByVal _投票券発行日時 As DateTime, _
                                      ByVal _予備１ As String, _
                                       ByVal _予備２ As String, _
                                        ByVal _予備３ As String) As Integer

        ' Inserts one ticket row from the given values, with the eighth column set to the empty
        ' string. The single command goes, as a one-item list, to the provider's common executor,
        ' and its affected-row count (1 when the row is written) is returned.
        Dim result As Integer = 0

        Dim insert_command As String = "INSERT INTO 投票券T VALUES(@a, @b, @c, @d, @e, @f, @g, @h)"

        If Me.IsSqlServer Then

            Dim cmds As New List(Of SqlCommand)

            Using cmd As New SqlCommand()

                cmd.CommandText = insert_command

                cmd.Parameters.Clear()
                cmd.Parameters.Add(New SqlParameter("@a", SqlDbType.Char, 20))
                cmd.Parameters.Add(New SqlParameter("@b", SqlDbType.Int))
                cmd.Parameters.Add(New SqlParameter("@c", SqlDbType.Int))
                cmd.Parameters.Add(New SqlParameter("@d", SqlDbType.DateTime))
                cmd.Parameters.Add(New SqlParameter("@e", SqlDbType.VarChar, 50))
                cmd.Parameters.Add(New SqlParameter("@f", SqlDbType.VarChar, 50))
                cmd.Parameters.Add(New SqlParameter("@g", SqlDbType.VarChar, 50))
                cmd.Parameters.Add(New SqlParameter("@h", SqlDbType.VarChar, 25))

                cmd.Parameters("@a").Value = _投票券番号
                cmd.Parameters("@b").Value = _投票数
                cmd.Parameters("@c").Value = _発行回数
                cmd.Parameters("@d").Value = _投票券発行日時
                cmd.Parameters("@e").Value = _予備１
                cmd.Parameters("@f").Value = _予備２
                cmd.Parameters("@g").Value = _予備３
                cmd.Parameters("@h").Value = String.Empty

                cmds.Add(cmd)
            End Using
            ' The executor attaches the connection, runs the list inside a TransactionScope and
            ' returns the summed row count.
            result = Me.ExecuteNonQuery共通forSQL(cmds)

        Else

            Dim cmds As New List(Of OleDbCommand)

            Dim cmd As New OleDbCommand

            cmd.CommandText = insert_command

            cmd.Parameters.Clear()
            cmd.Parameters.Add(New OleDbParameter("@a", OleDbType.Char, 20))
            cmd.Parameters.Add(New OleDbParameter("@b", OleDbType.Integer))
            cmd.Parameters.Add(New OleDbParameter("@c", OleDbType.Integer))
            cmd.Parameters.Add(New OleDbParameter("@d", OleDbType.Date))
            cmd.Parameters.Add(New OleDbParameter("@e", OleDbType.VarChar, 50))
            cmd.Parameters.Add(New OleDbParameter("@f", OleDbType.VarChar, 50))
            cmd.Parameters.Add(New OleDbParameter("@g", OleDbType.VarChar, 50))
            cmd.Parameters.Add(New OleDbParameter("@h", OleDbType.VarChar, 25))

            cmd.Parameters("@a").Value = _投票券番号
            cmd.Parameters("@b").Value = _投票数
            cmd.Parameters("@c").Value = _発行回数
            cmd.Parameters("@d").Value = _投票券発行日時
            cmd.Parameters("@e").Value = _予備１
            cmd.Parameters("@f").Value = _予備２
            cmd.Parameters("@g").Value = _予備３
            cmd.Parameters("@h").Value = String.Empty

            ' No connection or transaction is set here; ExecuteNonQuery共通forOLE attaches both
            ' before running the command.
            cmds.Add(cmd)

            result = Me.ExecuteNonQuery共通forOLE(cmds)

        End If

        Return result

    End Function

#End Region

#Region " UPDATE "

    ''' <summary>
    ''' 投票券Ｔのアップデート
    ''' </summary>
    ''' <param name="_投票券番号">投票券番号</param>
    ''' <returns>作成データ件数</returns>
    Public Function Update投票券Tby投票券番号(ByVal _投票券発行日時 As DateTime, _
                                                   ByVal _発行回数 As Integer, _
                                                    ByVal _投票券番号 As String) As Integer

        ' Overwrites the issue time and issue count of the ticket with the given number. Returns
        ' the affected-row count, 0 when no row has that number.
        Dim result As Integer = 0

        Dim update_command As String = _
            "UPDATE 投票券T SET " & _
                "投票券発行日時=@a, " & _
                "発行回数=@b " & _
                "WHERE 投票券番号=@c"

        If Me.IsSqlServer Then

            Dim cmds As New List(Of SqlCommand)

            Using cmd As New SqlCommand()

                cmd.CommandText = update_command

                cmd.Parameters.Clear()
                cmd.Parameters.Add(New SqlParameter("@a", SqlDbType.DateTime))
                cmd.Parameters.Add(New SqlParameter("@b", SqlDbType.Int))
                cmd.Parameters.Add(New SqlParameter("@c", SqlDbType.Char, 20))

                cmd.Parameters("@a").Value = _投票券発行日時
                cmd.Parameters("@b").Value = _発行回数
                cmd.Parameters("@c").Value = _投票券番号

                cmds.Add(cmd)
            End Using

            result = Me.ExecuteNonQuery共通forSQL(cmds)

        Else

            Dim cmds As New List(Of OleDbCommand)

            Dim cmd As New OleDbCommand

            cmd.CommandText = update_command

            cmd.Parameters.Clear()
            cmd.Parameters.Add(New OleDbParameter("@a", OleDbType.Date))
            cmd.Parameters.Add(New OleDbParameter("@b", OleDbType.Integer))
            cmd.Parameters.Add(New OleDbParameter("@c", OleDbType.Char, 20))

            cmd.Parameters("@a").Value = _投票券発行日時
            cmd.Parameters("@b").Value = _発行回数
            cmd.Parameters("@c").Value = _投票券番号

            cmds.Add(cmd)
            result = Me.ExecuteNonQuery共通forOLE(cmds)

        End If

        Return result

    End Function

#End Region

#Region " DELETE "

    ''' <summary>
    ''' 投票券Ｔの削除（発券取消）
    ''' </summary>
    ''' <param name="_投票券番号">投票券番号</param>
    ''' <returns>作成データ件数</returns>
    Public Function Delete投票券Tby投票券番号(ByVal _投票券番号 As String) As Integer

        ' Cancels a ticket without removing the row: 発券取消日時 receives the current time as text,
        ' which moves the ticket from the issued count to the cancelled count. The text comes from
        ' Date.Now.ToString(), so its format follows the current culture and has to fit
        ' VarChar(25).
        Dim result As Integer = 0

        Dim update_command As String = _
            "UPDATE 投票券T SET " & _
                "発券取消日時=@a " & _
                "WHERE 投票券番号=@b"

        If Me.IsSqlServer Then

            Dim cmds As New List(Of SqlCommand)

            Using cmd As New SqlCommand()

                cmd.CommandText = update_command

                cmd.Parameters.Clear()
                cmd.Parameters.Add(New SqlParameter("@a", SqlDbType.VarChar, 25))
                cmd.Parameters.Add(New SqlParameter("@b", SqlDbType.Char, 20))

                cmd.Parameters("@a").Value = Date.Now.ToString()
                cmd.Parameters("@b").Value = _投票券番号

                cmds.Add(cmd)
            End Using
            result = Me.ExecuteNonQuery共通forSQL(cmds)

        Else

            Dim cmds As New List(Of OleDbCommand)

            Dim cmd As New OleDbCommand

            cmd.CommandText = update_command

            cmd.Parameters.Clear()
            cmd.Parameters.Add(New OleDbParameter("@a", OleDbType.VarChar, 25))
            cmd.Parameters.Add(New OleDbParameter("@b", OleDbType.Char, 20))

            cmd.Parameters("@a").Value = Date.Now.ToString()
            cmd.Parameters("@b").Value = _投票券番号

            cmds.Add(cmd)

            result = Me.ExecuteNonQuery共通forOLE(cmds)

        End If

        Return result

    End Function

#End Region


#Region " ExecuteNonQuery 共通 "

    ''' <summary>
    ''' DBへの接続がSQL鯖かどうか
    ''' </summary>
    Private Function IsSqlServer() As Boolean

        '接続先DB種別
        If ConfigurationManager.ConnectionStrings(CON_CONNECTION).ProviderName = "System.Data.OleDb" Then

            ' Only the exact provider name System.Data.OleDb selects OLE DB; any other name,
            ' including an empty one, is treated as SQL Server. The configuration is read again on
            ' every call.
            Return False

        Else

            Return True

        End If

    End Function

    ''' <summary>
    ''' データテーブルにデータを取得します。 
    ''' </summary>
    ''' <param name="dt">データテーブル</param>
    ''' <param name="sql">sqlコマンド</param>
    Private Sub Fill共通(ByVal dt As DataTable, ByVal sql As String)

        ' Clearing first makes each fill replace the table's rows instead of adding to them.
        dt.Clear()

        If Me.IsSqlServer Then

            Using sqlCon As New SqlConnection

                'コネクションを文字列で設定
                sqlCon.ConnectionString = ConfigurationManager.ConnectionStrings(CON_CONNECTION).ConnectionString
                'コネクションを開く
                sqlCon.Open()
                ' The connection is already open, so the adapter leaves it open and the Using
                ' block closes it.
                Dim myDa As New SqlDataAdapter(sql, sqlCon)
                myDa.Fill(dt)

            End Using

        Else

            Using OleDbCon As New OleDbConnection

                'コネクションを文字列で設定
                OleDbCon.ConnectionString = ConfigurationManager.ConnectionStrings(CON_CONNECTION).ConnectionString
                'コネクションを開く
                OleDbCon.Open()
                Dim myDa As New OleDbDataAdapter(sql, OleDbCon)
                myDa.Fill(dt)

            End Using

        End If

    End Sub

    ''' <summary>
    ''' データが1件のみ存在する時のコマンドを実行します。 
    ''' </summary>
    Private Function Get共通(ByVal sql As String) As Object
        Dim result As Object = Nothing
        If Me.IsSqlServer Then
            Using sqlCon As New SqlConnection
                'コネクションを文字列で設定
                sqlCon.ConnectionString = ConfigurationManager.ConnectionStrings(CON_CONNECTION).ConnectionString
                'コネクションを開く
                sqlCon.Open()
                Using sqlComm As New SqlCommand
                    sqlComm.Connection = sqlCon
                    sqlComm.CommandText = sql
                    ' ExecuteScalar returns the first column of the first row, or Nothing when the
                    ' query returns no rows.
                    result = sqlComm.ExecuteScalar()
                End Using
            End Using
        Else
            Using OleDbCon As New OleDbConnection
                'コネクションを文字列で設定
                OleDbCon.ConnectionString = ConfigurationManager.ConnectionStrings(CON_CONNECTION).ConnectionString
                'コネクションを開く
                OleDbCon.Open()
                Using OleDbComm As New OleDbCommand
                    OleDbComm.Connection = OleDbCon
                    OleDbComm.CommandText = sql
                    result = OleDbComm.ExecuteScalar()
                End Using
            End Using
        End If

        ' A database NULL is also turned into Nothing, so callers check a single empty case.
        If Not IsDBNull(result) Then
            Return result
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' データを返さないコマンドを実行します。 
    ''' </summary>
    ''' <param name="commands">sql文</param>
    ''' <returns>影響を受けた行数</returns>
    Private Function ExecuteNonQuery共通forSQL(ByVal commands As List(Of SqlCommand)) As Integer

        Dim ret As Integer = 0

        ' The connection is opened inside the scope and so enlists in it. Complete is reached only
        ' if every command succeeded; otherwise leaving the scope rolls all of them back.
        Using myTransaction As New TransactionScope
            Using SqlCon As New SqlConnection

                'コネクションを文字列で設定
                SqlCon.ConnectionString = ConfigurationManager.ConnectionStrings(CON_CONNECTION).ConnectionString

                'コネクションを開く（DBに接続）
                SqlCon.Open()

                ' Each command gets the shared connection, is disposed right after it runs, and
                ' adds its affected-row count to ret.
                For Each sqlComm As SqlCommand In commands

                    Using sqlComm

                        'SQLとコネクションを渡す
                        sqlComm.Connection = SqlCon

                        'SQLを実行
                        ret = ret + sqlComm.ExecuteNonQuery()

                    End Using

                Next

            End Using

            myTransaction.Complete()
        End Using

        Return ret

    End Function

    ''' <summary>
    ''' データを返さないコマンドを実行します。 
    ''' </summary>
    ''' <param name="commands">sql文</param>
    ''' <returns>影響を受けた行数</returns>
    Private Function ExecuteNonQuery共通forOLE(ByVal commands As List(Of OleDbCommand)) As Integer

        ' Runs the commands in list order on one connection under one local OleDbTransaction and
        ' sums their affected rows. Once the transaction has begun, any failure rolls back all the
        ' commands and rethrows, and the connection is closed either way.
        Dim ret As Integer = 0

        Dim OleDbCon As New OleDbConnection

        'コネクションを文字列で設定
        OleDbCon.ConnectionString = ConfigurationManager.ConnectionStrings(CON_CONNECTION).ConnectionString

        'コネクションを開く（DBに接続）
        OleDbCon.Open()

        'トランザクションの開始
        Dim OleDbTrn As OleDbTransaction = OleDbCon.BeginTransaction()

        Try

            ' Commands arrive without a connection or transaction, so both are attached before
            ' each one executes.
            For Each OleDbComm As OleDbCommand In commands

                'SQLとコネクションを渡す
                OleDbComm.Connection = OleDbCon

                'SQLとトランザクションを渡す
                OleDbComm.Transaction = OleDbTrn

                'SQLを実行
                ret = ret + OleDbComm.ExecuteNonQuery()

            Next

            'トランザクションをコミット
            OleDbTrn.Commit()

        Catch ex As Exception

            'トランザクションをロールバック
            OleDbTrn.Rollback()

            '例外をスロー
            Throw ex

        Finally

            'コネクションを閉じる
            OleDbCon.Close()

        End Try

        Return ret

    End Function

#End Region


End Class
