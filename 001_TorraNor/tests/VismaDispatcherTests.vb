' The Visma Administration export (8) through the dispatcher, on the AdkNetWrapper stand-in.
Partial Public Class DispatcherTests

    ''' <summary>
    ''' Queues a preinvoice (object type 2), a supplier (4) and a supplier invoice (3) for a fresh
    ''' company and runs one export. Both invoices must get document number 1 written back to their
    ''' own rows. The supplier's queue row, queued with no writeback id, must end up holding its
    ''' number 2001 as int_writebackid.
    ''' </summary>
    <Fact>
    Public Sub VismaExportWritesBackDocumentNumbersAndAddsTheSupplier()
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma test'); select scope_identity()"))
        Dim preinvoice = CInt(Execute("insert into preinvoice (str_assigner) values (@p0); select scope_identity()", "Kund AB"))
        Dim supplierinvoice = CInt(Execute("insert into supplierinvoice (int_company) values (@p0); select scope_identity()", company))
        ' The preinvoice's id goes in as int_writebackid (@p3). The assertion below reads
        ' int_documentno from that same preinvoice row.
        Execute(VismaQueue, company, 2, "<str_no>1001</str_no>", preinvoice)
        Dim supplier = CInt(Execute(VismaQueue, company, 4, "<str_number>2001</str_number><str_name>Grossist AB</str_name>", DBNull.Value))
        Execute(VismaQueue, company, 3, "<str_supplier_number>2001</str_supplier_number><str_invoice_number>F1</str_invoice_number>", supplierinvoice)
        RunVismaExport(company, Sub(folder)
                                    ' The ADK must be reopened on the export's folder while the
                                    ' folder still exists. RunVismaExport closes the ADK and
                                    ' deletes the folder right after this callback returns.
                                    AdkNetWrapper.Api.AdkOpen("adk", folder)
                                    ' Builds a type-12 record keyed by field 0 (the number, set as
                                    ' a double) and field 1 (the name). An lRc of 0 from AdkFind
                                    ' shows the export stored the supplier under exactly those
                                    ' values.
                                    Dim found = AdkNetWrapper.Api.AdkCreateData(12)
                                    AdkNetWrapper.Api.AdkSetDouble(found, 0, 2001)
                                    AdkNetWrapper.Api.AdkSetStr(found, 1, "Grossist AB")
                                    Assert.Equal(0, AdkNetWrapper.Api.AdkFind(found).lRc)
                                End Sub)

        Assert.Equal(1, CInt(Execute("select int_documentno from preinvoice where id = @p0", preinvoice)))
        Assert.Equal(1, CInt(Execute("select int_documentno from supplierinvoice where id = @p0", supplierinvoice)))
        Assert.Equal(2001, CInt(Execute("select int_writebackid from external_sync where id = @p0", supplier)))
    End Sub

    ''' <summary>
    ''' Queues a supplier invoice and then an accrual (type 6) for the same supplier invoice, so
    ''' both are handled in one run. The accrual must finish with no error and a completion time.
    ''' </summary>
    <Fact>
    Public Sub VismaExportAddsAnAccrualAfterAnotherEntryAndCompletesIt()
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma accrual test'); select scope_identity()"))
        Dim supplierinvoice = CInt(Execute("insert into supplierinvoice (int_company) values (@p0); select scope_identity()", company))
        Execute(VismaQueue, company, 3, "<str_supplier_number>2001</str_supplier_number><str_invoice_number>F1</str_invoice_number>", supplierinvoice)
        ' The accrual's int_writebackid is the supplier invoice's id, the same as the entry queued
        ' before it. Its row number is 0.
        Dim accrual = CInt(Execute(VismaQueue, company, 6, "<time_accrual_start_date>2026-01-01</time_accrual_start_date><int_accrual_months>12</int_accrual_months>" &
                                   "<str_accrual_counter_account>1790</str_accrual_counter_account><int_rownumber>0</int_rownumber>", supplierinvoice))
        RunVismaExport(company)

        ' The accrual makes no data record of its own; the entry before it had freed its record already.
        Assert.True(IsDBNull(Execute("select str_error from external_sync where id = @p0", accrual)))
        Assert.False(IsDBNull(Execute("select time_completed from external_sync where id = @p0", accrual)))
    End Sub

    ''' <summary>
    ''' No supplier invoice entry is queued, so the accrual's supplier invoice never gets a document
    ''' number and the accrual records an error. The supplier queued after it still gets its
    ''' writeback of 2001, which shows the run goes on past the failing row.
    ''' </summary>
    <Fact>
    Public Sub VismaExportRecordsTheErrorOfAnAccrualWhoseSupplierInvoiceHasNoDocumentNumberAndGoesOn()
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma accrual error test'); select scope_identity()"))
        Dim supplierinvoice = CInt(Execute("insert into supplierinvoice (int_company) values (@p0); select scope_identity()", company))
        Dim accrual = CInt(Execute(VismaQueue, company, 6, "<time_accrual_start_date>2026-01-01</time_accrual_start_date><int_accrual_months>12</int_accrual_months>", supplierinvoice))
        Dim supplier = CInt(Execute(VismaQueue, company, 4, "<str_number>2001</str_number><str_name>Grossist AB</str_name>", DBNull.Value))
        RunVismaExport(company)

        Assert.False(IsDBNull(Execute("select str_error from external_sync where id = @p0", accrual)))
        Assert.Equal(2001, CInt(Execute("select int_writebackid from external_sync where id = @p0", supplier)))
    End Sub

    ''' <summary>
    ''' A project (type 1) whose data has no project number gets an error containing
    ''' "projectnummer". Its time_completed stays null, so the row stays open.
    ''' </summary>
    <Fact>
    Public Sub VismaExportRefusesANewProjectWithoutAProjectNumber()
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma project test'); select scope_identity()"))
        Dim project = CInt(Execute(VismaQueue, company, 1, "<str_workingsite>Kiruna</str_workingsite><time_start>2026-03-01</time_start>", DBNull.Value))
        RunVismaExport(company)

        Assert.Contains("projectnummer", CStr(Execute("select str_error from external_sync where id = @p0", project)))
        Assert.True(IsDBNull(Execute("select time_completed from external_sync where id = @p0", project)))
    End Sub

    Private Const VismaQueue = "insert into external_sync (int_company, int_objecttype, int_task, str_data, int_writebackid, int_attempts) values (@p0, @p1, 0, @p2, @p3, 0); select scope_identity()"

    ' Runs the Visma export once on the company's queue, into a company folder of its own that check
    ' may read before it is deleted.
    Private Sub RunVismaExport(company As Integer, Optional check As Action(Of String) = Nothing)
        ' A GUID-named folder keeps each run's company files apart from other tests.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Try
            Dim group = New Random().Next(100000, 900000)
            Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
            ' The config row carries the new folder, and check receives that folder once the run
            ' has completed.
            RunDispatcherUntilCompleted(group, InsertConfigRow(company, group, MelroroCommon.externalSyncExportVisma, Nothing, "adk", folder, "0"), 60)
            check?.Invoke(folder)
        Finally
            ' This cleanup runs even when the run or check fails. The ADK is closed before its
            ' folder is deleted, and open_visma_path is cleared so a later test does not start
            ' with this folder recorded as open.
            AdkNetWrapper.Api.AdkClose()
            MelroroCommon.open_visma_path = ""
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
