/*
 * Sends files as a multipart/form-data POST on a new WebRequest, copying the WebClient's headers.
 * Form fields go into the query string rather than the body. The raw response bytes are returned;
 * the WebClient itself sends nothing.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;

namespace NorbeMex.Extensions.Webclient
{
    public static class WebClientExtension
    {
        public static byte[] UploadFiles(this WebClient webclient, string url, IEnumerable<UploadFile> files,
            System.Collections.Specialized.NameValueCollection formData)
        {

            // Values are URL-encoded but keys are not. For example, keys a and b with values 1 and
            // "x y" give "a=1&b=x+y", and an empty collection leaves the URL ending in "?".
            var queryString = string.Join("&",
                formData.AllKeys.Select(a => a + "=" + HttpUtility.UrlEncode(formData[a])));

            var request = WebRequest.Create(url + "?" + queryString);

            request.Method = "POST";

            foreach (var headerKey in webclient.Headers.AllKeys)
            {
                if (request is HttpWebRequest && WebHeaderCollection.IsRestricted(headerKey))
                    ValbeTra.IntegrationHelper.Extensions.Webclient.WebClientExtension.SetRestrictedHeader((HttpWebRequest)request, headerKey, webclient.Headers[headerKey]);
                else
                    request.Headers.Add(headerKey, webclient.Headers[headerKey]);
            }

            // Built from the current ticks in hex. The header carries the bare boundary, while
            // each delimiter in the body is prefixed with "--", as multipart requires.
            var boundary = "---------------------------" + DateTime.Now.Ticks.ToString("x", NumberFormatInfo.InvariantInfo);
            request.ContentType = "multipart/form-data; boundary=" + boundary;
            boundary = "--" + boundary;

            using (var requestStream = request.GetRequestStream())
            {
                // Write the files
                foreach (var file in files)
                {
                    var buffer = Encoding.ASCII.GetBytes(boundary + Environment.NewLine);
                    requestStream.Write(buffer, 0, buffer.Length);
                    // UTF-8 allows non-ASCII file names. Quotes in the name are not escaped.
                    buffer = Encoding.UTF8.GetBytes(string.Format("Content-Disposition: form-data; name=\"{0}\"; filename=\"{1}\"{2}", file.Name, file.Filename, Environment.NewLine));
                    requestStream.Write(buffer, 0, buffer.Length);
                    buffer = Encoding.ASCII.GetBytes(string.Format("Content-Type: {0}{1}{1}", file.ContentType, Environment.NewLine));
                    requestStream.Write(buffer, 0, buffer.Length);
                    // Copies from the stream's current position. Streams are neither rewound nor
                    // disposed here.
                    file.Stream.CopyTo(requestStream);
                    buffer = Encoding.ASCII.GetBytes(Environment.NewLine);
                    requestStream.Write(buffer, 0, buffer.Length);
                }

                // The closing delimiter is the boundary followed by "--", with no trailing
                // newline.
                var boundaryBuffer = Encoding.ASCII.GetBytes(boundary + "--");
                requestStream.Write(boundaryBuffer, 0, boundaryBuffer.Length);
            }

            // A non-success status makes GetResponse throw a WebException, so only successful
            // responses are returned.
            using (var response = request.GetResponse())
            using (var responseStream = response.GetResponseStream())

            using (var stream = new MemoryStream())
            {
                responseStream.CopyTo(stream);
                return stream.ToArray();
            }
        }
    }
}
