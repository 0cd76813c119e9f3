' A Björn Lundén row (resource type 26) in the program as it is started (TorraNor.exe under Mono, whose OleDb is not
' implemented and whose OleDbConnection throws in its finalizer as well): the row fails alone and the program lives on.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub BjornLundenRowFailsAloneAndTheProgramRunsOn()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('OleDb test'); select scope_identity()"))
        Dim bl = InsertConfigRow(company, group, 26, Nothing, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=bl.mdb;")
        Dim other = InsertConfigRow(company, group, 9999, Nothing)
        Dim started = ProgramStartTests.StartProgram(Dsn, CStr(group))
        Dim program = started.Program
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
            Directory.Delete(started.Folder, True)
        End Try
        Assert.False(IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", bl)))
        Assert.False(IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", other)))
    End Sub

End Class
