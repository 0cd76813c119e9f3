''' <summary>
''' Polls the report table for due, queued rows, runs each row's SQL on a background thread, and
''' writes the result as a tab-separated file named after the report id. The polling loop starts at
''' most one worker per pass. It hands that worker the id, schedule history and query through
''' module-level variables, which the worker copies as soon as it starts. activeWorkers is
''' incremented by the loop and decremented by each worker, which caps concurrency at
''' report_max_workers. A worker moves the row's int_status from 0 to 1 when it starts, then to 2
''' with row, column and size counts on success or to 3 on failure, and afterwards checks whether
''' its schedule run is finished so that a single worker can request the run's mail.
''' </summary>
Module MelroroReport

    ''' <summary>
    ''' Runs on the calling thread until the outer handler ends it; each pass checks the worker cap,
    ''' reads the oldest due queued report and starts one worker for it. The connection and command
    ''' are reused across passes, and the connection is opened only when it is not already open.
    ''' </summary>
    Public Sub reportmainloop()
        Try
            Dim conn As New SqlClient.SqlConnection(dsn)
            ' Only undeleted rows with int_status 0 whose time_requested has passed qualify,
            ' ordered by id so the lowest id is started first; only the first row read is used.
            Dim comm As New SqlClient.SqlCommand("select * from report with(nolock) where time_requested <= getdate() and int_status = " & 0 & " and int_deleted = 0 order by id", conn)

            log("Starting report loop")
            Do While (True)

                'Is our maximum number of workers reached?
                Try

                    ' When the cap is reached no query runs this pass; the loop just sleeps and
                    ' checks again.
                    If activeWorkers < report_max_workers Then

                        'Any reports queued up?
                        If conn.State <> ConnectionState.Open Then
                            log("Opening DB connection.")
                            conn.Open()
                        End If

                        ' The reader is closed below before the next pass runs this command again
                        ' on the same shared connection.
                        Dim rs As SqlClient.SqlDataReader = comm.ExecuteReader

                        If rs.Read Then

                            'Yes, start worker
                            reportId = rs("id")
                            reportScheduleHistoryId = rs("int_schedule_history")
                            reportQuery = rs("str_query")
                            ' The three values travel through module-level variables; reportWorker
                            ' copies them into locals first thing, before a later pass can
                            ' overwrite them for the next report.
                            Dim t As New System.Threading.Thread(AddressOf reportWorker)
                            t.Priority = Threading.ThreadPriority.Lowest
                            t.IsBackground = True
                            t.Start()
                            ' The matching decrement is in reportWorker's Finally block, so the
                            ' slot is returned whether the report succeeds or fails.
                            System.Threading.Interlocked.Increment(activeWorkers)

                        End If
                        rs.Close()

                    End If

                    ' With the 2 second sleep below, a normal pass takes about 6 seconds, so at
                    ' most one report is started every 6 seconds.
                    System.Threading.Thread.Sleep(4000)

                Catch ex As Exception
                    log("Error: " & ex.ToString)
                    ' After an error the loop waits 60 seconds plus the 2 below; the state check
                    ' at the top of the next pass reopens the connection if it was left closed.
                    System.Threading.Thread.Sleep(60000)
                End Try

                System.Threading.Thread.Sleep(2000)

            Loop

        Catch ex As Exception
            ' Reached only when something outside the inner handler throws; the loop has then
            ' ended and no more reports are started.
            log("Error: " & ex.ToString)
        End Try
    End Sub

    Public Sub reportWorker()

        Try

            ' Snapshot of the values reportmainloop set just before starting this thread.
            Dim myReportId As Object = reportId
            Dim myReportScheduleHistoryId As Object = reportScheduleHistoryId
            Dim myReportQuery As String = reportQuery
            Dim connWorker As New SqlClient.SqlConnection(dsn)
            Dim rsWorker As SqlClient.SqlDataReader = Nothing
            Dim resultFile As System.IO.StreamWriter = Nothing

            Try

                log("Worker started for report id " & myReportId)

                log("Currently " & activeWorkers & " active worker(s) out of " & report_max_workers)

                'Mark report as now taken for processing
                If connWorker.State <> ConnectionState.Open Then
                    connWorker.Open()
                End If
                ' Status 1 takes the row out of the polling query, which selects only status 0.
                Dim commWorker As New SqlClient.SqlCommand("update report set time_executed = getdate(), int_status = " & 1 & " where id = @id", connWorker)
                commWorker.Parameters.AddWithValue("@id", myReportId)
                commWorker.ExecuteNonQuery()


                'Convert timespans
                Dim timespans As Object(,) = {
                    {"<i förrgår>", DateAdd("d", -2, Date.Today())},
                    {"<igår>", DateAdd("d", -1, Date.Today())},
                    {"<idag>", Date.Today},
                    {"<imorgon>", DateAdd("d", 1, Date.Today)},
                    {"<i övermorgon>", DateAdd("d", 2, Date.Today)},
                    {"<föregående måndag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 4) Mod 7) + 1), Date.Today)},
                    {"<föregående tisdag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 3) Mod 7) + 1), Date.Today)},
                    {"<föregående onsdag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 2) Mod 7) + 1), Date.Today)},
                    {"<föregående torsdag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 1) Mod 7) + 1), Date.Today)},
                    {"<föregående fredag>", DateAdd("d", -((Weekday(Date.Today, FirstDayOfWeek.Sunday) Mod 7) + 1), Date.Today)},
                    {"<föregående lördag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 6) Mod 7) + 1), Date.Today)},
                    {"<föregående söndag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) + 1), Date.Today)},
                    {"<föregående föregående fredag>", DateAdd("d", -((Weekday(Date.Today, FirstDayOfWeek.Sunday) Mod 7) + 1 + 7), Date.Today)},
                    {"<nästa måndag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 4) Mod 7) + 1 - 7), Date.Today)},
                    {"<nästa tisdag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 3) Mod 7) + 1 - 7), Date.Today)},
                    {"<nästa onsdag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 2) Mod 7) + 1 - 7), Date.Today)},
                    {"<nästa torsdag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 1) Mod 7) + 1 - 7), Date.Today)},
                    {"<nästa fredag>", DateAdd("d", -((Weekday(Date.Today, FirstDayOfWeek.Sunday) Mod 7) + 1 - 7), Date.Today)},
                    {"<nästa lördag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 6) Mod 7) + 1 - 7), Date.Today)},
                    {"<nästa söndag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) + 1 - 7), Date.Today)},
                    {"<måndag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) - 14, Date.Today)},
                    {"<fredag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) + 4 - 14, Date.Today)},
                    {"<söndag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) + 6 - 14, Date.Today)},
                    {"<måndag föregående vecka>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) - 7, Date.Today)},
                    {"<fredag föregående vecka>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) + 4 - 7, Date.Today)},
                    {"<söndag föregående vecka>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) + 6 - 7, Date.Today)},
                    {"<måndag denna vecka>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)), Date.Today)},
                    {"<fredag denna vecka>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) + 4, Date.Today)},
                    {"<söndag denna vecka>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) + 6, Date.Today)},
                    {"<måndag nästa vecka>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) + 7, Date.Today)},
                    {"<fredag nästa vecka>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) + 4 + 7, Date.Today)},
                    {"<söndag nästa vecka>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7)) + 6 + 7, Date.Today)},
                    {"<första dagen förrförrförra månaden>", DateAdd("m", -3, DateAdd("d", 1 - (Day(Date.Today)), Date.Today))},
                    {"<sista dagen förrförrförra månaden>", DateAdd("d", -1, DateAdd("m", -2, DateAdd("d", 1 - (Day(Date.Today)), Date.Today)))},
                    {"<första dagen förrförra månaden>", DateAdd("m", -2, DateAdd("d", 1 - (Day(Date.Today)), Date.Today))},
                    {"<sista dagen förrförra månaden>", DateAdd("d", -1, DateAdd("m", -1, DateAdd("d", 1 - (Day(Date.Today)), Date.Today)))},
                    {"<första dagen förra månaden>", DateAdd("m", -1, DateAdd("d", 1 - (Day(Date.Today)), Date.Today))},
                    {"<sista dagen förra månaden>", DateAdd("d", -(Day(Date.Today)), Date.Today)},
                    {"<första dagen denna månad>", DateAdd("d", 1 - (Day(Date.Today)), Date.Today)},
                    {"<sista dagen denna månad>", DateAdd("d", -1, DateAdd("m", 1, DateAdd("d", 1 - (Day(Date.Today)), Date.Today)))},
                    {"<första dagen nästa månad>", DateAdd("m", 1, DateAdd("d", 1 - (Day(Date.Today)), Date.Today))},
                    {"<sista dagen nästa månad>", DateAdd("d", -1, DateAdd("m", 2, DateAdd("d", 1 - (Day(Date.Today)), Date.Today)))},
                    {"<första dagen förra året>", (Year(Date.Today) - 1) & "-01-01"},
                    {"<sista dagen förra året>", (Year(Date.Today) - 1) & "-12-31"},
                    {"<första dagen detta år>", (Year(Date.Today)) & "-01-01"},
                    {"<sista dagen detta år>", (Year(Date.Today)) & "-12-31"},
                    {"<första dagen nästa år>", (Year(Date.Today) + 1) & "-01-01"},
                    {"<sista dagen nästa år>", (Year(Date.Today) + 1) & "-12-31"},
                    {"<7 dagar sedan>", DateAdd("d", -7, Date.Today)},
                    {"<10 dagar sedan>", DateAdd("d", -10, Date.Today)},
                    {"<14 dagar sedan>", DateAdd("d", -14, Date.Today)},
                    {"<20 dagar sedan>", DateAdd("d", -20, Date.Today)},
                    {"<30 dagar sedan>", DateAdd("d", -30, Date.Today)},
                    {"<60 dagar sedan>", DateAdd("d", -60, Date.Today)},
                    {"<90 dagar sedan>", DateAdd("d", -90, Date.Today)},
                    {"<120 dagar sedan>", DateAdd("d", -120, Date.Today)},
                    {"<7 dagar framåt>", DateAdd("d", 7, Date.Today)},
                    {"<10 dagar framåt>", DateAdd("d", 10, Date.Today)},
                    {"<14 dagar framåt>", DateAdd("d", 14, Date.Today)},
                    {"<20 dagar framåt>", DateAdd("d", 20, Date.Today)},
                    {"<30 dagar framåt>", DateAdd("d", 30, Date.Today)},
                    {"<60 dagar framåt>", DateAdd("d", 60, Date.Today)},
                    {"<90 dagar framåt>", DateAdd("d", 90, Date.Today)},
                    {"<120 dagar framåt>", DateAdd("d", 120, Date.Today)}
                }

                ' Weekday with FirstDayOfWeek.Sunday gives 1 for Sunday to 7 for Saturday, so (w +
                ' 5) Mod 7 counts days since Monday: on Wednesday (w = 4) it is 2, and weeks run
                ' Monday to Sunday. The ((w + 4) Mod 7) + 1 form yields 1 to 7, so on a Monday it
                ' steps back 7 days rather than 0. Month entries subtract Day(today) - 1 days to
                ' reach the 1st: on 15 March that gives 1 March, and adding a month then a day
                ' back gives 31 March.
                For n = 0 To UBound(timespans, 1)
                    ' Every placeholder is replaced in table order. Date values become text
                    ' through VB's implicit Date-to-String conversion, while the year entries are
                    ' already fixed yyyy-MM-dd strings.
                    myReportQuery = Replace(myReportQuery, timespans(n, 0), timespans(n, 1))
                Next

                'Execute query
                Dim commWorkerReport As New SqlClient.SqlCommand(myReportQuery, connWorker)
                ' CommandTimeout is in seconds.
                commWorkerReport.CommandTimeout = report_query_timeout
                ' The query runs before the result file is opened, so when it fails the file holds
                ' only the error text written by the handler below.
                rsWorker = commWorkerReport.ExecuteReader

                'Open file
                resultFile = System.IO.File.AppendText(report_result_path & myReportId & ".result")

                'Write result to file, meanwhile getting statistics
                Dim r As String = ""
                ' The file is opened in append mode, so output for an id that already has a file
                ' goes after the old content. rows counts data lines only, not the header.
                Dim rows As Integer = 0
                Dim size As Integer = 0
                Dim cols As Integer = rsWorker.FieldCount
                ' The header line holds the column names, tab separated, in reader order.
                For n = 0 To (rsWorker.FieldCount - 1)
                    If n > 0 Then r = r & vbTab
                    r = r & rsWorker.GetName(n)
                Next
                resultFile.WriteLine(r)
                ' Len counts characters, not bytes, and the 2 covers the line break WriteLine
                ' adds; a header "id" Tab "name" is 7 characters and adds 9.
                size = size + (Len(r) + 2)
                Do While rsWorker.Read
                    r = ""
                    For n = 0 To (rsWorker.FieldCount - 1)
                        If n > 0 Then r = r & vbTab
                        Try
                            ' Each cell has its own handler, so a value that fails to convert puts
                            ' a fixed marker in that cell and the row is still written.
                            r = r & encode(rsWorker.Item(n))
                        Catch ex As Exception
                            r = r & "[FEL]"
                        End Try
                    Next
                    resultFile.WriteLine(r)
                    rows = rows + 1
                    size = size + (Len(r) + 2)
                Loop

                ' Both are closed before the statistics update so the connection is free and the
                ' file is complete.
                rsWorker.Close()
                resultFile.Close()

                'Store statistics in DB
                If connWorker.State <> ConnectionState.Open Then
                    connWorker.Open()
                End If
                Dim commWorkerStats As New SqlClient.SqlCommand("update report set time_completed = getdate(), int_status = " & 2 & ", int_rows = " & rows & ", int_cols = " & cols & ", int_size = " & size & " where id = @id", connWorker)
                commWorkerStats.Parameters.AddWithValue("@id", myReportId)
                commWorkerStats.ExecuteNonQuery()

                log("Worker completed report id " & myReportId)

                ' The dispatch check runs only after this report's time_completed is stored, so
                ' the count it makes no longer includes this report.
                dispatchIfComplete(connWorker, myReportScheduleHistoryId)

            Catch ex As Exception

                ' Any exception from the try lands here, including one from the statistics update
                ' or the dispatch check, and the row gets status 3.
                log("reportWorker error processing id " & myReportId & ": " & ex.ToString)
                ' The reader is closed first so the connection can run the status update, and the
                ' writer so the file can be reopened for append.
                If rsWorker IsNot Nothing AndAlso Not rsWorker.IsClosed Then rsWorker.Close()
                If resultFile IsNot Nothing Then resultFile.Close()

                If connWorker.State <> ConnectionState.Open Then
                    connWorker.Open()
                End If
                Dim comm As New SqlClient.SqlCommand("update report set time_completed = getdate(), int_status = " & 3 & " where id = @id", connWorker)
                comm.Parameters.AddWithValue("@id", myReportId)
                comm.ExecuteNonQuery()

                ' The exception text follows whatever partial output was already written for this
                ' id.
                resultFile = System.IO.File.AppendText(report_result_path & myReportId & ".result")
                resultFile.WriteLine(ex.ToString)
                resultFile.Close()

                ' Status 3 also sets time_completed, so a failed report counts as finished and
                ' does not block its run's mail.
                dispatchIfComplete(connWorker, myReportScheduleHistoryId)

            Finally

                If connWorker.State = ConnectionState.Open Then
                    connWorker.Close()
                End If

                ' This frees the slot checked against report_max_workers. It is reached after
                ' success and after any failure.
                System.Threading.Interlocked.Decrement(activeWorkers)

            End Try

        Catch exMain As Exception

            ' Catches what the inner handler itself throws, for example when the status update or
            ' the error write fails; the Finally has already returned the worker slot by then.
            log("reportWorker error outside: " & exMain.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Keys are schedule history ids as strings. Shown code never removes them, so each run is
    ''' dispatched at most once per process lifetime.
    ''' </summary>
    Private dispatchedScheduleHistories As New System.Collections.Generic.HashSet(Of String)

    ''' <summary>
    ''' HashSet.Add returns False for an existing key, and the lock makes check and insert one step,
    ''' so exactly one caller gets True per id.
    ''' </summary>
    Private Function claimDispatch(ByVal scheduleHistoryId As Object) As Boolean
        SyncLock dispatchedScheduleHistories
            Return dispatchedScheduleHistories.Add(CStr(scheduleHistoryId))
        End SyncLock
    End Function

    ' Requests the schedule run's mail once no report of the run is left to complete. Reports
    ' without a schedule history hold DBNull and never trigger it.
    Private Sub dispatchIfComplete(ByVal conn As SqlClient.SqlConnection, ByVal scheduleHistoryId As Object)
        If IsDBNull(scheduleHistoryId) Then Return
        ' Counts undeleted reports of the same run that were requested but have no time_completed;
        ' success and failure both set it.
        Dim comm As New SqlClient.SqlCommand("select count(id) as numincomplete from report where int_schedule_history = @schedulehistory and int_deleted = 0 and time_requested is not null and time_completed is null", conn)
        comm.Parameters.AddWithValue("@schedulehistory", scheduleHistoryId)
        ' COUNT always returns one row, so ExecuteScalar yields a number even when no report
        ' matches.
        Dim remaining = CInt(comm.ExecuteScalar())
        ' Only the first worker that finds zero remaining and claims the batch sends the mail request.
        If remaining <> 0 OrElse Not claimDispatch(scheduleHistoryId) Then
            ' This also logs when the count is 0 but another worker already claimed the run.
            log(remaining & " report(s) remaining before dispatch of int_schedule_history " & scheduleHistoryId)
            Return
        End If
        log("Dispatching int_schedule_history " & scheduleHistoryId)
        Try
            Dim req As Net.HttpWebRequest = Net.WebRequest.Create(system_base_full_url & "report_mail.asp?hash=" & system_hash & "&int_schedule_history=" & scheduleHistoryId)
            ' 300000 ms is 5 minutes; the reply body is read fully and logged.
            req.Timeout = 300000
            Dim resp As Net.WebResponse = req.GetResponse()
            Dim sr As New System.IO.StreamReader(resp.GetResponseStream())
            log("Reply: " & sr.ReadToEnd())
            sr.Close()
            resp.Close()
        Catch ex As Net.WebException
            ' Only web errors are handled here; other exception types reach the handler in
            ' reportWorker.
            log(ex.ToString)
        End Try
    End Sub

End Module
