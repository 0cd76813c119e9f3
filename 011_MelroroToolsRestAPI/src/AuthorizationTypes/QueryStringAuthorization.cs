/*
 * Attaches a fixed key/value pair to a WebClient as a query-string parameter, so requests sent
 * through that client carry the credential in their URL.
 */
using System.Net;
using Melroro.Tools.RestAPI.Interfaces;

namespace Melroro.Tools.RestAPI.AuthorizationTypes
{
    public class QueryStringAuthorization : IAuthorization
    {
        #region Atributos Privados

        private readonly string _value;
        private readonly string _key;

        #endregion

        #region Construtores

        public QueryStringAuthorization(string key, string value)
        {
            _key = key;
            _value = value;
        }
        #endregion

        #region Metodos Publicos

        public void SetAuthorizationToRequest(WebClient client)
        {
            // NameValueCollection.Add appends rather than replaces, so calling this twice on one
            // client gives the key two values.
            client.QueryString.Add(_key, _value);
        }

        #endregion

    }
}
