' Exports one queued sync entry to an external accounting service through VismaeEconomyAdapter.
' Each case reads fields from the entry's str_data markup with nodeContent, copies them into a
' request object, serializes it to JSON with Newtonsoft.Json and sends it as an insert. After a
' successful send, invoice drafts write the returned Id back to their source row and the entry is
' stamped completed. Any exception instead stores the error on the entry and, for invoices, on the
' source row. All SQL runs on MelroroCommon.conn3 through the shared MelroroCommon.query, and the
' routine ends by setting MelroroCommon.syncStatus unless it returned early.
Imports System.Data.SqlClient
Imports System.Net.Http.Formatting
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

Partial Module MelroroVismaeEkonomi

    ''' <summary>
    ''' This processes the current external_sync entry held in MelroroCommon.rs2, choosing the object
    ''' to export by int_objecttype: 0 customer, 2 invoice draft, 3 supplier invoice draft, 4
    ''' supplier. It relies on rs1, rs2, id and conn3 being set beforehand. Each database step
    ''' replaces the shared MelroroCommon.query.
    ''' </summary>
    Public Sub processEntryVismaeEkonomi()

        ' debugXml is written to str_debugdata on both the success and the failure update, and
        ' nothing in this routine adds to it.
        Dim debugXml As String = ""

        ' Not used any longer
        Dim debugDictionary As New Dictionary(Of String, Object)
        ' Only the invoice-draft cases set this and only the writeback reads it, so a case that
        ' does not reach its export leaves it at Guid.Empty.
        Dim guidId As Guid
        Dim key As String

        Try

            If MelroroCommon.sync_debug Then MelroroCommon.log("Entering processEntryFortnox")

            ' A value outside 0 to 4 matches no Case, sends nothing and still falls through to the
            ' completion update.
            Select Case MelroroCommon.rs2("int_objecttype")
                Case 0
                    Dim ea As New VismaeEconomyAdapter(MelroroCommon.rs1)
                    Dim customer As New Customer()

                    ' Every field passes an empty string as nodeContent's default, while country,
                    ' currency and the private-person flag are fixed rather than read from the
                    ' entry.
                    customer.Name = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_assigner", "")
                    customer.InvoiceAddress1 = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_address1", "")
                    customer.InvoiceAddress2 = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_address2", "")
                    customer.InvoicePostalCode = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_postcode", "")
                    customer.CorporateIdentityNumber = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_corporateno", "")
                    customer.InvoiceCity = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_city", "")
                    customer.ContactPersonPhone = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_phone", "")
                    customer.MobilePhone = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_mobile", "")
                    customer.EmailAddress = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_email", "")
                    customer.InvoiceCountryCode = "SE"
                    customer.CurrencyCode = "sek"
                    customer.IsPrivatePerson = False

                    Dim otherEa As New VismaeEconomyAdapter(MelroroCommon.dsn, MelroroCommon.rs1)
                    ' The terms of payment come through a second adapter built from the DSN as
                    ' well as rs1, and the 30-day term is picked by filtering on NumberOfDays.
                    Dim terms = otherEa.GetTermsOfPayment("")

                    Dim dueDies = terms.Where(Function(item) item.NumberOfDays = 30).Select(Function(item) item.Id).ToArray()

                    ' Takes the first 30-day term; if the service returns none, indexing the empty
                    ' array throws and the entry goes to the catch path.
                    customer.TermsOfPaymentId = dueDies(0)

                    Dim settings As New JsonSerializerSettings()
                    ' With NullValueHandling.Ignore, properties left as Nothing are omitted from
                    ' the JSON instead of being sent as null; the other cases use the same
                    ' settings.
                    settings.NullValueHandling = NullValueHandling.Ignore

                    Dim json As String
                    json = JsonConvert.SerializeObject(customer, settings)


                    Dim customerResponse = ea.ExportCustomer(json, "Insert")

                    ' The returned CustomerNumber must convert with CInt, or the conversion error
                    ' fails the entry; nothing is written back for customers.
                    Dim centralCustomerId = CInt(customerResponse.CustomerNumber)


                Case 1
                    ' Returns before the writeback, the completion update and the syncStatus
                    ' assignment, so an entry of type 1 gets neither time_completed nor str_error.
                    Exit Sub

                Case 2

                    Dim ea As New VismaeEconomyAdapter(MelroroCommon.rs1)
                    Dim customerInvoiceDraft As New CustomerInvoiceDraft()

                    ' Invoice-draft text fields pass through toSQLstr before going into the JSON,
                    ' unlike the customer and supplier fields.
                    customerInvoiceDraft.OurReference = MelroroCommon.toSQLstr(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_manager", ""))
                    customerInvoiceDraft.InvoiceAddress1 = MelroroCommon.toSQLstr(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_address1", ""))
                    customerInvoiceDraft.InvoiceAddress2 = MelroroCommon.toSQLstr(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_address2", ""))
                    ' The service's own Id of the customer, which the customer import (122) stores.
                    MelroroCommon.query = New SqlCommand("select guid_id from imported_customer where str_no = @str_no and int_company = @int_company", MelroroCommon.conn3)
                    MelroroCommon.query.Parameters.AddWithValue("@str_no", MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_no", ""))
                    MelroroCommon.query.Parameters.AddWithValue("@int_company", MelroroCommon.rs1("int_company"))
                    ' ExecuteScalar returns the first column of the first row, so if several
                    ' imported_customer rows share the number and company only the first Id is
                    ' used.
                    customerInvoiceDraft.CustomerId = MelroroCommon.query.ExecuteScalar()
                    customerInvoiceDraft.InvoiceCustomerName = MelroroCommon.toSQLstr(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_assigner", ""))
                    customerInvoiceDraft.InvoiceCity = MelroroCommon.toSQLstr(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_city", ""))
                    customerInvoiceDraft.YourReference = MelroroCommon.toSQLstr(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_name", ""))
                    customerInvoiceDraft.InvoicePostalCode = MelroroCommon.toSQLstr(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_postcode", ""))

                    Dim settings As New JsonSerializerSettings()
                    settings.NullValueHandling = NullValueHandling.Ignore

                    Dim json As String
                    json = JsonConvert.SerializeObject(customerInvoiceDraft, settings)

                    Dim response2 = ea.ExportInvoiceDraft(json, "Insert")

                    ' The Id returned by the service is kept for the preinvoice writeback below.
                    guidId = response2.Id


                Case 3

                    ' The default here is vbNullChar, so an entry without an int_status node never
                    ' equals "3"; such an entry sends nothing but is still marked completed.
                    If MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "int_status", vbNullChar) = "3" Then

                        Dim ea As New VismaeEconomyAdapter(MelroroCommon.rs1)
                        Dim answerId As String = If(IsDBNull(MelroroCommon.rs2("str_updateid")), "", MelroroCommon.rs2("str_updateid"))
                        ' The value "K" in str_type_of_invoice marks a credit invoice.
                        Dim creditInvoice As Boolean = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_type_of_invoice", "") = "K"

                        ' dec_total must be numeric, since an empty or unparsable value makes CDec
                        ' throw and fails the entry. The value passes through Decimal before
                        ' becoming a Double.
                        Dim totalAmount As Double = CDbl(CDec(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "dec_total", "")))
                        Dim totalVat As Double = 0
                        If MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "dec_vat_amount", "") <> "" Then
                            totalVat = CDbl(CDec(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "dec_vat_amount", "")))
                        End If

                        ' Credit invoices flip both totals, so dec_total 1250 and dec_vat_amount
                        ' 250 on a "K" invoice are sent as -1250 and -250. Row amounts are not
                        ' flipped and keep the sign given in the data.
                        If creditInvoice Then
                            totalAmount = totalAmount * -1
                            totalVat = totalVat * -1
                        End If

                        Dim supplierInvoiceDraft As New SupplierInvoiceDraft()

                        supplierInvoiceDraft.InvoiceNumber = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_number", "")
                        supplierInvoiceDraft.TotalAmount = totalAmount

                        ' Gives the same result as totalVat, which is already 0 when the node is
                        ' empty.
                        If MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "dec_vat_amount", "") = "" Then
                            supplierInvoiceDraft.Vat = 0
                        Else
                            supplierInvoiceDraft.Vat = totalVat
                        End If

                        supplierInvoiceDraft.InvoiceDate = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_invoice_date", "")
                        supplierInvoiceDraft.DueDate = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_due_date", "")
                        supplierInvoiceDraft.CurrencyCode = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_currency_code", "")
                        supplierInvoiceDraft.CurrencyRate = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_currency_rate", vbNullString)
                        supplierInvoiceDraft.SupplierNumber = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_supplier_number", "")
                        supplierInvoiceDraft.SupplierName = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_supplier_name", "")
                        ' OcrNumber is filled from the str_organisation_number node.
                        supplierInvoiceDraft.OcrNumber = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_organisation_number", "")
                        supplierInvoiceDraft.Rows = New List(Of SupplierInvoiceDraftRow)

                        ' The local rs2 is a count of "<row>" in str_data, not the record
                        ' MelroroCommon.rs2. It bounds the zero-based row[i] paths read below, so
                        ' a count of 0 leaves Rows empty.
                        Dim rs2 = MelroroCommon.occurrences(MelroroCommon.rs2("str_data"), "<row>")
                        Dim i As Object
                        If MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "int_status", vbNullChar) = "3" Then
                            ' i is concatenated into the node path, giving row[0], row[1] and so
                            ' on up to the count minus one.
                            For i = 0 To rs2 - 1

                                Dim supplierInvoiceDraftRow As New SupplierInvoiceDraftRow()

                                ' An empty account number leaves AccountNumber unset, so the
                                ' Ignore setting can drop it from the JSON.
                                If MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "row[" & i & "]/str_account_number", "") <> "" Then
                                    supplierInvoiceDraftRow.AccountNumber = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "row[" & i & "]/str_account_number", "")
                                End If

                                ' The sign of the row amount decides the column and only the
                                ' magnitude is sent. For example, -200 sets CreditAmount 200 and
                                ' 350 sets DebetAmount 350. An empty amount sets neither.
                                If MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "row[" & i & "]/dec_amount", "") <> "" Then
                                    Dim decimalAmount As Double = CDec(MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "row[" & i & "]/dec_amount", ""))

                                    If decimalAmount < 0 Then
                                        supplierInvoiceDraftRow.CreditAmount = Math.Abs(decimalAmount)
                                    Else
                                        supplierInvoiceDraftRow.DebetAmount = Math.Abs(decimalAmount)
                                    End If
                                End If

                                ' Only rows whose int_insertspcs is "1" are sent; other rows are
                                ' read but dropped, so a row with amount -200 and int_insertspcs 0
                                ' never reaches the draft.
                                If MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "row[" & i & "]/int_insertspcs", "") = "1" Then
                                    supplierInvoiceDraft.Rows.Add(supplierInvoiceDraftRow)
                                End If

                            Next
                        End If

                        Dim settings As New JsonSerializerSettings()
                        settings.NullValueHandling = NullValueHandling.Ignore

                        Dim json As String
                        json = JsonConvert.SerializeObject(supplierInvoiceDraft, settings)

                        ' The returned Id is stored for the supplierinvoice writeback below.
                        Dim response3 = ea.ExportSupplierinvoiceDraft(json, "Insert")

                        guidId = response3.Id

                    End If


                Case 4
                    Dim ea As New VismaeEconomyAdapter(MelroroCommon.rs1)
                    Dim suppliers As New Suppliers()

                    suppliers.Name = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_name", "")
                    suppliers.SupplierBankgiroNumber = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_bgiro", "")
                    suppliers.SupplierPlusgiroNumber = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_pgiro", "")
                    suppliers.ContactPersonPhone = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_telephone", "")
                    suppliers.MobilePhone = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_telephone2", "")
                    suppliers.CorporateIdentityNumber = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_organisation_number", "")
                    suppliers.Address1 = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_mailing_address", "")
                    suppliers.PostalCode = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_zipcode", "")
                    suppliers.City = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_city", "")
                    suppliers.WwwAddress = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_www", "")
                    suppliers.EmailAddress = MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "str_email", "")

                    Dim settings As New JsonSerializerSettings()
                    settings.NullValueHandling = NullValueHandling.Ignore

                    Dim json As String
                    json = JsonConvert.SerializeObject(suppliers, settings)

                    Dim supplierResponse = ea.ExportSupplier(json, "Insert")

                    ' As in the customer case, SupplierNumber must convert with CInt, and nothing
                    ' is written back for suppliers.
                    Dim CentralSupplierId = CInt(supplierResponse.SupplierNumber)

            End Select

            ' Only object types 2 and 3 write the returned Id back to their source row, using the
            ' guidId set in the matching Case above; a supplier invoice only when it was sent.
            If Not IsDBNull(MelroroCommon.rs2("int_writebackid")) Then
                Select Case MelroroCommon.rs2("int_objecttype")
                    Case 2
                        ' Clearing str_exporterror removes the message that the failure path
                        ' stores on the preinvoice after an earlier failed attempt.
                        MelroroCommon.query = New SqlCommand("update preinvoice set guid_id = @guid_id, str_exporterror = '' where id = @id", MelroroCommon.conn3)
                        MelroroCommon.query.Parameters.AddWithValue("@guid_id", guidId)
                        MelroroCommon.query.Parameters.AddWithValue("@id", MelroroCommon.rs2("int_writebackid"))
                        MelroroCommon.query.ExecuteNonQuery()

                    Case 3
                        ' On success the supplier invoice is set to status 3, which is the value
                        ' the failure path below maps to 6. One that was not sent keeps its row.
                        If MelroroCommon.nodeContent(MelroroCommon.rs2("str_data"), "int_status", vbNullChar) = "3" Then
                            MelroroCommon.query = New SqlCommand("update supplierinvoice set int_status = 3, guid_id = @guid_id, str_exporterror = '' where id = @id", MelroroCommon.conn3)
                            MelroroCommon.query.Parameters.AddWithValue("@guid_id", guidId)
                            MelroroCommon.query.Parameters.AddWithValue("@id", MelroroCommon.rs2("int_writebackid"))
                            MelroroCommon.query.ExecuteNonQuery()
                        End If

                End Select
            End If

            MelroroCommon.log("Completed processing external_sync.id: " & MelroroCommon.id)

            ' Stamping time_completed with the server clock marks the entry done; the catch path
            ' writes str_error instead and does not touch time_completed.
            key = "update external_sync set time_completed = getdate(), str_debugdata = @debugdata where id = @id"
            MelroroCommon.query = New SqlCommand(key, MelroroCommon.conn3)
            MelroroCommon.query.Parameters.AddWithValue("@debugdata", debugXml)
            MelroroCommon.query.Parameters.AddWithValue("@id", MelroroCommon.id)
            MelroroCommon.query.ExecuteNonQuery()

            If MelroroCommon.sync_debug Then MelroroCommon.log("Completed processEntry")

        Catch ex As Exception

            MelroroCommon.log("Aborted processing external_sync.id: " & MelroroCommon.id)
            MelroroCommon.log(ex.ToString)

            Try
                MelroroCommon.query = New SqlCommand("update external_sync set str_error = @error, str_debugdata = @debugdata where id = @id", MelroroCommon.conn3)
                ' Err.Description holds the caught exception's message here; external_sync
                ' receives it whole, while the source rows below get at most 255 characters
                ' through Left.
                MelroroCommon.query.Parameters.AddWithValue("@error", Err.Description)
                MelroroCommon.query.Parameters.AddWithValue("@debugdata", debugXml)
                MelroroCommon.query.Parameters.AddWithValue("@id", MelroroCommon.id)
                MelroroCommon.query.ExecuteNonQuery()

                ' VB's And does not short-circuit, so both operands are evaluated and rs2 must
                ' still be readable after the failure.
                If Not IsDBNull(MelroroCommon.rs2("int_writebackid")) And MelroroCommon.rs2("int_objecttype") = 2 Then
                    MelroroCommon.log("Setting exporterror on preinvoice with id " & MelroroCommon.rs2("int_writebackid"))
                    MelroroCommon.query = New SqlCommand("update preinvoice set str_exporterror = @error where id = @id", MelroroCommon.conn3)
                    MelroroCommon.query.Parameters.AddWithValue("@error", Left(Err.Description, 255))
                    MelroroCommon.query.Parameters.AddWithValue("@id", MelroroCommon.rs2("int_writebackid"))
                    MelroroCommon.query.ExecuteNonQuery()
                End If

                If Not IsDBNull(MelroroCommon.rs2("int_writebackid")) And MelroroCommon.rs2("int_objecttype") = 3 Then
                    MelroroCommon.log("Setting exporterror and status on supplierinvoice with id " & MelroroCommon.rs2("int_writebackid"))
                    ' For example, status 2 with a null or zero document number goes back to 1,
                    ' status 3 becomes 6, and any other status, such as 2 with a document number,
                    ' stays as it was.
                    MelroroCommon.query = New SqlCommand("update supplierinvoice set str_exporterror = @error, int_status = (case when int_status = 2 and isnull(int_documentno, 0) = 0 then 1 when int_status = 3 then 6 else int_status end) where id = @id", MelroroCommon.conn3)
                    MelroroCommon.query.Parameters.AddWithValue("@error", Left(Err.Description, 255))
                    MelroroCommon.query.Parameters.AddWithValue("@id", MelroroCommon.rs2("int_writebackid"))
                    MelroroCommon.query.ExecuteNonQuery()
                End If


            Catch ex2 As Exception
                ' Failures while recording the error are only logged, so the routine still reaches
                ' the syncStatus assignment.
                MelroroCommon.log(ex2.ToString)
            End Try

        End Try

        ' Set after both a completed and a failed entry; only the early exit for type 1 skips it.
        MelroroCommon.syncStatus = True
    End Sub

End Module
