using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;

namespace Melroro.Tests
{
    /// <summary>
    /// Test web server on a free loopback port (shared by the 002, 005 and 006 tests): records each
    /// request as "METHOD path?query body" and answers with the reply function's text, as JSON unless
    /// the function sets another content type.
    /// </summary>
    public sealed class LocalHttp : IDisposable
    {
        private readonly HttpListener _http = new HttpListener();
        public string Url { get; }
        public List<string> Requests { get; } = new List<string>();

        public LocalHttp(Func<HttpListenerContext, string, string> reply)
        {
            var port = new TcpListener(IPAddress.Loopback, 0);
            port.Start();
            Url = $"http://127.0.0.1:{((IPEndPoint)port.LocalEndpoint).Port}/";
            port.Stop();
            _http.Prefixes.Add(Url);
            _http.Start();
            Task.Run(() =>
            {
                while (_http.IsListening)
                {
                    HttpListenerContext context;
                    try { context = _http.GetContext(); } catch (Exception) { return; }
                    var body = new StreamReader(context.Request.InputStream).ReadToEnd();
                    lock (Requests) Requests.Add($"{context.Request.HttpMethod} {context.Request.Url.PathAndQuery} {body}".TrimEnd());
                    context.Response.ContentType = "application/json";
                    var bytes = Encoding.UTF8.GetBytes(reply(context, body) ?? "");
                    context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    context.Response.Close();
                }
            });
        }

        public void Dispose() => _http.Close();
    }
}
