/*
 * Wraps HTTP GET calls to a remote JSON API and caches one client per set of credentials. Instance
 * returns the shared helper and rebuilds it whenever the base URL, key or second base URL differ
 * from the caller's. The sync-config overload reads these from str_parameter1, str_parameter2 and
 * str_parameter4. GetJson calls BASE_URL, while GetPowerJson and DownloadData call POWER_BASE_URL.
 * Each call sends API_KEY as the token query parameter, and Json.NET turns the response text into
 * the requested type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Net;
using System.Collections.Specialized;
using MelroroLibrary.Logging;
using Newtonsoft.Json;

namespace CalraTo
{
    class IntegrationHelper
    {
        /// <summary>
        /// Each path ends with a slash and is appended directly to a base URL.
        /// </summary>
        public const string API_PRODUCT = "products/";
        public const string API_ORDER = "orders/";
        public const string API_ACCOUNT = "accounts/";
        public const string API_DOWNLOAD = "resources/download/internal/";
        public const string API_FILES = "files/";

        /// <summary>
        /// Shared by all callers; a caller with different credentials replaces it rather than
        /// getting a second instance.
        /// </summary>
        static IntegrationHelper m_instance;

        private string BASE_URL { get; set; }
        private string API_KEY { get; set; }
        private string POWER_BASE_URL { get; set; }

        #region Singelton

        public static IntegrationHelper Instance(JalraTor.EntityFramework.external_sync_config syncConfig)
        {
            if (m_instance == null || !m_instance.CredentialsMatch(syncConfig))
            {
                m_instance = new IntegrationHelper(syncConfig);
            }
            
            return m_instance;
        }

        /// <summary>
        /// This overload leaves POWER_BASE_URL null, so a helper built here has no second base URL.
        /// </summary>
        public static IntegrationHelper Instance(string url, string apiKey)
        {
            if (m_instance == null || !m_instance.CredentialsMatch(url, apiKey))
            {
                m_instance = new IntegrationHelper(url, apiKey);
            }

            return m_instance;
        }

        public bool CredentialsMatch(JalraTor.EntityFramework.external_sync_config syncConfig)
        {
            return BASE_URL == syncConfig.str_parameter1 && API_KEY == syncConfig.str_parameter2 && POWER_BASE_URL == syncConfig.str_parameter4;
        }

        /// <summary>
        /// POWER_BASE_URL is not compared here, so a helper built from a sync config is reused
        /// whenever its URL and key match.
        /// </summary>
        public bool CredentialsMatch(string url, string apiKey)
        {
            return BASE_URL == url && API_KEY == apiKey;
        }

        private IntegrationHelper(JalraTor.EntityFramework.external_sync_config syncConfig)
        {
            BASE_URL = syncConfig.str_parameter1;
            POWER_BASE_URL = syncConfig.str_parameter4;
            API_KEY = syncConfig.str_parameter2;
        }

        private IntegrationHelper(string url, string apiKey)
        {
            BASE_URL = url;
            API_KEY = apiKey;
        }

        #endregion

        public T GetJson<T>(string url, NameValueCollection parameters = null)
        {
            var returnString = string.Empty;

            using (WebClient webClient = new WebClient())
            {
                webClient.QueryString.Add("token", API_KEY);
                webClient.Encoding = Encoding.UTF8;

                // parameterString only feeds the log line; the request takes its query from
                // webClient.QueryString. Example: active=1 builds "?active=1&", and the Substring
                // logs "?active=1". With no parameters, "?" is cut to an empty string. The token
                // never enters this string, so it is not logged.
                var parameterString = "?";
                
                if (parameters != null)
                {
                    foreach (var key in parameters.AllKeys)
                    {
                        webClient.QueryString.Add(key, parameters[key]);
                        parameterString += String.Format("{0}={1}&", key, parameters[key]);
                    }
                }

                Log.Write(string.Format("Getting upsales data {0}{1}{2}", BASE_URL, url, parameterString.Substring(0, parameterString.Length -1)), "rekylservice", true, true);

                // WebClient appends QueryString, token included, to BASE_URL + url.
                returnString = webClient.DownloadString(BASE_URL + url);
            }

            return JsonConvert.DeserializeObject<T>(returnString);
        }

        public T GetPowerJson<T>(string url, List<string> parameters = null)
        {
            var returnString = string.Empty;

            using (WebClient webClient = new WebClient())
            {
                webClient.Encoding = Encoding.UTF8;

                if (parameters == null)
                {
                    parameters = new List<string>();
                }

                parameters.Add("token=" + API_KEY);

                // Here the query is joined by hand with the token last. Example: a list holding
                // "a=1" gives url?a=1&token= followed by the key.
                var getPath = POWER_BASE_URL + url + "?" + string.Join("&", parameters.ToArray());

                // Only the base and path are logged, so parameters and the token stay out of the
                // log.
                Log.Write(String.Format("Get Files: {0}{1}", POWER_BASE_URL, url), "rekylservice", true, true);

                returnString = webClient.DownloadString(getPath);
            }

            return JsonConvert.DeserializeObject<T>(returnString);
        }

        public byte[] DownloadData(string url, int fileId)
        {
            using (WebClient webClient = new WebClient())
            {
                webClient.QueryString.Add("token", API_KEY);
                webClient.Encoding = Encoding.UTF8;
               
                // fileId is appended right after url, so url must end with a separator, as
                // API_DOWNLOAD does with its trailing slash.
                var file = webClient.DownloadData(POWER_BASE_URL + url + fileId);
                return file;
            }
        }
    }
}
