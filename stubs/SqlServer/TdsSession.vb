' Stands in for Microsoft SQL Server: one client connection of the TDS listener. It answers what
' SqlClient sends (PRELOGIN, LOGIN7, SQL batch, RPC sp_executesql, transaction-manager requests,
' ATTENTION) and runs the SQL text unchanged on its own SQLite connection.

''' <summary>
''' One TDS 7.4 connection. Requests are read whole and answered whole, split into packets of the
''' negotiated size. Result sets are read completely before they are sent so that each column's
''' TDS type can follow its declared type (int: INTN, datetime: DATETIMN, else NVARCHAR) or, for an
''' expression without one, its values.
''' </summary>
Public Class TdsSession

    ' Japanese_CI_AS: LCID 0x0411, case, kana and width insensitive; VARCHAR data is code page 932.
    Private Shared ReadOnly Collation As Byte() = {&H11, &H4, &HD0, &H0, &H0}
    Private Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private Const DoneMore As Integer = &H1, DoneError As Integer = &H2, DoneCount As Integer = &H10

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly db As SqliteConnection
    Private packetSize As Integer = 4096
    Private inTransaction As Boolean
    Private transactionId As Long
    ' The tokens of the response being built.
    Private w As BinaryWriter

    Public Sub New(ByVal client As TcpClient, ByVal connectionString As String)
        Me.client = client
        client.NoDelay = True
        stream = client.GetStream()
        db = New SqliteConnection(connectionString)
    End Sub

    Public Sub Run()
        Try
            db.Open()
            Exec("PRAGMA busy_timeout=30000")
            Do
                Dim type As Integer = 0, status As Integer = 0
                Dim data As Byte() = ReadMessage(type, status)
                If data Is Nothing Then Exit Do
                ' RESETCONNECTION: a pooled connection starts again without an open transaction.
                If (status And &H8) <> 0 AndAlso inTransaction Then Exec("ROLLBACK") : inTransaction = False
                w = New BinaryWriter(New MemoryStream())
                Dim nextPacketSize As Integer = packetSize
                Select Case type
                    Case 18 : PreLogin()
                    Case 16 : nextPacketSize = Login(data)
                    Case 1 : Batch(data)
                    Case 3 : Rpc(data)
                    Case 14 : TransactionRequest(data)
                    Case 6 : Done(&HFD, &H20, 0, 0) ' ATTENTION: acknowledged, nothing is running
                    Case Else : Fail(New NotSupportedException("TDS packet type " & type), "") : Done(&HFD, DoneError, 0, 0)
                End Select
                Send(CType(w.BaseStream, MemoryStream).ToArray())
                packetSize = nextPacketSize
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.WriteLine("{0:s} connection closed: {1}", Now, ex)
        Finally
            db.Dispose()
            client.Close()
        End Try
    End Sub

#Region " Packets "

    ''' <summary>One message: the packets up to the one marked end of message. Nothing at end of stream.</summary>
    Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadExact(header) Then Return Nothing
            type = header(0)
            status = status Or header(1)
            Dim body(CInt(header(2)) * 256 + header(3) - 9) As Byte
            If Not ReadExact(body) Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadExact(ByVal buffer As Byte()) As Boolean
        Dim got As Integer = 0
        While got < buffer.Length
            Dim n As Integer = stream.Read(buffer, got, buffer.Length - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Sends a tabular response, split into packets of the negotiated size.</summary>
    Private Sub Send(ByVal data As Byte())
        Dim offset As Integer = 0, id As Integer = 1
        Do
            Dim n As Integer = Math.Min(packetSize - 8, data.Length - offset)
            Dim packet(n + 7) As Byte
            packet(0) = 4
            packet(1) = If(offset + n >= data.Length, 1, 0)
            packet(2) = (n + 8) >> 8
            packet(3) = (n + 8) And 255
            packet(6) = id And 255
            Buffer.BlockCopy(data, offset, packet, 8, n)
            stream.Write(packet, 0, packet.Length)
            offset += n
            id += 1
        Loop While offset < data.Length
    End Sub

    ''' <summary>Start of the data after ALL_HEADERS (0 when there are none).</summary>
    Private Shared Function SkipHeaders(ByVal data As Byte()) As Integer
        Dim total As Integer = If(data.Length >= 4, BitConverter.ToInt32(data, 0), 0)
        Return If(total >= 4 AndAlso total <= data.Length, total, 0)
    End Function

