/*
 * Polls Postmark for opens and bounces of e-mails already handed to it and records them on the
 * receiver rows. Run loads receivers in status 2, groups them by e-mail log entry and joins the
 * entry's external id, which SendEmailSync stored on success. For each e-mail it pages through
 * opens, setting matched receivers to 3, then reads bounces, setting matched receivers to 1 with
 * the error text and code. Receivers leave status 2 once updated, so later runs skip them.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using PostmarkDotNet;
using JalraTor.EntityFramework;
using Melroro.Postmark.Extensions;
using Melroro.Postmark.Interfaces;
using MelroroLibrary.Logging;

namespace Melroro.Postmark.ReadEmailStatus
{
    public class ReadEmailStatusSync : ISync
    {
        private readonly string _dsn;

        public ReadEmailStatusSync(string dsn)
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
                    var sentStatus = 2;

                    // The join key is the first receiver's e-mail log id, which equals the group
                    // key, so each result holds one e-mail's external id with all of its receivers
                    // still in status 2.
                    var emails = db.email_log_receiver
                        .Where(email_log_receiver => email_log_receiver.int_status == sentStatus)
                        .GroupBy(email_log_receiver => email_log_receiver.int_email_log_id)
                        .Join(db.email_log, emailRecievers => emailRecievers.FirstOrDefault().int_email_log_id,
                            email => email.id, (emailRecievers, email) =>
                                new
                                {
                                    MessageId = email.str_external_id, 
                                    Receivers = emailRecievers.ToList()
                                }).ToList();

                    // Returning here avoids creating a client when no e-mail awaits a status
                    // check.
                    if (!emails.Any()) return;

                    var client = new PostmarkClientExtended(apiKey, BaseUrl.Value);

                    foreach (var email in emails)
                    {
                        try
                        {
                            // Opens are read in pages as large as the receiver count until a
                            // short page shows that all opens have been read.
                            var offset = 0;
                            while (true)
                            {
                                var opens = client.GetOpensListExtended(email.MessageId, offset, email.Receivers.Count);
                                var page = opens.Opens.ToList();

                                foreach (var open in page)
                                {
                                    // Matching is exact, case-sensitive string equality, only the
                                    // first receiver with that address is updated, and opens from
                                    // unknown addresses are skipped.
                                    var email_log_receiver = email.Receivers.FirstOrDefault(x => x.str_receiver == open.Recipient);
                                    if (email_log_receiver != null)
                                    {
                                        email_log_receiver.int_status = 3;
                                        email_log_receiver.time_modified = DateTime.Now;
                                        db.Entry(email_log_receiver).State = System.Data.Entity.EntityState.Modified;
                                        // Saving per open keeps the opens already recorded even if
                                        // a later page throws into the catch below.
                                        db.SaveChanges();
                                    }
                                }

                                // With 3 receivers and 5 opens, the first call returns 3 and moves
                                // offset to 3, the second returns 2 and the loop stops.
                                if (page.Count < email.Receivers.Count) break;
                                offset += page.Count;
                            }
                        }
                        catch (Exception)
                        {
                            // ignored
                        }

                        // Bounces are read in a single call at offset 0 with a count of 100,
                        // passing this message's id; a failure here is not caught locally and ends
                        // the run through the outer catch, skipping the remaining e-mails.
                        var bounces = Task.Run(() => client.GetBouncesAsync(0, 100, null, null, null, null, email.MessageId)).ConfigureAwait(true).GetAwaiter().GetResult();

                        foreach (var bounce in bounces.Bounces)
                        {
                            var email_log_receiver = email.Receivers.FirstOrDefault(x => x.str_receiver == bounce.Email);
                            if (email_log_receiver != null)
                            {
                                // Bounces are handled after opens, so a receiver that both opened
                                // and bounced ends in status 1.
                                email_log_receiver.int_status = 1;
                                email_log_receiver.time_modified = DateTime.Now;
                                email_log_receiver.str_error = bounce.Description;
                                email_log_receiver.int_error_code = (int) bounce.Type;
                                db.Entry(email_log_receiver).State = System.Data.Entity.EntityState.Modified;
                                db.SaveChanges();
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Log.Error(e, "rekylservice");
            }
        }
    }
}
