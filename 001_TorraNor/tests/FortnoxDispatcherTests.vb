' Fortnox jobs run through the dispatcher on the SQL Server stand-in, a local listener playing the service.
Partial Public Class DispatcherTests

    ''' <summary>Answers the requests in turn with the bodies given, one each, and lists them as they come.</summary>
    Private Shared Function ServeInTurn(server As LocalServer, ParamArray bodies As String()) As List(Of String)
        Dim requests As New List(Of String)
        Task.Run(Async Function()
                     For Each body In bodies
                         requests.Add((Await server.ServeOnce(200, body)).PathAndQuery)
                     Next
                 End Function)
        Return requests
    End Function

    ''' <summary>Points the Fortnox v3 connectors (stubs/FortnoxAPILibrary, appSetting FortnoxApiBaseUrl) at url.</summary>
    Private Shared Sub UseFortnoxApi(url As String)
        ' Mono builds AppSettings anew on each read from the configuration it loaded once (configSystem.cfg).
        Dim system = GetType(Configuration.ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim loaded = CType(system.GetType().GetField("cfg", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(system), Configuration.Configuration)
        loaded.AppSettings.Settings.Remove("FortnoxApiBaseUrl")
        loaded.AppSettings.Settings.Add("FortnoxApiBaseUrl", url)
    End Sub

    Private Shared Function FortnoxContact(no As String, name As String) As String
        Return $"<contact><custno>{no}</custno><orgno>556000-0000</orgno><name>{name}</name><address>Gatan 1</address><address2 /><zip>111 22</zip><city>Stad</city>" &
            "<phone /><pricelist>A</pricelist><phone2 /><email /><custtype>0</custtype><paycond>30</paycond><vatno /></contact>"
    End Function

    <Fact>
    Public Sub FortnoxCustomerImportReadsEveryCustomerOfTheRegister()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox test'); select scope_identity()"))
        Using server As New LocalServer("fortnox/")
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncImportFortnoxCustomer, Nothing, server.Url, "db1", "tok")
            ' The register and then each customer by number, the newest first: more requests than the host's connections.
            ServeInTurn(server, "<contacts>" & String.Concat({1, 2, 3}.Select(Function(i) $"<contact><id>{i}</id><custno>10{i}</custno></contact>")) & "</contacts>",
                        FortnoxContact("103", "3"), FortnoxContact("102", "2"), FortnoxContact("101", "1"))
            RunDispatcherUntilCompleted(group, configId, 30)
        End Using
        Assert.Equal(3, CInt(Execute($"select count(*) from imported_customer where int_company = {company} and str_assigner = right(str_no, 1)")))
    End Sub

    <Fact>
    Public Sub Fortnox3ArticleImportFirstRunAsksForEveryArticle()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox 3 test'); select scope_identity()"))
        Using server As New LocalServer("3/")
            UseFortnoxApi(server.Url)
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncImportFortnox3Article, Nothing, "secret", "token")
            Dim served = ServeInTurn(server, "<Articles TotalResources=""0"" TotalPages=""1"" />")
            RunDispatcherUntilCompleted(group, configId, 30)
            ' No time_sync yet: changed since the epoch, not since this run less 30 minutes.
            Assert.Contains("lastmodified=1970-01-01", served.Single())
        End Using
    End Sub

End Class
