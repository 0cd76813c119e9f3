// Stand-in for the Fortnox client library (not served by any registry): the credentials that every
// connector sends with its requests, set once by the caller before a connector is used.
namespace FortnoxAPILibrary
{
    public static class ConnectionCredentials
    {
        /// <summary>Sent as the Access-Token header.</summary>
        public static string AccessToken { get; set; }

        /// <summary>Sent as the Client-Secret header.</summary>
        public static string ClientSecret { get; set; }
    }

    /// <summary>The error the service returned for the last request of a connector.</summary>
    public class ErrorInformation
    {
        public string Error { get; set; }
        public string Message { get; set; }
        public string Code { get; set; }
    }
}
