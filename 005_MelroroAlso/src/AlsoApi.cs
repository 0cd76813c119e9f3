/*
 * Wraps the remote invoice service over REST. It posts the stored username and password to
 * "GetSessionToken" to get a session token, then sends that token in an "Authenticate" header when
 * posting to "getlatestinvoices", and reads the reply as an array of customers. The token is
 * fetched on first use and then reused by this instance.
 */
using Melroro.Also.ImportInvoices.Models.Also;
using Melroro.Also.ImportInvoices.Models.Melroro;
using Melroro.Tools.RestAPI.AuthorizationTypes;
using Melroro.Tools.RestAPI.RequestTypes;
using Melroro.Tools.RestAPI.RestAPICallers;
using System.Net;
using System.Text;

namespace Melroro.Also
{
    public class AlsoApi : RestApiCaller
    {
        private readonly string _asloApiUsername;
        private readonly string _asloApiPassword;
        private string _token;

        private string Token
        {
            get
            {
                // A null or empty cached token triggers one authentication call. After that, the
                // same token serves every later request for the life of the instance.
                if (string.IsNullOrEmpty(_token))
                {
                    _token = Authenticate();
                }
                return _token;
            }
        }

        public AlsoApi(string baseUrl, string username, string password) : base(baseUrl)
        {

            // ServicePointManager.SecurityProtocol is static, so this TLS 1.2 setting applies to
            // every connection in the process, not just this client.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            _asloApiUsername = username;
            _asloApiPassword = password;
        }

        private string Authenticate()
        {
            return Authenticate<string>(new PostObjectRequest(
                "GetSessionToken",
                new EmptyAuthorization(),
                new Authenticate(_asloApiUsername, _asloApiPassword),
                null
            ));
        }

        public Customer[] GetLatestInvoices()
        {
            return PostData<Customer[]>(new PostObjectRequest(
                "getlatestinvoices",
                new CustomHeaderAuthorization("Authenticate", $"CCPSessionId {Token}"),
                null,
                Encoding.UTF8
            ));
        }
    }
}
