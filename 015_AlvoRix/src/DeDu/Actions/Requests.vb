Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports AlvoRix.DeDu.Models

Namespace DeDu.Actions

    ''' <summary>
    ''' The HTTP client of the DeDu task service. url is the service's base address, ending in
    ''' "/", to which the action name (for example "CreateTask") is appended.
    ''' </summary>
    Public Class Requests

        Public Shared log As Action(Of String)
        Public Shared url As String

        Public Shared Function DeDuClient() As HttpClient
            Dim client As New HttpClient() With {.BaseAddress = New Uri(url)}
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/xml"))
            Return client
        End Function

        ''' <summary>
        ''' Posts the task as XML to url and action. The service answers a created task with its
        ''' id in the header "ID". A status other than success throws HttpRequestException after
        ''' the answer is logged.
        ''' </summary>
        Public Shared Async Function TaskAsync(action As String, task As DeDuTask, user As String, pwd As String) As Task(Of HttpResponseMessage)
            Using client = DeDuClient()
                ' The code names no scheme for the user and password: HTTP basic is used.
                client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Basic", Convert.ToBase64String(Encoding.UTF8.GetBytes(user & ":" & pwd)))
                log?.Invoke($"DeDu {action}: {url}{action}")
                Dim response = Await client.PostAsync(url & action, task, New NamespacedXmlMediaTypeFormatter())
                If Not response.IsSuccessStatusCode Then
                    log?.Invoke($"DeDu {action} answered {CInt(response.StatusCode)} {response.ReasonPhrase}: {Await response.Content.ReadAsStringAsync()}")
                End If
                response.EnsureSuccessStatusCode()
                Return response
            End Using
        End Function

    End Class

End Namespace
