/*
 * Adds one request header whose name and value are both supplied by the caller. Use it when the
 * service expects a key in its own named header rather than in the standard Authorization header.
 */
using Melroro.Tools.RestAPI.Interfaces;
using System.Net;

namespace Melroro.Tools.RestAPI.AuthorizationTypes
{
    public class CustomHeaderAuthorization : IAuthorization
    {
        private readonly string _header;
        private readonly string _value;

        public CustomHeaderAuthorization(string header, string value)
        {
            _header = header;
            _value = value;
        }

        public void SetAuthorizationToRequest(WebClient client)
        {
            // WebHeaderCollection.Add throws for headers that WebClient manages itself, so the
            // name must be an ordinary, non-restricted header.
            client.Headers.Add(_header, _value);
        }
    }
}
