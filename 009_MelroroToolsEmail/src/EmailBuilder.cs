/*
 * Assembles an email body through chained calls, each of which appends to a plain-text buffer and
 * an HTML buffer in step or collects attachments. Build copies both buffers and the attachment
 * list into an EmailContent. It then looks for a layout factory for the chosen layout. If one
 * applies, the content is wrapped in that layout's template and a new EmailContent is made from
 * the template's output. Every Add method returns the builder itself so calls can be chained.
 */
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Mail;
using System.Text;
using Melroro.Tools.Email.Enums;
using Melroro.Tools.Email.Interfaces;
using Melroro.Tools.Email.Models;
using Melroro.Tools.Email.Templates.Layouts;

namespace Melroro.Tools.Email
{
    public class EmailBuilder
    {
        private readonly StringBuilder _cleanText;
        private readonly StringBuilder _html;
        private readonly List<Models.Attachment> _attachments;
        private readonly Layouts _layout;
        /// <summary>
        /// Only one factory is registered here, so only Layouts.DefaultLayout causes wrapping.
        /// </summary>
        private readonly ITemplateFactory[] _layoutFactories;

        public EmailBuilder(Layouts layout)
        {
            _cleanText = new StringBuilder();
            _html = new StringBuilder();
            _layout = layout;
            _attachments = new List<Models.Attachment>();
            _layoutFactories = new ITemplateFactory[]
            {
                new DefaultLayoutFactory()
            };
        }

        /// <summary>
        /// Plain text gets the raw header plus a blank line, while HTML gets it encoded; for
        /// example, header "A&amp;B" is written as A&amp;amp;B inside the h1 tags.
        /// </summary>
        public EmailBuilder AddHeader1(string header)
        {
            _cleanText.AppendLine(header);
            _cleanText.AppendLine(string.Empty);
            _html.AppendLine(string.Format("<h1>{0}</h1>", WebUtility.HtmlEncode(header)));

            return this;
        }

        public EmailBuilder AddHeader2(string header)
        {
            _cleanText.AppendLine(header);
            _cleanText.AppendLine(string.Empty);
            _html.AppendLine(string.Format("<h2>{0}</h2>", WebUtility.HtmlEncode(header)));

            return this;
        }

        public EmailBuilder AddHeader3(string header)
        {
            _cleanText.AppendLine(header);
            _cleanText.AppendLine(string.Empty);
            _html.AppendLine(string.Format("<h3>{0}</h3>", WebUtility.HtmlEncode(header)));

            return this;
        }

        public EmailBuilder AddParagraph(string paragraph)
        {
            _cleanText.AppendLine(paragraph);
            _cleanText.AppendLine(string.Empty);
            _html.AppendLine(string.Format("<p>{0}</p>", WebUtility.HtmlEncode(paragraph)));

            return this;
        }

        /// <summary>
        /// Template HTML is appended as is, without encoding, and the template's attachments join
        /// the same list that AddAttachment fills.
        /// </summary>
        public EmailBuilder AddTemplate(ITemplate template)
        {
            _cleanText.AppendLine(template.GetCleanText());
            _html.AppendLine(template.GetHtml());
            _attachments.AddRange(template.GetAttachments());

            return this;
        }

        public EmailBuilder AddAttachment(Models.Attachment attachment)
        {
            _attachments.Add(attachment);

            return this;
        }

        public EmailContent Build()
        {
            var email = new EmailContent
            {
                CleanText = _cleanText.ToString(),
                Html = _html.ToString()
            };
            email.AddAttachments(_attachments.ToArray());
            // The first factory whose AppliesTo matches wins; with no match, the unwrapped content
            // is returned.
            var factory = _layoutFactories.FirstOrDefault(x => x.AppliesTo(_layout));
            if (factory == null) return email;

            // The layout receives the body content, including its attachments, and the final
            // EmailContent takes its text, HTML and attachments from the layout template.
            var emailTemplate = factory.Create(email);
            _attachments.AddRange(emailTemplate.GetAttachments());
            return new EmailContent(emailTemplate);
        }
    }
}
