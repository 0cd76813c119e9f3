/*
 * Keeps one shared WCF service catalogue client set up with an endpoint plus username and password
 * credentials. Instance hands out that cached helper until a caller asks for a different endpoint
 * or credential set.
 */
using System.ServiceModel;
using System.Web;

namespace IxneTor
{
    class IntegrationHelper
    {
        private static IntegrationHelper m_instance;
        private string SERVICE_ENDPOINT { get; set; }

        private string USERNAME { get; set; }
        private string PASSWORD { get; set; }

        public Vallera.ExternalServiceCatalogueClient Client { get; private set; }



        public static IntegrationHelper Instance(string endpoint, string username, string password)
        {
            // The cached instance is replaced when any of the three values differs, and callers
            // that already hold the old helper keep using its client.
            if (m_instance == null || !m_instance.CredentialsMatch(endpoint, username, password))
            {
                m_instance = new IntegrationHelper(endpoint, username, password);
            }
            return m_instance;
        }

        public bool CredentialsMatch(string endpoint, string username, string password)
        {
            return SERVICE_ENDPOINT == endpoint && USERNAME == username && PASSWORD == password;
        }

        public IntegrationHelper(string endpoint, string username, string password)
        {
            SERVICE_ENDPOINT = endpoint;
            USERNAME = username;
            PASSWORD = password;
            // The client takes its binding settings from the named endpoint configuration. The
            // credentials are set right after it is created, so they are in place before any
            // service call.
            Client = new Vallera.ExternalServiceCatalogueClient("WSHttpBinding_ExternalServiceCatalogue", SERVICE_ENDPOINT);
            Client.ClientCredentials.UserName.UserName = USERNAME;
            Client.ClientCredentials.UserName.Password = PASSWORD;
        }
    }
}
