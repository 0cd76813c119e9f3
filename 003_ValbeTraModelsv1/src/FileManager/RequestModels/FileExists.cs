/*
 * Carries one Path string for a file-existence check request.
 */
namespace ValbeTra.Models.v1.FileManager.RequestModels
{
    public class FileExists
    {
        public string Path { get; set; }
    }
}
