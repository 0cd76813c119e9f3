Imports System.Data.SqlClient

' The program's start-up reads and the dispatcher's loop against the SQL Server stand-in
' (stubs/SqlServer/standin.sh starts it; STANDIN_DSN overrides where it listens).
Partial Public Class DispatcherTests

    ''' <summary>Mono's System.Web puts its own configuration system in place when it is first used (HttpUtility),
    ''' and in the test host's domain that one no longer reads the test assembly's config file, where the jobs'
    ''' service addresses are set (TorraNor.exe, in the process's own domain, goes on reading its file). The tests
    ''' let System.Web take over, then put the client configuration system back.</summary>
    Shared Sub New()
        Web.HttpUtility.UrlEncode(" ")
        Dim manager = GetType(Configuration.ConfigurationManager)
        manager.GetMethod("ChangeConfigurationSystem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).
            Invoke(Nothing, {Activator.CreateInstance(manager.Assembly.GetType("System.Configuration.ClientConfigurationSystem"), True)})
    End Sub

    <Fact>
    Public Sub ReadSystemConfigurationLoadsTheSettingsAndResetMarksTheGroupIdle()
        Execute("delete from meta_setting where str_property in ('system_name', 'sync_debug', 'admin_email')")
        Execute("insert into meta_setting (str_property, str_value) values ('system_name', @p0), ('sync_debug', '0'), ('admin_email', 'admin@example.com')", "Testsystem")
        MelroroCommon.ReadSystemConfiguration(New SqlConnection(Dsn))
        Assert.Equal("Testsystem", MelroroCommon.system_name)
        Assert.False(MelroroCommon.sync_debug)
        Assert.Equal("admin@example.com", MelroroCommon.adminEmail)

        Dim group = New Random().Next(100000, 900000)
        Dim active = CInt(Execute("insert into external_sync_config (int_group, int_status, int_activity) values (@p0, 1, 1); select scope_identity()", group))
        Dim resync = CInt(Execute("insert into external_sync_config (int_group, int_status, int_activity) values (@p0, 2, 1); select scope_identity()", group))
        MelroroCommon.resetSyncStatusesInGroup(New SqlConnection(Dsn), group)
        Assert.Equal(0, CInt(Execute("select int_activity from external_sync_config where id = @p0", active)))
        Assert.Equal(1, CInt(Execute("select int_activity from external_sync_config where id = @p0", resync)))
    End Sub

    ''' <summary>A config row of the group that is due unless it ran at lastRun: active, no time window, an hour's
    ''' interval. Parameters not given are empty, as the program's rows have them (the handlers read them as text).</summary>
    Private Shared Function InsertConfigRow(company As Integer, group As Integer, resourceType As Integer, lastRun As Object, ParamArray parameters As String()) As Integer
        Dim names = Enumerable.Range(1, 20).Select(Function(n) "str_parameter" & n).ToArray()
        Dim values = Enumerable.Range(0, 20).Select(Function(i) If(i < parameters.Length, parameters(i), "")).ToArray()
        Return CInt(Execute("insert into external_sync_config (int_company, int_resourcetype, int_group, int_status, int_activity, int_interval, int_priority, " &
                            "time_startafter, time_startbefore, time_resyncafter, time_resyncbefore, int_resyncinterval, time_lastrun, " & String.Join(", ", names) & ") " &
                            "values (@p0, @p1, @p2, 1, 0, 3600, 0, '', '', '', '', 0, @p3" & String.Concat(Enumerable.Range(4, 20).Select(Function(i) ", @p" & i)) & "); select scope_identity()",
                            New Object() {company, resourceType, group, If(lastRun, DBNull.Value)}.Concat(values).ToArray()))
    End Function

    ''' <summary>Runs the dispatcher of the group on its own thread until the row's run is recorded as completed.</summary>
    Private Shared Sub RunDispatcherUntilCompleted(group As Integer, configId As Integer, seconds As Integer)
        MelroroCommon.dsn = Dsn
        MelroroCommon.int_group = group
        Dim dispatcher As New Threading.Thread(AddressOf MelroroSyncHandler.syncHandler) With {.IsBackground = True}
        dispatcher.Start()
        Try
            Dim deadline = Now.AddSeconds(seconds)
            While IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", configId)) AndAlso Now < deadline
                Threading.Thread.Sleep(200)
            End While
        Finally
            dispatcher.Abort()
            dispatcher.Join()
            ' The program runs one dispatcher for its life; each test's run leaves its connections (and those the jobs
            ' open and never close) to the pool of the test process, which would run out after some dozen runs.
            For Each connection In {MelroroCommon.conn1, MelroroCommon.conn2, MelroroCommon.conn3, MelroroCommon.conn4}
                connection?.Dispose()
            Next
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    <Fact>
    Public Sub DispatcherRunsADueRowAndRecordsItsCompletion()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Dispatcher test'); select scope_identity()"))
        ' A resource type that no handler acts on; the second row ran a minute ago, so it is not due.
        Dim due = InsertConfigRow(company, group, 9999, Nothing)
        Dim notDue = InsertConfigRow(company, group, 9999, Now.AddMinutes(-1))
        RunDispatcherUntilCompleted(group, due, 30)
        Assert.False(IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", due)))
        Assert.Equal(0, CInt(Execute("select int_activity from external_sync_config where id = @p0", due)))
        Assert.True(IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", notDue)))
    End Sub

End Class
