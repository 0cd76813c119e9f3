' The report loop as the program starts it: a queued report row becomes its .result file and status 2, a faulty
' query status 3, and the schedule run's mail is requested once its last report is done.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub ReportLoopWritesTheResultFileAndMarksAFaultyReportFailed()
        MelroroCommon.dsn = Dsn
        ' dsn, report_max_workers and report_result_path are shared module state that
        ' reportmainloop reads. Two workers let both reports be taken up at once.
        MelroroCommon.report_max_workers = 2
        ' The trailing slash is needed because the result file name is appended directly as id &
        ' ".result".
        MelroroCommon.report_result_path = NewFolder("") & "/"
        ' The doubled quotes store the query "select 1 as id, 'a<b' as name". Its "<" must come
        ' out HTML-escaped in the result file.
        Dim good = CInt(Execute("insert into report (str_query, time_requested, int_status, int_deleted) values ('select 1 as id, ''a<b'' as name', getdate(), 0, 0); select scope_identity()"))
        Dim faulty = CInt(Execute("insert into report (str_query, time_requested, int_status, int_deleted) values ('select * from no_such_table', getdate(), 0, 0); select scope_identity()"))
        Dim loopThread As New Threading.Thread(AddressOf MelroroReport.reportmainloop) With {.IsBackground = True}
        loopThread.Start()
        Try
            Dim deadline = Now.AddSeconds(60)
            ' Polls every half second until both rows reach status 2 or higher, or until 60
            ' seconds pass.
            While CInt(Execute("select count(*) from report where id in (@p0, @p1) and int_status < 2", good, faulty)) > 0 AndAlso Now < deadline
                Threading.Thread.Sleep(500)
            End While
        Finally
            ' The loop never returns by itself, so the thread is aborted. IsBackground also keeps
            ' it from holding the process open.
            loopThread.Abort()
        End Try
        Assert.Equal(2, CInt(Execute("select int_status from report where id = @p0 and int_rows = 1 and int_cols = 2", good)))
        ' The result file is tab-separated: a header line of column names, then one line per row.
        Assert.Equal({"id" & vbTab & "name", "1" & vbTab & "a&lt;b"}, File.ReadAllLines(MelroroCommon.report_result_path & good & ".result"))
        Assert.Equal(3, CInt(Execute("select int_status from report where id = @p0", faulty)))
        Assert.Contains("no_such_table", File.ReadAllText(MelroroCommon.report_result_path & faulty & ".result"))
    End Sub

    <Fact>
    Public Sub ReportLoopMailsTheScheduleRunWhenItsLastReportFails()
        MelroroCommon.dsn = Dsn
        MelroroCommon.report_max_workers = 1
        MelroroCommon.report_result_path = NewFolder("") & "/"
        Dim history = New Random().Next(100000, 900000)
        ' Both reports share one int_schedule_history value, and the second one fails. The mail
        ' must still be requested once that last report is done.
        Execute("insert into report (str_query, time_requested, int_status, int_deleted, int_schedule_history) values ('select 1 as id', getdate(), 0, 0, @p0), ('select * from no_such_table', getdate(), 0, 0, @p0)", history)
        Using server As New LocalServer("")
            MelroroCommon.system_base_full_url = server.Url
            Dim mailRequest = Serve(server, "OK")
            Dim loopThread As New Threading.Thread(AddressOf MelroroReport.reportmainloop) With {.IsBackground = True}
            loopThread.Start()
            Try
                Assert.True(mailRequest.Wait(60000), "the schedule run's mail was not requested")
            Finally
                loopThread.Abort()
            End Try
            ' The mail request carries the system hash and the schedule history id in its query.
            Assert.Contains("report_mail.asp?hash=" & MelroroCommon.system_hash & "&int_schedule_history=" & history, mailRequest.Result(0).PathAndQuery)
        End Using
    End Sub

End Class
