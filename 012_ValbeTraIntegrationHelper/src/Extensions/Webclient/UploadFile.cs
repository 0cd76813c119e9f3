/*
 * Describes one file part for a multipart upload: a form field name, a file name, a content type
 * and an open stream whose bytes are sent. Disposing it disposes that stream, so the caller keeps
 * it alive until the upload completes.
 */
using System;
using System.IO;
using System.Web;

namespace ValbeTra.IntegrationHelper.Extensions.Webclient
{
    public class UploadFile : IDisposable
    {
        public UploadFile()
        {
            this.ContentType = "application/octet-stream";
        }

        public UploadFile(FileInfo fileInfo)
        {
            // The form field name and the file name both start as the file's own name.
            this.Name = fileInfo.Name;
            // Content type is looked up from the file extension.
            this.ContentType = MimeMapping.GetMimeMapping(fileInfo.FullName);
            this.Filename = Path.GetFileName(fileInfo.FullName);
            this.Stream = File.OpenRead(fileInfo.FullName);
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
            this.Stream.Dispose();
        }
    }
}
