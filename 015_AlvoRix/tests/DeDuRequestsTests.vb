Imports AlvoRix.DeDu.Actions
Imports AlvoRix.DeDu.Models

''' <summary>
''' The DeDu export posts a task to the service, which answers a new task with its id.
''' </summary>
Public Class DeDuRequestsTests

    <Fact>
    Public Async Function Task_is_posted_as_xml_with_basic_credentials() As Task
        Using server As New LocalServer("DeDUService/")
            Dim logged As New List(Of String)
            ' log and url are Shared fields, so these assignments apply to every caller of
            ' Requests in the process, not only to this test.
            Requests.log = AddressOf logged.Add
            ' TaskAsync appends the action to this base address, which yields the
            ' /DeDUService/CreateTask path asserted below.
            Requests.url = server.Url
            Dim task As New DeDuTask With {.Description = "Läckande kran", .SendTaskMail = 1,
                .Profession = New Profession With {.Id = 3}, .[Structure] = New [Structure] With {.DestinationId = 42},
                .ReportedBy = New User With {.Name = "Anna", .Phone = "046-123456"}}

            ' The answer is queued before the post is sent. Awaiting the returned task gives the
            ' request the server received.
            Dim served = server.ServeOnce(200, header:="ID", headerValue:="4711")
            Dim response = Await Requests.TaskAsync("CreateTask", task, "user", "pwd")
            Dim received = Await served

            Assert.Equal("4711", response.Headers.GetValues("ID").First())
            Assert.Equal("/DeDUService/CreateTask", received.PathAndQuery)
            ' The expected header is built the same way as in Requests: Base64 of the UTF-8 bytes
            ' of "user:pwd".
            Assert.Equal("Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("user:pwd")), received.Headers("Authorization"))
            Dim sent = XDocument.Parse(received.Body).Root
            Assert.Equal("Task", sent.Name.LocalName)
            Assert.Equal("Läckande kran", sent.Element("Description").Value)
            Assert.Equal("42", sent.Element("Structure").Element("DestinationId").Value)
            Assert.Equal("Anna", sent.Element("ReportedBy").Element("Name").Value)
            ' The task sets neither an order number nor a priority, so neither element may appear
            ' in the body.
            Assert.Null(sent.Element("OrderNumber"))
            Assert.Null(sent.Element("TaskPriority"))

            ' A refused task is an error for the caller, and the answer is logged.
            served = server.ServeOnce(400)
            ' A 400 answer is first logged and then turned into an HttpRequestException by
            ' EnsureSuccessStatusCode.
            Await Assert.ThrowsAsync(Of System.Net.Http.HttpRequestException)(Function() Requests.TaskAsync("UpdateTask", task, "user", "wrong"))
            Await served
            Assert.Contains(logged, Function(l) l.Contains("UpdateTask answered 400"))
        End Using
    End Function

End Class
