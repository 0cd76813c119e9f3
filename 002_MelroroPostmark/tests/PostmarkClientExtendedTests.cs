using Melroro.Postmark.Extensions;
using Melroro.Tests;
using Xunit;

namespace Melroro.Postmark.Tests
{
    public class PostmarkClientExtendedTests
    {
        [Fact]
        public void GetOpensListExtended_AsksForTheMessagesOpensAndReadsTheRecipients()
        {
            string token = null;
            using (var web = new LocalHttp((context, body) =>
            {
                token = context.Request.Headers["X-Postmark-Server-Token"];
                return "{\"TotalCount\":1,\"Opens\":[{\"RecordType\":\"Open\",\"MessageID\":\"m-1\"," +
                    "\"ReceivedAt\":\"2026-03-01T10:00:00\",\"Recipient\":\"kund@example.se\",\"Client\":{\"Name\":\"Mail\"}}]}";
            }))
            {
                var opens = new PostmarkClientExtended("token-1", web.Url).GetOpensListExtended("m-1", 0, 2);

                Assert.Equal(new[] { "GET /messages/outbound/opens/m-1?offset=0&count=2" }, web.Requests);
                Assert.Equal("token-1", token);
                Assert.Equal(1, opens.TotalCount);
                Assert.Equal("kund@example.se", Assert.Single(opens.Opens).Recipient);
                Assert.Equal("Mail", opens.Opens[0].Client.Name);
            }
        }
    }
}
