/*
 * Builds the standard Authorization header by joining a token type and a token with one space.
 */
using Melroro.Tools.RestAPI.Interfaces;
using System.Net;

namespace Melroro.Tools.RestAPI.AuthorizationTypes
{
    public class HeaderAuthorization : IAuthorization
    {
        private readonly string _tokenType;
        private readonly string _accessToken;

        public HeaderAuthorization(string tokenType, string accessToken)
        {
            _tokenType = tokenType;
            _accessToken = accessToken;
        }

        public void SetAuthorizationToRequest(WebClient client)
        {
            // For example, a token type of "Bearer" and a token of "abc" produce the header
            // "Authorization: Bearer abc".
            client.Headers.Add(HttpRequestHeader.Authorization, string.Format("{0} {1}", _tokenType, _accessToken));
        }
    }
}
