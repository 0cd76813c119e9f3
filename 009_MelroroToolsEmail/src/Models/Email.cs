/*
 * Message handed to IEmailSender.SendEmail: addresses, subject, plain-text and HTML bodies, and
 * attachments, all as unchecked settable properties.
 */
using System.Collections.Generic;
using System.Net.Mail;

namespace Melroro.Tools.Email.Models
{
    public class Email
    {
        public string To { get; set; }
        public string From { get; set; }
        public string Subject { get; set; }
        public string TextBody { get; set; }
        public string HtmlBody { get; set; }
        public IEnumerable<Attachment> Attachments { get; set; }
    }
}
