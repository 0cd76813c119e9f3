Imports System.Net
Imports System.Net.Sockets

' Symbrio's article import (167) through the dispatcher; Symbrio's FTP server is Debian's python3-pyftpdlib.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub SymbrioArticleImportStoresTheArticlesAndTheirPriceList()
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim supplier = "SYM" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim fields = Enumerable.Repeat("", 60).ToArray()
        fields(1) = supplier : fields(3) = supplier & "-1" : fields(6) = "Kabel EKK" : fields(8) = "200" : fields(10) = "150" : fields(20) = "ST"
        Directory.CreateDirectory(Path.Combine(root, "Outgoing", "Articles"))
        File.WriteAllText(Path.Combine(root, "Outgoing", "Articles", "articles.txt"), String.Join(vbTab, fields) & vbCrLf)
        Directory.CreateDirectory(MelroroCommon.TEMP_FOLDER.TrimEnd("\"c)) ' the program's folder has its temp folder
        For Each name In {"article_supplier", "article_unit"}
            If CInt(Execute("select count(*) from object_property where str_name = @p0", name)) = 0 Then Execute("insert into object_property (str_name) values (@p0)", name)
        Next
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim ftp = Process.Start(New ProcessStartInfo("/usr/bin/python3", $"-m pyftpdlib -i 127.0.0.1 -p {port} -d {root} -u sym -P pw") With {.UseShellExecute = False, .RedirectStandardError = True})
        Dim company = CInt(Execute("insert into company (str_name) values ('Symbrio test'); select scope_identity()"))
        Try
            ftp.BeginErrorReadLine()
            For n = 1 To 100 ' until it accepts connections
                Try
                    Using client As New TcpClient("127.0.0.1", port)
                        Exit For
                    End Using
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            Dim group = New Random().Next(100000, 900000)
            ' Article type 3, category 4, with the supplier's price list (str_parameter9).
            RunDispatcherUntilCompleted(group, InsertConfigRow(company, group, MelroroCommon.externalSyncImportSymbrioArticle, Nothing, $"ftp://127.0.0.1:{port}", "sym", "pw", "", "3", "4", "", "", "1"), 60)
        Finally
            ftp.Kill()
            Directory.Delete(root, True)
        End Try
        Assert.Equal("Kabel EKK|3|4", Execute("select str_name + '|' + cast(int_type as varchar) + '|' + cast(int_category as varchar) from article where str_no = @p0", supplier & "-1"))
        Assert.Equal(200, CInt(Execute("select dec_price from imported_price where int_company = @p0 and str_no = @p1", company, supplier & "-1")))
    End Sub

End Class
