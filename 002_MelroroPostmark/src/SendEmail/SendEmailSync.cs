/*
 * Sends e-mails whose receivers wait in status 0 through Postmark and records the outcome. Run
 * loads the waiting receivers, then the non-draft e-mail log entries and attachments they belong
 * to, and builds one message per e-mail. After each send the receivers move to 1 on failure or 2
 * on success, and a success stores Postmark's message id as the external id that
 * ReadEmailStatusSync later queries.
 */
using System;
using System.Linq;
using PostmarkDotNet;
using PostmarkDotNet.Legacy;
using JalraTor.EntityFramework;
using Melroro.Postmark.Interfaces;
using MelroroLibrary.Logging;

namespace Melroro.Postmark.SendEmail
{
    public class SendEmailSync : ISync
    {
        private readonly string _dsn;

        public SendEmailSync(string dsn)
        {
            _dsn = dsn;
        }

        public void Run()
        {
            try
            {
                using (var db = Entities.ConnectToSqlServer(_dsn))
                {
                    var apiKey = db.meta_setting.FirstOrDefault(x => x.str_property == "system_postmark_api_key")?.str_value ?? ApiKey.DEFAULT;

                    const int waitingStatus = 0;
                    // A receiver stays in status 0 until its e-mail's send returns, so a send that
                    // throws leaves it to be retried on the next run.
                    var rawReceivers = db.email_log_receiver.Where(x => x.int_status == waitingStatus).ToList();
                    if (!rawReceivers.Any())
                    {
                        return;
                    }
                    // emailIds is a deferred sequence over the loaded receivers that both queries
                    // below use as an id filter.
                    var emailIds = rawReceivers.Select(x => x.int_email_log_id).Distinct();
                    // Draft e-mails are excluded, so their waiting receivers are loaded again on
                    // every run without being sent.
                    var emails = db.email_log.Where(x => x.int_draft_state == false && emailIds.Contains(x.id))
                        .ToList();
                    var attachments =
                        db.email_log_attachment.Where(x => emailIds.Contains(x.int_email_log_id))
                            .ToList();
                    foreach (var email in emails)
                    {
                        // Receiver types 0, 1 and 2 go to To, Cc and Bcc joined by semicolons:
                        // receivers a and b of type 0 give To "a;b", and a type with no receivers
                        // gives an empty string.
                        var receivers = rawReceivers.Where(x => x.int_email_log_id == email.id).ToList();

                        // Create postmark message
                        var message = new PostmarkMessage
                        {
                            To = string.Join(";", receivers.Where(x => x.int_receiver_type == 0).Select(x => x.str_receiver)),
                            Bcc = string.Join(";", receivers.Where(x => x.int_receiver_type == 2).Select(x => x.str_receiver)),
                            Cc = string.Join(";", receivers.Where(x => x.int_receiver_type == 1).Select(x => x.str_receiver)),
                            From = email.str_from,
                            TrackOpens = true,
                            Subject = email.str_subject,
                            TextBody = email.str_text,
                            HtmlBody = email.str_html
                        };

                        foreach (var attachment in attachments.Where(x => x.int_email_log_id == email.id))
                        {
                            message.AddAttachment(attachment.bin_data, attachment.str_filename, attachment.str_contenttype,
                                attachment.str_cid);
                        }

                        // Send to postmark
                        var client = new PostmarkClient(apiKey, BaseUrl.Value);
                        // A thrown exception here skips the status updates and the save for this
                        // e-mail and ends the run through the outer catch.
                        var response = client.SendMessage(message);

                        switch (response.Status)
                        {
                            // All three failure statuses are handled alike: every receiver of the
                            // e-mail gets 1, and the error text and code go on the e-mail row.
                            case PostmarkStatus.Unknown:
                            case PostmarkStatus.UserError:
                            case PostmarkStatus.ServerError:
                                receivers.ForEach(x => { x.int_status = 1; });
                                email.str_error = response.Message;
                                email.int_error_code = response.ErrorCode;
                                email.time_modified = DateTime.Now;
                                break;
                            case PostmarkStatus.Success:
                                receivers.ForEach(x => { x.int_status = 2; });
                                // time_sent takes Postmark's submission time, while time_modified
                                // uses the local clock.
                                email.str_external_id = response.MessageID.ToString();
                                email.time_modified = DateTime.Now;
                                email.time_sent = response.SubmittedAt;
                                break;
                            default:
                                // Any other status value throws, which the outer catch logs,
                                // ending the run; e-mails handled before it are already saved.
                                throw new ArgumentOutOfRangeException();
                        }

                        foreach (var receiver in receivers)
                        {
                            // Marking each receiver and the e-mail as modified makes the
                            // SaveChanges below write their new fields.
                            db.Entry(receiver).State = System.Data.Entity.EntityState.Modified;
                        }
                        db.Entry(email).State = System.Data.Entity.EntityState.Modified;
                        db.SaveChanges();
                    }
                    // Each e-mail's changes are saved right after its send, so a later error
                    // does not discard the status of sends that already succeeded.
                    db.SaveChanges();
                }
            }
            catch (Exception e)
            {
                Log.Error(e, "rekylservice");
            }
        }
    }
}
