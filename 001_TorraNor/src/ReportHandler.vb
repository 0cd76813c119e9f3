' Runs one stored report query on SQL Server, writes its rows to a tab-separated result file, and
' records progress on the matching report row. CreateReport drives the whole path: it expands date
' tokens in the query and report name through ReplaceMacros, marks the row started, streams the
' file, then marks the row done or failed. After either outcome it counts the unfinished reports
' that share the same schedule history and, when none remain, calls SendMail to have the web
' application dispatch them. The callback given to the constructor runs at the end of every
' CreateReport call.
Imports System.Threading
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports Serilog
''' <summary>
''' Holds only the connection string and the completion callback, and each CreateReport call opens
''' and closes its own SqlConnection.
''' </summary>
Public Class ReportHandler

    ''' <summary>
    ''' Connection string handed to the new SqlConnection created in each CreateReport call.
    ''' </summary>
    Private ReadOnly _dsn As String
    ''' <summary>
    ''' Invoked once at the end of every CreateReport call, after success, after failure, and after
    ''' an error that escapes the inner handler.
    ''' </summary>
    Private ReadOnly _onComplete As Action
    Public Sub New(dsn As String, onComplete As Action)
        _dsn = dsn
        _onComplete = onComplete
    End Sub

    ''' <summary>
    ''' Sets int_status to 1 before the query runs, 2 after the file is written, and 3 if any step
    ''' throws. time_completed is stamped in both end states, and the schedule-history count below
    ''' depends on that stamp.
    ''' </summary>
    Public Sub CreateReport(reportId As Integer, reportScheduleHistoryId As Integer, reportQuery As String, nameOrigin As String)
        ' The outer handler catches failures inside the error path itself, such as the failure
        ' update not reaching the database, so _onComplete is still reached.
        Try

            Dim local_id = reportId
            Dim local_schedule_history = reportScheduleHistoryId
            ' Only the query is expanded here; the report name gets its own expansion inside the
            ' first update statement.
            Dim local_query = ReplaceMacros(reportQuery)
            Dim conn As SqlConnection = New SqlConnection(_dsn)
            Dim command As SqlCommand, dr As SqlDataReader, sw As StreamWriter
            Dim s As String
            Dim records As Integer, cellcount As Integer, bytecount As Integer
            Dim ii As Integer
            Try
                Serilog.Log.Information("Worker started for report id " & local_id)
                Serilog.Log.Information("Currently " & MelroroCommon.activeWorkers & " active worker(s) out of " & MelroroCommon.report_max_workers)

                ' A newly constructed SqlConnection is closed, so this opens it; the same check
                ' before each later update reopens it if needed.
                If conn.State <> ConnectionState.Open Then conn.Open()

                ' Clearing time_completed makes a rerun of the same id count as unfinished in the
                ' schedule-history check until it ends again. The expanded name passes through
                ' MelroroCommon.toSQLstr before it is placed into the statement text.
                command = New SqlCommand("update report set time_executed = getdate(), time_completed = null, str_name = '" & MelroroCommon.toSQLstr(ReplaceMacros(nameOrigin)) & "', int_status = " & 1 & " where id = " & local_id, conn)
                command.ExecuteNonQuery()
                command = New SqlCommand(local_query, conn)
                ' CommandTimeout is in seconds; a query that runs longer throws and takes the
                ' failure path, which marks the row with 3.
                command.CommandTimeout = MelroroCommon.report_query_timeout
                dr = command.ExecuteReader

                ' The file is named after the report id, so id 42 writes 42.result under
                ' report_result_path; CreateText overwrites an earlier result for the same id.
                sw = File.CreateText(MelroroCommon.report_result_path & local_id & ".result")

                s = ""
                records = 0
                bytecount = 0
                ' Column count of the result set, stored later as int_cols.
                cellcount = dr.FieldCount
                ' Header line: the column names joined by tabs, so columns Id and Name give Id, a
                ' tab, then Name.
                For ii = 0 To dr.FieldCount - 1
                    If ii > 0 Then s = s & vbTab
                    s = s & dr.GetName(ii)
                Next
                sw.WriteLine(s)
                ' Adds the line's character count plus 2 for the line terminator that WriteLine
                ' appends; a two-character header therefore adds 4.
                bytecount = bytecount + Len(s) + 2

                ' Each row is written as soon as it is read, so the full result set is never held
                ' in memory.
                Do While dr.Read
                    s = ""
                    For ii = 0 To dr.FieldCount - 1
                        If ii > 0 Then s = s & vbTab
                        Try
                            ' If reading or encoding one cell throws, that cell becomes the marker
                            ' [FEL] and the rest of the row and report continue.
                            s = s & MelroroCommon.encode(dr(ii))
                        Catch ex As Exception
                            s = s & "[FEL]"
                        End Try
                    Next
                    sw.WriteLine(s)
                    records = records + 1
                    bytecount = bytecount + Len(s) + 2
                Loop
                ' Closing the reader frees the connection for the following update, and closing
                ' the writer flushes the file before its totals are recorded.
                dr.Close()
                sw.Close()

                If conn.State <> ConnectionState.Open Then conn.Open()
                ' For a two-column query that returns 3 rows, this stores int_rows = 3, int_cols =
                ' 2, and int_size as the header length plus the three row lengths, each with 2
                ' added.
                command = New SqlCommand("update report set time_completed = getdate(), int_status = " & 2 & ", int_rows = " & records & ", int_cols = " & cellcount & ", int_size = " & bytecount & " where id = " & local_id,
                                         conn)
                command.ExecuteNonQuery()
                Serilog.Log.Information("Worker completed report id " & local_id)

                ' reportScheduleHistoryId is an Integer, so IsDBNull returns False and this block
                ' runs after every successful report.
                If (Not IsDBNull(reportScheduleHistoryId)) Then
                    ' Counts reports in the same schedule history that are not deleted, were
                    ' requested, and have no time_completed. This report was stamped complete just
                    ' above, so a count of zero means it was the last one to finish.
                    Dim c As SqlCommand = New SqlCommand("select count(id) as numincomplete from report where int_schedule_history = " & reportScheduleHistoryId & " and int_deleted = 0 and time_requested is not null and time_completed is null", conn)
                    Dim d As SqlDataReader = c.ExecuteReader()
                    If d.Read Then
                        ' Only a zero count triggers the dispatch; any other count is just logged.
                        If d("numincomplete") = 0 Then
                            SendMail(local_schedule_history)
                        Else
                            Serilog.Log.Information(d("numincomplete") & " report(s) remaining before dispatch of int_schedule_history " & local_schedule_history)
                        End If
                    End If
                    d.Close()
                End If

            Catch ex As Exception
                ' The reader and writer are released first so the connection can run the failure
                ' update and the result file can be reopened for appending.
                Serilog.Log.Error(ex, "reportWorker error processing id " & local_id & ": " + ex.ToString())
                If Not dr Is Nothing Then
                    If Not dr.IsClosed Then dr.Close()
                End If
                ' sw is still Nothing when the failure came before the file was created; closing
                ' an already closed writer again has no further effect.
                If Not sw Is Nothing Then
                    sw.Close()
                End If
                ' The failure may have come before Open or may have left the connection closed, so
                ' it is reopened here; if this also throws, the outer handler takes over.
                If conn.State <> ConnectionState.Open Then conn.Open()
                ' Stamping time_completed with status 3 removes this report from the unfinished
                ' count, so a failed report does not hold back the dispatch of its schedule
                ' history.
                command = New SqlCommand("update report set time_completed = getdate(), int_status = " & 3 & " where id = " & local_id, conn)
                command.ExecuteNonQuery()
                If (Not IsDBNull(reportScheduleHistoryId)) Then
                    Dim c As SqlCommand = New SqlCommand("select count(id) as numincomplete from report where int_schedule_history = @schedulehistory and int_deleted = 0 and time_requested is not null and time_completed is null", conn)
                    c.Parameters.AddWithValue("@schedulehistory", reportScheduleHistoryId)
                    Dim d As SqlDataReader = c.ExecuteReader()
                    ' AndAlso skips reading the column when no row came back. The reader is closed
                    ' before SendMail, which can block for minutes while it retries.
                    If d.Read AndAlso d("numincomplete") = 0 Then
                        d.Close()
                        SendMail(local_schedule_history)
                    End If
                    ' Closes the reader on the paths where SendMail was not called.
                    If Not d.IsClosed Then d.Close()
                End If
                ' Appends the exception text after any rows already written; if the failure came
                ' before the file existed, AppendText creates it and it holds only the error.
                sw = File.AppendText(MelroroCommon.report_result_path & reportId & ".result")
                sw.WriteLine(ex.ToString)
                sw.Close()
            Finally
                ' Runs on both the success and the failure path and closes the connection that
                ' this call opened.
                If conn.State = ConnectionState.Open Then conn.Close()
            End Try
        Catch ex As Exception
            ' Failures inside the error path, such as the failure update or the file append, end
            ' here and are only logged.
            Serilog.Log.Error(ex, "reportWorker error outside: " & ex.ToString())
        End Try
        ' Reached after every path above because both handlers catch Exception.
        _onComplete.Invoke()
    End Sub


    ''' <summary>
    ''' Asks the web application to dispatch one schedule history with an HTTP GET to
    ''' report_mail.asp, passing system_hash and the history id. A response that GetResponse returns
    ''' without throwing counts as success, while error status codes, timeouts and connection
    ''' failures throw and cause a retry. With the default of 5 attempts the waits are 8, 27, 64,
    ''' 125 and 216 seconds, 440 in all, and a wait follows the last failure as well.
    ''' </summary>
    Private Sub SendMail(workerReportScheduleHistoryId as Integer, Optional ByVal maxAttempts As Integer = 5)
        Dim attempt As Integer = 1
        ' Keeps the latest failure for the final error log. It stays Nothing only when maxAttempts
        ' is below 1, in which case no request is made.
        Dim ex As Exception = Nothing
        While attempt <= maxAttempts
            Serilog.Log.Information(String.Format("Dispatching int_schedule_history {0}", workerReportScheduleHistoryId))

            Try
                Dim reply As String = ""
                Dim hwreq As HttpWebRequest = WebRequest.Create(String.Format("{0}report_mail.asp?hash={1}&int_schedule_history={2}", MelroroCommon.system_base_full_url, MelroroCommon.system_hash, workerReportScheduleHistoryId))
                ' The timeout is in milliseconds, so 300000 gives each attempt five minutes to get
                ' a response.
                hwreq.Timeout = 300000
                Dim hwrsp As System.Net.WebResponse = hwreq.GetResponse()
                Dim partdata As System.IO.StreamReader = New System.IO.StreamReader(hwrsp.GetResponseStream())
                reply = partdata.ReadToEnd()
                partdata.Close()
                hwrsp.Close()
                Serilog.Log.Information(String.Format("Reply: {0}", reply))
                ' Returns on the first response, which skips the remaining attempts and the final
                ' error log.
                Return

            Catch error_ As Exception
                ex = error_

            End Try

            ' The wait grows as the cube of attempt + 1, so attempt 1 waits 2^3 = 8 seconds and
            ' attempt 2 waits 27.
            Dim delay = TimeSpan.FromSeconds(Math.Pow(attempt + 1, 3))
            Serilog.Log.Information(String.Format("Failed to dispatching int_schedule_history {0}. Attempt {1}. Retry in {2} seconds. Error Message {3}", workerReportScheduleHistoryId, attempt, delay.TotalSeconds, ex.Message))
            attempt += 1
            Thread.Sleep(delay)
        End While

        ' Reached only after every attempt has failed; the last exception is logged at error
        ' level.
        If ex IsNot Nothing Then
            Serilog.Log.Error(ex, ex.Message)
        End If
    End Sub

    ''' <summary>
    ''' Replaces each bracketed token in input with a value computed from Date.Today. The result is
    ''' returned as Object because no return type is declared. Month rows start from DateAdd("d", 1
    ''' - Day(today), today), the first of the current month: on 18 March, 1 - 18 = -17 gives 1
    ''' March, and that date is then shifted by whole months. A month shift clamps to the end of the
    ''' target month, so on 10 March of a non-leap year the 29th-of-last-month row computes 29 March
    ''' minus one month and gets 28 February.
    ''' </summary>
    Private Function ReplaceMacros(ByVal input As String)

        ' Column 0 holds the literal token and column 1 its replacement, a Date for most rows and
        ' a fixed yyyy-MM-dd string for the year and Q1–Q4 rows. The two-weeks-back rows start
        ' from today minus 7 and subtract a further ((w + 5) Mod 7) + 7 minus the day index, so on
        ' a Wednesday that week's Monday lands 16 days back. Quarter rows subtract (Month - 1) Mod
        ' 3 months: in May that is 1, giving 1 April, and the end-of-quarter row adds 2 months to
        ' 1 May and steps back one day to 30 June.
        Dim dr(,)

        ' Weekday with FirstDayOfWeek.Sunday gives Sunday = 1 through Saturday = 7.
        ' Previous-weekday rows step back ((w + k) Mod 7) + 1 days, which is always 1 to 7: on a
        ' Wednesday (w = 4) the previous Monday is (8 Mod 7) + 1 = 2 days back. Next-weekday rows
        ' step forward 7 minus that amount, 0 to 6 days, so on a Monday the next-Monday row gives
        ' today. Week rows use -(w + 5) Mod 7, where unary minus applies first and Mod keeps the
        ' sign of the dividend. A Wednesday gives -2 and a Sunday gives -6, both landing on the
        ' Monday of a Monday-to-Sunday week. Each later day adds 1, and the other weeks add or
        ' subtract 7.
        dr = {
                {"<i förrgår>", DateAdd("d", -2, Date.Today)},
                {"<igår>", DateAdd("d", -1, Date.Today)},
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
                {"<föregående föregående fredag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) Mod 7) + 1) + 7), Date.Today)},
                {"<nästa måndag>", DateAdd("d", -((((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 4) Mod 7) + 1) - 7), Date.Today)},
                {"<nästa tisdag>", DateAdd("d", -((((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 3) Mod 7) + 1) - 7), Date.Today)},
                {"<nästa onsdag>", DateAdd("d", -((((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 2) Mod 7) + 1) - 7), Date.Today)},
                {"<nästa torsdag>", DateAdd("d", -((((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 1) Mod 7) + 1) - 7), Date.Today)},
                {"<nästa fredag>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) Mod 7) + 1) - 7), Date.Today)},
                {"<nästa lördag>", DateAdd("d", -((((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 6) Mod 7) + 1) - 7), Date.Today)},
                {"<nästa söndag>", DateAdd("d", -((((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) + 1) - 7), Date.Today)},
                {"<måndag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) + 7), DateAdd("d", -7, Date.Today))},
                {"<tisdag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) - 1 + 7), DateAdd("d", -7, Date.Today))},
                {"<onsdag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) - 2 + 7), DateAdd("d", -7, Date.Today))},
                {"<torsdag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) - 3 + 7), DateAdd("d", -7, Date.Today))},
                {"<fredag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) - 4 + 7), DateAdd("d", -7, Date.Today))},
                {"<lördag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) - 5 + 7), DateAdd("d", -7, Date.Today))},
                {"<söndag förrförra veckan>", DateAdd("d", -(((Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7) - 6 + 7), DateAdd("d", -7, Date.Today))},
                {"<måndag föregående vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 - 7, Date.Today)},
                {"<tisdag föregående vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 1 - 7, Date.Today)},
                {"<onsdag föregående vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 2 - 7, Date.Today)},
                {"<torsdag föregående vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 3 - 7, Date.Today)},
                {"<fredag föregående vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 4 - 7, Date.Today)},
                {"<lördag föregående vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 5 - 7, Date.Today)},
                {"<söndag föregående vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 6 - 7, Date.Today)},
                {"<måndag denna vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7, Date.Today)},
                {"<tisdag denna vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 1, Date.Today)},
                {"<onsdag denna vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 2, Date.Today)},
                {"<torsdag denna vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 3, Date.Today)},
                {"<fredag denna vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 4, Date.Today)},
                {"<lördag denna vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 5, Date.Today)},
                {"<söndag denna vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 6, Date.Today)},
                {"<måndag nästa vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 7, Date.Today)},
                {"<tisdag nästa vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 1 + 7, Date.Today)},
                {"<onsdag nästa vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 2 + 7, Date.Today)},
                {"<torsdag nästa vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 3 + 7, Date.Today)},
                {"<fredag nästa vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 4 + 7, Date.Today)},
                {"<lördag nästa vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 5 + 7, Date.Today)},
                {"<söndag nästa vecka>", DateAdd("d", -(Weekday(Date.Today, FirstDayOfWeek.Sunday) + 5) Mod 7 + 6 + 7, Date.Today)},
                {"<första dagen förrförrförra månaden>", DateAdd("m", -3, DateAdd("d", (1 - Day(Date.Today)), Date.Today))},
                {"<sista dagen förrförrförra månaden>", DateAdd("d", -1, DateAdd("m", -2, DateAdd("d", 1 - Day(Date.Today), Date.Today)))},
                {"<första dagen förrförra månaden>", DateAdd("m", -2, DateAdd("d", (1 - Day(Date.Today)), Date.Today))},
                {"<sista dagen förrförra månaden>", DateAdd("d", -1, DateAdd("m", -1, DateAdd("d", 1 - Day(Date.Today), Date.Today)))},
                {"<första dagen förra månaden>", DateAdd("m", -1, DateAdd("d", (1 - Day(Date.Today)), Date.Today))},
                {"<7:e förra månaden>", DateAdd("m", -1, DateAdd("d", (7 - Day(Date.Today)), Date.Today))},
                {"<8:e förra månaden>", DateAdd("m", -1, DateAdd("d", (8 - Day(Date.Today)), Date.Today))},
                {"<14:e förra månaden>", DateAdd("m", -1, DateAdd("d", (14 - Day(Date.Today)), Date.Today))},
                {"<15:e förra månaden>", DateAdd("m", -1, DateAdd("d", (15 - Day(Date.Today)), Date.Today))},
                {"<16:e förra månaden>", DateAdd("m", -1, DateAdd("d", (16 - Day(Date.Today)), Date.Today))},
                {"<21:a förra månaden>", DateAdd("m", -1, DateAdd("d", (21 - Day(Date.Today)), Date.Today))},
                {"<22:e förra månaden>", DateAdd("m", -1, DateAdd("d", (22 - Day(Date.Today)), Date.Today))},
                {"<28:e förra månaden>", DateAdd("m", -1, DateAdd("d", (28 - Day(Date.Today)), Date.Today))},
                {"<29:e förra månaden>", DateAdd("m", -1, DateAdd("d", (29 - Day(Date.Today)), Date.Today))},
                {"<sista dagen förra månaden>", DateAdd("d", -Day(Date.Today), Date.Today)},
                {"<första dagen denna månad>", DateAdd("d", 1 - Day(Date.Today), Date.Today)},
                {"<7:e denna månad>", DateAdd("d", 7 - Day(Date.Today), Date.Today)},
                {"<8:e denna månad>", DateAdd("d", 8 - Day(Date.Today), Date.Today)},
                {"<14:e denna månad>", DateAdd("d", 14 - Day(Date.Today), Date.Today)},
                {"<15:e denna månad>", DateAdd("d", 15 - Day(Date.Today), Date.Today)},
                {"<16:e denna månad>", DateAdd("d", 16 - Day(Date.Today), Date.Today)},
                {"<21:a denna månad>", DateAdd("d", 21 - Day(Date.Today), Date.Today)},
                {"<22:e denna månad>", DateAdd("d", 22 - Day(Date.Today), Date.Today)},
                {"<28:e denna månad>", DateAdd("d", 28 - Day(Date.Today), Date.Today)},
                {"<29:e denna månad>", DateAdd("d", 29 - Day(Date.Today), Date.Today)},
                {"<sista dagen denna månad>", DateAdd("d", -1, DateAdd("m", 1, DateAdd("d", 1 - Day(Date.Today), Date.Today)))},
                {"<första dagen nästa månad>", DateAdd("m", 1, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<sista dagen nästa månad>", DateAdd("d", -1, DateAdd("m", 2, DateAdd("d", 1 - Day(Date.Today), Date.Today)))},
                {"<första dagen förra året>", Year(Date.Today) - 1 & "-01-01"},
                {"<sista dagen förra året>", Year(Date.Today) - 1 & "-12-31"},
                {"<första dagen detta år>", Year(Date.Today) & "-01-01"},
                {"<sista dagen detta år>", Year(Date.Today) & "-12-31"},
                {"<första dagen nästa år>", Year(Date.Today) + 1 & "-01-01"},
                {"<sista dagen nästa år>", Year(Date.Today) + 1 & "-12-31"},
                {"<första dagen i månaden för 4 mån sedan>", DateAdd("m", -4, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 5 mån sedan>", DateAdd("m", -5, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 6 mån sedan>", DateAdd("m", -6, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 7 mån sedan>", DateAdd("m", -7, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 8 mån sedan>", DateAdd("m", -8, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 9 mån sedan>", DateAdd("m", -9, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 10 mån sedan>", DateAdd("m", -10, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 11 mån sedan>", DateAdd("m", -11, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 12 mån sedan>", DateAdd("m", -12, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 13 mån sedan>", DateAdd("m", -13, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 23 mån sedan>", DateAdd("m", -23, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 24 mån sedan>", DateAdd("m", -24, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 25 mån sedan>", DateAdd("m", -25, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 35 mån sedan>", DateAdd("m", -35, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 36 mån sedan>", DateAdd("m", -36, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i månaden för 37 mån sedan>", DateAdd("m", -37, DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i Q1>", Year(Date.Today) & "-01-01"},
                {"<första dagen i Q2>", Year(Date.Today) & "-04-01"},
                {"<första dagen i Q3>", Year(Date.Today) & "-07-01"},
                {"<första dagen i Q4>", Year(Date.Today) & "-10-01"},
                {"<sista dagen i Q1>", Year(Date.Today) & "-03-31"},
                {"<sista dagen i Q2>", Year(Date.Today) & "-06-30"},
                {"<sista dagen i Q3>", Year(Date.Today) & "-09-30"},
                {"<sista dagen i Q4>", Year(Date.Today) & "-12-31"},
                {"<första dagen i nuvarande kvartal>", DateAdd("m", -((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i föregående kvartalet>", DateAdd("m", -3 - ((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i förrförra kvartalet>", DateAdd("m", -6 - ((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i förrförrförra kvartalet>", DateAdd("m", -9 - ((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<första dagen i förrförrförrförra kvartalet>", DateAdd("m", -12 - ((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today))},
                {"<sista dagen i nuvarande kvartal>", DateAdd("d", -1, DateAdd("m", 3 - ((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today)))},
                {"<sista dagen i föregående kvartal>", DateAdd("d", -1, DateAdd("m", 0 - ((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today)))},
                {"<sista dagen i förrförra kvartalet>", DateAdd("d", -1, DateAdd("m", -3 - ((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today)))},
                {"<sista dagen i förrförrförra kvartalet>", DateAdd("d", -1, DateAdd("m", -6 - ((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today)))},
                {"<sista dagen i förrförrförrförra kvartalet>", DateAdd("d", -1, DateAdd("m", -9 - ((Month(Date.Today) - 1) Mod 3), DateAdd("d", 1 - Day(Date.Today), Date.Today)))},
                {"<5 dagar sedan>", DateAdd("d", -5, Date.Today)},
                {"<7 dagar sedan>", DateAdd("d", -7, Date.Today)},
                {"<10 dagar sedan>", DateAdd("d", -10, Date.Today)},
                {"<14 dagar sedan>", DateAdd("d", -14, Date.Today)},
                {"<20 dagar sedan>", DateAdd("d", -20, Date.Today)},
                {"<30 dagar sedan>", DateAdd("d", -30, Date.Today)},
                {"<60 dagar sedan>", DateAdd("d", -60, Date.Today)},
                {"<90 dagar sedan>", DateAdd("d", -90, Date.Today)},
                {"<120 dagar sedan>", DateAdd("d", -120, Date.Today)},
                {"<180 dagar sedan>", DateAdd("d", -180, Date.Today)},
                {"<5 dagar framåt>", DateAdd("d", 5, Date.Today)},
                {"<7 dagar framåt>", DateAdd("d", 7, Date.Today)},
                {"<10 dagar framåt>", DateAdd("d", 10, Date.Today)},
                {"<14 dagar framåt>", DateAdd("d", 14, Date.Today)},
                {"<20 dagar framåt>", DateAdd("d", 20, Date.Today)},
                {"<30 dagar framåt>", DateAdd("d", 30, Date.Today)},
                {"<60 dagar framåt>", DateAdd("d", 60, Date.Today)},
                {"<90 dagar framåt>", DateAdd("d", 90, Date.Today)},
                {"<120 dagar framåt>", DateAdd("d", 120, Date.Today)},
                {"<180 dagar framåt>", DateAdd("d", 180, Date.Today)}
            }
        ' UBound without a dimension argument returns the last index of the first dimension, so
        ' each table row is applied once, in table order.
        For ii As Object = 0 To UBound(dr)
            ' Replace takes strings, so each Date is converted with VB's string conversion, which
            ' follows the current culture's short date format; the year and quarter strings are
            ' inserted as written.
            input = Replace(input, dr(ii, 0), dr(ii, 1))
        Next
        ' Tokens that match no table row are left in the text unchanged.
        Return input
    End Function
End Class
