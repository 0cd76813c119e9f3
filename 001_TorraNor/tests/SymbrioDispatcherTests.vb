' The dispatcher's Symbrio jobs against a local FTP server (Debian's python3-pyftpdlib): the invoice import (168)
' makes an edinote with its lines from the invoice XML, asks the web app to update the prices and moves the PDF;
' the project (165) and work order (166) exports upload their files.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub SymbrioInvoiceBecomesAnEdinoteWithLinesAndItsPdfIsMoved()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Symbrio test'); select scope_identity()"))
        If CInt(Execute("select count(*) from object_property where str_name = 'article_supplier'")) = 0 Then Execute("insert into object_property (str_name) values ('article_supplier')")
        Execute("insert into object_value (int_property, int_no, str_parameter) select id, @p0, @p1 from object_property where str_name = 'article_supplier'", group, $"symbrioSupplierIdentification=SUP{group}")
        Dim remote = NewFolder("Outgoing/Invoices_XML", "Outgoing/Invoices_PDF")
        File.WriteAllText(Path.Combine(remote, "Outgoing/Invoices_XML/INV1.xml"), "<SymbrioExtInvoice xmlns=""http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151""><InvoiceHead>" &
            $"<InvoiceDate>2024-03-01</InvoiceDate><PurchaserReference>Eva Ek</PurchaserReference><PurchaserCompanyCode>K-77</PurchaserCompanyCode><SupplierIdentification>SUP{group}</SupplierIdentification>" &
            "<SupplierCompanyName>Grossist AB</SupplierCompanyName><WorkOrderNo></WorkOrderNo><OrderHeadNo>O-9</OrderHeadNo></InvoiceHead>" &
            "<InvoiceLine><ArticleNo>A1</ArticleNo><ArticleName>Kabel</ArticleName><NetPrice>12.50</NetPrice><Quantity>2</Quantity><QuantityMeasurement>M</QuantityMeasurement></InvoiceLine>" &
            "<InvoiceLine><ArticleNo>A2</ArticleNo><ArticleName>Rör</ArticleName><NetPrice>3</NetPrice><Quantity>1</Quantity><QuantityMeasurement>ST</QuantityMeasurement></InvoiceLine></SymbrioExtInvoice>")
        File.WriteAllText(Path.Combine(remote, "Outgoing/Invoices_PDF/INV1.pdf"), "%PDF")
        Dim pdfFolder = NewFolder("")
        Dim ftp = StartFtpServer(remote)
        Using web As New LocalServer("web/")
            MelroroCommon.system_base_full_url = web.Url
            MelroroCommon.system_hash = "H"
            Dim priceUpdate = web.ServeOnce(200)
            Try
                Dim config = InsertConfigRow(company, group, 168, Nothing, ftp.Url, "ftp", "secret", "K-77", pdfFolder)
                RunDispatcherUntilCompleted(group, config, 60)
            Finally
                ftp.Server.Kill()
            End Try
            Dim edinote = CInt(Execute("select id from edinote where int_company = @p0 and int_supplier = @p1 and str_suppliername = 'Grossist AB' and str_reference = 'Eva Ek' and str_ordernumber = 'O-9'", company, group))
            Assert.Equal(2, CInt(Execute("select count(*) from edinote_line where int_edinote = @p0", edinote)))
            Assert.Equal("Kabel", Execute("select str_name from edinote_line where int_edinote = @p0 and str_article_no = 'A1' and dec_pricebuy = 12.5 and dec_quantity = 2 and str_unit = 'M'", edinote))
            Assert.True(priceUpdate.Wait(1000))
            Assert.Equal($"/web/edinote_priceupdate.asp?int_edinote={edinote}&hash=H", priceUpdate.Result.PathAndQuery)
        End Using
        Assert.Equal("%PDF", File.ReadAllText(Path.Combine(pdfFolder, "INV1.pdf")))
        Assert.Empty(Directory.GetFiles(Path.Combine(remote, "Outgoing"), "*", SearchOption.AllDirectories))
    End Sub

    ''' <summary>Runs the Symbrio export of the resource type for a new company with a closed project and a
    ''' work order under it; returns the kinds (name up to "_") of the files uploaded to Symbrio's Incoming folder.
    ''' With earlier > 0 that many such pairs, modified a second apart, come before it, the last half a second before
    ''' it, and a first run with Symbrio unreachable has taken the batch of 30 before the run that uploads.</summary>
    Private Shared Function SymbrioUploads(resourceType As Integer, Optional earlier As Integer = 0) As String()
        Dim root = NewFolder("Incoming")
        Dim ftp = StartFtpServer(root)
        Try
            Dim group = New Random().Next(100000, 900000)
            Dim company = CInt(Execute("insert into company (str_name) values ('Symbrio test'); select scope_identity()"))
            Const columns = "(int_company, int_project0, int_project1, int_project2, int_status, int_manager, time_created, time_modified, time_end) values (@p0, @p1, 1, 0, 2, 7, getdate(), @p2, '')"
            For n = 0 To earlier
                Dim modified = New Date(2024, 1, 1, 0, 0, 0, 250).AddSeconds(If(n > 0 AndAlso n = earlier, n - 0.5, n))
                Execute("insert into project " & columns, company, group * 100 + n, modified)
                Execute("insert into workorder " & columns, company, group * 100 + n, modified)
            Next
            Dim config = InsertConfigRow(company, group, resourceType, Nothing, If(earlier > 0, "ftp://127.0.0.1:1", ftp.Url), "ftp", "secret", "CC", "DEST")
            RunDispatcherUntilCompleted(group, config, 60)
            If earlier > 0 Then
                Execute("update external_sync_config set str_parameter1 = @p0, time_lastrun = null, time_lastruncompleted = null where id = @p1", ftp.Url, config)
                RunDispatcherUntilCompleted(group, config, 60)
            End If
            Return Directory.GetFiles(Path.Combine(root, "Incoming")).Select(Function(f) Path.GetFileName(f).Split("_"c)(0)).OrderBy(Function(f) f).ToArray()
        Finally
            ftp.Server.Kill()
            Directory.Delete(root, True)
        End Try
    End Function

    <Fact>
    Public Sub SymbrioProjectExportUploadsTheProjectAndItsWorkorderFiles()
        Assert.Equal({"AO", "HuvudProjekt", "Projekt"}, SymbrioUploads(165))
    End Sub

    <Fact>
    Public Sub SymbrioWorkorderExportUploadsTheMainProjectAndWorkorderFiles()
        Assert.Equal({"AO", "HuvudProjekt"}, SymbrioUploads(166))
    End Sub

    ''' <summary>The one modified within the second after the last of a batch of 30 goes in the next run.</summary>
    <Fact>
    Public Sub SymbrioExportsTakeWhatFollowsTheBatchInTheNextRun()
        Assert.Equal({"AO", "HuvudProjekt", "Projekt"}, SymbrioUploads(165, 30))
        Assert.Equal({"AO", "HuvudProjekt"}, SymbrioUploads(166, 30))
    End Sub

    ''' <summary>A file that fails after its XML went to the history folder is parked and the next file is still
    ''' imported: the invoice import (168, in debug) finds a folder under the first PDF's name in the PDF folder, the
    ''' order import (220) fetches from a folder of its own and cannot remove its files from Outgoing/PurchaserOrder.</summary>
    <Fact>
    Public Sub SymbrioImportsGoOnAfterAFileFailsPastItsMoveToHistory()
        Dim group = New Random().Next(100000, 900000)
        If CInt(Execute("select count(*) from object_property where str_name = 'article_supplier'")) = 0 Then Execute("insert into object_property (str_name) values ('article_supplier')")
        Execute("insert into object_value (int_property, int_no, str_parameter) select id, @p0, @p1 from object_property where str_name = 'article_supplier'", group, $"symbrioSupplierIdentification=SUP{group}")
        Dim remote = NewFolder("Outgoing/Invoices_XML", "Outgoing/Invoices_PDF", "Orders")
        Dim pdfFolder = NewFolder($"A{group}.pdf")
        For Each name In {$"A{group}", $"B{group}"}
            File.WriteAllText(Path.Combine(remote, $"Outgoing/Invoices_XML/{name}.xml"), "<x/>")
            File.WriteAllText(Path.Combine(remote, $"Outgoing/Invoices_PDF/{name}.pdf"), "%PDF")
            File.WriteAllText(Path.Combine(remote, $"Orders/{name}.xml"), "<SymbrioExtInvoice xmlns=""http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151""><InvoiceHead>" &
                $"<ArrivalDate>2024-03-01</ArrivalDate><PurchaserCompanyCode>K</PurchaserCompanyCode><SupplierIdentification>SUP{group}</SupplierIdentification><AccountRef></AccountRef></InvoiceHead></SymbrioExtInvoice>")
        Next
        Dim ftp = StartFtpServer(remote)
        Try
            RunDispatcherUntilCompleted(group, InsertConfigRow(0, group, 168, Nothing, ftp.Url, "ftp", "secret", "", pdfFolder, "1"), 60)
            Assert.Equal("%PDF", File.ReadAllText(Path.Combine(pdfFolder, $"B{group}.pdf")))
            RunDispatcherUntilCompleted(group + 1, InsertConfigRow(0, group + 1, 220, Nothing, ftp.Url, "ftp", "secret", "NOMATCH", "/Orders"), 60)
            Assert.False(File.Exists(MelroroCommon.TEMP_FOLDER & $"B{group}.xml"))
        Finally
            ftp.Server.Kill()
        End Try
    End Sub

End Class
