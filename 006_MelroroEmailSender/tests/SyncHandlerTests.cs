/*
 * Runs the email job through SyncHandler.Run on a SQL Server database, with a local server
 * returning a small PDF for the attachment URL. It then checks that the config row has no sync
 * error and has a sync time. It also checks that an email with the unique subject was queued from
 * the configured sender with its HTML paragraphs, the logo and the download as attachments, and
 * one To and one Cc receiver.
 */
using System;
using System.Linq;
using JalraTor.EntityFramework;
using TestSupport;
using Xunit;
using static JalraTor.EntityFramework.Tests.StandIn;

namespace Melroro.EmailSender.Tests
{
    /// <summary>The job as the program starts it, on the SQL Server stand-in (stubs/SqlServer/standin.sh).</summary>
    public class SyncHandlerTests
    {
        [Fact]
        public void Run_QueuesTheConfiguredEmailWithItsDownloadedAttachment()
        {
            using (var web = new LocalHttpServer(r =>
            {
                r.Response.ContentType = "application/pdf";
                return LocalHttpServer.Text("%PDF-1.4");
            }))
            {
                // A unique subject finds this run's email in a database that keeps rows from
                // earlier runs.
                var subject = "Veckorapport " + Guid.NewGuid().ToString("N");
                // Parameters hold the subject (1), sender (2), To (3), Cc (4), body lines (7) and
                // attachment URLs (8).
                var config = new external_sync_config
                {
                    int_resourcetype = (int)ResourceType.EmailSender, str_parameter1 = subject, str_parameter2 = "noreply@kund.se",
                    str_parameter3 = "a@kund.se", str_parameter4 = "b@kund.se", str_parameter7 = "Hej!\r\nRapporten bifogas.",
                    str_parameter8 = web.Url + "files/rapport.pdf"
                };
                using (var db = Entities.ConnectToSqlServer(Dsn))
                {
                    db.external_sync_config.Add(config);
                    db.SaveChanges();
                }

                SyncHandler.Run(Dsn, config);

                using (var db = Entities.ConnectToSqlServer(Dsn))
                {
                    var row = db.external_sync_config.Single(x => x.id == config.id);
                    Assert.Null(row.str_syncerror);
                    Assert.NotNull(row.time_sync);
                    var email = db.email_log.Single(x => x.str_subject == subject);
                    Assert.Equal(false, email.int_draft_state);
                    Assert.Equal("noreply@kund.se", email.str_from);
                    Assert.Contains("<p>Rapporten bifogas.</p>", email.str_html);
                    // The server sends no Content-Disposition, so the download is named from the
                    // URL. The logo is attached as well.
                    Assert.Equal(new[] { "melroro_big.png", "rapport.pdf" },
                        db.email_log_attachment.Where(x => x.int_email_log_id == email.id).Select(x => x.str_filename).OrderBy(x => x).ToArray());
                    // Type 0 is the To receiver and type 1 the Cc receiver; ToList runs the query
                    // before the strings are built.
                    Assert.Equal(new[] { "0 a@kund.se", "1 b@kund.se" }, db.email_log_receiver.Where(x => x.int_email_log_id == email.id)
                        .OrderBy(x => x.int_receiver_type).ToList().Select(x => x.int_receiver_type + " " + x.str_receiver).ToArray());
                }
            }
        }
    }
}
