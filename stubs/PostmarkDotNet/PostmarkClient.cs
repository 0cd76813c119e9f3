// Stand-in for the Postmark client library (not served by any registry here): a small HTTP JSON
// client with only the members Melroro.Postmark calls. It talks to the Postmark REST API at the
// base URL it is given, so tests can point it at a local server.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading.Tasks;
using Newtonsoft.Json;

namespace PostmarkDotNet
{
    public class PostmarkClient
    {
        private readonly string _apiBaseUri;
        // One HTTP client for every request of this client: the token, timeout and Accept header are the same for all.
        private readonly HttpClient _client;

        public PostmarkClient(string serverToken, string apiBaseUri = "https://api.postmarkapp.com", int requestTimeoutInSeconds = 30)
        {
            _apiBaseUri = apiBaseUri.TrimEnd('/');
            _client = new HttpClient { Timeout = TimeSpan.FromSeconds(requestTimeoutInSeconds) };
            _client.DefaultRequestHeaders.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
            _client.DefaultRequestHeaders.Add("X-Postmark-Server-Token", serverToken);
        }

        /// <summary>POST /email. HTTP errors come back as the response's status, not as exceptions.</summary>
        public async Task<PostmarkResponse> SendMessageAsync(PostmarkMessage message)
        {
            var json = JsonConvert.SerializeObject(message, new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore });
            using (var reply = await _client.PostAsync(_apiBaseUri + "/email", new StringContent(json, Encoding.UTF8, "application/json")).ConfigureAwait(false))
            {
                var body = await reply.Content.ReadAsStringAsync().ConfigureAwait(false);
                PostmarkResponse response;
                try { response = JsonConvert.DeserializeObject<PostmarkResponse>(body) ?? new PostmarkResponse(); }
                catch (JsonException) { response = new PostmarkResponse { Message = body }; }
                var code = (int)reply.StatusCode;
                response.Status = code >= 500 ? PostmarkStatus.ServerError
                    : code >= 400 || response.ErrorCode != 0 ? PostmarkStatus.UserError
                    : code >= 200 && code < 300 ? PostmarkStatus.Success : PostmarkStatus.Unknown;
                return response;
            }
        }

        /// <summary>GET /bounces, filtered by the arguments that are set.</summary>
        public Task<PostmarkBounces> GetBouncesAsync(int offset, int count, PostmarkBounceType? type, bool? inactive,
            string emailFilter, string tag, string messageID)
        {
            return ProcessNoBodyRequestAsync<PostmarkBounces>("/bounces", new Dictionary<string, object>
            {
                {"offset", offset}, {"count", count}, {"type", type}, {"inactive", inactive},
                {"emailFilter", emailFilter}, {"tag", tag}, {"messageID", messageID}
            });
        }

        /// <summary>
        /// Sends a GET request; the parameters that are not null go into the query string.
        /// A reply that is not a success throws an HttpRequestException with the status and body.
        /// </summary>
        protected async Task<TResponse> ProcessNoBodyRequestAsync<TResponse>(string apiPath, IDictionary<string, object> parameters)
        {
            var query = string.Join("&", parameters
                .Where(p => p.Value != null)
                .Select(p => p.Key + "=" + Uri.EscapeDataString(p.Value is bool ? p.Value.ToString().ToLowerInvariant() : p.Value.ToString())));
            var uri = _apiBaseUri + apiPath + (query.Length > 0 ? "?" + query : "");
            using (var reply = await _client.GetAsync(uri).ConfigureAwait(false))
            {
                var body = await reply.Content.ReadAsStringAsync().ConfigureAwait(false);
                if (!reply.IsSuccessStatusCode)
                    throw new HttpRequestException(string.Format("Postmark answered {0}: {1}", (int)reply.StatusCode, body));
                return JsonConvert.DeserializeObject<TResponse>(body);
            }
        }
    }
}

namespace PostmarkDotNet.Legacy
{
    public static class PostmarkClientLegacyExtensions
    {
        /// <summary>Blocking form of SendMessageAsync.</summary>
        public static PostmarkResponse SendMessage(this PostmarkClient client, PostmarkMessage message)
        {
            return Task.Run(() => client.SendMessageAsync(message)).GetAwaiter().GetResult();
        }
    }
}
