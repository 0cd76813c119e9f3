Imports System.Xml
Imports System.Xml.XPath
Imports System.Web
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports IO = System.IO
Imports System.Text.RegularExpressions
Imports System.Linq
Imports System.Data
Imports JalraTor.DataLayer.DataJobs

Partial Module MelroroFortnox


#Region "Standard syncronization"
    ''' <summary>
    ''' Runs one step of the external synchronisation for the configuration row held in rs1.
    ''' int_resourcetype picks the branch, int_status picks the write mode, and int_company scopes
    ''' every row that is written. Most branches follow one pattern. They fetch XML through
    ''' FNRequestGet and treat a root named "error" as a failed call. For each node they try an
    ''' UPDATE only when int_status is not 2, and they INSERT when that UPDATE matched no row. After
    ''' each write that changed rows, they stamp external_sync_config.time_sync for rs1("id").
    ''' </summary>
    Public Sub syncHandlerFortnox()
        ' The outer Try catches whatever a branch does not handle itself. A failed request,
        ' conversion or SQL statement therefore ends the whole run for this configuration row, and
        ' only the exception message is logged. Rows written before the failure are not rolled
        ' back, because nothing here opens a transaction.
        Try
            ' Each Case value selects a different import or export. Case 59 has no body, and any
            ' value without a Case falls through the Select without doing anything.
            Select Case rs1("int_resourcetype")
                Case 44
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT ARTICLES
                    '------------------------------------------------------------------------------------------------------------
                    Dim lastSync As Date
                    ' initSync receives whether int_status equals 2, plus the target table name.
                    ' The date it returns is the lower bound for the modification filter sent to
                    ' the API below.
                    lastSync = initSync(rs1("int_status") = 2, "imported_article")

                    ' When int_status is not 2, the start is moved two hours earlier. Items
                    ' changed shortly before the previous sync are then requested again, and the
                    ' update-before-insert step below turns those repeats into updates rather than
                    ' second rows.
                    If Not rs1("int_status") = 2 Then lastSync = lastSync.AddHours(-2)    'The first time, we import ALL articles. Afterwards only newly modified/created

                    Dim xml As XDocument
                    Dim nodes As IEnumerable(Of XElement)

                    ' This first request asks for the list of items, filtered by the date part of
                    ' lastSync. The format pads month and day to two digits, so a month of 3 is
                    ' sent as 03.
                    Dim parameters = New Dictionary(Of String, String)
                    parameters.Add("id", "list")
                    parameters.Add("last_modified_date", String.Format("{0:yyyy}-{1:MM}-{2:dd}", lastSync, lastSync, lastSync))
                    xml = FNRequestGet("get_item", parameters)

                    ' Every FNRequestGet result is checked the same way: a root element named
                    ' "error" means the call failed. Here the handler stops at once, so no item is
                    ' imported and time_sync is not stamped.
                    If "error".Equals(xml.Root.Name.ToString) Then
                        log("Error externalSyncImportFortnoxArticle")
                        log(xml.ToString())
                        Exit Sub
                    End If

                    ' Each child of the list root carries one item id as its text. Each id
                    ' triggers a second get_item call that returns the full item record.
                    nodes = xml.Root.Elements()

                    For Each node In nodes
                        Dim itemId As String = node.Value
                        parameters = New Dictionary(Of String, String)
                        parameters.Add("id", itemId)
                        ' The per-item request repeats the date and adds the hour and minute of
                        ' lastSync as separate two-digit fields. The item's own id replaces the
                        ' "list" value used above.
                        parameters.Add("last_modified_date", String.Format("{0:yyyy}-{1:MM}-{2:dd}", lastSync, lastSync, lastSync))
                        parameters.Add("hh", String.Format("{0:HH}", lastSync))
                        parameters.Add("mm", String.Format("{0:mm}", lastSync))
                        xml = FNRequestGet("get_item", parameters)

                        ' result works as a flag. It stays 0 when the update is skipped or matches
                        ' nothing, and that is what sends the item to the INSERT below.
                        Dim result As Integer = 0

                        If Not rs1("int_status") = 2 Then   'Only on incremental sync - All other cases, run insert
                            Dim s As String = "update imported_article " & _
                                        "set dec_pricebuy = @pricebuy, " & _
                                        "str_name = @name " & _
                                    "where str_no = @no " & _
                                    "and int_company = '" & rs1("int_company") & "'"
                            Dim c = New SqlCommand(s, conn2)
                            ' Elements(...).Value is the Visual Basic XML Value property of a
                            ' sequence. It returns the first matching element's text, or Nothing
                            ' when there is none, and If() turns Nothing into an empty string so
                            ' the parameter is never null.
                            c.Parameters.AddWithValue("@pricebuy", If(xml.Root.Elements("inprice").Value, ""))
                            c.Parameters.AddWithValue("@name", If(xml.Root.Elements("descr").Value, ""))
                            ' The update matches on the id from the detailed response together
                            ' with the company from rs1. Unlike inprice and descr, a missing id
                            ' element throws here, and the outer Catch then ends the handler.
                            c.Parameters.AddWithValue("@no", xml.Root.Element("id").Value)
                            result = c.ExecuteNonQuery()
                        End If

                        ' An insert runs when the update matched nothing, or when it was skipped
                        ' because int_status is 2. With status 2, every listed item is therefore
                        ' inserted without first checking for an existing row.
                        If result = 0 Then
                            Dim s As String = "INSERT INTO imported_article (" & _
                                                    "int_company" & _
                                                    ", str_no" & _
                                                    ", dec_pricebuy" & _
                                                    ", str_name" & _
                                                    ") " & _
                                        "values (" & _
                                                    "'" & rs1("int_company") & "'" & _
                                                    ", @no" & _
                                                    ", @pricebuy" & _
                                                    ", @name" & _
                                                    ")"

                            Dim c = New SqlCommand(s, conn2)
                            c.Parameters.AddWithValue("@no", xml.Root.Element("id").Value)
                            c.Parameters.AddWithValue("@pricebuy", If(xml.Root.Elements("inprice").Value, ""))
                            c.Parameters.AddWithValue("@name", If(xml.Root.Elements("descr").Value, ""))
                            result = c.ExecuteNonQuery()
                        End If

                        ' time_sync is stamped only after a statement reported at least one
                        ' affected row. A run that writes nothing leaves the earlier sync time
                        ' unchanged.
                        If result > 0 Then
                            Dim query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn2)
                            query.ExecuteNonQuery()
                        End If
                    Next

                ' Customer import into imported_customer. It reads the customer register, picks
                ' the customer numbers to process, and fetches each customer by number.
                Case 45
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT CUSTOMERS
                    '------------------------------------------------------------------------------------------------------------

                    Dim lastSync As Date
                    lastSync = initSync(rs1("int_status") = 2, "imported_customer")

                    Dim unixTimestamp As Long = convertToTimeStamp(lastSync)
                    unixTimestamp = 0
                    Dim parameters = New Dictionary(Of String, String)
                    parameters.Add("modified", unixTimestamp)


                    Dim xml As XDocument
                    xml = FNRequestGet("get_customerregister", parameters)
                    If "error".Equals(xml.Root.Name.ToString()) Then
                        log("error externalSyncImportFortnoxCustomer")
                        log(xml.ToString())
                    End If

                    Dim values As Object

                    ' When int_status is not 2, only the customers with the eleven highest numeric
                    ' contact ids are processed. When it is 2, every custno element in the
                    ' register is used.
                    If rs1("int_status") <> 2 Then
                        ' SortedDictionary keeps the contact ids in ascending order, so the
                        ' highest ids sit at the end. Contacts whose id does not parse as an
                        ' integer are dropped. A repeated id makes Add throw, which ends the
                        ' handler through the outer Catch.
                        Dim customers = New SortedDictionary(Of Integer, String)
                        For Each c In xml.XPathSelectElements("/contacts/contact").ToList()

                            Dim i As Integer
                            If Integer.TryParse(c.Element("id").Value, i) Then
                                Dim contactId As String = c.Element("id").Value
                                Dim custno As String = c.Element("custno").Value
                                customers.Add(CInt(contactId), custno)
                            End If
                        Next

                        Dim html As New Dictionary(Of Integer, String)()
                        Dim j As Integer = 0
                        Dim keys = customers.Keys
                        ' The loop walks from the last position down to Count-11. With 30 entries,
                        ' j runs from 29 to 19, which is 11 customers, highest id first. With 5
                        ' entries, Math.Max gives 0 and all five are taken.
                        For j = keys.Count - 1 To Math.Max(0, keys.Count - 11) Step -1
                            html.Add(keys(j), customers(keys(j)))
                        Next

                        ' Only the customer numbers are kept, because get_contactbycustno below is
                        ' keyed on the customer number, not on the contact id.
                        values = html.Values.ToArray()
                    Else
                        ' This selects every element whose local name is custno anywhere in the
                        ' response, so the match works whatever namespace the elements carry.
                        Dim customerNodes = (From cn As Object In xml.Descendants()
                                             Where cn.Name.LocalName = "custno"
                                             Select cn.Value).ToArray()
                        values = customerNodes
                    End If

                    Dim command As SqlCommand

                    ' Each customer number leads to one get_contactbycustno request. A failed
                    ' request is logged and skipped with Continue For, so one bad customer does
                    ' not stop the rest.
                    For Each customer As String In values


                        Dim parameter As New Dictionary(Of String, String)
                        parameter.Add("modified", unixTimestamp.ToString)
                        parameter.Add("id", customer.ToString())

                        Dim customerXml As XDocument = FNRequestGet("get_contactbycustno", parameter)
                        If "error".Equals(customerXml.Root.Name.ToString()) Then
                            log("error in getting customer by custno")
                            log(customerXml.ToString())
                            Continue For
                        End If


                        ' result is reset for every customer. With status 2 the update is skipped,
                        ' so without the reset an earlier customer's positive count would suppress
                        ' this customer's insert.
                        Dim result As Integer = 0
                        Dim s As String
                        If rs1("int_status") <> 2 Then
                            Try
                                ' The update matches on the customer number cut to 50 characters,
                                ' within the company. Text values are cut with Left to column
                                ' widths (orgno 15, zip 20, email 80, most others 50) and passed
                                ' through toSQLstr, and custtype goes through toSQLint. A missing
                                ' element throws inside this Try, the error is logged, result
                                ' stays 0, and the insert is attempted next.
                                Dim updateQuery = "update imported_customer " & _
                                                        "set str_corporateno = '" & toSQLstr(Left(customerXml.Root.Element("orgno").Value, 15)) & "', " & _
                                                        "str_assigner = '" & toSQLstr(Left(customerXml.Root.Element("name").Value, 50)) & "', " & _
                                                        "str_invoice_address1 = '" & toSQLstr(Left(customerXml.Root.Element("address").Value, 50)) & "', " & _
                                                        "str_invoice_address2 = '" & toSQLstr(Left(customerXml.Root.Element("address2").Value, 50)) & "', " & _
                                                        "str_invoice_postcode = '" & toSQLstr(Left(customerXml.Root.Element("zip").Value, 20)) & "', " & _
                                                        "str_invoice_city = '" & toSQLstr(Left(customerXml.Root.Element("city").Value, 50)) & "', " & _
                                                        "str_invoice_phone = '" & toSQLstr(Left(customerXml.Root.Element("phone").Value, 50)) & "', " & _
                                                        "str_pricelist = '" & toSQLstr(Left(customerXml.Root.Element("pricelist").Value, 50)) & "', " & _
                                                        "str_invoice_mobile = '" & toSQLstr(Left(customerXml.Root.Element("phone2").Value, 50)) & "', " & _
                                                        "str_invoice_email = '" & toSQLstr(Left(customerXml.Root.Element("email").Value, 80)) & "', " & _
                                                        "int_buildservice = '" & toSQLint(customerXml.Root.Element("custtype").Value) & "', " & _
                                                        "str_paycond = '" & toSQLstr(customerXml.Root.Element("paycond").Value) & "', " & _
                                                        "str_vatno = '" & toSQLstr(customerXml.Root.Element("vatno").Value) & "' " & _
                                                        "where str_no = '" & toSQLstr(Left(customer.ToString, 50)) & "' " & _
                                                        "and int_company = '" & toSQLint(rs1("int_company")) & "'"
                                command = New SqlCommand(updateQuery, conn2)
                                result = command.ExecuteNonQuery()
                            Catch ex As Exception
                                log("Error externalSyncImportFortnoxCustomer update " & ex.Message)
                            End Try
                        End If

                        If result = 0 Then
                            Try
                                ' Building the INSERT text has its own Try. If any element read
                                ' here is absent, the customer is logged and skipped with Continue
                                ' For, so s is never executed half-built.
                                s = "INSERT INTO imported_customer (" & _
                                                            "int_company" & _
                                                            ", str_no" & _
                                                            ", str_corporateno" & _
                                                            ", str_assigner" & _
                                                            ", str_invoice_address1" & _
                                                            ", str_invoice_address2" & _
                                                            ", str_invoice_postcode" & _
                                                            ", str_invoice_city" & _
                                                            ", str_invoice_phone" & _
                                                            ", str_pricelist" & _
                                                            ", str_invoice_mobile" & _
                                                            ", str_invoice_email" & _
                                                            ", int_buildservice" & _
                                                            ", str_paycond" & _
                                                            ", str_vatno" & _
                                                            ") " & _
                                            "values (" & _
                                                            "'" & toSQLint(rs1("int_company")) & "'" & _
                                                            ", '" & toSQLstr(Left(customer.ToString, 50)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("orgno").Value, 15)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("name").Value, 50)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("address").Value, 50)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("address2").Value, 50)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("zip").Value, 20)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("city").Value, 50)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("phone").Value, 50)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("pricelist").Value, 50)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("phone2").Value, 50)) & "'" & _
                                                            ", '" & toSQLstr(Left(customerXml.Root.Element("email").Value, 80)) & "'" & _
                                                            ", '" & toSQLint(customerXml.Root.Element("custtype").Value) & "'" & _
                                                            ", '" & toSQLstr(customerXml.Root.Element("paycond").Value) & "'" & _
                                                            ", '" & toSQLstr(customerXml.Root.Element("vatno").Value) & "'" & _
                                                            ")"


                            Catch ex As Exception
                                log("Error externalSyncImportFortnoxCustomer insert " & ex.Message)
                                Continue For
                            End Try


                            command = New SqlCommand(s, conn2)

                            ' Execution errors are split by type. A SqlException logs its message,
                            ' and any other exception logs a fixed text. In both cases result
                            ' stays 0, so time_sync is not stamped for this customer.
                            Try
                                result = command.ExecuteNonQuery()
                            Catch ex As SqlException
                                log("Error insert into imported customer " & ex.Message())
                            Catch ex As Exception
                                log("Error misc")
                            End Try

                        End If

                        If result > 0 Then
                            command = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn2)
                            command.ExecuteNonQuery()
                        End If

                    Next

                ' Invoice import into imported_invoice. The list call is restricted by the
                ' "notcancelled" filter, and each listed invoice is then fetched in full to get
                ' totals, cancel flag and project.
                Case 46
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT INVOICES
                    '------------------------------------------------------------------------------------------------------------
                    Dim lastSync As Date
                    lastSync = initSync(rs1("int_status") = 2, "imported_invoice")

                    Dim parameters As New Dictionary(Of String, String)
                    parameters.Add("filter", "notcancelled")

                    Dim xml As XDocument = FNRequestGet("get_invoices", parameters)
                    If "error".Equals(xml.Root.Name.ToString()) Then
                        log("error externalSyncImportFortnoxInvoice")
                        log(xml.ToString())
                        Exit Sub
                    End If

                    Dim actFromTotal = xml.Descendants("invoice").Count

                    Dim actNodes = xml.Root.Elements

                    Dim result As Integer

                    Dim actDone As Integer = 0
                    ' Each list node supplies the invoice id for the detail request. The same list
                    ' node also provides the dates, customer name, type and payment date written
                    ' below, while amounts and flags come from the detailed response.
                    For Each invoice In actNodes

                        Dim invoiceNo = invoice.Element("id").Value
                        Dim guid As New Dictionary(Of String, String)
                        guid.Add("id", invoiceNo)

                        Dim invoiceXml As XDocument = FNRequestGet("get_invoice", guid)
                        If "error".Equals(invoiceXml.Root.Name.ToString()) Then
                            log("error getting one invoice")
                            log(invoiceXml.ToString())
                            Continue For
                        End If

                        ' The project id is taken from the invoice header first. toSQLstr is
                        ' applied before the emptiness test.
                        Dim projectid = toSQLstr(invoiceXml.Root.Element("projectfollowupid").Value)

                        If projectid = Nothing Then 'The projectid is not on the main invoice, it's in the rows. Let's see if we can find any there

                            ' The invoice rows are searched in document order, and the first row
                            ' with a non-empty projectfollowupid wins. In Visual Basic, comparing
                            ' a String to Nothing with = or <> treats the empty string as Nothing,
                            ' so an empty header value also leads into this search.
                            For Each invoicerow In invoiceXml.Root.Elements("invoicerows").Elements("invoicerow")
                                projectid = toSQLstr(invoicerow.Element("projectfollowupid").Value)
                                If projectid <> Nothing Then
                                    Exit For
                                End If
                            Next

                        End If

                        ' The dot is replaced by a comma before the implicit conversion to Double,
                        ' which follows the current culture. Where the comma is the decimal
                        ' separator, "1250.00" becomes 1250. The stored dec_sum is the total minus
                        ' VAT: with total 1250 and totalvat 250, d is 1000.
                        Dim sum As Double = Replace(invoiceXml.Root.Element("total").Value, ".", ",")
                        Dim vat As Double = Replace(invoiceXml.Root.Element("totalvat").Value, ".", ",")
                        Dim d As Double = sum - vat

                        Dim cancel As Integer = toSQLint(invoiceXml.Root.Element("cancel").Value)
                        ' status comes from the printed element, not from the status element, and
                        ' only the status >= 0 test below reads it.
                        Dim status As Integer = toSQLint(invoiceXml.Root.Element("printed").Value)
                        Dim invstatus As String = toSQLstr(invoiceXml.Root.Element("status").Value)

                        'Make sure invoice was not deleted (orders that were not sent are not stored in Fortnox, but is sent with ID 0):
                        If (status >= 0) Then

                            ' result is declared outside the loop, so it is reset for each
                            ' invoice. Otherwise, with status 2 (no update), the previous
                            ' invoice's count would skip this insert.
                            result = 0

                            If rs1("int_status") <> 2 Then
                                ' The update matches on int_documentno equal to the list id,
                                ' within the company. The three project columns come from
                                ' getProjectSegments called with positions 0, 1 and 2 on the same
                                ' project id, so one id fills int_project0 to int_project2.
                                Dim s As String = "update imported_invoice " & _
                                            "set time_invoicedate = '" & toSQLstr(invoice.Element("tdate").Value) & "', " & _
                                            "str_due_date = '" & toSQLstr(invoice.Element("edate").Value) & "', " & _
                                            "str_customername = '" & toSQLstr(invoice.Element("contact_name").Value) & "', " & _
                                            "str_invoicetype = '" & toSQLstr(invoice.Element("type").Value) & "', " & _
                                            "dec_sum = '" & toSQLdec(d) & "', " & _
                                            "int_canceled = " & cancel & ", " & _
                                            "time_paid = '" & toSQLstr(invoice.Element("endpay").Value) & "', " & _
                                            "int_project0 = '" & getProjectSegments(projectid, 0) & "', " & _
                                            "int_project1 = '" & getProjectSegments(projectid, 1) & "', " & _
                                            "int_project2 = '" & getProjectSegments(projectid, 2) & "' " & _
                                        "where int_documentno = '" & toSQLint(invoice.Element("id").Value) & "' " & _
                                        "and int_company = '" & toSQLint(rs1("int_company")) & "'"
                                query = New SqlCommand(s, conn2)
                                result = query.ExecuteNonQuery()
                            End If

                            If result = 0 Then
                                ' The insert carries the same values as the update, so a row is
                                ' identical whichever path wrote it. The document number is the
                                ' invoice id converted with toSQLint.
                                Dim s As String = "INSERT INTO imported_invoice (" & _
                                                            "int_documentno" & _
                                                            ", int_company" & _
                                                            ", time_invoicedate" & _
                                                            ", str_due_date" & _
                                                            ", str_customername" & _
                                                            ", str_invoicetype" & _
                                                            ", dec_sum" & _
                                                            ", int_canceled" & _
                                                            ", time_paid" & _
                                                            ",int_project0" & _
                                                            ",int_project1" & _
                                                            ",int_project2" & _
                                                            ") " & _
                                            "values (" & _
                                                            "'" & toSQLint(invoice.Element("id").Value) & "'" & _
                                                            ", '" & toSQLint(rs1("int_company")) & "'" & _
                                                            ", '" & toSQLstr(invoice.Element("tdate").Value) & "'" & _
                                                            ", '" & toSQLstr(invoice.Element("edate").Value) & "'" & _
                                                            ", '" & toSQLstr(invoice.Element("contact_name").Value) & "'" & _
                                                            ", '" & toSQLstr(invoice.Element("type").Value) & "'" & _
                                                            ", '" & toSQLdec(d) & "'" & _
                                                            ", '" & cancel & "'" & _
                                                            ", '" & toSQLstr(invoice.Element("endpay").Value) & "'" & _
                                                            ", '" & getProjectSegments(projectid, 0) & "'" & _
                                                            ", '" & getProjectSegments(projectid, 1) & "'" & _
                                                            ", '" & getProjectSegments(projectid, 2) & "'" & _
                                                            ")"
                                query = New SqlCommand(s, conn2)
                                result = query.ExecuteNonQuery()
                            End If


                            actDone = actDone + 1


                            ' The sync time is stamped per written invoice, so with many invoices
                            ' the final time_sync reflects the last successful write.
                            If result > 0 Then
                                query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn2)
                                query.ExecuteNonQuery()
                            End If
                        End If

                    Next
                ' Price import into imported_price. It lists the price lists first, then fetches
                ' the prices of each list and upserts one row per item and list.
                Case 47
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT PRICES
                    '------------------------------------------------------------------------------------------------------------
                    '-- https://www.fortnox.se/api/#price-price-list


                    Try
                        Dim lastSync As Date
                        ' lastSync is used only for the incremental request parameters further
                        ' down; the list request itself carries no date.
                        lastSync = initSync(rs1("int_status") = 2, "imported_price")

                        Dim parameters = New Dictionary(Of String, String)
                        parameters.Add("modifiedmm", "")

                        Dim xml = FNRequestGet("get_pricelist", parameters)
                        ' If the price-list request fails, the handler exits before any price is
                        ' read.
                        If "error".Equals(xml.Root.Name.ToString()) Then
                            log("Error externalSyncImportFortnoxPrice")
                            log("error: " & xml.ToString())
                            Exit Sub
                        End If

                        ' Each child of the response root describes one price list through
                        ' pricelistid and pricelistdescription elements.
                        Dim pricelists = xml.Root.Elements()
                        For Each pricelist In pricelists

                            ' The local price list is looked up by both id and description.
                            ' ExecuteScalar returns the str_no of the first match, or Nothing when
                            ' no row matches. That value, not the id from the XML, is written to
                            ' str_pricelist. Price lists therefore need to be stored first by the
                            ' price-list import with the same description, or the prices are keyed
                            ' on Nothing.
                            Dim pricelistCommand = New SqlCommand("SELECT str_no FROM imported_pricelist WHERE str_no = @pricelistid AND str_name = @pricelistdescription AND int_company = '" & rs1("int_company") & "'", conn2)
                            pricelistCommand.Parameters.AddWithValue("@pricelistid", pricelist.Element("pricelistid").Value)
                            pricelistCommand.Parameters.AddWithValue("@pricelistdescription", pricelist.Element("pricelistdescription").Value)
                            Dim pricelistName = pricelistCommand.ExecuteScalar

                            'get price list
                            Dim params As Dictionary(Of String, String)
                            ' With status 2, only the list id is sent and all prices are
                            ' requested. Otherwise the date, hour and minute of lastSync are
                            ' added. These are not zero-padded, so a month of 3 is sent as "-3-",
                            ' and the Integer hour and minute are converted implicitly to String
                            ' for the dictionary.
                            If (rs1("int_status") = 2) Then
                                params = New Dictionary(Of String, String) From {{"pricelistid", pricelist.Element("pricelistid").Value}}
                            Else
                                params = New Dictionary(Of String, String)
                                params.Add("pricelistid", pricelist.Element("pricelistid").Value)
                                params.Add("modifieddate", lastSync.Year & "-" & lastSync.Month & "-" & lastSync.Day)
                                params.Add("modifiedhh", lastSync.Hour)
                                params.Add("modifiedmm", lastSync.Minute)
                            End If
                            Dim xml2 = FNRequestGet("get_price", params)
                            ' An error on any single price list leaves the whole handler with Exit
                            ' Sub. Price lists after it are not processed in this run, though
                            ' prices already written stay written.
                            If "error".Equals(xml2.Root.Name.ToString()) Then
                                log("Error externalSyncImportFortnoxPrice result_priceList")
                                log(xml2.ToString())
                                Exit Sub
                            End If

                            ' Every element named item anywhere in the price response is treated
                            ' as one price, carrying itemid and baseprice.
                            Dim result_prices = From it As Object In xml2.Descendants()
                                                Where it.Name.LocalName = "item"
                                                Select it

                            For Each price In result_prices

                                Dim priceint As Integer = 0

                                ' Only when int_status is not 2, the existing price is updated.
                                ' The match uses item id, the stored price-list number and
                                ' company, and toSQLdec formats the base price.
                                If rs1("int_status") <> 2 Then
                                    Dim updatePriceQuery = "update imported_price set dec_price = '" & toSQLdec(price.Element("baseprice").Value) & "' " & _
                                    "where str_no = '" & toSQLstr(price.Element("itemid").Value) & "' " & _
                                    "and str_pricelist = '" & toSQLstr(pricelistName) & "' " & _
                                    "and int_company = '" & toSQLint(rs1("int_company")) & "'"
                                    query = New SqlCommand(updatePriceQuery, conn2)
                                    priceint = query.ExecuteNonQuery()
                                End If

                                ' No matching row, or status 2, leads to an insert with the same
                                ' four values, so each item and price-list pair ends up as a row.
                                If priceint = 0 Then
                                    Dim insertPriceQuery = "INSERT INTO imported_price (" & _
                                                                "str_pricelist" & _
                                                                ", str_no" & _
                                                                ", dec_price" & _
                                                                ", int_company" & _
                                                                ") " & _
                                                    "values (" & _
                                                                "'" & toSQLstr(pricelistName) & "'" & _
                                                                ", '" & toSQLstr(price.Element("itemid").Value) & "'" & _
                                                                ", '" & toSQLdec(price.Element("baseprice").Value) & "'" & _
                                                                ", '" & toSQLint(rs1("int_company")) & "'" & _
                                                                ")"
                                    query = New SqlCommand(insertPriceQuery, conn2)
                                    priceint = query.ExecuteNonQuery()
                                End If

                                ' Each written price stamps time_sync, so the stamp is refreshed
                                ' as many times as prices change.
                                If priceint > 0 Then

                                    Dim insertPriceQueryX = "update external_sync_config set time_sync = getdate() where id = " & rs1("id")
                                    query = New SqlCommand(insertPriceQueryX, conn2)
                                    query.ExecuteNonQuery()

                                End If

                            Next

                        Next

                    Catch ex As Exception
                        log("Error FN externalSyncImportFortnoxPrice: " & ex.Message)
                    End Try

                ' Price-list import into imported_pricelist. It stores each list's id and
                ' description, which the price import above relies on to resolve str_pricelist.
                Case 48
                    '------------------------------------------------------------------------------------------------------------
                    '-- ??? IMPORT PRICE LIST
                    '------------------------------------------------------------------------------------------------------------
                    ' https://www.fortnox.se/api/#price-price-list
                    Try
                        Dim lastSync = initSync(rs1("int_status") = 2, "imported_pricelist")

                        Dim parameters = New Dictionary(Of String, String)
                        parameters.Add("", "")
                        Dim xml = FNRequestGet("get_pricelist", parameters)
                        If "error".Equals(xml.Root.Name.ToString()) Then
                            log("Error externalSyncImportFortnoxPricelist")
                            log(xml.ToString())
                        End If

                        ' Each price-list element is upserted. The update changes only the name
                        ' and keys on the list id within the company, so a renamed list keeps its
                        ' row.
                        For Each pricelist In xml.Root.Elements

                            Dim result As Integer = 0

                            If Not rs1("int_status") = 2 Then   'Only on incremental sync - All other cases, run insert
                                Dim s As String = "update imported_pricelist set str_name = @pricelistdescription " & _
                                        "where str_no = @pricelistid " & _
                                        "and int_company = '" & rs1("int_company") & "'"
                                Dim c = New SqlCommand(s, conn2)
                                c.Parameters.AddWithValue("@pricelistdescription", pricelist.Element("pricelistdescription").Value)
                                c.Parameters.AddWithValue("@pricelistid", pricelist.Element("pricelistid").Value)
                                result = c.ExecuteNonQuery()
                            End If

                            ' The insert runs when no row has the list id, or always with status
                            ' 2. With status 2 a list can therefore be stored again next to an
                            ' existing row with the same id.
                            If result = 0 Then
                                Dim s As String = "INSERT INTO imported_pricelist (" & _
                                                        "str_no" & _
                                                        ", str_name" & _
                                                        ", int_company" & _
                                                        ") " & _
                                            "values (" & _
                                                        "'" & toSQLstr(pricelist.Element("pricelistid").Value) & "'" & _
                                                        ", '" & toSQLstr(pricelist.Element("pricelistdescription").Value) & "'" & _
                                                        ", '" & toSQLint(rs1("int_company")) & "'" & _
                                                        ")"

                                Dim c = New SqlCommand(s, conn2)
                                result = c.ExecuteNonQuery()
                            End If

                            If result > 0 Then
                                Dim query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                                query.ExecuteNonQuery()
                            End If
                        Next
                    Catch ex As Exception
                        log("Error NF externalSyncImportFortnoxPricelist: " & ex.Message)
                    End Try

                ' Supplier-invoice import into imported_supplierinvoice. It lists invoices changed
                ' in a time window, fetches each one, and writes one row per project id found on
                ' its rows.
                Case 49
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT Supplier invoices
                    '------------------------------------------------------------------------------------------------------------
                    '-- https://www.fortnox.se/api#/sinvoice/list
                    Try
                        Dim lastSync = initSync(rs1("int_status") = 2, "imported_supplierinvoice")
                        ' The window start is moved two hours earlier on runs where int_status is
                        ' not 2, so changes near the previous sync time are requested again. The
                        ' update-before-insert step below absorbs the repeats.
                        If Not rs1("int_status") = 2 Then lastSync = lastSync.AddHours(-2)

                        Dim queryParameters As New Dictionary(Of String, String)
                        queryParameters.Add("datetype", "3")
                        ' The window runs from lastSync to the current local time. Dates are built
                        ' as year-month-day without padding, and hours and minutes as separate
                        ' numbers, each implicitly converted to String.
                        queryParameters.Add("datefrom", lastSync.Year & "-" & lastSync.Month & "-" & lastSync.Day)
                        queryParameters.Add("hhfrom", lastSync.Hour)
                        queryParameters.Add("mmfrom", lastSync.Minute)
                        queryParameters.Add("dateto", System.DateTime.Now.Year & "-" & System.DateTime.Now.Month & "-" & System.DateTime.Now.Day)
                        queryParameters.Add("hhto", System.DateTime.Now.Hour)
                        queryParameters.Add("mmto", System.DateTime.Now.Minute)

                        Dim xml As XDocument = FNRequestGet("get_sinvoicelist", queryParameters)
                        If "error".Equals(xml.Root.Name.ToString()) Then
                            log("error externalSyncImportFortnoxSupplierinvoice")
                            log(xml.ToString())
                            Exit Sub
                        End If

                        Dim nodes = xml.Root.Elements.ToArray()

                        Dim actNodes = xml.Root.Elements

                        ' Each list child's text is one supplier-invoice id, used as the id for
                        ' the get_sinvoice request.
                        For Each inv In actNodes

                            Dim q1 = New Dictionary(Of String, String)
                            q1.Add("id", inv.Value)

                            Dim xx As XDocument = FNRequestGet("get_sinvoice", q1)
                            ' A failed detail request skips only this invoice; the loop continues
                            ' with the next id.
                            If "error".Equals(xx.Root.Name.ToString()) Then
                                log("error getting one supplier invoice")
                                log(xx.Root.ToString())
                                Continue For
                            End If

                            ' Only invoices whose cancel value converts to 0 produce rows. A
                            ' cancelled invoice is read but leaves the table and time_sync
                            ' untouched.
                            Dim cancel As Integer = toSQLint(xx.Root.Element("cancel").Value)

                            Dim result As Integer = 0

                            'Only create supplier invoice if not cancelled
                            If cancel = 0 Then
                                'Add all invoice row sums to the same project segment
                                Dim sumProjectFollowUpIDs As New Dictionary(Of String, Decimal)
                                ' The row amounts (deb) are summed per projectfollowupid,
                                ' converting with the same dot-to-comma step as elsewhere. For
                                ' example, rows P1 100.00, P1 50.00 and P2 30 give P1 150 and P2
                                ' 30. Rows with an empty project id are left out. An exception
                                ' stops the summing, but the totals gathered so far are still
                                ' written below.
                                Try
                                    For Each invoicerow In xx.Root.Element("sinvoicerows").Elements
                                        If Not invoicerow.Element("projectfollowupid").IsEmpty And Not invoicerow.Element("projectfollowupid").Value = "" Then
                                            Dim rowProjectFollowUpID As String = invoicerow.Element("projectfollowupid").Value
                                            Dim rowProjectFollowUpSum As Decimal = Replace(invoicerow.Element("deb").Value, ".", ",")
                                            If Not sumProjectFollowUpIDs.ContainsKey(rowProjectFollowUpID) Then
                                                sumProjectFollowUpIDs.Add(rowProjectFollowUpID, rowProjectFollowUpSum)
                                            Else
                                                sumProjectFollowUpIDs(rowProjectFollowUpID) += rowProjectFollowUpSum
                                            End If
                                        End If
                                    Next
                                Catch ex As Exception
                                    log("Error externalSyncImportFortnoxSupplierinvoice total invoice sum per projectfollowupid " + ex.Message)
                                End Try

                                Dim s As String

                                ' This query is deferred and runs again at each .First call. It
                                ' finds elements named contact that have child elements, and the
                                ' first one supplies the supplier name. If none exists, First
                                ' throws inside the update or insert Try and that statement is
                                ' logged and skipped.
                                Dim totalNodes = From c In xx.Descendants()
                                                 Where c.Name.LocalName = "contact" And c.Descendants.Count > 0
                                                 Select c

                                ' One row is written per distinct project id. The key is document
                                ' number, company and the three project segments from
                                ' getProjectSegments, and the invoice date, type, number and
                                ' supplier name are repeated on each row.
                                For Each row In sumProjectFollowUpIDs
                                    Dim proj0 = getProjectSegments(row.Key, 0)
                                    Dim proj1 = getProjectSegments(row.Key, 1)
                                    Dim proj2 = getProjectSegments(row.Key, 2)
                                    Dim value = row.Value

                                    If rs1("int_status") <> 2 Then
                                        Try
                                            ' The update also matches on the three project
                                            ' segments, so each project total updates only its own
                                            ' row of the invoice.
                                            s = "update imported_supplierinvoice " & _
                                                "set time_supplierinvoicedate = '" & toSQLstr(xx.Root.Element("tdate").Value) & "', " & _
                                                "str_suppliername = '" & toSQLstr(totalNodes.First.Element("name").Value) & "', " & _
                                                "str_supplierinvoicetype = '" & toSQLstr(xx.Root.Element("type").Value) & "', " & _
                                                "dec_sum = '" & toSQLdec(value) & "', " & _
                                                "str_supplierinvoiceno = '" & toSQLstr(xx.Root.Element("invoiceno").Value) & "' " & _
                                                "where int_documentno = '" & toSQLint(xx.Root.Element("id").Value) & "' " & _
                                                    "and int_company = '" & toSQLint(rs1("int_company")) & "'" & _
                                                    "and int_project0 = '" & proj0 & "' " & _
                                                    "and int_project1 = '" & proj1 & "' " & _
                                                    "and int_project2 = '" & proj2 & "' "
                                            query = New SqlCommand(s, conn2)
                                            result = query.ExecuteNonQuery()
                                        Catch ex As Exception
                                            log("Error externalSyncImportFortnoxSupplierinvoice update " & ex.Message)
                                        End Try
                                    End If

                                    If result = 0 Then
                                        Try
                                            Dim customerName = xx.Root.Element("contact")
                                            ' The insert uses the same columns as the update plus
                                            ' the key columns. A failure is logged under the same
                                            ' message text as the update.
                                            s = "INSERT INTO imported_supplierinvoice (" & _
                                                                                    "int_documentno" & _
                                                                                    ", time_supplierinvoicedate" & _
                                                                                    ", str_suppliername" & _
                                                                                    ", str_supplierinvoicetype" & _
                                                                                    ", dec_sum" & _
                                                                                    ", str_supplierinvoiceno" & _
                                                                                    ", int_company" & _
                                                                                    ", int_project0" & _
                                                                                    ", int_project1" & _
                                                                                    ", int_project2" & _
                                                                                    " ) " & _
                                                                        "values (" & _
                                                                                    "'" & toSQLint(xx.Root.Element("id").Value) & "'" & _
                                                                                    ", '" & toSQLstr(xx.Root.Element("tdate").Value) & "'" & _
                                                                                    ", '" & toSQLstr(totalNodes.First.Element("name").Value) & "'" & _
                                                                                    ", '" & toSQLstr(xx.Root.Element("type").Value) & "'" & _
                                                                                    ", '" & toSQLdec(value) & "'" & _
                                                                                    ", '" & toSQLstr(xx.Root.Element("invoiceno").Value) & "'" & _
                                                                                    ", '" & toSQLint(rs1("int_company")) & "'" & _
                                                                                    ", '" & proj0 & "'" & _
                                                                                    ", '" & proj1 & "'" & _
                                                                                    ", '" & proj2 & "'" & _
                                                                                    ")"
                                            query = New SqlCommand(s, conn2)
                                            result = query.ExecuteNonQuery()
                                        Catch ex As Exception
                                            log("Error externalSyncImportFortnoxSupplierinvoice update " & ex.Message)
                                        End Try
                                    End If

                                    ' time_sync is stamped for every project row that was written.
                                    If result > 0 Then
                                        query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                                        query.ExecuteNonQuery()
                                    End If
                                    ' result is reset before the next project of the same invoice.
                                    ' With status 2 no update sets it, so a previous positive
                                    ' count would otherwise skip the next insert.
                                    result = 0
                                Next
                            End If
                        Next
                    Catch ex As Exception
                        log("Error: FN externalSyncImportFortnoxSupplierinvoice: " & ex.Message)
                    End Try

                ' Voucher import into imported_voucher. It walks financial years, then voucher
                ' series, then pages of vouchers, and writes per-project sums of each voucher's
                ' posts.
                Case 50
                    '------------------------------------------------------------------------------------------------------------
                    '-- Fortnox import VOUCHERS
                    '------------------------------------------------------------------------------------------------------------
                    Try
                        ' str_parameter4 holds a comma-separated list of account numbers to
                        ' ignore. Split does not trim, so an entry written as " 3010" after a
                        ' comma would not equal the account text "3010".
                        Dim excludedaccount As String() = Split(rs1("str_parameter4"), ",")

                        Dim parameters As New Dictionary(Of String, String)
                        Dim xml As XDocument = FNRequestGet("get_financialyears", parameters)
                        If "error".Equals(xml.Root.Name.ToString()) Then
                            log("error externalSyncImportFortnoxVoucher get_financialyears")
                            log(xml.ToString())
                        End If

                        ' This collects every id element of the financial-year response in reverse
                        ' document order.
                        Dim years = (From y In xml.Descendants().Reverse() Where y.Name.LocalName = "id" Select y).ToList()

                        ' When int_status is not 2, only the first two entries of the reversed
                        ' list are kept, which are the last two ids in document order. With five
                        ' ids, positions 4, 3 and 2 are removed. The loop counts down so each
                        ' RemoveAt leaves the lower positions in place.
                        If rs1("int_status") <> 2 Then
                            For number As Integer = years.Count - 1 To 2 Step -1
                                years.RemoveAt(number)
                            Next
                        End If

                        initSync(rs1("int_status") = 2, "imported_voucher")

                        For Each it In years
                            Dim year As String = it.Value
                            Dim prs As New Dictionary(Of String, String)
                            prs.Add("year", year)
                            ' The voucher series are fetched per year.
                            Dim xml2 As XDocument = FNRequestGet("get_series", prs)
                            If "error".Equals(xml2.Root.Name.ToString()) Then
                                log("error externalSyncImportFortnoxVoucher get_series")
                                log(xml2.ToString())
                            End If


                            For Each serie In xml2.Root.Elements.ToArray()
                                ' The short attribute identifies the series in the list and detail
                                ' requests below.
                                Dim serieId As XAttribute = serie.Attribute("short")
                                Dim [resume] As Boolean = False
                                Dim runNumber As Integer = 1

                                ' Vouchers are paged by id in blocks of 1000. For runNumber n,
                                ' fromid is n+(n-1)*999 and toid is n+n*999, giving 1 to 1000,
                                ' then 1001 to 2000, then 2001 to 3000. Paging stops after the
                                ' first page with fewer than 1000 vouchers, so a series with
                                ' exactly 1000 vouchers costs one more, empty request.
                                While ([resume] = False)
                                    Dim prv As New Dictionary(Of String, String)
                                    prv.Add("series", serieId.Value)
                                    prv.Add("year", year)
                                    prv.Add("fromid", CStr(runNumber + (runNumber - 1) * 999))
                                    prv.Add("toid", CStr(runNumber + runNumber * 999))
                                    Dim xml3 As XDocument = FNRequestGet("get_voucherlist", prv)
                                    If "error".Equals(xml3.Root.Name.ToString()) Then
                                        log("error externalSyncImportFortnoxVoucher get_voucherlist")
                                        log(xml3.ToString())
                                    End If

                                    ' childNodes is deferred. Count() and the For Each below each
                                    ' enumerate the response again; the document is not
                                    ' re-fetched.
                                    Dim childNodes = From vc In xml3.Descendants() Where vc.Name.LocalName = "voucher" Select vc
                                    Dim actCount = childNodes.Count()

                                    For Each voucher In childNodes
                                        Dim voucherDate = voucher.Attribute("tdate").Value
                                        Dim type As String = ""
                                        Dim tref As String = voucher.Attribute("ref").Value
                                        If tref = "I" Then
                                            type = "F"
                                        ElseIf tref = "S" Then
                                            type = "L"
                                        End If

                                        Dim pR As New Dictionary(Of String, String)
                                        pR.Add("year", year)
                                        ' CStr on an XAttribute yields the attribute's value, so
                                        ' this sends the same series text as serieId.Value above.
                                        pR.Add("series", CStr(serieId))
                                        pR.Add("id", voucher.Attribute("id").Value)
                                        Dim xml4 As XDocument = FNRequestGet("get_voucher", pR)
                                        If "error".Equals(xml4.Root.Name.ToString()) Then
                                            log("error externalSyncImportFortnoxVoucher get_voucher")
                                            log(xml4.ToString())
                                            Continue For
                                        End If

                                        Dim syear = xml4.Root.Element("year").Value
                                        ' The id is converted implicitly to Integer. A non-numeric
                                        ' id throws to this case's Catch, which ends the whole
                                        ' voucher import.
                                        Dim verification As Integer = xml4.Root.Element("id").Value
                                        Dim refno = xml4.Root.Element("refno").Value
                                        Dim info = xml4.Root.Element("descr").Value

                                        ' sortedProjects groups this voucher's posts by project
                                        ' id. Each entry holds the project id, a running sum kept
                                        ' as text, and the description and row number of the first
                                        ' post seen for that project.
                                        Dim sortedProjects As New Dictionary(Of String, Dictionary(Of String, String))

                                        For Each n In xml4.Root.Element("posts").Elements
                                            ' Posts on accounts listed in str_parameter4 are
                                            ' skipped before any other test.
                                            If Not excludedaccount.Contains(n.Element("account").Value) Then

                                                ' Only posts whose removed value is "0" and whose
                                                ' project id is neither empty nor "0" count. CStr on
                                                ' the removed element gives its text.
                                                If CStr(n.Element("removed")) = "0" And Not n.Element("projectfollowupid").IsEmpty And Not n.Element("projectfollowupid").Value = "" And Not n.Element("projectfollowupid").Value = "0" Then
                                                    Dim projectID As String = n.Element("projectfollowupid").Value
                                                    Dim sum As String = ""
                                                    Dim debit = Replace(n.Element("deb").Value, ".", ",")
                                                    Dim credit = Replace(n.Element("cre").Value, ".", ",")

                                                    ' The amount is the debit when the credit text is
                                                    ' exactly "0", otherwise the negated credit. For
                                                    ' example, deb "0" and cre "75.50" give "-75,50".
                                                    ' Because the test compares text, a credit written
                                                    ' as "0.00" counts as a credit.
                                                    If credit = "0" Then
                                                        sum = debit
                                                    Else
                                                        sum = "-" & credit
                                                    End If
                                                    Dim info2 As String = n.Element("descr").Value
                                                    Dim transInfo = Nothing
                                                    ' A non-empty transinfo is appended to the post
                                                    ' description after a space.
                                                    If Not n.Element("transinfo").IsEmpty And Not n.Element("transinfo").Value = "" Then
                                                        transInfo = n.Element("transinfo").Value
                                                        info2 = info2 & " " & transInfo
                                                    End If

                                                    Dim rowno As String = n.Element("rowno").Value

                                                    ' Posts of the same project add up. For example, a
                                                    ' post with debit 200 and a later post with credit
                                                    ' 50 on one project give "200", then 200 + -50,
                                                    ' stored as "150". CDbl parses using the current
                                                    ' culture, which is why the dot was replaced by a
                                                    ' comma.
                                                    If Not sortedProjects.ContainsKey(projectID) Then
                                                        sortedProjects.Add(projectID, New Dictionary(Of String, String) From {{"projectfollowupid", projectID}, {"sum", sum}, {"info", info2}, {"rowno", rowno}})
                                                    Else
                                                        Dim s1 = CDbl(sortedProjects(projectID)("sum"))
                                                        Dim s2 = CDbl(sum)
                                                        sortedProjects(projectID)("sum") = (s1 + s2).ToString
                                                    End If
                                                End If
                                            End If
                                        Next

                                        For Each row In sortedProjects
                                            Dim projectid = row.Key
                                            Dim p0 = getProjectSegments(projectid, 0)
                                            Dim p1 = getProjectSegments(projectid, 1)
                                            Dim p2 = getProjectSegments(projectid, 2)
                                            Dim voucherinfo = row.Value("info")
                                            ' The text sum and rowno are converted implicitly to
                                            ' Double and Integer here.
                                            Dim sum As Double = row.Value("sum")
                                            Dim rowno As Integer = row.Value("rowno")

                                            ' A refno that converts to 0 is stored as SQL NULL.
                                            ' inlineIf then writes "is null" in the WHERE clause,
                                            ' because "= null" never matches a row in SQL. The
                                            ' empty voucher type is handled the same way with typ.
                                            Dim verificationNo As String = toSQLint(refno)
                                            If toSQLint(refno) = 0 Then
                                                verificationNo = "null"
                                            End If

                                            Dim typ As String = "'" & toSQLstr(type) & "'"
                                            If toSQLstr(type) = "" Then
                                                typ = "null"
                                            End If

                                            Dim result As Integer = 0

                                            ' The update keys on document number, project
                                            ' segments, year, verification number, type and
                                            ' company. The year is passed as the @yearid
                                            ' parameter. An SQL error is logged and leaves result
                                            ' at 0, so the insert is attempted next.
                                            If Not rs1("int_status") = 2 Then   'Only on incremental sync - All other cases, run insert
                                                Dim s As String = "update imported_voucher " & _
                                                                "set time_date = '" & toSQLstr(voucherDate) & "', " & _
                                                                "str_info = '" & toSQLstr(voucherinfo) & "', " & _
                                                                "dec_sum = '" & toSQLdec(sum) & "' " & _
                                                            "where int_documentno " & inlineIf(verificationNo = "null", "is", "=") & " " & verificationNo & " " & _
                                                            "and int_project0 = '" & toSQLint(p0) & "' " & _
                                                            "and int_project1 = '" & toSQLint(p1) & "' " & _
                                                            "and int_project2 = '" & toSQLint(p2) & "' " & _
                                                            "and str_yearid = @yearid " & _
                                                            "and int_verification = '" & verification & "' " & _
                                                            "and str_type " & inlineIf(typ = "null", "is", "=") & " " & typ & " " & _
                                                            "and int_company = '" & toSQLint(rs1("int_company")) & "'"
                                                query = New SqlCommand(s, conn2)
                                                query.Parameters.AddWithValue("@yearid", syear)
                                                Try
                                                    result = query.ExecuteNonQuery()
                                                Catch ex As Exception
                                                    log("sql error: " + ex.Message)
                                                End Try
                                            End If


                                            If result = 0 Then
                                                ' verificationNo and typ are placed without quotes,
                                                ' because they are either a number or the literal
                                                ' null. The other values are quoted as in the
                                                ' update.
                                                Dim s As String = "INSERT INTO imported_voucher (" & _
                                                                "int_documentno" & _
                                                                ", str_type" & _
                                                                ", int_company" & _
                                                                ", time_date" & _
                                                                ", str_info" & _
                                                                ", dec_sum" & _
                                                                ", int_project0" & _
                                                                ", int_project1" & _
                                                                ", int_project2" & _
                                                                ", str_yearid" & _
                                                                ", int_verification" & _
                                                                ") " & _
                                                            "values (" & _
                                                                verificationNo & _
                                                                ", " & typ & _
                                                                ", '" & toSQLint(rs1("int_company")) & "'" & _
                                                                ", '" & toSQLstr(voucherDate) & "'" & _
                                                                ", '" & toSQLstr(voucherinfo) & "'" & _
                                                                ", '" & toSQLdec(sum) & "'" & _
                                                                ", '" & p0 & "'" & _
                                                                ", '" & p1 & "'" & _
                                                                ", '" & p2 & "'" & _
                                                                ", @yearid" & _
                                                                ", '" & verification & "'" & _
                                                                ")"
                                                query = New SqlCommand(s, conn2)
                                                query.Parameters.AddWithValue("@yearid", syear)
                                                Try
                                                    result = query.ExecuteNonQuery()
                                                Catch ex As Exception
                                                    log("sql error: " + ex.Message)
                                                End Try
                                            End If

                                            ' Each written project row of a voucher stamps
                                            ' time_sync.
                                            If result > 0 Then
                                                query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                                                query.ExecuteNonQuery()
                                            End If


                                        Next
                                    Next
                                    ' A page with fewer than 1000 vouchers is taken as the last
                                    ' page of this series.
                                    If (actCount < 1000) Then
                                        [resume] = True
                                    End If
                                    runNumber += 1
                                End While


                            Next
                        Next
                    Catch ex As Exception
                        log("Error Fortnox import Vouchers: " + ex.Message)
                    End Try
                ' Works through the external_sync queue for this company. For each pending entry
                ' it marks an attempt, runs processEntryFortnox, and records the entry id as the
                ' config row's sync key.
                Case 51
                    '---------------------------------------------------------------------------------------------------------------------------------------------
                    Dim queryCreate As String = "select *, external_sync.id as id, isnull(int_attempts, 0) as int_attempts " & _
                                        "from external_sync with (nolock) left join external_sync_result with (nolock) on int_external_sync = external_sync.id and int_external_sync_config = " & rs1("id") & " " & _
                                        "where time_completed is null " & _
                                        "and int_company = " & rs1("int_company") & " " & _
                                        "and (" & _
                                          "(isnull(int_attempts, 0) = 0) or " & _
                                          "(isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or " & _
                                          "(isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or " & _
                                          "(isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000)" & _
                                        ") " & _
                                        "and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0) " & _
                                        "order by int_company, external_sync.id"
                    ' Only rows with no completion time are picked, and retries are spaced out. An
                    ' entry with 0 attempts runs at once, with 1 after more than 600 s, with 2
                    ' after more than 7200 s, and with 3 after more than 72000 s. Entries with 4
                    ' or more attempts are never picked again, and a set int_noretry keeps an
                    ' entry out after its first attempt. "with (nolock)" reads without taking
                    ' shared locks.
                    queryCreate = "select * " & _
                                        "from external_sync with (nolock) " & _
                                        "where time_completed is null " & _
                                        "and int_company = " & rs1("int_company") & " " & _
                                        "and ( " & _
                                            "(isnull(int_attempts, 0) = 0) or " & _
                                            "(isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or " & _
                                            "(isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or " & _
                                            "(isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000) " & _
                                        ") " & _
                                        "and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0) " & _
                                        "order by int_company, id"
                    query = New SqlCommand(queryCreate, conn2)

                    ' The reader stays open on conn2 for the whole loop. The writes inside use
                    ' conn3, because a SqlConnection with an open reader cannot run another
                    ' command unless multiple active result sets are enabled.
                    rs2 = query.ExecuteReader
                    While rs2.Read
                        ' id and int_attempts are taken from the current queue row and set before
                        ' processEntryFortnox, which is called without arguments.
                        id = rs2("id")
                        int_attempts = rs2("int_attempts")
                        Try
                            If sync_debug Then
                                log("Starting watchdog timer")
                            End If
                            syncStatus = False
                            Dim sw = Stopwatch.StartNew

                            ' The attempt counter and time_executed are updated before processing.
                            ' An entry whose processing throws still counts an attempt and then
                            ' waits for the next retry interval.
                            Dim updatestr = "update external_sync set time_executed = getdate(), int_attempts = isnull(int_attempts, 0) + 1 where id = " & id
                            query = New SqlCommand(updatestr, conn3)
                            query.ExecuteNonQuery()

                            processEntryFortnox()

                            ' The config row's time and str_synckey are updated only when
                            ' processEntryFortnox returns without throwing. str_synckey then holds
                            ' the id of the last entry handled.
                            query = New SqlCommand("update external_sync_config set time_sync = getdate(), str_synckey = " & id & " where id = " & rs1("id"), conn3)
                            query.ExecuteNonQuery()

                        Catch ex As Exception
                            ' A failure is logged with its full exception text, and the loop moves
                            ' on to the next queue row.
                            log(ex.ToString)
                        End Try
                    End While
                    rs2.Close()
                ' Article import straight into the article table. Each item is filtered by a
                ' pattern on its note, then its unit is resolved or created, and the article is
                ' updated or created with a link row.
                Case 52
                    '------------------------------------------------------------------------------------------------------------
                    '-- MELRORO IMPORT ARTICLES
                    '------------------------------------------------------------------------------------------------------------
                    Dim stat As Object = rs1("int_status")
                    Dim lastSync As Date
                    lastSync = initSync(stat = 2, "imported_article")

                    Dim xml As XDocument

                    Dim parameters = New Dictionary(Of String, String)
                    parameters.Add("id", "list")
                    ' The list request is filtered by the date of lastSync, formatted with
                    ' two-digit month and day.
                    parameters.Add("last_modified_date", String.Format("{0:yyyy}-{1:MM}-{2:dd}", lastSync, lastSync, lastSync))
                    xml = FNRequestGet("get_item", parameters)

                    If "error".Equals(xml.Root.Name.ToString) Then
                        log("Error externalSyncImportFortnoxMelroroArticle get_item")
                        log(xml.ToString())
                        Exit Sub
                    End If

                    Dim itemnodes = From item In xml.Root.Elements() Select item
                    For Each inode In itemnodes

                        Dim itemId As String = inode.Value

                        parameters = New Dictionary(Of String, String)
                        parameters.Add("id", itemId)
                        ' The detail request sends only the id, without the date filter used on
                        ' the list.
                        xml = FNRequestGet("get_item", parameters)

                        Dim description As String = xml.Root.Element("note").Value
                        Dim regExDescriptionCheck As Object = rs1("str_parameter4")
                        ' The item is processed when str_parameter4 is empty or when the note
                        ' matches it as a regular expression. For example, the pattern "^X" with
                        ' the note "X-100" passes. IsMatch is evaluated even for an empty pattern,
                        ' because And does not short-circuit.
                        If Not (Not Regex.IsMatch(description, regExDescriptionCheck) And regExDescriptionCheck <> "") Then
                            Dim fortnoxid As String = xml.Root.Element("id").Value
                            ' An item whose id equals the config row's str_synckey is skipped,
                            ' unless int_status is 2. rs1 is not re-read inside the loop, so the
                            ' comparison uses the key as it was when the run started.
                            If isnull(rs1("str_synckey"), "") <> fortnoxid Or stat = 2 Then

                                Dim name As String = xml.Root.Element("descr").Value
                                Dim intunit As Integer = 0
                                Dim unitname As String = xml.Root.Element("unit").Value
                                ' The unit number is looked up by unit name among the values of
                                ' the article_unit property. rs2 must be closed before the next
                                ' command on conn2 runs, because a connection with an open reader
                                ' cannot execute another command.
                                Dim unitQuery As New SqlCommand("select int_no from object_value where int_property = (select id from object_property where str_name = 'article_unit') and str_name = @unitname", conn2)
                                unitQuery.Parameters.AddWithValue("@unitname", unitname)
                                rs2 = unitQuery.ExecuteReader

                                If rs2.Read Then
                                    intunit = CInt(rs2("int_no"))
                                    rs2.Close()
                                Else
                                    rs2.Close()
                                    ' An unknown unit is created with the next free number within
                                    ' article_unit. If the highest existing int_no is 7, the new
                                    ' one is 8, and with no units isnull makes it 1. The number is
                                    ' then read back by name into intunit.
                                    Dim c As New SqlCommand("insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon) " & _
                                                    "values ((select id from object_property where str_name = 'article_unit'), (select isnull(max(int_no), 0) + 1 from object_value where int_property = (select id from object_property where str_name = 'article_unit')), @unitname, '', 0, '0,1', '', getdate(), '')", conn2)
                                    c.Parameters.AddWithValue("@unitname", unitname)
                                    c.ExecuteNonQuery()
                                    Dim unitcmd As New SqlCommand("select int_no from object_value where int_property = (select id from object_property where str_name = 'article_unit') and str_name = @unitname", conn2)
                                    unitcmd.Parameters.AddWithValue("@unitname", unitname)
                                    rs2 = unitcmd.ExecuteReader()

                                    If rs2.Read Then
                                        intunit = CInt(rs2("int_no"))
                                    End If
                                    rs2.Close()
                                End If

                                ' The article is matched on str_no alone, with no company
                                ' condition, and its name and unit are overwritten. Zero affected
                                ' rows means the article does not exist yet.
                                Dim query As New SqlCommand("update article set str_name = '" & toSQLstr(name) & "', " &
                                                            "int_unit = " & toSQLint(intunit) & " " & _
                                                            "where str_no = '" & toSQLstr(xml.Root.Element("id").Value) & "'", conn2)
                                Dim result As Integer = query.ExecuteNonQuery()

                                If result = 0 Then
                                    Dim articlegroup As String = "group"
                                    Dim articlecategory As Integer = 0
                                    Dim findgroup As String = articlegroup

                                    ' The category is found among article_category values whose
                                    ' str_parameter contains "fortnox=". The LIKE condition
                                    ' guarantees that the Split on "fortnox=" has a second part.
                                    rs2 = New SqlCommand("select int_no, str_parameter from object_value where int_property = (select id from object_property where str_name = 'article_category') and str_parameter like '%fortnox=%'", conn2).ExecuteReader

                                    While rs2.Read
                                        Dim isgroup As Boolean = False
                                        ' The text after "fortnox=" up to the next "&" is split on
                                        ' commas. For example, "a=1&fortnox=group,tools&b=2" gives
                                        ' "group" and "tools", which contains findgroup, so that
                                        ' value's int_no becomes the category. The first matching
                                        ' row wins through Exit While.
                                        Dim splplt() As String = Split(Split(Split(CStr(rs2("str_parameter")), "fortnox=")(1), "&")(0), ",")
                                        isgroup = splplt.Contains(findgroup)
                                        If isgroup Then
                                            articlecategory = CInt(rs2("int_no"))
                                            Exit While
                                        End If
                                    End While

                                    rs2.Close()

                                    ' When no category lists the group, the
                                    ' default_article_category meta setting is used. CInt throws
                                    ' when that setting is not numeric.
                                    If (articlecategory = 0) Then

                                        rs2 = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_category'", conn2).ExecuteReader

                                        If rs2.Read Then
                                            articlecategory = CInt(rs2("str_value"))
                                        End If

                                        rs2.Close()
                                    End If

                                    Dim articletype As Integer = 0

                                    ' The article type always comes from the default_article_type
                                    ' meta setting. It stays 0 when the setting is absent.
                                    rs2 = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_type'", conn2).ExecuteReader

                                    If rs2.Read Then
                                        articletype = CInt(rs2("str_value"))
                                    End If

                                    rs2.Close()

                                    ' The insert creates the article with zero prices and the
                                    ' resolved unit, category and type. "select scope_identity()"
                                    ' in the same batch returns the new identity, and
                                    ' ExecuteReader reads that value back.
                                    Dim c As New SqlCommand("insert into article (str_no, str_name, int_unit, dec_pricebuy, dec_price, int_no, int_category, int_producttype, time_created, int_deleted, int_type, int_flags) " & _
                                                    "values ('" & toSQLstr(xml.Root.Element("id").Value) & "', " & _
                                                            "'" & toSQLstr(name) & "', " & _
                                                            "" & toSQLint(intunit) & ", " & _
                                                            "" & "0" & ", " & _
                                                            "" & "0" & ", " & _
                                                            "" & "0" & ", " & _
                                                            "" & toSQLint(articlecategory) & ", " & _
                                                            "" & 2 & ", " & _
                                                            "" & "getdate()" & ", " & _
                                                            "" & "0" & ", " & _
                                                            "" & toSQLint(articletype) & ", " & _
                                                            "" & "0" & "); select scope_identity()", conn2)

                                    Dim articleid As Integer = 0

                                    rs2 = c.ExecuteReader()

                                    If rs2.Read Then
                                        ' scope_identity returns a decimal, which CInt turns into
                                        ' the article id for the link row.
                                        articleid = CInt(rs2(0))
                                    End If

                                    rs2.Close()

                                    ' The link row ties this company and the imported item id to
                                    ' the new article id.
                                    Dim articlecheckcmd As New SqlCommand("insert into article_imported_link (int_company, str_imported_articleno, int_article) values (" & rs1("int_company") & ", '" & toSQLstr(xml.Root.Element("id").Value) & "', " & toSQLint(articleid) & ")", conn2)
                                    articlecheckcmd.ExecuteNonQuery()
                                End If
                            End If

                            ' time_sync is stamped for every item that passed the note filter,
                            ' including items skipped because their id equals str_synckey.
                            Dim updatestringrekyl As String = "update external_sync_config set time_sync = getdate() where id = " & rs1("id")
                            Dim queryupdaterekyl = New SqlCommand(updatestringrekyl, conn2)
                            queryupdaterekyl.ExecuteNonQuery()

                        End If
                    Next
                ' Contact-person import into imported_contact. It reads the customer register,
                ' then fetches each customer's contact persons by customer number.
                Case 53
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT CONTACTS
                    '------------------------------------------------------------------------------------------------------------
                    Dim lastSync = initSync(rs1("int_status") = 2, "imported_contact")
                    If Not rs1("int_status") = 2 Then
                        ' As in the other incremental branches, the window start is moved two
                        ' hours back before being turned into a timestamp.
                        lastSync = lastSync.AddHours(-2)
                    End If

                    Dim unixTimestamp As Long = convertToTimeStamp(lastSync)

                    Dim parameters = New Dictionary(Of String, String)
                    ' The register request sends 0 for modified. The per-customer requests below
                    ' send the computed timestamp.
                    parameters.Add("modified", 0)

                    Dim xml As XDocument
                    xml = FNRequestGet("get_customerregister", parameters)
                    If "error".Equals(xml.Root.Name.ToString()) Then
                        log("error externalSyncImportFortnoxContacts get_customerregister")
                        log(xml.ToString())
                    End If

                    ' Every custno element in the register, matched by local name, gives one
                    ' customer to fetch.
                    Dim customerNodes = From cn In xml.Descendants()
                                        Where cn.Name.LocalName = "custno"
                                        Select cn

                    For Each node In customerNodes

                        Dim xmlParam As New Dictionary(Of String, String)
                        xmlParam.Add("modified", unixTimestamp)
                        xmlParam.Add("id", node.Value.ToString())

                        ' A failed customer request is logged and skipped, and the loop continues.
                        Dim xml2 As XDocument = FNRequestGet("get_contactbycustno", xmlParam)
                        If "error".Equals(xml2.Root.Name.ToString()) Then
                            log("error externalSyncImportFortnoxContacts get_contactbycustno")
                            log(xml2.ToString())
                            Continue For
                        End If

                        ' Each contactperson element under the customer becomes one row, keyed on
                        ' its own id.
                        Dim contactNodes = From c In xml2.Descendants()
                                           Where c.Name.LocalName = "contactperson"
                                           Select c

                        For Each cp In contactNodes
                            Dim result As Integer = 0

                            If Not rs1("int_status") = 2 Then   'Only on incremental sync - All other cases, run insert
                                ' The update matches on the contact id within the company. The
                                ' stored name joins first and last name with a space, so fname "A"
                                ' and lname "B" give "A B".
                                Dim s As String = "update imported_contact " & _
                                                "set str_customer_number = '" & toSQLstr(cp.Element("cid").Value) & "', " & _
                                                "str_name = '" & toSQLstr(cp.Element("fname").Value) & " " & toSQLstr(cp.Element("lname").Value) & "', " & _
                                                "str_telephone = '" & toSQLstr(cp.Element("phone").Value) & "', " & _
                                                "str_mobilephone = '" & toSQLstr(cp.Element("cellular").Value) & "', " & _
                                                "str_email = '" & toSQLstr(cp.Element("email").Value) & "' " & _
                                            "where int_contactid = '" & toSQLint(cp.Element("id").Value) & "' " & _
                                            "and int_company = '" & toSQLint(rs1("int_company")) & "'"
                                query = New SqlCommand(s, conn2)
                                result = query.ExecuteNonQuery()
                            End If

                            If result = 0 Then
                                ' The insert fills str_telephone2 and str_notes with empty
                                ' strings, because the response supplies no values for them.
                                Dim s As String = "INSERT INTO imported_contact (" & _
                                                        "int_company" & _
                                                        ", int_contactid" & _
                                                        ", str_customer_number" & _
                                                        ", str_name" & _
                                                        ", str_telephone" & _
                                                        ", str_telephone2" & _
                                                        ", str_mobilephone" & _
                                                        ", str_email" & _
                                                        ", str_notes" & _
                                                        ") " & _
                                            "values (" & _
                                                        "'" & toSQLint(rs1("int_company")) & "'" & _
                                                        ", '" & toSQLint(cp.Element("id").Value) & "'" & _
                                                        ", '" & toSQLstr(cp.Element("cid").Value) & "'" & _
                                                        ", '" & toSQLstr(cp.Element("fname").Value) & " " & toSQLstr(cp.Element("lname").Value) & "'" & _
                                                        ", '" & toSQLstr(cp.Element("phone").Value) & "'" & _
                                                        ", '" & "" & "'" & _
                                                        ", '" & toSQLstr(cp.Element("cellular").Value) & "'" & _
                                                        ", '" & toSQLstr(cp.Element("email").Value) & "'" & _
                                                        ", '" & "" & "'" & _
                                                        ")"
                                query = New SqlCommand(s, conn2)
                                result = query.ExecuteNonQuery()
                            End If

                            ' Each contact written stamps time_sync.
                            If result > 0 Then
                                query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                                query.ExecuteNonQuery()
                            End If

                        Next
                    Next
                ' Supplier import into imported_supplier. It reads the supplier register changed
                ' since the adjusted lastSync and upserts each supplier by supplier number.
                Case 54
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT SUPPLIERS
                    '------------------------------------------------------------------------------------------------------------
                    Dim stat As Object = rs1("int_status")
                    Dim lastSync As Date
                    ' The timestamp is held as Integer here, while other branches use Long.
                    ' convertToTimeStamp's result is converted to fit.
                    Dim unixTimestamp As Integer = 0

                    lastSync = initSync(stat = 2, "imported_supplier")

                    If Not stat = 2 Then
                        lastSync = lastSync.AddHours(-2)
                    End If

                    unixTimestamp = convertToTimeStamp(lastSync)

                    Dim parameters = New Dictionary(Of String, String)
                    parameters.Add("modified", unixTimestamp)

                    Dim xml As XDocument = FNRequestGet("get_supplierregister", parameters)
                    If "error".Equals(xml.Root.Name.ToString()) Then
                        log("errorexternalSyncImportFortnoxSuppliers get_supplierregister")
                        log(xml.ToString())
                        ' A failed register request stops the handler before any supplier is
                        ' written.
                        Exit Sub
                    End If

                    Dim actNodes = xml.Root.Elements

                    For Each supplier In actNodes
                        Dim result As Integer = 0

                        If (Not stat = 2) Then
                            ' The update matches on the supplier number cut to 16 characters,
                            ' within the company. Each text value is cut with Left to its column
                            ' width, for example pg 13, zip 12, city 24 and preacct 6.
                            ' supplierpaycond fills two columns, cut to 8 characters for the code
                            ' and 50 for the terms.
                            query = New SqlCommand("update imported_supplier " & _
                                            "set str_organisation_number = '" & toSQLstr(Left(supplier.Element("orgno").Value, 14)) & "', " & _
                                            "str_bgiro = '" & toSQLstr(Left(supplier.Element("bg").Value, 34)) & "', " & _
                                            "str_pgiro = '" & toSQLstr(Left(supplier.Element("pg").Value, 13)) & "', " & _
                                            "str_telephone = '" & toSQLstr(Left(supplier.Element("phone").Value, 255)) & "', " & _
                                            "str_telephone2 = '" & "" & "', " & _
                                            "str_name = '" & toSQLstr(Left(supplier.Element("name").Value, 50)) & "', " & _
                                            "str_our_customer_number = '" & "" & "', " & _
                                            "str_mailing_address = '" & toSQLstr(Left(supplier.Element("address").Value, 35)) & "', " & _
                                            "str_mailing_address2 = '" & toSQLstr(Left(supplier.Element("address2").Value, 35)) & "', " & _
                                            "str_zipcode = '" & toSQLstr(Left(supplier.Element("zip").Value, 12)) & "', " & _
                                            "str_city = '" & toSQLstr(Left(supplier.Element("city").Value, 24)) & "', " & _
                                            "str_code_of_terms_of_payment = '" & toSQLstr(Left(supplier.Element("supplierpaycond").Value, 8)) & "', " & _
                                            "int_ocr_supplier = '" & "" & "', " & _
                                            "str_document = '" & "" & "', " & _
                                            "str_www = '" & "" & "', " & _
                                            "str_email = '" & toSQLstr(Left(supplier.Element("email").Value, 70)) & "', " & _
                                            "str_preacct = '" & toSQLstr(Left(supplier.Element("preacct").Value, 6)) & "', " & _
                                            "str_termsofpayment = '" & toSQLstr(Left(supplier.Element("supplierpaycond").Value, 50)) & "' " & _
                                        "where str_number = '" & toSQLstr(Left(supplier.Element("supplierno").Value, 16)) & "' " & _
                                        "and int_company = '" & toSQLint(rs1("int_company")) & "'", conn2)
                            result = query.ExecuteNonQuery()
                        End If

                        If result = 0 Then
                            ' The insert writes the same values, with empty strings for the
                            ' columns the response does not supply, and the company value from rs1
                            ' as it stands.
                            query = New SqlCommand("insert into imported_supplier " & _
                                            "(str_number, str_organisation_number, " & _
                                            "str_bgiro, " & _
                                            "str_pgiro, " & _
                                            "str_telephone, str_telephone2, " & _
                                            "str_name, " & _
                                            "str_our_customer_number, " & _
                                            "str_mailing_address, str_mailing_address2, " & _
                                            "str_zipcode, str_city, " & _
                                            "str_code_of_terms_of_payment, " & _
                                            "int_ocr_supplier, str_document, str_www, " & _
                                            "str_email, int_company, str_preacct, str_termsofpayment) " & _
                                            "values ('" & toSQLstr(Left(supplier.Element("supplierno").Value, 16)) & "', '" & _
                                                       toSQLstr(Left(supplier.Element("orgno").Value, 14)) & "', '" & _
                                                       toSQLstr(Left(supplier.Element("bg").Value, 34)) & "', '" & _
                                                       toSQLstr(Left(supplier.Element("pg").Value, 13)) & "', '" & _
                                                       toSQLstr(Left(supplier.Element("phone").Value, 255)) & "', '" & _
                                                       "" & "', '" & _
                                                       toSQLstr(Left(supplier.Element("name").Value, 50)) & "', '" & _
                                                       "" & "', '" & _
                                                       toSQLstr(Left(supplier.Element("address").Value, 35)) & "', '" & _
                                                       toSQLstr(Left(supplier.Element("address2").Value, 35)) & "', '" & _
                                                       toSQLstr(Left(supplier.Element("zip").Value, 12)) & "', '" & _
                                                       toSQLstr(Left(supplier.Element("city").Value, 24)) & "', '" & _
                                                       toSQLstr(Left(supplier.Element("supplierpaycond").Value, 8)) & "', '" & _
                                                       "" & "', '" & "" & "', '" & "" & "', '" & _
                                                       toSQLstr(Left(supplier.Element("email").Value, 70)) & "', '" & _
                                                       rs1("int_company") & "', '" & _
                                                       toSQLstr(Left(supplier.Element("preacct").Value, 6)) & "', '" & _
                                                       toSQLstr(Left(supplier.Element("supplierpaycond").Value, 50)) & "')", conn2)

                            result = query.ExecuteNonQuery()
                        End If

                        ' Each supplier written stamps time_sync.
                        If result > 0 Then
                            query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn2)
                            query.ExecuteNonQuery()
                        End If
                    Next
                ' Profit-centre import into imported_profitcentre. It fetches the centres changed
                ' since the adjusted lastSync and upserts them by code.
                Case 55
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT PROFIT CENTRES
                    '------------------------------------------------------------------------------------------------------------
                    Dim lastSync As Date
                    lastSync = initSync(rs1("int_status") = 2, "imported_profitcentre")
                    If Not rs1("int_status") = 2 Then
                        lastSync = lastSync.AddHours(-2)
                    End If

                    Dim paras = New Dictionary(Of String, String)

                    ' convertToTimeStamp's result is sent as text for the modified filter.
                    paras.Add("modified", convertToTimeStamp(lastSync).ToString)

                    Dim response As XDocument = FNRequestGet("get_cc", paras)

                    If "error".Equals(response.Root.Name.ToString()) Then
                        log("error externalSyncImportFortnoxProfitCentres get_cc")
                        log(response.ToString())
                        ' A failed request exits before the final time_sync update below, so the
                        ' previous sync time stays.
                        Exit Sub
                    End If

                    Dim nodes = response.Root.Elements
                    For Each pc In nodes
                        Dim result As Integer = 0

                        If Not rs1("int_status") = 2 Then   'Only on incremental sync - All other cases, run insert
                            ' The update matches on the centre code within the company and sets
                            ' time_modified to the current local time, formatted by toSQLstr.
                            Dim s As String = "update imported_profitcentre " & _
                                            "set str_name = '" & toSQLstr(pc.Element("description").Value) & "', " & _
                                                "time_modified = '" & toSQLstr(System.DateTime.Now) & "' " & _
                                        "where str_code = '" & toSQLstr(pc.Element("id").Value) & "' " & _
                                        "and int_company = '" & toSQLint(rs1("int_company")) & "'"
                            query = New SqlCommand(s, conn2)
                            result = query.ExecuteNonQuery()
                        End If


                        If result = 0 Then
                            ' A newly inserted centre gets the current time as both time_created
                            ' and time_modified.
                            Dim s As String = "INSERT INTO imported_profitcentre (" & _
                                                    "str_code" & _
                                                    ", str_name" & _
                                                    ", int_company" & _
                                                    ", time_created" & _
                                                    ", time_modified" & _
                                                    ") " & _
                                        "values (" & _
                                                    "'" & toSQLstr(pc.Element("id").Value) & "'" & _
                                                    ", '" & toSQLstr(pc.Element("description").Value) & "'" & _
                                                    ", '" & toSQLint(rs1("int_company")) & "'" & _
                                                    ", '" & toSQLstr(System.DateTime.Now) & "'" & _
                                                    ", '" & toSQLstr(System.DateTime.Now) & "'" & _
                                                    ")"
                            query = New SqlCommand(s, conn2)
                            result = query.ExecuteNonQuery()
                        End If

                        If result > 0 Then
                            query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn2)
                            query.ExecuteNonQuery()
                        End If
                    Next
                    'Always update synctime
                    query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn2)
                    ' This point is reached only after get_cc succeeded. An empty result therefore
                    ' still refreshes time_sync here.
                    query.ExecuteNonQuery()
                ' Account import into imported_account. It finds the earliest financial year and
                ' loads the account chart from that year's start date.
                Case 56
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT ACCOUNTS
                    '------------------------------------------------------------------------------------------------------------
                    Dim incremental As Boolean = rs1("int_status") = 2
                    Dim parameters = New Dictionary(Of String, String)
                    parameters.Add("", "")
                    Dim xml = FNRequestGet("get_financialyears", parameters)
                    If "error".Equals(xml.Root.Name.ToString()) Then
                        log("error externalSyncImportFortnoxAccounts get_financialyears")
                        log(xml.ToString())
                    End If

                    ' The earliest fromdate is picked by ordering the text values, which matches
                    ' chronological order for year-first dates of fixed width. First throws when
                    ' there is no financialyear element, and the outer Catch then ends the
                    ' handler.
                    Dim minyear As String = (From fy In xml.Descendants()
                                                  Where fy.Name.LocalName = "financialyear"
                                                  Select fy).OrderBy(Function(fy) fy.Element("fromdate").Value).First.Element("fromdate").Value

                    Dim lastSync = initSync(incremental, "imported_account")

                    Dim unixTimestamp As Int32 = convertToTimeStamp(lastSync)

                    Dim chartParameters = New Dictionary(Of String, String)
                    chartParameters.Add("date", minyear)

                    ' The chart is requested for the earliest year's start date.
                    Dim chartXml = FNRequestGet("get_accountchart", chartParameters)
                    If "error".Equals(chartXml.Root.Name.ToString()) Then
                        log("error externalSyncImportFortnoxAccounts get_accountchart")
                        log(chartXml.ToString())
                    End If

                    Dim actNodes = chartXml.Root.Elements()

                    For Each account In actNodes
                        Dim result As Integer = 0

                        If (Not incremental) Then
                            ' The description is cut to 50 characters, so a 60-character text
                            ' keeps its first 50. Project and profit-centre use are always marked
                            ' allowed with "1".
                            Dim acctext As String = account.Element("description").Value
                            Dim updatequery As String = "update imported_account " & _
                                        "set str_text = '" & toSQLstr(If(acctext.Length > 50, acctext.Substring(0, 50), acctext)) & "', " & _
                                        "int_projectallowed = '" & "1" & "', " & _
                                        "int_profitcentreallowed = '" & "1" & "' " & _
                                    "where str_number = '" & toSQLstr(account.Element("id").Value) & "' " & _
                                    "and int_company = '" & toSQLint(rs1("int_company")) & "'"
                            query = New SqlCommand(updatequery, conn2)
                            result = query.ExecuteNonQuery()
                        End If

                        If (result = 0) Then
                            Dim acctext As String = account.Element("description").Value
                            ' The insert uses the same truncation and the same fixed "1" flags as
                            ' the update, keyed on the account number within the company.
                            Dim insertquery As String = "INSERT INTO imported_account (" & _
                                                    "str_number" & _
                                                    ", str_text" & _
                                                    ", int_projectallowed" & _
                                                    ", int_profitcentreallowed" & _
                                                    ", int_company" & _
                                                    " ) " & _
                                        "values (" & _
                                                    "'" & toSQLstr(account.Element("id").Value) & "'" & _
                                                    ", '" & toSQLstr(If(acctext.Length > 50, acctext.Substring(0, 50), acctext)) & "'" & _
                                                    ", '" & ("1") & "'" & _
                                                    ", '" & ("1") & "'" & _
                                                    ", '" & toSQLint(rs1("int_company")) & "'" & _
                                                    ")"
                            query = New SqlCommand(insertquery, conn2)
                            result = query.ExecuteNonQuery()
                        End If


                        ' Each account written stamps time_sync.
                        If result > 0 Then

                            query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn2)
                            query.ExecuteNonQuery()

                        End If

                    Next

                ' Currency import into imported_currency. It keeps one row per currency code and
                ' company.
                Case 57
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT CURRENCIES
                    '------------------------------------------------------------------------------------------------------------
                    Dim incremental As Boolean = rs1("int_status") = 2
                    Dim lastSync = initSync(incremental, "imported_currency")
                    Dim unixTimestamp As Long = convertToTimeStamp(lastSync)

                    Dim parameters = New Dictionary(Of String, String)
                    parameters.Add("modified", unixTimestamp.ToString)
                    Dim xml As XDocument = FNRequestGet("get_currencies", parameters)
                    If "error".Equals(xml.Root.Name.ToString()) Then
                        log("error externalSyncImportFortnoxAccounts get_currencies")
                        log(xml.ToString())
                    End If

                    Dim actNodes = xml.Root.Elements

                    For Each currency In actNodes
                        Dim result As Integer = 0

                        If Not incremental Then
                            ' The update sets str_code to its own value and so works as an
                            ' existence check. SQL Server counts matched rows even when nothing
                            ' changes, so an existing currency returns 1 and no insert follows.
                            Dim updatequery As String = "update imported_currency " & _
                                        "set str_code = '" & toSQLstr(currency.Element("id").Value) & "' " & _
                                    "where str_code = '" & toSQLstr(currency.Element("id").Value) & "' " & _
                                    "and int_company = '" & toSQLstr(rs1("int_company")) & "'"
                            query = New SqlCommand(updatequery, conn2)
                            result = query.ExecuteNonQuery()
                        End If

                        If result = 0 Then
                            ' Only currencies with no row for the company are inserted, or every
                            ' currency when the update step is skipped.
                            Dim insertquery As String = "INSERT INTO imported_currency (" & _
                                                    "str_code" & _
                                                    ", int_company" & _
                                                    " ) " & _
                                        "values (" & _
                                                    "'" & toSQLstr(currency.Element("id").Value) & "'" & _
                                                    ", '" & toSQLint(rs1("int_company")) & "'" & _
                                                    ")"
                            query = New SqlCommand(insertquery, conn2)
                            result = query.ExecuteNonQuery()
                        End If
                        ' The existence-check update also counts as a write, so each existing
                        ' currency stamps time_sync as well.
                        If result > 0 Then
                            query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                            query.ExecuteNonQuery()
                        End If
                    Next
                ' Project import into imported_project. It fetches projects changed since lastSync
                ' and upserts them by project code.
                Case 58
                    '------------------------------------------------------------------------------------------------------------
                    '-- FORTNOX IMPORT PROJECTS
                    '------------------------------------------------------------------------------------------------------------
                    Dim incremental As Boolean = rs1("int_status") = 2

                    Dim lastSync = initSync(incremental, "imported_project")
                    Dim unixTimestamp As Long = convertToTimeStamp(lastSync)

                    Dim parameters = New Dictionary(Of String, String)

                    parameters.Add("modified", unixTimestamp)

                    Dim xml As XDocument = FNRequestGet("get_projects", parameters)
                    If "error".Equals(xml.Root.Name.ToString()) Then
                        log("error externalSyncImportFortnoxProjects get_projects")
                        log(xml.ToString())
                    End If

                    Dim actNodes = xml.Root.Elements

                    For Each proj In actNodes
                        ' A status of 2 marks the project closed (1), and anything else marks it
                        ' open (0). The text is compared to the Integer 2 by numeric conversion,
                        ' so non-numeric status text throws and the outer Catch ends the handler.
                        Dim intstatus As Integer = If(proj.Element("status").Value = 2, 1, 0)
                        Dim result As Integer = 0

                        If Not incremental Then
                            ' The update matches on the project code within the company and
                            ' overwrites name, dates, project leader, notes and closed flag.
                            Dim updatequery As String = "update imported_project " & _
                                        "set str_name = '" & toSQLstr(proj.Element("description").Value) & "', " & _
                                        "str_date_of_beginning = '" & toSQLstr(proj.Element("startdate").Value) & "', " & _
                                        "str_date_of_end = '" & toSQLstr(proj.Element("enddate").Value) & "', " & _
                                        "str_responsible_of_project = '" & toSQLstr(proj.Element("projectleader").Value) & "', " & _
                                        "str_note1 = '" & toSQLstr(proj.Element("notes").Value) & "', " & _
                                        "int_closed = '" & toSQLint(intstatus) & "' " & _
                                        "where str_code_of_project = '" & toSQLstr(proj.Element("id").Value) & "' " & _
                                        "and int_company = '" & toSQLint(rs1("int_company")) & "'"

                            query = New SqlCommand(updatequery, conn2)
                            result = query.ExecuteNonQuery()
                        End If

                        If result = 0 Then
                            ' The insert writes the same fields as the update plus the code and
                            ' company.
                            Dim insertquery As String = "INSERT INTO imported_project (" & _
                                                    "str_code_of_project" & _
                                                    ", str_name" & _
                                                    ", str_date_of_beginning" & _
                                                    ", str_date_of_end" & _
                                                    ", str_responsible_of_project" & _
                                                    ", str_note1" & _
                                                    ", int_closed" & _
                                                    ", int_company" & _
                                                    " ) " & _
                                                "values (" & _
                                                    "'" & toSQLstr(proj.Element("id").Value) & "'" & _
                                                    ", '" & toSQLstr(proj.Element("description").Value) & "'" & _
                                                    ", '" & toSQLstr(proj.Element("startdate").Value) & "'" & _
                                                    ", '" & toSQLstr(proj.Element("enddate").Value) & "'" & _
                                                    ", '" & toSQLstr(proj.Element("projectleader").Value) & "'" & _
                                                    ", '" & toSQLstr(proj.Element("notes").Value) & "'" & _
                                                    ", '" & toSQLint(intstatus) & "'" & _
                                                    ", '" & toSQLint(rs1("int_company")) & "'" & _
                                                    ")"

                            query = New SqlCommand(insertquery, conn2)
                            result = query.ExecuteNonQuery()
                        End If

                        ' Each project written stamps time_sync.
                        If result > 0 Then

                            query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                            query.ExecuteNonQuery()

                        End If
                    Next
                Case 59

            End Select


        Catch ex As Exception
            ' Only the message is logged, without the stack trace or the branch that failed. The
            ' log text names the import in general.
            log("Error Fortnox import: " + ex.Message)
        End Try
    End Sub


#End Region

End Module
