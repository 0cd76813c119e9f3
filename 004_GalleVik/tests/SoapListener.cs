using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace GalleVik.Tests
{
    /// <summary>
    /// A SOAP 1.1 endpoint on a free loopback port for one test: it records each call's action and
    /// body element and answers with the result content the test gives for that operation. Other
    /// HTTP calls get the test's answer for their path.
    /// </summary>
    sealed class SoapListener : IDisposable
    {
        public const string QueryNs = "http://services.agresso.com/QueryEngineService/QueryEngineV201101";
        public const string DocNs = "http://services.agresso.com/DocArchiveService/DocArchiveV201101";

        readonly HttpListener listener = new HttpListener();
        readonly Func<string, XElement, string> answer;
        public readonly List<XElement> Calls = new List<XElement>();
        public string Url { get; }

        public SoapListener(Func<string, XElement, string> answer)
        {
            this.answer = answer;
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Url = $"http://127.0.0.1:{port}/service.svc";
            listener.Prefixes.Add($"http://127.0.0.1:{port}/");
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); } catch { return; }
                string action = ctx.Request.Headers["SOAPAction"]?.Trim('"');
                if (action == null)
                {
                    // A plain HTTP call (the CloudConvert API): the answer is the body as is.
                    using (var reader = new StreamReader(ctx.Request.InputStream))
                        lock (Calls) Calls.Add(new XElement("http", new XAttribute("path", ctx.Request.Url.AbsolutePath), reader.ReadToEnd()));
                    Respond(ctx, answer(ctx.Request.Url.AbsolutePath, null), "application/json");
                    continue;
                }
                string op = action.Substring(action.LastIndexOf('/') + 1);
                string ns = action.Substring(0, action.LastIndexOf('/'));
                XElement call;
                using (var reader = new StreamReader(ctx.Request.InputStream))
                    call = XDocument.Parse(reader.ReadToEnd()).Root.Element(XName.Get("Body", "http://schemas.xmlsoap.org/soap/envelope/")).Elements().Single();
                lock (Calls) Calls.Add(call);
                string body = $"<{op}Response xmlns=\"{ns}\"><{op}Result>{answer(op, call)}</{op}Result></{op}Response>";
                Respond(ctx, $"<s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\"><s:Body>{body}</s:Body></s:Envelope>", "text/xml; charset=utf-8");
            }
        }

        static void Respond(HttpListenerContext ctx, string text, string contentType)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(text);
            ctx.Response.ContentType = contentType;
            ctx.Response.ContentLength64 = bytes.Length;
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
            ctx.Response.Close();
        }

        public void Dispose() => listener.Close();
    }
}
