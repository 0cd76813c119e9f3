' Sends one pending sync entry, held in the module-level rs2 record with settings from rs1, to
' Fortnox: a customer, project, invoice, supplier invoice or supplier, chosen by int_objecttype.
' Each branch reads values out of the entry's str_data through nodeContent, builds an XML request
' with VB XML literals and posts it through FNRequestSet. It then takes the new object number from
' the response. That number can be written back to preinvoice or supplierinvoice, and the
' external_sync row is marked completed with the request XML kept as debug data. Any exception
' lands in one Catch block, which stores the error on external_sync and, for invoices and supplier
' invoices, on the source row.
Imports System.Data.SqlClient

Partial Module MelroroFortnox

    ''' <summary>
    ''' Works only on shared module state: rs2 must hold the current external_sync entry and rs1 the
    ''' settings row, conn3 and conn4 must be open, and id must be the entry's key. The order is
    ''' fixed: build the request, send it, read the object number, write it back, then mark the
    ''' entry completed. An early Exit Sub for int_task 1 skips the completion update and the final
    ''' syncStatus assignment.
    ''' </summary>
    Sub processEntryFortnox()

        ' Collects each request XML as it is built. The entry is stored with this as str_debugdata
        ' on success and on failure, so a failed entry still shows what was sent.
        Dim syncresult = ""

        ' Object number from the Fortnox response, later written back as int_documentno. It keeps
        ' its default 0 when a branch sends nothing, for example a supplier invoice that is not
        ' sent.
        Dim objno As Integer

        Dim sqlstr As Object

        Try

            If sync_debug Then log("Entering processEntryFortnox")

            ' INSERT / UPDATE
            Select Case rs2("int_objecttype")

                ' For customers, int_task 1 exits at once, so the entry is left without
                ' time_completed.
                Case 0        ' customer

                    If sync_debug Then log("Entry type is CUSTOMER")
                    If rs2("int_task") = 1 Then
                        If sync_debug Then log("Customers are only inserted")
                        Exit Sub
                    End If

                    ' The id comes from str_updateid, and a DB null becomes "". Because empty
                    ' values are filtered out of the XML below, a customer with no update id is
                    ' sent with no id element at all.
                    Dim xdoc As XDocument

                    ' look for existing customer object no
                    Dim co As String = If(IsDBNull(rs2("str_updateid")), "", rs2("str_updateid"))

                    ' create fields
                    Dim fields As New Dictionary(Of String, String) From {
                        {"id", co},
                        {"name", nodeContent(rs2("str_data"), "str_assigner", "")},
                        {"address", nodeContent(rs2("str_data"), "str_invoice_address1", "")},
                        {"address2", nodeContent(rs2("str_data"), "str_invoice_address2", "")},
                        {"zip", nodeContent(rs2("str_data"), "str_invoice_postcode", "")},
                        {"city", nodeContent(rs2("str_data"), "str_invoice_city", "")},
                        {"custno", "getNEXTCUSTNO"},
                        {"orgno", nodeContent(rs2("str_data"), "str_corporateno", "")},
                        {"phone", nodeContent(rs2("str_data"), "str_invoice_phone", "")},
                        {"fax", nodeContent(rs2("str_data"), "str_invoice_fax", "")},
                        {"email", nodeContent(rs2("str_data"), "str_invoice_email", "")},
                        {"phone2", nodeContent(rs2("str_data"), "str_invoice_mobile", "")}
                    }


                    ' create data XElement fields
                    Dim data = New Dictionary(Of String, String)
                    data.Add("id", "")

                    ' Only pairs with a non-empty value become child elements of contact, each
                    ' named after its key, in the order the dictionary was filled. The literal
                    ' "getNEXTCUSTNO" is always non-empty, so it is always sent as custno.
                    xdoc = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                           <contact>
                               <%= From pair In fields
                                   Where Not pair.Value = ""
                                   Select <<%= pair.Key %>><%= pair.Value %></> %>
                           </contact>


                    ' The XML is added to syncresult before the request is made, so it is kept
                    ' even if the call or the parsing of the response throws.
                    syncresult &= xdoc.ToString()

                    ' set contact data in Fortnox
                    Dim r As XDocument = FNRequestSet(xdoc.ToString(), "set_contact", Nothing)

                    ' An error response is logged and passed to handleFNError. The code then goes
                    ' on to read the id from the same response, so if that element is missing the
                    ' failure ends up in the Catch block.
                    If "error".Equals(r.Root.Name.ToString) Then
                        log("ERROR externalSyncObjecttypeCustomer")
                        handleFNError(r.ToString(), "export")
                    End If

                    ' set objectnumber
                    objno = CInt(r.Root.Element("id").Value)

                    ' Nothing to log debugdata
                    If rs2("int_task") = 0 Then
                    End If

                ' Builds a project request. It has no int_task check, so inserts and updates take
                ' the same path.
                Case 1       ' project
                    ' handle fields
                    ' request xml
                    If sync_debug Then log("Entry type is PROJECT")

                    If sync_debug Then log("Setting fields")
                    ' A non-null str_updateid takes priority over str_project as the projectid
                    ' that is sent. For example, update id "P7" with str_project "Main" sends
                    ' projectid "P7".
                    Dim projectid As String = If(IsDBNull(rs2("str_updateid")), "", rs2("str_updateid"))
                    Dim status = 1 ' ongoing
                    ' An entry without a customer number is attached to the customer number held
                    ' in rs1's str_trashcustomerno setting.
                    Dim customerno As String = nodeContent(rs2("str_data"), "str_no", "")
                    If customerno = "" Then
                        customerno = rs1("str_trashcustomerno")
                    End If

                    Dim orderamount = CDec(0)
                    Dim amount = CDec(0)
                    ' A missing or unparsable int_price leaves orderamount at 0. A value that
                    ' parses, such as "1500", is sent as the order amount.
                    If Decimal.TryParse(nodeContent(rs2("str_data"), "int_price", ""), amount) Then
                        orderamount = amount
                    End If

                    Dim projectname = nodeContent(rs2("str_data"), "str_project", "")
                    If projectid <> "" Then projectname = projectid

                    ' status and orderamount are Integer and Decimal values and are converted to
                    ' strings when stored in this string dictionary. The start and end dates are
                    ' fixed values, not taken from the entry.
                    Dim fields = New Dictionary(Of String, String) From {
                        {"projectid", projectname},
                        {"projectname", nodeContent(rs2("str_data"), "str_workingsite", "")},
                        {"projectleader", nodeContent(rs2("str_data"), "str_manager_name", "")},
                        {"status", status},
                        {"startdate", "2010-01-01"},
                        {"enddate", "2030-12-31"},
                        {"orderhour", ""},
                        {"orderamount", orderamount},
                        {"comments", nodeContent(rs2("str_data"), "str_comment", "")}
                    }

                    Dim requestXdoc As XDocument

                    ' Unlike the customer request, every project element is written even when its
                    ' value is empty. Each project is sent with exactly one customers/customer
                    ' entry.
                    If fields("projectname") = "" Then

                        requestXdoc = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                                      <project>
                                          <projectid><%= fields("projectid") %></projectid>
                                          <projectname><%= fields("projectname") %></projectname>
                                          <projectleader><%= fields("projectleader") %></projectleader>
                                          <status><%= fields("status") %></status>
                                          <startdate><%= fields("startdate") %></startdate>
                                          <enddate><%= fields("enddate") %></enddate>
                                          <orderhour><%= fields("orderhour") %></orderhour>
                                          <orderamount><%= fields("orderamount") %></orderamount>
                                          <comments><%= fields("comments") %></comments>
                                          <customers>
                                              <customer>
                                                  <customerid><%= customerno %></customerid>
                                              </customer>
                                          </customers>
                                      </project>
                    Else

                        requestXdoc = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                                      <project>
                                          <projectid><%= fields("projectid") %></projectid>
                                          <projectname><%= fields("projectname") %></projectname>
                                          <projectleader><%= fields("projectleader") %></projectleader>
                                          <status><%= fields("status") %></status>
                                          <startdate><%= fields("startdate") %></startdate>
                                          <enddate><%= fields("enddate") %></enddate>
                                          <orderhour><%= fields("orderhour") %></orderhour>
                                          <orderamount><%= fields("orderamount") %></orderamount>
                                          <comments><%= fields("comments") %></comments>
                                          <customers>
                                              <customer>
                                                  <customerid><%= customerno %></customerid>
                                              </customer>
                                          </customers>
                                      </project>
                    End If

                    syncresult &= requestXdoc.ToString()

                    ' set project data in Fortnox
                    Dim z As XDocument = XDocument.Parse(requestXdoc.ToString())
                    ' The response is expected to have the id under project/projectid. CInt throws
                    ' on a missing or non-numeric id, which sends the entry to the Catch block.
                    Dim r As XDocument = FNRequestSet(requestXdoc.ToString(), "set_project", Nothing)

                    If "error".Equals(r.Root.Name.ToString) Then
                        log("Error externalSyncObjecttypeProject")
                        handleFNError(r.ToString(), "export")
                    End If

                    ' set objectnumber
                    objno = CInt(r.Root.Element("project").Element("projectid").Value)

                ' Builds a customer invoice. The customer's VAT number, payment terms and
                ' organisation number are looked up in imported_customer first.
                Case 2       'invoice

                    If sync_debug Then log("Entry type is INVOICE")

                    ' handle fields

                    If sync_debug Then log("Setting fields")

                    ' Runs on conn4, a different connection from the conn3 used for the updates
                    ' below. ISNULL makes each column an empty string rather than DBNull, so the
                    ' string assignments in the loop cannot fail on nulls.
                    Dim payIdQuery As New SqlCommand("select isnull(str_vatno, '') as str_vatno, isnull(str_paycond, '') as str_paycond, isnull(str_corporateno, '') as str_corporateno from imported_customer where str_no = @str_no", conn4)
                    payIdQuery.Parameters.AddWithValue("@str_no", CStr(nodeContent(rs2("str_data"), "str_no", "")))
                    Dim payIdDr As SqlDataReader = payIdQuery.ExecuteReader
                    Dim vat_no As String = ""
                    Dim paycond_id As String = ""
                    Dim org_no As String = ""
                    ' If several rows match str_no, the last one read wins. If none match, all
                    ' three values stay "".
                    Do While payIdDr.Read()
                        vat_no = payIdDr("str_vatno")
                        paycond_id = payIdDr("str_paycond")
                        org_no = payIdDr("str_corporateno")
                    Loop
                    ' The reader is closed here, before any further command is run.
                    payIdDr.Close()

                    ' calculate date
                    Dim due_days As Integer = 30
                    Dim tempNum As Integer
                    ' A non-numeric or empty paycond keeps the 30-day default. For example, "10"
                    ' gives 10 days and "net" gives 30.
                    If Not paycond_id = "" And Int32.TryParse(paycond_id, tempNum) Then
                        due_days = tempNum
                    End If

                    ' Only the first ten characters of time_created are parsed, so time_created
                    ' must begin with a date that the invariant culture can read. The same ten
                    ' characters are sent unchanged as ddate and tdate.
                    Dim tempDate As DateTime = DateTime.Parse(Left(rs2("time_created"), 10), System.Globalization.CultureInfo.InvariantCulture)
                    Dim dueDate As DateTime = tempDate.AddDays(due_days)
                    Dim dueDay As String = ""
                    Dim dueMonth As String = ""
                    ' Day and month are padded to two digits by hand. A due day of 5 becomes "05"
                    ' and month 11 stays "11", which gives a year-month-day string for edate.
                    If dueDate.Day < 10 Then
                        dueDay = "0" & dueDate.Day.ToString
                    Else
                        dueDay = dueDate.Day.ToString
                    End If
                    If dueDate.Month < 10 Then
                        dueMonth = "0" & dueDate.Month.ToString
                    Else
                        dueMonth = dueDate.Month.ToString
                    End If
                    Dim resultDate As String = dueDate.Year & "-" & dueMonth & "-" & dueDay

                    ' map constructionvat with customer type
                    Dim builder As Integer = 0
                    ' Any int_constructionvat value other than 1, including a missing one, maps to
                    ' customer_type 0.
                    builder = If(toSQLint(nodeContent(rs2("str_data"), "int_constructionvat", "")) = 1, 1, 0)
                    Dim orgno As Object = nodeContent(rs2("str_data"), "str_organisation_number", "")

                    ' Create data hashtable

                    Dim fields = New Dictionary(Of String, String) From {
                        {"id", "0"},
                        {"orderno", nodeContent(rs2("str_data"), "str_invoicemarking", "")},
                        {"ourref", nodeContent(rs2("str_data"), "str_manager", "")},
                        {"ddate", Left(rs2("time_created"), 10)},
                        {"edate", resultDate},
                        {"paycond", due_days},
                        {"customer_type", builder},
                        {"admfee", "0"},
                        {"freight", "0"},
                        {"printed", "0"},
                        {"roundoff", "0"},
                        {"tdate", Left(rs2("time_created"), 10)},
                        {"vatno", vat_no},
                        {"orgno", org_no},
                        {"type", If(nodeContent(rs2("str_data"), "str_type_of_invoice", "") = "K", "C", nodeContent(rs2("str_data"), "str_type_of_invoice", ""))},
                        {"yourref", nodeContent(rs2("str_data"), "str_invoice_name", "")},
                        {"address", nodeContent(rs2("str_data"), "str_invoice_address1", "")},
                        {"address2", nodeContent(rs2("str_data"), "str_invoice_address2", "")},
                        {"customerno", nodeContent(rs2("str_data"), "str_no", "")},
                        {"city", nodeContent(rs2("str_data"), "str_invoice_city", "")},
                        {"name", nodeContent(rs2("str_data"), "str_assigner", "")},
                        {"pricelist", nodeContent(rs2("str_data"), "str_pricelist", "")},
                        {"zip", nodeContent(rs2("str_data"), "str_invoice_postcode", "")}
                    }


                    ' Rows table
                    Dim rsfields = New Dictionary(Of String, String) From {
                        {"id", nodeContent(rs2("str_data"), "str_no", "")},
                        {"vatno", vat_no},
                        {"orgno", org_no}
                    }
                    Dim listOfRows As New List(Of Dictionary(Of String, String))
                    ' occurrences counts the "<row>" tags in str_data, and rows are then addressed
                    ' as row[0] to row[rows - 1].
                    Dim rows = occurrences(rs2("str_data"), "<row>")

                    ' str_project is sent as it is, so an empty or non-numeric project code is
                    ' sent too. With zero rows it stays "0".
                    Dim alternativeProject = "0"
                    ' Keeps the last non-empty header profit centre seen in the loop. It decides
                    ' below whether the invoice gets a top-level cc element.
                    Dim alternativeCC = ""
                    ' Each row dictionary only gets keys for values that are present. The row XML
                    ' later writes exactly those keys, in the order they were added.
                    For rowNo = 0 To rows - 1
                        Dim row = New Dictionary(Of String, String)
                        If Not nodeContent(rs2("str_data"), "row[" & rowNo & "]/str_imported_articleno", "") = "" Then
                            row.Add("prodno", nodeContent(rs2("str_data"), "row[" & rowNo & "]/str_imported_articleno", ""))
                        End If
                        If Not nodeContent(rs2("str_data"), "row[" & rowNo & "]/str_name", "") = "" Then
                            row.Add("descr", nodeContent(rs2("str_data"), "row[" & rowNo & "]/str_name", ""))
                        End If
                        If Not nodeContent(rs2("str_data"), "row[" & rowNo & "]/str_unit", "") = "" Then
                            row.Add("unit", nodeContent(rs2("str_data"), "row[" & rowNo & "]/str_unit", ""))
                        End If
                        If Not nodeContent(rs2("str_data"), "row[" & rowNo & "]/dec_quantity", "") = "" Then
                            row.Add("amount", toSQLdec(Replace(nodeContent(rs2("str_data"), "row[" & rowNo & "]/dec_quantity", ""), ",", ".")))
                        End If
                        If Not nodeContent(rs2("str_data"), "row[" & rowNo & "]/dec_price", "") = "" Then
                            row.Add("price", toSQLdec(Replace(nodeContent(rs2("str_data"), "row[" & rowNo & "]/dec_price", ""), ",", ".")))
                        End If
                        ' discounttype "1" is added only together with a discount, never on its
                        ' own.
                        If Not nodeContent(rs2("str_data"), "row[" & rowNo & "]/dec_discount", "") = "" Then
                            row.Add("discount", nodeContent(rs2("str_data"), "row[" & rowNo & "]/dec_discount", ""))
                            row.Add("discounttype", "1")
                        End If
                        ' Rows whose str_type_of_row is "T" get only the text-like fields above.
                        ' Every other row also gets the header-level profit centre and project,
                        ' and if it has no article number it gets a vat value of 25.
                        If Not nodeContent(rs2("str_data"), "row[" & rowNo & "]/str_type_of_row", "") = "T" Then
                            Dim profitCenter As String = nodeContent(rs2("str_data"), "str_profitcentre", "")
                            If Not profitCenter = "" Then
                                row.Add("cc", profitCenter)

                            End If
                            ' projectfollowupid is added even when str_project is empty.
                            row.Add("projectfollowupid", nodeContent(rs2("str_data"), "str_project", ""))

                            If Not row.ContainsKey("prodno") Then
                                row.Add("vat", 25)
                            End If
                        End If
                        ' The header str_project is read again on every pass, so after the loop
                        ' alternativeProject equals it whenever there is at least one row.
                        alternativeProject = nodeContent(rs2("str_data"), "str_project", "")
                        Dim currentCC As String = nodeContent(rs2("str_data"), "str_profitcentre", "")
                        If Not currentCC = "" Then
                            alternativeCC = currentCC
                        End If
                        listOfRows.Add(row)
                    Next

                    Dim requestXdoc As XDocument

                    ' If the alternativeCC variable is empty, this if statement will handle it
                    If alternativeCC = "" Then

                        ' Header fields with empty values are dropped. The contact block carries
                        ' only the customer number, VAT number and organisation number from the
                        ' lookup, and each invoicerow repeats its own dictionary keys as element
                        ' names.
                        requestXdoc = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                                      <invoice>
                                          <projectfollowupid><%= alternativeProject %></projectfollowupid>
                                          <%= From pair In fields
                                              Where Not pair.Value = ""
                                              Select <<%= pair.Key %>><%= pair.Value %></> %>
                                          <contact>
                                              <%= From pair In rsfields
                                                  Where Not pair.Key = "yourref" And Not pair.Value = ""
                                                  Select <<%= pair.Key %>><%= pair.Value %></> %>
                                          </contact>
                                          <voucher></voucher>
                                          <invoicerows>
                                              <%= From row In listOfRows
                                                  Select <invoicerow>
                                                             <%= From tag In row
                                                                 Select <<%= tag.Key %>><%= tag.Value %></> %>
                                                         </invoicerow> %>
                                          </invoicerows>
                                      </invoice>

                    Else

                        ' This branch builds the same document as the one above, plus a top-level
                        ' cc taken from the header profit centre.
                        requestXdoc = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                                      <invoice>
                                          <projectfollowupid><%= alternativeProject %></projectfollowupid>
                                          <cc><%= alternativeCC %></cc>
                                          <%= From pair In fields
                                              Where Not pair.Value = ""
                                              Select <<%= pair.Key %>><%= pair.Value %></> %>
                                          <contact>
                                              <%= From pair In rsfields
                                                  Where Not pair.Key = "yourref" And Not pair.Value = ""
                                                  Select <<%= pair.Key %>><%= pair.Value %></> %>
                                          </contact>
                                          <voucher></voucher>
                                          <invoicerows>
                                              <%= From row In listOfRows
                                                  Select <invoicerow>
                                                             <%= From tag In row
                                                                 Select <<%= tag.Key %>><%= tag.Value %></> %>
                                                         </invoicerow> %>
                                          </invoicerows>
                                      </invoice>

                    End If

                    ' Stored in syncresult before sending, as with the other object types.
                    syncresult &= requestXdoc.ToString()

                    ' set invoice data in Fortnox
                    Dim z As XDocument = XDocument.Parse(requestXdoc.ToString())
                    ' The invoice number is read from the root id element of the response, and
                    ' CInt throws if it is missing or not numeric.
                    Dim r As XDocument = FNRequestSet(requestXdoc.ToString(), "set_invoice", Nothing)

                    If "error".Equals(r.Root.Name.ToString) Then
                        log("ERROR externalSyncObjecttypeInvoice")
                        handleFNError(r.ToString(), "export")
                    End If

                    ' set objectnumber
                    objno = CInt(r.Root.Element("id").Value)

                ' Supplier invoices are sent only when the approval setting allows it. Amounts are
                ' signed for credit notes, and a balancing row is added when the row amounts do
                ' not net to zero.
                Case 3    ' suppplier invoice

                    If sync_debug Then log("Entry type is SUPPLIERINVOICE")

                    ' Handle fields

                    Select Case nodeContent(rs2("str_data"), "int_status", vbNullChar)
                        Case "4"
                    End Select

                    Dim sync_approved As String

                    ' str_parameter9 in rs1 controls whether sending depends on the invoice's
                    ' int_status.
                    sync_approved = rs1("str_parameter9")

                    ' With the setting at "1", only status "3" or "4" is sent. With any other
                    ' setting every status is sent. A skipped invoice sends nothing, so objno
                    ' stays 0 and is still written back and the entry completed below.
                    If (((sync_approved = "1") And (nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3")) Or (sync_approved <> "1") Or (nodeContent(rs2("str_data"), "int_status", vbNullChar) = "4")) Then

                        ' create parameters 
                        Dim fields As Dictionary(Of String, String)

                        Dim co As String = If(IsDBNull(rs2("str_updateid")), "", rs2("str_updateid"))
                        ' Type "K" marks a credit note. It is sent as type "C", and its total and
                        ' VAT are negated below.
                        Dim var As Boolean = (nodeContent(rs2("str_data"), "str_type_of_invoice", "") = "K")

                        fields = New Dictionary(Of String, String) From {
                            {"id", co},
                            {"type", If(nodeContent(rs2("str_data"), "str_type_of_invoice", "") = "K", "C", nodeContent(rs2("str_data"), "str_type_of_invoice", ""))},
                            {"ocr", nodeContent(rs2("str_data"), "str_organisation_number", "")},
                            {"invoiceno", nodeContent(rs2("str_data"), "str_invoice_number", "")},
                            {"total", Replace(nodeContent(rs2("str_data"), "dec_total", ""), ",", ".")},
                            {"vat", Replace(nodeContent(rs2("str_data"), "dec_vat_amount", ""), ",", ".")},
                            {"tdate", nodeContent(rs2("str_data"), "str_invoice_date", "")},
                            {"edate", nodeContent(rs2("str_data"), "str_due_date", "")},
                            {"currency", nodeContent(rs2("str_data"), "str_currency_code", "")},
                            {"currate", nodeContent(rs2("str_data"), "str_currency_rate", "")},
                            {"ourref", nodeContent(rs2("str_data"), "str_attester", "")}
                        }

                        ' Negation is done by prefixing text. For example, total "1200,50" has
                        ' already become "1200.50" and is sent as "-1200.50".
                        If var Then
                            fields("total") = "-" & fields("total")
                            fields("vat") = "-" & fields("vat")
                        End If

                        ' An empty VAT amount is sent as "0". This check runs after the
                        ' credit-note prefix.
                        If fields("vat") = "" Then
                            fields("vat") = "0"
                        End If

                        ' The supplier is identified in the contact block only by
                        ' str_supplier_number.
                        Dim rowFields = New Dictionary(Of String, String) From {
                            {"id", nodeContent(rs2("str_data"), "str_supplier_number", "")}
                        }

                        ' Describes the attached invoice image. The link comes from the entry's
                        ' document node, and data is always sent empty.
                        Dim filename = New Dictionary(Of String, String) From {
                            {"filename", "supplierinvoice.pdf"},
                            {"link", nodeContent(rs2("str_data"), "document", "")},
                            {"type", "pdf"},
                            {"data", ""}
                        }

                        ' Status "4" adds a cancel field. The integer 1 is stored as the string
                        ' "1".
                        If nodeContent(rs2("str_data"), "int_status", vbNullChar) = "4" Then
                            fields("cancel") = 1
                        End If

                        ' These settings hold account numbers. A row's account is matched against
                        ' them by substring, ignoring case, so one setting can list several
                        ' accounts.
                        Dim accBankFee As String = rs1("str_parameter5")
                        Dim accVAT As String = rs1("str_parameter6")

                        Dim rowList As New List(Of Dictionary(Of String, String))
                        ' sum accumulates the signed row amounts so that an unbalanced total can
                        ' be moved to the deviation account afterwards.
                        Dim rows = occurrences(rs2("str_data"), "<row>")
                        Dim sum As Decimal = 0

                        ' Each row gets account, cc and projectfollowupid only when present. Its
                        ' amount goes to deb if positive and to cre otherwise, as an absolute
                        ' value.
                        For i = 0 To rows - 1
                            Dim tmpString = nodeContent(rs2("str_data"), "row[" & i & "]/str_project", "")

                            Dim row = New Dictionary(Of String, String)

                            If Not nodeContent(rs2("str_data"), "row[" & i & "]/str_account_number", "") = "" Then
                                row.Add("account", nodeContent(rs2("str_data"), "row[" & i & "]/str_account_number", ""))
                            End If

                            If Not nodeContent(rs2("str_data"), "row[" & i & "]/str_profit_centre", "") = "" Then
                                row.Add("cc", nodeContent(rs2("str_data"), "row[" & i & "]/str_profit_centre", ""))
                            End If

                            If Not nodeContent(rs2("str_data"), "row[" & i & "]/str_project", "") = "" Then
                                row.Add("projectfollowupid", nodeContent(rs2("str_data"), "row[" & i & "]/str_project", ""))
                            End If
                            ' For example, -150 is added as cre "150" and lowers sum by 150, while
                            ' 0 is added as cre "0".
                            If Not nodeContent(rs2("str_data"), "row[" & i & "]/dec_amount", "") = "" Then
                                Dim tempString As String = CDec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_amount", ""))
                                row.Add(If(tempString > 0, "deb", "cre"), Math.Abs(CDec(tempString)))
                                ' A row without a dec_amount adds nothing to the sum, as it adds no
                                ' deb or cre.
                                sum += CDec(tempString)
                            End If

                            ' If an account matches both parameters, the second Add throws on the
                            ' duplicate "code" key. A row with no account gets no code.
                            If row.ContainsKey("account") AndAlso InStr(accBankFee, row("account"), CompareMethod.Text) > 0 Then row.Add("code", "TOT")
                            ' An account found in the bank-fee setting gets code "TOT", and one
                            ' found in the VAT setting gets code "VAT".
                            If row.ContainsKey("account") AndAlso InStr(accVAT, row("account"), CompareMethod.Text) > 0 Then row.Add("code", "VAT")

                            rowList.Add(row)

                        Next

                        If nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Then
                        End If

                        ' str_parameter4 in rs1 names the deviation account. If it is empty, no
                        ' balancing row is added.
                        Dim accDeviation As String = rs1("str_parameter4")

                        ' The balancing row goes on the opposite side. For example, rows of 1000
                        ' and -800 give a sum of 200, so the deviation account is credited 200. A
                        ' sum of -50 debits it 50.
                        If Not sum = 0 And Not accDeviation = "" Then
                            Dim defRow As New Dictionary(Of String, String)
                            defRow.Add("account", accDeviation)
                            defRow.Add(If(sum > 0, "cre", "deb"), Math.Abs(sum))

                            rowList.Add(defRow)
                        End If

                        ' Approval is asked for only when rs1's str_parameter10 is "1" and the
                        ' invoice has status "3".
                        Dim approvalNeeded As Boolean = False

                        ' Both conditions are evaluated, because the And operator does not
                        ' short-circuit.
                        If rs1("str_parameter10") = "1" And nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Then
                            approvalNeeded = True
                        End If

                        ' Keys are copied into a list first, because assigning through the
                        ' dictionary while enumerating its Keys would throw. Empty values become a
                        ' single space, so every field is sent as an element with content.
                        Dim params As List(Of String) = fields.Keys.ToList()
                        For Each p As String In params
                            If String.IsNullOrEmpty(fields(p)) Then
                                fields(p) = " "
                            End If
                        Next


                        ' create xml
                        Dim xdoc As New XDocument

                        ' This document differs from the one in the Else branch only by the
                        ' trailing bookkeep element with value 1. Every sinvoicerow writes all
                        ' seven columns, leaving a column empty when the row lacks that key.
                        If approvalNeeded Then
                            xdoc = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                                   <sinvoice>
                                       <%= From pair In fields
                                           Select <<%= pair.Key %>><%= pair.Value %></> %>
                                       <contact>
                                           <%= From pair In rowFields
                                               Select <<%= pair.Key %>><%= pair.Value %></> %>
                                       </contact>
                                       <images>
                                           <image>
                                               <filename><%= filename("filename") %></filename>
                                               <link><%= filename("link") %></link>
                                               <type><%= filename("type") %></type>
                                               <data><%= filename("data") %></data>
                                           </image>
                                       </images>
                                       <sinvoicerows>
                                           <%= From row In rowList
                                               Select <sinvoicerow>
                                                          <account><%= If(row.ContainsKey("account"), row("account"), "") %></account>
                                                          <descr><%= If(row.ContainsKey("descr"), row("descr"), "") %></descr>
                                                          <cc><%= If(row.ContainsKey("cc"), row("cc"), "") %></cc>
                                                          <deb><%= If(row.ContainsKey("deb"), Replace(row("deb"), ",", "."), "") %></deb>
                                                          <cre><%= If(row.ContainsKey("cre"), Replace(row("cre"), ",", "."), "") %></cre>
                                                          <code><%= If(row.ContainsKey("code"), Replace(row("code"), ",", "."), "") %></code>
                                                          <projectfollowupid><%= If(row.ContainsKey("projectfollowupid"), row("projectfollowupid"), "") %></projectfollowupid>
                                                      </sinvoicerow> %>
                                       </sinvoicerows>
                                       <bookkeep>1</bookkeep>
                                   </sinvoice>
                        Else
                            ' Same document without bookkeep. Commas in deb and cre are replaced
                            ' with dots, since Math.Abs on a Decimal is turned into text using the
                            ' current culture.
                            xdoc = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                                   <sinvoice>
                                       <%= From pair In fields
                                           Select <<%= pair.Key %>><%= pair.Value %></> %>
                                       <contact>
                                           <%= From pair In rowFields
                                               Select <<%= pair.Key %>><%= pair.Value %></> %>
                                       </contact>
                                       <images>
                                           <image>
                                               <filename><%= filename("filename") %></filename>
                                               <link><%= filename("link") %></link>
                                               <type><%= filename("type") %></type>
                                               <data><%= filename("data") %></data>
                                           </image>
                                       </images>
                                       <sinvoicerows>
                                           <%= From row In rowList
                                               Select <sinvoicerow>
                                                          <account><%= If(row.ContainsKey("account"), row("account"), "") %></account>
                                                          <descr><%= If(row.ContainsKey("descr"), row("descr"), "") %></descr>
                                                          <cc><%= If(row.ContainsKey("cc"), row("cc"), "") %></cc>
                                                          <deb><%= If(row.ContainsKey("deb"), Replace(row("deb"), ",", "."), "") %></deb>
                                                          <cre><%= If(row.ContainsKey("cre"), Replace(row("cre"), ",", "."), "") %></cre>
                                                          <code><%= If(row.ContainsKey("code"), Replace(row("code"), ",", "."), "") %></code>
                                                          <projectfollowupid><%= If(row.ContainsKey("projectfollowupid"), row("projectfollowupid"), "") %></projectfollowupid>
                                                      </sinvoicerow> %>
                                       </sinvoicerows>
                                   </sinvoice>
                        End If


                        ' Kept as debug data before sending.
                        syncresult &= xdoc.ToString()

                        ' set invoice data in Fortnox

                        Dim z As XDocument = XDocument.Parse(xdoc.ToString())
                        ' On an error response the request XML is logged too, before handleFNError
                        ' is called.
                        Dim r As XDocument = FNRequestSet(xdoc.ToString(), "set_sinvoice", Nothing)

                        If "error".Equals(r.Root.Name.ToString) Then
                            log("ERROR externalSyncObjecttypeSupplierinvoice")
                            log(xdoc)
                            handleFNError(r.ToString(), "export")
                        End If
                        ' set objectnumber
                        objno = CInt(r.Root.Element("id").Value)
                    End If


                ' Builds a supplier contact for int_task 0. It always carries an empty id,
                ' pricelist "A" and the supplier number. The other fields are added only when
                ' nodeContent did not return the vbNullChar default passed to it, so an empty but
                ' present value still becomes an element.
                Case 4      ' supplier

                    ' insert
                    Dim suppno As String = nodeContent(rs2("str_data"), "str_number", vbNullChar)
                    ' As with customers, int_task 1 exits without completing the entry. Any task
                    ' other than 0 or 1 sends nothing and still completes the entry.
                    If rs2("int_task") = 1 Then
                        If sync_debug Then log("Customers are only inserted")
                        Exit Sub
                    ElseIf rs2("int_task") = 0 Then

                        ' create fields
                        Dim fields As New Dictionary(Of String, String) From {
                            {"supplierno", nodeContent(rs2("str_data"), "str_number", vbNullChar)},
                            {"orgno", nodeContent(rs2("str_data"), "str_organisation_number", vbNullChar)},
                            {"name", nodeContent(rs2("str_data"), "str_name", vbNullChar)},
                            {"address", nodeContent(rs2("str_data"), "str_mailing_address", vbNullChar)},
                            {"address2", nodeContent(rs2("str_data"), "str_mailing_address2", vbNullChar)},
                            {"zip", nodeContent(rs2("str_data"), "str_zipcode", vbNullChar)},
                            {"city", nodeContent(rs2("str_data"), "str_city", vbNullChar)},
                            {"phone", nodeContent(rs2("str_data"), "str_telephone", vbNullChar)},
                            {"fax", nodeContent(rs2("str_data"), "str_telephone2", vbNullChar)},
                            {"email", nodeContent(rs2("str_data"), "str_email", vbNullChar)},
                            {"bg", nodeContent(rs2("str_data"), "str_bgiro", vbNullChar)},
                            {"pg", nodeContent(rs2("str_data"), "str_pgiro", vbNullChar)},
                            {"paycond", nodeContent(rs2("str_data"), "str_termsofpayment", vbNullChar)},
                            {"custno", nodeContent(rs2("str_data"), "str_our_customer_number", vbNullChar)}
                        }

                        ' create data XElement fields


                        Dim xdoc As XDocument = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                                                <contact>
                                                    <id></id>
                                                    <pricelist>A</pricelist>
                                                    <supplierno><%= suppno %></supplierno>
                                                    <%= From pair In fields
                                                        Where Not pair.Value = vbNullChar
                                                        Select <<%= pair.Key %>><%= pair.Value %></> %>
                                                </contact>

                        ' set contact data in Fortnox
                        Dim r As XDocument = FNRequestSet(xdoc.ToString(), "set_contact", Nothing)
                        ' Both the response and the returned object number are logged, whether or
                        ' not sync_debug is set.
                        log("Melroro -> Fortnox, Supplier: ")

                        If "error".Equals(r.Root.Name.ToString) Then
                            handleFNError(r.ToString(), "export")
                        End If

                        log(r.ToString)

                        ' CInt requires a numeric id in the response root. Otherwise the entry
                        ' goes to the Catch block.
                        objno = CInt(r.Root.Element("id").Value)
                        log(objno)
                    End If

            End Select


            ' write back documentno
            If Not IsDBNull(rs2("int_writebackid")) Then
                ' Only invoices (type 2) and supplier invoices (type 3) have a source row that is
                ' updated. For other types int_writebackid is ignored.
                Select Case rs2("int_objecttype")
                    Case 2 ' invoiceno
                        ' Storing the document number also clears any earlier export error, so a
                        ' retried preinvoice no longer shows its old failure.
                        query = New SqlCommand("update preinvoice set int_documentno = @documentno, str_exporterror = '' where id = @id", conn3)
                        query.Parameters.AddWithValue("@documentno", objno)
                        query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                        query.ExecuteNonQuery()
                    Case 3 ' invoiceno
                        ' The same write-back for supplier invoices. A supplier invoice that was
                        ' not sent gets int_documentno 0 here.
                        query = New SqlCommand("update supplierinvoice set int_documentno = @documentno, str_exporterror = '' where id = @id", conn3)
                        query.Parameters.AddWithValue("@documentno", objno)
                        query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                        query.ExecuteNonQuery()
                End Select
            End If

            ' Marks the entry done with the server's current time. If any earlier step throws,
            ' this is skipped and the entry stays open with str_error set instead.
            sqlstr = "update external_sync set time_completed = getdate(), str_debugdata = @debugdata where id = @id"
            query = New SqlCommand(sqlstr, conn3)
            query.Parameters.AddWithValue("@debugdata", syncresult)
            query.Parameters.AddWithValue("@id", id)
            query.ExecuteNonQuery()

            If sync_debug Then log("Completed processEntry")

        Catch ex As System.Exception

            ' id is the module-level key of the current external_sync row, the same one used by
            ' the completion update.
            log("Aborted processing external_sync.id: " & id)
            log(ex.ToString)

            Try
                Dim sqlstr1 As Object
                ' Only str_error and debug data are set here, not time_completed.
                sqlstr1 = "update external_sync set str_error = @error, str_debugdata = @debugdata where id = @id"
                query = New SqlCommand(sqlstr1, conn3)
                ' In VB the Catch block fills Err, so Err.Description holds the caught exception's
                ' message.
                query.Parameters.AddWithValue("@error", Err.Description)
                query.Parameters.AddWithValue("@debugdata", syncresult)
                query.Parameters.AddWithValue("@id", id)
                query.ExecuteNonQuery()

                ' set exportError in preinvoice for visibility of synkerrors in Melroro
                If (Not IsDBNull(rs2("int_writebackid"))) And rs2("int_objecttype") = 2 Then
                    ' Left cuts the message to 255 characters before it is stored on the source
                    ' preinvoice.
                    log("Setting exporterror on preinvoice with id " & rs2("int_writebackid"))
                    query = New SqlCommand("update preinvoice set str_exporterror = @error where id = @id", conn3)
                    query.Parameters.AddWithValue("@error", Left(Err.Description, 255))
                    query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                    query.ExecuteNonQuery()
                End If

                ' for supplier invoice, reset status
                ' Return to Accounting if status was Pending
                ' statuses in supplierinvoice-table
                ' 1: Accounting
                ' 2: Pending
                ' 3: Ready to approve
                ' 4: Closed
                ' 5: Deleted
                ' 6: Missing

                If (Not IsDBNull(rs2("int_writebackid"))) And rs2("int_objecttype") = 3 Then
                    log("Setting exporterror and status on supplierinvoice with id " & rs2("int_writebackid"))
                    ' Status 2 goes back to 1 only when no document number was stored. For
                    ' example, status 2 with a null int_documentno becomes 1, while status 2 with
                    ' document number 1234 stays 2. Status 3 becomes 6, and all other statuses are
                    ' left as they are.
                    query = New SqlCommand("update supplierinvoice " & "set str_exporterror = @error, " & "int_status = (case when int_status = " & 2 & " and isnull(int_documentno, 0) = 0 then " & 1 & " when int_status = " & 3 & " then " & 6 & " else int_status end) " & "where id = @id", conn3)
                    query.Parameters.AddWithValue("@error", Left(Err.Description, 255))
                    query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                    query.ExecuteNonQuery()
                End If

            Catch g As System.Exception
                ' A failure while recording the error is only logged, so the method still reaches
                ' the line below.
                log(g.ToString)
            End Try

        End Try

        ' Set after both success and a caught exception. It is not set when the method leaves
        ' early through Exit Sub for int_task 1.
        syncStatus = True

    End Sub

End Module
