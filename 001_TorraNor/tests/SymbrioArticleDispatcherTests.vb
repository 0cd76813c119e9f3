' Symbrio's article import (167) through the dispatcher; Symbrio's FTP server is Debian's python3-pyftpdlib.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub SymbrioArticleImportStoresTheArticlesAndTheirPriceList()
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim supplier = "SYM" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim fields = Enumerable.Repeat("", 60).ToArray()
        fields(1) = supplier : fields(3) = supplier & "-1" : fields(6) = "Kabel EKK" : fields(8) = "200" : fields(10) = "150"
        fields(20) = "U" & supplier.Substring(3) ' a unit of its own: a first unit gets no int_no (max(int_no) + 1 of none), which others' lookups of it would trip on
        Directory.CreateDirectory(Path.Combine(root, "Outgoing", "Articles"))
        File.WriteAllText(Path.Combine(root, "Outgoing", "Articles", "articles.txt"), String.Join(vbTab, fields) & vbCrLf)
        For Each name In {"article_supplier", "article_unit"}
            If CInt(Execute("select count(*) from object_property where str_name = @p0", name)) = 0 Then Execute("insert into object_property (str_name) values (@p0)", name)
        Next
        Dim company = CInt(Execute("insert into company (str_name) values ('Symbrio test'); select scope_identity()"))
        Dim ftp = StartFtpServer(root)
        Try
            Dim group = New Random().Next(100000, 900000)
            ' Article type 3, category 4, with the supplier's price list (str_parameter9).
            RunDispatcherUntilCompleted(group, InsertConfigRow(company, group, MelroroCommon.externalSyncImportSymbrioArticle, Nothing, ftp.Url, "ftp", "secret", "", "3", "4", "", "", "1"), 60)
        Finally
            ftp.Server.Kill()
            Directory.Delete(root, True)
        End Try
        Assert.Equal("Kabel EKK|3|4", Execute("select str_name + '|' + cast(int_type as varchar) + '|' + cast(int_category as varchar) from article where str_no = @p0", supplier & "-1"))
        Assert.Equal(200, CInt(Execute("select dec_price from imported_price where int_company = @p0 and str_no = @p1", company, supplier & "-1")))
    End Sub

End Class
