/*
 * Wraps calls to one REST API behind a bearer token obtained with a username and password. A
 * single shared instance is kept per credential set, and asking for different credentials replaces
 * it. Each request method other than Authenticate reads the Token property, which signs in again
 * once the cached token is past its expiry time, then puts the token in the Authorization header.
 * Request objects are flattened by reflection into query-string or form fields, and most replies
 * are JSON deserialized with Json.NET.
 */
using Newtonsoft.Json;
using ValbeTra.IntegrationHelper.Extensions.Webclient;
using ValbeTra.Models.Authentication.ResponseModels;
using ValbeTra.Models.v1.Paging.RequestModels;
using ValbeTra.Models.v1.GraphQL;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;

namespace ValbeTra.IntegrationHelper.v1
{
    public class IntegrationHelper
    {
        public string BASE_URL { get; private set; }
        public string USERNAME { get; private set; }
        private string PASSWORD { get; set; }
        private Token m_token;
        /// <summary>
        /// Reading this may trigger a network sign-in; each Authorization line reads it twice, and
        /// both reads check expiry.
        /// </summary>
        private Token Token
        {
            get
            {
                // Clearing the expired token makes the check below sign in again.
                if (token_expire < DateTime.Now)
                    m_token = null;

                // Authenticate returns a failed sign-in's status code instead of throwing, so it is
                // thrown here rather than handing callers a null token.
                if (m_token == null)
                {
                    HttpStatusCode status = Authenticate();
                    if (status != HttpStatusCode.OK)
                        throw new WebException("Sign-in to " + BASE_URL + " failed: " + (int)status + " " + status);
                }

                return m_token;
            }
            set
            {
                m_token = value;
            }
        }
        /// <summary>
        /// MinValue makes the first read of Token sign in.
        /// </summary>
        private DateTime token_expire = DateTime.MinValue;

        private static IntegrationHelper m_instance;
        /// <summary>
        /// Returns the cached instance when all three values match exactly (ordinal,
        /// case-sensitive); otherwise a new instance without a token replaces it for every later
        /// caller.
        /// </summary>
        public static IntegrationHelper Instance(string baseUrl, string username, string password)
        {
            if (m_instance == null || !m_instance.CredentialsMatch(baseUrl, username, password))
            {
                m_instance = new IntegrationHelper(baseUrl, username, password);
            }

            return m_instance;
        }

        public bool CredentialsMatch(string baseUrl, string username, string password)
        {
            return this.BASE_URL == baseUrl && this.USERNAME == username && this.PASSWORD == password;
        }

        private IntegrationHelper(string baseUrl, string username, string password)
        {
            BASE_URL = baseUrl;
            USERNAME = username;
            PASSWORD = password;
        }

        /// <summary>
        /// Posts the credentials as a form body to Authentication/token appended directly to
        /// BASE_URL, so BASE_URL needs a trailing slash. It stores the token and its expiry and
        /// returns OK; a WebException is turned into the response's status code instead of being
        /// thrown.
        /// </summary>
        public HttpStatusCode Authenticate()
        {
            var json = string.Empty;

            NameValueCollection reqparm = new NameValueCollection();
            reqparm.Add("Username", USERNAME);
            reqparm.Add("Password", PASSWORD);
            reqparm.Add("Grant_Type", "password");
            // Builds name=value pairs joined by &, with values URL-encoded; Grant_Type is always
            // password.
            string body = string.Join("&", reqparm.AllKeys.Select(a => a + "=" + HttpUtility.UrlEncode(reqparm[a])));

            try
            {
                using (var client = new WebClient())
                {
                    client.Headers.Add(HttpRequestHeader.ContentType, "application/x-www-form-urlencoded");
                    client.Headers.Add(HttpRequestHeader.Accept, "application/json");
                    json = client.UploadString(BASE_URL + "Authentication/token", "POST", body);
                    m_token = JsonConvert.DeserializeObject<Token>(json);
                    // Example: expires_in of 3600 gives an expiry 3500 seconds from now, so the
                    // token is renewed before the server rejects it.
                    token_expire = DateTime.Now.AddSeconds(m_token.expires_in - 100); // 100 second buffer before expiry
                    return HttpStatusCode.OK;
                }
            }
            catch (WebException ex)
            {
                return ((HttpWebResponse)ex.Response).StatusCode;
            }
        }

