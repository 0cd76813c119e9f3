Imports System.Text.RegularExpressions

' A Björn Lundén row (resource type 26) in the program as it is started (TorraNor.exe under Mono, whose OleDb is not
' implemented and whose OleDbConnection throws in its finalizer as well): the row fails alone and the program lives on.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub BjornLundenRowFailsAloneAndTheProgramRunsOn()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('OleDb test'); select scope_identity()"))
        Dim bl = InsertConfigRow(company, group, 26, Nothing, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=bl.mdb;")
        Dim other = InsertConfigRow(company, group, 9999, Nothing)
        ' A program folder of its own, with the program's settings pointed at the stand-in and the group.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "torranor-" & group)).FullName
        For Each file In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory).Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe"))
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        Dim settings = Regex.Replace(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TorraNor.exe.config")), "(name=""dsn"" connectionString="")[^""]*", "${1}" & Dsn)
        File.WriteAllText(Path.Combine(folder, "TorraNor.exe.config"), Regex.Replace(settings, "(key=""int_group"" value="")[^""]*", "${1}" & group))
        ' Run from the tests' folder, where the loops make their folders of the current directory (named with backslashes).
        Dim program = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", Path.Combine(folder, "TorraNor.exe")) With {.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False})
        Try
            Dim deadline = Now.AddSeconds(60)
            While IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", other)) AndAlso Now < deadline
                Threading.Thread.Sleep(200)
            End While
            ' Meanwhile the collector finalizes the connection that failed.
            Threading.Thread.Sleep(20000)
            Assert.False(program.HasExited)
        Finally
            If Not program.HasExited Then program.Kill()
            program.WaitForExit()
            Directory.Delete(folder, True)
        End Try
        Assert.False(IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", bl)))
        Assert.False(IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", other)))
    End Sub

End Class
