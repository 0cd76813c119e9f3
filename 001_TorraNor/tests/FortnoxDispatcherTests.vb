' Fortnox jobs run through the dispatcher on the SQL Server stand-in, a local listener playing the service.
Partial Public Class DispatcherTests

    ''' <summary>Runs a Fortnox v3 job of the company through the dispatcher, its connectors (stubs/FortnoxAPILibrary,
    ''' appSetting FortnoxApiBaseUrl) pointed at a local listener that answers in turn; returns the requests.</summary>
    Private Shared Function RunFortnox3(company As Integer, resourceType As Integer, ParamArray bodies As String()) As List(Of (PathAndQuery As String, Headers As Specialized.NameValueCollection, Body As String))
        ' A random group makes the dispatcher pick up only the config row that is inserted here.
        Dim group = New Random().Next(100000, 900000)
        Using server As New LocalServer("3/", 18017) ' appSetting FortnoxApiBaseUrl of the tests' App.config
            ' The two parameters land in str_parameter1 and str_parameter2, and the rest stay
            ' empty.
            Dim configId = InsertConfigRow(company, group, resourceType, Nothing, "secret", "token")
            ' served completes once every answer has gone out, and it holds the requests in the
            ' order they came.
            Dim served = Serve(server, bodies)
            RunDispatcherUntilCompleted(group, configId, 30)
            ' The dispatcher can finish without using every answer; the five-second wait turns
            ' that case into a failed assertion rather than a hang.
            Assert.True(served.Wait(5000), "the service got fewer requests than it has answers")
            ' The requests are returned in the order they arrived, and callers check them by path.
            Return served.Result
        End Using
    End Function

    Private Shared Function FortnoxContact(no As String, name As String) As String
        ' Only the number and name vary; the other fields are fixed, and phone, email and VAT
        ' number are empty.
        Return $"<contact><custno>{no}</custno><orgno>556000-0000</orgno><name>{name}</name><address>Gatan 1</address><address2 /><zip>111 22</zip><city>Stad</city>" &
            "<phone /><pricelist>A</pricelist><phone2 /><email /><custtype>0</custtype><paycond>30</paycond><vatno /></contact>"
    End Function

    <Fact>
    Public Sub FortnoxCustomerImportReadsEveryCustomerOfTheRegister()
        ' The group and company are new on every run, so only this test's config row and customers
        ' are counted.
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox test'); select scope_identity()"))
        Using server As New LocalServer("fortnox/")
            ' The listener's URL goes in as the first parameter, ahead of "db1" and "tok".
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncImportFortnoxCustomer, Nothing, server.Url, "db1", "tok")
            ' The register and then each customer by number, the newest first: more requests than the host's connections.
            Serve(server, "<contacts>" & String.Concat({1, 2, 3}.Select(Function(i) $"<contact><id>{i}</id><custno>10{i}</custno></contact>")) & "</contacts>",
                  FortnoxContact("103", "3"), FortnoxContact("102", "2"), FortnoxContact("101", "1"))
            RunDispatcherUntilCompleted(group, configId, 30)
        End Using
        ' Each customer's name is the last digit of its number, so three matches show that every
        ' stored row took its details from its own request, even though the answers come newest
        ' first.
        Assert.Equal(3, CInt(Execute($"select count(*) from imported_customer where int_company = {company} and str_assigner = right(str_no, 1)")))
    End Sub

    <Fact>
    Public Sub Fortnox3ArticleImportFirstRunAsksForEveryArticle()
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox 3 test'); select scope_identity()"))
        ' The listener answers with an empty article list, so the job makes exactly the one
        ' request that Single checks.
        Dim served = RunFortnox3(company, MelroroCommon.externalSyncImportFortnox3Article, "<Articles TotalResources=""0"" TotalPages=""1"" />")
        ' No time_sync yet: changed since the epoch, not since this run less 30 minutes.
        Assert.Contains("lastmodified=1970-01-01", served.Single().PathAndQuery)
    End Sub

    <Fact>
    Public Sub Fortnox3MelroroArticleImportStoresAndLinksAnArticleWithoutANote()
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox 3 test'); select scope_identity()"))
        ' A random number gives the article a number and a unit of its own in the shared database.
        Dim number = New Random().Next(100000, 900000)
        ' The test makes sure an article_unit property exists and adds it only when there is none,
        ' so repeated runs do not add more.
        If CInt(Execute("select count(*) from object_property where str_name = 'article_unit'")) = 0 Then Execute("insert into object_property (str_name) values ('article_unit')")
        ' There are two answers: the list naming one changed article, then that article in full.
        RunFortnox3(company, MelroroCommon.externalSyncImportFortnox3MelroroArticle, $"<Articles TotalResources=""1"" TotalPages=""1""><ArticleSubset><ArticleNumber>F{number}</ArticleNumber></ArticleSubset></Articles>",
                    $"<Article><ArticleNumber>F{number}</ArticleNumber><Description>Kabel</Description><Unit>u{number}</Unit><Active>true</Active><PurchasePrice>12.50</PurchasePrice></Article>") ' a unit of its own
        ' No filter (str_parameter3) and no note: the article is stored and the company's link names it.
        Assert.Equal(1, CInt(Execute("select count(*) from article_imported_link l join article a on a.id = l.int_article and a.str_no = l.str_imported_articleno where l.int_company = @p0", company)))
    End Sub

    <Fact>
    Public Sub FortnoxInvoiceExportSendsAnInvoiceWithoutAProjectAndWritesItBack()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox test'); select scope_identity()"))
        Dim preinvoice = CInt(Execute("insert into preinvoice (str_assigner) values (@p0); select scope_identity()", "Kund AB"))
        Using server As New LocalServer("fortnox/")
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncExportFortnox, Nothing, server.Url, "db1", "tok")
            ' The queue entry's writeback id points at the preinvoice, and its data has rows but
            ' no project.
            Execute("insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts, int_writebackid, time_created) values (@p0, 2, 0, @p1, 0, @p2, getdate())", company,
                    "<str_no>501</str_no><row><str_name>Arbete</str_name><dec_quantity>2</dec_quantity></row>", preinvoice)
            Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
            Dim served = Serve(server, "<invoice><id>77</id></invoice>")
            RunDispatcherUntilCompleted(group, configId, 30)
            Assert.True(served.Wait(5000), "the service got fewer requests than it has answers")
            ' The body is form-encoded as xml=..., so the prefix is cut off and the rest is
            ' URL-decoded before it is parsed.
            Dim sent = XElement.Parse(Web.HttpUtility.UrlDecode(served.Result.Single().Body.Substring("xml=".Length)))
            ' With no project in the data, projectfollowupid is still sent, but empty.
            Assert.Equal("", sent.Element("projectfollowupid").Value)
        End Using
        ' The id from the answer, 77, lands in the preinvoice that the writeback id names.
        Assert.Equal(77, CInt(Execute("select int_documentno from preinvoice where id = @p0", preinvoice)))
    End Sub

    <Fact>
    Public Sub Fortnox3ExportSendsACustomerAndAnInvoiceWrittenBack()
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox 3 test'); select scope_identity()"))
        Dim preinvoice = CInt(Execute("insert into preinvoice (str_assigner) values (@p0); select scope_identity()", "Kund AB"))
        ' The entry's id is kept so the test can check below that the entry was marked done.
        Dim customer = CInt(Execute("insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts) values (@p0, 0, 0, '<str_assigner>Kund AB</str_assigner>', 0); select scope_identity()", company))
        ' No marking: the invoice is sent all the same.
        Execute("insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts, int_writebackid) values (@p0, 2, 0, @p1, 0, @p2)", company,
                "<str_no>501</str_no><time_date>2026-03-01</time_date><str_project>12</str_project><row><str_name>Arbete</str_name><dec_quantity>2</dec_quantity><dec_price>450</dec_price></row>", preinvoice)
        Execute("insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts) values (@p0, 4, 0, @p1, 0)", company,
                "<str_number>2001</str_number><str_name>Grossist AB</str_name><str_organisation_number>556677-8899</str_organisation_number>")
        Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
        ' There are four answers in request order, and the empty price list answer comes second.
        Dim served = RunFortnox3(company, MelroroCommon.externalSyncExportFortnox3, "<Customer><CustomerNumber>501</CustomerNumber></Customer>",
                                 "<PriceLists TotalResources=""0"" TotalPages=""1"" />", "<Invoice><DocumentNumber>9001</DocumentNumber></Invoice>", "<Supplier><SupplierNumber>2001</SupplierNumber></Supplier>")
        ' The requests go out in this order: customers, price lists, invoices, suppliers, one
        ' request each.
        Assert.Equal({"/3/customers", "/3/pricelists", "/3/invoices", "/3/suppliers"}, served.Select(Function(r) r.PathAndQuery))
        ' The supplier's number is its SupplierNumber, its organisation number the OrganisationNumber.
        Dim supplier = XElement.Parse(served(3).Body)
        Assert.Equal({"2001", "556677-8899"}, {supplier.Element("SupplierNumber").Value, supplier.Element("OrganisationNumber").Value})
        ' The customer entry gets a completion time once its request has been answered.
        Assert.False(IsDBNull(Execute("select time_completed from external_sync where id = @p0", customer)))
        ' The invoice's DocumentNumber, 9001, is written back to the preinvoice.
        Assert.Equal(9001, CInt(Execute("select int_documentno from preinvoice where id = @p0", preinvoice)))
    End Sub

    <Fact>
    Public Sub Fortnox3ExportUpdatesASupplierInvoiceWithoutAVatAmount()
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox 3 test'); select scope_identity()"))
        ' The entry has task 1 and update id 77, and its data carries no VAT element.
        Dim entry = CInt(Execute("insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts, str_updateid) values (@p0, 3, 1, @p1, 0, '77'); select scope_identity()", company,
                "<str_invoice_number>F77</str_invoice_number><dec_total>1000</dec_total><str_supplier_number>L1</str_supplier_number><str_invoice_date>2026-03-01</str_invoice_date>"))
        Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
        Dim served = RunFortnox3(company, MelroroCommon.externalSyncExportFortnox3, "<SupplierInvoice><GivenNumber>77</GivenNumber></SupplierInvoice>")
        ' No VAT amount is a VAT of 0.
        Assert.Equal("/3/supplierinvoices/77", served.Single().PathAndQuery)
        Assert.Equal("0", XElement.Parse(served.Single().Body).Element("VAT").Value)
        ' The entry counts as done only with a completion time and no error text.
        Assert.Equal(1, CInt(Execute("select count(*) from external_sync where id = @p0 and time_completed is not null and str_error is null", entry)))
    End Sub

    <Fact>
    Public Sub Fortnox3SupplierInvoiceImportFetchesAgainFromTheStartAfterAnInvoiceFailed()
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox 3 test'); select scope_identity()"))
        Dim group = New Random().Next(100000, 900000)
        Using server As New LocalServer("3/", 18017)
            ' A last run two hours ago is older than the hour's interval, so the row is due.
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncImportFortnox3Supplierinvoice, Now.AddHours(-2), "secret", "token")
            ' A time_sync equal to the last run makes this a follow-up run, not a first one.
            Execute("update external_sync_config set time_sync = time_lastrun where id = @p0", configId)
            ' The three answers come in turn: a list of invoices 1 and 2, a 503 for invoice 1, and
            ' invoice 2 in full.
            Dim served = Task.Run(Async Function()
                                      Await server.ServeOnce(200, "<SupplierInvoices TotalResources=""2"" TotalPages=""1""><SupplierInvoiceSubset><GivenNumber>1</GivenNumber></SupplierInvoiceSubset>" &
                                                                  "<SupplierInvoiceSubset><GivenNumber>2</GivenNumber></SupplierInvoiceSubset></SupplierInvoices>")
                                      Await server.ServeOnce(503, "<ErrorInformation><Message>Busy</Message></ErrorInformation>")
                                      Await server.ServeOnce(200, "<SupplierInvoice><GivenNumber>2</GivenNumber><Total>100.00</Total><VAT>25.00</VAT><Cancelled>false</Cancelled></SupplierInvoice>")
                                  End Function)
            RunDispatcherUntilCompleted(group, configId, 30)
            ' All three answers must have been used, so the job went on to invoice 2 after invoice
            ' 1 failed.
            Assert.True(served.Wait(5000), "the service got fewer requests than it has answers")
            ' Invoice 1 could not be fetched: the next run starts from the beginning, as a first run does, instead of after this run.
            Assert.True(IsDBNull(Execute("select time_sync from external_sync_config where id = @p0", configId)))
        End Using
    End Sub

    <Fact>
    Public Sub Fortnox3CustomerImportStoresTheCustomers()
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox 3 test'); select scope_identity()"))
        Dim served = RunFortnox3(company, MelroroCommon.externalSyncImportFortnox3Customer, "<Customers TotalResources=""1"" TotalPages=""1""><CustomerSubset><CustomerNumber>501</CustomerNumber></CustomerSubset></Customers>",
                                 "<Customer><CustomerNumber>501</CustomerNumber><Name>Bygg AB</Name><City>Stad</City><Active>true</Active><VATType>SEREVERSEDVAT</VATType></Customer>")
        ' After the list, the customer is fetched by its number.
        Assert.Equal("/3/customers/501", served.Last().PathAndQuery)
        ' Active true gives int_inactive 0, and VATType SEREVERSEDVAT gives int_buildservice 1.
        Assert.Equal("Bygg AB|Stad|1|0", Execute("select str_assigner + '|' + str_invoice_city + '|' + cast(int_buildservice as varchar) + '|' + cast(int_inactive as varchar) from imported_customer where int_company = @p0 and str_no = '501'", company))
    End Sub

    <Fact>
    Public Sub Fortnox3SupplierImportStoresTheSuppliers()
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox 3 test'); select scope_identity()"))
        ' The supplier's BG is stored in str_bgiro.
        RunFortnox3(company, MelroroCommon.externalSyncImportFortnox3Suppliers, "<Suppliers TotalResources=""1"" TotalPages=""1""><SupplierSubset><SupplierNumber>L1</SupplierNumber></SupplierSubset></Suppliers>",
                    "<Supplier><SupplierNumber>L1</SupplierNumber><Name>Grossist AB</Name><BG>123-4567</BG><Active>true</Active></Supplier>")
        ' It stores '' as the supplier's OCR flag, an integer column, as the old API's import 54 does.
        Assert.Equal("Grossist AB|123-4567|0", Execute("select str_name + '|' + str_bgiro + '|' + cast(int_ocr_supplier as varchar(10)) from imported_supplier where int_company = @p0 and str_number = 'L1'", company))
    End Sub

End Class
