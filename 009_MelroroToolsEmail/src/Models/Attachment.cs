/*
 * Binary attachment with its content id, file name and MIME type for inline references.
 */
namespace Melroro.Tools.Email.Models
{
    public class Attachment
    {
        public byte[] Data { get; set; }
        public string Cid { get; set; }
        public string FileName { get; set; }
        public string ContentType { get; set; }
    }
}
