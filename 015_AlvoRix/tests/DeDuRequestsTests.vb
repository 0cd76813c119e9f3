Imports System.Net
Imports System.Net.Sockets
Imports AlvoRix.DeDu.Actions
Imports AlvoRix.DeDu.Models

''' <summary>
''' The DeDu export posts a task to the service, which answers a new task with its id.
''' </summary>
Public Class DeDuRequestsTests

    Private Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ' Answers one request with the given status and returns what it received.
    Private Shared Async Function ServeOnce(listener As HttpListener, status As Integer) As Task(Of (Path As String, Auth As String, Body As String))
        Dim context = Await listener.GetContextAsync()
        Dim body As String
        Using reader As New IO.StreamReader(context.Request.InputStream)
            body = reader.ReadToEnd()
        End Using
        context.Response.StatusCode = status
        context.Response.AddHeader("ID", "4711")
        context.Response.Close()
        Return (context.Request.Url.AbsolutePath, context.Request.Headers("Authorization"), body)
    End Function

    <Fact>
    Public Async Function Task_is_posted_as_xml_with_basic_credentials() As Task
        Dim baseUrl = $"http://127.0.0.1:{FreePort()}/DeDUService/"
        Using listener As New HttpListener()
            listener.Prefixes.Add(baseUrl)
            listener.Start()
            Dim logged As New List(Of String)
            Requests.log = AddressOf logged.Add
            Requests.url = baseUrl
            Dim task As New DeDuTask With {.Description = "Läckande kran", .SendTaskMail = 1,
                .Profession = New Profession With {.Id = 3}, .[Structure] = New [Structure] With {.DestinationId = 42},
                .ReportedBy = New User With {.Name = "Anna", .Phone = "046-123456"}}

            Dim served = ServeOnce(listener, 200)
            Dim response = Await Requests.TaskAsync("CreateTask", task, "user", "pwd")
            Dim received = Await served

            Assert.Equal("4711", response.Headers.GetValues("ID").First())
            Assert.Equal("/DeDUService/CreateTask", received.Path)
            Assert.Equal("Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("user:pwd")), received.Auth)
            Dim sent = XDocument.Parse(received.Body).Root
            Assert.Equal("Task", sent.Name.LocalName)
            Assert.Equal("Läckande kran", sent.Element("Description").Value)
            Assert.Equal("42", sent.Element("Structure").Element("DestinationId").Value)
            Assert.Equal("Anna", sent.Element("ReportedBy").Element("Name").Value)
            Assert.Null(sent.Element("OrderNumber"))
            Assert.Null(sent.Element("TaskPriority"))

            ' A refused task is an error for the caller, and the answer is logged.
            served = ServeOnce(listener, 400)
            Await Assert.ThrowsAsync(Of Http.HttpRequestException)(Function() Requests.TaskAsync("UpdateTask", task, "user", "wrong"))
            Await served
            Assert.Contains(logged, Function(l) l.Contains("UpdateTask answered 400"))
        End Using
    End Function

End Class
