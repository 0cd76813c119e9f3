/*
 * Holds the relative path and the optional authorization that every concrete request combines with
 * a caller-supplied base URL.
 */
using Melroro.Tools.RestAPI.Interfaces;

namespace Melroro.Tools.RestAPI.RequestTypes
{
    /// <summary>
    /// The authorization may be null, and the subclasses then skip it through "?.".
    /// </summary>
    public abstract class BaseRequest : IRequest
    {
        protected string _url;
        protected IAuthorization _authorization;

        protected BaseRequest(string url, IAuthorization authorization)
        {
            _url = url;
            _authorization = authorization;
        }

        public abstract string Invoke(string baseUrl);
    }
}
