using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using Melroro.Postmark.Extensions;
using Xunit;

namespace Melroro.Postmark.Tests
{
    public class PostmarkClientExtendedTests
    {
        [Fact]
        public void GetOpensListExtended_AsksForTheMessagesOpensAndReadsTheRecipients()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var baseUrl = $"http://127.0.0.1:{((IPEndPoint)listener.LocalEndpoint).Port}/";
            listener.Stop();
            using (var http = new HttpListener())
            {
                http.Prefixes.Add(baseUrl);
                http.Start();
                string asked = null, token = null;
                Task.Run(() =>
                {
                    var context = http.GetContext();
                    asked = context.Request.Url.PathAndQuery;
                    token = context.Request.Headers["X-Postmark-Server-Token"];
                    var body = Encoding.UTF8.GetBytes("{\"TotalCount\":1,\"Opens\":[{\"RecordType\":\"Open\",\"MessageID\":\"m-1\"," +
                        "\"ReceivedAt\":\"2026-03-01T10:00:00\",\"Recipient\":\"kund@example.se\",\"Client\":{\"Name\":\"Mail\"}}]}");
                    context.Response.ContentType = "application/json";
                    context.Response.OutputStream.Write(body, 0, body.Length);
                    context.Response.Close();
                });

                var opens = new PostmarkClientExtended("token-1", baseUrl).GetOpensListExtended("m-1", 0, 2);

                Assert.Equal("/messages/outbound/opens/m-1?offset=0&count=2", asked);
                Assert.Equal("token-1", token);
                Assert.Equal(1, opens.TotalCount);
                Assert.Equal("kund@example.se", Assert.Single(opens.Opens).Recipient);
                Assert.Equal("Mail", opens.Opens[0].Client.Name);
            }
        }
    }
}
