/*
 * Maps the DefaultLayout enum value to a DefaultLayout template, which wraps the built content and
 * adds a logo attachment.
 */
using Melroro.Tools.Email.Enums;
using Melroro.Tools.Email.Interfaces;
using Melroro.Tools.Email.Models;

namespace Melroro.Tools.Email.Templates.Layouts
{
    public class DefaultLayoutFactory : ITemplateFactory
    {
        public bool AppliesTo(Enums.Layouts layout)
        {
            return layout == Enums.Layouts.DefaultLayout;
        }

        public ITemplate Create(EmailContent content)
        {
            return new DefaultLayout(content);
        }
    }
}