        /// <summary>
        /// Each non-null public property of requestObj becomes a query parameter named after it,
        /// holding its ToString value; null properties are omitted. Example: new { id = 5, q =
        /// (string)null } adds only id=5. The reply is read as UTF-8 JSON and deserialized to T.
        /// </summary>
        public T GetJson<T>(string url, object requestObj = null)
        {
            NameValueCollection reqparm = new NameValueCollection();
            if (requestObj != null)
            {
                requestObj.GetType().GetProperties().ToList().ForEach(pi =>
                {
                    var val = pi.GetValue(requestObj, null);
                    if (val != null)
                    {
                        reqparm.Add(pi.Name, val.ToString());
                    }
                });
            }

            var json = string.Empty;
            using (var client = new WebClient())
            {
                client.Encoding = Encoding.UTF8;
                client.Headers.Add(HttpRequestHeader.Authorization, Token.token_type + " " + Token.access_token);
                foreach (string key in reqparm.AllKeys)
                {
                    client.QueryString.Add(key, reqparm[key]);
                }

                json = client.DownloadString(BASE_URL + url);
            }

            return JsonConvert.DeserializeObject<T>(json);
        }

        /// <summary>
        /// Sends the query text plus each non-null paging property as a query parameter prefixed
        /// with "paging.", so a property Size of 20 becomes paging.Size=20. The reply is
        /// deserialized into QueryResult of modelType, built at runtime, so the caller must cast
        /// the returned object.
        /// </summary>
        public object GraphQL(string endpoint, Type modelType, string query, Paging paging = null)
        {
            NameValueCollection reqparm = new NameValueCollection();
            reqparm.Add("query", query);

            if (paging != null)
            {
                paging.GetType().GetProperties().ToList().ForEach(pi =>
                {
                    var val = pi.GetValue(paging, null);
                    if (val != null)
                    {
                        reqparm.Add("paging." + pi.Name, val.ToString());
                    }
                });
            }

            var json = string.Empty;
            using (var client = new WebClient())
            {
                client.Encoding = Encoding.UTF8;
                client.Headers.Add(HttpRequestHeader.Authorization, Token.token_type + " " + Token.access_token);
                foreach (string key in reqparm.AllKeys)
                {
                    client.QueryString.Add(key, reqparm[key]);
                }

                json = client.DownloadString(BASE_URL + endpoint);
            }

            Type type = typeof(QueryResult<>).MakeGenericType(new Type[] { modelType });
            return JsonConvert.DeserializeObject(json, type);
        }

        /// <summary>
        /// Serializes requestObj as the JSON body and deserializes the JSON reply to T; a null
        /// requestObj is sent as the text null.
        /// </summary>
        public T PostJson<T>(string url, object requestObj)
        {
            var json = string.Empty;
            using (var client = new WebClient())
            {
                client.UseDefaultCredentials = true;
                client.Encoding = Encoding.UTF8;
                client.Headers.Add(HttpRequestHeader.ContentType, "application/json");
                client.Headers.Add(HttpRequestHeader.Accept, "application/json");
                client.Headers.Add(HttpRequestHeader.Authorization, Token.token_type + " " + Token.access_token);

                var uri = new Uri(BASE_URL + url);
                json = client.UploadString(uri, "POST", JsonConvert.SerializeObject(requestObj));
            }

            return JsonConvert.DeserializeObject<T>(json);
        }

        /// <summary>
        /// requestObj properties become form fields, which the extension sends in the query string
        /// beside the multipart file parts. Only the client's headers, including Authorization,
        /// reach the request the extension builds, and the reply bytes are decoded as UTF-8 JSON.
        /// </summary>
        public T UploadFiles<T>(string url, IEnumerable<UploadFile> files, object requestObj)
        {
            var json = string.Empty;
            NameValueCollection formData = new NameValueCollection();

            if (requestObj != null)
            {
                requestObj.GetType().GetProperties().ToList().ForEach(pi =>
                {
                    var val = pi.GetValue(requestObj, null);
                    if (val != null)
                    {
                        formData.Add(pi.Name, val.ToString());
                    }
                });
            }

            using (var client = new WebClient())
            {
                client.UseDefaultCredentials = true;
                client.Headers.Add(HttpRequestHeader.Authorization, Token.token_type + " " + Token.access_token);

                byte[] result = client.UploadFiles(BASE_URL + url, files, formData);
                json = Encoding.UTF8.GetString(result);
            }

            return JsonConvert.DeserializeObject<T>(json);
        }

        /// <summary>
        /// Uses the same query flattening as GetJson, but returns the raw response bytes without
        /// decoding them.
        /// </summary>
        public byte[] DownloadFile(string url, object requestObj)
        {
            NameValueCollection reqparm = new NameValueCollection();
            if (requestObj != null)
            {
                requestObj.GetType().GetProperties().ToList().ForEach(pi =>
                {
                    var val = pi.GetValue(requestObj, null);
                    if (val != null)
                    {
                        reqparm.Add(pi.Name, val.ToString());
                    }
                });
            }

            byte[] bytes;
            using (var client = new WebClient())
            {

                foreach (string key in reqparm.AllKeys)
                {
                    client.QueryString.Add(key, reqparm[key]);
                }
                client.Encoding = Encoding.UTF8;
                client.Headers.Add(HttpRequestHeader.Authorization, Token.token_type + " " + Token.access_token);
                bytes = client.DownloadData(BASE_URL + url); ;
            }

            return bytes;
        }
    }
}
