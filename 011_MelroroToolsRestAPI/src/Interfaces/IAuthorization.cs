/*
 * Strategy that applies credentials to a WebClient before a request is sent.
 */
using System.Net;

namespace Melroro.Tools.RestAPI.Interfaces
{
    public interface IAuthorization
    {
        void SetAuthorizationToRequest(WebClient client);
    }
}