#End Region

#Region " Login "

    ''' <summary>VERSION, ENCRYPTION (ENCRYPT_NOT_SUP), INSTOPT and MARS (off).</summary>
    Private Sub PreLogin()
        Dim ids As Byte() = {0, 1, 2, 4}
        Dim values As Byte()() = {New Byte() {12, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim offset As Integer = ids.Length * 5 + 1
        For i As Integer = 0 To ids.Length - 1
            w.Write(ids(i))
            w.Write(New Byte() {CByte(offset >> 8), CByte(offset And 255), 0, CByte(values(i).Length)})
            offset += values(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each value As Byte() In values
            w.Write(value)
        Next
    End Sub

    ''' <summary>Accepts any login; returns the packet size to use from the next message on.</summary>
    Private Function Login(ByVal data As Byte()) As Integer
        ' Any user name and password are accepted here, and the requested database is neither
        ' checked nor opened; its name is only echoed back. SQL Server refuses a wrong login or an
        ' unknown database with an error.
        Dim requested As Integer = BitConverter.ToInt32(data, 8)
        Dim size As Integer = If(requested >= 512 AndAlso requested <= 32767, requested, packetSize)
        Dim database As String = Encoding.Unicode.GetString(data, BitConverter.ToUInt16(data, 68), BitConverter.ToUInt16(data, 70) * 2)
        EnvChange(1, BV(If(database = "", "master", database)), BV("master"))
        EnvChange(7, BB(Collation), BB(New Byte() {}))
        EnvChange(2, BV("us_english"), BV(""))
        ' LOGINACK: SQL interface, TDS 7.4, program name and version 12.0.2000.
        Token(&HAD, Cat(New Byte() {1, &H74, 0, 0, 4}, BV("Microsoft SQL Server"), New Byte() {12, 0, 7, &HD0}))
        EnvChange(4, BV(size.ToString()), BV(packetSize.ToString()))
        Done(&HFD, 0, 0, 0)
        Return size
    End Function

#End Region

