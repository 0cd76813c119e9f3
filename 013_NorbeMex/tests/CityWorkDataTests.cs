/*
 * Checks how CityWorkData assembles its lists from a local server that answers each form POST with
 * an envelope of Value, Status and Message. The fixed answers are chosen so that filtering and
 * linking can be traced: two of the three work orders are OPEN, two service requests link to W3
 * and W2, and attachments and comments hang on W1 and request 100. One local work order supplies
 * the id that W1 maps to. The second test swaps in an error envelope for the domains call and
 * checks that the load throws before the work-order search.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using JalraTor.EntityFramework;
using Newtonsoft.Json;
using NorbeMex;
using NorbeMex.Models;
using TestSupport;
using Xunit;

namespace NorbeMex.Tests
{
    public class CityWorkDataTests
    {
        /// <summary>
        /// Status defaults to 0 and Message to null, the shape of a successful answer; the second
        /// test passes a nonzero status to turn the same envelope into an error.
        /// </summary>
        private static byte[] Envelope(object value, int status = 0, string message = null) =>
            LocalHttpServer.Text(JsonConvert.SerializeObject(new { Value = value, Status = status, Message = message }));

        /// <summary>A Cityworks-style API: form POSTs answered with {Value, Status, Message}.</summary>
        private static byte[] Api(LocalHttpServer.Request r)
        {
            switch (r.Path)
            {
                // The token expires an hour ahead, and the test expects exactly one Authenticate
                // call for the whole load.
                case "/Authentication/Authenticate": return Envelope(new { Token = "tok", Expires = DateTime.Now.AddHours(1) });
                case "/Authentication/Domains": return Envelope(new[] { new { DomainId = 3 } });
                // ByIds below gives these three ids their statuses; with "OPEN" configured only W1
                // and W3 remain, in that order.
                case "/Ams/WorkOrder/Search": return Envelope(new[] { "W1", "W2", "W3" });
                case "/Ams/WorkOrder/ByIds":
                    return Envelope(new[] {
                        new { WorkOrderId = "W1", Status = "OPEN", AssetGroup = "Park" },
                        new { WorkOrderId = "W2", Status = "CLOSED", AssetGroup = "Park" },
                        new { WorkOrderId = "W3", Status = "OPEN", AssetGroup = "Gata" } });
                // Only W1 has an instruction, so the test reads it from the first kept work order.
                case "/Ams/WorkOrder/InstructionsByWorkOrderIds": return Envelope(new Dictionary<string, string> { { "W1", "Klipp gräset" } });
                case "/Ams/Attachments/WorkOrderAttachments": return Envelope(new[] { new { Id = 10, WorkOrderId = "W1", Attachment = "a.pdf" } });
                case "/Ams/ServiceRequest/Search": return Envelope(new[] { 100, 101 });
                case "/Ams/ServiceRequest/RequestWorkOrders":
                    // Request 100 links to W3, which is kept, and request 101 to the closed W2, so
                    // only the link for 100 survives in RequestWorkOrderList.
                    return Envelope(new[] { new { RequestId = 100, WorkOrderId = "W3" }, new { RequestId = 101, WorkOrderId = "W2" } });
                case "/Ams/ServiceRequest/ByIds": return Envelope(new[] { new { RequestId = 100 } });
                // Attachment 20 belongs to request 100, so it ends up on W3, the second kept work
                // order, and after W1's attachment 10 in AttachmentList.
                case "/Ams/Attachments/RequestAttachments": return Envelope(new[] { new { Id = 20, RequestId = 100, Attachment = "b.jpg" } });
                case "/Ams/Comment/ByActivityIds":
                    // The comment arrives keyed by the remote id W1; the local list maps W1 to id
                    // 42, which is why the test expects ActivityId "42".
                    return Envelope(new Dictionary<string, object> { { "W1", new[] { new { CommentId = 5, ActivityId = "W1", Comments = "Hej" } } } });
                case "/Ams/Employee/All": return Envelope(new[] { new { EmployeeSid = 7, FirstName = "Eva" } });
                // A null answer makes LocalHttpServer reply 404.
                default: return null;
            }
        }

        [Fact]
        public void LoadsTheWorkOrdersWithTheConfiguredStatusAndTheirRelatedData()
        {
            using (var server = new LocalHttpServer(Api))
            {
                // This local row pairs the remote reference W1 with the id 42 that the comment
                // check expects.
                var local = new List<workorder> { new workorder { id = 42, str_external_reference = "W1" } };
                var data = new CityWorkData(server.Url.TrimEnd('/'), "user", "secret", "OPEN", local);

                Assert.Equal(new[] { "W1", "W3" }, data.WorkorderList.Select(x => x.WorkOrderId));
                Assert.Equal("Klipp gräset", data.WorkorderList[0].Instruction);
                Assert.Equal("Park", data.WorkorderList[0].AssetGroup);
                // The request attachment of W3's service request lands on W3; W2's link is dropped.
                Assert.Equal(100, data.RequestWorkOrderList.Single().RequestId);
                Assert.Equal(new[] { 20 }, data.WorkorderList[1].WorkOrderAttachments.Select(x => x.Id));
                Assert.Equal(new[] { 10, 20 }, data.AttachmentList.Select(x => x.Id));
                // Comments are keyed to the local work order id.
                Assert.Equal("42", data.CommentList.Single().ActivityId);
                Assert.Equal("Eva", data.EmployeeList.Single().FirstName);

                var signIn = server.Requests.First();
                Assert.Equal("/Authentication/Authenticate", signIn.Path);
                // The sign-in is sent without a token and carries the login name inside a JSON
                // "data" field; every request after it has the token "tok" as a form field.
                Assert.Null(signIn.Form["token"]);
                Assert.Equal("user", JsonConvert.DeserializeAnonymousType(signIn.Form["data"], new { LoginName = "" }).LoginName);
                Assert.All(server.Requests.Skip(1), r => Assert.Equal("tok", r.Form["token"]));
                Assert.Equal(1, server.Requests.Count(r => r.Path == "/Authentication/Authenticate"));
                var search = server.Requests.Single(r => r.Path == "/Ams/WorkOrder/Search");
                // The search's DomainIds equal the id from the domains answer, so domains are
                // fetched before the search.
                Assert.Equal(new[] { 3 }, JsonConvert.DeserializeAnonymousType(search.Form["data"], new { DomainIds = new int[0] }).DomainIds);
            }
        }

        [Fact]
        public void AnErrorStatusInTheEnvelopeStopsTheLoad()
        {
            // Only the domains call gets the error envelope, status 2 with message "token
            // expired"; every other path answers as in Api.
            using (var server = new LocalHttpServer(r => r.Path == "/Authentication/Domains" ? Envelope(null, 2, "token expired") : Api(r)))
            {
                // Assert.Throws needs the exact type Exception, not a subclass, and status 2 is
                // expected to yield a fixed prefix joined to the envelope's Message.
                var ex = Assert.Throws<Exception>(() => new CityWorkData(server.Url.TrimEnd('/'), "user2", "secret", "OPEN", new List<workorder>()));
                Assert.Equal("Cityworks Unauthorized Error: token expired", ex.Message);
                // The absence of a search request shows that the load stopped at the failed
                // domains call.
                Assert.DoesNotContain(server.Requests, r => r.Path == "/Ams/WorkOrder/Search");
            }
        }
    }
}
