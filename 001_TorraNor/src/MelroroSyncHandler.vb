Imports System.Data.SqlClient
Imports System.IO
Imports JalraTor.EntityFramework
Imports AdkNetWrapper

Partial Module MelroroSyncHandler
    ''' <summary>
    ''' Module-level and untyped, so it holds whatever status value the current config row has;
    ''' syncHandler overwrites it for each dispatched row and reads it again after the sync modules
    ''' have run, to pick the completion update.
    ''' </summary>
    Public adkError As Api.ADKERROR
    Public int_status = 0
    ''' <summary>
    ''' Cache of the company ids that have pending external_sync rows. It is shared by all callers
    ''' of externalSyncToProcessExists and rebuilt at most once every two seconds.
    ''' </summary>
    Private externalSyncToProcessCompanies As List(Of Integer)
    ''' <summary>
    ''' Starts at DateTime.MinValue, so the first call always finds the cache stale and loads it.
    ''' </summary>
    Private externalSyncToProcessCacheTimestamp As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Tells whether a company has pending external_sync work. A row is pending when it is not
    ''' completed and its retry back-off has passed: with 0 attempts it is pending at once, after 1
    ''' attempt once 600 s have passed since time_executed, after 2 attempts once 7200 s have
    ''' passed, and after 3 attempts once 72000 s have passed; a row with 4 or more attempts is
    ''' never pending. Retries (1 to 3 attempts) also need int_noretry to be null or 0. Example: 2
    ''' attempts with the last executed 3600 s ago is not pending until 7200 s.
    ''' </summary>
    Public Function externalSyncToProcessExists(int_company As Integer) As Boolean
        ' The seconds since DateTime.MinValue are far above 2, so a never-loaded cache is
        ' refreshed. Otherwise the database is queried at most once per two seconds, however many
        ' companies are checked.
        If DateDiff(DateInterval.Second, externalSyncToProcessCacheTimestamp, Now) >= 2 Then
            externalSyncToProcessCompanies = New List(Of Integer)
            Dim sqlString As String = "select distinct int_company from external_sync with (nolock) where time_completed is null and ( (isnull(int_attempts, 0) = 0) or (isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or (isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or (isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000) ) and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0)"
            ' Uses the shared query and rs2 fields and relies on conn2 already being open, which
            ' syncHandler keeps it.
            query = New SqlClient.SqlCommand(sqlString, conn2)
            rs2 = query.ExecuteReader
            While rs2.Read
                externalSyncToProcessCompanies.Add(Integer.Parse(rs2("int_company")))
            End While
            rs2.Close()
            ' The timestamp is set only after a full read. If the read throws, the timestamp stays
            ' old and the next call queries again instead of trusting the partly filled list.
            externalSyncToProcessCacheTimestamp = DateTime.Now
        End If
        ' The query uses distinct, so each company id appears at most once and a linear IndexOf
        ' over the list is enough.
        Return externalSyncToProcessCompanies.IndexOf(int_company) > -1
    End Function
    ''' <summary>
    ''' The service loop. The outer Do creates the four connections and, after any failure, logs,
    ''' waits 30 s and starts over. The inner Do polls once a second for config rows of this
    ''' instance's int_group that are due. For each row it marks the run started, calls every sync
    ''' module, handles resource types 13 and 190 itself, then writes the completion state. Only a
    ''' ThreadAbortException leaves the outer loop.
    ''' </summary>
    Public Sub syncHandler()
        ' Per-config-id time of the last dispatch, used as a 2-second cooldown. It is declared
        ' outside the outer Do, so it survives connection restarts. It keeps a row that the query
        ' returns again (a status-2 row ignores its interval, and a priority row can appear once
        ' per due row of its company) from running twice within 2 s.
        Dim lastRunTime As New Dictionary(Of Integer, DateTime)
        Do
            Try
                log("syncHandler started")
                ' The jobs write into these work folders of the program folder and do not make them.
                Directory.CreateDirectory(TEMP_FOLDER)
                Directory.CreateDirectory(UPLOAD_FOLDER)
                ' conn1 carries the main reader rs1, which stays open while its rows are handled.
                ' Status updates therefore go through conn2, and the inline imports go through
                ' conn3.
                conn1 = New SqlConnection(dsn)
                conn2 = New SqlConnection(dsn)
                conn3 = New SqlConnection(dsn)
                conn4 = New SqlConnection(dsn)
                log("Main loop started")
                log("Entering syncHandler try-catch")

                Try
                    Do

                        ' Checked on every poll, because other code closes connections. The
                        ' type-190 import closes conn3 when it finishes, for example.
                        If conn1.State <> ConnectionState.Open Then
                            conn1.Open()
                        End If

                        If conn2.State <> ConnectionState.Open Then
                            conn2.Open()
                        End If
                        If conn3.State <> ConnectionState.Open Then
                            conn3.Open()
                        End If
                        If conn4.State <> ConnectionState.Open Then
                            conn4.Open()
                        End If


                        ' SET LANGUAGE also sets DATEFIRST for the conn1 session; Swedish uses
                        ' Monday as day 1. The weekday mask in the query depends on this:
                        ' datepart(dw) runs from 1 (Monday) to 7 (Sunday), so power(2, dw) runs
                        ' from 2 to 128. Example: Wednesday gives dw 3, which is bit 8.
                        Dim setAttribs As New SqlClient.SqlCommand("SET LANGUAGE Swedish", conn1)
                        setAttribs.ExecuteNonQuery()


                        ' Self-join by company. A p1 row with int_priority 1 pairs with every due
                        ' row p2 of its company, and any other p1 row pairs only with itself. Both
                        ' rows must be active (int_status <> 0), have a non-negative interval, and
                        ' be due: seconds since time_lastrun must be at least int_interval (a null
                        ' time_lastrun counts as due), or int_status must be 2. Each row must also
                        ' be inside its HH:mm start window, which is compared as text. An empty
                        ' bound leaves that side open, and after > before wraps over midnight:
                        ' 22:00 to 06:00 matches 23:15 and 05:30. The mask isnull default
                        ' 2+4+…+128 = 254 allows every weekday. int_autoresync uses the same
                        ' window logic with the resync columns and int_resyncinterval.
                        query = New SqlClient.SqlCommand("select p1.*, " & vbCrLf & _
                                "(select top 1 str_trashcustomerno from company with (nolock) where company.id = p1.int_company) as str_trashcustomerno, " & vbCrLf & _
                                 "case when " & vbCrLf & _
                                 "p1.int_resyncinterval > 0 " & vbCrLf & _
                                 "and isnull(datediff(second, p1.time_lastresync, getdate()), p1.int_resyncinterval) >= p1.int_resyncinterval " & vbCrLf & _
                                 "and (" & vbCrLf & _
                                 "(" & vbCrLf & _
                                 "(p1.time_resyncafter = '' or left(convert(time, GETDATE()), 5) >= p1.time_resyncafter) " & vbCrLf & _
                                 "and (p1.time_resyncbefore = '' or left(convert(time, GETDATE()), 5) < p1.time_resyncbefore) " & vbCrLf & _
                                 ") or (" & vbCrLf & _
                                 "p1.time_resyncafter > p1.time_resyncbefore " & vbCrLf & _
                                 "and (" & vbCrLf & _
                                 "(p1.time_resyncafter = '' or left(convert(time, GETDATE()), 5) >= p1.time_resyncafter) " & vbCrLf & _
                                 "or (p1.time_resyncbefore = '' or left(convert(time, GETDATE()), 5) < p1.time_resyncbefore) " & vbCrLf & _
                                 ")" & vbCrLf & _
                                 ")" & vbCrLf & _
                                 ")" & vbCrLf & _
                                 "then 1 else 0 end as int_autoresync " & vbCrLf & _
                                 "from external_sync_config p1 with (nolock), external_sync_config p2 with (nolock) " & vbCrLf & _
                                        "where p1.int_company = p2.int_company " & vbCrLf & _
                                        "and (p1.int_priority = 1 or p1.id = p2.id) " & vbCrLf & _
                                        "and p1.int_group = " & int_group & " " & vbCrLf & _
                                        "and p2.int_group = " & int_group & " " & vbCrLf & _
                                        "and p1.int_interval >= 0 " & vbCrLf & _
                                        "and p2.int_interval >= 0 " & vbCrLf & _
                                        "and p1.int_status <> " & 0 & " " & vbCrLf & _
                                        "and p2.int_status <> " & 0 & " " & vbCrLf & _
                                        "and (isnull(datediff(second,p1.time_lastrun, getdate()), p1.int_interval) >= p1.int_interval or p1.int_status = " & 2 & ") " & vbCrLf & _
                                        "and (isnull(datediff(second,p2.time_lastrun, getdate()), p2.int_interval) >= p2.int_interval or p2.int_status = " & 2 & ") " & vbCrLf & _
                                        "and (" & vbCrLf & _
                                        "(" & vbCrLf & _
                                        "(p1.time_startafter = '' or left(convert(time, GETDATE()), 5) >= p1.time_startafter) " & vbCrLf & _
                                        "and (p1.time_startbefore = '' or left(convert(time, GETDATE()), 5) < p1.time_startbefore) " & vbCrLf & _
                                        ") or (" & vbCrLf & _
                                        "p1.time_startafter > p1.time_startbefore " & vbCrLf & _
                                        "and (" & vbCrLf & _
                                        "(p1.time_startafter = '' or left(convert(time, GETDATE()), 5) >= p1.time_startafter) " & vbCrLf & _
                                        "or (p1.time_startbefore = '' or left(convert(time, GETDATE()), 5) < p1.time_startbefore) " & vbCrLf & _
                                        ")" & vbCrLf & _
                                        ") or p1.int_status = " & 2 & " " & vbCrLf & _
                                        ") " & vbCrLf & _
                                        "and (" & vbCrLf & _
                                        "(" & vbCrLf & _
                                        "(p2.time_startafter = '' or left(convert(time, GETDATE()), 5) >= p2.time_startafter) " & vbCrLf & _
                                        "and (p2.time_startbefore = '' or left(convert(time, GETDATE()), 5) < p2.time_startbefore) " & vbCrLf & _
                                        ") or (" & vbCrLf & _
                                        "p2.time_startafter > p2.time_startbefore " & vbCrLf & _
                                        "and (" & vbCrLf & _
                                        "(p2.time_startafter = '' or left(convert(time, GETDATE()), 5) >= p2.time_startafter) " & vbCrLf & _
                                        "or (p2.time_startbefore = '' or left(convert(time, GETDATE()), 5) < p2.time_startbefore) " & vbCrLf & _
                                        ")" & vbCrLf & _
                                        ") or p2.int_status = " & 2 & " " & vbCrLf & _
                                        ") " & vbCrLf & _
                                        "and isnull(p1.int_weekdays, 2+4+8+16+32+64+128) & power(2, datepart(dw, GETDATE())) > 0 " & vbCrLf & _
                                        "order by p2.int_company, p2.int_resourcetype", conn1)
                        ' rs1 is a shared module field; the error handler below closes it if it is
                        ' still open.
                        rs1 = query.ExecuteReader
                        ' Becomes True only when a row passes the cooldown and has a positive
                        ' status. Rows skipped by the cooldown do not count.
                        Dim syncStarted As Boolean = False
                        Do While rs1.Read
                            Dim allowedByCooldown As Boolean = True

                            ' The cooldown is measured from the start of the previous dispatch,
                            ' not its end. A run that took longer than 2 s can therefore be
                            ' dispatched again right away when the query returns the row again.
                            If lastRunTime.ContainsKey(rs1("id")) Then
                                allowedByCooldown = DateDiff(DateInterval.Second, lastRunTime(rs1("id")), Now) >= 2
                            End If

                            If allowedByCooldown Then

                                If lastRunTime.ContainsKey(rs1("id")) Then
                                    lastRunTime(rs1("id")) = Now
                                Else
                                    lastRunTime.Add(rs1("id"), Now)
                                End If

                                ' The query only requires int_status <> 0, so negative values
                                ' still arrive here. The > 0 test below skips them without any
                                ' update.
                                int_status = rs1("int_status")

                                Dim int_autoresync = rs1("int_autoresync")

                                If int_status > 0 Then
                                    syncStarted = True

                                    Dim sqlCommand As String = ""

                                    Try
                                        ' An auto-resync turns the run into a status-2 run, both
                                        ' in the database and in the local int_status. Because of
                                        ' this, the completion step later stamps time_lastresync
                                        ' and sets the status back to 1.
                                        If int_autoresync = 1 Then
                                            int_status = 2

                                            ' time_lastrun is set when the run starts, so the next
                                            ' due check counts the interval from the start.
                                            ' Clearing time_lastruncompleted together with
                                            ' int_activity = 1 marks the row as running.
                                            sqlCommand = "update external_sync_config set str_syncerror = '', int_status = " & 2 & ", int_activity = " & 1 & ", time_lastrun = getdate(), time_lastruncompleted = null where id = " & rs1("id")
                                            Dim updateQuery As New SqlClient.SqlCommand(sqlCommand, conn2)
                                            updateQuery.ExecuteNonQuery()
                                        Else
                                            sqlCommand = "update external_sync_config set str_syncerror = '', int_activity = " & 1 & ", time_lastrun = getdate(), time_lastruncompleted = null  where id = " & rs1("id")
                                            Dim updateQuery As New SqlClient.SqlCommand(sqlCommand, conn2)
                                            updateQuery.ExecuteNonQuery()
                                        End If
                                    Catch ex As Exception
                                        ' This Throw lies outside the per-row handler below. It
                                        ' reaches the outer catch, which ends the polling loop and
                                        ' brings on the 30-second restart.
                                        Throw New Exception("ERROR - updating external_sync_config: sqlUpdate = " & sqlCommand, ex)
                                    End Try

                                    ' Loaded after the start update, so esc and esc2 already show
                                    ' int_activity 1 and any forced status 2. Each is read in its
                                    ' own context that is disposed at once, so the modules get
                                    ' detached entities. FirstOrDefault gives Nothing if the row
                                    ' no longer exists.
                                    Dim esc As JalraTor.external_sync_config

                                    Try
                                        Dim esc2 As JalraTor.EntityFramework.external_sync_config
                                        Using dbMelroro As New JalraTor.Models.MelroroContext(dsn)
                                            Dim configId As Integer = rs1("id")
                                            esc = (From o In dbMelroro.external_sync_config Where o.id = configId).FirstOrDefault()
                                        End Using

                                        Using dbMelroro2 As Entities = Entities.ConnectToSqlServer(MelroroCommon.dsn)
                                            Dim configId2 As Integer = rs1("id")
                                            esc2 = (From o In dbMelroro2.external_sync_config Where o.id = configId2).FirstOrDefault
                                        End Using

                                        ' Every dispatched row calls all of these handlers in this
                                        ' fixed order. If one throws, the rest are skipped for
                                        ' this row, the catch below logs the error, and the
                                        ' completion update still runs.
                                        InvoiceFileIntegration.SyncHandlerInvoiceFile()
                                        MelroroFtp.syncHandlerFtp(esc)
                                        SymbrioIntegration.SyncHandlerSymbrio(False)
                                        NavIntegration.SyncHandlerNav()
                                        DeDuIntegration.SyncHandlerDeDu()
                                        MelroroVisma.syncHandlerVisma()
                                        MelroroFortnox.syncHandlerFortnox()
                                        MelroroFortnox3.syncHandlerFortnox3(esc)
                                        MelroroPyramid.syncHandlerPyramid()
                                        MelroroOcabskador.syncHandlerOcabskador()
                                        MelroroBL.syncHandlerBL()
                                        MelroroBriljant.syncHandlerBriljant()
                                        MelroroBriljantASP.syncHandlerBriljantASP()
                                        MelroroSupplierinvoice.syncHandlerSupplierinvoice(esc)
                                        MelroroAKCS.syncHandlerAkcs()
                                        MelroroJalnevex.syncHandlerJalnevex()
                                        MelroroVismaeEkonomi.syncHandlerVismaeEkonomi()
                                        MelroroPriceImport.syncHandlerPriceImport(esc)
                                        MelroroEdiImport.syncHandlerEdiImport()
                                        MelroroImportExportGeneral.syncHandlerImportExportGeneral()

                                        CalraTo.SyncHandler.Run(dsn, esc2)
                                        GalleVik.SyncHandler.Run(dsn, esc2)
                                        NorbeMex.SyncHandler.Run(dsn, esc2)
                                        JalraTorbaseExport.SyncHandler.Run(dsn, esc2)
                                        IxneTor.SyncHandler.Run(dsn, esc2)
                                        Melroro.Also.SyncHandler.Run(dsn, esc2)
                                        Melroro.EmailSender.SyncHandler.Run(dsn, esc2)

                                        ' Two resource types are imported here after the modules,
                                        ' with settings from the config row's parameter columns.
                                        Select Case rs1("int_resourcetype")
                                            Case 13
                                                Try
                                                    Dim server As String = rs1("str_parameter1")
                                                    Dim user As String = rs1("str_parameter2")
                                                    Dim password As String = rs1("str_parameter3")
                                                    Dim retrieveReceiver As String = rs1("str_parameter4")
                                                    Dim tempFolder As String = TEMP_FOLDER
                                                    Dim client As New OpenPop.Pop3.Pop3Client
                                                    ' Plain POP3 on port 110 without SSL, using
                                                    ' parameter1 to parameter3 as server, user and
                                                    ' password.
                                                    client.Connect(server, 110, False)
                                                    client.Authenticate(user, password)
                                                    Dim count = client.GetMessageCount
                                                    ' POP3 message numbers start at 1, so the loop
                                                    ' covers 1 to the message count.
                                                    For i = 1 To count
                                                        ' A message is handled only if one of its To
                                                        ' addresses equals parameter4, ignoring case. Other
                                                        ' messages are left on the server untouched.
                                                        Dim skip As Boolean = True
                                                        Dim header As OpenPop.Mime.Header.MessageHeader = client.GetMessageHeaders(i)
                                                        For Each mailAddress In header.To
                                                            If mailAddress.MailAddress.Address.ToLower = retrieveReceiver.ToLower Then skip = False
                                                        Next
                                                        If Not skip Then
                                                            Dim message As OpenPop.Mime.Message = client.GetMessage(i)

                                                            For Each attachment As OpenPop.Mime.MessagePart In message.FindAllAttachments
                                                                ' GetFileName strips any directory part of the
                                                                ' attachment name, so the file always lands in the
                                                                ' rapid folder. FileMode.Create overwrites an
                                                                ' earlier attachment with the same name.
                                                                Dim filename As String = Path.GetFileName(attachment.FileName)
                                                                If Not System.IO.Directory.Exists(LOG_FOLDER & "/rapid/") Then System.IO.Directory.CreateDirectory(LOG_FOLDER & "/rapid/")
                                                                Dim stream_new As FileStream = File.Open(LOG_FOLDER & "/rapid/" & filename, FileMode.Create)
                                                                Dim binaryWriter As New BinaryWriter(stream_new)
                                                                binaryWriter.Write(attachment.Body)
                                                                binaryWriter.Close()


                                                                ' The saved attachment is read back in the system's
                                                                ' default ANSI code page.
                                                                Dim rapidXml As String = File.ReadAllText(LOG_FOLDER & "/rapid/" & filename, System.Text.Encoding.Default)
                                                                Dim int_id As Integer = 0

                                                                ' Splitting on the opening tag leaves the text
                                                                ' before the first case as its own piece. That piece
                                                                ' has no huvud/rader content and fails the check
                                                                ' below.
                                                                For Each xmlCase As String In Split(rapidXml, "<telepasscase>")

                                                                    Dim huvud = nodeContent(xmlCase, "huvud", "")
                                                                    Dim rader = nodeContent(xmlCase, "rader", "")
                                                                    If huvud <> "" And rader <> "" Then
                                                                        Dim noteringar = New Hashtable

                                                                        ' Builds a label-to-value table from the rows. A
                                                                        ' label that appears twice keeps its last value, and
                                                                        ' rows with an empty label are dropped.
                                                                        For Each xmlRad As String In Split(rader, "<rad")
                                                                            Dim ledtext = nodeContent(xmlRad, "ledtext", "")
                                                                            Dim data = nodeContent(xmlRad, "data", "")
                                                                            If ledtext <> "" Then noteringar(ledtext) = data
                                                                        Next

                                                                        If conn3.State <> ConnectionState.Open Then conn3.Open()
                                                                        ' A Hashtable lookup of a missing label gives
                                                                        ' Nothing, and CStr(Nothing) & "" turns that into an
                                                                        ' empty string. Cases without some labels are still
                                                                        ' inserted, with empty columns. The company comes
                                                                        ' from the config row, and status and deleted are
                                                                        ' both 0.
                                                                        query = New SqlClient.SqlCommand("insert into matter (int_category, str_reference, time_matter, str_description, str_invoice_name, str_contactperson, str_workingsite, str_contactphone, str_apartment, str_comment, int_company, int_status, int_deleted) values (@int_category, @str_reference, @time_matter, @str_description, @str_invoice_name, @str_contactperson, @str_workingsite, @str_contactphone, @str_apartment, @str_comment, " & rs1("int_company") & ", " & 0 & ", " & 0 & ")", conn3)
                                                                        query.Parameters.AddWithValue("@int_category", CStr(nodeContent(huvud, "telepassid", "")) & "")
                                                                        query.Parameters.AddWithValue("@str_reference", CStr(nodeContent(huvud, "telepasscaseid", "")) & "")
                                                                        query.Parameters.AddWithValue("@time_matter", CStr(nodeContent(huvud, "skapad", "")) & "")
                                                                        query.Parameters.AddWithValue("@str_description", CStr(noteringar("Felets art i korthet")) & "")
                                                                        query.Parameters.AddWithValue("@str_invoice_name", CStr(noteringar("Fastighetsvärd")) & "")
                                                                        query.Parameters.AddWithValue("@str_contactperson", CStr(noteringar("Kund/Hyresgäst")) & "")
                                                                        query.Parameters.AddWithValue("@str_workingsite", CStr(noteringar("Adress")) & "")
                                                                        query.Parameters.AddWithValue("@str_contactphone", CStr(noteringar("Telefonnummer")) & "")
                                                                        query.Parameters.AddWithValue("@str_apartment", CStr(noteringar("Lägenhetsnummer")) & "")
                                                                        query.Parameters.AddWithValue("@str_comment", CStr(noteringar("Noteringar")) & "")
                                                                        query.ExecuteNonQuery()
                                                                        ' Reuses the same command on conn3, so @@Identity
                                                                        ' returns the id created by this session's insert.
                                                                        ' int_id keeps only the last case's id, and it is
                                                                        ' used only in the log line.
                                                                        query.CommandText = "select @@Identity"
                                                                        int_id = query.ExecuteScalar
                                                                    End If

                                                                Next

                                                                stream_new.Close()


                                                                log("Rapid - Process xml, rs1(id) = " & rs1("id") & " filename = " & filename & " id from insert = " & int_id)
                                                            Next
                                                            ' The message is marked for deletion only after all
                                                            ' its attachments are processed. Under POP3
                                                            ' deletions take effect only when the session ends
                                                            ' with QUIT, so an exception before Disconnect
                                                            ' leaves the messages to be fetched again on the
                                                            ' next run.
                                                            client.DeleteMessage(i)
                                                        End If
                                                    Next
                                                    client.Disconnect()
                                                Catch ex As Exception
                                                    ' Wrapped with the step name and then logged by the
                                                    ' general catch below, so the row still gets its
                                                    ' completion update.
                                                    Throw New Exception("ERROR - externalSyncImportRapid", ex)
                                                End Try
                                            Case 190
                                                Try
                                                    If conn3.State <> ConnectionState.Open Then conn3.Open()
                                                    ' Copies the company's active imported_customer rows
                                                    ' into crm with salesman 0 and status 2. The
                                                    ' not-exists test on str_no skips customers already
                                                    ' present, so repeated runs add only new numbers.
                                                    query = New SqlClient.SqlCommand("insert into crm (str_corporateno, str_assigner, str_invoice_name, str_invoice_address1, str_invoice_address2, str_invoice_postcode, str_invoice_city, str_invoice_phone, str_invoice_mobile, str_invoice_fax, str_invoice_email, str_comment, int_salesman, int_status, int_deleted, time_created, time_modified, int_company, str_no, str_web, str_email, str_importantnotes) select str_corporateno, str_assigner, str_invoice_name, str_invoice_address1, str_invoice_address2, str_invoice_postcode, str_invoice_city, str_invoice_phone, str_invoice_mobile, str_invoice_fax, str_invoice_email, str_comment, 0, 2, 0, time_created, time_modified, int_company, str_no, '', str_invoice_email, '' from imported_customer with(nolock) where int_company = " & rs1("int_company") & " " & "and isnull(int_inactive, 0) = 0 " & "and not exists ( " & "select top 1 id " & "from crm with(nolock) " & "where int_company = " & rs1("int_company") & " " & "And str_no = imported_customer.str_no " & ")", conn3)
                                                    query.ExecuteNonQuery()
                                                    ' Closes conn3 after the import; the check at the
                                                    ' top of the next poll opens it again.
                                                    conn3.Close()
                                                Catch ex As Exception
                                                    Throw New Exception("ERROR - externalSyncImportCRMFromCustomer", ex)
                                                End Try

                                        End Select

                                    Catch exTR As Threading.ThreadAbortException
                                        ' Exit Do leaves only the innermost loop, which is the row
                                        ' loop. The rest of this pass's rows and this row's
                                        ' completion update are skipped.
                                        Exit Do
                                    Catch exSQL As SqlException
                                        ' Errors are logged and the row continues to its
                                        ' completion update, so it is not left marked as active.
                                        log(exSQL.ToString)
                                        ' watch out that no "Exit Do" comes here
                                    Catch ex As Exception
                                        log(ex.ToString)
                                        ' watch out that no "Exit Do" comes here
                                    End Try

                                    ' Completion step. The CASE expressions read the status
                                    ' currently in the database, not the local value. A config
                                    ' switched to 0 during the run therefore stays off.
                                    Dim sqlString2 = ""
                                    Try

                                        If conn2.State <> ConnectionState.Open Then conn2.Open()
                                        If int_status = 2 Then
                                            ' A status-2 run (requested or auto-resync) stamps
                                            ' time_lastresync and drops the status back to 1. The
                                            ' exception is a status already set to 0.
                                            sqlString2 = "update external_sync_config set int_activity = " & 0 & ", time_lastresync = getdate(), time_lastruncompleted = getdate(), int_status = (case when int_status = " & 0 & " then " & 0 & " else " & 1 & " end) where id = " & rs1("id")
                                            Dim updateQuery As New SqlClient.SqlCommand(sqlString2, conn2)
                                            updateQuery.ExecuteNonQuery()
                                        Else

                                            ' Example: the row was read with status 1, and someone
                                            ' set it to 2 during the run. The local int_status is
                                            ' 1, so this branch runs, keeps the 2, and the next
                                            ' poll picks the row up whatever its interval.
                                            sqlString2 = "update external_sync_config set int_activity = " & 0 & ", time_lastruncompleted = getdate(), int_status = (case when int_status = " & 2 & " then " & 2 & " when int_status = " & 0 & " then " & 0 & " else " & 1 & " end) where id = " & rs1("id")
                                            Dim updateQuery As New SqlClient.SqlCommand(sqlString2, conn2)
                                            updateQuery.ExecuteNonQuery()

                                        End If
                                    Catch ex As Exception
                                        ' Like the start update, this Throw ends the polling loop
                                        ' and brings on the 30-second restart.
                                        Throw New Exception("ERROR - int_status = externalSyncStatusResync: sqlString = " & sqlString2, ex)
                                    End Try
                                End If
                            End If
                        Loop
                        rs1.Close()

                        ' If open_visma_path still holds a path but this pass dispatched no row,
                        ' the Api session is closed. The path is cleared so the close happens only
                        ' once.
                        If open_visma_path <> "" And Not syncStarted Then
                            open_visma_path = ""
                            Api.AdkClose()
                            log("Company closed - synchronization was disabled")
                        End If

                        ' Polling pause between passes of the query.
                        Threading.Thread.Sleep(1000)
                    Loop
                Catch exTR As Threading.ThreadAbortException
                Catch ex As Exception
                    ' Logs the error and closes any open shared readers, so the connections
                    ' created on the restart do not meet a reader left over from the failed pass.
                    log(ex.ToString)
                    Try
                        If IsNothing(rs1) = False AndAlso rs1.IsClosed = False Then rs1.Close()
                        If IsNothing(rs2) = False AndAlso rs2.IsClosed = False Then rs2.Close()
                    Catch ex2 As Exception
                        ' No need to do anything here
                    End Try
                End Try
            Catch exTR As Threading.ThreadAbortException
                ' Leaving the outer loop ends the service thread after the final log line.
                Exit Do
            Catch ex As Exception
                log(ex.ToString)
            End Try
            ' Reached after any caught exception, not only connection failures. The inner polling
            ' loop has no other normal exit.
            log("DB connection failure, waiting 30 seconds before restart")
            System.Threading.Thread.Sleep(30000)
        Loop
        log("End of service thread")
    End Sub

    ''' <summary>
    ''' Attaches the detached entity to a fresh context and only then sets the counters. Changes
    ''' made after Attach are tracked and written by SaveChanges; values set before Attach would
    ''' count as unchanged.
    ''' </summary>
    Public Function UpdateSyncStatistics(ByVal totalUnits As Integer, ByVal processedUnits As Integer, ByVal syncConfig As JalraTor.external_sync_config) As Boolean
        Using dbMelroro As New JalraTor.Models.MelroroContext(dsn)
            dbMelroro.external_sync_config.Attach(syncConfig)

            syncConfig.int_total_units = totalUnits
            syncConfig.int_processed_units = processedUnits
            dbMelroro.SaveChanges()
        End Using
    End Function

    ''' <summary>
    ''' Id-based variant that runs on the shared conn2 and query fields. It does not open conn2, so
    ''' a closed connection ends in the logged failure and a False result.
    ''' </summary>
    Public Function UpdateSyncStatistics(ByVal totalUnits As Integer, ByVal processedUnits As Integer, ByVal externalSyncConfigId As Integer) As Boolean
        Dim success As Boolean = True
        Try
            query = New SqlClient.SqlCommand("update external_sync_config set int_total_units = @int_total_units, int_processed_units = @int_processed_units where id = @id", conn2)
            query.Parameters.AddWithValue("@int_total_units", totalUnits)
            query.Parameters.AddWithValue("@int_processed_units", processedUnits)
            query.Parameters.AddWithValue("@id", externalSyncConfigId)
            query.ExecuteNonQuery()
        Catch ex As Exception
            log("Could not update the external sync config table")
            success = False
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Stamps time_sync with the application machine's clock (Now). The id-based overload uses the
    ''' database server's getdate() instead.
    ''' </summary>
    Public Function UpdateSyncTime(ByVal syncConfig As JalraTor.external_sync_config) As Boolean
        Using dbMelroro As New JalraTor.Models.MelroroContext(dsn)
            dbMelroro.external_sync_config.Attach(syncConfig)

            syncConfig.time_sync = Now
            dbMelroro.SaveChanges()
        End Using
    End Function

    ''' <summary>
    ''' Empties time_sync after a record could not be fetched: the next run then fetches every record
    ''' again, as a first run does, instead of only those changed since this run began.
    ''' </summary>
    Public Sub ClearSyncTime(ByVal syncConfig As JalraTor.external_sync_config)
        Using dbMelroro As New JalraTor.Models.MelroroContext(dsn)
            dbMelroro.external_sync_config.Attach(syncConfig)
            ' Set after Attach, so the property counts as modified and SaveChanges writes NULL to
            ' time_sync.
            syncConfig.time_sync = Nothing
            dbMelroro.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Opens conn2 if needed and stamps time_sync with the server's time. Any failure is swallowed
    ''' without logging and shows only as a False result.
    ''' </summary>
    Public Function UpdateSyncTime(ByVal externalSyncConfigId As Integer) As Boolean
        Dim success As Boolean = True
        Try
            If conn2.State <> ConnectionState.Open Then conn2.Open()
            query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = @id", conn2)
            query.Parameters.AddWithValue("@id", externalSyncConfigId)
            query.ExecuteNonQuery()
        Catch ex As Exception
            success = False
        End Try
        Return success
    End Function

End Module