#Region " Requests "

    Private Sub Batch(ByVal data As Byte())
        Dim start As Integer = SkipHeaders(data)
        ' The batch text goes to SQLite exactly as sent, with no translation from T-SQL. Syntax
        ' only SQL Server knows, such as TOP or GETDATE(), fails here with an error.
        Dim ok As Boolean = Execute(Encoding.Unicode.GetString(data, start, data.Length - start), New List(Of SqliteParameter), &HFD)
        Done(&HFD, If(ok, 0, DoneError), 0, 0)
    End Sub

    ''' <summary>
    ''' RPC requests: sp_executesql (ProcID 10) runs its statement with the parameters after the
    ''' statement and its declarations, bound by name. Other procedures are refused.
    ''' </summary>
    Private Sub Rpc(ByVal data As Byte())
        Dim pos As Integer = SkipHeaders(data)
        While pos < data.Length
            Dim nameLength As Integer = BitConverter.ToUInt16(data, pos)
            Dim procedure As String
            If nameLength = &HFFFF Then
                procedure = BitConverter.ToUInt16(data, pos + 2).ToString()
                pos += 4
            Else
                procedure = Encoding.Unicode.GetString(data, pos + 2, nameLength * 2).ToLowerInvariant()
                pos += 2 + nameLength * 2
            End If
            pos += 2 ' option flags
            Dim values As New List(Of KeyValuePair(Of String, Object))
            While pos < data.Length AndAlso data(pos) <> &HFF
                Dim name As String = Encoding.Unicode.GetString(data, pos + 1, data(pos) * 2)
                pos += 2 + data(pos) * 2 ' name and status flags
                values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(data, pos)))
            End While
            If pos < data.Length Then pos += 1 ' separator before the next RPC

            Dim ok As Boolean = False
            If (procedure = "10" OrElse procedure = "sp_executesql") AndAlso values.Count > 0 Then
                Dim parameters = values.Skip(2).Select(Function(p) New SqliteParameter(p.Key, Bindable(p.Value))).ToList()
                ok = Execute(CStr(values(0).Value), parameters, &HFF)
            Else
                ' Only sp_executesql is carried out. A call to any other procedure, including SQL
                ' Server's own system procedures, comes back as an error.
                Fail(New NotSupportedException("procedure " & procedure & " is not supported"), "")
            End If
            If ok Then
                w.Write(CByte(&H79)) ' RETURNSTATUS
                w.Write(0)
            End If
            Done(&HFE, If(pos < data.Length, DoneMore, 0) Or If(ok, 0, DoneError), 0, 0)
        End While
    End Sub

    ''' <summary>BeginTransaction (5), Commit (7) and Rollback (8): one SQLite transaction per connection.</summary>
    Private Sub TransactionRequest(ByVal data As Byte())
        Dim pos As Integer = SkipHeaders(data)
        Dim request As Integer = BitConverter.ToUInt16(data, pos)
        Dim ok As Boolean = True
        Try
            Select Case request
                Case 5
                    BeginTransaction()
                Case 7, 8
                    Dim flagsAt As Integer = pos + 3 + data(pos + 2) * 2
                    If inTransaction Then Exec(If(request = 7, "COMMIT", "ROLLBACK"))
                    inTransaction = False
                    EnvChange(If(request = 7, 9, 10), BB(New Byte() {}), BB(BitConverter.GetBytes(transactionId)))
                    ' fBeginXact: a new transaction starts at once.
                    If flagsAt < data.Length AndAlso (data(flagsAt) And 1) = 1 Then BeginTransaction()
                Case Else
                    Throw New NotSupportedException("transaction manager request " & request)
            End Select
        Catch ex As Exception
            Fail(ex, "")
            ok = False
        End Try
        Done(&HFD, If(ok, 0, DoneError), 0, 0)
    End Sub

    Private Sub BeginTransaction()
        ' IMMEDIATE takes the write lock at once, so two writers wait rather than deadlock.
        If Not inTransaction Then Exec("BEGIN IMMEDIATE")
        inTransaction = True
        transactionId += 1
        EnvChange(8, BB(BitConverter.GetBytes(transactionId)), BB(New Byte() {}))
    End Sub

    Private Sub Exec(ByVal sql As String)
        Using cmd As SqliteCommand = db.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

#End Region

#Region " Statements and results "

    ''' <summary>
    ''' Runs the SQL (one or more statements) and writes its result sets and row counts, each
    ''' ended by doneToken (DONE, or DONEINPROC inside an RPC). An error becomes an ERROR token.
    ''' </summary>
    Private Function Execute(ByVal sql As String, ByVal parameters As List(Of SqliteParameter), ByVal doneToken As Integer) As Boolean
        Try
            Using cmd As SqliteCommand = db.CreateCommand()
                cmd.CommandText = sql
                parameters.ForEach(Sub(p) cmd.Parameters.Add(p))
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    ' RecordsAffected sums the changes of the statements run so far.
                    Dim counted As Integer = 0, results As Integer = 0
                    Do
                        If reader.FieldCount > 0 Then
                            counted = CountDone(doneToken, reader.RecordsAffected, counted, False)
                            WriteResult(reader, doneToken)
                            results += 1
                        End If
                    Loop While reader.NextResult()
                    CountDone(doneToken, reader.RecordsAffected, counted, results = 0)
                End Using
            End Using
            Return True
        Catch ex As Exception
            Fail(ex, sql)
            Done(doneToken, DoneMore Or DoneError, 0, 0)
            Return False
        End Try
    End Function

    Private Function CountDone(ByVal doneToken As Integer, ByVal affected As Integer, ByVal counted As Integer, ByVal always As Boolean) As Integer
        Dim n As Integer = Math.Max(affected, 0) - counted
        If n > 0 OrElse always Then Done(doneToken, DoneMore Or DoneCount, &HC3, n)
        Return counted + Math.Max(n, 0)
    End Function

    Private Sub WriteResult(ByVal reader As SqliteDataReader, ByVal doneToken As Integer)
        Dim n As Integer = reader.FieldCount
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim values(n - 1) As Object
            For i As Integer = 0 To n - 1
                Try
                    values(i) = reader.GetValue(i)
                Catch ex As Exception
                    values(i) = reader.GetString(i) ' e.g. text in a datetime column that isn't a date
                End Try
            Next
            rows.Add(values)
        End While

        ' COLMETADATA: user type, flags (nullable), TYPE_INFO, name.
        Dim kinds(n - 1) As Char
        w.Write(CByte(&H81))
        w.Write(CUShort(n))
        For i As Integer = 0 To n - 1
            Dim c As Integer = i
            kinds(i) = Kind(reader.GetDataTypeName(i), rows.Select(Function(r) r(c)).Where(Function(v) Not IsDBNull(v)).ToList())
            w.Write(0)
            ' Every column is flagged nullable here, whether or not it is declared NOT NULL. SQL
            ' Server reports each column's real nullability.
            w.Write(CUShort(1))
            Select Case kinds(i)
                Case "I"c : w.Write(New Byte() {&H26, 4})
                Case "L"c : w.Write(New Byte() {&H26, 8})
                Case "D"c : w.Write(New Byte() {&H6F, 8})
                Case "F"c : w.Write(New Byte() {&H6D, 8})
                Case "T"c : w.Write(New Byte() {&H68, 1})
                Case "B"c : w.Write(CByte(&HA5)) : w.Write(CUShort(8000))
                Case "M"c : w.Write(CByte(&HE7)) : w.Write(UShort.MaxValue) : w.Write(Collation)
                Case Else : w.Write(CByte(&HE7)) : w.Write(CUShort(8000)) : w.Write(Collation)
            End Select
            Dim name As String = reader.GetName(i)
            w.Write(BV(If(name.Length > 128, name.Substring(0, 128), name)))
        Next
        For Each values As Object() In rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To n - 1
                WriteValue(kinds(i), values(i))
            Next
        Next
        Done(doneToken, DoneMore Or DoneCount, &HC1, rows.Count)
    End Sub

    ''' <summary>
    ''' The TDS type of a column: I int, L bigint, D datetime, F float, T bit, B varbinary,
    ''' S nvarchar(4000), M nvarchar(max). Values that don't fit the declared type go as text.
    ''' </summary>
    Private Shared Function Kind(ByVal declared As String, ByVal values As List(Of Object)) As Char
        Dim d As String = If(declared, "").ToLowerInvariant()
        Dim k As Char
        If d.Contains("date") OrElse d.Contains("time") Then
            k = "D"c
        ElseIf d.Contains("char") OrElse d.Contains("text") OrElse d.Contains("clob") Then
            k = "S"c
        ElseIf d.Contains("bit") OrElse d.Contains("bool") Then
            k = "T"c
        ElseIf d.Contains("int") Then
            k = "I"c
        ElseIf {"real", "floa", "doub", "dec", "num", "money"}.Any(Function(s) d.Contains(s)) Then
            k = "F"c
        ElseIf d.Contains("blob") OrElse d.Contains("binary") Then
            k = "B"c
        ElseIf values.Count = 0 Then
            k = "S"c
        Else ' an expression such as COUNT(*) or MAX(x): by its value
            Dim v As Object = values(0)
            k = If(TypeOf v Is DateTime, "D"c, If(IsInteger(v), "I"c, If(IsNumber(v), "F"c, If(TypeOf v Is Byte(), "B"c, "S"c))))
        End If
        Select Case k
            Case "D"c
                If Not values.All(Function(v) TypeOf v Is DateTime) Then k = "S"c
            Case "I"c, "T"c
                If Not values.All(AddressOf IsInteger) Then
                    k = If(values.All(AddressOf IsNumber), "F"c, "S"c)
                ElseIf k = "I"c AndAlso (d.Contains("bigint") OrElse values.Any(Function(v) Convert.ToInt64(v) > Integer.MaxValue OrElse Convert.ToInt64(v) < Integer.MinValue)) Then
                    k = "L"c
                End If
            Case "F"c
                If Not values.All(AddressOf IsNumber) Then k = "S"c
            Case "B"c
                If Not values.All(Function(v) TypeOf v Is Byte()) Then k = "S"c
        End Select
        If k = "S"c AndAlso values.Any(Function(v) ToText(v).Length > 4000) Then k = "M"c
        Return k
    End Function

    Private Shared Function IsInteger(ByVal v As Object) As Boolean
        Return TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is Boolean
    End Function

    Private Shared Function IsNumber(ByVal v As Object) As Boolean
        Return IsInteger(v) OrElse TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal
    End Function

    Private Shared Function ToText(ByVal v As Object) As String
        If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFormat, CultureInfo.InvariantCulture)
        If TypeOf v Is Byte() Then Return BitConverter.ToString(CType(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Private Sub WriteValue(ByVal k As Char, ByVal v As Object)
        Dim isNull As Boolean = IsDBNull(v)
        Select Case k
            Case "S"c, "B"c
                If isNull Then w.Write(UShort.MaxValue) : Return
                Dim b As Byte() = If(k = "B"c, CType(v, Byte()), Encoding.Unicode.GetBytes(ToText(v)))
                w.Write(CUShort(b.Length))
                w.Write(b)
            Case "M"c ' PLP: total length, one chunk, terminator
                If isNull Then w.Write(ULong.MaxValue) : Return
                Dim b As Byte() = Encoding.Unicode.GetBytes(ToText(v))
                w.Write(CLng(b.Length))
                If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                w.Write(0)
            Case Else
                If isNull Then w.Write(CByte(0)) : Return
                Select Case k
                    Case "I"c : w.Write(CByte(4)) : w.Write(Convert.ToInt32(v))
                    Case "L"c : w.Write(CByte(8)) : w.Write(Convert.ToInt64(v))
                    Case "F"c : w.Write(CByte(8)) : w.Write(Convert.ToDouble(v))
                    Case "T"c : w.Write(CByte(1)) : w.Write(CByte(If(Convert.ToInt64(v) <> 0, 1, 0)))
                    Case "D"c
                        ' DATETIME: days since 1900-01-01 and 1/300 seconds since midnight.
                        Dim d As DateTime = CDate(v)
                        Dim days As Integer = (d.Date - New DateTime(1900, 1, 1)).Days
                        Dim ticks As Long = CLng(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                        If ticks >= 25920000 Then days += 1 : ticks = 0
                        w.Write(CByte(8)) : w.Write(days) : w.Write(CUInt(ticks))
                End Select
        End Select
    End Sub

#End Region

#Region " Parameters "

    ''' <summary>
    ''' An RPC parameter value (TYPE_INFO and data) as a .NET value, Nothing for NULL: INTN, BITN,
    ''' FLTN, MONEYN, DATETIMN, DECIMALN, (N)VARCHAR, (N)CHAR, VARBINARY, BINARY (also MAX), (N)TEXT.
    ''' </summary>
    Private Shared Function ReadValue(ByVal data As Byte(), ByRef pos As Integer) As Object
        Dim type As Integer = data(pos)
        pos += 1
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F
                Dim length As Integer = data(pos + 1)
                Dim at As Integer = pos + 2
                pos = at + length
                If length = 0 Then Return Nothing
                Select Case type
                    Case &H26
                        Select Case length
                            Case 1 : Return CLng(data(at))
                            Case 2 : Return CLng(BitConverter.ToInt16(data, at))
                            Case 4 : Return CLng(BitConverter.ToInt32(data, at))
                            Case Else : Return BitConverter.ToInt64(data, at)
                        End Select
                    Case &H68 : Return data(at) <> 0
                    Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(data, at)), BitConverter.ToDouble(data, at))
                    Case &H6E
                        Dim money As Long = If(length = 4, BitConverter.ToInt32(data, at), (CLng(BitConverter.ToInt32(data, at)) << 32) Or BitConverter.ToUInt32(data, at + 4))
                        Return money / 10000D
                    Case Else
                        If length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(data, at)).AddMinutes(BitConverter.ToUInt16(data, at + 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(data, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(data, at + 4) * 10 / 3.0))
                End Select
            Case &H6A, &H6C
                Dim scale As Integer = data(pos + 2)
                Dim length As Integer = data(pos + 3)
                Dim at As Integer = pos + 4
                pos = at + length
                If length = 0 Then Return Nothing
                Dim value As Decimal = 0
                For i As Integer = length - 1 To 1 Step -1
                    value = value * 256 + data(at + i)
                Next
                value /= CDec(10 ^ scale)
                Return If(data(at) = 0, -value, value)
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD, &H63, &H23, &H22
                Dim isLong As Boolean = type = &H63 OrElse type = &H23 OrElse type = &H22
                Dim maxLength As Integer = If(isLong, BitConverter.ToInt32(data, pos), BitConverter.ToUInt16(data, pos))
                pos += If(isLong, 4, 2)
                Dim encoding As Encoding = Nothing
                If type = &HE7 OrElse type = &HEF OrElse type = &H63 Then
                    encoding = Encoding.Unicode
                    pos += 5
                ElseIf type = &HA7 OrElse type = &HAF OrElse type = &H23 Then
                    encoding = AnsiEncoding(data, pos)
                    pos += 5
                End If
                Dim bytes As Byte()
                If Not isLong AndAlso maxLength = &HFFFF Then
                    bytes = ReadPlp(data, pos)
                Else
                    Dim length As Integer = If(isLong, BitConverter.ToInt32(data, pos), BitConverter.ToUInt16(data, pos))
                    pos += If(isLong, 4, 2)
                    If length = -1 OrElse (Not isLong AndAlso length = &HFFFF) Then Return Nothing
                    bytes = New Byte(length - 1) {}
                    Buffer.BlockCopy(data, pos, bytes, 0, length)
                    pos += length
                End If
                If bytes Is Nothing OrElse encoding Is Nothing Then Return bytes
                Return encoding.GetString(bytes)
            Case Else
                Throw New NotSupportedException("parameter type 0x" & Hex(type))
        End Select
    End Function

    Private Shared Function ReadPlp(ByVal data As Byte(), ByRef pos As Integer) As Byte()
        Dim total As ULong = BitConverter.ToUInt64(data, pos)
        pos += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim result As New MemoryStream()
        Do
            Dim chunk As Integer = BitConverter.ToInt32(data, pos)
            pos += 4
            If chunk = 0 Then Exit Do
            result.Write(data, pos, chunk)
            pos += chunk
        Loop
        Return result.ToArray()
    End Function

    ''' <summary>The code page of a collation's locale (VARCHAR parameters are sent in it).</summary>
    Private Shared Function AnsiEncoding(ByVal data As Byte(), ByVal pos As Integer) As Encoding
        Try
            Return Encoding.GetEncoding(New CultureInfo(BitConverter.ToInt32(data, pos) And &HFFFFF).TextInfo.ANSICodePage)
        Catch ex As Exception
            Return Encoding.GetEncoding(1252)
        End Try
    End Function

    ''' <summary>A value as SQLite stores it; DATETIME as text yyyy-MM-dd HH:mm:ss.fff.</summary>
    Private Shared Function Bindable(ByVal v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFormat, CultureInfo.InvariantCulture)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        ' Decimal and money parameters are stored as Double, so an exact decimal value can come
        ' back rounded. SQL Server's decimal and money types keep the value exact.
        If TypeOf v Is Decimal Then Return CDbl(v)
        Return v
    End Function

#End Region

#Region " Tokens "

    Private Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        w.Write(CByte(token))
        w.Write(CUShort(status))
        w.Write(CUShort(command))
        w.Write(count)
    End Sub

    Private Sub Token(ByVal token As Integer, ByVal body As Byte())
        w.Write(CByte(token))
        w.Write(CUShort(body.Length))
        w.Write(body)
    End Sub

    Private Sub EnvChange(ByVal type As Integer, ByVal newValue As Byte(), ByVal oldValue As Byte())
        Token(&HE3, Cat(New Byte() {CByte(type)}, newValue, oldValue))
    End Sub

    ''' <summary>ERROR token, severity 16, so that SqlClient raises a SqlException with the message.</summary>
    Private Sub Fail(ByVal ex As Exception, ByVal sql As String)
        Dim message As String = ex.Message.Replace(vbCr, "").Replace(vbLf, " ")
        If message.Length > 2000 Then message = message.Substring(0, 2000)
        Console.WriteLine("{0:s} error: {1} [{2}]", Now, message, sql)
        Dim text As Byte() = Encoding.Unicode.GetBytes(message)
        Token(&HAA, Cat(BitConverter.GetBytes(50000), New Byte() {1, 16}, BitConverter.GetBytes(CUShort(message.Length)), text,
                        BV("alneRia"), BV(""), BitConverter.GetBytes(1)))
    End Sub

    ''' <summary>B_VARCHAR: length in characters, then UTF-16.</summary>
    Private Shared Function BV(ByVal s As String) As Byte()
        Return Cat(New Byte() {CByte(s.Length)}, Encoding.Unicode.GetBytes(s))
    End Function

    ''' <summary>B_VARBYTE: length in bytes, then the bytes.</summary>
    Private Shared Function BB(ByVal b As Byte()) As Byte()
        Return Cat(New Byte() {CByte(b.Length)}, b)
    End Function

    Private Shared Function Cat(ByVal ParamArray parts As Byte()()) As Byte()
        Return parts.SelectMany(Function(p) p).ToArray()
    End Function

#End Region

End Class
