using System.Configuration;

namespace Melroro.Postmark
{
    /// <summary>
    /// Address of the Postmark API: the appSettings key "postmark_base_url" of the program's config
    /// file, else the real service.
    /// </summary>
    public class BaseUrl
    {
        public static string Value => ConfigurationManager.AppSettings["postmark_base_url"] ?? "https://api.postmarkapp.com";
    }
}
