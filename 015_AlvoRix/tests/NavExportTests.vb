Imports System.IO
Imports System.Xml.Serialization
Imports AlvoRix.Dynamics.Nav
Imports AlvoRix.Dynamics.Nav.Actions
Imports AlvoRix.Dynamics.Nav.Models.xml
Imports AlvoRix.Infrastructure.Syncdata
Imports AlvoRix.Infrastructure.Utilities

''' <summary>
''' The NAV export: sync data mapped to the XML payload that is posted, serialized the way the
''' program does it.
''' </summary>
Public Class NavExportTests
    Inherits SwedishCulture

    ''' <summary>
    ''' Collects every message the exporters log; this list's Add is handed to each Export created
    ''' in these tests.
    ''' </summary>
    Private ReadOnly _log As New List(Of String)
    Private ReadOnly _nav As New Export(AddressOf _log.Add)

    ''' <summary>
    ''' Serializes a payload as it is posted and parses it back, so tests can assert on the element
    ''' names and values the receiver gets.
    ''' </summary>
    Private Shared Function Sent(Of T)(payload As T) As XElement
        Dim namespaces As New XmlSerializerNamespaces()
        ' Mapping the empty prefix to the empty namespace keeps XmlSerializer from writing its
        ' default xsi and xsd declarations on the root.
        namespaces.Add("", "")
        Dim textWriter As New StringWriter()
        Using writer As New XmlTextWriterFull(textWriter)
            Call New XmlSerializer(GetType(T)).Serialize(writer, payload, namespaces)
        End Using
        ' The StringWriter is read only after the writer is disposed, so all output has been
        ' flushed into it.
        Return XDocument.Parse(textWriter.ToString()).Root
    End Function

    <Fact>
    Public Sub Timereport_becomes_journal_lines()
        ' There are four rows: an item of 2 at price 100 with 10 % discount, a row with quantity
        ' 0, a row with no article number, and an excluded working-time row of 3 hours.
        Dim sync = XDocument.Parse(
            "<TimereportSyncData><id>55</id><int_salesman>7</int_salesman><int_office>3</int_office>" &
            "<str_project>1001</str_project><str_description>Byte av kabel</str_description><time_date>2024-03-01</time_date>" &
            "<int_project_debitmethod>1</int_project_debitmethod><int_debitmethod>1</int_debitmethod>" &
            "<row><str_article_no>120</str_article_no><dec_quantity>2</dec_quantity><str_unit>st</str_unit><dec_price>100</dec_price><dec_pricebuy>60</dec_pricebuy><dec_discount>10</dec_discount><str_category>Material</str_category><int_exclude>0</int_exclude></row>" &
            "<row><str_article_no>121</str_article_no><dec_quantity>0</dec_quantity><dec_price>100</dec_price><dec_pricebuy>60</dec_pricebuy><int_exclude>0</int_exclude></row>" &
            "<row><str_article_no></str_article_no><dec_quantity>1</dec_quantity><dec_price>100</dec_price><dec_pricebuy>60</dec_pricebuy><int_exclude>0</int_exclude></row>" &
            "<row><str_article_no>5</str_article_no><dec_quantity>3</dec_quantity><str_unit>tim</str_unit><dec_price>500</dec_price><dec_pricebuy>300</dec_pricebuy><str_category>Arbetstid</str_category><int_exclude>1 </int_exclude></row>" &
            "</TimereportSyncData>")

        ' With "minus" as the second argument, quantity and line amount come out negative, while
        ' unit price and total cost stay positive.
        Dim xml = Sent(_nav.TimereportMapping(sync, "minus"))

        Assert.Equal("TimeTransaction", xml.Name.LocalName)
        ' Rows with no quantity or no article are not sent.
        Dim lines = xml.Elements("JobJournalLine").ToList()
        Assert.Equal(2, lines.Count)
        ' Line numbers step by 10000 over the rows actually sent, so skipped rows leave no gaps.
        Assert.Equal({"10000", "20000"}, lines.Select(Function(l) l.Element("JournalLineNo").Value).ToArray())
        Dim item = lines(0)
        Assert.Equal("Item", item.Element("Type").Value)
        Assert.Equal("120", item.Element("No").Value)
        Assert.Equal("1001", item.Element("ProjectNo").Value)
        Assert.Equal("55", item.Element("DocumentNo").Value)
        Assert.Equal("-2", item.Element("Quantity").Value)
        ' Worked: price 100 less 10 % gives 90. Then 2 × 90 = 180 is sent as -180, and the total
        ' cost is the purchase price 60 × 2 = 120.
        Assert.Equal("90", item.Element("UnitPrice").Value)
        Assert.Equal("-180", item.Element("LineAmount").Value)
        Assert.Equal("120", item.Element("TotalCost").Value)
        Assert.Equal("true", item.Element("Additional").Value)
        Assert.Null(item.Element("NegativeTime"))
        ' Working time is a resource line of the salesman; an excluded row sends no price.
        Dim work = lines(1)
        ' The int_exclude value "1 " has a trailing space and still counts as excluded.
        Assert.Equal("Resource", work.Element("Type").Value)
        Assert.Equal("7", work.Element("No").Value)
        Assert.Equal("0", work.Element("UnitPrice").Value)
        Assert.Equal("0", work.Element("LineAmount").Value)
        ' Cost is still sent for an excluded row: purchase price 300 × 3 = 900.
        Assert.Equal("900", work.Element("TotalCost").Value)
    End Sub

    <Fact>
    Public Sub Invoice_becomes_a_sales_invoice_with_its_posting_group()
        ' The invoice has one article row, one text row and two time report numbers.
        Dim sync = XDocument.Parse(
            "<InvoiceSyncdata><str_no>K10</str_no><str_assigner>Bygg AB</str_assigner><str_invoice_city>Lund</str_invoice_city>" &
            "<str_bookkeeping_template>KONC-SYD</str_bookkeeping_template><int_buildservice>1</int_buildservice>" &
            "<str_project>1001</str_project><int_office>3</int_office>" &
            "<row><str_type_of_row>A</str_type_of_row><str_imported_articleno>120</str_imported_articleno><str_name>Kabel</str_name><dec_quantity>2</dec_quantity><dec_price>100</dec_price><dec_pricesum>200</dec_pricesum></row>" &
            "<row><str_type_of_row>T</str_type_of_row><str_name>Text</str_name></row>" &
            "<int_timereport>501</int_timereport><int_timereport>502</int_timereport></InvoiceSyncdata>")

        ' The second argument ends up as MelroroNo in the header.
        Dim xml = Sent(_nav.InvoiceMapping(sync, 9001))

        Assert.Equal("SalesInvoiceList", xml.Name.LocalName)
        Dim header = xml.Element("SalesInvoiceHeader")
        Assert.Equal("K10", header.Element("BillToCustomerNo").Value)
        Assert.Equal("Bygg AB", header.Element("SellToCustomerName").Value)
        ' Template KONC-SYD with int_buildservice 1 maps to the posting group KONC-BYGG.
        Assert.Equal("KONC-BYGG", header.Element("GenBusPostingGroup").Value)
        Assert.Equal("9001", header.Element("MelroroNo").Value)
        Dim lines = header.Elements("SalesInvoiceLine").ToList()
        Assert.Equal({"10000", "20000"}, lines.Select(Function(l) l.Element("LineNo").Value).ToArray())
        Assert.Equal("Item", lines(0).Element("Type").Value)
        Assert.Equal("120", lines(0).Element("Number").Value)
        Assert.Equal("200", lines(0).Element("Amount").Value)
        ' A text row of type T is still sent as a line, with an empty Type.
        Assert.Equal("", lines(1).Element("Type").Value)
        ' Each int_timereport element becomes its own TimereportLine, in document order.
        Assert.Equal({"501", "502"}, header.Elements("TimereportLine").Select(Function(t) t.Value).ToArray())

        ' The sync document is edited in place, and InvoiceMapping reads it again on each call, so
        ' the assertions below see the new values.
        sync.Root.Element("str_bookkeeping_template").Value = "BYGG"
        sync.Root.Element("int_buildservice").Value = "0"
        ' BYGG with int_buildservice 0 gives INRIKES, while EXPORT passes through unchanged.
        Assert.Equal("INRIKES", _nav.InvoiceMapping(sync, 9001).SalesInvoiceHeader.GenBusPostingGroup)
        sync.Root.Element("str_bookkeeping_template").Value = "EXPORT"
        Assert.Equal("EXPORT", _nav.InvoiceMapping(sync, 9001).SalesInvoiceHeader.GenBusPostingGroup)
    End Sub

    <Fact>
    Public Sub Supplier_invoice_lines_are_sent_only_when_booked()
        ' Both cases share three rows: a project row with a 10 % charge, a VAT row marked not to
        ' be inserted, and an excluded row of -20.
        Dim data = "<str_type_of_invoice>F</str_type_of_invoice><str_supplier_number>L20</str_supplier_number>" &
            "<str_invoice_number>F-77</str_invoice_number><dec_total>1250</dec_total><dec_vat_amount>250</dec_vat_amount>" &
            "<row><str_account_number>4010</str_account_number><str_project>1001</str_project><dec_amount>1000</dec_amount><int_insertspcs>1</int_insertspcs><dec_chargepercent>10</dec_chargepercent><int_exclude>0</int_exclude><int_debitmethod>2</int_debitmethod></row>" &
            "<row><str_account_number>2640</str_account_number><str_project> </str_project><dec_amount>250</dec_amount><int_insertspcs>0</int_insertspcs></row>" &
            "<row><str_account_number>4020</str_account_number><str_project> </str_project><dec_amount>-20</dec_amount><int_insertspcs>1</int_insertspcs><int_exclude>1</int_exclude></row>"
        ' Here the row status 3 equals the third number passed to SupplierinvoiceMapping; in the
        ' cancelled case below, status 4 equals the fourth.
        Dim booked = Utils.CreateSyncData(Of SupplierinvoiceSyncdata)(XDocument.Parse($"<SupplierinvoiceSyncdata><int_status>3</int_status>{data}</SupplierinvoiceSyncdata>"))

        ' "77" is written to REKYLNO in the header.
        Dim xml = Sent(_nav.SupplierinvoiceMapping(booked, "77", 3, 4))

        Assert.Equal("PurchaseInvoice", xml.Name.LocalName)
        Dim header = xml.Element("PurchaseHeader")
        Assert.Equal("L20", header.Element("BuyFromVendorNo").Value)
        Assert.Equal("77", header.Element("REKYLNO").Value)
        ' TotalAmount is the total less VAT: 1250 - 250 = 1000. The amount including VAT is
        ' dec_total itself.
        Assert.Equal("1000", header.Element("TotalAmount").Value)
        Assert.Equal("1250", header.Element("TotalAmountInclVAT").Value)
        Assert.Null(header.Element("Maculate"))
        ' The row not to be inserted is skipped; a project row carries the charge in its price.
        Dim lines = header.Elements("PurchaseLine").ToList()
        Assert.Equal({"10000", "20000"}, lines.Select(Function(l) l.Element("LineNo").Value).ToArray())
        Assert.Equal("4010", lines(0).Element("Number").Value)
        ' Worked: amount 1000 plus the 10 % charge gives a unit price of 1100.
        Assert.Equal("1100", lines(0).Element("UnitPrice").Value)
        Assert.Equal("120", lines(0).Element("ProjectTaskNo").Value)
        ' Additionally follows int_exclude: 0 gives true on the first line, and 1 gives false on
        ' the second.
        Assert.Equal("true", lines(0).Element("Additionally").Value)
        Assert.Equal("-20", lines(1).Element("Amount").Value)
        Assert.Equal("false", lines(1).Element("Additionally").Value)

        Dim cancelled = Utils.CreateSyncData(Of SupplierinvoiceSyncdata)(XDocument.Parse($"<SupplierinvoiceSyncdata><int_status>4</int_status>{data}</SupplierinvoiceSyncdata>"))
        Dim cancelledXml = Sent(_nav.SupplierinvoiceMapping(cancelled, "77", 3, 4)).Element("PurchaseHeader")
        ' A cancelled invoice is sent as a header flagged Maculate 1 and with no purchase lines at
        ' all.
        Assert.Equal("1", cancelledXml.Element("Maculate").Value)
        Assert.Empty(cancelledXml.Elements("PurchaseLine"))
    End Sub

    <Fact>
    Public Sub Project_becomes_a_job_for_its_customer()
        Dim sync = Utils.CreateSyncData(Of ProjectSyncData)(XDocument.Parse(
            "<ProjectSyncData><str_project>1001</str_project><str_workingsite>Storgatan 1</str_workingsite><str_no> </str_no>" &
            "<int_project1>95</int_project1><int_status>1</int_status><int_debitmethod>1</int_debitmethod><int_price>5000</int_price></ProjectSyncData>"))

        ' WorkorderMapping returns a single project, wrapped here in a ProjectList so it
        ' serializes under the posted root. The trash customer is passed with surrounding spaces
        ' and comes out trimmed.
        Dim xml = Sent(New ProjectList With {.Project = _nav.WorkorderMapping(sync, " TRASH ")})

        Assert.Equal("ProjectList", xml.Name.LocalName)
        Dim project = xml.Element("Project")
        Assert.Equal("1001", project.Element("No").Value)
        ' With no customer number of its own the project goes to the trash customer.
        Assert.Equal("TRASH", project.Element("BillToCustomerNo").Value)
        Assert.Equal("Storgatan 1", project.Element("Description").Value)
        ' With int_project1 95 the posting group is internt and CustomerProject is No. Below, with
        ' 10 and a customer number, the group becomes externt.
        Assert.Equal("internt", project.Element("JobPostingGroup").Value)
        Assert.Equal("No", project.Element("CustomerProject").Value)
        Assert.Equal("True", project.Element("FixedTurnover").Value)

        ' The typed sync object is changed in place and mapped again; now the project's own
        ' customer number wins over the trash customer.
        sync.str_no = "K10"
        sync.int_project1 = "10"
        Dim external = _nav.WorkorderMapping(sync, "TRASH")
        Assert.Equal("K10", external.BillToCustomerNo)
        Assert.Equal("externt", external.JobPostingGroup)
    End Sub

    <Fact>
    Public Sub Payload_is_posted_as_escaped_text_in_a_soap_envelope()
        ' The server path has to match the start of the URL given to MakeRequest, or the listener
        ' never receives the request.
        Using server As New LocalServer("NAV/WS/")
            Dim nav As New Export(AddressOf _log.Add) With {.UserName = "u", .Password = "p"}
            Dim payload = "<?xml version=""1.0"" encoding=""utf-16""?>" & vbCrLf & "<TimeTransaction>" & vbCrLf &
                "  <JobJournalLine>" & vbCrLf & vbTab & "<Description>Rör &amp; kopplingar</Description>" & vbCrLf & "  </JobJournalLine>" & vbCrLf & "</TimeTransaction>"

            ' ServeOnce starts before MakeRequest because the server answers only once a request
            ' arrives. Its result is read after the call returns.
            Dim served = server.ServeOnce(200, "<reply>ok</reply>")
            ' The payload arrives with a utf-16 declaration, line breaks, indenting and an escaped
            ' ampersand.
            Dim reply = nav.MakeRequest(server.Url & "WS_ImportXMLToNav", payload, "PostProjectJournalLineXml")
            Dim request = served.Result

            Assert.Equal("<reply>ok</reply>", reply)
            ' SOAPAction is the codeunit namespace, a colon, and the method name given as the
            ' third argument.
            Assert.Equal("urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:PostProjectJournalLineXml", request.Headers("SOAPAction"))
            Dim ws As XNamespace = "urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav"
            ' The payload travels as escaped text inside txtXml; reading Value unescapes it back
            ' into an XML string.
            Dim txtXml = XDocument.Parse(request.Body).Descendants(ws + "PostProjectJournalLineXml").Elements(ws + "txtXml").Single().Value
            ' The sent text is declared as utf-8 and the whitespace between elements is gone. The
            ' ampersand survives as text once parsed.
            Assert.StartsWith("<?xml version=""1.0"" encoding=""utf-8""?><TimeTransaction><JobJournalLine><Description>", txtXml)
            Assert.Equal("Rör & kopplingar", XDocument.Parse(txtXml).Root.Element("JobJournalLine").Element("Description").Value)

            served = server.ServeOnce(500, "<fault/>")
            ' A 500 answer makes MakeRequest throw a plain Exception whose message starts with
            ' "Error on webrequest".
            Dim ex = Assert.Throws(Of Exception)(Function() nav.MakeRequest(server.Url & "WS_ImportXMLToNav", payload, "PostProjectJournalLineXml"))
            Assert.StartsWith("Error on webrequest", ex.Message)
            ' Waiting on the server task makes sure the second request was fully answered before
            ' the listener is disposed.
            served.Wait()
        End Using
    End Sub

End Class
