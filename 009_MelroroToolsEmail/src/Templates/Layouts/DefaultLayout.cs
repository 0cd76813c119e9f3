using System.Linq;
using Melroro.Tools.Email.Images;
using Melroro.Tools.Email.Interfaces;
using Melroro.Tools.Email.Models;

namespace Melroro.Tools.Email.Templates.Layouts
{
    /// <summary>
    /// The wrapped HTML becomes the Razor model; the plain text passes through unchanged.
    /// </summary>
    public class DefaultLayout : BaseTemplate<DefaultLayout>
    {
        private readonly string _cleanText;

        public DefaultLayout(EmailContent content) : base(content.Html, content.Attachments.ToArray())
        {
            _cleanText = content.CleanText;
            // Adds the logo under "cid:melroro_logga", which the layout HTML can reference as an
            // inline image.
            AddAttachment(typeof (ImageRoot), "melroro_logga", "melroro_big.png", "image/png");
        }

        public override string GetCleanText()
        {
            return _cleanText;
        }
    }
}
