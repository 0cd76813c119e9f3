' Asks the DeDu service's Version endpoint for its version and returns it, or Nothing if the
' request fails. Requests.url is set before Requests.DeDuClient() is called.
Imports AlvoRix.DeDu.Models
Imports System.Net.Http
Imports System.Threading.Tasks

Namespace DeDu.Actions

    Public Class TestConnection

        Public Shared Async Function Version() As Task(Of Version)

            Dim result As Version = Nothing
            Try
                Requests.url = "http://www.dedu.se/DeDUService/"
                Dim response As HttpResponseMessage = Await Requests.DeDuClient().GetAsync("Version")
                ' On a non-success status this throws HttpRequestException, which the Catch below
                ' swallows, so the function returns Nothing.
                response.EnsureSuccessStatusCode()
                If response.IsSuccessStatusCode Then
                    Dim product = Await response.Content.ReadAsAsync(Of Version)()
                    result = product
                End If
            Catch e As HttpRequestException
            End Try
            Return result
        End Function
    End Class

End Namespace
