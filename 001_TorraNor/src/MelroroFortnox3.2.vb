' Exports one queued external_sync row to the Fortnox service through FortnoxAPILibrary
' connectors, choosing the work by the row's int_objecttype: customers, projects, customer
' invoices with rows, supplier invoices with an optional accrual and PDF attachment, suppliers,
' and time-report vouchers. Field values are read from the row's str_data through nodeContent,
' while rs1 supplies the credentials and the str_parameterN switches that change the flow. Each
' branch records what it sends as "Field: value" lines, which go into error messages and into the
' debug text saved on the row. On success the number the service returns is written back to the
' sync row or to a linked preinvoice or supplierinvoice, and the row is stamped completed. Any
' failure is caught at the end of the method and stored as error text on the sync row and, for
' invoices, on the linked record.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports FortnoxAPILibrary
Imports FortnoxAPILibrary.Connectors

Partial Module MelroroFortnox3


    ''' <summary>
    ''' Works on the current records rs1 and rs2 and the open connection conn3, none of which it
    ''' receives as parameters, so the caller must position rs2 on the sync row and rs1 on the
    ''' configuration row before calling. Failures are reported through the database and the log
    ''' instead of being thrown to the caller, and syncStatus is set on every path except the early
    ''' return for customer updates.
    ''' </summary>
    Sub processEntryFortnox()
        ' Collects the joined field traces of each branch. It is saved as str_debugdata both on
        ' completion and in the failure handler, so whatever was appended before an error is kept.
        Dim strOrigDebug As String = ""
        ' Receives the number the service assigned and is written back afterwards. As an Integer
        ' it starts at 0, which is what a write-back stores when a branch never assigns it; for
        ' example, a supplier invoice skipped because str_parameter9 is "1" and the status is
        ' neither 3 nor 4 writes 0 to int_documentno.
        Dim lngNewExtID As Integer
        Try
            If sync_debug Then log("Entering processEntryFortnox")

            Dim entry As JalraTor.external_sync_config
            Dim query1 As String

            '2018-05-01 Es feilar om man skyer servern. Tror man maste initialisera connections nu. connectors ar nog bra dock.
            Using rc As New JalraTor.Models.MelroroContext(dsn)
                Dim configId As Integer = rs1("id")
                entry = (From o In rc.external_sync_config Where o.id = configId).FirstOrDefault
            End Using

            ' Dispatches on the object type: 0 customer, 1 project, 2 invoice, 3 supplier invoice,
            ' 6 accrual object, 4 supplier, 8 time report. A value that matches no case exports
            ' nothing, and the row is still marked completed below.
            Select Case rs2("int_objecttype")

                Case 0

                    ' The access token is str_parameter2 and the client secret str_parameter1 of
                    ' the config row. Both go onto the library's shared ConnectionCredentials
                    ' before any connector in this branch is created, and the other branches
                    ' repeat the same two assignments.
                    Dim sCredentials As String = rs1("str_parameter2")
                    Dim sClientSecret As String = rs1("str_parameter1")
                    ConnectionCredentials.AccessToken = sCredentials
                    ConnectionCredentials.ClientSecret = sClientSecret

                    '-------------------------------------------------------------

                    If sync_debug Then
                        log("Entry type is CUSTOMER")
                    End If

                    ' Task 1 asks for an update, but customers are only created. Exit Sub returns
                    ' before the completion update and before syncStatus is set, so this call
                    ' writes neither time_completed nor debug data for the row.
                    If rs2("int_task") = 1 Then
                        'Uppdatera kund, borde inte vara otack - skicka tillbaka kund
                        ' vi behöver customer number tillbaka men kan väl hanteras via vue isf..
                        If sync_debug Then
                            log("Customers are only inserted")
                        End If

                        Exit Sub
                    Else
                        Dim strCustomerNo As String = If(IsDBNull(rs2("str_updateid")), "", rs2("str_updateid"))

                        ' Each assignment below is paired with a "Field: value" line in this list.
                        ' The list is joined with CRLF into the error text on failure and into
                        ' strOrigDebug on success.
                        Dim entries2 As New List(Of String)

                        Dim connector As New CustomerConnector()
                        ' XML is requested for both directions; every connector in this method is
                        ' set up the same way.
                        connector.RequestXml = True
                        connector.ResponseXml = True

                        Dim newCustomer As New FortnoxAPILibrary.Customer()

                        ' A missing node gives an empty string, so the create is still attempted
                        ' with blank fields, and the service's response is then judged by the
                        ' catch and the HasError check below.
                        newCustomer.Name = nodeContent(rs2("str_data"), "str_assigner", "")
                        entries2.Add("Name: " & nodeContent(rs2("str_data"), "str_assigner", ""))

                        newCustomer.Address1 = nodeContent(rs2("str_data"), "str_invoice_address1", "")
                        entries2.Add("Address1: " & nodeContent(rs2("str_data"), "str_invoice_address1", ""))

                        newCustomer.Address2 = nodeContent(rs2("str_data"), "str_invoice_address2", "")
                        entries2.Add("Address2: " & nodeContent(rs2("str_data"), "str_invoice_address2", ""))

                        newCustomer.ZipCode = nodeContent(rs2("str_data"), "str_invoice_postcode", "")
                        entries2.Add("ZipCode: " & nodeContent(rs2("str_data"), "str_invoice_postcode", ""))

                        newCustomer.City = nodeContent(rs2("str_data"), "str_invoice_city", "")
                        entries2.Add("City: " & nodeContent(rs2("str_data"), "str_invoice_city", ""))

                        newCustomer.OrganisationNumber = nodeContent(rs2("str_data"), "str_corporateno", "")
                        entries2.Add("OrganisationNumber: " & nodeContent(rs2("str_data"), "str_corporateno", ""))

                        newCustomer.Phone1 = nodeContent(rs2("str_data"), "str_invoice_phone", "")
                        entries2.Add("Phone1: " & nodeContent(rs2("str_data"), "str_invoice_phone", ""))
                        newCustomer.Phone2 = nodeContent(rs2("str_data"), "str_invoice_mobile", "")
                        entries2.Add("Phone2: " & nodeContent(rs2("str_data"), "str_invoice_mobile", ""))

                        newCustomer.Email = nodeContent(rs2("str_data"), "str_invoice_email", "")
                        entries2.Add("Email: " & nodeContent(rs2("str_data"), "str_invoice_email", ""))

                        ' Country is fixed to SE for every customer, whatever the address data
                        ' says.
                        newCustomer.CountryCode = "SE"
                        entries2.Add("CountryCode: SE")

                        Dim createCustomerResponse As Object

                        ' Two failure modes are handled: an exception from Create, and a call that
                        ' returns with HasError set. Both report through HandleSynkException and
                        ' then throw into the outer catch, which stores the message as str_error.
                        Try
                            createCustomerResponse = connector.Create(newCustomer)

                        Catch ex As Exception
                            Dim strError = String.Format("Error on Create - externalSyncObjecttypeCustomer: {0}", Join(entries2.ToArray(), vbCrLf))
                            HandleSynkException(entry, strError)
                            Throw New Exception(strError, ex)
                        End Try

                        If connector.HasError Then
                            Dim strErrorInFn = "ERROR FN3 project insert/update with code " & connector.Error.Code.ToString & ": " & connector.Error.Message.ToString
                            HandleSynkException(entry, strErrorInFn)
                            Throw New Exception(strErrorInFn)
                        End If

                        strOrigDebug &= Join(entries2.ToArray(), vbCrLf)
                        ' The response is declared As Object, so CustomerNumber is resolved
                        ' late-bound at run time and converted to the Integer lngNewExtID.
                        lngNewExtID = createCustomerResponse.CustomerNumber


                    End If
                Case 1

                    Dim sCredentials As String = rs1("str_parameter2")
                    Dim sClientSecret As String = rs1("str_parameter1")
                    ConnectionCredentials.AccessToken = sCredentials
                    ConnectionCredentials.ClientSecret = sClientSecret
                    '-------------------------------------------------------------

                    '2) This is a project, find out if this project already exists

                    If sync_debug Then
                        log("Entry type is PROJECT")
                    End If

                    If sync_debug Then
                        log("Setting fields")
                    End If


                    Dim entries2 As New List(Of String)
                    '----------------------------------

                    Dim strUpdateRefNo As String = If(IsDBNull(rs2("str_updateid")), "", rs2("str_updateid"))
                    ' Every project is sent with this fixed start date and an empty end date, on
                    ' both the insert path and the update path.
                    Dim strStartDate As String = "2010-01-01"
                    Dim strEndDate As String = ""

                    ' Update versus insert depends only on whether str_updateid is null. An empty
                    ' but non-null value still takes the update path and is sent as the project
                    ' number.
                    Dim updateProjectFlag As Boolean = If(IsDBNull(rs2("str_updateid")), False, True)

                    Dim connector As New ProjectConnector()
                    connector.RequestXml = True
                    connector.ResponseXml = True

                    Dim newProject As New Project()
                    Dim createProjectResponse As Project

                    ' On update, description, leader and comments are assigned only when their
                    ' nodes are non-empty. Status, start date and end date are always assigned.
                    If updateProjectFlag Then
                        'Uppdatera projekt
                        Try
                            Dim existingProject = rs2("str_updateid")
                            newProject.ProjectNumber = existingProject
                            entries2.Add("ProjectNumber: " & existingProject)

                            If nodeContent(rs2("str_data"), "str_workingsite", "") <> "" Then
                                ' On update the description is cut to its first 50 characters, for
                                ' example, a 60-character working site keeps only the first 50;
                                ' the insert path sends it uncut.
                                newProject.Description = Left(nodeContent(rs2("str_data"), "str_workingsite", ""), 50)
                                entries2.Add("Description: " & Left(nodeContent(rs2("str_data"), "str_workingsite", ""), 50))
                            End If
                            If nodeContent(rs2("str_data"), "str_manager_name", "") <> "" Then
                                newProject.ProjectLeader = nodeContent(rs2("str_data"), "str_manager_name", "")
                                entries2.Add("ProjectLeader: " & nodeContent(rs2("str_data"), "str_manager_name", ""))
                            End If
                            If nodeContent(rs2("str_data"), "str_comment", "") <> "" Then
                                newProject.Comments = nodeContent(rs2("str_data"), "str_comment", "")
                                entries2.Add("Comments: " & nodeContent(rs2("str_data"), "str_comment", ""))
                            End If
                            newProject.EndDate = strEndDate
                            entries2.Add("EndDate: " & strEndDate)

                            newProject.Status = ProjectConnector.Status.ONGOING
                            entries2.Add("Status: " & ProjectConnector.Status.ONGOING.ToString)

                            newProject.StartDate = strStartDate
                            entries2.Add("StartDate: " & strStartDate)
                            ' Update returns the stored project. Its ProjectNumber becomes
                            ' lngNewExtID after the HasError check below.
                            createProjectResponse = connector.Update(newProject)

                        Catch ex As Exception
                            Dim strError = "Error on Uppdate - externalSyncObjecttypeProject: " & Join(entries2.ToArray(), vbCrLf)
                            HandleSynkException(entry, strError)
                            Throw New Exception(strError, ex)
                        End Try

                    Else
                        'Insert project
                        Try
                            ' The throw is inside the Try, so the Catch below catches it.
                            ' HandleSynkException runs, and the export fails with the "Error on
                            ' Insert" message, with this text as the inner exception.
                            If nodeContent(rs2("str_data"), "str_project", "") = "" Then
                                'Om inget projektnummer kan vi inte skapa projekt i Fortnox, så avbryt
                                Dim strError = "Projekt måsta ha ett projectnummer innan man kan exportera det"
                                Throw New Exception(strError)
                            End If
                            newProject.ProjectNumber = nodeContent(rs2("str_data"), "str_project", "")
                            entries2.Add("ProjectNumber: " & nodeContent(rs2("str_data"), "str_project", ""))
                            newProject.Description = nodeContent(rs2("str_data"), "str_workingsite", "")
                            entries2.Add("Description: " & nodeContent(rs2("str_data"), "str_workingsite", ""))

                            newProject.ProjectLeader = nodeContent(rs2("str_data"), "str_manager_name", "")
                            entries2.Add("ProjectLeader: " & nodeContent(rs2("str_data"), "str_manager_name", ""))
                            newProject.Status = ProjectConnector.Status.ONGOING
                            entries2.Add("Status: " & ProjectConnector.Status.ONGOING.ToString)
                            newProject.StartDate = strStartDate
                            entries2.Add("StartDate: " & strStartDate)
                            newProject.EndDate = strEndDate
                            entries2.Add("EndDate: " & strEndDate)
                            newProject.Comments = nodeContent(rs2("str_data"), "str_comment", "")
                            entries2.Add("Comments: " & nodeContent(rs2("str_data"), "str_comment", ""))
                            ' Create fails in the service, not here, when the project number is
                            ' already taken; the HasError check below turns that into an
                            ' exception.
                            createProjectResponse = connector.Create(newProject)
                        Catch ex As Exception
                            Dim strError = "Error on Insert - externalSyncObjecttypeProject: " & Join(entries2.ToArray(), vbCrLf)
                            HandleSynkException(entry, strError)
                            Throw New Exception(strError, ex)
                        End Try
                    End If

                    ' Shared by the update and insert paths. The message carries the code, the
                    ' message text and the full field trace.
                    If connector.HasError Then
                        Dim vallue As String = Join(entries2.ToArray(), vbCrLf)
                        Dim strError = String.Format("ERROR FN3 project insert/update with code {0} : {1} : {2}", connector.Error.Code.ToString, connector.Error.Message, vallue)
                        HandleSynkException(entry, strError)
                        Throw New Exception(strError)
                    End If

                    strOrigDebug &= Join(entries2.ToArray(), vbCrLf)
                    ' The returned project number is converted to the Integer lngNewExtID, which
                    ' the generic write-back below ignores for projects.
                    lngNewExtID = createProjectResponse.ProjectNumber

                Case 2 'Invoice

                    'Check rs2("str_data") if xml node cotains not allowed tegns null or control characters.
                    ' the check is soly to log unallowed chars and make it clear for debugging.
                    Try
                        Dim data = rs2("str_data")
                        ' Wrapping the fragment in a syncdata element gives its sibling elements a
                        ' single root so it parses as one document. The parsed result is
                        ' discarded; only a parse failure leaves a trace, in the log.
                        Dim xDoc = XDocument.Parse(String.Format("<syncdata>{0}</syncdata>", data))
                    Catch ex As Exception
                        log(String.Format("xDoc problem {0}", ex.Message))
                    End Try

                    Dim sCredentials As String = rs1("str_parameter2")
                    Dim sClientSecret As String = rs1("str_parameter1")
                    ConnectionCredentials.AccessToken = sCredentials
                    ConnectionCredentials.ClientSecret = sClientSecret
                    '-------------------------------------------------------------

                    If sync_debug Then
                        log("Entry type is INVOICE")
                    End If

                    If sync_debug Then
                        log("Setting fields")
                    End If

                    Dim entries2 As New List(Of String)

                    '----------------------------------


                    Dim strPaymentCondition As String = "30"
                    ' Payment terms default to "30". A non-empty str_paycond replaces the default
                    ' and is also used as a day count, so it must pass Integer.Parse below, or the
                    ' outer catch aborts the export before any invoice is built.
                    If nodeContent(rs2("str_data"), "str_paycond", "") <> "" Then
                        strPaymentCondition = nodeContent(rs2("str_data"), "str_paycond", "")
                    End If

                    Dim invoiceStartDate As Date
                    Dim fortnoxStartDate As String = ""

                    Dim invoiceEndDate As Date
                    Dim fortnoxEndDate As String


                    ' The invoice date is time_date when present, else the first ten characters of
                    ' time_created as text. Either way it is parsed with the invariant culture and
                    ' also sent unchanged as InvoiceDate.
                    If nodeContent(rs2("str_data"), "time_date", "") <> "" Then
                        fortnoxStartDate = nodeContent(rs2("str_data"), "time_date", "")
                        invoiceStartDate = Date.Parse(nodeContent(rs2("str_data"), "time_date", ""), Globalization.CultureInfo.InvariantCulture)
                    Else
                        fortnoxStartDate = Left(rs2("time_created"), 10)
                        invoiceStartDate = Date.Parse(Left(rs2("time_created"), 10), Globalization.CultureInfo.InvariantCulture)
                    End If

                    ' The due date is the invoice date plus the payment term in days, formatted as
                    ' yyyy-MM-dd. For example, a term of "10" gives a due date ten days after the
                    ' invoice date, and an empty str_paycond gives thirty.
                    invoiceEndDate = invoiceStartDate.AddDays(Integer.Parse(strPaymentCondition))
                    fortnoxEndDate = invoiceEndDate.ToString("yyyy-MM-dd")


                    If toSQLint(nodeContent(rs2("str_data"), "int_constructionvat", "")) = 1 Then
                        'Reverse construction vat in sweden
                    End If
                    Dim customerOrganisationNumber = nodeContent(rs2("str_data"), "str_organisation_number", "")


                    Dim priceList As New PriceListConnector()
                    priceList.RequestXml = True
                    priceList.ResponseXml = True
                    ' Fetches the account's price lists on every invoice export and keeps only
                    ' their codes, for the membership test on str_pricelist further down.
                    Dim priceListInFortnox = priceList.Find().PriceListSubset
                    Dim priceListCodes = priceListInFortnox.Select(Function(item) item.Code).ToArray

                    Dim connector As New InvoiceConnector()
                    connector.RequestXml = True
                    connector.ResponseXml = True

                    Dim newInvoice As New Invoice()

                    Try

                        ' Up to the end of the header, any exception is reported as "Error on
                        ' setting head data" with the fields gathered so far. The error shows how
                        ' far the header got because entries2 is filled in the same order as the
                        ' assignments.
                        newInvoice.OurReference = toSQLstr(nodeContent(rs2("str_data"), "str_manager", ""))
                        entries2.Add("OurReference: " & toSQLstr(nodeContent(rs2("str_data"), "str_manager", "")))

                        ' Sent as the same text that was parsed above, not reformatted, while the
                        ' due date is reformatted.
                        newInvoice.InvoiceDate = fortnoxStartDate
                        entries2.Add("InvoiceDate: " & fortnoxStartDate)

                        newInvoice.DueDate = toSQLstr(fortnoxEndDate)
                        entries2.Add("DueDate: " & toSQLstr(fortnoxEndDate))

                        ' Administration fee, freight and round-off are always zero and the
                        ' invoice type is always Normal; only the credit flag varies between
                        ' exports.
                        newInvoice.AdministrationFee = 0
                        entries2.Add("AdministrationFee: 0")

                        newInvoice.Freight = 0
                        entries2.Add("Freight: 0")

                        newInvoice.RoundOff = 0
                        entries2.Add("RoundOff: 0")

                        newInvoice.InvoiceType = InvoiceConnector.InvoiceType.Normal
                        entries2.Add("InvoiceType: " & InvoiceConnector.InvoiceType.Normal)

                        ' "K" in str_type_of_invoice marks a credit invoice. The flag is read
                        ' again for each row to negate delivered quantities.
                        If nodeContent(rs2("str_data"), "str_type_of_invoice", "") = "K" Then
                            newInvoice.Credit = True
                            entries2.Add("Credit: " & True)
                        Else
                            newInvoice.Credit = False
                            entries2.Add("Credit: " & False)
                        End If

                        ' An empty str_paycond sends the default "30". Otherwise the node text
                        ' goes through toSQLstr; the vbNullChar fallback never applies, because
                        ' this branch only runs when the node is non-empty.
                        If nodeContent(rs2("str_data"), "str_paycond", "") = "" Then
                            newInvoice.TermsOfPayment = strPaymentCondition
                            entries2.Add("TermsOfPayment: " & strPaymentCondition)
                        Else
                            newInvoice.TermsOfPayment = toSQLstr(nodeContent(rs2("str_data"), "str_paycond", vbNullChar))
                            entries2.Add("TermsOfPayment: " & toSQLstr(nodeContent(rs2("str_data"), "str_paycond", "")))
                        End If


                        ' The header project is sent on the invoice and repeated on every non-text
                        ' row below.
                        newInvoice.Project = toSQLstr(nodeContent(rs2("str_data"), "str_project", ""))
                        entries2.Add("Project: " & toSQLstr(nodeContent(rs2("str_data"), "str_project", "")))

                        newInvoice.Address1 = toSQLstr(nodeContent(rs2("str_data"), "str_invoice_address1", ""))
                        entries2.Add("Address1: " & toSQLstr(nodeContent(rs2("str_data"), "str_invoice_address1", "")))

                        newInvoice.Address2 = toSQLstr(nodeContent(rs2("str_data"), "str_invoice_address2", ""))
                        entries2.Add("Address2: " & toSQLstr(nodeContent(rs2("str_data"), "str_invoice_address2", "")))

                        ' Without a str_no the invoice is booked on the customer number held in
                        ' str_trashcustomerno on the config row.
                        If nodeContent(rs2("str_data"), "str_no", "") = "" Then
                            newInvoice.CustomerNumber = rs1("str_trashcustomerno")
                            entries2.Add("CustomerNumber: " & toSQLstr(rs1("str_trashcustomerno")))
                        Else
                            newInvoice.CustomerNumber = toSQLstr(nodeContent(rs2("str_data"), "str_no", ""))
                            entries2.Add("CustomerNumber: " & toSQLstr(nodeContent(rs2("str_data"), "str_no", "")))
                        End If

                        newInvoice.CustomerName = toSQLstr(nodeContent(rs2("str_data"), "str_assigner", ""))
                        entries2.Add("CustomerName: " & toSQLstr(nodeContent(rs2("str_data"), "str_assigner", "")))

                        newInvoice.City = toSQLstr(nodeContent(rs2("str_data"), "str_invoice_city", ""))
                        entries2.Add("City: " & toSQLstr(nodeContent(rs2("str_data"), "str_invoice_city", "")))

                        ' PriceList is set only when the code matches one of the codes fetched
                        ' above; an unknown code leaves it unassigned.
                        If priceListCodes.Contains(toSQLstr(nodeContent(rs2("str_data"), "str_pricelist", ""))) Then
                            newInvoice.PriceList = toSQLstr(nodeContent(rs2("str_data"), "str_pricelist", ""))
                            entries2.Add("PriceList: " & toSQLstr(nodeContent(rs2("str_data"), "str_pricelist", "")))
                        End If

                        newInvoice.YourReference = toSQLstr(nodeContent(rs2("str_data"), "str_invoice_name", ""))
                        entries2.Add("YourReference: " & toSQLstr(nodeContent(rs2("str_data"), "str_invoice_name", "")))

                        newInvoice.ZipCode = toSQLstr(nodeContent(rs2("str_data"), "str_invoice_postcode", ""))
                        entries2.Add("ZipCode: " & toSQLstr(nodeContent(rs2("str_data"), "str_invoice_postcode", "")))

                        ' The invoice marking is sent as YourOrderNumber. If(remarks, "") lets the
                        ' whitespace test run on a Nothing, so both a Nothing and a
                        ' whitespace-only marking are sent as an empty string.
                        Dim remarks As String = toSQLstr(nodeContent(rs2("str_data"), "str_invoicemarking", ""))
                        entries2.Add("Remarks: " & toSQLstr(nodeContent(rs2("str_data"), "str_invoicemarking", "")))

                        If Regex.IsMatch(If(remarks, ""), "^\s*$") Then
                            remarks = ""
                        End If
                        newInvoice.YourOrderNumber = remarks

                    Catch ex As Exception
                        Dim strError = "Error on setting head data - externalSyncObjecttypeInvoice: " & Join(entries2.ToArray(), vbCrLf)
                        HandleSynkException(entry, strError)
                        Throw New Exception(strError, ex)
                    End Try


                    'int_status
                    'SKAPAD = 1
                    'SKICKAD = 2
                    'BOKFORD = 3
                    'MAKULERING = 4
                    'UPPDATERAT = 5
                    'ERSATTNING = 6
                    'AVBRUTEN = 7

                    'Loop posts
                    Dim strNumberOfInvoiceRows = occurrences(rs2("str_data"), "<row>")
                    ' Ends up holding the header's str_profitcentre once at least one row is
                    ' processed. With no rows it stays empty, and the invoice-level cost centre is
                    ' not set.
                    Dim strInvoiceCostCenter As String = ""

                    ' Row i is addressed by putting i into the path given to nodeContent, counting
                    ' from 0 to one less than the number of "<row>" occurrences. Because i is
                    ' declared As Object, the arithmetic and joins on it are late-bound.
                    For i As Object = 0 To strNumberOfInvoiceRows - 1
                        Dim newInvoiceRow As New InvoiceRow()
                        Dim entries3 As New List(Of String)

                        Try
                            'Row -------------------------------------------------
                            'Rader - TextRad vill vi oxå kunna lägga in Artikel om de har nummer
                            If nodeContent(rs2("str_data"), "row[" & i & "]/str_imported_articleno", "") <> "" Then
                                ' A row with an imported article number is sent as an article row.
                                ' The description below is added as well only when force_text is
                                ' set.
                                newInvoiceRow.ArticleNumber = toSQLstr(nodeContent(rs2("str_data"), "row[" & i & "]/str_imported_articleno", ""))

                                entries3.Add("ArticleNumber: " & toSQLstr(nodeContent(rs2("str_data"), "row[" & i & "]/str_imported_articleno", "")))
                            End If

                            '------------------------------------------------------------------------------------------------------------
                            If nodeContent(rs2("str_data"), "row[" & i & "]/str_imported_articleno", "") = "" Or
                                    nodeContent(rs2("str_data"), "row[" & i & "]/force_text", "") <> "" Then
                                ' Line breaks are removed, the text is cut to 50 characters, and a
                                ' whitespace-only result is blanked. For example, "Lift" + CRLF +
                                ' "hire" becomes "Lifthire"; a lone carriage return is not
                                ' removed.
                                Dim maxlen = Left(toSQLstr(Replace(Replace(nodeContent(rs2("str_data"), "row[" & i & "]/str_name", ""), vbNewLine, ""), vbLf, "")), 50)
                                If Regex.IsMatch(maxlen, "^\s*$") Then
                                    maxlen = ""
                                End If
                                newInvoiceRow.Description = maxlen
                                entries3.Add("Description: " & maxlen)
                            End If
                            If nodeContent(rs2("str_data"), "row[" & i & "]/str_unit", "") <> "" Then
                                newInvoiceRow.Unit = toSQLstr(nodeContent(rs2("str_data"), "row[" & i & "]/str_unit", ""))
                                entries3.Add("Unit: " & toSQLstr(nodeContent(rs2("str_data"), "row[" & i & "]/str_unit", "")))
                            End If

                            If nodeContent(rs2("str_data"), "row[" & i & "]/dec_quantity", "") <> "" Then
                                ' Credit invoices send each row's quantity negated, so 3 becomes
                                ' -3, while the price keeps its sign.
                                If newInvoice.Credit Then
                                    newInvoiceRow.DeliveredQuantity = toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_quantity", "")) * -1
                                    entries3.Add("DeliveredQuantity: " & toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_quantity", "")) * -1)
                                Else
                                    newInvoiceRow.DeliveredQuantity = toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_quantity", ""))
                                    entries3.Add("DeliveredQuantity: " & toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_quantity", "")))
                                End If

                            End If
                            If nodeContent(rs2("str_data"), "row[" & i & "]/dec_price", "") <> "" Then
                                ' The converted price is turned back into text with any comma
                                ' replaced by a point, so a value rendered as 12,50 is sent as
                                ' 12.50. The debug line keeps the unreplaced form.
                                newInvoiceRow.Price = Replace(toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_price", "")), ",", ".")
                                entries3.Add("Price: " & toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_price", "")))
                            End If
                            If nodeContent(rs2("str_data"), "row[" & i & "]/dec_discount", "") <> "" Then
                                ' The discount goes through toSQLstr, not toSQLdec, so the node
                                ' text is sent as it is apart from the comma-to-point replacement.
                                newInvoiceRow.Discount = Replace(toSQLstr(nodeContent(rs2("str_data"), "row[" & i & "]/dec_discount", "")), ",", ".")
                                entries3.Add("Discount: " & toSQLstr(nodeContent(rs2("str_data"), "row[" & i & "]/dec_discount", "")))
                                ' Any discount that is present is always sent as a percentage,
                                ' never as an amount.
                                newInvoiceRow.DiscountType = InvoiceConnector.DiscountType.PERCENT
                                entries3.Add("DiscountType: " & InvoiceConnector.DiscountType.PERCENT & " (Percent)")
                            End If

                            ' Rows whose str_type_of_row is "T" are text rows and get no cost
                            ' centre or project. Every other row gets the header's
                            ' str_profitcentre and str_project, not values of its own.
                            If nodeContent(rs2("str_data"), "row[" & i & "]/str_type_of_row", "") <> "T" Then 'Om det inte är en rad med text
                                newInvoiceRow.CostCenter = toSQLstr(nodeContent(rs2("str_data"), "str_profitcentre", ""))
                                entries3.Add("CostCenter: " & toSQLstr(nodeContent(rs2("str_data"), "str_profitcentre", "")))
                                newInvoiceRow.Project = toSQLstr(nodeContent(rs2("str_data"), "str_project", ""))
                                entries3.Add("Project: " & toSQLstr(nodeContent(rs2("str_data"), "str_project", "")))
                            End If

                            strInvoiceCostCenter = nodeContent(rs2("str_data"), "str_profitcentre", "")

                            newInvoice.InvoiceRows.Add(newInvoiceRow)
                            ' The row's own lines are folded into entries2 as one block, so an
                            ' error on a later row or on the create shows every earlier row.
                            entries2.Add(Join(entries3.ToArray(), vbCrLf))

                        Catch ex As Exception
                            ' A failure on any row aborts the whole invoice, so no partly built
                            ' invoice is sent.
                            Dim strError = String.Format("Error on adding rows - externalSyncObjecttypeInvoice: {0}", Join(entries2.ToArray(), vbCrLf))
                            HandleSynkException(entry, strError)
                            Throw New Exception(strError, ex)
                        End Try

                    Next


                    ' Applies the header cost centre to the invoice itself, but only when at least
                    ' one row was processed.
                    If strInvoiceCostCenter <> "" Then
                        newInvoice.CostCenter = strInvoiceCostCenter
                    End If


                    '---------


                    Dim finalInvoice As Invoice

                    Try
                        ' The invoice and all its rows go out in a single create call. The
                        ' returned DocumentNumber becomes lngNewExtID and is stored in
                        ' preinvoice.int_documentno further down when a write-back id exists.
                        finalInvoice = connector.Create(newInvoice)

                    Catch ex As Exception
                        Dim strError = "Error on Create - externalSyncObjecttypeInvoice: " & Join(entries2.ToArray(), vbCrLf)
                        HandleSynkException(entry, strError)
                        Throw New Exception(strError, ex)
                    End Try

                    If connector.HasError Then
                        ' Reached when Create returned without throwing but the service flagged an
                        ' error. The message includes the whole header and row trace.
                        Dim strErrorInFn = String.Format("ERROR FN3 invoice insert/update {0} : {1} : {2}", connector.Error.Code.ToString, connector.Error.Message.ToString, Join(entries2.ToArray(), vbCrLf))
                        HandleSynkException(entry, strErrorInFn)
                        Throw New Exception(strErrorInFn)
                    End If

                    strOrigDebug &= Join(entries2.ToArray(), vbCrLf)
                    lngNewExtID = finalInvoice.DocumentNumber

                Case 3 'SupplierInvoice

                    Dim sCredentials As String = rs1("str_parameter2")
                    Dim sClientSecret As String = rs1("str_parameter1")
                    ConnectionCredentials.AccessToken = sCredentials
                    ConnectionCredentials.ClientSecret = sClientSecret
                    '-------------------------------------------------------------

                    If sync_debug Then
                        log("Entry type is SUPPLIERINVOICE")
                    End If

                    '----------------------------------

                    Dim entries2 As New List(Of String)

                    ' Three connectors take part: one for the invoice itself, one for the archive
                    ' upload of the PDF, and one for the accrual, which is created after the
                    ' invoice exists.
                    Dim supplierConnector As New SupplierInvoiceConnector()
                    supplierConnector.RequestXml = True
                    supplierConnector.ResponseXml = True

                    Dim archiveConnector As New ArchiveConnector()
                    archiveConnector.RequestXml = True
                    archiveConnector.ResponseXml = True

                    Dim accrualConnector As New SupplierInvoiceAccrualConnector()
                    accrualConnector.RequestXml = True
                    accrualConnector.ResponseXml = True

                    Dim newInvoice As New SupplierInvoice()
                    ' When str_parameter9 is "1", only status 3 (create or update with header and
                    ' rows) and status 4 (cancel) are exported; with any other setting every
                    ' status is exported.
                    Dim useGivenNumber As String = rs1("str_parameter9")

                    ' And binds tighter than Or here, so the branch runs when str_parameter9 is
                    ' not "1" or the status is 3 or 4. A missing int_status yields vbNullChar,
                    ' which matches neither, so with str_parameter9 = "1" such a row exports
                    ' nothing.
                    If (useGivenNumber = "1" And nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3") Or
                        useGivenNumber <> "1" Or nodeContent(rs2("str_data"), "int_status", vbNullChar) = "4" Then
                        ' A non-null str_updateid supplies the given number through toSQLint.
                        ' Cancel and update rely on it; when it is empty, the number from the
                        ' create response is used further down.
                        Dim givenNumber As String = If(IsDBNull(rs2("str_updateid")), "", rs2("str_updateid"))
                        If givenNumber <> "" Then
                            newInvoice.GivenNumber = toSQLint(givenNumber)
                            entries2.Add("GivenNumber: " & toSQLint(givenNumber))
                        End If

                        Dim requestedAccrual As SupplierInvoiceAccrual = Nothing

                        ' The header is built for status 3, or for any status except 4 when
                        ' str_parameter9 is not "1". A cancel needs only the given number and
                        ' skips the header.
                        If (nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Or useGivenNumber <> "1") And
                            Not (nodeContent(rs2("str_data"), "int_status", vbNullChar) = "4") Then
                            Try
                                Dim bIsCredit As Boolean = nodeContent(rs2("str_data"), "str_type_of_invoice", "") = "K"
                                ' dec_total, and dec_vat_amount when given, must convert with CDec
                                ' under the current culture. An empty total or an invalid value
                                ' fails header setup through the catch below.
                                Dim decTotal As Double = CDec(nodeContent(rs2("str_data"), "dec_total", ""))
                                Dim vatAmount As String = nodeContent(rs2("str_data"), "dec_vat_amount", "")
                                Dim decVAT As Double = If(vatAmount = "", 0D, CDec(vatAmount))

                                ' Credit invoices send total and VAT negated; for example, a total
                                ' of 1250 with VAT 250 is sent as -1250 and -250.
                                If bIsCredit Then
                                    decTotal = decTotal * -1
                                    decVAT = decVAT * -1
                                End If

                                newInvoice.InvoiceNumber = nodeContent(rs2("str_data"), "str_invoice_number", "")
                                entries2.Add("InvoiceNumber: " & nodeContent(rs2("str_data"), "str_invoice_number", ""))

                                ' The Double is rendered as text and any comma becomes a point, so
                                ' under a comma culture 1250,5 is sent as 1250.5.
                                newInvoice.Total = Replace(decTotal, ",", ".")
                                entries2.Add("Total: " & Replace(decTotal, ",", "."))

                                ' A missing dec_vat_amount sends a VAT of 0.
                                If nodeContent(rs2("str_data"), "dec_vat_amount", "") = "" Then
                                    newInvoice.VAT = 0
                                    entries2.Add("VAT: 0")
                                Else
                                    newInvoice.VAT = Replace(decVAT, ",", ".")
                                    entries2.Add("VAT: " & Replace(decVAT, ",", "."))
                                End If

                                ' Invoice date, due date, currency and rate are passed through as
                                ' the node text, with no parsing or reformatting.
                                newInvoice.InvoiceDate = nodeContent(rs2("str_data"), "str_invoice_date", "")
                                entries2.Add("InvoiceDate: " & nodeContent(rs2("str_data"), "str_invoice_date", ""))

                                newInvoice.DueDate = nodeContent(rs2("str_data"), "str_due_date", "")
                                entries2.Add("DueDate: " & nodeContent(rs2("str_data"), "str_due_date", ""))

                                newInvoice.Currency = nodeContent(rs2("str_data"), "str_currency_code", "")
                                entries2.Add("Currency: " & nodeContent(rs2("str_data"), "str_currency_code", ""))

                                newInvoice.CurrencyRate = nodeContent(rs2("str_data"), "str_currency_rate", "")
                                entries2.Add("CurrencyRate: " & nodeContent(rs2("str_data"), "str_currency_rate", ""))


                                newInvoice.Credit = bIsCredit
                                entries2.Add("Credit: " & bIsCredit)

                                ' The supplier is identified by str_supplier_number. The name is
                                ' sent alongside it as given.
                                newInvoice.SupplierNumber = nodeContent(rs2("str_data"), "str_supplier_number", "")
                                entries2.Add("SupplierNumber: " & nodeContent(rs2("str_data"), "str_supplier_number", ""))

                                newInvoice.SupplierName = nodeContent(rs2("str_data"), "str_supplier_name", "")
                                entries2.Add("SupplierName: " & nodeContent(rs2("str_data"), "str_supplier_name", ""))

                                newInvoice.OCR = nodeContent(rs2("str_data"), "str_organisation_number", "")
                                entries2.Add("OCR: " & nodeContent(rs2("str_data"), "str_organisation_number", ""))

                            Catch ex As Exception
                                Dim strError = "Error on adding header data - externalSyncObjecttypeSupplierinvoice: " & Join(entries2.ToArray(), vbCrLf)
                                HandleSynkException(entry, strError)
                                Throw New Exception(strError, ex)
                            End Try

                            ' Rows and accruals are built only for status 3. With str_parameter9
                            ' not "1", other statuses get a header without any rows.
                            If nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Then

                                Dim strParameter4 As String = rs1("str_parameter4")
                                Dim strParameter5 As String = rs1("str_parameter5")
                                Dim fundAccrualForAdd As New List(Of Dictionary(Of String, String))

                                Dim strNumberOfInvoiceRows = occurrences(rs2("str_data"), "<row>")
                                ' newI is declared As Object, so building the row paths from it is
                                ' late-bound, just like the invoice row loop above.
                                For newI As Object = 0 To strNumberOfInvoiceRows - 1


                                    Dim newInvoiceRow As FortnoxAPILibrary.SupplierInvoiceRow

                                    Dim strAccStartDate = nodeContent(rs2("str_data"), "row[" & newI & "]/time_accrual_start_date", "")
                                    Dim strAccMonths = nodeContent(rs2("str_data"), "row[" & newI & "]/int_accrual_months", "")
                                    Dim strAccAcount = nodeContent(rs2("str_data"), "row[" & newI & "]/str_accrual_counter_account", "")

                                    ' A row counts as an accrual row only when start date, month
                                    ' count and counter account are all non-empty; one missing
                                    ' value makes it an ordinary row.
                                    Dim isAccrualRow = strAccStartDate <> "" And strAccMonths <> "" And strAccAcount <> ""

                                    Try
                                        newInvoiceRow = New FortnoxAPILibrary.SupplierInvoiceRow()

                                        ' ROW START and ROW END bracket each row in the trace,
                                        ' even for rows that are not placed on the invoice.
                                        entries2.Add("ROW START")

                                        If isAccrualRow Then
                                            entries2.Add("Row has accrual and will not be included on the supplierinvoice")
                                        End If

                                        Dim entries3 As New List(Of String)

                                        Dim strProject = nodeContent(rs2("str_data"), "row[" & newI & "]/str_project", "")

                                        Dim accrualData As New Dictionary(Of String, String)

                                        If nodeContent(rs2("str_data"), "row[" & newI & "]/str_account_number", "") <> "" Then
                                            newInvoiceRow.Account = nodeContent(rs2("str_data"), "row[" & newI & "]/str_account_number", "")
                                            entries3.Add("Account: " & nodeContent(rs2("str_data"), "row[" & newI & "]/str_account_number", ""))
                                        End If

                                        '-------------------------------------------------------------------
                                        If nodeContent(rs2("str_data"), "row[" & newI & "]/str_account_text", "") <> "" Then
                                            newInvoiceRow.AccountDescription = nodeContent(rs2("str_data"), "row[" & newI & "]/str_account_text", "")
                                            entries3.Add("AccountDescription: " & nodeContent(rs2("str_data"), "row[" & newI & "]/str_account_text", ""))
                                        End If
                                        '-------------------------------------------------------------------
                                        If nodeContent(rs2("str_data"), "row[" & newI & "]/str_profit_centre", "") <> "" Then
                                            newInvoiceRow.CostCenter = nodeContent(rs2("str_data"), "row[" & newI & "]/str_profit_centre", "")
                                            entries3.Add("CostCenter: " & nodeContent(rs2("str_data"), "row[" & newI & "]/str_profit_centre", ""))
                                        End If
                                        '------------------------------------
                                        If nodeContent(rs2("str_data"), "row[" & newI & "]/str_project", "") <> "" Then
                                            newInvoiceRow.Project = nodeContent(rs2("str_data"), "row[" & newI & "]/str_project", "")
                                            entries3.Add("Project: " & nodeContent(rs2("str_data"), "row[" & newI & "]/str_project", ""))
                                        End If
                                        '------------------------------------
                                        If nodeContent(rs2("str_data"), "row[" & newI & "]/dec_amount", "") <> "" Then
                                            ' The amount is converted with CDec under the current
                                            ' culture and turned back to text with a point; for
                                            ' example, "1500,75" under a comma culture is sent as
                                            ' 1500.75.
                                            Dim amount As String = CDec(nodeContent(rs2("str_data"), "row[" & newI & "]/dec_amount", ""))
                                            newInvoiceRow.Total = Replace(amount, ",", ".")
                                            entries3.Add("Total: " & Replace(amount, ",", "."))
                                        End If

                                        '-------------------------------------

                                        If isAccrualRow = False And nodeContent(rs2("str_data"), "row[" & newI & "]/int_insertspcs", "") = "1" Then
                                            ' A row goes on the invoice only when it is not an
                                            ' accrual row and its int_insertspcs is "1". Other
                                            ' rows are built but left off, though an accrual row's
                                            ' project and cost centre still feed the accrual's
                                            ' debit row below.
                                            newInvoice.SupplierInvoiceRows.Add(newInvoiceRow)
                                            entries2.Add(Join(entries3.ToArray(), vbCrLf))
                                        End If

                                        entries2.Add("ROW END")
                                    Catch ex As Exception
                                        Dim strError = "Error on adding rows - externalSyncObjecttypeSupplierinvoice: " & Join(entries2.ToArray(), vbCrLf)
                                        HandleSynkException(entry, strError)
                                        Throw New Exception(strError, ex)
                                    End Try
                                    ' The accrual object is built now but sent only after the
                                    ' invoice call, because it must carry the invoice's given
                                    ' number.
                                    If isAccrualRow Then

                                        log("Create accrual")
                                        Dim amount As String = CDec(nodeContent(rs2("str_data"), "row[" & newI & "]/dec_amount", ""))

                                        '-----------------------------------------------

                                        requestedAccrual = New SupplierInvoiceAccrual
                                        ' The counter account becomes the accrual account, and the
                                        ' row's own account becomes the cost account.
                                        requestedAccrual.AccrualAccount = strAccAcount
                                        requestedAccrual.CostAccount = nodeContent(rs2("str_data"), "row[" & newI & "]/str_account_number", "")
                                        requestedAccrual.Description = String.Format("Periodisering av leverantörsfaktura {0}", newInvoice.GivenNumber)
                                        requestedAccrual.StartDate = strAccStartDate
                                        requestedAccrual.Times = strAccMonths

                                        ' The end date is the start plus the month count, minus
                                        ' one day, parsed under the current culture. For example,
                                        ' a start on the 1st with 12 months ends on the last day
                                        ' of the twelfth month.
                                        Dim invoiceStartDate As Date = Date.Parse(strAccStartDate)
                                        invoiceStartDate = invoiceStartDate.AddMonths(strAccMonths)
                                        requestedAccrual.EndDate = invoiceStartDate.AddDays(-1)

                                        ' The accrual is spread monthly; Times carries the month
                                        ' count as given.
                                        requestedAccrual.Period = SupplierInvoiceAccrualConnector.Period.month
                                        requestedAccrual.Total = Replace(amount, ",", ".")

                                        entries2.AddRange(New List(Of String) From {
                                            "ACCRUAL START",
                                            String.Format("AccrualAccount: {0}", requestedAccrual.AccrualAccount),
                                            String.Format("CostAccount: {0}", requestedAccrual.CostAccount),
                                            String.Format("Description: {0}", requestedAccrual.Description),
                                            String.Format("EndDate: {0}", requestedAccrual.EndDate),
                                            String.Format("SupplierInvoiceNumber: {0}", requestedAccrual.SupplierInvoiceNumber),
                                            String.Format("Period: {0}", requestedAccrual.Period),
                                            String.Format("Total: {0}", Replace(amount, ",", "."))
                                        })

                                        ' The amount per period is the total divided by the month
                                        ' count; for example, 12000 over 12 months gives 1000.
                                        ' That figure is the debit on the cost account and the
                                        ' credit on the accrual account.
                                        Dim acpperiod = CDbl(amount) / Integer.Parse(strAccMonths)
                                        Try
                                            log("Create Accrual Rows")
                                            Dim acpDebitRow As New SupplierInvoiceAccrualRow()
                                            ' The debit row reuses the project and cost centre
                                            ' just set on the invoice row, so it follows the row's
                                            ' own str_project and str_profit_centre.
                                            acpDebitRow.Project = newInvoiceRow.Project
                                            acpDebitRow.CostCenter = newInvoiceRow.CostCenter
                                            acpDebitRow.Account = requestedAccrual.CostAccount
                                            acpDebitRow.Credit = 0
                                            acpDebitRow.Debit = Replace(acpperiod, ",", ".")

                                            Dim acpCreditRow As New SupplierInvoiceAccrualRow()

                                            ' The credit row takes the counter project and counter
                                            ' cost centre only when they are given, and otherwise
                                            ' leaves them unassigned.
                                            Dim strAccCounterProject = nodeContent(rs2("str_data"), "row[" & newI & "]/str_accrual_counter_project", "")
                                            If strAccCounterProject <> "" Then
                                                acpCreditRow.Project = strAccCounterProject
                                            End If

                                            Dim strAccCounterKR = nodeContent(rs2("str_data"), "row[" & newI & "]/str_accrual_counter_profitcentre_code", "")
                                            If strAccCounterKR <> "" Then
                                                acpCreditRow.CostCenter = strAccCounterKR
                                            End If


                                            acpCreditRow.Account = requestedAccrual.AccrualAccount
                                            acpCreditRow.Credit = Replace(acpperiod, ",", ".")
                                            acpCreditRow.Debit = 0

                                            entries2.AddRange(New List(Of String) From {
                                                String.Format("RowDebitAccount: {0}", acpDebitRow.Account),
                                                String.Format("RowDebitCredit: {0}", acpDebitRow.Credit),
                                                String.Format("RowDebitDebit: {0}", acpDebitRow.Debit),
                                                String.Format("RowCreditAccount: {0}", acpCreditRow.Account),
                                                String.Format("RowCretidCredit: {0}", acpCreditRow.Credit),
                                                String.Format("RowCreditDebit: {0}", acpCreditRow.Debit),
                                                "ACCRUAL END"
                                            })

                                            requestedAccrual.SupplierInvoiceAccrualRows.Add(acpCreditRow)
                                            requestedAccrual.SupplierInvoiceAccrualRows.Add(acpDebitRow)

                                            If accrualConnector.HasError Then
                                                Throw New Exception(String.Format("Error on createing accrual on supplierinvoice {0} - {1}, {2}, {3}", newInvoice.GivenNumber, accrualConnector.Error.Code, accrualConnector.Error.Message, accrualConnector.Error.[Error]))
                                            End If

                                        Catch ex As Exception
                                            Dim strError = String.Format("Error on createing accrual on supplierinvoice {0}", newInvoice.GivenNumber)
                                            HandleSynkException(entry, strError)
                                            Throw New Exception(strError, ex)
                                        End Try


                                        log("Done with accrual")
                                    End If

                                Next

                                '-----------------
                            End If
                        End If

                        ' The trace is appended before any service call, so the failure handler
                        ' still saves it when the create, update, cancel or later steps fail.
                        strOrigDebug &= Join(entries2.ToArray(), vbCrLf)
                        Dim finalInvoice As SupplierInvoice = Nothing
                        Dim updateInvoiceFlag As Boolean = If(IsDBNull(rs2("str_updateid")), False, True)

                        ' Exactly one action runs. Status 4 cancels by the given number and leaves
                        ' finalInvoice as Nothing; otherwise task 1 updates and any other task
                        ' creates. The third arm is reached only when str_parameter9 is "1" and
                        ' the status is 3.
                        If nodeContent(rs2("str_data"), "int_status", vbNullChar) = "4" Then
                            supplierConnector.Cancel(newInvoice.GivenNumber)
                        ElseIf useGivenNumber <> "1" Then
                            If rs2("int_task") = 1 Then
                                finalInvoice = supplierConnector.Update(newInvoice)
                            Else
                                finalInvoice = supplierConnector.Create(newInvoice)
                            End If
                        ElseIf nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Then
                            If rs2("int_task") = 1 Then
                                finalInvoice = supplierConnector.Update(newInvoice)
                            Else
                                finalInvoice = supplierConnector.Create(newInvoice)
                            End If
                        End If

                        ' When str_updateid supplied no given number, the number returned by the
                        ' service is copied back, so the accrual and the write-back use it.
                        If newInvoice.GivenNumber = "" Then
                            newInvoice.GivenNumber = finalInvoice.GivenNumber
                        End If

                        ' The accrual is tied to the invoice through SupplierInvoiceNumber, so it
                        ' can be created only now that the invoice has a given number.
                        If requestedAccrual IsNot Nothing Then
                            requestedAccrual.SupplierInvoiceNumber = newInvoice.GivenNumber
                            accrualConnector.Create(requestedAccrual)
                            If accrualConnector.HasError Then
                                Dim strError = String.Format("Error on createing accrual on supplierinvoice {0} - {1}, {2}", newInvoice.GivenNumber, accrualConnector.Error.Code, accrualConnector.Error.Message)
                                HandleSynkException(entry, strError)
                                Throw New Exception(strError)
                            End If

                        End If

                        ' Supplier connector errors are only logged here. Whether they stop the
                        ' export is decided after the attachment and bookkeeping steps.
                        If supplierConnector.HasError Then
                            log(String.Format("Error on Insert / Update supplierinvoice: ({0}) - {1}", supplierConnector.Error.Code, supplierConnector.Error.Message))
                        End If

                        Dim fileConnector As New SupplierInvoiceFileConnectionConnector()
                        fileConnector.RequestXml = True
                        fileConnector.ResponseXml = True


                        Dim archivedFile As File = Nothing
                        'Hämta binary data och appenda

                        If rs2("int_task") = 0 AndAlso finalInvoice IsNot Nothing AndAlso finalInvoice.GivenNumber IsNot Nothing Then
                            ' The PDF is attached only on a create (task 0) that returned a given
                            ' number. Every throw in this Try ends in the Catch below, which only
                            ' logs, so a failed attachment never fails the export, although
                            ' HandleSynkException still runs for the upload and link errors.
                            Try
                                Dim reader As SqlDataReader
                                ' The PDF bytes are read from supplierinvoice.bin_invoice for the
                                ' record named by int_writebackid, which is passed as a parameter.
                                Dim selectCommand As New SqlCommand("select bin_invoice from supplierinvoice where id = @id", conn3)
                                selectCommand.Parameters.AddWithValue("@id", rs2("int_writebackid").ToString.Trim)
                                reader = selectCommand.ExecuteReader
                                ' The temporary file name carries the given number, for example,
                                ' supplierinvoice_123.pdf under TEMP_FOLDER.
                                Dim filepath = String.Concat(TEMP_FOLDER, "/supplierinvoice_", finalInvoice.GivenNumber, ".pdf")

                                Try
                                While reader.Read
                                    Dim bin As Byte() = CType(reader("bin_invoice"), Byte())
                                    ' File.Create truncates an existing file, so each result row
                                    ' rewrites the file from the start.
                                    Dim str1 As System.IO.FileStream = System.IO.File.Create(filepath)
                                    str1.Write(bin, 0, bin.Length)
                                    str1.Close()
                                End While
                                Finally
                                    ' The reader is closed before anything else runs on conn3. A
                                    ' SqlConnection allows only one open reader unless multiple
                                    ' active result sets are enabled, so the later writes on conn3
                                    ' depend on this close.
                                    reader.Close()
                                End Try

                                ' The file goes into the root folder named by
                                ' ArchiveConnector.RootFolder.InkomnaFakturor. A file connection
                                ' then links the archived file's id to the invoice's given number.
                                Dim supplierInvoiceArchive As Folder = archiveConnector.Find(ArchiveConnector.RootFolder.InkomnaFakturor)

                                archivedFile = archiveConnector.UploadFile(filepath, supplierInvoiceArchive.Id)

                                If archiveConnector.HasError Then
                                    Dim strError = "Error on upploading file/pdf data - externalSyncObjecttypeSupplierinvoice: " & archiveConnector.Error.Message.ToString
                                    HandleSynkException(entry, strError)
                                    Throw New Exception(strError)
                                End If


                                Dim supplierInvoiceFile As New SupplierInvoiceFileConnection()

                                supplierInvoiceFile.FileId = archivedFile.Id
                                supplierInvoiceFile.SupplierInvoiceNumber = finalInvoice.GivenNumber

                                fileConnector.Create(supplierInvoiceFile)

                                ' The temporary file is deleted right after the link call, before
                                ' the link result is checked.
                                System.IO.File.Delete(filepath)

                                If fileConnector.HasError Then
                                    'Kvitto eller leverantörsfaktura ?
                                    Dim strError = "Error on connecting pdf with invoice - externalSyncObjecttypeSupplierinvoice: " & fileConnector.Error.Message.ToString
                                    HandleSynkException(entry, strError)
                                    Throw New Exception(strError)
                                End If
                            Catch ex As Exception
                                log(String.Format("Error on adding file/pdf data - {0} - {1} - externalSyncObjecttypeSupplierinvoice: {2}", ex.Message, ex.InnerException?.Message, Join(entries2.ToArray(), vbCrLf)))
                            End Try


                        End If

                        'Bokfoer faktura om det är ni statusar
                        If rs1("str_parameter10") = "1" And nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Then
                            ' Bookkeeping runs when str_parameter10 is "1" and the status is 3.
                            ' With str_parameter9 = "1", this is the same status that created or
                            ' updated the invoice above.
                            supplierConnector.Bookkeep(finalInvoice.GivenNumber)
                        End If

                        'Hard error unless invoice not are due for Payment = 2000755, wariningen for that
                        If supplierConnector.HasError AndAlso (supplierConnector.Error.Code <> "2000755" And supplierConnector.Error.Code <> "2000416" Or nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3") Then
                            ' And binds tighter than Or in the test above. For status 3, any
                            ' supplier connector error fails the export; for other statuses,
                            ' errors with code 2000755 or 2000416 are let through and the export
                            ' completes.
                            Dim strError = String.Format("ERROR with code {0} (type response) Fortnox 3 export externalSyncObjecttypeSupplierinvoice: {1}{2}{3}", supplierConnector.Error.Code, supplierConnector.Error.Message, vbCrLf, strOrigDebug)
                            HandleSynkException(entry, strError)
                            Throw New Exception(strError)
                        End If
                        If nodeContent(rs2("str_data"), "int_status", vbNullChar) = "4" Then
                            ' A cancel has no response invoice, so its number is the given number
                            ' taken from str_updateid.
                            lngNewExtID = newInvoice.GivenNumber
                        Else
                            lngNewExtID = finalInvoice.GivenNumber
                        End If
                    End If

                ' Parses str_data with the same syncdata wrapper as the invoice check, but without
                ' a local Try, so malformed data goes to the outer catch. Descendants with an
                ' empty namespace matches only elements that have no namespace.
                Case 6 ' AccrualObjekt

                    log("Enter Accrual export")

                    Dim sCredentials As String = rs1("str_parameter2")
                    Dim sClientSecret As String = rs1("str_parameter1")
                    ConnectionCredentials.AccessToken = sCredentials
                    ConnectionCredentials.ClientSecret = sClientSecret

                    Dim xmlDoc = XDocument.Parse(String.Format("<syncdata>{0}</syncdata>", rs2("str_data")))
                    Dim dateStart = xmlDoc.Descendants(XName.Get("time_acrual_start_date", ""))
                    Dim numberOfMonths = xmlDoc.Descendants(XName.Get("int_accrual_months", ""))
                    Dim strAccountFromInvoice = xmlDoc.Descendants(XName.Get("str_accrual_counter_account", ""))

                    Dim rowIndex = xmlDoc.Descendants(XName.Get("int_rownumber", ""))

                    Dim invoiceNumber = xmlDoc.Descendants(XName.Get("str_invoice_number", ""))

                ' Suppliers are only ever created, never updated. Every field comes from a
                ' str_data node, and a missing node gives an empty string.
                Case 4 'Supplier

                    Dim sCredentials As String = rs1("str_parameter2")
                    Dim sClientSecret As String = rs1("str_parameter1")
                    ConnectionCredentials.AccessToken = sCredentials
                    ConnectionCredentials.ClientSecret = sClientSecret
                    '-------------------------------------------------------------
                    Dim supplierConnector = New SupplierConnector()
                    supplierConnector.RequestXml = True
                    supplierConnector.ResponseXml = True

                    ' str_number is the SupplierNumber; str_organisation_number the OrganisationNumber.
                    Dim supplierNumber As String = nodeContent(rs2("str_data"), "str_number", "")


                    Dim newSupplier As New Supplier()

                    newSupplier.SupplierNumber = supplierNumber
                    newSupplier.Name = nodeContent(rs2("str_data"), "str_name", "")
                    newSupplier.BG = nodeContent(rs2("str_data"), "str_bgiro", "")
                    newSupplier.PG = nodeContent(rs2("str_data"), "str_pgiro", "")
                    newSupplier.Phone1 = nodeContent(rs2("str_data"), "str_telephone", "")
                    newSupplier.Phone2 = nodeContent(rs2("str_data"), "str_telephone2", "")
                    newSupplier.OrganisationNumber = nodeContent(rs2("str_data"), "str_organisation_number", "")
                    newSupplier.VisitingAddress = nodeContent(rs2("str_data"), "str_mailing_address", "")
                    newSupplier.ZipCode = nodeContent(rs2("str_data"), "str_zipcode", "")
                    newSupplier.City = nodeContent(rs2("str_data"), "str_city", "")
                    newSupplier.WWW = nodeContent(rs2("str_data"), "str_www", "")
                    newSupplier.Email = nodeContent(rs2("str_data"), "str_email", "")


                    Dim createCustomerResponse As Supplier

                    Try
                        ' The response's SupplierNumber, not the requested one, becomes
                        ' lngNewExtID below.
                        createCustomerResponse = supplierConnector.Create(newSupplier)

                    Catch ex As Exception
                        ' The message is built from supplierConnector.Error instead of from the
                        ' exception, and the original exception is not attached as the inner
                        ' exception.
                        Dim strError = "ERROR/WARNING with code " & supplierConnector.Error.Code & " (type response) Fortnox 3 export externalSyncObjecttypeSupplier: " & supplierConnector.Error.Message
                        HandleSynkException(entry, strError)
                        Throw New Exception(strError)
                    End Try

                    If supplierConnector.HasError Then
                        ' Nothing is appended to strOrigDebug in this branch, so the debug part of
                        ' this message, and the saved str_debugdata, are empty.
                        Dim strError = String.Format("ERROR FN3 supplier insert/update {0} : {1} : {2}", supplierConnector.Error.Code.ToString, supplierConnector.Error.Message.ToString, strOrigDebug)
                        HandleSynkException(entry, strError)
                        Throw New Exception(strError)
                    End If


                    lngNewExtID = createCustomerResponse.SupplierNumber

                    ' The supplier number is written onto this external_sync row's own
                    ' int_writebackid, not onto a linked record.
                    query = New SqlCommand("update external_sync set int_writebackid = @writebackid where id = @id", conn3)
                    query.Parameters.AddWithValue("@writebackid", lngNewExtID)
                    query.Parameters.AddWithValue("@id", rs2("id"))
                    query.ExecuteNonQuery()

                Case 8  'Tidrapport

                    ' Time reports are exported only when str_parameter12 is "1"; otherwise this
                    ' case does nothing and the row is still marked completed. lngNewExtID is
                    ' reset so that a run without vouchers writes "0" below.
                    If CStr(rs1("str_parameter12")) = "1" Then
                        lngNewExtID = 0

                        Dim sCredentials As String = rs1("str_parameter2")
                        Dim sClientSecret As String = rs1("str_parameter1")
                        ConnectionCredentials.AccessToken = sCredentials
                        ConnectionCredentials.ClientSecret = sClientSecret
                        '-------------------------------------------------------------
                        Dim voucherConnector As New VoucherConnector()
                        voucherConnector.RequestXml = True
                        voucherConnector.ResponseXml = True

                        If sync_debug Then
                            log("Entry type is TIMEREPORT")
                        End If

                        ' Maps a sign to the project a voucher is booked on: -1 reverses an
                        ' earlier posting and 1 posts the current one. With no key present, no
                        ' voucher is made.
                        Dim projectsBySign As New Dictionary(Of Integer, String)

                        ' Only a change of status or project produces postings, and status 1 is
                        ' the posted state. Previous 1 and current not 1 reverses on the current
                        ' project. Previous and current both 1, so the project changed, reverses
                        ' on the previous project and posts on the new one. Current 1 after
                        ' another status only posts. Neither status 1 posts nothing.
                        If toSQLint(nodeContent(rs2("str_data"), "int_status_previous", "")) <> toSQLint(nodeContent(rs2("str_data"), "int_status", "")) Or
                            nodeContent(rs2("str_data"), "str_project_previous", "") <> nodeContent(rs2("str_data"), "str_project", "") Then
                            If toSQLint(nodeContent(rs2("str_data"), "int_status_previous", "")) = 1 And toSQLint(nodeContent(rs2("str_data"), "int_status", "")) <> 1 Then
                                projectsBySign(-1) = nodeContent(rs2("str_data"), "str_project", "")
                            ElseIf toSQLint(nodeContent(rs2("str_data"), "int_status_previous", "")) = 1 And toSQLint(nodeContent(rs2("str_data"), "int_status", "")) = 1 Then
                                projectsBySign(-1) = nodeContent(rs2("str_data"), "str_project_previous", "")
                            End If
                            If toSQLint(nodeContent(rs2("str_data"), "int_status", "")) = 1 Then
                                projectsBySign(1) = nodeContent(rs2("str_data"), "str_project", "")
                            End If
                        End If

                        ' One voucher per entry, each with its own trace block. lngNewExtID ends
                        ' as the number of the last voucher created in this loop.
                        For Each postEntry As KeyValuePair(Of Integer, String) In projectsBySign
                            Dim entries2 As New List(Of String)
                            Dim sign As Integer = postEntry.Key
                            entries2.Add(IIf(sign = 1, "PLUS POST", "MINUS POST"))
                            Dim projectNo As String = postEntry.Value

                            Dim newVoucher As New FortnoxAPILibrary.Voucher()
                            ' The description combines the report's id node and its salesman. The
                            ' voucher series comes from str_parameter11.
                            newVoucher.Description = "Tidrapport " & nodeContent(rs2("str_data"), "id", "") & ", " & nodeContent(rs2("str_data"), "str_salesman", "")
                            entries2.Add("Description: " & newVoucher.Description)
                            newVoucher.TransactionDate = nodeContent(rs2("str_data"), "time_date", "")
                            entries2.Add("TransactionDate: " & newVoucher.TransactionDate)
                            newVoucher.VoucherSeries = rs1("str_parameter11")
                            entries2.Add("VoucherSeries: " & newVoucher.VoucherSeries)

                            Dim voucherRows As New List(Of FortnoxAPILibrary.VoucherRow)

                            ' Picks one cost-centre rule from timereportvoucher_condition, where
                            ' each criterion matches either the report's value or a null wildcard,
                            ' with the values embedded as integers from toSQLint. SQL Server sorts
                            ' NULL first in ascending order, so among matching rules, a null in an
                            ' earlier order column wins over a specific value.
                            Dim conditionReader As SqlDataReader = New SqlCommand("select top 1 str_profitcentre_debit, str_profitcentre_credit " & vbCrLf &
                                "from timereportvoucher_condition with(nolock) " & vbCrLf &
                                "where (" & vbCrLf &
                                "int_workorder_office = " & toSQLint(nodeContent(rs2("str_data"), "int_office", "")) & " " & vbCrLf &
                                "or int_workorder_office is null " & vbCrLf &
                                ") and (" & vbCrLf &
                                "int_workorder_project1 = " & toSQLint(nodeContent(rs2("str_data"), "int_project1", "")) & " " & vbCrLf &
                                "or int_workorder_project1 is null " & vbCrLf &
                                ") and (" & vbCrLf &
                                "int_workorder_ordertype = " & toSQLint(nodeContent(rs2("str_data"), "int_ordertype", "")) & " " & vbCrLf &
                                "or int_workorder_ordertype is null " & vbCrLf &
                                ") and (" & vbCrLf &
                                "int_salesman_office = " & toSQLint(nodeContent(rs2("str_data"), "int_salesman_office", "")) & " " & vbCrLf &
                                "or int_salesman_office is null " & vbCrLf &
                                ") and (" & vbCrLf &
                                "int_salesman_category = " & toSQLint(nodeContent(rs2("str_data"), "int_salesman_category", "")) & " " & vbCrLf &
                                "or int_salesman_category is null " & vbCrLf &
                                ") " & vbCrLf &
                                "order by int_workorder_office, int_workorder_project1, int_workorder_ordertype, int_salesman_office, int_salesman_category", conn3).ExecuteReader

                            Try
                            ' With no matching rule there are no voucher rows, and the post is
                            ' skipped with a note in the debug text.
                            If conditionReader.Read Then
                                For rowIndex As Object = 0 To occurrences(rs2("str_data"), "<row>") - 1
                                    ' A row contributes only when both the account and the counter
                                    ' account are present.
                                    If nodeContent(rs2("str_data"), "row[" & rowIndex & "]/str_voucher_account", "") <> "" And
                                        nodeContent(rs2("str_data"), "row[" & rowIndex & "]/str_voucher_counteraccount", "") <> "" Then

                                        ' Points become commas before Double.Parse under the
                                        ' current culture, so "1.5" is read as one and a half only
                                        ' where the comma is the decimal separator. An empty node
                                        ' makes Parse throw, and the outer catch then aborts the
                                        ' export.
                                        Dim price As Double = Double.Parse(Replace(nodeContent(rs2("str_data"), "row[" & rowIndex & "]/dec_pricebuy", ""), ".", ","))
                                        Dim quantity As Double = Double.Parse(Replace(nodeContent(rs2("str_data"), "row[" & rowIndex & "]/dec_quantity", ""), ".", ","))

                                        ' Rows worth zero are skipped. Each remaining row yields a
                                        ' balanced pair: one line on the account and one on the
                                        ' counter account.
                                        If quantity * price <> 0 Then
                                            For Each side As String In {"debit", "credit"}
                                                entries2.Add("ROW START")
                                                Dim newVoucherRow As New FortnoxAPILibrary.VoucherRow()
                                                newVoucherRow.Account = nodeContent(rs2("str_data"), "row[" & rowIndex & "]/" & IIf(side = "debit", "str_voucher_account", "str_voucher_counteraccount"), "")
                                                entries2.Add("Account: " & newVoucherRow.Account)
                                                newVoucherRow.TransactionInformation = nodeContent(rs2("str_data"), "row[" & rowIndex & "]/str_name", "")
                                                entries2.Add("TransactionInformation: " & newVoucherRow.TransactionInformation)

                                                ' The amount is sign × (1 on the account side, -1 on
                                                ' the counter side) × quantity × price, and its sign
                                                ' picks the column. For example, quantity 2 at 150
                                                ' on a plus post debits the account 300 and credits
                                                ' the counter account 300; a minus post swaps the
                                                ' columns.
                                                Dim rowAmount As Object = sign * IIf(side = "debit", 1, -1) * quantity * price
                                                If rowAmount > 0 Then
                                                    newVoucherRow.Debit = Replace(Math.Abs(rowAmount), ",", ".")
                                                    newVoucherRow.Credit = 0
                                                Else
                                                    newVoucherRow.Debit = 0
                                                    newVoucherRow.Credit = Replace(Math.Abs(rowAmount), ",", ".")
                                                End If
                                                entries2.Add("Debit: " & newVoucherRow.Debit)
                                                entries2.Add("Credit: " & newVoucherRow.Credit)

                                                ' Only the account side carries the project. The
                                                ' cost centres come from the chosen rule: its debit
                                                ' centre on the account side and its credit centre
                                                ' on the counter side.
                                                If side = "debit" Then
                                                    newVoucherRow.CostCenter = conditionReader("str_profitcentre_debit")
                                                    entries2.Add("CostCenter: " & newVoucherRow.CostCenter)
                                                    newVoucherRow.Project = projectNo
                                                    entries2.Add("Project: " & newVoucherRow.Project)
                                                Else
                                                    newVoucherRow.CostCenter = conditionReader("str_profitcentre_credit")
                                                    entries2.Add("CostCenter: " & newVoucherRow.CostCenter)
                                                End If

                                                voucherRows.Add(newVoucherRow)
                                                entries2.Add("ROW END")
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                            Finally
                            ' Closed before the voucher call and before the next iteration's
                            ' command on conn3, which could not run while this reader was open
                            ' unless multiple active result sets are enabled.
                            conditionReader.Close()
                            End Try

                            strOrigDebug &= Join(entries2.ToArray(), vbCrLf)

                            ' A post with no qualifying rows sends nothing and leaves lngNewExtID
                            ' unchanged.
                            If voucherRows.Count > 0 Then
                                newVoucher.VoucherRows = voucherRows
                                Dim createdVoucher As FortnoxAPILibrary.Voucher
                                Try
                                    ' The exception text here includes the stack trace but drops
                                    ' the original as the inner exception.
                                    createdVoucher = voucherConnector.Create(newVoucher)
                                Catch ex As Exception
                                    Dim strError = String.Format("ERROR on Fortnox 3 externalSyncObjecttypeTimereport with error: {0}, {1} {2}", ex.Message, ex.InnerException?.Message, ex.StackTrace)
                                    HandleSynkException(entry, strError)
                                    Throw New Exception(strError)
                                End Try

                                If voucherConnector.HasError Then
                                    Dim strError = String.Format("ERROR FN3 voucher export {0} : {1} : {2}", voucherConnector.Error.Code.ToString, voucherConnector.Error.Message.ToString, strOrigDebug)
                                    HandleSynkException(entry, strError)
                                    Throw New Exception(strError)
                                End If

                                lngNewExtID = createdVoucher.VoucherNumber
                            Else
                                strOrigDebug &= vbCrLf & "NO LINES WITH COST OR NO MATCHING RULES, SKIPPING"
                            End If
                        Next

                        ' Stores the last voucher number, or "0" when none was created, as
                        ' str_updateid on this external_sync row.
                        query = New SqlCommand("update external_sync set str_updateid = @updateid where id = @id", conn3)
                        query.Parameters.AddWithValue("@updateid", CStr(lngNewExtID))
                        query.Parameters.AddWithValue("@id", rs2("id"))
                        query.ExecuteNonQuery()
                    End If

            End Select

            ' A write-back to the source record happens only when the row has an int_writebackid.
            ' Invoices update preinvoice, supplier invoices update supplierinvoice, and projects
            ' write nothing here.
            If Not IsDBNull(rs2("int_writebackid")) Then
                Select Case rs2("int_objecttype")
                    Case 2

                        ' Stores the invoice's document number and clears any earlier export error
                        ' on the preinvoice.
                        query = New SqlCommand("update preinvoice set int_documentno = @documentno, str_exporterror = '' where id = @id", conn3)
                        query.Parameters.AddWithValue("@documentno", lngNewExtID)
                        query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                        query.ExecuteNonQuery()

                    Case 3

                        Dim strStatus As String = ""
                        ' Status 3 exports also set the supplierinvoice status to 3. Other
                        ' statuses only store the number, which for a cancel is the given number
                        ' from str_updateid.
                        If nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Then
                            strStatus = "update supplierinvoice set int_status = " & 3 & ", int_documentno = @documentno, str_exporterror = '' where id = @id"
                        Else
                            strStatus = "update supplierinvoice set int_documentno = @documentno, str_exporterror = '' where id = @id"
                        End If

                        'Handle possibl supplierinvoices casted to customer invoices
                        query = New SqlCommand(strStatus, conn3)
                        query.Parameters.AddWithValue("@documentno", lngNewExtID)
                        query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                        query.ExecuteNonQuery()

                    Case 1

                End Select
            End If

            ' Stamps time_completed with the server clock from getdate() and saves the trace.
            ' Object types with no case above also reach this point.
            log("Completed processing external_sync.id: " & id)
            query1 = "update external_sync set time_completed = getdate(), str_debugdata = @debugdata where id = @id"
            query = New SqlCommand(query1, conn3)
            query.Parameters.AddWithValue("@debugdata", strOrigDebug)
            query.Parameters.AddWithValue("@id", id)
            query.ExecuteNonQuery()

            If sync_debug Then
                log("Completed processEntry")
            End If

        Catch ex As Exception
            ' Nothing is rethrown from here; the failure is logged and stored on the sync row
            ' instead.
            log("Aborted processing external_sync.id: " & id)
            log(String.Format("{0} - {1}", ex.ToString, ex.InnerException?.Message))
            Try
                Dim query3 As String = "update external_sync set str_error = @error, str_debugdata = @debugdata where id = @id"
                query = New SqlCommand(query3, conn3)
                ' Err.Description holds the message of the exception just caught. For branch
                ' errors, that is the wrapped text that includes the field trace.
                query.Parameters.AddWithValue("@error", Err.Description)
                query.Parameters.AddWithValue("@debugdata", strOrigDebug)
                query.Parameters.AddWithValue("@id", id)
                query.ExecuteNonQuery()

                If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 2 Then
                    log("Setting exporterror on preinvoice with id " & rs2("int_writebackid"))
                    Dim strQuery As String = "update preinvoice set str_exporterror = @error where id = @id"
                    query = New SqlCommand(strQuery, conn3)
                    ' Only the first 255 characters of the error are stored on the preinvoice; the
                    ' supplierinvoice update below does the same.
                    query.Parameters.AddWithValue("@error", Left(Err.Description, 255))
                    query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                    query.ExecuteNonQuery()
                End If
                If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 3 Then
                    log("Setting exporterror and status on supplierinvoice with id " & rs2("int_writebackid"))
                    ' Rolls the supplier invoice status back: 2 without a document number becomes
                    ' 1, 3 becomes 6, and any other status stays, using the codes listed in the
                    ' int_status comment above.
                    query = New SqlCommand("update supplierinvoice set str_exporterror = @error, " &
                                           "int_status = (case when int_status = " & 2 & " and isnull(int_documentno, 0) = 0 then " & 1 &
                                           " when int_status = " & 3 & " then " & 6 &
                                           " else int_status end) where id = @id", conn3)
                    query.Parameters.AddWithValue("@error", Left(Err.Description, 255))
                    query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                    query.ExecuteNonQuery()
                End If
            Catch ex2 As Exception
                ' A failure while recording the error is only logged, so the method still reaches
                ' syncStatus.
                log(ex2.ToString())
            End Try
        End Try

        ' Set after success and after a handled failure alike; only the early return for customer
        ' updates skips it.
        syncStatus = True


    End Sub

End Module
