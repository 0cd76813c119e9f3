Imports System.Data.SqlClient

' Jobs that read their settings from the current external_sync_config row (rs1), as the dispatcher
' hands it to them, against the SQL Server stand-in (stubs/SqlServer/standin.sh starts it;
' STANDIN_DSN overrides where it listens). Outside services are a local listener.
Public Class StandInTests
    Implements IDisposable

    ''' <summary>
    ''' This connection owns the reader left in rs1, which stays open while a job reads the row.
    ''' Rows opens a connection of its own.
    ''' </summary>
    Private ReadOnly rowConnection As New SqlConnection(Dsn)
    ''' <summary>
    ''' The random company number is used only as int_company, which keeps each test's rows apart in
    ''' the shared database.
    ''' </summary>
    Private ReadOnly company As Integer = New Random().Next(100000, 900000)

    Public Sub New()
        ' The Swedish culture makes numbers format with a decimal comma, which is why Rows is
        ' expected to give "12,5".
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("sv-SE")
        MelroroCommon.dsn = Dsn
        ' conn2 and conn3 are opened before each test and disposed in Dispose. xUnit builds a new
        ' instance of the class for every test.
        MelroroCommon.conn2 = New SqlConnection(Dsn)
        MelroroCommon.conn2.Open()
        MelroroCommon.conn3 = New SqlConnection(Dsn)
        MelroroCommon.conn3.Open()
        rowConnection.Open()
    End Sub

    ''' <summary>Stores a config row and makes it the current row.</summary>
    Private Function UseConfigRow(resourceType As Integer, ParamArray parameters As String()) As Integer
        ' Names follow the argument positions: three arguments give str_parameter1 to
        ' str_parameter3, filled in that order.
        Dim names = parameters.Select(Function(p, i) "str_parameter" & (i + 1)).ToArray()
        ' Only column names are built into the SQL text; the values go in as parameters. The row
        ' is stored with int_status 1 and the name 'test'.
        Dim cmd As New SqlCommand($"insert into external_sync_config (int_company, int_resourcetype, int_status, str_name{String.Concat(names.Select(Function(n) ", " & n))}) " &
                                  $"values (@company, @type, 1, 'test'{String.Concat(names.Select(Function(n) ", @" & n))}); select scope_identity()", rowConnection)
        cmd.Parameters.AddWithValue("@company", company)
        cmd.Parameters.AddWithValue("@type", resourceType)
        For i = 0 To parameters.Length - 1
            cmd.Parameters.AddWithValue("@" & names(i), parameters(i))
        Next
        Dim id = CInt(cmd.ExecuteScalar())
        ' rs1 is left as an open reader already positioned on the new row by Read. It stays open
        ' until Dispose closes it.
        MelroroCommon.rs1 = New SqlCommand("select * from external_sync_config where id = " & id, rowConnection).ExecuteReader()
        MelroroCommon.rs1.Read()
        Return id
    End Function

    ''' <summary>The rows of a query, their fields joined by "|" (numbers and dates as Swedish text).</summary>
    Private Function Rows(sql As String) As String()
        Dim result As New List(Of String)
        Using conn As New SqlConnection(Dsn)
            conn.Open()
            Using reader = New SqlCommand(sql, conn).ExecuteReader()
                While reader.Read()
                    ' Each field goes through Format, so a date gives only yyyy-MM-dd and a null
                    ' gives an empty field.
                    result.Add(String.Join("|", Enumerable.Range(0, reader.FieldCount).Select(Function(i) Format(reader(i)))))
                End While
            End Using
        End Using
        Return result.ToArray()
    End Function

    ''' <summary>The wholesalers' files are in the Windows ANSI code page.</summary>
    Private Shared ReadOnly Windows1252 As Text.Encoding = Text.Encoding.GetEncoding(1252)

    Private Shared Function Format(value As Object) As String
        If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd")
        ' Decimals pass through Double, so trailing zeros drop: 3.00 gives "3", and 12.50 gives
        ' "12,5" under the sv-SE culture set in New.
        If TypeOf value Is Decimal OrElse TypeOf value Is Double Then Return CDbl(value).ToString()
        ' Any other value uses ToString. DBNull gives an empty string.
        Return value.ToString()
    End Function

    <Fact>
    Public Async Function FortnoxXmlRequestsCarryTheRowsDatabaseAndToken() As Task
        Using server As New LocalServer("fortnox/")
            UseConfigRow(MelroroCommon.externalSyncImportFortnoxArticle, server.Url, "db1", "tok")

            ' ServeOnce is started before the request is made, so awaiting it yields the request
            ' the job sent.
            Dim served = server.ServeOnce(200, "<articles><article><no>1</no></article></articles>")
            Dim reply = MelroroFortnox.FNRequestGet("articles", New Dictionary(Of String, String) From {{"page", "2"}})
            ' The GET goes to the resource name plus ".php" under the configured address. db and
            ' token come first, from parameters 2 and 3, followed by the extra query pairs.
            Assert.Equal("/fortnox/articles.php?db=db1&token=tok&page=2", (Await served).PathAndQuery)
            Assert.Equal("1", reply.Root.Element("article").Element("no").Value)

            served = server.ServeOnce(200, "<error><code>2000</code></error>")
            ' An error reply makes FNRequestSet throw. The request it sent is still awaited so its
            ' form can be checked.
            Dim ex = Assert.Throws(Of Exception)(Function() MelroroFortnox.FNRequestSet("<invoice><text>A &amp; B</text></invoice>", "invoice"))
            Dim request = Await served
            Assert.Equal("/fortnox/invoice.php?db=db1&token=tok", request.PathAndQuery)
            ' The XML is posted form-encoded as a single "xml" field.
            Assert.Equal("xml=" & Web.HttpUtility.UrlEncode("<invoice><text>A &amp; B</text></invoice>"), request.Body)
            Assert.StartsWith("FN export: Fel #", ex.Message)
        End Using
    End Function

    <Fact>
    Public Sub ProjectSegmentsFollowTheConfiguredFormat()
        Try
            ' With the default format, the number is split at dashes: segment 2 of "12-3-45" is
            ' 45. A segment that is not there, such as segment 1 of "12", gives 0.
            Assert.Equal(45, MelroroCommon.getProjectSegments("12-3-45", 2))
            Assert.Equal(0, MelroroCommon.getProjectSegments("12", 1))
            CommonTests.SetProjectFormat(1, 2, 2)
            ' With the fixed format set, the dash-free "1203045" gives 3 for segment 1 and 45 for
            ' segment 2, while the dashed form gives 0.
            Assert.Equal(3, MelroroCommon.getProjectSegments("1203045", 1))
            Assert.Equal(45, MelroroCommon.getProjectSegments("1203045", 2))
            Assert.Equal(0, MelroroCommon.getProjectSegments("12-03-045", 2))

            ' Without digits for segment 0 it comes from the project with the other two segments.
            Dim second = New Random().Next(10, 99)
            ' The random second segment, for example 42 giving the key "424321", keeps this lookup
            ' from matching rows left by other runs.
            Execute($"insert into project (int_project0, int_project1, int_project2) values (77, {second}, 4321)")
            MelroroCommon.project_format_0_length = 0
            Assert.Equal(77, MelroroCommon.getProjectSegments($"{second}4321", 0))
        Finally
            ' Restoring a zero format keeps the changed module state from leaking into other
            ' tests.
            CommonTests.SetProjectFormat(0, 0, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an Atom/OData feed with one entry per vendor number and name. Every other property is
    ''' fixed.
    ''' </summary>
    Private Shared Function VendorFeed(ParamArray vendors As (No As String, Name As String)()) As String
        Return "<feed xmlns=""http://www.w3.org/2005/Atom"" xmlns:d=""http://schemas.microsoft.com/ado/2007/08/dataservices"" " &
            "xmlns:m=""http://schemas.microsoft.com/ado/2007/08/dataservices/metadata""><id>VendorList</id><title>VendorList</title><updated>2024-03-01T10:00:00Z</updated>" &
            String.Concat(vendors.Select(Function(v) $"<entry><id>{v.No}</id><category term=""NAV.VendorList"" /><link rel=""edit"" href=""VendorList('{v.No}')"" /><title /><updated>2024-03-01T10:00:00Z</updated><author><name /></author>" &
                "<content type=""application/xml""><m:properties>" &
                $"<d:No>{v.No}</d:No><d:Name>{v.Name}</d:Name><d:Registration_No>556000-0000</d:Registration_No><d:Phone_No>08-123</d:Phone_No>" &
                "<d:Address>Gatan 1</d:Address><d:Address_2 /><d:Post_Code>111 22</d:Post_Code><d:City>Stad</d:City><d:Payment_Terms_Code>30</d:Payment_Terms_Code>" &
                "<d:Home_Page /><d:E_Mail>a@b.example</d:E_Mail><d:Blocked> </d:Blocked></m:properties></content></entry>")) &
            "</feed>"
    End Function

    <Fact>
    Public Async Function NavSupplierImportAddsNewAndUpdatesKnownSuppliers() As Task
        Using server As New LocalServer("NAV/OData/")
            ' The address is passed without its trailing slash. The job adds "/VendorList?"
            ' itself, as the first request shows.
            Dim configId = UseConfigRow(MelroroCommon.externalSyncImportDynamicsNavSuppliers, server.Url.TrimEnd("/"c), "dom/user", "pw")

            Dim served = server.ServeOnce(200, VendorFeed(("L1", "Grossist AB"), ("L2", "Rör AB")))
            NavIntegration.SyncHandlerNav()
            Assert.Equal("/NAV/OData/VendorList?", (Await served).PathAndQuery)

            ' The second feed has only L2, under a new name. The count of 2 below shows that L1
            ' was kept and L2 updated, not added twice.
            served = server.ServeOnce(200, VendorFeed(("L2", "Rör och Värme AB")))
            NavIntegration.SyncHandlerNav()
            Await served

            Assert.Equal(2, CInt(Execute($"select count(*) from imported_supplier where int_company = {company}")))
            Assert.Equal("Rör och Värme AB", Execute($"select str_name from imported_supplier where int_company = {company} and str_number = 'L2'"))
            ' A successful run stamps time_sync on the config row.
            Assert.False(IsDBNull(Execute($"select time_sync from external_sync_config where id = {configId}")))
        End Using
    End Function

    <Fact>
    Public Sub JalnevexExportWritesQueuedInvoicesToTheFolder()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Try
            ' The entry is queued with int_attempts 0. Its str_data holds the inner elements,
            ' which the export wraps in an invoice element.
            Dim entry = CInt(Execute($"insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts) values ({company}, 4, 0, '<no>1</no><sum>100</sum>', 0); select scope_identity()"))
            Dim configId = UseConfigRow(112, folder)
            Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
            MelroroJalnevex.syncHandlerJalnevex()

            Dim written = Directory.GetFiles(folder)
            Assert.Single(written)
            ' The written file's name starts with "invoice.", the entry id and a dot.
            Assert.StartsWith($"invoice.{entry}.", Path.GetFileName(written(0)))
            Assert.Equal("<invoice><no>1</no><sum>100</sum></invoice>", XDocument.Load(written(0)).ToString(SaveOptions.DisableFormatting))
            Assert.False(IsDBNull(Execute($"select time_completed from external_sync where id = {entry}")))
            ' A successful export raises int_attempts from 0 to 1 and stores the entry id as the
            ' config row's str_synckey.
            Assert.Equal(1, CInt(Execute($"select int_attempts from external_sync where id = {entry}")))
            Assert.Equal(CStr(entry), CStr(Execute($"select str_synckey from external_sync_config where id = {configId}")))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub JalnevexExportCountsAFailedFirstAttemptOfAnEntryQueuedWithoutACount()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Try
            ' int_attempts is not set here. The unclosed "<no>1" cannot become a well-formed
            ' invoice, so the export of this entry fails.
            Dim entry = CInt(Execute($"insert into external_sync (int_company, int_objecttype, int_task, str_data) values ({company}, 4, 0, '<no>1'); select scope_identity()"))
            UseConfigRow(112, folder)
            Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
            MelroroJalnevex.syncHandlerJalnevex()

            ' The failed attempt writes no file and leaves time_completed null, yet it still
            ' counts as attempt 1.
            Assert.Empty(Directory.GetFiles(folder))
            Assert.True(IsDBNull(Execute($"select time_completed from external_sync where id = {entry}")))
            Assert.Equal(1, CInt(Execute($"select int_attempts from external_sync where id = {entry}")))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub VismaExportAddsQueuedCustomersToTheCompany()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Try
            Dim entry = CInt(Execute($"insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts) values ({company}, 0, 0, " &
                                     "'<str_no>1001</str_no><str_assigner>Kund AB</str_assigner><str_invoice_city>Stad</str_invoice_city>', 0); select scope_identity()"))
            ' The parameters go in by position. The folder passed second is where the customer is
            ' looked up again below.
            UseConfigRow(MelroroCommon.externalSyncExportVisma, "adk", folder, "0", "", "")
            Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
            MelroroVisma.syncHandlerVisma()

            Assert.False(IsDBNull(Execute($"select time_completed from external_sync where id = {entry}")))
            ' int_writebackid receives the customer number 1001 taken from str_no.
            Assert.Equal(1001, CInt(Execute($"select int_writebackid from external_sync where id = {entry}")))
            ' The customer is read back through the same library: field 0 is set to the number, an
            ' lRc of 0 from AdkFind means it was found, and field "1" holds the name.
            Dim customer = AdkNetWrapper.Api.AdkCreateData(0)
            AdkNetWrapper.Api.AdkSetStr(customer, 0, "1001")
            Assert.Equal(0, AdkNetWrapper.Api.AdkFind(customer).lRc)
            Assert.Equal("Kund AB", MelroroVisma.getAdkValue(customer, "1", False, False))
        Finally
            ' Closing the library and clearing open_visma_path reset the state the export left
            ' behind, before the folder is deleted.
            AdkNetWrapper.Api.AdkClose()
            MelroroCommon.open_visma_path = ""
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub LundagrossistenPriceFileAddsAndUpdatesArticles()
        Dim file = Path.GetTempFileName()
        Dim supplier = "Lunda-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Try
            ' Both object_property names are made to exist before the import runs.
            If Execute("select count(*) from object_property where str_name = 'article_supplier'") = 0 Then Execute("insert into object_property (str_name) values ('article_supplier')")
            If Execute("select count(*) from object_property where str_name = 'article_unit'") = 0 Then Execute("insert into object_property (str_name) values ('article_unit')")
            ' The file is semicolon-separated with a header line, in code page 1252.
            IO.File.WriteAllLines(file, {"Rsk;Benämning;Mängdpris;Nettopris;Bruttopris;Enhet;Lundanr;Förp", "1234567;Rör 22 mm;900;1050;1999;M;L1;1"}, Windows1252)
            ' "LG" is put before the Rsk number, giving the article number LG1234567. The random
            ' supplier name keeps the count below to this run's articles.
            UseConfigRow(176, file, "LG", supplier, "", "0")
            MelroroPriceImport.syncHandlerPriceImport(Nothing)
            ' The second file changes the first article and adds a second one, so a count of 2
            ' means an update, not a duplicate.
            IO.File.WriteAllLines(file, {"Rsk;Benämning;Mängdpris;Nettopris;Bruttopris;Enhet;Lundanr;Förp", "1234567;Rör 22 mm Cu;900;1100;2050;M;L1;1", "7654321;Böj 22 mm;100;250;499;ST;L2;10"}, Windows1252)
            MelroroPriceImport.syncHandlerPriceImport(Nothing)

            Dim supplierNo = Execute($"select int_no from object_value where str_name = '{supplier}'")
            Assert.Equal(2, CInt(Execute($"select count(*) from article where int_supplier = {supplierNo}")))
            Using conn As New SqlConnection(Dsn)
                conn.Open()
                Dim article = New SqlCommand($"select str_name, dec_pricebuy, dec_price from article where int_supplier = {supplierNo} and str_no = 'LG1234567'", conn).ExecuteReader()
                Assert.True(article.Read())
                Assert.Equal("Rör 22 mm Cu", article("str_name"))
                ' Prices in the file are in hundredths: Nettopris 1100 gives dec_pricebuy 11, and
                ' Bruttopris 2050 gives dec_price 20.5.
                Assert.Equal(11D, CDec(article("dec_pricebuy")))
                Assert.Equal(20.5D, CDec(article("dec_price")))
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Async Function AhlsellEdiFileBecomesAnEdinoteWithItsLines() As Task
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Using web As New LocalServer("web/")
            Try
                ' Apostrophes end the segments. DTM gives the date, RFF+ON the order marking,
                ' RFF+VN the order number and CTA the reference. Each LIN starts a line, with IMD
                ' giving its name, QTY its quantity and unit, and PRI its price.
                IO.File.WriteAllText(Path.Combine(folder, "order.edi"),
                    "UNH+1+INVOIC:D:96A:UN'BGM+380+F123'DTM+137:20260301:102'RFF+ON:Märkning 1'RFF+VN:O-77'NAD+BY+55501::9'" &
                    "NAD+SU+7300009++AHLSELL SVERIGE AB'CTA+OC+:Anna'LIN+1++5012345:SA'PIA+5+5012345:SA'IMD+F++:::Kabel EKK'" &
                    "QTY+21:10:MTR'PRI+AAA:12.50'LIN+2++5099999:SA'PIA+5+5099999:SA'IMD+F++:::Dosa'QTY+21:2:ST'PRI+AAA:3.00'UNT+20+1'", Windows1252)
                ' "55501" is the same id as the file's NAD+BY party, the folder is where files are
                ' read, and "12" is stored as int_supplier.
                UseConfigRow(149, "55501", folder, "12")
                MelroroCommon.system_base_full_url = web.Url
                MelroroCommon.system_hash = "h"
                ' After storing the note, the job calls edinote_priceupdate.asp with the new
                ' edinote id and the system hash.
                Dim served = web.ServeOnce(200, "ok")
                MelroroEdiImport.syncHandlerEdiImport()

                Dim edinote = CInt(Execute($"select id from edinote where int_company = {company}"))
                Assert.Equal($"/web/edinote_priceupdate.asp?int_edinote={edinote}&hash=h", (Await served).PathAndQuery)
                Assert.Equal({"Anna|Märkning 1|O-77|12|2026-03-01"}, Rows($"select str_reference, str_ordermarking, str_ordernumber, int_supplier, time_date from edinote where id = {edinote}"))
                Assert.Equal({"5012345|Kabel EKK|10|12,5|MTR", "5099999|Dosa|2|3|ST"}, Rows($"select str_article_no, str_name, dec_quantity, dec_pricebuy, str_unit from edinote_line where int_edinote = {edinote} order by id"))
                Assert.Empty(Directory.GetFiles(folder))
                ' The processed file moves into a history subfolder of the import folder.
                Assert.Single(Directory.GetFiles(Path.Combine(folder, "history")))
            Finally
                MelroroCommon.system_base_full_url = Nothing
                Directory.Delete(folder, True)
            End Try
        End Using
    End Function

    <Fact>
    Public Sub AhlsellEdiFileWhoseLinesFailToParseLeavesNoEdinote()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Try
            IO.File.WriteAllText(Path.Combine(folder, "order.edi"),
                "UNH+1+INVOIC:D:96A:UN'BGM+380+F124'DTM+137:20260301:102'NAD+BY+55501::9'NAD+SU+7300009++AHLSELL SVERIGE AB'" &
                "LIN+1++5012345:SA'PIA+5+5012345:SA'IMD+F++:::Kabel EKK'QTY+21:tio:MTR'PRI+AAA:12.50'UNT+10+1'", Windows1252)
            UseConfigRow(149, "55501", folder, "12")
            ' The quantity "tio" is not a number. Line parsing therefore fails, no edinote is
            ' stored, and the file stays where it was.
            MelroroEdiImport.syncHandlerEdiImport()

            Assert.Equal(0, CInt(Execute($"select count(*) from edinote where int_company = {company}")))
            Assert.Single(Directory.GetFiles(folder))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub AhlsellEdiFileWhoseLineFailsToGoInLeavesNoEdinote()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Try
            ' The second line's quantity is too large for edinote_line.dec_quantity.
            IO.File.WriteAllText(Path.Combine(folder, "order.edi"),
                "UNH+1+INVOIC:D:96A:UN'BGM+380+F125'DTM+137:20260301:102'NAD+BY+55501::9'NAD+SU+7300009++AHLSELL SVERIGE AB'" &
                "LIN+1++5012345:SA'IMD+F++:::Kabel EKK'QTY+21:10:MTR'PRI+AAA:12.50'" &
                "LIN+2++5099999:SA'IMD+F++:::Dosa'QTY+21:1000000000000000000000:ST'PRI+AAA:3.00'UNT+12+1'", Windows1252)
            UseConfigRow(149, "55501", folder, "12")
            ' The first line alone would fit, so an empty edinote table shows that the note and
            ' its lines are stored all together or not at all.
            MelroroEdiImport.syncHandlerEdiImport()

            Assert.Equal(0, CInt(Execute($"select count(*) from edinote where int_company = {company}")))
            Assert.Single(Directory.GetFiles(folder))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' rs1 is closed before its connection is disposed. The null check covers a test that never
        ' called UseConfigRow.
        MelroroCommon.rs1?.Close()
        rowConnection.Dispose()
        MelroroCommon.conn2.Dispose()
        MelroroCommon.conn3.Dispose()
        MelroroCommon.dsn = ""
    End Sub

End Class
