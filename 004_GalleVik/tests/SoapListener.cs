using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using TestSupport;

namespace GalleVik.Tests
{
    /// <summary>
    /// A SOAP 1.1 endpoint on the shared local listener for one test: it records each call's action
    /// and body element and answers with the result content the test gives for that operation.
    /// Other HTTP calls get the test's answer for their path.
    /// </summary>
    sealed class SoapListener : IDisposable
    {
        public const string QueryNs = "http://services.agresso.com/QueryEngineService/QueryEngineV201101";
        public const string DocNs = "http://services.agresso.com/DocArchiveService/DocArchiveV201101";

        readonly LocalHttpServer server;
        public readonly List<XElement> Calls = new List<XElement>();
        public string Url => server.Url + "service.svc";

        public SoapListener(Func<string, XElement, string> answer)
        {
            server = new LocalHttpServer(r =>
            {
                string action = r.Headers["SOAPAction"]?.Trim('"');
                if (action == null)
                {
                    // A plain HTTP call (the CloudConvert API): the answer is the body as is.
                    lock (Calls) Calls.Add(new XElement("http", new XAttribute("path", r.Path), r.Body));
                    r.Response.ContentType = "application/json";
                    return LocalHttpServer.Text(answer(r.Path, null));
                }
                string op = action.Substring(action.LastIndexOf('/') + 1);
                string ns = action.Substring(0, action.LastIndexOf('/'));
                XElement call = XDocument.Parse(r.Body).Root.Element(XName.Get("Body", "http://schemas.xmlsoap.org/soap/envelope/")).Elements().Single();
                lock (Calls) Calls.Add(call);
                string body = $"<{op}Response xmlns=\"{ns}\"><{op}Result>{answer(op, call)}</{op}Result></{op}Response>";
                r.Response.ContentType = "text/xml; charset=utf-8";
                return LocalHttpServer.Text($"<s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\"><s:Body>{body}</s:Body></s:Envelope>");
            });
        }

        public void Dispose() => server.Dispose();
    }
}
