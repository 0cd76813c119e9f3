' Visma eAccounting's jobs (122, 123, 126-129, 131) through the dispatcher against a LocalServer that
' answers the token and REST calls at appSettings VismaeEkonomiTokenUrl and VismaeEkonomiApiBaseUrl
' (this project's App.config). Every REST call first fetches a token with the row's refresh token.
Partial Public Class DispatcherTests

    ''' <summary>
    ''' Served before every REST reply. Its access_token "tok-1" must come back on the following
    ''' REST call as "Bearer tok-1" in the Authorization header.
    ''' </summary>
    Private Const VismaToken As String = "{""access_token"":""tok-1"",""token_type"":""bearer""}"

    ''' <summary>
    ''' Customer import (122): one list call, then one detail call per listed Id, each preceded by a
    ''' token request. The two detailed customers become imported_customer rows.
    ''' </summary>
    <Fact>
    Public Sub VismaEAccountingCustomerImportStoresTheCustomers()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma import test'); select scope_identity()"))
        ' "refresh-1" is the row's refresh token; the first token request's body must carry it.
        Dim config = InsertConfigRow(company, group, 122, Nothing, "refresh-1")
        Dim first = Guid.NewGuid(), second = Guid.NewGuid()
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            ' Replies are handed out in request order: token, list, token, detail, token, detail.
            ' That makes six answers for the six expected requests, and requests completes only
            ' once all six are taken.
            Dim requests = Serve(server, VismaToken, $"[{{""Id"":""{first}"",""CustomerNumber"":""101""}},{{""Id"":""{second}"",""CustomerNumber"":""102""}}]",
                                 VismaToken, $"{{""Id"":""{first}"",""CustomerNumber"":""101"",""Name"":""Kund Ett AB"",""InvoiceCity"":""Umeå"",""CorporateIdentityNumber"":""556000-0001""}}",
                                 VismaToken, $"{{""Id"":""{second}"",""CustomerNumber"":""102"",""Name"":""My O'Bygg"",""InvoiceCity"":""Luleå""}}")
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
            ' With no earlier sync the list asks for changes from its earliest date, inactive
            ' customers excluded. Details are then fetched in list order.
            Assert.Equal({"/visma/token", "/visma/v1/customerlistitems?changedFromDate=1970-01-01&includeInactive=false", "/visma/token", "/visma/v1/customers/" & first.ToString(),
                          "/visma/token", "/visma/v1/customers/" & second.ToString()}, requests.Result.Select(Function(r) r.PathAndQuery))
            Assert.Contains("refresh_token=refresh-1", requests.Result(0).Body)
            Assert.Equal("Bearer tok-1", requests.Result(1).Headers("Authorization"))
        End Using
        Assert.Equal(2, CInt(Execute("select count(*) from imported_customer where int_company = @p0", company)))
        ' The second customer has no corporate number and an apostrophe in its name. The next
        ' check shows such a name is stored as given.
        Assert.Equal("Kund Ett AB|Umeå|556000-0001", Execute("select str_assigner + '|' + str_invoice_city + '|' + str_corporateno from imported_customer where int_company = @p0 and str_no = '101'", company))
        Assert.Equal("My O'Bygg|Luleå", Execute("select str_assigner + '|' + str_invoice_city from imported_customer where int_company = @p0 and str_no = '102'", company))
        ' The service's Id, which the invoice draft export (128) sends as the customer's.
        Assert.Equal(second, Execute("select guid_id from imported_customer where int_company = @p0 and str_no = '102'", company))
    End Sub

    ''' <summary>
    ''' Export (128): one run first fetches the terms of payment, then posts the queued objects in
    ''' queue order: customer (type 0), invoice draft (2), supplier invoice draft (3) and supplier
    ''' (4). Each call is preceded by a token request.
    ''' </summary>
    <Fact>
    Public Sub VismaEAccountingExportPostsACustomerAnInvoiceDraftASupplierInvoiceDraftAndASupplier()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma export test'); select scope_identity()"))
        Dim customerId = Guid.NewGuid()
        ' The customer with str_no 2001 supplies the guid_id that the invoice draft must send as
        ' its CustomerId.
        Execute("insert into imported_customer (int_company, str_no, guid_id) values (@p0, '2001', @p1)", company, customerId)
        ' The amounts use a decimal comma ("1250,50"), and the posted JSON must carry them as
        ' 1250.5, 250.1 and 1000.4. The supplier invoice has int_status 3, unlike the unsent
        ' status-2 case below.
        For Each entry In {(0, "<str_assigner>Bygg AB</str_assigner><str_invoice_city>Kiruna</str_invoice_city><str_corporateno>556000-0002</str_corporateno>"),
                           (2, "<str_no>2001</str_no><str_assigner>Bygg AB</str_assigner>"),
                           (3, "<int_status>3</int_status><str_invoice_number>F-1</str_invoice_number><dec_total>1250,50</dec_total><dec_vat_amount>250,10</dec_vat_amount>" &
                               "<row><str_account_number>4010</str_account_number><dec_amount>1000,40</dec_amount><int_insertspcs>1</int_insertspcs></row>"),
                           (4, "<str_number>701</str_number><str_organisation_number>556000-0003</str_organisation_number><str_name>Grossist Åb</str_name>")}
            Execute("insert into external_sync (int_company, int_objecttype, int_attempts, str_data) values (@p0, @p1, 0, @p2)", company, entry.Item1, entry.Item2)
        Next
        Dim config = InsertConfigRow(company, group, 128, Nothing, "refresh-2")
        Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
        Dim terms30 = Guid.NewGuid()
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            ' Two terms of payment are offered, of 10 and 30 days. The customer must be posted
            ' with the 30-day Id.
            Dim requests = Serve(server, VismaToken, $"[{{""Id"":""{Guid.NewGuid()}"",""NumberOfDays"":10}},{{""Id"":""{terms30}"",""NumberOfDays"":30}}]",
                                 VismaToken, "{""Id"":""" & Guid.NewGuid().ToString() & """,""CustomerNumber"":""2001""}",
                                 VismaToken, "{""Id"":""" & Guid.NewGuid().ToString() & """,""Rows"":[{""LineNumber"":1,""Text"":""Arbete""}],""Persons"":[]}", VismaToken, "{""Id"":""" & Guid.NewGuid().ToString() & """}",
                                 VismaToken, "{""Id"":""" & Guid.NewGuid().ToString() & """,""SupplierNumber"":""3001""}")
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
            Assert.Equal({"/visma/token", "/visma/v1/termsofpayment/", "/visma/token", "/visma/v1/customers", "/visma/token", "/visma/v1/customerinvoicedrafts",
                          "/visma/token", "/visma/v1/supplierinvoicedrafts", "/visma/token", "/visma/v1/suppliers"}, requests.Result.Select(Function(r) r.PathAndQuery))
            ' Takes the odd request indexes from 3 on: 3, 5, 7 and 9 are the customer, invoice
            ' draft, supplier invoice draft and supplier posts. Index 1, the terms GET, has no
            ' body to parse.
            Dim posted = requests.Result.Where(Function(r, i) i > 1 AndAlso i Mod 2 = 1).Select(Function(r) Newtonsoft.Json.Linq.JObject.Parse(r.Body)).ToArray()
            ' "SE" is not in the queued data, so the export supplies the country code itself.
            Assert.Equal({"Bygg AB", "Kiruna", "556000-0002", "SE", terms30.ToString()},
                         {"Name", "InvoiceCity", "CorporateIdentityNumber", "InvoiceCountryCode", "TermsOfPaymentId"}.Select(Function(k) posted(0).Value(Of String)(k)))
            Assert.Equal("Bearer tok-1", requests.Result(3).Headers("Authorization"))
            Assert.Equal(customerId.ToString(), posted(1).Value(Of String)("CustomerId"))
            ' Row 0's DebetAmount comes from the row's dec_amount; total and VAT come from
            ' dec_total and dec_vat_amount.
            Assert.Equal({1250.5, 250.1, 1000.4}, {posted(2)("TotalAmount"), posted(2)("Vat"), posted(2)("Rows")(0)("DebetAmount")}.Select(Function(v) v.ToObject(Of Double)))
            Assert.Equal({"Grossist Åb", "556000-0003"}, {posted(3).Value(Of String)("Name"), posted(3).Value(Of String)("CorporateIdentityNumber")})
        End Using
        ' Every queued row of the company is completed. The config's str_synckey must equal the
        ' company's highest external_sync id.
        Assert.Equal(0, CInt(Execute("select count(*) from external_sync where int_company = @p0 and time_completed is null", company)))
        Assert.Equal(CStr(Execute("select max(id) from external_sync where int_company = @p0", company)), Execute("select str_synckey from external_sync_config where id = @p0", config))
    End Sub

    ''' <summary>
    ''' A supplier invoice queued with int_status 2 is completed from the queue with no server set
    ''' up. The invoice keeps status 2, and its guid_id stays null.
    ''' </summary>
    <Fact>
    Public Sub VismaEAccountingExportKeepsTheStatusOfASupplierInvoiceItDoesNotSend()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma unsent supplier invoice'); select scope_identity()"))
        Dim supplierinvoice = CInt(Execute("insert into supplierinvoice (int_company, int_status) values (@p0, 2); select scope_identity()", company))
        Execute("insert into external_sync (int_company, int_objecttype, int_attempts, int_writebackid, str_data) values (@p0, 3, 0, @p1, '<int_status>2</int_status><dec_total>100</dec_total>')", company, supplierinvoice)
        Dim config = InsertConfigRow(company, group, 128, Nothing, "refresh-5")
        Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
        RunDispatcherUntilCompleted(group, config, 60)
        Assert.Equal(0, CInt(Execute("select count(*) from external_sync where int_company = @p0 and time_completed is null", company)))
        Assert.Equal(2, CInt(Execute("select int_status from supplierinvoice where id = @p0", supplierinvoice)))
        Assert.True(IsDBNull(Execute("select guid_id from supplierinvoice where id = @p0", supplierinvoice)))
    End Sub

    ''' <summary>Runs a Visma eAccounting import of the company through the dispatcher, the listener answering
    ''' each REST call (and the token request before it) in turn; returns the REST calls' paths.</summary>
    Private Shared Function RunVismaeEkonomi(company As Integer, resourceType As Integer, ParamArray replies As String()) As List(Of String)
        ' "refresh-3" is the refresh token for every call in this helper.
        Dim group = New Random().Next(100000, 900000)
        Dim config = InsertConfigRow(company, group, resourceType, Nothing, "refresh-3")
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            ' Each reply is preceded by a token answer, so three replies become six answers.
            Dim requests = Serve(server, replies.SelectMany(Function(r) {VismaToken, r}).ToArray())
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000), "the service got fewer requests than it has answers")
            ' Every run through this helper must set time_sync on its config row.
            Assert.False(IsDBNull(Execute("select time_sync from external_sync_config where id = @p0", config)))
            ' Keeps the odd indexes, the REST calls; the token requests sit at the even ones.
            ' Three replies give paths from indexes 1, 3 and 5.
            Return requests.Result.Where(Function(r, i) i Mod 2 = 1).Select(Function(r) r.PathAndQuery).ToList()
        End Using
    End Function

    <Fact>
    Public Sub VismaEAccountingInvoiceImportStoresTheInvoicesWithTheirSignsAndDecimals()
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma invoices'); select scope_identity()"))
        Dim first = Guid.NewGuid(), second = Guid.NewGuid()
        ' Invoice import (123): list, then one detail call per invoice. A positive total (1250.5)
        ' is stored with type 'F' and the negative one (-250) with type 'K'.
        RunVismaeEkonomi(company, 123, $"[{{""Id"":""{first}"",""InvoiceNumber"":5001}},{{""Id"":""{second}"",""InvoiceNumber"":5002}}]",
                         $"{{""Id"":""{first}"",""InvoiceNumber"":5001,""InvoiceDate"":""2026-03-01"",""InvoiceCustomerName"":""Kund Ett AB"",""TotalAmount"":1250.5}}",
                         $"{{""Id"":""{second}"",""InvoiceNumber"":5002,""InvoiceDate"":""2026-03-02"",""InvoiceCustomerName"":""Kund O'Två AB"",""TotalAmount"":-250}}")
        ' The doubled quote is SQL's escape in a literal, matching the stored name "Kund O'Två
        ' AB".
        Assert.Equal(2, CInt(Execute("select count(*) from imported_invoice where int_company = @p0 and (int_documentno = 5001 and str_customername = 'Kund Ett AB' and " &
                                     "str_invoicetype = 'F' and dec_sum = 1250.5 or int_documentno = 5002 and str_customername = 'Kund O''Två AB' and str_invoicetype = 'K' and dec_sum = -250)", company)))
    End Sub

    <Fact>
    Public Sub VismaEAccountingSupplierInvoiceImportStoresAndUpdatesByInvoiceNumber()
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma supplier invoices'); select scope_identity()"))
        Execute("insert into imported_supplierinvoice (int_company, str_supplierinvoiceno, dec_sum) values (@p0, 'F-77', 1)", company)
        ' Supplier invoice import (126) takes everything from the single list reply, with no
        ' detail calls. F-77 already exists and is updated in place rather than added again.
        RunVismaeEkonomi(company, 126, "[{""InvoiceNumber"":""F-77"",""InvoiceDate"":""2026-03-01"",""SupplierName"":""Grossist Åb"",""TotalAmount"":1250.5}," &
                         "{""InvoiceNumber"":""F-78"",""InvoiceDate"":""2026-03-02"",""SupplierName"":""Leverantör O'Hara"",""TotalAmount"":-250}]")
        Assert.Equal(2, CInt(Execute("select count(*) from imported_supplierinvoice where int_company = @p0 and (str_supplierinvoiceno = 'F-77' and str_suppliername = 'Grossist Åb' and " &
                                     "str_supplierinvoicetype = 'F' and dec_sum = 1250.5 or str_supplierinvoiceno = 'F-78' and str_suppliername = 'Leverantör O''Hara' and str_supplierinvoicetype = 'K' and dec_sum = -250)", company)))
        ' A count of two with F-77 preexisting shows the import matched by invoice number instead
        ' of inserting a duplicate.
        Assert.Equal(2, CInt(Execute("select count(*) from imported_supplierinvoice where int_company = @p0", company)))
    End Sub

    <Fact>
    Public Sub VismaEAccountingVoucherImportStoresDebitsAndCreditsWithTheirDecimals()
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma vouchers'); select scope_identity()"))
        Dim year = Guid.NewGuid(), voucher = Guid.NewGuid()
        ' Voucher import (127): fiscal years first, then the vouchers of a year. Rows are numbered
        ' from 1; a debit is stored as is and a credit negated, so CreditAmount 1250.5 becomes
        ' dec_sum -1250.5.
        Dim paths = RunVismaeEkonomi(company, 127, $"[{{""Id"":""{year}""}}]", $"[{{""Id"":""{voucher}"",""VoucherDate"":""2026-03-01"",""VoucherText"":""Kundfaktura 5001 O'Bygg"",""Rows"":[" &
                                     "{""AccountNumber"":1510,""DebetAmount"":1250.5,""CreditAmount"":0},{""AccountNumber"":3001,""DebetAmount"":0,""CreditAmount"":1250.5}]}]")
        Assert.Equal({"/visma/v1/fiscalyears", "/visma/v1/vouchers/" & year.ToString()}, paths)
        Assert.Equal(2, CInt(Execute("select count(*) from imported_voucher where int_company = @p0 and guid_id = @p1 and str_type = 'F' and str_info = 'Kundfaktura 5001 O''Bygg' and " &
                                     "(int_row = 1 and str_account_number = '1510' and dec_sum = 1250.5 or int_row = 2 and str_account_number = '3001' and dec_sum = -1250.5)", company, voucher)))
    End Sub

    <Fact>
    Public Sub VismaEAccountingVoucherImportReadsTheLastTwoFiscalYears()
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma two years'); select scope_identity()"))
        Dim first = Guid.NewGuid(), second = Guid.NewGuid(), third = Guid.NewGuid()
        ' Of three listed fiscal years only the last two are read, the last first: third, then
        ' second. The first year gets no request.
        Dim paths = RunVismaeEkonomi(company, 127, $"[{{""Id"":""{first}""}},{{""Id"":""{second}""}},{{""Id"":""{third}""}}]", "[]", "[]")
        Assert.Equal({"/visma/v1/fiscalyears", "/visma/v1/vouchers/" & third.ToString(), "/visma/v1/vouchers/" & second.ToString()}, paths)
    End Sub

    ''' <summary>
    ''' Article import (129): each article listed with NameEnglish "melroro" must get a link whose
    ''' imported article number equals the number the article was stored under.
    ''' </summary>
    <Fact>
    Public Sub VismaEAccountingMelroroArticleImportLinksEachNewArticleToItself()
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma article test'); select scope_identity()"))
        Dim unit = Guid.NewGuid(), number = New Random().Next(100000, 900000)
        ' Two unit replies follow the list, and the helper asserts that every served answer is
        ' taken.
        RunVismaeEkonomi(company, 129, $"[{{""Number"":""A{number}1"",""Name"":""Rör"",""NameEnglish"":""melroro"",""UnitId"":""{unit}""}},{{""Number"":""A{number}2"",""Name"":""Böj"",""NameEnglish"":""melroro"",""UnitId"":""{unit}""}}]",
                         $"{{""Abbreviation"":""u{number}""}}", $"{{""Abbreviation"":""u{number}""}}") ' a unit of its own: others' units may lack int_no
        ' Each link names the article stored under its own number.
        Assert.Equal(2, CInt(Execute("select count(*) from article_imported_link l join article a on a.id = l.int_article and a.str_no = l.str_imported_articleno where l.int_company = @p0", company)))
    End Sub

    ''' <summary>
    ''' Supplier import (131) in two runs: a full run inserts both suppliers, then an incremental
    ''' run updates the changed one by its service Id.
    ''' </summary>
    <Fact>
    Public Sub VismaEAccountingSupplierImportStoresTheSuppliersAndUpdatesThemIncrementally()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma supplier test'); select scope_identity()"))
        Dim config = InsertConfigRow(company, group, 131, Nothing, "refresh-4")
        Execute("update external_sync_config set int_status = 2 where id = @p0", config) ' a full run: inserts only
        Dim first = Guid.NewGuid(), second = Guid.NewGuid()
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            ' After the list of two Ids, a second list request gets an empty array. The detail of
            ' each listed supplier is then fetched in turn.
            Dim requests = Serve(server, VismaToken, $"[{{""Id"":""{first}""}},{{""Id"":""{second}""}}]", VismaToken, "[]",
                                 VismaToken, $"{{""Id"":""{first}"",""SupplierNumber"":""L1"",""Name"":""Rörläggarna O'Brien AB"",""Address1"":""Storgatan 1"",""Address2"":""Box 12"",""EmailAddress"":""order@ror.se"",""ContactPersonEmail"":""kontakt@ror.se""}}",
                                 VismaToken, $"{{""Id"":""{second}"",""SupplierNumber"":""L2"",""Name"":""Värme AB"",""EmailAddress"":""info@varme.se""}}")
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
        End Using
        ' An incremental run (time_sync set by the first run) updates the changed supplier.
        Execute("update external_sync_config set time_lastrun = null, time_lastruncompleted = null where id = @p0", config)
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            Dim requests = Serve(server, VismaToken, $"[{{""Id"":""{second}""}}]", VismaToken, "[]",
                                 VismaToken, $"{{""Id"":""{second}"",""SupplierNumber"":""L2"",""Name"":""Värme och Kyla Öst AB"",""EmailAddress"":""order@varme.se""}}")
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
            ' The incremental list asks for changes from today's date, taken from the time_sync
            ' the first run set.
            Assert.Equal("/visma/v1/supplierlistitems?changedFromDate=" & Today.ToString("yyyy-MM-dd") & "&includeInactive=false", requests.Result(1).PathAndQuery)
        End Using
        Assert.Equal(2, CInt(Execute("select count(*) from imported_supplier where int_company = @p0", company)))
        ' Address1 and Address2 go to the two mailing address fields. EmailAddress, not
        ' ContactPersonEmail, becomes str_email.
        Assert.Equal("Rörläggarna O'Brien AB|Storgatan 1|Box 12|order@ror.se", Execute("select str_name + '|' + str_mailing_address + '|' + str_mailing_address2 + '|' + str_email from imported_supplier where int_company = @p0 and str_number = 'L1'", company))
        ' Finding the renamed supplier by guid_id, with the count still 2, shows the update
        ' matched the stored row by the service's Id.
        Assert.Equal("Värme och Kyla Öst AB|order@varme.se", Execute("select str_name + '|' + str_email from imported_supplier where int_company = @p0 and guid_id = @p1", company, second))
    End Sub

    ''' <summary>
    ''' Profit centre resync (132): the profit centres from the reply replace the stored one
    ''' ("OLD"). The company's imported suppliers are left alone.
    ''' </summary>
    <Fact>
    Public Sub VismaEAccountingProfitCentreResyncReplacesTheProfitCentresAndKeepsTheSuppliers()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma profit centres'); select scope_identity()"))
        Execute("insert into imported_supplier (int_company, str_number, str_name) values (@p0, 'L1', 'Värme AB')", company)
        Execute("insert into imported_profitcentre (int_company, str_code, str_name) values (@p0, 'OLD', 'Gammalt')", company)
        Dim config = InsertConfigRow(company, group, 132, Nothing, "refresh-6")
        Execute("update external_sync_config set int_status = 2 where id = @p0", config) ' a resync
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            ' One reply, with groups that each hold Items. The item's ShortName becomes str_code.
            Dim requests = Serve(server, VismaToken, $"[{{""Name"":""Kostnadsställen"",""Items"":[{{""Id"":""{Guid.NewGuid()}"",""Name"":""Norr"",""ShortName"":""N1""}}]}}]")
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
        End Using
        Assert.Equal(1, CInt(Execute("select count(*) from imported_supplier where int_company = @p0", company)))
        Assert.Equal("N1", Execute("select str_code from imported_profitcentre where int_company = @p0", company))
        Assert.Equal(1, CInt(Execute("select count(*) from imported_profitcentre where int_company = @p0", company)))
    End Sub

End Class
