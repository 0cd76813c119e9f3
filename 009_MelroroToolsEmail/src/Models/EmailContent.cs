/*
 * Holds the plain-text and HTML bodies plus an attachment list that only grows by appending. It is
 * either created empty and filled through setters and AddAttachments, as EmailBuilder.Build does,
 * or copied from an ITemplate's three outputs.
 */
using System.Collections.Generic;
using System.Linq;
using Melroro.Tools.Email.Interfaces;

namespace Melroro.Tools.Email.Models
{
    public class EmailContent
    {
        private List<Attachment> _attachments;
        public string CleanText { set; get; }
        public string Html { set; get; }
        public IEnumerable<Attachment> Attachments { get { return _attachments.AsEnumerable(); } }

        public EmailContent()
        {
            _attachments = new List<Attachment>();
        }

        public EmailContent(ITemplate template)
        {
            CleanText = template.GetCleanText();
            Html = template.GetHtml();
            _attachments = new List<Attachment>();
            _attachments.AddRange(template.GetAttachments());
        }

        public void AddAttachment(Attachment attachment)
        {
            _attachments.Add(attachment);
        }

        /// <summary>
        /// AddRange throws ArgumentNullException on a null array.
        /// </summary>
        public void AddAttachments(Attachment[] attachment)
        {
            _attachments.AddRange(attachment);
        }
    }
}
