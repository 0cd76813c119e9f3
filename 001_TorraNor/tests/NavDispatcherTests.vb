' NAV jobs run through the dispatcher on the SQL Server stand-in, a local listener playing the OData service.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub NavProjectImportStoresOpenAndBlockedProjects()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('NAV test'); select scope_identity()"))
        Using server As New LocalServer("NAV/OData/")
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncImportDynamicsNavProjects, Nothing, server.Url.TrimEnd("/"c), "dom/user", "pw")
            ' NAV sends an open project's Blocked as one space, which the parsed feed keeps as empty.
            Dim served = server.ServeOnce(200, "<feed xmlns=""http://www.w3.org/2005/Atom"" xmlns:d=""http://schemas.microsoft.com/ado/2007/08/dataservices"" " &
                "xmlns:m=""http://schemas.microsoft.com/ado/2007/08/dataservices/metadata""><id>JobProjectList</id><title>JobProjectList</title><updated>2024-03-01T10:00:00Z</updated>" &
                String.Concat({("P1", " "), ("P2", "All")}.Select(Function(p) $"<entry><id>{p.Item1}</id><category term=""NAV.JobProjectList"" /><link rel=""edit"" href=""JobProjectList('{p.Item1}')"" /><title /><updated>2024-03-01T10:00:00Z</updated><author><name /></author>" &
                    $"<content type=""application/xml""><m:properties><d:No>{p.Item1}</d:No><d:Description>Projekt {p.Item1}</d:Description><d:Starting_Date>2024-03-01T00:00:00</d:Starting_Date>" &
                    "<d:Ending_Date>0001-01-01T00:00:00</d:Ending_Date><d:Person_Responsible>AB</d:Person_Responsible><d:Bill_to_Customer_No>K1</d:Bill_to_Customer_No><d:Bill_to_Name>Kund</d:Bill_to_Name>" &
                    $"<d:External_Project_No /><d:Prescriber_Phone_No /><d:Blocked>{p.Item2}</d:Blocked></m:properties></content></entry>")) & "</feed>")
            RunDispatcherUntilCompleted(group, configId, 30)
        End Using
        Assert.Equal(2, CInt(Execute("select count(*) from imported_project where int_company = @p0 and int_closed = case str_code_of_project when 'P1' then 0 else 1 end", company)))
        ' NAV sends a missing ending date as the least date, which is stored as no date.
        Assert.Equal(2, CInt(Execute("select count(*) from imported_project where int_company = @p0 and str_date_of_end = ''", company)))
    End Sub

End Class
