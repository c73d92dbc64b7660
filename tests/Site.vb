Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A copy of the built site with a fresh database from the schema, started the README's way
''' (start.sh) on free loopback ports. The copy also holds TestLogin.aspx, the test-only page that
''' stands behind the licence check.
''' </summary>
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Root of this run's private copy of the site; Dispose deletes it recursively.
    ''' </summary>
    Public ReadOnly Folder As String
    Public ReadOnly Port As Integer
    ''' <summary>
    ''' The bash process running start.sh; Dispose signals it by its Id.
    ''' </summary>
    Private ReadOnly Server As Process

    Public Sub New()
        ' Walks up from the test assembly's folder one level at a time until it finds the folder
        ' holding start.sh. TrimEnd drops a trailing slash so that GetDirectoryName really goes up
        ' a level.
        Dim testBin As String = Path.GetDirectoryName(GetType(Site).Assembly.Location)
        Dim repo As String = testBin
        Do Until File.Exists(Path.Combine(repo, "start.sh"))
            repo = Path.GetDirectoryName(repo.TrimEnd("/"c))
        Loop
        ' The "N" format gives 32 hex digits without hyphens, so each Site gets a new folder, and
        ' CopyFolder's non-overwriting copies cannot collide.
        Folder = Path.Combine(Path.GetTempPath(), "webjwgl20-" & Guid.NewGuid().ToString("N"))
        CopyFolder(Path.Combine(repo, "src"), Folder)
        ' Overwrites the copied bin with the test build's assemblies, including the one that holds
        ' the TestLogin class. The copied src must already contain a bin folder.
        For Each dll As String In Directory.GetFiles(testBin, "*.dll")
            File.Copy(dll, Path.Combine(Folder, "bin", Path.GetFileName(dll)), True)
        Next
        File.Copy(Path.Combine(repo, "tests", "TestLogin.aspx"), Path.Combine(Folder, "TestLogin.aspx"))
        ' Must follow the copy, because the schema and the database live under Folder.
        ResetDatabase()
        Port = FreePort()
        Dim info As New ProcessStartInfo("bash", Path.Combine(repo, "start.sh")) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        info.EnvironmentVariables("SITE") = Folder
        info.EnvironmentVariables("PORT") = Port.ToString()
        info.EnvironmentVariables("FCGI_PORT") = FreePort().ToString()
        Server = Process.Start(info)
        ' Polls JWGLERR1.ASPX every 300 ms. A WebException means nothing is answering yet; the
        ' first 200 counts as started. After 90 seconds, or once bash has exited, it throws with
        ' the script's stderr.
        Dim until As Date = Now.AddSeconds(90)
        Do
            Try
                If New Browser(Me).Get("JWGLERR1.ASPX").Status = 200 Then Exit Do
            Catch ex As WebException
            End Try
            If Now > until OrElse Server.HasExited Then Throw New Exception("The site did not start: " & Server.StandardError.ReadToEnd())
            Threading.Thread.Sleep(300)
        Loop
    End Sub

    Public ReadOnly Property Url() As String
        Get
            Return "http://127.0.0.1:" & Port & "/"
        End Get
    End Property

    ''' <summary>Lays a new, empty database from the schema in place of the old one.</summary>
    Public Sub ResetDatabase()
        Dim db As String = Path.Combine(Folder, "App_Data", "jwgl.db")
        ' Deletes the old file, and opening the connection then creates an empty one. The whole of
        ' jwgl.sql runs as a single command.
        File.Delete(db)
        Using conn As New SqliteConnection("Data Source=" & db)
            conn.Open()
            Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(Folder, "App_Data", "jwgl.sql")), conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Runs SQL on the site's database, the ? marks taking the values in order.</summary>
    Public Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim table As New DataTable
        ' Opens a fresh connection on each call. The values become unnamed parameters bound to the
        ' ? marks by position. INSERTs work too and simply return an empty table.
        Using conn As New SqliteConnection("Data Source=" & Path.Combine(Folder, "App_Data", "jwgl.db")), cmd As New SqliteCommand(sql, conn)
            conn.Open()
            For Each value As Object In values
                cmd.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Using reader As SqliteDataReader = cmd.ExecuteReader()
                table.Load(reader)
            End Using
        End Using
        Return table
    End Function

    Public Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Dim table As DataTable = Query(sql, values)
        ' First column of the first row, or Nothing when the query returns no rows.
        Return If(table.Rows.Count = 0, Nothing, table.Rows(0)(0))
    End Function

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the OS pick a free loopback port. It is read and released at once, so it is
        ' only known to be free at that moment.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Private Shared Sub CopyFolder(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each item As String In Directory.GetFiles(source)
            File.Copy(item, Path.Combine(target, Path.GetFileName(item)))
        Next
        For Each child As String In Directory.GetDirectories(source)
            ' Recurses into every subfolder except any named obj, at any depth.
            If Path.GetFileName(child) <> "obj" Then CopyFolder(child, Path.Combine(target, Path.GetFileName(child)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Sends SIGTERM to the bash process and waits up to 10 s before deleting the copy.
        Process.Start("kill", "-TERM " & Server.Id).WaitForExit()
        Server.WaitForExit(10000)
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' Every class tagged Collection("site") shares one Site, created once and disposed after them.
''' Since parallelization is disabled, those tests run one at a time against the shared database.
''' </summary>
<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class
