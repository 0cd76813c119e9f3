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
    /// An HttpListener on a free loopback port that answers each request with the handler's
    /// (status, content type, body) and records what it received. Shared by the tests of 010,
    /// 011 and 012.
    /// </summary>
    public sealed class LocalServer : IDisposable
    {
        public class Received
        {
            public string Method, Path, Query, ContentType;
            public WebHeaderCollection Headers = new WebHeaderCollection();
            public byte[] Body;
            public string Text => Encoding.UTF8.GetString(Body);
        }

        private readonly HttpListener listener = new HttpListener();
        private readonly Func<Received, Tuple<int, string, byte[]>> handler;
        public readonly List<Received> Requests = new List<Received>();
        public readonly string Url;

        public LocalServer(Func<Received, Tuple<int, string, byte[]>> handler)
        {
            this.handler = handler;
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Url = $"http://127.0.0.1:{port}/";
            listener.Prefixes.Add(Url);
            listener.Start();
            new Thread(Loop) { IsBackground = true }.Start();
        }

        public static Tuple<int, string, byte[]> Answer(int status, string contentType, string body) =>
            Tuple.Create(status, contentType, Encoding.UTF8.GetBytes(body));

        private void Loop()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); } catch { return; }
                var received = new Received
                {
                    Method = context.Request.HttpMethod,
                    Path = context.Request.Url.AbsolutePath,
                    Query = context.Request.Url.Query,
                    ContentType = context.Request.ContentType,
                };
                foreach (string key in context.Request.Headers.AllKeys)
                    received.Headers[key] = context.Request.Headers[key];
                using (var buffer = new MemoryStream())
                {
                    context.Request.InputStream.CopyTo(buffer);
                    received.Body = buffer.ToArray();
                }
                lock (Requests) Requests.Add(received);
                var answer = handler(received);
                context.Response.StatusCode = answer.Item1;
                context.Response.ContentType = answer.Item2;
                context.Response.ContentLength64 = answer.Item3.Length;
                context.Response.OutputStream.Write(answer.Item3, 0, answer.Item3.Length);
                context.Response.Close();
            }
        }

        public void Dispose()
        {
            listener.Close();
        }
    }
}
