/*
 * Tests RestApiCaller against a LocalHttpServer that records requests. Authentication returns a
 * token, which a custom header then carries on a GET and a POST. A GET read as a string returns
 * the raw body.
 */
using System.Collections.Generic;
using Melroro.Tools.RestAPI.AuthorizationTypes;
using Melroro.Tools.RestAPI.RequestTypes;
using Melroro.Tools.RestAPI.RestAPICallers;
using TestSupport;
using Xunit;

namespace Melroro.Tools.RestAPI.Tests
{
    public class RestApiCallerTests
    {
        /// <summary>
        /// Caller only passes the base URL through to RestApiCaller.
        /// </summary>
        private class Caller : RestApiCaller
        {
            public Caller(string baseUrl) : base(baseUrl) { }
        }

        public class Invoice
        {
            public string Number { get; set; }
            public decimal Amount { get; set; }
        }

        [Fact]
        public void AuthenticateThenGetAndPostWithTheSessionHeader()
        {
            // The server routes by path: /session answers a JSON string, /invoices an array, and
            // every other path one invoice.
            using (var server = new LocalHttpServer(r => LocalHttpServer.Text(
                r.Path == "/session" ? "\"token-1\""
                : r.Path == "/invoices" ? "[{\"Number\":\"F1\",\"Amount\":12.5}]"
                : "{\"Number\":\"F2\",\"Amount\":3}")))
            {
                var caller = new Caller(server.Url);

                string token = caller.Authenticate<string>(new PostObjectRequest("session", new EmptyAuthorization(), new { username = "u", password = "p" }));
                var auth = new CustomHeaderAuthorization("X-Session", token);
                // Properties of the object become query parameters. to is null and is left out,
                // giving ?from=5.
                var invoices = caller.GetData<List<Invoice>>(new GetRequestByObject("invoices", auth, new { from = 5, to = (string)null }));
                var posted = caller.PostData<Invoice>(new PostObjectRequest("invoices/new", auth, new Invoice { Number = "F2" }));

                Assert.Equal("token-1", token);
                Assert.Equal("POST", server.Requests[0].Method);
                Assert.Equal("{\"username\":\"u\",\"password\":\"p\"}", server.Requests[0].Body);
                Assert.Equal("F1", invoices[0].Number);
                Assert.Equal(12.5m, invoices[0].Amount);
                Assert.Equal("?from=5", server.Requests[1].Query);
                Assert.Equal("token-1", server.Requests[1].Headers["X-Session"]);
                // The posted object is sent as JSON, with the unset Amount written as 0.0. The
                // answer is read back as an Invoice.
                Assert.Equal("{\"Number\":\"F2\",\"Amount\":0.0}", server.Requests[2].Body);
                Assert.Equal("token-1", server.Requests[2].Headers["X-Session"]);
                Assert.Equal(3m, posted.Amount);
            }
        }

        [Fact]
        public void GetDataAsStringReturnsTheRawBody()
        {
            using (var server = new LocalHttpServer(r => LocalHttpServer.Text("not json: <ok>")))
            {
                // With string as the type the body is returned unparsed. HeaderAuthorization sends
                // the scheme and value together in the Authorization header.
                var body = new Caller(server.Url).GetData<string>(new GetRequest("status", new HeaderAuthorization("Bearer", "abc")));

                Assert.Equal("not json: <ok>", body);
                Assert.Equal("Bearer abc", server.Requests[0].Headers["Authorization"]);
            }
        }
    }
}
