/*
 * Sends files as a multipart/form-data POST and returns the raw response body. The headers already
 * set on a WebClient, such as authorization, are copied onto a fresh WebRequest. The form data
 * goes into the URL query string, not the body. For each file the body gets a delimiter line, part
 * headers and the file stream, and a closing delimiter ends it.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;

namespace Melroro.Tools.RestAPI.Extensions.Webclient
{
    public static class WebClientExtension
    {
        public static byte[] UploadFiles(this WebClient webclient, string url, IEnumerable<UploadFile> files, NameValueCollection formData)
        {
            // Each value is URL-encoded and the key is used as it stands. For example, keys a=1
            // and b="x y" give "a=1&b=x+y".
            var query = string.Join("&", formData.AllKeys.Select(a => a + "=" + HttpUtility.UrlEncode(formData[a])));

            // The "?" is always appended, so with empty form data the URL ends in a bare "?".
            var request = WebRequest.Create(url + "?" + query);
            request.Method = "POST";
            foreach (var header in webclient.Headers.AllKeys)
            {
                // HttpWebRequest throws if restricted headers are added through Headers.Add, so
                // they are routed to their typed properties instead.
                if (request is HttpWebRequest && WebHeaderCollection.IsRestricted(header))
                    SetRestrictedHeader((HttpWebRequest)request, header, webclient.Headers[header]);
                else
                    request.Headers.Add(header, webclient.Headers[header]);
            }

            // The boundary comes from the current tick count in hex, which makes it unlikely to
            // occur inside the file data.
            var boundary = "---------------------------" + DateTime.Now.Ticks.ToString("x", NumberFormatInfo.InvariantInfo);
            request.ContentType = "multipart/form-data; boundary=" + boundary;
            // The Content-Type header declares the boundary without dashes, while each delimiter
            // line in the body is "--" followed by the boundary. So the prefix is added only after
            // the header has been set.
            boundary = "--" + boundary;
            using (var requestStream = request.GetRequestStream())
            {
                // Write the files
                foreach (var file in files)
                {
                    var buffer = Encoding.ASCII.GetBytes(boundary + Environment.NewLine);
                    requestStream.Write(buffer, 0, buffer.Length);
                    // The part headers are UTF-8 encoded, so non-ASCII file names pass through,
                    // while the delimiters stay ASCII.
                    buffer = Encoding.UTF8.GetBytes(string.Format("Content-Disposition: form-data; name=\"{0}\"; filename=\"{1}\"{2}", file.Name, file.Filename, Environment.NewLine));
                    requestStream.Write(buffer, 0, buffer.Length);
                    buffer = Encoding.ASCII.GetBytes(string.Format("Content-Type: {0}{1}{1}", file.ContentType, Environment.NewLine));
                    requestStream.Write(buffer, 0, buffer.Length);
                    // The copy starts at the stream's current position, so a stream that has
                    // already been read sends only what remains.
                    file.Stream.CopyTo(requestStream);
                    buffer = Encoding.ASCII.GetBytes(Environment.NewLine);
                    requestStream.Write(buffer, 0, buffer.Length);
                }

                // A closing delimiter, "--" followed by the boundary and "--", ends the multipart
                // body after the last file.
                var boundaryBuffer = Encoding.ASCII.GetBytes(boundary + "--");
                requestStream.Write(boundaryBuffer, 0, boundaryBuffer.Length);
            }
            using (var response = request.GetResponse())
            using (var responseStream = response.GetResponseStream())
            using (var stream = new MemoryStream())
            {
                responseStream.CopyTo(stream);
                return stream.ToArray();
            }
        }

        /// <summary>
        /// Only these four restricted headers are carried over. Any other restricted header on the
        /// WebClient is not copied. A Content-Type copied here is replaced afterwards by the
        /// multipart type.
        /// </summary>
        private static void SetRestrictedHeader(HttpWebRequest request, string name, string value)
        {
            if (string.Equals(name, "User-Agent", StringComparison.OrdinalIgnoreCase))
                request.UserAgent = value;
            else if (string.Equals(name, "Content-Type", StringComparison.OrdinalIgnoreCase))
                request.ContentType = value;
            else if (string.Equals(name, "Accept", StringComparison.OrdinalIgnoreCase))
                request.Accept = value;
            else if (string.Equals(name, "Referer", StringComparison.OrdinalIgnoreCase))
                request.Referer = value;
        }
    }
}
