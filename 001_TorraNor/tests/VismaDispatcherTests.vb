' The Visma Administration export (8) through the dispatcher, on the AdkNetWrapper stand-in.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub VismaExportWritesBackDocumentNumbersAndAddsTheSupplier()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Try
            Dim group = New Random().Next(100000, 900000)
            Dim company = CInt(Execute("insert into company (str_name) values ('Visma test'); select scope_identity()"))
            Dim preinvoice = CInt(Execute("insert into preinvoice (str_assigner) values (@p0); select scope_identity()", "Kund AB"))
            Dim supplierinvoice = CInt(Execute("insert into supplierinvoice (int_company) values (@p0); select scope_identity()", company))
            Const queue = "insert into external_sync (int_company, int_objecttype, int_task, str_data, int_writebackid, int_attempts) values (@p0, @p1, 0, @p2, @p3, 0); select scope_identity()"
            Execute(queue, company, 2, "<str_no>1001</str_no>", preinvoice)
            Dim supplier = CInt(Execute(queue, company, 4, "<str_number>2001</str_number><str_name>Grossist AB</str_name>", DBNull.Value))
            Execute(queue, company, 3, "<str_supplier_number>2001</str_supplier_number><str_invoice_number>F1</str_invoice_number>", supplierinvoice)
            Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
            RunDispatcherUntilCompleted(group, InsertConfigRow(company, group, MelroroCommon.externalSyncExportVisma, Nothing, "adk", folder, "0"), 60)

            Assert.Equal(1, CInt(Execute("select int_documentno from preinvoice where id = @p0", preinvoice)))
            Assert.Equal(1, CInt(Execute("select int_documentno from supplierinvoice where id = @p0", supplierinvoice)))
            Assert.Equal(2001, CInt(Execute("select int_writebackid from external_sync where id = @p0", supplier)))
            AdkNetWrapper.Api.AdkOpen("adk", folder)
            Dim found = AdkNetWrapper.Api.AdkCreateData(12)
            AdkNetWrapper.Api.AdkSetDouble(found, 0, 2001)
            AdkNetWrapper.Api.AdkSetStr(found, 1, "Grossist AB")
            Assert.Equal(0, AdkNetWrapper.Api.AdkFind(found).lRc)
        Finally
            AdkNetWrapper.Api.AdkClose()
            MelroroCommon.open_visma_path = ""
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
