' Stand-in for System.Data.OleDb, whose classes throw "not implemented" under Mono. Compiled into
' the site's assembly, it binds in place of the framework's types. The work is done by SQLite
' (Mono.Data.Sqlite) on the database file that the connection string's Database value names; server,
' user and password are left aside.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public ConnectionString As String
        Friend Sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Sub Open()
            Sqlite = OpenDatabase(ConnectionString)
        End Sub

        Public Sub Close()
            If Not Sqlite Is Nothing Then Sqlite.Close()
            Sqlite = Nothing
        End Sub

        ''' <summary>
        ''' Opens the SQLite file named by the Database value of a SQL Server connection string; a
        ''' relative name is taken from the site folder. A missing file fails as a lost server would.
        ''' </summary>
        Friend Shared Function OpenDatabase(ByVal connectionString As String) As SqliteConnection
            Dim file As String = Nothing
            For Each part As String In Split(connectionString & "", ";")
                Dim pos As Integer = InStr(part, "=")
                If pos > 0 AndAlso String.Equals(Trim(Left(part, pos - 1)), "Database", StringComparison.OrdinalIgnoreCase) Then
                    file = Trim(Mid(part, pos + 1))
                End If
            Next
            If file = "" Then Throw New InvalidOperationException("The connection string names no Database.")
            Dim root As String = If(HttpRuntime.AppDomainAppPath, AppDomain.CurrentDomain.BaseDirectory)
            file = IO.Path.Combine(root, file.Replace("\"c, "/"c))
            Dim conn As New SqliteConnection("Data Source=" & file & ";FailIfMissing=True")
            conn.Open()
            Return conn
        End Function
    End Class

    Public Class OleDbCommand
        Public CommandText As String
        Public Connection As OleDbConnection
        Public CommandType As CommandType = CommandType.Text

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public ReadOnly TableMappings As New Common.DataTableMappingCollection
        Public SelectCommand As OleDbCommand

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Using adapter As New SqliteDataAdapter(New SqliteCommand(SelectCommand.CommandText, SelectCommand.Connection.Sqlite))
                For Each mapping As Common.DataTableMapping In TableMappings
                    adapter.TableMappings.Add(mapping.SourceTable, mapping.DataSetTable)
                Next
                Return adapter.Fill(dataSet)
            End Using
        End Function
    End Class

End Namespace
