Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

' The program as it is started (TorraNor.exe under Mono) while its database is down.
Public Class ProgramStartTests

    ''' <summary>Starts TorraNor.exe from a program folder of its own, its settings' dsn (and int_group where given)
    ''' replaced, with the tests' folder as the current directory, where the loops make their folders.</summary>
    Friend Shared Function StartProgram(dsn As String, Optional group As String = Nothing) As (Program As Process, Folder As String)
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "torranor-" & Guid.NewGuid().ToString("N"))).FullName
        For Each file In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory).Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe"))
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        Dim settings = Regex.Replace(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TorraNor.exe.config")), "(name=""dsn"" connectionString="")[^""]*", "${1}" & dsn)
        If group IsNot Nothing Then settings = Regex.Replace(settings, "(key=""int_group"" value="")[^""]*", "${1}" & group)
        File.WriteAllText(Path.Combine(folder, "TorraNor.exe.config"), settings)
        Return (Process.Start(New ProcessStartInfo("mono", Path.Combine(folder, "TorraNor.exe")) With {.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False}), folder)
    End Function

    <Fact>
    Public Sub ProgramStartedWithTheDatabaseDownTakesReportsOnceItIsBack()
        Execute("delete from meta_setting where str_property = 'report_max_workers'; insert into meta_setting (str_property, str_value) values ('report_max_workers', '1')")
        Dim report = CInt(Execute("insert into report (str_name, str_query, time_requested, int_status, int_deleted) values ('Start test', 'select 1', getdate(), 0, 0); select scope_identity()"))
        ' The program's database address is a free port where nothing listens yet; a try gives up after 2 seconds.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim address As New SqlConnectionStringBuilder(Dsn) With {.DataSource = "127.0.0.1," & port, .ConnectTimeout = 2}
        Dim started = StartProgram(address.ConnectionString)
        Try
            Threading.Thread.Sleep(10000)
            ' The database is back: the port forwards to the stand-in.
            Dim database As New TcpListener(IPAddress.Loopback, port)
            database.Start()
            Dim standIn = New SqlConnectionStringBuilder(Dsn).DataSource.Split(","c)
            Task.Run(Async Function()
                         Do
                             Dim client = Await database.AcceptTcpClientAsync()
                             Dim server As New TcpClient(standIn(0), CInt(standIn(1)))
                             client.GetStream().CopyToAsync(server.GetStream())
                             server.GetStream().CopyToAsync(client.GetStream())
                         Loop
                     End Function)
            Dim deadline = Now.AddSeconds(60)
            While CInt(Execute("select int_status from report where id = @p0", report)) = 0 AndAlso Now < deadline
                Threading.Thread.Sleep(500)
            End While
            database.Stop()
        Finally
            started.Program.Kill()
            started.Program.WaitForExit()
            Directory.Delete(started.Folder, True)
        End Try
        Assert.NotEqual(0, CInt(Execute("select int_status from report where id = @p0", report)))
    End Sub

End Class
