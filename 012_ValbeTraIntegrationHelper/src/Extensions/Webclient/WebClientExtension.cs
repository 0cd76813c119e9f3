/*
 * Sends files as a multipart/form-data POST on a request built by hand; only the WebClient's
 * headers are carried over, not the client itself. Form fields are URL-encoded into the query
 * string. Each file becomes one part framed by a boundary derived from the current tick count. The
 * whole response body is returned as bytes. Headers that cannot be added directly are routed
 * through SetRestrictedHeader.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;

namespace ValbeTra.IntegrationHelper.Extensions.Webclient
{
    public static class WebClientExtension
    {
        public static byte[] UploadFiles(this WebClient webclient, string url, IEnumerable<UploadFile> files, NameValueCollection formData)
        {
            // Example: fields a=1 and b="x y" give "a=1&b=x+y"; these travel in the URL, not in
            // the multipart body.
            string body = string.Join("&", formData.AllKeys.Select(a => a + "=" + HttpUtility.UrlEncode(formData[a])));

            WebRequest request = WebRequest.Create(url + "?" + body);
            request.Method = "POST";
            foreach (var key in webclient.Headers.AllKeys)
            {
                // Restricted header names cannot be added to Headers, so they are set through
                // properties instead; a Content-Type copied here is overwritten just below by the
                // multipart type.
                if (request is HttpWebRequest && WebHeaderCollection.IsRestricted(key))
                    SetRestrictedHeader((HttpWebRequest)request, key, webclient.Headers[key]);
                else
                    request.Headers.Add(key, webclient.Headers[key]);
            }

            string boundary = string.Format("---------------------------{0}", DateTime.Now.Ticks.ToString("x", System.Globalization.NumberFormatInfo.InvariantInfo));
            request.ContentType = "multipart/form-data; boundary=" + boundary;
            // Each part starts with two dashes plus the boundary declared in the header; the
            // closing delimiter adds two more dashes after it.
            boundary = "--" + boundary;

            using (var requestStream = request.GetRequestStream())
            {
                // Write the files
                foreach (var file in files)
                {
                    var buffer = Encoding.ASCII.GetBytes(boundary + Environment.NewLine);
                    requestStream.Write(buffer, 0, buffer.Length);
                    buffer = Encoding.UTF8.GetBytes(string.Format("Content-Disposition: form-data; name=\"{0}\"; filename=\"{1}\"{2}", file.Name, file.Filename, Environment.NewLine));
                    requestStream.Write(buffer, 0, buffer.Length);
                    buffer = Encoding.ASCII.GetBytes(string.Format("Content-Type: {0}{1}{1}", file.ContentType, Environment.NewLine));
                    requestStream.Write(buffer, 0, buffer.Length);
                    // Copies from the stream's current position onward; the streams are not
                    // disposed here, each UploadFile's owner disposes it.
                    file.Stream.CopyTo(requestStream);
                    buffer = Encoding.ASCII.GetBytes(Environment.NewLine);
                    requestStream.Write(buffer, 0, buffer.Length);
                }

                var boundaryBuffer = Encoding.ASCII.GetBytes(boundary + "--");
                requestStream.Write(boundaryBuffer, 0, boundaryBuffer.Length);
            }

            using (var response = request.GetResponse())
            using (var stream = response.GetResponseStream())
            using (var ms = new MemoryStream())
            {
                stream.CopyTo(ms);
                return ms.ToArray();
            }
        }

        /// <summary>
        /// Applies only User-Agent, Content-Type, Accept and Referer, matched case-insensitively;
        /// any other name passed in is ignored.
        /// </summary>
        public static void SetRestrictedHeader(HttpWebRequest request, string name, string value)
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
