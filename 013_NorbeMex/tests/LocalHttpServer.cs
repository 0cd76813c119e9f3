/*
 * Serves on one background thread that takes one request at a time, so requests are handled and
 * recorded in arrival order, which the tests rely on when they index Requests. Each request body
 * is read in full into a Request before the handler runs, and the response is written and closed
 * afterwards. Dispose stops the listener, which makes the waiting GetContext throw and ends the
 * serving loop.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace TestSupport
{
    /// <summary>
    /// An HttpListener on a free 127.0.0.1 port that records each request and answers it through
    /// the test's handler: 200 with the handler's bytes, 404 when it gives none, 500 with the
    /// message when it throws. The handler may set another status, content type or header on the
    /// request's Response. Shared by the C# tests (linked into each test project).
    /// </summary>
    public sealed class LocalHttpServer : IDisposable
    {
        public sealed class Request
        {
            public string Method, Path, Query, ContentType, Body;
            public NameValueCollection Headers;
            public HttpListenerResponse Response;
            /// <summary>
            /// Parses Body as URL-encoded pairs anew on each read, treating a null body as empty; a
            /// multipart or JSON body yields no useful keys.
            /// </summary>
            public NameValueCollection Form => System.Web.HttpUtility.ParseQueryString(Body ?? "");
            /// <summary>
            /// TrimEnd drops the trailing space left when Body is empty.
            /// </summary>
            public override string ToString() => $"{Method} {Path}{Query} {Body}".TrimEnd();
        }

        private readonly HttpListener listener = new HttpListener();
        private readonly Func<Request, byte[]> handler;
        /// <summary>
        /// Appended on the serving thread under a lock on the list itself.
        /// </summary>
        public readonly List<Request> Requests = new List<Request>();
        public string Url { get; }

        public LocalHttpServer(Func<Request, byte[]> handler)
        {
            this.handler = handler;
            // The URL ends in '/', as HttpListener prefixes must.
            Url = $"http://127.0.0.1:{FreePort()}/";
            listener.Prefixes.Add(Url);
            listener.Start();
            // A background thread cannot keep the process alive if a test never disposes the
            // server.
            new Thread(Serve) { IsBackground = true }.Start();
        }

        /// <summary>
        /// Binding port 0 lets the operating system pick an unused port; the probe is stopped again
        /// so the HttpListener can take that port.
        /// </summary>
        public static int FreePort()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        public static byte[] Text(string s) => Encoding.UTF8.GetBytes(s);

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                // Once Dispose has stopped the listener, GetContext throws and the thread returns.
                try { context = listener.GetContext(); } catch { return; }
                // Body is read to the end as UTF-8 and is an empty string for requests without
                // one.
                var request = new Request
                {
                    Method = context.Request.HttpMethod,
                    Path = context.Request.Url.AbsolutePath,
                    Query = context.Request.Url.Query,
                    ContentType = context.Request.ContentType,
                    Headers = context.Request.Headers,
                    Body = new StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd(),
                    Response = context.Response,
                };
                lock (Requests) Requests.Add(request);
                byte[] answer;
                // A null answer becomes 404 with an empty body; an exception becomes 500 with its
                // message as the body.
                try { answer = handler(request); if (answer == null) context.Response.StatusCode = 404; }
                catch (Exception ex) { answer = Text(ex.Message); context.Response.StatusCode = 500; }
                answer = answer ?? new byte[0];
                // Setting the length before writing gives a fixed-length response instead of a
                // chunked one.
                context.Response.ContentLength64 = answer.Length;
                context.Response.OutputStream.Write(answer, 0, answer.Length);
                // Closing sends the response before the loop waits for the next request.
                context.Response.Close();
            }
        }

        public void Dispose()
        {
            listener.Stop();
            listener.Close();
        }
    }
}
