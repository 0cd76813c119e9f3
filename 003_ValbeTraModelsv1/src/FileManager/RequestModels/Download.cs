/*
 * Carries one lowercase-named path string for a download request.
 */
namespace ValbeTra.Models.v1.FileManager.RequestModels
{
    public class Download
    {
        public string path { get; set; }
    }
}
