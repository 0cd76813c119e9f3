/*
 * Sends a GET whose query parameters come from a NameValueCollection and returns the body decoded
 * as UTF-8. The authorization is applied before the query is built.
 */
using Melroro.Tools.RestAPI.Interfaces;
using System.Collections.Specialized;
using System.Net;
using System.Text;

namespace Melroro.Tools.RestAPI.RequestTypes
{
    public class GetRequestByNameValueCollection : BaseRequest
    {
        private readonly NameValueCollection _reqparm;

        public GetRequestByNameValueCollection(string url, IAuthorization authorization, NameValueCollection data) : base(url, authorization)
        {
            _reqparm = data;
        }

        public override string Invoke(string baseUrl)
        {
            using (WebClient client = new WebClient())
            {
                client.Encoding = Encoding.UTF8;
                _authorization?.SetAuthorizationToRequest(client);

                // With AllKeys and the indexer, a key that was added several times is sent once,
                // with its values joined by commas.
                foreach (string key in _reqparm.AllKeys)
                {
                    client.QueryString.Add(key, _reqparm[key]);
                }
                // The URL is plain string concatenation with no separator added. For example,
                // "api" and "/items" give "api/items", so one of the two parts must supply the
                // slash.
                return client.DownloadString(baseUrl + _url);
            }
        }
    }
}
