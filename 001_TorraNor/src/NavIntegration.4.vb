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
        ' An empty time_sync falls back to 2 January 1980 as the last sync, and a row whose
        ' int_status equals externalSyncStatusResync asks for a resync.
        Dim company As Integer = rs1("int_company")
        Dim resync As Boolean = rs1("int_status") = externalSyncStatusResync
        Dim lastSync As Date = If(IsDBNull(rs1("time_sync")), New Date(1980, 1, 2), rs1("time_sync"))
        Select Case rs1("int_resourcetype")
            Case externalSyncExportDynamicsNav
                ' The export leaves before UpdateSyncTime, since processExportQueue itself writes
                ' time_sync and str_synckey after each entry that does not throw.
                processExportQueue({1, 2, 3, 8, 10}, AddressOf processEntryNav)
                Exit Sub
            Case externalSyncImportDynamicsNavCustomer
                ' Only the customer import turns its from-date into an OData filter that is sent
                ' with the request. The other cases pass an empty filter and read the whole
                ' resource, matching each entry to an existing row by its key.
                Dim filter = GetFilterString(resync, GetFromDate("imported_customer", lastSync, resync, company))
                ' sameRow takes the mapped entity and returns an expression that captures its key,
                ' so Entity Framework can translate the lookup into SQL against the table.
                importNav(Of imported_customer)(New NavCustomerList, filter, Function(db) db.imported_customer, Function(p) MapToImportedCustomer(company, p),
                    Function(e) Function(r) r.int_company = company AndAlso r.str_no = e.str_no, AddressOf SetDataOnCustomerInDb)
            Case externalSyncImportDynamicsNavArticle
                GetFromDate("imported_article", lastSync, resync, company)
                Dim items As New NavItemList
                importNav(Of imported_article)(items, "", Function(db) db.imported_article, Function(p) items.MapToImportedEntity(company, p),
                    Function(e) Function(r) r.int_company = company AndAlso r.str_no = e.str_no, AddressOf items.SetDataOnEntityInDb)
            ' The shared article table is matched on str_no alone, with no company in the key.
            Case externalSyncImportDynamicsNavMelroroArticle
                Dim items As New NavItemList
                importNav(Of JalraTor.Models.article)(items, "", Function(db) db.article, Function(p) items.MapToImportedEntity(p),
                    Function(e) Function(r) r.str_no = e.str_no, AddressOf items.SetDataOnEntityInDb)
            Case externalSyncImportDynamicsNavSupplierinvoice
                GetFromDate("imported_supplierinvoice", lastSync, resync, company)
                Dim invoices As New NavPurchaseInvoiceHeader
                Dim credits As New NavPurchaseCreditMemoHeader
                ' Invoices and credit memos share one key that includes str_supplierinvoicetype,
                ' so two entries with the same document number but different types are stored as
                ' separate rows.
                Dim sameInvoice As Func(Of imported_supplierinvoice, Expressions.Expression(Of Func(Of imported_supplierinvoice, Boolean))) =
                    Function(e) Function(r) r.int_company = company AndAlso r.int_documentno = e.int_documentno AndAlso r.str_supplierinvoicetype = e.str_supplierinvoicetype
                ' Each call opens its own context and saves on its own, so the invoices are saved
                ' before the credit memos are read.
                importNav(Of imported_supplierinvoice)(invoices, "", Function(db) db.imported_supplierinvoice, Function(p) invoices.MapToSupplierinvoice(company, p), sameInvoice, AddressOf invoices.SetDataOnEntityInDb)
                importNav(Of imported_supplierinvoice)(credits, "", Function(db) db.imported_supplierinvoice, Function(p) credits.MapToSupplierinvoice(company, p), sameInvoice, AddressOf credits.SetDataOnEntityInDb)
            Case externalSyncImportDynamicsNavProjects
                GetFromDate("imported_project", lastSync, resync, company)
                Dim projects As New NavJobProjectList
                importNav(Of imported_project)(projects, "", Function(db) db.imported_project, Function(p) projects.MapToImportedProject(company, p),
                    Function(e) Function(r) r.int_company = company AndAlso r.str_code_of_project = e.str_code_of_project, AddressOf projects.SetDataOnEntryInDb)
            Case externalSyncImportDynamicsNavSuppliers
                GetFromDate("imported_supplier", lastSync, resync, company)
                Dim vendors As New NavVendorList
                importNav(Of imported_supplier)(vendors, "", Function(db) db.imported_supplier, Function(p) vendors.MapToImportedSupplier(company, p),
                    Function(e) Function(r) r.int_company = company AndAlso r.str_number = e.str_number, AddressOf vendors.SetDataOnSupplierInDb)
            Case externalSyncImportDynamicsNavAccounts
                GetFromDate("imported_account", lastSync, resync, company)
                Dim accounts As New NavGlAccount
                importNav(Of imported_account)(accounts, "", Function(db) db.imported_account, Function(p) accounts.MapToImportedAccount(company, p),
                    Function(e) Function(r) r.int_company = company AndAlso r.str_number = e.str_number, AddressOf accounts.SetDataOnAccountInDb)
            Case externalSyncImportDynamicsNavPrice
                GetFromDate("imported_price", lastSync, resync, company)
                Dim prices As New NavItemPricetemplateLines
                importNav(Of imported_price)(prices, "", Function(db) db.imported_price, Function(p) prices.MapToImportedPrice(company, p),
                    Function(e) Function(r) r.int_company = company AndAlso r.str_pricelist = e.str_pricelist AndAlso r.str_no = e.str_no, AddressOf prices.SetDataOnEntityInDb)
            Case externalSyncImportDynamicsNavPricelist
                GetFromDate("imported_pricelist", lastSync, resync, company)
                Dim pricelists As New NavPriceList
                importNav(Of imported_pricelist)(pricelists, "", Function(db) db.imported_pricelist, Function(p) pricelists.MapToImportedPricelist(company, p),
                    Function(e) Function(r) r.int_company = company AndAlso r.str_no = e.str_no, AddressOf pricelists.SetDataOnEntityInDb)
            ' Payments are keyed by document number and row number, so one document may have
            ' several payment rows.
            Case externalSyncImportDynamicsNavSupplierinvoicePayment
                GetFromDate("imported_supplierinvoice_payment", lastSync, resync, company)
                Dim payments As New NavDetailedVendorLedgerEntries
                importNav(Of imported_supplierinvoice_payment)(payments, "", Function(db) db.imported_supplierinvoice_payment, Function(p) payments.MapToSupplierinvoicePayment(company, p),
                    Function(e) Function(r) r.int_company = company AndAlso r.int_documentno = e.int_documentno AndAlso r.int_rownum = e.int_rownum, Sub(p, row) payments.SetDataOnEntryinDb(p, row))
            ' An unknown resource type leaves without touching time_sync.
            Case Else
                Exit Sub
        End Select
        ' Reached only after the import returns; an exception from importNav or the feed skips it,
        ' so the row's time_sync stays as it was.
        UpdateSyncTime(rs1("id"))
    End Sub

    ''' <summary>
    ''' Stores the entries of one NAV resource in a table: each entry is mapped, and the row that sameRow
    ''' finds for it is updated, or the mapped row is added. An entry that does not map is skipped.
    ''' </summary>
    Private Sub importNav(Of T As Class)(endpoint As NavEndpoint, filter As String, rows As Func(Of MelroroContext, Data.Entity.DbSet(Of T)), map As Func(Of Content, T),
                                         sameRow As Func(Of T, Expressions.Expression(Of Func(Of T, Boolean))), update As Action(Of Content, T))
        ' All adds and updates of one resource are saved by the single SaveChanges at the end, so
        ' an error partway through the feed saves none of them.
        Using db As New MelroroContext(dsn)
            Dim table = rows(db)
            For Each p In navEntries(endpoint, filter)
                Dim entity = map(p)
                If entity Is Nothing Then Continue For
                ' The lookup queries the database, so rows added earlier in this loop and not yet
                ' saved are not found. Two feed entries with the same key are therefore both
                ' added.
                Dim row = table.FirstOrDefault(sameRow(entity))
                ' update gets the raw feed content together with the tracked row, and its changes
                ' are written by the SaveChanges below.
                If row Is Nothing Then table.Add(entity) Else update(p, row)
            Next
            db.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' The entries of one NAV OData resource, read page by page when the endpoint has a page size.
    ''' </summary>
    Private Iterator Function navEntries(endpoint As NavEndpoint, filter As String) As IEnumerable(Of Content)
        ' "dom/user" gives Domain "dom" and UserName "user". Without a slash, both become the
        ' whole string.
        Dim login As String() = CStr(rs1("str_parameter2")).Split("/"c)
        Dim reader As New Import(AddressOf log) With {.BaseUrl = rs1("str_parameter1"), .Domain = login(0), .UserName = login(login.Length - 1), .Password = rs1("str_parameter3")}
        Dim skip As Integer = 0
        Do
            Dim page As New PaginationInfo With {.Filters = filter}
            If endpoint.MaxItemsPerPage > 0 Then
                page.Top = endpoint.MaxItemsPerPage
                page.Skip = skip
            End If
            ' .Result blocks until the page has arrived. Because this is an iterator, each page is
            ' fetched only when the loop in importNav reaches it, while that loop's context is
            ' still open.
            Dim feed As Feed = reader.GetResources(endpoint, page).Result
            For Each entry In feed.Entries
                Yield entry.Content
            Next
            ' With a page size of 100, 250 entries arrive as pages of 100, 100 and 50, and the
            ' short page ends the loop. Exactly 200 entries cost one more request, which returns
            ' an empty page.
            If endpoint.MaxItemsPerPage <= 0 OrElse feed.Entries.Count < endpoint.MaxItemsPerPage Then Exit Do
            skip += endpoint.MaxItemsPerPage
        Loop
    End Function

End Module
