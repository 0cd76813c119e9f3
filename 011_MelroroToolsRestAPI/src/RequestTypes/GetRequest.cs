/*
 * Performs a GET by downloading, as UTF-8 text, the string at the base URL joined with this
 * request's relative URL, after the optional authorization has configured the client.
 */
using Melroro.Tools.RestAPI.Interfaces;
using System.Net;
using System.Text;

namespace Melroro.Tools.RestAPI.RequestTypes
{
    public class GetRequest : BaseRequest
    {
        #region Construtores

        public GetRequest(string url, IAuthorization authorization) : base(url, authorization)
        {
        }


        #endregion

        #region Metodos Publicos

        public override string Invoke(string baseUrl)
        {
            // A fresh client per call keeps query parameters added by authorization from carrying
            // into later requests.
            using (WebClient client = new WebClient())
            {
                client.Encoding = Encoding.UTF8;
                _authorization?.SetAuthorizationToRequest(client);
                // The two parts are joined as-is, with no slash added or removed between them.
                return client.DownloadString(baseUrl + _url);
            }

        }

        #endregion

    }
}
