/*
 * Sends a GET whose query parameters are read by reflection from the public properties of any
 * object, and returns the body decoded as UTF-8.
 */
using Newtonsoft.Json;
using Melroro.Tools.RestAPI.Interfaces;
using System.Collections.Specialized;
using System.Linq;
using System.Net;
using System.Text;

namespace Melroro.Tools.RestAPI.RequestTypes
{
    public class GetRequestByObject : BaseRequest
    {
        private readonly NameValueCollection _reqparm;

        public GetRequestByObject(string url, IAuthorization authorization, object data) : base(url, authorization)
        {
            _reqparm = new NameValueCollection();
            // A null data object yields an empty query. Properties whose value is null are left
            // out. For example, new { id = 5, name = (string)null } produces only "id=5".
            data?.GetType().GetProperties().ToList().ForEach(pi =>
            {
                var value = pi.GetValue(data, null);
                if (value != null)
                {
                    // Values are turned into text with ToString under the current culture, so a
                    // decimal such as 1.5 may be sent as "1,5".
                    _reqparm.Add(pi.Name, value.ToString());
                }
            });
        }

        public override string Invoke(string baseUrl)
        {
            using (WebClient client = new WebClient())
            {
                client.Encoding = Encoding.UTF8;
                _authorization?.SetAuthorizationToRequest(client);

                foreach (string key in _reqparm.AllKeys)
                {
                    client.QueryString.Add(key, _reqparm[key]);
                }
                return client.DownloadString(baseUrl + _url);
            }
        }
    }
}
