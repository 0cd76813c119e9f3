' The Fortnox supplier import and export of the old XML API (54 and 51, base URL from str_parameter1)
' through the dispatcher. The import stores '' as the supplier's OCR flag, an integer column (as v3's
' import 76 does).
Partial Public Class DispatcherTests

    ''' <summary>
    ''' Job 54 gets the local server's URL as its first parameter, and "db1" and "tok" as the next
    ''' two. The export test below shows those two coming back as the db and token query arguments.
    ''' </summary>
    <Fact>
    Public Sub FortnoxSupplierImportStoresTheSuppliers()
        Using server As New LocalServer("fortnox/")
            ' The upper bound of Next is exclusive, so the group lies between 100000 and 899999.
            ' The same group goes into the config row and into the dispatcher run.
            Dim group = New Random().Next(100000, 900000)
            ' scope_identity() returns the new company's id in the same batch, so Execute yields
            ' it as its scalar result.
            Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox suppliers'); select scope_identity()"))
            Dim configId = InsertConfigRow(company, group, 54, Nothing, server.Url, "db1", "tok")
            ' A single answer holding one supplier. Its pg, phone, address and several other tags
            ' are empty elements, so the import has to cope with empty values.
            server.ServeOnce(200, "<suppliers><supplier><supplierno>L1</supplierno><name>Grossist AB</name><orgno>556000-0000</orgno><bg>123-4567</bg><pg /><phone />" &
                "<address /><address2 /><zip /><city>Stad</city><supplierpaycond>30</supplierpaycond><email /><preacct /></supplier></suppliers>")
            ' Runs the dispatcher for this group until the row completes, with 30 as its time
            ' limit.
            RunDispatcherUntilCompleted(group, configId, 30)
            ' In SQL Server, + gives null if any part is null, so a match proves that name, bank
            ' giro and OCR were all stored. The OCR column, written '' by the import, reads back 0
            ' because SQL Server converts an empty string to int 0.
            Assert.Equal("Grossist AB|123-4567|0", Execute("select str_name + '|' + str_bgiro + '|' + cast(int_ocr_supplier as varchar(10)) from imported_supplier where int_company = @p0 and str_number = 'L1'", company))
        End Using
    End Sub

    <Fact>
    Public Sub FortnoxSupplierExportLeavesOutTheTagsASupplierLacks()
        Using server As New LocalServer("fortnox/")
            Dim group = New Random().Next(100000, 900000)
            Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox suppliers'); select scope_identity()"))
            ' The export job for this company, pointed at the local server with the same db and
            ' token.
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncExportFortnox, Nothing, server.Url, "db1", "tok")
            ' The first supplier carries every tag the export maps. The second one, in the insert
            ' below, has only number, name and city.
            Dim full = "<str_number>L1</str_number><str_organisation_number>556000-0000</str_organisation_number><str_name>Grossist AB</str_name>" &
                "<str_mailing_address>Gatan 1</str_mailing_address><str_mailing_address2>Box 2</str_mailing_address2><str_zipcode>111 22</str_zipcode>" &
                "<str_city>Stad</str_city><str_telephone>08-1</str_telephone><str_telephone2>08-2</str_telephone2><str_email>a@grossist.se</str_email>" &
                "<str_bgiro>123-4567</str_bgiro><str_pgiro>12345-6</str_pgiro><str_termsofpayment>30</str_termsofpayment><str_our_customer_number>K9</str_our_customer_number>"
            ' Two queue entries of object type 4 and task 0 for this company, inserted in one
            ' statement. The export is expected to send them in this order.
            Execute("insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts) values (@p0, 4, 0, @p1, 0), (@p0, 4, 0, @p2, 0)",
                    company, full, "<str_number>L2</str_number><str_name>Bygg AB</str_name><str_city>Ort</str_city>")
            ' Without this wait, the dispatcher could read a company list cached before these
            ' entries existed and pass the company by.
            Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
            ' One answer per request, in order: two answers for the two suppliers. The task
            ' completes once every answer has been served.
            Dim served = Serve(server, "<contact><id>1</id></contact>", "<contact><id>2</id></contact>")
            RunDispatcherUntilCompleted(group, configId, 30)
            Assert.True(served.Wait(5000), "the service got fewer requests than it has answers")
            ' Both suppliers go to the same set_contact.php path, carrying the db and token from
            ' the config's parameters.
            Assert.Equal({"/fortnox/set_contact.php?db=db1&token=tok", "/fortnox/set_contact.php?db=db1&token=tok"}, served.Result.Select(Function(r) r.PathAndQuery))
            ' Each body is a form field xml= holding the URL-encoded supplier XML. Stripping the
            ' prefix and decoding yields the element parsed here.
            Dim sent = served.Result.Select(Function(r) XElement.Parse(Web.HttpUtility.UrlDecode(r.Body.Substring("xml=".Length)))).ToArray()
            ' Mapping checked on the full supplier: str_organisation_number goes to orgno,
            ' str_mailing_address2 to address2, and str_our_customer_number to custno.
            Assert.Equal({"Grossist AB", "556000-0000", "Box 2", "a@grossist.se", "K9"}, {"name", "orgno", "address2", "email", "custno"}.Select(Function(n) sent(0).Element(n).Value))
            ' The tags the second supplier lacks are no elements at all.
            Assert.Equal({"Bygg AB", "Ort", Nothing, Nothing, Nothing}, {"name", "city", "orgno", "address2", "email"}.Select(Function(n) sent(1).Element(n)?.Value))
            ' No entry of this company may be left uncompleted or carry an error, so both sends
            ' must count as done.
            Assert.Equal(0, CInt(Execute("select count(*) from external_sync where int_company = @p0 and (time_completed is null or str_error is not null)", company)))
        End Using
    End Sub


    <Fact>
    Public Sub FortnoxSupplierInvoiceExportSendsAnInvoiceWithoutADocumentAndCodesOnlyTheRowsOfTheParametersAccounts()
        Using server As New LocalServer("fortnox/")
            Dim group = New Random().Next(100000, 900000)
            Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox supplier invoices'); select scope_identity()"))
            ' The trailing parameters are an empty one, then 6570 and 2640, the accounts whose
            ' rows get a code. In this invoice only the 2640 row matches, and it is coded VAT.
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncExportFortnox, Nothing, server.Url, "db1", "tok", "", "6570", "2640")
            ' Object type 3: a type F invoice totalling 1250 with 250 VAT, and four rows. They are
            ' 4010 with 1000, 2640 with 250, one with only a project and a zero amount, and one
            ' with only an account.
            Dim entry = CInt(Execute("insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts) values (@p0, 3, 0, @p1, 0); select scope_identity()", company,
                "<str_type_of_invoice>F</str_type_of_invoice><dec_total>1250</dec_total><dec_vat_amount>250</dec_vat_amount><str_supplier_number>L1</str_supplier_number>" &
                "<row><str_account_number>4010</str_account_number><dec_amount>1000</dec_amount></row><row><str_account_number>2640</str_account_number><dec_amount>250</dec_amount></row>" &
                "<row><str_project>P1</str_project><dec_amount>0</dec_amount></row><row><str_account_number>4010</str_account_number></row>"))
            Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
            ' A single answer, because the whole invoice goes out in one request, as Single()
            ' below requires.
            Dim served = Serve(server, "<sinvoice><id>5</id></sinvoice>")
            RunDispatcherUntilCompleted(group, configId, 30)
            Assert.True(served.Wait(5000), "the service got fewer requests than it has answers")
            Dim sent = XElement.Parse(Web.HttpUtility.UrlDecode(served.Result.Single().Body.Substring("xml=".Length)))
            ' With no document attached, the request still holds images/image/link, left empty.
            Assert.Equal("", sent.Element("images").Element("image").Element("link").Value)
            ' The row without an account is in neither parameter; the row without an amount is sent too.
            Assert.Equal({"", "VAT", "", ""}, sent.Element("sinvoicerows").Elements().Select(Function(r) r.Element("code").Value))
            ' The entry is marked completed and carries no error.
            Assert.Equal(1, CInt(Execute("select count(*) from external_sync where id = @p0 and time_completed is not null and str_error is null", entry)))
        End Using
    End Sub

    <Fact>
    Public Sub FortnoxSupplierExportThatCannotReachTheServiceStoresTheConnectionError()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox suppliers'); select scope_identity()"))
        ' Port 0 lets the system pick a free port. Stopping the listener right away leaves a port
        ' where nothing listens, so the export's connection is refused.
        Dim port = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        port.Start()
        Dim closedUrl = $"http://127.0.0.1:{CType(port.LocalEndpoint, Net.IPEndPoint).Port}/fortnox/"
        port.Stop()
        Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncExportFortnox, Nothing, closedUrl, "db1", "tok")
        ' One supplier entry, whose id is kept to read its stored error afterwards.
        Dim entry = CInt(Execute("insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts) values (@p0, 4, 0, '<str_number>L3</str_number><str_name>Bygg AB</str_name>', 0); select scope_identity()", company))
        Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
        RunDispatcherUntilCompleted(group, configId, 30)
        Dim stored = CStr(Execute("select str_error from external_sync where id = @p0", entry))
        ' The failed connection itself, not the null request stream written to after it.
        Assert.False(String.IsNullOrEmpty(stored))
        Assert.DoesNotContain("Object reference", stored)
    End Sub
End Class
