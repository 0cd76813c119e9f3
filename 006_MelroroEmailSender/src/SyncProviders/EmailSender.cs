/*
 * Turns one external_sync_config row into a queued email, taking subject, sender, recipients, body
 * paragraphs and attachment URLs from its parameter fields. Run builds the message with
 * EmailBuilder, downloading each attachment first. It then writes an email_log row marked as a
 * draft, followed by its attachments and receivers. Only after that does it clear the draft flag
 * and stamp time_sync on the config row. Any exception is logged, and its message is stored in
 * that row's str_syncerror instead.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using JalraTor.EntityFramework;
using Melroro.EmailSender.Interfaces;
using Melroro.Tools.Email;
using Melroro.Tools.Email.Enums;
using Melroro.Tools.Email.Models;

namespace Melroro.EmailSender.SyncProviders
{
    public class EmailSender : ISyncProvider
    {
        private readonly string _dsn;
        private readonly external_sync_config _syncConfig;

        private string Subject => _syncConfig.str_parameter1;
        private string From => _syncConfig.str_parameter2;
        /// <summary>
        /// Splits on ';', trims each entry and drops blanks, so "a@x; ;b@x " gives a@x and b@x. A
        /// null field yields no recipients.
        /// </summary>
        private IEnumerable<string> To => _syncConfig.str_parameter3?.Split(';').ToList().Select(x => x.Trim()).Where(x => x.Length > 0) ?? Enumerable.Empty<string>();
        private IEnumerable<string> Cc => _syncConfig.str_parameter4?.Split(';').ToList().Select(x => x.Trim()).Where(x => x.Length > 0) ?? Enumerable.Empty<string>();
        /// <summary>
        /// Splits on carriage return only, so in CRLF text Trim removes the line feed left at the
        /// start of each later line: "Hi\r\nBye" gives "Hi" and "Bye". Empty lines are dropped.
        /// </summary>
        private IEnumerable<string> BodyParagraphs => _syncConfig.str_parameter7?.Split((char)13).ToList().Select(x => x.Trim()).Where(x => x.Length > 0) ?? Enumerable.Empty<string>();
        /// <summary>
        /// Uses the same carriage-return splitting as BodyParagraphs, with one URL per line.
        /// </summary>
        private IEnumerable<string> AttachmentUrls => _syncConfig.str_parameter8?.Split((char)13).ToList().Select(x => x.Trim()).Where(x => x.Length > 0) ?? Enumerable.Empty<string>();

        public EmailSender(string dsn, external_sync_config syncConfig)
        {
            _dsn = dsn;
            _syncConfig = syncConfig;
        }
        public void Run()
        {
            using (var db = Entities.ConnectToSqlServer(_dsn))
            {
                try
                {
                    // Every attachment is downloaded while the message is built, before anything
                    // is written, so a failed download leaves no email_log row.
                    var builder = new EmailBuilder(Layouts.DefaultLayout);
                    foreach(var paragraph in BodyParagraphs)
                    {
                        builder.AddParagraph(paragraph);
                    }
                    foreach(var attachmentUrl in AttachmentUrls)
                    {
                        builder.AddAttachment(DownloadAttachment(attachmentUrl));
                    }

                    var content = builder.Build();

                    // The draft flag is cleared only after every attachment and receiver is saved.
                    // A failure midway leaves the rows saved so far in place, with int_draft_state
                    // still true.
                    var emailLog = new email_log
                    {
                        str_from = From,
                        str_subject = Subject,
                        str_html = content.Html,
                        str_text = content.CleanText,
                        time_created = DateTime.Now,
                        time_modified = DateTime.Now,
                        int_draft_state = true
                    };
                    db.Entry(emailLog).State = System.Data.Entity.EntityState.Added;
                    // Saving here, before any child rows are added, is what gives emailLog.id a
                    // value for their foreign key.
                    db.SaveChanges();

                    foreach(var attachment in content.Attachments)
                    {
                        var attachemntEntity = new email_log_attachment
                        {
                            bin_data = attachment.Data,
                            int_email_log_id = emailLog.id,
                            str_cid = attachment.Cid,
                            str_contenttype = attachment.ContentType,
                            str_filename = attachment.FileName
                        };
                        db.Entry(attachemntEntity).State = System.Data.Entity.EntityState.Added;
                        db.SaveChanges();
                    }

                    // To receivers get int_receiver_type 0 and Cc receivers get 1. All of them
                    // start with int_status 0.
                    foreach (var receiver in To)
                    {
                        var receiverEntity = new email_log_receiver
                        {
                            int_email_log_id = emailLog.id,
                            int_status = 0,
                            str_receiver = receiver,
                            time_modified = DateTime.Now,
                            int_receiver_type = 0
                        };
                        db.Entry(receiverEntity).State = System.Data.Entity.EntityState.Added;
                        db.SaveChanges();
                    }
                    foreach (var receiver in Cc)
                    {
                        var receiverEntity = new email_log_receiver
                        {
                            int_email_log_id = emailLog.id,
                            int_status = 0,
                            str_receiver = receiver,
                            time_modified = DateTime.Now,
                            int_receiver_type = 1
                        };
                        db.Entry(receiverEntity).State = System.Data.Entity.EntityState.Added;
                        db.SaveChanges();
                    }
                    emailLog.int_draft_state = false;
                    db.Entry(emailLog).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();

                    // The config row is read again by id through this context, so this context
                    // saves the time_sync change.
                    var syncEntity = db.external_sync_config.FirstOrDefault(x => x.id == _syncConfig.id);
                    syncEntity.time_sync = DateTime.Now;
                    db.Entry(syncEntity).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();
                }
                catch(Exception ex)
                {
                    MelroroLibrary.Logging.Log.Error(ex, "rekylservice", true, true);
                    // Reloads the config row through this context after detaching the pending
                    // entities, so the next SaveChanges stores only the error.
                    db.DiscardPendingChanges();
                    var syncEntity = db.external_sync_config.FirstOrDefault(x => x.id == _syncConfig.id);
                    // Only the exception's message is stored here; the full exception has already
                    // gone to the log above.
                    syncEntity.str_syncerror = ex.Message;
                    db.Entry(syncEntity).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();
                }
            }
        }

        /// <summary>
        /// Fetches one URL and fills an Attachment with the response's content type, a filename and
        /// the full body. The response is disposed once all three have been read.
        /// </summary>
        private Attachment DownloadAttachment(string url)
        {
            var attachment = new Attachment();
            var request = WebRequest.Create(url);

            using (var response = request.GetResponse())
            {
                attachment.ContentType = response.ContentType;
                attachment.FileName = GetFilename(response, url);
                attachment.Data = GetData(response);
            }
            return attachment;
        }

        private byte[] GetData(WebResponse response)
        {
            var memoryStream = new MemoryStream();
            var responseStream = response.GetResponseStream();

            // Copies the body in 16 KB chunks until Read returns 0, which marks the end of the
            // stream.
            byte[] buffer = new byte[16 * 1024];
            int read;
            while ((read = responseStream.Read(buffer, 0, buffer.Length)) > 0)
            {
                memoryStream.Write(buffer, 0, read);
            }
            return memoryStream.ToArray();
        }

        private string GetFilename(WebResponse response, string url)
        {
            // A Content-Disposition header takes priority. Removing the "attachment; filename="
            // prefix and all quotes turns attachment; filename="report.pdf" into report.pdf. A
            // header in any other form is returned with only its quotes removed.
            if (response.Headers.AllKeys.Any(x => x == "Content-Disposition"))
            {
                return response.Headers["Content-Disposition"].Replace("attachment; filename=", string.Empty).Replace("\"", string.Empty);
            }

            // Without that header, the last path segment is used, so a URL ending in /files/a.pdf
            // yields a.pdf.
            return new Uri(url).Segments.Last();
        }
    }
}
