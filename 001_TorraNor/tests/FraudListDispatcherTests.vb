' The fraud list (60) through the dispatcher, a local listener serving the CSV list and the page.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub FraudListImportReadsTheCsvListAtTheRowsFirstUrl()
        ' The random group keeps this dispatcher run away from other tests' rows and also serves
        ' as a unique organisation number in the CSV row.
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Fraud test'); select scope_identity()"))
        Using server As New LocalServer("fraud/")
            ' str_parameter1 and str_parameter2 are the list and page addresses that the
            ' supplier-invoice handler passes to FraudSynker.
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncImportFraudSupplier, Nothing, server.Url & "list.csv", server.Url & "page")
            ' The page first (no rows), then the list.
            Dim served = Serve(server, "<html><table></table></html>",
                "Namn;Bolagsnamn;Org.Nr;Bankgiro;Plusgiro;Postadress;Gatuadress;Telefonnummer;Faxnummer" & vbCrLf & $"Falsk;Falsk AB;{group};8{group};;111 22 Stad;Gatan 1;08-1;" & vbCrLf)
            RunDispatcherUntilCompleted(group, configId, 30)
            Assert.True(served.Wait(5000))
            Assert.Equal({"/fraud/page", "/fraud/list.csv"}, served.Result.Select(Function(r) r.PathAndQuery))
        End Using
        ' The CSV columns land by name, so with group 123456 the row keyed "123456" reads "Falsk
        ' AB|8123456".
        Assert.Equal($"Falsk AB|8{group}", Execute("select str_supplier_company_name + '|' + str_bgiro from supplier_fraud_list where str_organisation_number = @p0", CStr(group)))
    End Sub

    <Fact>
    Public Sub FraudListImportKeepsTheListWhenTheCsvListCannotBeFetched()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Fraud test'); select scope_identity()"))
        ' This pre-existing entry must survive a run whose list download fails.
        Execute("insert into supplier_fraud_list (str_supplier_company_name, str_organisation_number) values ('Kvar AB', @p0)", CStr(group))
        Using server As New LocalServer("fraud/")
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncImportFraudSupplier, Nothing, server.Url & "list.csv", server.Url & "page")
            ' The page answers, the list does not.
            Dim served = Task.Run(Async Function()
                                      ' The requests are answered in the order the handler makes
                                      ' them: first the page, then the list with a 404.
                                      Await server.ServeOnce(200, "<html><table></table></html>")
                                      Await server.ServeOnce(404)
                                  End Function)
            RunDispatcherUntilCompleted(group, configId, 30)
            ' Both requests must have arrived, so the 404 was really seen before the list is
            ' checked.
            Assert.True(served.Wait(5000))
        End Using
        Assert.Equal("Kvar AB", Execute("select str_supplier_company_name from supplier_fraud_list where str_organisation_number = @p0", CStr(group)))
    End Sub

End Class
