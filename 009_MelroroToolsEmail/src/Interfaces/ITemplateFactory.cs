/*
 * Factory stating which layout it serves and wrapping content in a template.
 */
using Melroro.Tools.Email.Models;

namespace Melroro.Tools.Email.Interfaces
{
    public interface ITemplateFactory
    {
        bool AppliesTo(Enums.Layouts layout);

        ITemplate Create(EmailContent content);
    }
}
