/*
 * Template output: plain text, HTML and attachments, merged into emails.
 */
namespace Melroro.Tools.Email.Interfaces
{
    public interface ITemplate
    {
        string GetCleanText();

        string GetHtml();

        Models.Attachment[] GetAttachments();
    }
}
