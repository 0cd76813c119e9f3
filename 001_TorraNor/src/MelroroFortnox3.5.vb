' Imports invoices, supplier invoice payments and invoice payments from Fortnox into the
' imported_invoice, imported_supplierinvoice_payment and imported_invoice_payment tables, one
' method per resource, all writing through the shared conn2 connection and reading company and
' status from rs1. Each method runs the same steps in order: setConnectionCredentials, then
' initSync with a reset flag taken from rs1, then a paged Find loop that fetches each listed item
' in full with Get. Each item is then written by trying an UPDATE and falling back to an INSERT
' when no row matched. On a reset run the LastModified filter and the UPDATE step are both
' skipped, so every written row goes through INSERT. MelroroSyncHandler's sync time advances after
' each item and is cleared on a failed Get, after which that method makes no further
' UpdateSyncTime call.
Imports System.Data.SqlClient
Imports JalraTor

Partial Module MelroroFortnox3


#Region "Delta Sync Invoice"

    ''' <summary>
    ''' Imports changed invoices, writing each posted invoice as one imported_invoice row per
    ''' project, holding that project's summed row totals.
    ''' </summary>
    Private Sub InvokeFortnox3InvoiceImport(syncConfig As external_sync_config)
        setConnectionCredentials(syncConfig)

        Dim lastModified As Date

        ' Status 2 on the current rs1 record marks a reset run: no LastModified filter is set
        ' below and the UPDATE step is skipped, so each written row is inserted fresh.
        Dim reset As Boolean = rs1("int_status") = 2

        ' initSync receives the reset flag and the target table name; the date it returns is used
        ' as the Fortnox LastModified filter only on a non-reset run.
        lastModified = initSync(reset, "imported_invoice")
        ' Set by the first failed Get; from then on UpdateSyncTime is not called for the rest of
        ' this run.
        Dim fetchFailed As Boolean = False

        Dim iF3 As New FortnoxAPILibrary.Connectors.InvoiceConnector

        If Not reset Then
            iF3.LastModified = lastModified
        End If

        iF3.RequestXml = True
        iF3.ResponseXml = True
        iF3.SortBy = CType(2, FortnoxAPILibrary.Sort.By.Invoice)
        iF3.SortOrder = FortnoxAPILibrary.Sort.Order.Ascending
        Dim invoices As FortnoxAPILibrary.Invoices
        Dim page As Integer = 0
        Dim resourceCount As Integer = 0
        Dim i As Integer = 0
        ' Pages start at 1 and the loop checks TotalPages only after a page is done, so page 1 is
        ' always fetched; with TotalPages "3" it fetches pages 1, 2 and 3 and stops when 3 < 3
        ' fails.
        Do
            page = page + 1
            iF3.Page = page

            invoices = iF3.Find()

            ' A failed page fetch ends the whole import at once; rows from earlier pages stay
            ' written and the sync time keeps the value set after the last processed invoice.
            If iF3.HasError Then
                log("ERROR externalSyncImportFortnox3Invoice: " & iF3.Error.Message)
                Return
            End If

            resourceCount = invoices.TotalResources

            For Each invoiceSubSet In invoices.InvoiceSubset
                ' Any exception in this block, including the wrapped summation errors, is caught
                ' by the handler below. The invoice is then logged and skipped.
                Try
                    ' Each listed invoice is fetched in full by DocumentNumber because its rows
                    ' are needed below; NoxFinans is still read from the list entry.
                    Dim iF3inv As FortnoxAPILibrary.Invoice = iF3.Get(invoiceSubSet.DocumentNumber)
                    If iF3.HasError Then
                        log(String.Format("Fortnox Error on import of invoice with DocumentNumber {0}: {1}", invoiceSubSet.DocumentNumber, iF3.Error.Message))
                        fetchFailed = True
                        MelroroSyncHandler.ClearSyncTime(syncConfig)
                        Continue For
                    End If
                    ' Dots are turned into commas before the implicit String-to-Double conversion,
                    ' so parsing relies on a current culture with a comma decimal separator; the
                    ' same holds for every Double.Parse in the row loop.
                    Dim total As Double = Replace(iF3inv.Total, ".", ",")
                    Dim totalToPay As Double = iF3inv.TotalToPay
                    Dim projekt As String = ""
                    ' Maps each project key to running totals under "sum" and "vat"; rows with no
                    ' project share the key "".
                    Dim subs As New Dictionary(Of String, Dictionary(Of String, Double))
                    Try
                        For Each iF3row In iF3inv.InvoiceRows
                            ' Coalesces a missing project to "" so it can serve as a dictionary
                            ' key.
                            Dim rowProject As String = If(iF3row.Project, "")
                            ' And binds tighter than Or, so a row counts when it has a non-empty
                            ' project or a non-zero total; a row with no project and Total "0.00"
                            ' is skipped. And and Or do not short-circuit, so Total is parsed for
                            ' every row and an unparsable Total throws even when the row has a
                            ' project.
                            If iF3row.Project <> "" And iF3row.Project IsNot Nothing Or Math.Abs(Double.Parse(Replace(iF3row.Total, ".", ","))) > 0 Then
                                If Not subs.ContainsKey(rowProject) Then
                                    Try
                                        ' The first row of a project seeds its totals, with VAT
                                        ' taken as a percentage of the row total: Total "100.00"
                                        ' and VAT "25" give sum 100 and vat 25.
                                        subs.Add(rowProject, New Dictionary(Of String, Double) From {{"sum", Double.Parse(Replace(iF3row.Total, ".", ","))}, {"vat", Double.Parse(Replace(iF3row.VAT, ".", ",")) / 100 * Double.Parse(Replace(iF3row.Total, ".", ","))}})
                                    Catch ex As Exception
                                        Throw New Exception("Summation initiation error", ex)
                                    End Try
                                Else
                                    Try
                                        ' Later rows add on: a second row with Total "50" and VAT
                                        ' "12" brings the same project to sum 150 and vat 31.
                                        subs(rowProject)("sum") = subs(rowProject)("sum") + Double.Parse(Replace(iF3row.Total, ".", ","))
                                        subs(rowProject)("vat") = subs(rowProject)("vat") + Double.Parse(Replace(iF3row.VAT, ".", ",")) / 100 * Double.Parse(Replace(iF3row.Total, ".", ","))
                                    Catch ex As Exception
                                        Throw New Exception("Summation error", ex)
                                    End Try
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        Throw New Exception("Row loop error", ex)
                    End Try
                    Dim vat As String = Replace(iF3inv.TotalVAT, ".", ",")
                    ' Boolean.Parse accepts only true or false text; anything else throws, and the
                    ' outer handler logs the invoice and skips it.
                    Dim cancelled As Boolean = Boolean.Parse(iF3inv.Cancelled)
                    ' Only invoices that are sent or marked NoxFinans on the list entry are
                    ' written; the rest are read and summed but leave no row.
                    Dim posted As Boolean = (Boolean.Parse(iF3inv.Sent) Or Boolean.Parse(invoiceSubSet.NoxFinans))
                    If subs.Count = 0 Then
                        ' When no row qualified, the document number and each row's project and
                        ' total are logged; the loop below then writes nothing for this invoice.
                        log("Invoice not inserted: DocumentNumber = " & iF3inv.DocumentNumber & " with rows " & iF3inv.InvoiceRows.Aggregate("", Function(sAcc, row) String.Format("{0} : Project = {1}, Total = {2}", sAcc, row.Project, row.Total)))
                    End If
                    If posted Then
                        ' One database row per project key, so an invoice with rows on two
                        ' projects produces two rows sharing int_documentno.
                        For Each kv In subs
                            Dim sum As Double = kv.Value("sum")
                            projekt = kv.Key

                            Dim str As String = ""
                            ' The type is chosen per project from the invoice type and that
                            ' project's sum: the type cast from 3 gives "A", and a regular INVOICE
                            ' gives "F" for a sum of zero or more and "K" below zero, so a project
                            ' sum of -200 gives "K".
                            If iF3inv.InvoiceType = CType(3, FortnoxAPILibrary.Connectors.InvoiceConnector.InvoiceType) Then
                                str = "A"
                            ElseIf iF3inv.InvoiceType = FortnoxAPILibrary.Connectors.InvoiceConnector.InvoiceType.INVOICE Then
                                If sum >= 0 Then
                                    str = "F"
                                Else
                                    str = "K"
                                End If
                            End If

                            ' Any other invoice type is logged but still written, with an empty
                            ' type string.
                            If str = "" Then
                                log("inv - doc#: " & iF3inv.DocumentNumber & ", invoiceType: " & CType(iF3inv.InvoiceType, Integer))
                            End If

                            ' Zeroing comes after the type choice, so a cancelled credit keeps
                            ' "K"; total and totalToPay are still stored and int_canceled marks
                            ' the row.
                            If cancelled Then
                                sum = 0
                            End If


                            Dim updatedRows As Integer = 0
                            Dim sQuery As String = ""
                            ' The UPDATE matches on document number, company and the three values
                            ' getProjectSegments returns for the project key; str_project is not
                            ' in the SET list, so it keeps the value written at insert.
                            If Not reset Then
                                sQuery = "update imported_invoice " & _
                                      "set " & _
                                       "time_invoicedate = @time_invoicedate, " & _
                                        "str_due_date = @str_due_date, " & _
                                        "str_customername = @str_customername, " & _
                                        "str_invoicetype = @str_invoicetype, " & _
                                        "dec_sum = @dec_sum, " & _
                                        "dec_total = @dec_total, " & _
                                        "int_canceled = @int_canceled, " & _
                                        "dec_invoice_total = @dec_invoice_total " & _
                                        "where int_documentno = @int_documentno " & _
                                        "and int_company = @int_company " & _
                                        "and int_project0 = @int_project0 " & _
                                        "and int_project1 = @int_project1 " & _
                                        "and int_project2 = @int_project2"
                                query = New SqlCommand(sQuery, conn2)
                                ' Text values are cut with Left to at most 20, 50 and 10
                                ' characters; the INSERT below applies the same limits.
                                query.Parameters.AddWithValue("@time_invoicedate", Left(iF3inv.InvoiceDate.ToString, 20))
                                query.Parameters.AddWithValue("@str_due_date", Left(iF3inv.DueDate.ToString, 20))
                                query.Parameters.AddWithValue("@str_customername", Left(iF3inv.CustomerName, 50))
                                query.Parameters.AddWithValue("@str_invoicetype", Left(str, 10))
                                query.Parameters.AddWithValue("@dec_sum", sum)
                                query.Parameters.AddWithValue("@dec_total", total)
                                query.Parameters.AddWithValue("@int_canceled", IIf(cancelled, "1", "0"))
                                query.Parameters.AddWithValue("@dec_invoice_total", totalToPay)
                                query.Parameters.AddWithValue("@int_documentno", toSQLint(iF3inv.DocumentNumber))
                                query.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
                                query.Parameters.AddWithValue("@int_project0", getProjectSegments(projekt, 0))
                                query.Parameters.AddWithValue("@int_project1", getProjectSegments(projekt, 1))
                                query.Parameters.AddWithValue("@int_project2", getProjectSegments(projekt, 2))
                                updatedRows = query.ExecuteNonQuery
                            End If
                            ' Zero matched rows, or a reset run, falls through to INSERT, the only
                            ' path that stores the raw project key in str_project.
                            If updatedRows = 0 Then
                                sQuery = "INSERT INTO imported_invoice (" & _
                                      "int_documentno, " & _
                                      "int_company, " & _
                                      "time_invoicedate, " & _
                                      "str_due_date, " & _
                                      "str_customername, " & _
                                      "str_invoicetype, " & _
                                      "dec_sum, " & _
                                      "dec_total, " & _
                                      "dec_invoice_total, " & _
                                      "int_canceled, " & _
                                      "int_project0, int_project1, int_project2, str_project)" & _
                                      " values (" & _
                                      "@int_documentno, " & _
                                      "@int_company, " & _
                                      "@time_invoicedate, " & _
                                      "@str_due_date, " & _
                                      "@str_customername, " & _
                                      "@str_invoicetype, " & _
                                      "@dec_sum, " & _
                                      "@dec_total, " & _
                                      "@dec_invoice_total, " & _
                                      "@int_canceled, " & _
                                      "@int_project0, " & _
                                      "@int_project1, " & _
                                      "@int_project2, " & _
                                      "@str_project" & _
                                      ")"
                                query = New SqlCommand(sQuery, conn2)
                                query.Parameters.AddWithValue("@int_documentno", toSQLint(iF3inv.DocumentNumber))
                                query.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
                                query.Parameters.AddWithValue("@time_invoicedate", Left(iF3inv.InvoiceDate.ToString, 20))
                                query.Parameters.AddWithValue("@str_due_date", Left(iF3inv.DueDate.ToString, 20))
                                query.Parameters.AddWithValue("@str_customername", Left(iF3inv.CustomerName, 50))
                                query.Parameters.AddWithValue("@str_invoicetype", Left(str, 10))
                                query.Parameters.AddWithValue("@dec_sum", sum)
                                query.Parameters.AddWithValue("@dec_total", total)
                                query.Parameters.AddWithValue("@dec_invoice_total", totalToPay)
                                query.Parameters.AddWithValue("@int_canceled", IIf(cancelled, "1", "0"))
                                query.Parameters.AddWithValue("@int_project0", getProjectSegments(projekt, 0))
                                query.Parameters.AddWithValue("@int_project1", getProjectSegments(projekt, 1))
                                query.Parameters.AddWithValue("@int_project2", getProjectSegments(projekt, 2))
                                query.Parameters.AddWithValue("@str_project", projekt)
                                updatedRows = query.ExecuteNonQuery()
                            End If
                            ' More than one matched row means the key columns are not unique in
                            ' the table; this is only logged and processing continues.
                            If updatedRows > 1 Then
                                log("WARNING! externalSyncImportFortnox3Invoice: updatedRows = " & CStr(updatedRows) & " on " & sQuery)
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' ex.ToString logs the full exception chain, so wrapped summation and row loop
                    ' errors show their inner cause.
                    log(String.Format("Error on import of invoice with DocumentNumber {0}: {1}", invoiceSubSet.DocumentNumber, ex.ToString))
                End Try
                i = i + 1

                ' The sync time moves after every invoice, including those skipped by an error in
                ' the block above, until a fetch fails.
                If Not fetchFailed Then MelroroSyncHandler.UpdateSyncTime(syncConfig)
            Next
        Loop While page < toSQLint(invoices.TotalPages)

    End Sub

