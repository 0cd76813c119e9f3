using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace TestSupport
{
    /// <summary>
    /// An HttpListener on a free 127.0.0.1 port that records each request and answers it through
    /// the test's handler.
    /// </summary>
    public sealed class LocalHttpServer : IDisposable
    {
        public sealed class Request
        {
            public string Method, Path, Query, Body;
            public NameValueLookup Form => new NameValueLookup(Body);
        }

        public sealed class NameValueLookup
        {
            private readonly System.Collections.Specialized.NameValueCollection values;
            public NameValueLookup(string body) { values = System.Web.HttpUtility.ParseQueryString(body ?? ""); }
            public string this[string key] => values[key];
        }

        private readonly HttpListener listener = new HttpListener();
        private readonly Func<Request, byte[]> handler;
        public readonly List<Request> Requests = new List<Request>();
        public string Url { get; }

        public LocalHttpServer(Func<Request, byte[]> handler)
        {
            this.handler = handler;
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Url = $"http://127.0.0.1:{port}/";
            listener.Prefixes.Add(Url);
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        public static byte[] Text(string s) => Encoding.UTF8.GetBytes(s);

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); } catch { return; }
                var request = new Request
                {
                    Method = context.Request.HttpMethod,
                    Path = context.Request.Url.AbsolutePath,
                    Query = context.Request.Url.Query,
                    Body = new StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd(),
                };
                lock (Requests) Requests.Add(request);
                byte[] answer;
                try { answer = handler(request); context.Response.StatusCode = answer == null ? 404 : 200; }
                catch (Exception ex) { answer = Text(ex.Message); context.Response.StatusCode = 500; }
                answer = answer ?? new byte[0];
                context.Response.ContentLength64 = answer.Length;
                context.Response.OutputStream.Write(answer, 0, answer.Length);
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
