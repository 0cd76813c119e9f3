Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' An HTTP listener on a free loopback port that answers requests one at a time.
''' </summary>
Public NotInheritable Class LocalServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener()
    Public ReadOnly Property Url As String

    ''' <summary>port 0 takes a free one.</summary>
    Public Sub New(path As String, Optional port As Integer = 0)
        Dim probe As New TcpListener(IPAddress.Loopback, port)
        probe.Start()
        Url = $"http://127.0.0.1:{CType(probe.LocalEndpoint, IPEndPoint).Port}/{path}"
        probe.Stop()
        _listener.Prefixes.Add(Url)
        _listener.Start()
    End Sub

    ''' <summary>
    ''' Answers the next request and returns it: path and query, headers and body.
    ''' </summary>
    Public Async Function ServeOnce(status As Integer, Optional body As String = "", Optional header As String = Nothing, Optional headerValue As String = Nothing) As Task(Of (PathAndQuery As String, Headers As Specialized.NameValueCollection, Body As String))
        Dim context = Await _listener.GetContextAsync()
        Dim received As String
        Using reader As New IO.StreamReader(context.Request.InputStream)
            received = reader.ReadToEnd()
        End Using
        context.Response.StatusCode = status
        If header IsNot Nothing Then context.Response.AddHeader(header, headerValue)
        Dim bytes = Text.Encoding.UTF8.GetBytes(body)
        context.Response.ContentType = "application/xml; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length ' as services answer: the connection is kept for the next request
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
        Return (Uri.UnescapeDataString(context.Request.Url.PathAndQuery), context.Request.Headers, received)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
