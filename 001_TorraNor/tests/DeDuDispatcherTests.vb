' The DeDu work order export (170) through the dispatcher; DeDu is a local listener.
Partial Public Class DispatcherTests

    <Fact>
    Public Async Function DeDuExportCreatesTheTaskAndStoresItsId() As Task
        Using server As New LocalServer("dedu/")
            Dim group = New Random().Next(100000, 900000)
            Dim company = CInt(Execute("insert into company (str_name) values ('DeDu test'); select scope_identity()"))
            ' The stand-in's workorderview is a table of its own: the work order and its view row take an id far above
            ' the numbers of the rows that other tests insert without one.
            Dim workorder = New Random().Next(10000000, 90000000)
            Execute("insert into workorder (id, int_company, str_description) values (@p0, @p1, 'Byt lampa')", workorder, company)
            Execute("insert into workorderview (id, int_hassplitreference) values (@p0, 0)", workorder)
            Execute("insert into external_sync (int_company, int_objecttype, int_task, str_data, int_attempts) values (@p0, 7, 0, @p1, 0)",
                    company, $"<id>{workorder}</id><int_status_previous></int_status_previous><int_status>0</int_status>")
            Dim configId = InsertConfigRow(company, group, 170, Nothing, "user", "pw", server.Url, "", "1", "3")
            Threading.Thread.Sleep(2100) ' the queue's company list is cached for two seconds
            Dim served = server.ServeOnce(200, "", "ID", "T-77")
            RunDispatcherUntilCompleted(group, configId, 60)

            Assert.True(served.IsCompleted, "DeDu got no request")
            Dim request = Await served
            Assert.Equal("/dedu/CreateTask", request.PathAndQuery)
            Assert.Contains("Byt lampa", request.Body)
            Assert.Equal("T-77", Execute("select str_external_reference from workorder where id = @p0", workorder))
        End Using
    End Function

End Class
