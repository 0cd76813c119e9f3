/*
 * Reports an upload outcome for one Path as a Success flag plus optional Error text.
 */
namespace ValbeTra.Models.v1.FileManager.ResponseModels
{
    public class Upload
    {
        public string Path { get; set; }
        public bool Success { get; set; }
        public string Error { get; set; }
    }
}