#End Region

#Region "Delta Sync Supplierinvoice Payment"

    ''' <summary>
    ''' Imports changed supplier invoice payments as one imported_supplierinvoice_payment row per
    ''' payment, keyed by invoice number, company and payment number.
    ''' </summary>
    Private Sub InvokeFortnox3SupplierinvoicePaymentImport(syncConfig As external_sync_config)
        setConnectionCredentials(syncConfig)

        Dim lastModified As Date

        Dim reset As Boolean = rs1("int_status") = 2

        ' Same reset rule and initSync call as the invoice import, aimed at the supplier payment
        ' table.
        lastModified = initSync(reset, "imported_supplierinvoice_payment")
        Dim fetchFailed As Boolean = False

        Dim iF3 As New FortnoxAPILibrary.Connectors.SupplierInvoicePaymentConnector

        If Not reset Then
            iF3.LastModified = lastModified
        End If

        iF3.RequestXml = True
        iF3.ResponseXml = True

        Dim page As Integer = 0
        Dim resourceCount As Integer = 0
        Dim supplierInvoicePayments As FortnoxAPILibrary.SupplierInvoicePayments
        Dim i As Integer = 0
        Do
            page = page + 1
            iF3.Page = page

            supplierInvoicePayments = iF3.Find()

            ' A failed page fetch ends the method; payments already written stay, and the sync
            ' time keeps its last value.
            If iF3.HasError Then
                log("ERROR externalSyncImportFortnox3SupplierinvoicePayment: " & iF3.Error.Message)
                Return
            End If

            resourceCount = supplierInvoicePayments.TotalResources

            ' This loop has no Try block, so a database or conversion exception leaves the method
            ' and skips the remaining payments and pages.
            For Each supInvPaySubSet In supplierInvoicePayments.SupplierInvoicePaymentSubset
                ' Each payment is fetched in full by its Number before its amount and date are
                ' read.
                Dim supInvPay As FortnoxAPILibrary.SupplierInvoicePayment = iF3.Get(supInvPaySubSet.Number)
                If iF3.HasError Then
                    log(String.Format("Fortnox Error on import of supplier invoice payment with Number {0}: {1}", supInvPaySubSet.Number, iF3.Error.Message))
                    fetchFailed = True
                    MelroroSyncHandler.ClearSyncTime(syncConfig)
                    Continue For
                End If
                ' An empty AmountCurrency becomes Nothing, which for a Double is 0, so the row
                ' stores 0; otherwise "1250.50" is rewritten as "1250,50" and converted by CDbl
                ' under a comma-decimal culture.
                Dim amountCurrency As Double = If(supInvPay.AmountCurrency = "", Nothing, CDbl(Replace(supInvPay.AmountCurrency, ".", ",")))
                ' The payment Number becomes int_rownum, keeping several payments against the same
                ' invoice apart; a non-numeric value throws on this implicit conversion.
                Dim rownum As Integer = supInvPay.Number
                Dim updatedRows As Integer = 0
                Dim sQuery As String = ""

                ' Only dec_sum and time_payment_date are updated; the three key columns identify
                ' the existing row.
                If Not reset Then
                    sQuery = "update imported_supplierinvoice_payment " & _
                             "set " & _
                             "dec_sum = @dec_sum, " & _
                             "time_payment_date = @time_payment_date " & _
                             "where int_documentno = @int_documentno " & _
                             "and int_company = @int_company " & _
                             "and int_rownum = @int_rownum"
                    query = New SqlCommand(sQuery, conn2)
                    query.Parameters.AddWithValue("@dec_sum", amountCurrency)
                    query.Parameters.AddWithValue("@time_payment_date", supInvPay.PaymentDate)
                    query.Parameters.AddWithValue("@int_documentno", supInvPay.InvoiceNumber)
                    query.Parameters.AddWithValue("@int_company", rs1("int_company"))
                    query.Parameters.AddWithValue("@int_rownum", rownum)
                    updatedRows = query.ExecuteNonQuery
                End If
                ' Zero matched rows, or a reset run, inserts the payment with the same five
                ' values.
                If updatedRows = 0 Then
                    sQuery = "insert into imported_supplierinvoice_payment " & _
                             "(int_company, dec_sum, int_documentno, time_payment_date, int_rownum)" & _
                             " values " & _
                             "(@int_company, @dec_sum, @int_documentno, @time_payment_date, @int_rownum)"
                    query = New SqlCommand(sQuery, conn2)
                    query.Parameters.AddWithValue("@dec_sum", amountCurrency)
                    query.Parameters.AddWithValue("@time_payment_date", supInvPay.PaymentDate)
                    query.Parameters.AddWithValue("@int_documentno", supInvPay.InvoiceNumber)
                    query.Parameters.AddWithValue("@int_company", rs1("int_company"))
                    query.Parameters.AddWithValue("@int_rownum", rownum)
                    updatedRows = query.ExecuteNonQuery
                End If
                ' More than one matched row means the key columns are not unique in the table;
                ' this is only logged.
                If updatedRows > 1 Then
                    log("WARNING! externalSyncImportFortnox3SupplierinvoicePaymet: updatedRows = " & CStr(updatedRows) & " on " & sQuery)
                End If

                i = i + 1

                ' The sync time advances after each payment until the first failed Get in this
                ' run.
                If Not fetchFailed Then MelroroSyncHandler.UpdateSyncTime(syncConfig)

            Next
        Loop While page < toSQLint(supplierInvoicePayments.TotalPages)

    End Sub

