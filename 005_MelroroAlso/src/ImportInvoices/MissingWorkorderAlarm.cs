/*
 * Queues an alarm email that lists the customer and product pairs whose contract id matched no
 * workorder. It builds the HTML and text body with the email builder and stores an email_log row
 * marked as a draft. It then adds each attachment and one receiver row per configured receiver,
 * and finally clears the draft flag. Nothing is stored when the error list is empty.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using JalraTor.EntityFramework;
using Melroro.Tools.Email;
using Melroro.Tools.Email.Enums;
using Melroro.Tools.Email.Models;
using Melroro.Tools.Email.Templates.Components;

namespace Melroro.Also.ImportInvoices
{
    public class MissingWorkorderAlarm
    {
        private readonly string[] _receivers;

        public MissingWorkorderAlarm(string[] receivers)
        {
            _receivers = receivers;
        }

        public void CreateEmailWithErrors(List<WorkorderValidationError> errors, Entities db)
        {
            if (!errors.Any())
            {
                return;
            }

            var builder = new EmailBuilder(Layouts.DefaultLayout);
            builder.AddHeader1("ContractId kunde ej matchas mot en arbetsorder");
            builder.AddParagraph("Följande kunder/produkter kunde ej matchas mot en arbetsorder i Melroro. Byt ut ContractId i Also mot ett arbetsorder Id från Melroro");
            builder.AddTemplate(new TableTemplate(new Table
            {
                Header = new string[] { "Kund", "Produkt" },
                Rows = errors.Select(x => new string[] { x.Company, x.ServiceName }),
            }));

            var emailContent = builder.Build();

            var emailLog = new email_log
            {
                str_from = "no-reply@mailer.example",
                str_subject = "Fel vid Also import till Melroro",
                str_html = emailContent.Html,
                str_text = emailContent.CleanText,
                time_created = DateTime.Now,
                time_modified = DateTime.Now,
                int_draft_state = true
            };

            // The log row is saved first so that its generated id can serve as the foreign key for
            // the attachment and receiver rows below.
            db.Entry(emailLog).State = System.Data.Entity.EntityState.Added;
            db.SaveChanges();

            // Each attachment row is saved on its own, so a failure partway through keeps the ones
            // already saved.
            foreach (var attachment in emailContent.Attachments)
            {
                var emailLogAttachment = new email_log_attachment
                {
                    bin_data = attachment.Data,
                    int_email_log_id = emailLog.id,
                    str_cid = attachment.Cid,
                    str_contenttype = attachment.ContentType,
                    str_filename = attachment.FileName
                };

                db.Entry(emailLogAttachment).State = System.Data.Entity.EntityState.Added;
                db.SaveChanges();
            }

            // Receiver strings are stored exactly as split from the config. A trailing ';' yields
            // an empty string, which becomes a receiver row of its own.
            foreach (var receiver in _receivers)
            {
                var logReceiver = new email_log_receiver
                {
                    int_email_log_id = emailLog.id,
                    int_status = 0,
                    str_receiver = receiver,
                    time_modified = DateTime.Now,
                    int_receiver_type = 0
                };

                db.Entry(logReceiver).State = System.Data.Entity.EntityState.Added;
                db.SaveChanges();
            }

            // The draft flag is cleared only after every part is saved, so an email left
            // unfinished by an exception stays marked as a draft.
            emailLog.int_draft_state = false;
            db.Entry(emailLog).State = System.Data.Entity.EntityState.Modified;
            db.SaveChanges();
        }
    }
}
