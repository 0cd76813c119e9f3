' Hosted Briljant over SOAP (the BriljantASP client): the article import (224), the supplier invoice
' import (229) and the invoice-number readback (239). The service's address is the config row's
' (str_parameter2 for 224 and 229, str_parameter3 for 239); a LocalServer answers GetData with a DataTable
' as the service serializes it.
Partial Public Class DispatcherTests

    ''' <summary>
    ''' Builds the SOAP response the service sends, with all columns as strings. WriteEndDocument
    ''' closes every element still open.
    ''' </summary>
    Private Shared Function GetDataResponse(columns As String(), ParamArray rows As Object()()) As String
        Dim table As New DataTable("result")
        For Each column In columns
            table.Columns.Add(column)
        Next
        For Each row In rows
            table.Rows.Add(row)
        Next
        Dim soap As New Text.StringBuilder
        Using writer = Xml.XmlWriter.Create(soap)
            writer.WriteStartElement("s", "Envelope", "http://schemas.xmlsoap.org/soap/envelope/")
            writer.WriteStartElement("s", "Body", "http://schemas.xmlsoap.org/soap/envelope/")
            writer.WriteStartElement("GetDataResponse", "Briljant")
            writer.WriteStartElement("GetDataResult", "Briljant")
            CType(table, Xml.Serialization.IXmlSerializable).WriteXml(writer)
            writer.WriteEndDocument()
        End Using
        Return soap.ToString()
    End Function

    <Fact>
    Public Sub BriljantArticleImportStoresTheArticles()
        ' A random group keeps the rows of concurrent or earlier runs out of this test's
        ' dispatcher run.
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Briljant test'); select scope_identity()"))
        Using server As New LocalServer("briljant/")
            ' The server URL takes the str_parameter2 position, and "7" is the id that is sent as
            ' iID.
            Dim config = InsertConfigRow(company, group, 224, Nothing, "", server.Url, "user", "secret", "7")
            ' The third name has an apostrophe as its 50th character, the column's last.
            Dim requests = Serve(server, GetDataResponse({"anr", "namn", "inpris"}, {"000123", "Skruv", "12,50"}, {"456", "Mutter", "3"},
                                                         {"789", "Kopplingsdosa infälld 65 mm betong, 10-pack, Klas' sortiment", "40"}))
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
            ' The article import asks database df for the far table, passing the row's id of 7.
            Assert.Contains("<strDb>df</strDb><iID>7</iID><strSQL>select * from far</strSQL>", requests.Result(0).Body)
        End Using
        ' The leading zeros of "000123" are dropped, the Swedish "12,50" becomes 12.5, and the
        ' third name is cut to 50 characters, so its apostrophe is kept as the final character,
        ' neither doubled nor dropped.
        Assert.Equal(3, CInt(Execute("select count(*) from imported_article where int_company = @p0", company)))
        Assert.Equal("Skruv", Execute("select str_name from imported_article where int_company = @p0 and str_no = '123'", company))
        Assert.Equal(12.5D, CDec(Execute("select dec_pricebuy from imported_article where int_company = @p0 and str_no = '123'", company)))
        Assert.Equal("Kopplingsdosa infälld 65 mm betong, 10-pack, Klas'", Execute("select str_name from imported_article where int_company = @p0 and str_no = '789'", company))
    End Sub

    <Fact>
    Public Sub BriljantReadbackWritesTheInvoiceNumberToThePreinvoice()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Briljant readback test'); select scope_identity()"))
        Dim preinvoice = CInt(Execute("insert into preinvoice (str_assigner) values ('Kund AB'); select scope_identity()"))
        ' A queue entry of object type 2, flagged for readback and pointing at the preinvoice
        ' through int_writebackid.
        Dim entry = CInt(Execute("insert into external_sync (int_company, int_objecttype, int_writebackid, int_readback) values (@p0, 2, @p1, 1); select scope_identity()", company, preinvoice))
        Using server As New LocalServer("briljant/")
            ' For 239 the URL moves one place on, to str_parameter3, after an extra empty
            ' parameter.
            Dim config = InsertConfigRow(company, group, 239, Nothing, "", "", server.Url, "user", "secret", "7")
            Dim requests = Serve(server, GetDataResponse({"r"}, {"5012"}))
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
            ' The readback query names the queue entry by its id.
            Assert.Contains($"(id:{entry})", requests.Result(0).Body)
        End Using
        ' The returned number 5012 becomes the preinvoice's document number, and the entry's
        ' readback flag is cleared.
        Assert.Equal(5012, CInt(Execute("select int_documentno from preinvoice where id = @p0", preinvoice)))
        Assert.Equal(0, CInt(Execute("select int_readback from external_sync where id = @p0", entry)))
    End Sub

    <Fact>
    Public Sub BriljantSupplierInvoiceImportStoresTheSumWithoutVat()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Briljant supplier invoice test'); select scope_identity()"))
        Using server As New LocalServer("briljant/")
            Dim config = InsertConfigRow(company, group, 229, Nothing, "", server.Url, "user", "secret", "7")
            ' Two responses are served in order: the supplier invoice rows, then the project
            ' lookup.
            Dim requests = Serve(server, GetDataResponse({"fnr", "dat", "namn", "bel", "moms", "rest", "rlf.ref"}, {"501", "20260301", "Grossist AB", "1250", "250", "0", "F-77"}),
                                 GetDataResponse({"proj"}, {"1234"}))
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
        End Using
        ' bel 1250 minus moms 250 gives a dec_sum of 1000, while dec_invoice_total keeps the gross
        ' 1250.
        Assert.Equal(1000D, CDec(Execute("select dec_sum from imported_supplierinvoice where int_company = @p0", company)))
        Assert.Equal(1250D, CDec(Execute("select dec_invoice_total from imported_supplierinvoice where int_company = @p0", company)))
    End Sub

End Class
