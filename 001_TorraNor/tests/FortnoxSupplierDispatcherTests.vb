' The Fortnox supplier imports through the dispatcher: the old XML API (54, base URL from
' str_parameter1) and v3 (76, through FortnoxAPILibrary, base URL from appSetting FortnoxApiBaseUrl).
' Both store '' as the supplier's OCR flag, an integer column.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub FortnoxSupplierImportStoresTheSuppliers()
        Using server As New LocalServer("fortnox/")
            Dim group = New Random().Next(100000, 900000)
            Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox suppliers'); select scope_identity()"))
            Dim configId = InsertConfigRow(company, group, 54, Nothing, server.Url, "db1", "tok")
            server.ServeOnce(200, "<suppliers><supplier><supplierno>L1</supplierno><name>Grossist AB</name><orgno>556000-0000</orgno><bg>123-4567</bg><pg /><phone />" &
                             "<address /><address2 /><zip /><city>Stad</city><supplierpaycond>30</supplierpaycond><email /><preacct /></supplier></suppliers>")
            RunDispatcherUntilCompleted(group, configId, 30)
            Assert.Equal("Grossist AB|123-4567|0", Execute("select str_name + '|' + str_bgiro + '|' + cast(int_ocr_supplier as varchar(10)) from imported_supplier where int_company = @p0 and str_number = 'L1'", company))
        End Using
    End Sub

    <Fact>
    Public Sub Fortnox3SupplierImportStoresTheSuppliers()
        Using server As New LocalServer("fortnox3/")
            ' Mono builds AppSettings anew from the configuration it has loaded: the setting goes there.
            Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance
            Dim system = GetType(Configuration.ConfigurationManager).GetProperty("ConfigurationSystem", flags).GetValue(Nothing)
            Dim settings = CType(system.GetType().GetProperty("Configuration", flags).GetValue(system), Configuration.Configuration).AppSettings.Settings
            settings.Add("FortnoxApiBaseUrl", server.Url)
            Try
                Dim group = New Random().Next(100000, 900000)
                Dim company = CInt(Execute("insert into company (str_name) values ('Fortnox 3 suppliers'); select scope_identity()"))
                Dim configId = InsertConfigRow(company, group, 76, Nothing, "secret", "token")
                Task.Run(Async Function()
                             Await server.ServeOnce(200, "<Suppliers TotalResources=""1"" TotalPages=""1""><SupplierSubset><SupplierNumber>L2</SupplierNumber></SupplierSubset></Suppliers>")
                             Await server.ServeOnce(200, "<Supplier><SupplierNumber>L2</SupplierNumber><Name>Rör AB</Name><BG>765-4321</BG><Active>true</Active></Supplier>")
                         End Function)
                RunDispatcherUntilCompleted(group, configId, 30)
                Assert.Equal("Rör AB|765-4321|0", Execute("select str_name + '|' + str_bgiro + '|' + cast(int_ocr_supplier as varchar(10)) from imported_supplier where int_company = @p0 and str_number = 'L2'", company))
            Finally
                settings.Remove("FortnoxApiBaseUrl")
            End Try
        End Using
    End Sub

End Class
