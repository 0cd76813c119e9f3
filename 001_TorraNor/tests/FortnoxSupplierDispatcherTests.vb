' The Fortnox supplier import of the old XML API (54, base URL from str_parameter1) through the
' dispatcher. It stores '' as the supplier's OCR flag, an integer column (as v3's import 76 does).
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

End Class
