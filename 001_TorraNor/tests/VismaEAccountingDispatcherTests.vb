' Visma eAccounting: the customer import (122) and the customer export (128) against a LocalServer that
' answers the token and REST calls at appSettings VismaeEkonomiTokenUrl and VismaeEkonomiApiBaseUrl
' (this project's App.config). Every REST call first fetches a token with the row's refresh token.
Partial Public Class DispatcherTests

    Private Const VismaToken As String = "{""access_token"":""tok-1"",""token_type"":""bearer""}"

    <Fact>
    Public Sub VismaEAccountingCustomerImportStoresTheCustomers()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma import test'); select scope_identity()"))
        Dim config = InsertConfigRow(company, group, 122, Nothing, "refresh-1")
        Dim first = Guid.NewGuid(), second = Guid.NewGuid()
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            Dim requests = Serve(server, VismaToken, $"[{{""Id"":""{first}"",""CustomerNumber"":""101""}},{{""Id"":""{second}"",""CustomerNumber"":""102""}}]",
                                 VismaToken, $"{{""Id"":""{first}"",""CustomerNumber"":""101"",""Name"":""Kund Ett AB"",""InvoiceCity"":""Umeå"",""CorporateIdentityNumber"":""556000-0001""}}",
                                 VismaToken, $"{{""Id"":""{second}"",""CustomerNumber"":""102"",""Name"":""Kund Två AB"",""InvoiceCity"":""Luleå""}}")
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
            Assert.Equal({"/visma/token", "/visma/v1/customerlistitems?changedFromDate=1970-01-01&includeInactive=false", "/visma/token", "/visma/v1/customers/" & first.ToString(),
                          "/visma/token", "/visma/v1/customers/" & second.ToString()}, requests.Result.Select(Function(r) r.PathAndQuery))
            Assert.Contains("refresh_token=refresh-1", requests.Result(0).Body)
            Assert.Equal("Bearer tok-1", requests.Result(1).Headers("Authorization"))
        End Using
        Assert.Equal(2, CInt(Execute("select count(*) from imported_customer where int_company = @p0", company)))
        Assert.Equal("Kund Ett AB|Umeå|556000-0001", Execute("select str_assigner + '|' + str_invoice_city + '|' + str_corporateno from imported_customer where int_company = @p0 and str_no = '101'", company))
        Assert.Equal("Kund Två AB|Luleå", Execute("select str_assigner + '|' + str_invoice_city from imported_customer where int_company = @p0 and str_no = '102'", company))
    End Sub

    <Fact>
    Public Sub VismaEAccountingCustomerExportPostsTheCustomerAndCompletesTheEntry()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma export test'); select scope_identity()"))
        Dim entry = CInt(Execute("insert into external_sync (int_company, int_objecttype, int_attempts, str_data) values (@p0, 0, 0, @p1); select scope_identity()", company,
                                 "<str_assigner>Bygg AB</str_assigner><str_invoice_city>Kiruna</str_invoice_city><str_corporateno>556000-0002</str_corporateno>"))
        Dim config = InsertConfigRow(company, group, 128, Nothing, "refresh-2")
        Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
        Dim terms30 = Guid.NewGuid()
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            Dim requests = Serve(server, VismaToken, $"[{{""Id"":""{Guid.NewGuid()}"",""NumberOfDays"":10}},{{""Id"":""{terms30}"",""NumberOfDays"":30}}]",
                                 VismaToken, "{""Id"":""" & Guid.NewGuid().ToString() & """,""CustomerNumber"":""2001""}")
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
            Assert.Equal({"/visma/token", "/visma/v1/termsofpayment/", "/visma/token", "/visma/v1/customers"}, requests.Result.Select(Function(r) r.PathAndQuery))
            Dim posted = Newtonsoft.Json.Linq.JObject.Parse(requests.Result(3).Body)
            Assert.Equal({"Bygg AB", "Kiruna", "556000-0002", "SE", terms30.ToString()},
                         {"Name", "InvoiceCity", "CorporateIdentityNumber", "InvoiceCountryCode", "TermsOfPaymentId"}.Select(Function(k) posted.Value(Of String)(k)))
            Assert.Equal("Bearer tok-1", requests.Result(3).Headers("Authorization"))
        End Using
        Assert.False(IsDBNull(Execute("select time_completed from external_sync where id = @p0", entry)))
        Assert.Equal(CStr(entry), Execute("select str_synckey from external_sync_config where id = @p0", config))
    End Sub

    <Fact>
    Public Sub VismaEAccountingMelroroArticleImportLinksEachNewArticleToItself()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma article test'); select scope_identity()"))
        Dim config = InsertConfigRow(company, group, 129, Nothing, "refresh-3")
        Dim unit = Guid.NewGuid()
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            Dim requests = Serve(server, VismaToken, $"[{{""Number"":""A{group}1"",""Name"":""Rör"",""NameEnglish"":""melroro"",""UnitId"":""{unit}""}},{{""Number"":""A{group}2"",""Name"":""Böj"",""NameEnglish"":""melroro"",""UnitId"":""{unit}""}}]",
                                 VismaToken, $"{{""Abbreviation"":""u{group}""}}", VismaToken, $"{{""Abbreviation"":""u{group}""}}") ' a unit of its own: others' units may lack int_no
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
        End Using
        ' Each link names the article stored under its own number.
        Assert.Equal(2, CInt(Execute("select count(*) from article_imported_link l join article a on a.id = l.int_article and a.str_no = l.str_imported_articleno where l.int_company = @p0", company)))
    End Sub

    <Fact>
    Public Sub VismaEAccountingSupplierImportStoresTheSuppliersAndUpdatesThemIncrementally()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Visma supplier test'); select scope_identity()"))
        Dim config = InsertConfigRow(company, group, 131, Nothing, "refresh-4")
        Execute("update external_sync_config set int_status = 2 where id = @p0", config) ' a full run: inserts only
        Dim first = Guid.NewGuid(), second = Guid.NewGuid()
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            Dim requests = Serve(server, VismaToken, $"[{{""Id"":""{first}""}},{{""Id"":""{second}""}}]", VismaToken, "[]",
                                 VismaToken, $"{{""Id"":""{first}"",""SupplierNumber"":""L1"",""Name"":""Rörläggarna AB"",""Address1"":""Storgatan 1"",""Address2"":""Box 12"",""EmailAddress"":""order@ror.se"",""ContactPersonEmail"":""kontakt@ror.se""}}",
                                 VismaToken, $"{{""Id"":""{second}"",""SupplierNumber"":""L2"",""Name"":""Värme AB"",""EmailAddress"":""info@varme.se""}}")
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
        End Using
        ' An incremental run (time_sync set by the first run) updates the changed supplier.
        Execute("update external_sync_config set time_lastrun = null, time_lastruncompleted = null where id = @p0", config)
        Using server = ServerOf("VismaeEkonomiApiBaseUrl")
            Dim requests = Serve(server, VismaToken, $"[{{""Id"":""{second}""}}]", VismaToken, "[]",
                                 VismaToken, $"{{""Id"":""{second}"",""SupplierNumber"":""L2"",""Name"":""Värme och Kyla Öst AB"",""EmailAddress"":""order@varme.se""}}")
            RunDispatcherUntilCompleted(group, config, 60)
            Assert.True(requests.Wait(5000))
            Assert.Equal("/visma/v1/supplierlistitems?changedFromDate=" & Today.ToString("yyyy-MM-dd") & "&includeInactive=false", requests.Result(1).PathAndQuery)
        End Using
        Assert.Equal(2, CInt(Execute("select count(*) from imported_supplier where int_company = @p0", company)))
        Assert.Equal("Rörläggarna AB|Storgatan 1|Box 12|order@ror.se", Execute("select str_name + '|' + str_mailing_address + '|' + str_mailing_address2 + '|' + str_email from imported_supplier where int_company = @p0 and str_number = 'L1'", company))
        Assert.Equal("Värme och Kyla Öst AB|order@varme.se", Execute("select str_name + '|' + str_email from imported_supplier where int_company = @p0 and guid_id = @p1", company, second))
    End Sub

End Class
