' Job 190 through the dispatcher: CRM rows from the imported customers that have none.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub CrmFromCustomersInsertsACrmRowPerNewCustomer()
        ' A random group keeps this run's config rows apart from other tests' rows in the shared
        ' database, because the dispatcher runs only its own group.
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('CRM test'); select scope_identity()"))
        Execute("insert into imported_customer (int_company, str_no, str_assigner, str_invoice_email) values (@p0, 'K1', 'Kund AB', 'a@b.example')", company)
        Dim configId = InsertConfigRow(company, group, 190, Nothing)
        RunDispatcherUntilCompleted(group, configId, 30)
        ' The new CRM row takes the imported customer's name and invoice email.
        Assert.Equal("Kund AB|a@b.example", Execute("select str_assigner + '|' + str_email from crm where int_company = @p0 and str_no = 'K1'", company))
    End Sub

End Class
