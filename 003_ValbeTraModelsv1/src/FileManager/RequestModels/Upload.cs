/*
 * Carries a target Path and an Overwrite flag that defaults to false.
 */
namespace ValbeTra.Models.v1.FileManager.RequestModels
{
    public class Upload
    {
        public string Path { get; set; }
        public bool Overwrite { get; set; }
    }
}
