/*
 * Fallback Postmark server token used when no setting row supplies one.
 */
namespace Melroro.Postmark
{
    public class ApiKey
    {
        public const string DEFAULT = "YOUR_POSTMARK_SERVER_TOKEN";
    }
}
