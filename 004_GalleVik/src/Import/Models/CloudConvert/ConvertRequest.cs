/*
 * Holds the fields of one conversion request as plain settable properties (a key, two formats,
 * input, file, file name and two flags) and has no logic.
 */
namespace GalleVik.Import.Models.CloudConvert
{
    public class ConvertRequest
    {
        public string apikey { get; set; }
        public string inputformat { get; set; }
        public string outputformat { get; set; }
        public string input { get; set; }
        public string file { get; set; }
        public string filename { get; set; }
        public bool wait { get; set; }
        public bool download { get; set; }
    }
}
