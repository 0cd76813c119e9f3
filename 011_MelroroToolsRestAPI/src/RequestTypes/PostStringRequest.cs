/*
 * POSTs a caller-supplied JSON string with JSON Content-Type and Accept headers and returns the
 * response body.
 */
using Newtonsoft.Json;
using Melroro.Tools.RestAPI.Interfaces;
using System;
using System.Net;

namespace Melroro.Tools.RestAPI.RequestTypes
{
    public class PostStringRequest : BaseRequest
    {
        private readonly string _data;

        public PostStringRequest(string url, IAuthorization authorization, string data) : base(url, authorization)
        {
            _data = data;
        }

        public override string Invoke(string baseUrl)
        {
            using (WebClient client = new WebClient())
            {
                // The current Windows user's credentials are offered if the server challenges,
                // independent of the header-based authorization.
                client.UseDefaultCredentials = true;
                client.Headers.Add(HttpRequestHeader.ContentType, "application/json");
                client.Headers.Add(HttpRequestHeader.Accept, "application/json");
                // The authorization runs after the JSON headers have been set, so its own headers
                // are added on top of them.
                _authorization?.SetAuthorizationToRequest(client);

                // _data is sent as given, so it must already be serialized JSON. It is encoded
                // and the response decoded as UTF-8.
                client.Encoding = System.Text.Encoding.UTF8;
                // UploadString throws a WebException for error status codes, so a returned string
                // always comes from a successful response.
                string response = client.UploadString(new Uri(baseUrl + _url), "POST", _data);

                return response;
            }
        }
    }
}
