/*
 * Runs the two Postmark jobs end to end: each test seeds its own email_log row and receivers
 * through AddEmail, sets the static reply that the local listener answers with, runs SendEmailSync
 * or ReadEmailStatusSync on Dsn, and reads the rows back. Receiver statuses used here are 0
 * waiting, 1 failed, 2 sent and 3 opened. The database is not cleared between tests, so every test
 * tags its data with a fresh Guid and picks out only its own rows and requests. Tests in this
 * class share reply, so each must set it before running a job.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using JalraTor.EntityFramework;
using Melroro.Postmark.ReadEmailStatus;
using Melroro.Postmark.SendEmail;
using Newtonsoft.Json.Linq;
using TestSupport;
using Xunit;
using static JalraTor.EntityFramework.Tests.StandIn;

namespace Melroro.Postmark.Tests
{
    /// <summary>
    /// The two jobs Startup repeats, on the SQL Server stand-in (stubs/SqlServer/standin.sh), with the
    /// Postmark API answered by a local listener through the postmark_base_url setting.
    /// </summary>
    public class SyncTests
    {
        /// <summary>
        /// Replaces every existing system_postmark_api_key row with one, so the jobs always find
        /// exactly one token, then adds a non-draft email with one receiver per address in the
        /// given status.
        /// </summary>
        private static int AddEmail(string subject, string externalId, int status, params string[] receivers)
        {
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                db.meta_setting.RemoveRange(db.meta_setting.Where(x => x.str_property == "system_postmark_api_key"));
                db.meta_setting.Add(new meta_setting { str_property = "system_postmark_api_key", str_value = "server-token" });
                var email = new email_log { str_subject = subject, str_from = "faktura@firma.se", str_text = "Text", str_html = "<p>Text</p>",
                    str_external_id = externalId, int_draft_state = false };
                db.email_log.Add(email);
                // This save assigns email.id, which the receiver rows below point at.
                db.SaveChanges();
                for (var i = 0; i < receivers.Length; i++)
                    db.email_log_receiver.Add(new email_log_receiver { int_email_log_id = email.id, str_receiver = receivers[i], int_receiver_type = i, int_status = status });
                db.SaveChanges();
                return email.id;
            }
        }

        /// <summary>
        /// Ordered by receiver type so assertions can compare by position.
        /// </summary>
        private static List<email_log_receiver> Receivers(int emailId)
        {
            using (var db = Entities.ConnectToSqlServer(Dsn))
                return db.email_log_receiver.Where(x => x.int_email_log_id == emailId).OrderBy(x => x.int_receiver_type).ToList();
        }

        // One local Postmark for the class: the settings are read once per process, so the address
        // is written before the first job runs, and each test sets how it answers.
        private static readonly LocalHttpServer Postmark = new LocalHttpServer(r => LocalHttpServer.Text(reply(r)));
        private static Func<LocalHttpServer.Request, string> reply;

        /// <summary>
        /// Writes the listener's Url under postmark_base_url, the key BaseUrl.Value reads, into a
        /// file beside the test config; the field initializer has already built Postmark, so its
        /// Url is known here.
        /// </summary>
        static SyncTests()
        {
            File.WriteAllText(Path.Combine(Path.GetDirectoryName(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile), "postmark.local.config"),
                $"<appSettings><add key=\"postmark_base_url\" value=\"{Postmark.Url}\" /></appSettings>");
        }

        [Fact]
        public void SendEmailSync_SendsAWaitingEmailToItsReceiversAndMarksThemSent()
        {
            // A unique subject lets the test find its own message among others the job may send in
            // the same run.
            var subject = "Faktura " + Guid.NewGuid().ToString("N");
            var messageId = Guid.NewGuid();
            var sent = new List<JObject>();
            // Records each request body with the token header added; the lock keeps the list whole
            // if handler calls overlap.
            reply = r =>
            {
                var json = JObject.Parse(r.Body);
                json["Token"] = r.Headers["X-Postmark-Server-Token"];
                lock (sent) sent.Add(json);
                // SubmittedAt and MessageID come back in the asserts on time_sent and
                // str_external_id below.
                return $"{{\"SubmittedAt\":\"2026-03-01T10:00:00\",\"MessageID\":\"{messageId}\",\"ErrorCode\":0,\"Message\":\"OK\"}}";
            };
            var emailId = AddEmail(subject, null, 0, "a@kund.se", "b@kund.se", "c@kund.se");
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                // The bytes 1, 2, 3 are "AQID" in Base64, the Content the assert expects in the
                // sent attachment.
                db.email_log_attachment.Add(new email_log_attachment { int_email_log_id = emailId, bin_data = new byte[] { 1, 2, 3 },
                    str_filename = "logo.png", str_contenttype = "image/png", str_cid = "cid:logo" });
                db.SaveChanges();
            }

            new SendEmailSync(Dsn).Run();

            // Single fails if the job sent this email more than once or not at all.
            var message = sent.Single(m => (string)m["Subject"] == subject);
            Assert.Equal(new[] { "a@kund.se", "b@kund.se", "c@kund.se", "faktura@firma.se", "server-token", "AQID", "cid:logo" },
                new[] { "To", "Cc", "Bcc", "From", "Token" }.Select(k => (string)message[k])
                    .Concat(new[] { (string)message["Attachments"][0]["Content"], (string)message["Attachments"][0]["ContentID"] }));
            Assert.All(Receivers(emailId), r => Assert.Equal(2, r.int_status));
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var email = db.email_log.Single(x => x.id == emailId);
                Assert.Equal(messageId.ToString(), email.str_external_id);
                Assert.Equal(new DateTime(2026, 3, 1, 10, 0, 0), email.time_sent);
            }
        }

        [Fact]
        public void SendEmailSync_MarksTheReceiversFailedWhenPostmarkRefusesTheEmail()
        {
            var subject = "Faktura " + Guid.NewGuid().ToString("N");
            reply = r =>
            {
                // A 422 carrying ErrorCode 300; the test expects both code and message copied onto
                // the email row.
                r.Response.StatusCode = 422;
                return "{\"ErrorCode\":300,\"Message\":\"Invalid 'To' address.\"}";
            };
            var emailId = AddEmail(subject, null, 0, "inte-en-adress");

            new SendEmailSync(Dsn).Run();

            // One receiver, now in status 1, failed.
            Assert.Equal(1, Receivers(emailId).Single().int_status);
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var email = db.email_log.Single(x => x.id == emailId);
                Assert.Equal(new object[] { 300, "Invalid 'To' address." }, new object[] { email.int_error_code, email.str_error });
            }
        }

        [Fact]
        public void SendEmailSync_KeepsTheSentStatusOfEarlierEmailsWhenALaterSendFails()
        {
            var subjects = new[] { "Faktura " + Guid.NewGuid().ToString("N"), "Faktura " + Guid.NewGuid().ToString("N") };
            var sends = 0;
            reply = r =>
            {
                // Emails from other tests get a bare success, so only this test's two sends are
                // counted.
                if (!subjects.Contains((string)JObject.Parse(r.Body)["Subject"])) return "{\"ErrorCode\":0}";
                // The second of the two sends gets a reply that cannot be read, so the send throws.
                if (++sends == 2) r.Response.ContentType = "application/json; charset=no-such-charset";
                return $"{{\"SubmittedAt\":\"2026-03-01T10:00:00\",\"MessageID\":\"{Guid.NewGuid()}\",\"ErrorCode\":0}}";
            };
            var emailIds = subjects.Select(s => AddEmail(s, null, 0, "a@kund.se")).ToList();

            new SendEmailSync(Dsn).Run();

            // The two sends may happen in either order, so statuses are sorted: the email sent
            // first keeps 2 after the second send throws, and the other stays waiting at 0.
            Assert.Equal(new[] { 0, 2 }, emailIds.Select(id => Receivers(id).Single().int_status).OrderBy(x => x));
        }

        [Fact]
        public void ReadEmailStatusSync_MarksOpenedAndBouncedReceivers()
        {
            var messageId = "msg-" + Guid.NewGuid().ToString("N");
            reply = r =>
            {
                // Opens and bounces are both answered empty unless the message id is in the path
                // or query.
                var mine = (r.Path + r.Query).Contains(messageId);
                // Only b bounces and only a opens, so c should keep its sent status.
                if (r.Path.StartsWith("/bounces"))
                    return mine ? "{\"TotalCount\":1,\"Bounces\":[{\"Type\":\"HardBounce\",\"TypeCode\":1,\"Email\":\"b@kund.se\",\"Description\":\"Mailbox unknown\"}]}"
                        : "{\"TotalCount\":0,\"Bounces\":[]}";
                return mine ? "{\"TotalCount\":1,\"Opens\":[{\"Recipient\":\"a@kund.se\",\"ReceivedAt\":\"2026-03-01T10:05:00\"}]}"
                    : "{\"TotalCount\":0,\"Opens\":[]}";
            };
            var emailId = AddEmail("Faktura", messageId, 2, "a@kund.se", "b@kund.se", "c@kund.se");

            new ReadEmailStatusSync(Dsn).Run();

            // The first opens request starts at offset 0 and asks for 3, the number of receivers
            // the email has.
            Assert.Contains($"GET /messages/outbound/opens/{messageId}?offset=0&count=3", Postmark.Requests.Select(r => r.ToString()));
            // Each line is receiver, status, error and code: a opened (3) with no error, b bounced
            // (1) with the bounce description and its TypeCode 1, c still sent (2).
            Assert.Equal(new[] { "a@kund.se 3  ", "b@kund.se 1 Mailbox unknown 1", "c@kund.se 2  " },
                Receivers(emailId).Select(r => $"{r.str_receiver} {r.int_status} {r.str_error} {r.int_error_code}"));
        }

        [Fact]
        public void ReadEmailStatusSync_ReadsFurtherOpensWhenOneReceiverOpensSeveralTimes()
        {
            var messageId = "msg-" + Guid.NewGuid().ToString("N");
            var opens = new[] { "a@kund.se", "a@kund.se", "a@kund.se", "b@kund.se" };
            reply = r =>
            {
                if (r.Path.StartsWith("/bounces") || !r.Path.Contains(messageId)) return "{\"TotalCount\":0,\"Bounces\":[],\"Opens\":[]}";
                // "?offset=3&count=3" splits into "?offset", "3", "count", "3", so index 1 is the
                // offset and index 3 the count.
                var query = r.Query.Split('=', '&'); // ?offset=N&count=M
                var page = opens.Skip(int.Parse(query[1])).Take(int.Parse(query[3]));
                return "{\"TotalCount\":4,\"Opens\":[" + string.Join(",", page.Select(o => $"{{\"Recipient\":\"{o}\"}}")) + "]}";
            };
            var emailId = AddEmail("Faktura", messageId, 2, "a@kund.se", "b@kund.se", "c@kund.se");

            new ReadEmailStatusSync(Dsn).Run();

            // The first page of 3 holds only a's three opens; b is marked opened only if the job
            // goes on to read offset 3, while c, who never opens, stays at 2.
            Assert.Equal(new[] { 3, 3, 2 }, Receivers(emailId).Select(r => r.int_status));
        }
    }
}
