Imports System.Data.SqlClient

' The program's start-up reads and the dispatcher's loop against the SQL Server stand-in
' (stubs/SqlServer/standin.sh starts it; STANDIN_DSN overrides where it listens).
Public Class DispatcherTests

    Private Shared ReadOnly Property Dsn As String
        Get
            Return If(Environment.GetEnvironmentVariable("STANDIN_DSN"), "Data Source=127.0.0.1,14330;Initial Catalog=melroro;User ID=sa;Password=standin")
        End Get
    End Property

    Private Shared Function Execute(sql As String, ParamArray values As Object()) As Object
        Using conn As New SqlConnection(Dsn)
            conn.Open()
            Dim cmd As New SqlCommand(sql, conn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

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

    <Fact>
    Public Sub DispatcherRunsADueRowAndRecordsItsCompletion()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Dispatcher test'); select scope_identity()"))
        ' Due: active, never run, no time window; a resource type that no handler acts on.
        Dim due = CInt(Execute("insert into external_sync_config (int_company, int_resourcetype, int_group, int_status, int_activity, int_interval, int_priority, " &
                               "time_startafter, time_startbefore, time_resyncafter, time_resyncbefore, int_resyncinterval) " &
                               "values (@p0, 9999, @p1, 1, 0, 3600, 0, '', '', '', '', 0); select scope_identity()", company, group))
        ' Not due: ran a minute ago with an hour's interval.
        Dim notDue = CInt(Execute("insert into external_sync_config (int_company, int_resourcetype, int_group, int_status, int_activity, int_interval, int_priority, " &
                                  "time_startafter, time_startbefore, time_resyncafter, time_resyncbefore, int_resyncinterval, time_lastrun) " &
                                  "values (@p0, 9999, @p1, 1, 0, 3600, 0, '', '', '', '', 0, dateadd(minute, -1, getdate())); select scope_identity()", company, group))
        MelroroCommon.dsn = Dsn
        MelroroCommon.int_group = group
        Dim dispatcher As New Threading.Thread(AddressOf MelroroSyncHandler.syncHandler) With {.IsBackground = True}
        dispatcher.Start()
        Try
            Dim deadline = Now.AddSeconds(30)
            While IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", due)) AndAlso Now < deadline
                Threading.Thread.Sleep(200)
            End While
        Finally
            dispatcher.Abort()
        End Try
        Assert.False(IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", due)))
        Assert.Equal(0, CInt(Execute("select int_activity from external_sync_config where id = @p0", due)))
        Assert.True(IsDBNull(Execute("select time_lastruncompleted from external_sync_config where id = @p0", notDue)))
    End Sub

End Class
