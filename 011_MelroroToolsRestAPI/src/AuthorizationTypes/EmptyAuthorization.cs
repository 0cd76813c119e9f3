/*
 * Leaves the client untouched, for endpoints that need no authorization header.
 */
using Melroro.Tools.RestAPI.Interfaces;
using System.Net;

namespace Melroro.Tools.RestAPI.AuthorizationTypes
{
    public class EmptyAuthorization : IAuthorization
    {
        public void SetAuthorizationToRequest(WebClient client)
        {
        }
    }
}
