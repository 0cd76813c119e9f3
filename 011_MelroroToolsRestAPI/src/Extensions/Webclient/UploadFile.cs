/*
 * Describes one file part for a multipart upload: its form field name, file name, content type and
 * content stream. The instance owns the stream, so it should be disposed after the upload has read
 * it.
 */
using System;
using System.IO;
using System.Web;

namespace Melroro.Tools.RestAPI.Extensions.Webclient
{
    public class UploadFile : IDisposable
    {
        public UploadFile()
        {
            ContentType = "application/octet-stream";
        }

        public UploadFile(FileInfo fileInfo)
        {
            Name = fileInfo.Name;
            // The MIME type is looked up from the file extension, so the file's contents have no
            // effect on it.
            ContentType = MimeMapping.GetMimeMapping(fileInfo.FullName);
            Filename = Path.GetFileName(fileInfo.FullName);
            // Opening the file here means a missing or locked file fails in the constructor, and
            // the handle stays open until Dispose.
            Stream = File.OpenRead(fileInfo.FullName);
        }

        public UploadFile(string path) : this(new FileInfo(path))
        {
        }

        public string Name { get; set; }
        public string Filename { get; set; }
        public string ContentType { get; set; }
        public Stream Stream { get; set; }

        public void Dispose()
        {
            Stream?.Dispose();
        }
    }
}
