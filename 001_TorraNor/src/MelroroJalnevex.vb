Imports System.Data.SqlClient

Module MelroroJalnevex

    ''' <summary>
    ''' Handles the external_sync row that rs2 currently points at, using the settings row in rs1.
    ''' The export or the failure is written back to the database through conn3, because conn2 is
    ''' busy with the open rs2 reader and ADO.NET won't run other commands on a connection while a
    ''' reader is open on it (unless MARS is enabled). Any exception is caught here, so the caller's
    ''' loop goes on to the next row.
    ''' </summary>
    Public Sub processEntryJalnevex()
        Dim debug_data As String = ""
        Dim doc_number As Integer
        Try
            If sync_debug = True Then log("Entering processEntryJalnevex")
            ' str_parameter1 from the settings row is passed to the adapter as the export folder
            ' for the XML files.
            Dim str_parameter1 = rs1("str_parameter1")
            ' Customers, contact persons and projects leave straight away. Exit Sub skips the
            ' completion update and the final syncStatus assignment, so time_completed stays null
            ' for those rows.
            Select Case rs2("int_objecttype")
                Case 0 'Customer
                    Exit Sub
                Case 1 'Contact person
                    Exit Sub
                Case 2 'Project
                    Exit Sub
                Case 3 'Supplier invoice
                    ' The settings row's int_status goes into the adapter. The payload in str_data
                    ' is the XML fragment that will be wrapped and saved.
                    Dim jalnevexentry As New JalnevexAdapter(dsn, rs1("int_status"))
                    jalnevexentry.ExportSupplierInvoice(rs2("str_data"), str_parameter1)
                Case 4 'Invoice
                    Dim jalnevexentry As New JalnevexAdapter(dsn, rs1("int_status"))
                    jalnevexentry.ExportInvoice(rs2("str_data"), str_parameter1)
                Case Else
                    'Invalid type
            End Select
            ' The writeback only runs when the sync row names a target record. Null means there is
            ' nothing to update.
            If Not IsDBNull(rs2("int_writebackid")) Then
                Select Case rs2("int_objecttype")
                    Case 2 'Project
                        'SQL to set documentno on preinvoice
                        query = New SqlCommand("update preinvoice set int_documentno = " & doc_number & ", str_exporterror = '' where id = " & rs2("int_writebackid"), conn3)
                        query.ExecuteNonQuery()

                    Case 3 'Supplier invoice
                        'SQL to set documentno on supplierinvoice
                        query = New SqlCommand("update supplierinvoice set int_documentno = " & doc_number & ", str_exporterror = '' where id = " & rs2("int_writebackid"), conn3)
                        query.ExecuteNonQuery()
                End Select
            End If
            log("Completed processing external_sync.id: " & id)
            ' Setting time_completed takes the row out of the handler's select, which only picks
            ' rows where it is null. Single quotes are doubled so debug_data stays inside its SQL
            ' string literal.
            Dim sql7 = "update external_sync set time_completed = getdate(), str_debugdata = '" & Replace(debug_data, "'", "''") & "' where id = " & id
            query = New SqlCommand(sql7, conn3)
            query.ExecuteNonQuery()
            If sync_debug = True Then log("Completed processEntry")
        Catch ex As Exception
            ' On failure, time_completed stays null, so the row can be picked up again later under
            ' the retry schedule in syncHandlerJalnevex.
            log("Aborted processing external_sync.id: " & id)
            log(ex.ToString)
            Try
                ' Err.Description holds the same failure as ex here, because Visual Basic fills
                ' Err when a Catch block is entered.
                Dim sql12 = "update external_sync set str_error = '" & toSQLstr(Err.Description) & "', str_debugdata = '" & Replace(debug_data, "'", "''") & "' where id = " & id
                query = New SqlCommand(sql12, conn3)
                query.ExecuteNonQuery()
                ' And does not short-circuit in Visual Basic, so rs2("int_objecttype") is read
                ' even when int_writebackid is null. The error text is cut to 255 characters
                ' before it is stored.
                If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 2 Then
                    log("Setting exporterror on preinvoice with id " & rs2("int_writebackid"))
                    query = New SqlCommand("update preinvoice set str_exporterror = '" & toSQLstr(Left(Err.Description, 255)) & "' where id = " & rs2("int_writebackid"), conn3)
                    query.ExecuteNonQuery()
                End If
                If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 3 Then
                    log("Setting exporterror and status on supplierinvoice with id " & rs2("int_writebackid"))
                    ' Rolls the supplier invoice status back when the export fails. For example,
                    ' status 2 with int_documentno null or 0 becomes 1, and status 3 becomes 6.
                    ' Status 2 with a document number, or any other status, stays as it is.
                    query = New SqlCommand("update supplierinvoice set str_exporterror = '" & toSQLstr(Left(Err.Description, 255)) & "', int_status = (case when int_status = " & 2 & " and isnull(int_documentno, 0) = 0 then " & 1 & " when int_status = " & 3 & " then " & 6 & " else int_status end) where id = " & rs2("int_writebackid"), conn3)
                    query.ExecuteNonQuery()
                End If
            Catch ex2 As Exception
                log(ex2.ToString)
            End Try
        End Try
        ' Reached after both the success path and the caught-failure path. The handler clears this
        ' flag before each call, so True means the entry ran to the end.
        syncStatus = True
    End Sub

    ''' <summary>
    ''' Dispatches on the resource type of the settings row in rs1. Only the branches that have
    ''' bodies do any work.
    ''' </summary>
    Public Sub syncHandlerJalnevex()
        conn = New SqlConnection(dsn)
        ' Visual Basic cases don't fall through, so an empty Case such as 105 ends the Select
        ' without running the block under 112.
        Select Case rs1("int_resourcetype")
            Case 105 'JalnevexSupplierInvoiceXmlExport
            Case 106 'JalnevexInvoiceXmlExport
            Case 107 'JalnevexProjectXmlExport
            Case 108 'JalnevexCustomerSupplierXmlExport
            Case 109 'JalnevexAccountXmlExport
            Case 110 'JalnevexProfitCenterXmlExport
            Case 111 'JalnevexCurrencyXmlExport
            Case 112 'JalnevexProjectXmlExport
                Dim sql_str As String
                'Handle external syncs for this company/site (new system)
                If MelroroSyncHandler.externalSyncToProcessExists(rs1("int_company")) Then
                    ' Retry schedule, keyed on int_attempts. At 0 the row is taken at once. At 1
                    ' it waits 600 seconds after time_executed, at 2 it waits 7200, and at 3 it
                    ' waits 72000. At 4 or more it is never selected. When int_noretry is set, the
                    ' row is only taken on its first attempt.
                    sql_str = "select * from external_sync with (nolock) where time_completed is null and int_company = " & rs1("int_company") & " " & _
                               "and ( " & _
                                   "(isnull(int_attempts, 0) = 0) or " & _
                                   "(isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or " & _
                                   "(isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or " & _
                                   "(isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000) " & _
                               ") " & _
                               "and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0) " & _
                               "order by int_company, id"
                    query = New SqlCommand(sql_str, conn2)
                    ' rs2 is the module-level reader, and processEntryJalnevex and the adapter
                    ' both read the current row from it. It must stay positioned on that row until
                    ' the entry has been handled.
                    rs2 = query.ExecuteReader
                    Do While rs2.Read
                        id = rs2("id")
                        int_attempts = rs2("int_attempts")
                        log("Begin processing external_sync.id: " & id)
                        Try
                            If sync_debug = True Then log("Starting watchdog timer")
                            'This watchdog stuff doesn't seem to work :/
                            syncStatus = False
                            Dim s As Stopwatch = Stopwatch.StartNew
                            ' The attempt is counted and stamped before any processing. A failed
                            ' or interrupted run still moves the row along the retry schedule; for
                            ' example, the first pass sets int_attempts to 1, and the row then
                            ' waits 600 seconds.
                            Dim sql2 = "update external_sync set time_executed = getdate(), int_attempts = isnull(int_attempts, 0) + 1 where id = " & id
                            query = New SqlCommand(sql2, conn3)
                            query.ExecuteNonQuery()
                            processEntryJalnevex()
                            ' processEntryJalnevex catches its own exceptions. So after each
                            ' entry, failed or not, the settings row records the sync time and
                            ' stores this entry's id as str_synckey.
                            query = New SqlCommand("update external_sync_config set time_sync = getdate(), str_synckey = " & id & " where id = " & rs1("id"), conn3)
                            query.ExecuteNonQuery()
                        Catch ex As Exception
                            log(ex.ToString)
                        End Try
                    Loop
                    rs2.Close()
                    ' Exit Sub runs only when external syncs were found. Otherwise control leaves
                    ' the Select normally.
                    Exit Sub
                End If
            Case 113 'JalnevexAccrualXmlExport
            Case 114 'JalnevexExpenseXmlExport
            Case 115 'JalnevexSupplierCsvImport
                ' A status of 2 sets opt3, and opt3 being True skips building the update
                ' statement.
                Dim func As Object = rs1("int_status")
                Dim opt3 As Boolean = (func = 2)

                Dim execHandler As New JalnevexAdapter(dsn, func)
                Dim suppliers = execHandler.GetSuppliers()
                Dim sql As String = ""
                Dim sql2 As String = ""
                ' Each supplier is a dictionary whose keys are used as column names and whose
                ' values become quoted SQL literals.
                For Each s In suppliers
                    Dim found = 0
                    If opt3 = False Then
                        sql2 = "update imported_supplier set "
                        ' Only pairs with a non-empty value become column='value' assignments, and
                        ' they are joined with spaces. For example, {str_name: "A", str_city: ""}
                        ' gives "update imported_supplier set str_name='A'".
                        sql2 &= Join(s.Where(Function(n) n.Value <> "").Select(Function(n) n.Key & "='" & n.Value & "'").ToList().ToArray(), " ")
                        Dim rs As New SqlCommand(sql2, conn)
                    End If
                    ' found is never changed in this loop, so the insert statement is built for
                    ' every supplier.
                    If found = 0 Then
                        sql = "insert into imported_supplier ("
                        Dim columns = Join(s.Keys.ToArray(), ", ")
                        ' Every value, empty ones included, is wrapped in single quotes. For
                        ' example, {str_name: "A", str_city: ""} gives "(str_name, str_city)
                        ' values ('A', '')". Values are joined as they are, with no quote
                        ' doubling.
                        Dim values = "'" + Join(s.Values.ToArray(), "', '") + "'"
                        sql = sql & columns & ") values (" & values & ")"
                        Dim rs2 As New SqlCommand(sql, conn)
                    End If
                Next
            Case 116 'JalnevexProfitCenterCsvImport
                ' Profit centres, accounts, currencies and projects follow the same setup as
                ' suppliers: opt3 from status 2, then an adapter call that returns a list of rows.
                Dim func As Object = rs1("int_status")
                Dim opt3 As Boolean = (func = 2)

                Dim execHandler As New JalnevexAdapter(dsn, func)
                Dim pcs = execHandler.GetProfitCenters()
                Dim sql As String = ""
            Case 117 'JalnevexAccountsCsvImport
                Dim func As Object = rs1("int_status")
                Dim opt3 As Boolean = (func = 2)

                Dim execHandler As New JalnevexAdapter(dsn, func)
                Dim pcs = execHandler.GetAccounts()
                Dim sql As String = ""
            Case 118 'JalnevexCurrenciesCsvImport
                Dim func As Object = rs1("int_status")
                Dim opt3 As Boolean = (func = 2)

                Dim execHandler As New JalnevexAdapter(dsn, func)
                Dim pcs = execHandler.GetCurrencies()
                Dim sql As String = ""
            Case 119 'JalnevexProjectsCsvImport
                Dim func As Object = rs1("int_status")
                Dim opt3 As Boolean = (func = 2)

                Dim execHandler As New JalnevexAdapter(dsn, func)
                Dim pcs = execHandler.GetProjects()
                Dim sql As String = ""
            Case 59 'Export of invoices
        End Select
    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------
    '--- Begin Adapter class
    '---------------------------------------------------------------------------------------------------------------------------------

    Public Class JalnevexAdapter
        Inherits IntegrationAdapter

        ''' <summary>
        ''' Builds a new SqlConnection from the connection string without opening it, and keeps the
        ''' status code passed in from the settings row.
        ''' </summary>
        Public Sub New(dsn As String, status As Integer)
            MyBase.New()
            _conn = New SqlConnection(dsn)
            _status = status
        End Sub

        ''' <summary>
        ''' Builds a row dictionary whose keys are supplier column names, each with an empty value,
        ''' and returns the output list. Case 115 joins row keys into the imported_supplier insert.
        ''' </summary>
        Public Function GetSuppliers() As List(Of Dictionary(Of String, String))
            Dim output = New List(Of Dictionary(Of String, String))()
            Dim row = New Dictionary(Of String, String)()
            row.Add("int_company", "")
            row.Add("str_organisation_number", "")
            row.Add("str_bgiro", "")
            row.Add("str_pgiro", "")
            row.Add("str_telephone", "")
            row.Add("str_telephone2", "")
            row.Add("str_number", "")
            row.Add("str_name", "")
            row.Add("str_our_customer_number", "")
            row.Add("time_created", "")
            row.Add("time_modified", "")
            row.Add("str_mailing_address", "")
            row.Add("str_zipcode", "")
            row.Add("str_city", "")
            row.Add("str_code_of_terms_of_payment", "")
            row.Add("int_ocr_supplier", "")
            row.Add("str_document", "")
            row.Add("str_mailing_address2", "")
            row.Add("str_www", "")
            row.Add("str_email", "")
            row.Add("str_preacct", "")
            row.Add("int_nodelete", "")
            row.Add("str_termsofpayment", "")
            row.Add("int_inactive", "")
            Return output
        End Function

        ''' <summary>
        ''' Same pattern as GetSuppliers, with keys for account columns such as str_number, str_text
        ''' and the project and profit-centre flags.
        ''' </summary>
        Public Function GetAccounts() As List(Of Dictionary(Of String, String))
            Dim output = New List(Of Dictionary(Of String, String))()
            Dim row = New Dictionary(Of String, String)()
            row.Add("int_company", "")
            row.Add("str_number", "")
            row.Add("str_text", "")
            row.Add("time_created", "")
            row.Add("time_modified", "")
            row.Add("int_projectallowed", "")
            row.Add("int_profitcentreallowed", "")
            row.Add("int_nodelete", "")
            Return output
        End Function

        Public Function GetProfitCenters() As List(Of Dictionary(Of String, String))
            Dim output = New List(Of Dictionary(Of String, String))()
            Dim row = New Dictionary(Of String, String)()
            row.Add("int_company", "")
            row.Add("str_code", "")
            row.Add("str_name", "")
            row.Add("time_created", "")
            row.Add("time_modified", "")
            row.Add("int_nodelete", "")
            Return output
        End Function

        Public Function GetCurrencies() As List(Of Dictionary(Of String, String))
            Dim output = New List(Of Dictionary(Of String, String))()
            Dim row = New Dictionary(Of String, String)()
            row.Add("int_company", "")
            row.Add("str_code", "")
            row.Add("time_created", "")
            row.Add("time_modified", "")
            row.Add("int_nodelete", "")
            Return output
        End Function

        Public Function GetProjects() As List(Of Dictionary(Of String, String))
            Dim output = New List(Of Dictionary(Of String, String))()
            Dim row = New Dictionary(Of String, String)()
            row.Add("int_company", "")
            row.Add("str_code_of_project", "")
            row.Add("str_name", "")
            row.Add("str_date_of_beginning", "")
            row.Add("str_date_of_end", "")
            row.Add("str_date_of_closure", "")
            row.Add("str_responsible_of_project", "")
            row.Add("str_customer_number", "")
            row.Add("str_customer_name", "")
            row.Add("str_our_order_number", "")
            row.Add("str_customer_order_number", "")
            row.Add("str_customer_reference_name", "")
            row.Add("str_telephone", "")
            row.Add("str_fax", "")
            row.Add("str_note_about_workplace", "")
            row.Add("str_note_about_workplace2", "")
            row.Add("str_note1", "")
            row.Add("str_note2", "")
            row.Add("str_note3", "")
            row.Add("str_note4", "")
            row.Add("str_chart_of_accounts_type", "")
            row.Add("int_closed", "")
            row.Add("time_created", "")
            row.Add("time_modified", "")
            row.Add("int_nodelete", "")
            Return output
        End Function

        ''' <summary>
        ''' Wraps the stored fragment in a supplier_invoice root element and saves it as a file. It
        ''' reads rs2 from the enclosing module, so it only works while the sync reader is on the
        ''' row being exported.
        ''' </summary>
        Public Function ExportSupplierInvoice(data As String, exportFolder As String) As Boolean
            Dim xmlDoc As New Xml.XmlDocument
            ' The root element lets a fragment with several top-level elements parse as one
            ' document. Malformed XML makes LoadXml throw, and processEntryJalnevex records that
            ' as the entry's error.
            xmlDoc.LoadXml("<supplier_invoice>" & data & "</supplier_invoice>")
            ' The file name is the folder, a backslash, then "supplierinvoice.", the sync id, and
            ' a timestamp down to ten-thousandths of a second. Two exports of the same id
            ' therefore get different files.
            Dim filename = exportFolder & "\supplierinvoice." & rs2("id") & "." & Date.Now.ToString("yyyyMMdd\.HHmmss\.ffff") & ".xml"
            xmlDoc.Save(filename)
        End Function

        ''' <summary>
        ''' Same steps as ExportSupplierInvoice, but with an invoice root element and an "invoice."
        ''' file name prefix.
        ''' </summary>
        Public Function ExportInvoice(data As String, exportFolder As String) As Boolean
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.LoadXml("<invoice>" & data & "</invoice>")
            Dim filename = exportFolder & "\invoice." & rs2("id") & "." & Date.Now.ToString("yyyyMMdd\.HHmmss\.ffff") & ".xml"
            xmlDoc.Save(filename)
        End Function

    End Class

    ' - End of adapter class --------------------------------------------------------------------------------------------------------

End Module
