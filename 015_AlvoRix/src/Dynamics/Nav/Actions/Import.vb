' Fetches one page of a NAV OData resource and turns the response into a Feed. GetResources builds
' the query string from a PaginationInfo and appends it to BaseUrl and the endpoint's
' ResourceName. It then sends a GET request through a handler that GetHttpClientHandler builds
' from the current credential properties. The body is checked with ValidateResult and parsed as
' XML only if it passes. A body that fails the checks, or a cancelled request, yields an empty
' Feed, while any other error is logged and rethrown with the URL attached.
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports AlvoRix.Dynamics.Nav.Models

Namespace Dynamics.Nav.Actions
    ''' <summary>
    ''' Holds the connection settings that every GetResources call reads. Progress and failure
    ''' messages go to the log delegate passed to the constructor.
    ''' </summary>
    Public Class Import
        Private ReadOnly _log As Action(Of String)
        Public Property BaseUrl As String
        Public Property UserName As String
        Public Property Password As String
        Public Property Domain As String
        Public Property TempFolder As String = ""
        Public Property Resync As Boolean = False

        Public Sub New(logAction As Action(Of String))
            _log = logAction
            BaseUrl = "http://nav-test.example:7048/TEST_2017/OData"
        End Sub

        ''' <summary>
        ''' Builds a fresh handler for each request, with a NetworkCredential filled from the
        ''' properties at call time, so changes to UserName, Password or Domain apply to the next
        ''' request.
        ''' </summary>
        Public Function GetHttpClientHandler() As HttpClientHandler
            Dim nc As New NetworkCredential
            nc.Domain = Domain
            nc.UserName = UserName
            nc.Password = Password
            Return New HttpClientHandler With {.Credentials = nc}
        End Function

        ''' <summary>
        ''' These are plain text tests on the raw body, not XML checks. Only an error element tag
        ''' (for example "&lt;m:error&gt;") makes the page count as failed, not the word inside a data value.
        ''' </summary>
        Private Function ValidateResult(ByVal result As String)

            ' The checks run in order, and the first failure logs the whole body and returns
            ' False. An empty body passes the error test but fails the next one.
            If Regex.IsMatch(result, "<(\w+:)?error[\s/>]") Then
                _log($"Error in result: {result}")
                Return False
            ElseIf Not (result.Contains("id") And result.Contains("title") And result.Contains("updated") And result.Contains("link")) Then
                _log($"No id, title, updated or link tags in result: {result}")
                Return False
            ElseIf Not result.Contains("entry") Then
                _log($"No entry tags in result: {result}")
                Return False
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Returns an empty Feed when the body fails validation or the request is cancelled. logUrl
        ''' only controls whether the built URL is logged.
        ''' </summary>
        Public Async Function GetResources(endpoint As NavEndpoint, paginationInfo As PaginationInfo, Optional appendToFile As Boolean = False, Optional clearFile As Boolean = False, Optional logUrl As Boolean = True) As Task(Of Feed)
            Dim resultFeed As New Feed

            Dim filters As New List(Of String)
            Dim topSkipFilter As String = ""
            Try
                ' Paging is added only when both Top and Skip are set. For example, Top 1000 and
                ' Skip 2000 give $top=1000&$skip=2000.
                If paginationInfo.Top IsNot Nothing And paginationInfo.Skip IsNot Nothing Then
                    topSkipFilter = $"$top={paginationInfo.Top}&$skip={paginationInfo.Skip}"
                    filters.Add(topSkipFilter)
                End If
            Catch topSkipException As Exception

            End Try

            Dim filtersFilter = ""
            Try
                ' A non-empty filter expression is passed on unchanged as the OData $filter
                ' option.
                If paginationInfo.Filters <> "" Then
                    filtersFilter = $"$filter={paginationInfo.Filters}"
                    filters.Add(filtersFilter)
                End If
            Catch filterException As Exception

            End Try

            Dim filtersString As String = ""
            Try
                ' Options are joined with "&". With no options the URL ends in a bare "?", for
                ' example BaseUrl/ItemList?.
                If filters.Count() > 1 Then
                    filtersString = Join(filters.ToArray(), "&")
                ElseIf filters.Count() = 1 Then
                    filtersString = filters.First
                End If
            Catch filtersException As Exception

            End Try

            Dim url = $"{BaseUrl}/{endpoint.ResourceName}?{filtersString}"

            If logUrl Then
                _log($"url = {url}")
            End If
            Dim result As String
            Using client = New HttpClient(GetHttpClientHandler())
                Try

                    ' When the thirty-minute limit elapses, HttpClient raises
                    ' TaskCanceledException, which is handled below.
                    client.Timeout = TimeSpan.FromMinutes(30)
                    result = ""
                    Dim t = Await client.GetAsync(url)
                    Dim ctxt = Await t.Content.ReadAsStringAsync()
                    result = ctxt

                    Const isDebugging As Boolean = False
                    If isDebugging Then
                        Dim strName As String = ""
                        If Resync Then
                            strName = "resync."
                        End If
                        If clearFile Then
                            IO.File.Delete($"{TempFolder}{endpoint.ResourceName}.{strName}txt")
                        End If

                        If appendToFile Then
                            IO.File.AppendAllText($"{TempFolder}{endpoint.ResourceName}.{strName}txt", result)
                        Else
                            IO.File.WriteAllText($"{TempFolder}{endpoint.ResourceName}.{strName}txt", result)
                        End If
                    End If

                    ' On a failed check the empty Feed is returned at once, and the body is never
                    ' parsed.
                    If Not ValidateResult(result) Then
                        Return resultFeed
                    Else
                        If result IsNot Nothing Then
                            Dim document = XDocument.Parse(result)
                            resultFeed = New Feed(document)
                        End If
                    End If
                Catch tEx As TaskCanceledException
                    ' Only logs when the exception's token reports no cancellation request. In
                    ' every case the exception is swallowed and the still-empty Feed is returned.
                    If Not tEx.CancellationToken.IsCancellationRequested Then
                        _log("The request timed out")
                    End If

                Catch ex As Exception

                    _log($"Error fetching data, {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}")

                    ' Wraps the error with the requested URL so callers can see which page failed;
                    ' the original exception stays available as InnerException.
                    Throw New Exception($"Error on fetching data {url}", ex)
                End Try
            End Using

            Return resultFeed

        End Function

    End Class
End Namespace
