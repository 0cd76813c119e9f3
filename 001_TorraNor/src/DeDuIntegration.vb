' Pushes pending work order and time report changes from the external_sync queue to a remote task
' service, then writes the outcome back onto each queue row. SyncHandlerDeDu selects the rows that
' are due for the configuration row held in rs1, skips rows for other companies, raises each row's
' attempt counter and then calls processEntryDeDu. processEntryDeDu reads the current row from the
' shared rs2 reader, builds a DeDuTask from the row's XML, and creates or updates that task
' through Requests.TaskAsync. It then sets time_completed or str_error on the queue row named by
' the module-level id. rs1, rs2, id and the connections conn2 and conn3 are shared state, so the
' handler must position them before each call.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Xml.Linq

Module DeDuIntegration

    ''' <summary>
    ''' Handles the single external_sync row that rs2 currently points at. On success the row gets
    ''' time_completed, and on any failure it gets str_error. Both paths store the collected
    ''' syncList entries in str_debugdata. Errors are caught here and never reach the caller, apart
    ''' from failures in the final SQL update.
    ''' </summary>
    Public Sub processEntryDeDu(Optional debugg As Boolean = False)
        'synk info
        Dim synk_status As String = ""
        Dim syncList As New List(Of String)

        'Variabler
        Dim synkdata As Object = rs2.Item("str_data")
        ' The stored data is wrapped in a syncdata root so that XDocument can parse it even when
        ' it holds several sibling elements. Descendants(...).Value then reads the first matching
        ' element anywhere in the tree.
        Dim xml As XDocument = XDocument.Parse(String.Format("<syncdata>{0}</syncdata>", synkdata))
        ' These are connection settings from the configuration row: credentials, the service URL,
        ' a user flag that gates task creation, and the profession id given to new tasks.
        Dim user As Object = rs1.Item("str_parameter1")
        Dim pwd As Object = rs1.Item("str_parameter2")
        Dim host As Object = rs1.Item("str_parameter3")
        Dim intuserid As Object = rs1.Item("str_parameter5")
        Dim profession As Object = rs1.Item("str_parameter6")

        Try
            ' Only object types 7 and 8 do any work. Every other type falls through, and the row
            ' is still marked completed below with empty debug data.
            Select Case (rs2.Item("int_objecttype"))
                Case 7 'workorder
                    Dim int_status_previous = xml.Descendants("int_status_previous").Value
                    Dim int_status = xml.Descendants("int_status").Value
                    ' Joins the previous and new status into one key, for example previous 6 and
                    ' new 0 give "6:0". The Select Case below matches on that key.
                    Dim statusTransaction = String.Format("{0}:{1}", int_status_previous, int_status)
                    Dim comment = xml.Descendants("str_comment").Value
                    Dim id = xml.Descendants("id").Value

                    'Hämta underkategori
                    Dim int_subcategory_id = 0
                    ' Converts the work order's custom2 number into the remote subcategory id. It
                    ' finds the object_value row for property workorder_custom2 with that number
                    ' and takes the deduvalue parameter from its str_parameter. If nothing
                    ' matches, the id stays 0.
                    Dim drf_subcategory = New SqlCommand("select top 1 str_parameter from object_value where int_property = (select top 1 id from object_property where str_name = 'workorder_custom2') and int_no = " & toSQLint(xml.Descendants("int_custom2")?.Value), conn3).ExecuteReader
                    If drf_subcategory.Read Then
                        int_subcategory_id = toSQLint(querystringValue(drf_subcategory.Item("str_parameter"), "deduvalue"))
                    End If
                    drf_subcategory.Close()

                    'Hämta prioritet
                    Dim int_priority_id = 0
                    ' Uses the same lookup as the subcategory, but for workorder_custom6, and
                    ' gives the remote priority id.
                    Dim drf_prio = New SqlCommand("select top 1 str_parameter from object_value where int_property = (select top 1 id from object_property where str_name = 'workorder_custom6') and int_no = " & toSQLint(xml.Descendants("int_custom6")?.Value), conn3).ExecuteReader
                    If drf_prio.Read Then
                        int_priority_id = toSQLint(querystringValue(drf_prio.Item("str_parameter"), "deduvalue"))
                    End If
                    drf_prio.Close()

                    'Hämta structure (DestinationId)
                    Dim int_destinationid = 0
                    ' The destination id comes from str_customtext1 of the project that matches
                    ' all three project keys. It stays 0 when no project is found.
                    Dim drf_structure = New SqlCommand("select top 1 str_customtext1 from project where int_project0 = " & toSQLint(xml.Descendants("int_project0")?.Value) & " and int_project1 = " & toSQLint(xml.Descendants("int_project1")?.Value) & " and int_project2 = " & toSQLint(xml.Descendants("int_project2")?.Value), conn3).ExecuteReader
                    If drf_structure.Read Then
                        int_destinationid = toSQLint(drf_structure.Item("str_customtext1"))
                    End If
                    drf_structure.Close()

                    ' The transition is logged into the debug data even when nothing is exported.
                    syncList.Add(String.Format("Status transition: {0}", statusTransaction))

                    'Schedule export
                    Dim task As New AlvoRix.DeDu.Models.DeDuTask
                    Dim shouldExport As Boolean = False
                    Dim newTask As Boolean = False

                    '######################################
                    '### HÄMTA DATA FRÅN DB
                    '######################################
                    Using db As New JalraTor.Models.MelroroContext(dsn)
                        Try
                            ' Loads the work order named in the sync data. If none exists,
                            ' shouldExport stays False and the row is only marked completed.
                            Dim workorderData As JalraTor.Models.workorder = db.workorder.SingleOrDefault(Function(w) w.id = id)
                            If (Not workorderData Is Nothing) Then
                                ' An external reference means the task already exists remotely, so
                                ' this branch only updates it. A reference starting with NOUPDATE_
                                ' blocks updates and sends control to the Else branch, where the
                                ' non-empty reference also blocks creation.
                                If (Not workorderData.str_external_reference Is Nothing AndAlso workorderData.str_external_reference <> "" AndAlso Left(workorderData.str_external_reference, Len("NOUPDATE_")) <> "NOUPDATE_") Then
                                    log(String.Format("Found workorder id = {0} with external ref = {1} and statusTransaction = {2}", workorderData?.id, workorderData?.str_external_reference, statusTransaction))
                                    task.OrderNumber = workorderData.str_external_reference

                                    '################################
                                    '#### SET DATA FOR UPDATE
                                    '################################
                                    Select Case statusTransaction
                                        ' Transition 6 to 0 sends an acknowledgement comment of
                                        ' type DK with mail turned off.
                                        Case String.Format("{0}:{1}", 6, 0)
                                            task.Comment = "Order mottagen!"
                                            task.CommentType = "DK"
                                            task.SendTaskMail = 0
                                            task.TaskSubCategory = New AlvoRix.DeDu.Models.TaskSubCategory() With {.Id = int_subcategory_id}
                                            task.TaskPriority = New AlvoRix.DeDu.Models.TaskPriority() With {.Id = int_priority_id}
                                            shouldExport = True
                                        ' Moving into status 2 from 6, 0 or 1 sends a closing
                                        ' comment of type K that names the salesman, with mail
                                        ' turned on.
                                        Case String.Format("{0}:{1}", 6, 2), String.Format("{0}:{1}", 0, 2), String.Format("{0}:{1}", 1, 2)
                                            getLastTimeReportComment(CInt(id))
                                            task.Comment = String.Concat("Ärendet avslutat, av ", rs2.Item("str_salesman"))
                                            task.CommentType = "K"
                                            task.SendTaskMail = 1
                                            task.TaskSubCategory = New AlvoRix.DeDu.Models.TaskSubCategory() With {.Id = int_subcategory_id}
                                            task.TaskPriority = New AlvoRix.DeDu.Models.TaskPriority() With {.Id = int_priority_id}
                                            shouldExport = True
                                        Case Else
                                            ' Any other transition of a linked work order sends
                                            ' nothing.
                                            shouldExport = False
                                    End Select
                                Else
                                    ' A new remote task is created only when three things hold:
                                    ' the configured user flag is "1", the queue row's int_task is
                                    ' 0, and the work order has no external reference at all.
                                    If intuserid = "1" And rs2.Item("int_task") = 0 And (workorderData.str_external_reference Is Nothing OrElse workorderData.str_external_reference = "") Then
                                        task.SendTaskMail = 1

                                        'Set workorders subCategory and Priority
                                        If int_subcategory_id <> 0 Then
                                            task.TaskSubCategory = New AlvoRix.DeDu.Models.TaskSubCategory() With {.Id = int_subcategory_id}
                                        End If

                                        If int_priority_id <> 0 Then
                                            task.TaskPriority = New AlvoRix.DeDu.Models.TaskPriority() With {.Id = int_priority_id}
                                        End If

                                        task.Description = workorderData.str_description

                                        ' CInt fails on a non-numeric profession parameter. The
                                        ' resulting exception is caught below and recorded on the
                                        ' queue row.
                                        task.Profession = New AlvoRix.DeDu.Models.Profession() With {.Id = CInt(profession)}
                                        task.Structure = New AlvoRix.DeDu.Models.Structure() With {.DestinationId = int_destinationid}

                                        'Think of this https://www.dedu.se/api/attended - "ReportedBy is always set"
                                        If workorderData.str_contactperson <> "" Then
                                            ' A reporter is attached only when a contact person
                                            ' name exists. Phone and email are added only when
                                            ' they are non-empty.
                                            Dim contactUser As New AlvoRix.DeDu.Models.User() With {.Name = workorderData.str_contactperson}

                                            'Add contact phone & email
                                            If workorderData.str_contactphone <> "" Then
                                                contactUser.Phone = workorderData.str_contactphone
                                            End If

                                            If workorderData.str_contactemail <> "" Then
                                                contactUser.Email = workorderData.str_contactemail
                                            End If

                                            'Add user to task
                                            task.ReportedBy = contactUser
                                        End If

                                        'Mark task as an new task
                                        newTask = True

                                        'Set export = true to push 
                                        shouldExport = True
                                    End If
                                End If
                            End If


                            '###############################
                            '### SKICKA SYNK
                            '###############################
                            If shouldExport = True Then
                                Try
                                    ' The task is serialized with a UTF-8 writer only to record
                                    ' the exact payload in syncList, which ends up in
                                    ' str_debugdata.
                                    Dim xmlSerializer As XmlSerializer = New XmlSerializer(GetType(AlvoRix.DeDu.Models.DeDuTask))
                                    Dim stringBuilder As New StringBuilder()
                                    Dim writer = New AlvoRix.StringWriterWithEncoding(stringBuilder, Encoding.UTF8)
                                    xmlSerializer.Serialize(writer, task)
                                    Dim xml2 = writer.ToString()
                                    syncList.Add(String.Format("{0}", xml2))

                                    'set up request 
                                    AlvoRix.DeDu.Actions.Requests.log = New Action(Of String)(AddressOf log)
                                    AlvoRix.DeDu.Actions.Requests.url = host

                                    If newTask = True Then
                                        'Create Task and update reference in database
                                        Dim response = AlvoRix.DeDu.Actions.Requests.TaskAsync("CreateTask", task, user, pwd)
                                        ' Wait blocks until the request finishes. A failed request
                                        ' surfaces here as an exception, which the catch below
                                        ' turns into a failed row.
                                        response.Wait()

                                        'Get ID from Response and update workorder with the external ref by id that is returned from Dedu - we use it to update the workorder when it changes status
                                        Dim responseID = response.Result.Headers.FirstOrDefault(Function(x) x.Key = "ID").Value.FirstOrDefault()
                                        ' Storing the returned id as the external reference sends
                                        ' later status changes of this work order to the update
                                        ' branch instead of creating a second task.
                                        workorderData.str_external_reference = responseID
                                        db.Entry(workorderData).State = Entity.EntityState.Modified
                                        db.SaveChanges()
                                    Else
                                        'Update Task
                                        Dim response = AlvoRix.DeDu.Actions.Requests.TaskAsync("UpdateTask", task, user, pwd)
                                        response.Wait()
                                    End If

                                    'Update sync time
                                    UpdateSyncTime(rs1.Item("id"))
                                Catch ex As Exception
                                    ' The error is logged with its inner message and stack trace.
                                    ' It is then rethrown wrapped, so the outer handlers record it
                                    ' on the queue row.
                                    log(String.Format("Error on processing dedu task update workorder - '{0}' with inner exception '{1}' and stack trace: {2}", ex.Message, ex.InnerException?.Message, ex.StackTrace))
                                    Throw New Exception(String.Format("Error on processing dedu task update workorder - {0}", ex.Message), ex)
                                End Try
                            End If
                        Catch ex As Exception
                            ' This also catches the rethrown export error and adds its text to
                            ' syncList before rethrowing again to the outermost catch.
                            Dim errorText As String = String.Format("Error on setting up dedu task workorder - {0} {1}", ex.Message, ex?.InnerException?.Message)
                            log(errorText)
                            syncList.Add(errorText)

                            Throw New Exception(errorText, ex)
                        End Try
                    End Using

                Case 8 'timereport
                    ' Time reports carry their work order in int_workorder. Only their own status
                    ' change decides whether anything is sent.
                    Dim id = xml.Descendants("id").Value
                    Dim workorder_id = xml.Descendants("int_workorder").Value
                    Dim str_description = xml.Descendants("str_description").Value
                    Dim prevStatus = xml.Descendants("int_status_previous").Value
                    Dim newStatus = xml.Descendants("int_status").Value

                    'Only send information from work order when timereport has been sent out to the field from the office
                    If newStatus = 1 And prevStatus <> 1 Then
                        Using db As New JalraTor.Models.MelroroContext(dsn)
                            ' Only work orders that already have a non-empty external reference
                            ' qualify, because time reports can update a remote task but never
                            ' create one.
                            Dim workorderData As JalraTor.Models.workorder = db.workorder.Where(Function(w) w.str_external_reference <> "").Where(Function(w) w.str_external_reference <> Nothing).SingleOrDefault(Function(w) w.id = CDbl(workorder_id))

                            If (Not workorderData Is Nothing) Then
                                If (Not workorderData.str_external_reference Is Nothing AndAlso workorderData.str_external_reference <> "" AndAlso Left(workorderData.str_external_reference, Len("NOUPDATE_")) <> "NOUPDATE_") Then
                                    log(String.Format("Found workorder, from time report, id = {0} with external ref = {1}", workorderData?.id, workorderData?.str_external_reference))
                                    Dim workorderTimeReportUpdate As New AlvoRix.DeDu.Models.DeDuTask

                                    Try
                                        'Get task based on workorderID from timereport
                                        workorderTimeReportUpdate.OrderNumber = workorderData.str_external_reference
                                        ' The time report description plus the salesman name
                                        ' becomes a DK comment with mail turned on.
                                        workorderTimeReportUpdate.Comment = String.Concat(str_description, ", av ", rs2.Item("str_salesman"))
                                        workorderTimeReportUpdate.CommentType = "DK"
                                        workorderTimeReportUpdate.SendTaskMail = 1

                                        'Get workorders subCategory and Priority
                                        Dim int_subcategory_id = 0
                                        ' Here the subcategory and priority come from the stored
                                        ' work order rather than from the sync data, because the
                                        ' time report row does not carry them.
                                        Dim drf_subcategory = New SqlCommand("select top 1 str_parameter from object_value where int_property = (select top 1 id from object_property where str_name = 'workorder_custom2') and int_no = " & toSQLint(workorderData.int_custom2), conn3).ExecuteReader
                                        If drf_subcategory.Read Then
                                            int_subcategory_id = toSQLint(querystringValue(drf_subcategory.Item("str_parameter"), "deduvalue"))
                                        End If
                                        drf_subcategory.Close()

                                        Dim int_priority_id = 0
                                        Dim drf_prio = New SqlCommand("select top 1 str_parameter from object_value where int_property = (select top 1 id from object_property where str_name = 'workorder_custom6') and int_no = " & toSQLint(workorderData.int_custom6), conn3).ExecuteReader
                                        If drf_prio.Read Then
                                            int_priority_id = toSQLint(querystringValue(drf_prio.Item("str_parameter"), "deduvalue"))
                                        End If
                                        drf_prio.Close()

                                        workorderTimeReportUpdate.TaskSubCategory = New AlvoRix.DeDu.Models.TaskSubCategory() With {.Id = int_subcategory_id}
                                        workorderTimeReportUpdate.TaskPriority = New AlvoRix.DeDu.Models.TaskPriority() With {.Id = int_priority_id}

                                        'Serialize xml - debug
                                        Dim xmlSerializer As XmlSerializer = New XmlSerializer(GetType(AlvoRix.DeDu.Models.DeDuTask))
                                        Dim stringBuilder As New StringBuilder()
                                        Dim writer = New AlvoRix.StringWriterWithEncoding(stringBuilder, Encoding.UTF8)
                                        xmlSerializer.Serialize(writer, workorderTimeReportUpdate)
                                        Dim xml2 = writer.ToString()
                                        syncList.Add(String.Format("{0}", xml2))

                                        'Define action
                                        AlvoRix.DeDu.Actions.Requests.log = New Action(Of String)(AddressOf log)

                                        'set up request 
                                        AlvoRix.DeDu.Actions.Requests.url = host

                                        'Update Task
                                        Dim response = AlvoRix.DeDu.Actions.Requests.TaskAsync("UpdateTask", workorderTimeReportUpdate, user, pwd)
                                        ' This blocks until the update finishes. Any failure goes
                                        ' to the catch, which names the work order id in the
                                        ' rethrown message.
                                        response.Wait()
                                        log(String.Format("Updated order {0} with time report, {1} {2}", workorderTimeReportUpdate.OrderNumber, workorderTimeReportUpdate.CommentType, workorderTimeReportUpdate.Comment))

                                        'Update sync time
                                        UpdateSyncTime(rs1.Item("id"))
                                    Catch ex As Exception
                                        log(String.Format("Error on procssing dedu task update timereport - {0} - {1} - {2}", ex.Message, ex?.InnerException?.Message, ex?.StackTrace))
                                        ' The rethrown exception reaches the outermost catch,
                                        ' where its message becomes str_error.
                                        Throw New Exception(String.Format("Error on procssing dedu task update timereport connected to workorder.id = {0} - {1}", workorderData.id, ex.Message), ex)
                                    End Try
                                End If
                            End If
                        End Using
                    End If
            End Select

            'Post to DB
            synk_status = synk_status & Join(syncList.ToArray, ", ")

            ' On success the queue row gets time_completed. SyncHandlerDeDu only selects rows
            ' where time_completed is null, so this row is never picked up again. The id here is
            ' the module-level queue row id, not the local XML id.
            Dim sqlString = "update external_sync set time_completed = getdate(), str_debugdata = '" & Replace(synk_status, "'", "''") & "' where id = " & id
            query = New SqlCommand(sqlString, conn3)
            query.ExecuteNonQuery()
        Catch ex As Exception
            log(String.Format("Error on DeDU export: {0}", ex.Message))
            ' On failure the debug entries are joined with line breaks instead of commas.
            synk_status = synk_status & Join(syncList.ToArray, vbCrLf)

            'On error post error to DB
            Dim sqlError As Object = _
                CObj("update external_sync set str_error = '" & toSQLstr(Err.Description) & "', " & _
                    "str_debugdata = '" & Replace(synk_status, "'", "''") & "' where id = " & id)
            ' time_completed stays null on this path, so the row remains eligible for the timed
            ' retries in SyncHandlerDeDu.
            query = New SqlCommand(sqlError, conn3)
            query.ExecuteNonQuery()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the description of the most recently modified time report for a work order. It opens
    ''' its own connection from dsn, so it does not touch the shared readers.
    ''' </summary>
    Public Function getLastTimeReportComment(ByVal id As Integer) As String
        Dim result = ""

        Using dbConnection As New SqlConnection(dsn)
            dbConnection.Open()
            ' top 1 together with the descending time_modified order picks the latest report.
            Dim cmdString As String = "select top 1 str_description from timereport where int_workorder = @int_workorder order by time_modified desc"
            Dim cmd As New SqlCommand(cmdString, dbConnection)
            cmd.Parameters.AddWithValue("@int_workorder", id)
            Dim query = cmd.ExecuteScalar()

            ' A DBNull description leaves the result as an empty string.
            If Not IsDBNull(query) Then
                result = CStr(query)
            End If
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Runs one pass over the external_sync queue for the configuration row in rs1. It works
    ''' through the due rows one at a time on the shared rs2 reader.
    ''' </summary>
    Public Sub SyncHandlerDeDu()
        ' Nothing happens unless the configuration row's resource type is 170 and
        ' externalSyncToProcessExists reports pending rows for its company.
        If rs1.Item("int_resourcetype") = 170 Then
            If externalSyncToProcessExists(rs1.Item("int_company")) Then
                Dim companyId = rs1.Item("str_parameter4")
                ' The integers are stored as strings so that Join can build the list "7,8" for the
                ' IN clause.
                Dim typeFilter As New List(Of String) From {7, 8}

                ' The query picks up to 1000 uncompleted rows for this company with a retry
                ' schedule. A row with 0 attempts is taken at once. After 1 attempt it waits more
                ' than 600 seconds, after 2 attempts more than 7200, and after 3 attempts more
                ' than 72000. After 4 attempts it is never taken again. A row with int_noretry set
                ' is taken only on its first attempt. str_salesman is joined in for the comment
                ' texts.
                Dim sqlString As String = "select top 1000 *, (select str_name from salesman with(nolock) where salesman.id = int_salesman) as str_salesman from external_sync with (nolock) where time_completed is null and int_company = " & rs1.Item("int_company") & " " & _
                        "and int_objecttype in (" & Join(typeFilter.ToArray, ",") & ") " & _
                        "and ( " & _
                        "(isnull(int_attempts, 0) = 0) or " & _
                        "(isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or " & _
                        "(isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or " & _
                        "(isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000) " & _
                        ") " & _
                        "and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0) " & _
                        "order by int_company, id"

                ' The queue reader uses conn2, while every statement inside the loop goes through
                ' conn3, because an open data reader keeps its own connection busy.
                query = New SqlCommand(sqlString, conn2)
                rs2 = query.ExecuteReader
                While rs2.Read
                    'Verify Company. Only process entries whose project belongs to the configured company or has no company set
                    Dim check As New SqlCommand("select top 1 workorderview.id from workorderview with(nolock) left join projectview with(nolock) on projectview.int_project0 = workorderview.int_project0 and projectview.int_project1 = workorderview.int_project1 and projectview.int_project2 = workorderview.int_project2 where workorderview.id = " & toSQLint(nodeContent(rs2.Item("str_data"), IIf(rs2.Item("int_objecttype") = 7, "id", "int_workorder"), vbNullChar)) & " " & _
                                                "and (projectview.int_custom3 = " & toSQLint(companyId) & " or isnull(projectview.int_custom3, 0) = 0) ", conn3)
                    ' The work order id is read from the XML, as id for type 7 and int_workorder
                    ' for type 8. A row counts as valid when that work order exists and its
                    ' project's int_custom3 equals the configured company, or is null or 0. The
                    ' left join also accepts a work order with no matching project.
                    Dim rs3 = check.ExecuteReader
                    Dim valid As Boolean = rs3.Read
                    rs3.Close()

                    If valid Then
                        'rs2 = external_sync
                        '- rs1 = external_sync_config
                        id = rs2.Item("id")
                        ' The module-level id and int_attempts are set here so that
                        ' processEntryDeDu and its status updates work on this row.
                        int_attempts = rs2.Item("int_attempts")
                        log("Begin processing external_sync.id: " & id)
                        Try
                            syncStatus = False

                            Dim st = System.Diagnostics.Stopwatch.StartNew

                            'create sync key to avoid two exportservices with same key working on same entries
                            Dim sqlIns_sync_key As Object = CObj("update external_sync set time_executed = getdate(), int_attempts = isnull(int_attempts, 0) + 1 where id = " & id)
                            ' The attempt is counted and time_executed is stamped before
                            ' processing starts. The retry delays are measured from this time, and
                            ' a crash during processing still uses up an attempt.
                            query = New SqlCommand(sqlIns_sync_key, conn3)
                            query.ExecuteNonQuery()

                            'Process entries
                            processEntryDeDu()

                            ' The configuration row records the time of the last processed entry
                            ' and uses its queue id as str_synckey.
                            query = New SqlCommand("update external_sync_config set time_sync = getdate(), str_synckey = " & id & " where id = " & rs1.Item("id"), conn3)
                            query.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Errors that escape processEntryDeDu, such as a failing status
                            ' update, are only logged, and the loop moves on to the next row.
                            log(ex.ToString())
                        End Try
                    End If
                End While
                ' The reader is closed after the last row so that conn2 can be used again on the
                ' next pass.
                rs2.Close()
            End If
        End If
    End Sub
End Module
