' Stands in for Microsoft SQL Server, which can't be had here: a small TDS (Tabular Data Stream)
' listener that hands every statement it receives, unchanged, to a SQLite file through
' Mono.Data.Sqlite. Settings (address, port, database, schema and seed files) are in App.config.

''' <summary>
''' Start of the stand-in: creates the SQLite file from the schema and seed SQL when it is missing
''' or empty, then serves each client connection on its own thread.
''' </summary>
Module Program

    Sub Main()
        Dim settings = ConfigurationManager.AppSettings
        Dim root As String = FindRoot(settings("SchemaFile"))
        Dim dbFile As String = Path.GetFullPath(Path.Combine(root, settings("DatabaseFile")))
        Dim connectionString As String = "Data Source=" & dbFile & ";Version=3"

        If Not File.Exists(dbFile) OrElse New FileInfo(dbFile).Length = 0 Then
            CreateDatabase(dbFile, connectionString, Path.Combine(root, settings("SchemaFile")), Path.Combine(root, settings("SeedFile")))
        End If

        Dim listener As New TcpListener(IPAddress.Parse(settings("Address")), CInt(settings("Port")))
        listener.Start()
        Console.WriteLine("{0:s} listening on {1}, database {2}", Now, listener.LocalEndpoint, dbFile)
        Do
            Dim session As New TdsSession(listener.AcceptTcpClient(), connectionString)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ''' <summary>
    ''' The repository root: the nearest folder, from the exe's folder upwards, that holds the
    ''' schema file (the current folder when none does).
    ''' </summary>
    Private Function FindRoot(ByVal schemaFile As String) As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do While Not String.IsNullOrEmpty(dir)
            If File.Exists(Path.Combine(dir, schemaFile)) Then Return dir
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c, "\"c))
        Loop
        Return Directory.GetCurrentDirectory()
    End Function

    ''' <summary>
    ''' Runs the schema and seed scripts on a new file (write-ahead log, so readers don't wait for
    ''' writers). A failed creation leaves no file behind.
    ''' </summary>
    Private Sub CreateDatabase(ByVal dbFile As String, ByVal connectionString As String, ByVal ParamArray scripts As String())
        Directory.CreateDirectory(Path.GetDirectoryName(dbFile))
        Try
            Using con As New SqliteConnection(connectionString)
                con.Open()
                Using cmd As SqliteCommand = con.CreateCommand()
                    cmd.CommandText = "PRAGMA journal_mode=WAL"
                    cmd.ExecuteNonQuery()
                    For Each script As String In scripts
                        cmd.CommandText = File.ReadAllText(script)
                        cmd.ExecuteNonQuery()
                    Next
                End Using
            End Using
        Catch
            SqliteConnection.ClearAllPools()
            File.Delete(dbFile)
            Throw
        End Try
        Console.WriteLine("{0:s} created {1} from {2}", Now, dbFile, String.Join(", ", scripts))
    End Sub

End Module
