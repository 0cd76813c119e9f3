Imports JalraTor
Imports JalraTor.Models
Imports AlvoRix.Dynamics.Nav.Actions
Imports AlvoRix.Dynamics.Nav.Models

Partial Module NavIntegration

    ''' <summary>
    ''' The dispatcher's Dynamics NAV handler. externalSyncExportDynamicsNav sends the company's queue
    ''' through processEntryNav. The imports read the NAV OData feed of the matching endpoint (base URL
    ''' str_parameter1, "domain/user" str_parameter2, password str_parameter3) page by page and store
    ''' each entry with that endpoint's mapping: a row that exists is updated, a new one is added.
    ''' </summary>
    Sub SyncHandlerNav()
        Dim company As Integer = rs1("int_company")
        Dim resync As Boolean = rs1("int_status") = externalSyncStatusResync
        Dim lastSync As Date = If(IsDBNull(rs1("time_sync")), New Date(1980, 1, 2), rs1("time_sync"))
        Select Case rs1("int_resourcetype")
            Case externalSyncExportDynamicsNav
                processExportQueue({1, 2, 3, 8, 10}, AddressOf processEntryNav)
                Exit Sub
            Case externalSyncImportDynamicsNavCustomer
                Dim filter = GetFilterString(resync, GetFromDate("imported_customer", lastSync, resync, company))
                Using db As New MelroroContext(dsn)
                    For Each p In navEntries(New NavCustomerList, filter)
                        Dim no As String = p("No")
                        Dim row = db.imported_customer.FirstOrDefault(Function(r) r.int_company = company AndAlso r.str_no = no)
                        If row Is Nothing Then db.imported_customer.Add(MapToImportedCustomer(company, p)) Else SetDataOnCustomerInDb(p, row)
                    Next
                    db.SaveChanges()
                End Using
            Case externalSyncImportDynamicsNavArticle
                GetFromDate("imported_article", lastSync, resync, company)
                Dim endpoint As New NavItemList
                Using db As New MelroroContext(dsn)
                    For Each p In navEntries(endpoint, "")
                        Dim no As String = p("No")
                        Dim row = db.imported_article.FirstOrDefault(Function(r) r.int_company = company AndAlso r.str_no = no)
                        If row Is Nothing Then db.imported_article.Add(endpoint.MapToImportedEntity(company, p)) Else endpoint.SetDataOnEntityInDb(p, row)
                    Next
                    db.SaveChanges()
                End Using
            Case externalSyncImportDynamicsNavMelroroArticle
                Dim endpoint As New NavItemList
                Using db As New MelroroContext(dsn)
                    For Each p In navEntries(endpoint, "")
                        Dim no As String = p("No")
                        Dim row = db.article.FirstOrDefault(Function(r) r.str_no = no)
                        If row Is Nothing Then db.article.Add(endpoint.MapToImportedEntity(p)) Else endpoint.SetDataOnEntityInDb(p, row)
                    Next
                    db.SaveChanges()
                End Using
            Case externalSyncImportDynamicsNavSupplierinvoice
                GetFromDate("imported_supplierinvoice", lastSync, resync, company)
                Dim invoices As New NavPurchaseInvoiceHeader
                Dim credits As New NavPurchaseCreditMemoHeader
                Using db As New MelroroContext(dsn)
                    For Each isCredit In {False, True}
                        For Each p In navEntries(If(isCredit, CType(credits, NavEndpoint), invoices), "")
                            Dim entity As imported_supplierinvoice = If(isCredit, credits.MapToSupplierinvoice(company, p), invoices.MapToSupplierinvoice(company, p))
                            If entity Is Nothing Then Continue For
                            Dim row = db.imported_supplierinvoice.FirstOrDefault(Function(r) r.int_company = company AndAlso r.int_documentno = entity.int_documentno AndAlso r.str_supplierinvoicetype = entity.str_supplierinvoicetype)
                            If row Is Nothing Then
                                db.imported_supplierinvoice.Add(entity)
                            ElseIf isCredit Then
                                credits.SetDataOnEntityInDb(p, row)
                            Else
                                invoices.SetDataOnEntityInDb(p, row)
                            End If
                        Next
                    Next
                    db.SaveChanges()
                End Using
            Case externalSyncImportDynamicsNavProjects
                GetFromDate("imported_project", lastSync, resync, company)
                Dim endpoint As New NavJobProjectList
                Using db As New MelroroContext(dsn)
                    For Each p In navEntries(endpoint, "")
                        Dim no As String = p("No")
                        Dim row = db.imported_project.FirstOrDefault(Function(r) r.int_company = company AndAlso r.str_code_of_project = no)
                        If row Is Nothing Then db.imported_project.Add(endpoint.MapToImportedProject(company, p)) Else endpoint.SetDataOnEntryInDb(p, row)
                    Next
                    db.SaveChanges()
                End Using
            Case externalSyncImportDynamicsNavSuppliers
                GetFromDate("imported_supplier", lastSync, resync, company)
                Dim endpoint As New NavVendorList
                Using db As New MelroroContext(dsn)
                    For Each p In navEntries(endpoint, "")
                        Dim no As String = p("No")
                        Dim row = db.imported_supplier.FirstOrDefault(Function(r) r.int_company = company AndAlso r.str_number = no)
                        If row Is Nothing Then db.imported_supplier.Add(endpoint.MapToImportedSupplier(company, p)) Else endpoint.SetDataOnSupplierInDb(p, row)
                    Next
                    db.SaveChanges()
                End Using
            Case externalSyncImportDynamicsNavAccounts
                GetFromDate("imported_account", lastSync, resync, company)
                Dim endpoint As New NavGlAccount
                Using db As New MelroroContext(dsn)
                    For Each p In navEntries(endpoint, "")
                        Dim no As String = p("No")
                        Dim row = db.imported_account.FirstOrDefault(Function(r) r.int_company = company AndAlso r.str_number = no)
                        If row Is Nothing Then db.imported_account.Add(endpoint.MapToImportedAccount(company, p)) Else endpoint.SetDataOnAccountInDb(p, row)
                    Next
                    db.SaveChanges()
                End Using
            Case externalSyncImportDynamicsNavPrice
                GetFromDate("imported_price", lastSync, resync, company)
                Dim endpoint As New NavItemPricetemplateLines
                Using db As New MelroroContext(dsn)
                    For Each p In navEntries(endpoint, "")
                        Dim entity = endpoint.MapToImportedPrice(company, p)
                        Dim row = db.imported_price.FirstOrDefault(Function(r) r.int_company = company AndAlso r.str_pricelist = entity.str_pricelist AndAlso r.str_no = entity.str_no)
                        If row Is Nothing Then db.imported_price.Add(entity) Else endpoint.SetDataOnEntityInDb(p, row)
                    Next
                    db.SaveChanges()
                End Using
            Case externalSyncImportDynamicsNavPricelist
                GetFromDate("imported_pricelist", lastSync, resync, company)
                Dim endpoint As New NavPriceList
                Using db As New MelroroContext(dsn)
                    For Each p In navEntries(endpoint, "")
                        Dim no As String = p("Code")
                        Dim row = db.imported_pricelist.FirstOrDefault(Function(r) r.int_company = company AndAlso r.str_no = no)
                        If row Is Nothing Then db.imported_pricelist.Add(endpoint.MapToImportedPricelist(company, p)) Else endpoint.SetDataOnEntityInDb(p, row)
                    Next
                    db.SaveChanges()
                End Using
            Case externalSyncImportDynamicsNavSupplierinvoicePayment
                GetFromDate("imported_supplierinvoice_payment", lastSync, resync, company)
                Dim endpoint As New NavDetailedVendorLedgerEntries
                Using db As New MelroroContext(dsn)
                    For Each p In navEntries(endpoint, "")
                        Dim entity = endpoint.MapToSupplierinvoicePayment(company, p)
                        Dim row = db.imported_supplierinvoice_payment.FirstOrDefault(Function(r) r.int_company = company AndAlso r.int_documentno = entity.int_documentno AndAlso r.int_rownum = entity.int_rownum)
                        If row Is Nothing Then db.imported_supplierinvoice_payment.Add(entity) Else endpoint.SetDataOnEntryinDb(p, row)
                    Next
                    db.SaveChanges()
                End Using
            Case Else
                Exit Sub
        End Select
        recordTimeSync()
    End Sub

    ''' <summary>
    ''' The entries of one NAV OData resource, read page by page when the endpoint has a page size.
    ''' </summary>
    Private Iterator Function navEntries(endpoint As NavEndpoint, filter As String) As IEnumerable(Of Content)
        Dim login As String() = CStr(rs1("str_parameter2")).Split("/"c)
        Dim reader As New Import(AddressOf log) With {.BaseUrl = rs1("str_parameter1"), .Domain = login(0), .UserName = login(login.Length - 1), .Password = rs1("str_parameter3")}
        Dim skip As Integer = 0
        Do
            Dim page As New PaginationInfo With {.Filters = filter}
            If endpoint.MaxItemsPerPage > 0 Then
                page.Top = endpoint.MaxItemsPerPage
                page.Skip = skip
            End If
            Dim feed As Feed = reader.GetResources(endpoint, page).Result
            For Each entry In feed.Entries
                Yield entry.Content
            Next
            If endpoint.MaxItemsPerPage <= 0 OrElse feed.Entries.Count < endpoint.MaxItemsPerPage Then Exit Do
            skip += endpoint.MaxItemsPerPage
        Loop
    End Function

End Module