#End Region

#Region "Delta Sync Invoice Payment"

    ''' <summary>
    ''' Imports changed customer invoice payments as one imported_invoice_payment row per payment,
    ''' with the same key and upsert steps as the supplier payment import.
    ''' </summary>
    Private Sub InvokeFortnox3InvoicePaymentImport(syncConfig As external_sync_config)
        setConnectionCredentials(syncConfig)

        Dim lastModified As Date

        Dim reset As Boolean = rs1("int_status") = 2

        lastModified = initSync(reset, "imported_invoice_payment")
        Dim fetchFailed As Boolean = False

        Dim iF3 As New FortnoxAPILibrary.Connectors.InvoicePaymentConnector

        If Not reset Then
            iF3.LastModified = lastModified
        End If

        iF3.RequestXml = True
        iF3.ResponseXml = True

        Dim page As Integer = 0
        Dim resourceCount As Integer = 0
        Dim invoicePayments As FortnoxAPILibrary.InvoicePayments
        Dim i As Integer = 0
        Do
            page = page + 1
            iF3.Page = page

            invoicePayments = iF3.Find()

            ' A failed page fetch ends the method; earlier pages stay written.
            If iF3.HasError Then
                log("ERROR externalSyncImportFortnox3InvoicePayment: " & iF3.Error.Message)
                Return
            End If

            resourceCount = invoicePayments.TotalResources

            For Each invPayment In invoicePayments.InvoicePaymentSubset
                ' Each payment is fetched in full by its Number; a failed Get clears the sync time
                ' and skips only this payment.
                Dim invPay As FortnoxAPILibrary.InvoicePayment = iF3.Get(invPayment.Number)
                If iF3.HasError Then
                    log(String.Format("Fortnox Error on import of invoice payment with Number {0}: {1}", invPayment.Number, iF3.Error.Message))
                    fetchFailed = True
                    MelroroSyncHandler.ClearSyncTime(syncConfig)
                    Continue For
                End If
                ' An empty AmountCurrency yields 0, as Nothing does for a Double; other values go
                ' through the same dot-to-comma conversion.
                Dim amountCurrency As Double = If(invPay.AmountCurrency = "", Nothing, CDbl(Replace(invPay.AmountCurrency, ".", ",")))
                ' The payment Number is stored as int_rownum and is part of the UPDATE key.
                Dim rownum As Integer = invPay.Number
                Dim updatedRows As Integer = 0
                Dim sQuery As String = ""

                ' The UPDATE matches on invoice number, company and payment number, and changes
                ' only the amount and payment date.
                If Not reset Then
                    sQuery = "update imported_invoice_payment " & _
                             "set " & _
                             "dec_sum = @dec_sum, " & _
                             "time_payment_date = @time_payment_date " & _
                             "where int_documentno = @int_documentno " & _
                             "and int_company = @int_company " & _
                             "and int_rownum = @int_rownum"
                    Dim q As New SqlCommand(sQuery, conn2)
                    q.Parameters.AddWithValue("@dec_sum", amountCurrency)
                    q.Parameters.AddWithValue("@time_payment_date", invPay.PaymentDate)
                    q.Parameters.AddWithValue("@int_documentno", invPay.InvoiceNumber)
                    q.Parameters.AddWithValue("@int_company", rs1("int_company"))
                    q.Parameters.AddWithValue("@int_rownum", rownum)

                    query = New SqlCommand(sQuery, conn2)
                    ' The row count comes from q, which carries all five parameters.
                    updatedRows = q.ExecuteNonQuery
                End If

                ' Zero matched rows, or a reset run, inserts a new row using a fresh command with
                ' the same parameter values.
                If updatedRows = 0 Then
                    sQuery = "insert into imported_invoice_payment " & _
                             "(int_company, dec_sum, int_documentno, time_payment_date, int_rownum)" & _
                             " values " & _
                             "(@int_company, @dec_sum, @int_documentno, @time_payment_date, @int_rownum)"
                    Dim q As New SqlCommand(sQuery, conn2)
                    q.Parameters.AddWithValue("@dec_sum", amountCurrency)
                    q.Parameters.AddWithValue("@time_payment_date", invPay.PaymentDate)
                    q.Parameters.AddWithValue("@int_documentno", invPay.InvoiceNumber)
                    q.Parameters.AddWithValue("@int_company", rs1("int_company"))
                    q.Parameters.AddWithValue("@int_rownum", rownum)
                    updatedRows = q.ExecuteNonQuery
                End If
                ' More than one matched row is logged as a warning and the loop continues.
                If updatedRows > 1 Then
                    log("WARNING! externalSyncImportFortnox3InvoicePayment: updatedRows = " & CStr(updatedRows) & " on " & sQuery)
                End If

                i = i + 1

                ' The sync time advances after each payment until the first failed Get, as in the
                ' other two imports.
                If Not fetchFailed Then MelroroSyncHandler.UpdateSyncTime(syncConfig)

            Next invPayment
        Loop While page < toSQLint(invoicePayments.TotalPages)

    End Sub

#End Region


End Module
