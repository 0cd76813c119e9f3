/*
 * Describes one part for WebClientExtension.UploadFiles: form field name, file name, MIME type and
 * content stream. Dispose closes the stream. The path constructors open the file at construction
 * and use its name as the field name.
 */
using System.IO;
using System.Web;

namespace NorbeMex.Extensions.Webclient
{
    public class UploadFile : System.IDisposable
    {
        public UploadFile()
        {
            ContentType = "application/octet-stream";
        }

        public UploadFile(FileInfo fileInfo)
        {
            Name = fileInfo.Name;
            ContentType = MimeMapping.GetMimeMapping(fileInfo.FullName);
            Filename = Path.GetFileName(fileInfo.FullName);
            Stream = File.OpenRead(fileInfo.FullName);
        }

        public UploadFile(string path)
            : this(new FileInfo(path))
        {

        }

        public string Name { get; set; }
        public string Filename { get; set; }
        public string ContentType { get; set; }
        public Stream Stream { get; set; }

        public void Dispose()
        {
            Stream.Dispose();
        }
    }
}
