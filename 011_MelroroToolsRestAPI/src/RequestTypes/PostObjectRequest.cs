/*
 * POSTs an object serialized as JSON, with JSON Content-Type and Accept headers, and returns the
 * response body as a string. The chosen encoding is applied both to the request body and to the
 * decoding of the response.
 */
using Newtonsoft.Json;
using Melroro.Tools.RestAPI.Interfaces;
using System;
using System.Net;
using System.Text;

namespace Melroro.Tools.RestAPI.RequestTypes
{
    public class PostObjectRequest : BaseRequest
    {
        private readonly string _data;
        private readonly Encoding _encoding;

        public PostObjectRequest(string url, IAuthorization authorization, object data = null, Encoding encoding = null) : base(url, authorization)
        {
            // Serialization happens once, at construction. Later changes to the object are not
            // sent. A null object is sent as the empty JSON object "{}".
            _data = data != null ? JsonConvert.SerializeObject(data) : "{}";
            _encoding = encoding ?? Encoding.UTF8;
        }

        public override string Invoke(string baseUrl)
        {
            using (WebClient client = new WebClient())
            {
                try
                {
                    // The current Windows user's credentials are offered if the server challenges
                    // for them, in addition to any header the authorization adds.
                    client.UseDefaultCredentials = true;
                    client.Headers.Add(HttpRequestHeader.ContentType, "application/json");
                    client.Headers.Add(HttpRequestHeader.Accept, "application/json");
                    client.Encoding = _encoding;
                    _authorization?.SetAuthorizationToRequest(client);

                    // The Uri constructor throws if the joined string is not an absolute URL.
                    Uri uri = new Uri(baseUrl + _url);

                    string response = client.UploadString(uri, "POST", _data);

                    return response;
                }
                catch (Exception ex)
                {
                    throw ex;
                }
            }
        }
    }
}
